using System.Collections.Generic;

namespace Sfb.Domain.Models;

/// <summary>Deposito completo, com envios, anexos e totais calculados.</summary>
public sealed record Deposito(
    DepositoResumo Resumo,
    string Depositante,
    string Detalhe,
    string Conta,
    string Estacao,
    string Operador,
    IReadOnlyList<EnvioDeposito> Envios,
    double TotalEnvios,
    double NaoNumerario,
    IReadOnlyDictionary<string, double> NaoNumerarioPorForma,
    double ADepositar,
    double Diferenca,
    IReadOnlyList<AnexoRegistado> Anexos,
    string Aviso,
    bool Repetido)
{
    /// <summary>Valor de <see cref="Aviso"/> quando há diferença de valor entre o
    /// banco e os envios registados.</summary>
    public const string AvisoDiferencaValor = "diferenca_valor";

    /// <summary>Indica se o depósito tem diferença de valor entre o banco e os
    /// envios registados.</summary>
    public bool TemDiferenca => Aviso == AvisoDiferencaValor;
}

/// <summary>Anexo a guardar junto com o registo de depósito. <paramref name="Caminho"/>
/// é a origem do ficheiro, relativo ao diretório do comprovativo da conta (já
/// copiado para lá pela camada de Data).</summary>
public sealed record AnexoDeposito(string Caminho, string Descricao);

/// <summary>Dados de um novo registo, passados à camada Data para inserção.</summary>
public sealed record NovoDeposito(
    string Uuid,
    int UserId,
    int ContaId,
    IReadOnlyList<int> Envios,
    double Valor,
    string Datadeposito,
    string Numerotalao,
    string Depositante,
    string? Detalhe,
    string? ComprovativoCaminho,
    IReadOnlyList<AnexoDeposito> Anexos);
