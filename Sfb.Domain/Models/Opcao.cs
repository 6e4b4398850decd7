/*
 * Immutable record of an Id and a Nome, compared by value like the other models.
 */
namespace Sfb.Domain.Models;

public sealed record Opcao(int Id, string Nome);
