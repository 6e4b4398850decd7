using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Text.RegularExpressions;
using NPOI.SS.UserModel;
using NPOI.SS.Util;

namespace JalvoRia.VBReport
{
	/// <summary>
	/// Reading of an NPOI book (HSSF .xls or XSSF .xlsx, through NPOI.SS.UserModel) into the report
	/// model: the part the .xls and .xlsx cores read alike.
	/// </summary>
	internal static class SheetRead
	{
		#region sheets
		/// <summary>Name of sheet no, or "".</summary>
		public static string SheetName(IWorkbook book, int no)
		{
			if (no < 0 || no >= book.NumberOfSheets)
			{
				return "";
			}
			return book.GetSheetName(no);
		}

		/// <summary>Number of the sheet named (case-insensitive), or -1.</summary>
		public static int SheetNo(IWorkbook book, string name)
		{
			if (name == null)
			{
				return -1;
			}
			for (int i = 0; i < book.NumberOfSheets; i++)
			{
				if (string.Compare(book.GetSheetName(i), name, StringComparison.OrdinalIgnoreCase) == 0)
				{
					return i;
				}
			}
			return -1;
		}
		#endregion

		#region fonts, attributes, formats
		/// <summary>
		/// Font f with its colour as a palette index (64 automatic): name, size in points, style and
		/// underline as FontStyle gives them.
		/// </summary>
		public static void IndexedFont(IFont f, ref string fontName, ref double fontPoint, ref int color, ref int style, ref int underLine)
		{
			fontName = f.FontName;
			fontPoint = f.FontHeight / 20.0;
			color = (f.Color == 0x7FFF || f.Color >= 64) ? 64 : f.Color;
			FontStyle(f, ref style, ref underLine);
		}

		/// <summary>Style (bit0 bold, bit1 italic, bit2 strike) and underline (0 none, 1 single, 2 double, 3/4 accounting) of font f.</summary>
		public static void FontStyle(IFont f, ref int style, ref int underLine)
		{
			style = (f.IsBold ? 1 : 0) | (f.IsItalic ? 2 : 0) | (f.IsStrikeout ? 4 : 0);
			switch (f.Underline)
			{
				case FontUnderlineType.Single: underLine = 1; break;
				case FontUnderlineType.Double: underLine = 2; break;
				case FontUnderlineType.SingleAccounting: underLine = 3; break;
				case FontUnderlineType.DoubleAccounting: underLine = 4; break;
				default: underLine = 0; break;
			}
		}

		/// <summary>Header and footer of a sheet as "&amp;L..&amp;C..&amp;R.." texts.</summary>
		public static void HeaderFooter(ISheet sheet, ref string header, ref string footer)
		{
			header = HeaderFooterText(sheet.Header.Left, sheet.Header.Center, sheet.Header.Right);
			footer = HeaderFooterText(sheet.Footer.Left, sheet.Footer.Center, sheet.Footer.Right);
		}

		private static string HeaderFooterText(string left, string center, string right)
		{
			string s = "";
			if (!string.IsNullOrEmpty(left)) s += "&L" + left;
			if (!string.IsNullOrEmpty(center)) s += "&C" + center;
			if (!string.IsNullOrEmpty(right)) s += "&R" + right;
			return s;
		}

		/// <summary>The fields of an attribute (XF) that do not hang on the colours or the rotation.</summary>
		public static void Attr(ICellStyle s, CellAttrInfo ci)
		{
			ci.ifnt = s.FontIndex;
			ci.ifmt = s.DataFormat;
			ci.fLocked = s.IsLocked ? 1 : 0;
			ci.fHidden = s.IsHidden ? 1 : 0;
			ci.alc = (int)s.Alignment;
			ci.fWrap = s.WrapText ? 1 : 0;
			ci.alcV = (int)s.VerticalAlignment;
			ci.cIndent = s.Indention;
			ci.fShrinkToFit = s.ShrinkToFit ? 1 : 0;
			ci.dgLeft = (int)s.BorderLeft;
			ci.dgRight = (int)s.BorderRight;
			ci.dgTop = (int)s.BorderTop;
			ci.dgBottom = (int)s.BorderBottom;
			ci.dgDiag = (int)s.BorderDiagonalLineStyle;
			ci.grbitDiag = (int)s.BorderDiagonal;
			ci.fls = (int)s.FillPattern;
		}

