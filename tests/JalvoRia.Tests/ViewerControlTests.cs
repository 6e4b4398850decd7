/*
 * Renders a report document through ViewerControl into a PDF and an Excel 2003 workbook, then
 * reads both files back to check that each has two pages or sheets and that the PDF page is A4
 * wide.
 */
using System;
using System.IO;
using JalvoRia.VBReport;
using PdfSharp.Pdf;
using PdfSharp.Pdf.IO;
using Xunit;

namespace JalvoRia.Tests
{
	/// <summary>The viewer the main program hands CellReport's Document to (frmPreview, frmPrintAll).</summary>
	public class ViewerControlTests
	{
		private readonly string template = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SymerenReport.xls");

		[Fact]
		public void SavePdfAndSaveAs_WriteOnePagePerReportPage()
		{
			Document document = CellReportTests.MakeShippingList(template, 35, null);
			// Both output paths share one GUID-based name and differ only by extension, so runs
			// never collide and the finally block can remove both even when an assertion fails.
			string file = Path.Combine(Path.GetTempPath(), "jalvoria-" + Guid.NewGuid().ToString("N") + ".pdf");
			string book = Path.ChangeExtension(file, ".xls");
			try
			{
				using (ViewerControl viewer = new ViewerControl())
				{
					viewer.Document = document;
					Assert.Equal(ErrorNo.Normal, viewer.SavePdf(file));
					Assert.Equal(ErrorNo.Normal, viewer.SaveAs(book, ExcelVersion.ver2003));
				}
				using (FileStream fs = new FileStream(book, FileMode.Open, FileAccess.Read))
				{
					Assert.Equal(2, new NPOI.HSSF.UserModel.HSSFWorkbook(fs).NumberOfSheets);
				}
				using (PdfDocument pdf = PdfReader.Open(file, PdfDocumentOpenMode.Import))
				{
					Assert.Equal(2, pdf.PageCount);
					// A4 portrait in points
					Assert.Equal(595, (int)Math.Round(pdf.Pages[0].Width.Point));
				}
			}
			finally
			{
				File.Delete(file);
				File.Delete(book);
			}
		}
	}
}
