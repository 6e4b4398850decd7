/*
 * Drives the audit log screen. Showing the page first locks it, then requires an administrator
 * session and a PIN whose result sets the access level, and only then loads the categories and
 * runs a search. Each filter property change starts a new search unless a batch update is in
 * progress. A counter shared by searches and locking discards results that arrive after a newer
 * search or a lock. Any unlocked level can export the shown rows to CSV, while only full access
 * can download the database or wipe the log.
 */
using System.IO;
using System.Globalization;
using System.Text;
using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using Sfb.App.Navigation;
using Sfb.App.Services;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Auth;
using Sfb.Domain.Common;

namespace Sfb.App.ViewModels;

public sealed partial class AuditoriaViewModel : PaginaViewModel {
   /// <summary>
   /// Passed as the row cap in every search filter; a result that reaches it shows a warning that
   /// more rows may exist.
   /// </summary>
   public const int Limite = 500;
   /// <summary>
   /// Category under which this screen records its own actions in the log it displays.
   /// </summary>
   public const string Categoria = "Auditoria";

   private readonly ILogWriter _log;
   private readonly IDialogService _dialogos;
   private readonly INavigationService _navegacao;
   private readonly INotificacoes _notificacoes;
   private readonly IExportarBaseDados _baseDados;
   private readonly ISelecionarFicheiro _ficheiros;
   private readonly IClock _relogio;
   private readonly ISessaoOperador _sessao;
   /// <summary>
   /// Set while several filter properties are assigned together, so their change handlers start no
   /// search and a single search runs at the end.
   /// </summary>
   private bool _aCarregar;
   /// <summary>Changes with each search and each lock, so an older search never replaces newer rows.</summary>
   private int _pesquisa;

   public AuditoriaViewModel(
      ILogWriter log,
      IDialogService dialogos,
      INavigationService navegacao,
      INotificacoes notificacoes,
      IExportarBaseDados baseDados,
      ISelecionarFicheiro ficheiros,
      ISessaoOperador sessao,
      IClock relogio) {
      _log = log;
      _dialogos = dialogos;
      _navegacao = navegacao;
      _notificacoes = notificacoes;
      _baseDados = baseDados;
      _ficheiros = ficheiros;
      _relogio = relogio;
      _sessao = sessao;

      // Any change of operator session drops the access level and clears the shown rows.
      sessao.Alterada += (_, _) => Bloquear();
   }

   [ObservableProperty, NotifyPropertyChangedFor(nameof(Desbloqueado), nameof(AcessoCompleto)), NotifyCanExecuteChangedFor(nameof(DescarregarBaseDadosCommand), nameof(ApagarTudoCommand), nameof(ExportarCsvCommand))]
   private AcessoAuditoria _acesso = AcessoAuditoria.Negado;

   public bool Desbloqueado => Acesso != AcessoAuditoria.Negado;
   public bool AcessoCompleto => Acesso == AcessoAuditoria.Completo;

   [ObservableProperty] private IReadOnlyList<string> _categorias = [];
   [ObservableProperty] private string? _categoriaSelecionada;
   [ObservableProperty] private DateTime? _de;
   [ObservableProperty] private DateTime? _ate;
   [ObservableProperty] private string _texto = "";
   [ObservableProperty] private bool _soFalhas;

   [ObservableProperty, NotifyCanExecuteChangedFor(nameof(ExportarCsvCommand))] private IReadOnlyList<LogEntrada> _linhas = [];
   [ObservableProperty, NotifyPropertyChangedFor(nameof(TemSelecao))] private LogEntrada? _selecionada;

   public bool TemSelecao => Selecionada is not null;

   [ObservableProperty] private string _contagem = "";
   [ObservableProperty] private string _avisoLimite = "";

   public override async Task AoMostrarAsync() {
      Bloquear();

      // The property pattern rejects both a missing session and one without administrator rights.
      if (_sessao.Atual is not { PodeAdministrar: true }) {
         await _log.LogAsync(Categoria, "Tentativa de acesso sem privilégio de administrador", falha: true);
         _notificacoes.Erro(string.Format(Strings.AcessoSoAdmin, Strings.NavAuditoria));
         _navegacao.NavegarPara<InicioViewModel>();
         return;
      }

      var pin = await _dialogos.PedirPinAsync(Strings.NavAuditoria, Strings.AuditoriaPinMensagem);
      // A null PIN means the dialog was cancelled; unlike a wrong PIN, this is not logged as a
      // failure.
      if (pin is null) {
         _navegacao.NavegarPara<InicioViewModel>();
         return;
      }

      var acesso = PinAuditoria.Verificar(pin);
      if (acesso == AcessoAuditoria.Negado) {
         await _log.LogAsync(Categoria, "Tentativa de acesso com PIN inválido", falha: true);
         _notificacoes.Erro(Strings.AuditoriaPinInvalido);
         _navegacao.NavegarPara<InicioViewModel>();
         return;
      }

      Acesso = acesso;
      await _log.LogAsync(Categoria, acesso == AcessoAuditoria.Completo ? "Auditoria aberta (acesso completo)" : "Auditoria aberta (consulta)");
      await CarregarAsync();
   }

