using System.Windows;
using System.Windows.Controls;
using Sfb.Domain.Abstractions;

namespace Sfb.App.Controls;

/// <summary>
/// Linha fina no topo do shell com o estado do dispositivo.
/// </summary>
public sealed class DeviceStatusBar : Control
{
    /// <summary>
    /// Until a value is set, the state reads SemLigacao rather than any connected state.
    /// </summary>
    public static readonly DependencyProperty EstadoProperty =
        DependencyProperty.Register(nameof(Estado), typeof(EstadoDispositivo), typeof(DeviceStatusBar),
            new PropertyMetadata(EstadoDispositivo.SemLigacao));

    public EstadoDispositivo Estado
    {
        get => (EstadoDispositivo)GetValue(EstadoProperty);
        set => SetValue(EstadoProperty, value);
    }
}
