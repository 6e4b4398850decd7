/*
 * Drives the main window's bar and global commands. It mirrors the operator session into the
 * operator name, permission flags, theme and device text, and shows an update title whenever a new
 * version is announced. Navigation, the sale shortcut, password change, theme change, update and
 * logout are handed to the injected services. The session's Alterada event is the one place that
 * refreshes the bar state, ending with an awaited device lookup. The update service's Alterada
 * event refreshes only the update title. The toolkit generates commands from each [RelayCommand]
 * method, for example MudarSenhaCommand from MudarSenhaAsync.
 */
using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using Sfb.App.Services;
using Sfb.Domain.Abstractions;

namespace Sfb.App.ViewModels;

public sealed partial class MainWindowViewModel : ObservableObject
{
    private readonly Navigation.INavigationService _navegacao;
    private readonly ISessaoOperador _sessao;
    private readonly IDispositivoService _dispositivo;
    private readonly ILogWriter _log;
    private readonly Domain.Auth.LoginService _login;
    private readonly IDialogService _dialogos;
    private readonly INotificacoes _notificacoes;
    private readonly IUpdateService _atualizacoes;
    private readonly IThemeService _temas;
    private readonly IRepositoryConfigs _configs;

    [ObservableProperty]
    private string _atualizacaoTitulo = "";

    [ObservableProperty]
    private bool _podeGerir;

    [ObservableProperty]
    private bool _podeAdministrar;

    [ObservableProperty]
    private string _dispositivoTexto = "";

    [ObservableProperty]
    private string _operadorNome = "";

    [ObservableProperty]
    private Domain.Models.Tema _tema;

    public MainWindowViewModel(Navigation.ShellState shell, Navigation.INavigationService navegacao,
        ISessaoOperador sessao, IDispositivoService dispositivo, ILogWriter log, Domain.Auth.LoginService login,
        IDialogService dialogos, INotificacoes notificacoes, IUpdateService atualizacoes, IThemeService temas,
        IRepositoryConfigs configs)
    {
        _temas = temas;
        _configs = configs;
        _atualizacoes = atualizacoes;
        // The title is empty while NovaVersao is null, so the view can hide the update entry on an
        // empty string. Otherwise the version is formatted into the resource text.
        _atualizacoes.Alterada += (_, _) => AtualizacaoTitulo =
            _atualizacoes.NovaVersao is { } versao ? string.Format(Strings.AtualizacaoDisponivel, versao) : "";
        Shell = shell;
        _navegacao = navegacao;
        _sessao = sessao;
        _dispositivo = dispositivo;
        _log = log;
        _login = login;
        _dialogos = dialogos;
        _notificacoes = notificacoes;
        // Runs on every session change, logout included. When Atual is null the name becomes empty
        // and both flags become false. The device text is refreshed last, after its lookup is
        // awaited.
        _sessao.Alterada += async (_, _) =>
        {
            OperadorNome = _sessao.Atual?.Name ?? "";
            PodeGerir = _sessao.Atual?.PodeGerir ?? false;
            PodeAdministrar = _sessao.Atual?.PodeAdministrar ?? false;
            Tema = _temas.Atual;
            await AtualizarDispositivoAsync();
        };
    }

    /// <summary>Estado do Shell: o layout lê-o; as secções mudam-no.</summary>
    public Navigation.ShellState Shell { get; }

    /// <summary>Actualiza o texto do dispositivo na barra (depois de o vincular numa secção).</summary>
    public async Task AtualizarDispositivoAsync()
    {
        var sessao = await _dispositivo.SessaoGuardadaAsync();
        // For example, a saved session with Numero "12" and EstacaoNome "Central" shows "12 ·
        // Central". With no saved session the text is cleared.
        DispositivoTexto = sessao is null ? "" : $"{sessao.Numero} · {sessao.EstacaoNome}";
    }

    [RelayCommand]
    private void AbrirRegular() => _navegacao.NavegarPara<VendaRegularViewModel>();

    [RelayCommand]
    private void AbrirExpresso() => _navegacao.NavegarPara<VendaExpressoViewModel>();

