namespace Sfb.Domain.Abstractions;

/// <summary>
/// A janela de pré-visualizar a impressão, igual nos bilhetes e no resto dos relatórios.
/// </summary>
public interface IPreVisualizacaoImpressao
{
    /// <summary>
    /// Abre a janela com o <paramref name="dados"/> do <paramref name="documento"/>.
    /// </summary>
    /// <param name="larguraMm">A largura do papel, em milímetros.</param>
    void Mostrar(byte[] dados, string documento, int larguraMm);
}
