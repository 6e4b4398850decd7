namespace Sfb.Domain.Models;

/// <summary>
/// O tipo do passageiro — regular (ADULTO/CRIANCA) e expresso. Vive no dominio
/// ao lado de ClasseExpresso — e fonte de mais do que a impressao (triagem do fecho).
/// Os valores correspondem ao nome usado na base de dados (tabela <c>tipopass</c>).
/// </summary>
public static class TipoPassageiro
{
    public const int Adulto = 1;
    public const int Crianca = 2;
    /// <summary>
    /// Multa is a passenger type code too; zero matches no type.
    /// </summary>
    public const int Multa = 3;
}
