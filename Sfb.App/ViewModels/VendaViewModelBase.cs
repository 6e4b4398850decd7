/*
 * Base view model for ticket-sale windows. It loads the configuration, train types, the trains
 * filtered for the ticket type, schedules and accounts, then lets the operator pick a train before
 * filling a form whose price is recalculated as the inputs change. Subclasses fill in the abstract
 * hooks: extra lists, the price summary, building, validating, saving and printing the ticket.
 * VenderAsync calls these hooks in a fixed order: optional printer check, validation, optional
 * card debit, save, card-movement record, log, print, reload. The card payment type is offered
 * only when the card service reports it is available.
 */
using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Cartoes;
using Sfb.Domain.Common;
using Sfb.Domain.Models;
using Sfb.Domain.Rules;

namespace Sfb.App.ViewModels;

/// <summary>
/// Montagem comum das janelas de venda: o comboio vem de uma lista filtrada
/// pelos tipos do bilhete e o preço calcula-se em directo.
/// </summary>
public abstract partial class VendaViewModelBase : PaginaViewModel, IVendaAtalho
{
    /// <summary>
    /// Log category for every card-related entry: debits, refusals and movements that could not be
    /// stored.
    /// </summary>
    public const string CategoriaCartao = "Passe Electronico";

    /// <summary>
    /// Payment types with the card option removed. It is used as the initial list and whenever the
    /// card service is missing or unavailable.
    /// </summary>
    private static readonly IReadOnlyList<Opcao> SemCartao =
        [.. Catalogos.TiposPagamento.Where(t => t.Id != PagamentoCartao.TipoPagamentoId)];

    /// <summary>
    /// Every list and string starts empty rather than null, so bindings have a value before
    /// CarregarAsync fills them.
    /// </summary>
    protected VendaViewModelBase(ServicosVenda servicos)
    {
        Servicos = servicos;
        Tipos = [];
        comboios = [];
        cartoesComboio = [];
        comboioDescricao = "";
        dataViagem = DateTime.Today;
        horarios = [];
        passageiro = "";
        // The card option is withheld until CarregarAsync confirms through CartaoDisponivelAsync
        // that the service answers.
        tiposPagamento = SemCartao;
        contas = [];
        carruagem = "";
        lugar = "";
        numero = "";
        erroValor = "";
        erroPassageiro = "";
        erroLugar = "";
        erroGeral = "";
        filasLugares = [];
        mapaResumo = "";
    }

    /// <summary>
    /// Subclasses that show a compartment map override this to true, which makes ComboioNaViagem
    /// false.
    /// </summary>
    protected virtual bool MapaCamarotesVisivel => false;

    public abstract TipoBilhete Tipo { get; }

    protected ServicosVenda Servicos { get; }

    /// <summary>Preenche as listas específicas de cada venda.</summary>
    protected abstract Task<bool> CarregarListasAsync();
    /// <summary>
    /// Called only through Recalcular, after the value and seat errors have been cleared.
    /// </summary>
    protected abstract void CalcularResumo();
    /// <summary>
    /// VenderAsync calls this twice: first with the form's number for validation, then with the
    /// number returned by GuardarAsync for printing.
    /// </summary>
    protected abstract IBilhete MontarBilhete(string numero);
    /// <param name="impressoraPronta">se a impressora está pronta;
    /// <c>null</c> quando a venda não a verifica.</param>
    protected abstract Result Validar(IBilhete bilhete, bool? impressoraPronta);
    /// <summary>
    /// The returned number is the one logged, printed and linked to the card movement, even if it
    /// differs from the form's Numero.
    /// </summary>
    protected abstract Task<VendaRegistada> GuardarAsync(IBilhete bilhete);
    /// <summary>
    /// An exception here does not undo the sale; VenderAsync only warns about it.
    /// </summary>
    protected abstract Task ImprimirAsync(IBilhete bilhete, User operador);

    protected Config? Config { get; private set; }
    protected IReadOnlyList<TiposComboio> Tipos { get; private set; }

    /// <summary>
    /// Both flags are computed, so AtualizarComandos raises their change notifications by hand.
    /// </summary>
    public bool MostrarEscolha => Pronto && Passo == PassoVenda.Comboio;
    public bool MostrarFormulario => Pronto && Passo == PassoVenda.Formulario;
    public IReadOnlyList<Opcao> TiposPassageiro => Catalogos.TiposPassageiro;

