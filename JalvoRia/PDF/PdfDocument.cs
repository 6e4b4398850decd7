// PDF output of the report pages, over PDFsharp 6.2.4 (MIT).
//
// How to draw a page to PDF:
//   var pdf = new JalvoRia.PDF.Document();                 // fonts: PdfFontResolver (Japanese TTF/TTC from the system font folders)
//   pdf.Title = doc.PdfTitle; pdf.Author = doc.PdfAuthor;  // optional document information
//   JalvoRia.PDF.Drawing.Graphics pg = pdf.AddPage(paperWidth, paperHeight, GraphicsUnit.Display); // size in the unit given
//   var vg = new ViewGraphics(measureGraphics, pg, pdf, GraphicsMode.Pdf);  // measureGraphics: any GDI+ Graphics (Calc needs it)
//   vg.ImageType = (ImageObject.ImageType)doc.PdfImageType;
//   ... draw the page through vg in the same unit (Display = 1/100 inch, as a printer Graphics) ...
//   repeat AddPage for each page, then pdf.Save(fileName) (or Save(stream)) and pdf.Dispose().
using System;
using System.Drawing;
using System.IO;
using JalvoRia.PDF.Objects;
using JalvoRia.VBReport;
using PdfSharp.Pdf;
using PdfSharp.Pdf.Security;

namespace JalvoRia.PDF
{
  /// <summary>A PDF document being made page by page.</summary>
  public class Document : IDisposable
  {
    private PdfDocument pdf;
    private readonly PdfResources resources = new PdfResources();
    private Drawing.Graphics currentPage;
    private bool disposed;

    public Document()
    {
      PdfFontResolver.Register();
      pdf = new PdfDocument();
    }

    /// <summary>The images placed in this document.</summary>
    public PdfResources Resources
    {
      get { return resources; }
    }

    public string Title
    {
      get { return pdf.Info.Title; }
      set { pdf.Info.Title = value ?? ""; }
    }

    public string Author
    {
      get { return pdf.Info.Author; }
      set { pdf.Info.Author = value ?? ""; }
    }

    public string Subject
    {
      get { return pdf.Info.Subject; }
      set { pdf.Info.Subject = value ?? ""; }
    }

    /// <summary>The application that made the content (PDF Creator).</summary>
    public string Application
    {
      get { return pdf.Info.Creator; }
      set { pdf.Info.Creator = value ?? ""; }
    }

    /// <summary>JPEG quality (1-100) of images embedded as JPEG.</summary>
    public int Quality { get; set; } = 90;

    /// <summary>
    /// Adds a page of width by height in the given unit and returns its drawing surface, which works in
    /// that unit. The previous page's surface is closed.
    /// </summary>
    public Drawing.Graphics AddPage(float width, float height, GraphicsUnit unit)
    {
      ClosePage();
      PdfPage page = pdf.AddPage();
      double k = Drawing.Graphics.PointsPerUnit(unit);
      page.Width = PdfSharp.Drawing.XUnit.FromPoint(width * k);
      page.Height = PdfSharp.Drawing.XUnit.FromPoint(height * k);
      currentPage = new Drawing.Graphics(this, page, unit);
      return currentPage;
    }

    /// <summary>Adds a page of width by height points.</summary>
    public Drawing.Graphics AddPage(float width, float height)
    {
      return AddPage(width, height, GraphicsUnit.Point);
    }

    /// <summary>Encrypts the saved file; with PdfEncryptionType.None nothing is set.</summary>
    public void SetSecurity(string ownerPassword, string userPassword, PdfEncryptionType encryption, PdfPermit permit)
    {
      if (encryption == PdfEncryptionType.None)
        return;
      PdfSecuritySettings s = pdf.SecuritySettings;
      s.OwnerPassword = ownerPassword ?? "";
      s.UserPassword = userPassword ?? "";
      switch (encryption)
      {
        case PdfEncryptionType.Rc4_40: pdf.SecurityHandler.SetEncryptionToV1(); break;
        case PdfEncryptionType.Rc4_128: pdf.SecurityHandler.SetEncryptionToV2With128Bits(); break;
        case PdfEncryptionType.Aes_128: pdf.SecurityHandler.SetEncryptionToV4UsingAES(); break;
        case PdfEncryptionType.Aes_256: pdf.SecurityHandler.SetEncryptionToV5(); break;
      }
      s.PermitPrint = (permit & PdfPermit.Print) != 0;
      s.PermitFullQualityPrint = (permit & PdfPermit.FullQualityPrint) != 0;
      s.PermitModifyDocument = (permit & PdfPermit.Modify) != 0;
      s.PermitExtractContent = (permit & PdfPermit.Copy) != 0;
      s.PermitAnnotations = (permit & PdfPermit.Annotations) != 0;
      s.PermitFormsFill = (permit & PdfPermit.FormsFill) != 0;
      s.PermitAssembleDocument = (permit & PdfPermit.Assemble) != 0;
    }

    public void Save(string fileName)
    {
      ClosePage();
      pdf.Save(fileName);
    }

    public void Save(Stream stream)
    {
      ClosePage();
      pdf.Save(stream, false);
    }

    private void ClosePage()
    {
      if (currentPage != null)
      {
        currentPage.Dispose();
        currentPage = null;
      }
    }

    public void Dispose()
    {
      if (disposed)
        return;
      ClosePage();
      pdf.Dispose();
      disposed = true;
    }
  }
}