		/// <summary>Number format text of format index ifmt ("" when there is none).</summary>
		public static string GetFormat(IWorkbook book, int ifmt)
		{
			if (ifmt < 0 || ifmt > short.MaxValue)
			{
				return "";
			}
			string s = book.CreateDataFormat().GetFormat((short)ifmt);
			return s ?? "";
		}

		/// <summary>Attribute (XF) number set for a whole column, or -1 (also for the book's default attribute).</summary>
		public static int ColXfNo(ISheet sheet, int col, int defaultXf)
		{
			ICellStyle cs = sheet.GetColumnStyle(col);
			if (cs == null || cs.Index == defaultXf)
			{
				return -1;
			}
			return cs.Index;
		}
		#endregion

		#region cell reading
		/// <summary>True when the text is a variable name ("**Name").</summary>
		public static bool IsKeyword(string text)
		{
			return text != null && text.StartsWith("**", StringComparison.Ordinal) && text.Length > 2;
		}

		/// <summary>The text cells of a sheet, row by row, that hold a variable name ("**Name", blanks around it trimmed).</summary>
		public static IEnumerable<ICell> VarNameCells(ISheet sheet)
		{
			foreach (ICell c in Cells(sheet))
			{
				if (c.CellType == CellType.String && IsKeyword(c.StringCellValue.Trim()))
				{
					yield return c;
				}
			}
		}

		/// <summary>The cells of a sheet, row by row.</summary>
		public static List<ICell> Cells(ISheet sheet)
		{
			List<ICell> cells = new List<ICell>();
			for (int r = sheet.FirstRowNum; r <= sheet.LastRowNum; r++)
			{
				IRow row = sheet.GetRow(r);
				if (row == null)
				{
					continue;
				}
				foreach (ICell c in row)
				{
					cells.Add(c);
				}
			}
			return cells;
		}

		/// <summary>
		/// One cell: type 0 blank, 1 text (logical and error values as text), 2 number; formula the
		/// formula text of a formula cell. Returns the type of the value read (a formula's cached one).
		/// </summary>
		public static CellType ReadCell(ICell cell, ref int x, ref int y, ref int xfno, ref string s, ref int type, ref double dbl,
			ref int num, ref string formula)
		{
			x = cell.ColumnIndex;
			y = cell.RowIndex;
			xfno = cell.CellStyle.Index;
			s = "";
			dbl = 0;
			num = 0;
			formula = "";
			CellType t = cell.CellType;
			if (t == CellType.Formula)
			{
				formula = cell.CellFormula;
				t = cell.CachedFormulaResultType;
			}
			switch (t)
			{
				case CellType.Numeric:
					type = 2;
					dbl = cell.NumericCellValue;
					break;
				case CellType.String:
					type = 1;
					s = cell.StringCellValue ?? "";
					break;
				case CellType.Boolean:
					type = 1;
					s = cell.BooleanCellValue ? "TRUE" : "FALSE";
					break;
				case CellType.Error:
					type = 1;
					s = NPOI.SS.Formula.Eval.ErrorEval.GetText(cell.ErrorCellValue);
					break;
				default:
					type = 0;
					break;
			}
			return t;
		}

		/// <summary>
		/// The text of a value as its number format shows it. type 1 is text (a text section of the
		/// format is applied), others are numbers. changeColor gets the palette index of a [Colour]
		/// of the section used, isDateTime whether the format is a date or time.
		/// </summary>
		public static string FormatCellData(int type, string s, double dbl, string fmt, int ifmt, bool doubleMode,
			ref int changeColor, ref bool isDateTime)
		{
			if (fmt == null)
			{
				fmt = "";
			}
			string[] sections = SplitSections(fmt);
			if (type == 1)
			{
				if (sections.Length >= 4)
				{
					changeColor = SectionColor(sections[3]);
					string sec = Regex.Replace(sections[3], @"\[[^\]]*\]", "");
					return sec.Replace("@", s ?? "").Replace("\"", "");
				}
				return s ?? "";
			}
			string section = sections.Length == 0 ? "" :
				(dbl > 0 || sections.Length == 1) ? sections[0] :
				(dbl < 0) ? sections[1] :
				(sections.Length >= 3 ? sections[2] : sections[0]);
			changeColor = SectionColor(section);
			isDateTime = fmt.Length > 0 && DateUtil.IsADateFormat(ifmt, fmt);
			try
			{
				DataFormatter formatter = new DataFormatter(CultureInfo.CurrentCulture);
				string f = fmt.Length == 0 ? "General" : fmt;
				if (f == "General" && doubleMode)
				{
					return dbl.ToString("R", CultureInfo.CurrentCulture);
				}
				return formatter.FormatRawCellContents(dbl, ifmt, f);
			}
			catch (Exception)
			{
				return dbl.ToString(CultureInfo.CurrentCulture);
			}
		}

