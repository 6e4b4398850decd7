/*
 * Hosts the home page by setting its view model as the data context before the markup loads.
 */
using System.Windows.Controls;
using Sfb.App.ViewModels;

namespace Sfb.App.Views;

public partial class InicioPage : Page
{
    public InicioPage(InicioViewModel viewModel)
    {
        DataContext = viewModel;
        InitializeComponent();
    }
}
