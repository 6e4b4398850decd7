using Sfb.Domain.Models;

namespace Sfb.Domain.Abstractions;

/// <summary>
/// Os depósitos e os envios livres, no servidor central.
/// </summary>
public interface IRepositoryRemoteDepositos
{
    /// <summary>
    /// Os envios livres, cada um com o seu depósito ligado (<c>null</c> se não há).
    /// </summary>
    Task<IReadOnlyList<EnvioLivre>> EnviosLivresAsync(CancellationToken ct = default);

    /// <summary>
    /// Regista um depósito no servidor central.
    /// </summary>
    Task<Deposito> RegistarAsync(NovoDeposito deposito, CancellationToken ct = default);

    /// <summary>Os depósitos com o resumo, por estado quando é dado.</summary>
    Task<IReadOnlyList<DepositoResumo>> ListarAsync(EstadoDeposito? estado = null, CancellationToken ct = default);

    /// <summary>O detalhe de um depósito.</summary>
    Task<Deposito> ConsultarAsync(string uuid, CancellationToken ct = default);
}
