using Sfb.Domain.Models;

namespace Sfb.App.ViewModels;

/// <summary>Uma empresa, com o seu logótipo local.</summary>
/// <param name="Empresa">A empresa (nome e identificadores).</param>
/// <param name="Logo">Caminho do logótipo local; null se não houver.</param>
public sealed record EmpresaItem(Empresa Empresa, string? Logo)
{
    /// <summary>Nome de apresentação da empresa.</summary>
    public string Nome => Empresa.Nome;
}
