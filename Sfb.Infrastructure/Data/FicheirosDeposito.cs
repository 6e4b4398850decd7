using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Data;

/// <summary>
/// Os documentos de um depósito vão para <c>depositos/&lt;uuid&gt;/</c> no PC.
/// Caminhos construídos aqui: o uuid é um Guid.
/// </summary>
public sealed class FicheirosDeposito(AppPaths paths) : IFicheirosDeposito
{
    public async Task<NovoDeposito> CopiarAsync(NovoDeposito deposito, CancellationToken ct = default)
    {
        // A uuid that is not a Guid throws here, before any folder is created.
        var pasta = Pasta(deposito.Uuid);
        Directory.CreateDirectory(pasta);

        bool naPasta(string caminho) =>
            Path.GetFullPath(caminho).StartsWith(pasta + Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase);

        // `caminho` do que já vem dentro do nosso depositos\ é devolvido como está.
        async Task<string> copiar(string origem, string nome)
        {
            var destino = Path.Combine(pasta, nome);
            // A file already inside this deposit's folder is returned unchanged, so saving again
            // does not copy a file onto itself. The match ignores case.
            if (naPasta(origem))
            {
                return origem;
            }
            await using var de = File.OpenRead(origem);
            // File.Create overwrites any file of the same name already there.
            await using var para = File.Create(destino);
            await de.CopyToAsync(para, ct);
            return destino;
        }

        var comprovativo = await copiar(
            deposito.ComprovativoCaminho, "comprovativo" + Path.GetExtension(deposito.ComprovativoCaminho));

        var anexos = new List<AnexoDeposito>();
        for (var i = 0; i < deposito.Anexos.Count; i++)
        {
            var a = deposito.Anexos[i];
            // The index prefix keeps attachments with equal names apart, e.g. anexo0_a.pdf and
            // anexo1_a.pdf. A new file skips indices whose name is already taken in the folder.
            var n = i;
            while (!naPasta(a.Caminho) && File.Exists(Path.Combine(pasta, $"anexo{n}_{Path.GetFileName(a.Caminho)}")))
            {
                n++;
            }
            anexos.Add(a with { Caminho = await copiar(a.Caminho, $"anexo{n}_{Path.GetFileName(a.Caminho)}") });
        }

        return deposito with { ComprovativoCaminho = comprovativo, Anexos = anexos };
    }

    /// <summary>Apaga a pasta de um depósito, e os seus ficheiros. Falhas ignoradas.</summary>
    public Task ApagarAsync(string uuid, CancellationToken ct = default)
    {
        // An invalid uuid also ends here, through the ArgumentException from Pasta.
        try
        {
            var pasta = Pasta(uuid);
            if (Directory.Exists(pasta))
            {
                Directory.Delete(pasta, recursive: true);
            }
        }
        catch (Exception ex) when (ex is IOException or UnauthorizedAccessException or ArgumentException)
        {
        }
        return Task.CompletedTask;
    }

    private string Pasta(string uuid)
    {
        if (!Guid.TryParse(uuid, out _))
        {
            throw new ArgumentException("uuid inválido", nameof(uuid));
        }
        return Path.GetFullPath(Path.Combine(paths.Depositos, uuid));
    }
}
