using System.Globalization;
using System.Net;
using System.Net.Http.Headers;
using System.Text;
using System.Text.Json;
using System.Text.Json.Nodes;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Cartoes;
using Sfb.Domain.Common;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Api;

/// <summary>Cliente HTTP do serviço de pagamento por cartão (API pública <c>platform</c>). A base
/// depende da abreviatura da empresa e, com <c>Config.ApiSandbox=1</c>, do ambiente de testes.</summary>
public sealed class CartoesApiClient : ICartoesApi, ICartoesAtivacao
{
    private readonly HttpClient _http;
    private readonly IRepositoryConfigs _configs;
    private readonly IRepositoryGeral _geral;
    private readonly ICartoesSessaoStore _sessao;
    private readonly CartoesApiOptions _options;
    private readonly ILogWriter? _log;

    /// <summary>O débito cuja confirmação não chegou a ler. Não se assume se o cartão foi ou
    /// não debitado.</summary>
    public const string MensagemIncerto =
        "Não foi possível confirmar o débito do cartão. Consulte os movimentos do cartão em "
        + "Passe Electronico antes de repetir.";

    public CartoesApiClient(HttpClient http, IRepositoryConfigs configs, IRepositoryGeral geral,
        ICartoesSessaoStore sessao, CartoesApiOptions options, ILogWriter? log = null) =>
        (_http, _configs, _geral, _sessao, _options, _log) = (http, configs, geral, sessao, options, log);

    /// <summary>Do ponto de vista de rede e configuração. Há equipamento ativo só quando houver
    /// um token.</summary>
    public async Task<bool> DisponivelAsync(CancellationToken ct = default) =>
        await BaseAsync(ct) is not null && await TokenAsync(ct) is not null;

    /// <summary>Lista cartões ativos.</summary>
    public async Task<IReadOnlyList<Cartao>> ListarAsync(CancellationToken ct = default)
    {
        var resposta = await SendAsync(HttpMethod.Get, "cards", null, false, ct);
        return resposta is JsonArray arr
            ? [.. arr.OfType<JsonObject>().Select(Cartao.DeJson)]
            : new List<Cartao>();
    }

    /// <summary>Procura um cartão pelo número e PIN, sem ativar equipamento.</summary>
    public async Task<Cartao> LoginAsync(string numero, int pin, CancellationToken ct = default)
    {
        var pedido = new JsonObject { ["number"] = numero.Trim(), ["pin"] = pin };
        var resposta = await SendAsync(HttpMethod.Post, "cards/login", pedido, false, ct);
        return resposta is JsonObject objeto
            ? Cartao.DeJson(objeto)
            : throw new CartaoApiException(FalhaCartao.Recusado, "Resposta inválida do servidor de cartões.");
    }

    public async Task<IReadOnlyList<MovimentoCartao>> MovimentosAsync(int cartaoId, CancellationToken ct = default)
    {
        var resposta = await SendAsync(HttpMethod.Get,
            $"cardmovements/card/{cartaoId.ToString(CultureInfo.InvariantCulture)}", null, false, ct);
        return resposta is JsonArray arr
            ? [.. arr.OfType<JsonObject>().Select(MovimentoCartao.DeJson)]
            : new List<MovimentoCartao>();
    }

    /// <summary>Identifica o cartão pelo número e PIN e debita <paramref name="valor"/> com
    /// POST /cardmovements.</summary>
    public async Task<MovimentoCartao> DebitarAsync(string numero, int pin, double valor,
        CancellationToken ct = default)
    {
        // Login runs first with its own non-debit request, so a wrong PIN or lost reply here is
        // never reported as uncertain; no debit has been sent yet.
        var cartao = await LoginAsync(numero, pin, ct);
        var pedido = new JsonObject
        {
            ["value"] = valor,
            ["type"] = "debit",
            ["cardId"] = cartao.Id,
        };

        // With debito true, a timeout, a dropped connection, a 5xx or an unreadable body all
        // become Incerto instead of a plain failure.
        var resposta = await SendAsync(HttpMethod.Post, "cardmovements", pedido, debito: true, ct);
        // Even a successful reply counts as unconfirmed when data is not an object or carries no
        // reference.
        if (resposta is not JsonObject objeto || MovimentoCartao.DeJson(objeto) is not { Referencia.Length: > 0 } movimentoCriado)
            throw new CartaoApiException(FalhaCartao.Incerto, MensagemIncerto);

        // When the server leaves the holder empty, the card number is shown instead.
        var titular = movimentoCriado.Titular.Length > 0 ? movimentoCriado.Titular : cartao.Numero;
        return movimentoCriado with { Titular = titular };
    }

