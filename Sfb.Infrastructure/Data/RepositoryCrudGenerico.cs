/*
 * Describes each SQLite table the data layer handles as a Tabela<T> value: its name, an INSERT OR
 * REPLACE statement, a function giving the parameter object, and a function building the model
 * from a row. Tabelas holds one static descriptor per table, created once when the class is first
 * used. Writing passes the model through Parametros into the statement. Reading turns each row,
 * keyed by column name, into a model through Map.
 */
using System.Data.Common;
using Dapper;
using Microsoft.Data.Sqlite;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Models;

namespace Sfb.Infrastructure.Data;

/// <summary>
/// Map receives a row as a dictionary keyed by column name, so the lambdas look up columns by name,
/// and column order in a query does not affect the mapping.
/// </summary>
internal sealed record Tabela<T>(
    string Nome,
    string Insert,
    Func<T, object> Parametros,
    Func<IDictionary<string, object>, T> Map);

internal static class Tabelas
{
    /// <summary>
    /// Parametros returns the model itself, so Dapper takes the @ values from properties of the
    /// same name. Renaming a property without editing the SQL breaks the binding.
    /// </summary>
    public static readonly Tabela<Comboio> Comboios = new(
        "comboios",
        "INSERT OR REPLACE INTO comboios (id, numero, carruagem1, carruagem2, carruagem3, lugar1, lugar2, lugar3, tiposcombio_id)\r\nVALUES (@Id, @Numero, @Carruagem1, @Carruagem2, @Carruagem3, @Lugar1, @Lugar2, @Lugar3, @TiposcombioId)",
        c => c,
        r => new Comboio(Linhas.Int(r, "id"), Linhas.Int(r, "numero"), Linhas.Int(r, "carruagem1"), Linhas.Int(r, "carruagem2"),
            Linhas.Int(r, "carruagem3"), Linhas.Int(r, "lugar1"), Linhas.Int(r, "lugar2"), Linhas.Int(r, "lugar3"), Linhas.Int(r, "tiposcombio_id")));

    /// <summary>
    /// INSERT OR REPLACE deletes any row with a clashing id and inserts the new one whole, so every
    /// column has to be supplied each time, unlike an ON CONFLICT DO UPDATE.
    /// </summary>
    public static readonly Tabela<TiposComboio> TiposComboio = new(
        "tiposcomboios",
        "INSERT OR REPLACE INTO tiposcomboios (id, nome, lugarclasse1, lugarclasse2, lugarclasse3)\r\nVALUES (@Id, @Nome, @Lugarclasse1, @Lugarclasse2, @Lugarclasse3)",
        t => t,
        r => new TiposComboio(Linhas.Int(r, "id"), Linhas.Texto(r, "nome"), Linhas.Int(r, "lugarclasse1"), Linhas.Int(r, "lugarclasse2"), Linhas.Int(r, "lugarclasse3")));

    /// <summary>
    /// Model and column names can differ: the Nome property is written to the camarote column, and
    /// the mapper reads it back from that column.
    /// </summary>
    public static readonly Tabela<Camarote> Camarotes = new(
        "camarotes",
        "INSERT OR REPLACE INTO camarotes (id, camarote, estado, comboio_id) VALUES (@Id, @Nome, @Estado, @ComboioId)",
        c => c,
        r => new Camarote(Linhas.Int(r, "id"), Linhas.Texto(r, "camarote"), Linhas.Int(r, "estado"), Linhas.Int(r, "comboio_id")));

    public static readonly Tabela<TrocoPassageiro> TrocosPassageiro = new(
        "trocospassageiros",
        "INSERT OR REPLACE INTO trocospassageiros (id, valor, estacao_origem, estacao_destino, classe_id)\r\nVALUES (@Id, @Valor, @EstacaoOrigem, @EstacaoDestino, @ClasseId)",
        t => t,
        r => new TrocoPassageiro(Linhas.Int(r, "id"), Linhas.Real(r, "valor"), Linhas.Int(r, "estacao_origem"), Linhas.Int(r, "estacao_destino"), Linhas.Int(r, "classe_id")));

