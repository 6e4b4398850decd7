using Sfb.Domain.Abstractions;
using Sfb.Domain.Auth;

namespace Sfb.App.Services;

/// <summary>Sincronizacao lado-aplicacao: corre a sincronizacao e depois valida o operador.<br />
/// Um operador bloqueado fica com a sessao fechada assim que a sincronizacao termina.</summary>
public sealed class SincronizacaoApp
{
    private readonly ISincronizacaoService sync;
    private readonly LoginService login;
    private readonly ISessaoOperador sessao;
    private readonly Navigation.INavigationService navegacao;
    private readonly ILogWriter log;

    public SincronizacaoApp(ISincronizacaoService sync, LoginService login, ISessaoOperador sessao, Navigation.INavigationService navegacao, ILogWriter log)
    {
        this.sync = sync;
        this.login = login;
        this.sessao = sessao;
        this.navegacao = navegacao;
        this.log = log;
    }

    /// <summary>Os passos que a sincronizacao corre.</summary>
    public IReadOnlyList<string> Passos => sync.Passos;

    /// <summary>
    /// The operator check runs after every completed sync, whatever its result; if the sync throws,
    /// the check is skipped.
    /// </summary>
    public async Task<ResultadoSync> SincronizarAsync(IProgress<ProgressoSync>? progresso = null)
    {
        ResultadoSync resultado = await sync.SincronizarAsync(progresso);
        await VerificarOperadorAsync();
        return resultado;
    }

    /// <summary>Repete um so passo da sincronizacao.</summary>
    public async Task<ResultadoSync> SincronizarPassoAsync(string passo)
    {
        ResultadoSync resultado = await sync.SincronizarPassoAsync(passo);
        await VerificarOperadorAsync();
        return resultado;
    }

    /// <summary>Repoe o envio de um comboio.</summary>
    public Task<ResultadoSync> ReporComboioAsync(int id) => sync.ReporComboioAsync(id);

    /// <summary>Depois de sincronizar, confirma se o operador continua ativo e, se nao, fecha a sessao e volta ao Login.</summary>
    private async Task VerificarOperadorAsync()
    {
        // The operator is read before any sign-out so the log can still name them.
        Domain.Models.User? operador = sessao.Atual;
        // No session means nothing to check; only a blocked operator is signed out.
        if (operador is null || !await login.EstaBloqueadoAsync(operador.Id))
        {
            return;
        }

        await log.LogAsync("Autenticação", "Operador " + operador.Email + " bloqueado após a sincronização: sessão terminada");
        // The session closes before Login is shown, so the Login screen opens with no operator
        // signed in.
        sessao.Sair();
        await navegacao.MostrarLoginAsync();
    }
}
