/*
 * Runs the form for registering a new deposit. When the page is shown it checks that the operator
 * may manage, resets the fields, loads the accounts and then the open shipments that can be
 * ticked. Each shipment row gets SelecaoAlterada as its change callback, so the totals, summaries
 * and the UsarTotal command follow the ticked rows. RegistarAsync checks the form with
 * ValidacaoDeposito, builds a NovoDeposito keyed by Uuid and sends it to DepositosService. On
 * failure the message stays on the form, and rows the server calls invalid are unticked, flagged
 * and reloaded.
 */
using System.IO;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Text.Json.Nodes;
using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using Sfb.App.Navigation;
using Sfb.App.Services;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Common;
using Sfb.Domain.Depositos;
using Sfb.Domain.Errors;
using Sfb.Domain.Models;
using static Sfb.Domain.Common.Json;

namespace Sfb.App.ViewModels;

/// <summary>Formulário de depósito.</summary>
public sealed partial class NovoDepositoViewModel : PaginaViewModel
{
    /// <summary>
    /// Each filter is a label and semicolon-separated patterns joined by a pipe; the proof of
    /// deposit takes images or PDF, attachments also take Word and Excel.
    /// </summary>
    private const string FiltroComprovativo = "Comprovativo (JPEG, PNG, WebP, PDF)|*.jpg;*.jpeg;*.png;*.webp;*.pdf";
    private const string FiltroAnexo = "Imagem, PDF, Word ou Excel|*.jpg;*.jpeg;*.png;*.webp;*.pdf;*.doc;*.docx;*.xls;*.xlsx";

    private readonly DepositosService _depositos;
    private readonly IRepositoryGeral _geral;
    private readonly ISessaoOperador _sessao;
    private readonly IClock _clock;
    private readonly INavigationService _navegacao;
    private readonly INotificacoes _notificacoes;
    private readonly IDialogService _dialogos;
    private readonly ISelecionarFicheiro _ficheiros;
    private readonly ILogWriter _log;

    [ObservableProperty] private IReadOnlyList<EnvioSelecionavel> _envios = Array.Empty<EnvioSelecionavel>();
    [ObservableProperty] private string _enviosErro = "";
    [ObservableProperty] private IReadOnlyList<Conta> _contas = Array.Empty<Conta>();

    [ObservableProperty] private Conta? _conta;
    [ObservableProperty] private double? _valor;
    [ObservableProperty] private DateTime? _data;
    [ObservableProperty] private string _numerotalao = "";
    [ObservableProperty] private string _depositante = "";
    [ObservableProperty] private string _detalhe = "";
    [ObservableProperty] [NotifyPropertyChangedFor(nameof(ComprovativoNome), nameof(TemComprovativo))]
    private string? _comprovativo;
    [ObservableProperty] private string _erroFormulario = "";

    /// <summary>
    /// Renewed only in AoMostrarAsync, so retrying RegistarAsync after a failure sends the same
    /// identifier again.
    /// </summary>
    public string Uuid { get; private set; } = Guid.NewGuid().ToString();
    public ObservableCollection<LinhaAnexo> Anexos { get; } = new();
    /// <summary>
    /// Computed from the clock, not stored, so AoMostrarAsync raises its change explicitly.
    /// </summary>
    public DateTime DataMaxima => _clock.Agora.Date;
    public string ComprovativoNome => Comprovativo is null ? "" : Path.GetFileName(Comprovativo);
    public bool TemComprovativo => Comprovativo is not null;

