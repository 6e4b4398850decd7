using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Text.RegularExpressions;
using JalvoRia.VBReport.Xls;

namespace JalvoRia.VBReport
{
	/// <summary>An error of the report library: its ErrorNo and the library's message for it.</summary>
	public class ReportException : Exception
	{
		private readonly ErrorNo errorNo;

		public ReportException(ErrorNo errorNo)
			: base(Document.GetErrorMessage(errorNo))
		{
			this.errorNo = errorNo;
		}

		public ErrorNo ErrorNo
		{
			get { return errorNo; }
		}
	}

	public delegate void SectionNewPageEventHandler(object sender, SectionNewPageEventArgs e);
	public delegate void SectionEndPageEventHandler(object sender, SectionEndPageEventArgs e);

	/// <summary>
	/// Fills an Excel template (.xls, through XlsCore) into a report: Report.Start/File/End, page blocks
	/// (Page.Start/Next/End: each page is a copy of a template sheet), bands (Section: header rows, one
	/// detail band per record, footer rows, MaxDetailCount records a page) and cells named by a "**Var"
	/// placeholder or an A1 address. Report.End makes the Document that the viewer shows.
	/// </summary>
	public class CellReport : Component
	{
		private const int coreCheckWord = 800912677;

		private string fileName;
		private string temporaryPath;
		private ReportMode reportMode;
		private XlsCore xlsCore;
		private bool started;
		private int templateCount;
		private Document document;
		private readonly List<int> pageSheets = new List<int>();
		private readonly Dictionary<string, int> pageNumbers = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
		private readonly Dictionary<string, int[]> positions = new Dictionary<string, int[]>();
		private readonly Dictionary<long, CellAttrOverride> attrOverrides = new Dictionary<long, CellAttrOverride>();
		private readonly Dictionary<string, short> styleCache = new Dictionary<string, short>();

		private readonly ReportControl report;
		private readonly PageControl page;
		private readonly SectionControl section;

		public event SectionNewPageEventHandler SectionNewPage;
		public event SectionEndPageEventHandler SectionEndPage;

		public CellReport()
		{
			report = new ReportControl(this);
			page = new PageControl(this);
			section = new SectionControl(this);
		}

		public CellReport(IContainer container)
			: this()
		{
			container.Add(this);
		}

		/// <summary>Folder of the work files; null = the system's temporary folder.</summary>
		public string TemporaryPath
		{
			get { return temporaryPath; }
			set { temporaryPath = value; }
		}

		/// <summary>The template workbook.</summary>
		public string FileName
		{
			get { return fileName; }
			set { fileName = value; }
		}

		public ReportControl Report
		{
			get { return report; }
		}

		public PageControl Page
		{
			get { return page; }
		}

		public SectionControl Section
		{
			get { return section; }
		}

		/// <summary>The report made by Report.End.</summary>
		public Document Document
		{
			get { return document; }
		}

		/// <summary>A cell of the current page (or of the section's pages): "**Name" or an A1 address.</summary>
		public CellControl Cell(string name)
		{
			return Cell(name, 0, 0);
		}

		/// <summary>The cell dx columns and dy rows from the named cell.</summary>
		public CellControl Cell(string name, int dx, int dy)
		{
			if (section.IsActive)
			{
				return section.CommonCell(name, dx, dy);
			}
			if (!page.IsActive)
			{
				throw new ReportException(ErrorNo.FunctionError);
			}
			return page.Cell(name, dx, dy);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				CloseCore();
			}
			base.Dispose(disposing);
		}

		#region report
		internal void StartReport(ReportMode mode)
		{
			CloseCore();
			reportMode = mode;
			started = true;
			templateCount = 0;
			pageSheets.Clear();
			pageNumbers.Clear();
			positions.Clear();
			attrOverrides.Clear();
			styleCache.Clear();
			page.Reset();
			section.Reset();
		}

		internal void OpenTemplate()
		{
			if (!started)
			{
				throw new ReportException(ErrorNo.Start);
			}
			CloseCore();
			xlsCore = new XlsCore(coreCheckWord);
			xlsCore.TemporaryPath = temporaryPath;
			ErrorNo e = xlsCore.OpenBook(fileName, "");
			if (e != ErrorNo.Normal)
			{
				CloseCore();
				throw new ReportException(e);
			}
			templateCount = xlsCore.SheetCount;
		}

