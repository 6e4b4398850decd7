namespace Sfb.Infrastructure.Printing;

/// <summary>
/// Um pedaço de texto de uma linha do talão, com o estilo só dele. Dentro da
/// mesma linha tanto posso escrever "Total" num pedaço e "31,05" em negrito
/// noutro.
/// </summary>
/// <param name="Texto">O que vai impresso; não traz quebras de linha.</param>
/// <param name="Negrito">Imprime em negrito.</param>
/// <param name="Sublinhado">Imprime sublinhado.</param>
/// <param name="Duplo">Texto ao dobro de largura e de altura.</param>
public sealed record SegmentoTalao(
    string Texto,
    bool Negrito,
    bool Sublinhado,
    bool Duplo);
