namespace Sfb.Domain.Auth;

/// <summary>PIN geral que desbloqueia a página de Configurações Gerais da sessão.</summary>
public static class PinConfiguracoes
{
    /// <summary>Valor fixo do PIN de Configurações Gerais.</summary>
    public const string Gerais = "072018";

    /// <summary>Compara o texto digitado (apara o teclado) com <see cref="Gerais"/>.</summary>
    public static bool Verificar(string? pin) => pin?.Trim() == Gerais;
}