    // --- ATIVAÇÃO DO EQUIPAMENTO ---------------------------------------------------------------

    /// <summary>Se o equipamento está ativo, isto é, se há um token.</summary>
    public async Task<bool> AtivadoAsync(CancellationToken ct = default) => await TokenAsync(ct) is not null;

    /// <summary>
    /// A stored device without a token reads as not activated.
    /// </summary>
    public async Task<CartaoDispositivo?> DispositivoAsync(CancellationToken ct = default) =>
        await TokenAsync(ct) is null ? null : await _sessao.LerDispositivoAsync(ct);

    /// <summary>Troca o código de ativação por um token e guarda-o com o dispositivo.</summary>
    public async Task<CartaoDispositivo> AtivarAsync(string codigo, CancellationToken ct = default)
    {
        var codigoNormalizado = CodigoAtivacaoCartao.Normalizar(codigo)
            ?? throw new CartaoApiException(FalhaCartao.Recusado,
                "O código de ativação tem 5 dígitos.");

        var pedido = new JsonObject
        {
            ["code"] = codigoNormalizado,
            ["equipment"] = new JsonObject
            {
                ["model"] = $"Windows {Environment.MachineName}",
                ["app_version"] = _options.VersaoApp,
            },
        };
        // Activation has no token yet, so it calls EnviarAsync directly; SendAsync would throw
        // SemToken.
        var resposta = await EnviarAsync(HttpMethod.Post, "devices/activate", pedido, token: null, debito: false, ct);

        var token = resposta is JsonObject objeto ? objeto["token"].TextoOuNulo() : null;
        if (string.IsNullOrEmpty(token))
            throw new CartaoApiException(FalhaCartao.Recusado, "Resposta inválida do servidor de cartões.");

        // The token check above already proved the reply is an object. A missing device still
        // activates, with a placeholder of zeros and empty strings.
        var dispositivo = resposta!["device"] is JsonObject identidade
            ? CartaoDispositivo.DeJson(identidade)
            : new CartaoDispositivo(0, "", 0, "");

        await _sessao.GuardarAsync(token, dispositivo, ct);
        return dispositivo;
    }

    /// <summary>Confirma o equipamento junto do servidor e atualiza o dispositivo guardado.</summary>
    public async Task<CartaoDispositivo> VerificarAsync(CancellationToken ct = default)
    {
        var resposta = await SendAsync(HttpMethod.Get, "devices/me", null, false, ct);
        if (resposta is not JsonObject objeto)
            throw new CartaoApiException(FalhaCartao.Recusado, "Resposta inválida do servidor de cartões.");

        var dispositivo = CartaoDispositivo.DeJson(objeto);
        // Lê-se o token outra vez: uma rotação em curso já o trocou, e gravar o anterior
        // desativaria o equipamento para o próximo acesso.
        var token = await _sessao.LerTokenAsync(ct);
        // If the token was cleared meanwhile, for example by a revocation, nothing is written, so
        // verification cannot reactivate the equipment.
        if (token is { Length: > 0 })
            await _sessao.GuardarAsync(token, dispositivo, ct);
        return dispositivo;
    }

    /// <summary>Regista a saída no servidor e limpa sempre o estado local.</summary>
    public async Task RevogarAsync(CancellationToken ct = default)
    {
        // Without a token, SendAsync throws SemToken, which is swallowed. Any other failure
        // propagates, but local state is still cleared.
        try
        {
            await SendAsync(HttpMethod.Post, "devices/logout", null, false, ct);
        }
        catch (CartaoApiException ex) when (ex.Falha is FalhaCartao.SemLigacao
            or FalhaCartao.SemToken or FalhaCartao.Reativar)
        {
            // Desativa-se aqui na mesma.
        }
        finally
        {
            await _sessao.LimparAsync(ct);
        }
    }

