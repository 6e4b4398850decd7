using Dapper;
using Microsoft.Data.Sqlite;
using System.Text;

namespace Sfb.Infrastructure.Data;

/// <summary>
/// Cifra e decifra o ficheiro da base de dados recorrendo à própria cifra do SQLite
/// (PRAGMA key / rekey), para que o backup e a exportação levem sempre os dados em claro.
/// </summary>
internal static class CifragemBaseDados
{
    // Todo o ficheiro SQLite começa por estes 16 bytes; uma base já cifrada não.
    private static readonly byte[] CabecalhoSqlite = Encoding.ASCII.GetBytes("SQLite format 3\0");

    /// <summary>
    /// A missing or zero-length file counts as Inexistente. Any other file is judged only by
    /// whether its first 16 bytes match the header, so any other content counts as Cifrado.
    /// </summary>
    public static EstadoFicheiro Estado(string caminho)
    {
        var info = new FileInfo(caminho);

        if (!info.Exists || info.Length == 0)
        {
            return EstadoFicheiro.Inexistente;
        }

        var cabecalho = new byte[CabecalhoSqlite.Length];
        // FileShare.ReadWrite lets the header be read while a connection still has the file open.
        using (var fs = new FileStream(caminho, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
        {
            fs.ReadExactly(cabecalho);
        }

        return cabecalho.AsSpan().SequenceEqual(CabecalhoSqlite) ? EstadoFicheiro.EmClaro : EstadoFicheiro.Cifrado;
    }

    /// <summary>
    /// Cifra o ficheiro em <paramref name="caminho"/> com a chave dada. No-op se já estiver cifrado.
    /// A base tem de estar decifrada e sem ligações (pools) abertas sobre o ficheiro.
    /// </summary>
    public static async Task<bool> GarantirCifradaAsync(string caminho, string chave, CancellationToken ct = default)
    {
        var temp = caminho + ".cifrar";
        // Clears leftovers from an interrupted run first, even when the method then returns
        // without doing anything.
        ApagarComAuxiliares(temp);

        if (Estado(caminho) != EstadoFicheiro.EmClaro)
        {
            // False means nothing was done: the file was already encrypted or did not exist.
            return false;
        }

        // A pooled connection would keep the file open, and the final File.Move over it would
        // fail.
        SqliteConnection.ClearAllPools();

        long versao;
        await using (var claro = new SqliteConnection(Ligacao(caminho)))
        {
            await claro.OpenAsync(ct);
            // Folds the WAL into the main file and leaves WAL mode, so File.Copy takes every
            // committed page from that one file.
            await claro.ExecuteAsync(new CommandDefinition("PRAGMA wal_checkpoint(TRUNCATE); PRAGMA journal_mode=DELETE;", cancellationToken: ct));
            // Kept to confirm that the encrypted copy holds the same schema version.
            versao = await claro.ExecuteScalarAsync<long>(new CommandDefinition("PRAGMA user_version;", cancellationToken: ct));
        }

        File.Copy(caminho, temp, overwrite: true);

        await using (var copia = new SqliteConnection(Ligacao(temp)))
        {
            await copia.OpenAsync(ct);
            // Rekey on an unkeyed database encrypts it. Quotes are doubled so the key stays one
            // string literal.
            await copia.ExecuteAsync(new CommandDefinition($"PRAGMA rekey = '{chave.Replace("'", "''")}';", cancellationToken: ct));
        }

        // The plain original is replaced only after the copy passes integrity and version checks.
        // If a check throws, the original is left as it was.
        await VerificarAsync(temp, chave, versao, ct);

        File.Move(temp, caminho, overwrite: true);
        // Stale -wal/-shm files from the plain database must not sit beside the encrypted one.
        ApagarAuxiliares(caminho);
        return true;
    }

    /// <summary>
    /// Exporta os dados de <paramref name="origem"/> para um ficheiro SQLite autónomo em
    /// <paramref name="destino"/>, decifrado e sem o token da API da card (que nunca sai do PC).
    /// Usa <c>VACUUM INTO</c>, que passa pela página de cifra e não toca na origem.
    /// </summary>
    public static async Task ExportarEmClaroAsync(SqliteConnection origem, string destino, string chave, CancellationToken ct = default)
    {
        var temp = destino + ".exportar";
        ApagarComAuxiliares(temp);

        try
        {
            // The copy can come out encrypted with the source's key. That case is handled below.
            await origem.ExecuteAsync(new CommandDefinition("VACUUM INTO @temp", new { temp }, cancellationToken: ct));

            if (CifragemBaseDados.Estado(temp) == EstadoFicheiro.Cifrado)
            {
                // Opened with the same key, then rekey '' writes the pages back unencrypted.
                await using var copia = new SqliteConnection(Ligacao(temp, chave));
                await copia.OpenAsync(ct);
                await copia.ExecuteAsync(new CommandDefinition(
                    "PRAGMA journal_mode=DELETE; PRAGMA rekey = '';", cancellationToken: ct));
            }

            // Whichever path was taken, only a file with the plain header goes on. Otherwise the
            // finally block deletes the temp.
            if (CifragemBaseDados.Estado(temp) != EstadoFicheiro.EmClaro)
            {
                throw new InvalidOperationException("The database export is not a plain SQLite file.");
            }

            await using (var copia = new SqliteConnection(Ligacao(temp)))
            {
                await copia.OpenAsync(ct);
                // The token is blanked in the copy only. The origin connection is never written
                // to.
                await copia.ExecuteAsync(new CommandDefinition("UPDATE configs SET card_api_token = '';", cancellationToken: ct));
            }

            // The destination is replaced only after every step has succeeded.
            File.Move(temp, destino, overwrite: true);
        }
        finally
        {
            ApagarComAuxiliares(temp);
        }
    }

    // Sem *Pooling* para não haver ligações por fechar a reter o ficheiro.
    internal static string Ligacao(string caminho, string? chave = null)
        => new SqliteConnectionStringBuilder { DataSource = caminho, Password = chave, Pooling = false }.ToString();

    // Numa cópia cifrada a chave só se valida de facto na primeira leitura das páginas.
    private static async Task VerificarAsync(string caminho, string chave, long versao, CancellationToken ct)
    {
        if (CifragemBaseDados.Estado(caminho) != EstadoFicheiro.Cifrado)
        {
            throw new InvalidOperationException("The database copy was not encrypted.");
        }

        await using var cifrada = new SqliteConnection(Ligacao(caminho, chave));
        await cifrada.OpenAsync(ct);

        var integridade = await cifrada.ExecuteScalarAsync<string>(new CommandDefinition("PRAGMA integrity_check;", cancellationToken: ct));
        var versaoEncriptada = await cifrada.ExecuteScalarAsync<long>(new CommandDefinition("PRAGMA user_version;", cancellationToken: ct));

        // A clean database makes integrity_check return the single row "ok".
        if (integridade != "ok" || versaoEncriptada != versao)
        {
            throw new InvalidOperationException(
                $"The encrypted database copy failed its check ({integridade}, version {versaoEncriptada}).");
        }
    }

    private static void ApagarComAuxiliares(string caminho)
    {
        if (File.Exists(caminho))
        {
            File.Delete(caminho);
        }

        ApagarAuxiliares(caminho);
    }

    private static void ApagarAuxiliares(string caminho)
    {
        foreach (var sufixo in new[] { "-wal", "-shm", "-journal" })
        {
            var ficheiro = caminho + sufixo;
            if (File.Exists(ficheiro))
            {
                File.Delete(ficheiro);
            }
        }
    }
}
