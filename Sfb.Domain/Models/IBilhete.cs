using System.Text.Json.Nodes;

namespace Sfb.Domain.Models;

/// <summary>
/// Contrato dos bilhetes de qualquer tipo — regular, expresso, bagagem.
/// Serve aos repositórios que operam sobre os três tipos de forma idêntica: anulação, fecho,
/// reimpressão, e o Livro de viagem.
/// </summary>
public interface IBilhete
{
    /// <summary>
    /// Id is this base's own key; card movements are looked up by ticket type and number instead.
    /// </summary>
    int Id { get; }
    string Numero { get; }
    double Valor { get; }
    string Passageiro { get; }
    int UserId { get; }

    /// <summary>Serializa o bilhete para o envio ao servidor (POST /api).</summary>
    JsonObject ToJson();
}
