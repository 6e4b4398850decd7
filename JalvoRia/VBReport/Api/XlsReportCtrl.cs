using System.Windows.Forms;

namespace JalvoRia.VBReport.XlsReportCtrl
{
	/// <summary>Centring of the printed page (Page.Attr.Center of XlsReportCtrl).</summary>
	[System.Flags]
	public enum xlPageCenter
	{
		None = 0,
		Horizontal = 1,
		Vertical = 2,
	}

	/// <summary>
	/// The report as a control: Page.Begin/End and Cell fill the template sheets through a CellReport,
	/// as CellReport's Page and Cell do.
	/// </summary>
	public class XlsReportCtrl : UserControl
	{
		private readonly CellReport report = new CellReport();
		private readonly XlsPage page;

		public XlsReportCtrl()
		{
			page = new XlsPage(report);
		}

		public XlsPage Page
		{
			get { return page; }
		}

		public CellControl Cell(string name)
		{
			return report.Cell(name);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				report.Dispose();
			}
			base.Dispose(disposing);
		}
	}

	public class XlsPage
	{
		private readonly CellReport report;
		private readonly XlsPageAttr attr;

		internal XlsPage(CellReport report)
		{
			this.report = report;
			attr = new XlsPageAttr(report);
		}

		public XlsPageAttr Attr
		{
			get { return attr; }
		}

		public void Begin(string sheetName, string pages)
		{
			report.Page.Start(sheetName, pages);
		}

		public void End()
		{
			report.Page.End();
		}
	}

	public class XlsPageAttr
	{
		private readonly CellReport report;

		internal XlsPageAttr(CellReport report)
		{
			this.report = report;
		}

		public xlPageCenter Center
		{
			set { report.Page.Attr.Center = (PageCenter)(int)value; }
		}
	}
}