    /// <summary>
    /// Holds the card debit of the sale in progress. It is reset at the start of each VenderAsync
    /// and stays null for non-card payments.
    /// </summary>
    protected MovimentoCartao? MovimentoAtual { get; private set; }

    // ── Escolher o comboio ─────────────────────────────────────────────────
    // O operador escolhe primeiro o comboio e só depois preenche o formulário.

    [ObservableProperty] private PassoVenda passo;

    /// <summary>
    /// ComboioNaViagem depends on this flag, so a change to it also notifies that property.
    /// </summary>
    [ObservableProperty]
    [NotifyPropertyChangedFor(nameof(ComboioNaViagem))]
    private bool mostrarMapa;

    /// <summary>Os comboios do bilhete, já filtrados pelos seus tipos de comboio.</summary>
    [ObservableProperty] private IReadOnlyList<Comboio> comboios;
    [ObservableProperty] private IReadOnlyList<CartaoComboio> cartoesComboio;
    [ObservableProperty] private Comboio? comboio;
    [ObservableProperty] private string comboioDescricao;
    [ObservableProperty] private DateTime dataViagem;
    [ObservableProperty] private IReadOnlyList<Horario> horarios;
    [ObservableProperty] private Horario? horario;
    [ObservableProperty] private string passageiro;
    /// <summary>
    /// Starts null despite its type; the first CarregarAsync assigns the first passenger type, and
    /// later loads keep whatever was chosen.
    /// </summary>
    [ObservableProperty] private Opcao tipoPassageiro = null!;
    [ObservableProperty] private IReadOnlyList<Opcao> tiposPagamento;
    [ObservableProperty] private Opcao? tipoPagamento;
    [ObservableProperty] private IReadOnlyList<Conta> contas;
    [ObservableProperty] private Conta? conta;

    /// <summary>Preço calculado em directo.</summary>
    [ObservableProperty] private double valor;
    [ObservableProperty] private string carruagem;
    [ObservableProperty] private string lugar;
    [ObservableProperty] private string numero;
    [ObservableProperty] private string erroValor;
    [ObservableProperty] private string erroPassageiro;
    [ObservableProperty] private string erroLugar;
    [ObservableProperty] private string erroGeral;

    /// <summary>Mapa dos lugares da carruagem, em filas de quatro lugares:
    /// dois de cada lado.</summary>
    [ObservableProperty] private IReadOnlyList<FilaLugares> filasLugares;
    [ObservableProperty] private string mapaResumo;
    /// <summary>
    /// The train summary is shown only when neither the seat map nor the compartment map is
    /// visible.
    /// </summary>
    public bool ComboioNaViagem => !MostrarMapa && !MapaCamarotesVisivel;

    public virtual bool MostrarLugar => true;

    public virtual bool MostrarPercurso => false;

    /// <summary>
    /// Each time the page is shown, it returns to the train choice, whatever step was left open.
    /// </summary>
    public override Task AoMostrarAsync()
    {
        Passo = PassoVenda.Comboio;
        return base.AoMostrarAsync();
    }

    // ── Carregamento ───────────────────────────────────────────────────────

