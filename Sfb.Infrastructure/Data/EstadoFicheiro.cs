namespace Sfb.Infrastructure.Data;

/// <summary>
/// Estado do ficheiro da base no disco.
/// </summary>
internal enum EstadoFicheiro
{
    /// <summary>
    /// Inexistente is zero, so a default value means no file on disk.
    /// </summary>
    Inexistente = 0,
    EmClaro = 1,
    Cifrado = 2,
}
