using System.Text.Json.Nodes;

namespace Sfb.Infrastructure.Api;

/// <summary>
/// The JSON envelopes of the two HTTP APIs, shared by the clients here and by the stand-in server
/// (stubs/SfbServer compiles this same file).
/// API v1: a success is <c>{"data": ...}</c>; a failure carries the HTTP status and
/// <c>{"codigo": "...", "erro": "...", "detalhes": {...}}</c>.
/// Cards API: <c>{"status": true|false, "data": ..., "message": "...", "code": "..."}</c>.
/// </summary>
public static class ApiV1Contrato
{
    public const string Data = "data";
    public const string Codigo = "codigo";
    public const string Erro = "erro";
    public const string Detalhes = "detalhes";

    public static JsonObject Resposta(JsonNode? data) => new() { [Data] = data };

    public static JsonObject Falha(string codigo, string erro, JsonObject? detalhes = null)
    {
        var corpo = new JsonObject { [Codigo] = codigo, [Erro] = erro };
        if (detalhes is not null)
            corpo[Detalhes] = detalhes;
        return corpo;
    }

    public static JsonObject CartoesResposta(JsonNode? data, string message = "") =>
        new() { ["status"] = true, ["data"] = data, ["message"] = message };

    public static JsonObject CartoesFalha(string message, string? code = null)
    {
        var corpo = new JsonObject { ["status"] = false, ["message"] = message };
        if (code is not null)
            corpo["code"] = code;
        return corpo;
    }
}
