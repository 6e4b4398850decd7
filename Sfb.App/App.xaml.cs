using System.Globalization;
using System.IO;
using System.Windows;
using Microsoft.Extensions.DependencyInjection;
using Microsoft.Extensions.Hosting;
using Serilog;
using Sfb.App.Services;
using Sfb.Domain.Abstractions;
using Sfb.Infrastructure;
using Sfb.Infrastructure.Data;

namespace Sfb.App;

public partial class App : Application
{
    /// <summary>
    /// Diretório de dados da aplicação (base de dados, configurações, logs).
    /// Por omissão é uma pasta em %LocalAppData%; a variável de ambiente SFB_DATA_DIR,
    /// quando definida, substitui-a.
    /// </summary>
    public static string DataDirectory { get; } =
        Environment.GetEnvironmentVariable("SFB_DATA_DIR") is { Length: > 0 } caminho
            ? caminho
            : Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                           "SFB");

    /// <summary>
    /// Built on first startup, stopped and disposed in OnExit; null if startup failed before Build.
    /// </summary>
    private IHost? _host;

    public App()
    {
        // Toda a formatação da aplicação fica fixada em pt-PT.
        var pt = CultureInfo.GetCultureInfo("pt-PT");
        // The default-thread settings cover threads created later; the two Current settings below
        // cover this thread, which already exists.
        CultureInfo.DefaultThreadCurrentCulture = pt;
        CultureInfo.DefaultThreadCurrentUICulture = pt;
        CultureInfo.CurrentCulture = pt;
        CultureInfo.CurrentUICulture = pt;
        // WPF formats bindings by the element's Language, not CurrentCulture. This must run before
        // any FrameworkElement is created, so it stays in the constructor.
        FrameworkElement.LanguageProperty.OverrideMetadata(
            typeof(FrameworkElement),
            new FrameworkPropertyMetadata(System.Windows.Markup.XmlLanguage.GetLanguage("pt-PT")));
    }

    protected override async void OnStartup(StartupEventArgs e)
    {
        base.OnStartup(e);

        // The logger is configured before the host so that UseSerilog picks it up and startup
        // failures are already logged. The date is inserted after the hyphen, one file per day, at
        // most 1024*1024*1024 bytes (1 GiB) each, keeping the latest 30.
        Log.Logger = new LoggerConfiguration()
            .MinimumLevel.Information()
            .WriteTo.File(Path.Combine(DataDirectory, "logs", "sfb-.log"),
                rollingInterval: RollingInterval.Day,
                fileSizeLimitBytes: 1024 * 1024 * 1024,
                retainedFileCountLimit: 30,
                outputTemplate: "{Timestamp:yyyy-MM-dd HH:mm:ss.fff zzz} [{Level:u3}] {Message:lj}{NewLine}{Exception}")
            .CreateLogger();

        // Registered only once logging exists, so the handlers can write.
        RegisterGlobalExceptionHandlers();

        _host = Host.CreateDefaultBuilder(e.Args)
            .UseSerilog()
            .ConfigureServices(services =>
            {
                // ToString(3) gives major.minor.build, for example 1.4.2; null when the assembly
                // has no version.
                services.AddInfrastructure(DataDirectory, typeof(App).Assembly.GetName().Version?.ToString(3));
                services.AddApp();
            })
            .Build();

        _host.Start();

        Log.Information("SFB started, data directory {DataDirectory}", DataDirectory);

        Domain.Models.Config? config;
        try
        {
            var db = _host.Services.GetRequiredService<SqliteDb>();
            await db.MigrarAsync();

            // Written to the audit log only in the run that encrypted the database.
            if (db.CifradaNestaExecucao)
                await _host.Services.GetRequiredService<ILogWriter>()
                    .LogAsync("Auditoria", "Base de dados local cifrada (convertida da versão anterior em claro)");

            config = await _host.Services.GetRequiredService<IRepositoryConfigs>().LerAsync();
            // Alinha já ao arranque o ambiente da API (sandbox ou produção) com a configuração,
            // antes de qualquer chamada.
            _host.Services.GetRequiredService<IDispositivoService>().UsarSandbox(config?.ApiSandbox == 1);
        }
        catch (Exception ex)
        {
            // Any failure here ends the app with exit code 1. The return is needed because
            // Shutdown does not stop this method.
            Log.Fatal(ex, "Could not open the local database");
            var aviso = ex is BaseDadosIlegivelException ? Strings.ErroBaseDadosChave : Strings.ErroBaseDados;
            MessageBox.Show(aviso, Strings.AppTitle, MessageBoxButton.OK, MessageBoxImage.Error);
            Shutdown(1);
            return;
        }

        var janela = _host.Services.GetRequiredService<MainWindow>();
        // No StartupUri is set, so the main window is assigned explicitly.
        MainWindow = janela;

        // Aplica o tema já na janela nova, antes de a mostrar. Se a configuração ainda não
        // existe (primeiro arranque), fica no tema claro.
        _host.Services.GetRequiredService<IThemeService>().Aplicar(config?.Tema ?? Domain.Models.Tema.Claro);

        janela.Show();

        await _host.Services.GetRequiredService<ViewModels.MainWindowViewModel>().AtualizarDispositivoAsync();

        // Destino pelo estado do terminal: ativado vai ao login; caso contrário, à instalação.
        var navegacao = _host.Services.GetRequiredService<Sfb.App.Navigation.INavigationService>();
        var dispositivo = _host.Services.GetRequiredService<IDispositivoService>();
        if (await dispositivo.IsAtivadoAsync())
            await navegacao.MostrarLoginAsync();
        else
            await navegacao.MostrarInstalacaoAsync(reativar: false);

        // Not awaited: it runs for the life of the app. Each check catches its own errors.
        _ = VerificarAtualizacoesAsync(_host.Services.GetRequiredService<IUpdateService>());
    }

    /// <summary>
    /// Verifica se há versão nova. A primeira verificação corre já no arranque; depois repete-se
    /// a cada 4 horas. Não corre fora de uma instalação (ver UpdateService.Instalada). Uma falha
    /// fica só no log.
    /// </summary>
    private static async Task VerificarAtualizacoesAsync(IUpdateService atualizacoes)
    {
        if (!atualizacoes.Instalada) return;

        using var relogio = new PeriodicTimer(TimeSpan.FromHours(4));
        // The do-while runs the first check at once; the timer's first tick only comes four hours
        // later.
        do
        {
            try { await atualizacoes.VerificarAsync(); }
            catch (Exception ex) { Log.Warning(ex, "Update check failed"); }
        } while (await relogio.WaitForNextTickAsync());
    }

    protected override void OnExit(ExitEventArgs e)
    {
        Log.Information("SFB exiting");
        // Blocks for at most 5 seconds. Logs are flushed last, so messages from host shutdown are
        // still written.
        _host?.StopAsync(TimeSpan.FromSeconds(5)).GetAwaiter().GetResult();
        _host?.Dispose();
        Log.CloseAndFlush();
        base.OnExit(e);
    }

    private void RegisterGlobalExceptionHandlers()
    {
        DispatcherUnhandledException += OnDispatcherUnhandledException;
        // Cannot keep the process alive; it only records the cause.
        AppDomain.CurrentDomain.UnhandledException += (_, args) =>
            Log.Fatal(args.ExceptionObject as Exception, "Unhandled exception");
        System.Threading.Tasks.TaskScheduler.UnobservedTaskException += (_, args) =>
        {
            Log.Error(args.Exception, "Unobserved task exception");
            // Marks the exception observed, so it is only logged and not escalated.
            args.SetObserved();
        };
    }

    private void OnDispatcherUnhandledException(object sender, System.Windows.Threading.DispatcherUnhandledExceptionEventArgs e)
    {
        Log.Error(e.Exception, "Unhandled UI exception");
        MessageBox.Show(Strings.ErroInesperado, Strings.AppTitle, MessageBoxButton.OK, MessageBoxImage.Error);
        // Keeps the app running after a UI exception.
        e.Handled = true;
    }
}
