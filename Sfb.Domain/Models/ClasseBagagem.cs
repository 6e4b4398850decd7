/*
 * Immutable record pairing an Id with a Classe label and a double Valor; two instances are equal
 * when all three values match.
 */
namespace Sfb.Domain.Models;

public sealed record ClasseBagagem(int Id, string Classe, double Valor);
