/*
 * Runs each job end to end on the services that AddInfrastructure registers, against the test
 * server behind Ambiente. The jobs are: activating the device, syncing master data and sold seats,
 * saving numbered sales, closing and sending a batch, registering a deposit with files, using a
 * prepaid card, printing to a network printer and building a PDF manifest. VenderAsync sells
 * through the Domain's seat, price and validation rules, so seat counters and numbering move as
 * they do on the sale screen. Most tests start from AtivoAsync. The activation and full-sync tests
 * start from CriarAsync and activate with a.Codigo.
 */
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.Json.Nodes;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Cartoes;
using Sfb.Domain.Depositos;
using Sfb.Domain.Errors;
using Sfb.Domain.Fecho;
using Sfb.Domain.Models;
using Sfb.Domain.Rules;
using Sfb.Infrastructure.Api;
using Sfb.Infrastructure.Data;
using Sfb.Infrastructure.Printing;
using Xunit;

namespace Sfb.Infrastructure.Tests;

/// <summary>One test per job, through the services AddInfrastructure registers.</summary>
public class TrabalhosTests
{
    /// <summary>
    /// Builds an unsaved regular ticket paid in cash, placed in the seat's coach and seat.
    /// Passenger, value, seat and seller vary; every other field is fixed.
    /// </summary>
    private static BilheteRegular Regular(string passageiro, double valor, Assento assento, int userId = 7) =>
        new(0, "", "2026-03-10", "2026-03-11", "2026-03-10", valor, passageiro, assento.Carruagem, assento.Lugar, 1,
            "Numerario", userId, 1, "1ª Classe", "Adulto", 1, 1, 2, 1, 1, "Angola");

    /// <summary>Sells one regular ticket the way the sale screen does, with the Domain's seat and price rules.</summary>
    private static async Task<VendaRegistada> VenderAsync(Ambiente a, string passageiro)
    {
        var geral = a.Get<IRepositoryGeral>();
        // Train 1 has to exist in the synced data. If it is missing, the null-forgiving operator
        // lets a NullReferenceException surface on the next line.
        var comboio = (await geral.ComboioAsync(1))!;
        var tipo = (await geral.TiposComboioAsync()).Single(t => t.Id == comboio.TiposcombioId);
        // Picks the next seat of train 1 from its counters. AposVendaRegular gives the counters
        // after that sale, and they are saved in the same GuardarAsync call as the ticket.
        var assento = Lugares.Regular(comboio, tipo, 1);
        // Prices the journey for the arguments 1 and 2 with the adult factor; the numbering test
        // expects 1500.
        var valor = Preco.Regular(await geral.TrocosPassageiroAsync(), 1, 2, 1, Preco.FatorPassageiro(TipoPassageiro.Adulto));
        var bilhete = Regular(passageiro, valor, assento);
        // The ticket must pass the sale screen's validation before it is saved.
        Assert.True(ValidacaoVenda.Regular(bilhete, true).IsSuccess);
        return await a.Get<IRepositoryVendas>().GuardarAsync(bilhete, Lugares.AposVendaRegular(comboio, 1, assento));
    }

    [Fact]
    public async Task Ativar_o_dispositivo()
    {
        await using var a = await Ambiente.CriarAsync();
        var dispositivos = a.Get<IDispositivoService>();
        // A new environment reports NaoAtivado until activation.
        Assert.Equal(EstadoDispositivo.NaoAtivado, await dispositivos.VerificarAsync());

        var sessao = await dispositivos.AtivarAsync(a.Codigo);

        Assert.Equal(a.EstacaoId, sessao.EstacaoId);
        Assert.True(await dispositivos.IsAtivadoAsync());
        Assert.Equal(EstadoDispositivo.Ativo, await dispositivos.VerificarAsync());
        var config = await a.Get<IRepositoryConfigs>().LerAsync();
        // Activation writes into configs the station id and a device number made of D plus the
        // station id.
        Assert.Equal((a.EstacaoId, $"D{a.EstacaoId}"), (config.EstacaoId, config.DispositivoNumero));
        // The token is kept sealed on disk, not in plain text.
        var sessaoFicheiro = File.ReadAllBytes(a.Get<AppPaths>().Sessao);
        Assert.DoesNotContain("D" + a.EstacaoId, Encoding.UTF8.GetString(sessaoFicheiro));
    }

