// Stand-in for GDI+ (System.Drawing.Common, which refuses to run off Windows) on other systems:
// the members Sfb.Infrastructure calls (Printing/Logos.cs, Printing/ImpressoraTermica.cs). A
// Bitmap keeps its pixels in memory as Format32bppArgb does (bytes B, G, R, A); a PNG is decoded
// with StbImageSharp. DrawImage resamples with a bicubic kernel, widened by the scale when it
// shrinks (as GDI+'s HighQualityBicubic prefilters), and lays the image over what is there. The
// installed printers are those of the spooler stand-in (native/winspool.c): the folders under
// $SFB_SPOOL_DIR (default /tmp/sfb-spool).
using System.Drawing.Imaging;
using System.Runtime.InteropServices;

namespace System.Drawing
{
    public sealed class Bitmap : IDisposable
    {
        private GCHandle _fixo;

        public Bitmap(Stream stream)
        {
            var imagem = StbImageSharp.ImageResult.FromStream(stream, StbImageSharp.ColorComponents.RedGreenBlueAlpha);
            (Width, Height, Pixeis) = (imagem.Width, imagem.Height, imagem.Data);
            for (int i = 0; i < Pixeis.Length; i += 4)
                (Pixeis[i], Pixeis[i + 2]) = (Pixeis[i + 2], Pixeis[i]);
        }

        /// <summary>Transparent black, as GDI+ starts a new bitmap.</summary>
        public Bitmap(int width, int height, PixelFormat format) =>
            (Width, Height, Pixeis) = (width, height, new byte[width * height * 4]);

        public int Width { get; }
        public int Height { get; }
        /// <summary>Every bitmap here is held as 32-bit ARGB.</summary>
        public PixelFormat PixelFormat => PixelFormat.Format32bppArgb;
        internal byte[] Pixeis { get; }

        public BitmapData LockBits(Rectangle rect, ImageLockMode flags, PixelFormat format)
        {
            _fixo = GCHandle.Alloc(Pixeis, GCHandleType.Pinned);
            return new BitmapData
            {
                Width = rect.Width, Height = rect.Height, Stride = Width * 4, PixelFormat = format,
                Scan0 = _fixo.AddrOfPinnedObject() + (rect.Y * Width + rect.X) * 4,
            };
        }

        public void UnlockBits(BitmapData bitmapdata) => _fixo.Free();

        public void Dispose()
        {
            if (_fixo.IsAllocated)
                _fixo.Free();
        }
    }

    public sealed class Graphics : IDisposable
    {
        private readonly Bitmap _destino;

        private Graphics(Bitmap destino) => _destino = destino;

        public static Graphics FromImage(Bitmap image) => new(image);

        /// <summary>Kept as set; every mode draws as HighQualityBicubic, the one Logos sets.</summary>
        public Drawing2D.InterpolationMode InterpolationMode { get; set; }

        public void Clear(Color color)
        {
            for (int i = 0; i < _destino.Pixeis.Length; i += 4)
                (_destino.Pixeis[i], _destino.Pixeis[i + 1], _destino.Pixeis[i + 2], _destino.Pixeis[i + 3]) = (color.B, color.G, color.R, color.A);
        }

        public void DrawImage(Bitmap image, int x, int y, int width, int height)
        {
            var (px, py, origem, destino) = (Pesos(image.Width, width), Pesos(image.Height, height), image.Pixeis, _destino.Pixeis);
            // Premultiplied by alpha, resampled along the rows first, then down the columns.
            var linhas = new double[image.Height * width * 4];
            for (int j = 0; j < image.Height; j++)
            for (int i = 0; i < width; i++)
            foreach (var (k, peso) in px[i])
            {
                int o = (j * image.Width + k) * 4, d = (j * width + i) * 4;
                for (int c = 0; c < 4; c++)
                    linhas[d + c] += peso * origem[o + c] * (c == 3 ? 1 : origem[o + 3] / 255.0);
            }
            for (int j = 0; j < height; j++)
            for (int i = 0; i < width; i++)
            {
                if (x + i < 0 || y + j < 0 || x + i >= _destino.Width || y + j >= _destino.Height)
                    continue;
                var v = new double[4];
                foreach (var (k, peso) in py[j])
                    for (int c = 0; c < 4; c++)
                        v[c] += peso * linhas[(k * width + i) * 4 + c];
                // Source over destination: what shows through is the destination times 1 − alpha.
                int d = ((y + j) * _destino.Width + x + i) * 4;
                double alfa = Math.Clamp(v[3] / 255, 0, 1), fundo = destino[d + 3] / 255.0 * (1 - alfa), total = alfa + fundo;
                for (int c = 0; c < 3; c++)
                    destino[d + c] = total == 0 ? (byte)0 : (byte)Math.Clamp(Math.Round((v[c] + destino[d + c] * fundo) / total), 0, 255);
                destino[d + 3] = (byte)Math.Round(255 * total);
            }
        }

        /// <summary>For each target position, the source positions and weights of a Catmull-Rom
        /// kernel, widened by the scale when shrinking so that every source pixel counts.</summary>
        private static (int Indice, double Peso)[][] Pesos(int origem, int destino)
        {
            double escala = (double)origem / destino, largura = Math.Max(1, escala);
            var pesos = new (int, double)[destino][];
            for (int d = 0; d < destino; d++)
            {
                double centro = (d + 0.5) * escala - 0.5;
                var lista = new List<(int Indice, double Peso)>();
                for (int s = (int)Math.Ceiling(centro - 2 * largura); s <= centro + 2 * largura; s++)
                    lista.Add((Math.Clamp(s, 0, origem - 1), Cubica(Math.Abs(s - centro) / largura)));
                double soma = lista.Sum(p => p.Peso);
                pesos[d] = [.. lista.Select(p => (p.Indice, p.Peso / soma))];
            }
            return pesos;
        }

        private static double Cubica(double t) =>
            t < 1 ? 1.5 * t * t * t - 2.5 * t * t + 1 : t < 2 ? -0.5 * t * t * t + 2.5 * t * t - 4 * t + 2 : 0;

        public void Dispose()
        {
        }
    }
}

namespace System.Drawing.Imaging
{
    public enum PixelFormat
    {
        Format32bppArgb = 2498570,
    }

    public enum ImageLockMode
    {
        ReadOnly = 1,
    }

    public sealed class BitmapData
    {
        public int Width { get; set; }
        public int Height { get; set; }
        public int Stride { get; set; }
        public PixelFormat PixelFormat { get; set; }
        public IntPtr Scan0 { get; set; }
    }
}

namespace System.Drawing.Drawing2D
{
    public enum InterpolationMode
    {
        HighQualityBicubic = 7,
    }
}

namespace System.Drawing.Printing
{
    public class PrinterSettings
    {
        public static IEnumerable<string> InstalledPrinters
        {
            get
            {
                var raiz = Environment.GetEnvironmentVariable("SFB_SPOOL_DIR") is { Length: > 0 } r ? r : "/tmp/sfb-spool";
                return Directory.Exists(raiz) ? Directory.GetDirectories(raiz).Select(p => Path.GetFileName(p)) : [];
            }
        }
    }
}
