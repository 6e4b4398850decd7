/*
 * Lays out and draws report pages, and prints them or writes them to PDF. ReportPageRenderer turns
 * a ViewData's paper, margins, column widths and row heights into a grid in 1/100 inch. It reads
 * each cell's attribute number and text from the Document stream, draws fills and texts cell by
 * cell, and then draws all borders in a second pass. ReportPrinter picks pages from a range string
 * and hands them one at a time to PrintDocument, or lays each one on its own PDF page. Both paths
 * call the same Draw, so print and PDF share one geometry.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;

namespace JalvoRia.VBReport
{
	/// <summary>
	/// Draws a page of a Document (its ViewData and the cell texts in its work stream) through
	/// ViewGraphics, in 1/100 inch from the paper's top-left corner: fills, cell texts, borders.
	/// </summary>
	internal static class ReportPageRenderer
	{
		/// <summary>Paper size of the page in 1/100 inch.</summary>
		internal static SizeF PaperSize(ViewData vd)
		{
			// The final division by 2.54 into 1/100 inch shows the sizes are in tenths of a
			// millimetre. A missing or non-positive size falls back to 2100 by 2970, which becomes
			// about 826.8 by 1169.3.
			float w = vd.paperInfo != null && vd.paperInfo.Width > 0 ? vd.paperInfo.Width : 2100;
			float h = vd.paperInfo != null && vd.paperInfo.Height > 0 ? vd.paperInfo.Height : 2970;
			// Orientation 2 swaps the sides only while the paper is still taller than wide, so a
			// size already stored wide is not turned back.
			if (vd.orientation == 2 && w < h)
			{
				float t = w;
				w = h;
				h = t;
			}
			return new SizeF(w / 2.54F, h / 2.54F);
		}

		private static float ColWidth(ViewData vd, int i)
		{
			// Columns past widthOrg take 2048, and a width of zero or below hides the column. For
			// 2048, truncate(2066 / 256 * 7) gives 56 pixels, and 56 * 100 / 96 gives about 58.3
			// hundredths of an inch.
			int w = i < vd.widthOrg.Length ? vd.widthOrg[i] : 2048;
			if (w <= 0)
			{
				return 0F;
			}
			// Excel: pixels = truncate((width + 128/7) / 256 * 7) at 96 dpi
			return (float)Math.Truncate((w + 18) / 256.0 * 7) * 100F / 96F;
		}

		private static float RowHeight(ViewData vd, int i)
		{
			// Rows past heightOrg take 1350. h / 100 is points, and 100 / 72 turns points into
			// 1/100 inch, so 1350 gives 13.5 pt, which is 18.75.
			int h = i < vd.heightOrg.Length ? vd.heightOrg[i] : 1350;
			return h / 100F * 100F / 72F;
		}

		/// <summary>Draws the page; g's unit is 1/100 inch with the origin at the paper's corner.</summary>
		internal static void Draw(Document doc, ViewData vd, ViewGraphics g)
		{
			SizeF paper = PaperSize(vd);
			// marginOrg holds the left, top, right and bottom margins in X, Y, Width and Height,
			// in the paper's tenths of a millimetre.
			float left = vd.marginOrg.X / 2.54F;
			float top = vd.marginOrg.Y / 2.54F;
			float right = vd.marginOrg.Width / 2.54F;
			float bottom = vd.marginOrg.Height / 2.54F;
			// scale is a percentage; zero or below means 100.
			float scale = vd.scale > 0 ? vd.scale / 100F : 1F;

			// The grid is widened to the furthest cell end so every cell edge has an entry in xs
			// and ys. cols and rows keep the declared counts, which are used for centring.
			int cols = Math.Max(vd.widthOrg.Length, 1);
			int rows = Math.Max(vd.heightOrg.Length, 1);
			int maxCol = cols, maxRow = rows;
			foreach (CellData cd in vd.cellData)
			{
				maxCol = Math.Max(maxCol, cd.start.Width + 1);
				maxRow = Math.Max(maxRow, cd.start.Height + 1);
			}
			// xs and ys are running sums, so xs[i] is the left edge of column i. A cell spanning
			// columns 2 to 4 runs from xs[2] to xs[5].
			float[] xs = new float[maxCol + 1];
			float[] ys = new float[maxRow + 1];
			for (int i = 0; i < maxCol; i++)
			{
				xs[i + 1] = xs[i] + ColWidth(vd, i) * scale;
			}
			for (int i = 0; i < maxRow; i++)
			{
				ys[i + 1] = ys[i] + RowHeight(vd, i) * scale;
			}
			float areaW = paper.Width - left - right;
			float areaH = paper.Height - top - bottom;
			float ox = left, oy = top;
			// Bit 1 of center centres horizontally and bit 2 vertically. Each uses only the
			// declared columns or rows, and only when they fit inside the margins; otherwise the
			// grid starts at the margin.
			if ((vd.center & 1) != 0 && xs[cols] < areaW)
			{
				ox += (areaW - xs[cols]) / 2;
			}
			if ((vd.center & 2) != 0 && ys[rows] < areaH)
			{
				oy += (areaH - ys[rows]) / 2;
			}

			// Borders are drawn after every fill and text, so a later cell's fill cannot paint
			// over a neighbour's border.
			List<KeyValuePair<RectangleF, CellAttrInfo>> borders = new List<KeyValuePair<RectangleF, CellAttrInfo>>();
			foreach (CellData cd in vd.cellData)
			{
				RectangleF r = RectangleF.FromLTRB(ox + xs[cd.start.X], oy + ys[cd.start.Y], ox + xs[cd.start.Width + 1], oy + ys[cd.start.Height + 1]);
				int attrNo = 0;
				int length = 0;
				// A cell's record starts at cd.pos with its attribute number and text length. The
				// text info follows and is read only when the length is non-zero, and only its
				// first entry is used.
				doc.Seek(cd.pos, SeekOrigin.Begin);
				doc.Read(ref attrNo);
				doc.Read(ref length);
				TextInfo ti = null;
				if (length != 0)
				{
					int count = doc.GetTextInfoCount();
					if (count > 0)
					{
						TextInfo[] tis = new TextInfo[count];
						doc.ReadTextInfo(tis);
						ti = tis[0];
					}
				}
				CellAttrInfo ci = attrNo >= 0 && attrNo < vd.attrInfo.Count ? vd.attrInfo[attrNo] : null;
				// Cells with an out-of-range attribute or an empty rectangle are skipped entirely,
				// borders included.
				if (ci == null || r.Width <= 0 || r.Height <= 0)
				{
					continue;
				}
				// Fill pattern 1 is a solid fill in the attribute's foreground palette colour.
				if (ci.fls == 1)
				{
					using (Brush b = new SolidBrush(doc.GetPalette(ci.icvFore)))
					{
						g.FillRectangle(b, r);
					}
				}
				if (ti != null && !string.IsNullOrEmpty(ti.text))
				{
					// The grid's right end is passed as the limit for text that runs on past its
					// cell.
					DrawText(doc, g, ti, ci, cd, r, scale, ox + xs[maxCol]);
				}
				borders.Add(new KeyValuePair<RectangleF, CellAttrInfo>(r, ci));
			}
			foreach (KeyValuePair<RectangleF, CellAttrInfo> b in borders)
			{
				RectangleF r = b.Key;
				CellAttrInfo ci = b.Value;
				DrawBorder(doc, g, ci.dgTop, ci.icvTop, r.Left, r.Top, r.Right, r.Top);
				DrawBorder(doc, g, ci.dgBottom, ci.icvBottom, r.Left, r.Bottom, r.Right, r.Bottom);
				DrawBorder(doc, g, ci.dgLeft, ci.icvLeft, r.Left, r.Top, r.Left, r.Bottom);
				DrawBorder(doc, g, ci.dgRight, ci.icvRight, r.Right, r.Top, r.Right, r.Bottom);
			}
		}

		private static void DrawText(Document doc, ViewGraphics g, TextInfo ti, CellAttrInfo ci, CellData cd, RectangleF r, float scale, float pageRight)
		{
			System.Drawing.FontStyle style = System.Drawing.FontStyle.Regular;
			// fontStyle bits 1, 2 and 4 add bold, italic and strikeout. Any non-zero underline
			// kind gives a plain underline.
			if ((ti.fontStyle & 1) != 0) style |= System.Drawing.FontStyle.Bold;
			if ((ti.fontStyle & 2) != 0) style |= System.Drawing.FontStyle.Italic;
			if ((ti.fontStyle & 4) != 0) style |= System.Drawing.FontStyle.Strikeout;
			if (ti.fontULine != 0) style |= System.Drawing.FontStyle.Underline;
			// Points become 1/100 inch times the page scale, so 11 pt at scale 1 is about 15.3.
			// GraphicsUnit.World makes the font follow the target's transform.
			float size = (float)(ti.fontPoint > 0 ? ti.fontPoint : 11) * 100F / 72F * scale;
			using (Font font = new Font(string.IsNullOrEmpty(ti.fontName) ? "MS PGothic" : ti.fontName, size, style, GraphicsUnit.World))
			using (Brush brush = new SolidBrush(doc.GetPalette(ti.fontColor)))
			using (StringFormat sf = new StringFormat())
			{
				// Number, type 3, date-time and time cells count as numbers for general alignment.
				bool number = cd.type == (int)TextType.Number || cd.type == 3 || cd.type == (int)TextType.DateTime || cd.type == (int)TextType.Time;
				// Alignment 0 puts numbers right and other text left. 2 and 6 centre, 3 aligns
				// right, and any other value aligns left.
				switch (ci.alc)
				{
					case 2:
					case 6:
						sf.Alignment = StringAlignment.Center;
						break;
					case 3:
						sf.Alignment = StringAlignment.Far;
						break;
					case 0:
						sf.Alignment = number ? StringAlignment.Far : StringAlignment.Near;
						break;
					default:
						sf.Alignment = StringAlignment.Near;
						break;
				}
				// Vertical alignment 0 is top, 1 is centre, and anything else is bottom.
				switch (ci.alcV)
				{
					case 0:
						sf.LineAlignment = StringAlignment.Near;
						break;
					case 1:
						sf.LineAlignment = StringAlignment.Center;
						break;
					default:
						sf.LineAlignment = StringAlignment.Far;
						break;
				}
				// Two hundredths of an inch, scaled, come off each side so the text keeps clear of
				// the borders.
				RectangleF tr = RectangleF.Inflate(r, -2F * scale, 0F);
				if (ci.fWrap == 0)
				{
					sf.FormatFlags |= StringFormatFlags.NoWrap;
					// unwrapped text left-aligned runs on over the cells to its right, as in Excel
					if (sf.Alignment == StringAlignment.Near)
					{
						// This only widens the box: it reaches to the grid's right end when that
						// lies beyond the cell's own right edge.
						tr.Width = Math.Max(tr.Width, pageRight - tr.X);
					}
				}
				g.DrawString(ti.text, font, brush, tr, sf);
			}
		}

		private static void DrawBorder(Document doc, ViewGraphics g, int lineStyle, int color, float x1, float y1, float x2, float y2)
		{
			// A style of zero or below draws nothing.
			if (lineStyle <= 0)
			{
				return;
			}
			float width;
			// Styles 2, 8, 10 and 12 draw at 1.5, style 5 at 2.2, and every other style at 0.75.
			// These widths are not multiplied by the page scale.
			switch (lineStyle)
			{
				case 2:
				case 8:
				case 10:
				case 12:
					width = 1.5F;
					break;
				case 5:
					width = 2.2F;
					break;
				default:
					width = 0.75F;
					break;
			}
			using (Pen pen = new Pen(doc.GetPalette(color), width))
			{
				// Styles without a case here, such as 1, 2, 5 and 6, stay solid.
				switch (lineStyle)
				{
					case 3:
					case 8:
						pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash;
						break;
					case 4:
					case 7:
						pen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot;
						break;
					case 9:
					case 10:
						pen.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDot;
						break;
					case 11:
					case 12:
						pen.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDotDot;
						break;
				}
				g.DrawLine(pen, x1, y1, x2, y2);
				if (lineStyle == 6)
				{
					float dx = y1 == y2 ? 0F : 1.5F;
					float dy = y1 == y2 ? 1.5F : 0F;
					g.DrawLine(pen, x1 + dx, y1 + dy, x2 + dx, y2 + dy);
				}
			}
		}
	}

	/// <summary>Prints a Document's pages through PrintDocument (page range "1-3,5"; null = all).</summary>
	internal static class ReportPrinter
	{
		internal static ErrorNo Print(Document document, string documentName, string pageInfo, short copies)
		{
			List<ViewData> pages = SelectPages(document, pageInfo);
			// A null list means pageInfo could not be parsed; an empty list means the range
			// matched no page.
			if (pages == null)
			{
				return ErrorNo.Param;
			}
			if (pages.Count == 0)
			{
				return ErrorNo.NoData;
			}
			using (PrintDocument pd = new PrintDocument())
			{
				if (!pd.PrinterSettings.IsValid)
				{
					return ErrorNo.NotPrinter;
				}
				if (!string.IsNullOrEmpty(documentName))
				{
					pd.DocumentName = documentName;
				}
				// Copies is set only above one; otherwise the printer's default stays.
				if (copies > 1)
				{
					pd.PrinterSettings.Copies = copies;
				}
				// index is shared by both handlers. QueryPageSettings runs before each PrintPage
				// and reads the page about to print, and PrintPage advances index only after
				// drawing, so the settings and the drawing concern the same ViewData.
				int index = 0;
				pd.QueryPageSettings += (s, e) =>
				{
					ViewData vd = pages[index];
					e.PageSettings.Landscape = vd.orientation == 2;
					// The printer paper whose Kind number equals paperKind is chosen. With no
					// match, the default paper stays.
					foreach (PaperSize ps in e.PageSettings.PrinterSettings.PaperSizes)
					{
						if ((int)ps.Kind == vd.paperKind)
						{
							e.PageSettings.PaperSize = ps;
							break;
						}
					}
				};
				pd.PrintPage += (s, e) =>
				{
					// On a printer, Display units are 1/100 inch, which matches the renderer.
					e.Graphics.PageUnit = GraphicsUnit.Display;
					if (!pd.OriginAtMargins)
					{
						// Without OriginAtMargins the origin is the printable area's corner, so
						// shifting by the hard margins moves it back to the paper's corner.
						e.Graphics.TranslateTransform(-e.PageSettings.HardMarginX, -e.PageSettings.HardMarginY);
					}
					ReportPageRenderer.Draw(document, pages[index], new ViewGraphics(e.Graphics, GraphicsMode.Graphics));
					index++;
					e.HasMorePages = index < pages.Count;
				};
				try
				{
					pd.Print();
				}
				catch (InvalidPrinterException)
				{
					// InvalidPrinterException maps to NotPrinter, and any other exception from
					// printing maps to CannotPrint.
					return ErrorNo.NotPrinter;
				}
				catch (Exception)
				{
					return ErrorNo.CannotPrint;
				}
			}
			return ErrorNo.Normal;
		}

		/// <summary>The pages named by a range such as "1-3,5" (null or empty: all); null when it is not a range.</summary>
		internal static List<ViewData> SelectPages(Document document, string pageInfo)
		{
			List<ViewData> all = document.ViewData;
			if (string.IsNullOrEmpty(pageInfo))
			{
				return new List<ViewData>(all);
			}
			List<ViewData> pages = new List<ViewData>();
			// Each comma part is one number or a from-to pair, trimmed at both ends. More than one
			// dash, a blank part or a non-number makes the whole range invalid.
			foreach (string part in pageInfo.Split(','))
			{
				string[] ends = part.Split('-');
				int from, to;
				if (ends.Length > 2 || !int.TryParse(ends[0].Trim(), out from))
				{
					return null;
				}
				to = from;
				if (ends.Length == 2 && !int.TryParse(ends[1].Trim(), out to))
				{
					return null;
				}
				// Ends are clipped to 1 and the page count, so "0-99" on 4 pages gives pages 1 to
				// 4, and "3-1" adds nothing. Parts are appended in order, so "1,1" lists page 1
				// twice.
				for (int i = Math.Max(from, 1); i <= Math.Min(to, all.Count); i++)
				{
					pages.Add(all[i - 1]);
				}
			}
			return pages;
		}

		/// <summary>Writes the pages to a PDF file through ViewGraphics' PDF mode.</summary>
		internal static ErrorNo SavePdf(Document document, string fileName)
		{
			if (document.ViewData.Count == 0)
			{
				return ErrorNo.NoData;
			}
			try
			{
				// The 1 by 1 bitmap only supplies a Graphics for measuring text; the drawing
				// itself goes to the PDF page.
				using (Bitmap bmp = new Bitmap(1, 1))
				using (Graphics measure = Graphics.FromImage(bmp))
				using (JalvoRia.PDF.Document pdf = new JalvoRia.PDF.Document())
				{
					pdf.Title = document.PdfTitle;
					pdf.Author = document.PdfAuthor;
					pdf.Subject = document.PdfSubject;
					foreach (ViewData vd in document.ViewData)
					{
						SizeF paper = ReportPageRenderer.PaperSize(vd);
						// Each ViewData becomes one PDF page sized to its own paper in 1/100 inch.
						JalvoRia.PDF.Drawing.Graphics pg = pdf.AddPage(paper.Width, paper.Height, GraphicsUnit.Display);
						ReportPageRenderer.Draw(document, vd, new ViewGraphics(measure, pg, pdf, GraphicsMode.Pdf));
					}
					pdf.Save(fileName);
				}
			}
			catch (IOException)
			{
				return ErrorNo.Write;
			}
			catch (UnauthorizedAccessException)
			{
				return ErrorNo.Write;
			}
			return ErrorNo.Normal;
		}
	}
}
