using Sfb.Domain.Models;

namespace Sfb.Domain.Abstractions;

/// <summary>
/// A fila de envios no servidor local — as tabelas <c>lotesEnviados</c> e <c>enviosLivres</c>
/// (API local). Estes dados são o único sítio onde a viagem vive enquanto não há rede.
/// </summary>
public interface IRepositoryLocalEnvios
{
    /// <summary>
    /// Grava os envios e as ligações aos bilhetes vendidos, em <b>uma</b> transacção.
    /// </summary>
    Task GuardarLotesAsync(TipoBilhete tipo, IReadOnlyList<EnvioPendente> lotes, IReadOnlyList<int> idsBilhetes, CancellationToken ct = default);

    /// <summary>Actualiza um lote da fila.</summary>
    Task AtualizarAsync(EnvioPendente lote, CancellationToken ct = default);

    /// <summary>Os lotes por integrar. Com <paramref name="tipo"/>, só os desse tipo; sem ele, todos.</summary>
    Task<IReadOnlyList<EnvioPendente>> PorEnviarAsync(TipoBilhete? tipo = null, CancellationToken ct = default);

    /// <summary>
    /// Os últimos envios, para o ecrã «Verificar actualizações».
    /// </summary>
    Task<IReadOnlyList<EnvioPendente>> RecentesAsync(int limite = 50, CancellationToken ct = default);

    /// <summary>
    /// These rows are the only copy of a trip while there is no network, so deleting a lot that
    /// never reached the server loses it for good.
    /// </summary>
    Task RemoverAsync(int id, CancellationToken ct = default);
}
