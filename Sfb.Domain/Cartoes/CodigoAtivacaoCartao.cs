using System.Linq;

namespace Sfb.Domain.Cartoes;

/// <summary>Código de ativação de cartão de serviços VIP.</summary>
public static class CodigoAtivacaoCartao
{
    public const int Digitos = 5;

    /// <summary>Aceita só dígitos ASCII; espaços/traços são removidos. Devolve <c>null</c> se inválido.</summary>
    public static string? Normalizar(string? texto)
    {
        var digitos = new string((texto ?? "").Where(c => c != ' ' && c != '-').ToArray());
        // Non-ASCII digits fail IsAsciiDigit. Null input becomes empty and returns null.
        return digitos.Length == Digitos && digitos.All(char.IsAsciiDigit) ? digitos : null;
    }
}
