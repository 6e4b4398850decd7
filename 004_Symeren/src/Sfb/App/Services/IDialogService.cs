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
    /// Nome, senha e confirmação do utilizador a criar ou a mudar, null se desistirem.
    /// </summary>
    Task<(string Nome, string Senha, string Confirmacao)?> PedirNovaSenhaAsync(bool obrigatoria = false);

    /// <summary>O aviso antes de operações com envios pendentes. true se o utilizador prosseguiu.</summary>
    Task<bool> AvisarEnviosPendentesAsync(string titulo, string mensagem, string acao);

    /// <summary>Pede a referência e o valor do cartão. null se desistirem.</summary>
    Task<(string Referencia, string Valor)?> PedirCartaoAsync(string titulo, string confirmar, string? valor = null);
}
