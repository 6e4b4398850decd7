using System.Text.Json.Nodes;
using Sfb.App.Services;
using CommunityToolkit.Mvvm.Input;
using CommunityToolkit.Mvvm.ComponentModel;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Common;
using Sfb.Domain.Models;

namespace Sfb.App.ViewModels;

/// <summary>Gestão da venda local de um tipo de transporte: relatório, manifesto e fecho de caixa.</summary>
public sealed partial class RelatoriosViewModel : PaginaViewModel
{
    private readonly IRepositoryLocalBilhetes bilhetes;
    private readonly IRepositoryGeral geral;
    private readonly IPdfPreview pdf;
    private readonly IAbrirFicheiro ficheiros;
    private readonly IDialogService dialogos;
    private readonly FechoApp fecho;
    private readonly INotificacoes notificacoes;
    private readonly ILogWriter log;

    /// <summary>As vendas do tipo seleccionado, tal como vêm do caixa local — a fonte do manifesto e do fecho.</summary>
    private IReadOnlyList<JsonObject> _rows = [];
    private IReadOnlyList<LinhaVenda> _todas = [];
    /// <summary>Muda em cada carregamento, para um carregamento anterior não repor as vendas de outro tipo.</summary>
    private int _carga;

    /// <summary>O tipo de transporte do relatório: corre sozinho a carregar as vendas desse tipo.</summary>
    [ObservableProperty] private OpcaoTipo _opcaoTipo = Rotulos.Tipos[0];
    [ObservableProperty] private string _filtro = "";
    [ObservableProperty] private string _formaPagamento;
    [ObservableProperty] private IReadOnlyList<LinhaVenda> _linhas = [];
    [ObservableProperty] private int _quant;
    [ObservableProperty] private double _total;

    public RelatoriosViewModel(IRepositoryLocalBilhetes bilhetes, IRepositoryGeral geral, IPdfPreview pdf,
        IAbrirFicheiro ficheiros, IDialogService dialogos, FechoApp fecho,
        INotificacoes notificacoes, ILogWriter log)
    {
        this.bilhetes = bilhetes;
        this.geral = geral;
        this.pdf = pdf;
        this.ficheiros = ficheiros;
        this.dialogos = dialogos;
        this.fecho = fecho;
        this.notificacoes = notificacoes;
        this.log = log;
        // "Todas", mais cada forma de pagamento do catálogo.
        FormasPagamento = [Strings.RelatoriosTodas, .. Catalogos.TiposPagamento.Select(t => t.Nome)];
        // Assigned to the field so the change handler, and with it Filtrar, does not run during
        // construction.
        _formaPagamento = Strings.RelatoriosTodas;
    }

    public IReadOnlyList<OpcaoTipo> Tipos => Rotulos.Tipos;
    public TipoBilhete Tipo => OpcaoTipo.Tipo;
    public IReadOnlyList<string> FormasPagamento { get; }

    public bool Bagagem => Tipo == TipoBilhete.Bagagem;

    partial void OnOpcaoTipoChanged(OpcaoTipo value)
    {
        OnPropertyChanged(nameof(Tipo));
        OnPropertyChanged(nameof(Bagagem));
        // CarregarAsync catches its own errors and reports them through Estado, so the discarded
        // task only raises if notifying the commands throws.
        _ = CarregarAsync();
    }

    partial void OnFiltroChanged(string value) => Filtrar();

    partial void OnFormaPagamentoChanged(string value) => Filtrar();

    protected override void AtualizarComandos()
    {
        FecharVendasCommand.NotifyCanExecuteChanged();
        ManifestoCommand.NotifyCanExecuteChanged();
    }

    public override async Task CarregarAsync()
    {
        var carga = ++_carga;
        Estado = ControllerState.Loading;
        try
        {
            // O comboio de cada venda resolve-se pelo Id para o seu número.
            var cfg = await geral.ComboiosAsync();
            // ToDictionary throws on a repeated train Id, which sends the load to the Error state.
            var comboios = cfg.ToDictionary(c => c.Id, c => c.Numero.ToString(System.Globalization.CultureInfo.InvariantCulture));
            var rows = await bilhetes.ListarAsync(Tipo);
            // The type may have changed while this load ran; the newer load then sets the sales.
            if (carga != _carga) return;
            _rows = rows;
            // A sale whose comboio_id is missing or unknown shows the raw comboio_id text in place
            // of a train number.
            _todas = _rows.Select(r => new LinhaVenda(
                Json.Texto(r["numero"]), Json.Texto(r["passageiro"]),
                Json.Texto(r["formapagamento"]),
                comboios.GetValueOrDefault(Json.Inteiro(r["comboio_id"]) ?? 0, Json.Texto(r["comboio_id"])),
                Json.Texto(r["classe"]), Json.Numero(r["valor"]) ?? 0,
                Json.Texto(r["dataviagem"]),
                Tipo == TipoBilhete.Bagagem
                    ? Formato.Decimal(Json.Numero(r["peso"]) ?? 0) + " kg"
                    : Json.Texto(r["carruagem"]) + " / " + Json.Texto(r["lugar"]))).ToList();
            // Runs before Estado is set, so the count and total already describe the new rows when
            // the state changes.
            Filtrar();
            Estado = _todas.Count == 0 ? ControllerState.Empty : ControllerState.Finish;
        }
        catch (Exception ex)
        {
            if (carga != _carga) return;
            _rows = [];
            _todas = [];
            Filtrar();
            MensagemErro = ex.Message;
            Estado = ControllerState.Error;
        }
        // Runs after a failure too. _rows is then empty, and the commands are re-evaluated
        // against it.
        FecharVendasCommand.NotifyCanExecuteChanged();
        ManifestoCommand.NotifyCanExecuteChanged();
    }

