using System;
using System.Collections.Concurrent;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;

namespace Sfb.Infrastructure.Printing;

/// <summary>
/// Os logotipos por código de estação, incorporados no assembly como recursos.
/// </summary>
public sealed class Logos
{
    /// <summary>
    /// The key is (code, maximum width, height). A missing logo is cached as null too, so its
    /// resource is not looked up again for that key.
    /// </summary>
    private readonly ConcurrentDictionary<(string, int, int?), ImagemRaster?> _raster = new();

    /// <summary>Os bytes do PNG da estação, ou <c>null</c> se não houver — o nome do
    /// recurso é em minúsculas.</summary>
    public static byte[]? Png(string abrev, bool termica)
    {
        const string prefixo = "Sfb.Logos.";
        using Stream? recurso = typeof(Logos).Assembly.GetManifestResourceStream(
            prefixo + "logo" + abrev.ToLowerInvariant() + (termica ? "termica" : "") + ".png");
        if (recurso is null)
            return null;
        using MemoryStream memoria = new();
        recurso.CopyTo(memoria);
        return memoria.ToArray();
    }

    /// <summary>A versão raster para a térmica, limitada à largura dada. Se
    /// <paramref name="altura"/> for dada, a escala parte dessa altura.</summary>
    public ImagemRaster? Termico(string abrev, int larguraMax, int? altura = null) =>
        _raster.GetOrAdd((abrev, larguraMax, altura), chave =>
        {
            byte[]? png = Png(chave.Item1, termica: true);
            return png is null ? null : Converter(png, chave.Item2, chave.Item3);
        });

    /// <summary>
    /// PNG → bitmap monocromático com a largura arredondada ao byte. O redimensionamento
    /// usa interpolação bicúbica de alta qualidade, e os tons de cinzento resultantes são
    /// pontilhados para a térmica.
    /// </summary>
    internal static ImagemRaster Converter(byte[] png, int larguraMax, int? altura)
    {
        using MemoryStream memoria = new(png);
        using Bitmap original = new(memoria);
        // The width limit overrides a requested height. A 400×200 logo with altura 100 scales by
        // 0.5 to 200×100, but with larguraMax 150 it scales by 0.375 to 150×75. With a height
        // given, the image can also be enlarged.
        double escala = altura is int pedida ? (double)pedida / original.Height : 1;
        if (original.Width * escala > larguraMax)
            escala = (double)larguraMax / original.Width;
        // Math.Max keeps a very small scale from producing a zero-sized bitmap.
        int largura = Math.Max(1, (int)Math.Round(original.Width * escala));
        int alto = Math.Max(1, (int)Math.Round(original.Height * escala));

        using Bitmap redimensionado = new(largura, alto, System.Drawing.Imaging.PixelFormat.Format32bppArgb);
        using (Graphics g = Graphics.FromImage(redimensionado))
        {
            g.Clear(Color.White);   // PNG transparente → fundo branco, nunca preto
            g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic;
            g.DrawImage(original, 0, 0, largura, alto);
        }

        System.Drawing.Imaging.BitmapData dados = redimensionado.LockBits(
            new Rectangle(0, 0, largura, alto),
            System.Drawing.Imaging.ImageLockMode.ReadOnly,
            redimensionado.PixelFormat);
        // The buffer copies whole stride-length rows, and indexing below goes through Stride, not
        // 4 × largura.
        byte[] pixeis = new byte[dados.Stride * alto];
        Marshal.Copy(dados.Scan0, pixeis, 0, pixeis.Length);
        redimensionado.UnlockBits(dados);
        double[] cinza = new double[largura * alto];

        for (int y = 0; y < alto; y++)
        for (int x = 0; x < largura; x++)
        {
            int i = y * dados.Stride + x * 4;
            // Format32bppArgb sits in memory as B, G, R, A, so i is blue and i + 2 is red. Alpha
            // is ignored because the image was drawn onto white.
            cinza[y * largura + x] = 0.114 * pixeis[i] + 0.587 * pixeis[i + 1] + 0.299 * pixeis[i + 2];
        }
        // The reported width is rounded up to whole bytes; for example, 150 becomes 152.
        return new ImagemRaster((largura + 7) / 8 * 8, alto, Pontilhar(cinza, largura, alto));
    }

    /// <summary>
    /// Meio-tom por Floyd-Steinberg: cada pixel decide-se pelo limiar 128, e o erro
    /// espalha-se pelos vizinhos ainda por decidir, de modo que a densidade de negro
    /// acompanha a luminosidade.
    /// <para>Devolve a matriz com a largura alargada ao byte; as posições em excesso
    /// ficam brancas.</para>
    /// </summary>
    private static bool[] Pontilhar(double[] cinza, int largura, int alto)
    {
        int larguraPontos = (largura + 7) / 8 * 8;
        // Padding positions stay false, which prints as white.
        bool[] resultado = new bool[larguraPontos * alto];
        for (int y = 0; y < alto; y++)
        for (int x = 0; x < largura; x++)
        {
            int i = y * largura + x;
            bool escuro = cinza[i] < 128;
            resultado[y * larguraPontos + x] = escuro;
            // A grey of 100 prints black and carries +100 forward, while a grey of 200 prints
            // white and carries −55.
            double erro = cinza[i] - (escuro ? 0 : 255);

            // Os pesos 7/16 · 3/16 · 5/16 · 1/16 só vão para pixéis ainda não
            // decididos — à direita e na linha de baixo.
            if (x + 1 < largura)
                cinza[i + 1] += erro * 7 / 16;
            if (y + 1 < alto)
            {
                if (x > 0)
                    cinza[i + largura - 1] += erro * 3 / 16;
                cinza[i + largura] += erro * 5 / 16;
                if (x + 1 < largura)
                    cinza[i + largura + 1] += erro * 1 / 16;
            }
        }
        return resultado;
    }
}