    /// <summary>O token guardado; na sua falta, o que estava em texto na <c>Config</c>. Esse é
    /// migrado de uma vez e o campo fica vazio, porque manter os dois criava a ambiguidade de a
    /// chave guardada passava a ganhar sem aviso a um token manual antigo.</summary>
    private async Task<string?> TokenAsync(CancellationToken ct)
    {
        var guardado = await _sessao.LerTokenAsync(ct);
        if (!string.IsNullOrEmpty(guardado))
            return guardado;

        var config = await _configs.LerAsync(ct);
        var legado = config?.CardApiToken.Trim() ?? "";
        if (config is null || legado.Length == 0)
            return null;

        // The token is stored before the Config field is emptied. If the second write fails, the
        // next call finds the stored token first, so the token is never lost.
        await _sessao.GuardarAsync(legado, null, ct);
        await _configs.GuardarAsync(config with { CardApiToken = "" }, ct);
        if (_log is not null)
            await _log.LogAsync("Passe Electronico", "Token manual migrado para armazenamento seguro", false, ct);
        return legado;
    }

    /// <summary>Base do servidor; nula se faltar configurar a empresa ou se não for utilizável.</summary>
    private async Task<Uri?> BaseAsync(CancellationToken ct)
    {
        var config = await _configs.LerAsync(ct);
        if (config is null) return null;
        // A fixed base skips the company lookup, but a Config must still exist.
        if (_options.BaseFixa is { } fixa) return fixa;
        var empresas = await _geral.EmpresasAsync(ct);
        var empresa = empresas.FirstOrDefault(e => e.Id == config.EmpresaId);
        return empresa is null || string.IsNullOrWhiteSpace(empresa.Abrev)
            ? null
            : CartoesApiOptions.Base(empresa.Abrev, sandbox: config.ApiSandbox == 1);
    }

    private async Task<JsonNode?> SendAsync(HttpMethod method, string path, JsonObject? body, bool debito,
        CancellationToken ct)
    {
        var token = await TokenAsync(ct)
            ?? throw new CartaoApiException(FalhaCartao.SemToken,
                "Pagamento com cartões não ativado neste equipamento. Ative-o em Configurações › Passe Electronico.");

        return await EnviarAsync(method, path, body, token, debito, ct);
    }

    /// <returns>O <c>data</c> da resposta JSON (pode ser nulo), já validado.</returns>
    /// <exception cref="CartaoApiException">Falha de rede/HTTP/protocolo, já traduzida.</exception>
    /// <param name="debito">Pedido que move saldo: na perda da resposta o débito pode ter sido
    /// feito — o resultado não é presumido em falha nem em sucesso.</param>
    private async Task<JsonNode?> EnviarAsync(HttpMethod method, string path, JsonObject? body, string? token,
        bool debito, CancellationToken ct)
    {
        var baseUrl = await BaseAsync(ct)
            ?? throw new CartaoApiException(FalhaCartao.SemLigacao,
                "Pagamento por cartão indisponível: escolha a empresa em Configurações.");

        using var request = new HttpRequestMessage(method, new Uri(baseUrl, path));
        request.Headers.Accept.Add(new MediaTypeWithQualityHeaderValue("application/json"));
        if (token is not null)
            request.Headers.Authorization = new AuthenticationHeaderValue("Bearer", token);
        if (body is not null)
            request.Content = new StringContent(body.ToJsonString(), Encoding.UTF8, "application/json");

        HttpResponseMessage response;
        string raw;
        // One timeout covers both sending and reading the body. Cancellation by the caller is not
        // caught below and surfaces as OperationCanceledException.
        using var timeout = CancellationTokenSource.CreateLinkedTokenSource(ct);
        timeout.CancelAfter(ApiV1Client.RequestTimeout);
        try
        {
            response = await _http.SendAsync(request, timeout.Token);
            raw = await response.Content.ReadAsStringAsync(timeout.Token);
        }
        catch (OperationCanceledException) when (!ct.IsCancellationRequested)
        {
            // Quem cancelou foi o timeout: o pedido perdeu-se a meio, é o caso incerto.
            throw Perdida(debito, "O servidor de cartões demorou demasiado a responder.");
        }
        catch (HttpRequestException ex) when (ex.HttpRequestError is
            HttpRequestError.NameResolutionError or HttpRequestError.ConnectionError or HttpRequestError.SecureConnectionError)
        {
            // O pedido nunca saiu — aqui não há resultado por saber.
            throw new CartaoApiException(FalhaCartao.SemLigacao, "Sem ligação ao servidor de cartões.");
        }
        catch (HttpRequestException)
        {
            // Any other transport error may have happened after the request left, so for a debit
            // it is uncertain.
            throw Perdida(debito, "A ligação ao servidor de cartões falhou.");
        }
        // The body has already been read, so the response can be disposed once its status and
        // headers are passed on.
        using (response)
            return Ler(response.StatusCode, raw, debito, response.Headers.RetryAfter?.Delta);
    }

