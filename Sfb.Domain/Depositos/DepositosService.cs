using Sfb.Domain.Abstractions;
using Sfb.Domain.Errors;
using Sfb.Domain.Models;

namespace Sfb.Domain.Depositos;

/// <summary>Envio e estado dos depósitos.</summary>
public sealed class DepositosService
{
    private readonly IRepositoryRemoteDepositos _remote;
    private readonly IRepositoryLocalDepositos _local;
    private readonly IFicheirosDeposito _ficheiros;
    private readonly Func<TimeSpan, CancellationToken, Task> _esperar;

    /// <summary>Espera inicial após <c>deposito_em_curso</c> (o outro
    /// pedido está a gravar; uma segunda consulta depois de um instante
    /// resolve).</summary>
    public static readonly TimeSpan EsperaEmCurso = TimeSpan.FromSeconds(3);

    /// <summary>Tamanho máximo do comprovativo: 5&nbsp;MB.</summary>
    public const long MaxComprovativoBytes = 5L * 1024 * 1024;

    /// <summary>Tamanho máximo de um anexo: 10&nbsp;MB.</summary>
    public const long MaxAnexoBytes = 10L * 1024 * 1024;

    /// <summary>No máximo 10 anexos por depósito.</summary>
    public const int MaxAnexos = 10;

    /// <summary>Extensões aceites para o comprovativo: imagem ou PDF.</summary>
    public static readonly IReadOnlyList<string> ExtensoesComprovativo =
        ["jpg", "jpeg", "png", "webp", "pdf"];

    /// <summary>Extensões aceites para anexos (inclui Office).</summary>
    public static readonly IReadOnlyList<string> ExtensoesAnexo =
        ["jpg", "jpeg", "png", "webp", "pdf", "doc", "docx", "xls", "xlsx"];

    /// <param name="esperar">Espera real; injectável para testes.</param>
    public DepositosService(IRepositoryRemoteDepositos remote, IRepositoryLocalDepositos local,
                            IFicheirosDeposito ficheiros,
                            Func<TimeSpan, CancellationToken, Task>? esperar = null)
    {
        _remote = remote;
        _local = local;
        _ficheiros = ficheiros;
        // Without an injected wait, Task.Delay is used; a cancelled token ends it with an
        // exception that the ApiV1Exception handler in EnviarAsync does not catch.
        _esperar = esperar ?? Task.Delay;
    }

    /// <summary>Envios ainda por depositar, para seleccionar no
    /// registo.</summary>
    public Task<IReadOnlyList<EnvioLivre>> EnviosLivresAsync(CancellationToken ct = default)
        => _remote.EnviosLivresAsync(ct);

    /// <summary>Histórico dos depósitos.</summary>
    public Task<IReadOnlyList<DepositoResumo>> ListarAsync(
        EstadoDeposito? estado = null, CancellationToken ct = default)
        => _remote.ListarAsync(estado, ct);

    /// <summary>Um depósito por uuid.</summary>
    public Task<Deposito> ConsultarAsync(string uuid, CancellationToken ct = default)
        => _remote.ConsultarAsync(uuid, ct);

    /// <summary>Depósitos por sincronizar registados no diário local.</summary>
    public Task<IReadOnlyList<NovoDeposito>> PendentesLocaisAsync(
        CancellationToken ct = default)
        => _local.PendentesAsync(ct);

    /// <summary>Valida um ficheiro (extensão + tamanho conforme o
    /// destino) antes de o juntar ao formulário. <c>null</c> se aceite.</summary>
    public static string? ValidarFicheiro(string caminho, long tamanho, bool comprovativo)
    {
        // The extension is compared without the dot and in lower case, so "FOTO.JPG" passes; a
        // name with no extension is rejected.
        var extensao = Path.GetExtension(caminho).TrimStart('.').ToLowerInvariant();
        var extensoesOk = comprovativo ? ExtensoesComprovativo : ExtensoesAnexo;
        if (!extensoesOk.Contains(extensao))
            return $"Tipo de ficheiro não permitido (.{extensao}).";
        var max = comprovativo ? MaxComprovativoBytes : MaxAnexoBytes;
        // A size equal to the limit is accepted. The message shows whole megabytes: 5L * 1024 *
        // 1024 / (1024 * 1024) = 5.
        return tamanho <= max ? null : $"Ficheiro maior que {max / (1024 * 1024)} MB.";
    }

    /// <summary>Regista um depósito com os ficheiros, guarda-o no diário
    /// local e envia-o.</summary>
    public async Task<ResultadoDeposito> RegistarAsync(NovoDeposito novo,
        CancellationToken ct = default)
    {
        // Primeiro copia os ficheiros para o diário local e só depois
        // guarda o depósito pendente.
        var preparado = await _ficheiros.CopiarAsync(novo, ct);
        // Saved before sending, so a failed or interrupted send leaves the deposit in the journal
        // for the synchronizer.
        await _local.GuardarAsync(preparado, ct);
        return await EnviarAsync(preparado, ct);
    }

    /// <summary>Envia um depósito já guardado no diário. Os erros que
    /// vale manter ficam guardados para o sincronizador; com os restantes
    /// o depósito sai do diário.</summary>
    public async Task<ResultadoDeposito> EnviarAsync(NovoDeposito deposito,
        CancellationToken ct = default)
    {
        try
        {
            var registado = await _remote.RegistarAsync(deposito, ct);
            // Only after the server confirms does the deposit leave the journal and its files get
            // deleted.
            await ConcluirAsync(deposito.Uuid, ct);
            return new ResultadoDeposito(registado, null);
        }
        catch (ApiV1Exception e)
        {
            // A network failure or a concurrent request may hide a deposit that was in fact
            // recorded, so the same uuid is looked up before the error is reported.
            if (e.IsNetwork || e.Codigo == "deposito_em_curso")
            {
                // O outro pedido pode ter gravado. Espera e consulta
                // antes de dar o erro.
                if (e.Codigo == "deposito_em_curso")
                    await _esperar(EsperaEmCurso, ct);
                try
                {
                    // A successful lookup counts as success and clears the journal, just like a
                    // direct registration.
                    var registado = await _remote.ConsultarAsync(deposito.Uuid, ct);
                    await ConcluirAsync(deposito.Uuid, ct);
                    return new ResultadoDeposito(registado, null);
                }
                catch (ApiV1Exception)
                {
                    // Sem confirmação: segue como os restantes erros.
                }
            }
            // The error returned is always the original one, never the lookup's. Errors that
            // Manter accepts keep the journal entry.
            if (!Manter(e)) await _local.RemoverAsync(deposito.Uuid, ct);
            return new ResultadoDeposito(null, e);
        }
    }

    /// <summary>Erros em que vale guardar no diário para o
    /// sincronizador: retry automático, reactivação ou dispositivo
    /// bloqueado.</summary>
    public static bool Manter(ApiV1Exception e)
        => e.IsRetryable || e.RequiresReactivation || e.IsDeviceBlocked;

    // Retira do diário local o depósito confirmado e os seus ficheiros.
    private async Task ConcluirAsync(string uuid, CancellationToken ct)
    {
        await _local.RemoverAsync(uuid, ct);
        await _ficheiros.ApagarAsync(uuid, ct);
    }
}
