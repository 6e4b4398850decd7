namespace Sfb.Domain.Abstractions;

/// <summary>
/// Onde o dispositivo guarda os dados da sessão.
///
/// O token e o JSON do dispositivo têm de ficar num cofre, nunca num armazenamento não encriptado.
/// </summary>
public interface IDeviceSessionStore
{
    /// <summary>
    /// Null means no token is stored, which IDispositivoService.VerificarAsync reports as
    /// NaoAtivado.
    /// </summary>
    Task<string?> LerTokenAsync(CancellationToken ct = default);

    /// <summary>
    /// Token and device are saved in one call, and both belong in the encrypted vault.
    /// </summary>
    Task GuardarSessaoAsync(string token, DispositivoSessao dispositivo, CancellationToken ct = default);

    /// <summary>O <c>data</c> da resposta de activação/verificação da sessão do dispositivo.</summary>
    Task<DispositivoSessao?> LerDispositivoAsync(CancellationToken ct = default);

    Task GuardarDispositivoAsync(DispositivoSessao dispositivo, CancellationToken ct = default);

    /// <summary>
    /// O <c>ETag</c> da última resposta de <c>dadosDispositivo</c> (usado em <c>If-None-Match</c>).
    /// Não é uma credencial.
    /// </summary>
    Task<string?> LerDadosEtagAsync(CancellationToken ct = default);

    Task GuardarDadosEtagAsync(string etag, CancellationToken ct = default);

    Task LimparAsync(CancellationToken ct = default);
}
