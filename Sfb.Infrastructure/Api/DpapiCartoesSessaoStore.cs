using System.Text.Json.Nodes;
using Sfb.Domain.Cartoes;
using Sfb.Domain.Common;

namespace Sfb.Infrastructure.Api;

/// <summary>
/// Token e dispositivo <i>do módulo de cartões</i>, em ficheiro próprio (DPAPI, escopo do
/// utilizador, entropia diferente da sessão geral — não é possível ler um pelo outro).
/// </summary>
public sealed class DpapiCartoesSessaoStore : ICartoesSessaoStore
{
    // Entropia fixa: impede desencriptar o ficheiro noutra máquina ou noutro perfil de utilizador.
    private static readonly byte[] Entropia = System.Text.Encoding.UTF8.GetBytes("SFB.sfbwin.cartoes.v1");

    private readonly string _caminho;
    /// <summary>
    /// Serialises writes, deletes and the first file read.
    /// </summary>
    private readonly SemaphoreSlim _lock = new(1, 1);
    private Sessao? _cache;

    public DpapiCartoesSessaoStore(string caminho) => _caminho = caminho;

    public DpapiCartoesSessaoStore(AppPaths paths) : this(paths.SessaoCartoes)
    {
    }

    public async Task<string?> LerTokenAsync(CancellationToken ct = default) =>
        (await LerAsync(ct)).Token;

    public async Task<CartaoDispositivo?> LerDispositivoAsync(CancellationToken ct = default) =>
        (await LerAsync(ct)).Dispositivo;

    public async Task GuardarAsync(string token, CartaoDispositivo dispositivo, CancellationToken ct = default)
    {
        await _lock.WaitAsync(ct);
        try
        {
            var json = new JsonObject
            {
                ["token"] = token,
                ["dispositivo"] = dispositivo?.ToJson(),
            };
            await Seguranca.Dpapi.EscreverAsync(_caminho,
                System.Text.Encoding.UTF8.GetBytes(json.ToJsonString()), Entropia, ct: ct);
            // The cache changes only after the write succeeds; if the write throws, readers keep
            // the previous session.
            _cache = new Sessao(token, dispositivo);
        }
        finally
        {
            _lock.Release();
        }
    }

    public async Task LimparAsync(CancellationToken ct = default)
    {
        await _lock.WaitAsync(ct);
        try
        {
            // An empty, non-null cache means later reads return "deactivated" without touching the
            // file.
            _cache = new Sessao(null, null);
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
        // Lock-free fast path. Once the cache is filled, the file is never read again, so changes
        // made to it outside this instance are not seen.
        var cache = _cache;
        if (cache is not null)
            return cache;

        await _lock.WaitAsync(ct);
        try
        {
            // Checked again under the lock because another caller may have filled the cache while
            // this one waited.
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
            // A missing file or a non-object JSON gives an empty session. It is cached like any
            // other result until GuardarAsync or LimparAsync.
            if (bytes is null || JsonNode.Parse(bytes) is not JsonObject json)
                return new Sessao(null, null);

            var dispositivo = json["dispositivo"] as JsonObject;
            return new Sessao(
                Json.TextoOuNulo(json["token"]),
                dispositivo is null ? null : CartaoDispositivo.DeJson(dispositivo));
        }
        catch (Exception e) when (e is System.Security.Cryptography.CryptographicException
                                          or System.Text.Json.JsonException)
        {
            // Como o store geral: token ilegível trata-se como desativado.
            return new Sessao(null, null);
        }
    }

    /// <summary>
    /// Imutável: a cópia exposta em cache é a própria instância, pelo que a alteração tem de ser
    /// uma nova, não uma mutação dos campos.
    /// </summary>
    private sealed record Sessao(string? Token, CartaoDispositivo? Dispositivo);
}
