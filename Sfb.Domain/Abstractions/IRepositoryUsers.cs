using Sfb.Domain.Models;

namespace Sfb.Domain.Abstractions;

/// <summary>Os operadores (utilizador, estado e autenticação).</summary>
public interface IRepositoryUsers
{
    /// <summary>Operador pelo e-mail, no servidor central.</summary>
    Task<User?> PorEmailAsync(string email, CancellationToken ct = default);

    /// <summary>Operador pelo id, a partir da cópia local dos operadores do dispositivo.</summary>
    Task<User?> PorIdAsync(int id, CancellationToken ct = default);

    /// <summary>Os operadores activos do dispositivo.</summary>
    Task<IReadOnlyList<User>> ListarAsync(CancellationToken ct = default);

    /// <summary>
    /// Repõe a lista de operadores da cópia local com os operadores do dispositivo.
    /// </summary>
    Task SubstituirOperadoresAsync(IReadOnlyList<User> operadores, CancellationToken ct = default);

    /// <summary>
    /// Grava o estado de um operador na cópia local.
    /// </summary>
    Task AtualizarEstadoAsync(int id, int estadoId, CancellationToken ct = default);

    /// <summary>
    /// Grava na cópia local o <b>hash</b> da nova palavra-passe e a versão encriptada do
    /// <c>password_painel</c>.
    /// </summary>
    /// <param name="hash">O hash da nova palavra-passe.</param>
    /// <param name="passwordPainel">A palavra-passe do painel, encriptada.</param>
    Task AtualizarSenhaLocalAsync(int id, string hash, string passwordPainel, CancellationToken ct = default);
}
