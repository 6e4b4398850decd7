/*
 * Checks regular, express and baggage tickets before a sale and returns either Result.Success or a
 * Result.Falha carrying a numeric code and a Portuguese message. Each public method first runs its
 * own check, then the shared Comum check, and then a carriage check for regular and express
 * tickets. Checking stops at the first failure, so this order decides which code the caller sees.
 */
using Sfb.Domain.Common;
using Sfb.Domain.Models;

namespace Sfb.Domain.Rules;

/// <summary>
/// Validações partilhadas pelos fluxos de venda local e remota.
/// </summary>
public static class ValidacaoVenda
{
    /// <summary>
    /// Each code is passed to Result.Falha together with the Mensagem constant of the same name.
    /// </summary>
    public const int CodigoTrocoNaoRegistado = 1;
    public const int CodigoNomeInvalido = 2;
    public const int CodigoSemLugares = 3;
    public const int CodigoPesoInvalido = 4;
    public const int CodigoImpressora = 5;

    /// <summary>
    /// A three-character name is rejected and a four-character name passes.
    /// </summary>
    public const int TamanhoMinimoNome = 4;

    public const string MensagemImpressora = "Não é possível realizar a venda. Impressora não conectada";
    public const string MensagemTrocoNaoRegistado = "Não é possível realizar a venda. Troço não registado";
    public const string MensagemNomeInvalido = "Não é possível realizar a venda. O nome do passageiro é inválido";
    public const string MensagemSemLugares = "Não é possível realizar a venda. Não existem lugares disponíveis nesta classe";
    public const string MensagemPesoInvalido = "Não é possível realizar a venda. Indique o peso da bagagem";

    /// <summary>
    /// Bilhetes regulares precisam da impressora pronta — o estado chega como
    /// parâmetro; nulo quando é desconhecido.
    /// </summary>
    public static Result Regular(BilheteRegular bilhete, bool? impressoraPronta)
    {
        // Only an explicit false blocks the sale; both null and true go on to the other checks.
        if (impressoraPronta == false)
            return Result.Falha(CodigoImpressora, MensagemImpressora);

        // A carriage value of 0 fails with CodigoSemLugares.
        return Comum(bilhete) ?? (bilhete.Carruagem != 0 ? Result.Success : Result.Falha(CodigoSemLugares, MensagemSemLugares));
    }

    /// <summary>
    /// Express tickets store the carriage as a string, so only the exact text "0" fails, and an
    /// empty string passes.
    /// </summary>
    public static Result Expresso(BilheteExpresso bilhete) =>
        Comum(bilhete) ?? (bilhete.Carruagem != "0" ? Result.Success : Result.Falha(CodigoSemLugares, MensagemSemLugares));

    public static Result Bagagem(BilheteBagagem bilhete)
    {
        // This runs before Comum, so a baggage ticket with no weight reports the weight error even
        // if its value or name is also invalid.
        if (bilhete.Peso <= 0)
            return Result.Falha(CodigoPesoInvalido, MensagemPesoInvalido);

        return Comum(bilhete) ?? Result.Success;
    }

    /// <summary>
    /// Returns null when both checks pass, which lets callers chain their next step with ??.
    /// </summary>
    private static Result? Comum(IBilhete bilhete)
    {
        if (bilhete.Valor <= 0)
            return Result.Falha(CodigoTrocoNaoRegistado, MensagemTrocoNaoRegistado);

        if (bilhete.Passageiro.Length < TamanhoMinimoNome)
            return Result.Falha(CodigoNomeInvalido, MensagemNomeInvalido);

        return null;
    }
}
