/*
 * Passenger ticket sales, with a base view model and a regular-fare subclass. The base loads
 * stations, classes, nationalities and trip types, re-selects earlier choices by Id or falls back
 * to defaults, and reruns the calculation when origin, destination or class changes. The regular
 * subclass loads its fare table, prices the route, picks a seat and its map, then builds,
 * validates, saves and prints a BilheteRegular. Selections start null, so the summary and ticket
 * hold real choices only after CarregarListasAsync succeeds.
 */
using System.Globalization;
using CommunityToolkit.Mvvm.ComponentModel;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Common;
using Sfb.Domain.Models;
using Sfb.Domain.Rules;

namespace Sfb.App.ViewModels;

public abstract partial class VendaPassageiroViewModelBase : VendaViewModelBase
{
    [ObservableProperty] private IReadOnlyList<Estacao> _estacoes = [];
    [ObservableProperty] private Estacao? _origem;
    [ObservableProperty] private Estacao? _destino;
    [ObservableProperty] private IReadOnlyList<Opcao> _classes = [];
    [ObservableProperty] private Opcao? _classe;
    [ObservableProperty] private IReadOnlyList<Opcao> _nacionalidades = [];
    [ObservableProperty] private Opcao? _nacionalidade;
    [ObservableProperty] private IReadOnlyList<Opcao> _viagens = [];
    [ObservableProperty] private Opcao? _viagem;
    [ObservableProperty] private Opcao? _genero;
    [ObservableProperty] private string _pais = "Angola";

    protected VendaPassageiroViewModelBase(ServicosVenda servicos)
        : base(servicos)
    {
    }

    public override bool MostrarPercurso => true;
    public IReadOnlyList<Opcao> Generos => Catalogos.Generos;

    /// <summary>
    /// Returns false if stations, classes or the subclass fare data come back empty, and in that
    /// case no selection is changed. Otherwise each selection is matched by Id against the new
    /// list, so a reload keeps the user's choice on the new instances.
    /// </summary>
    protected override async Task<bool> CarregarListasAsync()
    {
        Estacoes = await Servicos.Geral.EstacoesAsync();
        Classes = await ClassesAsync();
        Nacionalidades = Catalogos.NacionalidadesOuPadrao(
            await Servicos.Geral.NacionalidadesAsync());
        Viagens = Catalogos.ViagensOuPadrao(await Servicos.Geral.ViagensAsync());
        var trocos = await CarregarTrocosAsync();
        if (Estacoes.Count == 0 || Classes.Count == 0 || !trocos)
            return false;

        // Falls back in order: the previous origin Id, then the configured station, then the first
        // station. For example, if the old origin had Id 3 and the new list contains Id 3, that
        // entry is kept.
        Origem = Estacoes.FirstOrDefault(e => e.Id == Origem?.Id)
            ?? Estacoes.FirstOrDefault(e => e.Id == Config?.EstacaoId)
            ?? Estacoes[0];
        Destino = Estacoes.FirstOrDefault(e => e.Id == Destino?.Id)
            ?? Estacoes[0];
        Classe = Classes.FirstOrDefault(c => c.Id == Classe?.Id) ?? Classes[0];
        Nacionalidade = Nacionalidades.FirstOrDefault(n => n.Id == Nacionalidade?.Id)
            ?? Nacionalidades[0];
        Viagem = Viagens.FirstOrDefault(v => v.Id == Viagem?.Id) ?? Viagens[0];
        // Gender is set only when unset, because Generos comes from a fixed catalog and is not
        // reloaded.
        Genero ??= Generos[0];
        if (string.IsNullOrWhiteSpace(Pais))
            Pais = "Angola";
        return true;
    }

    protected abstract Task<IReadOnlyList<Opcao>> ClassesAsync();
    protected abstract Task<bool> CarregarTrocosAsync();

    /// <summary>
    /// Null selections print as empty text. Carriage and seat arrive as already formatted strings.
    /// </summary>
    protected BilhetePassageiroImpressao Impressao(
        IBilhete bilhete,
        string carruagem,
        string lugar) => new(
            Tipo,
            bilhete.Numero,
            ComboioTexto,
            DataViagemTexto,
            Horario?.Hora ?? "",
            TipoPagamento?.Nome ?? "",
            bilhete.Passageiro,
            bilhete.Valor,
            Origem?.Nome ?? "",
            Destino?.Nome ?? "",
            carruagem,
            Classe?.Nome ?? "",
            lugar,
            TipoPassageiro?.Nome ?? "",
            Genero?.Nome ?? "",
            MovimentoAtual);

