using CommunityToolkit.Mvvm.ComponentModel;
using CommunityToolkit.Mvvm.Input;
using Sfb.App.Services;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Cartoes;

namespace Sfb.App.ViewModels;

/// <summary>
/// Cartões do passe electrónico: a lista, os movimentos locais e o detalhe de um cartão.
/// </summary>
public sealed partial class CartoesViewModel : PaginaViewModel
{
    private readonly ICartoesApi _api;
    private readonly IRepositoryMovimentosCartao _movimentos;
    private readonly IDialogService _dialogos;
    private readonly ISessaoOperador _sessao;
    private readonly ILogWriter _log;

    /// <summary>
    /// Guarda as dependências pedidas. Nada corre até abrir a janela.
    /// </summary>
    public CartoesViewModel(ICartoesApi api, IRepositoryMovimentosCartao movimentos,
        IDialogService dialogos, ISessaoOperador sessao, ILogWriter log)
    {
        _api = api;
        _movimentos = movimentos;
        _dialogos = dialogos;
        _sessao = sessao;
        _log = log;
        _disponivel = true;
        _cartoes = [];
        _filtro = "";
        _erroLista = "";
        _locais = [];
        _erroDetalhe = "";
    }

    /// <summary>
    /// Diz se o operador chegou ao passe electrónico.
    /// </summary>
    [ObservableProperty]
    private bool _disponivel;

    /// <summary>
    /// Diz se a conta deixa listar os cartões.
    /// </summary>
    [ObservableProperty]
    private bool _podeListar;

    /// <summary>
    /// Os cartões, como chegaram do sítio do operador.
    /// </summary>
    [ObservableProperty]
    [NotifyPropertyChangedFor(nameof(CartoesFiltrados))]
    private IReadOnlyList<LinhaCartao> _cartoes;

    /// <summary>
    /// O que se escreveu para os isolar; serve por número ou pelo nome de quem é.
    /// </summary>
    [ObservableProperty]
    [NotifyPropertyChangedFor(nameof(CartoesFiltrados))]
    private string _filtro;

    /// <summary>
    /// O cartão aberto, ou null se não há nenhum.
    /// </summary>
    [ObservableProperty]
    private LinhaCartao? _selecionado;

    /// <summary>
    /// O que se mostra no lugar da lista quando o passe electrónico não deixou listar.
    /// </summary>
    [ObservableProperty]
    private string _erroLista;

    /// <summary>
    /// Os movimentos de cartão guardados localmente.
    /// </summary>
    [ObservableProperty]
    private IReadOnlyList<LinhaMovimentoLocal> _locais;

    /// <summary>
    /// O cartão e os movimentos que o sítio do operador mostrou, ou null enquanto não escolheu nenhum.
    /// </summary>
    [ObservableProperty]
    [NotifyPropertyChangedFor(nameof(TemDetalhe), nameof(MostrarEscolha))]
    private DetalheCartao? _detalhe;

    /// <summary>
    /// True enquanto se carrega o detalhe do cartão.
    /// </summary>
    [ObservableProperty]
    [NotifyPropertyChangedFor(nameof(MostrarEscolha))]
    private bool _carregandoDetalhe;

    /// <summary>
    /// A falha ao carregar o detalhe do cartão, ou vazio se correu.
    /// </summary>
    [ObservableProperty]
    [NotifyPropertyChangedFor(nameof(MostrarEscolha))]
    private string _erroDetalhe;

    /// <summary>
    /// Qual é a aba à vista: 0 quando a conta pode listar os cartões, 1 quando não pode.
    /// </summary>
    [ObservableProperty]
    private int _aba;

    /// <summary>
    /// Os cartões que correspondem ao que o operador escreveu, pelo número ou pelo nome.
    /// </summary>
    public IReadOnlyList<LinhaCartao> CartoesFiltrados
    {
        get
        {
            // A filter of only spaces counts as empty and returns the list unchanged.
            if (Filtro.Trim().Length == 0)
            {
                return Cartoes;
            }

            // The match is a case-insensitive substring, so "12" finds both "A1234" and "B0012".
            return Cartoes.Where(c => c.Numero.Contains(Filtro.Trim(), StringComparison.OrdinalIgnoreCase)
                || c.Titular.Contains(Filtro.Trim(), StringComparison.OrdinalIgnoreCase)).ToList();
        }
    }

    /// <summary>
    /// Diz se o operador abriu um cartão.
    /// </summary>
    public bool TemDetalhe => Detalhe is not null;

    /// <summary>
    /// True quando não há cartão aberto, nem a carregar, nem falha a mostrar.
    /// </summary>
    public bool MostrarEscolha => !TemDetalhe && !CarregandoDetalhe && ErroDetalhe.Length == 0;