    private static CartaoApiException Perdida(bool debito, string mensagem) =>
        debito
            ? new CartaoApiException(FalhaCartao.Incerto, MensagemIncerto)
            : new CartaoApiException(FalhaCartao.SemLigacao, mensagem);

    /// <summary>Lê o envelope <c>{status:true, data, message}</c> e traduz os códigos do middleware.
    /// A chave de erro é <c>code</c>.</summary>
    /// <returns>O <c>data</c> da resposta; nulo se omitido.</returns>
    /// <exception cref="CartaoApiException">Falha de protocolo/divergência/erro do serviço.</exception>
    private static JsonNode? Ler(HttpStatusCode statusCode, string raw, bool debito, TimeSpan? retryAfter)
    {
        var http = (int)statusCode;
        JsonObject? root = null;
        try
        {
            // An empty body, or JSON that is not an object, leaves root null.
            root = raw.Length == 0 ? null : JsonNode.Parse(raw) as JsonObject;
        }
        catch (JsonException)
        {
            // O conteúdo cai nos ramos seguintes e traduz-se pelo estado HTTP.
        }

        // code is read before the HTTP status is judged, so a 200 carrying "forbidden" is still a
        // revocation.
        var code = root?["code"].TextoOuNulo();
        // Revogação tem de ganhar a qualquer outra leitura.
        if (statusCode == HttpStatusCode.Unauthorized || code == "forbidden")
            throw new CartaoApiException(FalhaCartao.Reativar,
                "O acesso aos cartões foi revogado ou substituído. Ative de novo o pagamento com cartões "
                + "em Configurações › Passe Electronico.");
        if (code == "device_inactive")
            throw new CartaoApiException(FalhaCartao.Bloqueado,
                "Este equipamento está bloqueado no painel SFB+ para pagamentos com cartão. Contacte o administrador.");

        // 429 and 503 are checked before the debit branch below, so they never yield Incerto. Only
        // the delta form of Retry-After is used, rounded up: 1.2 s gives "2 s".
        if (statusCode == HttpStatusCode.TooManyRequests)
        {
            // Com Retry-After, a mensagem indica a espera pedida pelo servidor.
            var mensagem = retryAfter is { } espera
                ? $"Demasiadas tentativas. Tente de novo daqui a {(int)Math.Ceiling(espera.TotalSeconds)} s."
                : "Demasiados pedidos ao servidor de cartões. Aguarde um minuto.";
            throw new CartaoApiException(FalhaCartao.SemLigacao, mensagem);
        }
        if (statusCode == HttpStatusCode.ServiceUnavailable)
        {
            throw new CartaoApiException(FalhaCartao.SemLigacao,
                "O servidor de cartões está em manutenção. Tente mais tarde.");
        }

        // Só a resposta válida do servidor prova que o débito foi recusado; um corpo ilegível
        // perante Sucesso/Recusado depende só de confirmar junto da fonte de verdade.
        if (http >= 500 || root is null)
        {
            if (debito)
                throw new CartaoApiException(FalhaCartao.Incerto, MensagemIncerto);
            throw new CartaoApiException(FalhaCartao.SemLigacao, $"Erro do servidor de cartões ({http}).");
        }

        var statusOperacao = root["status"];
        // Only a JSON literal false counts as a refusal. A missing status, or the string "false",
        // does not.
        var operacaoRecusada = statusOperacao?.GetValueKind() is JsonValueKind.False;
        // A readable 4xx is a server error whatever status says.
        if (operacaoRecusada || http >= 400)
        {
            // A mensagem devolvida passa pela tradução de PagamentoCartao antes de ser mostrada.
            throw new CartaoApiException(FalhaCartao.Recusado,
                PagamentoCartao.Traduzir(root["message"].TextoOuNulo()));
        }

        // Só o sucesso chega ao campo `data`.
        return root["data"];
    }
}
