using System;

namespace Sfb.Domain.Abstractions;

/// <summary>Um registro da tabela <c>logs</c>.</summary>
public sealed record LogEntrada(
    int Id,
    string Titulo,
    string Detalhe,
    DateTimeOffset Data,
    int? UserId = null,
    string? Operador = null,
    bool Falha = false)
{
    /// <summary>Primeira linha do detalhe, aparada - o que a auditoria mostra recolhida.</summary>
    public string Resumo => Detalhe.Split('\n', 2)[0].TrimEnd('\r');
}

/// <summary>Filtro da auditoria.</summary>
public sealed record FiltroLogs(
    string? Titulo = null,
    DateOnly? De = null,
    DateOnly? Ate = null,
    string? Texto = null,
    bool SoFalhas = false,
    int Limite = 500);
