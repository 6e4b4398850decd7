namespace Sfb.Domain.Models;

/// <summary>
/// Catálogos estáticos do negócio — opções fixas que o P400 mostra
/// em listas de escolha, espelhados na API Laravel.
/// </summary>
public static class Catalogos
{
    /// <summary>
    /// Default country, stored as plain text. In the catalogues below, each Opcao's Id is the value
    /// that gets stored, so renumbering an Id changes what saved records mean. The ...OuPadrao
    /// methods fall back to the defaults only on an empty list; passing null throws when Count is
    /// read.
    /// </summary>
    public const string PaisPadrao = "Angola";

    /// <summary>
    /// Tipos de pessoa na viagem: Adulto, Criança e Multa.
    /// O <c>Id</c> é o que o campo persiste.
    /// </summary>
    public static IReadOnlyList<Opcao> TiposPassageiro { get; } =
    [
        new(1, "Adulto"),
        new(2, "Criança"),
        new(3, "Multa"),
    ];

    /// <summary>Tipo de pagamento da venda (tabela tipopagamentos).</summary>
    public static IReadOnlyList<Opcao> TiposPagamento { get; } =
    [
        new(1, "Numerario"),
        new(2, "MultiCaixa"),
        new(3, "Passe Electronico"),
    ];

    /// <summary>Género do passageiro no bilhete.</summary>
    public static IReadOnlyList<Opcao> Generos { get; } =
    [
        new(1, "Masculino"),
        new(2, "Feminino"),
    ];

    /// <summary>
    /// Classes do expresso, por omissão. No P400 são configuráveis
    /// pelo administrador (<c>ClasseExpressoConfig</c>); estas são
    /// o valor inicial.
    /// </summary>
    public static IReadOnlyList<Opcao> ClassesExpresso { get; } =
    [
        new(1, "1ª Classe"),
        new(2, "Camarote"),
    ];

    /// <summary>
    /// Tipos de viagem. No P400 a lista vem sincronizada da API e é
    /// gerida pelo administrador (<c>viagens</c>); eis o valor inicial
    /// enquanto o cliente não a sincroniza.
    /// </summary>
    public static IReadOnlyList<Opcao> ViagensPadrao { get; } =
    [
        new(1, "Turismo"),
        new(2, "Serviço"),
    ];

    /// <summary>Nacionalidades, por omissão até a sincronização trazer as reais.</summary>
    public static IReadOnlyList<Opcao> NacionalidadesPadrao { get; } =
    [
        new(1, "Nacional"),
        new(2, "Estrangeiro"),
    ];

    /// <summary>
    /// Os tipos de viagem efectivos: os sincronizados, ou os padrão
    /// enquanto o cliente não os obtém (tem de haver sempre algo a
    /// mostrar no campo).
    /// </summary>
    public static IReadOnlyList<Opcao> ViagensOuPadrao(
        IReadOnlyList<Opcao> sincronizadas)
        => sincronizadas.Count == 0 ? ViagensPadrao : sincronizadas;

    /// <summary>As nacionalidades efectivas, sincronizadas ou as padrão.</summary>
    public static IReadOnlyList<Opcao> NacionalidadesOuPadrao(
        IReadOnlyList<Opcao> sincronizadas)
        => sincronizadas.Count == 0 ? NacionalidadesPadrao : sincronizadas;
}
