using System.Security.Cryptography;

namespace Sfb.Infrastructure.Seguranca;

/// <summary>
/// Dados cifrados com a chave do Windows do próprio utilizador (DPAPI do .NET).
/// Só o utilizador que cifrou consegue decifrar. Sem rede, sem A1, sem chave no
/// código — a cifra usa a "Master Key" que o Windows guarda em %AppData%.
/// </summary>
internal static class Dpapi
{
    /// <summary>
    /// Cifra e grava. O <c>entropia</c> é um segredo adicional que tem de ser
    /// fornecido outra vez para decifrar.
    /// </summary>
    public static async Task EscreverAsync(
        string caminho, byte[] dados, byte[] entropia,
        DataProtectionScope scope = DataProtectionScope.CurrentUser,
        CancellationToken ct = default)
    {
        var cifrado = ProtectedData.Protect(dados, entropia, scope);
        // GetFullPath comes first so that a bare file name still resolves to a parent folder that
        // can be created.
        Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(caminho))!);
        var temp = caminho + ".tmp";
        await File.WriteAllBytesAsync(temp, cifrado, ct).ConfigureAwait(false);
        // The data goes to ".tmp" first and is then moved over the target, so the existing file is
        // replaced in one step and not overwritten partway.
        File.Move(temp, caminho, overwrite: true);
    }

    /// <summary>Decifra; devolve <c>null</c> se o ficheiro não existir.</summary>
    public static async Task<byte[]?> LerAsync(
        string caminho, byte[] entropia,
        DataProtectionScope scope = DataProtectionScope.CurrentUser,
        CancellationToken ct = default)
    {
        if (!File.Exists(caminho))
            return null;

        var cifrado = await File.ReadAllBytesAsync(caminho, ct).ConfigureAwait(false);
        // The entropy and scope must match the ones used in EscreverAsync, or Unprotect throws.
        return ProtectedData.Unprotect(cifrado, entropia, scope);
    }
}
