using System.Text.Json.Nodes;
using Sfb.Domain.Common;

namespace Sfb.Infrastructure.Api;

/// <summary>The Domain's JSON readers (<see cref="Json"/>) with a value for a missing or unreadable field.</summary>
internal static class ApiJson
{
    public static int AsInt(JsonNode? node, int dflt) => Json.Inteiro(node) ?? dflt;

    public static double AsDouble(JsonNode? node, double dflt) => Json.Numero(node) ?? dflt;

    public static string AsString(JsonNode? node, string dflt) => Json.TextoOuNulo(node) ?? dflt;
}
