/*
 * Tests sale rules for regular, expresso and bagagem tickets: validation codes and which check
 * wins, fare lookup by route and class times a passenger factor, baggage price from distance,
 * weight and rate, next-seat allocation per class and its update after a sale, cabin choice, which
 * trains each kind may sell, ticket number text, and parsing of edited train and baggage class
 * values. The seat tests chain Lugares.Regular and AposVendaRegular as a sale would: ask for the
 * next seat, then keep the advanced train.
 */
using Sfb.Domain.Models;
using Sfb.Domain.Rules;
using Xunit;

namespace Sfb.Domain.Tests;

public class ValidacaoVendaTests
{
    /// <summary>
    /// The defaults make a valid regular ticket; tests override value, name or carriage one at a
    /// time.
    /// </summary>
    private static BilheteRegular Regular(double valor = 100, string nome = "Maria", int carruagem = 1) =>
        new(0, "1", "2026-01-01", "2026-01-01", "2026-01-01", valor, nome, carruagem, 1, 1, "Numerario",
            2, 1, "1ª Classe", "Adulto", 1, 1, 2, 1, 1, "Angola");

    private static BilheteBagagem Bagagem(double peso = 10, double valor = 50, string nome = "Joana") =>
        new(0, "1", "2026-01-01", "2026-01-01", valor, nome, peso, 1, "Numerario", 2, 1, "Unica", "Adulto", 1, 1, 1);

    [Fact]
    public void Regular_valido_passa_e_impressora_desconhecida_nao_bloqueia()
    {
        // A null printer state passes like true; only false blocks the sale.
        Assert.True(ValidacaoVenda.Regular(Regular(), true).IsSuccess);
        Assert.True(ValidacaoVenda.Regular(Regular(), null).IsSuccess);
    }

    [Fact]
    public void Regular_impressora_desligada_vem_antes_dos_outros_erros()
    {
        // Value and name are also invalid here, yet the printer code is returned, so that check
        // runs first.
        var r = ValidacaoVenda.Regular(Regular(valor: 0, nome: ""), false);
        Assert.Equal(ValidacaoVenda.CodigoImpressora, r.Codigo);
    }

    /// <summary>
    /// Each row breaks one field: value 0 gives the price code, the second row's name gives the
    /// name code while the default name passes, and carriage 0 gives the no-seats code.
    /// </summary>
    [Theory]
    [InlineData(0, "Maria", 1, ValidacaoVenda.CodigoTrocoNaoRegistado)]
    [InlineData(100, "Ana", 1, ValidacaoVenda.CodigoNomeInvalido)]
    [InlineData(100, "Maria", 0, ValidacaoVenda.CodigoSemLugares)]
    public void Regular_falhas_por_ordem(double valor, string nome, int carruagem, int codigo)
    {
        var r = ValidacaoVenda.Regular(Regular(valor, nome, carruagem), true);
        Assert.False(r.IsSuccess);
        Assert.Equal(codigo, r.Codigo);
    }

    [Fact]
    public void Expresso_sem_lugar_e_carruagem_texto_zero()
    {
        // Carriage and seat are both "0"; changing only Carruagem to "2" passes, so the no-seats
        // code follows the carriage text.
        var b = new BilheteExpresso(0, "1", "d", "d", 10, "Pedro", "0", "0", 1, "Numerario", 1, 1, "1ª Classe",
            "Adulto", 1, 1, 2, 1, 1, "Angola");
        Assert.Equal(ValidacaoVenda.CodigoSemLugares, ValidacaoVenda.Expresso(b).Codigo);
        Assert.True(ValidacaoVenda.Expresso(b with { Carruagem = "2" }).IsSuccess);
    }

    [Fact]
    public void Bagagem_peso_primeiro_depois_preco_e_nome()
    {
        // With weight and value both zero the weight code wins; the two-letter name fails the name
        // rule.
        Assert.Equal(ValidacaoVenda.CodigoPesoInvalido, ValidacaoVenda.Bagagem(Bagagem(peso: 0, valor: 0)).Codigo);
        Assert.Equal(ValidacaoVenda.CodigoTrocoNaoRegistado, ValidacaoVenda.Bagagem(Bagagem(valor: 0)).Codigo);
        Assert.Equal(ValidacaoVenda.CodigoNomeInvalido, ValidacaoVenda.Bagagem(Bagagem(nome: "Zé")).Codigo);
        Assert.True(ValidacaoVenda.Bagagem(Bagagem()).IsSuccess);
    }

