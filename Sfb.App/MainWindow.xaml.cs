using System.Windows;
using Sfb.App.Navigation;
using Sfb.App.ViewModels;
using Wpf.Ui;
using Wpf.Ui.Abstractions;

namespace Sfb.App;

public partial class MainWindow : Wpf.Ui.Controls.FluentWindow
{
    public MainWindow(MainWindowViewModel viewModel, Navigation.NavigationService navegacao,
        INavigationViewPageProvider paginas, IContentDialogService dialogos, ISnackbarService snackbars)
    {
        // Set before InitializeComponent so bindings resolve on first load.
        DataContext = viewModel;
        InitializeComponent();

        // The page provider must be set before the NavigationView is handed to the navigation
        // service.
        Navegacao.SetPageProviderService(paginas);
        navegacao.DefinirNavigationView(Navegacao);

        // O NavigationView cria a página pelo PageProvider ao navegar; é por este evento que
        // o NavigationService fica com a página atual.
        Navegacao.Navigated += async (_, e) =>
            await navegacao.PaginaMostradaAsync((e.Page as FrameworkElement)?.DataContext);

        dialogos.SetDialogHost(Dialogos);
        snackbars.SetSnackbarPresenter(Snackbars);

        // Atalhos de modo de venda: F2, F3 e F4, sem modificadores, abrem Venda Regular,
        // Venda Expresso e Venda Bagagem. Tratados no preview, para chegarem à janela antes
        // de um controlo com foco consumir a tecla.
        PreviewKeyDown += (_, e) =>
        {
            var comando = e.Key switch
            {
                System.Windows.Input.Key.F2 => viewModel.AbrirRegularCommand,
                System.Windows.Input.Key.F3 => viewModel.AbrirExpressoCommand,
                System.Windows.Input.Key.F4 => viewModel.AbrirBagagemCommand,
                _ => null,
            };
            // Shift+F2 and similar keys are ignored and not marked handled, so controls still
            // receive them.
            if (comando is null || System.Windows.Input.Keyboard.Modifiers != System.Windows.Input.ModifierKeys.None)
                return;
            comando.Execute(null);
            e.Handled = true;
        };

        // Menu aberto por defeito em janelas largas; em janelas estreitas fecha-o (ícones)
        // e deixa o conteúdo com o maior espaço possível.
        SizeChanged += (_, _) =>
        {
            // Compared with 1200: a width of 1199 closes the menu, 1200 opens it.
            var largo = ActualWidth >= LarguraMenuAberto;
            // Acts only when crossing the threshold, so a pane the operator toggles stays as set.
            // _largo starts null, so the first event always applies.
            if (largo == _largo) return;
            _largo = largo;
            Navegacao.IsPaneOpen = largo;
        };
    }

    private const double LarguraMenuAberto = 1200;
    private bool? _largo;
}
