/*
 * Loads the master-data JSON from the source and feeds each resource to the general and user
 * repositories, one named step at a time. The full sync runs every step in order over one loaded
 * object, reports progress and collects the names of failed steps. The single-step and train-reset
 * calls first invalidate the source and load again. A load failure of type ApiV1Exception fails
 * every requested step and maps the exception to a device state, while a step that throws is
 * logged and marks only that step.
 */
using System.Text.Json.Nodes;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Auth;
using Sfb.Domain.Errors;
using Sfb.Domain.Models;
using Sfb.Infrastructure.Api;
using Sfb.Infrastructure.Data;

namespace Sfb.Infrastructure.Sync;

/// <summary>
/// Brings the master data of <c>GET /dados</c> (<see cref="DadosMestreSource"/>) into the local
/// tables, one step per table set. Each resource is an array of objects named as the local
/// columns (e.g. <c>comboios: [{id, numero, carruagem1.., lugar1.., tiposcombio_id}]</c>,
/// <c>operadores: [{id, name, email, password, numero, estado_id, privilegio_id}]</c>). Trains
/// and cabins already known keep their local seat state (next seat, cabin sold), which only
/// <see cref="ReporComboioAsync"/> takes back from the server.
/// </summary>
public sealed class DadosMestreSync(
    DadosMestreSource fonte,
    RepositoryGeral geral,
    IRepositoryUsers users,
    ILogWriter log) : ISincronizacaoService
{
    private const string Categoria = "Sincronização";

    private delegate Task Passo(JsonObject dados, CancellationToken ct);

    /// <summary>
    /// This list is built anew on every read, so a caller that uses it more than once takes one
    /// copy first. Its order is the run order of the full sync and of Passos, and its names are the
    /// keys that SincronizarPassoAsync matches.
    /// </summary>
    private IReadOnlyList<(string Nome, Passo Correr)> Etapas =>
    [
        ("Comboios", ComboiosAsync),
        ("Camarotes", CamarotesAsync),
        ("Tipos de Comboios", (d, ct) => geral.SubstituirAsync(Tabelas.TiposComboio, Ler(d, "tipos_comboio", TipoComboio), ct)),
        ("Horários", (d, ct) => geral.SubstituirAsync(Tabelas.Horarios, Ler(d, "horarios", o => new Horario(Id(o), Texto(o, "hora"))), ct)),
        ("Produtos", (d, ct) => geral.SubstituirAsync(Tabelas.Produtos, Ler(d, "produtos", o => new Produto(Id(o), Texto(o, "produto"))), ct)),
        ("Contas", (d, ct) => geral.SubstituirAsync(Tabelas.Contas, Ler(d, "contas", o => new Conta(Id(o), Texto(o, "numero"), Texto(o, "conta"))), ct)),
        ("Trocos Regulares", (d, ct) => geral.SubstituirAsync(Tabelas.TrocosPassageiro, Ler(d, "trocos_passageiro", o => new TrocoPassageiro(
            Id(o), Real(o, "valor"), Int(o, "estacao_origem"), Int(o, "estacao_destino"), Int(o, "classe_id"))), ct)),
        ("Trocos Expressos", (d, ct) => geral.SubstituirAsync(Tabelas.TrocosExpresso, Ler(d, "trocos_expresso", o => new TrocoExpresso(
            Id(o), Real(o, "valor"), Int(o, "estacao_origem"), Int(o, "estacao_destino"), Int(o, "tipoexpresso_id"))), ct)),
        ("Trocos Bagagens", (d, ct) => geral.SubstituirAsync(Tabelas.TrocosBagagem, Ler(d, "trocos_bagagem", o => new TrocoBagagem(
            Id(o), Texto(o, "troco"), Int(o, "distancia"))), ct)),
        ("Utilizadores", OperadoresAsync),
        ("Estações", (d, ct) => geral.SubstituirAsync(Tabelas.Estacoes, Ler(d, "estacoes", o => new Estacao(Id(o), Texto(o, "estacao"))), ct)),
        ("Nacionalidades e Viagens", async (d, ct) =>
        {
            // Both tables form one step: if the first replacement throws, the second is not
            // attempted and the whole step counts as failed.
            await geral.SubstituirAsync(Tabelas.Nacionalidades, Ler(d, "nacionalidades", o => new Opcao(Id(o), Texto(o, "nacionalidade"))), ct);
            await geral.SubstituirAsync(Tabelas.Viagens, Ler(d, "viagens", o => new Opcao(Id(o), Texto(o, "viagen"))), ct);
        }),
    ];

    public IReadOnlyList<string> Passos => [.. Etapas.Select(e => e.Nome)];

    public async Task<ResultadoSync> SincronizarAsync(IProgress<ProgressoSync>? progresso = null, CancellationToken ct = default)
    {
        // Taken once, so the names, the count used in progress and the delegates that run all come
        // from the same list.
        var etapas = Etapas;
        JsonObject dados;
        try
        {
            dados = await fonte.CarregarAsync(ct);
        }
        catch (ApiV1Exception e)
        {
            await log.LogAsync(Categoria, "Falha ao obter os dados mestre: " + e.MensagemCompleta, true, ct);
            // The data never arrived, so every step is reported failed and the device state comes
            // from the exception. Exceptions of any other type are not caught here and leave the
            // method.
            return new ResultadoSync([.. etapas.Select(p => p.Nome)], Estado(e));
        }

        var falhas = new List<string>();
        for (int i = 0; i < etapas.Count; i++)
        {
            var (nome, correr) = etapas[i];
            // Progress is reported before each step with its zero-based index: with the 12 steps,
            // the first report is (Comboios, 0, 12).
            progresso?.Report(new ProgressoSync(nome, i, etapas.Count));
            if (!await CorrerAsync(nome, correr, dados, ct))
                falhas.Add(nome);
        }
        // A closing report with an empty name and the index equal to the count, e.g. ("", 12, 12),
        // marks completion.
        progresso?.Report(new ProgressoSync("", etapas.Count, etapas.Count));
        // The load succeeded, so the state is Ativo even when some steps failed; the failures
        // appear only in the list.
        return new ResultadoSync(falhas, EstadoDispositivo.Ativo);
    }

    public async Task<ResultadoSync> SincronizarPassoAsync(string passo, CancellationToken ct = default)
    {
        // Etapas holds value tuples, so an unknown name yields the default tuple with a null
        // Correr instead of throwing. The name match is ordinal and case-sensitive.
        var etapa = Etapas.FirstOrDefault(e => e.Nome == passo);
        if (etapa.Correr is null)
            return new ResultadoSync([passo], EstadoDispositivo.Ativo);
        try
        {
            // One step asks the server again, so it brings what changed there.
            fonte.Invalidar();
            var dados = await fonte.CarregarAsync(ct);
            return new ResultadoSync(await CorrerAsync(passo, etapa.Correr, dados, ct) ? [] : [passo], EstadoDispositivo.Ativo);
        }
        catch (ApiV1Exception e)
        {
            await log.LogAsync(Categoria, $"Falha ao obter os dados de {passo}: {e.MensagemCompleta}", true, ct);
            return new ResultadoSync([passo], Estado(e));
        }
    }

    /// <summary>Takes the train's row and its cabins as the server has them, seat state included.</summary>
    public async Task<ResultadoSync> ReporComboioAsync(int id, CancellationToken ct = default)
    {
        const string passo = "Comboios";
        try
        {
            fonte.Invalidar();
            var dados = await fonte.CarregarAsync(ct);
            // The train is picked by id from the whole freshly loaded /dados; a train that is not
            // there is logged and reported as a failed Comboios step.
            var comboio = Ler(dados, "comboios", Comboio).FirstOrDefault(c => c.Id == id);
            if (comboio is null)
            {
                await log.LogAsync(Categoria, $"O comboio {id} não existe no servidor", true, ct);
                return new ResultadoSync([passo], EstadoDispositivo.Ativo);
            }
            // Unlike ComboiosAsync, this writes the server's carriage and seat values over the
            // local ones.
            await geral.AtualizarComboioAsync(comboio, ct);
            // Only cabins whose comboio_id equals this id are updated, each with its server
            // Estado; other local cabins are not touched here.
            foreach (var camarote in Ler(dados, "camarotes", Camarote).Where(c => c.ComboioId == id))
                await geral.AtualizarCamaroteAsync(camarote, ct);
            await log.LogAsync(Categoria, $"Comboio {comboio.Numero} reposto do servidor", false, ct);
            return new ResultadoSync([], EstadoDispositivo.Ativo);
        }
        catch (ApiV1Exception e)
        {
            await log.LogAsync(Categoria, $"Falha ao repor o comboio {id}: {e.MensagemCompleta}", true, ct);
            return new ResultadoSync([passo], Estado(e));
        }
    }

    /// <summary>
    /// Turns any step exception into false after logging it. OperationCanceledException passes
    /// through, so cancelling stops the whole sync instead of counting as one failed step.
    /// </summary>
    private async Task<bool> CorrerAsync(string nome, Passo correr, JsonObject dados, CancellationToken ct)
    {
        try
        {
            await correr(dados, ct);
            return true;
        }
        catch (Exception e) when (e is not OperationCanceledException)
        {
            await log.LogAsync(Categoria, $"Falha no passo {nome}: {e.Message}", true, ct);
            return false;
        }
    }

    private async Task ComboiosAsync(JsonObject dados, CancellationToken ct)
    {
        // Local trains are keyed by id; a duplicate local id makes ToDictionary throw, which fails
        // this step.
        var locais = (await geral.ComboiosAsync(ct)).ToDictionary(c => c.Id);
        // For a train already known locally, the number and type come from the server but
        // carriages 1–3 and seats 1–3 stay local: a server lugar1 of 0 against a local Lugar1 of
        // 17 keeps 17. A train new to this device takes every server value.
        var comboios = Ler(dados, "comboios", Comboio)
            .Select(c => locais.TryGetValue(c.Id, out var l)
                ? c with
                {
                    Carruagem1 = l.Carruagem1, Carruagem2 = l.Carruagem2, Carruagem3 = l.Carruagem3,
                    Lugar1 = l.Lugar1, Lugar2 = l.Lugar2, Lugar3 = l.Lugar3,
                }
                : c)
            .ToList();
        await geral.SubstituirAsync(Tabelas.Comboios, comboios, ct);
    }

    private async Task CamarotesAsync(JsonObject dados, CancellationToken ct)
    {
        var locais = (await geral.CamarotesAsync(ct)).ToDictionary(c => c.Id);
        // A cabin keeps its local Estado only when its id exists locally and it still belongs to
        // the same train; a cabin moved to another comboio_id takes the server Estado.
        var camarotes = Ler(dados, "camarotes", Camarote)
            .Select(c => locais.TryGetValue(c.Id, out var l) && l.ComboioId == c.ComboioId ? c with { Estado = l.Estado } : c)
            .ToList();
        await geral.SubstituirAsync(Tabelas.Camarotes, camarotes, ct);
    }

    /// <summary>An empty operator list from the server removes no one (see <see cref="LoginService.OperadoresARemover"/>).</summary>
    private async Task OperadoresAsync(JsonObject dados, CancellationToken ct)
    {
        var operadores = Ler(dados, "operadores", o => new User(
            Id(o), Texto(o, "name"), Texto(o, "email"), Int(o, "numero"), Int(o, "estado_id"),
            Int(o, "privilegio_id"), Texto(o, "password")));
        // The names to remove are computed before the empty check, with the local admin id
        // appended to the ids kept; here they serve only the log line.
        var remover = LoginService.OperadoresARemover(await users.ListarAsync(ct),
            [.. operadores.Select(o => o.Id).Append(RepositoryUsers.AdminLocalId)]);
        // An empty or missing operadores array ends the step without touching users, and the step
        // counts as a success.
        if (operadores.Count == 0)
            return;
        await users.SubstituirOperadoresAsync(operadores, ct);
        if (remover.Count > 0)
            await log.LogAsync(Categoria, "Operadores removidos: " + string.Join(", ", remover), false, ct);
    }

    /// <summary>
    /// The checks run in this order, so an exception that is both a device block and a network
    /// error maps to Bloqueado; when none of the flags is set, the result is Ativo.
    /// </summary>
    private static EstadoDispositivo Estado(ApiV1Exception e) =>
        e.IsDeviceBlocked ? EstadoDispositivo.Bloqueado
        : e.RequiresReactivation ? EstadoDispositivo.ReativacaoNecessaria
        : e.IsNetwork ? EstadoDispositivo.SemLigacao
        : EstadoDispositivo.Ativo;

    private static Comboio Comboio(JsonObject o) => new(
        Id(o), Int(o, "numero"), Int(o, "carruagem1"), Int(o, "carruagem2"), Int(o, "carruagem3"),
        Int(o, "lugar1"), Int(o, "lugar2"), Int(o, "lugar3"), Int(o, "tiposcombio_id"));

    private static Camarote Camarote(JsonObject o) =>
        new(Id(o), Texto(o, "camarote"), Int(o, "estado"), Int(o, "comboio_id"));

    private static TiposComboio TipoComboio(JsonObject o) => new(
        Id(o), Texto(o, "nome"), Int(o, "lugarclasse1"), Int(o, "lugarclasse2"), Int(o, "lugarclasse3"));

    /// <summary>
    /// A missing resource, or one that is not an array, gives an empty list, and array items that
    /// are not objects are skipped.
    /// </summary>
    private static IReadOnlyList<T> Ler<T>(JsonObject dados, string recurso, Func<JsonObject, T> map) =>
        dados[recurso] is JsonArray lista ? [.. lista.OfType<JsonObject>().Select(map)] : [];

    private static int Id(JsonObject o) => Int(o, "id");

    private static int Int(JsonObject o, string campo) => ApiJson.AsInt(o[campo], 0);

    private static double Real(JsonObject o, string campo) => ApiJson.AsDouble(o[campo], 0);

    private static string Texto(JsonObject o, string campo) => ApiJson.AsString(o[campo], "");
}
