using System.Globalization;
using System.Text.Json.Nodes;

namespace Sfb.Domain.Common;

/// <summary>Leitura de valores de um JSON já analisado com JsonNode.</summary>
public static class Json
{
    // Uma string devolve o seu texto; outros nós, o seu JSON; null, "null".
    public static string Texto(JsonNode? node)
        => node switch
        {
            null => "null",
            JsonValue v when v.GetValueKind() == System.Text.Json.JsonValueKind.String => v.GetValue<string>(),
            _ => node.ToJsonString(),
        };

    /// <summary>
    /// Unlike Texto, a missing node gives null instead of the text "null".
    /// </summary>
    public static string? TextoOuNulo(JsonNode? node)
        => node is null ? null : Texto(node);

    /// <summary>
    /// Only JSON numbers are read; a number inside a JSON string gives null.
    /// </summary>
    public static double? Numero(JsonNode? node)
        => node is JsonValue v && v.GetValueKind() == System.Text.Json.JsonValueKind.Number
            ? double.Parse(v.ToJsonString(), NumberStyles.Float, CultureInfo.InvariantCulture)
            : null;

    /// <summary>
    /// The fractional part is dropped: 2.9 gives 2.
    /// </summary>
    public static int? Inteiro(JsonNode? node)
        => Numero(node) is { } d ? (int)d : null;
}
