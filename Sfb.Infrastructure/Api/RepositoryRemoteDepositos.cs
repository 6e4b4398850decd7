/*
 * Wraps the shared ApiV1Client for the deposit endpoints. It lists envios not yet deposited,
 * registers a deposit by building a multipart form from a NovoDeposito and posting it, lists
 * deposit summaries (optionally filtered by state) and fetches one deposit. Responses are mapped
 * into domain records by static mappers that fall back to 0, "" or null when a field is missing,
 * and DepositoDe reuses ResumoDe on the same JSON object. The form owns the file streams opened
 * while it is built, so it must be disposed after the post.
 */
using System.Globalization;
using System.Net.Http.Headers;
using System.Text.Json.Nodes;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Common;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Api;

/// <summary>
/// Depósitos feitos pelo cliente: submissão (multipart), histórico e consulta no servidor, e envios por depositar, sobre o
/// <see cref="ApiV1Client"/>.
/// </summary>
public sealed class RepositoryRemoteDepositos : IRepositoryRemoteDepositos
{
    private readonly ApiV1Client api;

    public RepositoryRemoteDepositos(ApiV1Client client)
    {
        api = client;
    }

    public async Task<IReadOnlyList<EnvioLivre>> EnviosLivresAsync(CancellationToken ct = default)
    {
        var json = await api.GetAsync("depositos/envios", null, cachear: true, ct: ct);
        // Each element of the response's data list becomes one EnvioLivre through EnvioLivreDe.
        return json.DataList.Select(EnvioLivreDe).ToList();
    }

    public async Task<Deposito> RegistarAsync(NovoDeposito deposito, CancellationToken ct = default)
    {
        using MultipartFormDataContent formulario = MontarFormulario(deposito);

        // The using declaration keeps the form, and the file streams it owns, open until the
        // awaited post finishes; they are disposed when the method exits.
        var json = await api.PostMultipartAsync("depositos", formulario, ct);
        return DepositoDe(json.DataMap);
    }

    public async Task<IReadOnlyList<DepositoResumo>> ListarAsync(EstadoDeposito? estado = null, CancellationToken ct = default)
    {
        // A null estado sends no filter; otherwise the enum's API text becomes the query value.
        string caminho = estado is { } e ? "depositos?estado=" + e.Api() : "depositos";

        var json = await api.GetAsync(caminho, null, cachear: true, ct: ct);
        return json.DataList.Select(ResumoDe).ToList();
    }

    public async Task<Deposito> ConsultarAsync(string uuid, CancellationToken ct = default)
    {
        // Escaping keeps the uuid a single path segment, so "a/b" is sent as "a%2Fb".
        var json = await api.GetAsync("depositos/" + Uri.EscapeDataString(uuid), null, cachear: true, ct: ct);
        return DepositoDe(json.DataMap);
    }

