/*
 * Immutable cabin record whose sale state can be flipped into a new copy.
 */
namespace Sfb.Domain.Models;

public sealed record Camarote(int Id, string Nome, int Estado, int ComboioId)
{
    public const int Livre = 1;
    public const int Vendido = 2;

    /// <summary>
    /// Any Estado other than Livre, including Vendido, becomes Livre.
    /// </summary>
    public Camarote EstadoTrocado() => this with { Estado = Estado == Livre ? Vendido : Livre };
}
