namespace Sfb.Domain.Abstractions;

/// <summary>Activação e verificação do dispositivo (ecrã "Inicializar Sistema").</summary>
public interface IDispositivoService
{
    /// <summary>
    /// Liga o dispositivo à conta do administrador. Guarda a sessão (token + dispositivo) e devolve-a.
    /// Contacta o servidor — precisa de Internet.
    /// </summary>
    Task<DispositivoSessao> AtivarAsync(string codigo, CancellationToken ct = default);

    /// <summary>Confronta o dispositivo guardado com o servidor. Sem token guardado: <c>NaoAtivado</c>.</summary>
    Task<EstadoDispositivo> VerificarAsync(CancellationToken ct = default);

    /// <summary>Termina a sessão — o «Sair» da página de activação.</summary>
    Task SairAsync(CancellationToken ct = default);

    /// <summary>Se há um dispositivo guardado.</summary>
    Task<bool> IsAtivadoAsync(CancellationToken ct = default);

    /// <summary>O que está guardado (token mantido).</summary>
    Task<DispositivoSessao?> SessaoGuardadaAsync(CancellationToken ct = default);

    /// <summary>
    /// Passa a falar com o backend <b>de desenvolvimento</b> ou volta ao <b>de produção</b>.
    /// </summary>
    void UsarSandbox(bool sandbox);
}
