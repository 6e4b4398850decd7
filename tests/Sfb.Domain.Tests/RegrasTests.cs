/*
 * Pins down domain rules through xUnit tests: deposit form checks and file limits, which API
 * errors Manter keeps, password checks, operator privileges, tolerant JSON reading, fixed-format
 * money and time text, API string conversions, QR parsing, card code and PIN parsing, error
 * classes and the closing report's grouping. Every call works on values built inside the test, so
 * no server or database takes part.
 */
using System.Text.Json.Nodes;
using Sfb.Domain.Auth;
using Sfb.Domain.Cartoes;
using Sfb.Domain.Common;
using Sfb.Domain.Depositos;
using Sfb.Domain.Errors;
using Sfb.Domain.Fecho;
using Sfb.Domain.Models;
using Sfb.Domain.Qr;
using Xunit;

namespace Sfb.Domain.Tests;

public class ValidacaoDepositoTests
{
    /// <summary>
    /// A fixed day passed to every Validar call, so the future-date rule does not depend on the
    /// clock.
    /// </summary>
    private static readonly DateOnly Hoje = new(2026, 3, 10);

    /// <summary>
    /// A form that passes every rule; each failing case below changes one field with a with
    /// expression, so the message seen belongs to that field alone.
    /// </summary>
    private static FormularioDeposito Valido() =>
        new(2, 1, 1500.5, "T-001", "Ana Costa", "", "c:/talao.pdf", 0, Hoje);

    [Fact]
    public void Formulario_valido_e_data_de_hoje_passam()
    {
        Assert.Null(ValidacaoDeposito.Validar(Valido(), Hoje));
        // A value of 0 is accepted; only null, negative and NaN are refused, per the Falhas rows.
        Assert.Null(ValidacaoDeposito.Validar(Valido() with { Valor = 0 }, Hoje));
    }

    [Fact]
    public void Primeira_regra_falhada_e_a_reportada()
    {
        // Every field is invalid here, yet the expected message is MensagemSemEnvios, so that rule
        // is checked before all the per-field rules listed in Falhas.
        var tudoMal = new FormularioDeposito(0, 0, null, "", "", "", null, 99, Hoje.AddDays(1));
        Assert.Equal(ValidacaoDeposito.MensagemSemEnvios, ValidacaoDeposito.Validar(tudoMal, Hoje));
    }

    /// <summary>
    /// Each row breaks one field and gives the start of its message; limits are inclusive: 32
    /// characters for the slip number and depositor, 64 for the detail and 10 attachments, so 33,
    /// 65 and 11 fail.
    /// </summary>
    public static TheoryData<FormularioDeposito, string> Falhas => new()
    {
        { Valido() with { ContaId = 0 }, "Escolha a conta" },
        { Valido() with { Valor = null }, "Indique o valor" },
        { Valido() with { Valor = -1 }, "Indique o valor" },
        { Valido() with { Valor = double.NaN }, "Indique o valor" },
        { Valido() with { Numerotalao = "   " }, "Indique o número do talão" },
        { Valido() with { Numerotalao = new string('9', 33) }, "Nº do talão: até 32" },
        { Valido() with { Depositante = "" }, "Indique o depositante" },
        { Valido() with { Depositante = new string('a', 33) }, "Depositante: até 32" },
        { Valido() with { Detalhe = new string('d', 65) }, "Detalhe: até 64" },
        { Valido() with { Comprovativo = null }, "Junte o comprovativo" },
        { Valido() with { Anexos = 11 }, "No máximo 10 anexos" },
        { Valido() with { Data = Hoje.AddDays(1) }, "A data do depósito não pode ser futura" },
    };

    [Theory]
    [MemberData(nameof(Falhas))]
    public void Cada_regra_tem_a_sua_mensagem(FormularioDeposito f, string inicio)
    {
        // Only the message prefix is pinned, so text after it may change without breaking the
        // test.
        Assert.StartsWith(inicio, ValidacaoDeposito.Validar(f, Hoje));
    }

    [Fact]
    public void Limites_contam_apos_trim()
    {
        // 32 digits wrapped in spaces is 34 characters raw but passes, so the length limit applies
        // to the trimmed text.
        Assert.Null(ValidacaoDeposito.Validar(Valido() with { Numerotalao = " " + new string('9', 32) + " " }, Hoje));
    }

