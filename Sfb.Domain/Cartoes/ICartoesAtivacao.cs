namespace Sfb.Domain.Cartoes;

/// <summary>
/// A activação do aparelho nos Cartões Externos: activar e verificar o estado do aparelho no
/// servidor dos cartões.
/// </summary>
public interface ICartoesAtivacao
{
    /// <summary>
    /// Se o aparelho está activado nos Cartões Externos.
    /// </summary>
    Task<bool> AtivadoAsync(CancellationToken ct = default);

    /// <summary>O dispositivo guardado.</summary>
    Task<CartaoDispositivo> DispositivoAsync(CancellationToken ct = default);

    /// <summary>
    /// Activa o aparelho com o <paramref name="codigo"/>.
    /// </summary>
    Task<CartaoDispositivo> AtivarAsync(string codigo, CancellationToken ct = default);

    /// <summary>Verifica a sessão do aparelho no servidor.</summary>
    Task<CartaoDispositivo> VerificarAsync(CancellationToken ct = default);

    /// <summary>
    /// Unlike the other calls, this returns no CartaoDispositivo, so there is no device state to
    /// read back from it.
    /// </summary>
    Task RevogarAsync(CancellationToken ct = default);
}
