/*
 * Holds one ticket's passenger, seat, payment, trip and station data as an immutable record and
 * turns it into a flat JSON object with snake_case keys, one key per value.
 */
using System.Text.Json.Nodes;

namespace Sfb.Domain.Models;

/// <summary>
/// As a positional record, two tickets are equal only when all twenty-one values match; Genero
/// falls back to "Masculino" when omitted.
/// </summary>
public sealed record BilheteExpresso(
    int Id, string Numero, string Dataemissao, string Dataviagem, double Valor,
    string Passageiro, string Carruagem, string Lugar, int ContaId, string Formapagamento,
    int UserId, int ComboioId, string Classe, string TipoPassageiro, int HoraViagem,
    int EstacaoOrigem, int EstacaoDestino, int NacionalidadeId, int ViagenId,
    string Pais, string Genero = "Masculino") : IBilhete
{
    /// <summary>
    /// Each call builds a new JsonObject; date fields are copied as the strings given, and the key
    /// "viagen_id" keeps that spelling.
    /// </summary>
    public JsonObject ToJson() => new()
    {
        ["id"] = Id, ["numero"] = Numero, ["dataemissao"] = Dataemissao, ["dataviagem"] = Dataviagem,
        ["valor"] = Valor, ["passageiro"] = Passageiro, ["carruagem"] = Carruagem, ["lugar"] = Lugar,
        ["conta_id"] = ContaId, ["formapagamento"] = Formapagamento, ["user_id"] = UserId,
        ["comboio_id"] = ComboioId, ["classe"] = Classe, ["tipo_passageiro"] = TipoPassageiro,
        ["hora_viagem"] = HoraViagem, ["estacao_origem"] = EstacaoOrigem, ["estacao_destino"] = EstacaoDestino,
        ["nacionalidade_id"] = NacionalidadeId, ["viagen_id"] = ViagenId, ["pais"] = Pais, ["genero"] = Genero,
    };
}
