using System.Windows;
using System.Windows.Controls;

namespace Sfb.App.Controls;

/// <summary>
/// Neutro is declared first, so it is both default(EstadoPill) and the property default.
/// </summary>
public enum EstadoPill { Neutro, Sucesso, Aviso, Erro, Info }

/// <summary>
/// Pílula de estado: faixa lateral + fundo semitransparente do mesmo tom + texto.
/// O par fundo/texto vem do <see cref="Estado"/> que o VM já calcula.
/// </summary>
public sealed class StatusPill : Control
{
    /// <summary>
    /// The control does not derive the state from Texto. The VM sets it, and it defaults to Neutro.
    /// </summary>
    public static readonly DependencyProperty EstadoProperty =
        DependencyProperty.Register(nameof(Estado), typeof(EstadoPill), typeof(StatusPill),
            new PropertyMetadata(EstadoPill.Neutro));

    /// <summary>
    /// Empty by default, so the text is never null unless set so.
    /// </summary>
    public static readonly DependencyProperty TextoProperty =
        DependencyProperty.Register(nameof(Texto), typeof(string), typeof(StatusPill),
            new PropertyMetadata(""));

    public EstadoPill Estado
    {
        get => (EstadoPill)GetValue(EstadoProperty);
        set => SetValue(EstadoProperty, value);
    }

    public string Texto
    {
        get => (string)GetValue(TextoProperty);
        set => SetValue(TextoProperty, value);
    }
}
