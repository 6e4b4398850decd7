namespace Sfb.App.Services;

/// <summary>
/// Aviso breve no canto: o que confirma uma ação que não pede decisão (imprimiu,
/// guardou). O que pede decisão usa <see cref="IDialogService"/>.
/// </summary>
public interface INotificacoes
{
    /// <summary>
    /// The message defaults to empty, so a title alone is enough.
    /// </summary>
    void Sucesso(string titulo, string mensagem = "");
    void Aviso(string titulo, string mensagem = "");
    void Erro(string titulo, string mensagem = "");
}
