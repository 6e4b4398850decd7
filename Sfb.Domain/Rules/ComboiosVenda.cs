using Sfb.Domain.Models;

namespace Sfb.Domain.Rules;

/// <summary>The trains each kind of ticket is sold for.</summary>
public static class ComboiosVenda
{
    /// <summary>
    /// Express tickets: trains of an express type; regular tickets: trains of the other known
    /// types; baggage: every train. Ordered by train number.
    /// </summary>
    public static IReadOnlyList<Comboio> Para(TipoBilhete tipo, IReadOnlyList<Comboio> comboios, IReadOnlyList<TiposComboio> tipos)
    {
        var porId = tipos.GroupBy(t => t.Id).ToDictionary(g => g.Key, g => g.First());
        bool Serve(Comboio c) => tipo switch
        {
            TipoBilhete.Bagagem => true,
            TipoBilhete.Expresso => porId.TryGetValue(c.TiposcombioId, out var t) && t.Expresso(),
            _ => porId.TryGetValue(c.TiposcombioId, out var t) && !t.Expresso(),
        };
        return comboios.Where(Serve).OrderBy(c => c.Numero).ToList();
    }
}

public static class TiposComboioExtensions
{
    /// <summary>A train type is express when its name says so ("Expresso", any case).</summary>
    public static bool Expresso(this TiposComboio tipo) =>
        tipo.Nome.Contains("expres", StringComparison.OrdinalIgnoreCase);
}
