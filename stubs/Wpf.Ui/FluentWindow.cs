// Stand-in for WPF-UI's FluentWindow: a plain WPF window painted with the theme's background and text
// brushes (no Mica backdrop here).
using System.Windows;

namespace Wpf.Ui.Controls;

public enum WindowBackdropType
{
    None,
    Mica,
}

public class FluentWindow : Window
{
    public static readonly DependencyProperty WindowBackdropTypeProperty =
        DependencyProperty.Register(nameof(WindowBackdropType), typeof(WindowBackdropType), typeof(FluentWindow),
            new PropertyMetadata(WindowBackdropType.None));

    public FluentWindow()
    {
        SetResourceReference(BackgroundProperty, "ApplicationBackgroundBrush");
        SetResourceReference(ForegroundProperty, "TextFillColorPrimaryBrush");
    }

    public WindowBackdropType WindowBackdropType
    {
        get => (WindowBackdropType)GetValue(WindowBackdropTypeProperty);
        set => SetValue(WindowBackdropTypeProperty, value);
    }
}
