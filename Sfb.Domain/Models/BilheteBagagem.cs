namespace Sfb.Domain.Models;

using System.Text.Json.Nodes;

/// <summary>
/// Bilhete de bagagem (trocasbagagen): serviço INDEPENDENTE do
/// embarque — não liga a turma, níveis de pessoa nem lugares
/// marcados. Tem destino próprio em trocasbagagen. Na BD, PESO é
/// REAL — daí o double. CLASSE é o rótulo da turma (expresso) para
/// zona e secção do talão.
/// </summary>
public sealed record BilheteBagagem(
    int Id,
    string Numero,
    string Dataemissao,
    string Dataviagem,
    double Valor,
    string Passageiro,
    double Peso,
    int ContaId,
    string Formapagamento,
    int UserId,
    int ComboioId,
    string Classe,
    string TipoPassageiro,
    int HoraViagem,
    int TrocosbagagenId,
    int ProdutoId) : IBilhete
{
    /// <summary>
    /// Builds a new JsonObject on every call. The keys are the snake_case field names the server
    /// API receives, so renaming one breaks the payload. Peso and Valor go out as JSON numbers, and
    /// the ids as integers.
    /// </summary>
    public JsonObject ToJson() => new()
    {
        ["id"] = Id,
        ["numero"] = Numero,
        ["dataemissao"] = Dataemissao,
        ["dataviagem"] = Dataviagem,
        ["valor"] = Valor,
        ["passageiro"] = Passageiro,
        ["peso"] = Peso,
        ["conta_id"] = ContaId,
        ["formapagamento"] = Formapagamento,
        ["user_id"] = UserId,
        ["comboio_id"] = ComboioId,
        ["classe"] = Classe,
        ["tipo_passageiro"] = TipoPassageiro,
        ["hora_viagem"] = HoraViagem,
        ["trocosbagagen_id"] = TrocosbagagenId,
        ["produto_id"] = ProdutoId,
    };
}
