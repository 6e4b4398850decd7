using Sfb.Domain.Models;

namespace Sfb.App.Services;

/// <summary>
/// O operador com sessão aberta, partilhado pelo login e pelo menu do shell.
/// </summary>
public interface ISessaoOperador
{
    /// <summary>
    /// Null while no operator has a session open.
    /// </summary>
    User? Atual { get; }
    void Entrar(User operador);
    void Sair();
    event EventHandler? Alterada;
}
