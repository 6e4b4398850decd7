/*
 * Checks that the local SQLite database is encrypted at rest. A plain database file found on disk
 * is encrypted the first time SqliteDb opens it, and its key file is written next to it. Exporting
 * still produces a plain, readable copy. An encrypted file whose key file has been deleted fails
 * to open with BaseDadosIlegivelException. Each test tells plain from encrypted by reading the raw
 * file header.
 */
using System.Text;
using Dapper;
using Microsoft.Data.Sqlite;
using Microsoft.Extensions.DependencyInjection;
using Sfb.Domain.Abstractions;
using Sfb.Infrastructure.Data;
using Xunit;

namespace Sfb.Infrastructure.Tests;

public class BaseDadosTests
{
    /// <summary>
    /// Reads the first 15 bytes as ASCII. A plain SQLite file starts with "SQLite format 3", so any
    /// other text here means the file is encrypted. The range throws if the file is shorter than 15
    /// bytes.
    /// </summary>
    private static string Cabecalho(string caminho) => Encoding.ASCII.GetString(File.ReadAllBytes(caminho)[..15]);

    [Fact]
    public async Task Arranque_cifra_a_base_em_claro_e_a_exportacao_devolve_uma_copia_em_claro()
    {
        await using var a = await Ambiente.CriarAsync();
        var paths = a.Get<AppPaths>();
        Directory.CreateDirectory(paths.Raiz);
        // With pooling off, disposing this connection closes the file before SqliteDb opens it.
        await using (var claro = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = paths.BaseDados, Pooling = false }.ToString()))
        {
            await claro.OpenAsync();
            await claro.ExecuteAsync("CREATE TABLE antiga (texto TEXT); INSERT INTO antiga VALUES ('guardado');");
        }
        Assert.Equal("SQLite format 3", Cabecalho(paths.BaseDados));

        var db = a.Get<SqliteDb>();
        await using (var ligacao = await db.AbrirAsync())
            Assert.Equal("guardado", await ligacao.ExecuteScalarAsync<string>("SELECT texto FROM antiga"));
        var configs = a.Get<IRepositoryConfigs>();
        // Saves a card API token so the test can check what the export does with it.
        await configs.GuardarAsync((await configs.LerAsync()) with { CardApiToken = "segredo" });

        Assert.True(db.CifradaNestaExecucao);
        Assert.NotEqual("SQLite format 3", Cabecalho(paths.BaseDados));
        Assert.True(File.Exists(paths.ChaveBaseDados));

        var copia = Path.Combine(a.Raiz, "copia.db");
        await a.Get<IExportarBaseDados>().ExportarAsync(copia);
        Assert.Equal("SQLite format 3", Cabecalho(copia));
        await using var exportada = new SqliteConnection(new SqliteConnectionStringBuilder { DataSource = copia, Pooling = false }.ToString());
        await exportada.OpenAsync();
        // The exported copy keeps the tables, but the token saved above reads back empty. The
        // seeded user with id 1 is still there.
        Assert.Equal("", await exportada.ExecuteScalarAsync<string>("SELECT card_api_token FROM configs"));
        Assert.Equal("Admin", await exportada.ExecuteScalarAsync<string>("SELECT name FROM users WHERE id = 1"));
    }

    [Fact]
    public async Task Base_cifrada_sem_a_sua_chave_nao_abre()
    {
        await using var a = await Ambiente.CriarAsync();
        var paths = a.Get<AppPaths>();
        await using (await a.Get<SqliteDb>().AbrirAsync()) { }
        // Clears pooled connections so none still holds the file when the key is deleted and a new
        // provider opens the database.
        SqliteConnection.ClearAllPools();
        File.Delete(paths.ChaveBaseDados);

        await using var outro = new ServiceCollection()
            .AddInfrastructure(a.Raiz).BuildServiceProvider();
        var db = outro.GetRequiredService<SqliteDb>();
        await Assert.ThrowsAsync<BaseDadosIlegivelException>(() => db.AbrirAsync());
    }
}
