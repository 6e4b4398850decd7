/*
 * Wraps the injected ISnackbarService with three severity levels, each fixing its own appearance,
 * icon and display time before passing everything to one shared Mostrar call.
 */
using Wpf.Ui;
using Wpf.Ui.Controls;

namespace Sfb.App.Services;

/// <summary>INotificacoes que aloja as pilulas do WPF-UI no host principal.</summary>
public sealed class Notificacoes : INotificacoes
{
    private readonly ISnackbarService snackbar;

    public Notificacoes(ISnackbarService snackbar)
    {
        this.snackbar = snackbar;
    }

    /// <summary>
    /// Display time grows with severity: 4 seconds for success, 8 for warnings, 10 for errors.
    /// </summary>
    public void Sucesso(string titulo, string mensagem = "") => Mostrar(titulo, mensagem, ControlAppearance.Success, SymbolRegular.CheckmarkCircle24, segundos: 4);

    public void Aviso(string titulo, string mensagem = "") => Mostrar(titulo, mensagem, ControlAppearance.Caution, SymbolRegular.Warning24, segundos: 8);

    public void Erro(string titulo, string mensagem = "") => Mostrar(titulo, mensagem, ControlAppearance.Danger, SymbolRegular.ErrorCircle24, segundos: 10);

    private void Mostrar(string titulo, string mensagem, ControlAppearance aparencia, SymbolRegular icone, int segundos)
    {
        snackbar.Show(
            titulo,
            mensagem,
            aparencia,
            new SymbolIcon(icone, 14),
            TimeSpan.FromSeconds(segundos));
    }
}
