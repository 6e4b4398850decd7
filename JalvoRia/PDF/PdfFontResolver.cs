using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using PdfSharp.Fonts;

namespace JalvoRia.PDF
{
  /// <summary>
  /// Gives PDFsharp the font files for every face the report names. The report's fonts are Japanese
  /// (ＭＳ ゴシック, ＭＳ 明朝 and the like), so each face is mapped to a gothic (sans) or mincho (serif)
  /// font that holds Japanese glyphs, found in the system font folders (Linux /usr/share/fonts,
  /// Windows %WINDIR%\Fonts). A TrueType collection (.ttc) is cut down to the face wanted, since
  /// PDFsharp reads single fonts only. The folders and file names tried are listed below, the first
  /// one found wins; DejaVu (no Japanese) is the last resort.
  /// </summary>
  public class PdfFontResolver : IFontResolver
  {
    private static readonly object lockObject = new object();
    private static readonly Dictionary<string, byte[]> fontCache = new Dictionary<string, byte[]>();

    // File name, and for a collection the face whose name holds the given text.
    private static readonly string[][] sansRegular = {
      new[] { "ipag.ttf", null }, new[] { "ipaexg.ttf", null }, new[] { "TakaoGothic.ttf", null },
      new[] { "VL-Gothic-Regular.ttf", null }, new[] { "msgothic.ttc", "MS Gothic" },
      new[] { "NotoSansCJKjp-Regular.otf", null }, new[] { "NotoSansCJK-Regular.ttc", "CJK JP" },
      new[] { "DejaVuSans.ttf", null } };
    // Bold faces are drawn from the regular file (PDFsharp's simulated bold): the CJK files at hand
    // (Noto CJK, CFF outlines) cannot be subset, so a real bold face would embed a second full font.
    private static readonly string[][] sansBold = { };
    private static readonly string[][] serifRegular = {
      new[] { "ipam.ttf", null }, new[] { "ipaexm.ttf", null }, new[] { "TakaoMincho.ttf", null },
      new[] { "msmincho.ttc", "MS Mincho" },
      new[] { "NotoSerifCJKjp-Regular.otf", null }, new[] { "NotoSerifCJK-Regular.ttc", "CJK JP" } };
    private static readonly string[][] serifBold = { };

    private static List<string> fontFiles;

    /// <summary>Sets this resolver as PDFsharp's, once per process.</summary>
    public static void Register()
    {
      lock (lockObject)
      {
        if (GlobalFontSettings.FontResolver == null)
          GlobalFontSettings.FontResolver = new PdfFontResolver();
      }
    }

    public FontResolverInfo ResolveTypeface(string familyName, bool isBold, bool isItalic)
    {
      string name = familyName ?? "";
      bool serif = name.IndexOf("明朝", StringComparison.Ordinal) >= 0
        || name.IndexOf("Mincho", StringComparison.OrdinalIgnoreCase) >= 0
        || name.IndexOf("Serif", StringComparison.OrdinalIgnoreCase) >= 0
        || name.IndexOf("Times", StringComparison.OrdinalIgnoreCase) >= 0
        || name.IndexOf("Century", StringComparison.OrdinalIgnoreCase) >= 0;
      string face = (serif ? "serif" : "sans") + (isBold ? "-bold" : "");
      bool simulateBold = false;
      if (isBold && FindFont(serif ? serifBold : sansBold) == null)
      {
        // No bold file: the regular face is drawn emboldened.
        face = serif ? "serif" : "sans";
        simulateBold = true;
      }
      if (serif && FindFont(isBold && !simulateBold ? serifBold : serifRegular) == null)
        face = (isBold && !simulateBold) ? "sans-bold" : "sans";
      return new FontResolverInfo(face, simulateBold, isItalic);
    }

    public byte[] GetFont(string faceName)
    {
      lock (lockObject)
      {
        byte[] data;
        if (fontCache.TryGetValue(faceName, out data))
          return data;
        string[][] list;
        switch (faceName)
        {
          case "sans-bold": list = sansBold; break;
          case "serif": list = serifRegular; break;
          case "serif-bold": list = serifBold; break;
          default: list = sansRegular; break;
        }
        string[] found = FindFont(list) ?? FindFont(sansRegular);
        if (found == null)
          throw new FileNotFoundException("No font file for PDF output was found in the system font folders.");
        data = ExtractFace(File.ReadAllBytes(found[0]), found[1]);
        fontCache[faceName] = data;
        return data;
      }
    }

