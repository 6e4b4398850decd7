/*
 * Install control code-behind whose PIN key handler turns Enter into the view model's next-step
 * command.
 */
using System.Windows.Controls;
using System.Windows.Input;
using Sfb.App.ViewModels;

namespace Sfb.App.Views;

public partial class InstallView : UserControl
{
    public InstallView()
    {
        InitializeComponent();
    }

    private void OnPinPreviewKeyDown(object sender, KeyEventArgs e)
    {
        // Other keys, or a data context that is not an InstallViewModel, pass through untouched.
        if (e.Key != Key.Enter || DataContext is not InstallViewModel viewModel)
        {
            return;
        }

        if (viewModel.SeguinteCommand.CanExecute(null))
        {
            viewModel.SeguinteCommand.Execute(null);
        }
        // Enter is marked handled even when the command cannot run, so it goes no further.
        e.Handled = true;
    }
}
