using System.Text.Json.Nodes;

namespace Sfb.Domain.Abstractions;

/// <summary>
/// As quebras e os lotes de bilhetes via API local.
///
/// A máquina de viagem pode não ter Internet, pelo que a venda fica primeiro no servidor local; a
/// ligação ao servidor central faz-se depois, quando alguém chama este serviço.
/// </summary>
/// <remarks>Os payloads e as respostas ficam como <see cref="JsonObject"/>.</remarks>
public interface IRepositoryRemoteEnvios
{
    /// <summary>
    /// Envia os lotes — <c>tipo</c> é <c>"lote"</c> ou <c>"livre"</c>.
    /// </summary>
    Task<JsonObject> EnviarAsync(string tipo, JsonObject payload, CancellationToken ct = default);

    /// <summary>
    /// Devolve a linha da lista com as ligações já actualizadas.
    /// </summary>
    Task<JsonObject> ConsultarAsync(string uuid, CancellationToken ct = default);
}
