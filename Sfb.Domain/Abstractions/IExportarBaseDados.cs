namespace Sfb.Domain.Abstractions;

/// <summary>
/// Exporta a base de dados local para um ficheiro na pasta de destino.
/// </summary>
public interface IExportarBaseDados
{
    /// <summary>Grava o ficheiro (falha se a pasta não existir ou não for gravável).</summary>
    Task ExportarAsync(string destino, CancellationToken ct = default);
}