    [Fact]
    public void ResultCode_liga_cada_codigo_ao_seu_campo()
    {
        // The validation codes equal ResultCode's price, age and seat codes.
        Assert.Equal(ValidacaoVenda.CodigoTrocoNaoRegistado, ResultCode.PrecoInvalido);
        Assert.Equal(ValidacaoVenda.CodigoNomeInvalido, ResultCode.IdadeInvalida);
        Assert.Equal(ValidacaoVenda.CodigoSemLugares, ResultCode.LugarIndisponivel);
    }
}

public class PrecoTests
{
    /// <summary>
    /// Route 1 to 2 costs 1000 in class 1 and 600 in class 2.
    /// </summary>
    private static readonly TrocoPassageiro[] Trocos =
    [
        new(1, 1000, 1, 2, 1),
        new(2, 600, 1, 2, 2),
    ];

    [Fact]
    public void Regular_tarifa_da_classe_nos_dois_sentidos_com_fator()
    {
        // A row matches its route in either direction: 2 to 1 in class 2 finds the 600 row, and
        // the child factor 0.5 turns 600 into 300.
        Assert.Equal(1000, Preco.Regular(Trocos, 1, 2, 1, 1.0));
        Assert.Equal(600, Preco.Regular(Trocos, 2, 1, 2, 1.0));
        Assert.Equal(300, Preco.Regular(Trocos, 1, 2, 2, Preco.FatorPassageiro(TipoPassageiro.Crianca)));
    }

    [Fact]
    public void Sem_troco_o_preco_e_zero()
    {
        // No row for destination 3 or for class 3 gives 0, not an error.
        Assert.Equal(0, Preco.Regular(Trocos, 1, 3, 1, 1.0));
        Assert.Equal(0, Preco.Regular(Trocos, 1, 2, 3, 1.0));
    }

    [Fact]
    public void Expresso_usa_o_tipo_como_classe()
    {
        TrocoExpresso[] trocos = [new(1, 5000, 1, 2, 1), new(2, 9000, 1, 2, 2)];
        // For expresso the type id plays the class: type 2 on 2 to 1 gives 9000.
        Assert.Equal(9000, Preco.Expresso(trocos, 2, 1, 2, 1.0));
        Assert.Equal(0, Preco.Expresso(trocos, 1, 2, 3, 1.0));
    }

    [Fact]
    public void Fatores_de_passageiro()
    {
        Assert.Equal(1.0, Preco.FatorPassageiro(TipoPassageiro.Adulto));
        Assert.Equal(0.5, Preco.FatorPassageiro(TipoPassageiro.Crianca));
        Assert.Equal(2.0, Preco.FatorPassageiro(TipoPassageiro.Multa));
        // An unknown passenger type such as 99 falls back to factor 1.0.
        Assert.Equal(1.0, Preco.FatorPassageiro(99));
    }

    [Fact]
    public void Bagagem_distancia_vezes_peso_vezes_preco_arredondado_ao_centimo()
    {
        var troco = new TrocoBagagem(1, "Luanda - Malanje", 424);
        var classe = new ClasseBagagem(1, "Unica", 0.06);
        // Price is distance × weight × rate: 424 × 10 × 0.06 = 254.4, and 7 × 20.55 × 0.06 = 8.631
        // rounds to 8.63; a missing route or class, or zero weight, gives 0.
        Assert.Equal(254.4, Preco.Bagagem(troco, 10, classe, 1.0));
        Assert.Equal(8.63, Preco.Bagagem(new TrocoBagagem(2, "x", 7), 20.55, classe, 1.0));
        Assert.Equal(0, Preco.Bagagem(null, 10, classe, 1.0));
        Assert.Equal(0, Preco.Bagagem(troco, 0, classe, 1.0));
        Assert.Equal(0, Preco.Bagagem(troco, 10, null, 1.0));
    }
}

