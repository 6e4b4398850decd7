using System.Windows;
using System.Windows.Controls;
using Wpf.Ui.Controls;

namespace Sfb.App.Controls;

/// <summary>
/// Cabeçalho com título e subtítulo e um corpo, para as secções da página.
/// </summary>
public sealed class FormCard : HeaderedContentControl
{
    /// <summary>
    /// Defaults to SymbolRegular.Empty, meaning no icon. Header and body come from
    /// HeaderedContentControl.
    /// </summary>
    public static readonly DependencyProperty IconeProperty =
        DependencyProperty.Register(nameof(Icone), typeof(SymbolRegular), typeof(FormCard), new PropertyMetadata(SymbolRegular.Empty));

    public SymbolRegular Icone
    {
        get => (SymbolRegular)GetValue(IconeProperty);
        set => SetValue(IconeProperty, value);
    }
}
