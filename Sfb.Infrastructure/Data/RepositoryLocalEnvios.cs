/*
 * Keeps the SQLite table envios_pendentes as a queue of batches awaiting sending, with every
 * public method opening its own connection through SqliteDb. ParaLinha turns an EnvioPendente into
 * parameters for INSERT and UPDATE, and DeLinha turns a returned row back, so both must agree on
 * column names, the lowercase state text and the "O" date format. PorEnviarAsync and RecentesAsync
 * read the queue back through DeLinha.
 */
using System.Globalization;
using System.Text.Json;
using System.Text.Json.Nodes;

using Dapper;

using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Data;

/// <summary>
/// Fila de envios (repositório SQLite): lotes gerados e não enviados por indisponibilidade do servidor.
/// Guardar o lote e apagar os seus bilhetes é atómico: um corte deixa tudo ou nada. O payload é guardado
/// como JSON serializado (o reenvio é texto apenas) e as datas em ISO 8601.
/// </summary>
public sealed class RepositoryLocalEnvios : IRepositoryLocalEnvios
{
	private readonly SqliteDb m_db;

	/// Bilhetes apagados de cada vez (limite do número de parâmetros do SQLite).
	private const int Bloco = 400;

	public RepositoryLocalEnvios(SqliteDb db)
	{
		m_db = db;
	}

	/// <inheritdoc />
	public async Task GuardarLotesAsync(TipoBilhete tipo, IReadOnlyList<EnvioPendente> lotes,
		IReadOnlyList<int> idsBilhetes, CancellationToken ct = default)
	{
		await using var connection = await m_db.AbrirAsync(ct);
		// Nothing is committed until CommitAsync at the end. An exception from any INSERT or
		// DELETE leaves the transaction uncommitted when it is disposed, so no batch is kept and
		// no ticket is deleted.
		await using var tx = await connection.BeginTransactionAsync(ct);
		foreach (var lote in lotes)
			await connection.ExecuteAsync(new CommandDefinition(
				"""
				INSERT INTO envios_pendentes (uuid, tipo, payload, estado, codigo_erro, mensagem_erro, referencia,
				    resposta, tentativas, criado_em, enviado_em)
				VALUES (@uuid, @tipo, @payload, @estado, @codigo_erro, @mensagem_erro, @referencia,
				    @resposta, @tentativas, @criado_em, @enviado_em)
				""",
				ParaLinha(lote), tx, cancellationToken: ct));
		// The table name comes from tipo.Tabela() as text because a SQL parameter cannot name a
		// table. Dapper expands IN @ids into one parameter per id, so 1000 ids give chunks of 400,
		// 400 and 200, which is three DELETEs. An empty id list runs no DELETE.
		foreach (var bloco in idsBilhetes.Chunk(Bloco))
			await connection.ExecuteAsync(new CommandDefinition(
				$"DELETE FROM {tipo.Tabela()} WHERE id IN @ids", new { ids = bloco }, tx, cancellationToken: ct));
		await tx.CommitAsync(ct);
	}

	/// <inheritdoc />
	public async Task AtualizarAsync(EnvioPendente lote, CancellationToken ct = default)
	{
		await using var connection = await m_db.AbrirAsync(ct);
		// The row is matched on uuid and every other column except id is overwritten. If no row
		// has that uuid, nothing changes and no error is raised.
		await connection.ExecuteAsync(new CommandDefinition(
			"""
			UPDATE envios_pendentes SET tipo = @tipo, payload = @payload, estado = @estado, codigo_erro = @codigo_erro,
			    mensagem_erro = @mensagem_erro, referencia = @referencia, resposta = @resposta,
			    tentativas = @tentativas, criado_em = @criado_em, enviado_em = @enviado_em
			WHERE uuid = @uuid
			""",
			ParaLinha(lote), cancellationToken: ct));
	}