		/// <summary>Ends open blocks, drops the template sheets and hands the pages to a new Document.</summary>
		internal void EndReport()
		{
			XlsCore core = Core;
			if (page.IsActive)
			{
				page.End();
			}
			if (section.IsActive)
			{
				section.End();
			}
			started = false;
			if (document != null)
			{
				document.Dispose();
				document = null;
			}
			Document.TemporaryPath = temporaryPath;
			Document doc = new Document();
			doc.ReportMode = reportMode;
			if (pageSheets.Count > 0)
			{
				for (int i = templateCount - 1; i >= 0; i--)
				{
					Check(core.SheetDelete(i));
				}
				// the first page of each template sheet takes the sheet's own name
				for (int i = 0; i < core.SheetCount; i++)
				{
					string name = core.SheetName2(i);
					if (name.EndsWith(" (1)", StringComparison.Ordinal))
					{
						core.Workbook.SetSheetName(i, name.Substring(0, name.Length - 4));
					}
				}
				core.Workbook.SetActiveSheet(0);
				core.Workbook.SetSelectedTab(0);
				string streamFile = TemporaryFileName("rpt");
				long bookOffset = 0;
				int bookSize = 0;
				Check(core.BackupBookData(streamFile, ref bookOffset, ref bookSize));
				doc.ReportDocumentName = streamFile;
				doc.bookDataOffset = bookOffset;
				doc.bookDataSize = bookSize;
				doc.ExcelFileType = ExcelFileType.Xls;
				doc.DeleteFileName = XlsCore.ReportFileNameOf(streamFile);
				for (int i = 0; i < core.SheetCount; i++)
				{
					ReportInfo ri = new ReportInfo();
					ri.sheetName = core.SheetName2(i);
					ri.fileName = TemporaryFileName("xls");
					ri.pageCount = 1;
					ri.realPageCount = 1;
					Check(core.BackupSheetData(streamFile, bookOffset, bookSize, ri.sheetName, ref ri.offset, ref ri.size));
					doc.ReportInfo.Add(ri);
				}
				doc.SetViewData(core, true);
			}
			CloseCore();
			document = doc;
		}

		internal ErrorNo PrintReport()
		{
			if (document == null)
			{
				return ErrorNo.NoData;
			}
			return ReportPrinter.Print(document, null, null, 1);
		}
		#endregion

		#region pages
		internal XlsCore Core
		{
			get
			{
				if (xlsCore == null)
				{
					throw new ReportException(started ? ErrorNo.NotOpen : ErrorNo.Start);
				}
				return xlsCore;
			}
		}

		/// <summary>Number of the template sheet named.</summary>
		internal int TemplateSheet(string sheetName)
		{
			XlsCore core = Core;
			for (int i = 0; i < templateCount; i++)
			{
				if (string.Compare(core.SheetName2(i), sheetName, StringComparison.OrdinalIgnoreCase) == 0)
				{
					return i;
				}
			}
			throw new ReportException(ErrorNo.NotSheet);
		}

		/// <summary>A new page: a copy of the template sheet, made the current sheet.</summary>
		internal int NewPage(int templateNo)
		{
			XlsCore core = Core;
			string baseName = core.SheetName2(templateNo);
			int n;
			pageNumbers.TryGetValue(baseName, out n);
			n++;
			pageNumbers[baseName] = n;
			int no = core.SheetCopy(templateNo, baseName + " (" + n + ")");
			if (no < 0)
			{
				throw new ReportException(core.ErrorNo);
			}
			pageSheets.Add(no);
			core.SheetNo = no;
			return no;
		}

		/// <summary>Finishes a page: the cell attributes set are merged in, unfilled "**" cells are blanked.</summary>
		internal void FinishPage(int sheetNo)
		{
			XlsCore core = Core;
			core.SheetNo = sheetNo;
			List<long> keys = new List<long>();
			foreach (long key in attrOverrides.Keys)
			{
				if ((int)(key >> 40) == sheetNo)
				{
					keys.Add(key);
				}
			}
			foreach (long key in keys)
			{
				int x = (int)((key >> 24) & 0xFFFF);
				int y = (int)(key & 0xFFFFFF);
				ApplyAttr(core, x, y, attrOverrides[key]);
				attrOverrides.Remove(key);
			}
			NPOI.SS.UserModel.ISheet sheet = core.Sheet;
			for (int r = sheet.FirstRowNum; r <= sheet.LastRowNum; r++)
			{
				NPOI.SS.UserModel.IRow row = sheet.GetRow(r);
				if (row == null)
				{
					continue;
				}
				foreach (NPOI.SS.UserModel.ICell c in row)
				{
					if (c.CellType == NPOI.SS.UserModel.CellType.String && core.IsKeyword(c.StringCellValue.Trim()))
					{
						c.SetCellValue((string)null);
					}
				}
			}
		}

