/*
 * Holds an operator and the state and privilege rules that decide what they may do.
 */
namespace Sfb.Domain.Models;

/// <summary>Operador da estação.</summary>
public sealed record User(
    int Id,
    string Name,
    string Email,
    int Numero,
    int EstadoId,
    int PrivilegioId,
    string Password = "",
    string PasswordLocal = "")
{
    public const int EstadoAtivo = 1;
    public const int EstadoBloqueado = 0;

    public const int AdminLocalId = 1;

    public const int PrivilegioGestor = 4;
    public const int PrivilegioAdmin = 5;

    /// <summary>
    /// A non-empty local password takes precedence over Password.
    /// </summary>
    public string SenhaEfetiva => PasswordLocal.Length > 0 ? PasswordLocal : Password;

    /// <summary>
    /// Any state other than 1 counts as blocked, not only 0.
    /// </summary>
    public bool Bloqueado => EstadoId != EstadoAtivo;
    /// <summary>
    /// Privilege 4 can manage but not administer, which needs 5 or more.
    /// </summary>
    public bool PodeGerir => PrivilegioId >= PrivilegioGestor;
    public bool PodeAdministrar => PrivilegioId >= PrivilegioAdmin;

    /// <summary>
    /// The local admin (Id 1) and the operator themself can never be blocked.
    /// </summary>
    public bool PodeSerBloqueadoPor(int operadorId) =>
        Id != AdminLocalId && Id != operadorId;

    public bool PodeTerSenhaRepostaPor(int operadorId) =>
        operadorId == AdminLocalId && Id != AdminLocalId;

    /// <summary>
    /// Toggles state, so a blocked user with EstadoId 2 becomes 1.
    /// </summary>
    public User EstadoTrocado() => this with { EstadoId = Bloqueado ? EstadoAtivo : EstadoBloqueado };
}
