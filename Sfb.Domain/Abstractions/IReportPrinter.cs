using Sfb.Domain.Models;

namespace Sfb.Domain.Abstractions;

/// <summary>A impressão dos relatórios (extrato diário, lista de bilhetes, recibo de depósito).</summary>
public interface IReportPrinter
{
    /// <summary>
    /// A impressão de qualquer destes relatórios. O título e o nome por que fica gravado saem do
    /// próprio <see cref="RelatorioImpressao"/>.
    /// </summary>
    Task ImprimirAsync(RelatorioImpressao relatorio, CancellationToken ct = default);
}