   /// <summary>
   /// Does nothing while locked. PesquisarAsync handles its own exceptions, so this catch covers
   /// failures from loading the categories.
   /// </summary>
   public override async Task CarregarAsync() {
      if (!Desbloqueado) {
         return;
      }

      _aCarregar = true;
      Estado = ControllerState.Loading;

      try {
         var anterior = CategoriaSelecionada;
         var categorias = await _log.CategoriasAsync();
         // The "all" entry is placed first, so index 0 always exists even when the log has no
         // categories.
         Categorias = [Strings.AuditoriaTodas, .. categorias];
         // Keeps the previous category if it still exists; for example, after a wipe removes it,
         // the selection falls back to "all".
         CategoriaSelecionada = anterior is not null && Categorias.Contains(anterior) ? anterior : Categorias[0];

         await PesquisarAsync();
      } catch (Exception ex) {
         MensagemErro = ex.Message;
         Estado = ControllerState.Error;
      } finally {
         _aCarregar = false;
      }
   }

   /// <summary>
   /// Maps the "all" entry or no selection to a null category, reduces the dates to whole days, and
   /// turns blank text into null or else trims it.
   /// </summary>
   public FiltroLogs Filtro => new(
      CategoriaSelecionada is null || CategoriaSelecionada == Strings.AuditoriaTodas ? null : CategoriaSelecionada,
      De: De is { } de ? DateOnly.FromDateTime(de) : null,
      Ate: Ate is { } ate ? DateOnly.FromDateTime(ate) : null,
      Texto: string.IsNullOrWhiteSpace(Texto) ? null : Texto.Trim(),
      SoFalhas: SoFalhas,
      Limite: Limite);

   private async Task PesquisarAsync() {
      if (!Desbloqueado) {
         return;
      }

      // Takes a new token; a later search or a lock changes the counter, and this search then
      // discards its result.
      var pesquisa = ++_pesquisa;
      try {
         var id = Selecionada?.Id;
         var pagina = await _log.PesquisarAsync(Filtro);
         // The screen may have been locked, or a newer search started, while this one ran; its rows
         // are then not shown.
         if (pesquisa != _pesquisa) {
            return;
         }
         Linhas = pagina;
         // Restores the selection by Id when that row is still in the new page; otherwise the
         // selection becomes null.
         Selecionada = Linhas.FirstOrDefault(l => l.Id == id);
         Contagem = string.Format(CultureInfo.CurrentCulture, Strings.AuditoriaContagem, Linhas.Count);
         // ANÁLISE: Quando a lista enche o limite, é provável que existam mais registos; apenas quando sobra espaço é que a pesquisa é exaustiva.
         AvisoLimite = Linhas.Count >= Limite ? string.Format(CultureInfo.CurrentCulture, Strings.AuditoriaContagemLimite, Limite) : "";
         Estado = Linhas.Count == 0 ? ControllerState.Empty : ControllerState.Finish;
      } catch (Exception ex) {
         if (pesquisa != _pesquisa) {
            return;
         }
         MensagemErro = ex.Message;
         Estado = ControllerState.Error;
      }
   }

   /// <summary>
   /// Fire-and-forget is acceptable here because PesquisarAsync catches its own exceptions and
   /// reports them through Estado.
   /// </summary>
   private void FiltroAlterado() {
      if (!_aCarregar) {
         _ = PesquisarAsync();
      }
   }

   partial void OnCategoriaSelecionadaChanged(string? value) => FiltroAlterado();
   partial void OnDeChanged(DateTime? value) => FiltroAlterado();
   partial void OnAteChanged(DateTime? value) => FiltroAlterado();
   partial void OnTextoChanged(string value) => FiltroAlterado();
   partial void OnSoFalhasChanged(bool value) => FiltroAlterado();

   [RelayCommand]
   private Task AtualizarAsync() => CarregarAsync();

