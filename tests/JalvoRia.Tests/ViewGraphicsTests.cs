/*
 * Checks ViewGraphics in its Pdf, Calc and Svg modes, and Document's .xlsx reader. In Pdf mode it
 * draws onto a JalvoRia.PDF page while measuring text with a GDI+ Graphics, and PdfSharp reopens
 * the saved file to inspect page size and resources. In Calc mode only Bounds, the union of drawn
 * areas after transform and clip, is checked. In Svg mode drawing goes to an SvgPage that
 * SvgWriter serializes; the output is parsed back as XML after running under a culture with a
 * decimal comma. The last test builds an .xlsx with NPOI's XSSF classes and decodes the records
 * SetViewData produces.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using JalvoRia.Svg;
using JalvoRia.VBReport;
using NPOI.SS.UserModel;
using NPOI.SS.Util;
using NPOI.XSSF.UserModel;
using PdfSharp.Pdf;
using PdfSharp.Pdf.IO;
using Xunit;
using BorderStyle = NPOI.SS.UserModel.BorderStyle;
using FontStyle = System.Drawing.FontStyle;

namespace JalvoRia.Tests
{
    /// <summary>Pages drawn through ViewGraphics to PDF and SVG, and an .xlsx read by the Document.</summary>
    public class ViewGraphicsTests
    {
        /// <summary>
        /// A 20×20 ARGB bitmap with a filled green circle leaves transparent corners, and PNG keeps
        /// that alpha channel.
        /// </summary>
        private static byte[] PngWithAlpha()
        {
            using (Bitmap bmp = new Bitmap(20, 20, PixelFormat.Format32bppArgb))
            {
                using (Graphics g = Graphics.FromImage(bmp))
                    g.FillEllipse(Brushes.Green, 0, 0, 20, 20);
                MemoryStream ms = new MemoryStream();
                bmp.Save(ms, ImageFormat.Png);
                return ms.ToArray();
            }
        }

        [Fact]
        public void PdfModeDrawsAPageWithJapaneseTextAndAnImage()
        {
            // A unique temp file, deleted in the finally block whether or not the asserts pass.
            string file = Path.Combine(Path.GetTempPath(), "jr-vg-" + Guid.NewGuid().ToString("N") + ".pdf");
            try
            {
                float width;
                using (Bitmap measureBitmap = new Bitmap(1, 1))
                using (Graphics measure = Graphics.FromImage(measureBitmap))
                using (JalvoRia.PDF.Document pdf = new JalvoRia.PDF.Document())
                {
                    pdf.Title = "納品書";
                    // A4 in 1/100 inch, as a printer page is drawn.
                    JalvoRia.PDF.Drawing.Graphics pg = pdf.AddPage(827, 1169, GraphicsUnit.Display);
                    // The GDI+ Graphics serves only for measuring text; drawing goes to the PDF
                    // page.
                    ViewGraphics vg = new ViewGraphics(measure, pg, pdf, GraphicsMode.Pdf);
                    // Because the page unit is 1/100 inch, 14 pt becomes 14 × 100 / 72 ≈ 19.44
                    // world units.
                    using (Font font = new Font("ＭＳ ゴシック", 14F * 100F / 72F, FontStyle.Bold, GraphicsUnit.World))
                    using (StringFormat sf = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
                    {
                        vg.DrawRectangle(Pens.Black, 50, 50, 300, 40);
                        vg.DrawString("納品書 ABC", font, Brushes.Black, new RectangleF(50, 50, 300, 40), sf);
                        width = vg.GetTextSize("納品書", font);
                    }
                    // The dashed line runs past the clip's right edge at x = 150; ResetClip lifts
                    // the clip again before the image is drawn.
                    vg.SetClip(new Rectangle(50, 100, 100, 30));
                    vg.DrawLine(new Pen(Color.Red, 2) { DashStyle = DashStyle.Dash }, 50, 110, 400, 110);
                    vg.ResetClip(null, CombineMode.Replace);
                    // The image goes in as PNG bytes with the type it decodes to.
                    vg.DrawImage(PngWithAlpha(), typeof(Bitmap), new Rectangle(50, 200, 100, 100));
                    pdf.Save(file);
                }

                // Three 14 pt full-width characters are 42 pt wide: 58.3 in 1/100 inch.
                Assert.InRange(width, 55F, 62F);
                byte[] head = new byte[5];
                using (FileStream fs = File.OpenRead(file))
                    fs.Read(head, 0, 5);
                Assert.Equal("%PDF-", System.Text.Encoding.ASCII.GetString(head));
                // Import mode opens the file only for reading its objects.
                using (PdfDocument read = PdfReader.Open(file, PdfDocumentOpenMode.Import))
                {
                    Assert.Equal(1, read.PageCount);
                    Assert.Equal(595.44, read.Pages[0].Width.Point, 1);
                    PdfDictionary resources = read.Pages[0].Elements.GetDictionary("/Resources");
                    PdfDictionary fonts = resources.Elements.GetDictionary("/Font");
                    PdfDictionary images = resources.Elements.GetDictionary("/XObject");
                    Assert.NotNull(fonts);
                    Assert.NotNull(images);
                    // Japanese text needs a composite (CID) font.
                    bool type0 = false;
                    foreach (string key in fonts.Elements.Keys)
                    {
                        PdfDictionary f = fonts.Elements.GetDictionary(key);
                        if (f != null && f.Elements.GetName("/Subtype") == "/Type0")
                            type0 = true;
                    }
                    Assert.True(type0);
                }
            }
            finally
            {
                if (File.Exists(file))
                    File.Delete(file);
            }
        }

        [Fact]
        public void CalcModeMeasuresTheDrawnAreaThroughTheTransformAndClip()
        {
            using (Bitmap bmp = new Bitmap(10, 10))
            using (Graphics g = Graphics.FromImage(bmp))
            {
                // In Calc mode only the drawn area is gathered into Bounds.
                ViewGraphics vg = new ViewGraphics(g, GraphicsMode.Calc);
                // After the (10, 5) shift the rectangle covers x 10 to 30 and y 5 to 15. The line
                // from x 0 to 100 at y 50 is cut to 0 to 50, so the union runs from (0, 5) to (50,
                // 50).
                vg.TranslateTransform(10, 5);
                vg.FillRectangle(Brushes.Black, 0, 0, 20, 10);
                vg.Transform = new Matrix();
                vg.SetClip(new Rectangle(0, 0, 50, 100));
                vg.DrawLine(Pens.Black, 0, 50, 100, 50);
                RectangleF b = vg.Bounds;
                // The rectangle moved down by 5; the line starts at x = 0.
                Assert.Equal(0F, b.X);
                Assert.Equal(5F, b.Y);
                // The line is cut at the clip's right edge.
                Assert.Equal(50F, b.Right);
                Assert.Equal(50F, b.Bottom);
            }
        }

        [Fact]
        public void SvgWriterMakesAWellFormedPageWithItsDefaultPage()
        {
            MemoryStream output = new MemoryStream();
            string alone;
            // The culture is saved and restored in the finally block. Under de-DE, 7.5 would print
            // as "7,5", so the "7.5" check proves the writer ignores the current culture.
            System.Globalization.CultureInfo culture = System.Globalization.CultureInfo.CurrentCulture;
            // A culture that writes a decimal comma.
            System.Globalization.CultureInfo.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
            try
            {
                using (SvgDocument doc = new SvgDocument())
                {
                    SvgPage page = doc.CreatePage(595, 842);
                    page.SheetName = "納品書";
                    SvgGraphics sg = page.GetGraphics();
                    // No measuring Graphics is given in Svg mode.
                    ViewGraphics vg = new ViewGraphics(null, sg, GraphicsMode.Svg);
                    using (Font font = new Font("ＭＳ ゴシック", 12F))
                    {
                        // Its x of 10 is expected as "7.5" in the output, a factor of 0.75.
                        vg.FillRectangle(Brushes.Yellow, 10, 10, 100, 20);
                        // The angle brackets have to be escaped, or the output would not parse as
                        // XML.
                        vg.DrawString("お届け先 <様>", font, Brushes.Black, 10F, 10F);
                    }
                    // Page 1 is serialized here. Later drawing still reaches the page, so
                    // GetPage(true) below is expected to hold both rectangles.
                    new SvgWriter(doc, output).Close(1);
                    // The page read again on its own as svg, after the writer read it and after more drawing.
                    vg.FillRectangle(Brushes.Red, 20, 40, 10, 10);
                    alone = page.GetPage(true);
                }
            }
            finally
            {
                System.Globalization.CultureInfo.CurrentCulture = culture;
            }
            string text = System.Text.Encoding.UTF8.GetString(output.ToArray());
            // A byte-order mark, if written, decodes to U+FEFF and is stripped so parsing starts
            // at the markup.
            XDocument svg = XDocument.Parse(text.TrimStart('\uFEFF'));
            XNamespace ns = "http://www.w3.org/2000/svg";
            Assert.Equal(ns + "svg", svg.Root.Name);
            // The root holds a use element, and each page becomes a symbol carrying its sheet
            // name.
            Assert.NotNull(svg.Root.Element(ns + "use"));
            XElement symbol = svg.Root.Element(ns + "symbol");
            Assert.Equal("納品書", (string)symbol.Attribute("sheetname"));
            Assert.Contains("お届け先", symbol.ToString());
            Assert.DoesNotContain('\uFEFF', symbol.ToString());
            Assert.Equal("7.5", (string)symbol.Element(ns + "rect").Attribute("x"));
            Assert.Equal(2, XDocument.Parse(alone).Root.Descendants(ns + "rect").Count());
        }

        /// <summary>An .xlsx with a variable name, a styled number, a merge and a sheet name in Japanese.</summary>
        private static string MakeWorkbook()
        {
            string file = Path.Combine(Path.GetTempPath(), "jr-xlsx-" + Guid.NewGuid().ToString("N") + ".xlsx");
            using (XSSFWorkbook wb = new XSSFWorkbook())
            {
                ISheet sheet = wb.CreateSheet("月次レポート");
                IFont bold = wb.CreateFont();
                bold.IsBold = true;
                bold.FontHeightInPoints = 14;
                bold.FontName = "ＭＳ ゴシック";
                ICellStyle title = wb.CreateCellStyle();
                title.SetFont(bold);
                title.Alignment = HorizontalAlignment.Center;
                title.BorderBottom = BorderStyle.Thin;
                // The cast gives access to a colour set directly by RGB bytes.
                XSSFCellStyle money = (XSSFCellStyle)wb.CreateCellStyle();
                money.DataFormat = wb.CreateDataFormat().GetFormat("#,##0");
                // A fill colour that the standard palette lacks.
                money.SetFillForegroundColor(new XSSFColor(new byte[] { 0xDC, 0xE6, 0xF1 }));
                money.FillPattern = FillPattern.SolidForeground;
                IRow r0 = sheet.CreateRow(0);
                ICell t = r0.CreateCell(0);
                t.SetCellValue("月次レポート");
                t.CellStyle = title;
                // The merge A1:D1 makes the title cell reach column 3.
                sheet.AddMergedRegion(new CellRangeAddress(0, 0, 0, 3));
                IRow r1 = sheet.CreateRow(1);
                // 20 pt should appear as 2000 in heightOrg.
                r1.HeightInPoints = 20;
                r1.CreateCell(0).SetCellValue("**Title");
                ICell n = r1.CreateCell(1);
                n.SetCellValue(1234567);
                n.CellStyle = money;
                // Column width is in 1/256 of a character, and widthOrg keeps that raw 5120.
                sheet.SetColumnWidth(1, 20 * 256);
                XSSFDrawing drawing = (XSSFDrawing)sheet.CreateDrawingPatriarch();
                // Anchored from column 4, row 2 to column 7, row 5; ShapeInfo.rect keeps the same
                // four numbers.
                XSSFSimpleShape box = drawing.CreateSimpleShape(new XSSFClientAnchor(0, 0, 0, 0, 4, 2, 7, 5));
                box.ShapeType = (int)ShapeTypes.Rectangle;
                box.SetText("備考");
                box.SetFillColor(255, 255, 0);
                int pictureNo = wb.AddPicture(PngWithAlpha(), PictureType.PNG);
                drawing.CreatePicture(new XSSFClientAnchor(0, 0, 0, 0, 1, 6, 3, 9), pictureNo);
                // Landscape should be read back as orientation 2, and the paper size as paperKind
                // 9.
                sheet.PrintSetup.PaperSize = 9;
                sheet.PrintSetup.Landscape = true;
                using (FileStream fs = new FileStream(file, FileMode.Create))
                    wb.Write(fs);
            }
            return file;
        }

        [Fact]
        public void DocumentReadsAnXlsxSheetIntoViewData()
        {
            string file = MakeWorkbook();
            try
            {
                using (Document doc = new Document())
                {
                    // This file type selects the .xlsx reader.
                    doc.ExcelFileType = ExcelFileType.Ex2007_10;
                    Assert.Equal(1, doc.SetViewData(file));
                    ViewData vd = doc.ViewData[0];
                    Assert.Equal("月次レポート", vd.sheetName);
                    Assert.Equal(2, vd.orientation);
                    Assert.Equal(9, vd.paperKind);
                    Assert.Single(vd.mergeRectArray);
                    Assert.Equal(new Rectangle(0, 0, 3, 0), vd.mergeRectArray[0]);
                    Assert.Equal(2000, vd.heightOrg[1]);
                    Assert.Equal(20 * 256, vd.widthOrg[1]);

                    CellData title = vd.cellData.Find(c => c.start.X == 0 && c.start.Y == 0);
                    Assert.NotNull(title);
                    // The merge makes the title cell reach column 3.
                    Assert.Equal(3, title.start.Width);
                    CellAttrInfo ci = vd.attrInfo[ReadAttr(doc, title)];
                    // Centre alignment is expected as alc 2, and the thin bottom border as
                    // dgBottom 1.
                    Assert.Equal(2, ci.alc);
                    Assert.Equal(1, ci.dgBottom);
                    Assert.Equal(1, vd.fontInfo[ci.ifnt].fontStyle & 1);
                    Assert.Equal("月次レポート", ReadText(doc, title));

                    CellData number = vd.cellData.Find(c => c.start.X == 1 && c.start.Y == 1);
                    Assert.Equal("1,234,567", ReadText(doc, number));
                    CellAttrInfo moneyAttr = vd.attrInfo[ReadAttr(doc, number)];
                    Assert.Equal(1, moneyAttr.fls);
                    // GetPalette is expected to return the exact custom fill colour, even though
                    // the standard palette lacks it.
                    Assert.Equal(Color.FromArgb(0xDC, 0xE6, 0xF1).ToArgb(), doc.GetPalette(moneyAttr.icvFore).ToArgb());
                    // An unfilled variable name shows nothing.
                    CellData varName = vd.cellData.Find(c => c.start.X == 0 && c.start.Y == 1);
                    // The variable cell either has no record or one with empty text.
                    Assert.True(varName == null || ReadText(doc, varName) == "");

                    // The drawing: a yellow box (anchored E3:H6) and a picture.
                    Assert.Equal(2, vd.shapeInfo.Count);
                    // The text box is the shape without an image; the picture is the one with one.
                    ShapeInfo boxInfo = vd.shapeInfo.Find(s => s.image == null);
                    Assert.Equal(new Rectangle(4, 2, 7, 5), boxInfo.rect);
                    Assert.Equal(Color.FromArgb(255, 255, 0).ToArgb(), boxInfo.shapeFill.foreColor.ToArgb());
                    ShapeInfo pictureInfo = vd.shapeInfo.Find(s => s.image != null);
                    Assert.Equal(typeof(Bitmap), pictureInfo.imageType);
                }
            }
            finally
            {
                // The .xlsx is removed even when an assert fails.
                File.Delete(file);
            }
        }

        /// <summary>
        /// The first int at a record's pos is its attribute index into ViewData.attrInfo.
        /// </summary>
        private static int ReadAttr(Document doc, CellData cd)
        {
            int attr = 0;
            doc.Seek(cd.pos, SeekOrigin.Begin);
            doc.Read(ref attr);
            return attr;
        }

        /// <summary>
        /// Same record layout as in DocumentTests. Here every TextInfo slot is created before
        /// ReadTextInfo fills it, and the first entry's text is returned.
        /// </summary>
        private static string ReadText(Document doc, CellData cd)
        {
            int attr = 0, length = 0;
            doc.Seek(cd.pos, SeekOrigin.Begin);
            doc.Read(ref attr);
            doc.Read(ref length);
            if (length == 0)
                return "";
            TextInfo[] ti = new TextInfo[doc.GetTextInfoCount()];
            for (int i = 0; i < ti.Length; i++)
                ti[i] = new TextInfo();
            doc.ReadTextInfo(ti);
            return ti[0].text;
        }
    }
}
