namespace Sfb.Domain.Abstractions;

/// <summary>
/// A impressora térmica da máquina, para os documentos que não passam pela <see cref="ITicketPrinter"/>.
/// </summary>
public interface IThermalPrinter
{
    /// <summary>
    /// O estado da impressora.
    /// </summary>
    Task<EstadoImpressora> EstadoAsync(CancellationToken ct = default);

    /// <summary>
    /// Envia os <paramref name="dados"/> em bruto para a impressora.
    /// </summary>
    Task ImprimirAsync(byte[] dados, string documento, CancellationToken ct = default);

    /// <summary>As impressoras instaladas no computador.</summary>
    IReadOnlyList<string> Instaladas();
}
