using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;
using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using Sfb.App.Navigation;
using Sfb.App.Services;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Auth;
using Sfb.Domain.Errors;
using Sfb.Domain.Models;
using Sfb.Infrastructure.Api;

namespace Sfb.App.ViewModels;

/// <summary>
/// Instalação por Wizard, de 4 passos: Empresa, Servidor, Código e Sincronização.
/// </summary>
public sealed partial class InstallViewModel(IRepositoryConfigs configs, IRepositoryGeral geral,
    IDispositivoService dispositivo, SincronizacaoApp sincronizacao, INavigationService navegacao) : ObservableObject, IAoMostrar
{
    /// <summary>Digitos do código de ativação.</summary>
    public const int DigitosCodigo = 5;

    /// <summary>
    /// The order must match the first four values of PassoInstalacao, because Indicador pairs each
    /// name with a step by its index in this array.
    /// </summary>
    private static readonly string[] NomesPassos =
    [
        Strings.InstallPassoEmpresa,
        Strings.InstallPassoServidor,
        Strings.InstallPassoCodigo,
        Strings.InstallPassoSync
    ];

    [ObservableProperty]
    [NotifyPropertyChangedFor(nameof(PassoIndice), nameof(PodeVoltar))]
    private PassoInstalacao _passo;

    [ObservableProperty]
    private EmpresaItem? _empresaSelecionada;

    [ObservableProperty]
    private string _pin = "";

    [ObservableProperty]
    private string _erroPin = "";

    [ObservableProperty]
    private bool _usarSandbox;

    [ObservableProperty]
    [NotifyCanExecuteChangedFor(nameof(AtivarCommand))]
    private string _codigo = "";

    [ObservableProperty]
    private string _erroCodigo = "";

    [ObservableProperty]
    private double _progresso;

    [ObservableProperty]
    private string _passoSync = "";

    [ObservableProperty]
    private string _falhasSync = "";

    [ObservableProperty]
    [NotifyCanExecuteChangedFor(nameof(AtivarCommand))]
    private bool _ocupado;

    [ObservableProperty]
    private string _dispositivoAtivado = "";

    /// <summary>
    /// Reativação de um dispositivo revogado: o wizard começa no passo do Código, com os
    /// dados já guardados, e não volta aos passos anteriores.
    /// </summary>
    public bool Reativar { get; set; }

    public ObservableCollection<EmpresaItem> Empresas { get; } = [];

    /// <summary>Índice do passo atual, para o indicador do topo.</summary>
    public int PassoIndice => (int)Passo;

    /// <summary>Etapas do wizard para o <c>StepIndicator</c> do topo: concluídas, em curso e por fazer.</summary>
    public IReadOnlyList<PassoIndicador> Indicador => [.. NomesPassos
        .Select((nome, i) => new PassoIndicador(i + 1, nome, i < PassoIndice, i == PassoIndice))];

    /// <summary>
    /// Voltar fica disponível em Servidor e Código; com Reativar, desactiva-se sempre.
    /// </summary>
    public bool PodeVoltar => !Reativar && Passo is PassoInstalacao.Servidor or PassoInstalacao.Codigo;

    /// <summary>
    /// Indicador is computed and not an observable field, so its change has to be raised by hand
    /// whenever Passo changes.
    /// </summary>
    partial void OnPassoChanged(PassoInstalacao value) => OnPropertyChanged(nameof(Indicador));

    /// <summary>
    /// Lê as configurações e as empresas disponíveis e repõe o wizard no passo inicial.
    /// </summary>
    public async Task AoMostrarAsync()
    {
        var config = await configs.LerAsync();

        Empresas.Clear();
        foreach (var empresa in await geral.EmpresasAsync())
        {
            // The logo file name uses the company abbreviation in invariant lower case.
            Empresas.Add(new EmpresaItem(empresa, $"pack://application:,,,/Sfb;component/Resources/Logos/logo{empresa.Abrev.ToLowerInvariant()}.png"));
        }

        // Prefers the saved company and falls back to the first one. The result is null when there
        // are no companies.
        EmpresaSelecionada = Empresas.FirstOrDefault(e => config?.EmpresaId is not null && e.Empresa.Id == config.EmpresaId)
            ?? Empresas.FirstOrDefault();

        UsarSandbox = config?.ApiSandbox == 1;
        Pin = "";
        ErroPin = "";
        Codigo = "";
        ErroCodigo = "";
        FalhasSync = "";
        Progresso = 0;

        // Reativar skips Empresa and Servidor and keeps the choices already saved.
        Passo = Reativar ? PassoInstalacao.Codigo : PassoInstalacao.Empresa;
    }

    [RelayCommand]
    private async Task SeguinteAsync()
    {
        switch (Passo)
        {
            case PassoInstalacao.Empresa:
                // With no company selected, the wizard stays on this step without showing a
                // message.
                if (EmpresaSelecionada is null) return;
                if (!PinConfiguracoes.Verificar(Pin))
                {
                    ErroPin = Strings.ConfigPinInvalido;
                    return;
                }
                ErroPin = "";
                // Wizard puro: as imagens das empresas vem com a instalação, nada a descarregar.
                Passo = PassoInstalacao.Servidor;
                break;

            case PassoInstalacao.Servidor:
                // The choices are saved before the Código step so that activation goes to the
                // chosen server.
                await GuardarEscolhasAsync();
                Passo = PassoInstalacao.Codigo;
                break;
        }
    }

    [RelayCommand]
    private void Anterior()
    {
        if (Passo == PassoInstalacao.Servidor) Passo = PassoInstalacao.Empresa;
        else if (Passo == PassoInstalacao.Codigo && !Reativar) Passo = PassoInstalacao.Servidor;
    }

    /// <summary>
    /// Only the length is checked here, so the button stays enabled for non-digit input.
    /// AtivarAsync rejects that input with a message instead.
    /// </summary>
    private bool PodeAtivar() => !Ocupado && CodigoNormalizado(Codigo).Length == DigitosCodigo;

    /// <summary>Código sem hífenes nem espaços: os 5 dígitos que representa, qualquer que seja a separação escrita.</summary>
    public static string CodigoNormalizado(string codigo) => new(codigo.Where(c => c != '-' && !char.IsWhiteSpace(c)).ToArray());

    [RelayCommand(CanExecute = nameof(PodeAtivar))]
    private async Task AtivarAsync()
    {
        if (!CodigoNormalizado(Codigo).All(char.IsAsciiDigit))
        {
            ErroCodigo = Strings.InstallCodigoInvalido;
            return;
        }

        Ocupado = true;
        ErroCodigo = "";
        try
        {
            var sessao = await dispositivo.AtivarAsync(Codigo.Trim());
            DispositivoAtivado = string.Format(Strings.InstallAtivadoFormato, sessao.Numero, sessao.EstacaoNome);
        }
        catch (ApiV1Exception ex)
        {
            ErroCodigo = DispositivoService.MensagemAtivacao(ex);
            // Clears the busy flag before returning so the user can correct the code and try
            // again.
            Ocupado = false;
            return;
        }

        Ocupado = false;
        // Ocupado is cleared first because SincronizarAsync sets it again and clears it in its own
        // finally block.
        await SincronizarAsync();
    }

    [RelayCommand]
    private async Task SincronizarAsync()
    {
        Passo = PassoInstalacao.Sincronizacao;
        Ocupado = true;
        FalhasSync = "";
        Progresso = 0;

        var progresso = new Progress<ProgressoSync>(p =>
        {
            PassoSync = p.Passo;
            // Guards against a zero Total. For example, 3 done of 12 gives 25. Progress<T> runs
            // this callback on the context it was created on, which is the UI thread here.
            Progresso = p.Total == 0 ? 0 : 100.0 * p.Feitos / p.Total;
        });

        try
        {
            var resultado = await sincronizacao.SincronizarAsync(progresso);
            // On failure the wizard stays on the Sincronizacao step and shows the failed parts, so
            // SincronizarCommand can be run again.
            if (resultado.Ok)
            {
                Progresso = 100;
                Passo = PassoInstalacao.Concluido;
            }
            else
            {
                FalhasSync = string.Format(Strings.InstallFalhasFormato, string.Join(", ", resultado.Falhas));
            }
        }
        finally
        {
            Ocupado = false;
        }
    }

    /// <summary>
    /// Concluir segue SEMPRE para o Login: a instalação nunca entra autenticada
    /// utilizador nenhum, nem na 1.ª vez, nem a reativar um dispositivo revogado.
    /// </summary>
    [RelayCommand]
    private Task ConcluirAsync() => navegacao.MostrarLoginAsync();

    private async Task GuardarEscolhasAsync()
    {
        var atual = await configs.LerAsync();
        // With no saved configuration, nothing is stored and the sandbox choice is not passed on
        // to the device service.
        if (atual is null || EmpresaSelecionada is null) return;

        var nova = atual with
        {
            EmpresaId = EmpresaSelecionada.Empresa.Id,
            ApiSandbox = UsarSandbox ? (short)1 : (short)0
        };
        await configs.GuardarAsync(nova);
        dispositivo.UsarSandbox(UsarSandbox);
    }
}
