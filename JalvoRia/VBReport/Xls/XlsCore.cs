/*
 * XlsCore: the .xls (BIFF8) engine of the report library, on NPOI's HSSF.
 * Build it with the Document's core check word (new XlsCore(word)); a core made with another word
 * does nothing (every member returns at once with ErrorNo.NotOpen, false, null or 0).
 * Coordinates are zero-based: x = column, y = row. "attr"/"xf" numbers are cell style (XF) indexes.
 *
 * Members for the report API (CellReport):
 *   Book:    OpenBook(file, password) -> ErrorNo, ReadBook(file), SaveBook(file), CloseBook(save),
 *            Workbook (the NPOI HSSFWorkbook), ErrorNo (last result), TemporaryPath, Dispose().
 *   Sheets:  SheetCount, SheetNo (get/set current), SheetName (get/set current), SheetName2(no),
 *            SheetNo2(name) (-1 when missing), Sheet (current NPOI ISheet), SheetCopy(no, newName) -> new no,
 *            SheetDelete(no), IsVisibleSheet, IsDspZeros.
 *   Cells:   Pos(x, y) -> XlsCell (Value get/set: string, double/int, DateTime, bool, null = blank;
 *            AttrNo get/set; Formula; Cell = NPOI ICell), VarNamePos(name, ref x, ref y[, ref index]) -> bool
 *            (a "**Name" cell of the current sheet, case-insensitive, name with or without "**"; index -1
 *            for the first, then as returned for the next; the names are found once per sheet, stay known
 *            after their cells are filled and move with RowInsert/RowDelete; ClearVarNames() forgets them),
 *            CellPos(name, ref x, ref y) (a "**Name" or an A1 address), IsKeyword(text).
 *   Rows:    RowCopy(srcRow, dstRow) (overwrites dstRow with srcRow's cells, styles, height, merges),
 *            RowInsert(row, count), RowDelete(row, count), SetRowHeight(row, points) (0 hides),
 *            GetRowHeight(row) (points), SetColWidth(col, width in 1/256 characters), GetColWidth(col).
 *            Styles: use NPOI's NPOI.SS.Util.CellUtil.SetCellStyleProperty(Pos(x,y).Cell, ...) on Workbook.
 *   Page:    SetPaper(paperKind, landscape, scale), SetMargin(left, right, top, bottom, header, footer) (inches),
 *            SetCenter(horizontal, vertical); readers GetPageMode2, GetPaperSize, GetMargin, GetSheetMode.
 *   Report stream (for Document.Save/ReadData): BackupBookData(streamFile, ref offset, ref size) appends
 *            the whole book; BackupSheetData(streamFile, bookOffset, bookSize, sheetName, ref offset, ref size)
 *            appends a page record. Set Document.ReportDocumentName = streamFile, bookDataOffset/Size,
 *            one ReportInfo per page (offset/size/sheetName; the first one's fileName is the work file
 *            Document.Save(string) rebuilds the book into), Document.ExcelFileType = ExcelFileType.Xls,
 *            and Document.DeleteFileName = XlsCore.ReportFileNameOf(streamFile) (where SaveReportFile writes).
 *            Document.SetViewData(core) reads the current sheet into a ViewData (SetViewData(core, true): all).
 *   For Document (reading a sheet into ViewData): GetPalette, GetFont, GetHeaderFooter, GetAttrCount,
 *            GetAttr, GetFormat, GetShapeCount, GetShapeInfo, GetImageData, GetColWidth, GetRowHeight,
 *            GetBreakCount, GetVBreak, GetHBreak, GetPrintArea, GetMergeCellCount, GetMergeCellScope,
 *            RangeNames, NameRangePos, GetReadBin, FormatCellData, GetColXfNo, GetDataValidationCount,
 *            GetConditionalFormattingCount, GetConditionalFormatting, GetHyperlinkCount, GetHyperlink,
 *            OpenStream, CloseStream, RestoreBookData, RestoreSheetData, SaveRestoreData, SaveReportFile.
 * Units in ViewData: column widths 1/256 character, row heights 1/100 point (Document scales), margins
 * 0.1 mm (header/footer mm), fonts: colour = palette index (64 = automatic/black), style bit0 bold, bit1
 * italic, bit2 strike; orientation 1 portrait, 2 landscape.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Text;
using JalvoRia.Xls;
using NPOI.HSSF.Record.Crypto;
using NPOI.HSSF.UserModel;
using NPOI.HSSF.Util;
using NPOI.SS.UserModel;
using NPOI.SS.Util;

namespace JalvoRia.VBReport.Xls
{
	public partial class XlsCore : ReportCore, IDisposable
	{
		private HSSFWorkbook workbook;
		private string bookFileName;
		private int sheetNo;
		private readonly Dictionary<NPOI.SS.UserModel.ISheet, XlsVarName> varNameCache = new Dictionary<NPOI.SS.UserModel.ISheet, XlsVarName>();

		// read cursor of GetReadBin
		private List<ICell> readCells;
		private List<int> readXf;

		// report stream
		private string streamFileName;
		private readonly List<KeyValuePair<int, string>> restoredSheets = new List<KeyValuePair<int, string>>();

		public XlsCore(int checkWord) : base(checkWord, ErrorNo.Normal)
		{
		}

		private bool IsOpen()
		{
			if (!IsValid() || workbook == null)
			{
				errorNo = ErrorNo.NotOpen;
				return false;
			}
			return true;
		}

		#region dispose
		public void Dispose()
		{
			if (!disposed)
			{
				if (workbook != null)
				{
					workbook.Close();
					workbook = null;
				}
				varNameCache.Clear();
				disposed = true;
			}
			GC.SuppressFinalize(this);
		}
		#endregion

		#region properties
		public HSSFWorkbook Workbook
		{
			get { return IsValid() ? workbook : null; }
		}

		public ISheet Sheet
		{
			get { return IsOpen() ? workbook.GetSheetAt(sheetNo) : null; }
		}


		public int SheetCount
		{
			get { return IsOpen() ? workbook.NumberOfSheets : 0; }
		}

		public int SheetNo
		{
			get { return sheetNo; }
			set
			{
				if (!IsOpen())
				{
					return;
				}
				if (value < 0 || value >= workbook.NumberOfSheets)
				{
					errorNo = ErrorNo.SheetNo;
					return;
				}
				sheetNo = value;
				readCells = null;
			}
		}

		public string SheetName
		{
			get { return IsOpen() ? workbook.GetSheetName(sheetNo) : ""; }
			set
			{
				if (IsOpen())
				{
					workbook.SetSheetName(sheetNo, value);
				}
			}
		}

		public bool IsVisibleSheet
		{
			get { return IsOpen() && !workbook.IsSheetHidden(sheetNo) && !workbook.IsSheetVeryHidden(sheetNo); }
		}

		public bool IsDspZeros
		{
			get { return IsOpen() && workbook.GetSheetAt(sheetNo).DisplayZeros; }
		}
		#endregion

		#region book
		/// <summary>Opens an .xls workbook (a password opens an encrypted one).</summary>
		public ErrorNo OpenBook(string fileName, string password)
		{
			if (!IsValid())
			{
				return errorNo = ErrorNo.NotOpen;
			}
			if (workbook != null)
			{
				return errorNo = ErrorNo.DupOpen;
			}
			if (string.IsNullOrEmpty(fileName) || !File.Exists(fileName))
			{
				return errorNo = ErrorNo.NotOpen;
			}
			try
			{
				Biff8EncryptionKey.CurrentUserPassword = string.IsNullOrEmpty(password) ? null : password;
				using (FileStream fs = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
				{
					workbook = new HSSFWorkbook(fs);
				}
			}
			catch (NPOI.HSSF.OldExcelFormatException)
			{
				return errorNo = ErrorNo.Version;
			}
			catch (NPOI.POIFS.FileSystem.OfficeXmlFileException)
			{
				return errorNo = ErrorNo.FileType;
			}
			catch (NPOI.POIFS.FileSystem.NotOLE2FileException)
			{
				return errorNo = ErrorNo.NotExcel;
			}
			catch (IOException)
			{
				return errorNo = ErrorNo.Io;
			}
			catch (Exception)
			{
				return errorNo = ErrorNo.NotExcel;
			}
			finally
			{
				Biff8EncryptionKey.CurrentUserPassword = null;
			}
			bookFileName = fileName;
			sheetNo = workbook.ActiveSheetIndex;
			if (sheetNo < 0 || sheetNo >= workbook.NumberOfSheets)
			{
				sheetNo = 0;
			}
			varNameCache.Clear();
			readCells = null;
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Opens a saved report page for reading.</summary>
		public ErrorNo ReadBook(string fileName)
		{
			return OpenBook(fileName, "");
		}

		/// <summary>Writes the workbook as .xls.</summary>
		public ErrorNo SaveBook(string fileName)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			try
			{
				using (FileStream fs = new FileStream(fileName, FileMode.Create, FileAccess.Write))
				{
					workbook.Write(fs);
				}
			}
			catch (Exception)
			{
				return errorNo = ErrorNo.Write;
			}
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Closes the book, first writing it back to its file when save is true.</summary>
		public ErrorNo CloseBook(bool save)
		{
			if (!IsValid() || workbook == null)
			{
				return errorNo = ErrorNo.NotOpen;
			}
			ErrorNo result = ErrorNo.Normal;
			if (save && !string.IsNullOrEmpty(bookFileName))
			{
				result = SaveBook(bookFileName);
			}
			workbook.Close();
			workbook = null;
			bookFileName = null;
			varNameCache.Clear();
			readCells = null;
			return errorNo = result;
		}
		#endregion

		#region sheets
		public string SheetName2(int no)
		{
			return IsOpen() ? SheetRead.SheetName(workbook, no) : "";
		}

		/// <summary>Number of the sheet named (case-insensitive), or -1.</summary>
		public int SheetNo2(string name)
		{
			return IsOpen() ? SheetRead.SheetNo(workbook, name) : -1;
		}

		/// <summary>Copies a sheet to the end of the book under a new name; returns its number or -1.</summary>
		public int SheetCopy(int no, string newName)
		{
			if (!IsOpen() || no < 0 || no >= workbook.NumberOfSheets)
			{
				errorNo = ErrorNo.SheetNo;
				return -1;
			}
			try
			{
				workbook.CloneSheet(no);
				int newNo = workbook.NumberOfSheets - 1;
				if (!string.IsNullOrEmpty(newName))
				{
					workbook.SetSheetName(newNo, newName);
				}
				errorNo = ErrorNo.Normal;
				return newNo;
			}
			catch (Exception)
			{
				errorNo = ErrorNo.Copy;
				return -1;
			}
		}

		public ErrorNo SheetDelete(int no)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			if (no < 0 || no >= workbook.NumberOfSheets || workbook.NumberOfSheets == 1)
			{
				return errorNo = ErrorNo.SheetNo;
			}
			varNameCache.Remove(workbook.GetSheetAt(no));
			workbook.RemoveSheetAt(no);
			if (sheetNo >= workbook.NumberOfSheets)
			{
				sheetNo = workbook.NumberOfSheets - 1;
			}
			readCells = null;
			return errorNo = ErrorNo.Normal;
		}
		#endregion
	}
}