		/// <summary>Column and row of a named cell in a template sheet (names are kept per sheet).</summary>
		internal void Resolve(int templateNo, string name, out int x, out int y)
		{
			if (string.IsNullOrEmpty(name))
			{
				throw new ReportException(ErrorNo.Param);
			}
			string key = templateNo + "\t" + name.ToUpperInvariant();
			int[] pos;
			if (!positions.TryGetValue(key, out pos))
			{
				XlsCore core = Core;
				int back = core.SheetNo;
				core.SheetNo = templateNo;
				int px = 0, py = 0;
				bool found = core.CellPos(name, ref px, ref py);
				ErrorNo e = core.ErrorNo;
				core.SheetNo = back;
				if (!found)
				{
					throw new ReportException(e == ErrorNo.Normal ? ErrorNo.NotVariable : e);
				}
				pos = new[] { px, py };
				positions[key] = pos;
			}
			x = pos[0];
			y = pos[1];
		}

		/// <summary>Every place of the variable "**name" in a template sheet.</summary>
		internal List<int[]> ResolveAll(int templateNo, string name)
		{
			XlsCore core = Core;
			int back = core.SheetNo;
			core.SheetNo = templateNo;
			List<int[]> list = new List<int[]>();
			int index = -1;
			int x = 0, y = 0;
			while (core.VarNamePos(name, ref x, ref y, ref index))
			{
				list.Add(new[] { x, y });
				if (index < 0)
				{
					break;
				}
			}
			core.SheetNo = back;
			return list;
		}

		internal int TemplateAttrNo(int templateNo, int x, int y)
		{
			XlsCore core = Core;
			int back = core.SheetNo;
			core.SheetNo = templateNo;
			int attr = core.Pos(x, y).AttrNo;
			core.SheetNo = back;
			return attr;
		}

		internal CellAttrOverride AttrOf(int sheetNo, int x, int y)
		{
			long key = ((long)sheetNo << 40) | ((long)x << 24) | (long)y;
			CellAttrOverride a;
			if (!attrOverrides.TryGetValue(key, out a))
			{
				a = new CellAttrOverride();
				attrOverrides[key] = a;
			}
			return a;
		}

		private void ApplyAttr(XlsCore core, int x, int y, CellAttrOverride a)
		{
			NPOI.SS.UserModel.ICell cell = core.Pos(x, y).Cell;
			NPOI.HSSF.UserModel.HSSFWorkbook wb = core.Workbook;
			NPOI.SS.UserModel.ICellStyle baseStyle = cell.CellStyle;
			string key = baseStyle.Index + "\t" + a.Key;
			short index;
			if (!styleCache.TryGetValue(key, out index))
			{
				NPOI.SS.UserModel.ICellStyle style = wb.CreateCellStyle();
				style.CloneStyleFrom(baseStyle);
				if (a.HasFont)
				{
					NPOI.SS.UserModel.IFont f = baseStyle.GetFont(wb);
					string fontName = a.FontName ?? f.FontName;
					double height = a.FontPoint > 0 ? a.FontPoint * 20 : f.FontHeight;
					bool bold = a.FontStyle.HasValue ? (a.FontStyle.Value & FontStyle.Bold) != 0 : f.IsBold;
					short color = a.FontColor.HasValue ? (short)a.FontColor.Value : f.Color;
					NPOI.SS.UserModel.IFont nf = wb.FindFont(bold, color, (short)height, fontName, f.IsItalic, f.IsStrikeout, f.TypeOffset, f.Underline);
					if (nf == null)
					{
						nf = wb.CreateFont();
						nf.FontName = fontName;
						nf.FontHeight = height;
						nf.IsBold = bold;
						nf.Color = color;
						nf.IsItalic = f.IsItalic;
						nf.IsStrikeout = f.IsStrikeout;
						nf.TypeOffset = f.TypeOffset;
						nf.Underline = f.Underline;
						nf.Charset = f.Charset;
					}
					style.SetFont(nf);
				}
				if (a.WrapText.HasValue)
				{
					style.WrapText = a.WrapText.Value;
				}
				if (a.BoxStyle.HasValue)
				{
					NPOI.SS.UserModel.BorderStyle bs = a.BoxStyle.Value == BorderStyle.Thin ? NPOI.SS.UserModel.BorderStyle.Thin : NPOI.SS.UserModel.BorderStyle.None;
					short bc = (short)a.BoxColor;
					style.BorderLeft = bs;
					style.BorderRight = bs;
					style.BorderTop = bs;
					style.BorderBottom = bs;
					style.LeftBorderColor = bc;
					style.RightBorderColor = bc;
					style.TopBorderColor = bc;
					style.BottomBorderColor = bc;
				}
				index = style.Index;
				styleCache[key] = index;
			}
			cell.CellStyle = wb.GetCellStyleAt(index);
		}

