using Sfb.Domain.Errors;

namespace Sfb.Domain.Fecho;

/// <summary>Linha do relatório agrupada por forma de pagamento, comboio e classe.</summary>
public sealed record GrupoRelatorio(
    string Formapagamento,
    int ComboioId,
    string Classe,
    int Amount,
    double Value,
    double Weight);

/// <summary>Resultado do fecho de um lote.</summary>
public sealed record ResultadoFecho(EstadoFecho Estado, string Mensagem, ApiV1Exception? ApiErro = null)
{
    /// <summary>
    /// Every EstadoFecho other than Ok reads as a failure, whether or not ApiErro is set.
    /// </summary>
    public bool Ok => Estado == EstadoFecho.Ok;
}