    [Fact]
    public async Task Sincronizar_os_dados_mestre()
    {
        await using var a = await Ambiente.CriarAsync();
        await a.Get<IDispositivoService>().AtivarAsync(a.Codigo);
        var sync = a.Get<ISincronizacaoService>();
        var passos = new List<ProgressoSync>();

        var resultado = await sync.SincronizarAsync(new SincronoProgress<ProgressoSync>(passos.Add));

        Assert.True(resultado.Ok);
        // There is one report per sync step plus one more, so Passos.Count + 1 entries in all.
        Assert.Equal(sync.Passos.Count + 1, passos.Count);
        var geral = a.Get<IRepositoryGeral>();
        // These values come from the test server's master data.
        Assert.Equal(["Luanda", "Malanje"], (await geral.EstacoesAsync()).Select(e => e.Nome));
        Assert.Equal(new Conta(1, "0040 0000 1234", "BAI"), (await geral.ContasAsync()).Single());
        Assert.Equal(424, (await geral.TrocosBagagemAsync()).Single().Distancia);
        Assert.Equal(["Angolana"], (await geral.NacionalidadesAsync()).Select(n => n.Nome));
        Assert.Contains(await a.Get<IRepositoryUsers>().ListarAsync(), u => u.Email == "rosa@rail.example" && u.PodeGerir);
    }

    [Fact]
    public async Task Sincronizar_guarda_os_lugares_vendidos_e_repor_comboio_os_devolve()
    {
        await using var a = await Ambiente.AtivoAsync();
        await VenderAsync(a, "Maria Joana");
        var geral = a.Get<IRepositoryGeral>();
        // The sale moved train 1's Lugar1 from 1 to 2.
        Assert.Equal(2, (await geral.ComboioAsync(1))!.Lugar1);

        Assert.True((await a.Get<ISincronizacaoService>().SincronizarPassoAsync("Comboios")).Ok);
        // A Comboios sync keeps the local counter at 2 after the sale.
        Assert.Equal(2, (await geral.ComboioAsync(1))!.Lugar1);

        Assert.True((await a.Get<ISincronizacaoService>().ReporComboioAsync(1)).Ok);
        // ReporComboioAsync sets the counter back to 1. An unknown train id such as 99 gives Ok
        // false.
        Assert.Equal(1, (await geral.ComboioAsync(1))!.Lugar1);
        Assert.False((await a.Get<ISincronizacaoService>().ReporComboioAsync(99)).Ok);
    }

    [Fact]
    public async Task Guardar_uma_venda_com_o_seu_numero()
    {
        await using var a = await Ambiente.AtivoAsync();
        int ano = (await a.Get<IRepositoryConfigs>().LerAsync()).AnoActual;

        var primeira = await VenderAsync(a, "Maria Joana");
        var segunda = await VenderAsync(a, "Pedro Lopes");

        // The number is D plus the station id, a six-digit counter and the year from configs. For
        // example, station 3 in 2026 gives D3-000001/2026 and then D3-000002/2026.
        Assert.Equal($"D{a.EstacaoId}-000001/{ano}", primeira.Numero);
        Assert.Equal($"D{a.EstacaoId}-000002/{ano}", segunda.Numero);
        var bilhetes = await a.Get<IRepositoryLocalBilhetes>().ListarAsync(TipoBilhete.Regular);
        // The two sales took seats 1 and 2 in order. Afterwards both Lugar1 and NumeroRegular
        // point to 3, the next to use.
        Assert.Equal([1, 2], bilhetes.Select(b => Sfb.Domain.Common.Json.Inteiro(b["lugar"])));
        // This is the first ticket's price as worked out in VenderAsync.
        Assert.Equal(1500, Sfb.Domain.Common.Json.Numero(bilhetes[0]["valor"]));
        Assert.Equal(3, (await a.Get<IRepositoryGeral>().ComboioAsync(1))!.Lugar1);
        Assert.Equal(3, (await a.Get<IRepositoryConfigs>().LerAsync()).NumeroRegular);
        // The database is encrypted at rest.
        var cabecalho = File.ReadAllBytes(a.Get<AppPaths>().BaseDados)[..15];
        Assert.NotEqual("SQLite format 3", Encoding.ASCII.GetString(cabecalho));
    }

