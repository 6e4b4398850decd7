using System.Globalization;
using Sfb.Domain.Models;

namespace Sfb.Domain.Rules;

/// <summary>A seat: carriage and seat number, from 1. <see cref="Esgotado"/> (0, 0) means none is left.</summary>
public readonly record struct Assento(int Carruagem, int Lugar)
{
    public static Assento Esgotado { get; } = new(0, 0);
}

/// <summary>
/// An express seat as printed and stored (text): a carriage and seat number, or for a cabin the
/// cabin's carriage and its name. <see cref="Esgotado"/> ("0", "0") means none is left.
/// </summary>
public sealed record AssentoExpresso(string Carruagem, string Lugar)
{
    public static AssentoExpresso Esgotado { get; } = new("0", "0");
}

/// <summary>
/// One carriage for the seat map: seats 1..<see cref="Total"/>, those before <see cref="Proximo"/>
/// sold, <see cref="Proximo"/> the one the sale takes.
/// </summary>
public sealed record MapaCarruagem(int Carruagem, int Total, int Proximo)
{
    public bool Ocupado(int lugar) => lugar >= 1 && lugar < Proximo;

    public int Ocupados => Math.Clamp(Proximo - 1, 0, Total);

    public int Livres => Total - Ocupados;
}

/// <summary>
/// Seat allocation. Per class (1..3) a train holds in <c>carruagemN</c> the carriage being sold
/// (0: the class is not sold on this train) and in <c>lugarN</c> the next seat of it; its type
/// gives the seats per carriage (<c>lugarclasseN</c>). When the next seat passes the last one of
/// the carriage the class is sold out, until the train is edited or reset from the server.
/// </summary>
public static class Lugares
{
    /// <summary>Seats of the class left in the carriage being sold (0 for an unknown type or class).</summary>
    public static int Livres(Comboio comboio, TiposComboio? tipo, int classe)
    {
        int porCarruagem = PorCarruagem(tipo, classe);
        if (Carruagem(comboio, classe) <= 0 || porCarruagem <= 0)
            return 0;
        return Math.Max(0, porCarruagem - Proximo(comboio, classe) + 1);
    }

    /// <summary>The next seat of the class, or <see cref="Assento.Esgotado"/>.</summary>
    public static Assento Regular(Comboio? comboio, TiposComboio? tipo, int classe) =>
        comboio is null || Livres(comboio, tipo, classe) == 0
            ? Assento.Esgotado
            : new Assento(Carruagem(comboio, classe), Proximo(comboio, classe));

    /// <summary>The map of the seat's carriage; null when there is no seat or no type.</summary>
    public static MapaCarruagem? Mapa(Assento assento, TiposComboio? tipo, int classe)
    {
        int porCarruagem = PorCarruagem(tipo, classe);
        if (assento == Assento.Esgotado || porCarruagem <= 0)
            return null;
        return new MapaCarruagem(assento.Carruagem, porCarruagem, assento.Lugar);
    }

    /// <summary>The train with the seat after the sold one as the class's next; null when nothing was sold.</summary>
    public static Comboio? AposVendaRegular(Comboio? comboio, int classe, Assento assento)
    {
        if (comboio is null || assento == Assento.Esgotado)
            return null;
        int proximo = assento.Lugar + 1;
        return classe switch
        {
            1 => comboio with { Carruagem1 = assento.Carruagem, Lugar1 = proximo },
            2 => comboio with { Carruagem2 = assento.Carruagem, Lugar2 = proximo },
            3 => comboio with { Carruagem3 = assento.Carruagem, Lugar3 = proximo },
            _ => null,
        };
    }

    /// <summary>
    /// An express seat: for the cabin class the first free cabin of this train (in the class's
    /// carriage), otherwise the next seat of the class.
    /// </summary>
    public static AssentoExpresso Expresso(Comboio? comboio, TiposComboio? tipo, IReadOnlyList<Camarote> camarotes, int classe)
    {
        if (comboio is null)
            return AssentoExpresso.Esgotado;

        if (classe == ClasseExpresso.Camarote)
        {
            var livre = camarotes
                .Where(c => c.ComboioId == comboio.Id && c.Estado == Camarote.Livre)
                .OrderBy(c => c.Id)
                .FirstOrDefault();
            if (livre is null)
                return AssentoExpresso.Esgotado;
            int carruagem = Math.Max(1, Carruagem(comboio, classe));
            return new AssentoExpresso(carruagem.ToString(CultureInfo.InvariantCulture), livre.Nome);
        }

        var assento = Regular(comboio, tipo, classe);
        return assento == Assento.Esgotado
            ? AssentoExpresso.Esgotado
            : new AssentoExpresso(
                assento.Carruagem.ToString(CultureInfo.InvariantCulture),
                assento.Lugar.ToString(CultureInfo.InvariantCulture));
    }

    /// <summary>The train after an express seat sale (first class); null when nothing was sold.</summary>
    public static Comboio? AposVendaExpresso(Comboio? comboio, AssentoExpresso assento) =>
        comboio is not null
        && int.TryParse(assento.Carruagem, NumberStyles.None, CultureInfo.InvariantCulture, out int carruagem)
        && int.TryParse(assento.Lugar, NumberStyles.None, CultureInfo.InvariantCulture, out int lugar)
            ? AposVendaRegular(comboio, ClasseExpresso.PrimeiraClasse, new Assento(carruagem, lugar))
            : null;

    /// <summary>The free cabin of that name, marked sold; null when there is none.</summary>
    public static Camarote? CamaroteVendido(IReadOnlyList<Camarote> camarotes, string nome) =>
        camarotes.FirstOrDefault(c => c.Nome == nome && c.Estado == Camarote.Livre) is { } camarote
            ? camarote with { Estado = Camarote.Vendido }
            : null;

    private static int Carruagem(Comboio comboio, int classe) => classe switch
    {
        1 => comboio.Carruagem1,
        2 => comboio.Carruagem2,
        3 => comboio.Carruagem3,
        _ => 0,
    };

    /// <summary>A next seat below 1 (none recorded yet) is seat 1.</summary>
    private static int Proximo(Comboio comboio, int classe) => Math.Max(1, classe switch
    {
        1 => comboio.Lugar1,
        2 => comboio.Lugar2,
        3 => comboio.Lugar3,
        _ => 0,
    });

    internal static int PorCarruagem(TiposComboio? tipo, int classe) => Math.Max(0, classe switch
    {
        1 => tipo?.Lugarclasse1 ?? 0,
        2 => tipo?.Lugarclasse2 ?? 0,
        3 => tipo?.Lugarclasse3 ?? 0,
        _ => 0,
    });
}
