using System.Globalization;
using System.Linq;

namespace Sfb.Domain.Cartoes;

/// <summary>Constantes e tradução das respostas dos gateways electrónicos.</summary>
public static class PagamentoCartao
{
    /// <summary>id do MetodoPagamento <c>pagamento_electronico</c>.</summary>
    public const int TipoPagamentoId = 3;

    public const string MensagemSemAtivacao =
        "Pagamento com cartões não ativado neste equipamento. Ative-o em Configurações › Passe Electronico.";

    public const string MensagemReativar =
        "O acesso aos cartões foi revogado ou substituído. Ative de novo o pagamento com cartões em Configurações › Passe Electronico.";

    public const string MensagemBloqueado =
        "Este equipamento está bloqueado no painel SFB+ para pagamentos com cartão. Contacte o administrador.";

    /// <summary>Mensagem do servidor → português (os gateways só respondem em inglês).</summary>
    public static string Traduzir(string? mensagem) => mensagem?.Trim() switch
    {
        "Card not found" or "Card not found." => "Cartão não encontrado.",
        "Pin incorrect." => "PIN incorreto.",
        "Insufficient balance." => "Saldo insuficiente no cartão.",
        "Card not avaliable." => "Cartão indisponível.",
        "Validation Error." => "Dados do cartão inválidos.",
        "Validation error" => "Código de ativação inválido.",
        // Sessão expirada ou substituída: é preciso reativar o pagamento com cartões.
        "Unauthenticated." => MensagemReativar,
        // Sem texto nenhum: não deixamos em branco.
        "" or null => "O servidor de cartões recusou o pedido.",
        string outra => outra,
    };

    /// <summary>PIN do utilizador do gateway: só dígitos, até 9.</summary>
    public static int? Pin(string? texto)
    {
        var t = texto?.Trim();
        return t is { Length: > 0, Length: <= 9 } && t.All(char.IsAsciiDigit)
            ? int.Parse(t, CultureInfo.InvariantCulture)
            : null;
    }
}
