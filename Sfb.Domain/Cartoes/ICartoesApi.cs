namespace Sfb.Domain.Cartoes;

/// <summary>
/// Os serviços dos Cartões Externos.
/// </summary>
public interface ICartoesApi
{
    Task<bool> DisponivelAsync(CancellationToken ct = default);

    /// <summary>
    /// Os cartões disponíveis para o dispositivo.
    /// </summary>
    Task<IReadOnlyList<Cartao>> ListarAsync(CancellationToken ct = default);

    /// <summary>Entra com o número e o PIN do cartão.</summary>
    Task<Cartao> LoginAsync(string numero, int pin, CancellationToken ct = default);

    /// <summary>
    /// This takes the int card id, while LoginAsync and DebitarAsync take the string number with
    /// the PIN.
    /// </summary>
    Task<IReadOnlyList<MovimentoCartao>> MovimentosAsync(int cartaoId, CancellationToken ct = default);

    /// <summary>
    /// Debita o <paramref name="valor"/> no cartão.
    /// </summary>
    Task<MovimentoCartao> DebitarAsync(string numero, int pin, double valor, CancellationToken ct = default);
}
