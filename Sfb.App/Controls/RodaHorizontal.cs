using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;

namespace Sfb.App.Controls;

/// <summary>
/// Shift+roda percorre na horizontal; sem o Shift a roda passa ao pai, para que uma faixa
/// dentro de uma página com scroll vertical não prenda a roda.
/// </summary>
public static class RodaHorizontal
{
    public static readonly DependencyProperty AtivoProperty =
        DependencyProperty.RegisterAttached("Ativo", typeof(bool), typeof(RodaHorizontal),
            new PropertyMetadata(false, AoMudarAtivo));

    public static bool GetAtivo(DependencyObject d) => (bool)d.GetValue(AtivoProperty);
    public static void SetAtivo(DependencyObject d, bool valor) => d.SetValue(AtivoProperty, valor);

    private static void AoMudarAtivo(DependencyObject d, DependencyPropertyChangedEventArgs e)
    {
        // Only a ScrollViewer is wired. On any other element the property is stored but has no
        // effect.
        if (d is not ScrollViewer viewer) return;

        // tira antes de pôr: o handler nunca fica ligado duas vezes
        viewer.PreviewMouseWheel -= AoRodar;
        // False only detaches, so turning it off leaves no handler behind.
        if ((bool)e.NewValue) viewer.PreviewMouseWheel += AoRodar;
    }

    private static void AoRodar(object sender, MouseWheelEventArgs e)
    {
        var viewer = (ScrollViewer)sender;
        // Marked handled in both branches, so the viewer's own vertical scroll never runs.
        e.Handled = true;

        // com Shift, a roda anda para o lado
        if (Keyboard.Modifiers.HasFlag(ModifierKeys.Shift))
        {
            // Delta is positive when the wheel rolls away. Offset 300 with Delta 120 asks for 180,
            // so it moves left.
            viewer.ScrollToHorizontalOffset(viewer.HorizontalOffset - e.Delta);
            return;
        }

        // sem o Shift, repassa ao pai para seguir a página
        if (VisualTreeHelper.GetParent(viewer) is UIElement pai)
        {
            // New args are needed because e is already handled. They are raised as the bubbling
            // MouseWheel, not the preview event, so an outer ScrollViewer scrolls the page.
            var repassar = new MouseWheelEventArgs(e.MouseDevice, e.Timestamp, e.Delta)
            {
                RoutedEvent = UIElement.MouseWheelEvent,
                Source = viewer
            };
            pai.RaiseEvent(repassar);
        }
    }
}