    [RelayCommand]
    private void AbrirBagagem() => _navegacao.NavegarPara<VendaBagagemViewModel>();

    [RelayCommand]
    private async Task VenderAsync()
    {
        // Acts only when the current page implements IVendaAtalho and its command can run now, so
        // the shortcut does nothing on other pages.
        if (Shell.PaginaAtual is IVendaAtalho venda && venda.VenderCommand.CanExecute(null))
        {
            await venda.VenderCommand.ExecuteAsync(null);
        }
    }

    /// <summary>Altera a própria senha e regista o resultado no registo.</summary>
    [RelayCommand]
    private async Task MudarSenhaAsync()
    {
        var operador = _sessao.Atual;
        if (operador is null)
        {
            return;
        }

        var dados = await _dialogos.PedirNovaSenhaAsync(obrigatoria: false);
        // A null result means the dialog was dismissed, so nothing is logged, changed or notified.
        if (dados is not { } senhas)
        {
            return; // cancelou
        }

        var resultado = await _login.MudarSenhaAsync(operador.Id, senhas.Atual, senhas.Nova, senhas.Confirmar);
        if (resultado.IsSuccess)
        {
            await _log.LogAsync("Login", $"Senha alterada: {operador.Name} ({operador.Email})");
            _notificacoes.Sucesso(Strings.SenhaAlterada, Strings.SenhaAlteradaMensagem);
            return;
        }

        // The reason text comes from LoginViewModel's mapping of the result code. The same text
        // goes to the log, marked as a failure, and to the error notification.
        var motivo = LoginViewModel.MotivoSenha(resultado.Codigo);
        await _log.LogAsync("Login", $"Falha ao alterar a senha: {operador.Name} ({operador.Email}) — {motivo}", falha: true);
        _notificacoes.Erro(Strings.SenhaNaoAlterada, motivo);
    }

    /// <summary>Muda o tema da UI e guarda-o nas configurações.</summary>
    [RelayCommand]
    private async Task MudarTemaAsync(Domain.Models.Tema tema)
    {
        // Choosing the theme already in use only syncs the bound property and skips applying,
        // saving and logging.
        if (tema == _temas.Atual)
        {
            Tema = tema;
            return;
        }

        _temas.Aplicar(tema);
        Tema = tema;
        // The theme is saved only when a configuration already exists; with none, the choice lasts
        // for this run only. The with expression copies the configuration and changes just Tema.
        var config = await _configs.LerAsync();
        if (config is not null)
        {
            await _configs.GuardarAsync(config with { Tema = tema });
        }

        // Any value other than Claro or Escuro is logged under the system-theme name.
        var nome = tema switch
        {
            Domain.Models.Tema.Claro => Strings.TemaClaro,
            Domain.Models.Tema.Escuro => Strings.TemaEscuro,
            _ => Strings.TemaSistema,
        };
        await _log.LogAsync("Configurações", "Tema: " + nome);
    }

    /// <summary>Instala a actualização da plataforma e reinicia (pede confirmação antes).</summary>
    [RelayCommand]
    private async Task AtualizarAsync()
    {
        if (_atualizacoes.NovaVersao is not { } versao)
        {
            return;
        }
        // If the operator declines, nothing is installed and the app keeps running.
        if (!await _dialogos.ConfirmarAsync(Strings.AtualizacaoConfirmarTitulo,
                string.Format(Strings.AtualizacaoConfirmarMensagem, versao), Strings.AtualizacaoReiniciar))
        {
            return;
        }
        await _atualizacoes.AplicarEReiniciarAsync();
    }

    [RelayCommand]
    private async Task SairAsync()
    {
        // Atual is read before Sair clears it, so the logout can still be logged with the
        // operator's name. The login screen is shown only after the session is cleared.
        var operador = _sessao.Atual;
        if (operador is not null)
        {
            await _log.LogAsync("Login", $"Sessão terminada: {operador.Name} ({operador.Email})");
        }

        _sessao.Sair();
        await _navegacao.MostrarLoginAsync();
    }
}