public class LugaresTests
{
    /// <summary>
    /// Class capacities per carriage are 4, 60 and 80 seats.
    /// </summary>
    private static readonly TiposComboio Tipo = new(1, "Regional", 4, 60, 80);
    /// <summary>
    /// Class 1 sits in carriage 1 with next seat 3, class 2 in carriage 2 with next seat 60, and
    /// class 3 has no carriage (0).
    /// </summary>
    private static readonly Comboio Comboio = new(7, 101, 1, 2, 0, 3, 60, 1, 1);

    [Fact]
    public void Proximo_lugar_da_classe_e_livres_na_carruagem()
    {
        // Livres counts from the next seat to the class capacity: seats 3 and 4 of 4 leave 2, seat
        // 60 of 60 leaves 1.
        Assert.Equal(new Assento(1, 3), Lugares.Regular(Comboio, Tipo, 1));
        Assert.Equal(2, Lugares.Livres(Comboio, Tipo, 1));
        Assert.Equal(new Assento(2, 60), Lugares.Regular(Comboio, Tipo, 2));
        Assert.Equal(1, Lugares.Livres(Comboio, Tipo, 2));
    }

    [Fact]
    public void Esgotado_sem_carruagem_sem_tipo_ou_carruagem_cheia()
    {
        // A zero carriage, a null type, a null train or a next seat past capacity (5 > 4) each
        // yield Esgotado.
        Assert.Equal(Assento.Esgotado, Lugares.Regular(Comboio, Tipo, 3));
        Assert.Equal(Assento.Esgotado, Lugares.Regular(Comboio, null, 1));
        Assert.Equal(Assento.Esgotado, Lugares.Regular(null, Tipo, 1));
        Assert.Equal(Assento.Esgotado, Lugares.Regular(Comboio with { Lugar1 = 5 }, Tipo, 1));
        Assert.Equal(0, Lugares.Livres(Comboio with { Lugar1 = 5 }, Tipo, 1));
    }

    [Fact]
    public void Lugar_zero_conta_como_o_primeiro()
    {
        // A next seat of 0 is read as seat 1, so all 4 seats are free.
        Assert.Equal(new Assento(1, 1), Lugares.Regular(Comboio with { Lugar1 = 0 }, Tipo, 1));
        Assert.Equal(4, Lugares.Livres(Comboio with { Lugar1 = 0 }, Tipo, 1));
    }

    [Fact]
    public void Apos_venda_avanca_so_a_classe_vendida()
    {
        // Only Lugar1 moves, from 3 to 4; Esgotado or a null train gives null, leaving nothing to
        // store.
        var depois = Lugares.AposVendaRegular(Comboio, 1, new Assento(1, 3));
        Assert.Equal(Comboio with { Lugar1 = 4 }, depois);
        Assert.Null(Lugares.AposVendaRegular(Comboio, 1, Assento.Esgotado));
        Assert.Null(Lugares.AposVendaRegular(null, 1, new Assento(1, 3)));
    }

    [Fact]
    public void Vender_ate_esgotar_a_carruagem()
    {
        var c = Comboio;
        var vendidos = new List<Assento>();
        // Sells seat 3, then 4; Lugar1 then becomes 5, past the 4 seats, so Regular returns
        // Esgotado and the loop ends.
        for (var a = Lugares.Regular(c, Tipo, 1); a != Assento.Esgotado; a = Lugares.Regular(c, Tipo, 1))
        {
            vendidos.Add(a);
            c = Lugares.AposVendaRegular(c, 1, a)!;
        }
        Assert.Equal([new(1, 3), new(1, 4)], vendidos);
    }

