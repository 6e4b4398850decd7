namespace Sfb.Infrastructure.Printing;

/// <summary>
/// Um elemento do talão. É o que o <see cref="EscPosInterpretador"/> lê nos bytes que o
/// <see cref="EscPosBuilder"/> emitiu: uma linha de texto, uma imagem, um QR, um avanço
/// ou um corte. A pré-visualização
/// (<see cref="Sfb.Domain.Abstractions.IPreVisualizacaoImpressao"/>) desenha-o.
/// </summary>
public abstract record ElementoTalao;

/// <summary>
/// Um pedaço de texto dentro de uma linha, todo com o mesmo estilo.
/// </summary>
public sealed record SegmentoTalao(
    string Texto,
    bool Negrito,
    bool Sublinhado,
    bool Duplo
);

/// <summary>
/// Uma linha de texto. O alinhamento vale para a linha inteira.
/// </summary>
public sealed record LinhaTalao(
    Alinhamento Alinhamento,
    IReadOnlyList<SegmentoTalao> Segmentos
) : ElementoTalao
{
    /// <summary>Impressa ao dobro de altura e de largura.</summary>
    public bool Duplo => Segmentos.Any(s => s.Duplo);

    /// <summary>Colunas que ocupa, já a contar com as letras duplas.</summary>
    public int Largura => Segmentos.Sum(s => s.Texto.Length * (s.Duplo ? 2 : 1));
}

/// <summary>
/// O código QR do talão (GS ( k): o conteúdo e o tamanho do módulo.
/// </summary>
public sealed record QrTalao(string Conteudo, int Modulo) : ElementoTalao;

/// <summary>
/// Linhas em branco pedidas de uma só vez (ESC d n).
/// </summary>
public sealed record AvancoTalao(int Linhas) : ElementoTalao;

/// <summary>
/// Uma imagem raster (GS v 0), com o alinhamento que estava em vigor.
/// </summary>
public sealed record ImagemTalao(ImagemRaster Imagem, Alinhamento Alinhamento) : ElementoTalao;

/// <summary>
/// O corte do papel (GS V) — o traço, na pré-visualização.
/// </summary>
public sealed record CorteTalao : ElementoTalao;

/// <summary>
/// O talão inteiro: as colunas e os pontos da largura do papel e os elementos pela
/// ordem em que se imprimem.
/// </summary>
public sealed record TalaoVisual(
    int Colunas,
    int Pontos,
    IReadOnlyList<ElementoTalao> Elementos
);
