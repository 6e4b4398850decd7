/*
 * A success or failure outcome; Success reuses one instance with code 0 and an empty message.
 */
namespace Sfb.Domain.Common;

public record Result(bool IsSuccess, int Codigo, string Mensagem)
{
    public static Result Success { get; } = new(true, 0, string.Empty);

    public static Result Falha(int codigo, string mensagem) => new(false, codigo, mensagem);
}
