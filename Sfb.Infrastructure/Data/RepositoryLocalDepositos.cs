/*
 * Keeps pending bank deposits in a local SQLite table. GuardarAsync packs the deposit data into a
 * JSON payload column, stored next to the receipt path and a JSON array of attachments, and marks
 * the row 'pendente'. PendentesAsync reads those rows back through DeLinha, and RemoverAsync drops
 * them by uuid.
 */
using System.Globalization;
using System.Text.Json.Nodes;
using Dapper;
using Microsoft.Data.Sqlite;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Common;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Data;

public sealed class RepositoryLocalDepositos : IRepositoryLocalDepositos
{
    private SqliteDb _db;
    private IClock _clock;

    public RepositoryLocalDepositos(SqliteDb db, IClock clock)
    {
        _db = db;
        _clock = clock;
    }

    public async Task GuardarAsync(NovoDeposito deposito, CancellationToken ct = default)
    {
        await using SqliteConnection connection = await _db.AbrirAsync(ct);
        // INSERT OR IGNORE makes SQLite skip, without error, a row that would break a uniqueness
        // or not-null constraint. criado_em is the injected clock's time in round-trip "O" format.
        string sql = "INSERT OR IGNORE INTO depositos_pendentes (uuid, payload, comprovativo_path, anexos, estado, criado_em)\r\nVALUES (@uuid, @payload, @comprovativo, @anexos, 'pendente', @criado)";
        var param = new
        {
            uuid = deposito.Uuid,
            payload = Payload(deposito).ToJsonString(),
            comprovativo = deposito.ComprovativoCaminho,
            anexos = new JsonArray(deposito.Anexos.Select((AnexoDeposito a) => (JsonNode)new JsonObject
            {
                ["path"] = a.Caminho,
                ["descricao"] = a.Descricao
            }).ToArray()).ToJsonString(),
            criado = _clock.Agora.ToString("O", CultureInfo.InvariantCulture)
        };
        CommandDefinition command = new CommandDefinition(sql, param, null, null, null, CommandFlags.Buffered, ct);
        await connection.ExecuteAsync(command);
    }

    /// <summary>
    /// Returns only rows still in state 'pendente', lowest id first.
    /// </summary>
    public async Task<IReadOnlyList<NovoDeposito>> PendentesAsync(CancellationToken ct = default(CancellationToken))
    {
        await using SqliteConnection connection = await _db.AbrirAsync(ct);
        return await Linhas.ListarAsync(connection, "SELECT * FROM depositos_pendentes WHERE estado = 'pendente' ORDER BY id", DeLinha, null, null, ct);
    }

    /// <summary>
    /// Deletes every row with that uuid, whatever its estado. An unknown uuid deletes nothing and
    /// does not fail.
    /// </summary>
    public async Task RemoverAsync(string uuid, CancellationToken ct = default(CancellationToken))
    {
        await using SqliteConnection connection = await _db.AbrirAsync(ct);
        string sql = "DELETE FROM depositos_pendentes WHERE uuid = @uuid";
        var param = new
        {
            uuid
        };
        CommandDefinition command = new CommandDefinition(sql, param, null, null, null, CommandFlags.Buffered, ct);
        await connection.ExecuteAsync(command);
    }

    /// <summary>
    /// Serializes every deposit field except the receipt path and the attachments, which have their
    /// own columns. envios becomes a numeric array, for example [3, 7].
    /// </summary>
    private static JsonObject Payload(NovoDeposito d)
    {
        var obj = new JsonObject();
        obj["uuid"] = d.Uuid;
        obj["user_id"] = d.UserId;
        obj["conta_id"] = d.ContaId;
        obj["envios"] = new JsonArray(Enumerable.Select(d.Envios, (int e) => (JsonNode)e).ToArray());
        obj["valor"] = d.Valor;
        obj["datadeposito"] = d.Datadeposito;
        obj["numerotalao"] = d.Numerotalao;
        obj["depositante"] = d.Depositante;
        obj["detalhe"] = d.Detalhe;
        return obj;
    }

    /// <summary>
    /// Rebuilds a NovoDeposito from a row and tolerates partial data. A payload that parses to
    /// something other than a JSON object becomes an empty one, and an absent anexos value is
    /// parsed as [] (a non-array value also becomes empty). Numbers for which Json yields no value
    /// fall back to 0, and missing texts fall back to "", except detalhe, which stays null.
    /// </summary>
    private static NovoDeposito DeLinha(IDictionary<string, object?> r)
    {
        var payload = System.Text.Json.Nodes.JsonNode.Parse(Linhas.Texto(r, "payload")) as System.Text.Json.Nodes.JsonObject ?? new System.Text.Json.Nodes.JsonObject();
        if (System.Text.Json.Nodes.JsonNode.Parse(Linhas.TextoOuNulo(r, "anexos") ?? "[]") is not System.Text.Json.Nodes.JsonArray anexos)
        {
            anexos = new System.Text.Json.Nodes.JsonArray();
        }
        string uuid = Linhas.Texto(r, "uuid");
        int userId = global::Sfb.Domain.Common.Json.Inteiro(payload["user_id"]).GetValueOrDefault();
        int contaId = global::Sfb.Domain.Common.Json.Inteiro(payload["conta_id"]).GetValueOrDefault();
        return new NovoDeposito(
            uuid, 
            userId, 
            contaId, 
            Enumerable.ToList(Enumerable.Select(payload["envios"] as System.Text.Json.Nodes.JsonArray ?? new System.Text.Json.Nodes.JsonArray(), (System.Text.Json.Nodes.JsonNode? e) => global::Sfb.Domain.Common.Json.Inteiro(e).GetValueOrDefault())), 
            global::Sfb.Domain.Common.Json.Numero(payload["valor"]).GetValueOrDefault(), 
            global::Sfb.Domain.Common.Json.TextoOuNulo(payload["datadeposito"]) ?? "", 
            global::Sfb.Domain.Common.Json.TextoOuNulo(payload["numerotalao"]) ?? "", 
            global::Sfb.Domain.Common.Json.TextoOuNulo(payload["depositante"]) ?? "", 
            global::Sfb.Domain.Common.Json.TextoOuNulo(payload["detalhe"]), 
            Linhas.Texto(r, "comprovativo_path"),
            Enumerable.ToList(Enumerable.Select(Enumerable.OfType<System.Text.Json.Nodes.JsonObject>(anexos), a => new AnexoDeposito(global::Sfb.Domain.Common.Json.TextoOuNulo(a["path"]) ?? "", global::Sfb.Domain.Common.Json.TextoOuNulo(a["descricao"]) ?? ""))));
    }
}