    [Fact]
    public async Task Fechar_e_enviar_um_lote_de_vendas()
    {
        await using var a = await Ambiente.AtivoAsync();
        await VenderAsync(a, "Maria Joana");
        await VenderAsync(a, "Pedro Lopes");
        var bilhetes = await a.Get<IRepositoryLocalBilhetes>().ListarAsync(TipoBilhete.Regular);

        // Closes both local regular tickets as one batch for user 7.
        var resultados = await a.Get<FechoVendasService>().FecharAsync(TipoBilhete.Regular, 7, bilhetes);

        var lote = Assert.Single(resultados).Lote;
        Assert.Equal(EstadoEnvio.Enviado, lote.Estado);
        // The reference starts with R and the station id padded to two digits; for example,
        // station 3 gives R03-.
        Assert.StartsWith($"R{a.EstacaoId:D2}-", lote.Referencia);
        // Two tickets of 1500 each give a quantity of 2 and a value of 3000.
        Assert.Equal((2, 3000.0), (lote.Quant, lote.Valor));
        // A sent batch leaves no local tickets and nothing queued to send.
        Assert.Empty(await a.Get<IRepositoryLocalBilhetes>().ListarAsync(TipoBilhete.Regular));
        Assert.Empty(await a.Get<IRepositoryLocalEnvios>().PorEnviarAsync());
        var remoto = await a.Get<IRepositoryRemoteEnvios>().ConsultarAsync(lote.Uuid);
        Assert.Equal(lote.Referencia, remoto["referencia"]!.GetValue<string>());
        // The report for the sent batch names the station as Estação followed by its id.
        var relatorio = RelatorioImpressao.DeLote(lote, "?", new User(7, "Rosa", "r", 7, 1, 4), 1);
        Assert.Equal($"Estação {a.EstacaoId}", relatorio.Estacao);
    }

    [Fact]
    public async Task Registar_um_deposito_com_ficheiros()
    {
        await using var a = await Ambiente.AtivoAsync();
        await VenderAsync(a, "Maria Joana");
        await a.Get<FechoVendasService>().FecharAsync(TipoBilhete.Regular, 7,
            await a.Get<IRepositoryLocalBilhetes>().ListarAsync(TipoBilhete.Regular));
        var depositos = a.Get<DepositosService>();
        // Closing one sale leaves exactly one free envio. Its ADepositar is declared in full
        // below, so TemDiferenca comes out false.
        var envio = Assert.Single(await depositos.EnviosLivresAsync());
        var comprovativo = Path.Combine(a.Raiz, "talao.pdf");
        var anexo = Path.Combine(a.Raiz, "foto.jpg");
        await File.WriteAllBytesAsync(comprovativo, Encoding.ASCII.GetBytes("%PDF-1.4 talão"));
        await File.WriteAllBytesAsync(anexo, [0xFF, 0xD8, 0xFF]);
        var uuid = Guid.NewGuid().ToString();

        var resultado = await depositos.RegistarAsync(new NovoDeposito(uuid, 7, 1, [envio.Id], envio.ADepositar,
            "2026-03-10", "T-77", "Ana Costa", null, comprovativo, [new AnexoDeposito(anexo, "Fotografia")]));

        Assert.Null(resultado.Erro);
        var deposito = resultado.Deposito!;
        Assert.Equal(EstadoDeposito.Pendente, deposito.Resumo.Estado);
        // The account is shown as its bank and number from the synced account, and the operator
        // name comes from user 7.
        Assert.Equal("BAI · 0040 0000 1234", deposito.Conta);
        Assert.Equal("Rosa", deposito.Operador);
        // The attachment comes back named anexo, its index, an underscore and the original file
        // name.
        Assert.Equal([new AnexoRegistado("anexo0_foto.jpg", "Fotografia")], deposito.Anexos);
        Assert.False(deposito.TemDiferenca);
        // An accepted deposit leaves no journal entry and no folder of copied files under
        // Depositos, and its envio is no longer free.
        Assert.Empty(await depositos.PendentesLocaisAsync());
        Assert.Empty(await depositos.EnviosLivresAsync());
        Assert.Equal(uuid, (await depositos.ListarAsync(EstadoDeposito.Pendente)).Single().Uuid);
        Assert.False(Directory.Exists(Path.Combine(a.Get<AppPaths>().Depositos, uuid)));
    }

