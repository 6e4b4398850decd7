using Microsoft.Extensions.DependencyInjection;
using Sfb.App.Navigation;
using Sfb.App.Services;
using Sfb.App.ViewModels;
using Sfb.App.Views;
using Sfb.Domain.Abstractions;
using Wpf.Ui;
using Wpf.Ui.Abstractions;

namespace Sfb.App;

public static class AppServices
{
    public static IServiceCollection AddApp(this IServiceCollection services)
    {
        // Serviços de interface (Wpf.Ui e da aplicação).
        services.AddSingleton<IContentDialogService, ContentDialogService>();
        services.AddSingleton<ISnackbarService, SnackbarService>();
        services.AddSingleton<INavigationViewPageProvider, PageProvider>();
        services.AddSingleton<Services.IThemeService, Services.ThemeService>();
        services.AddSingleton<IDialogService, DialogService>();
        services.AddSingleton<INotificacoes, Notificacoes>();
        services.AddSingleton<IAbrirFicheiro, AbrirFicheiro>();
        services.AddSingleton<ISelecionarFicheiro, SelecionarFicheiro>();

        // Uma só sessão de operador, exposta também pelas suas interfaces.
        services.AddSingleton<SessaoOperador>();
        // Factory resolution returns the same SessaoOperador. Mapping the interface straight to
        // the class would create a second session.
        services.AddSingleton<ISessaoOperador>(sp => sp.GetRequiredService<SessaoOperador>());
        services.AddSingleton<IOperadorAtual>(sp => sp.GetRequiredService<SessaoOperador>());
        services.AddSingleton<SincronizacaoApp>();
        services.AddSingleton<FechoApp>();
        services.AddSingleton<ServicosCartao>();
        services.AddSingleton<ServicosVenda>();

        // Atualizador automático (Velopack).
        services.AddSingleton<IUpdateService, UpdateService>();

        // Pré-visualização de impressão: serviço e respetivo ViewModel.
        services.AddSingleton<PreVisualizacaoImpressaoViewModel>();
        services.AddSingleton<IPreVisualizacaoImpressao, PreVisualizacaoImpressao>();

        // Estado do shell e navegação entre páginas.
        services.AddSingleton<ShellState>();
        // MainWindow takes the concrete type to attach the NavigationView. Everything else uses
        // the interface, which resolves to this same instance.
        services.AddSingleton<Navigation.NavigationService>();
        services.AddSingleton<Navigation.INavigationService>(sp => sp.GetRequiredService<Navigation.NavigationService>());

        // Janela principal do shell e respetivo ViewModel.
        services.AddSingleton<MainWindowViewModel>();
        services.AddSingleton<MainWindow>();
        // Transient, so each resolve gives a new ViewModel with fresh state.
        services.AddTransient<InstallViewModel>();
        services.AddTransient<LoginViewModel>();

        var paginas = new Dictionary<Type, Type>();
        void mapear<TViewModel, TPage>() where TViewModel : class where TPage : class
        {
            services.AddSingleton<TViewModel>();
            services.AddSingleton<TPage>();
            // The indexer means a repeated ViewModel keeps the last page mapped, not an exception.
            paginas[typeof(TViewModel)] = typeof(TPage);
        }

        // Os ViewModels de página são singletons: cada página do menu é um separador só, que mantém
        // o seu estado enquanto o operador passa por outros separadores.
        mapear<InicioViewModel, InicioPage>();
        mapear<VendaRegularViewModel, VendaRegularPage>();
        mapear<VendaExpressoViewModel, VendaExpressoPage>();
        mapear<VendaBagagemViewModel, VendaBagagemPage>();
        mapear<RelatoriosViewModel, RelatoriosPage>();
        mapear<EnviosViewModel, EnviosPage>();
        mapear<CartoesViewModel, CartoesPage>();
        mapear<DepositosViewModel, DepositosPage>();
        mapear<NovoDepositoViewModel, NovoDepositoPage>();
        mapear<GestaoDadosViewModel, GestaoDadosPage>();
        mapear<ConfiguracoesViewModel, ConfiguracoesPage>();
        mapear<AuditoriaViewModel, AuditoriaPage>();

        // Built only after every mapear call, so the map holds all pages.
        services.AddSingleton(new MapaPaginas(paginas));

        return services;
    }
}
