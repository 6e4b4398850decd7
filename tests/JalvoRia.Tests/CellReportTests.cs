/*
 * Drives CellReport end to end against the template copied beside the test assembly. Each test
 * starts a report, fills it through the program's printing routines or direct cell calls, and ends
 * it. It then saves the Document into a per-instance temporary folder and reopens the file with
 * NPOI's HSSFWorkbook to check sheets, text, fonts, row heights and merges. Every test keeps the
 * order Report.Start, Report.File, filling, Report.End before it touches Document. xUnit builds a
 * new instance for each test, so each test gets its own folder, which Dispose removes.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using JalvoRia.VBReport;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using Xunit;

namespace JalvoRia.Tests
{
	/// <summary>
	/// Fills the main program's template (SymerenReport.xls) through CellReport with the main program's
	/// own report code (Sales.Print, Print.PrintDeliverList) and the calls of frmMonthlyReport, saves the
	/// report and reads the workbook back.
	/// </summary>
	public class CellReportTests : IDisposable
	{
		/// <summary>
		/// Resolved from the test assembly's base directory, so the .xls must be copied to the
		/// output folder.
		/// </summary>
		private readonly string template = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SymerenReport.xls");
		/// <summary>
		/// A GUID in "N" form (32 hex digits, no hyphens) keeps each instance's folder distinct
		/// from every other run.
		/// </summary>
		private readonly string work = Path.Combine(Path.GetTempPath(), "jalvoria-tests-" + Guid.NewGuid().ToString("N"));

		public CellReportTests()
		{
			Directory.CreateDirectory(work);
		}

		public void Dispose()
		{
			try
			{
				// The recursive delete takes the saved workbooks with it; an IOException, such as
				// a file still held open, is swallowed so cleanup cannot fail a test.
				Directory.Delete(work, true);
			}
			catch (IOException)
			{
			}
		}

		/// <summary>
		/// TemporaryPath is cleared before FileName is set, and File() opens the template, so the
		/// caller can start pages or call the printing routines at once.
		/// </summary>
		private CellReport StartReport(ReportMode mode)
		{
			CellReport cReport = new CellReport();
			cReport.TemporaryPath = null;
			cReport.FileName = template;
			cReport.Report.Start(mode);
			cReport.Report.File();
			return cReport;
		}

		/// <summary>
		/// Each save gets its own file name. HSSFWorkbook reads the whole stream in its
		/// constructor, so the workbook is still usable after the using block closes the file.
		/// </summary>
		private HSSFWorkbook SaveAndRead(Document document)
		{
			string file = Path.Combine(work, Guid.NewGuid().ToString("N") + ".xls");
			document.Save(file);
			using (FileStream fs = new FileStream(file, FileMode.Open, FileAccess.Read))
			{
				return new HSSFWorkbook(fs);
			}
		}

		/// <summary>
		/// CellReference turns an A1-style address into zero-based row and column; a row never
		/// created gives null, as does an absent cell.
		/// </summary>
		private static ICell CellAt(ISheet sheet, string address)
		{
			NPOI.SS.Util.CellReference cr = new NPOI.SS.Util.CellReference(address);
			IRow row = sheet.GetRow(cr.Row);
			return row == null ? null : row.GetCell(cr.Col);
		}

		/// <summary>
		/// Absent and blank cells read as ""; numeric cells go through double.ToString (30.0 gives
		/// "30"); every other type is read through StringCellValue.
		/// </summary>
		private static string Text(ISheet sheet, string address)
		{
			ICell c = CellAt(sheet, address);
			if (c == null || c.CellType == CellType.Blank)
			{
				return "";
			}
			return c.CellType == CellType.Numeric ? c.NumericCellValue.ToString() : c.StringCellValue;
		}

		/// <summary>
		/// pageNos null skips both page handlers. Each record is five strings, the last two 1000·i
		/// and 1100·i, so record 3 carries "3000" and "3300".
		/// </summary>
		internal static Document MakeShippingList(string template, int records, List<int> pageNos)
		{
			CellReport cReport = new CellReport();
			cReport.FileName = template;
			cReport.Report.Start(ReportMode.None);
			cReport.Report.File();
			if (pageNos != null)
			{
				// Runs as each page opens and writes the date into the header's **Date cell.
				cReport.SectionNewPage += (s, e) => e.Header.Cell("**Date").Value = "2026/12/15 (火)";
				cReport.SectionEndPage += (s, e) =>
				{
					// Runs as each page closes; the footer gets the page number and the list
					// records the order pages were finished in.
					e.Footer.Cell("**Page").Value = e.PageNo;
					pageNos.Add(e.PageNo);
				};
			}
			ArrayList list = new ArrayList();
			for (int i = 1; i <= records; i++)
			{
				list.Add(new[] { "本" + i, "宛先" + i, "SHIP" + i, (1000 * i).ToString(), (1100 * i).ToString() });
			}
			// The two numbers come back in the footer as formatted totals (A36 and F36 below).
			Symeren.Print.PrintDeliverList(list, cReport, 1234567, 7654321);
			cReport.Report.End();
			return cReport.Document;
		}

		[Fact]
		public void DeliverySlip_EachOrderIsAPageWithItsLabelsAndBody()
		{
			// Two Sales.Print calls should give two pages, which Document.ViewData counts before
			// anything is saved.
			CellReport cReport = StartReport(ReportMode.ReportFile);
			Symeren.Sales.Print("東京都千代田区1-1", "山田 太郎 様", "ご注文ありがとうございます。\n" + new string('あ', 60), true, 1, cReport);
			Symeren.Sales.Print("大阪府大阪市2-2", "鈴木 花子 様", "二件目", true, 2, cReport);
			cReport.Report.End();

			Assert.Equal(2, cReport.Document.ViewData.Count);
			HSSFWorkbook wb = SaveAndRead(cReport.Document);
			Assert.Equal(2, wb.NumberOfSheets);

			ISheet first = wb.GetSheetAt(0);
			Assert.Equal("納品書", first.SheetName);
			Assert.Equal(9, first.PrintSetup.PaperSize);
			Assert.Equal("東京都千代田区1-1", Text(first, "A1"));
			Assert.Equal("山田 太郎 様", Text(first, "A2"));
			IFont addressFont = CellAt(first, "A1").CellStyle.GetFont(wb);
			Assert.Equal("HG丸ｺﾞｼｯｸM-PRO", addressFont.FontName);
			Assert.Equal(10.5, addressFont.FontHeightInPoints);
			Assert.True(addressFont.IsBold);
			Assert.Equal(11.5, CellAt(first, "A2").CellStyle.GetFont(wb).FontHeightInPoints);
			Assert.Equal(52, first.GetRow(0).HeightInPoints);
			Assert.Equal(23, first.GetRow(1).HeightInPoints);
			// body from row 3: the first line, then a 60-character line cut into 52 + 8 (A4)
			Assert.Equal("ご注文ありがとうございます。", Text(first, "A3"));
			// The 60-character line is cut after 52 characters and the remaining 8 go to the next
			// row.
			Assert.Equal(new string('あ', 52), Text(first, "A4"));
			Assert.Equal(new string('あ', 8), Text(first, "A5"));
			Assert.Equal(10, CellAt(first, "A4").CellStyle.GetFont(wb).FontHeightInPoints);
			Assert.Equal(12, first.GetRow(3).HeightInPoints);

			ISheet second = wb.GetSheetAt(1);
			Assert.Equal("大阪府大阪市2-2", Text(second, "A1"));
			Assert.Equal("鈴木 花子 様", Text(second, "A2"));
			// The second order's page is expected to repeat the address and name at A3:A4, with a
			// blank A5 before its body at A6.
			Assert.Equal("大阪府大阪市2-2", Text(second, "A3"));
			Assert.Equal("鈴木 花子 様", Text(second, "A4"));
			Assert.Equal("", Text(second, "A5"));
			Assert.Equal("二件目", Text(second, "A6"));
		}

		[Fact]
		public void ShippingList_SectionRunsOntoASecondPageWithHeaderAndFooterOnEach()
		{
			List<int> pageNos = new List<int>();
			// 35 records split as 30 on page 1 and 5 on page 2, so each page handler fires twice.
			Document document = MakeShippingList(template, 35, pageNos);

			Assert.Equal(new[] { 1, 2 }, pageNos.ToArray());
			HSSFWorkbook wb = SaveAndRead(document);
			Assert.Equal(2, wb.NumberOfSheets);
			ISheet page1 = wb.GetSheetAt(0);
			ISheet page2 = wb.GetSheetAt(1);

			// 30 records on page 1 (rows 6-35), the footer pushed down to row 36
			Assert.Equal("出荷票", Text(page1, "A1"));
			Assert.Equal("2026/12/15 (火)", Text(page1, "K2"));
			Assert.Equal("1", Text(page1, "A6"));
			Assert.Equal("本1", Text(page1, "B6"));
			Assert.Equal("宛先1", Text(page1, "G6"));
			Assert.Equal("SHIP1", Text(page1, "I6"));
			Assert.Equal("1,000", Text(page1, "K6"));
			Assert.Equal("1,100", Text(page1, "L6"));
			Assert.Equal("30", Text(page1, "A35"));
			Assert.Equal("売り上げ \\1,234,567", Text(page1, "A36"));
			Assert.Equal("アマゾン振込み額合計　\\7,654,321", Text(page1, "F36"));
			Assert.Equal("1", Text(page1, "M36"));
			// Row index 34 is sheet row 35; columns 1 to 5 are B to F, the last detail row's
			// merged title span.
			Assert.Contains(page1.MergedRegions, r => r.FirstRow == 34 && r.FirstColumn == 1 && r.LastColumn == 5);

			// 5 records on page 2, filled out to 30 empty detail rows, the footer again at row 36
			Assert.Equal("31", Text(page2, "A6"));
			Assert.Equal("本35", Text(page2, "B10"));
			Assert.Equal("", Text(page2, "A11"));
			Assert.Equal("", Text(page2, "B35"));
			// The blank padding rows keep the detail border, so row 35 of page 2 still has its
			// thin bottom line.
			Assert.Equal(NPOI.SS.UserModel.BorderStyle.Thin, CellAt(page2, "A35").CellStyle.BorderBottom);
			Assert.Equal("売り上げ \\1,234,567", Text(page2, "A36"));
			Assert.Equal("2", Text(page2, "M36"));
		}

		[Fact]
		public void MonthlyReport_FixedCellsWithOffsetsMakeOnePage()
		{
			// Speed mode with pages started by hand, as the monthly report does, instead of
			// through a printing routine.
			CellReport cReport = StartReport(ReportMode.Speed);
			cReport.Page.Start("月次レポート", "1");
			cReport.Page.Attr.Center = PageCenter.Horizontal;
			// The value is a string: a backslash followed by 500.
			cReport.Cell("D42").Value = "\\" + 500;
			cReport.Cell("E4").Value = "2026年11月　月次レポート";
			DateTime month = new DateTime(2026, 11, 1);
			for (int selectDay = 1; selectDay <= 30; selectDay++)
			{
				// The second argument offsets columns and the third rows from B8: day 30 has
				// offset 29 and lands on B37.
				cReport.Cell("B8", 0, selectDay - 1).Value = selectDay;
				if (month.AddDays(selectDay - 1).DayOfWeek == DayOfWeek.Sunday)
				{
					cReport.Cell("B8", 0, selectDay - 1).Attr.FontColor2 = xlColor.Red;
				}
			}
			cReport.Cell("D39").Value = 12345;
			cReport.Page.Next(true);
			cReport.Page.End();
			cReport.Report.End();

			HSSFWorkbook wb = SaveAndRead(cReport.Document);
			Assert.Equal(1, wb.NumberOfSheets);
			ISheet sheet = wb.GetSheetAt(0);
			Assert.Equal("月次レポート", sheet.SheetName);
			Assert.True(sheet.HorizontallyCenter);
			Assert.Equal("2026年11月　月次レポート", Text(sheet, "E4"));
			Assert.Equal("30", Text(sheet, "B37"));
			Assert.Equal("12345", Text(sheet, "D39"));
			Assert.Equal("\\500", Text(sheet, "D42"));
			// 2026-11-01 is a Sunday
			Assert.Equal(10, CellAt(sheet, "B8").CellStyle.GetFont(wb).Color);
			Assert.NotEqual(10, CellAt(sheet, "B9").CellStyle.GetFont(wb).Color);
		}

		[Fact]
		public void UnknownCellNameAndMissingTemplateGiveTheLibrarysError()
		{
			CellReport cReport = StartReport(ReportMode.ReportFile);
			cReport.Page.Start("納品書", "1-9999");
			// An undefined variable name throws ReportException carrying NotVariable and the
			// Document's text for that code.
			ReportException unknown = Assert.Throws<ReportException>(() => cReport.Cell("**NoSuchCell").Value = "x");
			Assert.Equal(ErrorNo.NotVariable, unknown.ErrorNo);
			Assert.Equal(Document.GetErrorMessage(ErrorNo.NotVariable), unknown.Message);
			// the name is looked up case-insensitively
			cReport.Cell("**atesaki").Value = "ok";

			CellReport missing = new CellReport();
			// The work folder is empty, so this path names no file and Report.File() throws
			// NotOpen.
			missing.FileName = Path.Combine(work, "SymerenReport.xls");
			missing.Report.Start(ReportMode.ReportFile);
			ReportException e = Assert.Throws<ReportException>(() => missing.Report.File());
			Assert.Equal(ErrorNo.NotOpen, e.ErrorNo);
			Assert.False(string.IsNullOrEmpty(e.Message));
		}
	}
}
