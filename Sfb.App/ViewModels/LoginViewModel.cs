/*
 * Login screen view model: it authenticates an operator through LoginService and forces a password
 * change when the account needs one. On success it opens the session, logs the login, shows the
 * shell and warns about unsent local batches. Each time the screen is shown it clears the password
 * and the error and loads the configured company's name and logo. Ocupado stays true for the whole
 * attempt, which disables the Entrar command, and each failure goes both to Erro as a localized
 * message and to the log with the failure flag.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using Sfb.App.Navigation;
using Sfb.App.Services;
using Sfb.Domain.Auth;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;

namespace Sfb.App.ViewModels;

/// <summary>Tela de autenticação.</summary>
public sealed partial class LoginViewModel : ObservableObject, IAoMostrar
{
    private readonly LoginService _login;
    private readonly ISessaoOperador _sessao;
    private readonly INavigationService _navegacao;
    private readonly IRepositoryConfigs _configs;
    private readonly IRepositoryGeral _geral;
    private readonly ILogWriter _log;
    private readonly IDialogService _dialogos;
    private readonly IRepositoryLocalEnvios _envios;

    [ObservableProperty] private string _email = "";
    [ObservableProperty] private string _password = "";
    [ObservableProperty] private string _erro = "";
    /// <summary>
    /// Each change of Ocupado re-evaluates PodeEntrar, so the command is enabled or disabled as
    /// soon as an attempt starts or ends.
    /// </summary>
    [ObservableProperty, NotifyCanExecuteChangedFor(nameof(EntrarCommand))]
    private bool _ocupado;
    [ObservableProperty] private string _logo = "";
    [ObservableProperty] private string _empresaNome = "";

    public LoginViewModel(LoginService login, ISessaoOperador sessao, INavigationService navegacao,
                          IRepositoryConfigs configs, IRepositoryGeral geral, ILogWriter log,
                          IDialogService dialogos, IRepositoryLocalEnvios envios)
    {
        _login = login; _sessao = sessao; _navegacao = navegacao; _configs = configs; _geral = geral; _log = log; _dialogos = dialogos;
        _envios = envios;
    }

    /// <summary>Chamado toda vez que a tela é mostrada: limpa a senha e busca a marca da
    /// empresa configurada (logo e nome).</summary>
    public async Task AoMostrarAsync()
    {
        Password = "";
        Erro = "";
        var config = await _configs.LerAsync();
        var empresas = await _geral.EmpresasAsync();
        // config may be null; the null-conditional keeps the lookup from throwing.
        var empresa = empresas.FirstOrDefault(e => e.Id == config?.EmpresaId);
        EmpresaNome = empresa?.Nome ?? "";
        // The file name comes from the lowercased abbreviation, e.g. Abrev "XY" gives logoxy.png;
        // with no matching company both the logo and the name stay empty.
        Logo = empresa is null ? ""
            : $"pack://application:,,,/Sfb;component/Resources/Logos/logo{empresa.Abrev.ToLowerInvariant()}.png";
    }

    private bool PodeEntrar() => !Ocupado;

    [RelayCommand(CanExecute = nameof(PodeEntrar))]
    private async Task EntrarAsync()
    {
        // Set before the first await; the finally block resets it on every exit, including early
        // returns and exceptions.
        Ocupado = true;
        try
        {
            // Only the email is trimmed; the password goes exactly as typed.
            var resultado = await _login.EntrarAsync(Email.Trim(), Password);
            if (!resultado.IsSuccess || resultado.Value is null)
            {
                // Code -2 means blocked and 1 means empty input; any other code shows the generic
                // invalid-login message.
                Erro = resultado.Codigo switch
                {
                    -2 => Strings.LoginBloqueado,
                    1 => Strings.LoginVazio,
                    _ => Strings.LoginInvalido
                };
                await _log.LogAsync("Autenticação", $"Falha no login de {Email.Trim()}: {resultado.Mensagem}",
                    falha: true);
                return;
            }

            var user = resultado.Value;
            // The typed password is reused as the current password for the forced change; if the
            // change is cancelled or fails, no session is opened and Erro already holds the
            // reason.
            if (LoginService.PrecisaMudarSenha(user, Password))
            {
                var trocado = await MudarSenhaObrigatoriaAsync(user, Password);
                if (trocado is null) return;
                user = trocado;
            }

            // The password is cleared only after a successful login, so it is not kept once the
            // shell takes over.
            Erro = "";
            Password = "";
            _sessao.Entrar(user);
            await _log.LogAsync("Autenticação", $"Login de {user.Email}");
            _navegacao.MostrarShell();
            // Still inside the try, so Ocupado stays true until the pending-send dialog closes.
            await AvisarEnviosPendentesAsync();
        }
        finally { Ocupado = false; }
    }

    /// <summary>Pendência de impressão: se há lotes não enviados no arquivo local, avisa ao
    /// entrar e, se pedido, leva à aba.</summary>
    private async Task AvisarEnviosPendentesAsync()
    {
        int lotes;
        int bilhetes;
        try
        {
            var pendentes = await _envios.PorEnviarAsync();
            lotes = pendentes.Count;
            bilhetes = pendentes.Sum(l => l.Quant);
        }
        catch (Exception ex)
        {
            await _log.LogAsync("Envios", $"Aviso de envios pendentes: {ex.Message}", falha: true);
            return;
        }
        // Both counts must be positive, e.g. 2 batches with 0 tickets in total shows no warning.
        if (lotes == 0 || bilhetes <= 0) return;
        var abrir = await _dialogos.AvisarEnviosPendentesAsync(
            Strings.EnviosPendentesAvisoTitulo,
            string.Format(Strings.EnviosPendentesAvisoMensagem, bilhetes, lotes),
            Strings.EnviosPendentesAvisoAbrir);
        if (abrir) _navegacao.NavegarPara<EnviosViewModel>();
    }

    /// <summary>Conta em senha provisória: pede (e confirma) uma senha definitiva; sem trocar,
    /// o acesso não acontece. Devolve o usuário já com a nova senha, ou null se não trocou.</summary>
    private async Task<User?> MudarSenhaObrigatoriaAsync(User user, string atual)
    {
        var nova = await _dialogos.PedirNovaSenhaAsync(obrigatoria: true);
        if (nova is null)
        {
            Erro = Strings.SenhaObrigatoriaCancelada;
            await _log.LogAsync("Autenticação", $"Login de {user.Email} sem a mudança obrigatória da senha inicial",
                falha: true);
            return null;
        }
        // MudarSenhaAsync checks the new password and its confirmation; its failure codes are
        // turned into messages by MotivoSenha.
        var resultado = await _login.MudarSenhaAsync(user.Id, atual, nova.Value.Nova, nova.Value.Confirmar);
        if (!resultado.IsSuccess || resultado.Value is null)
        {
            Erro = MotivoSenha(resultado.Codigo);
            await _log.LogAsync("Autenticação",
                $"Falha na mudança obrigatória da senha de {user.Email} — {Erro}", falha: true);
            return null;
        }
        await _log.LogAsync("Autenticação", $"Senha inicial alterada: {user.Name} ({user.Email})");
        return resultado.Value;
    }

    /// <summary>
    /// Codes 1 to 4 have specific messages; any other code, including 0 or negative values, falls
    /// back to the same-password message.
    /// </summary>
    internal static string MotivoSenha(int codigo) => codigo switch
    {
        1 => Strings.SenhaErroVazio,
        2 => Strings.SenhaErroDiferentes,
        3 => Strings.SenhaErroAtual,
        4 => Strings.SenhaErroCurta,
        _ => Strings.SenhaErroIgual
    };
}
