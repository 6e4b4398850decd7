namespace Sfb.Domain.Abstractions;

/// <summary>
/// O que o <see cref="IRepositoryVendas"/> devolve depois de gravar uma venda: o <c>Id</c> do envio
/// na base local e o número da venda.
/// </summary>
public sealed record VendaRegistada(int Id, string Numero);
