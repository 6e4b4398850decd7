using System.Text.Json.Nodes;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Errors;
using Sfb.Domain.Fecho;
using Sfb.Domain.Models;

namespace Sfb.App.Services;

/// <summary>
/// O fecho de vendas e a fila de envios do lado da aplicação: envia pelo
/// <see cref="FechoVendasService"/>, imprime o relatório de cada lote enviado e avisa o operador.
/// </summary>
public sealed class FechoApp(
    FechoVendasService fecho,
    IReportPrinter relatorios,
    IDispositivoService dispositivo,
    ISessaoOperador sessao,
    INotificacoes notificacoes,
    ILogWriter log)
{
    /// <summary>Fecha as vendas do tipo: guarda-as em lotes, envia-os e imprime o relatório de cada um.</summary>
    public async Task FecharAsync(TipoBilhete tipo, IReadOnlyList<JsonObject> bilhetes)
    {
        var operador = Operador();
        var resultado = await FechoRelatorio.FecharEImprimirAsync(fecho, tipo, operador.Id, bilhetes,
            (lote, ct) => ImprimirAsync(lote, operador, ct));

        switch (resultado.Estado)
        {
            case EstadoFecho.Ok:
                await log.LogAsync("Fecho", $"Fecho {tipo.Api()} de {bilhetes.Count} bilhetes. {resultado.Mensagem}");
                notificacoes.Sucesso(Strings.FechoConcluido, resultado.Mensagem);
                break;
            case EstadoFecho.Vazio:
                notificacoes.Aviso(resultado.Mensagem);
                break;
            default:
                await log.LogAsync("Fecho", $"Fecho {tipo.Api()} não concluído: {resultado.Mensagem}", true);
                notificacoes.Erro(Strings.FechoFalhou, resultado.Mensagem);
                break;
        }
    }

    /// <summary>Envia todos os lotes pendentes, de qualquer tipo.</summary>
    public async Task EnviarPendentesAsync()
    {
        var resultados = await fecho.EnviarPendentesAsync();
        if (resultados.Count == 0)
        {
            notificacoes.Aviso(Strings.EnviosNadaPendente);
            return;
        }
        await TratarAsync(resultados);
    }

    /// <summary>Volta a enviar um lote pendente ou com erro.</summary>
    public async Task ReenviarAsync(EnvioPendente lote) => await TratarAsync([await fecho.EnviarAsync(lote)]);

    /// <summary>Imprime o relatório de um lote já enviado; false se a impressão falhar.</summary>
    public async Task<bool> ImprimirRelatorioAsync(EnvioPendente lote)
    {
        try
        {
            await ImprimirAsync(lote, Operador(), CancellationToken.None).WaitAsync(FechoRelatorio.ImpressaoTimeout);
            return true;
        }
        catch (Exception ex)
        {
            await log.LogAsync("Envio de Vendas", $"Relatório do lote {lote.Uuid} não impresso: {ex.Message}", true);
            notificacoes.Erro(Strings.RelatorioNaoImpresso, ex is TimeoutException ? "" : ex.Message);
            return false;
        }
    }

    /// <summary>
    /// Os lotes enviados imprimem o seu relatório; o primeiro erro é mostrado, com a indicação de se o
    /// lote fica pendente (volta a ser enviado) ou foi recusado.
    /// </summary>
    private async Task TratarAsync(IReadOnlyList<ResultadoEnvio> resultados)
    {
        var enviados = resultados.Where(r => r.Ok).ToList();
        foreach (var r in enviados)
        {
            await log.LogAsync("Envio de Vendas", $"Lote {r.Lote.Uuid} ({r.Lote.Tipo.Api()}) enviado: {r.Lote.Referencia}");
            await ImprimirRelatorioAsync(r.Lote);
            if (r.Aviso == "relogio_desfasado")
                notificacoes.Aviso(Strings.RelogioDesfasado);
        }

        var erro = resultados.FirstOrDefault(r => !r.Ok)?.Erro;
        if (erro is not null)
        {
            await log.LogAsync("Envio de Vendas", erro.MensagemCompleta, true);
            var pendente = erro.IsRetryable || erro.RequiresReactivation || erro.IsDeviceBlocked;
            notificacoes.Erro(pendente ? Strings.EnvioPendente : Strings.EnvioRejeitado, erro.MensagemCompleta);
        }

        if (enviados.Count > 0)
            notificacoes.Sucesso(Strings.EnviosConcluido, string.Format(Strings.LotesEnviadosFormato, enviados.Count,
                string.Join(", ", enviados.Select(r => r.Lote.Referencia).OfType<string>())));
    }

    private async Task ImprimirAsync(EnvioPendente lote, User operador, CancellationToken ct)
    {
        var equipamento = await dispositivo.SessaoGuardadaAsync(ct);
        await relatorios.ImprimirAsync(
            RelatorioImpressao.DeLote(lote, equipamento?.EstacaoNome ?? "", operador, equipamento?.Id ?? 0), ct);
    }

    private User Operador() =>
        sessao.Atual ?? throw new InvalidOperationException("Não há operador com sessão iniciada.");
}