    public override async Task CarregarAsync()
    {
        // Loads everything in sequence and ends in one of three states: Empty, Finish or Error.
        Estado = ControllerState.Loading;
        try
        {
            Config = await Servicos.Configs.LerAsync();
            // The chosen train's id is kept so that, after the reload, the same train is selected
            // again if it is still in the filtered list.
            var comboioId = Comboio?.Id;

            Tipos = await Servicos.Geral.TiposComboioAsync();
            Comboios = ComboiosVenda.Para(
                Tipo, await Servicos.Geral.ComboiosAsync(), Tipos);
            Horarios = await Servicos.Geral.HorariosAsync();
            Contas = await Servicos.Geral.ContasAsync();
            // Any empty list, or a subclass load that fails, ends the load as Empty. This also
            // guards the [0] indexing further down.
            if (!await CarregarListasAsync() || Comboios.Count == 0
                || Horarios.Count == 0 || Contas.Count == 0)
            {
                Estado = ControllerState.Empty;
                return;
            }

            CartoesComboio = [.. Comboios.Select(CriarCartao)];
            // If the previous train is no longer offered, Comboio becomes null and the operator is
            // sent back to the train choice.
            Comboio = Comboios.FirstOrDefault(c => c.Id == comboioId);
            if (Comboio is null) Passo = PassoVenda.Comboio;
            // Keeps the previous schedule by id and otherwise takes the first one. For example, if
            // schedule 7 was chosen and the reload has ids 3 and 7, schedule 7 stays selected; if
            // only 3 is left, 3 is chosen.
            Horario = Horarios.FirstOrDefault(h => h.Id == Horario?.Id) ?? Horarios[0];
            Conta = Contas.FirstOrDefault(c => c.Id == Conta?.Id) ?? Contas[0];
            // ??= keeps the operator's passenger type across reloads, including the reload that
            // follows each sale.
            TipoPassageiro ??= TiposPassageiro[0];
            TiposPagamento = await CartaoDisponivelAsync()
                ? Catalogos.TiposPagamento
                : SemCartao;
            // If card payment was selected but the service is now unavailable, the id is no longer
            // in the list and the first type is chosen instead.
            TipoPagamento = TiposPagamento.FirstOrDefault(t => t.Id == TipoPagamento?.Id)
                            ?? TiposPagamento[0];
            LimparErros();
            // Runs after every selection is restored, so the summary is computed from the final
            // train, passenger type and schedule.
            Recalcular();
            Estado = ControllerState.Finish;
        }
        catch (Exception ex)
        {
            // The failure is shown on the page and logged with the error flag; the lists already
            // assigned before the exception are kept.
            MensagemErro = ex.Message;
            Estado = ControllerState.Error;
            await Servicos.Log.LogAsync("Venda",
                $"Falha ao carregar os dados da venda {Tipo.Api()}: {ex.Message}", true);
        }
    }

    // ── Cartões de comboio ─────────────────────────────────────────────────

    private CartaoComboio CriarCartao(Comboio comboio)
    {
        // A train whose type id matches no loaded type gets the plain emoji and an empty type
        // name.
        var tipo = TipoDe(comboio);
        return new CartaoComboio(comboio,
            EmojiComboio(tipo), TituloComboio(comboio),
            tipo?.Nome ?? "", DetalhesComboio(comboio, tipo));
    }

    /// <summary>Cada comboio é identificado pelo seu número.</summary>
    private static string TituloComboio(Comboio comboio) =>
        string.Format(System.Globalization.CultureInfo.CurrentCulture,
            Strings.VendaComboioNumero, comboio.Numero);

    /// <summary>
    /// Only express types get the high-speed emoji; an unknown type counts as not express.
    /// </summary>
    private static string EmojiComboio(TiposComboio? tipo) =>
        tipo is not null && tipo.Expresso() ? "🚄" : "🚆";

    /// <summary>
    /// Returns null for a null train or for a type id absent from Tipos.
    /// </summary>
    protected TiposComboio? TipoDe(Comboio? comboio) =>
        Tipos.FirstOrDefault(t => t.Id == comboio?.TiposcombioId);

    /// <summary>
    /// By default a card has no detail lines; subclasses supply per-class availability, typically
    /// built with Linha.
    /// </summary>
    protected virtual IReadOnlyList<DetalheComboio> DetalhesComboio(Comboio comboio, TiposComboio? tipo)
        => [];

    /// <summary>
    /// Zero or negative free seats give the sold-out text with the flag true. For example, 5 gives
    /// the formatted free count with the flag false.
    /// </summary>
    protected static DetalheComboio Linha(string emoji, string classe, int livres) =>
        livres <= 0
            ? new DetalheComboio(emoji, classe, Strings.VendaEsgotado, true)
            : new DetalheComboio(emoji, classe,
                string.Format(System.Globalization.CultureInfo.CurrentCulture,
                    Strings.VendaLivres, livres), false);

    // ── Cálculo em directo ─────────────────────────────────────────────────

    protected void Recalcular()
    {
        // Only the errors that depend on the calculation are cleared; passenger and general errors
        // stay until LimparErros.
        ErroValor = "";
        ErroLugar = "";
        CalcularResumo();
    }

    /// <summary>Quando verdadeiro, a venda verifica a impressora antes de emitir o bilhete.</summary>
    protected virtual bool VerificaImpressora => false;

