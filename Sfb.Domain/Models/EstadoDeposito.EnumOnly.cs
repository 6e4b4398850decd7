namespace Sfb.Domain.Models;

// Estado de validação de um depósito na base de dados — distinto do estado de envio (EstadoEnvio).
public enum EstadoDeposito
{
    /// <summary>
    /// First member, so default(EstadoDeposito) is Pendente: not yet validated or rejected.
    /// </summary>
    Pendente,
    Validado,
    Rejeitado
}
