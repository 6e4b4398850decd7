namespace Sfb.Domain.Models;

/// <summary>
/// O tema da cara do programa (tabela local <c>config</c>).
/// <c>Sistema</c> deixa ao sistema operativo a decisao entre claro e escuro.
/// </summary>
public enum Tema
{
    /// <summary>
    /// First member, so an unset theme defaults to following the operating system.
    /// </summary>
    Sistema,
    Claro,
    Escuro
}