    [Fact]
    public void Totais_somam_em_centimos()
    {
        // The item total is aDepositar + naoNumerario; only the two split amounts feed the sums
        // below.
        EnvioLivre Envio(double aDepositar, double naoNumerario) =>
            new(1, "R", "regular", "D1", "Luanda", null, 1, aDepositar + naoNumerario, naoNumerario, aDepositar);
        // In plain double addition 0.1 + 0.2 gives 0.30000000000000004, yet the test expects
        // exactly 0.3, and 0.005 + 1.115 is expected as 1.13, so the totals come out rounded to
        // the cent.
        EnvioLivre[] envios = [Envio(0.1, 0.005), Envio(0.2, 1.115)];
        Assert.Equal(0.3, ValidacaoDeposito.TotalADepositar(envios));
        Assert.Equal(1.13, ValidacaoDeposito.TotalNaoNumerario(envios));
    }

    /// <summary>
    /// The proof limit is 5 × 1024 × 1024 bytes inclusive, one byte more fails; the extension check
    /// ignores case (.PDF passes), a 10 MB non-proof xlsx passes, and a name without extension
    /// reports "(.)".
    /// </summary>
    [Theory]
    [InlineData("talao.PDF", 5L * 1024 * 1024, true, null)]
    [InlineData("talao.pdf", 5L * 1024 * 1024 + 1, true, "Ficheiro maior que 5 MB.")]
    [InlineData("anexo.xlsx", 10L * 1024 * 1024, false, null)]
    [InlineData("anexo.exe", 1, false, "Tipo de ficheiro não permitido (.exe).")]
    [InlineData("semextensao", 1, true, "Tipo de ficheiro não permitido (.).")]
    public void Ficheiros_por_extensao_e_tamanho(string nome, long tamanho, bool comprovativo, string? erro)
    {
        Assert.Equal(erro, DepositosService.ValidarFicheiro(nome, tamanho, comprovativo));
    }

    [Fact]
    public void Manter_no_diario_so_erros_que_se_resolvem()
    {
        // Manter returns true for a network failure, 503, 409 in progress, 401 and 403 inactive
        // device; among these only the 422 invalid-deposit error returns false.
        Assert.True(DepositosService.Manter(ApiV1Exception.Rede()));
        Assert.True(DepositosService.Manter(new ApiV1Exception(503, "erro_servidor", "x")));
        Assert.True(DepositosService.Manter(new ApiV1Exception(409, "deposito_em_curso", "x")));
        Assert.True(DepositosService.Manter(new ApiV1Exception(401, "nao_autenticado", "x")));
        Assert.True(DepositosService.Manter(new ApiV1Exception(403, "dispositivo_inativo", "x")));
        Assert.False(DepositosService.Manter(new ApiV1Exception(422, "deposito_invalido", "x")));
    }
}

public class SenhaTests
{
    [Fact]
    public void Hash_bcrypt_verifica_so_a_senha_certa()
    {
        // Gerar yields a bcrypt hash, recognised by its "$2" prefix.
        var hash = Senha.Gerar("segredo1");
        Assert.StartsWith("$2", hash);
        Assert.True(Senha.Verificar("segredo1", hash));
        Assert.False(Senha.Verificar("segredo2", hash));
    }

    [Fact]
    public void Senha_guardada_em_texto_so_bate_quando_igual_e_nao_vazia()
    {
        // A stored value like "abc" is compared as plain text, and two empty strings still fail,
        // so a blank stored password never matches.
        Assert.True(Senha.Verificar("abc", "abc"));
        Assert.False(Senha.Verificar("", ""));
        Assert.False(Senha.Verificar("abd", "abc"));
    }

    [Fact]
    public void Hash_estragado_da_falso_sem_excecao()
    {
        // A value with the bcrypt prefix but far too short must give false rather than throw.
        Assert.False(Senha.Verificar("x", "$2a$11$curto"));
    }

    [Fact]
    public void Admin_padrao_verifica_contra_o_hash_semeado()
    {
        const string semeado = "$2a$11$mOAiydnIL32MsEEnPbaEFeXNWTE7UWQ8eG2z9Lee/byL.ob3G9Z5O";
        Assert.True(Senha.Verificar(Senha.AdminPadrao, semeado));
    }
}

public class UserTests
{
    /// <summary>
    /// Builds an active user with privilege 2 unless overridden; the id is passed twice to the
    /// constructor.
    /// </summary>
    private static User U(int id, int estado = User.EstadoAtivo, int privilegio = 2) =>
        new(id, "N", "n@x", id, estado, privilegio);

