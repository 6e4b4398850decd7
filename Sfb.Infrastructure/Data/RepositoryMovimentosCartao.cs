/*
 * Records and reads the local card-movement log in the SQLite table movimentos_cartao.
 * GuardarAsync adds one row per call, stamped with m_clock.Agora in "O" format. ListarAsync
 * returns the newest rows up to limite, and ObterAsync returns the latest movement for one ticket.
 * Both readers build MovimentoCartao through the shared Movimento mapper.
 */
using System.Globalization;

using Dapper;

using Sfb.Domain.Abstractions;
using Sfb.Domain.Cartoes;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Data;

/// <summary>
/// Movimentos de cartão (repositório SQLite): o extrato local, gravado quando a emissão for feita.
/// A data é o relógio do SFB (<see cref="IClock"/>, testável), não a gravação automática do SQLite.
/// </summary>
public sealed class RepositoryMovimentosCartao : IRepositoryMovimentosCartao
{
	private readonly SqliteDb m_db;
	private readonly IClock m_clock;

	public RepositoryMovimentosCartao(SqliteDb db, IClock clock)
	{
		m_db = db;
		m_clock = clock;
	}

	/// <inheritdoc />
	public async Task GuardarAsync(TipoBilhete tipo, string numeroBilhete, MovimentoCartao movimento, int userId,
		CancellationToken ct = default)
	{
		await using var connection = await m_db.AbrirAsync(ct);
		// Dapper binds each @name to the anonymous member with the same name, so @Referencia and
		// the others take the movement's properties. The ticket type is stored as its Api() text,
		// the same form ObterAsync queries by.
		await connection.ExecuteAsync(new CommandDefinition(
			"""
			INSERT INTO movimentos_cartao (tipo_bilhete, numero_bilhete, referencia, titular, cartao_id, saldo_inicial,
			    valor, saldo_final, user_id, data)
			VALUES (@tipo, @numeroBilhete, @Referencia, @Titular, @CartaoId, @SaldoInicial, @Valor, @SaldoFinal, @userId, @data)
			""",
			new
			{
				tipo = tipo.Api(),
				numeroBilhete,
				movimento.Referencia,
				movimento.Titular,
				movimento.CartaoId,
				movimento.SaldoInicial,
				movimento.Valor,
				movimento.SaldoFinal,
				userId,
				data = m_clock.Agora.ToString("O", CultureInfo.InvariantCulture)
			}, cancellationToken: ct));
	}

	/// <inheritdoc />
	public async Task<IReadOnlyList<MovimentoCartaoLocal>> ListarAsync(int limite = 500, CancellationToken ct = default)
	{
		await using var connection = await m_db.AbrirAsync(ct);
		// A data column that fails to parse gives DateTimeOffset.MinValue instead of an error, so
		// one bad row does not stop the listing.
		return await Linhas.ListarAsync(connection,
			"SELECT * FROM movimentos_cartao ORDER BY id DESC LIMIT @limite",
			r => new MovimentoCartaoLocal(Linhas.Int(r, "id"),
				TipoBilheteExtensions.FromApi(Linhas.TextoOuNulo(r, "tipo_bilhete")),
				Linhas.Texto(r, "numero_bilhete"), Movimento(r), Linhas.Int(r, "user_id"),
				DateTimeOffset.TryParse(Linhas.Texto(r, "data"), CultureInfo.InvariantCulture, DateTimeStyles.None,
					out var data)
					? data
					: DateTimeOffset.MinValue),
			new { limite }, ct: ct);
	}

	/// <inheritdoc />
	public async Task<MovimentoCartao?> ObterAsync(TipoBilhete tipo, string numeroBilhete, CancellationToken ct = default)
	{
		await using var connection = await m_db.AbrirAsync(ct);
		// When a ticket has several movements, only the one with the highest id is taken. If it
		// has none, the method returns null.
		var movimentos = await Linhas.ListarAsync(connection,
			"""
			SELECT * FROM movimentos_cartao WHERE tipo_bilhete = @tipo AND numero_bilhete = @numeroBilhete
			ORDER BY id DESC LIMIT 1
			""", Movimento, new { tipo = tipo.Api(), numeroBilhete }, ct: ct);
		return movimentos.Count == 0 ? null : movimentos[0];
	}

	/// <summary>
	/// The columns are passed to the MovimentoCartao constructor by position, so this order must
	/// match its parameter order.
	/// </summary>
	private static MovimentoCartao Movimento(IDictionary<string, object?> r) => new(
		Linhas.Texto(r, "referencia"), Linhas.Texto(r, "titular"), Linhas.Real(r, "saldo_inicial"),
		Linhas.Real(r, "valor"), Linhas.Real(r, "saldo_final"), Linhas.Int(r, "cartao_id"));
}
