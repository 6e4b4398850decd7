/*
 * Holds a sale's summary values as five dependency properties with no logic of their own: the
 * Valor price, the strings Carruagem, Lugar and Numero, and the MostrarLugar flag. Values arrive
 * by binding, and the control only stores them for its template.
 */
using System.Windows;
using System.Windows.Controls;

namespace Sfb.App.Controls;

/// <summary>
/// Faixa fina do título de venda: preço, carruagem, lugar e número.
/// </summary>
public sealed class PriceSummary : Control
{
    /// <summary>
    /// Valor is a double starting at 0.0, and the control applies no rounding or formatting, so any
    /// display of decimals comes from whatever binds it.
    /// </summary>
    public static readonly DependencyProperty ValorProperty =
        DependencyProperty.Register(nameof(Valor), typeof(double), typeof(PriceSummary), new PropertyMetadata(0.0));

    /// <summary>
    /// Carruagem, Lugar and Numero all default to empty text rather than null.
    /// </summary>
    public static readonly DependencyProperty CarruagemProperty =
        DependencyProperty.Register(nameof(Carruagem), typeof(string), typeof(PriceSummary), new PropertyMetadata(""));

    public static readonly DependencyProperty LugarProperty =
        DependencyProperty.Register(nameof(Lugar), typeof(string), typeof(PriceSummary), new PropertyMetadata(""));

    public static readonly DependencyProperty NumeroProperty =
        DependencyProperty.Register(nameof(Numero), typeof(string), typeof(PriceSummary), new PropertyMetadata(""));

    /// <summary>
    /// MostrarLugar starts as true, so Lugar counts as shown unless a binding sets it false; the
    /// flag hides nothing itself.
    /// </summary>
    public static readonly DependencyProperty MostrarLugarProperty =
        DependencyProperty.Register(nameof(MostrarLugar), typeof(bool), typeof(PriceSummary), new PropertyMetadata(true));

    public double Valor
    {
        get => (double)GetValue(ValorProperty);
        set => SetValue(ValorProperty, value);
    }

    public string Carruagem
    {
        get => (string)GetValue(CarruagemProperty);
        set => SetValue(CarruagemProperty, value);
    }

    public string Lugar
    {
        get => (string)GetValue(LugarProperty);
        set => SetValue(LugarProperty, value);
    }

    public string Numero
    {
        get => (string)GetValue(NumeroProperty);
        set => SetValue(NumeroProperty, value);
    }

    public bool MostrarLugar
    {
        get => (bool)GetValue(MostrarLugarProperty);
        set => SetValue(MostrarLugarProperty, value);
    }
}