    /// <summary>
    /// Lazy query: every read walks Envios again, so the totals always match the current ticks.
    /// </summary>
    public IEnumerable<EnvioLivre> Selecionados =>
        Envios.Where(e => e.Selecionado).Select(e => e.Envio);
    public double TotalADepositar => ValidacaoDeposito.TotalADepositar(Selecionados);
    public double TotalNaoNumerario => ValidacaoDeposito.TotalNaoNumerario(Selecionados);
    public bool TemNaoNumerario => TotalNaoNumerario > 0;
    public bool TemSelecao => Envios.Any(e => e.Selecionado);
    /// <summary>
    /// With nothing ticked the text gets only the list size; otherwise it gets ticked and total,
    /// e.g. 3 and 7.
    /// </summary>
    public string ResumoSelecao
    {
        get
        {
            var n = Envios.Count(e => e.Selecionado);
            return n == 0
                ? string.Format(CultureInfo.CurrentCulture, Strings.DepositoNenhumSelecionado, Envios.Count)
                : string.Format(CultureInfo.CurrentCulture, Strings.DepositoSelecionados, n, Envios.Count);
        }
    }
    public string Recusados
    {
        get
        {
            var n = Envios.Count(e => e.Recusado);
            // Empty when no row is flagged, so the view can show nothing.
            return n == 0 ? "" : string.Format(CultureInfo.CurrentCulture, Strings.DepositoRecusados, n);
        }
    }

    public NovoDepositoViewModel(DepositosService depositos, IRepositoryGeral geral, ISessaoOperador sessao,
        IClock clock, INavigationService navegacao, INotificacoes notificacoes, IDialogService dialogos,
        ISelecionarFicheiro ficheiros, ILogWriter log)
    {
        (_depositos, _geral, _sessao, _clock, _navegacao, _notificacoes, _dialogos, _ficheiros, _log)
            = (depositos, geral, sessao, clock, navegacao, notificacoes, dialogos, ficheiros, log);
    }

    public override async Task AoMostrarAsync()
    {
        // Matches both a missing session and one whose PodeGerir is false.
        if (_sessao.Atual is not { PodeGerir: true })
        {
            // Quem não pode gerir volta ao início sem ficar a carregar
            await _log.LogAsync("Depósitos", "Tentativa de acesso sem privilégio de gestor", true);
            _notificacoes.Erro(string.Format(CultureInfo.CurrentCulture, Strings.AcessoSoGestor, Strings.NavDepositos), "");
            _navegacao.NavegarPara<InicioViewModel>();
            return;
        }

        // Um UUID novo para este formulário
        Uuid = Guid.NewGuid().ToString();
        Envios = Array.Empty<EnvioSelecionavel>();
        Anexos.Clear();
        Comprovativo = null;
        Valor = null;
        Data = _clock.Agora.Date;
        Numerotalao = "";
        Detalhe = "";
        // Cut to the first 32 characters, so a 40-character name keeps 32.
        Depositante = _sessao.Atual.Name.Length > 32 ? _sessao.Atual.Name[..32] : _sessao.Atual.Name;
        ErroFormulario = "";
        OnPropertyChanged(nameof(DataMaxima));

        // A failed read is only logged: Contas stays empty, Conta becomes null and validation
        // later receives account id 0.
        try { Contas = await _geral.ContasAsync(); }
        catch (Exception ex)
        {
            Contas = Array.Empty<Conta>();
            await _log.LogAsync("Depósitos", "Falha ao ler as contas: " + ex.Message, true);
        }
        Conta = Contas.FirstOrDefault();

        // Accounts are set before the shipments load, so an account is already chosen when the
        // list appears.
        await CarregarAsync();
    }

    public override async Task CarregarAsync()
    {
        Estado = ControllerState.Loading;
        // Preservar a seleção / os recusados se a lista mudar
        var selecionados = Envios.Where(e => e.Selecionado).Select(e => e.Envio.Id).ToHashSet();
        var recusados = Envios.Where(e => e.Recusado).Select(e => e.Envio.Id).ToHashSet();

        try
        {
            var lista = await _depositos.EnviosLivresAsync();
            // Assigning Envios fires OnEnviosChanged, which recomputes every derived value for the
            // new rows.
            Envios = lista.Select(e => new EnvioSelecionavel(e, SelecaoAlterada)
            {
                Selecionado = selecionados.Contains(e.Id),
                Recusado = recusados.Contains(e.Id)
            }).ToList();
            EnviosErro = "";
            // An empty list and a failed load are different states, Empty versus Error.
            Estado = Envios.Count == 0 ? ControllerState.Empty : ControllerState.Finish;
        }
        catch (Exception ex)
        {
            Envios = Array.Empty<EnvioSelecionavel>();
            // Reuses the deposits page's error-to-text mapping so both pages word failures the
            // same way.
            EnviosErro = DepositosViewModel.Mensagem(ex);
            Estado = ControllerState.Error;
        }
    }

