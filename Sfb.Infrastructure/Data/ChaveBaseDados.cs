using System.Security.Cryptography;
using System.Text;
using Sfb.Infrastructure.Seguranca;

namespace Sfb.Infrastructure.Data;

/// <summary>
///     Chave por PC da base de dados, guardada no disco dentro de um segredo DPAPI. Assim, copiar o ficheiro da base
///     para outro computador não permite abri-la sem a chave correspondente.
/// </summary>
internal static class ChaveBaseDados
{
    private static readonly byte[] Entropia = Encoding.ASCII.GetBytes("SFB.sfbwin.bd.v1");

    /// <summary>
    /// Returns the 64-character hex key. It is created and stored only when there is neither a key
    /// file nor an encrypted database.
    /// </summary>
    public static string Obter(AppPaths paths)
    {
        byte[]? guardada;
        try
        {
            // LocalMachine scope lets any user of this PC decrypt the file. On another PC it
            // throws CryptographicException.
            guardada = Dpapi.LerAsync(paths.ChaveBaseDados, Entropia, DataProtectionScope.LocalMachine).GetAwaiter().GetResult();
        }
        catch (CryptographicException erro)
        {
            throw new BaseDadosIlegivelException("The database key file cannot be decrypted on this PC.", erro);
        }

        if (guardada != null)
        {
            var texto = Encoding.ASCII.GetString(guardada);
            // 32 bytes as hex give exactly 64 characters, so any other content means the file is
            // damaged.
            return texto.Length == 64 && texto.All(char.IsAsciiHexDigit)
                ? texto
                : throw new BaseDadosIlegivelException("The database key file is corrupted.");
        }

        // Sem chave e sem base cifrada: primeiro arranque (ou a aplicação nunca cifrou esta base).
        if (CifragemBaseDados.Estado(paths.BaseDados) == EstadoFicheiro.Cifrado)
        {
            // Creating a new key here would leave the existing encrypted file permanently
            // unreadable, so it fails instead.
            throw new BaseDadosIlegivelException("The database is encrypted and its key file is missing.");
        }

        // Convert.ToHexString yields 64 uppercase hex characters, which passes the check applied
        // on the next read.
        var chave = Convert.ToHexString(RandomNumberGenerator.GetBytes(32));
        Dpapi.EscreverAsync(paths.ChaveBaseDados, Encoding.ASCII.GetBytes(chave), Entropia, DataProtectionScope.LocalMachine)
            .GetAwaiter().GetResult();
        return chave;
    }
}

public sealed class BaseDadosIlegivelException(string mensagem, Exception? inner = null)
    : Exception(mensagem, inner);
