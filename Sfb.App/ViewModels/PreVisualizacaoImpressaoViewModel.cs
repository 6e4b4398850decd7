using System.Collections.ObjectModel;
using System.Windows.Media;
using CommunityToolkit.Mvvm.Input;

namespace Sfb.App.ViewModels;

/// <summary>Um documento de impressão já renderizado para pré-visualização.</summary>
public sealed record DocumentoPreVisualizado(
    string Titulo,
    string Hora,
    ImageSource Imagem,
    double Largura);

/// <summary>
/// ViewModel da aba "Pré-visualização de Impressão": lista dos últimos documentos
/// impressos, limitada aos últimos <see cref="Maximo"/>.
/// </summary>
public sealed partial class PreVisualizacaoImpressaoViewModel
{
    /// <summary>Documentos visíveis no máximo.</summary>
    public const int Maximo = 30;

    /// <summary>Documentos da pré-visualização, o mais recente primeiro.</summary>
    public ObservableCollection<DocumentoPreVisualizado> Documentos { get; } = [];

    /// <summary>
    /// Regista um documento impresso (mais recente primeiro); o mais antigo sai
    /// quando passa <see cref="Maximo"/>.
    /// </summary>
    public void Adicionar(DocumentoPreVisualizado documento)
    {
        // Inserting at index 0 keeps the newest first, so the trim below only ever drops from the
        // end.
        Documentos.Insert(0, documento);
        while (Documentos.Count > Maximo)
        {
            // The last item is the oldest. With 30 documents, a 31st goes in at index 0 and the
            // one at index 30 is removed.
            Documentos.RemoveAt(Documentos.Count - 1);
        }
    }

    /// <summary>Limpa a pré-visualização — não toca no histórico da base de dados.</summary>
    [RelayCommand]
    private void Limpar() => Documentos.Clear();
}
