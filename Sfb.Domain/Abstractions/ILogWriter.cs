namespace Sfb.Domain.Abstractions;

/// <summary>
/// Os logs de uso do operador e de falhas técnicas, que a «Verificar Envios» mostra e limpa.
/// São pedidos directos à base local, sem servidor: a máquina pode não ter ligação à Internet e o
/// ecrã tem de abrir na mesma.
/// </summary>
public interface ILogWriter
{
    /// <summary>Grava um registo; <paramref name="falha"/> marca-o como falha técnica.</summary>
    Task LogAsync(string titulo, string detalhe, bool falha = false, CancellationToken ct = default);

    /// <summary>Mais recentes primeiro.</summary>
    Task<IReadOnlyList<LogEntrada>> RecentesAsync(int limite = 200, CancellationToken ct = default);

    /// <summary>Os registos filtrados, mais recentes primeiro.</summary>
    Task<IReadOnlyList<LogEntrada>> PesquisarAsync(FiltroLogs filtro, CancellationToken ct = default);

    /// <summary>As categorias que há na base, para encher as caixas de escolha dos filtros.</summary>
    Task<IReadOnlyList<string>> CategoriasAsync(CancellationToken ct = default);

    /// <summary>Apaga todo o histórico local e devolve quantas linhas levou.</summary>
    Task<int> LimparAsync(CancellationToken ct = default);
}
