/*
 * Immutable data records for a product, a company and two ticket layouts, whose fields are mostly
 * ready-made text; both ticket records may carry a card movement, which defaults to null.
 */
using Sfb.Domain.Cartoes;

namespace Sfb.Domain.Models;

public sealed record Produto(int Id, string Nome);

public sealed record Empresa(int Id, string Abrev, string Nome, string Nif, string Cabecalho);

/// <summary>
/// Tipo lets this one record describe several ticket kinds; the baggage record has no such field.
/// </summary>
public sealed record BilhetePassageiroImpressao(
    TipoBilhete Tipo, // "Passageiro" / "Bagagem"
    string Numero,
    string Comboio,
    string DataViagem, // já formatada (dd/MM/yyyy HH:mm ou similar)
    string Partida, // HH:mm (ou boarding)
    string FormaPagamento,
    string Passageiro,
    double Valor,
    string Origem,
    string Destino,
    string Carruagem,
    string Classe,
    string Lugar,
    string TipoPassageiro,
    string Genero,
    MovimentoCartao? Movimento = null
);

/// <summary>
/// Troco is text while Valor and Peso are doubles, so change must be formatted before construction.
/// </summary>
public sealed record BilheteBagagemImpressao(
    string Numero,
    string Comboio,
    string DataViagem,
    string Partida,
    string FormaPagamento,
    string Passageiro,
    double Valor,
    string Troco,
    string Produto,
    string Observacao,
    string Classe,
    double Peso,
    MovimentoCartao? Movimento = null
);
