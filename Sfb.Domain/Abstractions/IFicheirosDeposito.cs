using Sfb.Domain.Models;

namespace Sfb.Domain.Abstractions;

/// <summary>
/// Os ficheiros do depósito, guardados localmente até serem confirmados pelo servidor.
/// </summary>
public interface IFicheirosDeposito
{
    /// <summary>
    /// Copia os ficheiros e devolve o depósito com o caminho a usar de futuro.
    /// </summary>
    Task<NovoDeposito> CopiarAsync(NovoDeposito deposito, CancellationToken ct = default);

    /// <summary>Apaga os ficheiros de um depósito.</summary>
    Task ApagarAsync(string uuid, CancellationToken ct = default);
}
