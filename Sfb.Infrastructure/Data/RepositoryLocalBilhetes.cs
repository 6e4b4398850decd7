/*
 * Stores sold tickets of three kinds in per-type SQLite tables and reads them back as JSON. A
 * ticket's ToJson output drives the insert: its property names become the column list and the
 * parameter names, and TipoDe chooses the table. Reading goes the other way, with ParaJson turning
 * each row into a JsonObject. ResumoAsync totals the count and the value of one table.
 */
using System.Data;
using System.Globalization;
using System.Text.Json;
using System.Text.Json.Nodes;
using Dapper;
using Microsoft.Data.Sqlite;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Data;

public sealed class RepositoryLocalBilhetes : IRepositoryLocalBilhetes
{
    private SqliteDb _db;
    public RepositoryLocalBilhetes(SqliteDb db)
    {
        _db = db;
    }

    /// <summary>
    /// Maps the runtime ticket class to its TipoBilhete. Any other implementation of IBilhete
    /// throws ArgumentException, which in InserirAsync happens before the SQL is executed.
    /// </summary>
    public static TipoBilhete TipoDe(IBilhete bilhete)
    {
        TipoBilhete result;
        switch (bilhete)
        {
            case BilheteRegular:
                result = TipoBilhete.Regular;
                break;
            case BilheteExpresso:
                result = TipoBilhete.Expresso;
                break;
            case BilheteBagagem:
                result = TipoBilhete.Bagagem;
                break;
            default:
                throw new ArgumentException("Unknown ticket type " + bilhete.GetType().Name, "bilhete");
        }
        return result;
    }

    public async Task<int> GuardarAsync(IBilhete bilhete, CancellationToken ct = default(CancellationToken))
    {
        await using SqliteConnection connection = await _db.AbrirAsync(ct);
        return await InserirAsync(connection, null, bilhete, null, ct);
    }

    internal static Task<int> InserirAsync(SqliteConnection connection, SqliteTransaction? tx, IBilhete bilhete, string? numero, CancellationToken ct)
    {
        JsonObject payload = bilhete.ToJson();
        payload.Remove("id");
        if (numero != null)
        {
            payload["numero"] = numero;
        }
        DynamicParameters prms = new DynamicParameters();
        foreach (var item in payload)
        {
            string key = item.Key;
            JsonNode? value = item.Value;
            prms.Add(key, Valor(value));
        }
        List<string> colunas = payload.Select(c => c.Key).ToList();
        string sql = $"INSERT INTO {TipoDe(bilhete).Tabela()} ({string.Join(", ", colunas)}) " +
                         $"VALUES ({string.Join(", ", colunas.Select(n => "@" + n))}); SELECT last_insert_rowid();";
        return connection.ExecuteScalarAsync<int>(new CommandDefinition(sql, prms, tx, null, null, CommandFlags.Buffered, ct));
    }

    public async Task<IReadOnlyList<JsonObject>> ListarAsync(TipoBilhete tipo, CancellationToken ct = default(CancellationToken))
    {
        await using SqliteConnection connection = await _db.AbrirAsync(ct);
        return await Linhas.ListarAsync(connection, "SELECT * FROM " + tipo.Tabela() + " ORDER BY id", ParaJson, null, null, ct);
    }

    /// <summary>
    /// An aggregate query without GROUP BY yields exactly one row even for an empty table, so index
    /// 0 exists. COALESCE turns the NULL sum of zero rows into 0, which gives (0, 0).
    /// </summary>
    public async Task<ResumoVendas> ResumoAsync(TipoBilhete tipo, CancellationToken ct = default(CancellationToken))
    {
        await using SqliteConnection connection = await _db.AbrirAsync(ct);
        IReadOnlyList<ResumoVendas> resumos = await Linhas.ListarAsync(connection, "SELECT COUNT(*) AS quant, COALESCE(SUM(valor), 0) AS valor FROM " + tipo.Tabela(), (IDictionary<string, object> r) => new ResumoVendas(Linhas.Int(r, "quant"), Linhas.Real(r, "valor")), null, null, ct);
        return resumos[0];
    }

    /// <summary>
    /// Converts a JSON value to a Dapper parameter value by trying string, int, long and then
    /// double, so the first type that fits wins. Anything else, such as objects, arrays or
    /// booleans, is stored as its JSON text.
    /// </summary>
    private static object? Valor(JsonNode? node)
    {
        if (node == null)
        {
            return null;
        }
        if (node is JsonValue va)
        {
            if (va.TryGetValue<string>(out string? texto))
            {
                return texto;
            }
            if (va.TryGetValue<int>(out int inteiro))
            {
                return inteiro;
            }
            if (va.TryGetValue<long>(out long longo))
            {
                return longo;
            }
            if (va.TryGetValue<double>(out double real))
            {
                return real;
            }
        }
        return node.ToJsonString();
    }

    /// <summary>
    /// Builds one JsonObject per row and keeps the column names as keys. SQLite's long, double and
    /// string values map directly, NULL becomes JSON null, and any other value is stored as its
    /// invariant-culture string.
    /// </summary>
    internal static JsonObject ParaJson(IDictionary<string, object?> row)
    {
        JsonObject result = new JsonObject();
        foreach (KeyValuePair<string, object?> item in row)
        {
            object? value = item.Value;
            string key = item.Key;
            result[key] = ((value == null || value is DBNull) ? null : (value switch
            {
                long v => JsonValue.Create(v),
                double v => JsonValue.Create(v),
                string v => JsonValue.Create(v),
                _ => JsonValue.Create(Convert.ToString(value, CultureInfo.InvariantCulture)),
            }));
        }
        return result;
    }
}
