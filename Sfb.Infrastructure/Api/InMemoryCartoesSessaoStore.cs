/*
 * Keeps the card-module token and device in two properties instead of persisting them. Saving
 * replaces both values, and clearing sets both to null; every call completes synchronously.
 */
using Sfb.Domain.Cartoes;

namespace Sfb.Infrastructure.Api;

/// <summary>Store de memória do módulo de cartões, para testes: nunca toca no disco.</summary>
public sealed class InMemoryCartoesSessaoStore : ICartoesSessaoStore
{
    /// <summary>
    /// Passing a token lets a test start from a session that already looks activated.
    /// </summary>
    public InMemoryCartoesSessaoStore(string? token = null, CartaoDispositivo? dispositivo = null)
    {
        Token = token;
        Dispositivo = dispositivo;
    }

    public string? Token { get; private set; }
    public CartaoDispositivo? Dispositivo { get; private set; }

    public Task<string?> LerTokenAsync(CancellationToken ct = default) => Task.FromResult(Token);
    public Task<CartaoDispositivo?> LerDispositivoAsync(CancellationToken ct = default) =>
        Task.FromResult(Dispositivo);

    public Task GuardarAsync(string token, CartaoDispositivo dispositivo, CancellationToken ct = default)
    {
        Token = token;
        Dispositivo = dispositivo;
        return Task.CompletedTask;
    }

    public Task LimparAsync(CancellationToken ct = default)
    {
        Token = null;
        Dispositivo = null;
        return Task.CompletedTask;
    }
}
