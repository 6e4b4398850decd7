/*
 * Keeps the token, device and master-data etag in properties instead of on disk. Saving a session
 * replaces the token and device and drops the etag. Saving only the device keeps the token and
 * etag, and clearing empties all three.
 */
using Sfb.Domain.Abstractions;

namespace Sfb.Infrastructure.Api;

/// <summary>Store de memória, para testes: evita tocar no disco e na DPAPI.</summary>
public sealed class InMemoryDeviceSessionStore(string? token = null) : IDeviceSessionStore
{
    /// <summary>
    /// A non-empty token given to the constructor makes LerTokenAsync return it before anything is
    /// saved.
    /// </summary>
    public string? Token { get; private set; } = token;
    public DispositivoSessao? Dispositivo { get; private set; }
    public string? DadosEtag { get; private set; }

    public Task<string?> LerTokenAsync(CancellationToken ct = default) => Task.FromResult(Token);

    public Task GuardarSessaoAsync(string token, DispositivoSessao dispositivo, CancellationToken ct = default)
    {
        Token = token;
        Dispositivo = dispositivo;
        // A new session always starts without an etag, even if one was stored before.
        DadosEtag = null;
        return Task.CompletedTask;
    }

    public Task<DispositivoSessao?> LerDispositivoAsync(CancellationToken ct = default) =>
        Task.FromResult(Dispositivo);

    public Task GuardarDispositivoAsync(DispositivoSessao dispositivo, CancellationToken ct = default)
    {
        Dispositivo = dispositivo;
        return Task.CompletedTask;
    }

    public Task<string?> LerDadosEtagAsync(CancellationToken ct = default) => Task.FromResult(DadosEtag);

    public Task GuardarDadosEtagAsync(string? etag, CancellationToken ct = default)
    {
        // An empty etag is stored as null, so "" and null read back the same.
        DadosEtag = string.IsNullOrEmpty(etag) ? null : etag;
        return Task.CompletedTask;
    }

    public Task LimparAsync(CancellationToken ct = default)
    {
        Token = null;
        Dispositivo = null;
        DadosEtag = null;
        return Task.CompletedTask;
    }
}