		internal void Check(ErrorNo e)
		{
			if (e != ErrorNo.Normal)
			{
				throw new ReportException(e);
			}
		}

		internal void RaiseNewPage(SectionNewPageEventArgs e)
		{
			if (SectionNewPage != null)
			{
				SectionNewPage(this, e);
			}
		}

		internal void RaiseEndPage(SectionEndPageEventArgs e)
		{
			if (SectionEndPage != null)
			{
				SectionEndPage(this, e);
			}
		}

		private string TemporaryFileName(string extension)
		{
			string dir = string.IsNullOrEmpty(temporaryPath) ? Path.GetTempPath() : temporaryPath;
			return Path.Combine(dir, "jrr" + Guid.NewGuid().ToString("N") + "." + extension);
		}

		private void CloseCore()
		{
			if (xlsCore != null)
			{
				xlsCore.Dispose();
				xlsCore = null;
			}
		}
		#endregion
	}

	/// <summary>Cell attributes set through Attr, merged into the cell's attribute when its page is finished.</summary>
	internal class CellAttrOverride
	{
		internal string FontName;
		internal double FontPoint;
		internal FontStyle? FontStyle;
		internal int? FontColor;
		internal bool? WrapText;
		internal BorderStyle? BoxStyle;
		internal int BoxColor;

		internal bool HasFont
		{
			get { return FontName != null || FontPoint > 0 || FontStyle.HasValue || FontColor.HasValue; }
		}

		internal string Key
		{
			get
			{
				return FontName + "\t" + FontPoint + "\t" + FontStyle + "\t" + FontColor + "\t" + WrapText + "\t" + BoxStyle + "\t" + BoxColor;
			}
		}
	}

	/// <summary>Report.Start/File/End/PrintOut.</summary>
	public class ReportControl
	{
		private readonly CellReport owner;

		internal ReportControl(CellReport owner)
		{
			this.owner = owner;
		}

		public void Start(ReportMode mode)
		{
			owner.StartReport(mode);
		}

		/// <summary>Loads the template named by FileName.</summary>
		public void File()
		{
			owner.OpenTemplate();
		}

		public void End()
		{
			owner.EndReport();
		}

		/// <summary>Prints the report made by End to the default printer.</summary>
		public ErrorNo PrintOut()
		{
			return owner.PrintReport();
		}
	}

	/// <summary>Where a cell's reads and writes go: a page, the section's pages, a detail record, a band.</summary>
	public abstract class CellScope
	{
		internal CellScope()
		{
		}

		internal abstract CellReport Owner { get; }
		internal abstract int TemplateNo { get; }

		/// <summary>Template place of a cell named within this scope.</summary>
		internal virtual void Resolve(string name, out int x, out int y)
		{
			Owner.Resolve(TemplateNo, name, out x, out y);
		}

		/// <summary>Runs op (sheet, column, row) on the page cell for template place (x, y), now or later.</summary>
		internal abstract void Do(int x, int y, Action<int, int, int> op);
	}

	/// <summary>A block of the report's own on a template sheet, started and ended: the page block or a section.</summary>
	public abstract class TemplateScope : CellScope
	{
		private protected readonly CellReport owner;
		private protected bool active;
		private protected int templateNo;

		internal TemplateScope(CellReport owner)
		{
			this.owner = owner;
		}

		internal override CellReport Owner
		{
			get { return owner; }
		}

		internal override int TemplateNo
		{
			get { return templateNo; }
		}

		internal bool IsActive
		{
			get { return active; }
		}

		private protected void CheckActive()
		{
			if (!active)
			{
				throw new ReportException(ErrorNo.FunctionError);
			}
		}
	}

	/// <summary>A part of a section (its detail band, its header or footer rows): cells named on the section's template.</summary>
	public abstract class SectionScope : CellScope
	{
		private protected readonly SectionControl section;

		internal SectionScope(SectionControl section)
		{
			this.section = section;
		}

		internal override CellReport Owner
		{
			get { return section.Owner; }
		}

		internal override int TemplateNo
		{
			get { return section.TemplateNo; }
		}
	}

	/// <summary>Page.Start/Next/End (Begin is the older name of Start) and Page.Attr.</summary>
	public class PageControl : TemplateScope
	{
		private readonly PageAttr attr;
		private int pageSheet = -1;

		internal PageControl(CellReport owner) : base(owner)
		{
			attr = new PageAttr(this);
		}

		internal void Reset()
		{
			active = false;
			pageSheet = -1;
		}

		public PageAttr Attr
		{
			get { return attr; }
		}

		/// <summary>
		/// Starts a page block on the template sheet; pages is the template's page range ("1", "1-9999").
		/// Started again on the sheet of the open block, it goes on filling the page begun.
		/// </summary>
		public void Start(string sheetName, string pages)
		{
			int no = owner.TemplateSheet(sheetName);
			if (active && no == templateNo)
			{
				return;
			}
			if (active)
			{
				End();
			}
			templateNo = no;
			pageSheet = -1;
			active = true;
		}

		public void Begin(string sheetName, string pages)
		{
			Start(sheetName, pages);
		}

		/// <summary>Emits the current page; the next cell written starts a new page from the template.</summary>
		public void Next(bool output)
		{
			CheckActive();
			if (pageSheet < 0 && output)
			{
				CurrentPage();
			}
			if (pageSheet >= 0)
			{
				owner.FinishPage(pageSheet);
			}
			pageSheet = -1;
		}

		/// <summary>Ends the page block, emitting the page begun.</summary>
		public void End()
		{
			CheckActive();
			if (pageSheet >= 0)
			{
				owner.FinishPage(pageSheet);
			}
			pageSheet = -1;
			active = false;
		}

		internal CellControl Cell(string name, int dx, int dy)
		{
			return new CellControl(this, name, dx, dy);
		}

		internal int CurrentPage()
		{
			CheckActive();
			if (pageSheet < 0)
			{
				pageSheet = owner.NewPage(templateNo);
			}
			owner.Core.SheetNo = pageSheet;
			return pageSheet;
		}

		internal override void Do(int x, int y, Action<int, int, int> op)
		{
			op(CurrentPage(), x, y);
		}
	}

	/// <summary>Page.Attr: paper, margins and centring of the current page.</summary>
	public class PageAttr
	{
		private readonly PageControl page;

		internal PageAttr(PageControl page)
		{
			this.page = page;
		}

		/// <summary>Orientation, zoom (%) and paper.</summary>
		public void Size(PageOrientation orientation, int zoom, System.Drawing.Printing.PaperKind paperKind)
		{
			page.CurrentPage();
			page.Owner.Check(page.Owner.Core.SetPaper((int)paperKind, orientation == PageOrientation.Landscape, zoom));
		}

		/// <summary>Margins in millimetres: left, right, top, bottom, header, footer.</summary>
		public void Margin(double left, double right, double top, double bottom, double header, double footer)
		{
			page.CurrentPage();
			page.Owner.Check(page.Owner.Core.SetMargin(left / 25.4, right / 25.4, top / 25.4, bottom / 25.4, header / 25.4, footer / 25.4));
		}

		public PageCenter Center
		{
			set
			{
				page.CurrentPage();
				page.Owner.Check(page.Owner.Core.SetCenter((value & PageCenter.Horizontal) != 0, (value & PageCenter.Vertical) != 0));
			}
		}
	}

	/// <summary>One cell (or the cell dx, dy from it) of a page, a band or a detail record.</summary>
	public class CellControl
	{
		private readonly CellScope scope;
		private readonly int x;
		private readonly int y;
		private readonly CellAttr attr;

		internal CellControl(CellScope scope, string name, int dx, int dy)
		{
			this.scope = scope;
			int cx, cy;
			scope.Resolve(name, out cx, out cy);
			x = cx + dx;
			y = cy + dy;
			if (x < 0 || y < 0 || x > 255 || y > 65535)
			{
				throw new ReportException(ErrorNo.Locate);
			}
			attr = new CellAttr(this);
		}

		internal CellReport Owner
		{
			get { return scope.Owner; }
		}

		internal void Do(Action<int, int, int> op)
		{
			scope.Do(x, y, op);
		}

		/// <summary>The value: text, a number or a date.</summary>
		public object Value
		{
			set
			{
				CellReport owner = Owner;
				Do((s, px, py) =>
				{
					owner.Core.SheetNo = s;
					owner.Core.Pos(px, py).Value = value;
				});
			}
		}

		/// <summary>Sets the value and the cell attribute number.</summary>
		public void Value2(object value, int attrNo)
		{
			CellReport owner = Owner;
			Do((s, px, py) =>
			{
				owner.Core.SheetNo = s;
				XlsCell c = owner.Core.Pos(px, py);
				c.AttrNo = attrNo;
				c.Value = value;
			});
		}

		/// <summary>The template cell's attribute number.</summary>
		public int AttrNo
		{
			get { return Owner.TemplateAttrNo(scope.TemplateNo, x, y); }
		}

		/// <summary>Height of the cell's row in points; 0 hides the row.</summary>
		public double RowHeight
		{
			set
			{
				CellReport owner = Owner;
				Do((s, px, py) =>
				{
					owner.Core.SheetNo = s;
					owner.Check(owner.Core.SetRowHeight(py, value));
				});
			}
		}

		/// <summary>Width of the cell's column in characters.</summary>
		public double ColWidth
		{
			set
			{
				CellReport owner = Owner;
				Do((s, px, py) =>
				{
					owner.Core.SheetNo = s;
					owner.Check(owner.Core.SetColWidth(px, (int)Math.Round(value * 256)));
				});
			}
		}

		public CellAttr Attr
		{
			get { return attr; }
		}
	}

	/// <summary>Font, wrapping and borders of a cell.</summary>
	public class CellAttr
	{
		private readonly CellControl cell;

		internal CellAttr(CellControl cell)
		{
			this.cell = cell;
		}

		private void Set(Action<CellAttrOverride> change)
		{
			CellReport owner = cell.Owner;
			cell.Do((s, px, py) => change(owner.AttrOf(s, px, py)));
		}

		public string FontName
		{
			set { Set(a => a.FontName = value); }
		}

		public double FontPoint
		{
			set { Set(a => a.FontPoint = value); }
		}

		public FontStyle FontStyle
		{
			set { Set(a => a.FontStyle = value); }
		}

		public xlColor FontColor2
		{
			set { Set(a => a.FontColor = (int)value); }
		}

		public bool WrapText
		{
			set { Set(a => a.WrapText = value); }
		}

		/// <summary>Draws lines round the cell.</summary>
		public void Box(BoxType type, BorderStyle style, xlColor color)
		{
			Set(a =>
			{
				a.BoxStyle = style;
				a.BoxColor = (int)color;
			});
		}
	}

	/// <summary>
	/// Section: a band report on a template sheet. Header rows and footer rows stand on every page, the
	/// detail rows repeat once per record (MaxDetailCount records a page; ReportToFill fills each page
	/// with empty detail rows up to it). Cells named on the report while a section is open stand on
	/// every page.
	/// </summary>
	public class SectionControl : TemplateScope
	{
		private int headerStart = -1, headerEnd = -1;
		private int footerStart = -1, footerEnd = -1;
		private int detailStart = -1, detailEnd = -1;
		private int maxDetailCount;
		private bool reportToFill;
		private SectionDetail detail;
		private readonly List<KeyValuePair<int[], Action<int, int, int>>> commonOps = new List<KeyValuePair<int[], Action<int, int, int>>>();
		private readonly List<List<KeyValuePair<int[], Action<int, int, int>>>> records = new List<List<KeyValuePair<int[], Action<int, int, int>>>>();
		private int pageNo;
		private int pagesMade;
		// the page being built
		private int pageSheet = -1;
		private int insertedRows;

		internal SectionControl(CellReport owner) : base(owner)
		{
		}

		internal void Reset()
		{
			active = false;
			commonOps.Clear();
			records.Clear();
			detail = null;
		}

		/// <summary>Starts a section on the template sheet.</summary>
		public void Start(string sheetName, bool newPage)
		{
			if (owner.Page.IsActive)
			{
				owner.Page.End();
			}
			templateNo = owner.TemplateSheet(sheetName);
			Reset();
			headerStart = headerEnd = footerStart = footerEnd = detailStart = detailEnd = -1;
			maxDetailCount = 0;
			reportToFill = false;
			pageNo = 0;
			pagesMade = 0;
			active = true;
		}

		/// <summary>Header rows, "1:5".</summary>
		public void Header(string rows)
		{
			CheckActive();
			ParseRows(rows, out headerStart, out headerEnd);
		}

		/// <summary>Footer rows, "7:7".</summary>
		public void Footer(string rows)
		{
			CheckActive();
			ParseRows(rows, out footerStart, out footerEnd);
		}

		public bool ReportToFill
		{
			get { return reportToFill; }
			set { reportToFill = value; }
		}

		/// <summary>Records a page; 0 = no limit.</summary>
		public int MaxDetailCount
		{
			get { return maxDetailCount; }
			set { maxDetailCount = value; }
		}

		/// <summary>The detail band, a range such as "A6:M6" (its rows repeat once per record).</summary>
		public SectionDetail Detail(string range)
		{
			CheckActive();
			Match m = Regex.Match(range ?? "", @"^\$?[A-Za-z]{1,3}\$?(\d+)(?::\$?[A-Za-z]{1,3}\$?(\d+))?$");
			if (!m.Success)
			{
				throw new ReportException(ErrorNo.Param);
			}
			detailStart = int.Parse(m.Groups[1].Value) - 1;
			detailEnd = m.Groups[2].Success ? int.Parse(m.Groups[2].Value) - 1 : detailStart;
			if (detailStart < 0 || detailEnd < detailStart)
			{
				throw new ReportException(ErrorNo.Param);
			}
			detail = new SectionDetail(this);
			return detail;
		}

		/// <summary>Ends the section: the records not yet on a page make the last page.</summary>
		public void End()
		{
			CheckActive();
			if (detail != null && detail.Open)
			{
				detail.Next();
			}
			if (records.Count > 0 || pagesMade == 0)
			{
				BuildPage();
			}
			Reset();
		}

		internal CellControl CommonCell(string name, int dx, int dy)
		{
			return new CellControl(this, name, dx, dy);
		}

		internal override void Do(int x, int y, Action<int, int, int> op)
		{
			commonOps.Add(new KeyValuePair<int[], Action<int, int, int>>(new[] { x, y }, op));
		}

		internal void AddRecord(List<KeyValuePair<int[], Action<int, int, int>>> ops)
		{
			records.Add(ops);
			if (maxDetailCount > 0 && records.Count >= maxDetailCount)
			{
				BuildPage();
			}
		}

		internal int DetailStart
		{
			get { return detailStart; }
		}

		internal int DetailEnd
		{
			get { return detailEnd; }
		}

		/// <summary>Page row of a template row on the page being built.</summary>
		internal int PageRow(int row)
		{
			return (detailStart >= 0 && row > detailEnd) ? row + insertedRows : row;
		}

		internal int PageSheet
		{
			get { return pageSheet; }
		}

		private void BuildPage()
		{
			XlsCore core = owner.Core;
			pageSheet = owner.NewPage(templateNo);
			pagesMade++;
			pageNo++;
			int count = records.Count;
			insertedRows = 0;
			if (detailStart >= 0)
			{
				int rows = Math.Max(count, 1);
				if (reportToFill && maxDetailCount > rows)
				{
					rows = maxDetailCount;
				}
				int height = detailEnd - detailStart + 1;
				insertedRows = (rows - 1) * height;
				if (insertedRows > 0)
				{
					owner.Check(core.RowInsert(detailEnd + 1, insertedRows));
					for (int i = 1; i < rows; i++)
					{
						for (int j = 0; j < height; j++)
						{
							owner.Check(core.RowCopy(detailStart + j, detailStart + i * height + j));
						}
					}
				}
			}
			owner.RaiseNewPage(new SectionNewPageEventArgs(new SectionBand(this)));
			foreach (KeyValuePair<int[], Action<int, int, int>> op in commonOps)
			{
				op.Value(pageSheet, op.Key[0], PageRow(op.Key[1]));
			}
			int bandHeight = detailEnd - detailStart + 1;
			for (int i = 0; i < count; i++)
			{
				foreach (KeyValuePair<int[], Action<int, int, int>> op in records[i])
				{
					op.Value(pageSheet, op.Key[0], detailStart + i * bandHeight + op.Key[1]);
				}
			}
			owner.RaiseEndPage(new SectionEndPageEventArgs(new SectionBand(this), pageNo));
			owner.FinishPage(pageSheet);
			records.Clear();
			pageSheet = -1;
		}

		private static void ParseRows(string rows, out int start, out int end)
		{
			Match m = Regex.Match(rows ?? "", @"^\$?(\d+)(?::\$?(\d+))?$");
			if (!m.Success)
			{
				throw new ReportException(ErrorNo.Param);
			}
			start = int.Parse(m.Groups[1].Value) - 1;
			end = m.Groups[2].Success ? int.Parse(m.Groups[2].Value) - 1 : start;
			if (start < 0 || end < start)
			{
				throw new ReportException(ErrorNo.Param);
			}
		}
	}

	/// <summary>The detail band of a section: Start a record, fill its cells, Next.</summary>
	public class SectionDetail : SectionScope
	{
		private List<KeyValuePair<int[], Action<int, int, int>>> record;

		internal SectionDetail(SectionControl section) : base(section)
		{
		}

		internal bool Open
		{
			get { return record != null; }
		}

		public void Start()
		{
			record = new List<KeyValuePair<int[], Action<int, int, int>>>();
		}

		/// <summary>A cell of the detail band (a "**Name" in the band, or an A1 address in its first row).</summary>
		public CellControl Cell(string name)
		{
			return Cell(name, 0, 0);
		}

		public CellControl Cell(string name, int dx, int dy)
		{
			if (record == null)
			{
				throw new ReportException(ErrorNo.FunctionError);
			}
			return new CellControl(this, name, dx, dy);
		}

		/// <summary>Row is relative to the band's first row.</summary>
		internal override void Resolve(string name, out int x, out int y)
		{
			if (name != null && name.StartsWith("**", StringComparison.Ordinal))
			{
				foreach (int[] p in Owner.ResolveAll(TemplateNo, name))
				{
					if (p[1] >= section.DetailStart && p[1] <= section.DetailEnd)
					{
						x = p[0];
						y = p[1] - section.DetailStart;
						return;
					}
				}
				throw new ReportException(ErrorNo.NotVariable);
			}
			Owner.Resolve(TemplateNo, name, out x, out y);
			y -= section.DetailStart;
		}

		internal override void Do(int x, int y, Action<int, int, int> op)
		{
			record.Add(new KeyValuePair<int[], Action<int, int, int>>(new[] { x, y }, op));
		}

		/// <summary>Ends the record.</summary>
		public void Next()
		{
			if (record == null)
			{
				throw new ReportException(ErrorNo.FunctionError);
			}
			List<KeyValuePair<int[], Action<int, int, int>>> r = record;
			record = null;
			section.AddRecord(r);
		}
	}

	/// <summary>The header or footer rows of the section page being built (in the page events).</summary>
	public class SectionBand : SectionScope
	{
		internal SectionBand(SectionControl section) : base(section)
		{
		}

		public CellControl Cell(string name)
		{
			return new CellControl(this, name, 0, 0);
		}

		public CellControl Cell(string name, int dx, int dy)
		{
			return new CellControl(this, name, dx, dy);
		}

		internal override void Do(int x, int y, Action<int, int, int> op)
		{
			op(section.PageSheet, x, section.PageRow(y));
		}
	}

	public class SectionNewPageEventArgs : EventArgs
	{
		private readonly SectionBand header;

		internal SectionNewPageEventArgs(SectionBand header)
		{
			this.header = header;
		}

		public SectionBand Header
		{
			get { return header; }
		}
	}

	public class SectionEndPageEventArgs : EventArgs
	{
		private readonly SectionBand footer;
		private readonly int pageNo;

		internal SectionEndPageEventArgs(SectionBand footer, int pageNo)
		{
			this.footer = footer;
			this.pageNo = pageNo;
		}

		public SectionBand Footer
		{
			get { return footer; }
		}

		public int PageNo
		{
			get { return pageNo; }
		}
	}
}
