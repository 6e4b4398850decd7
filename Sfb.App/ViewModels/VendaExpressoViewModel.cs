/*
 * View model for selling an express ticket, either for a first-class seat or for a sleeper
 * compartment. CarregarTrocosAsync loads the price table and the compartments. CalcularResumo uses
 * them to compute the price and pick a seat or compartment in _assento. It then rebuilds either
 * the carriage map or the compartment grid. The same _assento goes into the ticket. When the sale
 * is saved, it decides whether the updated carriage or the sold compartment is sent with it.
 */
using System.Collections.Generic;
using CommunityToolkit.Mvvm.ComponentModel;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Common;
using Sfb.Domain.Models;
using Sfb.Domain.Rules;

namespace Sfb.App.ViewModels;

/// <summary>
/// Fluxo de venda de um bilhete expresso. Inclui o mapa de camarotes e a
/// atribuição automática do lugar ou do camarote.
/// </summary>
public sealed partial class VendaExpressoViewModel : VendaPassageiroViewModelBase
{
    // O mapa de camarotes só aparece quando a classe escolhida é camarote e
    // existem camarotes; <c>ComboioNaViagem</c> é notificado com ele.
    [ObservableProperty, NotifyPropertyChangedFor(nameof(ComboioNaViagem))]
    private bool _mostrarCamarotes;
    /// <summary>
    /// The grid never has fewer columns than this, even when there are few compartments.
    /// </summary>
    private const int ColunasMinimas = 10;
    private const int LinhasCamarotes = 2;

    private IReadOnlyList<TrocoExpresso> _trocos = [];
    private IReadOnlyList<Camarote> _camarotes = [];
    /// <summary>
    /// Starts as sold out until the first CalcularResumo picks a seat or compartment.
    /// </summary>
    private AssentoExpresso _assento = AssentoExpresso.Esgotado;

    [ObservableProperty] private IReadOnlyList<LugarMapa> _camarotesMapa = [];
    [ObservableProperty] private string _camarotesResumo = "";
    [ObservableProperty] private int _colunasCamarotes = ColunasMinimas;

    public VendaExpressoViewModel(ServicosVenda servicos) : base(servicos) { }

    public override TipoBilhete Tipo => TipoBilhete.Expresso;

    protected override Task<IReadOnlyList<Opcao>> ClassesAsync()
        => Task.FromResult(Catalogos.ClassesExpresso);

    protected override async Task<bool> CarregarTrocosAsync()
    {
        _trocos = await Servicos.Geral.TrocosExpressoAsync();
        _camarotes = await Servicos.Geral.CamarotesAsync();
        // Succeeds only when there are express trocos and the base Tipos list is non-empty. An
        // empty compartment list is still accepted.
        return _trocos.Count > 0 && Tipos.Count > 0;
    }

    /// <summary>
    /// For each class, first class shows its free seats for the train and type. Every other class
    /// shows how many compartments are free.
    /// </summary>
    protected override IReadOnlyList<DetalheComboio> DetalhesComboio(Comboio comboio, TiposComboio tipo)
        => Classes.Select(c => c.Id != ClasseExpresso.PrimeiraClasse
            ? Linha("🛏\uFE0F", c.Nome, _camarotes.Count(k => k.Estado == Domain.Models.Camarote.Livre))
            : Linha("💺", c.Nome, Lugares.Livres(comboio, tipo, ClasseExpresso.PrimeiraClasse)))
            .ToList();

    protected override bool MapaCamarotesVisivel => MostrarCamarotes;

    private bool Camarote => Classe?.Id == ClasseExpresso.Camarote;

    protected override void CalcularResumo()
    {
        int classe = Classe?.Id ?? 0;
        Valor = Preco.Expresso(_trocos, Origem?.Id ?? 0, Destino?.Id ?? 0, classe, Fator);

        TiposComboio? tipo = TipoDe(Comboio);
        _assento = Lugares.Expresso(Comboio, tipo, _camarotes, classe);

        MapaCarruagem? mapa = null;
        // A carriage map is drawn only for a seat sale whose carriage and seat both parse as
        // integers. In every other case AtualizarMapa receives null.
        if (!Camarote
            && int.TryParse(_assento.Carruagem, out int carruagem)
            && int.TryParse(_assento.Lugar, out int lugar))
        {
            mapa = Lugares.Mapa(new Assento(carruagem, lugar), tipo, ClasseExpresso.PrimeiraClasse);
        }
        AtualizarMapa(mapa);
        AtualizarCamarotes();

        // Carruagem and Lugar mirror _assento. For a compartment, Lugar holds the compartment
        // name.
        Carruagem = _assento.Carruagem;
        Lugar = _assento.Lugar;
        AtualizarNumero();
    }

