/*
 * Reads and writes the shared reference tables in SQLite through Dapper. Each public method picks
 * a Tabela descriptor from Tabelas and passes it to one of four generic helpers, so the table
 * name, row mapper, insert statement and parameter builder all come from that descriptor. Every
 * helper opens its own connection through SqliteDb and disposes it before returning, so no
 * connection or transaction state is kept between calls.
 */
using System.Data.Common;
using Dapper;
using Microsoft.Data.Sqlite;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Data;

public sealed class RepositoryGeral : IRepositoryGeral
{
    private SqliteDb _db;

    public RepositoryGeral(SqliteDb db)
    {
        _db = db;
    }

    /// <summary>
    /// Returns every row of the table sorted by id, with each row turned into T by the descriptor's
    /// Map. The table name is spliced into the SQL text because identifiers cannot be passed as
    /// parameters.
    /// </summary>
    internal async Task<IReadOnlyList<T>> ListarAsync<T>(Tabela<T> tabela, CancellationToken ct)
    {
        await using SqliteConnection connection = await _db.AbrirAsync(ct);
        return await Linhas.ListarAsync(connection, $"SELECT * FROM {tabela.Nome} ORDER BY id", tabela.Map, null, null, ct);
    }

    internal async Task<T?> PorIdAsync<T>(Tabela<T> tabela, int id, CancellationToken ct) where T : class
    {
        await using SqliteConnection connection = await _db.AbrirAsync(ct);
        IReadOnlyList<T> itens = await Linhas.ListarAsync(connection, $"SELECT * FROM {tabela.Nome} WHERE id = @id", tabela.Map, new
        {
            id
        }, null, ct);
        return itens.Count > 0 ? itens[0] : null;
    }

    /// <summary>
    /// Replaces the whole table contents with itens inside one transaction. All rows are deleted
    /// first, then the insert runs once per item, because Dapper repeats a command for each element
    /// of an enumerable parameter. If any step throws, or ct is cancelled before CommitAsync, the
    /// transaction is disposed uncommitted and rolled back, so the old rows remain. An empty itens
    /// leaves the table empty.
    /// </summary>
    internal async Task SubstituirAsync<T>(Tabela<T> tabela, IReadOnlyList<T> itens, CancellationToken ct = default)
    {
        await using SqliteConnection connection = await _db.AbrirAsync(ct);
        await using DbTransaction tx = await connection.BeginTransactionAsync(ct);
        // Both commands must carry tx, because Microsoft.Data.Sqlite rejects a command on a
        // connection with a pending transaction unless the command is enlisted in it.
        CommandDefinition command = new CommandDefinition("DELETE FROM " + tabela.Nome, null, tx, null, null, CommandFlags.Buffered, ct);
        await connection.ExecuteAsync(command);
        string insert = tabela.Insert;
        List<object> list = itens.Select<T, object>(tabela.Parametros).ToList();
        command = new CommandDefinition(insert, list, tx, null, null, CommandFlags.Buffered, ct);
        await connection.ExecuteAsync(command);
        await tx.CommitAsync(ct);
    }

    /// <summary>
    /// Writes a single item with the descriptor's Insert statement, outside any transaction.
    /// Whether an existing row with the same key is overwritten depends on the text of that
    /// statement.
    /// </summary>
    private async Task AtualizarAsync<T>(Tabela<T> tabela, T item, CancellationToken ct)
    {
        await using SqliteConnection connection = await _db.AbrirAsync(ct);
        string insert = tabela.Insert;
        object param = tabela.Parametros(item);
        CommandDefinition command = new CommandDefinition(insert, param, null, null, null, CommandFlags.Buffered, ct);
        await connection.ExecuteAsync(command);
    }

    public Task<IReadOnlyList<Comboio>> ComboiosAsync(CancellationToken ct = default(CancellationToken))
    {
        return ListarAsync(Tabelas.Comboios, ct);
    }

