// Stand-in for QuestPDF: the elements its fluent calls build, each able to measure itself for a
// width and draw itself with PDFsharp. Columns and tables split into blocks (items, rows) so that
// Desenho can lay them over as many pages as they need, repeating a table's header row.
using PdfSharp.Drawing;
using QuestPDF.Infrastructure;

namespace QuestPDF.Elements
{
    public abstract class Element
    {
        internal abstract XSize Medir(Contexto ctx, double largura);

        internal abstract void Desenhar(Contexto ctx, double x, double y, double largura, double altura);

        /// <summary>The pieces a page break may fall between; by default the element is one piece.</summary>
        internal virtual IEnumerable<Bloco> Blocos(Contexto ctx, double largura)
        {
            var altura = Medir(ctx, largura).Height;
            yield return new Bloco(altura, (c, x, y) => Desenhar(c, x, y, largura, altura));
        }
    }

    internal sealed class Bloco(double altura, Action<Contexto, double, double> desenhar, Bloco? cabecalho = null)
    {
        public double Altura { get; } = altura;
        public Action<Contexto, double, double> Desenhar { get; } = desenhar;
        /// <summary>The header row repeated on top of a page that begins with this table row.</summary>
        public Bloco? Cabecalho { get; } = cabecalho;
    }

    internal sealed class Slot : Element, IContainer
    {
        public Element? Child { get; set; }

        internal override XSize Medir(Contexto ctx, double largura) => Child?.Medir(ctx, largura) ?? new XSize(0, 0);

        internal override void Desenhar(Contexto ctx, double x, double y, double largura, double altura) =>
            Child?.Desenhar(ctx, x, y, largura, altura);

        internal override IEnumerable<Bloco> Blocos(Contexto ctx, double largura) =>
            Child is null ? [] : Child.Blocos(ctx, largura);
    }

    internal abstract class Envolvente : Element
    {
        public Slot Interior { get; } = new();
    }

    internal sealed class Alinhamento(float fator) : Envolvente
    {
        internal override XSize Medir(Contexto ctx, double largura) => Interior.Medir(ctx, largura);

        internal override void Desenhar(Contexto ctx, double x, double y, double largura, double altura)
        {
            if (Interior.Child is Texto texto)
            {
                texto.Desenhar(ctx, x, y, largura, fator);
                return;
            }
            var tamanho = Interior.Medir(ctx, largura);
            Interior.Desenhar(ctx, x + (largura - tamanho.Width) * fator, y, tamanho.Width, altura);
        }
    }

    internal sealed class Largura(float pontos) : Envolvente
    {
        internal override XSize Medir(Contexto ctx, double largura)
        {
            var l = Math.Min(pontos, largura);
            return new XSize(l, Interior.Medir(ctx, l).Height);
        }

        internal override void Desenhar(Contexto ctx, double x, double y, double largura, double altura) =>
            Interior.Desenhar(ctx, x, y, Math.Min(pontos, largura), altura);
    }

    internal sealed class Margens(float horizontal, float vertical) : Envolvente
    {
        internal override XSize Medir(Contexto ctx, double largura)
        {
            var t = Interior.Medir(ctx, Math.Max(0, largura - 2 * horizontal));
            return new XSize(t.Width + 2 * horizontal, t.Height + 2 * vertical);
        }

        internal override void Desenhar(Contexto ctx, double x, double y, double largura, double altura) =>
            Interior.Desenhar(ctx, x + horizontal, y + vertical,
                Math.Max(0, largura - 2 * horizontal), Math.Max(0, altura - 2 * vertical));
    }

    internal sealed class Borda(float espessura) : Envolvente
    {
        internal override XSize Medir(Contexto ctx, double largura) =>
            new(largura, Interior.Medir(ctx, largura).Height);

        internal override void Desenhar(Contexto ctx, double x, double y, double largura, double altura)
        {
            Interior.Desenhar(ctx, x, y, largura, altura);
            ctx.Graficos!.DrawRectangle(new XPen(XColors.Black, espessura), x, y, largura, altura);
        }
    }