    [Fact]
    public async Task Consultar_um_cartao_e_debitar()
    {
        await using var a = await Ambiente.AtivoAsync();
        // The activation code and card number are derived from the station id; for example,
        // station 3 gives code 20003 and card 90003.
        var codigo = (20000 + a.EstacaoId).ToString();
        var numero = "9000" + a.EstacaoId;
        await a.AdminAsync("/admin/cartoes/codigos", new JsonObject
        {
            ["code"] = codigo,
            ["device"] = new JsonObject { ["name"] = "Caixa 1", ["station"] = new JsonObject { ["id"] = a.EstacaoId, ["name"] = "Luanda" } },
        });
        await a.AdminAsync("/admin/cartoes", new JsonObject
        {
            ["number"] = numero, ["pin"] = 1234, ["value"] = 10000, ["owner"] = "Ana Costa", ["province"] = "Luanda",
        });
        var cartoes = a.Get<ICartoesApi>();
        // Before the card activation, the card API reports that it is unavailable.
        Assert.False(await cartoes.DisponivelAsync());

        // Activation returns the device name set on the code. Login and debit both take the card
        // number and PIN.
        Assert.Equal("Caixa 1", (await a.Get<ICartoesAtivacao>().AtivarAsync(codigo)).Nome);
        var cartao = await cartoes.LoginAsync(numero, 1234);
        var movimento = await cartoes.DebitarAsync(numero, 1234, 1500);

        Assert.Equal(("Ana Costa", 10000.0), (cartao.Titular, cartao.Saldo));
        // Debiting 1500 from a balance of 10000 leaves 8500.
        Assert.Equal((10000.0, 1500.0, 8500.0), (movimento.SaldoInicial, movimento.Valor, movimento.SaldoFinal));
        Assert.Equal(movimento.Referencia, Assert.Single(await cartoes.MovimentosAsync(cartao.Id)).Referencia);
        var erro = await Assert.ThrowsAsync<CartaoApiException>(() => cartoes.LoginAsync(numero, 1111));
        Assert.Equal((FalhaCartao.Recusado, "PIN incorreto."), (erro.Falha, erro.Message));
        // 9000 is more than the 8500 left after the first debit.
        var saldo = await Assert.ThrowsAsync<CartaoApiException>(() => cartoes.DebitarAsync(numero, 1234, 9000));
        Assert.Equal("Saldo insuficiente no cartão.", saldo.Message);
    }

