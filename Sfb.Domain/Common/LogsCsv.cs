/*
 * Builds semicolon-separated CSV text from log entries: a header row, then one CRLF-ended row per
 * entry, with invariant dates and Falha as Sim or Não.
 */
using System.Globalization;
using System.Text;
using Sfb.Domain.Abstractions;

namespace Sfb.Domain.Common;

public static class LogsCsv
{
    public static string Gerar(IEnumerable<LogEntrada> entradas)
    {
        var csv = new StringBuilder();
        Linha(csv, "ID", "Data", "Categoria", "Operador", "Falha", "Detalhe");
        foreach (var e in entradas)
        {
            Linha(csv,
                e.Id.ToString(CultureInfo.InvariantCulture),
                e.Data.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture),
                e.Titulo,
                e.Operador ?? "",
                e.Falha ? "Sim" : "Não",
                e.Detalhe);
        }
        return csv.ToString();
    }

    private static void Linha(StringBuilder csv, params string[] campos)
    {
        // Every field is quoted and inner quotes are doubled, so a semicolon or line break inside
        // Detalhe stays in one cell: a"b becomes "a""b".
        csv.AppendJoin(';', campos.Select(c => "\"" + c.Replace("\"", "\"\"", StringComparison.Ordinal) + "\""));
        csv.Append("\r\n");
    }
}
