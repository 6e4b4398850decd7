using System.Text.Json.Nodes;

namespace Sfb.Domain.Common;

/// <summary>The readers of <see cref="Json"/> in extension form, for <c>node.Inteiro()</c> calls.</summary>
public static class JsonNodeExtensions
{
    public static int? Inteiro(this JsonNode? node) => Json.Inteiro(node);

    public static string? TextoOuNulo(this JsonNode? node) => Json.TextoOuNulo(node);
}
