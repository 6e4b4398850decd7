/*
 * Gives each integration test its own device: infrastructure services over a fresh temp folder,
 * aimed at one in-process SfbServer shared by all tests and started on first use. IniciarAsync
 * must finish before any services are built, because it sets the environment variables carrying
 * the server's address; CriarAsync ensures this by awaiting Servidor before calling the
 * constructor. CriarAsync registers the device's activation code, AtivoAsync then activates it and
 * syncs the rows in Dados, and DisposeAsync releases the SQLite files before deleting the folder.
 */
using System.Net.Http.Json;
using System.Text.Json.Nodes;
using Microsoft.Extensions.DependencyInjection;
using Sfb.Domain.Abstractions;

// Failures marked through /admin/falhas hold for any device of the one server: the tests run one after another.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace Sfb.Infrastructure.Tests;

/// <summary>
/// One device as the App joins Infrastructure (AddInfrastructure on a fresh data folder),
/// against the stand-in server hosted in this process on 127.0.0.1 (one for all tests). Each
/// device gets its own station, so envios and deposits of two tests never mix.
/// </summary>
public sealed class Ambiente : IAsyncDisposable
{
    /// <summary>
    /// Lazy runs IniciarAsync once per process; every later caller awaits the same task, a failed
    /// one included.
    /// </summary>
    private static readonly Lazy<Task<string>> Servidor = new(IniciarAsync);
    /// <summary>
    /// Each device takes the next value through Interlocked, so the first gets station 101 and code
    /// "10001".
    /// </summary>
    private static int _ultimo;

    /// <summary>
    /// Sent to the server once at start through /admin/dados; devices made by AtivoAsync sync these
    /// rows.
    /// </summary>
    public static readonly JsonObject Dados = JsonNode.Parse("""
    {
      "estacoes": [{"id": 1, "estacao": "Luanda"}, {"id": 2, "estacao": "Malanje"}],
      "tipos_comboio": [{"id": 1, "nome": "Regional", "lugarclasse1": 4, "lugarclasse2": 60, "lugarclasse3": 80},
                        {"id": 2, "nome": "Expresso", "lugarclasse1": 40, "lugarclasse2": 10, "lugarclasse3": 0}],
      "comboios": [{"id": 1, "numero": 101, "carruagem1": 1, "carruagem2": 1, "carruagem3": 1,
                    "lugar1": 1, "lugar2": 1, "lugar3": 1, "tiposcombio_id": 1},
                   {"id": 2, "numero": 501, "carruagem1": 1, "carruagem2": 1, "carruagem3": 0,
                    "lugar1": 1, "lugar2": 1, "lugar3": 0, "tiposcombio_id": 2}],
      "camarotes": [{"id": 1, "camarote": "C1", "estado": 1, "comboio_id": 2}],
      "horarios": [{"id": 1, "hora": "07:30"}],
      "produtos": [{"id": 1, "produto": "Mala"}],
      "contas": [{"id": 1, "conta": "BAI", "numero": "0040 0000 1234"}],
      "trocos_passageiro": [{"id": 1, "valor": 1500, "estacao_origem": 1, "estacao_destino": 2, "classe_id": 1}],
      "trocos_expresso": [{"id": 1, "valor": 5000, "estacao_origem": 1, "estacao_destino": 2, "tipoexpresso_id": 1}],
      "trocos_bagagem": [{"id": 1, "troco": "Luanda - Malanje", "distancia": 424}],
      "nacionalidades": [{"id": 1, "nacionalidade": "Angolana"}],
      "viagens": [{"id": 1, "viagen": "Turismo"}],
      "operadores": [{"id": 7, "name": "Rosa", "email": "rosa@rail.example", "password": "x", "numero": 7,
                      "estado_id": 1, "privilegio_id": 4}]
    }
    """)!.AsObject();

    private Ambiente(string url, int n)
    {
        Url = url;
        EstacaoId = 100 + n;
        Codigo = (10000 + n).ToString(System.Globalization.CultureInfo.InvariantCulture);
        // A GUID folder per device, so no run reuses data left by another.
        Raiz = Path.Combine(Path.GetTempPath(), "sfb-testes", Guid.NewGuid().ToString("N"));
        Admin = new HttpClient { BaseAddress = new Uri(url) };
        // One service provider per device over its own folder, so local data never crosses between
        // tests.
        Servicos = new ServiceCollection().AddInfrastructure(Raiz, "1.0.0").BuildServiceProvider();
    }

    public string Url { get; }
    public int EstacaoId { get; }
    public string Codigo { get; }
    public string Raiz { get; }
    public HttpClient Admin { get; }
    public ServiceProvider Servicos { get; }

    public T Get<T>() where T : notnull => Servicos.GetRequiredService<T>();

    /// <summary>A new device whose activation code the server has been given.</summary>
    public static async Task<Ambiente> CriarAsync()
    {
        var url = await Servidor.Value;
        var a = new Ambiente(url, Interlocked.Increment(ref _ultimo));
        (await a.Admin.PostAsJsonAsync("/admin/codigos", new JsonObject
        {
            ["codigo"] = a.Codigo,
            ["dispositivo"] = new JsonObject
            {
                ["numero"] = $"D{a.EstacaoId}", ["localizacao"] = "Bilheteira",
                ["estacao"] = new JsonObject { ["id"] = a.EstacaoId, ["nome"] = $"Estação {a.EstacaoId}" },
            },
        })).EnsureSuccessStatusCode();
        return a;
    }

    /// <summary>Activated and with the master data in its tables.</summary>
    public static async Task<Ambiente> AtivoAsync()
    {
        var a = await CriarAsync();
        await a.Get<IDispositivoService>().AtivarAsync(a.Codigo);
        var sync = await a.Get<ISincronizacaoService>().SincronizarAsync();
        // A partial sync fails the setup, listing every reported failure.
        if (!sync.Ok)
            throw new InvalidOperationException("sync: " + string.Join(", ", sync.Falhas));
        return a;
    }

    public async Task AdminAsync(string caminho, JsonObject corpo) =>
        (await Admin.PostAsJsonAsync(caminho, corpo)).EnsureSuccessStatusCode();

    private static async Task<string> IniciarAsync()
    {
        // One key folder per test process, under the shared temp root.
        var pasta = Path.Combine(Path.GetTempPath(), "sfb-testes", "dpapi-" + Environment.ProcessId);
        Environment.SetEnvironmentVariable("SFB_DPAPI_DIR", pasta);
        // Port 0 lets the system pick a free port; after StartAsync, app.Urls holds the address
        // actually bound.
        var app = SfbServer.Servidor.Criar(["--urls", "http://127.0.0.1:0"]);
        await app.StartAsync();
        var url = app.Urls.First();
        Environment.SetEnvironmentVariable("SFB_API_URL", url + "/api/v1/");
        Environment.SetEnvironmentVariable("SFB_CARDS_URL", url + "/cartoes/");
        using var admin = new HttpClient { BaseAddress = new Uri(url) };
        (await admin.PutAsJsonAsync("/admin/dados", Dados)).EnsureSuccessStatusCode();
        return url;
    }

    public async ValueTask DisposeAsync()
    {
        await Servicos.DisposeAsync();
        Admin.Dispose();
        // Pooled SQLite connections keep the database files open; clearing the pools lets the
        // folder be deleted.
        Microsoft.Data.Sqlite.SqliteConnection.ClearAllPools();
        try
        {
            // A folder that is still locked is left behind rather than failing the test.
            Directory.Delete(Raiz, recursive: true);
        }
        catch (IOException)
        {
        }
    }
}
