namespace Sfb.Domain.Abstractions;

/// <summary>
/// Resultado da checagem "pronto para imprimir" antes de um fluxo de venda.
/// </summary>
/// <param name="Pronta">Pode imprimir agora.</param>
/// <param name="Mensagem">Texto ao operador.</param>
public sealed record EstadoImpressora(bool Pronta, string Mensagem)
{
    /// <summary>Fábrica de "tudo pronto".</summary>
    public static EstadoImpressora Ok { get; } = new(true, "Impressora pronta");
}
