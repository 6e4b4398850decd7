namespace Sfb.Domain.Abstractions;

/// <summary>
/// A sincronização do dispositivo com o servidor central: pedir ao servidor e guardar na cópia local.
/// </summary>
public interface ISincronizacaoService
{
    /// <summary>Os passos que <see cref="SincronizarAsync"/> vai correr, por ordem — a lista do ecrã.</summary>
    IReadOnlyList<string> Passos { get; }

    /// <summary>
    /// A sincronização completa. Os passos falhados contam em <c>ResultadoSync.Falhas</c> sem abortar
    /// os seguintes.
    /// </summary>
    Task<ResultadoSync> SincronizarAsync(IProgress<ProgressoSync>? progresso = null, CancellationToken ct = default);

    /// <summary>
    /// Um só passo (o botão do ecrã «Verificar actualizações») — os nomes do <see cref="Passos"/>.
    /// </summary>
    Task<ResultadoSync> SincronizarPassoAsync(string passo, CancellationToken ct = default);

    /// <summary>
    /// O «Reporte comboio»: repõe os dados de um comboio.
    /// </summary>
    Task<ResultadoSync> ReporComboioAsync(int id, CancellationToken ct = default);
}
