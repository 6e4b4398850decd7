// Stand-in for QuestPDF: lays a document's pages out and draws them with PDFsharp, with a font
// resolver that reads TrueType files from the system (DejaVu Sans on Linux, Arial on Windows;
// SFB_PDF_FONT_DIR may name another folder holding DejaVuSans.ttf and DejaVuSans-Bold.ttf).
using PdfSharp.Drawing;
using PdfSharp.Fonts;
using PdfSharp.Pdf;
using QuestPDF.Elements;
using QuestPDF.Fluent;
using QuestPDF.Infrastructure;

namespace QuestPDF.Elements
{
    internal sealed class Contexto
    {
        private readonly Dictionary<(float, bool), XFont> _fontes = [];

        public required XGraphics Medida { get; init; }
        public XGraphics? Graficos { get; set; }
        public TextStyle Estilo { get; set; } = TextStyle.Default;
        public int Pagina { get; set; }
        public int TotalPaginas { get; set; }

        public XFont Fonte(float tamanho, bool negrito)
        {
            if (!_fontes.TryGetValue((tamanho, negrito), out var fonte))
                _fontes[(tamanho, negrito)] = fonte = new XFont(ResolvedorFontes.Familia, tamanho,
                    negrito ? XFontStyleEx.Bold : XFontStyleEx.Regular);
            return fonte;
        }
    }

    internal sealed class ResolvedorFontes : IFontResolver
    {
        public const string Familia = "Sans";
        private static readonly Lock Trinco = new();

        public static void Instalar()
        {
            lock (Trinco)
            {
                if (GlobalFontSettings.FontResolver is not ResolvedorFontes)
                    GlobalFontSettings.FontResolver = new ResolvedorFontes();
            }
        }

        public FontResolverInfo? ResolveTypeface(string familyName, bool bold, bool italic) =>
            new(bold ? "sfb-bold" : "sfb-regular");

        public byte[]? GetFont(string faceName)
        {
            bool negrito = faceName == "sfb-bold";
            foreach (var caminho in Candidatos(negrito))
            {
                if (File.Exists(caminho))
                    return File.ReadAllBytes(caminho);
            }
            throw new FileNotFoundException("No TrueType font found (DejaVu Sans or Arial); set SFB_PDF_FONT_DIR.");
        }

        private static IEnumerable<string> Candidatos(bool negrito)
        {
            var dejavu = negrito ? "DejaVuSans-Bold.ttf" : "DejaVuSans.ttf";
            var pasta = Environment.GetEnvironmentVariable("SFB_PDF_FONT_DIR");
            if (!string.IsNullOrEmpty(pasta))
                yield return Path.Combine(pasta, dejavu);
            yield return Path.Combine("/usr/share/fonts/truetype/dejavu", dejavu);
            yield return Path.Combine("/usr/share/fonts/dejavu", dejavu);
            yield return Path.Combine("/usr/share/fonts/TTF", dejavu);
            yield return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Fonts),
                negrito ? "arialbd.ttf" : "arial.ttf");
        }
    }
}

namespace QuestPDF.Fluent
{
    internal static class Desenho
    {
        /// <summary>Space between the content and the footer.</summary>
        private const double Separacao = 5;

        public static PdfDocument Gerar(Document documento)
        {
            ResolvedorFontes.Instalar();
            var pdf = new PdfDocument();
            using var medida = XGraphics.CreateMeasureContext(new XSize(2000, 2000), XGraphicsUnit.Point, XPageDirection.Downwards);
            var ctx = new Contexto { Medida = medida };

            // First every page description is cut into sheets; then the sheets are drawn, once
            // the total page count is known for the footers.
            var folhas = new List<(PageDescriptor Pagina, List<(Bloco Bloco, double Y)> Blocos)>();
            foreach (var pagina in documento.Paginas)
            {
                ctx.Estilo = pagina.Estilo;
                double largura = pagina.Tamanho.Width - 2 * pagina.Margem;
                double rodape = pagina.Rodape.Medir(ctx, largura).Height;
                double topo = pagina.Margem;
                double fundo = pagina.Tamanho.Height - pagina.Margem - (rodape > 0 ? rodape + Separacao : 0);

                var atual = new List<(Bloco, double)>();
                double y = topo;
                foreach (var bloco in pagina.Conteudo.Blocos(ctx, largura))
                {
                    // Because of the atual.Count check, a block taller than the free height is
                    // still placed on a fresh sheet and runs past the bottom margin. QuestPDF
                    // instead stops with a layout exception when content can never fit.
                    if (y + bloco.Altura > fundo && atual.Count > 0)
                    {
                        folhas.Add((pagina, atual));
                        atual = [];
                        y = topo;
                        if (bloco.Cabecalho is { } cabecalho)
                        {
                            atual.Add((cabecalho, y));
                            y += cabecalho.Altura;
                        }
                    }
                    atual.Add((bloco, y));
                    y += bloco.Altura;
                }
                folhas.Add((pagina, atual));
            }

            ctx.TotalPaginas = folhas.Count;
            for (int i = 0; i < folhas.Count; i++)
            {
                var (pagina, blocos) = folhas[i];
                ctx.Pagina = i + 1;
                ctx.Estilo = pagina.Estilo;
                var folha = pdf.AddPage();
                folha.Width = XUnit.FromPoint(pagina.Tamanho.Width);
                folha.Height = XUnit.FromPoint(pagina.Tamanho.Height);
                using var graficos = XGraphics.FromPdfPage(folha);
                ctx.Graficos = graficos;
                foreach (var (bloco, y) in blocos)
                    bloco.Desenhar(ctx, pagina.Margem, y);

                double largura = pagina.Tamanho.Width - 2 * pagina.Margem;
                double rodape = pagina.Rodape.Medir(ctx, largura).Height;
                if (rodape > 0)
                    pagina.Rodape.Desenhar(ctx, pagina.Margem, pagina.Tamanho.Height - pagina.Margem - rodape, largura, rodape);
                ctx.Graficos = null;
            }
            return pdf;
        }
    }
}
