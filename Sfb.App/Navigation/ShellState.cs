using CommunityToolkit.Mvvm.ComponentModel;

namespace Sfb.App.Navigation;

/// <summary>
/// O que o MainWindow mostra: a entrada (instalação, login) ou, sem ela, o shell
/// com a página atual.
/// </summary>
public sealed partial class ShellState : ObservableObject
{
    /// <summary>
    /// Setting Entrada also notifies EmShell, which is computed from it.
    /// </summary>
    [ObservableProperty, NotifyPropertyChangedFor(nameof(EmShell))]
    private object? _entrada;

    [ObservableProperty]
    private object? _paginaAtual;

    public bool EmShell => Entrada is null;
}
