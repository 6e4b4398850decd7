/*
 * Immutable records for a train, with three Carruagem and three Lugar values, and for its type
 * with three Lugarclasse values.
 */
namespace Sfb.Domain.Models;

public sealed record Comboio(int Id, int Numero, int Carruagem1, int Carruagem2, int Carruagem3, int Lugar1, int Lugar2, int Lugar3, int TiposcombioId);

public sealed record TiposComboio(int Id, string Nome, int Lugarclasse1, int Lugarclasse2, int Lugarclasse3);
