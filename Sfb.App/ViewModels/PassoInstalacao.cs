/*
 * Empresa, at value 0, is the default step, and Concluido comes last.
 */
namespace Sfb.App.ViewModels;

public enum PassoInstalacao
{
    Empresa,
    Servidor,
    Codigo,
    Sincronizacao,
    Concluido,
}
