/*
 * Turns ticket JSON objects into batches of at most 500 items, saves them locally with the ticket
 * ids, then sends pending batches one at a time through the remote repository. Each send gets up
 * to three attempts with waits between them. After a network error or "envio_em_curso", the server
 * is asked by uuid whether the batch already arrived. Every outcome is written back locally:
 * Enviado with the response, or Pendente/Erro with the error code and message. A sending cycle
 * stops early on errors that would affect every batch, such as loss of connection or a device
 * problem.
 */
using System.Globalization;
using System.Text.Json.Nodes;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Common;
using Sfb.Domain.Errors;
using Sfb.Domain.Models;

namespace Sfb.Domain.Fecho;

/// <summary>Empacota bilhetes em lotes e envia-os um de cada vez.</summary>
public sealed class FechoVendasService
{
    /// <summary>
    /// Chunk size for batches: 1201 items become batches of 500, 500 and 201.
    /// </summary>
    public const int MaxItens = 500;
    public const int MaxTentativas = 3;
    /// <summary>
    /// Attempt 0 waits 5 s and attempt 1 waits 30 s; with three attempts there are at most two
    /// waits.
    /// </summary>
    private static readonly TimeSpan[] Backoff = [TimeSpan.FromSeconds(5), TimeSpan.FromSeconds(30)];

    private static readonly string[] CamposComuns =
    [
        "numero", "dataemissao", "valor", "passageiro", "conta_id", "formapagamento", "comboio_id", "classe", "hora_viagem",
    ];

    private static readonly string[] CamposPassageiro =
    [
        "dataviagem", "tipo_passageiro", "estacao_origem", "estacao_destino", "nacionalidade_id", "viagen_id", "genero", "pais", "carruagem", "lugar",
    ];

    private static readonly string[] CamposBagagem = ["peso", "trocosbagagen_id", "produto_id"];

    private readonly IClock _clock;
    /// <summary>
    /// Injectable so tests can fix uuids and skip real delays; the defaults are a new Guid and
    /// Task.Delay.
    /// </summary>
    private readonly Func<string> _novoUuid;
    private readonly Func<TimeSpan, CancellationToken, Task> _esperar;

    public FechoVendasService(
        IRepositoryLocalEnvios local,
        IRepositoryRemoteEnvios remote,
        IClock clock,
        Func<string>? novoUuid = null,
        Func<TimeSpan, CancellationToken, Task>? esperar = null)
    {
        Local = local;
        Remote = remote;
        _clock = clock;
        _novoUuid = novoUuid ?? (() => Guid.NewGuid().ToString());
        _esperar = esperar ?? Task.Delay;
    }

    public IRepositoryLocalEnvios Local { get; }
    public IRepositoryRemoteEnvios Remote { get; }

    public static List<JsonObject> MontarItens(TipoBilhete tipo, IEnumerable<JsonObject> bilhetes, int userId)
    {
        // Common fields plus the baggage fields for Bagagem, or the passenger fields for any other
        // type, including Expresso.
        string[] campos = [.. CamposComuns, .. (tipo == TipoBilhete.Bagagem ? CamposBagagem : CamposPassageiro)];
        return [.. bilhetes.Select(bilhete =>
        {
            var item = new JsonObject();
            foreach (var campo in campos)
            {
                // Absent fields are left out, while present nulls are copied as null. DeepClone is
                // needed because a JsonNode can belong to only one parent.
                if (bilhete.TryGetPropertyValue(campo, out var valor))
                {
                    item[campo] = valor?.DeepClone();
                }
            }

            // valor is always present in the item and rounded to two decimals; a missing value
            // becomes 0, for example 3.14159 becomes 3.14.
            item["valor"] = Arredondar(item["valor"]);
            if (tipo == TipoBilhete.Expresso)
            {
                // Assigning through the indexer adds the key, so Expresso items always carry
                // carruagem and lugar even when the ticket lacked them.
                item["carruagem"] = Json.TextoOuNulo(item["carruagem"]);
                item["lugar"] = Json.TextoOuNulo(item["lugar"]);
            }

            // user_id is copied only when the ticket's own user_id equals the closing user.
            if (Json.Numero(bilhete["user_id"]) == userId)
            {
                item["user_id"] = userId;
            }

            return item;
        })];
    }

