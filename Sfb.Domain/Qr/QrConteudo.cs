using Sfb.Domain.Models;

namespace Sfb.Domain.Qr;

/// <summary>
/// Interpretação do conteúdo de um QR: "prefixo|valor", onde o prefixo indica
/// um envio ou o tipo de bilhete.
///
/// Sem prefixo reconhecido assume-se <see cref="QrBilhete"/> de tipo
/// indeterminado.
/// </summary>
public abstract record QrConteudo
{
    private const char Separador = '|';
    private const string PrefixoEnvio = "S";

    public static QrConteudo? Parse(string raw)
    {
        var s = raw.Trim();
        if (s.Length == 0) return null;

        var sep = s.IndexOf(Separador);
        // An unrecognised prefix falls through: "X|12" becomes a ticket of unknown type numbered
        // "X|12".
        if (sep > 0)
        {
            // The prefix is trimmed and case-insensitive: " s | ab1" gives QrEnvio("AB1").
            var prefixo = s[..sep].Trim().ToUpperInvariant();
            var valor = s[(sep + 1)..].Trim();
            // An empty value is rejected even when the prefix is unknown.
            if (valor.Length == 0) return null;

            if (prefixo == PrefixoEnvio)
                return new QrEnvio(valor.ToUpperInvariant());

            foreach (TipoBilhete tipo in Enum.GetValues<TipoBilhete>())
            {
                if (tipo.PrefixoQr() == prefixo)
                    return new QrBilhete(tipo, valor);
            }
        }

        if (sep == 0) return null; // prefixo vazio — lixo

        // Sem prefixo: código de barras standard.
        return new QrBilhete(null, s);
    }

    public static string Bilhete(TipoBilhete tipo, string numero) => $"{tipo.PrefixoQr()}{Separador}{numero}";
    public static string Envio(string referencia) => $"{PrefixoEnvio}{Separador}{referencia}";
}

/// <param name="Tipo">Nulo quando o código de barras não traz prefixo.</param>
public sealed record QrBilhete(TipoBilhete? Tipo, string Numero) : QrConteudo;

public sealed record QrEnvio(string Referencia) : QrConteudo;
