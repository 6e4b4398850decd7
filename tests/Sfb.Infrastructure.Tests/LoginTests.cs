/*
 * Checks operator login and password handling in LoginService on the local users table. One test
 * logs in as the seeded admin with the default password and then changes it. Another fixes the
 * order in which a password change is refused. A third has the admin reset a synced operator's
 * password and then blocks that operator. Each result carries a Codigo that is compared with
 * LoginService's constants.
 */
using Sfb.Domain.Abstractions;
using Sfb.Domain.Auth;
using Sfb.Domain.Models;
using Xunit;

namespace Sfb.Infrastructure.Tests;

/// <summary>Operator login against the local users table (LoginService over RepositoryUsers).</summary>
public class LoginTests
{
    [Fact]
    public async Task Admin_semeado_entra_com_a_senha_padrao_e_tem_de_a_mudar()
    {
        await using var a = await Ambiente.CriarAsync();
        var login = a.Get<LoginService>();

        var entrada = await login.EntrarAsync("admin@rail.example", Senha.AdminPadrao);
        Assert.True(entrada.IsSuccess);
        // PrecisaMudarSenha is true here because the user logged in with the default password.
        Assert.True(LoginService.PrecisaMudarSenha(entrada.Value, Senha.AdminPadrao));

        var mudanca = await login.MudarSenhaAsync(1, Senha.AdminPadrao, "novaSenha1", "novaSenha1");
        Assert.True(mudanca.IsSuccess);
        // Once the password has changed, the old default password gives CodigoInvalido.
        Assert.Equal(LoginService.CodigoInvalido, (await login.EntrarAsync("admin@rail.example", Senha.AdminPadrao)).Codigo);
        Assert.True((await login.EntrarAsync("admin@rail.example", "novaSenha1")).IsSuccess);
    }

    [Fact]
    public async Task Mudar_senha_recusa_por_ordem()
    {
        await using var a = await Ambiente.CriarAsync();
        var login = a.Get<LoginService>();
        // This call has an empty current password and a too-short new one, and it gets SenhaVazia,
        // so emptiness is checked before length. Each of the calls below breaks a single rule.
        Assert.Equal(LoginService.SenhaVazia, (await login.MudarSenhaAsync(1, "", "a", "a")).Codigo);
        Assert.Equal(LoginService.SenhaDiferente, (await login.MudarSenhaAsync(1, Senha.AdminPadrao, "abcdef", "abcdeg")).Codigo);
        Assert.Equal(LoginService.SenhaAtualInvalida, (await login.MudarSenhaAsync(1, "errada", "abcdef", "abcdef")).Codigo);
        Assert.Equal(LoginService.SenhaCurta, (await login.MudarSenhaAsync(1, Senha.AdminPadrao, "abc", "abc")).Codigo);
        Assert.Equal(LoginService.SenhaIgual, (await login.MudarSenhaAsync(1, Senha.AdminPadrao, Senha.AdminPadrao, Senha.AdminPadrao)).Codigo);
    }

    [Fact]
    public async Task Operador_sincronizado_bloqueado_nao_entra_e_so_o_admin_repoe_a_senha()
    {
        await using var a = await Ambiente.AtivoAsync();
        var login = a.Get<LoginService>();
        var users = a.Get<IRepositoryUsers>();

        // The first argument is who resets and the second is whose password. User 7 may not reset,
        // and admin 1 may not reset itself. When admin 1 resets user 7, that user can log in with
        // Senha.Reposicao.
        Assert.Equal(LoginService.ReposicaoNaoAutorizada, (await login.ReporSenhaAsync(7, 7)).Codigo);
        Assert.Equal(LoginService.ReposicaoUtilizadorInvalido, (await login.ReporSenhaAsync(1, 1)).Codigo);
        Assert.True((await login.ReporSenhaAsync(1, 7)).IsSuccess);
        Assert.True((await login.EntrarAsync("rosa@rail.example", Senha.Reposicao)).IsSuccess);

        await users.AtualizarEstadoAsync(7, User.EstadoBloqueado);
        // A blocked user gets CodigoBloqueado even with the right password.
        Assert.Equal(LoginService.CodigoBloqueado, (await login.EntrarAsync("rosa@rail.example", Senha.Reposicao)).Codigo);
        Assert.True(await login.EstaBloqueadoAsync(7));

        // A new sync keeps the local password while the network one is unchanged.
        await users.AtualizarEstadoAsync(7, User.EstadoAtivo);
        Assert.True((await a.Get<ISincronizacaoService>().SincronizarPassoAsync("Utilizadores")).Ok);
        Assert.True((await login.EntrarAsync("rosa@rail.example", Senha.Reposicao)).IsSuccess);
    }
}
