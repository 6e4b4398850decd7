namespace Sfb.Domain.Fecho;

/// <summary>
/// Havendo dados, o fecho termina bem ou mal — ninguem chama sucesso a um fluxo interrompido.
/// Separado do frasco para o mapper o poder mapear sem o Avalonia.
/// </summary>
public enum EstadoFecho
{
    Ok,
    /// <summary>Sem dados (dia sem viagens): nao houve nada a enviar — e certo, nao falha.</summary>
    Vazio,
    /// <summary>
    /// Used only when there was data and the closing did not finish.
    /// </summary>
    Falha
}
