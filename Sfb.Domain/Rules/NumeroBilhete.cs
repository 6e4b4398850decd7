using System.Globalization;
using Sfb.Domain.Models;

namespace Sfb.Domain.Rules;

/// <summary>
/// The number printed on a ticket: the counter of its type in <c>configs</c>
/// (<c>numero_regular</c>, <c>numero_expresso</c>, <c>numero_bagagem</c>, which advance by one
/// per sale), six digits, then the year, behind the device number when the device has one:
/// <c>D07-000123/2026</c>. The device number keeps the numbers of two ticket offices apart.
/// </summary>
public static class NumeroBilhete
{
    public static string Formatar(Config config, TipoBilhete tipo)
    {
        int contador = tipo switch
        {
            TipoBilhete.Regular => config.NumeroRegular,
            TipoBilhete.Expresso => config.NumeroExpresso,
            TipoBilhete.Bagagem => config.NumeroBagagem,
            _ => throw new ArgumentOutOfRangeException(nameof(tipo)),
        };
        string numero = string.Create(CultureInfo.InvariantCulture, $"{contador:D6}/{config.AnoActual}");
        return string.IsNullOrWhiteSpace(config.DispositivoNumero)
            ? numero
            : config.DispositivoNumero.Trim() + "-" + numero;
    }
}