		private static string[] SplitSections(string fmt)
		{
			List<string> list = new List<string>();
			int start = 0;
			bool quote = false;
			for (int i = 0; i < fmt.Length; i++)
			{
				char c = fmt[i];
				if (c == '"') quote = !quote;
				else if (c == '\\') i++;
				else if (c == ';' && !quote)
				{
					list.Add(fmt.Substring(start, i - start));
					start = i + 1;
				}
			}
			if (fmt.Length > 0)
			{
				list.Add(fmt.Substring(start));
			}
			return list.ToArray();
		}

		/// <summary>Palette index of a [Colour] or [ColorN] in a format section, or -1.</summary>
		private static int SectionColor(string section)
		{
			Match m = Regex.Match(section, @"\[(Black|White|Red|Green|Blue|Yellow|Magenta|Cyan|Color\s*(\d+))\]", RegexOptions.IgnoreCase);
			if (!m.Success)
			{
				return -1;
			}
			if (m.Groups[2].Success)
			{
				return int.Parse(m.Groups[2].Value, CultureInfo.InvariantCulture) + 7;
			}
			switch (m.Groups[1].Value.ToLowerInvariant())
			{
				case "black": return 8;
				case "white": return 9;
				case "red": return 10;
				case "green": return 11;
				case "blue": return 12;
				case "yellow": return 13;
				case "magenta": return 14;
				default: return 15;
			}
		}
		#endregion

		#region names, print area, breaks
		/// <summary>The names Excel defines itself.</summary>
		public static readonly HashSet<string> BuiltInNames = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
		{
			"Consolidate_Area", "Auto_Open", "Auto_Close", "Extract", "Database", "Criteria", "Print_Area",
			"Print_Titles", "Recorder", "Data_Form", "Auto_Activate", "Auto_Deactivate", "Sheet_Title", "_FilterDatabase",
		};

		/// <summary>Names of the book for sheet sheetNo that skip does not leave out, or null.</summary>
		public static string[] RangeNames(IWorkbook book, int sheetNo, Func<IName, bool> skip)
		{
			List<string> names = new List<string>();
			for (int i = 0; i < book.NumberOfNames; i++)
			{
				IName n = book.GetNameAt(i);
				if (skip(n))
				{
					continue;
				}
				if (n.SheetIndex >= 0 && n.SheetIndex != sheetNo)
				{
					continue;
				}
				names.Add(n.NameName);
			}
			return names.Count == 0 ? null : names.ToArray();
		}

		/// <summary>The ranges a name refers to (X, Y first column and row; Width, Height last ones), or null.</summary>
		public static Rectangle[] NameRangePos(IWorkbook book, int sheetNo, string name)
		{
			for (int i = 0; i < book.NumberOfNames; i++)
			{
				IName n = book.GetNameAt(i);
				if (string.Compare(n.NameName, name, StringComparison.OrdinalIgnoreCase) != 0)
				{
					continue;
				}
				if (n.SheetIndex >= 0 && n.SheetIndex != sheetNo)
				{
					continue;
				}
				return RangesOf(n.RefersToFormula);
			}
			return null;
		}

