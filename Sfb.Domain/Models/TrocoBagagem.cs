/*
 * Immutable record pairing a string Troco with an integer Distancia under an Id.
 */
namespace Sfb.Domain.Models;

public sealed record TrocoBagagem(int Id, string Troco, int Distancia);
