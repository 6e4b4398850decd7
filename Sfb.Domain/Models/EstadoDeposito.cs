namespace Sfb.Domain.Models;

/// <summary>
/// Estado de um depósito. O C# usa isto; a API (Laravel) usa o
/// tal texto em minúsculas — <see cref="EstadoDepositoExtensions"/>
/// faz a tradução nos dois sentidos.
/// </summary>
public enum EstadoDeposito
{
    /// <summary>
    /// Pendente is first, so it is 0 and default(EstadoDeposito). Unknown API text reads as
    /// Pendente, and any undefined enum value is sent as "pendente", so both directions fall back
    /// to pending.
    /// </summary>
    Pendente,
    Validado,
    Rejeitado,
}

/// <summary>
/// Tradução entre o enum e o texto da API.
/// </summary>
public static class EstadoDepositoExtensions
{
    /// <summary>
    /// O texto como vem da API; o que não for "validado" nem
    /// "rejeitado" é, por precaução, pendente.
    /// </summary>
    public static EstadoDeposito FromApi(string valor) => valor switch
    {
        "validado" => EstadoDeposito.Validado,
        "rejeitado" => EstadoDeposito.Rejeitado,
        _ => EstadoDeposito.Pendente,
    };

    /// <summary>O texto para a API.</summary>
    public static string Api(this EstadoDeposito estado) => estado switch
    {
        EstadoDeposito.Validado => "validado",
        EstadoDeposito.Rejeitado => "rejeitado",
        _ => "pendente",
    };
}
