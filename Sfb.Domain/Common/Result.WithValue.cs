/*
 * Adds a typed value to the base result, set on success and left as default on failure.
 */
namespace Sfb.Domain.Common;

/// <summary>Resultado de execução com valor.</summary>
public sealed record Result<T>(bool IsSuccess, int Codigo, string Mensagem, T Value) : Result(IsSuccess, Codigo, Mensagem)
{
    public static Result<T> Ok(T value) => new(true, 0, string.Empty, value);
    /// <summary>
    /// Hides the base Falha so a failure comes back typed.
    /// </summary>
    public static new Result<T> Falha(int codigo, string mensagem) => new(false, codigo, mensagem, default!);
}