    /// <summary>
    /// None of these properties is stored, so each must be raised by hand whenever a tick changes.
    /// </summary>
    private void SelecaoAlterada()
    {
        OnPropertyChanged(nameof(TotalADepositar));
        OnPropertyChanged(nameof(TotalNaoNumerario));
        OnPropertyChanged(nameof(TemNaoNumerario));
        OnPropertyChanged(nameof(TemSelecao));
        OnPropertyChanged(nameof(ResumoSelecao));
        OnPropertyChanged(nameof(Recusados));
        // UsarTotal's CanExecute reads TemSelecao, so the button is enabled again here.
        UsarTotalCommand.NotifyCanExecuteChanged();
        // Clears only this exact text; any other validation message stays until the next submit.
        if (TemSelecao && ErroFormulario == "Escolha pelo menos um envio.")
            ErroFormulario = "";
    }

    partial void OnEnviosChanged(IReadOnlyList<EnvioSelecionavel> value) => SelecaoAlterada();

    [RelayCommand]
    private void SelecionarTodos() { foreach (var e in Envios) e.Selecionado = true; }
    [RelayCommand]
    private void LimparSelecao() { foreach (var e in Envios) e.Selecionado = false; }
    [RelayCommand]
    private Task AtualizarEnviosAsync() => CarregarAsync();

    [RelayCommand(CanExecute = nameof(TemSelecao))]
    private void UsarTotal() => Valor = TotalADepositar;

    [RelayCommand]
    private void EscolherComprovativo()
    {
        var f = _ficheiros.Abrir(FiltroComprovativo);
        if (f is null) return;
        // Passes true here, while AdicionarAnexoAsync passes false for the same check.
        var erro = DepositosService.ValidarFicheiro(f.Caminho, f.Tamanho, true);
        if (erro is not null) { _notificacoes.Erro(Strings.DepositoFicheiroInvalido, erro); return; }
        Comprovativo = f.Caminho;
        ErroFormulario = "";
    }

    [RelayCommand]
    private void RemoverComprovativo() => Comprovativo = null;

    [RelayCommand]
    private async Task AdicionarAnexoAsync()
    {
        // The limit of 10 is checked before the file picker opens, so no file is chosen and then
        // thrown away.
        if (Anexos.Count >= 10)
        {
            _notificacoes.Aviso(string.Format(CultureInfo.CurrentCulture, Strings.DepositoMaxAnexos, 10), "");
            return;
        }
        var f = _ficheiros.Abrir(FiltroAnexo);
        if (f is null) return;
        var erro = DepositosService.ValidarFicheiro(f.Caminho, f.Tamanho, false);
        if (erro is not null) { _notificacoes.Erro(Strings.DepositoFicheiroInvalido, erro); return; }

        // The description is capped at 128 characters; cancelling gives null, which is stored as
        // an empty string.
        var descricao = await _dialogos.PedirTextoAsync(Strings.DepositoDescricaoAnexo, Strings.Opcional,
            128);
        Anexos.Add(new LinhaAnexo(new AnexoDeposito(f.Caminho, (descricao ?? "").Trim())));
    }

    [RelayCommand]
    private void RemoverAnexo(LinhaAnexo? anexo) { if (anexo is not null) Anexos.Remove(anexo); }

    [RelayCommand]
    private void Cancelar() => _navegacao.NavegarPara<DepositosViewModel>();

