namespace Sfb.Domain.Abstractions;

/// <summary>Quem assina um registo de log; é pedido à interface <see cref="IOperadorAtual"/>.</summary>
public sealed record OperadorLog(int Id, string Nome);
