using System.Globalization;

namespace Sfb.Domain.Common;

/// <summary>
/// Fixed separators regardless of device culture. Examples: Decimal(1234.5) gives "1.234,5";
/// DoubleDart(500000) gives "500000.0".
/// </summary>
public static class Formato
{
    // Separadores fixos: "1.234.567,89 Kz".
    private static readonly NumberFormatInfo Euro = new()
    {
        NumberDecimalSeparator = ",",
        NumberGroupSeparator = ".",
        NumberGroupSizes = [3],
    };

    /// <summary>
    /// Always two decimals: 1234567.891 becomes "1.234.567,89 Kz".
    /// </summary>
    public static string Kz(double valor)
        => valor.ToString("#,##0.00", Euro) + " Kz";

    /// <summary>dd/MM/yyyy H:m.</summary>
    public static string DataHora(DateTimeOffset data)
        => data.ToString("dd/MM/yyyy H:m", CultureInfo.InvariantCulture);

    /// <summary>Número sem casas decimais obrigatórias, com milhares.</summary>
    public static string Decimal(double valor)
        => valor.ToString("#,##0.###", Euro);

    /// <summary>Representação invariante, como o <c>jsonEncode</c> do Dart: um
    /// double inteiro fica com o ".0" (<c>500000.0</c>).</summary>
    public static string DoubleDart(double valor)
        => valor == Math.Truncate(valor) && Math.Abs(valor) < 1e15
            ? valor.ToString("0.0", CultureInfo.InvariantCulture)
            : valor.ToString("R", CultureInfo.InvariantCulture);  // ida-volta exacto, como o Dart
}
