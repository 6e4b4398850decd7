using Sfb.App.Services;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Cartoes;

namespace Sfb.App.ViewModels;

/// <summary>
/// Reúne os serviços necessários aos vendedores para tirarem bilhetes.
/// <see cref="Cartoes"/> é opcional: sem ele não há pagamento por cartão.
/// </summary>
public sealed record ServicosVenda(
    IRepositoryGeral Geral,
    IRepositoryConfigs Configs,
    IRepositoryVendas Vendas,
    ITicketPrinter Impressora,
    ISessaoOperador Sessao,
    INotificacoes Notificacoes,
    ILogWriter Log,
    IClock Clock,
    ServicosCartao? Cartoes = null);

/// <summary>Serviços do terminal de cartões que as vendas reutilizam.</summary>
public sealed record ServicosCartao(
    ICartoesApi Api,
    IRepositoryMovimentosCartao Movimentos,
    IDialogService Dialogos);

/// <summary>Um lugar do mapa.</summary>
public sealed record LugarMapa(string Rotulo, EstadoLugar Estado, string Dica, bool Cama = false);

/// <summary>Uma fila de lugares: corredor à esquerda e à direita.</summary>
public sealed record FilaLugares(
    IReadOnlyList<LugarMapa> Esquerda,
    IReadOnlyList<LugarMapa> Direita);

/// <summary>Linha de detalhe de um comboio na grelha — emoji, classe e disponibilidade.</summary>
public sealed record DetalheComboio(string Emoji, string Classe, string Disponibilidade, bool Esgotado);
