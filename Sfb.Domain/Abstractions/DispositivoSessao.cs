/*
 * Converts a session device between the record and the API's nested JSON, where the station is a
 * child object. ToApi writes back the same shape that FromApi reads.
 */
using System.Text.Json.Nodes;
using Sfb.Domain.Common;

namespace Sfb.Domain.Abstractions;

/// <summary>
/// Equipamento instalado na sessão corrente, na forma JSON
/// <c>{"id","numero","localizacao","estacao":{"id","nome"}}</c>.
/// </summary>
public sealed record DispositivoSessao(int Id, string Numero, string Localizacao, int EstacaoId, string EstacaoNome)
{
    public static DispositivoSessao FromApi(JsonObject json)
    {
        // A missing or non-object "estacao" leaves this null, so the station id and name fall back
        // to 0 and "".
        var estacao = json["estacao"] as JsonObject;
        return new DispositivoSessao(
            json["id"].Inteiro() ?? 0,
            json["numero"].TextoOuNulo() ?? "",
            json["localizacao"].TextoOuNulo() ?? "",
            estacao?["id"].Inteiro() ?? 0,
            estacao?["nome"].TextoOuNulo() ?? "");
    }

    public JsonObject ToApi() => new()
    {
        ["id"] = Id,
        ["numero"] = Numero,
        ["localizacao"] = Localizacao,
        ["estacao"] = new JsonObject { ["id"] = EstacaoId, ["nome"] = EstacaoNome },
    };
}
