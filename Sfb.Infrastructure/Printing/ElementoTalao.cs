namespace Sfb.Infrastructure.Printing;

/// <summary>
/// Um elemento do talão tal como foi montado, ainda sem rasterizar nem codificar.
/// Aqui cada um guarda aquilo que foi chamado, tal como foi chamado.
/// </summary>
public abstract record ElementoTalao;

/// <summary>
/// Uma linha de texto — com um único <see cref="SegmentoTalao"/> ou com vários,
/// lado a lado.
/// </summary>
public sealed record LinhaTalao(
    Alinhamento Alinhamento,
    IReadOnlyList<SegmentoTalao> Segmentos) : ElementoTalao
{
    /// <summary>Impressa ao dobro de altura e de largura.</summary>
    public bool Duplo => Segmentos.Any(s => s.Duplo);

    /// <summary>Colunas que ocupa, já a contar com as letras duplas.</summary>
    public int Largura => Segmentos.Sum(s => s.Texto.Length * (s.Duplo ? 2 : 1));
}

/// <summary>
/// Uma imagem do talão, já em bitmap.
/// </summary>
public sealed record ImagemTalao(ImagemRaster Imagem, Alinhamento Alinhamento) : ElementoTalao;
