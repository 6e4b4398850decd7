using System;

namespace Sfb.Domain.Models;

/// <summary>Conversões do tipo de bilhete para a API, a BD e a impressão.</summary>
public static class TipoBilheteExtensions
{
    /// <summary>Valor enviado à API 1.0 no campo "Tipo".</summary>
    public static string Api(this TipoBilhete tipo) => tipo switch
    {
        TipoBilhete.Regular => "regular",
        TipoBilhete.Expresso => "expresso",
        TipoBilhete.Bagagem => "bagagem",
        _ => throw new ArgumentOutOfRangeException(nameof(tipo)),
    };

    /// <summary>Nome da tabela de reserva na BD.</summary>
    public static string Tabela(this TipoBilhete tipo) => tipo switch
    {
        TipoBilhete.Regular => "bilheteregulares",
        TipoBilhete.Expresso => "bilhetexpressos",
        TipoBilhete.Bagagem => "bilhetebagagems",
        _ => throw new ArgumentOutOfRangeException(nameof(tipo)),
    };

    /// <summary>Titulo do relatório de fecho.</summary>
    public static string Titulo(this TipoBilhete tipo) => tipo switch
    {
        TipoBilhete.Regular => "Relatorio Regular",
        TipoBilhete.Expresso => "Relatorio Expresso",
        TipoBilhete.Bagagem => "Relatorio Bagagens",
        _ => throw new ArgumentOutOfRangeException(nameof(tipo)),
    };

    /// <summary>Prefixo do ID embebido no QR do bilhete.</summary>
    public static string PrefixoQr(this TipoBilhete tipo) => tipo switch
    {
        TipoBilhete.Regular => "R",
        TipoBilhete.Expresso => "E",
        TipoBilhete.Bagagem => "B",
        _ => throw new ArgumentOutOfRangeException(nameof(tipo)),
    };

    /// <summary>
    /// An unrecognised or differently cased value does not throw. It yields default(TipoBilhete),
    /// the enum member with value 0; call TryFromApi to detect it.
    /// </summary>
    public static TipoBilhete FromApi(string value) =>
        TryFromApi(value).GetValueOrDefault();

    /// <summary>
    /// This is the exact, case-sensitive inverse of Api(). Null or any other string gives null, so
    /// callers can reject unknown kinds.
    /// </summary>
    public static TipoBilhete? TryFromApi(string? value) => value switch
    {
        "regular" => TipoBilhete.Regular,
        "expresso" => TipoBilhete.Expresso,
        "bagagem" => TipoBilhete.Bagagem,
        _ => null,
    };
}
