using Dapper;
using Microsoft.Extensions.Logging;
using Microsoft.Extensions.Logging.Abstractions;
using Sfb.Domain.Abstractions;
using System.Globalization;
using System.Text;

namespace Sfb.Infrastructure.Data;

/// <summary>
/// Escreve em <c>logs</c> e envia para o ficheiro do host. O log não é o negócio:
/// uma falha aqui nunca deita abaixo a operação que o pediu.
/// </summary>
public sealed class LogWriter(SqliteDb db, IClock clock, IOperadorAtual? operador = null, ILogger<LogWriter>? logger = null) : ILogWriter
{
    private readonly ILogger _logger = logger ?? NullLogger<LogWriter>.Instance;

    public async Task LogAsync(string titulo, string detalhe, bool falha = false, CancellationToken ct = default)
    {
        // O operador de agora, não o de quando o log chega: gravar é um await e o
        // utilizador pode sair (ou entrar) pelo meio. Falta de sessão regista dono vazio.
        var quem = operador?.OperadorLog;

        if (falha)
        {
            // The host log is written before the database, so the entry survives a failed insert.
            _logger.LogWarning("{Titulo} [{Operador}]: {Detalhe}", titulo, quem?.Nome, detalhe);
        }
        else
        {
            _logger.LogInformation("{Titulo} [{Operador}]: {Detalhe}", titulo, quem?.Nome, detalhe);
        }

        try
        {
            await using var connection = await db.AbrirAsync(ct);
            // Data is stored as round-trip "O" text, so its leading day compares as text against
            // the yyyy-MM-dd bounds in PesquisarAsync.
            await connection.ExecuteAsync(new CommandDefinition(
                """
                INSERT INTO logs (titulo, detalhe, data, user_id, operador, falha)
                VALUES (@titulo, @detalhe, @data, @userId, @nome, @falha)
                """,
                new
                {
                    titulo,
                    detalhe,
                    data = clock.Agora.ToString("O", CultureInfo.InvariantCulture),
                    userId = quem?.Id,
                    nome = quem?.Nome,
                    falha = falha ? 1 : 0,
                }, cancellationToken: ct));
        }
        catch (Exception ex) when (ex is not OperationCanceledException)
        {
            // Cancellation still propagates. Any other failure is only logged.
            _logger.LogError(ex, "Could not write the logs table");
        }
    }

    public Task<IReadOnlyList<LogEntrada>> RecentesAsync(int limite = 200, CancellationToken ct = default)
        => PesquisarAsync(new FiltroLogs(Limite: limite), ct);

    public async Task<IReadOnlyList<LogEntrada>> PesquisarAsync(FiltroLogs filtro, CancellationToken ct = default)
    {
        // "1 = 1" lets every optional filter below be appended with AND.
        var sql = new StringBuilder("SELECT * FROM logs WHERE 1 = 1");
        var param = new DynamicParameters();

        if (!string.IsNullOrWhiteSpace(filtro.Titulo))
        {
            // Igualdade exata: o título vem do catálogo e o conjunto é fechado.
            sql.Append(" AND titulo = @titulo");
            param.Add("titulo", filtro.Titulo);
        }

        if (filtro.De is { } de)
        {
            // A bare day sorts before any instant on that day, so De includes its whole day.
            sql.Append(" AND data >= @de");
            param.Add("de", de.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture));
        }
        if (filtro.Ate is { } ate)
        {
            // Inclui o dia inteiro de Ate: o instante `O` tem horas, por isso a
            // comparação não pode ser pela igualdade do dia.
            sql.Append(" AND data < @ate");
            param.Add("ate", ate.AddDays(1).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture));
        }

        if (!string.IsNullOrWhiteSpace(filtro.Texto))
        {
            sql.Append(" AND (titulo LIKE @texto OR detalhe LIKE @texto OR operador LIKE @texto)");
            // Trimmed and wrapped in % to match anywhere. SQLite's LIKE ignores case only for
            // ASCII letters.
            param.Add("texto", "%" + filtro.Texto.Trim() + "%");
        }

        if (filtro.SoFalhas)
        {
            sql.Append(" AND falha = 1");
        }

        // Newest first by id. The limit applies after all filters.
        sql.Append(" ORDER BY id DESC LIMIT @limite");
        param.Add("limite", filtro.Limite);

        await using var connection = await db.AbrirAsync(ct);
        return await Linhas.ListarAsync(connection, sql.ToString(), Mapear, param, ct: ct);
    }

    public async Task<IReadOnlyList<string>> CategoriasAsync(CancellationToken ct = default)
    {
        await using var connection = await db.AbrirAsync(ct);
        var rows = await connection.QueryAsync<string>(new CommandDefinition(
            "SELECT DISTINCT titulo FROM logs WHERE titulo IS NOT NULL AND titulo <> '' ORDER BY titulo",
            cancellationToken: ct));
        return rows.ToList();
    }

    public async Task<int> LimparAsync(CancellationToken ct = default)
    {
        await using var connection = await db.AbrirAsync(ct);
        // Returns the number of rows deleted.
        return await connection.ExecuteAsync(new CommandDefinition("DELETE FROM logs", cancellationToken: ct));
    }

    private static LogEntrada Mapear(IDictionary<string, object?> r)
    {
        // A user_id read as 0 is exposed as null, meaning no operator.
        var userId = Linhas.Int(r, "user_id");
        return new(
            Linhas.Int(r, "id"),
            Linhas.Texto(r, "titulo"),
            Linhas.Texto(r, "detalhe"),
            DateTimeOffset.TryParse(Linhas.Texto(r, "data"), CultureInfo.InvariantCulture, out var data) ? data : default,
            userId == 0 ? null : userId,
            Linhas.TextoOuNulo(r, "operador"),
            Linhas.Int(r, "falha") == 1);
    }
}