    [RelayCommand]
    private async Task RegistarAsync()
    {
        // Ocupado blocks a second submit while one is in flight; with no session nothing happens.
        if (Ocupado || _sessao.Atual is not { } utilizador) return;

        // A cleared date falls back to today.
        var data = DateOnly.FromDateTime(Data ?? _clock.Agora.Date);
        // Validation gets counts and raw field values plus today's date; a missing account is
        // passed as id 0.
        var erro = ValidacaoDeposito.Validar(new FormularioDeposito(
            Envios.Count(e => e.Selecionado),
            Conta?.Id ?? 0,
            Valor,
            Numerotalao,
            Depositante,
            Detalhe,
            Comprovativo,
            Anexos.Count,
            data), DateOnly.FromDateTime(_clock.Agora.Date));
        if (erro is not null) { ErroFormulario = erro; return; }
        ErroFormulario = "";

        // Set only after validation passes, so a rejected form never leaves the page busy.
        Ocupado = true;
        // Conta! and Valor! depend on Validar returning an error when either is missing. The value
        // is rounded half away from zero, e.g. 10.125 becomes 10.13. The date is written as
        // invariant yyyy-MM-dd, and a blank detail is sent as null.
        var novo = new NovoDeposito(
            Uuid,
            utilizador.Id,
            Conta!.Id,
            Selecionados.Select(e => e.Id).ToList(),
            Math.Round(Valor!.Value, 2, MidpointRounding.AwayFromZero),
            data.ToString("yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture),
            Numerotalao.Trim(),
            Depositante.Trim(),
            Detalhe.Trim().Length == 0 ? null : Detalhe.Trim(),
            Comprovativo,
            Anexos.Select(a => a.Anexo).ToList());

        try
        {
            var resultado = await _depositos.RegistarAsync(novo);
            if (resultado.Ok)
            {
                var registado = resultado.Deposito!;
                await DepositosViewModel.RegistarSucessoAsync(_log, novo, registado);
                if (registado.TemDiferenca)
                    _notificacoes.Aviso(Strings.DepositoRegistado,
                        string.Format(CultureInfo.CurrentCulture, Strings.DepositoDiferencaMensagem, Formato.Kz(registado.Diferenca)));
                else
                    _notificacoes.Sucesso(Strings.DepositoRegistado, Strings.DepositoPendenteMensagem);
                // Cleared before navigating away; the finally block clears it again on every other
                // path.
                Ocupado = false;
                _navegacao.NavegarPara<DepositosViewModel>();
                return;
            }

            var falha = resultado.Erro!;
            await DepositosViewModel.RegistarFalhaAsync(_log, novo, falha);
            // Only this code triggers unticking and a reload of the shipment list.
            if (falha.Codigo == "envios_invalidos") await MarcarRecusadosAsync(falha);

            // For a retryable failure a second line is added, and the form keeps its Uuid for the
            // next attempt.
            var mensagem = DepositosViewModel.Mensagem(falha)
                + (falha.IsRetryable ? "\n" + Strings.DepositoGuardado : "");
            ErroFormulario = mensagem;
            _notificacoes.Erro(Strings.DepositoNaoRegistado, mensagem);
        }
        catch (Exception ex)
        {
            // The log line carries Uuid so the attempt can be matched to the deposit identifier.
            await _log.LogAsync("Depósitos", "Depósito " + Uuid + " não registado: " + ex.Message, true);
            ErroFormulario = ex.Message;
            _notificacoes.Erro(Strings.DepositoNaoRegistado, ex.Message);
        }
        finally { Ocupado = false; }
    }

    // Envios que já não estão em aberto: retirar da seleção. É preciso receber
    // de novo antes de depositar.
    private async Task MarcarRecusadosAsync(ApiV1Exception erro)
    {
        // A missing or non-array "envios" entry gives no ids; nodes that Inteiro cannot read as an
        // integer are dropped by OfType.
        var ids = (erro.Detalhes["envios"] as JsonArray ?? new JsonArray())
            .Select(n => Inteiro(n)).OfType<int>().ToHashSet();
        foreach (var e in Envios.Where(e => ids.Contains(e.Envio.Id)))
        {
            e.Selecionado = false;
            e.Recusado = true;
        }
        // The reload keeps the Recusado flag by id for rows still returned, so the flag stays
        // visible after the refresh.
        await CarregarAsync();
    }
}
