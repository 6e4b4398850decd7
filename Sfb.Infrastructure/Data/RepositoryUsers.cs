using Dapper;

using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Data;

/// <summary>
/// Utilizadores (repositório SQLite) — a base local de autenticação do modo Posto. Os operadores
/// chegam pela sincronização do repositório central; o ADMIN (id 1, criado pela migração) ancora
/// o histórico dos bilhetes e aceita Local/mono.
/// </summary>
public sealed class RepositoryUsers : IRepositoryUsers
{
	private readonly SqliteDb m_db;

	/// Id do ADMIN local (criado pela migração) — a sincronização nunca o remove.
	public const int AdminLocalId = 1;

	public RepositoryUsers(SqliteDb db)
	{
		m_db = db;
	}

	private static User Map(IDictionary<string, object?> r) => new(
		Linhas.Int(r, "id"), Linhas.Texto(r, "name"), Linhas.Texto(r, "email"), Linhas.Int(r, "numero"),
		Linhas.Int(r, "estado_id"), Linhas.Int(r, "privilegio_id"),
		Linhas.Texto(r, "password"), Linhas.Texto(r, "password_local"));

	/// <inheritdoc />
	public async Task<User?> PorEmailAsync(string email, CancellationToken ct = default)
	{
		await using var connection = await m_db.AbrirAsync(ct);
		// If several rows share the email, the lowest id wins.
		var users = await Linhas.ListarAsync(connection,
			"SELECT * FROM users WHERE email = @email ORDER BY id LIMIT 1", Map, new { email }, ct: ct);
		return users.Count == 0 ? null : users[0];
	}

	/// <inheritdoc />
	public async Task<User?> PorIdAsync(int id, CancellationToken ct = default)
	{
		await using var connection = await m_db.AbrirAsync(ct);
		var users = await Linhas.ListarAsync(connection, "SELECT * FROM users WHERE id = @id", Map, new { id },
			ct: ct);
		return users.Count == 0 ? null : users[0];
	}

	/// <inheritdoc />
	public async Task<IReadOnlyList<User>> ListarAsync(CancellationToken ct = default)
	{
		await using var connection = await m_db.AbrirAsync(ct);
		return await Linhas.ListarAsync(connection, "SELECT * FROM users ORDER BY id", Map, ct: ct);
	}

	/// <inheritdoc />
	public async Task SubstituirOperadoresAsync(IReadOnlyList<User> operadores, CancellationToken ct = default)
	{
		await using var connection = await m_db.AbrirAsync(ct);
		// Read, delete and insert commit together. A failure leaves the previous operators and
		// their local hashes in place.
		await using var tx = await connection.BeginTransactionAsync(ct);
		// O hash local sobrevive a uma re-sincronização enquanto a senha de rede (password) não
		// mudar — lá o hash anterior não vale, e o operador terá de voltar a entrar em rede.
		var locais = (await connection.QueryAsync<(long Id, string? Hash, string? Painel)>(new CommandDefinition(
				"SELECT id, password_local, IFNULL(password_painel, '') FROM users\n" +
				"WHERE id > @AdminLocalId AND IFNULL(password_local, '') <> ''", new { AdminLocalId }, tx,
				cancellationToken: ct)))
			.ToDictionary(r => (int)r.Id);
		// The hashes are read before this delete because it removes them. The admin row is kept
		// and any operator missing from the new list is dropped, so an empty list leaves only the
		// admin.
		await connection.ExecuteAsync(new CommandDefinition("DELETE FROM users WHERE id > @AdminLocalId",
			new { AdminLocalId }, tx, cancellationToken: ct));
		// Dapper runs the insert once per list element. Incoming ids of 1 or less are skipped, so
		// the admin is never overwritten.
		await connection.ExecuteAsync(new CommandDefinition(
			"""
			INSERT INTO users (id, name, email, password, numero, estado_id, privilegio_id, password_local, password_painel)
			VALUES (@Id, @Name, @Email, @Password, @Numero, @EstadoId, @PrivilegioId, @PasswordLocal, @PasswordPainel)
			""",
			operadores.Where(u => u.Id > AdminLocalId).Select(u =>
			{
				// The hash is kept only when the stored password_painel equals the incoming
				// network password; otherwise both local fields are null. For example, stored "a"
				// and incoming "b" clears the local login.
				var encontrado = locais.TryGetValue(u.Id, out var antigo) && antigo.Painel == u.Password;
				return new
				{
					u.Id,
					u.Name,
					u.Email,
					u.Password,
					u.Numero,
					u.EstadoId,
					u.PrivilegioId,
					PasswordLocal = encontrado ? antigo.Hash : null,
					PasswordPainel = encontrado ? antigo.Painel : null
				};
			}).ToList(), tx, cancellationToken: ct));
		await tx.CommitAsync(ct);
	}

	/// <inheritdoc />
	public async Task AtualizarEstadoAsync(int id, int estadoId, CancellationToken ct = default)
	{
		await using var connection = await m_db.AbrirAsync(ct);
		await connection.ExecuteAsync(new CommandDefinition("UPDATE users SET estado_id = @estadoId WHERE id = @id",
			new { id, estadoId }, cancellationToken: ct));
	}

	/// <inheritdoc />
	public async Task AtualizarSenhaLocalAsync(int id, string hash, string passwordPainel, CancellationToken ct = default)
	{
		await using var connection = await m_db.AbrirAsync(ct);
		await connection.ExecuteAsync(new CommandDefinition(
			"UPDATE users SET password_local = @hash, password_painel = @passwordPainel WHERE id = @id",
			new { id, hash, passwordPainel }, cancellationToken: ct));
	}
}
