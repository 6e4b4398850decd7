using Sfb.Domain.Models;

namespace Sfb.Domain.Abstractions;

/// <summary>
/// O depósito gravado na base local, sem rede nenhuma.
/// </summary>
/// <remarks>
/// Do servidor central vêm as versões do <c>depositos</c> e do <c>enviosLivres</c>, servidas
/// por <see cref="IRepositoryRemoteDepositos"/>.
/// </remarks>
public interface IRepositoryLocalDepositos
{
    /// <summary>
    /// Guarda o depósito na base local.
    /// </summary>
    Task GuardarAsync(NovoDeposito deposito, CancellationToken ct = default);

    /// <summary>Os depósitos guardados que ainda não foram confirmados.</summary>
    Task<IReadOnlyList<NovoDeposito>> PendentesAsync(CancellationToken ct = default);

    /// <summary>Retira um depósito da base local.</summary>
    Task RemoverAsync(string uuid, CancellationToken ct = default);
}