    [Fact]
    public async Task Imprimir_um_bilhete_numa_impressora_de_rede()
    {
        await using var a = await Ambiente.AtivoAsync();
        // A listener on a loopback port the OS picks acts as the network printer, and its address
        // goes into PrintEndereco.
        using var impressora = new TcpListener(IPAddress.Loopback, 0);
        impressora.Start();
        var configs = a.Get<IRepositoryConfigs>();
        await configs.GuardarAsync((await configs.LerAsync()) with
        {
            PrintEndereco = "127.0.0.1:" + ((IPEndPoint)impressora.LocalEndpoint).Port,
        });
        // The printer keeps every connection's bytes; the state check connects without sending any.
        var recebido = Task.Run(async () =>
        {
            while (true)
            {
                using var cliente = await impressora.AcceptTcpClientAsync();
                using var bytes = new MemoryStream();
                // CopyToAsync reads until the client closes its side, so the bytes read form the
                // whole job.
                await cliente.GetStream().CopyToAsync(bytes);
                if (bytes.Length > 0)
                    return bytes.ToArray();
            }
        });
        var tickets = a.Get<ITicketPrinter>();
        Assert.True((await tickets.EstadoAsync()).Pronta);

        await tickets.ImprimirAsync(new BilhetePassageiroImpressao(TipoBilhete.Regular, "D1-000001/2026", "101",
            "11/03/2026", "07:30", "Numerario", "Maria Joana", 1500, "Luanda", "Malanje", "1", "1ª Classe", "3",
            "Adulto", "Feminino"), new User(7, "Rosa", "r", 7, 1, 4));

        // Waits at most 10 s for the job, so a print that never arrives fails the test instead of
        // blocking it.
        var talao = EscPosInterpretador.Interpretar(await recebido.WaitAsync(TimeSpan.FromSeconds(10)), 80);
        var linhas = talao.Elementos.OfType<LinhaTalao>().Select(l => string.Concat(l.Segmentos.Select(s => s.Texto))).ToList();
        Assert.Contains(linhas, l => l.Contains("Bilhete - Regular"));
        Assert.Contains(linhas, l => l.Contains("Maria Joana"));
        Assert.Contains(linhas, l => l.Contains("Lugar: 3"));
        // The QR code carries the ticket number, and the job includes a cut.
        Assert.Contains(talao.Elementos, e => e is QrTalao q && q.Conteudo.Contains("D1-000001/2026"));
        Assert.Contains(talao.Elementos, e => e is CorteTalao);
        // The logo of the station's company (cfb) opens the ticket as its thermal raster.
        var logo = Assert.Single(talao.Elementos.OfType<ImagemTalao>()).Imagem;
        // The logo's raster must equal what Logos builds for the same width in dots.
        Assert.Equal(a.Get<Logos>().Termico("cfb", ContextoImpressao.Pontos(80))!.Pontos, logo.Pontos);
    }

    [Fact]
    public async Task Fazer_o_manifesto_em_pdf()
    {
        await using var a = await Ambiente.AtivoAsync();
        // Builds 60 manifest rows. Each has a 14-character number, and the last row's destination
        // is 9 where the others use 2.
        var bilhetes = Enumerable.Range(1, 60).Select(i => new JsonObject
        {
            ["numero"] = $"D1-{i:D6}/2026", ["passageiro"] = "Passageiro " + i, ["estacao_origem"] = 1,
            ["estacao_destino"] = i == 60 ? 9 : 2, ["classe"] = "1ª Classe", ["valor"] = 1500.0,
        }).ToList();

        var caminho = await a.Get<IPdfPreview>().ManifestoAsync(TipoBilhete.Regular, bilhetes);

        // The file name starts with MANIFESTO followed by the ticket type in capitals.
        Assert.StartsWith("MANIFESTOREGULAR-", Path.GetFileName(caminho));
        using var pdf = PdfSharp.Pdf.IO.PdfReader.Open(caminho, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import);
        // Each number is wider than its column and wraps onto a second line within it, so the
        // 60 rows fill 3 pages (on one line each they would fit in 2).
        Assert.Equal(3, pdf.PageCount);
        File.Delete(caminho);
    }
}

/// <summary>Progress that reports on the caller's thread, so the list is complete when the call returns.</summary>
internal sealed class SincronoProgress<T>(Action<T> acao) : IProgress<T>
{
    /// <summary>
    /// Calls the action immediately on the reporting thread. Progress&lt;T&gt;, by contrast, posts
    /// to a captured synchronization context, so reports could still be pending when the sync
    /// returns.
    /// </summary>
    public void Report(T value) => acao(value);
}