    [Fact]
    public void Privilegios_e_bloqueio()
    {
        // PodeGerir starts at privilege 4, PodeAdministrar at 5; state 7 counts as Bloqueado and
        // EstadoTrocado turns it back to EstadoAtivo.
        Assert.False(U(5, privilegio: 3).PodeGerir);
        Assert.True(U(5, privilegio: 4).PodeGerir);
        Assert.False(U(5, privilegio: 4).PodeAdministrar);
        Assert.True(U(5, privilegio: 5).PodeAdministrar);
        Assert.True(U(5, estado: 7).Bloqueado);
        Assert.Equal(User.EstadoAtivo, U(5, estado: 7).EstadoTrocado().EstadoId);
    }

    [Fact]
    public void Admin_local_nao_se_bloqueia_e_so_ele_repoe_senhas()
    {
        // AdminLocalId can never be blocked and nobody blocks themselves; only AdminLocalId may
        // reset another user's password, and never its own.
        Assert.False(U(User.AdminLocalId).PodeSerBloqueadoPor(9));
        Assert.False(U(9).PodeSerBloqueadoPor(9));
        Assert.True(U(9).PodeSerBloqueadoPor(1));
        Assert.True(U(9).PodeTerSenhaRepostaPor(User.AdminLocalId));
        Assert.False(U(9).PodeTerSenhaRepostaPor(8));
        Assert.False(U(User.AdminLocalId).PodeTerSenhaRepostaPor(User.AdminLocalId));
    }

    [Fact]
    public void Operadores_a_remover_nunca_com_lista_remota_vazia()
    {
        User[] locais = [U(1), U(2), U(3)];
        // An empty remote list removes nobody; with remote ids 1 and 3, only local user 2 is
        // removed.
        Assert.Empty(LoginService.OperadoresARemover(locais, []));
        Assert.Equal([2], LoginService.OperadoresARemover(locais, [1, 3]));
    }
}

public class JsonTests
{
    [Fact]
    public void Texto_de_string_numero_e_ausente()
    {
        // Texto gives a string's content, a number's JSON text, an object's compact JSON and
        // "null" for a missing key; TextoOuNulo gives null instead, also as an extension method.
        var o = JsonNode.Parse("""{"s":"olá","n":12.5,"o":{"a":1}}""")!.AsObject();
        Assert.Equal("olá", Json.Texto(o["s"]));
        Assert.Equal("12.5", Json.Texto(o["n"]));
        Assert.Equal("""{"a":1}""", Json.Texto(o["o"]));
        Assert.Equal("null", Json.Texto(o["falta"]));
        Assert.Null(Json.TextoOuNulo(o["falta"]));
        Assert.Equal("olá", o["s"].TextoOuNulo());
    }

    [Fact]
    public void Numero_so_de_numeros_json_e_inteiro_trunca()
    {
        // Numero and Inteiro read only JSON numbers, so the string "3" and true give null; Inteiro
        // truncates 2.9 to 2 rather than rounding.
        var o = JsonNode.Parse("""{"n":2.9,"s":"3","b":true}""")!.AsObject();
        Assert.Equal(2.9, Json.Numero(o["n"]));
        Assert.Equal(2, Json.Inteiro(o["n"]));
        Assert.Equal(2, o["n"].Inteiro());
        Assert.Null(Json.Numero(o["s"]));
        Assert.Null(Json.Inteiro(o["b"]));
        Assert.Null(o["falta"].Inteiro());
    }

    [Fact]
    public void Envio_pendente_le_o_payload()
    {
        var envio = new EnvioPendente
        {
            Uuid = "u", Tipo = TipoBilhete.Regular, CriadoEm = DateTimeOffset.UnixEpoch,
            Payload = JsonNode.Parse("""{"quant":"2","valor":10.5,"itens":[{"a":1},3]}""")!.AsObject(),
            Resposta = JsonNode.Parse("""{"aviso":"relogio_desfasado"}""")!.AsObject(),
        };
        // quant arrives as the string "2", so Quant reads 0; Itens keeps only the object element
        // and drops the bare 3; Aviso is read from Resposta, not Payload.
        Assert.Equal(0, envio.Quant);
        Assert.Equal(10.5, envio.Valor);
        Assert.Single(envio.Itens);
        Assert.Equal("relogio_desfasado", envio.Aviso);
    }
}

