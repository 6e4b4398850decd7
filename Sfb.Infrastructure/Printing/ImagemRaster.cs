namespace Sfb.Infrastructure.Printing;

/// <summary>
/// Bitmap em preto e branco pronto a mandar para a impressora. O comando
/// <c>GS v 0</c> espera 1 bit por ponto, com a largura em bytes, por isso a
/// largura em pontos tem de ser múltipla de 8.
/// </summary>
/// <param name="Largura">Largura do bitmap em pontos</param>
/// <param name="Altura">Altura do bitmap em pontos</param>
/// <param name="Pontos">true = ponto preto. Ordem: de cima para baixo, da esquerda para a direita.</param>
public sealed record ImagemRaster(int Largura, int Altura, bool[] Pontos);
