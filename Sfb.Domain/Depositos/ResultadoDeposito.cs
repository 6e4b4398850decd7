using Sfb.Domain.Errors;
using Sfb.Domain.Models;

namespace Sfb.Domain.Depositos;

/// <summary>Resultado do envio de um depósito: ou o depósito registado
/// ou o erro final. CQS: o ecrã não lida com excepções.</summary>
public sealed record ResultadoDeposito(Deposito? Deposito, ApiV1Exception? Erro)
{
    /// <summary><c>True</c> se o servidor registou o depósito.</summary>
    public bool Ok => Erro is null;
}
