/*
 * Immutable record of a queued send that holds the JSON payload, its state, error, reference and
 * response details, and its timestamps, with computed views into the payload and response.
 */
using System.Text.Json.Nodes;

namespace Sfb.Domain.Models;

public sealed record EnvioPendente
{
    public int Id { get; init; }
    public required string Uuid { get; init; }
    public required TipoBilhete Tipo { get; init; }
    public required JsonObject Payload { get; init; }
    public EstadoEnvio Estado { get; init; }
    public string? CodigoErro { get; init; }
    public string? MensagemErro { get; init; }
    public string? Referencia { get; init; }
    public JsonObject? Resposta { get; init; }
    public int Tentativas { get; init; }
    public required DateTimeOffset CriadoEm { get; init; }
    public DateTimeOffset? EnviadoEm { get; init; }

    /// <summary>
    /// When Common.Json.Inteiro gives null for "quant", Quant is 0.
    /// </summary>
    public int Quant => Common.Json.Inteiro(Payload["quant"]) ?? 0;
    public double Valor => Common.Json.Numero(Payload["valor"]) ?? 0;
    /// <summary>
    /// Builds a new list on each read, drops entries that are not objects, and gives an empty list
    /// when "itens" is missing or not an array.
    /// </summary>
    public IReadOnlyList<JsonObject> Itens => Payload["itens"] is JsonArray itens ? itens.OfType<JsonObject>().ToList() : [];
    /// <summary>
    /// Null whenever Resposta is null.
    /// </summary>
    public string? Aviso => Common.Json.TextoOuNulo(Resposta?["aviso"]);
}