		/// <summary>The ranges of a reference text ("Sheet!A1:B2,C3"), or null.</summary>
		public static Rectangle[] RangesOf(string refersTo)
		{
			if (string.IsNullOrEmpty(refersTo))
			{
				return null;
			}
			List<Rectangle> list = new List<Rectangle>();
			foreach (string part in refersTo.Split(','))
			{
				try
				{
					string p = part.Trim();
					int bang = p.LastIndexOf('!');
					if (bang >= 0)
					{
						p = p.Substring(bang + 1);
					}
					CellRangeAddress r = CellRangeAddress.ValueOf(p);
					list.Add(new Rectangle(r.FirstColumn, r.FirstRow, r.LastColumn, r.LastRow));
				}
				catch (Exception)
				{
				}
			}
			return list.Count == 0 ? null : list.ToArray();
		}

		/// <summary>Breaks b into to, at most count of them.</summary>
		public static void CopyBreaks(int[] b, int[] to, int count)
		{
			for (int i = 0; i < count && i < b.Length && i < to.Length; i++)
			{
				to[i] = b[i];
			}
		}
		#endregion

		#region page
		/// <summary>Paper kind, zoom percent, orientation (1 portrait, 2 landscape) and print resolution.</summary>
		public static void PageMode(ISheet sheet, ref int paperKind, ref int scale, ref int orientation, ref int resolution)
		{
			IPrintSetup ps = sheet.PrintSetup;
			paperKind = ps.PaperSize;
			scale = ps.Scale <= 0 ? 100 : ps.Scale;
			orientation = ps.Landscape ? 2 : 1;
			resolution = ps.HResolution;
		}

		/// <summary>Paper size of the sheet in 0.1 mm (0 when it is the standard size of its kind) and its name.</summary>
		public static void PaperSize(ISheet sheet, ref int height, ref int width, ref string name)
		{
			int kind = sheet.PrintSetup.PaperSize;
			height = 0;
			width = 0;
			name = Enum.IsDefined(typeof(System.Drawing.Printing.PaperKind), kind)
				? ((System.Drawing.Printing.PaperKind)kind).ToString() : "";
		}

		/// <summary>Margins: X left, Y top, Width right, Height bottom in 0.1 mm; header and footer in mm.</summary>
		public static void Margin(ISheet sheet, ref Rectangle margin, ref short header, ref short footer)
		{
			margin = new Rectangle(
				(int)Math.Round(sheet.GetMargin(MarginType.LeftMargin) * 254),
				(int)Math.Round(sheet.GetMargin(MarginType.TopMargin) * 254),
				(int)Math.Round(sheet.GetMargin(MarginType.RightMargin) * 254),
				(int)Math.Round(sheet.GetMargin(MarginType.BottomMargin) * 254));
			header = (short)Math.Round(sheet.GetMargin(MarginType.HeaderMargin) * 25.4);
			footer = (short)Math.Round(sheet.GetMargin(MarginType.FooterMargin) * 25.4);
		}

		/// <summary>Page order (1 across then down, 0 down then across) and centring (bit0 horizontal, bit1 vertical).</summary>
		public static void SheetMode(ISheet sheet, ref int order, ref int center)
		{
			order = sheet.PrintSetup.LeftToRight ? 1 : 0;
			center = (sheet.HorizontallyCenter ? 1 : 0) | (sheet.VerticallyCenter ? 2 : 0);
		}
		#endregion

		#region conditional formats, hyperlinks
		/// <summary>A conditional format with its first range and no rules yet.</summary>
		public static ConditionalFormatting FirstRange(IConditionalFormatting f)
		{
			CellRangeAddress[] ranges = f.GetFormattingRanges();
			ConditionalFormatting cf = new ConditionalFormatting();
			if (ranges.Length > 0)
			{
				CellRangeAddress r = ranges[0];
				cf.cellPosition = new CellPosition(r.FirstColumn, r.FirstRow, r.LastColumn, r.LastRow);
			}
			return cf;
		}

		/// <summary>Hyperlink index of a sheet, or null.</summary>
		public static Hyperlink GetHyperlink(ISheet sheet, int index)
		{
			List<IHyperlink> links = sheet.GetHyperlinkList();
			if (index < 0 || index >= links.Count)
			{
				return null;
			}
			IHyperlink l = links[index];
			Hyperlink h = new Hyperlink();
			h.cellPosition = new CellPosition(l.FirstColumn, l.FirstRow, l.LastColumn, l.LastRow);
			h.hyperlink = l.Address;
			return h;
		}
		#endregion
	}
}
