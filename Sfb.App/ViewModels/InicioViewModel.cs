using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using Sfb.App.Navigation;
using Sfb.App.Services;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;

namespace Sfb.App.ViewModels;

/// <summary>Um indicador (KPI) de vendas de um tipo de bilhete.</summary>
public sealed record KpiVendas(string Titulo, int Quant, double Valor);

/// <summary>
/// Página inicial do funcionário: estado do dispositivo, indicadores de vendas, lotes por
/// enviar e acesso rápido às três vendas.
/// </summary>
public sealed partial class InicioViewModel : PaginaViewModel
{
    private readonly IDispositivoService dispositivo;
    private readonly IRepositoryLocalBilhetes bilhetes;
    private readonly IRepositoryLocalEnvios envios;
    private readonly ISessaoOperador sessao;
    private readonly INavigationService navegacao;

    /// <summary>Estado actual do dispositivo.</summary>
    [ObservableProperty]
    private EstadoDispositivo _estadoDispositivo = EstadoDispositivo.SemLigacao;

    /// <summary>Os três indicadores de vendas, por tipo de bilhete.</summary>
    [ObservableProperty]
    private IReadOnlyList<KpiVendas> _kpis = Array.Empty<KpiVendas>();

    /// <summary>Lotes locais à espera de envio.</summary>
    [ObservableProperty]
    private int _lotesPorEnviar;

    /// <summary>Saudação com o nome do operador.</summary>
    [ObservableProperty]
    private string _saudacao = "";

    public InicioViewModel(
        IDispositivoService dispositivo,
        IRepositoryLocalBilhetes bilhetes,
        IRepositoryLocalEnvios envios,
        ISessaoOperador sessao,
        INavigationService navegacao)
    {
        this.dispositivo = dispositivo;
        this.bilhetes = bilhetes;
        this.envios = envios;
        this.sessao = sessao;
        this.navegacao = navegacao;
    }

    public override async Task CarregarAsync()
    {
        // With no current operator the greeting is formatted with an empty name.
        Saudacao = string.Format(Strings.InicioSaudacao, sessao.Atual?.Name ?? "");

        var kpis = new List<KpiVendas>();
        // Summaries are fetched one at a time in this order, which fixes the KPI order shown:
        // regular, express, baggage.
        foreach (var (tipo, titulo) in new (TipoBilhete, string)[]
                 {
                     (TipoBilhete.Regular, Strings.NavRegular),
                     (TipoBilhete.Expresso, Strings.NavExpresso),
                     (TipoBilhete.Bagagem, Strings.NavBagagem)
                 })
        {
            // An exception here ends loading early: Kpis keep their old value and Estado is never
            // set to Finish.
            var r = await bilhetes.ResumoAsync(tipo);
            kpis.Add(new KpiVendas(titulo, r.Quant, r.Valor));
        }
        // Assigned once after all three summaries, so the view sees a single complete change.
        Kpis = kpis;

        var pendentes = await envios.PorEnviarAsync();
        LotesPorEnviar = pendentes.Count;

        // Marked finished before the device check, so totals show without waiting on it; the
        // device state keeps its previous value, SemLigacao at first, until that call returns.
        Estado = ControllerState.Finish;

        EstadoDispositivo = await dispositivo.VerificarAsync();
    }

    [RelayCommand]
    private void AbrirRegular() => navegacao.NavegarPara<VendaRegularViewModel>();

    [RelayCommand]
    private void AbrirExpresso() => navegacao.NavegarPara<VendaExpressoViewModel>();

    [RelayCommand]
    private void AbrirBagagem() => navegacao.NavegarPara<VendaBagagemViewModel>();

    [RelayCommand]
    private void AbrirEnvios() => navegacao.NavegarPara<EnviosViewModel>();
}