    /// <summary>First entry of the list present on this machine, as { full path, face name text }.</summary>
    private static string[] FindFont(string[][] list)
    {
      lock (lockObject)
      {
        if (fontFiles == null)
        {
          fontFiles = new List<string>();
          var dirs = new List<string> { "/usr/share/fonts", "/usr/local/share/fonts",
            Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ".fonts") };
          string win = Environment.GetEnvironmentVariable("WINDIR");
          if (!string.IsNullOrEmpty(win))
            dirs.Add(Path.Combine(win, "Fonts"));
          foreach (string dir in dirs)
          {
            try
            {
              if (Directory.Exists(dir))
                fontFiles.AddRange(Directory.GetFiles(dir, "*.*", SearchOption.AllDirectories));
            }
            catch (Exception)
            {
            }
          }
        }
        foreach (string[] entry in list)
        {
          foreach (string file in fontFiles)
          {
            if (string.Equals(Path.GetFileName(file), entry[0], StringComparison.OrdinalIgnoreCase))
              return new[] { file, entry[1] };
          }
        }
        return null;
      }
    }

    private static uint U32(byte[] b, int o)
    {
      return (uint)(b[o] << 24 | b[o + 1] << 16 | b[o + 2] << 8 | b[o + 3]);
    }

    private static int U16(byte[] b, int o)
    {
      return b[o] << 8 | b[o + 1];
    }

    /// <summary>
    /// Cuts one face out of a TrueType collection: its table directory is copied with new offsets,
    /// followed by the tables it points to. A single font is returned as it is.
    /// </summary>
    private static byte[] ExtractFace(byte[] b, string faceText)
    {
      if (b.Length < 12 || Encoding.ASCII.GetString(b, 0, 4) != "ttcf")
        return b;
      int numFonts = (int)U32(b, 8);
      int face = 0;
      if (faceText != null)
      {
        for (int f = 0; f < numFonts; f++)
        {
          if (FaceNameContains(b, (int)U32(b, 12 + 4 * f), faceText))
          {
            face = f;
            break;
          }
        }
      }
      int off = (int)U32(b, 12 + 4 * face);
      int n = U16(b, off + 4);
      int hdr = 12 + 16 * n;
      byte[] outHdr = new byte[hdr];
      Array.Copy(b, off, outHdr, 0, 12);
      var data = new MemoryStream();
      for (int i = 0; i < n; i++)
      {
        int r = off + 12 + 16 * i;
        int to = (int)U32(b, r + 8);
        int tl = (int)U32(b, r + 12);
        int no = hdr + (int)data.Length;
        Array.Copy(b, r, outHdr, 12 + 16 * i, 8);
        outHdr[12 + 16 * i + 8] = (byte)(no >> 24);
        outHdr[12 + 16 * i + 9] = (byte)(no >> 16);
        outHdr[12 + 16 * i + 10] = (byte)(no >> 8);
        outHdr[12 + 16 * i + 11] = (byte)no;
        Array.Copy(b, r + 12, outHdr, 12 + 16 * i + 12, 4);
        data.Write(b, to, tl);
        while (data.Length % 4 != 0)
          data.WriteByte(0);
      }
      var ms = new MemoryStream();
      ms.Write(outHdr, 0, hdr);
      data.WriteTo(ms);
      return ms.ToArray();
    }

    /// <summary>True when the 'name' table of the face at offset holds the text (UTF-16BE names).</summary>
    private static bool FaceNameContains(byte[] b, int off, string text)
    {
      int n = U16(b, off + 4);
      for (int i = 0; i < n; i++)
      {
        int r = off + 12 + 16 * i;
        if (Encoding.ASCII.GetString(b, r, 4) != "name")
          continue;
        int to = (int)U32(b, r + 8);
        int count = U16(b, to + 2);
        int strings = to + U16(b, to + 4);
        for (int k = 0; k < count; k++)
        {
          int rec = to + 6 + 12 * k;
          int platform = U16(b, rec);
          int nameId = U16(b, rec + 6);
          int len = U16(b, rec + 8);
          int so = U16(b, rec + 10);
          if (platform != 3 || (nameId != 1 && nameId != 4))
            continue;
          if (Encoding.BigEndianUnicode.GetString(b, strings + so, len).IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0)
            return true;
        }
      }
      return false;
    }
  }
}
