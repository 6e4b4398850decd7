/*
 * An immutable positional record that holds one regular ticket and implements IBilhete, with
 * ToJson turning every field into a JsonObject keyed by snake_case names. Dates are kept as plain
 * strings and are never parsed here. Genero defaults to "Masculino" when the caller omits it.
 */
using System.Text.Json.Nodes;

namespace Sfb.Domain.Models;

/// <summary>
/// Espelha a tabela <c>bilhetes</c>. Os nomes dos campos seguem o PT-PT da
/// base de dados de propósito.
/// </summary>
public sealed record BilheteRegular(
    int Id,
    string Numero,
    string Dataemissao,
    string Dataviagem,
    string Dataregressao,
    double Valor,
    string Passageiro,
    int Carruagem,
    int Lugar,
    int ContaId,
    string Formapagamento,
    int UserId,
    int ComboioId,
    string Classe,
    string TipoPassageiro,
    int HoraViagem,
    int EstacaoOrigem,
    int EstacaoDestino,
    int NacionalidadeId,
    int ViagenId,
    string Pais,
    string Genero = "Masculino") : IBilhete
{
    /// <summary>
    /// Each call builds a new JsonObject that maps all 22 properties one to one. Readers of this
    /// JSON depend on these exact key spellings, such as "conta_id" and "viagen_id".
    /// </summary>
    public JsonObject ToJson() => new()
    {
        ["id"] = Id,
        ["numero"] = Numero,
        ["dataemissao"] = Dataemissao,
        ["dataviagem"] = Dataviagem,
        ["dataregressao"] = Dataregressao,
        ["valor"] = Valor,
        ["passageiro"] = Passageiro,
        ["carruagem"] = Carruagem,
        ["lugar"] = Lugar,
        ["conta_id"] = ContaId,
        ["formapagamento"] = Formapagamento,
        ["user_id"] = UserId,
        ["comboio_id"] = ComboioId,
        ["classe"] = Classe,
        ["tipo_passageiro"] = TipoPassageiro,
        ["hora_viagem"] = HoraViagem,
        ["estacao_origem"] = EstacaoOrigem,
        ["estacao_destino"] = EstacaoDestino,
        ["nacionalidade_id"] = NacionalidadeId,
        ["viagen_id"] = ViagenId,
        ["pais"] = Pais,
        ["genero"] = Genero,
    };
}
