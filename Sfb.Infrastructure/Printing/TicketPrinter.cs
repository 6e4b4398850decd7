using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Printing;

/// <summary>
/// O que as impressões partilham: a configuração, a empresa, a largura do papel
/// (80 mm por omissão), o relógio <see cref="IClock"/> e os logótipos.
/// </summary>
public sealed class ContextoImpressao(
    IRepositoryConfigs configs,
    IRepositoryGeral geral,
    Logos logos,
    IClock clock)
{
    /// <summary>Empresa de recurso quando a tabela não tem empresas.</summary>
    public static readonly Empresa EmpresaPadrao = new(1, "cfb",
        "Empresa Ferroviária Exemplo E.P.", "5000000000", "");

    public IClock Clock => clock;
    public Logos Logos => logos;

    public async Task<(Config Config, Empresa Empresa, int Largura)> LerAsync(CancellationToken ct)
    {
        var config = await configs.LerAsync(ct);
        var empresas = await geral.EmpresasAsync(ct);
        // Uses the configured company, else the first one, else EmpresaPadrao. A null config
        // matches no Id.
        var empresa = empresas.FirstOrDefault(e => e.Id == config?.EmpresaId)
                      ?? empresas.FirstOrDefault() ?? EmpresaPadrao;
        // 80 mm is used when there is no config.
        return (config, empresa, config?.PrintLargura ?? 80);
    }

    /// <summary>
    /// This uses the same EscPosBuilder.Para as the interpreter, so the logo width equals the paper
    /// dots.
    /// </summary>
    public static int Pontos(int larguraMm) => EscPosBuilder.Para(larguraMm).Pontos;
}

/// <summary>
/// Imprime os bilhetes de passageiro e de bagagem e o talão de teste na impressora
/// térmica, com o logótipo da empresa à largura do papel.
/// </summary>
public sealed class TicketPrinter(IThermalPrinter impressora, ContextoImpressao contexto)
    : ITicketPrinter
{
    public Task<EstadoImpressora> EstadoAsync(CancellationToken ct = default)
        => impressora.EstadoAsync(ct);

    public async Task ImprimirAsync(BilhetePassageiroImpressao bilhete, User? operador,
        CancellationToken ct = default)
    {
        // Config is read on every print, so a change of company or width applies to the next
        // ticket.
        var (_, empresa, largura) = await contexto.LerAsync(ct);
        // The logo gets the paper width in dots, not in mm.
        var logo = contexto.Logos.Termico(empresa.Abrev, ContextoImpressao.Pontos(largura));
        // The time is read once, at print time.
        var bytes = TicketLayout.Passageiro(bilhete, empresa, operador, logo, contexto.Clock.Agora, largura);
        await impressora.ImprimirAsync(bytes, $"Bilhete {bilhete.Numero}", ct);
    }

    public async Task ImprimirAsync(BilheteBagagemImpressao bilhete, User? operador,
        CancellationToken ct = default)
    {
        var (_, empresa, largura) = await contexto.LerAsync(ct);
        var logo = contexto.Logos.Termico(empresa.Abrev, ContextoImpressao.Pontos(largura));
        var bytes = TicketLayout.Bagagem(bilhete, empresa, operador, logo, contexto.Clock.Agora, largura);
        await impressora.ImprimirAsync(bytes, $"Bilhete {bilhete.Numero}", ct);
    }

    public async Task ImprimirTesteAsync(CancellationToken ct = default)
    {
        var (_, empresa, largura) = await contexto.LerAsync(ct);
        var logo = contexto.Logos.Termico(empresa.Abrev, ContextoImpressao.Pontos(largura));
        var bytes = TicketLayout.Teste(empresa, logo, contexto.Clock.Agora, largura);
        await impressora.ImprimirAsync(bytes, "Teste de impressão", ct);
    }
}