    /// <summary>
    /// Seats are numbered from 1 to Total. Proximo takes precedence over Ocupado, and every other
    /// seat is Livre.
    /// </summary>
    protected void AtualizarMapa(MapaCarruagem? mapa)
    {
        // A null map hides the map panel and clears both the rows and the summary.
        MostrarMapa = mapa is not null;
        if (mapa is not MapaCarruagem m) { FilasLugares = []; MapaResumo = ""; return; }

        var lugares = Enumerable.Range(1, m.Total)
            .Select(n => new
            {
                Lugar = n.ToString(System.Globalization.CultureInfo.InvariantCulture),
                Estado = n == m.Proximo ? EstadoLugar.Proximo
                    : m.Ocupado(n) ? EstadoLugar.Ocupado : EstadoLugar.Livre
            })
            .Select(l => new LugarMapa(l.Lugar, l.Estado,
                Dica(Strings.LugarDica, l.Lugar, l.Estado), false))
            .ToList();
        // Groups seats in fours, the first two on one side and the rest on the other. For example,
        // Total 10 gives 1–4, 5–8 and a last row of 9–10 with an empty right side.
        FilasLugares = lugares.Chunk(4)
            .Select(f => new FilaLugares(f.Take(2).ToList(), f.Skip(2).ToList()))
            .ToList();
        MapaResumo = string.Format(System.Globalization.CultureInfo.CurrentCulture,
            Strings.VendaLugaresResumo, m.Carruagem, m.Livres, m.Ocupados);
    }

    /// <summary>
    /// Fills the tooltip format with the label and the state's text; any state other than Ocupado
    /// or Proximo reads as free.
    /// </summary>
    protected static string Dica(string formato, object rotulo, EstadoLugar estado) => string.Format(
        System.Globalization.CultureInfo.CurrentCulture,
        formato, rotulo,
        estado switch { EstadoLugar.Ocupado => Strings.LugarOcupado, EstadoLugar.Proximo => Strings.LugarProximo, _ => Strings.LugarLivre });

    // ── Número do bilhete ──────────────────────────────────────────────────

    protected void AtualizarNumero() =>
        Numero = Config is not null ? NumeroBilhete.Formatar(Config, Tipo) : "";

    /// <summary>
    /// Today's date from the services clock, in invariant yyyy-MM-dd form, independent of the
    /// user's culture.
    /// </summary>
    protected string Hoje => Servicos.Clock.Agora.ToString("yyyy-MM-dd",
        System.Globalization.CultureInfo.InvariantCulture);
    protected string DataViagemTexto => DataViagem.ToString("yyyy-MM-dd",
        System.Globalization.CultureInfo.InvariantCulture);
    protected string ComboioTexto => Comboio?.Numero.ToString(
        System.Globalization.CultureInfo.InvariantCulture) ?? "";
    /// <summary>
    /// With no passenger type chosen, the factor for id 1 is used.
    /// </summary>
    protected double Fator => Preco.FatorPassageiro(TipoPassageiro?.Id ?? 1);

    // ── Comandos ───────────────────────────────────────────────────────────

    private bool PodeSeguir() => Pronto && Comboio is not null;
    /// <summary>
    /// Besides a chosen train, selling also requires the form step and no sale in progress, which
    /// blocks a second sale while one is running.
    /// </summary>
    private bool PodeVender() => Pronto && !Ocupado
                                 && Passo == PassoVenda.Formulario && Comboio is not null;

    /// <summary>
    /// Also re-evaluates both commands' CanExecute, since Pronto, Ocupado, Passo and Comboio all
    /// feed into them.
    /// </summary>
    protected override void AtualizarComandos()
    {
        OnPropertyChanged(nameof(MostrarEscolha));
        OnPropertyChanged(nameof(MostrarFormulario));
        SeguinteCommand.NotifyCanExecuteChanged();
        VenderCommand.NotifyCanExecuteChanged();
    }

    /// <summary>
    /// Changing the step flips which panel is visible and which command is enabled.
    /// </summary>
    partial void OnPassoChanged(PassoVenda value) => AtualizarComandos();

    /// <summary>Fecha a escolha e passa ao formulário.</summary>
    [RelayCommand(CanExecute = nameof(PodeSeguir))]
    private void Seguinte()
    {
        // The form opens with no stale errors and a fresh price for the chosen train.
        LimparErros();
        Recalcular();
        Passo = PassoVenda.Formulario;
    }

