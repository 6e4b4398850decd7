using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading.Tasks;
using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using Sfb.App.Controls;
using Sfb.App.Navigation;
using Sfb.App.Services;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Depositos;
using Sfb.Domain.Errors;
using Sfb.Domain.Models;

namespace Sfb.App.ViewModels;

// LinhaDeposito and FiltroDeposito stand again, built, in DepositosViewModels.cs (whose members the
// Domain has); this repeat stays out of the build.
#if false
/// <summary>Linha da tabela: resumo do depósito mais o rótulo do estado.</summary>
public sealed record LinhaDeposito(DepositoResumo Resumo)
{
    public string       Referencia => Resumo.Referencia;
    public string       Talao      => Resumo.Numerotalao;
    public double       Valor      => Resumo.Valor;
    public int          Envios     => Resumo.Quant;
    public string       Estado     => Rotulos.Estado(Resumo.Estado);
    public EstadoPill   Pill       => Rotulos.Pill(Resumo.Estado);
    public bool         Pendente   => Resumo.Estado == EstadoDeposito.Pendente;
    /// <summary>
    /// The server date is shown when present. Otherwise the local creation time is shown in the
    /// current culture's short "g" format.
    /// </summary>
    public string       Quando     => Resumo.Data ?? Resumo.CriadoEm.ToLocalTime().ToString("g");
}

/// <summary>Filtro de estado da listagem (<c>null</c> = todos).</summary>
public sealed record FiltroDeposito(EstadoDeposito? Estado, string Rotulo);
#endif


/// <summary>
/// Depósitos: listagem, detalhe (produtos + desglose dos envios), registo de um novo depósito e
/// reenvio dos pendentes locais. Exclusivo dos gestores.
/// </summary>
public sealed partial class DepositosViewModel : PaginaViewModel
{
    public const string Categoria = "Depósitos";

    private readonly DepositosService _depositos;
    private readonly ISessaoOperador  _sessao;
    private readonly INavigationService _navegacao;
    private readonly INotificacoes    _notificacoes;
    private readonly ILogWriter       _log;

    /// <summary>Filtros de estado disponíveis na listagem.</summary>
    private static readonly IReadOnlyList<FiltroDeposito> TodosFiltros =
    [
        new(null,                        Strings.DepositosTodos),
        new(EstadoDeposito.Pendente,   Rotulos.Estado(EstadoDeposito.Pendente)),
        new(EstadoDeposito.Validado, Rotulos.Estado(EstadoDeposito.Validado)),
        new(EstadoDeposito.Rejeitado,  Rotulos.Estado(EstadoDeposito.Rejeitado)),
    ];

    public DepositosViewModel(
        DepositosService depositos,
        ISessaoOperador sessao,
        INavigationService navegacao,
        INotificacoes notificacoes,
        ILogWriter log)
    {
        _depositos     = depositos;
        _sessao        = sessao;
        _navegacao     = navegacao;
        _notificacoes  = notificacoes;
        _log           = log;

        // Assigning the backing field skips OnFiltroChanged, so building the view model never
        // starts a load.
        _filtro     = TodosFiltros[0];               // Todos
        _linhas     = [];
        _erroDetalhe = "";
        _pendentes  = [];
    }

    // ── estado exposto ───────────────────────────────────────────────────────

    public IReadOnlyList<FiltroDeposito> Filtros => TodosFiltros;

    partial void OnFiltroChanged(FiltroDeposito value)
    {
        // Before AoMostrarAsync confirms a manager, filter changes load nothing. CarregarAsync
        // catches its own exceptions, so the discarded task never faults.
        if (Autorizado)
            _ = CarregarAsync();
    }

    [ObservableProperty] private FiltroDeposito                    _filtro;
    [ObservableProperty] private IReadOnlyList<LinhaDeposito>      _linhas;
    [ObservableProperty] private LinhaDeposito?                    _selecionada;
    [ObservableProperty, NotifyPropertyChangedFor(nameof(TemDetalhe))]
    private DetalheDeposito?                                       _detalhe;
    [ObservableProperty] private bool                              _carregandoDetalhe;
    [ObservableProperty] private string                            _erroDetalhe;
    [ObservableProperty, NotifyPropertyChangedFor(nameof(PendentesTexto), nameof(TemPendentes))]
    private IReadOnlyList<NovoDeposito>                            _pendentes;
    [ObservableProperty] private bool                              _autorizado;