    [Fact]
    public void Mapa_da_carruagem_marca_os_vendidos_antes_do_proximo()
    {
        // Mapa treats seats before the next seat (carriage 2, seat 3) as sold: seats 1 and 2 are
        // taken, 3 and 4 free of class 1's 4.
        var mapa = Lugares.Mapa(new Assento(2, 3), Tipo, 1)!;
        Assert.Equal(2, mapa.Carruagem);
        Assert.Equal(4, mapa.Total);
        Assert.True(mapa.Ocupado(2));
        Assert.False(mapa.Ocupado(3));
        Assert.Equal((2, 2), (mapa.Ocupados, mapa.Livres));
        Assert.Null(Lugares.Mapa(Assento.Esgotado, Tipo, 1));
        Assert.Null(Lugares.Mapa(new Assento(1, 1), null, 1));
    }

    [Fact]
    public void Expresso_primeira_classe_em_texto_e_camarote_livre_do_comboio()
    {
        Camarote[] camarotes =
        [
            new(1, "C1", Camarote.Vendido, 7),
            new(2, "X9", Camarote.Livre, 8),
            new(3, "C2", Camarote.Livre, 7),
        ];
        // First class returns carriage and next seat as text; for a cabin it picks the free one on
        // train 7, skipping C1 as sold and X9 as belonging to train 8.
        Assert.Equal(new AssentoExpresso("1", "3"), Lugares.Expresso(Comboio, Tipo, camarotes, ClasseExpresso.PrimeiraClasse));
        Assert.Equal(new AssentoExpresso("2", "C2"), Lugares.Expresso(Comboio, Tipo, camarotes, ClasseExpresso.Camarote));
        // Without C2 no cabin is free on train 7, so the result is Esgotado.
        Assert.Equal(AssentoExpresso.Esgotado,
            Lugares.Expresso(Comboio, Tipo, [camarotes[0], camarotes[1]], ClasseExpresso.Camarote));
    }

    [Fact]
    public void Apos_venda_expresso_e_camarote_vendido()
    {
        Assert.Equal(Comboio with { Lugar1 = 4 }, Lugares.AposVendaExpresso(Comboio, new AssentoExpresso("1", "3")));
        Assert.Null(Lugares.AposVendaExpresso(Comboio, AssentoExpresso.Esgotado));

        Camarote[] camarotes = [new(1, "C1", Camarote.Vendido, 7), new(3, "C1", Camarote.Livre, 9)];
        // CamaroteVendido returns the free cabin with that name, here the one on train 9, marked
        // Vendido, and null when no name matches.
        Assert.Equal(new Camarote(3, "C1", Camarote.Vendido, 9), Lugares.CamaroteVendido(camarotes, "C1"));
        Assert.Null(Lugares.CamaroteVendido(camarotes, "C7"));
    }
}

public class ComboiosVendaTests
{
    private static readonly TiposComboio[] Tipos = [new(1, "Regional", 10, 10, 10), new(2, "Expresso Luanda", 10, 4, 0)];
    private static readonly Comboio[] Comboios =
    [
        new(1, 300, 1, 1, 1, 1, 1, 1, 2),
        new(2, 100, 1, 1, 1, 1, 1, 1, 1),
        new(3, 200, 1, 1, 1, 1, 1, 1, 9),
    ];

    [Fact]
    public void Cada_bilhete_ve_os_seus_comboios_por_numero()
    {
        // Expresso sells only the expresso-type train (300), regular only the type-1 train (100),
        // and bagagem every train, including the one with unknown type 9, sorted by number.
        Assert.Equal([300], ComboiosVenda.Para(TipoBilhete.Expresso, Comboios, Tipos).Select(c => c.Numero));
        Assert.Equal([100], ComboiosVenda.Para(TipoBilhete.Regular, Comboios, Tipos).Select(c => c.Numero));
        Assert.Equal([100, 200, 300], ComboiosVenda.Para(TipoBilhete.Bagagem, Comboios, Tipos).Select(c => c.Numero));
    }

    [Fact]
    public void Tipo_expresso_pelo_nome_sem_olhar_a_maiusculas()
    {
        // Expresso() matches on the name ignoring case; "Expresso Luanda" in Tipos counts as well.
        Assert.True(new TiposComboio(1, "EXPRESSO", 0, 0, 0).Expresso());
        Assert.False(new TiposComboio(1, "Suburbano", 0, 0, 0).Expresso());
    }
}

