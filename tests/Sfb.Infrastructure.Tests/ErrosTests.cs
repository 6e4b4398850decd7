/*
 * Drives the failure paths the background jobs rely on against the test server behind Ambiente.
 * Network loss comes from a closed loopback port. Server-side faults are set through AdminAsync
 * calls to /admin endpoints; for /admin/falhas these give a path, status, code, optional
 * retry_after and how many times to fail. The cases cover: a 304 for unchanged master data, a 503
 * and a 429 with waits, an invalid activation code, a device marked inactive or logged out,
 * refused, offline and rejected deposits, and the card API before activation and after revocation.
 * The closing service is built with a delay that records waits, so retry timing is checked without
 * sleeping.
 */
using System.Net;
using System.Net.Sockets;
using System.Text.Json.Nodes;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Cartoes;
using Sfb.Domain.Depositos;
using Sfb.Domain.Errors;
using Sfb.Domain.Fecho;
using Sfb.Domain.Models;
using Sfb.Infrastructure.Api;
using Xunit;

namespace Sfb.Infrastructure.Tests;

/// <summary>The failures the jobs rest on, as the server or the network give them.</summary>
public class ErrosTests
{
    /// <summary>
    /// Builds an unsaved baggage ticket (id 0, empty number) paid by MultiCaixa. Only the value
    /// changes between calls.
    /// </summary>
    private static BilheteBagagem Bagagem(double valor) =>
        new(0, "", "2026-03-10", "2026-03-11", valor, "Maria Joana", 10, 1, "MultiCaixa", 7, 1, "Unica", "Adulto", 1, 1, 1);

    /// <summary>
    /// Saves one sale and returns the local baggage tickets not yet closed, which is the list
    /// FecharAsync takes.
    /// </summary>
    private static async Task<IReadOnlyList<JsonObject>> VenderBagagemAsync(Ambiente a)
    {
        await a.Get<IRepositoryVendas>().GuardarAsync(Bagagem(254.4));
        return await a.Get<IRepositoryLocalBilhetes>().ListarAsync(TipoBilhete.Bagagem);
    }

    /// <summary>The service as DI builds it, with its waits between retries recorded instead of slept.</summary>
    private static FechoVendasService Fecho(Ambiente a, List<TimeSpan> esperas) =>
        new(a.Get<IRepositoryLocalEnvios>(), a.Get<IRepositoryRemoteEnvios>(), a.Get<IClock>(), null,
            (t, _) => { esperas.Add(t); return Task.CompletedTask; });

    /// <summary>
    /// Binds a listener to a loopback port the OS picks and returns that port once the using block
    /// has stopped the listener. With nothing listening, connections to the port are refused, which
    /// gives a quick network failure.
    /// </summary>
    private static int PortaFechada()
    {
        using var l = new TcpListener(IPAddress.Loopback, 0);
        l.Start();
        return ((IPEndPoint)l.LocalEndpoint).Port;
    }

    [Fact]
    public async Task Sem_ligacao_da_estado_zero_e_o_lote_fica_pendente()
    {
        await using var a = await Ambiente.AtivoAsync();
        var bilhetes = await VenderBagagemAsync(a);
        // Later API calls in this test go to the closed port, because they read this same options
        // object.
        a.Get<ApiV1Options>().BaseUrl = $"http://127.0.0.1:{PortaFechada()}/api/v1/";

        var erro = await Assert.ThrowsAsync<ApiV1Exception>(() => a.Get<IDispositivoService>().AtivarAsync("99999"));
        // A failure with no HTTP response comes back as status 0 with the network code.
        Assert.Equal((0, ApiV1Exception.CodigoRede), (erro.Status, erro.Codigo));
        Assert.Equal(EstadoDispositivo.SemLigacao, (await a.Get<ISincronizacaoService>().SincronizarPassoAsync("Contas")).Estado);

        var esperas = new List<TimeSpan>();
        var fecho = Fecho(a, esperas);
        // The one batch fails after its retries. The recorded waits are 5 s and then 30 s, none of
        // them slept, and the error is flagged as a network error.
        var resultado = Assert.Single(await fecho.FecharAsync(TipoBilhete.Bagagem, 7, bilhetes));
        Assert.True(resultado.Erro!.IsNetwork);
        Assert.Equal([TimeSpan.FromSeconds(5), TimeSpan.FromSeconds(30)], esperas);
        // The batch stays pending in the local queue. The tickets have already left the local
        // tickets list, so they now exist only inside that queued batch.
        Assert.Equal(EstadoEnvio.Pendente, resultado.Lote.Estado);
        Assert.Single(await a.Get<IRepositoryLocalEnvios>().PorEnviarAsync(TipoBilhete.Bagagem));
        Assert.Empty(await a.Get<IRepositoryLocalBilhetes>().ListarAsync(TipoBilhete.Bagagem));

        // With the server back, the queued batch goes out as it was.
        a.Get<ApiV1Options>().BaseUrl = ApiV1Options.Producao;
        var reenvio = Assert.Single(await fecho.EnviarPendentesAsync());
        Assert.Equal(EstadoEnvio.Enviado, reenvio.Lote.Estado);
        // The resend reports the Uuid of the batch that failed.
        Assert.Equal(resultado.Lote.Uuid, reenvio.Lote.Uuid);
    }

