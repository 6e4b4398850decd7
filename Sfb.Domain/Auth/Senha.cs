using System;

namespace Sfb.Domain.Auth;

/// <summary>
/// Hash/verificação de senha do cache local - adaptador em cima do BCrypt.Net-Next.
/// </summary>
public static class Senha
{
    /// <summary>Mínimo de caracteres de uma senha nova.</summary>
    public const int MinimoCaracteres = 6;

    /// <summary>Senha-padrão do operador local <c>admin</c>; troca obrigatória no login com ela.</summary>
    public const string AdminPadrao = "adminadmin";

    /// <summary>Senha provisória gravada na reposição de senha.</summary>
    public const string Reposicao = "12345678";

    /// <summary>BCrypt custo 11.</summary>
    public static string Gerar(string password) => BCrypt.Net.BCrypt.HashPassword(password, 11);

    /// <summary>
    /// Hashes BCrypt (<c>$2…</c>) são verificados pela biblioteca; uma senha guardada em texto
    /// segue literal enquanto bater. Falha de cripto vira <c>false</c>.
    /// </summary>
    public static bool Verificar(string password, string stored)
    {
        if (!stored.StartsWith("$2", StringComparison.Ordinal))
            return stored.Length > 0 && stored == password;
        try
        {
            return BCrypt.Net.BCrypt.Verify(password, stored);
        }
        catch (Exception)
        {
            return false;
        }
    }
}