public class FormatoTests
{
    [Fact]
    public void Kz_e_decimal_com_separadores_fixos()
    {
        // Separators are fixed, dot for thousands and comma for decimals: 1234567.891 rounds to
        // ",89"; Kz always shows two decimals while Decimal drops trailing zeros, so 1234.5 gives
        // "1.234,5".
        Assert.Equal("1.234.567,89 Kz", Formato.Kz(1234567.891));
        Assert.Equal("0,00 Kz", Formato.Kz(0));
        Assert.Equal("1.234,5", Formato.Decimal(1234.5));
        Assert.Equal("0,06", Formato.Decimal(0.06));
    }

    [Fact]
    public void Double_como_o_dart_e_data_hora()
    {
        // DoubleDart keeps ".0" on whole numbers (500000 gives "500000.0"); DataHora pads day and
        // month but not hour or minute, so 9:07 prints "9:7".
        Assert.Equal("500000.0", Formato.DoubleDart(500000));
        Assert.Equal("0.1", Formato.DoubleDart(0.1));
        Assert.Equal("05/03/2026 9:7", Formato.DataHora(new DateTimeOffset(2026, 3, 5, 9, 7, 0, TimeSpan.Zero)));
    }
}

public class ConversoesTests
{
    [Fact]
    public void Estado_do_deposito_de_e_para_a_api()
    {
        Assert.Equal(EstadoDeposito.Validado, EstadoDepositoExtensions.FromApi("validado"));
        Assert.Equal(EstadoDeposito.Rejeitado, EstadoDepositoExtensions.FromApi("rejeitado"));
        // FromApi is case-sensitive and falls back to Pendente for an unmatched text such as
        // "Validado".
        Assert.Equal(EstadoDeposito.Pendente, EstadoDepositoExtensions.FromApi("Validado"));
        Assert.Equal("rejeitado", EstadoDeposito.Rejeitado.Api());
    }

    [Fact]
    public void Tipo_de_bilhete_de_e_para_a_api()
    {
        Assert.Equal(TipoBilhete.Bagagem, TipoBilheteExtensions.FromApi("bagagem"));
        // TryFromApi returns null for "Bagagem" with a capital letter.
        Assert.Null(TipoBilheteExtensions.TryFromApi("Bagagem"));
        Assert.Equal("bilhetexpressos", TipoBilhete.Expresso.Tabela());
        Assert.Equal("Relatorio Bagagens", TipoBilhete.Bagagem.Titulo());
    }

    [Fact]
    public void Qr_de_bilhete_e_de_envio()
    {
        Assert.Equal(new QrBilhete(TipoBilhete.Regular, "D1-000001/2026"),
            QrConteudo.Parse(QrConteudo.Bilhete(TipoBilhete.Regular, "D1-000001/2026")));
        // Parse trims around the separator, reads "s" in either case as an envio code and
        // upper-cases the code: " s | ab1" gives "AB1".
        Assert.Equal(new QrEnvio("AB1"), QrConteudo.Parse(" s | ab1"));
        // An unknown prefix is not split off: "X|12" becomes a ticket with no type whose number is
        // the whole text.
        Assert.Equal(new QrBilhete(null, "X|12"), QrConteudo.Parse("X|12"));
        // An empty prefix, a blank number or blank input all give null.
        Assert.Null(QrConteudo.Parse("|12"));
        Assert.Null(QrConteudo.Parse("R|  "));
        Assert.Null(QrConteudo.Parse("   "));
    }

    [Fact]
    public void Cartoes_codigo_pin_e_mensagens()
    {
        // Normalizar drops spaces and hyphens; five digits pass, four fail, and a letter fails.
        Assert.Equal("12345", CodigoAtivacaoCartao.Normalizar(" 12-345 "));
        Assert.Null(CodigoAtivacaoCartao.Normalizar("1234"));
        Assert.Null(CodigoAtivacaoCartao.Normalizar("12a45"));
        // Pin trims its input; ten digits are refused even though 1234567890 fits in an int, and
        // non-digits give null.
        Assert.Equal(1234, PagamentoCartao.Pin(" 1234 "));
        Assert.Null(PagamentoCartao.Pin("1234567890"));
        Assert.Null(PagamentoCartao.Pin("12x"));
        // Traduzir maps known English server texts to Portuguese, null to a generic refusal, and
        // passes any other text through unchanged.
        Assert.Equal("Saldo insuficiente no cartão.", PagamentoCartao.Traduzir("Insufficient balance."));
        Assert.Equal(PagamentoCartao.MensagemReativar, PagamentoCartao.Traduzir("Unauthenticated."));
        Assert.Equal("O servidor de cartões recusou o pedido.", PagamentoCartao.Traduzir(null));
        Assert.Equal("Outra", PagamentoCartao.Traduzir("Outra"));
    }
}

