// Stand-in for WPF-UI's TextBox (placeholder text and an icon) and TextBlock (typography presets),
// over the plain WPF controls.
using System.Windows;

namespace Wpf.Ui.Controls;

public enum FontTypography
{
    Body,
    BodyStrong,
}

public class TextBox : System.Windows.Controls.TextBox
{
    public static readonly DependencyProperty PlaceholderTextProperty =
        DependencyProperty.Register(nameof(PlaceholderText), typeof(string), typeof(TextBox), new PropertyMetadata(""));

    public static readonly DependencyProperty IconProperty =
        DependencyProperty.Register(nameof(Icon), typeof(IconElement), typeof(TextBox), new PropertyMetadata(null));

    static TextBox()
    {
        DefaultStyleKeyProperty.OverrideMetadata(typeof(TextBox), new FrameworkPropertyMetadata(typeof(TextBox)));
    }

    /// <summary>Shown greyed while the box is empty.</summary>
    public string PlaceholderText
    {
        get => (string)GetValue(PlaceholderTextProperty);
        set => SetValue(PlaceholderTextProperty, value);
    }

    /// <summary>Drawn at the left of the text.</summary>
    public IconElement? Icon
    {
        get => (IconElement?)GetValue(IconProperty);
        set => SetValue(IconProperty, value);
    }
}

public class TextBlock : System.Windows.Controls.TextBlock
{
    public static readonly DependencyProperty FontTypographyProperty =
        DependencyProperty.Register(nameof(FontTypography), typeof(FontTypography), typeof(TextBlock),
            new PropertyMetadata(FontTypography.Body, (d, e) => ((TextBlock)d).AplicarTipografia((FontTypography)e.NewValue)));

    public FontTypography FontTypography
    {
        get => (FontTypography)GetValue(FontTypographyProperty);
        set => SetValue(FontTypographyProperty, value);
    }

    /// <summary>Size and weight of each preset.</summary>
    private void AplicarTipografia(FontTypography tipo)
    {
        (FontSize, FontWeight) = tipo switch
        {
            FontTypography.BodyStrong => (14d, FontWeights.SemiBold),
            _ => (14d, FontWeights.Normal),
        };
    }
}
