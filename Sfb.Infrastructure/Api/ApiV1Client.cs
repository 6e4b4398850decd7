using System.Globalization;
using System.Net;
using System.Net.Http.Headers;
using System.Text;
using System.Text.Json;
using System.Text.Json.Nodes;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Common;
using Sfb.Domain.Errors;

namespace Sfb.Infrastructure.Api;

/// <summary>
/// A reply of API v1. The server wraps every answer in <c>{"data": ...}</c>; a 304 has no body.
/// </summary>
public sealed class ApiV1Response(JsonNode? data, bool notModified, string? etag)
{
    public JsonNode? Data { get; } = data;

    /// <summary>The server answered 304: the copy named by the ETag sent is still current.</summary>
    public bool NotModified { get; } = notModified;

    public string? Etag { get; } = etag;

    /// <summary><c>data</c> as an object; empty when it is not one.</summary>
    public JsonObject DataMap => Data as JsonObject ?? new JsonObject();

    /// <summary>The objects of <c>data</c> as a list; empty when it is not an array.</summary>
    public IReadOnlyList<JsonObject> DataList => Data is JsonArray lista ? [.. lista.OfType<JsonObject>()] : [];
}

/// <summary>
/// HTTP layer of API v1: JSON GET/POST and multipart POST against <see cref="ApiV1Options.BaseUrl"/>,
/// the device's bearer token from <see cref="IDeviceSessionStore"/>, ETag/304 on GET. Every failure
/// comes out as an <see cref="ApiV1Exception"/>: the error body
/// <c>{"codigo", "erro", "detalhes"}</c> with the HTTP status and Retry-After, or status 0
/// (<c>sem_ligacao</c>) when the server could not be reached or did not answer in time.
/// </summary>
public sealed class ApiV1Client
{
    /// <summary>How long one request may take, sending and reading included.</summary>
    public static TimeSpan RequestTimeout { get; } = TimeSpan.FromSeconds(30);

    private readonly HttpClient _http;
    private readonly IDeviceSessionStore _sessao;
    private readonly ApiV1Options _options;

    public ApiV1Client(HttpClient http, IDeviceSessionStore sessao, ApiV1Options options)
    {
        _http = http;
        _sessao = sessao;
        _options = options;
        // The per-request timeout below is the one that counts.
        _http.Timeout = Timeout.InfiniteTimeSpan;
    }

    public static HttpMessageHandler CriarHandler() => new SocketsHttpHandler
    {
        ConnectTimeout = TimeSpan.FromSeconds(10),
        PooledConnectionLifetime = TimeSpan.FromMinutes(5),
        AutomaticDecompression = DecompressionMethods.All,
    };

    /// <param name="etag">Sent as If-None-Match; a 304 gives <see cref="ApiV1Response.NotModified"/>.</param>
    /// <param name="cachear">False asks every cache on the way for a fresh answer (no-cache).</param>
    public Task<ApiV1Response> GetAsync(string path, string? etag = null, bool cachear = false, CancellationToken ct = default) =>
        EnviarAsync(() =>
        {
            var pedido = new HttpRequestMessage(HttpMethod.Get, Url(path));
            if (!string.IsNullOrEmpty(etag))
                pedido.Headers.TryAddWithoutValidation("If-None-Match", etag);
            return pedido;
        }, autenticado: true, cachear, ct);

    public Task<ApiV1Response> PostAsync(string path, JsonObject? body = null, bool authenticated = true,
        bool cachear = false, CancellationToken ct = default) =>
        EnviarAsync(() => new HttpRequestMessage(HttpMethod.Post, Url(path))
        {
            Content = new StringContent((body ?? new JsonObject()).ToJsonString(), Encoding.UTF8, "application/json"),
        }, authenticated, cachear, ct);

    public Task<ApiV1Response> PostMultipartAsync(string path, MultipartFormDataContent form, CancellationToken ct = default) =>
        EnviarAsync(() => new HttpRequestMessage(HttpMethod.Post, Url(path)) { Content = form },
            autenticado: true, cachear: false, ct);

    private Uri Url(string path)
    {
        var baseUrl = _options.BaseUrl.EndsWith('/') ? _options.BaseUrl : _options.BaseUrl + "/";
        return new Uri(new Uri(baseUrl), path.TrimStart('/'));
    }

    private async Task<ApiV1Response> EnviarAsync(Func<HttpRequestMessage> criar, bool autenticado, bool cachear,
        CancellationToken ct)
    {
        using var pedido = criar();
        pedido.Headers.Accept.Add(new MediaTypeWithQualityHeaderValue("application/json"));
        pedido.Headers.TryAddWithoutValidation("X-App-Version", _options.VersaoApp);
        if (!cachear)
            pedido.Headers.CacheControl = new CacheControlHeaderValue { NoCache = true };
        if (autenticado && await _sessao.LerTokenAsync(ct) is { Length: > 0 } token)
            pedido.Headers.Authorization = new AuthenticationHeaderValue("Bearer", token);

        using var limite = CancellationTokenSource.CreateLinkedTokenSource(ct);
        limite.CancelAfter(RequestTimeout);
        HttpResponseMessage resposta;
        string corpo;
        try
        {
            resposta = await _http.SendAsync(pedido, limite.Token);
            corpo = await resposta.Content.ReadAsStringAsync(limite.Token);
        }
        catch (OperationCanceledException) when (!ct.IsCancellationRequested)
        {
            throw ApiV1Exception.Rede("O servidor demorou demasiado a responder.");
        }
        catch (HttpRequestException)
        {
            throw ApiV1Exception.Rede();
        }

        using (resposta)
        {
            int status = (int)resposta.StatusCode;
            var etag = resposta.Headers.ETag?.ToString();
            if (resposta.StatusCode == HttpStatusCode.NotModified)
                return new ApiV1Response(null, notModified: true, etag);

            JsonObject? raiz = null;
            try
            {
                raiz = corpo.Length == 0 ? null : JsonNode.Parse(corpo) as JsonObject;
            }
            catch (JsonException)
            {
                // An unreadable body is judged by the status below.
            }

            if (resposta.IsSuccessStatusCode)
            {
                if (raiz is null)
                    throw new ApiV1Exception(status, "erro_servidor", "Resposta inválida do servidor.");
                return new ApiV1Response(raiz[ApiV1Contrato.Data], notModified: false, etag);
            }

            throw new ApiV1Exception(
                status,
                Json.TextoOuNulo(raiz?[ApiV1Contrato.Codigo]) ?? CodigoDe(status),
                Json.TextoOuNulo(raiz?[ApiV1Contrato.Erro]) ?? $"Erro do servidor ({status}).",
                raiz?[ApiV1Contrato.Detalhes] as JsonObject is { } detalhes ? (JsonObject)detalhes.DeepClone() : null,
                RetryAfter(resposta));
        }
    }

    /// <summary>The code of a failure whose body names none.</summary>
    private static string CodigoDe(int status) => status switch
    {
        401 => "nao_autenticado",
        403 => "sem_permissao",
        405 => "somente_leitura",
        429 => "limite_pedidos",
        >= 500 => "erro_servidor",
        _ => "pedido_invalido",
    };

    /// <summary>Retry-After in whole seconds, as a delay or a date.</summary>
    private static int? RetryAfter(HttpResponseMessage resposta) => resposta.Headers.RetryAfter switch
    {
        { Delta: { } delta } => (int)Math.Ceiling(delta.TotalSeconds),
        { Date: { } data } => Math.Max(0, (int)Math.Ceiling((data - DateTimeOffset.UtcNow).TotalSeconds)),
        _ => null,
    };

}
