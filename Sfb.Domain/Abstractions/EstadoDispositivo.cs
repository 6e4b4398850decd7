namespace Sfb.Domain.Abstractions;

/// <summary>O dispositivo, já confrontado com o servidor.</summary>
public enum EstadoDispositivo
{
    /// <summary>
    /// As the first member this is the default value, so reordering the members changes that
    /// default.
    /// </summary>
    NaoAtivado,
    Ativo,
    ReativacaoNecessaria,
    Bloqueado,
    SemLigacao,
}