    internal sealed class Imagem(byte[] dados) : Element
    {
        private XImage? _imagem;

        private XImage Imagem_ => _imagem ??= XImage.FromStream(new MemoryStream(dados));

        internal override XSize Medir(Contexto ctx, double largura) =>
            new(largura, largura * Imagem_.PixelHeight / Math.Max(1, Imagem_.PixelWidth));

        internal override void Desenhar(Contexto ctx, double x, double y, double largura, double altura) =>
            ctx.Graficos!.DrawImage(Imagem_, x, y, largura, Medir(ctx, largura).Height);
    }

    internal enum TipoSegmento { Fixo, Pagina, TotalPaginas }

    internal sealed class Segmento
    {
        public TipoSegmento Tipo { get; init; }
        public string Fixo { get; init; } = "";
        public bool Negrito { get; set; }
        public float? Tamanho { get; set; }

        public string Texto(Contexto ctx) => Tipo switch
        {
            TipoSegmento.Pagina => ctx.Pagina.ToString(System.Globalization.CultureInfo.InvariantCulture),
            TipoSegmento.TotalPaginas => ctx.TotalPaginas.ToString(System.Globalization.CultureInfo.InvariantCulture),
            _ => Fixo,
        };
    }

    /// <summary>Text of one style (its first run's), wrapped at word boundaries to the width; a word wider than that is cut within it.</summary>
    internal sealed class Texto : Element
    {
        private readonly List<Segmento> _segmentos = [];

        public QuestPDF.Fluent.TextSpanDescriptor Juntar(Segmento segmento)
        {
            _segmentos.Add(segmento);
            return new QuestPDF.Fluent.TextSpanDescriptor(segmento);
        }

        private XFont Fonte(Contexto ctx)
        {
            // Every run of the text is drawn in the font of the first run, meaning its size and
            // boldness, so runs styled differently within one text come out alike in this stub,
            // whereas QuestPDF gives each span its own style.
            var primeiro = _segmentos.FirstOrDefault();
            return ctx.Fonte(primeiro?.Tamanho ?? ctx.Estilo.Tamanho ?? 12,
                (primeiro?.Negrito ?? false) || ctx.Estilo.Negrito);
        }

        private List<string> Linhas(Contexto ctx, XFont fonte, double largura)
        {
            var texto = string.Concat(_segmentos.Select(s => s.Texto(ctx)));
            var linhas = new List<string>();
            foreach (var paragrafo in texto.Replace("\r\n", "\n").Split('\n'))
            {
                var atual = "";
                foreach (var palavra in paragrafo.Split(' '))
                {
                    var tentativa = atual.Length == 0 ? palavra : atual + " " + palavra;
                    if (atual.Length > 0 && ctx.Medida.MeasureString(tentativa, fonte).Width > largura)
                    {
                        linhas.Add(atual);
                        atual = palavra;
                    }
                    else
                    {
                        atual = tentativa;
                    }
                    // A word wider than the cell is cut after the last character that fits, as QuestPDF does.
                    while (atual.Length > 1 && ctx.Medida.MeasureString(atual, fonte).Width > largura)
                    {
                        var n = atual.Length - 1;
                        while (n > 1 && ctx.Medida.MeasureString(atual[..n], fonte).Width > largura)
                            n--;
                        linhas.Add(atual[..n]);
                        atual = atual[n..];
                    }
                }
                linhas.Add(atual);
            }
            return linhas;
        }

        internal override XSize Medir(Contexto ctx, double largura)
        {
            var fonte = Fonte(ctx);
            var linhas = Linhas(ctx, fonte, largura);
            var maior = linhas.Count == 0 ? 0 : linhas.Max(l => ctx.Medida.MeasureString(l, fonte).Width);
            return new XSize(Math.Min(maior, largura), linhas.Count * fonte.GetHeight());
        }