    /// <summary>Existem pendentes por registar? (mostra a faixa do topo.)</summary>
    public bool TemPendentes => Pendentes.Count > 0;

    /// <summary>Existe um depósito selecionado? (mostra o painel de detalhe.)</summary>
    public bool TemDetalhe => Detalhe is not null;

    /// <summary>
    /// The count is formatted in the current culture, while the log amounts use the invariant
    /// "0.00" format (1500 becomes "1500.00").
    /// </summary>
    public string PendentesTexto => string.Format(
        CultureInfo.CurrentCulture, Strings.DepositosPorConfirmar, Pendentes.Count);

    // ── ciclo de vida ────────────────────────────────────────────────────────

    public override async Task AoMostrarAsync()
    {
        // Reset on every entry, so a grant left from an earlier visit never lets a non-manager
        // load through a filter change.
        Autorizado = false;                              // recalculado a cada entrada no écrã

        User? operador = _sessao.Atual;
        if (operador is null || !operador.PodeGerir)
        {
            await _log.LogAsync(Categoria, "Tentativa de acesso sem privilégio de gestor", falha: true);
            _notificacoes.Erro(string.Format(
                CultureInfo.CurrentCulture, Strings.AcessoSoGestor, Strings.NavDepositos));
            _navegacao.NavegarPara<InicioViewModel>();
            return;
        }

        Autorizado = true;
        await CarregarAsync();
    }

    public override async Task CarregarAsync()
    {
        Estado   = ControllerState.Loading;
        // Clearing the selection runs CarregarDetalheAsync(null), which empties the detail panel
        // before the new rows arrive.
        Selecionada = null;                              // a listagem recarrega: a seleção é nova

        try
        {
            // Pending items are read before the listing. If ListarAsync fails, the banner still
            // shows the fresh count. If this call fails, the previous Pendentes value stays.
            IReadOnlyList<NovoDeposito> pendentes = await _depositos.PendentesLocaisAsync();
            Pendentes = pendentes;

            IReadOnlyList<DepositoResumo> depositos =
                await _depositos.ListarAsync(Filtro?.Estado);

            Linhas = depositos.Select(d => new LinhaDeposito(d)).ToList();
            MensagemErro = "";
            Estado = Linhas.Count == 0 ? ControllerState.Empty : ControllerState.Finish;
        }
        catch (Exception ex)
        {
            // Only the rows are cleared on error. Pendentes keeps whatever was last read.
            Linhas = [];
            MensagemErro = Mensagem(ex);
            Estado = ControllerState.Error;
        }
    }

    // ── detalhe ──────────────────────────────────────────────────────────────

    partial void OnSelecionadaChanged(LinhaDeposito? value)
        => _ = CarregarDetalheAsync(value);

    private async Task CarregarDetalheAsync(LinhaDeposito? linha)
    {
        // The old detail and error are cleared first, so the panel never shows the previous
        // deposit while the new one loads.
        Detalhe     = null;
        ErroDetalhe = "";

        if (linha is null)
            return;

        CarregandoDetalhe = true;
        try
        {
            // LinhaDeposito is a record, so equal data would compare equal. The ReferenceEquals
            // checks below also drop responses for a row that a reload replaced with an identical
            // copy.
            Deposito deposito = await _depositos.ConsultarAsync(linha.Resumo.Uuid);

            // Se o operador escolheu outro depósito entretanto, descarta esta resposta.
            if (ReferenceEquals(Selecionada, linha))
                Detalhe = new DetalheDeposito(deposito);
        }
        catch (Exception ex)
        {
            if (ReferenceEquals(Selecionada, linha))
                ErroDetalhe = Mensagem(ex);
        }
        finally
        {
            CarregandoDetalhe = false;
        }
    }

    // ── comandos ─────────────────────────────────────────────────────────────

    [RelayCommand]
    private void Novo() => _navegacao.NavegarPara<NovoDepositoViewModel>();

    [RelayCommand]
    private Task AtualizarAsync() => CarregarAsync();

