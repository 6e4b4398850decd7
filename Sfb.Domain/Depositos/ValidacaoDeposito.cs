using Sfb.Domain.Models;

namespace Sfb.Domain.Depositos;

/// <summary>Formulário do registo de um depósito antes de ir ao
/// serviço. Limites em caracteres, contados após trim.</summary>
public sealed record FormularioDeposito(
    int EnviosSelecionados,
    int ContaId,
    double? Valor,
    string Numerotalao,
    string Depositante,
    string Detalhe,
    string? Comprovativo,
    int Anexos,
    DateOnly Data);

/// <summary>
/// Form rules checked before the service. Only the first failing rule is reported, in the order
/// below.
/// </summary>
public static class ValidacaoDeposito
{
    public const int MaxNumerotalao = 32;
    public const int MaxDepositante = 32;
    public const int MaxDetalhe = 64;
    public const int MaxDescricaoAnexo = 128;

    /// <summary>Mensagem do ecrã/serviço quando nada foi seleccionado.</summary>
    public const string MensagemSemEnvios = "Escolha pelo menos um envio.";

    /// <summary>Valida antes de ir ao serviço (mensagem em português) ou
    /// <c>null</c> se válido.</summary>
    public static string? Validar(FormularioDeposito f, DateOnly hoje)
    {
        // No selected shipments fails first, before any other field is looked at.
        if (f.EnviosSelecionados == 0) return MensagemSemEnvios;
        if (f.ContaId == 0) return "Escolha a conta. Sincronize os dados.";
        // Null, negative or NaN values are rejected; zero is accepted.
        if (f.Valor is not { } v || v < 0 || double.IsNaN(v))
            return "Indique o valor do talão.";
        // O número do talão é obrigatório e tem limite de caracteres.
        if (f.Numerotalao.Trim().Length == 0) return "Indique o número do talão.";
        if (f.Numerotalao.Trim().Length > MaxNumerotalao)
            return $"Nº do talão: até {MaxNumerotalao} caracteres.";
        if (f.Depositante.Trim().Length == 0) return "Indique o depositante.";
        if (f.Depositante.Trim().Length > MaxDepositante)
            return $"Depositante: até {MaxDepositante} caracteres.";
        // Detail may be empty; only its length is limited.
        if (f.Detalhe.Trim().Length > MaxDetalhe)
            return $"Detalhe: até {MaxDetalhe} caracteres.";
        // Only the presence of a receipt path is checked here; type and size belong to
        // ValidarFicheiro.
        if (f.Comprovativo is null) return "Junte o comprovativo do talão.";
        if (f.Anexos > DepositosService.MaxAnexos)
            return $"No máximo {DepositosService.MaxAnexos} anexos.";
        // A deposit dated on the given day itself is accepted.
        if (f.Data > hoje) return "A data do depósito não pode ser futura.";
        return null;
    }

    /// <summary>Soma a depositar dos envios seleccionados, em
    /// arredondamento monetário (<c>AwayFromZero</c>).</summary>
    public static double TotalADepositar(IEnumerable<EnvioLivre> selecionados)
        => SomaCentimos(selecionados.Select(e => e.ADepositar));

    /// <summary>Soma do não-numerário dos envios seleccionados.</summary>
    public static double TotalNaoNumerario(IEnumerable<EnvioLivre> selecionados)
        => SomaCentimos(selecionados.Select(e => e.NaoNumerario));

    /// <summary>Soma em cêntimos inteiros, cada valor arredondado à 2ª
    /// casa, para não acumular erro de vírgula flutuante.</summary>
    private static double SomaCentimos(IEnumerable<double> valores)
        => valores.Sum(v => (long)Math.Round(v * 100, MidpointRounding.AwayFromZero)) / 100.0;
}