    public List<EnvioPendente> MontarLotes(TipoBilhete tipo, int userId, IReadOnlyList<JsonObject> bilhetes)
    {
        List<JsonObject> itens = MontarItens(tipo, bilhetes, userId);
        // Every batch from one close shares the same timestamp.
        DateTimeOffset fechadoEm = _clock.Agora;
        List<EnvioPendente> lotes = [];
        foreach (JsonObject[] bloco in itens.Chunk(MaxItens))
        {
            // The total is summed in whole cents to avoid floating drift: items 0.10 and 0.20 give
            // 10 + 20 = 30 cents, so valor is 0.3.
            long centimos = bloco.Sum(e => (long)Math.Round((Json.Numero(e["valor"]) ?? 0) * 100, MidpointRounding.AwayFromZero));
            // The same uuid goes into the record and the payload, and it is what ConsultarAsync
            // later uses to look the batch up on the server.
            string uuid = _novoUuid();
            lotes.Add(new EnvioPendente
            {
                Uuid = uuid,
                Tipo = tipo,
                CriadoEm = fechadoEm,
                Payload = new JsonObject
                {
                    ["uuid"] = uuid,
                    ["user_id"] = userId,
                    ["valor"] = centimos / 100.0,
                    ["quant"] = bloco.Length,
                    ["fechado_em"] = IsoComOffset(fechadoEm),
                    ["itens"] = new JsonArray([.. bloco]),
                },
            });
        }

        return lotes;
    }

    /// <summary>Empacota os bilhetes pendentes, guarda-os com os seus vínculos e tenta enviá-los de imediato.</summary>
    public async Task<IReadOnlyList<ResultadoEnvio>> FecharAsync(
        TipoBilhete tipo,
        int userId,
        IReadOnlyList<JsonObject> bilhetes,
        CancellationToken ct = default)
    {
        // With no tickets nothing is saved, but batches still pending from earlier cycles are sent
        // anyway.
        if (bilhetes.Count > 0)
        {
            List<EnvioPendente> lotes = MontarLotes(tipo, userId, bilhetes);
            // Tickets without an id, or with a non-positive one, are dropped from the link list
            // but still appear in the batches.
            List<int> ids = [.. bilhetes.Select(e => Json.Inteiro(e["id"]) ?? 0).Where(id => id > 0)];
            await Local.GuardarLotesAsync(tipo, lotes, ids, ct);
        }

        return await EnviarPendentesAsync(tipo, ct);
    }

    /// <summary>Envia os lotes pendentes, parando no primeiro erro que impede novos envios no ciclo actual.</summary>
    public async Task<IReadOnlyList<ResultadoEnvio>> EnviarPendentesAsync(
        TipoBilhete? tipo = null,
        CancellationToken ct = default)
    {
        // Batches already marked Erro are skipped so they are not resent.
        IEnumerable<EnvioPendente> lotes = (await Local.PorEnviarAsync(tipo, ct))
            .Where(e => e.Estado == EstadoEnvio.Pendente);
        List<ResultadoEnvio> resultados = [];
        foreach (EnvioPendente lote in lotes)
        {
            ResultadoEnvio resultado = await EnviarAsync(lote, ct);
            resultados.Add(resultado);
            ApiV1Exception? erro = resultado.Erro;
            // Other failures, such as validation errors or 429 after all attempts, move on to the
            // next batch.
            if (erro is not null && (erro.RequiresReactivation || erro.IsDeviceBlocked || erro.IsNetwork))
            {
                break;
            }
        }

        return resultados;
    }

