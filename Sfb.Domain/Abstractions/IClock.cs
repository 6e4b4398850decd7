namespace Sfb.Domain.Abstractions;

/// <summary>O relógio do sistema — abstraído para o domínio se poder testar com datas fixas.</summary>
public interface IClock
{
    /// <summary>
    /// Read through this interface rather than the system clock so tests can pin the date.
    /// </summary>
    DateTimeOffset Agora { get; }
}