    public Task<Comboio?> ComboioAsync(int id, CancellationToken ct = default(CancellationToken))
    {
        return PorIdAsync(Tabelas.Comboios, id, ct);
    }

    public Task<IReadOnlyList<TiposComboio>> TiposComboioAsync(CancellationToken ct = default(CancellationToken))
    {
        return ListarAsync(Tabelas.TiposComboio, ct);
    }

    public Task<IReadOnlyList<Camarote>> CamarotesAsync(CancellationToken ct = default(CancellationToken))
    {
        return ListarAsync(Tabelas.Camarotes, ct);
    }

    public Task<IReadOnlyList<TrocoPassageiro>> TrocosPassageiroAsync(CancellationToken ct = default(CancellationToken))
    {
        return ListarAsync(Tabelas.TrocosPassageiro, ct);
    }

    public Task<IReadOnlyList<TrocoExpresso>> TrocosExpressoAsync(CancellationToken ct = default(CancellationToken))
    {
        return ListarAsync(Tabelas.TrocosExpresso, ct);
    }

    public Task<IReadOnlyList<TrocoBagagem>> TrocosBagagemAsync(CancellationToken ct = default(CancellationToken))
    {
        return ListarAsync(Tabelas.TrocosBagagem, ct);
    }

    public Task<IReadOnlyList<ClasseBagagem>> ClassesBagagemAsync(CancellationToken ct = default(CancellationToken))
    {
        return ListarAsync(Tabelas.ClassesBagagem, ct);
    }

    public Task<IReadOnlyList<Estacao>> EstacoesAsync(CancellationToken ct = default(CancellationToken))
    {
        return ListarAsync(Tabelas.Estacoes, ct);
    }

    public Task<IReadOnlyList<Horario>> HorariosAsync(CancellationToken ct = default(CancellationToken))
    {
        return ListarAsync(Tabelas.Horarios, ct);
    }

    public Task<IReadOnlyList<Conta>> ContasAsync(CancellationToken ct = default(CancellationToken))
    {
        return ListarAsync(Tabelas.Contas, ct);
    }

    public Task<IReadOnlyList<Produto>> ProdutosAsync(CancellationToken ct = default(CancellationToken))
    {
        return ListarAsync(Tabelas.Produtos, ct);
    }

    public Task<IReadOnlyList<Opcao>> NacionalidadesAsync(CancellationToken ct = default(CancellationToken))
    {
        return ListarAsync(Tabelas.Nacionalidades, ct);
    }

    public Task<IReadOnlyList<Opcao>> ViagensAsync(CancellationToken ct = default(CancellationToken))
    {
        return ListarAsync(Tabelas.Viagens, ct);
    }

    public Task<IReadOnlyList<Empresa>> EmpresasAsync(CancellationToken ct = default(CancellationToken))
    {
        return ListarAsync(Tabelas.Empresas, ct);
    }

    public Task<IReadOnlyList<Opcao>> ClassesRegularAsync(CancellationToken ct = default(CancellationToken))
    {
        return ListarAsync(Tabelas.ClassesRegular, ct);
    }

    /// <summary>
    /// Every update goes through AtualizarAsync, so it reuses the insert statement that
    /// SubstituirAsync runs for full reloads.
    /// </summary>
    public Task AtualizarComboioAsync(Comboio comboio, CancellationToken ct = default(CancellationToken))
    {
        return AtualizarAsync(Tabelas.Comboios, comboio, ct);
    }

    public Task AtualizarClasseBagagemAsync(ClasseBagagem classe, CancellationToken ct = default(CancellationToken))
    {
        return AtualizarAsync(Tabelas.ClassesBagagem, classe, ct);
    }

    public Task AtualizarCamaroteAsync(Camarote camarote, CancellationToken ct = default(CancellationToken))
    {
        return AtualizarAsync(Tabelas.Camarotes, camarote, ct);
    }
}