public class ApiV1ExceptionTests
{
    [Fact]
    public void Classes_de_erro()
    {
        // Rede is both network and retryable; 429 and a 409 are retryable, 422 is not; the two 403
        // codes split into reactivation versus blocked device.
        Assert.True(ApiV1Exception.Rede().IsNetwork);
        Assert.True(ApiV1Exception.Rede().IsRetryable);
        Assert.True(new ApiV1Exception(429, "limite", "x").IsRetryable);
        Assert.True(new ApiV1Exception(409, "envio_em_curso", "x").IsRetryable);
        Assert.False(new ApiV1Exception(422, "envios_invalidos", "x").IsRetryable);
        Assert.True(new ApiV1Exception(403, "sem_permissao", "x").RequiresReactivation);
        Assert.True(new ApiV1Exception(403, "dispositivo_inativo", "x").IsDeviceBlocked);
    }

    [Fact]
    public void Mensagem_completa_junta_os_detalhes()
    {
        var e = new ApiV1Exception(422, "envios_invalidos", "Envios inválidos",
            new JsonObject { ["envios"] = new JsonArray("a", "b"), ["campo"] = 3 });
        // Each detail key adds a line "key: value" in insertion order, with array items joined by
        // ", "; without details the message stands alone.
        Assert.Equal("Envios inválidos\nenvios: a, b\ncampo: 3", e.MensagemCompleta);
        Assert.Equal("Envios inválidos", new ApiV1Exception(500, "x", "Envios inválidos").MensagemCompleta);
    }
}

public class FechoTests
{
    [Fact]
    public void Agrupa_por_forma_comboio_e_classe_pela_ordem_de_chegada()
    {
        JsonObject Item(string fp, int comboio, string classe, double valor, double peso = 0) =>
            new() { ["formapagamento"] = fp, ["comboio_id"] = comboio, ["classe"] = classe, ["valor"] = valor, ["peso"] = peso };
        // Items group by payment form, train and class in first-seen order: the two MB items give
        // Amount 2, Value 2.5 + 2.5 = 5 and Weight 1 + 2 = 3, and the empty object lands in a
        // group keyed "", 0, "" with count 1.
        var grupos = FechoRelatorio.AgruparItens(
        [
            Item("MB", 5, "1", 2.5, 1), Item("Numerario", 5, "1", 10), Item("MB", 5, "1", 2.5, 2), new JsonObject(),
        ]);
        Assert.Equal(3, grupos.Count);
        Assert.Equal(new GrupoRelatorio("MB", 5, "1", Amount: 2, Value: 5.0, Weight: 3), grupos[0]);
        Assert.Equal(new GrupoRelatorio("", 0, "", Amount: 1, Value: 0, Weight: 0), grupos[2]);
    }

    [Fact]
    public void Itens_do_lote_levam_so_os_campos_do_tipo_e_valor_arredondado()
    {
        var bilhete = new BilheteExpresso(3, "N1", "2026-01-01", "2026-01-02", 3.456, "Rui Lopes", "2", "14", 1,
            "Numerario", 9, 4, "1ª Classe", "Adulto", 1, 1, 2, 1, 1, "Angola").ToJson();
        var outro = (JsonObject)bilhete.DeepClone();
        outro["user_id"] = 8;
        // Valor 3.456 comes out as 3.46; the expresso item keeps lugar as text and has no peso
        // field; the first item carries user_id 9 while the clone set to 8 comes out without
        // user_id.
        var itens = Fecho.FechoVendasService.MontarItens(TipoBilhete.Expresso, [bilhete, outro], 9);
        Assert.Equal(3.46, itens[0]["valor"]!.GetValue<double>());
        Assert.Equal("14", itens[0]["lugar"]!.GetValue<string>());
        Assert.Equal(9, itens[0]["user_id"]!.GetValue<int>());
        Assert.False(itens[1].ContainsKey("user_id"));
        Assert.False(itens[0].ContainsKey("peso"));
    }
}