    [Fact]
    public async Task Dados_sem_alteracao_vem_em_304_e_servem_da_copia_guardada()
    {
        await using var a = await Ambiente.AtivoAsync();
        // The etag kept from an earlier data fetch is sent back, and the server answers that
        // nothing changed.
        var etag = await a.Get<IDeviceSessionStore>().LerDadosEtagAsync();
        Assert.NotNull(etag);

        var resposta = await a.Get<ApiV1Client>().GetAsync("dados", etag);
        Assert.True(resposta.NotModified);

        var fonte = a.Get<DadosMestreSource>();
        // After Invalidar, the stations resource still gives 2 entries, and the CacheDados file is
        // present on disk.
        fonte.Invalidar();
        Assert.Equal(2, (await fonte.RecursoAsync("estacoes")).Count);
        Assert.True(File.Exists(a.Get<AppPaths>().CacheDados));
    }

    [Fact]
    public async Task Servidor_ocupado_com_retry_after_e_o_lote_segue_na_segunda_tentativa()
    {
        await using var a = await Ambiente.AtivoAsync();
        var bilhetes = await VenderBagagemAsync(a);
        // Makes the server answer the next single request to envios/bagagem with 503 and a
        // retry_after of 1 s.
        await a.AdminAsync("/admin/falhas", new JsonObject
        {
            ["caminho"] = "envios/bagagem", ["status"] = 503, ["codigo"] = "erro_servidor", ["retry_after"] = 1, ["vezes"] = 1,
        });

        var esperas = new List<TimeSpan>();
        var resultado = Assert.Single(await Fecho(a, esperas).FecharAsync(TipoBilhete.Bagagem, 7, bilhetes));

        Assert.Null(resultado.Erro);
        // The only wait is the server's 1 s, not the 5 s used after a network failure. The second
        // attempt succeeds, so Tentativas is 2.
        Assert.Equal([TimeSpan.FromSeconds(1)], esperas);
        Assert.Equal((EstadoEnvio.Enviado, 2), (resultado.Lote.Estado, resultado.Lote.Tentativas));
        // MultiCaixa is not cash: the deposit owes nothing for this envio.
        Assert.Equal(0, Assert.Single(await a.Get<DepositosService>().EnviosLivresAsync()).ADepositar);
    }

    [Fact]
    public async Task Limite_de_pedidos_traz_o_tempo_de_espera()
    {
        // The device is not activated yet, and the server is set to answer its next activation
        // once with 429 and a 30 s wait.
        await using var a = await Ambiente.CriarAsync();
        await a.AdminAsync("/admin/falhas", new JsonObject
        {
            ["caminho"] = "dispositivo/ativar", ["status"] = 429, ["codigo"] = "limite_pedidos",
            ["erro"] = "Demasiadas tentativas.", ["retry_after"] = 30, ["vezes"] = 1,
        });

        var erro = await Assert.ThrowsAsync<ApiV1Exception>(() => a.Get<IDispositivoService>().AtivarAsync(a.Codigo));

        Assert.Equal((429, 30), (erro.Status, erro.RetryAfter));
        Assert.True(erro.IsRetryable);
        // MensagemAtivacao adds the wait in seconds, on a new line, after the server's error text.
        Assert.Equal("Demasiadas tentativas.\nTente de novo daqui a 30 s.", DispositivoService.MensagemAtivacao(erro));
        Assert.False(await a.Get<IDispositivoService>().IsAtivadoAsync());
    }

