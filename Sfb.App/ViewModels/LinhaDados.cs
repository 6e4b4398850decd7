namespace Sfb.App.ViewModels;

/// <summary>Uma linha de uma tabela de dados: os valores por coluna e, opcionalmente, o objeto de origem.</summary>
public sealed record LinhaDados(IReadOnlyList<string> Valores, object? Origem = null);
