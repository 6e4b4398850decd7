/*
 * Immutable record holding an Id with Numero and Nome, where Numero is kept as a string rather
 * than a number.
 */
namespace Sfb.Domain.Models;

public sealed record Conta(int Id, string Numero, string Nome);
