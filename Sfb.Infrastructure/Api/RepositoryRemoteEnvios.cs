using System.Text.Json.Nodes;
using Sfb.Domain.Abstractions;

namespace Sfb.Infrastructure.Api;

/// <summary>
/// Implementação de <see cref="IRepositoryRemoteEnvios"/>: a submissão de um envio por tipo (<c>POST /envios/&lt;tipo&gt;</c>) e a sua
/// consulta (<c>GET /envios/&lt;uuid&gt;</c>) sobre o <see cref="ApiV1Client"/>.
/// </summary>
public sealed class RepositoryRemoteEnvios : IRepositoryRemoteEnvios
{
    private readonly ApiV1Client api;

    public RepositoryRemoteEnvios(ApiV1Client client)
    {
        api = client;
    }

    public async Task<JsonObject> EnviarAsync(string tipo, JsonObject payload, CancellationToken ct = default)
    {
        // The tipo is put into the path unescaped, and only the response's data object is
        // returned.
        var json = await api.PostAsync("envios/" + tipo, payload, cachear: true, ct: ct);
        return json.DataMap;
    }

    public async Task<JsonObject> ConsultarAsync(string uuid, CancellationToken ct = default)
    {
        // The uuid is escaped so that it stays a single path segment.
        var json = await api.GetAsync("envios/" + Uri.EscapeDataString(uuid), null, cachear: true, ct: ct);
        return json.DataMap;
    }
}
