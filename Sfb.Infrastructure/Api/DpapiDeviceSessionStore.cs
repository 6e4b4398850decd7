using System.Text.Json.Nodes;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Common;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Api;

/// <summary>
/// Token, dispositivo e etag dos dados mestre em ficheiro cifrado com DPAPI (escopo do
/// utilizador, entropia fixa).
///
/// Toda a escrita parte da sessão atual (lida do ficheiro se ainda não estiver em cache) e
/// grava o campo novo por cima do que já está; só o <see cref="LimparAsync"/> apaga o ficheiro.
/// </summary>
public sealed class DpapiDeviceSessionStore : IDeviceSessionStore
{
    // Entropia fixa: impede desencriptar o ficheiro noutra máquina ou noutro perfil de utilizador.
    private static readonly byte[] Entropia = System.Text.Encoding.UTF8.GetBytes("SFB.sfbwin.sessao.v1");

    private readonly string _caminho;
    private readonly SemaphoreSlim _lock = new(1, 1);
    private Sessao? _cache;

    public DpapiDeviceSessionStore(string caminho) => _caminho = caminho;

    public DpapiDeviceSessionStore(AppPaths paths) : this(paths.Sessao)
    {
    }

    public async Task<string?> LerTokenAsync(CancellationToken ct = default) =>
        (await LerAsync(ct)).Token;

    /// <summary>
    /// A new session always drops the etag, because it belonged to the master data of the previous
    /// token.
    /// </summary>
    public Task GuardarSessaoAsync(string token, DispositivoSessao dispositivo,
        CancellationToken ct = default) =>
        AlterarAsync(_ => new Sessao(token, dispositivo, Etag: null), ct);

    public async Task<DispositivoSessao?> LerDispositivoAsync(CancellationToken ct = default) =>
        (await LerAsync(ct)).Dispositivo;

    /// <summary>
    /// Token and etag are kept; only the device changes.
    /// </summary>
    public Task GuardarDispositivoAsync(DispositivoSessao dispositivo, CancellationToken ct = default) =>
        AlterarAsync(s => s with { Dispositivo = dispositivo }, ct);

    public async Task<string?> LerDadosEtagAsync(CancellationToken ct = default) =>
        (await LerAsync(ct)).Etag;

    /// <summary>
    /// An empty etag is stored as null, so "" reads back as null.
    /// </summary>
    public Task GuardarDadosEtagAsync(string? etag, CancellationToken ct = default) =>
        AlterarAsync(s => s with { Etag = string.IsNullOrEmpty(etag) ? null : etag }, ct);

    public async Task LimparAsync(CancellationToken ct = default)
    {
        await _lock.WaitAsync(ct);
        try
        {
            // Set before deleting so later reads see "deactivated" without reading the file.
            _cache = new Sessao(null, null, null);
            if (File.Exists(_caminho))
                File.Delete(_caminho);
        }
        finally
        {
            _lock.Release();
        }
    }

    private async Task<Sessao> LerAsync(CancellationToken ct)
    {
        // Lock-free fast path. Once cached, the file is not reread.
        var cache = _cache;
        if (cache is not null)
            return cache;

        await _lock.WaitAsync(ct);
        try
        {
            // Checked again under the lock in case another caller filled the cache while this one
            // waited.
            return _cache ??= await LerFicheiroAsync(ct);
        }
        finally
        {
            _lock.Release();
        }
    }

    private async Task<Sessao> LerFicheiroAsync(CancellationToken ct)
    {
        try
        {
            var bytes = await Seguranca.Dpapi.LerAsync(_caminho, Entropia, ct: ct);
            if (bytes is null || JsonNode.Parse(bytes) is not JsonObject json)
                return new Sessao(null, null, null);

            var dispositivo = json["dispositivo"] as JsonObject;
            return new Sessao(
                Json.TextoOuNulo(json["token"]),
                dispositivo is null ? null : DispositivoSessao.FromApi(dispositivo),
                Json.TextoOuNulo(json["etag"]));
        }
        catch (Exception e) when (e is System.Security.Cryptography.CryptographicException
                                          or System.Text.Json.JsonException)
        {
            // Sessão ilegível (outra máquina ou utilizador, ou ficheiro corrompido): tratamo-la
            // como desativado e o ecrã de ativação repõe-na.
            return new Sessao(null, null, null);
        }
    }

    private async Task AlterarAsync(Func<Sessao, Sessao> alterar, CancellationToken ct)
    {
        await _lock.WaitAsync(ct);
        try
        {
            // With no cache, the change starts from the file's contents. For example,
            // GuardarDadosEtagAsync before any read keeps the token already on disk. That read is
            // not cached if the write then fails.
            var atual = _cache ?? await LerFicheiroAsync(ct);
            var nova = alterar(atual);

            var json = new JsonObject
            {
                ["token"] = nova.Token,
                ["dispositivo"] = nova.Dispositivo?.ToApi(),
                ["etag"] = nova.Etag,
            };
            await Seguranca.Dpapi.EscreverAsync(_caminho,
                System.Text.Encoding.UTF8.GetBytes(json.ToJsonString()), Entropia, ct: ct);
            // The cache is replaced only after the write succeeds.
            _cache = nova;
        }
        finally
        {
            _lock.Release();
        }
    }

    /// <summary>
    /// Imutável: a cópia exposta em cache é a própria instância, pelo que a alteração tem de ser
    /// uma nova (<c>with</c>), não uma mutação dos campos.
    /// </summary>
    private sealed record Sessao(string? Token, DispositivoSessao? Dispositivo, string? Etag);
}
