using Sfb.Domain.Abstractions;

namespace Sfb.Infrastructure.Data;

/// <summary>
///     Exportação completa da base de dados para um ficheiro SQLite em claro.
/// </summary>
public sealed class BaseDadosExport(SqliteDb db) : IExportarBaseDados
{
    /// <summary>
    /// Writes a decrypted copy using this PC's key. A relative destino is resolved against the
    /// current working directory.
    /// </summary>
    public async Task ExportarAsync(string destino, CancellationToken ct = default)
    {
        var caminho = Path.GetFullPath(destino);
        await using var connection = await db.AbrirAsync(ct);
        await CifragemBaseDados.ExportarEmClaroAsync(connection, caminho, db.Chave, ct);
    }
}
