namespace Sfb.Domain.Models;

/// <summary>
/// A classe do lugar do Expresso — 1 primeira, 2 camarote. Vive no
/// dominio para o mapper do fecho (ja no cartao de requisicao) a ler sem depender da
/// superficie grafica — aqui formavam uma cadeia que tambem liga a impressao,
/// sem o dominio poder apontar para la.
/// </summary>
public static class ClasseExpresso
{
    /// <summary>
    /// Numbered from 1, so a zero or unset class matches neither constant.
    /// </summary>
    public const int PrimeiraClasse = 1;
    public const int Camarote = 2;
}
