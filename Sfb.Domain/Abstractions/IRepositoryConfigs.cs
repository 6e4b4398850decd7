using Sfb.Domain.Models;

namespace Sfb.Domain.Abstractions;

/// <summary>
/// As configurações do computador, vindas do servidor central.
/// </summary>
public interface IRepositoryConfigs
{
    /// <summary>
    /// As configurações (<c>getDadosConfigs</c>). Sem ligação, ficam as da última vez.
    /// </summary>
    Task<Config> LerAsync(CancellationToken ct = default);

    /// <summary>
    /// Guarda as configurações na base local, sobrepondo o que lá está.
    /// </summary>
    Task GuardarAsync(Config config, CancellationToken ct = default);
}
