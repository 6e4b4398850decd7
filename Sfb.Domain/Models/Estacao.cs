/*
 * Immutable record of an Id and a Nome; equality compares both values, not references.
 */
namespace Sfb.Domain.Models;

public sealed record Estacao(int Id, string Nome);
