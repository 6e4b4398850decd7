/*
 * Backs the station settings page. Showing the page checks in order that the operator may
 * administer and that the entered PIN is valid. Only then does CarregarAsync fill the observable
 * properties from the stored config, the company list, the printer, the device session and the
 * card activation. Edits go back through AlterarConfigAsync, which re-reads the stored config and
 * saves a modified copy. Two flags keep code-driven assignments from acting as user edits:
 * _aCarregar blocks saves during loading, and _aReverterCartoes blocks the revocation the card
 * toggle would otherwise start.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using Sfb.App.Navigation;
using Sfb.App.Services;
using Sfb.Domain;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Auth;
using Sfb.Domain.Cartoes;
using Sfb.Domain.Errors;
using Sfb.Domain.Models;

namespace Sfb.App.ViewModels;

/// <summary>Configurações do posto: impressora, dispositivo, sandbox, revogação.</summary>
public sealed partial class ConfiguracoesViewModel : PaginaViewModel
{
    private readonly IRepositoryConfigs _configs;
    private readonly IRepositoryGeral _geral;
    private readonly IThermalPrinter _impressora;
    private readonly ITicketPrinter _bilhetes;
    private readonly IDispositivoService _dispositivo;
    private readonly SincronizacaoApp _sincronizacao;
    private readonly IDialogService _dialogos;
    private readonly INavigationService _navegacao;
    private readonly ISessaoOperador _sessao;
    private readonly INotificacoes _notificacoes;
    private readonly ILogWriter _log;
    private readonly IUpdateService _atualizacoes;
    private readonly ICartoesAtivacao _ativacaoCartoes;
    /// <summary>
    /// True only inside CarregarAsync's try block. AlterarConfigAsync and the change handlers check
    /// it, so filling the controls from storage is not written straight back.
    /// </summary>
    private bool _aCarregar;

    public ConfiguracoesViewModel(
        IRepositoryConfigs configs,
        IRepositoryGeral geral,
        IThermalPrinter impressora,
        ITicketPrinter bilhetes,
        IDispositivoService dispositivo,
        SincronizacaoApp sincronizacao,
        IDialogService dialogos,
        INavigationService navegacao,
        ISessaoOperador sessao,
        INotificacoes notificacoes,
        ILogWriter log,
        IUpdateService atualizacoes,
        ICartoesAtivacao ativacaoCartoes)
    {
        _configs = configs;
        _geral = geral;
        _impressora = impressora;
        _bilhetes = bilhetes;
        _dispositivo = dispositivo;
        _sincronizacao = sincronizacao;
        _dialogos = dialogos;
        _navegacao = navegacao;
        _sessao = sessao;
        _notificacoes = notificacoes;
        _log = log;
        _atualizacoes = atualizacoes;
        _ativacaoCartoes = ativacaoCartoes;

        // ToString(3) keeps major.minor.build, for example "2.5.1". It gives an empty string when
        // there is no entry assembly or it has no version.
        Versao = Assembly.GetEntryAssembly()?.GetName().Version?.ToString(3) ?? "";
    }

    /// <summary>Categoria usada nas entradas do registo.</summary>
    public const string Categoria = "Configurações";

    /// <summary>Largura do recibo suportadas.</summary>
    public IReadOnlyList<int> Larguras { get; } = [58, 80];

    [ObservableProperty] private IReadOnlyList<Empresa> _empresas = [];
    [ObservableProperty] private Empresa? _empresa;
    [ObservableProperty] private bool _usarSandbox;

    [ObservableProperty] private IReadOnlyList<string> _impressoras = [];
    [ObservableProperty] private string _impressoraNome = "";
    [ObservableProperty] private string _impressoraEndereco = "";
    /// <summary>
    /// Default width; CarregarAsync uses the same 80 when the stored config has no width.
    /// </summary>
    [ObservableProperty] private int _largura = 80;
    [ObservableProperty] private string _estadoImpressora = "";
    [ObservableProperty] private bool _impressoraPronta;

    [ObservableProperty] private EstadoDispositivo _estadoDispositivo = EstadoDispositivo.NaoAtivado;
    [ObservableProperty] private string _dispositivoNumero = "";
    [ObservableProperty] private string _dispositivoEstacao = "";

    [ObservableProperty] private bool _cartoesMarcado;
    [ObservableProperty] private bool _cartoesAtivado;
    [ObservableProperty] private string _cartoesDispositivo = "";
    [ObservableProperty] private bool _cartoesTokenAntigo;
    [ObservableProperty] private string _avisoCartoes = "";
    /// <summary>
    /// Each change of the code re-evaluates PodeAtivarCartoes, so the activate command is enabled
    /// only while the text normalizes to a valid code.
    /// </summary>
    [ObservableProperty, NotifyCanExecuteChangedFor(nameof(AtivarCartoesCommand))]
    private string _codigoCartoes = "";
    [ObservableProperty] private string _erroCartoes = "";
    /// <summary>
    /// Set only for the duration of DefinirMarcado. OnCartoesMarcadoChanged returns early while it
    /// is true, so aligning the toggle from code never revokes.
    /// </summary>
    private bool _aReverterCartoes;
    [ObservableProperty] private string _estadoCartoes = "";
    [ObservableProperty] private bool _cartoesOk;

    [ObservableProperty] private string _passoSync = "";
    [ObservableProperty] private double _progressoSync;

    /// <summary>Versão da aplicação instalada.</summary>
    public string Versao { get; }

    /// <summary>
    /// Set to true only after both the privilege check and the PIN check succeed. CarregarAsync
    /// does nothing while it is false.
    /// </summary>
    [ObservableProperty] private bool _desbloqueado;

    /// <summary>Confirma o PIN antes de abrir as configurações.</summary>
    /// <remarks>
    /// Quem não é administrador fica de fora <b>antes</b> do PIN.
    /// </remarks>
    public override async Task AoMostrarAsync()
    {
        // Reset on every showing, so an unlock from a previous visit never skips the PIN.
        Desbloqueado = false;
        Estado = ControllerState.Loading;

        var utilizador = _sessao.Atual;
        if (utilizador is null || !utilizador.PodeAdministrar)
        {
            await _log.LogAsync(Categoria, "Tentativa de acesso sem privilégio de administrador", true);
            _notificacoes.Erro(string.Format(Strings.AcessoSoAdmin, Strings.NavConfiguracoes));
            _navegacao.NavegarPara<InicioViewModel>();
            return;
        }

        // A null PIN means the dialog was dismissed. The user goes back to the start page, and
        // unlike a wrong PIN, nothing is logged.
        var pin = await _dialogos.PedirPinAsync(Strings.NavConfiguracoes, Strings.ConfigPinMensagem);
        if (pin is null)
        {
            _navegacao.NavegarPara<InicioViewModel>();
            return;
        }

        if (!PinConfiguracoes.Verificar(pin))
        {
            // Cada tentativa falhada fica registada.
            await _log.LogAsync(Categoria, "Tentativa de acesso com PIN inválido", true);
            _notificacoes.Erro(Strings.ConfigPinInvalido);
            _navegacao.NavegarPara<InicioViewModel>();
            return;
        }

        Desbloqueado = true;
        await _log.LogAsync(Categoria, "Configurações abertas");
        await CarregarAsync();
    }

    public override async Task CarregarAsync()
    {
        // Loading is refused until AoMostrarAsync has unlocked the page, even when the page is
        // reloaded from elsewhere.
        if (!Desbloqueado) return;
        // While this is true, the assignments to Empresa and UsarSandbox below still raise their
        // change handlers, but those handlers return without saving or switching servers.
        _aCarregar = true;
        try
        {
            var config = await _configs.LerAsync();
            Empresas = await _geral.EmpresasAsync();
            // Picks the company whose Id matches the stored one. Otherwise it takes the first in
            // the list, and null only when the list is empty.
            Empresa = Empresas.FirstOrDefault(e => e.Id == config?.EmpresaId) ?? Empresas.FirstOrDefault();
            // The flag is stored as an integer, and only the value 1 selects the sandbox.
            UsarSandbox = config?.ApiSandbox == 1;

            Impressoras = _impressora.Instaladas();
            ImpressoraNome = config?.PrintNome ?? "";
            ImpressoraEndereco = config?.PrintEndereco ?? "";
            Largura = config?.PrintLargura ?? 80;

            await MostrarCartoesAsync();
            // Clears card messages and the typed code left over from an earlier visit.
            EstadoCartoes = "";
            AvisoCartoes = "";
            ErroCartoes = "";
            CodigoCartoes = "";

            var sessao = await _dispositivo.SessaoGuardadaAsync();
            DispositivoNumero = sessao?.Numero ?? "";
            DispositivoEstacao = sessao?.EstacaoNome ?? "";

            // Finish is set only when every read above succeeded. Any exception instead shows its
            // message in the Error state.
            Estado = ControllerState.Finish;
        }
        catch (System.Exception ex)
        {
            MensagemErro = ex.Message;
            Estado = ControllerState.Error;
        }
        finally
        {
            _aCarregar = false;
        }

        // These slower status checks run after the finally block, so _aCarregar is already false
        // and Estado is already set. They also run when loading failed.
        await VerificarImpressoraAsync();
        EstadoDispositivo = await _dispositivo.VerificarAsync();
        await VerificarCartoesAsync();
    }

    /// <summary>Guarda a alteração da configuração já lida, ignorando a reposição nos controlos.</summary>
    private async Task AlterarConfigAsync(System.Func<Sfb.Domain.Models.Config, Sfb.Domain.Models.Config> alterar)
    {
        // Assignments made while loading are not saved.
        if (_aCarregar) return;
        var config = await _configs.LerAsync();
        // With no stored config there is nothing to copy, so the change is dropped silently.
        if (config is null) return;
        // The config is read fresh, and the lambda's with-expression changes only its own fields,
        // so other stored settings keep their saved values.
        await _configs.GuardarAsync(alterar(config));
    }

    [RelayCommand]
    private async Task GuardarImpressoraAsync()
    {
        // The stored name and address are trimmed. The log line below uses the untrimmed property
        // values.
        await AlterarConfigAsync(c => c with
        {
            PrintNome = ImpressoraNome.Trim(),
            PrintEndereco = ImpressoraEndereco.Trim(),
            PrintLargura = Largura,
        });
        await _log.LogAsync(Categoria, $"Impressora: {ImpressoraNome} {ImpressoraEndereco} ({Largura} mm)");
        _notificacoes.Sucesso(Strings.ConfigImpressoraGuardada);
        // Refreshes the ready flag and status text against the settings just saved.
        await VerificarImpressoraAsync();
    }

    [RelayCommand]
    private async Task VerificarImpressoraAsync()
    {
        var estado = await _impressora.EstadoAsync();
        ImpressoraPronta = estado.Pronta;
        EstadoImpressora = estado.Mensagem;
    }

    [RelayCommand]
    private async Task ImprimirTesteAsync()
    {
        Ocupado = true;
        try
        {
            // Saves what is on screen first, so the test prints with those settings. This also
            // logs and shows the "printer saved" notification.
            await GuardarImpressoraAsync();
            await _bilhetes.ImprimirTesteAsync();
            _notificacoes.Sucesso(Strings.ConfigTesteEnviado);
        }
        catch (System.Exception ex)
        {
            await _log.LogAsync("Impressão", "Falha na impressão de teste: " + ex.Message, true);
            _notificacoes.Erro(Strings.ConfigTesteFalhou, ex.Message);
        }
        finally
        {
            Ocupado = false;
        }
    }

    [RelayCommand]
    private async Task VerificarDispositivoAsync()
    {
        EstadoDispositivo = await _dispositivo.VerificarAsync();
    }

    [RelayCommand]
    private async Task ReativarAsync()
    {
        if (!await _dialogos.ConfirmarAsync(
                Strings.ConfigReativarTitulo,
                Strings.ConfigReativarMensagem,
                Strings.ConfigReativar,
                destrutivo: false))
            return;

        await _log.LogAsync("Ativação", "Reativação do dispositivo iniciada");
        // Ends the operator session before the installation flow opens in reactivation mode.
        _sessao.Sair();
        await _navegacao.MostrarInstalacaoAsync(reativar: true);
    }

    [RelayCommand]
    private async Task RevogarAsync()
    {
        if (!await _dialogos.ConfirmarAsync(
                Strings.ConfigRevogarTitulo,
                Strings.ConfigRevogarMensagem,
                Strings.ConfigRevogar,
                destrutivo: true))
            return;

        Ocupado = true;
        try
        {
            // Only ApiV1Exception is caught here, and the code then continues to the local
            // sign-out below.
            await _dispositivo.SairAsync();
        }
        catch (ApiV1Exception ex)
        {
            // Mesmo sem confirmação do servidor limpamos a sessão local.
            await _log.LogAsync("Ativação", "Revogação sem resposta do servidor: " + ex.MensagemCompleta, true);
        }
        finally
        {
            Ocupado = false;
        }

        _sessao.Sair();
        await _navegacao.MostrarInstalacaoAsync(reativar: false);
    }

    [RelayCommand]
    private async Task SincronizarAsync()
    {
        Ocupado = true;
        try
        {
            // Progress<T> captures the synchronization context when it is created, so the
            // callbacks update the bound properties on that context.
            var progresso = new Progress<ProgressoSync>(p =>
            {
                PassoSync = p.Passo;
                // Example: 3 of 12 steps gives 25. A Total of 0 gives 0 rather than dividing by
                // zero.
                ProgressoSync = p.Total == 0 ? 0 : 100d * p.Feitos / p.Total;
            });
            var resultado = await _sincronizacao.SincronizarAsync(progresso);
            // The device state comes from the sync result whether or not the sync succeeded.
            EstadoDispositivo = resultado.Estado;
            if (resultado.Ok)
                _notificacoes.Sucesso(Strings.ConfigSyncConcluida);
            else
                _notificacoes.Erro(Strings.ConfigSyncFalhou, string.Join(", ", resultado.Falhas));
        }
        finally
        {
            // Clears the step text and progress bar whether the sync finished, failed or threw.
            Ocupado = false;
            PassoSync = "";
            ProgressoSync = 0;
        }
    }

    /// <summary>Pede aos servidores de atualização se há versão mais recente.</summary>
    [RelayCommand]
    private async Task ProcurarAtualizacoesAsync()
    {
        // Sem a aplicação instalada (modo de desenvolvimento) não há o que pedir.
        if (!_atualizacoes.Instalada)
        {
            _notificacoes.Aviso(Strings.ConfigAtualizacaoNaoInstalada);
            return;
        }

        Ocupado = true;
        try
        {
            // NovaVersao is read only when an update was reported as available.
            var disponivel = await _atualizacoes.VerificarAsync();
            if (disponivel)
                _notificacoes.Sucesso(string.Format(Strings.AtualizacaoDisponivel, _atualizacoes.NovaVersao));
            else
                _notificacoes.Sucesso(Strings.ConfigSemAtualizacoes);
        }
        catch (System.Exception ex)
        {
            await _log.LogAsync("Atualização", "Falha ao procurar atualizações: " + ex.Message, true);
            _notificacoes.Erro(Strings.ConfigAtualizacaoFalhou, ex.Message);
        }
        finally
        {
            Ocupado = false;
        }
    }

    // ---------------------------------------------------------------------
    // Cartões
    // ---------------------------------------------------------------------

    /// <summary>Mostra o estado da ativação e o aviso que a acompanha.</summary>
    private async Task MostrarCartoesAsync()
    {
        CartoesAtivado = await _ativacaoCartoes.AtivadoAsync();
        // The device details are requested only when an activation is stored; otherwise disp stays
        // null.
        var disp = CartoesAtivado ? await _ativacaoCartoes.DispositivoAsync() : null;
        // Token de uma ativação anterior não traz os dados do dispositivo: o vínculo está, mas
        // não se sabe a que posto pertence, e por isso fica visível e pede uma nova ativação.
        CartoesTokenAntigo = CartoesAtivado && disp is null;
        // Blank when no device details are known.
        CartoesDispositivo = disp is null ? "" : Descrever(disp);
        // Aligns the toggle with the stored activation without starting a revocation.
        DefinirMarcado(CartoesAtivado);
    }

    /// <summary>Alinha o interruptor sem disparar a revogação.</summary>
    private void DefinirMarcado(bool valor)
    {
        _aReverterCartoes = true;
        CartoesMarcado = valor;
        _aReverterCartoes = false;
    }

    /// <summary>
    /// Example: Nome "Posto 1" with EstacaoNome "" gives "Posto 1", and with "Centro" gives "Posto
    /// 1 · Centro".
    /// </summary>
    private static string Descrever(CartaoDispositivo d) =>
        d.EstacaoNome.Length == 0 ? d.Nome : d.Nome + " · " + d.EstacaoNome;

    /// <summary>Lê o que o servidor conhece sobre o dispositivo e acusa o que ele tem gravado.</summary>
    private async Task VerificarCartoesAsync()
    {
        // Sem ativação não há o que verificar.
        if (!CartoesAtivado) return;
        try
        {
            var disp = await _ativacaoCartoes.VerificarAsync();
            // A server answer clears the old-token flag and any warning, and replaces the device
            // text with what the server returned.
            MostrarVerificado(disp);
        }
        catch (CartaoApiException ex)
        {
            // A ativação já está gravada; a verificação é um extra. Fica o estado guardado e o
            // motivo à vista.
            AplicarFalhaCartoes(ex);
        }
    }

    /// <summary>Mostra o que o servidor confirmou do dispositivo.</summary>
    private void MostrarVerificado(CartaoDispositivo disp)
    {
        CartoesDispositivo = Descrever(disp);
        CartoesTokenAntigo = false;
        AvisoCartoes = "";
    }

    /// <summary>Põe à vista o que uma falha dos cartões pede que se faça.</summary>
    private void AplicarFalhaCartoes(CartaoApiException ex)
    {
        // Only the Reativar and Bloqueado failures change the warning. Any other kind leaves the
        // current warning as it is.
        AvisoCartoes = ex.Falha switch
        {
            FalhaCartao.Reativar => Strings.ConfigCartoesReativar,
            FalhaCartao.Bloqueado => Strings.ConfigCartoesBloqueado,
            _ => AvisoCartoes,
        };
    }

    /// <summary>
    /// A null from Normalizar means the typed code is not valid. This drives the CanExecute of
    /// AtivarCartoesCommand.
    /// </summary>
    private bool PodeAtivarCartoes() =>
        CodigoAtivacaoCartao.Normalizar(CodigoCartoes) is not null;

    [RelayCommand(CanExecute = nameof(PodeAtivarCartoes))]
    private async Task AtivarCartoesAsync()
    {
        Ocupado = true;
        ErroCartoes = "";
        try
        {
            // The raw typed code is passed on. On success the fields are cleared and
            // MostrarCartoesAsync re-reads the stored activation, which also sets the toggle
            // without revoking.
            var disp = await _ativacaoCartoes.AtivarAsync(CodigoCartoes);
            CodigoCartoes = "";
            AvisoCartoes = "";
            EstadoCartoes = "";
            await MostrarCartoesAsync();
            await _log.LogAsync("Passe Electronico", $"Pagamento com cartões ativado (dispositivo {disp.Nome}, estação {disp.EstacaoNome})");
            _notificacoes.Sucesso(Strings.ConfigCartoesAtivado);
        }
        catch (CartaoApiException ex)
        {
            // The error stays next to the code field, and the typed code is kept so it can be
            // corrected.
            ErroCartoes = ex.Message;
            await _log.LogAsync("Passe Electronico", "Falha na ativação dos cartões: " + ex.Message, true);
        }
        finally
        {
            Ocupado = false;
        }
    }

    [RelayCommand]
    private async Task RevogarCartoesAsync()
    {
        if (!await _dialogos.ConfirmarAsync(
                Strings.ConfigCartoesRevogarTitulo,
                Strings.ConfigCartoesRevogarMensagem,
                Strings.ConfigRevogar,
                destrutivo: true))
            return;

        Ocupado = true;
        try
        {
            await _ativacaoCartoes.RevogarAsync();
            await _log.LogAsync("Passe Electronico", "Acesso aos cartões revogado");
            _notificacoes.Sucesso(Strings.ConfigCartoesRevogado);
        }
        catch (CartaoApiException ex)
        {
            // O aviso diz ao posto que o servidor não confirmou a revogação.
            await _log.LogAsync("Passe Electronico", "Revogação dos cartões sem confirmação do servidor: " + ex.Message, true);
            // On failure the "revoked" notification is still shown, as a warning with the server's
            // message attached.
            _notificacoes.Aviso(Strings.ConfigCartoesRevogado, ex.Message);
        }
        finally
        {
            Ocupado = false;
            AvisoCartoes = "";
            EstadoCartoes = "";
            // Runs on success and on failure. It re-reads whether an activation is still stored,
            // and OnCartoesMarcadoChanged depends on the resulting CartoesAtivado value.
            await MostrarCartoesAsync();
        }
    }

    [RelayCommand]
    private async Task TestarCartoesAsync()
    {
        Ocupado = true;
        try
        {
            var disp = await _ativacaoCartoes.VerificarAsync();
            MostrarVerificado(disp);
            // CartoesOk and EstadoCartoes hold the outcome of the last explicit test.
            // CarregarAsync clears EstadoCartoes but does not reset CartoesOk.
            CartoesOk = true;
            EstadoCartoes = string.Format(Strings.ConfigCartoesOk, Descrever(disp));
        }
        catch (CartaoApiException ex)
        {
            AplicarFalhaCartoes(ex);
            CartoesOk = false;
            EstadoCartoes = ex.Message;
            await _log.LogAsync("Passe Electronico", "Teste da API de cartões falhou: " + ex.Message, true);
        }
        finally
        {
            Ocupado = false;
        }
    }

    [RelayCommand]
    private void AbrirAuditoria() => _navegacao.NavegarPara<AuditoriaViewModel>();

    /// <summary>
    /// Toolkit-generated change hook. A null selection or a change made while loading is not saved.
    /// </summary>
    async partial void OnEmpresaChanged(Empresa? value)
    {
        if (value is null || _aCarregar) return;
        await AlterarConfigAsync(c => c with { EmpresaId = value.Id });
        await _log.LogAsync(Categoria, "Empresa: " + value.Nome);
    }

    async partial void OnUsarSandboxChanged(bool value)
    {
        if (_aCarregar) return;
        // Saved as 1 or 0, matching the way CarregarAsync reads it. The device service then
        // switches servers, and the device state is checked again against the newly chosen server.
        await AlterarConfigAsync(c => c with { ApiSandbox = value ? 1 : 0 });
        _dispositivo.UsarSandbox(value);
        await _log.LogAsync(Categoria, value ? "Servidor de testes (sandbox) ativado" : "Servidor de produção ativado");
        _notificacoes.Aviso(Strings.ConfigServidorAlterado, Strings.ConfigServidorAlteradoMensagem);
        EstadoDispositivo = await _dispositivo.VerificarAsync();
    }

    // Desligar o interruptor revoga o acesso aos cartões; se a revogação não se concretizar,
    // o interruptor volta a ficar ligado.
    async partial void OnCartoesMarcadoChanged(bool value)
    {
        // Continues only when the user switches the toggle off while an activation is stored.
        // Turning it on, or changes made from code, do nothing here.
        if (_aReverterCartoes || value || !CartoesAtivado) return;
        await RevogarCartoesAsync();
        // If the activation is still stored afterwards, for example because the confirmation
        // dialog was cancelled and nothing was re-read, the toggle is turned back on without a
        // second revocation.
        if (CartoesAtivado) DefinirMarcado(true);
    }
}
