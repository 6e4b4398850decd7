using Sfb.Domain.Models;

namespace Sfb.Domain.Abstractions;

/// <summary>
/// Tabelas de apoio — catálogos do servidor central (<c>getDadosGeral</c>) e métodos da «API local»
/// que alimentam as caixas de escolha dos ecrãs.
/// </summary>
public interface IRepositoryGeral
{
    /// <summary>Os comboios do dispositivo.</summary>
    Task<IReadOnlyList<Comboio>> ComboiosAsync(CancellationToken ct = default);

    /// <summary>Um comboio pelo id.</summary>
    Task<Comboio?> ComboioAsync(int id, CancellationToken ct = default);

    /// <summary>Os tipos de comboio.</summary>
    Task<IReadOnlyList<TiposComboio>> TiposComboioAsync(CancellationToken ct = default);

    /// <summary>Os camarotes.</summary>
    Task<IReadOnlyList<Camarote>> CamarotesAsync(CancellationToken ct = default);

    /// <summary>Os troços de passageiro, com o preço.</summary>
    Task<IReadOnlyList<TrocoPassageiro>> TrocosPassageiroAsync(CancellationToken ct = default);

    /// <summary>Os troços da taxa fixa do Expresso (<c>trocosExpressoCAF</c>): preço por empresa.</summary>
    Task<IReadOnlyList<TrocoExpresso>> TrocosExpressoAsync(CancellationToken ct = default);

    /// <summary>Os troços dos Preço Fixo de Bagagem (<c>trocosPrecoFixoBagagem</c>).</summary>
    Task<IReadOnlyList<TrocoBagagem>> TrocosBagagemAsync(CancellationToken ct = default);

    /// <summary>As classes de bagagem (<c>classesPrecoFixoBagagem</c>), cada uma com o seu preço fixo.</summary>
    Task<IReadOnlyList<ClasseBagagem>> ClassesBagagemAsync(CancellationToken ct = default);

    /// <summary>As estações (<c>estacoesBJ</c>).</summary>
    Task<IReadOnlyList<Estacao>> EstacoesAsync(CancellationToken ct = default);

    /// <summary>Os horários de saída (<c>horarios</c>).</summary>
    Task<IReadOnlyList<Horario>> HorariosAsync(CancellationToken ct = default);

    /// <summary>As contas bancárias.</summary>
    Task<IReadOnlyList<Conta>> ContasAsync(CancellationToken ct = default);

    /// <summary>Os produtos de venda da máquina (<c>produtos</c>).</summary>
    Task<IReadOnlyList<Produto>> ProdutosAsync(CancellationToken ct = default);

    /// <summary>Os países (<c>nacionalidade</c>).</summary>
    Task<IReadOnlyList<Opcao>> NacionalidadesAsync(CancellationToken ct = default);

    /// <summary>Os motivos de viagem (<c>viagem</c>).</summary>
    Task<IReadOnlyList<Opcao>> ViagensAsync(CancellationToken ct = default);

    /// <summary>As empresas (<c>empresas</c>).</summary>
    Task<IReadOnlyList<Empresa>> EmpresasAsync(CancellationToken ct = default);

    /// <summary>As classes do serviço regular (<c>classesRegularComboio</c>).</summary>
    Task<IReadOnlyList<Opcao>> ClassesRegularAsync(CancellationToken ct = default);

    /// <summary>
    /// Grava um comboio e regista a alteração para o reporte.
    /// </summary>
    Task AtualizarComboioAsync(Comboio comboio, CancellationToken ct = default);

    /// <summary>
    /// Idem para a classe dos Preços Fixos de Bagagem.
    /// </summary>
    Task AtualizarClasseBagagemAsync(ClasseBagagem classe, CancellationToken ct = default);

    /// <summary>
    /// Idem para os camarotes.
    /// </summary>
    Task AtualizarCamaroteAsync(Camarote camarote, CancellationToken ct = default);
}
