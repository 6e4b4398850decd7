namespace Sfb.Infrastructure.Printing;

/// <summary>
/// Uma coluna de <see cref="EscPosBuilder.Linha"/>: o texto, a largura em 12 avos
/// da linha, o alinhamento e se sai em negrito.
/// </summary>
public sealed record Coluna(
    string Texto,
    int Largura,
    Alinhamento Alinhamento = Alinhamento.Esquerda,
    bool Negrito = false);
