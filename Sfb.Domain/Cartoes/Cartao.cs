/*
 * Builds a VIP service card from an API JSON object, reading English keys and falling back to
 * Portuguese keys for the number and balance.
 */
using System.Text.Json.Nodes;
using Sfb.Domain.Common;

namespace Sfb.Domain.Cartoes;

/// <summary>Cartão de serviços VIP obtido pela API.</summary>
public sealed record Cartao(int Id, string Numero, double Saldo, string Titular, string Provincia)
{
    /// <summary>
    /// Where the helpers yield null, the field falls back to 0 or an empty string instead of
    /// failing.
    /// </summary>
    public static Cartao DeJson(JsonObject json) => new(
        Json.Inteiro(json["id"]) ?? 0,
        Json.TextoOuNulo(json["number"]) ?? Json.TextoOuNulo(json["numero"]) ?? "",
        Json.Numero(json["value"]) ?? Json.Numero(json["valor"]) ?? 0,
        Json.TextoOuNulo(json["owner"]) ?? "",
        Json.TextoOuNulo(json["province"]) ?? "");
}
