/*
 * Builds the printer bytes for passenger tickets, baggage tickets and a test slip. Each public
 * method starts a builder for the paper width and fills it through Cabecalho, its own detail lines
 * and, for tickets, the optional card movement block and Rodape. Each ends with Qr, which appends
 * the code, feeds, cuts and returns the bytes. The helpers write to the same builder, so the order
 * of calls is the order on paper. Ticket QR contents come from QrConteudo.Bilhete, built from the
 * ticket type and number.
 */
using System;
using System.Linq;
using Sfb.Domain.Cartoes;
using Sfb.Domain.Common;
using Sfb.Domain.Models;
using Sfb.Domain.Qr;

namespace Sfb.Infrastructure.Printing;

/// <summary>
/// Layouts dos talões, na ordem em que saem da térmica: cabeçalho da empresa, bilhete,
/// movimento do cartão, passageiro, rodapé com o operador, QR e o corte.
/// </summary>
public static class TicketLayout
{
    public static byte[] Passageiro(
        BilhetePassageiroImpressao b, Empresa empresa, User operador, ImagemRaster? logo,
        DateTimeOffset agora, int larguraMm)
    {
        EscPosBuilder p = Cabecalho(EscPosBuilder.Para(larguraMm), empresa, logo);

        // "Bilhete - Expresso" / "Bilhete - Regular" pelo tipo do bilhete.
        p.Texto(b.Tipo == TipoBilhete.Expresso ? "Bilhete - Expresso" : "Bilhete - Regular",
            alinhamento: Alinhamento.Centro, bold: true);

        // A rule and a Reset separate the title from the detail lines.
        p.Regua().Reset();
        Negrito(p, "Numero: " + b.Numero);
        Negrito(p, "Comboio: " + b.Comboio);
        Negrito(p, "Data da Viagem: " + b.DataViagem);
        Negrito(p, "Partida: " + b.Partida);
        Negrito(p, "De: " + b.Origem);
        Negrito(p, "Para: " + b.Destino);
        // The 20 KG allowance is fixed text and is not read from the ticket.
        Negrito(p, "Bagagem Permitida: 20 KG");
        // "ª" in the class becomes "a", so "1ª" prints as "1a".
        Negrito(p, "Carruagem: " + b.Carruagem + " - " + b.Classe.Replace('ª', 'a'));
        Negrito(p, $"Lugar: {b.Lugar} - *{b.TipoPassageiro}*");
        Negrito(p, "Pagamento: " + b.FormaPagamento);
        // F quando o género começa por F, M em tudo o resto.
        Passageiro(p, $"{b.Passageiro} ({(b.Genero.StartsWith('F') ? 'F' : 'M')})");

        Movimento(p, b.Movimento);
        // The passenger ticket calls Reset before the QR; the baggage ticket does not.
        return Qr(Rodape(p, b.Valor, operador, agora).Reset(), QrConteudo.Bilhete(b.Tipo, b.Numero));
    }

    public static byte[] Bagagem(
        BilheteBagagemImpressao b, Empresa empresa, User operador, ImagemRaster? logo,
        DateTimeOffset agora, int larguraMm)
    {
        EscPosBuilder p = Cabecalho(EscPosBuilder.Para(larguraMm), empresa, logo);
        p.Texto("Bilhete - Bagagens", alinhamento: Alinhamento.Centro, bold: true);

        p.Regua();
        Negrito(p, "Numero: " + b.Numero);
        Negrito(p, "Comboio: " + b.Comboio);
        Negrito(p, "D. da Viagem: " + b.DataViagem);
        Negrito(p, "Partida: " + b.Partida);

        // Troco is printed as given, centred between the trip lines and the product lines.
        p.Texto(b.Troco, alinhamento: Alinhamento.Centro, bold: true);

        Negrito(p, "Produto: " + b.Produto);
        Negrito(p, "Obs: " + b.Observacao);
        Negrito(p, "Classe: " + b.Classe);
        // The weight is formatted with Formato.DoubleDart, not Formato.Decimal as in the report.
        Negrito(p, "Peso: " + Formato.DoubleDart(b.Peso) + " Kg");

        Movimento(p, b.Movimento);
        // Baggage prints the card movement before the passenger, the reverse of the passenger
        // ticket's order.
        Passageiro(p, b.Passageiro);
        return Qr(Rodape(p, b.Valor, operador, agora), QrConteudo.Bilhete(TipoBilhete.Bagagem, b.Numero));
    }