    /// <summary>
    /// Vende o bilhete: verifica a impressora (quando a venda o pede), valida, cobra o cartão
    /// (pagamento 3), grava a venda e o débito, e imprime. O formulário fica pronto para o seguinte.
    /// </summary>
    [RelayCommand(CanExecute = nameof(PodeVender))]
    private async Task VenderAsync()
    {
        var operador = Servicos.Sessao.Atual;
        // Without a logged-in operator the command does nothing and shows nothing.
        if (operador is null) return;

        // Ocupado disables VenderCommand; the finally block resets it on every exit path, early
        // returns included.
        Ocupado = true;
        LimparErros();
        MovimentoAtual = null;
        try
        {
            // Null tells Validar that the printer was not checked, as opposed to false, which
            // means it is not ready.
            bool? impressoraPronta = null;
            if (VerificaImpressora)
                impressoraPronta = (await Servicos.Impressora.EstadoAsync()).Pronta;

            var bilhete = MontarBilhete(Numero);
            var validacao = Validar(bilhete, impressoraPronta);
            if (!validacao.IsSuccess)
            {
                MostrarErro(validacao);
                return;
            }

            // The card is debited before the sale is saved. If saving then fails, the log below
            // carries the card reference so the debit can be traced.
            if (TipoPagamento?.Id == PagamentoCartao.TipoPagamentoId)
            {
                // Sem débito (desistência ou recusa) não há venda; o erro já ficou no ecrã.
                MovimentoAtual = await DebitarCartaoAsync(bilhete.Valor);
                if (MovimentoAtual is null) return;
            }

            VendaRegistada registada;
            try
            {
                // A save failure is shown and logged here and stops the sale before any movement
                // record or printing.
                registada = await GuardarAsync(bilhete);
            }
            catch (Exception ex)
            {
                ErroGeral = ex.Message;
                await Servicos.Log.LogAsync("Venda",
                    $"Falha ao gravar o bilhete {Tipo.Api()} {bilhete.Numero}"
                    + (MovimentoAtual is null ? "" : $" (cartão já debitado, ref. {MovimentoAtual.Referencia})")
                    + $": {ex.Message}", true);
                return;
            }

            // O número gravado é o que se imprime.
            var vendido = MontarBilhete(registada.Numero);
            // The debit is recorded against the saved number, not the form's.
            if (MovimentoAtual is not null)
                await GuardarMovimentoAsync(registada.Numero, MovimentoAtual, operador);

            await Servicos.Log.LogAsync("Venda",
                $"Bilhete {Tipo.Api()} {registada.Numero} vendido: {Formato.Kz(vendido.Valor)} ({TipoPagamento?.Nome})");

            // By this point the sale is saved, so a print failure becomes a warning notification
            // instead of an error.
            try
            {
                await ImprimirAsync(vendido, operador);
                Servicos.Notificacoes.Sucesso(string.Format(System.Globalization.CultureInfo.CurrentCulture,
                    Strings.VendaSucesso, registada.Numero), Formato.Kz(vendido.Valor));
            }
            catch (Exception ex)
            {
                // A venda já está gravada: a falha da impressão é só avisada.
                await Servicos.Log.LogAsync("Venda", $"Bilhete {registada.Numero} não impresso: {ex.Message}", true);
                Servicos.Notificacoes.Aviso(string.Format(System.Globalization.CultureInfo.CurrentCulture,
                    Strings.VendaSemImpressao, registada.Numero), ex.Message);
            }

            // The passenger name is cleared, then the reload keeps the train, schedule and account
            // and refreshes the lists for the next sale.
            Passageiro = "";
            // Recarrega os lugares, o comboio e o número seguinte.
            await CarregarAsync();
        }
        finally
        {
            // Runs also when validation, the card debit or the save stops the sale early.
            Ocupado = false;
        }
    }

    /// <summary>Volta à escolha do comboio.</summary>
    [RelayCommand]
    private void Voltar() => Passo = PassoVenda.Comboio;

    partial void OnComboioChanged(Comboio? value)
    {
        var tipo = TipoDe(value);
        // For example, an express train gets the high-speed emoji, its numbered title and then its
        // type name; a train with an unknown type gets only the emoji and the title.
        ComboioDescricao = value is null ? ""
            : tipo is null ? EmojiComboio(tipo) + " " + TituloComboio(value)
                : $"{EmojiComboio(tipo)} {TituloComboio(value)} · {tipo.Nome}";
        Recalcular();
        AtualizarComandos();
    }

    /// <summary>
    /// Editing the passenger name clears its validation error right away.
    /// </summary>
    partial void OnPassageiroChanged(string value) => ErroPassageiro = "";

    partial void OnTipoPassageiroChanged(Opcao? value) => Recalcular();

