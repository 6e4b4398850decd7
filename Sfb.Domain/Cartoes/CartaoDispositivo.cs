/*
 * Maps a device-specific card to and from JSON, with its station nested as a separate object
 * holding an id and a name.
 */
using System.Text.Json.Nodes;
using Sfb.Domain.Common;

namespace Sfb.Domain.Cartoes;

/// <summary>Cartão específico de um dispositivo.</summary>
public sealed record CartaoDispositivo(int Id, string Nome, int EstacaoId, string EstacaoNome)
{
    public static CartaoDispositivo DeJson(JsonObject json)
    {
        // If "station" is missing or is not an object, estacao is null, so the station id and name
        // fall back to 0 and an empty string.
        var estacao = json["station"] as JsonObject;
        return new CartaoDispositivo(
            Json.Inteiro(json["id"]) ?? 0,
            Json.TextoOuNulo(json["name"]) ?? "",
            Json.Inteiro(estacao?["id"]) ?? 0,
            Json.TextoOuNulo(estacao?["name"]) ?? "");
    }

    /// <summary>
    /// Writes the same nested key layout that DeJson reads.
    /// </summary>
    public JsonObject ToJson() => new()
    {
        ["id"] = Id,
        ["name"] = Nome,
        ["station"] = new JsonObject { ["id"] = EstacaoId, ["name"] = EstacaoNome },
    };
}
