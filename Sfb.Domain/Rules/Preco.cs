using Sfb.Domain.Models;

namespace Sfb.Domain.Rules;

/// <summary>
/// Ticket prices from the fare tables (<c>trocospassageiros</c>, <c>trocoexpressos</c>,
/// <c>trocosbagagens</c> with <c>classesbagagens</c>). A journey with no fare costs 0, which the
/// sale validation turns into "Troço não registado".
/// </summary>
public static class Preco
{
    /// <summary>A child pays half; a fine (Multa) is twice the fare; an adult, the fare.</summary>
    public static double FatorPassageiro(int tipoPassageiroId) => tipoPassageiroId switch
    {
        TipoPassageiro.Crianca => 0.5,
        TipoPassageiro.Multa => 2.0,
        _ => 1.0,
    };

    /// <summary>The fare of the class between the two stations (either way), times the factor.</summary>
    public static double Regular(IReadOnlyList<TrocoPassageiro> trocos, int origem, int destino, int classe, double fator)
    {
        var troco = trocos.FirstOrDefault(t => t.EstacaoOrigem == origem && t.EstacaoDestino == destino && t.ClasseId == classe)
            ?? trocos.FirstOrDefault(t => t.EstacaoOrigem == destino && t.EstacaoDestino == origem && t.ClasseId == classe);
        return Valor(troco?.Valor ?? 0, fator);
    }

    /// <summary>The express fare of the class (the fare's <c>tipoexpresso_id</c>) between the two stations.</summary>
    public static double Expresso(IReadOnlyList<TrocoExpresso> trocos, int origem, int destino, int classe, double fator)
    {
        var troco = trocos.FirstOrDefault(t => t.EstacaoOrigem == origem && t.EstacaoDestino == destino && t.TipoexpressoId == classe)
            ?? trocos.FirstOrDefault(t => t.EstacaoOrigem == destino && t.EstacaoDestino == origem && t.TipoexpressoId == classe);
        return Valor(troco?.Valor ?? 0, fator);
    }

    /// <summary>
    /// Baggage pays the class's price per kilogram and kilometre: distance × weight × price ×
    /// factor. No section, no class or no weight gives 0.
    /// </summary>
    public static double Bagagem(TrocoBagagem? troco, double peso, ClasseBagagem? classe, double fator)
    {
        if (troco is null || classe is null || peso <= 0)
            return 0;
        return Valor(troco.Distancia * peso * classe.Valor, fator);
    }

    /// <summary>Kwanzas to the cent.</summary>
    private static double Valor(double valor, double fator) =>
        Math.Round(valor * fator, 2, MidpointRounding.AwayFromZero);
}
