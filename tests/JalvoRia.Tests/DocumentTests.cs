/*
 * Exercises Document and XlsCore directly on a workbook the constructor builds with NPOI. That
 * workbook has a 納品書 sheet with a styled variable cell, a formatted number, a formula, a merge and
 * a far cell at G10, plus a 出荷票 sheet. SetViewData turns each sheet into ViewData whose cell
 * records live in the Document's own stream, so the tests Seek to a record's pos and read its
 * attribute index, text length and TextInfo in that order. XlsCore opens, copies and fills sheets,
 * then backs book and sheet data up to a stream file, which Document.Save rebuilds into a workbook
 * in ReportInfo order. ExecuteFormula is checked on its own with a cell-value delegate.
 */
using System;
using System.Drawing;
using System.IO;
using JalvoRia.VBReport;
using JalvoRia.VBReport.Xls;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.SS.Util;
using Xunit;

namespace JalvoRia.Tests
{
	/// <summary>Document and the Xls core on a workbook made like the program's template.</summary>
	public class DocumentTests : IDisposable
	{
		// the library's core check word (Document.coreCheckWord), which CellReport passes too
		private const int CoreCheckWord = 800912677;

		private readonly string dir;
		private readonly string template;

		/// <summary>
		/// Each test gets a freshly written template in its own folder.
		/// </summary>
		public DocumentTests()
		{
			dir = Path.Combine(Path.GetTempPath(), "jalvoria-doc-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(dir);
			template = Path.Combine(dir, "SymerenReport.xls");
			HSSFWorkbook wb = new HSSFWorkbook();
			ISheet s = wb.CreateSheet("納品書");
			IFont font = wb.CreateFont();
			font.FontName = "ＭＳ ゴシック";
			font.FontHeightInPoints = 11;
			font.IsBold = true;
			ICellStyle style = wb.CreateCellStyle();
			style.SetFont(font);
			// One style with "#,##0" serves A1 and D3; D3's 1234.5 should read "1,235" after
			// rounding.
			style.DataFormat = wb.CreateDataFormat().GetFormat("#,##0");
			ICell a1 = s.CreateRow(0).CreateCell(0);
			a1.SetCellValue("**Atesaki");
			a1.CellStyle = style;
			s.CreateRow(2).CreateCell(1).SetCellValue("**Body");
			ICell d3 = s.GetRow(2).CreateCell(3);
			d3.SetCellValue(1234.5);
			d3.CellStyle = style;
			// E3 holds D3*2, which evaluates to 2469 when ApplyFormula is on.
			s.GetRow(2).CreateCell(4).SetCellFormula("D3*2");
			s.CreateRow(4).CreateCell(0).SetCellValue("merged");
			// Zero-based row 4, columns 0 to 2: the merge A5:C5.
			s.AddMergedRegion(new CellRangeAddress(4, 4, 0, 2));
			// G10 sets the sheet's extent: 7 column widths (A to G) and 10 row heights.
			s.CreateRow(9).CreateCell(6).SetCellValue("far");
			wb.CreateSheet("出荷票").CreateRow(5).CreateCell(0).SetCellValue("**No");
			using (FileStream fs = File.Create(template))
			{
				wb.Write(fs);
			}
		}

		public void Dispose()
		{
			// Any failure while deleting is ignored.
			try { Directory.Delete(dir, true); } catch { }
		}

		/// <summary>Text of the cell record whose area starts at (x, y), or null.</summary>
		private static string CellText(Document doc, ViewData vd, int x, int y)
		{
			// Finds the record anchored at (x, y). Its stream layout is an attribute index, a text
			// length and then TextInfo entries; a zero length gives "", and the first entry's text
			// is returned.
			foreach (CellData cd in vd.cellData)
			{
				if (cd.start.X != x || cd.start.Y != y) continue;
				doc.Seek(cd.pos, SeekOrigin.Begin);
				int attr = 0, len = 0;
				doc.Read(ref attr);
				doc.Read(ref len);
				if (len == 0) return "";
				TextInfo[] ta = new TextInfo[doc.GetTextInfoCount()];
				doc.ReadTextInfo(ta);
				return ta[0].text;
			}
			return null;
		}

		[Fact]
		public void SetViewDataReadsEverySheetOfTheWorkbook()
		{
			using (Document doc = new Document())
			{
				doc.ExcelFileType = ExcelFileType.Xls;
				doc.ApplyFormula = true;
				// SetViewData returns the number of sheets read.
				Assert.Equal(2, doc.SetViewData(template));
				ViewData vd = doc.ViewData[0];
				Assert.Equal("納品書", vd.sheetName);
				Assert.Equal("出荷票", doc.ViewData[1].sheetName);
				Assert.Equal("**Atesaki", CellText(doc, vd, 0, 0));
				Assert.Equal("1,235", CellText(doc, vd, 3, 2));      // number format applied
				Assert.Equal("2469", CellText(doc, vd, 4, 2));       // formula evaluated
				// The start rectangle keeps the last column and row in Width and Height, so A5:C5
				// is (0, 4, 2, 4).
				Assert.Contains(vd.cellData, cd => cd.start == new Rectangle(0, 4, 2, 4)); // merge anchor spans A5:C5
				Assert.Null(CellText(doc, vd, 1, 4));                // covered part of the merge has no record
				Assert.Equal(7, vd.widthOrg.Length);
				Assert.Equal(10, vd.heightOrg.Length);
				doc.Seek(vd.cellData[0].pos, SeekOrigin.Begin);
				int attr = 0;
				doc.Read(ref attr);
				// The attribute index leads to attrInfo, whose ifnt indexes fontInfo; bit 1 of
				// fontStyle marks bold.
				FontInfo font = vd.fontInfo[vd.attrInfo[attr].ifnt];
				Assert.Equal("ＭＳ ゴシック", font.fontName);
				Assert.Equal(1, font.fontStyle & 1);                  // bold
			}
		}

		[Fact]
		public void LimitCellPositionLeavesOutCellsBeyondIt()
		{
			using (Document doc = new Document())
			{
				doc.ExcelFileType = ExcelFileType.Xls;
				// At (4, 4), G10 falls outside and is dropped, while the merge on row 4 survives;
				// row heights shrink to 5.
				doc.LimitCellPosition = new Point(4, 4);
				doc.SetViewData(template);
				ViewData vd = doc.ViewData[0];
				Assert.Null(CellText(doc, vd, 6, 9));
				Assert.Equal("merged", CellText(doc, vd, 0, 4));
				Assert.Equal(5, vd.heightOrg.Length);
			}
		}

		[Fact]
		public void SaveWritesTheFilledPagesInOrder()
		{
			string stream = Path.Combine(dir, "report.stream");
			using (XlsCore core = new XlsCore(CoreCheckWord))
			using (Document doc = new Document())
			{
				Assert.Equal(ErrorNo.Normal, core.OpenBook(template, ""));
				int src = core.SheetNo2("納品書");
				foreach (string page in new[] { "P1", "P2" })
				{
					// SheetCopy returns the new sheet number; making it current lets VarNamePos
					// and Pos act on the copy.
					core.SheetNo = core.SheetCopy(src, page);
					int x = 0, y = 0;
					Assert.True(core.VarNamePos("**ATESAKI", ref x, ref y)); // found case-insensitively
					core.Pos(x, y).Value = page + " 様";
				}
				core.SheetNo = core.SheetNo2("P1");
				// Copies zero-based row 2 into row 3 of P1, so "**Body" is expected at B4 in the
				// saved P1.
				core.RowCopy(2, 3);
				long bookOffset = 0;
				int bookSize = 0;
				// The book data goes into the stream file first; its offset and size are what each
				// BackupSheetData call needs.
				Assert.Equal(ErrorNo.Normal, core.BackupBookData(stream, ref bookOffset, ref bookSize));
				doc.ExcelFileType = ExcelFileType.Xls;
				doc.ReportDocumentName = stream;
				doc.bookDataOffset = bookOffset;
				doc.bookDataSize = bookSize;
				doc.DeleteFileName = XlsCore.ReportFileNameOf(stream);
				// Pages are backed up in reverse, and Save follows ReportInfo order, so P2 becomes
				// the first sheet.
				foreach (string page in new[] { "P2", "P1" })
				{
					long offset = 0;
					int size = 0;
					core.BackupSheetData(stream, bookOffset, bookSize, page, ref offset, ref size);
					doc.ReportInfo.Add(new ReportInfo { offset = offset, size = size, sheetName = page, fileName = Path.Combine(dir, "restore.xls") });
				}
				string saved = Path.Combine(dir, "saved.xls");
				doc.Save(saved);
				using (FileStream fs = File.OpenRead(saved))
				{
					HSSFWorkbook wb = new HSSFWorkbook(fs);
					Assert.Equal(2, wb.NumberOfSheets);
					Assert.Equal("P2", wb.GetSheetName(0));
					Assert.Equal("P2 様", wb.GetSheetAt(0).GetRow(0).GetCell(0).StringCellValue);
					Assert.Equal("**Body", wb.GetSheetAt(1).GetRow(3).GetCell(1).StringCellValue);
				}
				MemoryStream one = new MemoryStream();
				// With page argument 1, only P1, the second ReportInfo entry, is written.
				doc.Save(one, 1);
				HSSFWorkbook page1 = new HSSFWorkbook(new MemoryStream(one.ToArray()));
				Assert.Equal(1, page1.NumberOfSheets);
				Assert.Equal("P1", page1.GetSheetName(0));
			}
		}

		[Fact]
		public void CoreWithoutTheCheckWordDoesNothing()
		{
			// Without the matching check word, OpenBook reports NotOpen and the core stays empty,
			// so lookups find nothing.
			using (XlsCore core = new XlsCore(CoreCheckWord + 1))
			{
				Assert.Equal(ErrorNo.NotOpen, core.OpenBook(template, ""));
				Assert.Equal(0, core.SheetCount);
				int x = 0, y = 0;
				Assert.False(core.VarNamePos("**Atesaki", ref x, ref y));
			}
		}

		[Fact]
		public void MissingWorkbookAndUnknownVariableGiveErrors()
		{
			using (XlsCore core = new XlsCore(CoreCheckWord))
			{
				Assert.Equal(ErrorNo.NotOpen, core.OpenBook(Path.Combine(dir, "none.xls"), ""));
				File.WriteAllText(Path.Combine(dir, "text.xls"), "not a workbook");
				// A file that exists but is not a workbook gives NotExcel rather than NotOpen.
				Assert.Equal(ErrorNo.NotExcel, core.OpenBook(Path.Combine(dir, "text.xls"), ""));
				core.OpenBook(template, "");
				int x = 0, y = 0;
				Assert.False(core.CellPos("**Nothing", ref x, ref y));
				Assert.Equal(ErrorNo.NotVariable, core.ErrorNo);
				// A plain address resolves directly: B8 is zero-based column 1, row 7.
				Assert.True(core.CellPos("B8", ref x, ref y));
				Assert.Equal(new Point(1, 7), new Point(x, y));
			}
		}

		[Fact]
		public void SetFormatFileNameNeedsItsKey()
		{
			using (Document doc = new Document())
			{
				// With 12345 as the key, savePlural and overWrite are expected to keep their
				// defaults.
				doc.SetFormatFileName(FormatFileName.None, 1, 12345);
				Assert.False(doc.savePlural);
				Assert.Equal(0, doc.overWrite);
			}
		}

		[Fact]
		public void FormulasWaitForCellsNotReadyAndReportErrors()
		{
			ExecuteFormula f = new ExecuteFormula();
			// Column A yields row + 1, so A1 to A3 are 1, 2 and 3. Column B is ready but null, and
			// returning false marks column C as not ready.
			f.SetCellValue(delegate (string sheet, int col, int row, out object value)
			{
				value = col == 0 ? (object)(row + 1.0) : null;
				return col != 2; // column C is not computed yet
			});
			Assert.Equal(6.0, f.Parse("SUM(A1:A3)"));
			Assert.Equal(0, f.ErrorNo);
			f.Parse("C1+1");
			// C1 is not ready, giving error 2; the division by the null B1 gives 3; the unclosed
			// parenthesis gives 1.
			Assert.Equal(2, f.ErrorNo);
			f.Parse("A1/B1");
			Assert.Equal(3, f.ErrorNo);
			f.Parse("SUM(A1");
			Assert.Equal(1, f.ErrorNo);
			// A2 is 2, so the condition holds and the string branch comes back.
			Assert.Equal("yes", f.Parse("IF(A2>1,\"yes\",\"no\")"));
		}
	}
}