    /// <summary>Filtra pela forma de pagamento e por um campo livre sobre o Bilhete e o Passageiro,
    /// que aceita qualquer parte do texto.</summary>
    private void Filtrar()
    {
        // A filter of only spaces shows every line.
        var texto = Filtro.Trim();
        // Strings.RelatoriosTodas is the no-filter value, so no catalogue payment name may equal
        // it, or that method could not be filtered on.
        Linhas = _todas.Where(l => FormaPagamento == Strings.RelatoriosTodas || l.FormaPagamento == FormaPagamento)
            .Where(l => texto.Length == 0
                || l.Numero.Contains(texto, StringComparison.OrdinalIgnoreCase)
                || l.Passageiro.Contains(texto, StringComparison.OrdinalIgnoreCase)).ToList();
        Quant = Linhas.Count;
        // Counts only the visible lines. For example, two filtered sales of 500 and 250 give a
        // total of 750.
        Total = Linhas.Sum(l => l.Valor);
    }

    /// <summary>
    /// Gated on _rows, not Linhas, because the manifest and the closing always act on every sale of
    /// the type, whatever filter is showing.
    /// </summary>
    private bool TemVendas() => !Ocupado && _rows.Count > 0;

    /// <summary>Gera o PDF de manifesto das vendas do tipo seleccionado e abre-o no leitor associado.</summary>
    [RelayCommand(CanExecute = nameof(TemVendas))]
    private async Task ManifestoAsync()
    {
        try { ficheiros.Abrir(await pdf.ManifestoAsync(Tipo, _rows)); }
        catch (Exception ex)
        {
            await log.LogAsync("Relatórios/PDF", ex.Message, true);
            notificacoes.Erro(Strings.PdfFalhou, ex.Message);
        }
    }

    [RelayCommand(CanExecute = nameof(TemVendas))]
    private async Task FecharVendasAsync()
    {
        // Summed from _rows rather than taken from Total, since Total covers only the filtered
        // lines and the closing covers all sales of the type.
        var total = Formato.Kz(_rows.Sum(r => Json.Numero(r["valor"]) ?? 0));
        if (!await dialogos.ConfirmarAsync(Strings.FechoConfirmarTitulo,
                string.Format(Strings.FechoConfirmarMensagem, _rows.Count, Rotulos.Tipo(Tipo), total), Strings.FechoConfirmar))
            return;
        // Ocupado bloqueia os comandos enquanto o fecho corre.
        Ocupado = true;
        try { await fecho.FecharAsync(Tipo, _rows); }
        catch (Exception ex)
        {
            await log.LogAsync("Fecho", $"Falha no fecho {Tipo.Api()}: {ex.Message}", true);
            notificacoes.Erro(Strings.FechoFalhou, ex.Message);
        }
        finally { Ocupado = false; }
        // Reloads after both success and failure, so _rows and the command state match whatever
        // remains in the local till.
        await CarregarAsync();
    }
}

/// <summary>Uma opção de transporte para os ComboBox do separador.</summary>
public sealed record OpcaoTipo(TipoBilhete Tipo, string Nome);

/// <summary>Rótulos localizados dos tipos de bilhete e dos estados.</summary>
public static class Rotulos
{
    /// <summary>
    /// Every TipoBilhete passed to Tipo() needs an entry here, or First throws. The first entry is
    /// the type the screen opens on.
    /// </summary>
    public static IReadOnlyList<OpcaoTipo> Tipos { get; } =
    [
        new(TipoBilhete.Regular, Strings.NavRegular),
        new(TipoBilhete.Expresso, Strings.NavExpresso),
        new(TipoBilhete.Bagagem, Strings.NavBagagem),
    ];

    /// <summary>O rótulo do tipo de transporte, a partir das <c>Tipos</c> já localizadas.</summary>
    public static string Tipo(TipoBilhete tipo) => Tipos.First(t => t.Tipo == tipo).Nome;

    /// <summary>O estado do envio ao backend.</summary>
    public static string Estado(EstadoEnvio estado) => estado switch
    {
        EstadoEnvio.Enviado => Strings.EstadoEnviado,
        EstadoEnvio.Erro => Strings.EstadoErro,
        _ => Strings.EstadoPendente,
    };

    /// <summary>A cor da pastilha do estado.</summary>
    public static Controls.EstadoPill Pill(EstadoEnvio estado) => estado switch
    {
        EstadoEnvio.Enviado => Controls.EstadoPill.Sucesso,
        EstadoEnvio.Erro => Controls.EstadoPill.Erro,
        _ => Controls.EstadoPill.Aviso,
    };

    /// <summary>
    /// Any state other than validated or rejected reads as pending, and Pill below does the same.
    /// </summary>
    public static string Estado(EstadoDeposito estado) => estado switch
    {
        EstadoDeposito.Validado => Strings.EstadoValidado,
        EstadoDeposito.Rejeitado => Strings.EstadoRejeitado,
        _ => Strings.EstadoPendente,
    };

    public static Controls.EstadoPill Pill(EstadoDeposito estado) => estado switch
    {
        EstadoDeposito.Validado => Controls.EstadoPill.Sucesso,
        EstadoDeposito.Rejeitado => Controls.EstadoPill.Erro,
        _ => Controls.EstadoPill.Aviso,
    };
}
