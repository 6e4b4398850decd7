/*
 * Loads recent send batches from the local repository as rows, counts those still pending, and
 * offers commands to send pending batches, resend one batch or reprint its report. Every command
 * runs through ExecutarAsync, which ignores calls while Ocupado is set, logs and notifies
 * failures, and then reloads the list so rows and the pending count show the outcome.
 */
using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using Sfb.App.Services;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;

namespace Sfb.App.ViewModels;

/// <summary>Envios recentes: reenviar ou reimprimir o relatório.</summary>
public sealed partial class EnviosViewModel : PaginaViewModel
{
    private readonly IRepositoryLocalEnvios envios;
    private readonly FechoApp fecho;
    private readonly INotificacoes notificacoes;
    private readonly ILogWriter log;

    [ObservableProperty] private IReadOnlyList<LinhaEnvio> _linhas;

    /// <summary>Lotes por enviar.</summary>
    [ObservableProperty] private int _porEnviar;

    public EnviosViewModel(IRepositoryLocalEnvios envios, FechoApp fecho,
        INotificacoes notificacoes, ILogWriter log)
    {
        this.envios = envios;
        this.fecho = fecho;
        this.notificacoes = notificacoes;
        this.log = log;
        _linhas = [];
    }

    public override async Task CarregarAsync()
    {
        Estado = ControllerState.Loading;
        try
        {
            var recentes = await envios.RecentesAsync(200);
            Linhas = [.. recentes.Select(l => new LinhaEnvio(l))];
            // Counts only the rows just loaded whose batch state is Pendente.
            PorEnviar = Linhas.Count(l => l.Lote.Estado == EstadoEnvio.Pendente);
            Estado = Linhas.Count is 0 ? ControllerState.Empty : ControllerState.Finish;
        }
        catch (Exception ex)
        {
            // Load failures are shown through the error state, not through a notification.
            MensagemErro = ex.Message;
            Estado = ControllerState.Error;
        }
    }

    [RelayCommand]
    private Task EnviarPendentesAsync() =>
        ExecutarAsync(() => fecho.EnviarPendentesAsync());

    [RelayCommand]
    private Task ReenviarAsync(LinhaEnvio linha) =>
        linha is not null && linha.PodeReenviar ? ExecutarAsync(() => fecho.ReenviarAsync(linha.Lote)) : Task.CompletedTask;

    [RelayCommand]
    private Task ReimprimirAsync(LinhaEnvio linha) =>
        linha is not null && linha.PodeReimprimir ? ExecutarAsync(async () =>
        {
            // Logging and the success notice happen only when printing reports true; on false
            // nothing is shown, but the list is still reloaded.
            if (await fecho.ImprimirRelatorioAsync(linha.Lote))
            {
                await log.LogAsync("Envio de Vendas",
                    $"Relatório do lote {linha.Lote.Uuid} reimpresso ({linha.Referencia})");
                notificacoes.Sucesso(string.Format(Strings.RelatorioImpresso, linha.Referencia), "");
            }
        }) : Task.CompletedTask;

    private async Task ExecutarAsync(Func<Task> acao)
    {
        // Overlapping runs are dropped, not queued, and this early return also skips the reload.
        if (Ocupado) return;
        Ocupado = true;
        try
        {
            await acao();
        }
        catch (Exception ex)
        {
            await log.LogAsync("Envios", ex.Message, true);
            notificacoes.Erro(Strings.EnvioFalhou, ex.Message);
        }
        finally
        {
            Ocupado = false;
        }
        // The reload runs after both success and failure, once Ocupado is cleared; CarregarAsync
        // catches its own errors.
        await CarregarAsync();
    }
}
