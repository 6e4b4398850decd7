using System.Text.Json.Nodes;
using Sfb.Domain.Models;

namespace Sfb.Domain.Abstractions;

/// <summary>
/// A listagem de bilhetes no servidor local.
///
/// O ecrã recebe cada tabela como veio, por isso os devolvidos são <see cref="JsonObject"/> com
/// todos os campos — incluindo os que o ecrã ignora.
/// </summary>
public interface IRepositoryLocalBilhetes
{
    /// <summary>
    /// Grava a venda e devolve o <c>Id</c> da linha.
    /// </summary>
    Task<int> GuardarAsync(IBilhete bilhete, CancellationToken ct = default);

    /// <summary>
    /// A listagem filtrada — o «Lista de Bilhetes» do ecrã do extrato, uma tabela de cada vez.
    /// </summary>
    Task<IReadOnlyList<JsonObject>> ListarAsync(TipoBilhete tipo, CancellationToken ct = default);

    /// <summary>O rodapé do «Lista de Bilhetes» — a quantidade e o valor total dos bilhetes do ecrã.</summary>
    Task<ResumoVendas> ResumoAsync(TipoBilhete tipo, CancellationToken ct = default);
}
