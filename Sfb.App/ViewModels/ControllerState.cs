namespace Sfb.App.ViewModels;

/// <summary>Estado de um passo de sincronização.</summary>
public enum ControllerState
{
    /// <summary>
    /// Loading is 0, so a default-initialised state reads Loading.
    /// </summary>
    Loading,
    Finish,
    Empty,
    Update,
    Error,
}
