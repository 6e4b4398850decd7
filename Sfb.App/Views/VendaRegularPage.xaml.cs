/*
 * Hosts the regular sale page by setting its view model as the data context before loading the
 * markup.
 */
using System.Windows.Controls;
using Sfb.App.ViewModels;
using Wpf.Ui.Controls;

namespace Sfb.App.Views;

public partial class VendaRegularPage : Page
{
    public VendaRegularPage(VendaRegularViewModel viewModel)
    {
        DataContext = viewModel;
        InitializeComponent();
    }
}
