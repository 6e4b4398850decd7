/*
 * Sets the printer by name with an empty network address, prints a test ticket and reads back the
 * job's name file and raw bytes. It then checks the state given by a status file, and the failures
 * for a name that has no folder. The folder is named after the station id, and finally removes it
 * even when an assertion fails.
 */
using Sfb.Domain.Abstractions;
using Sfb.Infrastructure.Printing;
using Xunit;

namespace Sfb.Infrastructure.Tests;

/// <summary>
/// Printing through the system spooler by printer name (no network address), here on the
/// winspool stand-in: a printer is a folder under /tmp/sfb-spool and each job a file in it.
/// </summary>
public class SpoolerTests
{
    [Fact]
    public async Task Imprimir_pelo_nome_da_impressora_no_spooler()
    {
        await using var a = await Ambiente.AtivoAsync();
        var nome = "Termica " + a.EstacaoId;
        var pasta = Path.Combine("/tmp/sfb-spool", nome);
        Directory.CreateDirectory(pasta);
        try
        {
            var configs = a.Get<IRepositoryConfigs>();
            await configs.GuardarAsync((await configs.LerAsync()) with { PrintNome = nome, PrintEndereco = "" });
            var tickets = a.Get<ITicketPrinter>();
            Assert.True((await tickets.EstadoAsync()).Pronta);

            await tickets.ImprimirTesteAsync();

            Assert.Equal("Teste de impressão", File.ReadAllText(Path.Combine(pasta, "job-000001.name")));
            // The raw job is parsed back into ticket elements, so the text can be searched across
            // each line's segments.
            var talao = EscPosInterpretador.Interpretar(File.ReadAllBytes(Path.Combine(pasta, "job-000001.raw")), 80);
            Assert.Contains(talao.Elementos.OfType<LinhaTalao>(),
                l => string.Concat(l.Segmentos.Select(s => s.Texto)).Contains("Teste de impressão"));

            // EstadoAsync reads a status file in the printer folder. This value must be reported
            // as not ready, with the no-paper message.
            File.WriteAllText(Path.Combine(pasta, "status"), "0x10");
            Assert.Equal(new EstadoImpressora(false, "Impressora sem papel"), await tickets.EstadoAsync());

            // A name with no matching folder makes the state not ready and makes printing throw
            // IOException.
            await configs.GuardarAsync((await configs.LerAsync()) with { PrintNome = "Nao existe " + a.EstacaoId });
            Assert.Equal(new EstadoImpressora(false, "Impressora não encontrada: Nao existe " + a.EstacaoId), await tickets.EstadoAsync());
            await Assert.ThrowsAsync<IOException>(() => tickets.ImprimirTesteAsync());
        }
        finally
        {
            Directory.Delete(pasta, recursive: true);
        }
    }
}
