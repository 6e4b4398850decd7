using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Printing;

/// <summary>
/// Imprime o relatório que <see cref="IReportPrinter"/> descreve, com o layout de
/// <see cref="ReportLayout"/> e o logótipo da empresa no cabeçalho.
/// </summary>
public sealed class ReportPrinter(IThermalPrinter impressora, ContextoImpressao contexto)
    : IReportPrinter
{
    /// <summary>Altura, em pontos, da tira do logótipo no cabeçalho do relatório.</summary>
    public const int AlturaLogo = 80;

    public async Task ImprimirAsync(RelatorioImpressao relatorio, CancellationToken ct = default)
    {
        var (_, empresa, largura) = await contexto.LerAsync(ct);
        // AlturaLogo limits the header strip height. Tickets pass no height.
        var logo = contexto.Logos.Termico(empresa.Abrev, ContextoImpressao.Pontos(largura),
            AlturaLogo);
        var bytes = ReportLayout.Relatorio(relatorio, empresa, logo, contexto.Clock.Agora, largura);
        // Trim drops the space left when Titulo or Referencia is empty.
        await impressora.ImprimirAsync(bytes, $"{relatorio.Titulo} {relatorio.Referencia}".Trim(), ct);
    }
}
