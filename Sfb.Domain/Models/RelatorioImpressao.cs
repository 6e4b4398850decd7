/*
 * Builds the printable data for a batch's closing report, taking the title from the ticket type
 * and grouping the batch items per report line.
 */
using System.Collections.Generic;
using Sfb.Domain.Common;
using Sfb.Domain.Fecho;

namespace Sfb.Domain.Models;

/// <summary>Dados prontos para a impressão do relatório de fecho.</summary>
public sealed record RelatorioImpressao(
    TipoBilhete Tipo,
    string Estacao,
    string Referencia,
    IReadOnlyList<GrupoRelatorio> Grupos,
    User Operador,
    int Despositivo)
{
    /// <summary>
    /// Throws ArgumentOutOfRangeException for a type other than the three mapped ones.
    /// </summary>
    public string Titulo => Tipo.Titulo();

    /// <summary>
    /// Station name comes from the response's estacao.nome, falling back to estacaoPadrao; a null
    /// reference prints as empty.
    /// </summary>
    public static RelatorioImpressao DeLote(EnvioPendente lote, string estacaoPadrao, User operador, int despositivo) =>
        new(lote.Tipo,
            Json.TextoOuNulo(lote.Resposta?["estacao"]?["nome"]) ?? estacaoPadrao,
            lote.Referencia ?? "",
            FechoRelatorio.AgruparItens(lote.Itens),
            operador,
            despositivo);
}
