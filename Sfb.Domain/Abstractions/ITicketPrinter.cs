using Sfb.Domain.Models;

namespace Sfb.Domain.Abstractions;

/// <summary>
/// A impressora de bilhetes da máquina, igual nos vários tipos de venda.
/// </summary>
public interface ITicketPrinter
{
    /// <summary>
    /// O estado da impressora.
    /// </summary>
    Task<EstadoImpressora> EstadoAsync(CancellationToken ct = default);

    /// <summary>
    /// Imprime o bilhete de passageiro.
    /// </summary>
    Task ImprimirAsync(BilhetePassageiroImpressao bilhete, User operador, CancellationToken ct = default);

    /// <summary>
    /// Imprime o bilhete de bagagem.
    /// </summary>
    Task ImprimirAsync(BilheteBagagemImpressao bilhete, User operador, CancellationToken ct = default);

    /// <summary>
    /// Imprime uma página de teste.
    /// </summary>
    Task ImprimirTesteAsync(CancellationToken ct = default);
}
