/*
 * View model for selling a baggage ticket. The price comes from the chosen troco, class and
 * weight, and no seat is shown. CarregarListasAsync fills the three option lists and restores the
 * selections. Changes to troco, class or weight call Recalcular, and CalcularResumo sets Valor and
 * the ticket number. The same selections are then copied into the ticket that is built, validated
 * and saved, and into the printed record.
 */
using System.Collections.Generic;
using CommunityToolkit.Mvvm.ComponentModel;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Common;
using Sfb.Domain.Models;
using Sfb.Domain.Rules;

namespace Sfb.App.ViewModels;

/// <summary>
/// Fluxo de venda de um bilhete de bagagem. O preço depende do troco, da
/// classe e do peso em vez da viagem.
/// </summary>
public sealed partial class VendaBagagemViewModel : VendaViewModelBase
{
    /// <summary>
    /// Only Troco, Classe and Peso have change hooks below; changing Produto or Observacao does not
    /// trigger a recalculation.
    /// </summary>
    [ObservableProperty] private TrocoBagagem? _troco;
    [ObservableProperty] private ClasseBagagem? _classe;
    [ObservableProperty] private Produto? _produto;
    /// <summary>
    /// Null means no weight was entered; pricing and the ticket both treat it as 0.
    /// </summary>
    [ObservableProperty] private double? _peso;
    [ObservableProperty] private IReadOnlyList<TrocoBagagem> _trocos = [];
    [ObservableProperty] private IReadOnlyList<ClasseBagagem> _classes = [];
    [ObservableProperty] private IReadOnlyList<Produto> _produtos = [];
    [ObservableProperty] private string _observacao = "";

    public VendaBagagemViewModel(ServicosVenda servicos) : base(servicos) { }

    public override TipoBilhete Tipo => TipoBilhete.Bagagem;
    public override bool MostrarLugar => false;

    partial void OnTrocoChanged(TrocoBagagem? value) => Recalcular();
    partial void OnClasseChanged(ClasseBagagem? value) => Recalcular();
    partial void OnPesoChanged(double? value) => Recalcular();

    protected override async Task<bool> CarregarListasAsync()
    {
        // The lists load one after another, and each is assigned before the next await starts.
        Trocos = await Servicos.Geral.TrocosBagagemAsync();
        Classes = await Servicos.Geral.ClassesBagagemAsync();
        Produtos = await Servicos.Geral.ProdutosAsync();

        // An empty product list does not fail the load, because Produto can simply stay null.
        // Without any trocos or classes no price can be computed, so the load reports false.
        if (Trocos.Count == 0 || Classes.Count == 0) { return false; }

        // A primeira opção não é necessariamente a da base: honra-se a escolha
        // atual, se ainda existir, e só depois recorre-se à primeira da lista.
        Troco = Trocos.FirstOrDefault(t => t.Id == Troco?.Id) ?? Trocos[0];
        Classe = Classes.FirstOrDefault(c => c.Id == Classe?.Id) ?? Classes[0];

        // Unlike troco and class, this uses FirstOrDefault, so Produto stays null when the product
        // list is empty.
        Produto = Produtos.FirstOrDefault(p => p.Id == Produto?.Id) ?? Produtos.FirstOrDefault();

        return true;
    }

    protected override void CalcularResumo()
    {
        // A missing weight is priced as 0. Valor is set before AtualizarNumero runs.
        Valor = Preco.Bagagem(Troco, Peso ?? 0, Classe, Fator);
        AtualizarNumero();
    }

    /// <summary>
    /// The id is 0 and the date is today. Every missing selection becomes 0 or an empty string, so
    /// the ticket can always be built; rejecting incomplete data is left to Validar.
    /// </summary>
    protected override IBilhete MontarBilhete(string numero) => new BilheteBagagem(
        0,
        numero,
        Hoje,
        DataViagemTexto,
        Valor,
        Passageiro.Trim(),
        Peso ?? 0,
        Conta?.Id ?? 0,
        TipoPagamento?.Nome ?? "",
        Servicos.Sessao.Atual?.Id ?? 0,
        Comboio?.Id ?? 0,
        Classe?.Classe ?? "",
        TipoPassageiro?.Nome ?? "",
        Horario?.Id ?? 0,
        Troco?.Id ?? 0,
        Produto?.Id ?? 0);

    /// <summary>
    /// The printer state is not checked here. Only the baggage rules in ValidacaoVenda.Bagagem
    /// decide.
    /// </summary>
    protected override Result Validar(IBilhete bilhete, bool? impressoraPronta)
        => ValidacaoVenda.Bagagem((BilheteBagagem)bilhete);

    protected override Task<VendaRegistada> GuardarAsync(IBilhete bilhete)
        => Servicos.Vendas.GuardarAsync(bilhete);

    /// <summary>
    /// Mixes values from the saved ticket (number, passenger, price) with the current screen
    /// selections for the fields the ticket stores only as ids.
    /// </summary>
    private BilheteBagagemImpressao Impressao(IBilhete bilhete) => new(
        Numero: bilhete.Numero, Comboio: ComboioTexto, DataViagem: DataViagemTexto,
        Partida: Horario?.Hora ?? "", FormaPagamento: TipoPagamento?.Nome ?? "",
        Passageiro: bilhete.Passageiro, Valor: bilhete.Valor, Troco: Troco?.Troco ?? "",
        Produto: Produto?.Nome ?? "", Observacao: Observacao.Trim(),
        Classe: Classe?.Classe ?? "", Peso: Peso ?? 0, Movimento: MovimentoAtual);

    protected override Task ImprimirAsync(IBilhete bilhete, User operador)
        => Servicos.Impressora.ImprimirAsync(Impressao(bilhete), operador);
}