    /// <summary>
    /// Only these three selections trigger Recalcular. Nationality, trip and gender changes do not
    /// reprice.
    /// </summary>
    partial void OnOrigemChanged(Estacao? value) => Recalcular();
    partial void OnDestinoChanged(Estacao? value) => Recalcular();
    partial void OnClasseChanged(Opcao? value) => Recalcular();
}

public sealed class VendaRegularViewModel : VendaPassageiroViewModelBase
{
    /// <summary>
    /// The fare table is filled by CarregarTrocosAsync and read by Preco.Regular. The seat is
    /// Esgotado until CalcularResumo assigns one.
    /// </summary>
    private IReadOnlyList<TrocoPassageiro> _trocos = [];
    private Assento _assento = Assento.Esgotado;

    public VendaRegularViewModel(ServicosVenda servicos)
        : base(servicos)
    {
    }

    public override TipoBilhete Tipo => TipoBilhete.Regular;
    protected override bool VerificaImpressora => true;

    protected override Task<IReadOnlyList<Opcao>> ClassesAsync() =>
        Servicos.Geral.ClassesRegularAsync();

    protected override async Task<bool> CarregarTrocosAsync()
    {
        _trocos = await Servicos.Geral.TrocosPassageiroAsync();
        // The load also fails when Tipos is empty, even if fares loaded.
        return _trocos.Count > 0 && Tipos.Count > 0;
    }

    /// <summary>
    /// Adds one line per class, showing that class's free seats on the given train.
    /// </summary>
    protected override IReadOnlyList<DetalheComboio> DetalhesComboio(
        Comboio comboio,
        TiposComboio tipo) => Classes
            .Select(c => Linha("💺", c.Nome, Lugares.Livres(comboio, tipo, c.Id)))
            .ToList();

    /// <summary>
    /// Missing selections become Id 0 before pricing and seat lookup. The invariant culture keeps
    /// the carriage and seat digits unlocalized. AtualizarNumero runs last, after the seat is
    /// known.
    /// </summary>
    protected override void CalcularResumo()
    {
        var classeId = Classe?.Id ?? 0;
        Valor = Preco.Regular(
            _trocos,
            Origem?.Id ?? 0,
            Destino?.Id ?? 0,
            classeId,
            Fator);
        var tipo = TipoDe(Comboio);
        _assento = Lugares.Regular(Comboio, tipo, classeId);
        AtualizarMapa(Lugares.Mapa(_assento, tipo, classeId));
        Carruagem = _assento.Carruagem.ToString(CultureInfo.InvariantCulture);
        Lugar = _assento.Lugar.ToString(CultureInfo.InvariantCulture);
        AtualizarNumero();
    }

    /// <summary>
    /// Hoje fills both date fields. Gender defaults to "Masculino" when none is chosen.
    /// </summary>
    protected override IBilhete MontarBilhete(string numero) => new BilheteRegular(
        0,
        numero,
        Hoje,
        DataViagemTexto,
        Hoje,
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

    /// <summary>
    /// The cast holds because MontarBilhete always builds a BilheteRegular.
    /// </summary>
    protected override Result Validar(IBilhete bilhete, bool? impressoraPronta) =>
        ValidacaoVenda.Regular((BilheteRegular)bilhete, impressoraPronta);

    /// <summary>
    /// The post-sale seat state comes from _assento, so saving depends on CalcularResumo having
    /// chosen the seat being sold.
    /// </summary>
    protected override Task<VendaRegistada> GuardarAsync(IBilhete bilhete) =>
        Servicos.Vendas.GuardarAsync(
            bilhete,
            Lugares.AposVendaRegular(Comboio, Classe?.Id ?? 0, _assento),
            null);

    /// <summary>
    /// Prints the displayed Carriage and Lugar text rather than values re-read from the ticket.
    /// </summary>
    protected override Task ImprimirAsync(IBilhete bilhete, User operador) =>
        Servicos.Impressora.ImprimirAsync(
            Impressao(bilhete, Carruagem, Lugar),
            operador);
}
