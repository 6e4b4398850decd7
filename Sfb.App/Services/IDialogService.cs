namespace Sfb.App.Services;

/// <summary>Diálogos modais do Wpf.Ui.</summary>
public interface IDialogService
{
    /// <summary>
    /// True when the operator takes the confirm button, labelled confirmar. destrutivo marks the
    /// action as destructive.
    /// </summary>
    Task<bool> ConfirmarAsync(string titulo, string mensagem, string confirmar, bool destrutivo = false);

    /// <summary>Devolve null se desistirem.</summary>
    Task<string?> PedirPinAsync(string titulo, string mensagem);

    /// <summary>Texto livre até <paramref name="maxLength"/> caracteres, null se desistirem.</summary>
    Task<string?> PedirTextoAsync(string titulo, string placeholder, int maxLength);

    /// <summary>Texto secreto, null se desistirem.</summary>
    Task<string?> PedirSegredoAsync(string titulo, string mensagem);

    /// <summary>
    /// Senha atual, nova e confirmação do utilizador a mudar, null se desistirem.
    /// </summary>
    Task<(string Atual, string Nova, string Confirmar)?> PedirNovaSenhaAsync(bool obrigatoria = false);

    /// <summary>O aviso antes de operações com envios pendentes. true se o utilizador prosseguiu.</summary>
    Task<bool> AvisarEnviosPendentesAsync(string titulo, string mensagem, string acao);

    /// <summary>Pede o número e o PIN do cartão. null se desistirem.</summary>
    Task<(string Numero, string Pin)?> PedirCartaoAsync(string titulo, string confirmar, string? valor = null);
}
