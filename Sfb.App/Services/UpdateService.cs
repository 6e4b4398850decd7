using Microsoft.Extensions.Logging;
using Sfb.Domain.Abstractions;
using Velopack;

namespace Sfb.App.Services;

/// <summary>
/// Atualiza a aplicação a partir do feed de atualizações (<see cref="FeedPadrao"/>, ou o da
/// variável de ambiente SFB_UPDATE_URL).
/// </summary>
public sealed class UpdateService : IUpdateService
{
    /// <summary>O feed por omissão; a variável SFB_UPDATE_URL sobrepõe-no.</summary>
    public const string FeedPadrao = "https://updates.example/setup/win/";

    private readonly UpdateManager? _gestor;
    private readonly ILogWriter _log;
    private readonly ILogger<UpdateService> _logger;

    /// <summary>uma verificação de cada vez, pedidos simultâneos esperam pela anterior</summary>
    private readonly SemaphoreSlim _umaDeCadaVez = new(1, 1);

    private UpdateInfo? _pronta;

    public UpdateService(ILogWriter log, ILogger<UpdateService> logger)
    {
        _log = log;
        _logger = logger;

        var url = Environment.GetEnvironmentVariable("SFB_UPDATE_URL");
        // An unset or empty variable falls back to FeedPadrao.
        var feed = string.IsNullOrEmpty(url) ? FeedPadrao : url;

        try
        {
            // When this throws InvalidOperationException, _gestor stays null: Instalada is false,
            // VerificarAsync returns false and AplicarEReiniciarAsync does nothing. Other
            // exceptions propagate.
            _gestor = new UpdateManager(feed);
        }
        catch (InvalidOperationException ex)
        {
            // Velopack por inicializar (dev/portátil): sem atualizações.
            _logger.LogDebug(ex, "Velopack is not initialised");
        }
    }

    public bool Instalada => _gestor?.IsInstalled == true;
    public string? NovaVersao => _pronta?.TargetFullRelease.Version.ToString();
    public event EventHandler? Alterada;

    public async Task<bool> VerificarAsync(CancellationToken ct = default)
    {
        var gestor = _gestor;
        // When not installed, the feed is never contacted and the semaphore is never taken.
        if (gestor is null || !gestor.IsInstalled) return false;

        // The wait sits outside the try, so a cancelled wait never releases a slot it did not
        // take.
        await _umaDeCadaVez.WaitAsync(ct);
        try
        {
            var info = await gestor.CheckForUpdatesAsync();
            // No newer release: the result says whether one was already downloaded earlier.
            if (info is null) return _pronta is not null;

            // já foi descarregada a mesma
            if (_pronta?.TargetFullRelease.Version == info.TargetFullRelease.Version) return true;

            var versao = info.TargetFullRelease.Version.ToString();
            _logger.LogInformation("Downloading update {Versao}", versao);

            await gestor.DownloadUpdatesAsync(info, cancelToken: ct);
            // _pronta is set only after the download completes. A failed or cancelled download
            // leaves the previous one in place.
            _pronta = info;

            await _log.LogAsync("Atualização", $"Versão {versao} descarregada (atual {gestor.CurrentVersion})");
            // Raised only for a new download, not when the same version was already ready.
            Alterada?.Invoke(this, EventArgs.Empty);
            return true;
        }
        finally
        {
            _umaDeCadaVez.Release();
        }
    }

    public async Task AplicarEReiniciarAsync()
    {
        if (_gestor is null || _pronta is null) return;

        // The log is written first, because ApplyUpdatesAndRestart ends the process.
        await _log.LogAsync("Atualização", $"Atualização para a versão {_pronta.TargetFullRelease.Version} aplicada");

        // não volta: o processo acaba aqui e a nova versão arranca
        _logger.LogInformation("Applying update {Versao} and restarting", _pronta.TargetFullRelease.Version);
        _gestor.ApplyUpdatesAndRestart(_pronta.TargetFullRelease);
    }
}
