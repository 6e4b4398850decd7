using System.Collections.Generic;
using Sfb.Domain.Models;

namespace Sfb.App.ViewModels;

/// <summary>
/// Representa o cartão visual de um comboio estacionado.
/// </summary>
/// <param name="Comboio">Comboio de domínio associado.</param>
/// <param name="Emoji">Emoji representativo.</param>
/// <param name="Titulo">Título do cartão.</param>
/// <param name="Tipo">Tipo textual do comboio.</param>
/// <param name="Detalhes">Detalhes apresentados no cartão.</param>
public sealed record CartaoComboio(
    Comboio Comboio,
    string Emoji,
    string Titulo,
    string Tipo,
    IReadOnlyList<DetalheComboio> Detalhes);
