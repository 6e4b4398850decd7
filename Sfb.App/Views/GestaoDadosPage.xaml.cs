/*
 * Shows a data set in a grid whose columns are rebuilt from the view model's Selecionado set, and
 * switches between a two-pane layout and a compact one as the page width crosses a threshold. The
 * constructor builds the columns once and rebuilds them whenever Selecionado changes. A
 * double-click on the grid runs the edit command if it can execute. Entering edit mode moves focus
 * to the first text box in the edit panel.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Media;
using Sfb.App.ViewModels;

namespace Sfb.App.Views;

public partial class GestaoDadosPage : Page
{
    /// <summary>
    /// Last applied layout mode. It is null until the first resize, so the first call always
    /// applies a layout and later calls return early when the mode is unchanged.
    /// </summary>
    private bool? _compacto;

    public GestaoDadosPage(GestaoDadosViewModel viewModel)
    {
        DataContext = viewModel;
        InitializeComponent();
        CriarColunas(viewModel.Selecionado);
        viewModel.PropertyChanged += (_, e) =>
        {
            if (e.PropertyName == nameof(GestaoDadosViewModel.Selecionado))
            {
                CriarColunas(viewModel.Selecionado);
            }
        };
        SizeChanged += (_, _) => AplicarLargura();
        Grelha.MouseDoubleClick += (_, _) =>
        {
            if (viewModel.EditarCommand.CanExecute(null))
            {
                viewModel.EditarCommand.Execute(null);
            }
        };
        viewModel.PropertyChanged += (_, e) =>
        {
            if (e.PropertyName == nameof(GestaoDadosViewModel.Editando) && viewModel.Editando)
            {
                // Deferred to Loaded priority so the edit panel's controls are in the visual tree
                // before the text box search runs.
                Dispatcher.BeginInvoke(() => PrimeiroCampo(PainelEdicao)?.Focus(),
                    System.Windows.Threading.DispatcherPriority.Loaded);
            }
        };
    }

    /// <summary>
    /// Depth-first search of the visual tree that returns the first TextBox in child order, or null
    /// if there is none.
    /// </summary>
    private static TextBox? PrimeiroCampo(DependencyObject pai)
    {
        for (var i = 0; i < VisualTreeHelper.GetChildrenCount(pai); i++)
        {
            var filho = VisualTreeHelper.GetChild(pai, i);
            if (filho is TextBox encontrado)
            {
                return encontrado;
            }
            if (PrimeiroCampo(filho) is { } interno)
            {
                return interno;
            }
        }
        return null;
    }

    private void AplicarLargura()
    {
        // Uses the SfbCompactWidth resource when it is a double, otherwise 1100. For example, a
        // width of 900 against 1100 gives compact mode.
        var limite = TryFindResource("SfbCompactWidth") is double largura ? largura : 1100d;
        var compacto = ActualWidth < limite;
        if (_compacto == compacto)
        {
            return;
        }
        _compacto = compacto;
        CartaoLista.Visibility = compacto ? Visibility.Collapsed : Visibility.Visible;
        if (compacto)
        {
            ColunaLista.Width = new GridLength(0);
        }
        else
        {
            // A resource reference keeps the list column following SfbListPaneWidth whenever that
            // resource changes.
            ColunaLista.SetResourceReference(ColumnDefinition.WidthProperty, "SfbListPaneWidth");
        }
        Seletor.Visibility = compacto ? Visibility.Visible : Visibility.Collapsed;
        TituloDetalhe.Visibility = compacto ? Visibility.Collapsed : Visibility.Visible;
        IconeDetalhe.Visibility = compacto ? Visibility.Collapsed : Visibility.Visible;
        // In compact mode the toolbar moves to row 1, spans both columns and aligns left. In wide
        // mode it returns to row 0, column 1, aligned right.
        Grid.SetRow(Ferramentas, compacto ? 1 : 0);
        Grid.SetColumn(Ferramentas, compacto ? 0 : 1);
        Grid.SetColumnSpan(Ferramentas, compacto ? 2 : 1);
        Ferramentas.HorizontalAlignment = compacto ? HorizontalAlignment.Left : HorizontalAlignment.Right;
        if (compacto)
        {
            Ferramentas.SetResourceReference(MarginProperty, "SfbGapTop");
        }
        else
        {
            // Drops the local margin so the value from markup or style applies again.
            Ferramentas.ClearValue(MarginProperty);
        }
    }

    private void CriarColunas(ConjuntoDados? conjunto)
    {
        Grelha.Columns.Clear();
        if (conjunto is null)
        {
            return;
        }
        // Column i binds to element i of each row's Valores. The last column takes the remaining
        // width and the others size to their content.
        for (var i = 0; i < conjunto.Colunas.Count; i++)
        {
            Grelha.Columns.Add(new DataGridTextColumn
            {
                Header = conjunto.Colunas[i],
                Binding = new Binding($"{nameof(LinhaDados.Valores)}[{i}]"),
                Width = i == conjunto.Colunas.Count - 1
                    ? new DataGridLength(1, DataGridLengthUnitType.Star)
                    : DataGridLength.Auto
            });
        }
    }
}
