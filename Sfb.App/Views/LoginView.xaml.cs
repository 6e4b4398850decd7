/*
 * Login control code-behind that focuses the email field once loaded and lets Enter submit through
 * the view model's sign-in command.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Sfb.App.ViewModels;

namespace Sfb.App.Views;

public partial class LoginView : UserControl
{
    public LoginView()
    {
        InitializeComponent();
    }

    private void OnLoaded(object sender, RoutedEventArgs e)
    {
        CampoEmail.Focus();
    }

    private void OnPreviewKeyDown(object sender, KeyEventArgs e)
    {
        // Ignores any key other than Enter, and any data context that is not a LoginViewModel.
        if (e.Key != Key.Enter || DataContext is not LoginViewModel viewModel)
        {
            return;
        }

        if (viewModel.EntrarCommand.CanExecute(null))
        {
            viewModel.EntrarCommand.Execute(null);
        }
        // Enter is marked handled even when sign-in cannot execute, so the key is not processed
        // further.
        e.Handled = true;
    }
}
