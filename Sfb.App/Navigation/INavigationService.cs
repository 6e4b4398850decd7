namespace Sfb.App.Navigation;

/// <summary>
/// Troca a página visível, à força quando é pedido, mesmo para a que já está visível.
/// </summary>
public interface INavigationService
{
    /// <summary>Mostra o fluxo de instalação em vez do shell (reativar: volta a ele numa instalação já feita).</summary>
    Task MostrarInstalacaoAsync(bool reativar = false);

    /// <summary>
    /// Shows the login entry in place of the shell.
    /// </summary>
    Task MostrarLoginAsync();

    /// <summary>Sai da entrada e mostra o shell na página de Início.</summary>
    void MostrarShell();

    /// <summary>Vai à página desse ViewModel, mesmo se já lá estiver.</summary>
    void NavegarPara<TViewModel>() where TViewModel : class;
}
