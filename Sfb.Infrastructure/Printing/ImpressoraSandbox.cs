using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Printing;

/// <summary>
/// A <see cref="IThermalPrinter"/> de desenvolvimento, ligada com
/// <see cref="Config.ApiSandbox"/> a <c>1</c>.
///
/// <para>
/// Ligada, <see cref="ImprimirAsync"/> <b>não imprime</b>: entrega os bytes ao
/// <see cref="IPreVisualizacaoImpressao"/>, que mostra o talão no ecrã, e
/// <see cref="EstadoAsync"/> devolve <see cref="MensagemSandbox"/>.
/// Desligada, tudo segue para a impressora física (<paramref name="fisica"/>).
/// Sem pré-visualização registada, a opção fica inerte e continua a imprimir no papel.
/// </para>
/// </summary>
public sealed class ImpressoraSandbox(
    IThermalPrinter fisica,
    IRepositoryConfigs configs,
    IPreVisualizacaoImpressao previa) : IThermalPrinter
{
    public const string MensagemSandbox = "Pré-visualização no ecrã (sandbox)";

    public async Task<EstadoImpressora> EstadoAsync(CancellationToken ct = default)
        => await SandboxAsync(ct)
           && previa is not null
            ? new EstadoImpressora(true, MensagemSandbox)
            : await fisica.EstadoAsync(ct);

    public async Task ImprimirAsync(byte[] dados, string documento, CancellationToken ct = default)
    {
        var config = await configs.LerAsync(ct);
        // The width passed to the preview comes from this same config read. A null preview falls
        // through to paper.
        if (config?.ApiSandbox == 1 && previa is not null)
        {
            previa.Mostrar(dados, documento, config.PrintLargura);
            // Returning here means the physical printer never gets the bytes.
            return;
        }

        await fisica.ImprimirAsync(dados, documento, ct);
    }

    /// <summary>
    /// This always lists the physical printers, even in sandbox.
    /// </summary>
    public IReadOnlyList<string> Instaladas() => fisica.Instaladas();

    private async Task<bool> SandboxAsync(CancellationToken ct)
        => (await configs.LerAsync(ct))?.ApiSandbox == 1;
}
