using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using Sfb.Domain.Common;

namespace Sfb.App.Controls;

/// <summary>
/// Conversores dos ecrãs: visibilidade a partir de um bool, de um texto ou de um objeto, e o
/// valor em kwanzas.
/// </summary>
public sealed class VisivelSe : IValueConverter
{
    /// <summary>Com Inverter, mostra quando o valor é falso, vazio ou nulo.</summary>
    public bool Inverter { get; set; }

    public object Convert(object? value, Type targetType, object? parameter, CultureInfo culture)
    {
        var verdadeiro = value switch
        {
            null => false,
            bool b => b,
            string s => s.Length > 0,
            int n => n != 0,
            System.Collections.ICollection c => c.Count > 0,
            _ => true,
        };
        return verdadeiro != Inverter ? Visibility.Visible : Visibility.Collapsed;
    }

    public object ConvertBack(object? value, Type targetType, object? parameter, CultureInfo culture)
        => throw new NotSupportedException();
}

/// <summary>O contrário de um bool, para IsEnabled e afins.</summary>
public sealed class Negar : IValueConverter
{
    public object Convert(object? value, Type targetType, object? parameter, CultureInfo culture) => value is not true;

    public object ConvertBack(object? value, Type targetType, object? parameter, CultureInfo culture) => value is not true;
}

/// <summary>Um valor em kwanzas, como no resto da aplicação ("1.234,50 Kz").</summary>
public sealed class Kwanzas : IValueConverter
{
    public object Convert(object? value, Type targetType, object? parameter, CultureInfo culture)
        => value is double d ? Formato.Kz(d) : value is int i ? Formato.Kz(i) : "";

    public object ConvertBack(object? value, Type targetType, object? parameter, CultureInfo culture)
        => throw new NotSupportedException();
}

/// <summary>Um inteiro comparado com o parâmetro: visível quando iguais (o separador ou o passo em que se está).</summary>
public sealed class VisivelNoIndice : IValueConverter
{
    public object Convert(object? value, Type targetType, object? parameter, CultureInfo culture)
        => value is not null && parameter is not null
           && string.Equals(System.Convert.ToString(value, CultureInfo.InvariantCulture), parameter.ToString(), StringComparison.Ordinal)
            ? Visibility.Visible
            : Visibility.Collapsed;

    public object ConvertBack(object? value, Type targetType, object? parameter, CultureInfo culture)
        => throw new NotSupportedException();
}

/// <summary>
/// A PasswordBox não expõe a senha a um binding: esta propriedade anexa leva-a ao ViewModel e
/// limpa a caixa quando o ViewModel a limpa.
/// </summary>
public static class Senha
{
    /// <summary>
    /// Starts null, so the first bound value (even "") runs the callback that hooks the box.
    /// </summary>
    public static readonly DependencyProperty ValorProperty =
        DependencyProperty.RegisterAttached("Valor", typeof(string), typeof(Senha),
            new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AoMudarValor));

    private static readonly DependencyProperty LigadaProperty =
        DependencyProperty.RegisterAttached("Ligada", typeof(bool), typeof(Senha), new PropertyMetadata(false));

    public static string? GetValor(DependencyObject d) => (string?)d.GetValue(ValorProperty);
    public static void SetValor(DependencyObject d, string valor) => d.SetValue(ValorProperty, valor);

    private static void AoMudarValor(DependencyObject d, DependencyPropertyChangedEventArgs e)
    {
        if (d is not PasswordBox caixa) return;
        if (!(bool)caixa.GetValue(LigadaProperty))
        {
            caixa.SetValue(LigadaProperty, true);
            caixa.PasswordChanged += (_, _) => SetValor(caixa, caixa.Password);
        }
        var novo = e.NewValue as string ?? "";
        if (caixa.Password != novo) caixa.Password = novo;
    }
}
