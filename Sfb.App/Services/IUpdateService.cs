namespace Sfb.App.Services;

/// <summary>
/// Atualiza a aplicação a partir do feed de atualizações.
/// </summary>
public interface IUpdateService
{
    /// <summary>
    /// False when not installed through the updater. VerificarAsync then returns false.
    /// </summary>
    bool Instalada { get; }
    /// <summary>
    /// Null until a version has been downloaded.
    /// </summary>
    string? NovaVersao { get; }

    /// <summary>Houve verificação: passa a haver uma versão nova pronta.</summary>
    event EventHandler? Alterada;

    /// <summary>Vai ao feed e descarrega, se houver. Devolve se está pronta a aplicar.</summary>
    Task<bool> VerificarAsync(CancellationToken ct = default);

    /// <summary>Aplica a versão descarregada e volta a arrancar. Não há retorno.</summary>
    Task AplicarEReiniciarAsync();
}