    /// <summary>
    /// Carrega os movimentos locais, pergunta se o passe electrónico está acessível e,
    /// se a conta o permite, lista os cartões.
    /// </summary>
    public override async Task CarregarAsync()
    {
        // The detail and its error are reset, so a reload always starts on the choice prompt.
        Estado = ControllerState.Loading;
        ErroLista = "";
        Detalhe = null;
        ErroDetalhe = "";
        // With no operator in session, the account counts as unable to list, so the second tab is
        // opened.
        PodeListar = _sessao.Atual is { } operador && operador.PodeGerir;
        Aba = PodeListar ? 0 : 1;

        try
        {
            // Only the 500 movements returned by the repository are shown. If this read fails, the
            // availability check and the card list are skipped, and the page ends in the error
            // state.
            var movimentos = await _movimentos.ListarAsync(500, CancellationToken.None);
            Locais = movimentos.Select(m => new LinhaMovimentoLocal(m)).ToList();

            Disponivel = await _api.DisponivelAsync(CancellationToken.None);
            if (Disponivel && PodeListar)
            {
                // A card list failure is kept inside the list. The page still reaches Finish with
                // the local movements, and ErroLista replaces the list.
                try
                {
                    var cartoes = await _api.ListarAsync(CancellationToken.None);
                    Cartoes = cartoes.Select(c => new LinhaCartao(c)).ToList();
                }
                catch (CartaoApiException e)
                {
                    // The list is emptied so that cards from an earlier load do not stay next to
                    // the new error.
                    Cartoes = Array.Empty<LinhaCartao>();
                    ErroLista = e.Message;
                }
            }

            Estado = ControllerState.Finish;
        }
        catch (Exception e)
        {
            MensagemErro = e.Message;
            Estado = ControllerState.Error;
        }
    }

    /// <summary>
    /// Recarrega a janela do início.
    /// </summary>
    [RelayCommand]
    private async Task AtualizarAsync() => await CarregarAsync();

    /// <summary>
    /// Pede o número e o PIN de um cartão e abre-o.
    /// </summary>
    [RelayCommand]
    private async Task ConsultarAsync()
    {
        var escolha = await _dialogos.PedirCartaoAsync(Strings.CartaoConsultar, Strings.CartaoConsultar);
        // A cancelled dialog returns no pair, and the card already open stays as it was.
        if (escolha is not (var numeroTexto, var pinTexto))
        {
            return;
        }

        ErroDetalhe = "";
        var pin = PagamentoCartao.Pin(pinTexto);
        if (pin is null || numeroTexto.Length == 0)
        {
            Detalhe = null;
            // When both inputs are wrong, the missing number is reported ahead of the invalid PIN.
            ErroDetalhe = numeroTexto.Length == 0 ? Strings.CartaoNumeroEmFalta : Strings.CartaoPinInvalido;
            return;
        }

        // Loading is set before the detail is cleared, so MostrarEscolha stays false and the
        // choice prompt does not flash between the two steps.
        CarregandoDetalhe = true;
        Detalhe = null;
        try
        {
            var cartao = await _api.LoginAsync(numeroTexto, pin.Value, CancellationToken.None);
            // The lookup is logged once the login succeeds, so a later failure to fetch movements
            // still leaves it recorded. Only the card number goes into the log, never the PIN.
            await _log.LogAsync("Passe Electronico", $"Cartão {cartao.Numero} consultado", false, CancellationToken.None);
            await MostrarAsync(cartao);
        }
        catch (CartaoApiException e)
        {
            ErroDetalhe = e.Message;
            await _log.LogAsync("Passe Electronico", $"Consulta do cartão {numeroTexto} falhou: {e.Message}", true, CancellationToken.None);
        }
        finally
        {
            CarregandoDetalhe = false;
        }
    }

    private async Task MostrarAsync(Cartao cartao)
    {
        CarregandoDetalhe = true;
        ErroDetalhe = "";
        Detalhe = null;
        try
        {
            var movimentos = await _api.MovimentosAsync(cartao.Id, CancellationToken.None);
            Detalhe = new DetalheCartao(
                cartao,
                movimentos.Select(m => new LinhaMovimento(m)).ToList());
        }
        catch (CartaoApiException e)
        {
            // Only CartaoApiException is caught here. Other exceptions pass to the caller.
            ErroDetalhe = e.Message;
        }
        finally
        {
            CarregandoDetalhe = false;
        }
    }

    /// <summary>
    /// Abre o cartão escolhido na lista.
    /// </summary>
    async partial void OnSelecionadoChanged(LinhaCartao? value)
    {
        // Clearing the selection leaves the open card on screen.
        if (value is null)
        {
            return;
        }

        await MostrarAsync(value.Cartao);
    }
}
