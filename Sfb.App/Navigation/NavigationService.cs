/*
 * Switches between the entry flow and the shell through ShellState. Entry ViewModels go into
 * Entrada and clear PaginaAtual. NavegarPara resolves the ViewModel from the container and asks
 * the navigation view for the page type that MapaPaginas gives it. DefinirNavigationView must run
 * first, or NavegarPara returns without doing anything.
 */
using Microsoft.Extensions.DependencyInjection;
using Sfb.App.ViewModels;
using Wpf.Ui.Controls;

namespace Sfb.App.Navigation;

/// <summary>
/// Muda de página à força: pedir a página que já lá está volta a correr o
/// AoMostrar dela, não é no-op.
/// </summary>
public sealed class NavigationService(ShellState shell, IServiceProvider services, MapaPaginas mapa) : INavigationService
{
    private INavigationView? _navigationView;
    /// <summary>
    /// This is the ViewModel last passed to PaginaMostradaAsync, which NavegarPara compares by
    /// reference.
    /// </summary>
    private object? _ultimaPagina;

    public void DefinirNavigationView(INavigationView navigationView) => _navigationView = navigationView;

    public async Task PaginaMostradaAsync(object viewModel)
    {
        _ultimaPagina = viewModel;
        shell.PaginaAtual = viewModel;
        if (viewModel is IAoMostrar aoMostrar) await aoMostrar.AoMostrarAsync();
    }

    public async Task MostrarInstalacaoAsync(bool reativar = false)
    {
        var installVM = services.GetRequiredService<InstallViewModel>();
        installVM.Reativar = reativar;
        await MostrarEntradaAsync(installVM);
    }

    public Task MostrarLoginAsync() => MostrarEntradaAsync(services.GetRequiredService<LoginViewModel>());

    public void MostrarShell()
    {
        // Entrada is cleared first, because NavegarPara returns early while EmShell is false.
        shell.Entrada = null;
        NavegarPara<InicioViewModel>();
    }

    public void NavegarPara<TViewModel>() where TViewModel : class
    {
        if (!shell.EmShell || _navigationView is null) return;

        var viewModel = services.GetRequiredService<TViewModel>();
        // For the same instance, the view is not asked to navigate; PaginaMostradaAsync runs
        // directly, so AoMostrar still repeats.
        if (viewModel == _ultimaPagina) { _ = PaginaMostradaAsync(viewModel); return; }

        _navigationView.Navigate(mapa.PaginaDe(typeof(TViewModel)));
    }

    private async Task MostrarEntradaAsync(object viewModel)
    {
        shell.PaginaAtual = null;
        shell.Entrada = viewModel;
        if (viewModel is IAoMostrar aoMostrar) await aoMostrar.AoMostrarAsync();
    }
}
