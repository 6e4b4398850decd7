/*
 * Immutable record whose Hora is a plain string, so no time parsing or validation happens here.
 */
namespace Sfb.Domain.Models;

public sealed record Horario(int Id, string Hora);