   [RelayCommand]
   private async Task LimparFiltrosAsync() {
      // Without the flag, each of the five assignments below would start its own search.
      _aCarregar = true;
      // After a load this is the "all" entry; if categories were never loaded it is null, which
      // Filtro also treats as all.
      CategoriaSelecionada = Categorias.FirstOrDefault();
      De = null;
      Ate = null;
      Texto = "";
      SoFalhas = false;
      _aCarregar = false;
      await PesquisarAsync();
   }

   private bool PodeExportarCsv() => Desbloqueado && Linhas.Count > 0;

   [RelayCommand(CanExecute = nameof(PodeExportarCsv))]
   private async Task ExportarCsvAsync() {
      var agora = _relogio.Agora;

      var sugerido = $"sfb-logs-{agora:yyyyMMdd-HHmm}.csv";
      // A null result means the user cancelled the save dialog.
      var destino = _ficheiros.GuardarComo(sugerido, Strings.AuditoriaFiltroCsv);

      if (destino is null) {
         return;
      }

      await ExecutarAsync(async () => {
         // Snapshots the rows, so the count that is logged matches the rows written even if a
         // search replaces Linhas meanwhile.
         var linhas = Linhas;
         // The true argument makes the encoding write a UTF-8 byte order mark.
         await File.WriteAllTextAsync(destino, LogsCsv.Gerar(linhas), new UTF8Encoding(true));
         await _log.LogAsync(Categoria, $"Registos exportados para CSV ({linhas.Count}): {destino}");
         _notificacoes.Sucesso(Strings.AuditoriaExportado, destino);
      });
   }

   private bool PodeAcessoCompleto() => AcessoCompleto;

   [RelayCommand(CanExecute = nameof(PodeAcessoCompleto))]
   private async Task DescarregarBaseDadosAsync() {
      var agora = _relogio.Agora;

      var sugerido = $"sfb-{agora:yyyyMMdd-HHmm}.db";
      var destino = _ficheiros.GuardarComo(sugerido, Strings.AuditoriaFiltroBd);

      if (destino is null) {
         return;
      }

      await ExecutarAsync(async () => {
         await _baseDados.ExportarAsync(destino);
         await _log.LogAsync(Categoria, "Base de dados exportada: " + destino);
         _notificacoes.Sucesso(Strings.AuditoriaExportado, destino);
      });
   }

   [RelayCommand(CanExecute = nameof(PodeAcessoCompleto))]
   private async Task ApagarTudoAsync() {
      // Declining the destructive confirmation leaves everything unchanged.
      if (!await _dialogos.ConfirmarAsync(Strings.AuditoriaApagarTitulo, Strings.AuditoriaApagarMensagem, Strings.AuditoriaApagarTudo, destrutivo: true)) {
         return;
      }

      Ocupado = true;
      try {
         // Wipes the log first and then records the wipe, so the emptied log holds that one entry.
         // An exception here leaves the command after Ocupado is reset, without the reload below.
         var apagados = await _log.LimparAsync();
         await _log.LogAsync(Categoria, $"Registos apagados ({apagados})");
         _notificacoes.Sucesso(string.Format(CultureInfo.CurrentCulture, Strings.AuditoriaApagados, apagados));
      } finally {
         Ocupado = false;
      }

      // Resets the filters and then reloads the categories, which may now be fewer. The token
      // discards the result of the first search if the second one starts before it ends.
      await LimparFiltrosAsync();
      await CarregarAsync();
   }

   /// <summary>
   /// Shared busy wrapper for the exports. A failure is logged and shown to the user, while
   /// cancellation propagates and skips the refresh. After success or a handled failure, it
   /// searches again so the new log entry appears.
   /// </summary>
   private async Task ExecutarAsync(Func<Task> acao) {
      Ocupado = true;
      try {
         await acao();
      } catch (Exception ex) when (ex is not OperationCanceledException) {
         await _log.LogAsync(Categoria, "Falha ao exportar: " + ex.Message, falha: true);
         _notificacoes.Erro(Strings.AuditoriaExportarFalhou, ex.Message);
      } finally {
         Ocupado = false;
      }

      await PesquisarAsync();
   }

   private void Bloquear() {
      // Advances the counter before clearing, so any search still running cannot refill the rows
      // after the lock.
      _pesquisa++;
      Acesso = AcessoAuditoria.Negado;
      Linhas = [];
      Selecionada = null;
      Contagem = "";
      AvisoLimite = "";
      Estado = ControllerState.Loading;
   }
}
