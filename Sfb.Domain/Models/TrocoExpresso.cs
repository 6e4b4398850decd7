/*
 * Immutable record holding a Valor for an EstacaoOrigem and EstacaoDestino pair, both integers,
 * plus a TipoexpressoId.
 */
namespace Sfb.Domain.Models;

public sealed record TrocoExpresso(int Id, double Valor, int EstacaoOrigem, int EstacaoDestino, int TipoexpressoId);
