using System.Windows.Controls;
using Wpf.Ui.Abstractions;

namespace Sfb.App.Navigation;

/// <summary>
/// As páginas vêm do container, não são criadas no XAML: cada uma recebe os seus serviços.
/// </summary>
public sealed class PageProvider(IServiceProvider services) : INavigationViewPageProvider
{
    /// <summary>
    /// Returns null for a page type not registered in the container.
    /// </summary>
    public object? GetPage(Type pageType) => services.GetService(pageType);
}
