using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using QRCoder;
using Sfb.Infrastructure.Printing;

namespace Sfb.App.Views;

/// <summary>Monta o talão como um desenho WPF, vetorial e com antialiasing, logo nítido à largura
/// a que o mostramos no ecrã.</summary>
public static class TalaoRenderer
{
    // Altura de uma linha de texto, em pontos.
    private const double AlturaLinha = 24.0;

    // Razão entre a largura do carácter e a altura da letra.
    private const double RazaoAvanco = 0.55;

    private static readonly FontFamily Fonte = new("Consolas");

    /// <summary>O talão todo como um desenho de altura igual à sua.</summary>
    public static DrawingImage Desenhar(TalaoVisual talao, Brush tinta)
    {
        // Width of one character column in points; for example, 576 points over 48 columns gives
        // 12 points per column.
        double celula = (double)talao.Pontos / talao.Colunas;

        Typeface Normal = new(Fonte, FontStyles.Normal, FontWeights.Normal, FontStretches.Normal);
        Typeface Negrito = new(Fonte, FontStyles.Normal, FontWeights.Bold, FontStretches.Normal);

        // Tracejado da linha de corte.
        var tracejado = new Pen(tinta, 1) { DashStyle = new DashStyle([6d, 4d], 0d) };
        tracejado.Freeze();

        var grupo = new DrawingGroup();
        double y = 0;

        using (DrawingContext dc = grupo.Open())
        {
            foreach (ElementoTalao elemento in talao.Elementos)
            {
                switch (elemento)
                {
                    case LinhaTalao linha:
                        y += Linha(dc, linha, talao.Pontos, celula, y, Normal, Negrito, tinta);
                        break;

                    case ImagemTalao imagem:
                        ImageSource raster = Raster(imagem.Imagem, tinta);
                        dc.DrawImage(raster, new Rect(X(imagem.Alinhamento, imagem.Imagem.Largura, talao.Pontos), y, imagem.Imagem.Largura, imagem.Imagem.Altura));
                        y += imagem.Imagem.Altura;
                        break;

                    case QrTalao qr:
                        y += Qr(dc, qr, talao.Pontos, y, tinta);
                        break;

                    case AvancoTalao avanco:
                        y += avanco.Linhas * AlturaLinha;
                        break;

                    // The cut line sits in the middle of a full line height.
                    case CorteTalao:
                        y += AlturaLinha / 2;
                        dc.DrawLine(tracejado, new Point(0, y), new Point(talao.Pontos, y));
                        y += AlturaLinha / 2;
                        break;
                }
            }

            // Dá ao desenho a altura que ele ocupa.
            dc.DrawRectangle(Brushes.Transparent, null, new Rect(0, 0, talao.Pontos, Math.Max(y, AlturaLinha)));
        }

        var imagemFinal = new DrawingImage(grupo);
        imagemFinal.Freeze();
        return imagemFinal;
    }

    private static double Linha(DrawingContext dc, LinhaTalao linha, int pontos, double celula, double y, Typeface normal, Typeface negrito, Brush tinta)
    {
        // A double-height line takes 48 points. Single-height segments in it sit in the lower 24
        // points, so they line up with the double ones at the bottom.
        double altura = linha.Duplo ? AlturaLinha * 2 : AlturaLinha;
        double x = X(linha.Alinhamento, linha.Largura * celula, pontos);

        foreach (SegmentoTalao segmento in linha.Segmentos)
        {
            int escala = segmento.Duplo ? 2 : 1;

            // Tamanho da letra que dá a largura de uma célula por carácter.
            double emAlvo = celula / RazaoAvanco * escala;

            // The font size is set so one character fills one cell. With 12-point cells that is 12
            // / 0.55 ≈ 21.8, or 43.6 when doubled.
            var texto = new FormattedText(
                segmento.Texto,
                System.Globalization.CultureInfo.InvariantCulture,
                FlowDirection.LeftToRight,
                segmento.Negrito ? negrito : normal,
                emAlvo,
                tinta,
                1.0);

            if (segmento.Sublinhado) texto.SetTextDecorations(TextDecorations.Underline);

            // Centrado verticalmente na sua célula, assente no fundo da linha.
            dc.DrawText(texto, new Point(x, y + altura - AlturaLinha * escala + (AlturaLinha * escala - texto.Height) / 2));

            // The pen moves by character count, not by measured text width, so every segment stays
            // on the column grid. Double segments take two cells per character.
            x += segmento.Texto.Length * celula * escala;
        }

        return altura;
    }

    /// <summary>
    /// The result is clamped at 0, so content wider than the paper starts at the left edge instead
    /// of at a negative x. Left and any unknown alignment give 0.
    /// </summary>
    private static double X(Alinhamento alinhamento, double largura, int pontos) => alinhamento switch
    {
        Alinhamento.Centro   => Math.Max(0, (pontos - largura) / 2),
        Alinhamento.Direita => Math.Max(0, pontos - largura),
        _                    => 0,
    };

    /// <summary>Uma grelha de pontos 1bpp como imagem monocromática na cor da tinta. O bit a 1 é
    /// tinta; o bit a 0 fica transparente.</summary>
    private static BitmapSource Raster(ImagemRaster imagem, Brush tinta)
    {
        // The palette needs a single colour, so any brush that is not solid draws in black.
        Color cor = tinta is SolidColorBrush sólida ? sólida.Color : Colors.Black;

        int colunasNaGrelha = imagem.Largura / 8;
        var bits = new byte[colunasNaGrelha * imagem.Altura];
        for (int i = 0; i < imagem.Pontos.Length; i++)
        {
            // The leftmost dot goes in the high bit, as Indexed1 expects. For example, dot 10 sets
            // mask 0b0010_0000 in byte 1.
            if (imagem.Pontos[i]) bits[i / 8] |= (byte)(0b1000_0000 >> i % 8);
        }

        // Index 0 is transparent and index 1 is ink, matching the bit values.
        var palete = new BitmapPalette([Colors.Transparent, cor]);
        var bitmapFinal = BitmapSource.Create(
            imagem.Largura, imagem.Altura, 96, 96,
            PixelFormats.Indexed1, palete, bits, colunasNaGrelha);
        bitmapFinal.Freeze();

        return bitmapFinal;
    }

    /// <summary>Renderiza o QR como geometria, um rectângulo por módulo escuro — vetorial como o
    /// resto do talão, sem bitmap atrás. Retorna os pontos que ocupou.</summary>
    private static double Qr(DrawingContext dc, QrTalao qr, int pontos, double y, Brush tinta)
    {
        using var gerador = new QRCodeGenerator();
        using var dados = gerador.CreateQrCode(qr.Conteudo, QRCodeGenerator.ECCLevel.M);

        var matriz = dados.ModuleMatrix;
        // A module of zero or less is raised to 1 point so the code still draws.
        int modulo = Math.Max(1, qr.Modulo);
        int tamanho = matriz.Count * modulo;

        double x = X(Alinhamento.Centro, tamanho, pontos);
        var pixels = new GeometryGroup();

        for (int linha = 0; linha < matriz.Count; linha++)
        {
            for (int coluna = 0; coluna < matriz[linha].Count; coluna++)
            {
                if (!matriz[linha][coluna]) continue;

                pixels.Children.Add(new RectangleGeometry(new Rect(x + coluna * modulo, y + linha * modulo, modulo, modulo)));
            }
        }

        pixels.Freeze();
        dc.DrawGeometry(tinta, null, pixels);
        return tamanho;
    }
}
