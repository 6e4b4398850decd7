using System.Globalization;
using Sfb.Domain.Cartoes;
using Sfb.Domain.Models;

namespace Sfb.App.ViewModels;

/// <summary>
/// Linha da tabela de cartões do parceiro.
/// </summary>
public sealed record LinhaCartao(Cartao Cartao)
{
    public string Numero   => Cartao.Numero;
    public string Titular  => Cartao.Titular;
    public string Provincia => Cartao.Provincia;
    public double Saldo    => Cartao.Saldo;
}

/// <summary>
/// Linha da tabela de movimentos de um cartão (devolvidos pelo SFB).
/// Data e valor já vêm formatadas para apresentação.
/// </summary>
public sealed record LinhaMovimento(MovimentoCartao Movimento)
{
    public string Tipo  => Movimento.Debito ? Strings.CartaoDebito : Strings.CartaoCredito;
    /// <summary>
    /// The sign comes from the Debito flag, not from the amount. The minus is the Unicode minus
    /// sign, not a hyphen.
    /// </summary>
    public string Valor => (Movimento.Debito ? "−" : "+")
                         + Domain.Common.Formato.Kz(Movimento.Valor);
    public string Saldo => Domain.Common.Formato.Kz(Movimento.SaldoFinal);
    public string Referencia => Movimento.Referencia;

    public string Data
    {
        get
        {
            // Tolera formatos diferentes de timestamp
            if (DateTimeOffset.TryParse(
                    Movimento.Data, CultureInfo.InvariantCulture,
                    DateTimeStyles.None, out var dto))
            {
                // Invariant culture keeps the slash and colon literal whatever the user's culture.
                // A timestamp without an offset is parsed as local time, so ToLocalTime leaves it
                // unchanged.
                return dto.ToLocalTime().ToString("dd/MM/yyyy HH:mm", CultureInfo.InvariantCulture);
            }
            // Text that fails to parse is shown as received instead of raising an error.
            return Movimento.Data;
        }
    }
}

/// <summary>
/// Linha da tabela dos movimentos do cartão que vieram em
/// comprovativos pendentes de validação — ainda não confirmados pelo SFB.
/// </summary>
public sealed record LinhaMovimentoLocal(MovimentoCartaoLocal Local)
{
    /// <summary>
    /// Uses the same pattern as confirmed movements so both tables show dates alike.
    /// </summary>
    public string Data       => Local.Data.ToLocalTime()
                                          .ToString("dd/MM/yyyy HH:mm", CultureInfo.InvariantCulture);
    public string Bilhete    => $"{Local.NumeroBilhete} ({Local.TipoBilhete.Api()})";
    public string Cartao     => Local.Movimento.Titular;
    public double Valor      => Local.Movimento.Valor;
    public string Referencia => Local.Movimento.Referencia;
}

/// <summary>Cabecalho do detalhe de um cartão.</summary>
public sealed record DetalheCartao(Cartao Cartao, IReadOnlyList<LinhaMovimento> Movimentos)
{
    public string Titulo        => string.Format(CultureInfo.CurrentCulture, Strings.CartaoTitulo,
                                                 Cartao.Numero);
    public string Saldo         => Domain.Common.Formato.Kz(Cartao.Saldo);
    public string Titular       => Cartao.Titular;
    public string Provincia     => Cartao.Provincia;
    /// <summary>
    /// Depends only on the list passed in, so an empty list gives true even when the card has a
    /// balance.
    /// </summary>
    public bool   SemMovimentos => Movimentos.Count == 0;
}