    public async Task<ResultadoEnvio> EnviarAsync(EnvioPendente lote, CancellationToken ct = default)
    {
        ApiV1Exception? ultimoErro = null;
        // The attempt count recorded on success is prior attempts plus this call's: a batch with 2
        // earlier attempts that succeeds on the second try here records 4.
        for (int tentativa = 0; tentativa < MaxTentativas; tentativa++)
        {
            try
            {
                JsonObject resposta = await Remote.EnviarAsync(lote.Tipo.Api(), lote.Payload, ct);
                return await ConfirmarAsync(lote, resposta, lote.Tentativas + tentativa + 1, ct);
            }
            catch (ApiV1Exception e)
            {
                ultimoErro = e;
                if (e.IsNetwork || e.Codigo == "envio_em_curso")
                {
                    // The server may have accepted the batch despite the error, so a non-empty
                    // lookup by uuid is treated as success.
                    JsonObject? confirmado = await ConsultarAsync(lote.Uuid, ct);
                    if (confirmado is not null)
                    {
                        return await ConfirmarAsync(lote, confirmado, lote.Tentativas + tentativa + 1, ct);
                    }
                }

                // No wait follows the last attempt or an error that cannot be retried.
                if (!e.IsRetryable || tentativa == MaxTentativas - 1)
                {
                    break;
                }

                await _esperar(Atraso(e, tentativa), ct);
            }
        }

        // Reaching here means the loop ended through break inside the catch, so ultimoErro is set.
        ApiV1Exception erro = ultimoErro!;
        // Only errors that are neither retryable nor about the device mark the batch Erro. The
        // rest stay Pendente for a later cycle. Tentativas grows by one per call here.
        bool definitivo = !erro.IsRetryable && !erro.RequiresReactivation && !erro.IsDeviceBlocked;
        EnvioPendente atualizado = lote with
        {
            Estado = definitivo ? EstadoEnvio.Erro : EstadoEnvio.Pendente,
            CodigoErro = erro.Codigo,
            MensagemErro = erro.MensagemCompleta,
            Tentativas = lote.Tentativas + 1,
        };
        await Local.AtualizarAsync(atualizado, ct);
        return new ResultadoEnvio(atualizado, erro);
    }

    private async Task<ResultadoEnvio> ConfirmarAsync(
        EnvioPendente lote, JsonObject data, int tentativas, CancellationToken ct)
    {
        // The previous Referencia is kept when the response has none, and old error fields are
        // cleared.
        EnvioPendente confirmado = lote with
        {
            Estado = EstadoEnvio.Enviado,
            Referencia = Json.TextoOuNulo(data["referencia"]) ?? lote.Referencia,
            Resposta = data,
            Tentativas = tentativas,
            EnviadoEm = _clock.Agora,
            CodigoErro = null,
            MensagemErro = null,
        };
        await Local.AtualizarAsync(confirmado, ct);
        return new ResultadoEnvio(confirmado, null);
    }

    private async Task<JsonObject?> ConsultarAsync(string uuid, CancellationToken ct)
    {
        try
        {
            JsonObject resposta = await Remote.ConsultarAsync(uuid, ct);
            // An empty object means the server does not know the uuid. Any failure other than
            // cancellation also yields null, so the retry logic carries on, while cancellation
            // still propagates.
            return resposta.Count == 0 ? null : resposta;
        }
        catch (Exception) when (!ct.IsCancellationRequested)
        {
            return null;
        }
    }

    /// <summary>
    /// A positive Retry-After wins and is clamped to 1–60 s, so 120 becomes 60 s; otherwise the
    /// attempt index picks from Backoff.
    /// </summary>
    private static TimeSpan Atraso(ApiV1Exception e, int tentativa)
    {
        if (e.RetryAfter is { } segundos and > 0)
        {
            return TimeSpan.FromSeconds(Math.Clamp(segundos, 1, 60));
        }

        return Backoff[Math.Clamp(tentativa, 0, Backoff.Length - 1)];
    }

    private static double Arredondar(JsonNode? valor) =>
        Math.Round((Json.Numero(valor) ?? 0) * 100, MidpointRounding.AwayFromZero) / 100;

    /// <summary>
    /// Seconds precision with a colon-separated offset, formatted in invariant culture so the
    /// output does not depend on the device's locale.
    /// </summary>
    public static string IsoComOffset(DateTimeOffset data) =>
        data.ToString("yyyy-MM-dd'T'HH:mm:sszzz", CultureInfo.InvariantCulture);
}
