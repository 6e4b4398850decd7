/*
 * Builds a card debit or credit movement from API JSON, trying English keys first and Portuguese
 * names as a fallback for each field. The amount is stored as a magnitude, and its direction goes
 * into Debito.
 */
using System.Text.Json.Nodes;
using Sfb.Domain.Common;

namespace Sfb.Domain.Cartoes;

/// <summary>Movimento de débito/crédito num cartão de serviços VIP.</summary>
public sealed record MovimentoCartao(
    string Referencia, string Titular, double SaldoInicial, double Valor, double SaldoFinal,
    int CartaoId, bool Debito = true, string Data = "")
{
    public static MovimentoCartao DeJson(JsonObject json)
    {
        // The signed value is kept because the debit flag below may be derived from its sign.
        var valor = Json.Numero(json["value"]) ?? Json.Numero(json["valor"]) ?? 0;
        var tipo = Json.TextoOuNulo(json["type"]);
        // With a "type" present, only the exact text "debit" marks a debit. Without it, a value of
        // -5 or 0 counts as a debit and 5 as a credit.
        return new MovimentoCartao(
            Referencia: Json.TextoOuNulo(json["reference"]) ?? Json.TextoOuNulo(json["referencia"]) ?? "",
            Titular: Json.TextoOuNulo(json["cardNumber"]) ?? Json.TextoOuNulo(json["titular"]) ?? "",
            SaldoInicial: Json.Numero(json["initialBalance"]) ?? Json.Numero(json["saldo_inicial"]) ?? 0,
            Valor: Math.Abs(valor),
            SaldoFinal: Json.Numero(json["finalBalance"]) ?? Json.Numero(json["saldo_pos"]) ?? 0,
            CartaoId: Json.Inteiro(json["cardId"]) ?? Json.Inteiro(json["cartaovip_id"]) ?? 0,
            Debito: tipo is null ? valor <= 0 : tipo == "debit",
            Data: Json.TextoOuNulo(json["createdAt"]) ?? "");
    }
}
