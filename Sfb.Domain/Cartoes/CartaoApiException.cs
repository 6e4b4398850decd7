namespace Sfb.Domain.Cartoes;

/// <summary>Falha de um pedido à API de cartões.</summary>
public sealed class CartaoApiException : Exception
{
    /// <summary>
    /// Falha lets callers branch on the failure kind; mensagem is just text.
    /// </summary>
    public CartaoApiException(FalhaCartao falha, string mensagem) : base(mensagem) => Falha = falha;
    public FalhaCartao Falha { get; }
}