        internal override void Desenhar(Contexto ctx, double x, double y, double largura, double altura) =>
            Desenhar(ctx, x, y, largura, 0);

        internal void Desenhar(Contexto ctx, double x, double y, double largura, float fator)
        {
            var fonte = Fonte(ctx);
            var alturaLinha = fonte.GetHeight();
            foreach (var linha in Linhas(ctx, fonte, largura))
            {
                var l = ctx.Medida.MeasureString(linha, fonte).Width;
                ctx.Graficos!.DrawString(linha, fonte, XBrushes.Black,
                    new XPoint(x + Math.Max(0, largura - l) * fator, y), XStringFormats.TopLeft);
                y += alturaLinha;
            }
        }
    }

    internal sealed class Coluna(IReadOnlyList<Slot> itens) : Element
    {
        internal override XSize Medir(Contexto ctx, double largura) =>
            new(largura, itens.Sum(i => i.Medir(ctx, largura).Height));

        internal override void Desenhar(Contexto ctx, double x, double y, double largura, double altura)
        {
            foreach (var item in itens)
            {
                var h = item.Medir(ctx, largura).Height;
                item.Desenhar(ctx, x, y, largura, h);
                y += h;
            }
        }

        /// <summary>
        /// Only a nested column or table is split into several blocks here; any other item, a long
        /// text included, stays one block and moves to the next page whole, whereas QuestPDF can
        /// break a text between its lines across pages.
        /// </summary>
        internal override IEnumerable<Bloco> Blocos(Contexto ctx, double largura) =>
            itens.SelectMany(i => i.Child is Coluna or Tabela ? i.Blocos(ctx, largura) : base_(i, ctx, largura));

        private static IEnumerable<Bloco> base_(Slot item, Contexto ctx, double largura)
        {
            var altura = item.Medir(ctx, largura).Height;
            yield return new Bloco(altura, (c, x, y) => item.Desenhar(c, x, y, largura, altura));
        }
    }

    /// <summary>Cells fill the columns left to right, row after row; a row is as tall as its tallest cell.</summary>
    internal sealed class Tabela(IReadOnlyList<float> pesos, IReadOnlyList<Slot> cabecalho, IReadOnlyList<Slot> corpo) : Element
    {
        private IEnumerable<Slot[]> Filas(IReadOnlyList<Slot> celulas) =>
            pesos.Count == 0 ? [] : celulas.Chunk(pesos.Count);

        private double[] Larguras(double largura)
        {
            var soma = pesos.Sum();
            return [.. pesos.Select(p => soma > 0 ? largura * p / soma : 0)];
        }

        private Bloco Fila(Contexto ctx, Slot[] fila, double[] larguras, Bloco? cabecalhoBloco)
        {
            var altura = fila.Select((c, i) => c.Medir(ctx, larguras[i]).Height).DefaultIfEmpty(0).Max();
            return new Bloco(altura, (c, x, y) =>
            {
                for (int i = 0; i < fila.Length; i++)
                {
                    fila[i].Desenhar(c, x, y, larguras[i], altura);
                    x += larguras[i];
                }
            }, cabecalhoBloco);
        }

        internal override IEnumerable<Bloco> Blocos(Contexto ctx, double largura)
        {
            var larguras = Larguras(largura);
            Bloco? topo = null;
            foreach (var fila in Filas(cabecalho))
            {
                topo = Fila(ctx, fila, larguras, null);
                yield return topo;
            }
            foreach (var fila in Filas(corpo))
                yield return Fila(ctx, fila, larguras, topo);
        }

        internal override XSize Medir(Contexto ctx, double largura) =>
            new(largura, Blocos(ctx, largura).Sum(b => b.Altura));

        internal override void Desenhar(Contexto ctx, double x, double y, double largura, double altura)
        {
            foreach (var bloco in Blocos(ctx, largura))
            {
                bloco.Desenhar(ctx, x, y);
                y += bloco.Altura;
            }
        }
    }
}
