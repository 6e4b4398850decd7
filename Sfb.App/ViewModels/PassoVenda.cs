/*
 * Comboio has value 0, making it the default; Formulario is 1.
 */
namespace Sfb.App.ViewModels;

public enum PassoVenda
{
    Comboio,
    Formulario,
}
