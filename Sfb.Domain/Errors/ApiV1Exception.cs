/*
 * Carries a failed API v1 call as an exception: status, a textual code, the message, an optional
 * details object and an optional retry-after in seconds. Read-only predicates built from the
 * status and code sort the failure into network, retryable, needs reactivation or blocked device.
 * Details are flattened into "key: value" lines and appended to the message for display.
 */
using System.Text.Json.Nodes;
using Sfb.Domain.Common;

namespace Sfb.Domain.Errors;

/// <summary>Falha num pedido à API v1. Preserva o estado e os detalhes devolvidos.</summary>
public sealed class ApiV1Exception : Exception
{
    /// <summary>
    /// Used only by Rede together with status 0, which is what makes IsNetwork true.
    /// </summary>
    public const string CodigoRede = "sem_ligacao";

    public ApiV1Exception(
        int status,
        string codigo,
        string erro,
        JsonObject? detalhes = null,
        int? retryAfter = null)
        : base(erro)
    {
        Status = status;
        Codigo = codigo;
        Erro = erro;
        // Detalhes is never null; a missing details object becomes an empty one, so DetalhesLinhas
        // yields no lines and MensagemCompleta is just Erro.
        Detalhes = detalhes ?? [];
        RetryAfter = retryAfter;
    }

    public int Status { get; }
    public string Codigo { get; }
    public string Erro { get; }
    public JsonObject Detalhes { get; }
    public int? RetryAfter { get; }

    public static ApiV1Exception Rede(string erro = "Sem ligação ao servidor") =>
        new(status: 0, codigo: CodigoRede, erro: erro);

    /// <summary>
    /// Status 405 and this code match none of the retryable, reactivation or blocked-device checks,
    /// so senders treat it as a definitive failure.
    /// </summary>
    public static ApiV1Exception SomenteLeitura() => new(
        status: 405,
        codigo: "somente_leitura",
        erro: "Os dados alteram-se no painel de administração (sfbadmin).");

    public bool IsNetwork => Status == 0;

    /// <summary>Pode tentar outra vez com backoff (rede, 429, 500, 503 e envios em curso).</summary>
    public bool IsRetryable =>
        IsNetwork || Status is 429 or 500 or 503 || Codigo is "envio_em_curso" or "deposito_em_curso";

    /// <summary>Exige reactivar o estado local do dispositivo.</summary>
    public bool RequiresReactivation => Codigo is "nao_autenticado" or "sem_permissao";

    /// <summary>O dispositivo foi desactivado na administração.</summary>
    public bool IsDeviceBlocked => Codigo == "dispositivo_inativo";

    /// <summary>Os <c>detalhes</c> como uma lista de linhas legíveis.</summary>
    public IReadOnlyList<string> DetalhesLinhas => [.. Detalhes.Select(entry => entry.Value switch
    {
        JsonArray lista => $"{entry.Key}: {string.Join(", ", lista.Select(Json.Texto))}",
        JsonObject mapa => $"{entry.Key}: {string.Join(", ", mapa.Select(e => $"{e.Key}={Json.Texto(e.Value)}"))}",
        var outro => $"{entry.Key}: {Json.Texto(outro)}",
    })];

    /// <summary>
    /// Erro followed by one line per details entry, separated by newlines; with no details it is
    /// Erro alone.
    /// </summary>
    public string MensagemCompleta
    {
        get
        {
            var linhas = DetalhesLinhas;
            return linhas.Count == 0 ? Erro : Erro + "\n" + string.Join('\n', linhas);
        }
    }

    /// <summary>
    /// Gives the detailed text for API errors and falls back to Message for any other exception.
    /// </summary>
    public static string MensagemDe(Exception error) =>
        error is ApiV1Exception e ? e.MensagemCompleta : error.Message;

    public override string ToString() => $"ApiV1Exception({Status} {Codigo}): {Erro}";
}