    public static readonly Tabela<TrocoExpresso> TrocosExpresso = new(
        "trocoexpressos",
        "INSERT OR REPLACE INTO trocoexpressos (id, valor, estacao_origem, estacao_destino, tipoexpresso_id)\r\nVALUES (@Id, @Valor, @EstacaoOrigem, @EstacaoDestino, @TipoexpressoId)",
        t => t,
        r => new TrocoExpresso(Linhas.Int(r, "id"), Linhas.Real(r, "valor"), Linhas.Int(r, "estacao_origem"), Linhas.Int(r, "estacao_destino"), Linhas.Int(r, "tipoexpresso_id")));

    /// <summary>
    /// Here troco is text and distancia an integer, unlike the passenger and express tables, where
    /// valor is read as a number.
    /// </summary>
    public static readonly Tabela<TrocoBagagem> TrocosBagagem = new(
        "trocosbagagens",
        "INSERT OR REPLACE INTO trocosbagagens (id, troco, distancia) VALUES (@Id, @Troco, @Distancia)",
        t => t,
        r => new TrocoBagagem(Linhas.Int(r, "id"), Linhas.Texto(r, "troco"), Linhas.Int(r, "distancia")));

    public static readonly Tabela<ClasseBagagem> ClassesBagagem = new(
        "classesbagagens",
        "INSERT OR REPLACE INTO classesbagagens (id, classe, valor) VALUES (@Id, @Classe, @Valor)",
        c => c,
        r => new ClasseBagagem(Linhas.Int(r, "id"), Linhas.Texto(r, "classe"), Linhas.Real(r, "valor")));

    public static readonly Tabela<Estacao> Estacoes = new(
        "estacaos",
        "INSERT OR REPLACE INTO estacaos (id, estacao) VALUES (@Id, @Nome)",
        e => e,
        r => new Estacao(Linhas.Int(r, "id"), Linhas.Texto(r, "estacao")));

    public static readonly Tabela<Horario> Horarios = new(
        "horarios",
        "INSERT OR REPLACE INTO horarios (id, hora) VALUES (@Id, @Hora)",
        h => h,
        r => new Horario(Linhas.Int(r, "id"), Linhas.Texto(r, "hora")));

    /// <summary>
    /// The insert binds conta from Nome, but the mapper passes numero before conta, following the
    /// order of the Conta constructor rather than the column order.
    /// </summary>
    public static readonly Tabela<Conta> Contas = new(
        "contas",
        "INSERT OR REPLACE INTO contas (id, conta, numero) VALUES (@Id, @Nome, @Numero)",
        c => c,
        r => new Conta(Linhas.Int(r, "id"), Linhas.Texto(r, "numero"), Linhas.Texto(r, "conta")));

    public static readonly Tabela<Produto> Produtos = new(
        "produtos",
        "INSERT OR REPLACE INTO produtos (id, produto) VALUES (@Id, @Nome)",
        p => p,
        r => new Produto(Linhas.Int(r, "id"), Linhas.Texto(r, "produto")));

    public static readonly Tabela<Opcao> Nacionalidades = new(
        "nacionalidades",
        "INSERT OR REPLACE INTO nacionalidades (id, nacionalidade) VALUES (@Id, @Nome)",
        o => o,
        r => new Opcao(Linhas.Int(r, "id"), Linhas.Texto(r, "nacionalidade")));

    public static readonly Tabela<Opcao> Viagens = new(
        "viagens",
        "INSERT OR REPLACE INTO viagens (id, viagen) VALUES (@Id, @Nome)",
        o => o,
        r => new Opcao(Linhas.Int(r, "id"), Linhas.Texto(r, "viagen")));

    public static readonly Tabela<Opcao> ClassesRegular = new(
        "classesregular",
        "INSERT OR REPLACE INTO classesregular (id, classe) VALUES (@Id, @Nome)",
        o => o,
        r => new Opcao(Linhas.Int(r, "id"), Linhas.Texto(r, "classe")));

    /// <summary>
    /// Empresa uses five columns, all read as text apart from id, each bound to the property of the
    /// same name.
    /// </summary>
    public static readonly Tabela<Empresa> Empresas = new(
        "empresas",
        "INSERT OR REPLACE INTO empresas (id, abrev, nome, nif, cabecalho) VALUES (@Id, @Abrev, @Nome, @Nif, @Cabecalho)",
        e => e,
        r => new Empresa(Linhas.Int(r, "id"), Linhas.Texto(r, "abrev"), Linhas.Texto(r, "nome"), Linhas.Texto(r, "nif"), Linhas.Texto(r, "cabecalho")));
}