    /// <summary>
    /// Monta o formulário do depósito: os campos
    /// <c>uuid</c>, <c>user_id</c>, <c>conta_id</c>, <c>envios[]</c>, <c>valor</c>, <c>datadeposito</c>, <c>numerotalao</c>, <c>depositante</c>,
    /// <c>detalhe</c>, e os ficheiros em <c>comprovativo</c> e <c>anexos[i][ficheiro]</c> (com a descrição em <c>anexos[i][descricao]</c>).
    /// Cada ficheiro ganha um <see cref="StreamContent"/> com o tipo MIME da sua extensão.
    /// </summary>
    internal static MultipartFormDataContent MontarFormulario(NovoDeposito d)
    {
        var form = new MultipartFormDataContent();
        // Adds one text part under the given form field name.
        void Campo(string nome, string valor) => form.Add(new StringContent(valor), nome);

        try
        {
            Campo("uuid", d.Uuid);
            // The invariant culture keeps the number free of locale-specific digits or separators.
            Campo("user_id", d.UserId.ToString(CultureInfo.InvariantCulture));
            Campo("conta_id", d.ContaId.ToString(CultureInfo.InvariantCulture));
            // Adds one envios[] part per id; an empty list adds none.
            foreach (int id in d.Envios)
                Campo("envios[]", id.ToString(CultureInfo.InvariantCulture));
            // Always two decimals with a dot: 12.5 becomes "12.50" and 3.456 becomes "3.46".
            Campo("valor", d.Valor.ToString("0.00", CultureInfo.InvariantCulture));
            Campo("datadeposito", d.Datadeposito);
            Campo("numerotalao", d.Numerotalao);
            Campo("depositante", d.Depositante);
            // The detalhe field is left out entirely when it is null or empty.
            if (!string.IsNullOrEmpty(d.Detalhe))
                Campo("detalhe", d.Detalhe);

            // Opens the proof file now; if it is missing or unreadable, the exception reaches the
            // catch below.
            form.Add(Ficheiro(d.ComprovativoCaminho), "comprovativo", Path.GetFileName(d.ComprovativoCaminho));
            for (int i = 0; i < d.Anexos.Count; i++)
            {
                AnexoDeposito a = d.Anexos[i];
                form.Add(Ficheiro(a.Caminho), $"anexos[{i}][ficheiro]", Path.GetFileName(a.Caminho));
                // The shared index i pairs each file with its description; an empty description
                // adds no part.
                if (a.Descricao.Length > 0)
                    Campo($"anexos[{i}][descricao]", a.Descricao);
            }

            return form;
        }
        catch
        {
            // Releases the parts and file streams already added before rethrowing, since the
            // caller never receives the form.
            form.Dispose();
            throw;
        }
    }

    private static StreamContent Ficheiro(string caminho)
    {
        // The stream from File.OpenRead belongs to this content and is closed when the form is
        // disposed.
        var conteudo = new StreamContent(File.OpenRead(caminho));
        conteudo.Headers.ContentType = new MediaTypeHeaderValue(TipoMime(caminho));
        return conteudo;
    }

    /// <summary>O tipo MIME de um anexo, por extensão.</summary>
    internal static string TipoMime(string caminho) => Path.GetExtension(caminho).ToLowerInvariant() switch
    {
        ".jpg" or ".jpeg" => "image/jpeg",
        ".png" => "image/png",
        ".webp" => "image/webp",
        ".pdf" => "application/pdf",
        ".doc" => "application/msword",
        ".docx" => "application/vnd.openxmlformats-officedocument.wordprocessingml.document",
        ".xls" => "application/vnd.ms-excel",
        ".xlsx" => "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet",
        _ => "application/octet-stream",
    };

    /// <summary>
    /// quant_atual and valor_atual take precedence and fall back to quant and valor when absent or
    /// null; a missing dispositivo or estacao object yields "".
    /// </summary>
    internal static EnvioLivre EnvioLivreDe(JsonObject json) => new(
        ApiJson.AsInt(json["id"], 0),
        ApiJson.AsString(json["referencia"], ""),
        ApiJson.AsString(json["tipo"], ""),
        ApiJson.AsString((json["dispositivo"] as JsonObject)?["numero"], ""),
        ApiJson.AsString((json["estacao"] as JsonObject)?["nome"], ""),
        Data(json["enviado_em"]),
        ApiJson.AsInt(json["quant_atual"] ?? json["quant"], 0),
        ApiJson.AsDouble(json["valor_atual"] ?? json["valor"], 0),
        ApiJson.AsDouble(json["nao_numerario"], 0),
        ApiJson.AsDouble(json["a_depositar"], 0));

