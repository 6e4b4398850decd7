using System;
using System.Text.Json.Serialization;

namespace Sfb.Domain.Models;

// --- Domínio: Itens de depósito ----------------------------------

/// <summary>Item de um envio livre remetido ao banco.</summary>
public sealed record EnvioLivre(
    int Id,
    string Referencia,
    string Tipo,
    string DispositivoNumero,
    string EstacaoNome,
    DateTimeOffset? EnviadoEm,
    int Quant,
    double Valor,
    double NaoNumerario,
    double ADepositar);

/// <summary>Resumo de um depósito, para listagem da caixa de saída.</summary>
public sealed record DepositoResumo(
    string Uuid,
    int DepositoId,
    EstadoDeposito Estado,
    string? MotivoRejeicao,
    DateTimeOffset? DecididoEm,
    string? Numerotalao,
    double Valor,
    string? Datadeposito,
    int Envios,
    DateTimeOffset? RecebidoEm);

/// <summary>
/// Envio incluído num depósito, com a referência da estação de origem.
/// </summary>
public sealed record EnvioDeposito(
    int Id,
    string Referencia,
    string Tipo,
    double Valor);

/// <summary>
/// Registered attachment. As a record it compares by value, so two attachments with the same Nome
/// and Descricao are equal wherever they are compared, put in sets or used as dictionary keys.
/// </summary>
public sealed record AnexoRegistado(string Nome, string Descricao);