    [Fact]
    public async Task Codigo_de_ativacao_invalido_nao_ativa()
    {
        await using var a = await Ambiente.CriarAsync();
        // The test server refuses code 00000 with 422 codigo_invalido, and the device stays
        // unactivated.
        var erro = await Assert.ThrowsAsync<ApiV1Exception>(() => a.Get<IDispositivoService>().AtivarAsync("00000"));
        Assert.Equal((422, "codigo_invalido"), (erro.Status, erro.Codigo));
        Assert.False(await a.Get<IDispositivoService>().IsAtivadoAsync());
    }

    [Fact]
    public async Task Dispositivo_bloqueado_para_os_envios_e_guarda_o_lote()
    {
        await using var a = await Ambiente.AtivoAsync();
        var bilhetes = await VenderBagagemAsync(a);
        // Uses the id of the stored session to mark this device inactive on the server.
        var id = (await a.Get<IDispositivoService>().SessaoGuardadaAsync())!.Id;
        await a.AdminAsync($"/admin/dispositivos/{id}/inativo", new JsonObject { ["inativo"] = true });

        var resultado = Assert.Single(await a.Get<FechoVendasService>().FecharAsync(TipoBilhete.Bagagem, 7, bilhetes));

        // On a blocked-device error the batch is kept pending. The device check and a sync step
        // both report Bloqueado afterwards.
        Assert.True(resultado.Erro!.IsDeviceBlocked);
        Assert.Equal(EstadoEnvio.Pendente, resultado.Lote.Estado);
        Assert.Equal(EstadoDispositivo.Bloqueado, await a.Get<IDispositivoService>().VerificarAsync());
        Assert.Equal(EstadoDispositivo.Bloqueado, (await a.Get<ISincronizacaoService>().SincronizarPassoAsync("Contas")).Estado);
    }

    [Fact]
    public async Task Dispositivo_que_saiu_precisa_de_nova_ativacao()
    {
        await using var a = await Ambiente.AtivoAsync();
        var token = await a.Get<IDeviceSessionStore>().LerTokenAsync();
        var dispositivos = a.Get<IDispositivoService>();

        // SairAsync leaves the device unactivated locally.
        await dispositivos.SairAsync();

        Assert.False(await dispositivos.IsAtivadoAsync());
        // Puts the old token back, with whatever session remains or an empty one. Checking with
        // that token then gives ReativacaoNecessaria, not NaoAtivado.
        await a.Get<IDeviceSessionStore>().GuardarSessaoAsync(token!, (await dispositivos.SessaoGuardadaAsync())
            ?? new DispositivoSessao(0, "", "", 0, ""));
        Assert.Equal(EstadoDispositivo.ReativacaoNecessaria, await dispositivos.VerificarAsync());
    }

    [Fact]
    public async Task Deposito_recusado_sai_do_diario_e_diz_os_envios()
    {
        await using var a = await Ambiente.AtivoAsync();
        var comprovativo = Path.Combine(a.Raiz, "talao.png");
        // The file only needs to exist with some content to serve as the proof of deposit.
        await File.WriteAllBytesAsync(comprovativo, [0x89, 0x50, 0x4E, 0x47]);
        var depositos = a.Get<DepositosService>();

        // No envio with id 424242 was created in this environment. The server refuses the deposit
        // with 422 envios_invalidos and lists that id in the message.
        var resultado = await depositos.RegistarAsync(new NovoDeposito(Guid.NewGuid().ToString(), 7, 1, [424242], 100,
            "2026-03-10", "T-1", "Ana Costa", "", comprovativo, []));

        Assert.Null(resultado.Deposito);
        Assert.Equal((422, "envios_invalidos"), (resultado.Erro!.Status, resultado.Erro.Codigo));
        Assert.Equal("Há envios que não podem ser depositados.\nenvios: 424242", resultado.Erro.MensagemCompleta);
        // A deposit the server refuses is not kept in the local journal, unlike one that fails for
        // lack of network.
        Assert.Empty(await depositos.PendentesLocaisAsync());
    }

