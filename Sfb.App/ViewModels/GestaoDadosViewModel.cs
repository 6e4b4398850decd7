/*
 * Backs the data management screen, which shows the server's base tables and lets a manager act on
 * their rows. On showing, it checks the session's privilege and then reads every table from the
 * general and users repositories into one row set each. The operator picks a set, filters its
 * rows, and acts on the selected row: edit a train or baggage class, flip a cabin's or user's
 * state, reset a password, or re-sync a train, one set or everything. Each action asks for
 * confirmation, then runs through GravarAsync or the sync service. It logs under the screen's
 * category and reloads, keeping the selection when it can. A generation counter, bumped by
 * Bloquear whenever the session's operator changes, makes a load started before a block throw its
 * result away.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading.Tasks;
using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using Sfb.App.Navigation;
using Sfb.App.Services;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Auth;
using Sfb.Domain.Common;
using Sfb.Domain.Models;
using Sfb.Domain.Rules;
using TiposComboio = Sfb.Domain.Models.TiposComboio;
using Wpf.Ui.Controls;

namespace Sfb.App.ViewModels;

/// <summary>
/// Gestão de Dados: consulta das tabelas base do servidor e as operações de gestão de cada uma — edição
/// dos comboios e das classes da bagagem, reposição do comboio, mudança de estado dos camarotes e
/// dos utilizadores (bloquear/desbloquear) e reposição de senhas —, com pesquisa, contadores e
/// registo na Auditoria.
/// </summary>
public sealed partial class GestaoDadosViewModel : PaginaViewModel
{
    /// <summary>
    /// Category used for every log entry this screen writes, both for access denials and for data
    /// changes.
    /// </summary>
    public const string Categoria = "Gestão de Dados";

    /// <summary>Nomes dos privilégios, pelo seu identificador.</summary>
    private static readonly string[] Privilegios =
        ["", "Convidado", "Bilheteiro", "Analista", "Gestor", "Admin", "SuperAdmin"];

    /// <summary>Pesquisa tolerante a maiusculas e acentos (pt-PT).</summary>
    private static readonly CompareInfo Comparar = CultureInfo.GetCultureInfo("pt-PT").CompareInfo;
    /// <summary>
    /// IgnoreNonSpace drops diacritics, so with the pt-PT compare info a search for "sao" finds
    /// "São", and IgnoreCase lets "SAO" find it too.
    /// </summary>
    private const CompareOptions OpcoesPesquisa = CompareOptions.IgnoreCase | CompareOptions.IgnoreNonSpace;

    private readonly IRepositoryGeral _geral;
    private readonly IRepositoryUsers _users;
    /// <summary>
    /// Sync service used to re-sync one train, one set's step, or the whole server.
    /// </summary>
    private readonly SincronizacaoApp _sincronizacao;
    private readonly IDialogService _dialogos;
    private readonly INotificacoes _notificacoes;
    private readonly ILogWriter _log;
    /// <summary>
    /// Read for the operator id in the block and password-reset checks; its Alterada event blocks
    /// the screen.
    /// </summary>
    private readonly ISessaoOperador _sessao;
    private readonly INavigationService _navegacao;
    private readonly LoginService _login;

    /// <summary>
    /// Set only after AoMostrarAsync's privilege check passes, and cleared by Bloquear;
    /// CarregarAsync and every CanExecute depend on it.
    /// </summary>
    [ObservableProperty] private bool _autorizado;

    public GestaoDadosViewModel(
        IRepositoryGeral geral, IRepositoryUsers users, SincronizacaoApp sincronizacao,
        IDialogService dialogos, INotificacoes notificacoes, ILogWriter log, ISessaoOperador sessao,
        INavigationService navegacao, LoginService login)
    {
        _geral = geral;
        _users = users;
        _sincronizacao = sincronizacao;
        _dialogos = dialogos;
        _notificacoes = notificacoes;
        _log = log;
        _sessao = sessao;
        _navegacao = navegacao;
        _login = login;
        // Se o operador muda durante o ecrã, os dados daí em diante seriam os dele.
        sessao.Alterada += (_, _) => Bloquear();

        // Each set gets a title, an icon, a third string argument and its column headers; the
        // header count always equals the values passed to Nova for that set in LerAsync. Editavel
        // and Alternavel drive PodeEditarTabela and PodeAlternarTabela.
        _comboios = new ConjuntoDados(
            Strings.GestaoComboios, SymbolRegular.Train48, "Comboios",
            [Strings.ColId, Strings.ColNumero, Strings.ColTipo, Strings.ColCarruagens, Strings.ColProximoLugar])
        { Editavel = true, Aviso = Strings.GestaoAvisoComboios };
        _camarotes = new ConjuntoDados(
            Strings.GestaoCamarotes, SymbolRegular.DoorTag48, "Camarotes",
            [Strings.ColId, Strings.ColCamarote, Strings.ColComboio, Strings.ColEstado])
            { Alternavel = true, Aviso = Strings.GestaoAvisoCamarotes };
        _tiposComboio = new ConjuntoDados(
            Strings.GestaoTiposComboio, SymbolRegular.TrainRegional48, "Tipos de Comboios",
            [Strings.ColId, Strings.ColNome, Strings.ColLugaresClasse]);
        _classesBagagem = new ConjuntoDados(
            Strings.GestaoClassesBagagem, SymbolRegular.Luggage48, null,
            [Strings.ColId, Strings.ColClasse, Strings.GestaoValorKmKg])
        { Editavel = true, Aviso = Strings.GestaoSoLeitura };
        _horarios = new ConjuntoDados(
            Strings.GestaoHorarios, SymbolRegular.Clock48, "Horários", [Strings.ColId, Strings.ColHora]);
        _produtos = new ConjuntoDados(
            Strings.GestaoProdutos, SymbolRegular.Food16, "Produtos", [Strings.ColId, Strings.ColProduto]);
        _contas = new ConjuntoDados(
            Strings.GestaoContas, SymbolRegular.CoinMultiple48, "Contas", [Strings.ColId, Strings.ColNumero, Strings.ColConta]);
        _trocosRegular = new ConjuntoDados(
            Strings.GestaoTrocosRegular, SymbolRegular.Ticket16, "Trocos Regulares",
            [Strings.ColId, Strings.ColOrigem, Strings.ColDestino, Strings.ColClasse, Strings.ColValor]);
        _trocosExpresso = new ConjuntoDados(
            Strings.GestaoTrocosExpresso, SymbolRegular.Wallet16, "Trocos Expressos",
            [Strings.ColId, Strings.ColOrigem, Strings.ColDestino, Strings.ColTipo, Strings.ColValor]);
        _trocosBagagem = new ConjuntoDados(
            Strings.GestaoTrocosBagagem, SymbolRegular.Luggage16, "Trocos Bagagens",
            [Strings.ColId, Strings.ColTroco, Strings.ColDistancia]);
        // Users have no Id column; the first column is Numero, while selection restore still
        // matches on the entity's Id through Chave.
        _utilizadores = new ConjuntoDados(
            Strings.GestaoUtilizadores, SymbolRegular.People48, "Utilizadores",
            [Strings.ColNumero, Strings.ColNome, Strings.ColEmail, Strings.ColPrivilegio, Strings.ColEstado])
        { Alternavel = true, Aviso = Strings.GestaoAvisoUtilizadores };
        _estacoes = new ConjuntoDados(
            Strings.GestaoEstacoes, SymbolRegular.Location48, "Estações", [Strings.ColId, Strings.ColEstacao]);
        _nacionalidades = new ConjuntoDados(
            Strings.GestaoNacionalidades, SymbolRegular.Globe48, "Nacionalidades e Viagens",
            [Strings.ColId, Strings.ColNome]);
        _viagens = new ConjuntoDados(
            Strings.GestaoViagens, SymbolRegular.ArrowRouting48, "Nacionalidades e Viagens",
            [Strings.ColId, Strings.ColNome]);

        // Bloquear walks this list to clear every set's rows, so a set left out here would keep
        // its rows after a block.
        Conjuntos =
        [
            _comboios, _camarotes, _tiposComboio, _classesBagagem, _horarios, _produtos,
            _contas, _trocosRegular, _trocosExpresso, _trocosBagagem, _utilizadores, _estacoes,
            _nacionalidades, _viagens
        ];
        // Writing the backing field skips OnSelecionadoChanged, so the constructor raises no state
        // or command updates; trains are the first set shown.
        _selecionado = _comboios;
    }

    /// <summary>Junta os valores numa só coluna, separados por " / ".</summary>
    internal static string Juntar(params object[] valores) => string.Join(" / ", valores);

    public IReadOnlyList<ConjuntoDados> Conjuntos { get; }

    /// <summary>O conjunto atual.</summary>
    [ObservableProperty]
    [NotifyPropertyChangedFor(nameof(PodeEditarTabela), nameof(PodeReporTabela), nameof(PodeAlternarTabela), nameof(PodeReporSenhaTabela))]
    private ConjuntoDados _selecionado;

    private readonly ConjuntoDados _comboios;
    private readonly ConjuntoDados _camarotes;
    private readonly ConjuntoDados _tiposComboio;
    private readonly ConjuntoDados _classesBagagem;
    private readonly ConjuntoDados _horarios;
    private readonly ConjuntoDados _produtos;
    private readonly ConjuntoDados _contas;
    private readonly ConjuntoDados _trocosRegular;
    private readonly ConjuntoDados _trocosExpresso;
    private readonly ConjuntoDados _trocosBagagem;
    private readonly ConjuntoDados _utilizadores;
    private readonly ConjuntoDados _estacoes;
    private readonly ConjuntoDados _nacionalidades;
    private readonly ConjuntoDados _viagens;

    /// <summary>
    /// Train types by id, rebuilt by each LerAsync; Editar passes the train's type to its edit, or
    /// null when the type id is not among them.
    /// </summary>
    private Dictionary<int, TiposComboio> _tipos = new();

    /// <summary>
    /// A new row re-evaluates the edit, reset, toggle and password commands, as well as the toggle
    /// button's text and warning.
    /// </summary>
    [ObservableProperty, NotifyCanExecuteChangedFor(
        nameof(EditarCommand), nameof(ReporComboioCommand), nameof(AlternarEstadoCommand), nameof(ReporSenhaCommand))]
    [NotifyPropertyChangedFor(nameof(TextoAlternar), nameof(AvisoAlternar))]
    private LinhaDados? _linhaSelecionada;

    /// <summary>
    /// Non-null while an edit section is open; Livre is false then, so other row actions stay
    /// disabled until a save succeeds or the edit is cancelled.
    /// </summary>
    [ObservableProperty, NotifyCanExecuteChangedFor(
        nameof(EditarCommand), nameof(GuardarEdicaoCommand), nameof(ReporComboioCommand),
        nameof(AlternarEstadoCommand), nameof(ReporSenhaCommand))]
    [NotifyPropertyChangedFor(nameof(Editando))]
    private EdicaoDados? _emEdicao;

    /// <summary>
    /// Any change reruns Filtrar through OnFiltroChanged.
    /// </summary>
    [ObservableProperty] private string _filtro = "";

    [ObservableProperty] private IReadOnlyList<LinhaDados> _linhasVisiveis = [];

    public bool Editando => EmEdicao != null;

    /// <summary>Só a tabela dos comboios pode ser reposta; a dos utilizadores tem o botão da senha.</summary>
    public bool PodeEditarTabela => Selecionado is { Editavel: true };
    /// <summary>
    /// Compared by reference against the trains set itself, not by its title.
    /// </summary>
    public bool PodeReporTabela => Selecionado == _comboios;

    /// <summary>Camarotes e utilizadores têm o botão de mudar o estado.</summary>
    public bool PodeAlternarTabela => Selecionado is { Alternavel: true };

    /// <summary>O texto do botão conforme a linha: marcar LIVRE/VENDIDO ou bloquear/desbloquear.</summary>
    public string TextoAlternar => LinhaSelecionada?.Origem switch
    {
        Camarote c => c.Estado == Camarote.Livre ? Strings.GestaoMarcarVendido : Strings.GestaoMarcarLivre,
        User u => u.Bloqueado ? Strings.GestaoDesbloquear : Strings.GestaoBloquear,
        _ => Strings.GestaoMudarEstado
    };

    /// <summary>Explica porque um utilizador não pode ser bloqueado (a própria conta ou o admin).</summary>
    public string AvisoAlternar => LinhaSelecionada?.Origem is User u
        ? PodeBloquear(u) ? ""
        : u.Id == User.AdminLocalId ? Strings.GestaoNaoBloquearAdmin : Strings.GestaoNaoBloquearProprio
        : "";

    /// <summary>
    /// With no operator in session, id 0 is passed to the rule.
    /// </summary>
    private bool PodeBloquear(User u) => u.PodeSerBloqueadoPor(_sessao.Atual?.Id ?? 0);

    /// <summary>
    /// Shared gate for row actions: authorised, not busy and no edit open.
    /// </summary>
    private bool Livre => Autorizado && !Ocupado && EmEdicao == null;

    /// <summary>
    /// With an empty or blank filter it shows the set's own count; otherwise, for example, 3
    /// matches out of 40 rows formats 3 and 40 into the filtered message.
    /// </summary>
    public string Resumo => Selecionado is { } c
        ? Filtro.Trim().Length == 0 ? c.Contagem : string.Format(Strings.GestaoRegistosFiltrados, LinhasVisiveis.Count, c.Linhas.Count)
        : "";

    public bool SemResultados => Pronto && LinhasVisiveis.Count == 0;

    // --- Carregamento -------------------------------------------------------

    public override async Task AoMostrarAsync()
    {
        // Runs first, so the previous operator's rows and any load still running are discarded
        // before the privilege check.
        Bloquear();
        // Só quem pode gerir entra nesta gestão.
        if (_sessao.Atual is not { PodeGerir: true })
        {
            // Denials are logged with the same true flag that failure entries use.
            await _log.LogAsync(Categoria, "Tentativa de acesso sem privilégio de gestor", true);
            _notificacoes.Erro(string.Format(Strings.AcessoSoGestor, Strings.NavGestaoDados));
            _navegacao.NavegarPara<InicioViewModel>();
            return;
        }

        Autorizado = true;
        await _log.LogAsync(Categoria, "Gestão de dados aberta");
        // Runs only after Autorizado is set, because CarregarAsync returns at once without it.
        await CarregarAsync();
    }

    /// <summary>Muda em cada bloqueio, para um carregamento anterior não repor os dados.</summary>
    private int _geracao;

    private void Bloquear()
    {
        // A CarregarAsync that captured the old value sees the mismatch in Descartado after its
        // awaits.
        _geracao++;
        Autorizado = false;
        EmEdicao = null;
        LinhaSelecionada = null;
        // Sem isto as tabelas anteriores ficavam visíveis até ao fim do carregamento do novo operador.
        foreach (var conjunto in Conjuntos)
            conjunto.Linhas = [];
        // With every set emptied, this empties LinhasVisiveis and refreshes Resumo and
        // SemResultados.
        Filtrar();
        Estado = ControllerState.Loading;
    }

        public override async Task CarregarAsync()
    {
        // Without authorisation nothing is read, so reload calls from actions do nothing after a
        // block.
        if (!Autorizado) return;

        // Captured before any await, so it can be compared once the reads finish.
        var geracao = _geracao;
        Estado = ControllerState.Loading;
        try
        {
            await LerAsync();
            // LerAsync has already written rows into the sets; a discarded load must not also set
            // the state or the visible rows.
            if (Descartado(geracao)) return;
            AtualizarEstado();
            Filtrar();
        }
        catch (Exception ex)
        {
            if (Descartado(geracao)) return;
            // Error text comes straight from the exception, and the state switches to error.
            MensagemErro = ex.Message;
            Estado = ControllerState.Error;
        }
    }

    /// <summary>
    /// True when the screen was blocked while a load ran. Its rows are then cleared again, unless the
    /// screen was authorised since, when the newer load sets them.
    /// </summary>
    private bool Descartado(int geracao)
    {
        // When the generation moved and the screen is still blocked, Bloquear runs again to wipe
        // the rows this stale load wrote; when it was re-authorised, the newer load overwrites
        // them.
        if (geracao == _geracao) return false;
        if (!Autorizado) Bloquear();
        return true;
    }

    private async Task LerAsync()
    {
        // Primeiro as estações e os tipos de comboio, de que outras tabelas dependem.
        var estacoes = (await _geral.EstacoesAsync()).ToDictionary(e => e.Id, e => e.Nome);
        // Unknown station ids show as their number, for example 12 shows as "12".
        string Nome(int id) => estacoes.GetValueOrDefault(id) ?? id.ToString();
        var tipos = await _geral.TiposComboioAsync();
        _tipos = tipos.ToDictionary(t => t.Id);

        // O número dos comboios, para a coluna do comboio dos camarotes.
        var comboios = await _geral.ComboiosAsync();
        var numeros = comboios.ToDictionary(c => c.Id, c => c.Numero);

        // Rows that allow actions keep their entity in Origem, so commands can switch on its type.
        // A train with carriages 2, 3 and 0 shows "2 / 3 / 0", and an unknown type id shows as the
        // number.
        _comboios.Linhas = [.. comboios.Select(c => Nova(c.Id, c.Numero,
            _tipos.TryGetValue(c.TiposcombioId, out var tipo) ? tipo.Nome : c.TiposcombioId.ToString(),
            Juntar(c.Carruagem1, c.Carruagem2, c.Carruagem3),
            Juntar(c.Lugar1, c.Lugar2, c.Lugar3)) with { Origem = c })];
        // The train column shows the train's number when its id is known, and otherwise the raw
        // train id.
        _camarotes.Linhas = [.. (await _geral.CamarotesAsync()).Select(c => Nova(c.Id, c.Nome,
            numeros.TryGetValue(c.ComboioId, out var numero) ? numero : c.ComboioId,
            c.Estado == Camarote.Vendido ? Strings.GestaoVendido : Strings.GestaoLivre) with { Origem = c })];
        // Rows without Origem, like these, enable no edit, toggle or reset action.
        _tiposComboio.Linhas = [.. tipos.Select(t => Nova(t.Id, t.Nome,
            Juntar(t.Lugarclasse1, t.Lugarclasse2, t.Lugarclasse3)))];
        _classesBagagem.Linhas = [.. (await _geral.ClassesBagagemAsync()).Select(c => Nova(
            c.Id, c.Classe, Formato.Decimal(c.Valor)) with { Origem = c })];
        _horarios.Linhas = [.. (await _geral.HorariosAsync()).Select(h => Nova(h.Id, h.Hora))];
        _produtos.Linhas = [.. (await _geral.ProdutosAsync()).Select(p => Nova(p.Id, p.Nome))];
        _contas.Linhas = [.. (await _geral.ContasAsync()).Select(c => Nova(c.Id, c.Numero, c.Nome))];
        // The class id is shown with an ordinal suffix, for example 1 becomes "1ª"; values go
        // through Formato.Kz.
        _trocosRegular.Linhas = [.. (await _geral.TrocosPassageiroAsync()).Select(t => Nova(
            t.Id, Nome(t.EstacaoOrigem), Nome(t.EstacaoDestino), $"{t.ClasseId}ª", Formato.Kz(t.Valor)))];
        _trocosExpresso.Linhas = [.. (await _geral.TrocosExpressoAsync()).Select(t => Nova(
            t.Id, Nome(t.EstacaoOrigem), Nome(t.EstacaoDestino), t.TipoexpressoId, Formato.Kz(t.Valor)))];
        _trocosBagagem.Linhas = [.. (await _geral.TrocosBagagemAsync()).Select(t => Nova(
            t.Id, t.Troco, t.Distancia))];
        // As senhas não ficam guardadas na linha.
        _utilizadores.Linhas = [.. (await _users.ListarAsync()).Select(u =>
            Nova(u.Numero, u.Name, u.Email, u.PrivilegioId is >= 0 and < 7 ? Privilegios[u.PrivilegioId] : u.PrivilegioId,
                u.Bloqueado ? Strings.GestaoBloqueado : Strings.GestaoAtivo) with { Origem = u with { Password = "", PasswordLocal = "" } })];
        // Reuses the dictionary read at the start instead of asking the repository again.
        _estacoes.Linhas = [.. estacoes.Select(e => Nova(e.Key, e.Value))];
        _nacionalidades.Linhas = [.. (await _geral.NacionalidadesAsync()).Select(o => Nova(o.Id, o.Nome))];
        _viagens.Linhas = [.. (await _geral.ViagensAsync()).Select(o => Nova(o.Id, o.Nome))];
    }

    /// <summary>
    /// Each value becomes invariant-culture text, a null becomes an empty string, and the row
    /// starts with no Origem.
    /// </summary>
    private static LinhaDados Nova(params object[] valores)
        => new([.. valores.Select(v => Convert.ToString(v, CultureInfo.InvariantCulture) ?? "")], null);

    // --- Pesquisa -----------------------------------------------------------

    /// <summary>Filtra o conjunto atual: contém em qualquer coluna, sem distinguir maiúsculas nem acentos.</summary>
    private void Filtrar()
    {
        // With no set selected, there are no rows.
        var todas = Selecionado?.Linhas ?? [];
        var texto = Filtro.Trim();
        // An empty filter shows the set's list itself. Otherwise a row stays when any column
        // contains the text, for example "sao" keeps a row with "São" in any column.
        LinhasVisiveis = texto.Length == 0
            ? todas
            : [.. todas.Where(l => l.Valores.Any(v => Comparar.IndexOf(v, texto, OpcoesPesquisa) >= 0))];
        // Both are computed properties, so their change has to be raised here.
        OnPropertyChanged(nameof(Resumo));
        OnPropertyChanged(nameof(SemResultados));
    }

    /// <summary>Vazio quando o conjunto atual não tem registos.</summary>
    private void AtualizarEstado()
        => Estado = Selecionado is { Linhas.Count: > 0 } ? ControllerState.Finish : ControllerState.Empty;

    /// <summary>
    /// Refreshes every command's CanExecute. Here it is called when authorisation or the selected
    /// set changes.
    /// </summary>
    protected override void AtualizarComandos()
    {
        AtualizarCommand.NotifyCanExecuteChanged();
        AtualizarTodosCommand.NotifyCanExecuteChanged();
        EditarCommand.NotifyCanExecuteChanged();
        GuardarEdicaoCommand.NotifyCanExecuteChanged();
        ReporComboioCommand.NotifyCanExecuteChanged();
        AlternarEstadoCommand.NotifyCanExecuteChanged();
        ReporSenhaCommand.NotifyCanExecuteChanged();
    }

    partial void OnAutorizadoChanged(bool value)
    {
        // Authorisation changes along with the operator, so the password-button visibility, which
        // depends on the session, is refreshed here too.
        OnPropertyChanged(nameof(PodeReporSenhaTabela));
        AtualizarComandos();
    }

    partial void OnSelecionadoChanged(ConjuntoDados value)
    {
        // Leaving a set drops any open edit, since it belongs to a row of that set.
        EmEdicao = null;
        // While a load runs, the state stays on loading, and CarregarAsync sets it at the end.
        if (!Carregando) AtualizarEstado();
        // Cada tabela tem os seus campos: a pesquisa da anterior não serve na seguinte.
        if (Filtro.Length > 0) Filtro = "";
        else Filtrar();
        // Filtrar has already run either directly or through the filter reset.
        AtualizarComandos();
    }

    partial void OnFiltroChanged(string value) => Filtrar();

    // --- Edição -------------------------------------------------------------

    private bool PodeEditar() => Livre && LinhaSelecionada?.Origem is ClasseBagagem or Comboio;

    /// <summary>
    /// Opens the edit for a baggage class or a train; the train edit also gets its type, which may
    /// be null.
    /// </summary>
    [RelayCommand(CanExecute = nameof(PodeEditar))]
    private void Editar() => EmEdicao = LinhaSelecionada?.Origem switch
    {
        ClasseBagagem classe => new EdicaoClasseBagagem(classe),
        Comboio comboio => new EdicaoComboio(comboio, _tipos.GetValueOrDefault(comboio.TiposcombioId)),
        _ => null
    };

    /// <summary>
    /// Closes the edit without saving; the row keeps its loaded values.
    /// </summary>
    [RelayCommand]
    private void CancelarEdicao() => EmEdicao = null;

    /// <summary>
    /// Unlike Livre, this needs an open edit.
    /// </summary>
    private bool PodeGuardarEdicao() => Autorizado && !Ocupado && EmEdicao != null;

    [RelayCommand(CanExecute = nameof(PodeGuardarEdicao))]
    private async Task GuardarEdicaoAsync()
    {
        switch (EmEdicao)
        {
            case EdicaoClasseBagagem edicao:
                var atual = edicao.Atual;
                // Validar shows any rule error in the edit section; a null item stops here and
                // leaves the edit open for correction.
                if (Validar(edicao, ClasseBagagemEdicao.Editar(atual, edicao.Classe, edicao.Valor)) is not { } classe) return;
                // The audit text records the old and new class and value, for example "Classe de
                // bagagem 2: A 1,5 → A 2".
                await GravarAsync(atual, () => _geral.AtualizarClasseBagagemAsync(classe),
                    $"Classe de bagagem {atual.Id}: {atual.Classe} {Formato.Decimal(atual.Valor)} → {classe.Classe} {Formato.Decimal(classe.Valor)}",
                    Strings.GestaoClasseGuardada, $"Falha ao guardar a classe de bagagem {atual.Id}", Strings.GestaoClasseFalhou);
                break;

            case EdicaoComboio edicao:
                var comboio = edicao.Atual;
                // Carriages and seats are passed per class, in the edit's class order.
                if (Validar(edicao, ComboioEdicao.Editar(comboio, edicao.Tipos,
                        [.. edicao.Classes.Select(c => c.Carruagem)], [.. edicao.Classes.Select(c => c.Lugar)])) is not { } novo)
                    return;
                await GravarAsync(comboio, () => _geral.AtualizarComboioAsync(novo),
                    $"Comboio {comboio.Numero}: {Composicao(comboio)} → {Composicao(novo)}",
                    Strings.GestaoComboioGuardado, $"Falha ao guardar o comboio {comboio.Numero}", Strings.GestaoComboioFalhou);
                break;
        }
    }

    private static string Composicao(Comboio c)
        => $"carruagens {c.Carruagem1}/{c.Carruagem2}/{c.Carruagem3}, lugares {c.Lugar1}/{c.Lugar2}/{c.Lugar3}";

    /// <summary>Devolve a entidade a guardar; se a edição tem erro, mostra-o na secção e não a deixa guardar.</summary>
    private static T? Validar<T>(EdicaoDados edicao, ResultadoEdicao<T> resultado) where T : class
    {
        // A successful validation clears any earlier error text.
        edicao.Erro = resultado.Erro ?? "";
        return resultado.Item;
    }

    private bool PodeReporComboio() => Livre && LinhaSelecionada?.Origem is Comboio;

    /// <summary>
    /// Repõe o comboio a partir do servidor, depois de confirmar.
    /// </summary>
    [RelayCommand(CanExecute = nameof(PodeReporComboio))]
    private async Task ReporComboioAsync()
    {
        // The selection is read again here because the command runs from whatever row is selected
        // when invoked.
        if (LinhaSelecionada?.Origem is not Comboio comboio) return;

        // Declining the dialog ends the command with no sync, log or reload.
        if (!await _dialogos.ConfirmarAsync(
                Strings.GestaoReporComboio, string.Format(Strings.GestaoConfirmarReporComboio, comboio.Numero), Strings.GestaoReporComboio)) return;

        Ocupado = true;
        try
        {
            var resultado = await _sincronizacao.ReporComboioAsync(comboio.Id);
            // A failed result lists its failures in the notification instead of throwing.
            if (resultado.Ok) _notificacoes.Sucesso(string.Format(Strings.GestaoComboioReposto, comboio.Numero));
            else _notificacoes.Erro(Strings.ConfigSyncFalhou, string.Join(", ", resultado.Falhas));
        }
        finally { Ocupado = false; }

        // Reloads whether or not the sync worked, then reselects the same train by id.
        await RecarregarAsync(comboio);
    }

    /// <summary>
    /// Cabins can always be toggled when free; users only when the rule for the current operator
    /// allows it.
    /// </summary>
    private bool PodeAlternarEstado()
        => Livre && LinhaSelecionada?.Origem switch
        {
            Camarote => true,
            User u => PodeBloquear(u),
            _ => false
        };

    [RelayCommand(CanExecute = nameof(PodeAlternarEstado))]
    private async Task AlternarEstadoAsync()
    {
        // The title is captured before any await, since the button text follows the selection.
        var titulo = TextoAlternar;
        switch (LinhaSelecionada?.Origem)
        {
            case Camarote atual:
                // The toggled copy is saved while the current instance stays available for the
                // log's before and after text.
                var novo = atual.EstadoTrocado();
                if (!await _dialogos.ConfirmarAsync(
                        titulo, string.Format(Strings.GestaoConfirmarCamarote, atual.Nome, NomeEstado(novo)), titulo)) return;
                await GravarAsync(atual, () => _geral.AtualizarCamaroteAsync(novo),
                    $"Camarote {atual.Nome}: {NomeEstado(atual)} → {NomeEstado(novo)}",
                    Strings.GestaoEstadoGuardado, $"Falha ao mudar o estado do camarote {atual.Nome}", Strings.GestaoEstadoFalhou);
                break;

            // The guard repeats PodeBloquear, so a user the operator may not block falls through
            // and nothing happens.
            case User alvo when PodeBloquear(alvo):
                var novoU = alvo.EstadoTrocado();
                // Passes the new blocked flag as the dialog's extra argument, so it is true only
                // when blocking.
                if (!await _dialogos.ConfirmarAsync(
                        titulo, string.Format(Strings.GestaoConfirmarUtilizador, alvo.Name, NomeEstado(novoU)), titulo,
                        novoU.Bloqueado)) return;
                // Only the user's id and new state id are sent, not the whole entity.
                await GravarAsync(alvo, () => _users.AtualizarEstadoAsync(alvo.Id, novoU.EstadoId),
                    $"Utilizador {alvo.Email}: {NomeEstado(alvo)} → {NomeEstado(novoU)}",
                    Strings.GestaoEstadoGuardado, $"Falha ao mudar o estado do utilizador {alvo.Email}", Strings.GestaoEstadoFalhou);
                break;
        }
    }

    /// <summary>
    /// The password button appears only in the users set and only for the local admin account in
    /// session.
    /// </summary>
    public bool PodeReporSenhaTabela => Selecionado == _utilizadores && _sessao.Atual?.Id == User.AdminLocalId;

    private bool PodeReporSenha()
        => Livre && LinhaSelecionada?.Origem is User u && u.PodeTerSenhaRepostaPor(_sessao.Atual?.Id ?? 0);

    [RelayCommand(CanExecute = nameof(PodeReporSenha))]
    private async Task ReporSenhaAsync()
    {
        // Also needs an operator in session, whose id is passed to the reset.
        if (LinhaSelecionada?.Origem is not User alvo || _sessao.Atual is not { } operador) return;

        if (!await _dialogos.ConfirmarAsync(Strings.GestaoReporSenha,
                string.Format(Strings.GestaoConfirmarReporSenha, alvo.Name), Strings.GestaoReporSenha, true)) return;

        // A failed result is turned into an exception so GravarAsync logs and notifies it like any
        // other failure.
        await GravarAsync(alvo, async () =>
        {
            var resultado = await _login.ReporSenhaAsync(operador.Id, alvo.Id);
            if (!resultado.IsSuccess) throw new InvalidOperationException(resultado.Mensagem);
        }, $"Senha do utilizador {alvo.Email} reposta", Strings.GestaoSenhaReposta,
            $"Falha ao repor a senha do utilizador {alvo.Email}", Strings.GestaoSenhaRepostaFalhou);
    }

    private static string NomeEstado(Camarote c) => c.Estado == Camarote.Vendido ? Strings.GestaoVendido : Strings.GestaoLivre;
    private static string NomeEstado(User u) => u.Bloqueado ? Strings.GestaoBloqueado : Strings.GestaoAtivo;

    /// <summary>
    /// Grava uma alteração e regista-a na Auditoria; depois relê, mantendo a seleção se
    /// o registo continua visível (com o filtro atual).
    /// </summary>
    private async Task GravarAsync(
        object origem, Func<Task> gravar, string registo, string sucesso, string registoFalha, string tituloFalha)
    {
        // Busy for the whole save, so every action waiting on Livre stays disabled.
        Ocupado = true;
        try
        {
            // Order is save, log, notify, close the edit; if saving throws, none of the success
            // steps run and the edit stays open with its values.
            await gravar();
            await _log.LogAsync(Categoria, registo);
            _notificacoes.Sucesso(sucesso);
            EmEdicao = null;
        }
        catch (Exception ex)
        {
            // The failure entry carries the exception message after the given prefix.
            await _log.LogAsync(Categoria, $"{registoFalha}: {ex.Message}", true);
            _notificacoes.Erro(tituloFalha, ex.Message);
        }
        finally { Ocupado = false; }

        // Reloads after both success and failure, so the grid shows what the server holds.
        await RecarregarAsync(origem);
    }

    private async Task RecarregarAsync(object origem)
    {
        // After the reload, LinhasVisiveis already reflects the current filter.
        await CarregarAsync();

        var chave = Chave(origem);
        // The row must match both the entity type and the key; when the filter now hides it, the
        // selection becomes null.
        LinhaSelecionada = LinhasVisiveis.FirstOrDefault(l => l.Origem?.GetType() == origem.GetType() && Chave(l.Origem) == chave);
    }

    /// <summary>
    /// Only entity types that have actions get a key; any other entity gives null.
    /// </summary>
    private static int? Chave(object? origem) => origem switch
    {
        Comboio c => c.Id,
        Camarote c => c.Id,
        ClasseBagagem c => c.Id,
        User u => u.Id,
        _ => null
    };

    // --- Sincronização ------------------------------------------------------

    private bool PodeAtualizar() => Autorizado && !Ocupado && Selecionado is { PodeAtualizar: true };

    /// <summary>Repõe o conjunto atual a partir do servidor, depois de confirmar.</summary>
    [RelayCommand(CanExecute = nameof(PodeAtualizar))]
    private async Task AtualizarAsync()
    {
        // Sets without a sync step return here, even if the command was invoked.
        if (Selecionado is not { Passo: { } passo } conjunto) return;

        var confirmado = await _dialogos.ConfirmarAsync(
            Strings.GestaoAtualizar, string.Format(Strings.GestaoConfirmarMensagem, conjunto.Titulo), Strings.GestaoAtualizar);
        if (!confirmado) return;

        Ocupado = true;
        try
        {
            // Syncs only this set's step, then reloads every table.
            var resultado = await _sincronizacao.SincronizarPassoAsync(passo);
            if (resultado.Ok) _notificacoes.Sucesso(string.Format(Strings.GestaoAtualizado, conjunto.Titulo));
            else _notificacoes.Erro(Strings.ConfigSyncFalhou, string.Join(", ", resultado.Falhas));
        }
        finally { Ocupado = false; }

        // Runs after Ocupado is cleared, whatever the sync result.
        await CarregarAsync();
    }

    /// <summary>
    /// Unlike the per-set refresh, this is allowed with an edit open.
    /// </summary>
    private bool PodeAtualizarTodos() => Autorizado && !Ocupado;

    /// <summary>Sincronização integral do servidor, depois de confirmar.</summary>
    [RelayCommand(CanExecute = nameof(PodeAtualizarTodos))]
    private async Task AtualizarTodosAsync()
    {
        var confirmado = await _dialogos.ConfirmarAsync(
            Strings.GestaoAtualizarTodos, Strings.GestaoConfirmarTodosMensagem, Strings.GestaoAtualizarTodos);
        if (!confirmado) return;

        Ocupado = true;
        try
        {
            // Progress reports update the step name and percentage shown while syncing.
            var resultado = await _sincronizacao.SincronizarAsync(new Progress<ProgressoSync>(p =>
            {
                PassoSync = p.Passo;
                // For example, 3 done of 12 gives 25; a total of 0 gives 0 instead of dividing by
                // zero.
                ProgressoSync = p.Total == 0 ? 0 : 100.0 * p.Feitos / p.Total;
            }));

            if (resultado.Ok) _notificacoes.Sucesso(Strings.ConfigSyncConcluida);
            else _notificacoes.Erro(Strings.ConfigSyncFalhou, string.Join(", ", resultado.Falhas));
        }
        finally
        {
            // Progress display is reset even when the sync throws.
            Ocupado = false;
            PassoSync = "";
            ProgressoSync = 0;
        }

        await CarregarAsync();
    }

    /// <summary>
    /// Step name shown during a full sync, and empty otherwise.
    /// </summary>
    [ObservableProperty] private string _passoSync = "";
    /// <summary>
    /// Full-sync percentage from 0 to 100, reset to 0 afterwards.
    /// </summary>
    [ObservableProperty] private double _progressoSync;
}
