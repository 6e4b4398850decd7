using System.Text.Json.Nodes;
using Sfb.Domain.Models;

namespace Sfb.Domain.Abstractions;

/// <summary>
/// O <b>pré-visualizar</b> do botão «Lista em PDF» do «Manifesto de Bilhetes», mostrado na janela
/// de <see cref="IPreVisualizacaoImpressao"/>.
/// </summary>
public interface IPdfPreview
{
    /// <summary>
    /// O ficheiro PDF do «Manifesto de Bilhetes» para o tipo de bilhete e os bilhetes dados.
    /// </summary>
    Task<string> ManifestoAsync(TipoBilhete tipo, IReadOnlyList<JsonObject> bilhetes, CancellationToken ct = default);
}
