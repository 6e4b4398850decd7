// Stand-in for WPF-UI's icons: SymbolRegular names the icons the app shows; SymbolIcon draws each as a
// plain Unicode glyph (the Fluent icon font cannot be assumed to be installed).
using System.Windows;
using System.Windows.Controls;

namespace Wpf.Ui.Controls;

/// <summary>
/// Names the icons the app uses and shows each one through SymbolIcon, whose read-only Glyph is
/// recomputed by GlyphDe whenever Symbol changes. Glyph therefore stays empty until Symbol is set
/// to something other than Empty.
/// </summary>
public enum SymbolRegular
{
    Empty,
    Question24,
    Hourglass24,
    Wallet24,
    Wallet16,
    CheckmarkCircle24,
    Warning24,
    ErrorCircle24,
    Train48,
    TrainRegional48,
    DoorTag48,
    Luggage48,
    Luggage16,
    Clock48,
    Food16,
    CoinMultiple48,
    Ticket16,
    People48,
    Location48,
    Globe48,
    ArrowRouting48,
    Home24,
    DocumentBulletList24,
    Send24,
    Payment24,
    BuildingBank24,
    Database24,
    Settings24,
    ShieldKeyhole24,
    Person24,
    Print24,
    ArrowSync24,
}

/// <summary>Base of the icons a control can carry.</summary>
public abstract class IconElement : Control
{
    static IconElement()
    {
        FocusableProperty.OverrideMetadata(typeof(IconElement), new FrameworkPropertyMetadata(false));
        IsTabStopProperty.OverrideMetadata(typeof(IconElement), new FrameworkPropertyMetadata(false));
    }
}

public class SymbolIcon : IconElement
{
    public static readonly DependencyProperty SymbolProperty =
        DependencyProperty.Register(nameof(Symbol), typeof(SymbolRegular), typeof(SymbolIcon),
            new PropertyMetadata(SymbolRegular.Empty, (d, _) => ((SymbolIcon)d).Glyph = GlyphDe(((SymbolIcon)d).Symbol)));

    private static readonly DependencyPropertyKey GlyphKey =
        DependencyProperty.RegisterReadOnly(nameof(Glyph), typeof(string), typeof(SymbolIcon), new PropertyMetadata(""));

    public static readonly DependencyProperty GlyphProperty = GlyphKey.DependencyProperty;

    public static readonly DependencyProperty FilledProperty =
        DependencyProperty.Register(nameof(Filled), typeof(bool), typeof(SymbolIcon), new PropertyMetadata(false));

    static SymbolIcon()
    {
        DefaultStyleKeyProperty.OverrideMetadata(typeof(SymbolIcon), new FrameworkPropertyMetadata(typeof(SymbolIcon)));
    }

    public SymbolIcon() { }

    public SymbolIcon(SymbolRegular symbol, double fontSize = 14, bool filled = false)
    {
        Symbol = symbol;
        FontSize = fontSize;
        Filled = filled;
    }

    public SymbolRegular Symbol
    {
        get => (SymbolRegular)GetValue(SymbolProperty);
        set => SetValue(SymbolProperty, value);
    }

    /// <summary>
    /// In this stub, Filled is stored but never read when the glyph is chosen. WPF-UI, by contrast,
    /// draws a filled icon from its filled icon font.
    /// </summary>
    public bool Filled
    {
        get => (bool)GetValue(FilledProperty);
        set => SetValue(FilledProperty, value);
    }

    public string Glyph
    {
        get => (string)GetValue(GlyphProperty);
        private set => SetValue(GlyphKey, value);
    }

    /// <summary>The glyph drawn for each symbol, by the name's stem (the size suffix is ignored).</summary>
    public static string GlyphDe(SymbolRegular symbol)
    {
        var nome = symbol.ToString().TrimEnd('0', '1', '2', '3', '4', '5', '6', '7', '8', '9');
        return nome switch
        {
            "Empty" => "",
            "Question" => "?",
            "Hourglass" => "\u231B",
            "Wallet" => "\U0001F45B",
            "CheckmarkCircle" => "\u2714",
            "Warning" => "\u26A0",
            "ErrorCircle" => "\u2716",
            "Train" => "\U0001F686",
            "TrainRegional" => "\U0001F683",
            "DoorTag" => "\U0001F6AA",
            "Luggage" => "\U0001F9F3",
            "Clock" => "\U0001F552",
            "Food" => "\U0001F374",
            "CoinMultiple" => "\U0001FA99",
            "Ticket" => "\U0001F3AB",
            "People" => "\U0001F465",
            "Location" => "\U0001F4CD",
            "Globe" => "\U0001F310",
            "ArrowRouting" => "\u21C4",
            "Home" => "\u2302",
            "DocumentBulletList" => "\U0001F4C4",
            "Send" => "\u27A4",
            "Payment" => "\U0001F4B3",
            "BuildingBank" => "\U0001F3E6",
            "Database" => "\U0001F5C4",
            "Settings" => "\u2699",
            "ShieldKeyhole" => "\U0001F6E1",
            "Person" => "\U0001F464",
            "Print" => "\U0001F5A8",
            "ArrowSync" => "\u21BB",
            _ => "\u25CF",
        };
    }
}