    /// <summary>Uma linha de <c>GET /depositos</c> em <see cref="DepositoResumo"/>.</summary>
    internal static DepositoResumo ResumoDe(JsonObject json) => new(
        ApiJson.AsString(json["uuid"], ""),
        ApiJson.AsInt(json["deposito_id"], 0),
        EstadoDepositoExtensions.FromApi(Json.TextoOuNulo(json["estado"])),
        Json.TextoOuNulo(json["motivo_rejeicao"]),
        Data(json["decidido_em"]),
        ApiJson.AsString(json["numerotalao"], ""),
        ApiJson.AsDouble(json["valor"], 0),
        ApiJson.AsString(json["datadeposito"], ""),
        (json["envios"] as JsonArray)?.Count ?? ApiJson.AsInt(json["envios"], 0),
        Data(json["recebido_em"]));

    internal static Deposito DepositoDe(JsonObject json)
    {
        // Missing conta or nao_numerario_por_forma objects are replaced by empty ones, so later
        // lookups produce defaults instead of failing.
        JsonObject conta = json["conta"] as JsonObject ?? new JsonObject();
        JsonObject naoNumerarioPorForma = json["nao_numerario_por_forma"] as JsonObject ?? new JsonObject();
        // The summary fields come from the same top-level object as the detail fields.
        DepositoResumo resumo = ResumoDe(json);

        // OfType skips array elements that are not objects, and a missing array gives an empty
        // list.
        var envios = ((json["envios"] as JsonArray) ?? new JsonArray())
            .OfType<JsonObject>()
            .Select(e => new EnvioDeposito(ApiJson.AsInt(e["id"], 0), ApiJson.AsString(e["referencia"], ""),
                                           ApiJson.AsString(e["tipo"], ""), ApiJson.AsDouble(e["valor"], 0)))
            .ToList();

        double totalEnvios = ApiJson.AsDouble(json["total_envios"], 0);
        double naoNumerario = ApiJson.AsDouble(json["nao_numerario"], 0);
        // Each key of the per-payment-form map keeps its name, compared ordinally, with 0 as the
        // fallback value.
        var porForma = naoNumerarioPorForma.ToDictionary(e => e.Key, e => ApiJson.AsDouble(e.Value, 0), StringComparer.Ordinal);
        double aDepositar = ApiJson.AsDouble(json["a_depositar"], 0);
        double diferenca = ApiJson.AsDouble(json["diferenca"], 0);

        var anexos = ((json["anexos"] as JsonArray) ?? new JsonArray())
            .OfType<JsonObject>()
            .Select(a => new AnexoRegistado(ApiJson.AsString(a["nome"], ""), ApiJson.AsString(a["descricao"], "")))
            .ToList();

        string? aviso = Json.TextoOuNulo(json["aviso"]);
        // True only for a JSON boolean true; a missing key, a string "true" or any other value
        // gives false.
        bool repetido = json["repetido"] is JsonValue v && v.TryGetValue(out bool r) && r;
        // Joins the non-empty parts, so conta "X" and numero "12" give "X · 12", a single part
        // stands alone, and both empty give "".
        string conta_ = string.Join(" · ", new[] { ApiJson.AsString(conta["conta"], ""), ApiJson.AsString(conta["numero"], "") }
            .Where(t => t.Length > 0));
        string depositante = ApiJson.AsString(json["depositante"], "");
        string? detalhe = Json.TextoOuNulo(json["detalhe"]);

        string estacao = ApiJson.AsString((json["estacao"] as JsonObject)?["nome"], "");
        string operador = ApiJson.AsString((json["operador"] as JsonObject)?["nome"], "");

        return new Deposito(resumo, depositante, detalhe, conta_, estacao, operador,
            envios, totalEnvios, naoNumerario, porForma, aDepositar, diferenca, anexos, aviso, repetido);
    }

    /// <summary>
    /// Parses text with the invariant culture; a missing, null or unparseable value gives null
    /// rather than throwing.
    /// </summary>
    private static DateTimeOffset? Data(JsonNode? node) =>
        DateTimeOffset.TryParse(Json.TextoOuNulo(node), CultureInfo.InvariantCulture,
            DateTimeStyles.None, out DateTimeOffset v)
            ? v
            : null;
}
