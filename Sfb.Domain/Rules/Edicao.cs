using System.Globalization;
using Sfb.Domain.Models;

namespace Sfb.Domain.Rules;

/// <summary>The edited item, or the error that keeps it from being saved.</summary>
public sealed record ResultadoEdicao<T>(T? Item, string? Erro) where T : class
{
    public static ResultadoEdicao<T> Ok(T item) => new(item, null);

    public static ResultadoEdicao<T> Falha(string erro) => new(null, erro);
}

/// <summary>Editing a baggage class: its name and its price per kilogram and kilometre.</summary>
public static class ClasseBagagemEdicao
{
    public static ResultadoEdicao<ClasseBagagem> Editar(ClasseBagagem atual, string classe, string valor)
    {
        var nome = (classe ?? "").Trim();
        if (nome.Length == 0)
            return ResultadoEdicao<ClasseBagagem>.Falha("Indique o nome da classe.");
        if (!LerValor(valor, out var preco) || preco <= 0)
            return ResultadoEdicao<ClasseBagagem>.Falha("Indique um valor maior que zero.");
        return ResultadoEdicao<ClasseBagagem>.Ok(atual with { Classe = nome, Valor = preco });
    }

    /// <summary>
    /// Reads the value as <see cref="Common.Formato.Decimal"/> writes it ("1.234,5"); without a
    /// comma a point is the decimal separator ("0.06").
    /// </summary>
    private static bool LerValor(string? texto, out double valor)
    {
        var s = (texto ?? "").Trim();
        var formato = s.Contains(',')
            ? new NumberFormatInfo { NumberDecimalSeparator = ",", NumberGroupSeparator = "." }
            : NumberFormatInfo.InvariantInfo;
        return double.TryParse(s, NumberStyles.Number, formato, out valor);
    }
}

/// <summary>
/// Editing a train's seats per class (1..3): the carriage being sold (0: none) and its next seat
/// (see <see cref="Lugares"/>), which cannot pass the seats per carriage of the train's type.
/// </summary>
public static class ComboioEdicao
{
    public static ResultadoEdicao<Comboio> Editar(Comboio atual, TiposComboio? tipos, IReadOnlyList<string> carruagens, IReadOnlyList<string> lugares)
    {
        if (carruagens.Count != 3 || lugares.Count != 3)
            return ResultadoEdicao<Comboio>.Falha("Indique a carruagem e o lugar das três classes.");

        var c = new int[3];
        var l = new int[3];
        int[] porCarruagem = [tipos?.Lugarclasse1 ?? 0, tipos?.Lugarclasse2 ?? 0, tipos?.Lugarclasse3 ?? 0];
        for (int i = 0; i < 3; i++)
        {
            if (!int.TryParse(carruagens[i]?.Trim(), NumberStyles.None, CultureInfo.InvariantCulture, out c[i]))
                return ResultadoEdicao<Comboio>.Falha($"Classe {i + 1}: a carruagem tem de ser um número inteiro, zero ou mais.");
            if (!int.TryParse(lugares[i]?.Trim(), NumberStyles.None, CultureInfo.InvariantCulture, out l[i]))
                return ResultadoEdicao<Comboio>.Falha($"Classe {i + 1}: o lugar tem de ser um número inteiro, zero ou mais.");
            if (porCarruagem[i] > 0 && l[i] > porCarruagem[i])
                return ResultadoEdicao<Comboio>.Falha(
                    $"Classe {i + 1}: o lugar {l[i]} passa os {porCarruagem[i]} lugares da carruagem.");
        }

        return ResultadoEdicao<Comboio>.Ok(atual with
        {
            Carruagem1 = c[0], Carruagem2 = c[1], Carruagem3 = c[2],
            Lugar1 = l[0], Lugar2 = l[1], Lugar3 = l[2],
        });
    }
}
