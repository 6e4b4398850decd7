using System;

namespace JalvoRia.VBReport
{
  /// <summary>Target of ViewGraphics: a GDI+ Graphics, measuring only, a PDF page or an SVG page.</summary>
  public enum GraphicsMode
  {
    Graphics = 0,
    Calc,
    Pdf,
    Svg
  }

  /// <summary>How images go into a PDF (Document.PdfImageType). Auto keeps a JPEG as JPEG and stores the rest lossless.</summary>
  public enum ImageType
  {
    Auto = 0,
    Jpeg,
    Png
  }

  /// <summary>Encryption of a saved PDF (Document.PdfEncryptionType).</summary>
  public enum PdfEncryptionType
  {
    None = 0,
    Rc4_40,
    Rc4_128,
    Aes_128,
    Aes_256
  }

  /// <summary>What an encrypted PDF lets its reader do (Document.PdfPermit).</summary>
  [Flags]
  public enum PdfPermit
  {
    None = 0,
    Print = 1,
    Modify = 2,
    Copy = 4,
    Annotations = 8,
    FormsFill = 16,
    Assemble = 32,
    FullQualityPrint = 64,
    All = 127
  }
}