    // ── Cartão electrónico ────────────────────────────────────────────────

    /// <summary>Indica se o serviço de cartões está disponível.</summary>
    private async Task<bool> CartaoDisponivelAsync()
    {
        var cartoes = Servicos.Cartoes;
        // Without a card service the card option is not offered.
        if (cartoes is null) return false;
        try
        {
            return await cartoes.Api.DisponivelAsync();
        }
        catch (Exception)
        {
            return false;       // uma falha do serviço não bloqueia a venda
        }
    }

    /// <summary>Pede o cartão ao passageiro e, sem falhas, cobra o valor pedido.
    /// Devolve <c>null</c> quando o passageiro desiste ou a cobrança falha.</summary>
    private async Task<MovimentoCartao?> DebitarCartaoAsync(double valor)
    {
        // Returns null in every non-debit case. A cancelled dialog is silent; a missing number or
        // a bad PIN sets ErroGeral.
        var cartoes = Servicos.Cartoes;
        if (cartoes is null) return null;

        var cartao = await cartoes.Dialogos.PedirCartaoAsync(
            Strings.CartaoPagamentoTitulo, Strings.CartaoEmitir, Formato.Kz(valor));
        if (cartao is null) return null;
        // An empty card number is rejected before the PIN is checked or any API call is made.
        if (cartao.Value.Numero.Length == 0)
        {
            ErroGeral = Strings.CartaoNumeroEmFalta;
            return null;
        }
        // PagamentoCartao.Pin returns null when the entered PIN is rejected, and no debit is
        // attempted.
        var pin = PagamentoCartao.Pin(cartao.Value.Pin);
        if (pin is null)
        {
            ErroGeral = Strings.CartaoPinInvalido;
            return null;
        }
        try
        {
            // Only CartaoApiException is handled here; any other exception reaches VenderAsync,
            // which ends the sale and still resets Ocupado.
            var movimento = await cartoes.Api.DebitarAsync(cartao.Value.Numero, pin.Value, valor);
            await Servicos.Log.LogAsync(CategoriaCartao,
                $"Cartão {cartao.Value.Numero} debitado em {Formato.Kz(movimento.Valor)}"
                + $" (ref. {movimento.Referencia}, " +
                $"saldo {Formato.Kz(movimento.SaldoFinal)})");
            return movimento;
        }
        catch (CartaoApiException ex)
        {
            ErroGeral = ex.Message;
            await Servicos.Log.LogAsync(CategoriaCartao,
                $"Débito de {Formato.Kz(valor)} no cartão {cartao.Value.Numero} "
                + $"{(ex.Falha == FalhaCartao.Incerto ? "por confirmar" : "recusado")}"
                + $": {ex.Message}", true);
            // An uncertain outcome means the card may have been charged, so besides the error an
            // extra warning is raised.
            if (ex.Falha == FalhaCartao.Incerto)
                Servicos.Notificacoes.Aviso(Strings.CartaoDebitoIncerto, ex.Message);
            return null;
        }
    }

    /// <summary>Guarda neste computador o débito do cartão ligado ao bilhete.</summary>
    private async Task GuardarMovimentoAsync(
        string numero, MovimentoCartao movimento, User operador)
    {
        try
        {
            // This record is kept on this machine only. A failure is logged but does not undo the
            // saved sale.
            await Servicos.Cartoes.Movimentos.GuardarAsync(
                Tipo, numero, movimento, operador.Id);
        }
        catch (Exception ex)
        {
            await Servicos.Log.LogAsync(CategoriaCartao,
                $"Débito {movimento.Referencia} do bilhete {numero} não guardado neste computador: "
                + ex.Message, true);
        }
    }

    private void MostrarErro(Result erro)
    {
        // Price, age and seat codes go to the error next to their field; any other code goes to
        // the general error.
        switch (erro.Codigo)
        {
            case ResultCode.PrecoInvalido: ErroValor = erro.Mensagem; break;
            case ResultCode.IdadeInvalida: ErroPassageiro = erro.Mensagem; break;
            case ResultCode.LugarIndisponivel: ErroLugar = erro.Mensagem; break;
            default: ErroGeral = erro.Mensagem; break;
        }
    }

    private void LimparErros()
    {
        // All four error fields are cleared, unlike Recalcular, which clears only the value and
        // seat errors.
        ErroValor = "";
        ErroPassageiro = "";
        ErroLugar = "";
        ErroGeral = "";
    }
}
