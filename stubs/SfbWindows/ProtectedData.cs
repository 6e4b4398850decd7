// Stand-in for Windows DPAPI (System.Security.Cryptography.ProtectedData, Windows only) on other
// systems: the same members Sfb.Infrastructure calls. Data is sealed with AES-GCM under a key of
// the scope: CurrentUser uses a random key kept in a file only the user may read
// ($SFB_DPAPI_DIR or ~/.local/share/sfb-dpapi/user.key); LocalMachine derives its key from the
// machine id (/etc/machine-id), so any user of this machine can unseal it and no other machine
// can. The optional entropy is bound in as associated data: a wrong entropy, scope, key or a
// damaged blob throws CryptographicException, as DPAPI does.
using System.Security.Cryptography;
using System.Text;

namespace System.Security.Cryptography;

public enum DataProtectionScope
{
    CurrentUser = 0,
    LocalMachine = 1,
}

public static class ProtectedData
{
    private const byte Versao = 1;
    private const int TamanhoNonce = 12;
    private const int TamanhoTag = 16;
    private static readonly object Trinco = new();

    public static byte[] Protect(byte[] userData, byte[]? optionalEntropy, DataProtectionScope scope)
    {
        ArgumentNullException.ThrowIfNull(userData);
        var chave = Chave(scope);
        var nonce = RandomNumberGenerator.GetBytes(TamanhoNonce);
        var cifrado = new byte[userData.Length];
        var tag = new byte[TamanhoTag];
        using (var aes = new AesGcm(chave, TamanhoTag))
            aes.Encrypt(nonce, userData, cifrado, tag, Associados(optionalEntropy, scope));

        var blob = new byte[2 + TamanhoNonce + TamanhoTag + cifrado.Length];
        blob[0] = Versao;
        blob[1] = (byte)scope;
        nonce.CopyTo(blob, 2);
        tag.CopyTo(blob, 2 + TamanhoNonce);
        cifrado.CopyTo(blob, 2 + TamanhoNonce + TamanhoTag);
        return blob;
    }

    public static byte[] Unprotect(byte[] encryptedData, byte[]? optionalEntropy, DataProtectionScope scope)
    {
        ArgumentNullException.ThrowIfNull(encryptedData);
        if (encryptedData.Length < 2 + TamanhoNonce + TamanhoTag || encryptedData[0] != Versao
            || encryptedData[1] != (byte)scope)
            throw new CryptographicException("The data is invalid.");

        var nonce = encryptedData.AsSpan(2, TamanhoNonce);
        var tag = encryptedData.AsSpan(2 + TamanhoNonce, TamanhoTag);
        var cifrado = encryptedData.AsSpan(2 + TamanhoNonce + TamanhoTag);
        var claro = new byte[cifrado.Length];
        using var aes = new AesGcm(Chave(scope), TamanhoTag);
        // AuthenticationTagMismatchException derives from CryptographicException.
        aes.Decrypt(nonce, cifrado, tag, claro, Associados(optionalEntropy, scope));
        return claro;
    }

    private static byte[] Associados(byte[]? entropia, DataProtectionScope scope) =>
        [(byte)scope, .. entropia ?? []];

    private static byte[] Chave(DataProtectionScope scope) =>
        scope == DataProtectionScope.LocalMachine ? ChaveMaquina() : ChaveUtilizador();

    private static byte[] ChaveMaquina()
    {
        string id = "";
        foreach (var ficheiro in new[] { "/etc/machine-id", "/var/lib/dbus/machine-id" })
        {
            if (File.Exists(ficheiro))
            {
                id = File.ReadAllText(ficheiro).Trim();
                if (id.Length > 0) break;
            }
        }
        if (id.Length == 0)
            id = Environment.MachineName;
        return HKDF.DeriveKey(HashAlgorithmName.SHA256, Encoding.UTF8.GetBytes(id), 32,
            Encoding.ASCII.GetBytes("sfb-dpapi-machine"), Encoding.ASCII.GetBytes("LocalMachine"));
    }

    private static byte[] ChaveUtilizador()
    {
        var pasta = Environment.GetEnvironmentVariable("SFB_DPAPI_DIR");
        if (string.IsNullOrEmpty(pasta))
            pasta = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData,
                Environment.SpecialFolderOption.Create), "sfb-dpapi");
        var caminho = Path.Combine(pasta, "user.key");
        lock (Trinco)
        {
            if (File.Exists(caminho))
            {
                var guardada = File.ReadAllBytes(caminho);
                if (guardada.Length != 32)
                    throw new CryptographicException("The user key file is damaged.");
                return guardada;
            }

            Directory.CreateDirectory(pasta);
            var chave = RandomNumberGenerator.GetBytes(32);
            var temp = caminho + "." + Environment.ProcessId + ".tmp";
            using (var f = new FileStream(temp, new FileStreamOptions
            {
                Mode = FileMode.CreateNew,
                Access = FileAccess.Write,
                UnixCreateMode = OperatingSystem.IsWindows() ? null : UnixFileMode.UserRead | UnixFileMode.UserWrite,
            }))
                f.Write(chave);
            try
            {
                // Another process may have made the key first: keep theirs.
                File.Move(temp, caminho, overwrite: false);
            }
            catch (IOException) when (File.Exists(caminho))
            {
                File.Delete(temp);
                return ChaveUtilizadorExistente(caminho);
            }
            return chave;
        }
    }

    private static byte[] ChaveUtilizadorExistente(string caminho)
    {
        var guardada = File.ReadAllBytes(caminho);
        return guardada.Length == 32 ? guardada : throw new CryptographicException("The user key file is damaged.");
    }
}
