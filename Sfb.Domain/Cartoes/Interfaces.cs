using Sfb.Domain.Models;

namespace Sfb.Domain.Cartoes;

/// <summary>
/// Estado da ligação ao servidor de cartoes — token e dispositivo. Escolhido servidor a servidor; o
/// tablet fica ligado a sessão autenticada e a este dispositivo. Vive na base local — o fecho do dia
/// não os apaga, porque o utilizador pode voltar com outro fecho aberto e tem de continuar ligado.
/// Em memória nos testes ou num posto que corra só no browser.
/// </summary>
public interface ICartoesSessaoStore
{
    /// <summary>
    /// Token and device are read one at a time but written together by GuardarAsync, so both reads
    /// return the same stored session.
    /// </summary>
    Task<string> LerTokenAsync(CancellationToken ct = default);
    Task<CartaoDispositivo> LerDispositivoAsync(CancellationToken ct = default);
    /// <summary>
    /// Token and device go in one call, so the stored pair comes from one authenticated session on
    /// one server.
    /// </summary>
    Task GuardarAsync(string token, CartaoDispositivo dispositivo, CancellationToken ct = default);
    /// <summary>
    /// Clears both token and device; after this the tablet is tied to no session or device until it
    /// logs in again.
    /// </summary>
    Task LimparAsync(CancellationToken ct = default);
}

/// <summary>
/// Os movimentos de cartao do dia que estao nesta base, guardados como chegaram do servidor —
/// conta pendente de entrada e valor debitado, quando o registo pediu debito na conta. A consulta
/// le daqui quando o servidor de cartoes nao responde, e o fecho envia-os a factura, sem pedir nada
/// ao servidor outra vez.
/// </summary>
public interface IRepositoryMovimentosCartao
{
    /// <summary>Guarda (ou actualiza) o movimento de um bilhete do dia. <paramref name="numeroBilhete"/>
    /// e a numeracao do tipo na empresa — a mesma chave da tabela <c>bilhete</c> e da tabela de
    /// hashes — assim o fecho le os movimentos sem saber qual a chave do bilhete nesta base. O
    /// utilizador fica registado para, na transferencia de dias, o tablet enviar cada movimento com
    /// quem o fez.</summary>
    Task GuardarAsync(TipoBilhete tipo, string numeroBilhete, MovimentoCartao movimento, int userId, CancellationToken ct = default);

    /// <summary>Os movimentos guardados, por ordem de chegada, com o tipo e o numero do bilhete a que
    /// cada um respeita — para a consulta e para o fecho do dia. <paramref name="limite"/> e um tecto
    /// de bom senso; uma jornada tem muitas dezenas de bilhetes, centenas no maximo.</summary>
    Task<IReadOnlyList<MovimentoCartaoLocal>> ListarAsync(int limite = 500, CancellationToken ct = default);

    /// <summary>O movimento de um bilhete do dia, se ja foi obtido.</summary>
    Task<MovimentoCartao?> ObterAsync(TipoBilhete tipo, string numeroBilhete, CancellationToken ct = default);
}
