/*
 * Holds the editable state for the management edit dialogs: one dialog edits a baggage class price
 * and the other edits a train's carriages and seats for each class. Each constructor copies the
 * current model into string fields that the view can bind to. Atual keeps the original object.
 * Erro is an observable message slot shared by both dialogs. The train dialog builds three
 * ClasseComboioEdicao rows, one for each of classes 1 to 3.
 */
using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using Sfb.Domain.Common;
using Sfb.Domain.Models;

namespace Sfb.App.ViewModels;

/// <summary>Raiz dos diálogos de edição da gestão (classes e comboios).</summary>
public abstract partial class EdicaoDados : ObservableObject
{
    public abstract string Titulo { get; }
    public abstract string Ajuda { get; }

    [ObservableProperty]
    private string _erro = "";
}

/// <summary>Edição do preço de uma classe de bagagem.</summary>
public sealed partial class EdicaoClasseBagagem : EdicaoDados
{
    public EdicaoClasseBagagem(ClasseBagagem atual)
    {
        Atual = atual;
        _classe = atual.Classe;
        // The decimal is turned into display text here; nothing in this class parses it back.
        _valor = Formato.Decimal(atual.Valor);
    }

    public ClasseBagagem Atual { get; }
    public override string Titulo => Strings.GestaoEditarTitulo;
    public override string Ajuda => Strings.GestaoEditarAjuda;

    [ObservableProperty]
    private string _classe;

    [ObservableProperty]
    private string _valor;
}

/// <summary>Edição dos lugares de um comboio.</summary>
public sealed partial class EdicaoComboio : EdicaoDados
{
    public EdicaoComboio(Comboio atual, TiposComboio? tipos)
    {
        Atual = atual;
        Tipos = tipos;
        // When tipos is null, every row gets 0 per carriage, so its Maximo stays empty.
        Classes =
        [
            new(1, atual.Carruagem1, atual.Lugar1, tipos?.Lugarclasse1 ?? 0),
            new(2, atual.Carruagem2, atual.Lugar2, tipos?.Lugarclasse2 ?? 0),
            new(3, atual.Carruagem3, atual.Lugar3, tipos?.Lugarclasse3 ?? 0)
        ];
    }

    public Comboio Atual { get; }
    public TiposComboio? Tipos { get; }
    public override string Titulo => string.Format(Strings.GestaoEditarComboioTitulo, Atual.Numero);
    public override string Ajuda => Strings.GestaoEditarComboioAjuda;

    public IReadOnlyList<ClasseComboioEdicao> Classes { get; }
}

/// <summary>Uma classe do comboio em edição (carruagem e lugares).</summary>
public sealed partial class ClasseComboioEdicao : ObservableObject
{
    public ClasseComboioEdicao(int classe, int carruagem, int lugar, int porCarruagem)
    {
        Titulo = string.Format(Strings.GestaoClasseN, classe);
        // Only a positive count gives a label, so 0 or a negative value shows no maximum.
        Maximo = porCarruagem > 0 ? string.Format(Strings.GestaoMaxPorCarruagem, porCarruagem) : "";
        // The int is stored as text for binding and is not checked here.
        _carruagem = carruagem.ToString();
        _lugar = lugar.ToString();
    }

    public string Titulo { get; }
    public string Maximo { get; }

    [ObservableProperty]
    private string _carruagem;

    [ObservableProperty]
    private string _lugar;
}
