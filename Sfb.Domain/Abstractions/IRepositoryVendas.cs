using Sfb.Domain.Models;

namespace Sfb.Domain.Abstractions;

/// <summary>
/// A venda depois de paga, na «API local». O ecrã só confirma a venda quando a gravação responde.
/// </summary>
public interface IRepositoryVendas
{
    /// <summary>
    /// Grava a venda e devolve o <c>Id</c> do envio e o número que o ecrã imprime.
    /// </summary>
    /// <param name="comboio">O comboio da venda.</param>
    /// <param name="camarote">O camarote escolhido pelo passageiro.</param>
    Task<VendaRegistada> GuardarAsync(IBilhete bilhete, Comboio? comboio = null, Camarote? camarote = null, CancellationToken ct = default);
}
