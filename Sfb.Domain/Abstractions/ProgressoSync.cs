namespace Sfb.Domain.Abstractions;

/// <summary>Progresso partilhado por «Verificar actualizações» e «Reporte comboio».</summary>
public sealed record ProgressoSync(string Passo, int Feitos, int Total);

/// <summary>Resultado depois de uma sincronização — base para o ponto do estado do canto superior.</summary>
public sealed record ResultadoSync(IReadOnlyList<string> Falhas, EstadoDispositivo Estado)
{
    /// <summary>
    /// Ok looks only at Falhas: an empty list means success whatever Estado holds.
    /// </summary>
    public bool Ok => Falhas.Count == 0;
}