public class NumeroBilheteTests
{
    /// <summary>
    /// The counters 7, 8 and 123 feed the bagagem, expresso and regular numbers, and the second
    /// value is the year field.
    /// </summary>
    private static readonly Config Config = new(1, 2026, 1, "", "", 1, 7, 8, 123, 0, "", "");

    [Fact]
    public void Contador_do_tipo_seis_digitos_e_ano()
    {
        // The counter is padded to six digits and followed by "/" and the year.
        Assert.Equal("000123/2026", NumeroBilhete.Formatar(Config, TipoBilhete.Regular));
        Assert.Equal("000008/2026", NumeroBilhete.Formatar(Config, TipoBilhete.Expresso));
        Assert.Equal("000007/2026", NumeroBilhete.Formatar(Config, TipoBilhete.Bagagem));
    }

    [Fact]
    public void Com_numero_de_dispositivo_este_vem_a_frente()
    {
        // A device number goes in front, joined by a hyphen.
        Assert.Equal("D07-000123/2026", NumeroBilhete.Formatar(Config with { DispositivoNumero = "D07" }, TipoBilhete.Regular));
    }
}

public class EdicaoTests
{
    private static readonly Comboio Comboio = new(7, 101, 1, 1, 1, 1, 1, 1, 1);
    private static readonly TiposComboio Tipo = new(1, "Regional", 4, 60, 80);

    [Fact]
    public void Comboio_valido_muda_carruagens_e_proximos_lugares()
    {
        // Entries are trimmed (" 3 "); seat 4 is class 1's top at capacity 4, and 0 is accepted
        // for both carriage and seat.
        var r = ComboioEdicao.Editar(Comboio, Tipo, ["2", " 3 ", "0"], ["4", "1", "0"]);
        Assert.Null(r.Erro);
        Assert.Equal(Comboio with { Carruagem1 = 2, Carruagem2 = 3, Carruagem3 = 0, Lugar1 = 4, Lugar2 = 1, Lugar3 = 0 }, r.Item);
    }

    [Theory]
    [InlineData("x", "1")]
    [InlineData("-1", "1")]
    [InlineData("1", "5")]
    [InlineData("1", "")]
    public void Comboio_invalido_diz_a_classe_e_nao_da_item(string carruagem, string lugar)
    {
        // A non-number, a negative carriage, seat 5 over class 1's capacity of 4, or an empty seat
        // each give no item and an error naming Classe 1.
        var r = ComboioEdicao.Editar(Comboio, Tipo, [carruagem, "1", "1"], [lugar, "1", "1"]);
        Assert.Null(r.Item);
        Assert.StartsWith("Classe 1", r.Erro);
    }

    [Fact]
    public void Comboio_sem_tipo_nao_limita_o_lugar()
    {
        // With no train type there is no capacity to check, so seat 500 passes.
        Assert.NotNull(ComboioEdicao.Editar(Comboio, null, ["1", "1", "1"], ["500", "1", "1"]).Item);
    }

    [Theory]
    [InlineData("0,06", 0.06)]
    [InlineData("1.234,5", 1234.5)]
    [InlineData("0.07", 0.07)]
    public void Classe_bagagem_le_o_valor_como_e_mostrado(string texto, double valor)
    {
        // The name is trimmed; the rate is read as displayed with a comma decimal ("0,06",
        // "1.234,5"), yet "0.07" with a lone dot also reads as 0.07.
        var r = ClasseBagagemEdicao.Editar(new ClasseBagagem(1, "Unica", 0.06), " Normal ", texto);
        Assert.Equal(new ClasseBagagem(1, "Normal", valor), r.Item);
    }

    [Theory]
    [InlineData("", "0,06")]
    [InlineData("Unica", "0")]
    [InlineData("Unica", "abc")]
    public void Classe_bagagem_invalida(string classe, string valor)
    {
        // An empty name, a zero rate or non-numeric text gives no item and an error.
        var r = ClasseBagagemEdicao.Editar(new ClasseBagagem(1, "Unica", 0.06), classe, valor);
        Assert.Null(r.Item);
        Assert.NotNull(r.Erro);
    }
}