    private void AtualizarCamarotes()
    {
        // Setting this also notifies ComboioNaViagem. When it is false, the grid and summary are
        // cleared so no stale compartments remain.
        MostrarCamarotes = Camarote && _camarotes.Count > 0;
        if (!MostrarCamarotes)
        {
            CamarotesMapa = [];
            CamarotesResumo = "";
            return;
        }

        // Camarotes são numerados, não 1..N: o mapa mostra o nome de cada um.
        CamarotesMapa = _camarotes
            .Select(c =>
            {
                // The compartment shows as selected only when its name matches the chosen one and
                // a choice was actually made. Otherwise its stored state decides between free and
                // occupied.
                var estado = c.Nome == _assento.Lugar && _assento != AssentoExpresso.Esgotado
                    ? EstadoLugar.Selecionado
                    : c.Estado == Domain.Models.Camarote.Livre ? EstadoLugar.Livre : EstadoLugar.Ocupado;
                // O estado do camarote não fica só na cor: a dica escreve-o, para
                // que a leitura não dependa da visão das cores.
                return new LugarMapa(c.Nome, estado, Dica(Strings.CamaroteDica, c.Nome, estado), true);
            })
            .ToList();

        // Duas linhas, e colunas calculadas em vez de fixadas no código.
        ColunasCamarotes = Math.Max((CamarotesMapa.Count + LinhasCamarotes - 1) / LinhasCamarotes, ColunasMinimas);
        // Columns are the compartment count divided by two and rounded up, with a minimum of 10.
        // For example, 25 compartments gives (25+1)/2 = 13 columns, and 12 gives 6, which is
        // raised to 10.
        int livres = CamarotesMapa.Count(c => c.Estado != EstadoLugar.Ocupado);
        // The selected compartment is counted as free here. So with 20 compartments and 5
        // occupied, the summary shows 15 free and 5 occupied.
        CamarotesResumo = string.Format(Strings.VendaCamarotesResumo, livres, CamarotesMapa.Count - livres);
    }

    protected override IBilhete MontarBilhete(string numero) => new BilheteExpresso(
        0,
        numero,
        Hoje,
        DataViagemTexto,
        Valor,
        Passageiro.Trim(),
        _assento.Carruagem,
        _assento.Lugar,
        Conta?.Id ?? 0,
        TipoPagamento?.Nome ?? "",
        Servicos.Sessao.Atual?.Id ?? 0,
        Comboio?.Id ?? 0,
        Classe?.Nome ?? "",
        TipoPassageiro?.Nome ?? "",
        Horario?.Id ?? 0,
        Origem?.Id ?? 0,
        Destino?.Id ?? 0,
        Nacionalidade?.Id ?? 0,
        Viagem?.Id ?? 0,
        Pais.Trim(),
        Genero?.Nome ?? "Masculino");

    protected override Result Validar(IBilhete bilhete, bool? impressoraPronta)
        => ValidacaoVenda.Expresso((BilheteExpresso)bilhete);

    protected override Task<VendaRegistada> GuardarAsync(IBilhete bilhete)
    {
        // A seat sale saves the train's carriage state as computed by Lugares.AposVendaExpresso
        // from the chosen seat.
        if (!Camarote)
        {
            Comboio? carruagens = Lugares.AposVendaExpresso(Comboio, _assento);
            return Servicos.Vendas.GuardarAsync(bilhete, carruagens);
        }

        // A compartment sale must find the chosen compartment by its name. If it is not found, the
        // method throws instead of saving a ticket without a compartment.
        Camarote camarote = Lugares.CamaroteVendido(_camarotes, _assento.Lugar)
            ?? throw new InvalidOperationException(
                "Camarote " + _assento.Lugar + " não encontrado");
        return Servicos.Vendas.GuardarAsync(bilhete, camarote: camarote);
    }

    protected override Task ImprimirAsync(IBilhete bilhete, User operador)
        => Servicos.Impressora.ImprimirAsync(Impressao(bilhete, Carruagem, Lugar), operador);
}
