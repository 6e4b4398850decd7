/*
 * Loads the aggregated dados resource through ApiV1Client, keeps it in memory for ReuseFor and
 * also stores it in a DPAPI-encrypted file, with its ETag kept in the session store. CarregarAsync
 * returns the in-memory copy while it is fresh; otherwise all concurrent callers share one pending
 * download. DownloadAsync sends the stored ETag, and on 304 it reuses the disk copy. A generation
 * counter, bumped by Invalidar, stops a download that began before invalidation from writing to
 * memory, disk or the ETag. ResetAsync clears memory, the ETag and both cache files.
 */
using System.Security.Cryptography;
using System.Text;
using System.Text.Json;
using System.Text.Json.Nodes;
using Sfb.Domain.Abstractions;
using Sfb.Infrastructure.Seguranca;

namespace Sfb.Infrastructure.Api;

/// <summary>Fonte partilhada do recurso agregado <c>/dados</c>.</summary>
/// <remarks>
/// Os dados carregados reutilizam-se durante <see cref="ReuseFor"/>. Pedidos simultâneos
/// partilham o mesmo download.
/// </remarks>
public sealed class DadosMestreSource
{
    public static readonly IReadOnlyList<string> Recursos =
    [
        "comboios", "tipos_comboio", "estacoes", "zonas", "estacao_comboios", "contas",
        "trocos_passageiro", "trocos_expresso", "tipos_expresso", "trocos_bagagem",
        "produtos", "nacionalidades", "viagens", "horarios", "camarotes", "operadores",
    ];

    /// <summary>
    /// Used on both read and write, so changing it makes the existing cache unreadable and the next
    /// 304 triggers a full download.
    /// </summary>
    static readonly byte[] Entropia = "SFB.sfbwin.dados.v1"u8.ToArray();
    /// <summary>
    /// Example: data loaded at 10:00:00 is reused at 10:01:59, but at 10:02:00 the difference
    /// equals ReuseFor and is not less, so a new download starts.
    /// </summary>
    public static readonly TimeSpan ReuseFor = TimeSpan.FromMinutes(2);

    readonly ApiV1Client _client;
    readonly IDeviceSessionStore _session;
    readonly IClock _clock;
    readonly string _caminhoCache;
    private readonly Lock _lock = new();
    private JsonObject? _dados;
    private DateTimeOffset? _loadedAt;
    private Task<JsonObject>? _pending;
    /// <summary>
    /// Each download captures this value at its start and stores results only while it is
    /// unchanged.
    /// </summary>
    private int _geracao;

    public DadosMestreSource(ApiV1Client client, IDeviceSessionStore session, IClock clock, string caminhoCache) =>
        (_client, _session, _clock, _caminhoCache) = (client, session, clock, caminhoCache);

    public DadosMestreSource(ApiV1Client client, IDeviceSessionStore session, IClock clock, AppPaths paths)
        : this(client, session, clock, paths.CacheDados) { }

    public async Task<IReadOnlyList<JsonObject>> RecursoAsync(string recurso, CancellationToken ct = default)
    {
        var dados = await CarregarAsync(ct);
        // A missing key or a non-array value gives an empty list, and non-object elements are
        // dropped.
        return dados[recurso] is JsonArray lista
            ? [.. lista.OfType<JsonObject>()]
            : [];
    }

    public void Invalidar()
    {
        lock (_lock)
        {
            _dados = null;
            _loadedAt = null;
            // A download still in flight belongs to the old generation and no longer stores anything.
            _geracao++;
            _pending = null;
        }
    }

    public async Task ResetAsync(CancellationToken ct = default)
    {
        Invalidar();
        // Clearing the ETag makes the next request unconditional instead of getting a 304 for a
        // file that is about to be deleted.
        await _session.GuardarDadosEtagAsync(null, ct);
        if (File.Exists(_caminhoCache))
            File.Delete(_caminhoCache);
        ApagarCacheLegado();
    }

    public Task<JsonObject> CarregarAsync(CancellationToken ct = default)
    {
        lock (_lock)
        {
            if (_dados is not null && _loadedAt is { } loadedAt && _clock.Agora - loadedAt < ReuseFor)
                return Task.FromResult(_dados);
            if (_pending is not null)
                return _pending;
            var pending = DownloadAsync(ct);
            // If the task has already finished here, its finally block has already run, so keeping
            // it would leave a completed task as the permanent pending one.
            _pending = pending.IsCompleted ? null : pending;
            return pending;
        }
    }

    private async Task<JsonObject> DownloadAsync(CancellationToken ct)
    {
        // Called under _lock from CarregarAsync.
        var geracao = _geracao;
        try
        {
            var etag = await _session.LerDadosEtagAsync(ct);
            var response = await _client.GetAsync("dados", etag, true, ct);
            // Com 304 usa-se a cópia em disco; se não for legível, pede-se tudo de novo sem ETag.
            if (response.NotModified)
            {
                // The cached copy is kept in memory without rewriting the disk file or the ETag.
                if (await LerCacheAsync(ct) is { } emCache)
                    return Guardar(emCache, geracao);
                // Without an ETag the request cannot return 304, so the full data comes back.
                response = await _client.GetAsync("dados", null, true, ct);
            }
            var dados = response.DataMap;
            // Skipped after invalidation so that a download from before a reset does not recreate
            // the files the reset removed.
            if (Atual(geracao))
            {
                await EscreverCacheAsync(dados, ct);
                await _session.GuardarDadosEtagAsync(response.Etag, ct);
            }
            return Guardar(dados, geracao);
        }
        finally
        {
            lock (_lock)
            {
                // A newer generation may have its own pending download, which an old download must
                // not clear.
                if (geracao == _geracao)
                    _pending = null;
            }
        }
    }

    private bool Atual(int geracao)
    {
        lock (_lock) return geracao == _geracao;
    }

    /// <summary>Keeps the data unless Invalidar ran since its download began.</summary>
    private JsonObject Guardar(JsonObject dados, int geracao)
    {
        lock (_lock)
        {
            if (geracao == _geracao)
            {
                _dados = dados;
                _loadedAt = _clock.Agora;
            }
        }
        return dados;
    }

    private async Task<JsonObject?> LerCacheAsync(CancellationToken ct)
    {
        try
        {
            var raw = await Dpapi.LerAsync(_caminhoCache, Entropia, DataProtectionScope.CurrentUser, ct);
            // A null read and JSON that is not an object both give null, which makes the caller
            // fetch again.
            return raw is null ? null : JsonNode.Parse(raw) as JsonObject;
        }
        catch (Exception ex) when (ex is IOException or JsonException or UnauthorizedAccessException
            or CryptographicException)
        {
            return null;
        }
    }

    private async Task EscreverCacheAsync(JsonObject dados, CancellationToken ct)
    {
        try
        {
            await Dpapi.EscreverAsync(_caminhoCache, Encoding.UTF8.GetBytes(dados.ToJsonString()), Entropia,
                DataProtectionScope.CurrentUser, ct);
            ApagarCacheLegado();
        }
        catch (Exception ex) when (ex is IOException or UnauthorizedAccessException or CryptographicException)
        {
            // Falha de persistência não invalida o download fresco.
        }
    }

    private void ApagarCacheLegado()
    {
        var legado = Path.ChangeExtension(_caminhoCache, ".json");
        // The comparison keeps the current cache from being deleted when its path already ends in
        // .json.
        if (legado != _caminhoCache && File.Exists(legado))
            File.Delete(legado);
    }
}
