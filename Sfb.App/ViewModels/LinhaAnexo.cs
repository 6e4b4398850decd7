using System.IO;
using Sfb.Domain.Models;

namespace Sfb.App.ViewModels;

/// <summary>Um anexo de uma transacção, para a grelha.</summary>
public sealed record LinhaAnexo(AnexoDeposito Anexo)
{
    /// <summary>Nome do ficheiro (sem a pasta).</summary>
    public string Nome => Path.GetFileName(Anexo.Caminho);

    /// <summary>Descrição do anexo.</summary>
    public string Descricao => Anexo.Descricao;
}
