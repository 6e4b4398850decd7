/*
 * Names the three ticket kinds; together with a ticket number, the kind keys stored card
 * movements.
 */
namespace Sfb.Domain.Models;

public enum TipoBilhete
{
    Regular,
    Expresso,
    Bagagem
}
