/*
 * Builds the printer bytes for a closing report, printing the same slip twice, titled Original and
 * Copia, each ending in a cut. Relatorio drives one EscPosBuilder through Cabecalho and Tabela for
 * each copy and then adds the QR and the cut. All output accumulates in that builder and is
 * returned once at the end. Layout varies by ticket type: Regular adds a Reset and an underlined
 * table header, and Expresso labels the quantity column "Quant". Bagagem adds a weight line, skips
 * the QR and gives the operator name a wider column.
 */
using System;
using System.Globalization;
using System.Linq;
using Sfb.Domain.Common;
using Sfb.Domain.Fecho;
using Sfb.Domain.Models;
using Sfb.Domain.Qr;
using QrConteudo = Sfb.Domain.Qr.QrConteudo;

namespace Sfb.Infrastructure.Printing;

/// <summary>
/// O talão do relatório, em duas cópias (<c>Original</c>, <c>Copia</c>).
/// </summary>
public static class ReportLayout
{
    public static byte[] Relatorio(
        RelatorioImpressao r, Empresa empresa, ImagemRaster? logo, DateTimeOffset agora, int larguraMm)
    {
        // A single builder serves both copies, so the second copy's bytes follow the first cut.
        EscPosBuilder p = EscPosBuilder.Para(larguraMm);

        foreach (string copia in new[] { "Original", "Copia" })
        {
            Cabecalho(p, r, $"{r.Titulo} - {copia}", empresa, logo);
            p.Regua();

            // Only regular reports call Reset between the header rule and the table.
            if (r.Tipo == TipoBilhete.Regular)
                p.Reset();

            Tabela(p, r, agora);

            // Bagagens não levam QR; sem referência, o QR não apontaria para nada.
            if (r.Tipo != TipoBilhete.Bagagem && r.Referencia.Length > 0)
                _ = p.Qr(QrConteudo.Envio(r.Referencia), tamanho: 5).Reset().Avancar(2);

            _ = p.Cortar();
        }
        return p.ToArray();
    }

    // ── Cabeçalho ────────────────────────────────────────────────────────────

    private static void Cabecalho(
        EscPosBuilder p, RelatorioImpressao r, string titulo, Empresa empresa, ImagemRaster? logo)
    {
        // The logo, station and reference lines are each printed only when present.
        if (logo is not null)
            _ = p.Imagem(logo, Alinhamento.Centro);
        p.Texto(empresa.Nome, alinhamento: Alinhamento.Centro, bold: true).Reset();
        p.Texto(empresa.Nif, alinhamento: Alinhamento.Centro, bold: true);

        p.Texto(titulo, alinhamento: Alinhamento.Centro, bold: true);
        if (r.Estacao.Length > 0)
        {
            p.Texto("C. Receita: " + r.Estacao, alinhamento: Alinhamento.Centro, bold: true);
        }

        if (r.Referencia.Length > 0)
            p.Texto("Ref: " + r.Referencia, alinhamento: Alinhamento.Centro, bold: true);
    }

    // ── Tabela ───────────────────────────────────────────────────────────────

    private static void Tabela(EscPosBuilder p, RelatorioImpressao r, DateTimeOffset agora)
    {
        bool regular = r.Tipo == TipoBilhete.Regular;

        string coluna = r.Tipo == TipoBilhete.Expresso ? "Quant" : "Qt";

        int tamanhoTotal = r.Tipo == TipoBilhete.Bagagem ? 3 : 4;

        p.Sublinhado(regular);
        // In every row of this table the column widths add up to 12, for example 5+2+5 here and
        // 4+8 for the totals.
        p.Linha([new Coluna("Pagamento", 5, Alinhamento.Esquerda, true), new Coluna(coluna, 2, Alinhamento.Esquerda, true), new Coluna("Valor", 5, Alinhamento.Esquerda, true)]);
        p.Sublinhado(false);
        p.Regua();

        // One row per payment group, with method, ticket count and value, each followed by a rule.
        foreach (GrupoRelatorio grupo in r.Grupos)
        {
            p.Linha([
                new Coluna(grupo.Formapagamento, 5),
                new Coluna(grupo.Amount.ToString(CultureInfo.InvariantCulture), 2),
                new Coluna(Formato.Kz(grupo.Value), 5)]);
            p.Regua();
        }

        // O peso só nos relatórios de bagagens.
        p.Reset();
        // Totals are summed from the groups, so an empty Grupos prints "0 Bilhetes" and a zero
        // value.
        p.Linha([new Coluna("Total:", 4), new Coluna($"{r.Grupos.Sum(ts => ts.Amount)} Bilhetes", 8, Alinhamento.Direita, true)]);
        if (r.Tipo == TipoBilhete.Bagagem)
            p.Linha([new Coluna("Peso:", 4), new Coluna($"{Formato.Decimal(r.Grupos.Sum(t => t.Weight))} KG Transportados", 8, Alinhamento.Direita, true)]);

        p.Texto("Valor Total:", bold: true);
        p.Texto(Formato.Kz(r.Grupos.Sum(t => t.Value)), alinhamento: Alinhamento.Direita, bold: true, grande: true);
        p.Regua();

        p.Texto("Operador", alinhamento: Alinhamento.Centro, bold: true);
        // For Bagagem the number column takes 3 and the name 9; for the other types they take 4
        // and 8.
        p.Linha([new Coluna($"N: {r.Operador.Numero}", tamanhoTotal), new Coluna(r.Operador.Name, 12 - tamanhoTotal, Alinhamento.Direita, true)]);
        p.Linha([new Coluna("Dispositivo:", 6), new Coluna(r.Despositivo.ToString(CultureInfo.InvariantCulture), 6, Alinhamento.Direita, true)]);
        p.Texto(Formato.DataHora(agora), alinhamento: Alinhamento.Centro, bold: true);

        // Duas assinaturas, cada uma sobre o seu título.
        foreach (string assinante in new[] { "Entregue Por", "Recebido Por" })
        {
            // Three feeds leave room to sign above each line.
            p.Avancar(3);
            p.Texto("________________________", alinhamento: Alinhamento.Centro);
            p.Texto(assinante, alinhamento: Alinhamento.Centro);
        }
        // Final feeds come before the QR or cut that Relatorio adds next.
        _ = p.Avancar(2);
    }
}
