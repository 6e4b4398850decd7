/*
 * Reads and writes the single application configuration row in the SQLite configs table. Reading
 * takes the row with the lowest id and corrects out-of-range values while mapping it. Writing
 * inserts the row, or overwrites every column if its id already exists. The public read opens its
 * own connection, while the internal static overload works on a connection and transaction the
 * caller already holds.
 */
using Dapper;
using Microsoft.Data.Sqlite;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Data;

public sealed class RepositoryConfigs : IRepositoryConfigs
{
    private readonly SqliteDb _db;

    public RepositoryConfigs(SqliteDb db) => _db = db;

    public async Task<Config?> LerAsync(CancellationToken ct = default)
    {
        await using var connection = await _db.AbrirAsync(ct);
        return await LerAsync(connection, null, ct);
    }

    /// <summary>
    /// Lets code that already holds a connection, possibly inside a transaction, read the
    /// configuration without opening a second connection.
    /// </summary>
    internal static async Task<Config?> LerAsync(SqliteConnection connection, SqliteTransaction? tx, CancellationToken ct)
    {
        // ORDER BY id LIMIT 1 keeps the result deterministic if several rows exist, because only
        // the lowest id is used.
        var linhas = await Linhas.ListarAsync(connection,
            "SELECT * FROM configs ORDER BY id LIMIT 1",
            r =>
            {
                // cambio_usd is first read as nullable text only to detect NULL. A NULL rate falls
                // back to 1; otherwise the column is read again as a number.
                var cambio = Linhas.TextoOuNulo(r, "cambio_usd");
                // A stored theme number not defined in Tema maps to Tema.Claro rather than
                // becoming an undefined enum value.
                var tema = Linhas.Int(r, "tema");
                // Only two paper widths survive: 58 stays 58, and any other value, such as 0 or
                // 76, becomes 80.
                var largura = Linhas.Int(r, "print_largura");
                return new Config(
                    Linhas.Int(r, "id"),
                    Linhas.Int(r, "ano_actual"),
                    Linhas.Int(r, "empresa_id"),
                    Linhas.Texto(r, "suporte_contacto"),
                    Linhas.Texto(r, "suporte_email"),
                    Linhas.Int(r, "estacao_id"),
                    Linhas.Int(r, "numero_bagagem"),
                    Linhas.Int(r, "numero_expresso"),
                    Linhas.Int(r, "numero_regular"),
                    Linhas.Int(r, "despositivo"),
                    Linhas.Texto(r, "print_nome"),
                    Linhas.Texto(r, "print_endereco"),
                    Linhas.Texto(r, "dispositivo_numero"),
                    Linhas.Int(r, "api_sandbox"),
                    cambio == null ? 1d : Linhas.Real(r, "cambio_usd"),
                    Enum.IsDefined((Tema)tema) ? (Tema)tema : Tema.Claro,
                    largura == 58 ? 58 : 80,
                    Linhas.Texto(r, "card_api_token"));
            },
            tx: tx, ct: ct);
        // An empty table yields null, not a default Config, so callers must handle the missing
        // case.
        return linhas.Count == 0 ? null : linhas[0];
    }

    /// <summary>
    /// Upserts on id. A new id inserts a row; an existing id has all columns replaced from
    /// excluded, the values of the attempted insert.
    /// </summary>
    public async Task GuardarAsync(Config config, CancellationToken ct = default)
    {
        await using var connection = await _db.AbrirAsync(ct);
        const string sql = """
            INSERT INTO configs (id, ano_actual, cambio_usd, empresa_id, suporte_contacto, suporte_email, estacao_id,
                numero_bagagem, numero_expresso, numero_regular, despositivo, print_nome, print_endereco,
                dispositivo_numero, api_sandbox, tema, print_largura, card_api_token)
            VALUES (@Id, @AnoActual, @CambioUsd, @EmpresaId, @SuporteContacto, @SuporteEmail, @EstacaoId,
                @NumeroBagagem, @NumeroExpresso, @NumeroRegular, @Despositivo, @PrintNome, @PrintEndereco,
                @DispositivoNumero, @ApiSandbox, @Tema, @PrintLargura, @CardApiToken)
            ON CONFLICT (id) DO UPDATE SET
                ano_actual = excluded.ano_actual, cambio_usd = excluded.cambio_usd, empresa_id = excluded.empresa_id,
                suporte_contacto = excluded.suporte_contacto, suporte_email = excluded.suporte_email,
                estacao_id = excluded.estacao_id, numero_bagagem = excluded.numero_bagagem,
                numero_expresso = excluded.numero_expresso, numero_regular = excluded.numero_regular,
                despositivo = excluded.despositivo, print_nome = excluded.print_nome,
                print_endereco = excluded.print_endereco, dispositivo_numero = excluded.dispositivo_numero,
                api_sandbox = excluded.api_sandbox, tema = excluded.tema, print_largura = excluded.print_largura,
                card_api_token = excluded.card_api_token;
            """;
        // Dapper binds each anonymous property to the @ parameter of the same name. Tema is cast
        // to int so the column holds the number that reading checks against the enum.
        await connection.ExecuteAsync(new CommandDefinition(sql, new
        {
            config.Id, config.AnoActual, config.CambioUsd, config.EmpresaId, config.SuporteContacto, config.SuporteEmail,
            config.EstacaoId, config.NumeroBagagem, config.NumeroExpresso, config.NumeroRegular, config.Despositivo,
            config.PrintNome, config.PrintEndereco, config.DispositivoNumero, config.ApiSandbox,
            Tema = (int)config.Tema, config.PrintLargura, config.CardApiToken
        }, cancellationToken: ct));
    }
}
