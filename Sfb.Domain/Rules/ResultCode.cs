namespace Sfb.Domain.Rules;

/// <summary>
/// The sale validation codes by the field they concern, so a screen can show each error
/// beside its field (the values are those of <see cref="ValidacaoVenda"/>).
/// </summary>
public static class ResultCode
{
    /// <summary>No fare for the journey: the price field.</summary>
    public const int PrecoInvalido = ValidacaoVenda.CodigoTrocoNaoRegistado;

    /// <summary>The passenger's details: the passenger field.</summary>
    public const int IdadeInvalida = ValidacaoVenda.CodigoNomeInvalido;

    /// <summary>No seat left in the class: the seat field.</summary>
    public const int LugarIndisponivel = ValidacaoVenda.CodigoSemLugares;
}
