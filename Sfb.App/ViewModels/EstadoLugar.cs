namespace Sfb.App.ViewModels;

public enum EstadoLugar
{
    /// <summary>
    /// Livre is 0, the enum's default value.
    /// </summary>
    Livre,
    Ocupado,
    Proximo,
    /// <summary>O camarote atribuído à venda em curso.</summary>
    Selecionado,
}
