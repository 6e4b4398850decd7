using System.Windows;
using System.Windows.Media;
using Sfb.App.ViewModels;
using Sfb.App.Views;
using Sfb.Domain.Abstractions;
using Sfb.Infrastructure.Printing;

namespace Sfb.App.Services;

/// <summary>
/// Em sandbox, o que iria para a impressora térmica aparece numa janela: os bytes ESC/POS são
/// lidos de volta para um talão e desenhados.
/// </summary>
public sealed class PreVisualizacaoImpressao(PreVisualizacaoImpressaoViewModel viewModel) : IPreVisualizacaoImpressao
{
    private PreVisualizacaoImpressaoWindow? _janela;

    public void Mostrar(byte[] dados, string documento, int larguraMm)
    {
        // A impressão pode chegar de outra thread; a janela vive na da interface.
        var dispatcher = Application.Current.Dispatcher;
        if (!dispatcher.CheckAccess())
        {
            dispatcher.Invoke(() => Mostrar(dados, documento, larguraMm));
            return;
        }

        var talao = EscPosInterpretador.Interpretar(dados, larguraMm);
        viewModel.Adicionar(new DocumentoPreVisualizado(
            documento,
            DateTime.Now.ToString("HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture),
            TalaoRenderer.Desenhar(talao, Brushes.Black),
            talao.Pontos));

        // Uma só janela: a que já está aberta recebe o documento novo e vem para a frente.
        if (_janela is null)
        {
            _janela = new PreVisualizacaoImpressaoWindow(viewModel) { Owner = Application.Current.MainWindow };
            _janela.Closed += (_, _) => _janela = null;
            _janela.Show();
        }
        else
        {
            _janela.Activate();
        }
    }
}
