namespace Sfb.Domain.Models;

// Estado de um registo em relação à sincronização com o servidor.
public enum EstadoEnvio
{
    /// <summary>
    /// First member, so default(EstadoEnvio) is Pendente until the server accepts it.
    /// </summary>
    Pendente,
    Enviado,
    Erro
}
