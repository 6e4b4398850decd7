// Stand-in for QuestPDF: the document, page, container, column, table and text members that
// Sfb.Infrastructure (Pdf/PdfPreview.cs) calls. The calls build a small element tree (Layout.cs)
// that is laid out page by page and drawn with PDFsharp (Desenho.cs).
using QuestPDF.Elements;
using QuestPDF.Infrastructure;

namespace QuestPDF
{
    /// <summary>Library settings. The licence kind is kept only; nothing depends on it.</summary>
    public static class Settings
    {
        public static LicenseType License { get; set; }
    }
}

namespace QuestPDF.Infrastructure
{
    public enum LicenseType { Community, Professional, Enterprise }

    public enum Unit { Point, Millimetre, Centimetre, Inch }

    public readonly record struct PageSize(float Width, float Height);

    /// <summary>A place in the layout that takes one child element.</summary>
    public interface IContainer
    {
        Element? Child { get; set; }
    }

    public interface IDocumentContainer
    {
        void Page(Action<QuestPDF.Fluent.PageDescriptor> handler);
    }

    public sealed class TextStyle
    {
        internal float? Tamanho { get; init; }
        internal bool Negrito { get; init; }

        public static TextStyle Default { get; } = new();

        public TextStyle FontSize(float value) => new() { Tamanho = value, Negrito = Negrito };

        public TextStyle Bold() => new() { Tamanho = Tamanho, Negrito = true };
    }

    internal static class Unidades
    {
        public static float Pontos(float valor, Unit unit) => unit switch
        {
            Unit.Millimetre => valor * 72f / 25.4f,
            Unit.Centimetre => valor * 72f / 2.54f,
            Unit.Inch => valor * 72f,
            _ => valor,
        };
    }
}

namespace QuestPDF.Helpers
{
    public static class PageSizes
    {
        public static PageSize A4 { get; } = new(595.4f, 842f);
    }
}

namespace QuestPDF.Fluent
{
    public sealed class Document : IDocumentContainer
    {
        internal List<PageDescriptor> Paginas { get; } = [];

        private Document() { }

        public static Document Create(Action<IDocumentContainer> handler)
        {
            var documento = new Document();
            handler(documento);
            return documento;
        }

        void IDocumentContainer.Page(Action<PageDescriptor> handler)
        {
            var pagina = new PageDescriptor();
            handler(pagina);
            Paginas.Add(pagina);
        }
    }

    public static class GenerateExtensions
    {
        public static void GeneratePdf(this Document document, string filePath)
        {
            using var pdf = Desenho.Gerar(document);
            pdf.Save(filePath);
        }
    }

    public sealed class PageDescriptor
    {
        internal PageSize Tamanho { get; private set; } = Helpers.PageSizes.A4;
        internal float Margem { get; private set; }
        internal TextStyle Estilo { get; private set; } = TextStyle.Default;
        internal Slot Conteudo { get; } = new();
        internal Slot Rodape { get; } = new();

        public void Size(PageSize pageSize) => Tamanho = pageSize;

        public void Margin(float value, Unit unit = Unit.Point) => Margem = Unidades.Pontos(value, unit);

        public void DefaultTextStyle(Func<TextStyle, TextStyle> handler) => Estilo = handler(Estilo);

        public IContainer Content() => Conteudo;

        public IContainer Footer() => Rodape;
    }

    public sealed class ColumnDescriptor
    {
        internal List<Slot> Itens { get; } = [];

        public IContainer Item()
        {
            var slot = new Slot();
            Itens.Add(slot);
            return slot;
        }
    }

    public sealed class TableColumnsDefinitionDescriptor
    {
        internal List<float> Pesos { get; } = [];

        public void RelativeColumn(float size = 1) => Pesos.Add(size);
    }

    public sealed class TableCellDescriptor
    {
        internal List<Slot> Celulas { get; } = [];

        public IContainer Cell()
        {
            var slot = new Slot();
            Celulas.Add(slot);
            return slot;
        }
    }