    [Fact]
    public async Task Deposito_sem_ligacao_fica_no_diario()
    {
        await using var a = await Ambiente.AtivoAsync();
        var comprovativo = Path.Combine(a.Raiz, "talao.png");
        await File.WriteAllBytesAsync(comprovativo, [0x89, 0x50, 0x4E, 0x47]);
        var recibo = Path.Combine(a.Raiz, "recibo.pdf");
        var foto = Path.Combine(a.Raiz, "foto.jpg");
        await File.WriteAllBytesAsync(recibo, [1]);
        await File.WriteAllBytesAsync(foto, [2]);
        a.Get<ApiV1Options>().BaseUrl = $"http://127.0.0.1:{PortaFechada()}/api/v1/";
        var uuid = Guid.NewGuid().ToString();
        // Both registrations share one uuid and the same fields; they differ only in their
        // attachments.
        NovoDeposito Deposito(params string[] anexos) => new(uuid, 7, 1, [1], 100, "2026-03-10", "T-1", "Ana Costa", "",
            comprovativo, [.. anexos.Select(f => new AnexoDeposito(f, ""))]);

        var resultado = await a.Get<DepositosService>().RegistarAsync(Deposito(recibo, foto));

        // Offline, the deposit is kept as one entry in the local journal.
        Assert.True(resultado.Erro!.IsNetwork);
        var guardado = Assert.Single(await a.Get<DepositosService>().PendentesLocaisAsync());

        // Sent again from the same form, with the first attachment swapped for another photo of the
        // same name as the second: the journal's copy of the second keeps its own content.
        var outraFoto = Path.Combine(Directory.CreateDirectory(Path.Combine(a.Raiz, "outra")).FullName, "foto.jpg");
        await File.WriteAllBytesAsync(outraFoto, [3]);
        await a.Get<DepositosService>().RegistarAsync(Deposito(foto, outraFoto));
        // guardado.Anexos[1] is foto.jpg from the first call. After the second call, which sends
        // that foto.jpg and then another foto.jpg holding byte 3, the copy still reads [2].
        Assert.Equal([2], await File.ReadAllBytesAsync(guardado.Anexos[1].Caminho));
    }

    [Fact]
    public async Task Deposito_rejeitado_pela_administracao_liberta_os_envios()
    {
        await using var a = await Ambiente.AtivoAsync();
        // Closes one baggage sale so exactly one free envio exists to deposit.
        await a.Get<FechoVendasService>().FecharAsync(TipoBilhete.Bagagem, 7, await VenderBagagemAsync(a));
        var depositos = a.Get<DepositosService>();
        var envio = Assert.Single(await depositos.EnviosLivresAsync());
        var comprovativo = Path.Combine(a.Raiz, "talao.png");
        await File.WriteAllBytesAsync(comprovativo, [0x89, 0x50, 0x4E, 0x47]);
        var uuid = Guid.NewGuid().ToString();
        // A MultiCaixa envio owes 0, as the 503 test shows, so declaring 10 makes TemDiferenca
        // true.
        var registado = (await depositos.RegistarAsync(new NovoDeposito(uuid, 7, 1, [envio.Id], 10, "2026-03-10",
            "T-2", "Ana Costa", "", comprovativo, []))).Deposito!;
        Assert.True(registado.TemDiferenca);

        // Records, through the admin endpoint, a rejection of this deposit with a reason.
        await a.AdminAsync($"/admin/depositos/{uuid}/decisao", new JsonObject { ["estado"] = "rejeitado", ["motivo"] = "Talão ilegível" });

        var rejeitado = (await depositos.ListarAsync(EstadoDeposito.Rejeitado)).Single();
        Assert.Equal((uuid, "Talão ilegível"), (rejeitado.Uuid, rejeitado.MotivoRejeicao));
        // Once the deposit is rejected, its envio is free again for a new deposit.
        Assert.Equal(envio.Id, Assert.Single(await depositos.EnviosLivresAsync()).Id);
    }

    [Fact]
    public async Task Cartoes_sem_ativacao_ou_revogados()
    {
        await using var a = await Ambiente.AtivoAsync();
        var cartoes = a.Get<ICartoesApi>();
        // Before any card activation, listing cards fails with SemToken.
        var semToken = await Assert.ThrowsAsync<CartaoApiException>(() => cartoes.ListarAsync());
        Assert.Equal(FalhaCartao.SemToken, semToken.Falha);

        // The code is derived from the station id so each environment has its own; for example,
        // station 3 gives 30003.
        var codigo = (30000 + a.EstacaoId).ToString();
        await a.AdminAsync("/admin/cartoes/codigos", new JsonObject { ["code"] = codigo, ["device"] = new JsonObject { ["name"] = "Caixa" } });
        var ativacao = a.Get<ICartoesAtivacao>();
        await ativacao.AtivarAsync(codigo);
        await ativacao.RevogarAsync();
        Assert.False(await ativacao.AtivadoAsync());

        // After RevogarAsync the same code no longer activates. The server refuses it with the
        // message checked below.
        var invalido = await Assert.ThrowsAsync<CartaoApiException>(() => ativacao.AtivarAsync(codigo));
        Assert.Equal((FalhaCartao.Recusado, "Código de ativação inválido."), (invalido.Falha, invalido.Message));
    }
}
