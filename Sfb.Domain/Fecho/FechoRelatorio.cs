/*
 * Groups sale items into report lines, and closes sales and prints each sent batch. AgruparItens
 * folds JSON items into groups keyed by payment form, train and class, keeping the order in which
 * each key first appears. FecharEImprimirAsync checks the local store for pending sends and
 * returns Vazio when there is nothing to send. Otherwise it closes through the service, prints
 * each successful batch under a time limit, and builds one message from the first error or from
 * the references plus warnings. Cancellation propagates, and any other exception becomes a Falha
 * result.
 */
using System.Text.Json.Nodes;
using Sfb.Domain.Common;
using Sfb.Domain.Errors;
using Sfb.Domain.Models;

namespace Sfb.Domain.Fecho;

/// <summary>
/// Matemática do fecho e do relatório de vendas.
/// </summary>
public static class FechoRelatorio
{
    /// <summary>Mensagem quando não há vendas por enviar: caso normal, não erro.</summary>
    public const string MensagemVazio = "Não existem dados por enviar";

    /// <summary>
    /// Agrupa exactamente por (formapagamento, comboio, classe); soma valor e peso.
    /// </summary>
    public static IReadOnlyList<GrupoRelatorio> AgruparItens(IEnumerable<JsonObject> itens)
    {
        var ordem = new List<GrupoRelatorio>();
        // Maps each key to its position in ordem, so lookups are by key while the output keeps
        // first-seen order.
        var indice = new Dictionary<(string fp, int comboio, string classe), int>();

        foreach (var it in itens)
        {
            // Missing fields default to "" or 0, so items lacking a field still group together
            // instead of failing.
            var formapagamento = Json.TextoOuNulo(it["formapagamento"]) ?? "";
            var comboio = Json.Inteiro(it["comboio_id"]) ?? 0;
            var classe = Json.TextoOuNulo(it["classe"]) ?? "";
            var valor = Json.Numero(it["valor"]) ?? 0.0;
            var peso = Json.Numero(it["peso"]) ?? 0.0;

            var chave = (formapagamento, comboio, classe);
            if (indice.TryGetValue(chave, out var i))
            {
                var g = ordem[i];
                // The record is replaced with an updated copy. Example: two items with the same
                // key and valor 2.5 and 1.5 give Amount 2 and Value 4.0.
                ordem[i] = g with { Amount = g.Amount + 1, Value = g.Value + valor, Weight = g.Weight + peso };
            }
            else
            {
                indice[chave] = ordem.Count;
                ordem.Add(new GrupoRelatorio(formapagamento, comboio, classe, Amount: 1, Value: valor, Weight: peso));
            }
        }
        return ordem;
    }

    /// <summary>Tempo máximo de espera pela impressora por lote.</summary>
    public static readonly TimeSpan ImpressaoTimeout = TimeSpan.FromSeconds(30);

    /// <summary>
    /// Fecha as vendas e imprime cada lote enviado, com tempo limite para a impressora.
    /// </summary>
    public static async Task<ResultadoFecho> FecharEImprimirAsync(
        FechoVendasService fecho, TipoBilhete tipo, int userId,
        IReadOnlyList<JsonObject> bilhetes,
        Func<EnvioPendente, CancellationToken, Task> imprimir,
        TimeSpan? impressaoTimeout = null, CancellationToken ct = default)
    {
        var limite = impressaoTimeout ?? ImpressaoTimeout;
        try
        {
            var pendentes = await fecho.Local.PorEnviarAsync(tipo, ct);
            // Returns Vazio only when there are no tickets and no local entry is still Pendente;
            // entries in other states do not count.
            if (bilhetes.Count == 0 && pendentes.All(e => e.Estado != EstadoEnvio.Pendente))
            {
                return new ResultadoFecho(EstadoFecho.Vazio, MensagemVazio, null);
            }

            var resultados = await fecho.FecharAsync(tipo, userId, bilhetes, ct);

            var avisos = new List<string>();
            foreach (var r in resultados.Where(e => e.Ok))
            {
                // WaitAsync stops waiting after limite and throws TimeoutException. A print
                // failure becomes a warning because the batch was already sent.
                try { await imprimir(r.Lote, ct).WaitAsync(limite, ct); }
                catch (TimeoutException) { avisos.Add($"Lote {r.Lote.Referencia} enviado, mas a impressora não respondeu."); }
                catch (Exception e) when (e is not OperationCanceledException)
                { avisos.Add($"Lote {r.Lote.Referencia} enviado, mas a impressão falhou: {e.Message}"); }

                // The clock warning is added once per successful batch, so it can repeat.
                if (r.Aviso == "relogio_desfasado")
                {
                    avisos.Add("O relógio do equipamento está desacertado. Acerte a data e a hora.");
                }
            }

            // Only the first failed result is reported; print warnings from successful batches are
            // appended after it.
            var erro = resultados.FirstOrDefault(e => !e.Ok)?.Erro;
            if (erro is not null)
            {
                var linhas = new List<string> { erro.MensagemCompleta };
                if (erro.IsRetryable || erro.RequiresReactivation)
                {
                    linhas.Add("As vendas ficam guardadas e serão reenviadas.");
                }
                linhas.AddRange(avisos);
                return new ResultadoFecho(EstadoFecho.Falha, string.Join('\n', linhas), erro);
            }

            // Every result is successful at this point; OfType drops null references.
            var refs = resultados.Select(e => e.Lote.Referencia).OfType<string>().ToList();
            var msg = new List<string>();
            if (refs.Count > 0)
            {
                msg.Add("Ref: " + string.Join(", ", refs));
            }
            msg.AddRange(avisos);
            return new ResultadoFecho(EstadoFecho.Ok, string.Join('\n', msg), null);
        }
        catch (Exception e) when (e is not OperationCanceledException)
        {
            // Exceptions other than ApiV1Exception give a null error, with the message taken from
            // MensagemDe.
            return new ResultadoFecho(EstadoFecho.Falha, ApiV1Exception.MensagemDe(e), e as ApiV1Exception);
        }
    }
}

/// <summary>Resultado do envio de um lote.</summary>
public sealed record ResultadoEnvio(EnvioPendente Lote, ApiV1Exception? Erro = null)
{
    public bool Ok => Erro is null;
    public string? Aviso => Lote.Aviso;
}
