/*
 * Builds a sales manifest PDF for a list of ticket JSON objects and returns the path of the
 * written file. ManifestoAsync reads the company from the print context and the station and
 * baggage-section names from the repository, turns each ticket into a row of formatted cells, lays
 * them out as an A4 table under a logo and title, then hands the document to Gravar. Each row is a
 * fixed-length array of tuples that must match the header column count, because the table fills
 * cells one after another and wraps them into rows.
 */
using QuestPDF.Fluent;
using QuestPDF.Helpers;
using QuestPDF.Infrastructure;
using Sfb.Domain.Abstractions;
using Sfb.Domain.Common;
using Sfb.Domain.Models;
using Sfb.Infrastructure.Printing;

namespace Sfb.Infrastructure.Pdf;

/// <summary>
///     Pré-visualização de PDFs. Cada manifesto é gerado para uma pasta temporária e é devolvido o caminho do
///     ficheiro criado.
/// </summary>
public sealed class PdfPreview : IPdfPreview
{
    private const float Normal = 10;
    private const float Grande = 12;
    private readonly IRepositoryGeral geral;
    private readonly ContextoImpressao impressao;

    public PdfPreview(ContextoImpressao contexto, IRepositoryGeral geral)
    {
        this.impressao = contexto;
        this.geral = geral;
    }

    /// <summary>
    /// Runs once, before the first instance or the Pasta property is used, so the output folder and
    /// the QuestPDF license are set before any document is generated.
    /// </summary>
    static PdfPreview()
    {
        Pasta = Path.Combine(Path.GetTempPath(), "SFB", "pdf");
        QuestPDF.Settings.License = LicenseType.Professional;
    }

    public static string Pasta { get; }

    public async Task<string> ManifestoAsync(TipoBilhete tipo, IReadOnlyList<System.Text.Json.Nodes.JsonObject> bilhetes, CancellationToken ct = default)
    {
        // Only the company is used from the print context; it supplies the logo, the header text
        // and, later, the clock for the file name.
        var (_, empresa, _) = await impressao.LerAsync(ct);
        // Lookup tables from id to name; ToDictionary throws if the repository returns two entries
        // with the same id.
        var estacoes = (await geral.EstacoesAsync(ct)).ToDictionary(e => e.Id, e => e.Nome);
        var trocos = (await geral.TrocosBagagemAsync(ct)).ToDictionary(t => t.Id, t => t.Troco);
        string[] cabecalho;
        // Each cell carries its text plus two alignment flags: centered, and aligned to the right
        // of its column.
        List<(string Texto, bool Centrado, bool DireitaColuna)[]> linhas;
        if (tipo == TipoBilhete.Bagagem)
        {
            cabecalho = ["Bilhete", "Passageiro", "Troço", "Peso", "Valor"];
            linhas = bilhetes.Select(r =>
            {
                return new (string, bool, bool)[]
                {
                    (Json.Texto(r["numero"]), false, false), (Json.Texto(r["passageiro"]), false, false),
                    (trocos.GetValueOrDefault(Json.Inteiro(r["trocosbagagen_id"]) ?? 0, "Indefinido"), false, false),
                    (Formato.DoubleDart(Json.Numero(r["peso"]) ?? 0) + " Kg", true, false),
                    (Formato.Kz(Json.Numero(r["valor"]) ?? 0), false, true)
                };
            }).ToList();
        }
        else
        {
            // Same rule for stations: an absent or unknown id shows "Indefinida" instead of
            // failing.
            string Estacao(System.Text.Json.Nodes.JsonNode? id)
            {
                return estacoes.GetValueOrDefault(Json.Inteiro(id) ?? 0, "Indefinida");
            }

            cabecalho = ["Bilhete", "Passageiro", "Origem", "Destino", "Classe", "Valor"];
            linhas = bilhetes.Select(r =>
            {
                return new (string, bool, bool)[]
                {
                    (Json.Texto(r["numero"]), false, false), (Json.Texto(r["passageiro"]), false, false),
                    (Estacao(r["estacao_origem"]), false, false), (Estacao(r["estacao_destino"]), false, false),
                    (Json.TextoOuNulo(r["classe"]) ?? "", true, false),
                    (Formato.Kz(Json.Numero(r["valor"]) ?? 0), false, true)
                };
            }).ToList();
        }

        // Upper-cased once so that the title and the file name use the same text.
        var nome = tipo.Api().ToUpperInvariant();
        var documento = Document.Create(doc =>
        {
            doc.Page(page =>
            {
                page.Size(PageSizes.A4);
                page.Margin(15, Unit.Millimetre);
                page.DefaultTextStyle(t => t.FontSize(Normal));
                page.Content().Column(col =>
                {
                    Logo(col, empresa, 50);
                    col.Item().AlignCenter().Text(empresa.Cabecalho).Bold();
                    col.Item().PaddingVertical(Normal).AlignCenter().Text("MANIFESTO DE VENDAS / BILHETES " + nome)
                        .FontSize(Grande).Bold();
                    col.Item().Table(t =>
                    {
                        t.ColumnsDefinition(c =>
                        {
                            // One relative column per header title gives all columns equal width;
                            // 5 for baggage, 6 otherwise.
                            foreach (var _ in cabecalho)
                            {
                                c.RelativeColumn();
                            }
                        });
                        t.Header(h =>
                        {
                            foreach (var titulo in cabecalho)
                            {
                                h.Cell().Element(Celula).AlignCenter().Text(titulo).Bold();
                            }
                        });
                        // Cells are added in row order with no explicit row index, so a row array
                        // with the wrong length would shift every following cell.
                        foreach (var linha in linhas)
                        {
                            foreach (var celula in linha)
                            {
                                var target = t.Cell().Element(Celula);
                                if (celula.Centrado)
                                {
                                    target = target.AlignCenter();
                                }

                                if (celula.DireitaColuna)
                                {
                                    target = target.AlignRight();
                                }

                                target.Text(celula.Texto);
                            }
                        }
                    });
                });
                // Prints "current / total" centered on every page, for example "2 / 5".
                page.Footer().AlignCenter().Text(t => { t.CurrentPageNumber(); t.Span(" / "); t.TotalPages(); });
            });
        });
        // The timestamp has 14 digits from year to second, so two manifests of the same type made
        // within one second get the same name and the later one overwrites the earlier.
        return Gravar($"MANIFESTO{nome}-{impressao.Clock.Agora:yyyyMMddHHmmss}", documento);
    }

    private static void Logo(ColumnDescriptor col, Empresa empresa, float largura)
    {
        // A null image means no logo for that company, and the column starts directly with the
        // header text.
        var png = Logos.Png(empresa.Abrev, true);
        if (png != null)
        {
            col.Item().AlignCenter().Width(largura).Image(png);
        }
    }

    /// <summary>
    /// Shared by header and body cells so that both get a 1 pt border and 3 pt padding.
    /// </summary>
    private static IContainer Celula(IContainer c) =>
        c.Border(1, Unit.Point).Padding(3, Unit.Point);

    private static string Gravar(string nome, Document documento)
    {
        Directory.CreateDirectory(Pasta);
        var invalidos = Path.GetInvalidFileNameChars();
        // Any character not allowed in a file name is replaced by '_' before ".pdf" is appended.
        var frasePdf = new string(nome.Select(c => invalidos.Contains(c) ? '_' : c).ToArray()) + ".pdf";
        var caminho = Path.Combine(Pasta, frasePdf);
        documento.GeneratePdf(caminho);
        return caminho;
    }
}
