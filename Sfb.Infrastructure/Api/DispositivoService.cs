/*
 * Handles device activation, verification and revocation against API v1, keeping the injected
 * session store, the master data source and the saved Config in step. Activation posts the code
 * with the model and app version without authentication, then stores the returned token and
 * device, resets master data and syncs Config. Verification reads the device from the server only
 * when a token exists and turns API errors into device states. Leaving asks the server to revoke
 * and then clears the local session and master data. Switching between sandbox and production
 * changes the base URL and invalidates master data.
 */
using System.Text.Json.Nodes;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Common;
using Sfb.Domain.Errors;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Api;

/// <summary>
/// <see cref="IDispositivoService"/> sobre a API v1.
/// </summary>
public sealed class DispositivoService(
    ApiV1Client client,
    ApiV1Options options,
    IDeviceSessionStore session,
    DadosMestreSource dados,
    IRepositoryConfigs configs,
    ILogWriter log) : IDispositivoService
{
    private readonly ApiV1Client _client = client;
    private readonly ApiV1Options _options = options;
    private readonly IDeviceSessionStore _session = session;
    private readonly DadosMestreSource _dados = dados;
    private readonly IRepositoryConfigs _configs = configs;
    private readonly ILogWriter _log = log;

    /// <summary>
    /// Mensagem a mostrar quando a ativação falha; com limite de pedidos (429) e
    /// <c>Retry-After</c> indica quantos segundos esperar.
    /// </summary>
    public static string MensagemAtivacao(ApiV1Exception e)
    {
        // With status 429 and Retry-After 30, this gives "<Erro>\nTente de novo daqui a 30 s."; a
        // 429 without Retry-After, or any other status, returns Erro alone.
        if (e.Status == 429 && e.RetryAfter is int segundos)
            return $"{e.Erro}\nTente de novo daqui a {segundos} s.";
        return e.Erro;
    }

    public async Task<DispositivoSessao> AtivarAsync(
        string codigo, CancellationToken ct = default)
    {
        try
        {
            var data = (await _client.PostAsync("dispositivo/ativar", new JsonObject
            {
                ["codigo"] = codigo,
                ["equipamento"] = new JsonObject
                {
                    ["modelo"] = _options.Modelo,
                    ["versao_app"] = _options.VersaoApp,
                },
            }, authenticated: false, ct: ct)).DataMap;

            // A missing or null token becomes "", so one length check covers both cases. Raising
            // it as an ApiV1Exception lets the catch below log it like any other API failure.
            var token = Json.TextoOuNulo(data["token"]) ?? "";
            if (token.Length == 0)
                throw new ApiV1Exception(500, "erro_servidor", "Resposta sem token");

            var dispositivo = DispositivoSessao.FromApi(data["dispositivo"] as JsonObject ?? new JsonObject());
            // The session is saved before the master data reset and the Config sync. If a later
            // step throws, IsAtivadoAsync already reports the device as activated.
            await _session.GuardarSessaoAsync(token, dispositivo, ct);
            await _dados.ResetAsync(ct);
            await AtualizarConfigAsync(dispositivo, ct);

            await _log.LogAsync("Ativação", "Dispositivo " + dispositivo.Numero +
                                            " ativado na estação " + dispositivo.EstacaoNome, false, ct);
            return dispositivo;
        }
        catch (ApiV1Exception e)
        {
            // Only ApiV1Exception is logged here, and it is rethrown; any other exception leaves
            // without a log entry.
            await _log.LogAsync("Ativação", $"Falha na ativação: {e.MensagemCompleta}", true, ct);
            throw;
        }
    }

    public async Task<EstadoDispositivo> VerificarAsync(CancellationToken ct = default)
    {
        // Without a stored token, no request is sent.
        if (!await IsAtivadoAsync(ct))
            return EstadoDispositivo.NaoAtivado;

        // The catch filters run in order: blocked first, then reactivation, and any other
        // ApiV1Exception counts as no connection. Other exception types propagate to the caller.
        try
        {
            var data = (await _client.GetAsync("dispositivo", ct: ct)).DataMap;
            var dispositivo = DispositivoSessao.FromApi(data);
            await _session.GuardarDispositivoAsync(dispositivo, ct);
            await AtualizarConfigAsync(dispositivo, ct);
            return EstadoDispositivo.Ativo;
        }
        catch (ApiV1Exception e) when (e.IsDeviceBlocked)
        {
            return EstadoDispositivo.Bloqueado;
        }
        catch (ApiV1Exception e) when (e.RequiresReactivation)
        {
            return EstadoDispositivo.ReativacaoNecessaria;
        }
        catch (ApiV1Exception)
        {
            return EstadoDispositivo.SemLigacao;
        }
    }

    public async Task SairAsync(CancellationToken ct = default)
    {
        try
        {
            // Only RequiresReactivation is tolerated. Any other API error propagates, and the
            // local session is then left untouched.
            await _client.PostAsync("dispositivo/sair", authenticated: true, ct: ct);
        }
        catch (ApiV1Exception e) when (e.RequiresReactivation)
        {
            // Já estava revogado; o que importa é limpar o do lado da estação.
        }
        await _session.LimparAsync(ct);
        await _dados.ResetAsync(ct);
        await _log.LogAsync("Ativação", "Acesso do dispositivo revogado", false, ct);
    }

    public async Task<bool> IsAtivadoAsync(CancellationToken ct = default) =>
        !string.IsNullOrEmpty(await _session.LerTokenAsync(ct));

    public Task<DispositivoSessao?> SessaoGuardadaAsync(CancellationToken ct = default) =>
        _session.LerDispositivoAsync(ct);

    public void UsarSandbox(bool sandbox)
    {
        var url = sandbox ? ApiV1Options.Sandbox : ApiV1Options.Producao;
        // When the URL is already the requested one, the method returns early, so master data is
        // not invalidated.
        if (_options.BaseUrl == url)
            return;
        _options.BaseUrl = url;
        _dados.Invalidar();
    }

    /// <summary>
    /// Mantém <c>Config</c> alinhada com a sessão: estação, dispositivo e número.
    /// </summary>
    private async Task AtualizarConfigAsync(DispositivoSessao dispositivo, CancellationToken ct)
    {
        var config = await _configs.LerAsync(ct);
        // If no Config has been saved yet, nothing is created.
        if (config is null)
            return;
        // The write is skipped when station, device and number all match already.
        if (config.EstacaoId == dispositivo.EstacaoId &&
            config.Despositivo == dispositivo.Id &&
            config.DispositivoNumero == dispositivo.Numero)
            return;

        await _configs.GuardarAsync(config with
        {
            EstacaoId = dispositivo.EstacaoId,
            Despositivo = dispositivo.Id,
            DispositivoNumero = dispositivo.Numero,
        }, ct);
    }
}
