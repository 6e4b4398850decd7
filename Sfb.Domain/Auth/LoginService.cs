using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Common;
using Sfb.Domain.Models;

namespace Sfb.Domain.Auth;

/// <summary>Validação de login + troca e reposição de senha local.</summary>
public sealed class LoginService
{
    // Códigos do login: 0 sucesso, 1 campo vazio, -1 email/senha errados, -2 utilizador bloqueado.
    public const int CodigoVazio = 1;
    public const int CodigoInvalido = -1;
    public const int CodigoBloqueado = -2;

    // MudarSenha / ReporSenha (0 nos dois sucessos).
    public const int SenhaVazia = 1;
    public const int SenhaDiferente = 2; // só MudarSenha: nova ≠ confirmação
    public const int SenhaAtualInvalida = 3; // só MudarSenha
    public const int SenhaCurta = 4;
    public const int SenhaIgual = 5; // só MudarSenha
    public const int ReposicaoNaoAutorizada = 1; // só ReporSenha: operador não é o admin principal
    public const int ReposicaoUtilizadorInvalido = 2; // só ReporSenha: não existe / bloqueado

    private readonly IRepositoryUsers users;

    public LoginService(IRepositoryUsers users) => this.users = users;

    /// <summary>
    /// Login contra o cache local. Os códigos do `Result` são <see cref="CodigoVazio"/>,
    /// <see cref="CodigoInvalido"/> e <see cref="CodigoBloqueado"/>, acompanhados de um texto em inglês.
    /// </summary>
    public async Task<Result<User>> EntrarAsync(string email, string password, CancellationToken ct = default)
    {
        if (email.Length == 0 || password.Length == 0)
            return Result<User>.Falha(CodigoVazio, "email or password empty");

        var user = await users.PorEmailAsync(email, ct);
        if (user is null || user.Email != email || !Senha.Verificar(password, user.SenhaEfetiva))
            return Result<User>.Falha(CodigoInvalido, "email or password invalid");

        if (user.Bloqueado)
            return Result<User>.Falha(CodigoBloqueado, "user blocked");

        return Result<User>.Ok(user);
    }

    /// <summary>
    /// Passagem obrigatória pela troca de senha no login do <c>admin</c> (id 1) com a senha-padrão
    /// <see cref="Senha.AdminPadrao"/>.
    /// </summary>
    public static bool PrecisaMudarSenha(User user, string passwordUsada)
        => user.Id == User.AdminLocalId && passwordUsada == Senha.AdminPadrao;

    /// <summary>
    /// Troca a senha local do próprio operador. Valida a atual, exige 6+ caracteres e
    /// confirmação igual, grava o hash novo.
    /// </summary>
    public async Task<Result<User>> MudarSenhaAsync(int userId, string atual, string nova, string confirmar,
        CancellationToken ct = default)
    {
        if (atual.Length == 0 || nova.Length == 0 || confirmar.Length == 0)
            return Result<User>.Falha(SenhaVazia, "oldPassword, newPassword or confirmPassword empty");
        if (nova != confirmar)
            return Result<User>.Falha(SenhaDiferente, "newPassword and confirmPassword not equal");

        var user = await users.PorIdAsync(userId, ct);
        if (user is null || !Senha.Verificar(atual, user.SenhaEfetiva))
            return Result<User>.Falha(SenhaAtualInvalida, "oldPassword invalid");
        if (nova.Length < Senha.MinimoCaracteres)
            return Result<User>.Falha(SenhaCurta, "newPassword too short");
        if (nova == atual)
            return Result<User>.Falha(SenhaIgual, "newPassword equals oldPassword");

        var hash = Senha.Gerar(nova);
        await users.AtualizarSenhaLocalAsync(user.Id, hash, user.Password, ct);
        return Result<User>.Ok(user with { PasswordLocal = hash });
    }

    /// <summary>
    /// Só o admin principal (id 1) reescreve a senha local de um operador com a senha provisória.
    /// Devolve o utilizador alterado.
    /// </summary>
    public async Task<Result<User>> ReporSenhaAsync(int operadorId, int alvoId, CancellationToken ct = default)
    {
        if (operadorId != User.AdminLocalId)
            return Result<User>.Falha(ReposicaoNaoAutorizada, "only the local admin resets passwords");

        var alvo = await users.PorIdAsync(alvoId, ct);
        if (alvo is null || !alvo.PodeTerSenhaRepostaPor(operadorId))
            return Result<User>.Falha(ReposicaoUtilizadorInvalido, "user missing or not resettable");

        var hash = Senha.Gerar(Senha.Reposicao);
        await users.AtualizarSenhaLocalAsync(alvo.Id, hash, alvo.Password, ct);
        return Result<User>.Ok(alvo with { PasswordLocal = hash });
    }

    /// <summary>Bloqueio em modo passivo: erro de consulta nunca derruba a sessão.</summary>
    public async Task<bool> EstaBloqueadoAsync(int id, CancellationToken ct = default)
    {
        try
        {
            var user = await users.PorIdAsync(id, ct);
            return user is { Bloqueado: true };
        }
        catch (Exception) when (!ct.IsCancellationRequested)
        {
            return false;
        }
    }

    /// <summary>
    /// Operadores a remover do cache: os locais cujo id não está no conjunto remoto.
    /// <para>
    /// O conjunto remoto vazio não basta para mandar apagar: nesse caso não se remove ninguém.
    /// </para>
    /// </summary>
    public static IReadOnlyList<int> OperadoresARemover(IEnumerable<User> locais,
        IReadOnlyCollection<int> idsRemotos)
    {
        if (idsRemotos.Count == 0)
            return [];
        var remotos = idsRemotos.ToHashSet();
        return locais.Where(u => !remotos.Contains(u.Id)).Select(u => u.Id).ToList();
    }
}