	/// <inheritdoc />
	public async Task<IReadOnlyList<EnvioPendente>> PorEnviarAsync(TipoBilhete? tipo = null,
		CancellationToken ct = default)
	{
		await using var connection = await m_db.AbrirAsync(ct);
		// The filter compares against the lowercase text that ParaLinha stores, so a batch in
		// state Enviado is left out. With tipo null, every type is returned in id order.
		return await Linhas.ListarAsync(connection,
			"SELECT * FROM envios_pendentes WHERE estado != 'enviado'" + (tipo is null ? "" : " AND tipo = @tipo")
			+ " ORDER BY id",
			DeLinha, new { tipo = tipo?.Api() }, ct: ct);
	}

	/// <inheritdoc />
	public async Task<IReadOnlyList<EnvioPendente>> RecentesAsync(int limite = 50, CancellationToken ct = default)
	{
		await using var connection = await m_db.AbrirAsync(ct);
		return await Linhas.ListarAsync(connection,
			"SELECT * FROM envios_pendentes ORDER BY id DESC LIMIT @limite", DeLinha, new { limite }, ct: ct);
	}

	/// <inheritdoc />
	public async Task RemoverAsync(int id, CancellationToken ct = default)
	{
		await using var connection = await m_db.AbrirAsync(ct);
		await connection.ExecuteAsync(new CommandDefinition("DELETE FROM envios_pendentes WHERE id = @id", new { id },
			cancellationToken: ct));
	}

	/// <summary>
	/// Enum values are stored as their lowercase names, for example EstadoEnvio.Enviado as enviado.
	/// A null Resposta or EnviadoEm becomes NULL.
	/// </summary>
	private static DynamicParameters ParaLinha(EnvioPendente lote) => new(new
	{
		uuid = lote.Uuid,
		tipo = lote.Tipo.Api(),
		payload = lote.Payload.ToJsonString(),
		estado = lote.Estado.ToString().ToLowerInvariant(),
		codigo_erro = lote.CodigoErro,
		mensagem_erro = lote.MensagemErro,
		referencia = lote.Referencia,
		resposta = lote.Resposta?.ToJsonString(),
		tentativas = lote.Tentativas,
		criado_em = lote.CriadoEm.ToString("O", CultureInfo.InvariantCulture),
		enviado_em = lote.EnviadoEm?.ToString("O", CultureInfo.InvariantCulture)
	});

	/// <summary>
	/// Reading is lenient. An unreadable estado falls back to Enviado, which hides the row from
	/// PorEnviarAsync. An unreadable criado_em becomes the current time, a payload that parses to
	/// something other than an object becomes an empty object, and an empty resposta becomes null.
	/// </summary>
	private static EnvioPendente DeLinha(IDictionary<string, object?> r)
	{
		var resposta = Linhas.TextoOuNulo(r, "resposta");
		// An enviado_em that fails to parse gives null.
		var enviado = DateTimeOffset.TryParse(Linhas.Texto(r, "enviado_em"), CultureInfo.InvariantCulture, out var e)
			? (DateTimeOffset?)e : null;
		return new EnvioPendente
		{
			Id = Linhas.Int(r, "id"),
			Uuid = Linhas.Texto(r, "uuid"),
			Tipo = TipoBilheteExtensions.FromApi(Linhas.Texto(r, "tipo")),
			Payload = JsonNode.Parse(Linhas.Texto(r, "payload")) as JsonObject ?? new JsonObject(),
			Estado = Enum.TryParse<EstadoEnvio>(Linhas.Texto(r, "estado"), ignoreCase: true, out var e2)
				? e2 : EstadoEnvio.Enviado,
			CodigoErro = Linhas.TextoOuNulo(r, "codigo_erro"),
			MensagemErro = Linhas.TextoOuNulo(r, "mensagem_erro"),
			Referencia = Linhas.TextoOuNulo(r, "referencia"),
			Resposta = string.IsNullOrEmpty(resposta) ? null : JsonNode.Parse(resposta) as JsonObject,
			Tentativas = Linhas.Int(r, "tentativas"),
			CriadoEm = DateTimeOffset.TryParse(Linhas.Texto(r, "criado_em"), CultureInfo.InvariantCulture, out var c)
				? c : DateTimeOffset.Now,
			EnviadoEm = enviado
		};
	}
}
