using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;

namespace Sfb.App.Services;

/// <summary>
/// A sessão do operador: quem entrou pelo login, até sair. O log assina cada registo com ele.
/// </summary>
public sealed class SessaoOperador : ISessaoOperador, IOperadorAtual
{
    public User? Atual { get; private set; }

    public OperadorLog? OperadorLog => Atual is { } u ? new OperadorLog(u.Id, u.Name) : null;

    public event EventHandler? Alterada;

    public void Entrar(User operador)
    {
        Atual = operador;
        Alterada?.Invoke(this, EventArgs.Empty);
    }

    public void Sair()
    {
        Atual = null;
        Alterada?.Invoke(this, EventArgs.Empty);
    }
}
