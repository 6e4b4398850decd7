/*
 * Declares an empty-state control as three dependency properties, Icone, Titulo and Mensagem, for
 * a template to bind, while the inherited Content remains free for the action.
 */
using System.Windows;
using System.Windows.Controls;
using Wpf.Ui.Controls;

namespace Sfb.App.Controls;

/// <summary>
/// Estado vazio e de sinalização: ícone, título, mensagem e uma área para a ação.
/// </summary>
public sealed class EmptyState : ContentControl
{
    /// <summary>
    /// Defaults to Question24, so an EmptyState left without an Icone still carries a symbol value
    /// rather than none.
    /// </summary>
    public static readonly DependencyProperty IconeProperty =
        DependencyProperty.Register(nameof(Icone), typeof(SymbolRegular), typeof(EmptyState),
            new PropertyMetadata(SymbolRegular.Question24));

    /// <summary>
    /// Both text properties default to empty text rather than null, so readers get a string even
    /// before any binding sets one.
    /// </summary>
    public static readonly DependencyProperty TituloProperty =
        DependencyProperty.Register(nameof(Titulo), typeof(string), typeof(EmptyState), new PropertyMetadata(""));

    public static readonly DependencyProperty MensagemProperty =
        DependencyProperty.Register(nameof(Mensagem), typeof(string), typeof(EmptyState), new PropertyMetadata(""));

    public SymbolRegular Icone
    {
        get => (SymbolRegular)GetValue(IconeProperty);
        set => SetValue(IconeProperty, value);
    }

    public string Titulo
    {
        get => (string)GetValue(TituloProperty);
        set => SetValue(TituloProperty, value);
    }

    public string Mensagem
    {
        get => (string)GetValue(MensagemProperty);
        set => SetValue(MensagemProperty, value);
    }
}
