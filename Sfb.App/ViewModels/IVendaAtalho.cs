using CommunityToolkit.Mvvm.Input;

namespace Sfb.App.ViewModels;

/// <summary>ViewModel com um comando de venda que um atalho pode disparar.</summary>
public interface IVendaAtalho
{
    /// <summary>
    /// An async command, so a shortcut can await it and read IsRunning.
    /// </summary>
    IAsyncRelayCommand VenderCommand { get; }
}
