namespace Sfb.App.ViewModels;

/// <summary>Emojis usados nos ecrãs de venda.</summary>
public static class EmojisVenda
{
    public const string Expresso = "🚄";
    public const string Regional = "🚆";
    public const string Lugar = "💺";
    /// <summary>
    /// U+FE0F asks for the emoji rather than the text rendering of the bed symbol.
    /// </summary>
    public const string Camarote = "🛏\uFE0F";
}
