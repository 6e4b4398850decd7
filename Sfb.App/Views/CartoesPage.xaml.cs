/*
 * Hosts the cartoes page by setting its view model as the data context before loading the markup.
 */
using System.Windows.Controls;
using Sfb.App.ViewModels;

namespace Sfb.App.Views;

public partial class CartoesPage : Page
{
    public CartoesPage(CartoesViewModel viewModel)
    {
        DataContext = viewModel;
        InitializeComponent();
    }
}
