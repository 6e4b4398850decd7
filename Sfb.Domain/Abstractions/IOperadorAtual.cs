namespace Sfb.Domain.Abstractions;

/// <summary>
/// Quem está com a sessão iniciada agora. O registo de log pede o operador a esta interface em vez
/// de o receber como parâmetro.
/// </summary>
public interface IOperadorAtual
{
    /// <summary>O operador em sessão, ou <see langword="null"/> se ninguém tiver a sessão iniciada.</summary>
    OperadorLog? OperadorLog { get; }
}
