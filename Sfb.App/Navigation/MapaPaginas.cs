using System.Windows.Controls;
using Sfb.App.ViewModels;

namespace Sfb.App.Navigation;

/// <summary>
/// Que página serve cada ViewModel. Só o MapaPaginas sabe disto.
/// </summary>
public sealed class MapaPaginas(IReadOnlyDictionary<Type, Type> paginas)
{
    /// <summary>
    /// Throws KeyNotFoundException for a ViewModel with no mapped page.
    /// </summary>
    public Type PaginaDe(Type viewModel) => paginas[viewModel];
}