    /// <summary>
    /// The test slip covers accented characters, a three-column row, the large amount style and the
    /// builder's column count, and ends with a fixed QR payload.
    /// </summary>
    public static byte[] Teste(Empresa empresa, ImagemRaster? logo, DateTimeOffset agora, int larguraMm)
    {
        EscPosBuilder p = Cabecalho(EscPosBuilder.Para(larguraMm), empresa, logo);
        p.Texto("Teste de impressão", alinhamento: Alinhamento.Centro, bold: true).Regua();
        p.Texto("Acentos: á à â ã é ê í ó ô õ ú ç");
        p.Texto("Maiúsculas: Á À Â Ã É Ê Í Ó Ô Õ Ú Ç");
        p.Texto("1ª Classe · 2º lugar");
        p.Linha([new Coluna("Pagamento", 5, Alinhamento.Esquerda, true), new Coluna("Qt", 2, Alinhamento.Esquerda, true), new Coluna("Valor", 5, Alinhamento.Esquerda, true)]);
        p.Linha([new Coluna("Numerario", 5), new Coluna("12", 2), new Coluna(Formato.Kz(18000), 5)]);
        p.Texto(Formato.Kz(1500), alinhamento: Alinhamento.Direita, bold: true, grande: true);
        // Prints the builder's Colunas value with the time, so the width in use for larguraMm can
        // be seen on paper.
        p.Regua().Texto($"{p.Colunas} colunas · {Formato.DataHora(agora)}", alinhamento: Alinhamento.Centro);
        return Qr(p, "R|TESTE");
    }

    // ── Secções que o bilhete e o teste partilham ────────────────────────────

    internal static EscPosBuilder Cabecalho(EscPosBuilder p, Empresa empresa, ImagemRaster? logo)
    {
        if (logo is not null)
            p.Imagem(logo, Alinhamento.Centro);
        // Returns the builder so callers can chain their title line onto it.
        p.Reset().Texto(empresa.Nome, alinhamento: Alinhamento.Centro, bold: true);
        return p.Reset().Texto(empresa.Nif, alinhamento: Alinhamento.Centro, bold: true);
    }

    private static void Negrito(EscPosBuilder p, string texto) =>
        p.Texto(texto, bold: true);

    private static void Movimento(EscPosBuilder p, MovimentoCartao? m)
    {
        // No block is printed when the movement is null or its reference is empty.
        if (m is null || m.Referencia.Length == 0)
            return;
        p.Regua();
        p.Texto("Movimento do Cartao", alinhamento: Alinhamento.Centro, bold: true);
        Negrito(p, "Referencia: " + m.Referencia);
        Negrito(p, "Titular: " + m.Titular);
        Negrito(p, "Saldo Inicial: " + Formato.Kz(m.SaldoInicial));
        Negrito(p, "Valor: " + Formato.Kz(m.Valor));
        Negrito(p, "Saldo Final: " + Formato.Kz(m.SaldoFinal));
        p.Regua();
    }

    /// <summary>
    /// The label takes 5 of the 12 width units and the passenger 7, right-aligned.
    /// </summary>
    private static void Passageiro(EscPosBuilder p, string passageiro) =>
        p.Linha([new Coluna("Passageiro:", 5), new Coluna(passageiro, 7, Alinhamento.Direita, true)]);

    /// <summary>
    /// Returns the builder so Qr can finish the slip.
    /// </summary>
    private static EscPosBuilder Rodape(EscPosBuilder p, double valor, User operador, DateTimeOffset agora)
    {
        Negrito(p, "Valor:");
        p.Texto(Formato.Kz(valor), alinhamento: Alinhamento.Direita, bold: true, grande: true);
        p.Regua();
        p.Texto("Operador", alinhamento: Alinhamento.Centro, bold: true).Reset();
        p.Texto(operador.Name, alinhamento: Alinhamento.Centro, bold: true).Reset();
        p.Texto(Formato.DataHora(agora), alinhamento: Alinhamento.Centro, bold: true);
        p.Regua();
        return p.Texto("Processado por Computador", alinhamento: Alinhamento.Centro, bold: true);
    }

    /// <summary>QR <b>antes</b> do corte.</summary>
    private static byte[] Qr(EscPosBuilder p, string qr)
    {
        // The QR is added before Cortar, so it lands on this slip and not the next. The bytes are
        // taken only after the cut.
        _ = p.Qr(qr, tamanho: 6).Reset().Avancar(2).Cortar();
        return p.ToArray();
    }
}
