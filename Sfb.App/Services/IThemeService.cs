using Sfb.Domain.Models;

namespace Sfb.App.Services;

/// <summary>
/// Aplica o tema escolhido — o do sistema, claro ou escuro.
/// </summary>
public interface IThemeService
{
    /// <summary>
    /// The option as chosen, which may be Sistema rather than a resolved light or dark.
    /// </summary>
    Tema Atual { get; }
    void Aplicar(Tema tema);
}