    /// <summary>
    /// Reenvia os pendentes locais. Sequencial e para no primeiro erro de rede, de
    /// reactivação ou de dispositivo bloqueado.
    /// </summary>
    [RelayCommand]
    private async Task ReenviarAsync()
    {
        // Ocupado blocks a second run while one is still sending.
        if (Ocupado || Pendentes.Count == 0)
            return;

        Ocupado = true;
        int registados = 0;
        ApiV1Exception? falha = null;
        try
        {
            // The loop works on a copy, so Pendentes being reassigned during the awaits does not
            // affect it.
            foreach (NovoDeposito deposito in Pendentes.ToList())
            {
                await _log.LogAsync(Categoria, $"Reenvio do depósito {deposito.Uuid} (talão {deposito.Numerotalao})");
                ResultadoDeposito resultado = await _depositos.EnviarAsync(deposito);

                if (resultado.Ok)
                {
                    registados++;
                    await RegistarSucessoAsync(_log, deposito, resultado.Deposito!);
                }
                else
                {
                    // Only the last failure is kept. Other failures move on to the next deposit,
                    // and the final message is still an error even if later deposits succeed.
                    falha = resultado.Erro!;
                    await RegistarFalhaAsync(_log, deposito, falha);

                    // These errors would repeat for every remaining deposit, so the batch stops at
                    // the first one.
                    if (falha.IsNetwork || falha.RequiresReactivation || falha.IsDeviceBlocked)
                        break;
                }
            }
        }
        catch (Exception ex)
        {
            // An exception here returns without the summary, but the finally block still clears
            // Ocupado and reloads.
            await _log.LogAsync(Categoria, "Falha no reenvio: " + ex.Message, falha: true);
            _notificacoes.Erro(Strings.DepositoNaoRegistado, ex.Message);
            return;
        }
        finally
        {
            Ocupado = false;
            // The reload refreshes the banner and list with what the server accepted. Ocupado is
            // cleared first so the screen is usable again.
            await CarregarAsync();
        }

        if (falha is null)
            _notificacoes.Sucesso(Strings.DepositosReenviados,
                string.Format(CultureInfo.CurrentCulture, Strings.DepositosRegistadosFormato, registados));
        else
            _notificacoes.Erro(Strings.DepositoNaoRegistado, Mensagem(falha));
    }

    /// <summary>Texto amigável de uma excepção vinda do Domain (inclui o código do servidor).</summary>
    public static string Mensagem(Exception ex)
    {
        // Quando o servidor pede reactivação, junta à mensagem a indicação do que fazer.
        if (ex is ApiV1Exception { RequiresReactivation: true } ativacao)
            return ativacao.MensagemCompleta + "\n" + Strings.DepositosReativar;

        // Every exception other than a reactivation request goes through MensagemDe.
        return ApiV1Exception.MensagemDe(ex);
    }

    /// <summary>Regista no log o depósito que foi reconhecido pelo servidor.</summary>
    internal static Task RegistarSucessoAsync(ILogWriter log, NovoDeposito enviado, Deposito registado)
        => log.LogAsync(Categoria,
            $"Depósito {enviado.Uuid} registado: talão {enviado.Numerotalao}, " +
            $"{enviado.Valor.ToString("0.00", CultureInfo.InvariantCulture)} Kz, " +
            $"{enviado.Envios.Count} envio(s), id {registado.Resumo.DepositoId}" +
            (registado.Repetido ? ", repetido" : "") +
            (registado.TemDiferenca
                ? $", diferença {registado.Diferenca.ToString("0.00", CultureInfo.InvariantCulture)} Kz"
                : ""));

    /// <summary>
    /// Regista no log uma falha, com o código e a mensagem completa do servidor.
    /// Marca-a sempre como crítica.
    /// </summary>
    internal static Task RegistarFalhaAsync(ILogWriter log, NovoDeposito deposito, ApiV1Exception erro)
    {
        // Manter decides whether the deposit stays stored locally. The log says "por registar" if
        // kept and "recusado" if not.
        bool retido = DepositosService.Manter(erro);
        return log.LogAsync(Categoria,
            $"Depósito {deposito.Uuid} (talão {deposito.Numerotalao}) " +
            $"{(retido ? "por registar" : "recusado")}: {erro.Codigo} — {erro.MensagemCompleta}",
            falha: true);
    }
}