    public sealed class TableDescriptor
    {
        internal TableColumnsDefinitionDescriptor Colunas { get; } = new();
        internal TableCellDescriptor Cabecalho { get; } = new();
        internal TableCellDescriptor Corpo { get; } = new();

        public void ColumnsDefinition(Action<TableColumnsDefinitionDescriptor> handler) => handler(Colunas);

        public void Header(Action<TableCellDescriptor> handler) => handler(Cabecalho);

        public IContainer Cell() => Corpo.Cell();
    }

    /// <summary>A text run; its style methods change the run they are called on.</summary>
    public sealed class TextSpanDescriptor
    {
        internal Segmento Segmento { get; }

        internal TextSpanDescriptor(Segmento segmento) => Segmento = segmento;

        public TextSpanDescriptor Bold()
        {
            Segmento.Negrito = true;
            return this;
        }

        public TextSpanDescriptor FontSize(float value)
        {
            Segmento.Tamanho = value;
            return this;
        }
    }

    public sealed class TextDescriptor
    {
        internal Texto Texto { get; } = new();

        public TextSpanDescriptor Span(string? text) => Texto.Juntar(new Segmento { Fixo = text ?? "" });

        public TextSpanDescriptor CurrentPageNumber() => Texto.Juntar(new Segmento { Tipo = TipoSegmento.Pagina });

        public TextSpanDescriptor TotalPages() => Texto.Juntar(new Segmento { Tipo = TipoSegmento.TotalPaginas });
    }

    public static class ContainerExtensions
    {
        public static IContainer Element(this IContainer container, Func<IContainer, IContainer> handler) =>
            handler(container);

        public static IContainer AlignCenter(this IContainer container) =>
            Colocar(container, new Alinhamento(0.5f));

        public static IContainer AlignRight(this IContainer container) =>
            Colocar(container, new Alinhamento(1f));

        public static IContainer Width(this IContainer container, float value, Unit unit = Unit.Point) =>
            Colocar(container, new Largura(Unidades.Pontos(value, unit)));

        public static IContainer PaddingVertical(this IContainer container, float value, Unit unit = Unit.Point) =>
            Colocar(container, new Margens(0, Unidades.Pontos(value, unit)));

        public static IContainer Padding(this IContainer container, float value, Unit unit = Unit.Point) =>
            Colocar(container, new Margens(Unidades.Pontos(value, unit), Unidades.Pontos(value, unit)));

        public static IContainer Border(this IContainer container, float value, Unit unit = Unit.Point) =>
            Colocar(container, new Borda(Unidades.Pontos(value, unit)));

        public static void Image(this IContainer container, byte[] imageData) =>
            container.Child = new Imagem(imageData);

        public static TextSpanDescriptor Text(this IContainer container, string? text)
        {
            var descritor = new TextDescriptor();
            container.Child = descritor.Texto;
            return descritor.Span(text);
        }

        public static void Text(this IContainer container, Action<TextDescriptor> content)
        {
            var descritor = new TextDescriptor();
            container.Child = descritor.Texto;
            content(descritor);
        }

        public static void Column(this IContainer container, Action<ColumnDescriptor> handler)
        {
            var descritor = new ColumnDescriptor();
            handler(descritor);
            container.Child = new Coluna(descritor.Itens);
        }

        public static void Table(this IContainer container, Action<TableDescriptor> handler)
        {
            var descritor = new TableDescriptor();
            handler(descritor);
            container.Child = new Tabela(descritor.Colunas.Pesos, descritor.Cabecalho.Celulas, descritor.Corpo.Celulas);
        }

        private static IContainer Colocar(IContainer container, Envolvente elemento)
        {
            // Each call replaces whatever child the container had, so a second element set on the
            // same slot silently drops the first. QuestPDF instead throws when a single-child
            // container is given another child.
            container.Child = elemento;
            return elemento.Interior;
        }
    }
}
