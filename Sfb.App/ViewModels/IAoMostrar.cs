namespace Sfb.App.ViewModels;

/// <summary>ViewModel que faz trabalho sempre que a sua página é mostrada.</summary>
public interface IAoMostrar
{
    /// <summary>
    /// Awaited each time the page or entry is shown, including when the same page is shown again.
    /// </summary>
    Task AoMostrarAsync();
}
