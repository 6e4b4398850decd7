/*
 * Registers the infrastructure services in a Microsoft dependency-injection container, each as a
 * singleton, so every consumer of a provider shares one instance. The optional root path and app
 * version fall back to AppPaths.RaizPadrao and "0.1.0". Several services are built by factory
 * lambdas that resolve AppPaths, IClock, repositories and session stores from the provider when
 * first requested, so those dependencies must be registered by the time the provider is built. The
 * cards API base is read from the SFB_CARDS_URL environment variable and is kept only if it parses
 * as an absolute URI; otherwise it is null.
 */
using Microsoft.Extensions.DependencyInjection;

using Sfb.Domain.Abstractions;
using Sfb.Domain.Auth;
using Sfb.Domain.Cartoes;
using Sfb.Domain.Depositos;
using Sfb.Domain.Fecho;
using Sfb.Infrastructure.Api;
using Sfb.Infrastructure.Data;
using Sfb.Infrastructure.Pdf;
using Sfb.Infrastructure.Printing;
using Sfb.Infrastructure.Sync;

using System;
using System.Net.Http;

namespace Sfb.Infrastructure;

public static class DependencyInjection {

    /// <summary>Regista os serviços de infraestrutura.</summary>
    public static IServiceCollection AddInfrastructure(
        this IServiceCollection services,
        string? raiz = null,
        string? versaoApp = null) {
        // The AppPaths instance is created immediately, here at registration, not lazily by the
        // provider.
        services.AddSingleton(new AppPaths(raiz ?? AppPaths.RaizPadrao));
        services.AddSingleton<IClock, SystemClock>();
        services.AddSingleton<SqliteDb>();
        services.AddSingleton<IRepositoryConfigs, RepositoryConfigs>();
        services.AddSingleton<IRepositoryUsers, RepositoryUsers>();
        services.AddSingleton<RepositoryGeral>();
        // The interface forwards to the concrete registration, so asking for RepositoryGeral or
        // IRepositoryGeral yields the same instance rather than two separate ones.
        services.AddSingleton<IRepositoryGeral>(sp => sp.GetRequiredService<RepositoryGeral>());
        services.AddSingleton<IRepositoryLocalBilhetes, RepositoryLocalBilhetes>();
        services.AddSingleton<IRepositoryVendas, RepositoryVendas>();
        services.AddSingleton<IRepositoryLocalEnvios, RepositoryLocalEnvios>();
        services.AddSingleton<IRepositoryLocalDepositos, RepositoryLocalDepositos>();
        services.AddSingleton<IRepositoryMovimentosCartao, RepositoryMovimentosCartao>();
        services.AddSingleton<IFicheirosDeposito, FicheirosDeposito>();
        services.AddSingleton<ILogWriter, LogWriter>();
        services.AddSingleton<IExportarBaseDados, BaseDadosExport>();

        // API, sessão segura e dados mestre
        services.AddSingleton<IDeviceSessionStore>(sp => new DpapiDeviceSessionStore(sp.GetRequiredService<AppPaths>()));
        // The base URL is fixed to ApiV1Options.Producao; only the version can vary through the
        // parameter.
        services.AddSingleton(new ApiV1Options { BaseUrl = ApiV1Options.Producao, VersaoApp = versaoApp ?? "0.1.0" });
        // The client gets its own HttpClient built on the handler from ApiV1Client.CriarHandler,
        // and as a singleton it keeps that client for the provider's lifetime.
        services.AddSingleton(sp => new ApiV1Client(
            new HttpClient(ApiV1Client.CriarHandler()),
            sp.GetRequiredService<IDeviceSessionStore>(),
            sp.GetRequiredService<ApiV1Options>()));
        services.AddSingleton(sp => new DadosMestreSource(
            sp.GetRequiredService<ApiV1Client>(),
            sp.GetRequiredService<IDeviceSessionStore>(),
            sp.GetRequiredService<IClock>(),
            sp.GetRequiredService<AppPaths>()));
        services.AddSingleton<IRepositoryRemoteEnvios, RepositoryRemoteEnvios>();
        services.AddSingleton<IRepositoryRemoteDepositos, RepositoryRemoteDepositos>();
        services.AddSingleton<IDispositivoService, DispositivoService>();

        // API de cartões
        services.AddSingleton(new CartoesApiOptions {
            BaseFixa = Uri.TryCreate(Environment.GetEnvironmentVariable("SFB_CARDS_URL"), UriKind.Absolute, out var u) ? u : null,
            VersaoApp = versaoApp ?? "0.1.0"
        });
        services.AddSingleton<ICartoesSessaoStore>(sp => new DpapiCartoesSessaoStore(sp.GetRequiredService<AppPaths>()));
        // The cards client reuses the same handler factory as the main API but gets a separate
        // HttpClient.
        services.AddSingleton(sp => new CartoesApiClient(
            new HttpClient(ApiV1Client.CriarHandler()),
            sp.GetRequiredService<IRepositoryConfigs>(),
            sp.GetRequiredService<IRepositoryGeral>(),
            sp.GetRequiredService<ICartoesSessaoStore>(),
            sp.GetRequiredService<CartoesApiOptions>(),
            sp.GetRequiredService<ILogWriter>()));
        // Both cards interfaces forward to the one CartoesApiClient, so they share its session and
        // state.
        services.AddSingleton<ICartoesApi>(sp => sp.GetRequiredService<CartoesApiClient>());
        services.AddSingleton<ICartoesAtivacao>(sp => sp.GetRequiredService<CartoesApiClient>());

        services.AddSingleton<ISincronizacaoService, DadosMestreSync>();

        // impressão/PDF
        services.AddSingleton<Logos>();
        services.AddSingleton<ContextoImpressao>();
        services.AddSingleton<ImpressoraTermica>();
        // IThermalPrinter resolves to a sandbox wrapper around the real thermal printer. The
        // preview service uses GetService, so it is passed as null when it is not registered,
        // instead of throwing.
        services.AddSingleton<IThermalPrinter>(sp => new ImpressoraSandbox(
            sp.GetRequiredService<ImpressoraTermica>(),
            sp.GetRequiredService<IRepositoryConfigs>(),
            sp.GetService<IPreVisualizacaoImpressao>()));
        services.AddSingleton<ITicketPrinter, TicketPrinter>();
        services.AddSingleton<IReportPrinter, ReportPrinter>();
        services.AddSingleton<IPdfPreview, PdfPreview>();

        // regras de negócio
        services.AddSingleton<LoginService>();
        // The last two constructor arguments are passed explicitly as null.
        services.AddSingleton(sp => new FechoVendasService(
            sp.GetRequiredService<IRepositoryLocalEnvios>(),
            sp.GetRequiredService<IRepositoryRemoteEnvios>(),
            sp.GetRequiredService<IClock>(),
            null,
            null));
        // The last constructor argument is passed explicitly as null.
        services.AddSingleton(sp => new DepositosService(
            sp.GetRequiredService<IRepositoryRemoteDepositos>(),
            sp.GetRequiredService<IRepositoryLocalDepositos>(),
            sp.GetRequiredService<IFicheirosDeposito>(),
            null));
        // Returns the same collection so that calls can be chained.
        return services;
    }
}
