/*
 * Same shape as TrocoExpresso, but the last field is a ClasseId where TrocoExpresso has a
 * TipoexpressoId.
 */
namespace Sfb.Domain.Models;

public sealed record TrocoPassageiro(int Id, double Valor, int EstacaoOrigem, int EstacaoDestino, int ClasseId);
