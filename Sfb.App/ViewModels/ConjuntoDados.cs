/*
 * Holds a table's fixed description (title, icon, optional step, columns, editing and toggle
 * flags, optional warning) together with a replaceable list of rows. Assigning a new list to
 * Linhas raises change notifications for both Linhas and Contagem, so a bound row-count label
 * stays current.
 */
using CommunityToolkit.Mvvm.ComponentModel;
using Wpf.Ui.Controls;

namespace Sfb.App.ViewModels;

/// <summary>Um conjunto de dados apresentado como tabela: título, ícone, passo, colunas e linhas.</summary>
public sealed partial class ConjuntoDados : ObservableObject
{
    [ObservableProperty]
    [NotifyPropertyChangedFor(nameof(Contagem))]
    private IReadOnlyList<LinhaDados> _linhas;

    public ConjuntoDados(string titulo, SymbolRegular icone, string? passo, IReadOnlyList<string> colunas)
    {
        Titulo = titulo;
        Icone = icone;
        Passo = passo;
        Colunas = colunas;
        _linhas = [];
    }

    public string Titulo { get; }

    public SymbolRegular Icone { get; }

    public string? Passo { get; }

    /// <summary>
    /// True only when a step was supplied to the constructor.
    /// </summary>
    public bool PodeAtualizar => Passo is not null;

    public bool Editavel { get; init; }

    public bool Alternavel { get; init; }

    public string? Aviso { get; init; }

    public bool TemAviso => Aviso is not null;

    public IReadOnlyList<string> Colunas { get; }

    /// <summary>
    /// Only exactly one row uses the singular text; 0 or 3 rows format the plural text with the
    /// count, e.g. 3 → Strings.GestaoRegistos with 3.
    /// </summary>
    public string Contagem => Linhas.Count != 1
        ? string.Format(Strings.GestaoRegistos, Linhas.Count)
        : Strings.GestaoRegisto;
}
