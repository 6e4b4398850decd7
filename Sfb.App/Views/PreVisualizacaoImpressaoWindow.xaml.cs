/*
 * Print preview window that binds to its view model before loading the markup and closes itself
 * when OnFechar is raised.
 */
using System.Windows;
using Sfb.App.ViewModels;
using Wpf.Ui.Controls;

namespace Sfb.App.Views;

public partial class PreVisualizacaoImpressaoWindow : FluentWindow
{
    public PreVisualizacaoImpressaoWindow(PreVisualizacaoImpressaoViewModel viewModel)
    {
        DataContext = viewModel;
        InitializeComponent();
    }

    private void OnFechar(object sender, RoutedEventArgs e)
    {
        Close();
    }
}
