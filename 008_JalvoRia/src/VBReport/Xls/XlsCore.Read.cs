using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Text.RegularExpressions;
using JalvoRia.Xls;
using NPOI.HSSF.UserModel;
using NPOI.HSSF.Util;
using NPOI.SS.UserModel;
using NPOI.SS.Util;

namespace JalvoRia.VBReport.Xls
{
	public partial class XlsCore
	{
		#region palette, fonts, attributes, formats
		/// <summary>The 64 colours of the book's palette.</summary>
		public Color[] GetPalette()
		{
			Color[] colors = new Color[64];
			HSSFPalette palette = IsOpen() ? workbook.GetCustomPalette() : null;
			for (int i = 0; i < 64; i++)
			{
				HSSFColor c = palette == null ? null : palette.GetColor((short)i);
				if (c == null)
				{
					colors[i] = Tools.GetDefaultPalette(i);
				}
				else
				{
					byte[] t = c.RGB;
					colors[i] = Color.FromArgb(t[0], t[1], t[2]);
				}
			}
			return colors;
		}

		/// <summary>
		/// Font ifnt: name, size in points, colour (palette index, 64 automatic), style (bit0 bold,
		/// bit1 italic, bit2 strike) and underline (0 none, 1 single, 2 double, 3/4 accounting).
		/// </summary>
		public ErrorNo GetFont(int ifnt, ref string fontName, ref double fontPoint, ref int color, ref int style, ref int underLine)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			if (ifnt < 0 || ifnt > MaxFontIndex())
			{
				return errorNo = ErrorNo.Param;
			}
			IFont f = workbook.GetFontAt((short)ifnt);
			fontName = f.FontName;
			fontPoint = f.FontHeight / 20.0;
			color = (f.Color == 0x7FFF || f.Color >= 64) ? 64 : f.Color;
			style = (f.IsBold ? 1 : 0) | (f.IsItalic ? 2 : 0) | (f.IsStrikeout ? 4 : 0);
			switch (f.Underline)
			{
				case FontUnderlineType.Single: underLine = 1; break;
				case FontUnderlineType.Double: underLine = 2; break;
				case FontUnderlineType.SingleAccounting: underLine = 3; break;
				case FontUnderlineType.DoubleAccounting: underLine = 4; break;
				default: underLine = 0; break;
			}
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Highest font index (BIFF has no font 4, so it counts one more past four fonts).</summary>
		private int MaxFontIndex()
		{
			int n = workbook.NumberOfFonts;
			return n > 4 ? n : n - 1;
		}

		/// <summary>Header and footer of the current sheet as "&amp;L..&amp;C..&amp;R.." texts.</summary>
		public ErrorNo GetHeaderFooter(ref string header, ref string footer)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			ISheet sheet = workbook.GetSheetAt(sheetNo);
			header = HeaderFooterText(sheet.Header.Left, sheet.Header.Center, sheet.Header.Right);
			footer = HeaderFooterText(sheet.Footer.Left, sheet.Footer.Center, sheet.Footer.Right);
			return errorNo = ErrorNo.Normal;
		}

		private static string HeaderFooterText(string left, string center, string right)
		{
			string s = "";
			if (!string.IsNullOrEmpty(left)) s += "&L" + left;
			if (!string.IsNullOrEmpty(center)) s += "&C" + center;
			if (!string.IsNullOrEmpty(right)) s += "&R" + right;
			return s;
		}

		/// <summary>Highest attribute (XF) index, a start index (0) and the highest font index.</summary>
		public ErrorNo GetAttrCount(ref int attrCount, ref int index, ref int fontCount)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			attrCount = workbook.NumCellStyles - 1;
			index = 0;
			fontCount = MaxFontIndex();
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Attribute (XF) number no.</summary>
		public ErrorNo GetAttr(int no, ref CellAttrInfo ci)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			if (no < 0 || no >= workbook.NumCellStyles)
			{
				return errorNo = ErrorNo.Param;
			}
			if (ci == null)
			{
				ci = new CellAttrInfo();
			}
			HSSFCellStyle s = (HSSFCellStyle)workbook.GetCellStyleAt(no);
			ci.ifnt = s.FontIndex;
			ci.ifmt = s.DataFormat;
			ci.fLocked = s.IsLocked ? 1 : 0;
			ci.fHidden = s.IsHidden ? 1 : 0;
			ci.alc = (int)s.Alignment;
			ci.fWrap = s.WrapText ? 1 : 0;
			ci.alcV = (int)s.VerticalAlignment;
			short rot = s.Rotation;
			ci.trot = rot == 0xFF ? 0xFF : (rot < 0 ? 90 - rot : rot);
			ci.alcO = ci.trot == 0xFF ? 1 : 0;
			ci.cIndent = s.Indention;
			ci.fShrinkToFit = s.ShrinkToFit ? 1 : 0;
			ci.dgLeft = (int)s.BorderLeft;
			ci.dgRight = (int)s.BorderRight;
			ci.dgTop = (int)s.BorderTop;
			ci.dgBottom = (int)s.BorderBottom;
			ci.dgDiag = (int)s.BorderDiagonalLineStyle;
			ci.grbitDiag = (int)s.BorderDiagonal;
			ci.icvLeft = s.LeftBorderColor;
			ci.icvRight = s.RightBorderColor;
			ci.icvTop = s.TopBorderColor;
			ci.icvBottom = s.BottomBorderColor;
			ci.icvDiag = s.BorderDiagonalColor;
			ci.fls = (int)s.FillPattern;
			ci.icvFore = s.FillForegroundColor;
			ci.icvBack = s.FillBackgroundColor;
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Number format text of format index ifmt ("" when there is none).</summary>
		public string GetFormat(int ifmt)
		{
			if (!IsOpen() || ifmt < 0 || ifmt > short.MaxValue)
			{
				return "";
			}
			string s = workbook.CreateDataFormat().GetFormat((short)ifmt);
			return s ?? "";
		}

		/// <summary>Attribute (XF) number set for a whole column, or -1.</summary>
		public int GetColXfNo(int col)
		{
			if (!IsOpen())
			{
				return -1;
			}
			ICellStyle cs = workbook.GetSheetAt(sheetNo).GetColumnStyle(col);
			if (cs == null || cs.Index == 15)
			{
				return -1;
			}
			return cs.Index;
		}
		#endregion

		#region cell reading
		/// <summary>
		/// Reads the cells of the current sheet one by one, row by row. first restarts at the first
		/// cell; readIndex is where to read, nextIndex where the next call reads. type: 0 blank,
		/// 1 text (logical and error values as text), 2 number. formula: the formula text of a
		/// formula cell. False after the last cell.
		/// </summary>
		public bool GetReadBin(ref int x, ref int y, ref int xfno, ref string s, ref int type, ref double dbl,
			ref int num, ref string formula, int readIndex, ref int nextIndex, bool first, bool mode)
		{
			if (!IsOpen())
			{
				return false;
			}
			if (first || readCells == null)
			{
				readCells = new List<ICell>();
				ISheet sheet = workbook.GetSheetAt(sheetNo);
				for (int r = sheet.FirstRowNum; r <= sheet.LastRowNum; r++)
				{
					IRow row = sheet.GetRow(r);
					if (row == null)
					{
						continue;
					}
					foreach (ICell c in row)
					{
						readCells.Add(c);
					}
				}
				if (first)
				{
					readIndex = 0;
				}
			}
			if (readIndex < 0 || readIndex >= readCells.Count)
			{
				nextIndex = readCells.Count;
				return false;
			}
			ICell cell = readCells[readIndex];
			nextIndex = readIndex + 1;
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
			return true;
		}

		/// <summary>
		/// The text of a value as its number format shows it. type 1 is text (a text section of the
		/// format is applied), others are numbers. changeColor gets the palette index of a [Colour]
		/// of the section used, isDateTime whether the format is a date or time.
		/// </summary>
		public string FormatCellData(int type, string s, double dbl, string fmt, int ifmt, bool doubleMode,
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

		#region merges, names, print area, breaks
		public int GetMergeCellCount()
		{
			return IsOpen() ? workbook.GetSheetAt(sheetNo).NumMergedRegions : 0;
		}

		/// <summary>Merged ranges: X, Y the first column and row, Width, Height the last column and row.</summary>
		public Rectangle[] GetMergeCellScope()
		{
			if (!IsOpen())
			{
				return new Rectangle[0];
			}
			ISheet sheet = workbook.GetSheetAt(sheetNo);
			Rectangle[] rects = new Rectangle[sheet.NumMergedRegions];
			for (int i = 0; i < rects.Length; i++)
			{
				CellRangeAddress r = sheet.GetMergedRegion(i);
				rects[i] = new Rectangle(r.FirstColumn, r.FirstRow, r.LastColumn, r.LastRow);
			}
			return rects;
		}

		private static readonly HashSet<string> BuiltInNames = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
		{
			"Consolidate_Area", "Auto_Open", "Auto_Close", "Extract", "Database", "Criteria", "Print_Area",
			"Print_Titles", "Recorder", "Data_Form", "Auto_Activate", "Auto_Deactivate", "Sheet_Title", "_FilterDatabase",
		};

		/// <summary>Names defined in the book (not the built-in ones), or null.</summary>
		public string[] RangeNames()
		{
			if (!IsOpen())
			{
				return null;
			}
			List<string> names = new List<string>();
			for (int i = 0; i < workbook.NumberOfNames; i++)
			{
				IName n = workbook.GetNameAt(i);
				if (n.IsFunctionName || ((HSSFName)n).IsDeleted || string.IsNullOrEmpty(n.NameName) || BuiltInNames.Contains(n.NameName))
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
		public Rectangle[] NameRangePos(string name)
		{
			if (!IsOpen() || string.IsNullOrEmpty(name))
			{
				return null;
			}
			for (int i = 0; i < workbook.NumberOfNames; i++)
			{
				IName n = workbook.GetNameAt(i);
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

		private static Rectangle[] RangesOf(string refersTo)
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

		/// <summary>Print areas of the current sheet (X, Y first column and row; Width, Height last ones), or null.</summary>
		public Rectangle[] GetPrintArea()
		{
			if (!IsOpen())
			{
				return null;
			}
			return RangesOf(workbook.GetPrintArea(sheetNo));
		}

		public ErrorNo GetBreakCount(ref int vCount, ref int hCount)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			ISheet sheet = workbook.GetSheetAt(sheetNo);
			vCount = sheet.ColumnBreaks.Length;
			hCount = sheet.RowBreaks.Length;
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Column breaks (first column of each new page) into vBreak, at most count of them.</summary>
		public ErrorNo GetVBreak(int[] vBreak, int count)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			int[] b = workbook.GetSheetAt(sheetNo).ColumnBreaks;
			for (int i = 0; i < count && i < b.Length && i < vBreak.Length; i++)
			{
				vBreak[i] = b[i];
			}
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Row breaks (first row of each new page) into hBreak, at most count of them.</summary>
		public ErrorNo GetHBreak(int[] hBreak, int count)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			int[] b = workbook.GetSheetAt(sheetNo).RowBreaks;
			for (int i = 0; i < count && i < b.Length && i < hBreak.Length; i++)
			{
				hBreak[i] = b[i];
			}
			return errorNo = ErrorNo.Normal;
		}
		#endregion

		#region page
		/// <summary>Paper kind, zoom percent, orientation (1 portrait, 2 landscape) and print resolution.</summary>
		public ErrorNo GetPageMode2(ref int paperKind, ref int scale, ref int orientation, ref int resolution)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			IPrintSetup ps = workbook.GetSheetAt(sheetNo).PrintSetup;
			paperKind = ps.PaperSize;
			scale = ps.Scale <= 0 ? 100 : ps.Scale;
			orientation = ps.Landscape ? 2 : 1;
			resolution = ps.HResolution;
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Paper size of the sheet in 0.1 mm (0 when it is the standard size of its kind) and its name.</summary>
		public ErrorNo GetPaperSize(ref int height, ref int width, ref string name)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			int kind = workbook.GetSheetAt(sheetNo).PrintSetup.PaperSize;
			height = 0;
			width = 0;
			name = Enum.IsDefined(typeof(System.Drawing.Printing.PaperKind), kind)
				? ((System.Drawing.Printing.PaperKind)kind).ToString() : "";
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Margins: X left, Y top, Width right, Height bottom in 0.1 mm; header and footer in mm.</summary>
		public ErrorNo GetMargin(ref Rectangle margin, ref short header, ref short footer)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			ISheet sheet = workbook.GetSheetAt(sheetNo);
			margin = new Rectangle(
				(int)Math.Round(sheet.GetMargin(MarginType.LeftMargin) * 254),
				(int)Math.Round(sheet.GetMargin(MarginType.TopMargin) * 254),
				(int)Math.Round(sheet.GetMargin(MarginType.RightMargin) * 254),
				(int)Math.Round(sheet.GetMargin(MarginType.BottomMargin) * 254));
			header = (short)Math.Round(sheet.GetMargin(MarginType.HeaderMargin) * 25.4);
			footer = (short)Math.Round(sheet.GetMargin(MarginType.FooterMargin) * 25.4);
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Page order (1 across then down, 0 down then across) and centring (bit0 horizontal, bit1 vertical).</summary>
		public ErrorNo GetSheetMode(ref int order, ref int center)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			ISheet sheet = workbook.GetSheetAt(sheetNo);
			order = sheet.PrintSetup.LeftToRight ? 1 : 0;
			center = (sheet.HorizontallyCenter ? 1 : 0) | (sheet.VerticallyCenter ? 2 : 0);
			return errorNo = ErrorNo.Normal;
		}
		#endregion

		#region validations, conditional formats, hyperlinks
		public int GetDataValidationCount()
		{
			return IsOpen() ? workbook.GetSheetAt(sheetNo).GetDataValidations().Count : 0;
		}

		public int GetConditionalFormattingCount()
		{
			return IsOpen() ? workbook.GetSheetAt(sheetNo).SheetConditionalFormatting.NumConditionalFormattings : 0;
		}

		/// <summary>Conditional format index: its first range and its rules (xls operator codes, priority in order).</summary>
		public ConditionalFormatting GetConditionalFormatting(int index)
		{
			if (!IsOpen())
			{
				return null;
			}
			ISheetConditionalFormatting scf = workbook.GetSheetAt(sheetNo).SheetConditionalFormatting;
			if (index < 0 || index >= scf.NumConditionalFormattings)
			{
				return null;
			}
			IConditionalFormatting f = scf.GetConditionalFormattingAt(index);
			CellRangeAddress[] ranges = f.GetFormattingRanges();
			ConditionalFormatting cf = new ConditionalFormatting();
			if (ranges.Length > 0)
			{
				CellRangeAddress r = ranges[0];
				cf.cellPosition = new CellPosition(r.FirstColumn, r.FirstRow, r.LastColumn, r.LastRow);
			}
			for (int i = 0; i < f.NumberOfRules; i++)
			{
				IConditionalFormattingRule rule = f.GetRule(i);
				ConditionalFormattingRule cr = new ConditionalFormattingRule();
				cr.type = (int)rule.ConditionType.Id;
				cr._operator = (int)rule.ComparisonOperation;
				cr.formula = rule.Formula2 != null ? new string[] { rule.Formula1, rule.Formula2 } : new string[] { rule.Formula1 };
				cr.priority = i + 1;
				Formatting dxf = new Formatting();
				dxf.dgLeft = dxf.dgRight = dxf.dgTop = dxf.dgBottom = -1;
				IFontFormatting font = rule.FontFormatting;
				if (font != null)
				{
					dxf.b = font.IsBold ? 1 : 0;
					dxf.i = font.IsItalic ? 1 : 0;
					dxf.u = (int)font.UnderlineType;
					dxf.indexed = (uint)font.FontColorIndex;
				}
				IBorderFormatting border = rule.BorderFormatting;
				if (border != null)
				{
					dxf.dgLeft = (int)border.BorderLeft;
					dxf.dgRight = (int)border.BorderRight;
					dxf.dgTop = (int)border.BorderTop;
					dxf.dgBottom = (int)border.BorderBottom;
					dxf.icvLeft = border.LeftBorderColor;
					dxf.icvRight = border.RightBorderColor;
					dxf.icvTop = border.TopBorderColor;
					dxf.icvBottom = border.BottomBorderColor;
				}
				IPatternFormatting pattern = rule.PatternFormatting;
				if (pattern != null)
				{
					dxf.fls = (int)pattern.FillPattern;
					dxf.icvFore = pattern.FillForegroundColor;
					dxf.icvBack = pattern.FillBackgroundColor;
					if (dxf.fls == 0 && (dxf.icvFore < 64 || dxf.icvBack < 64))
					{
						dxf.fls = 1;
					}
				}
				cr.dxf = dxf;
				cf.cfRules.Add(cr);
			}
			return cf;
		}

		public int GetHyperlinkCount()
		{
			return IsOpen() ? workbook.GetSheetAt(sheetNo).GetHyperlinkList().Count : 0;
		}

		public Hyperlink GetHyperlink(int index)
		{
			if (!IsOpen())
			{
				return null;
			}
			List<IHyperlink> links = workbook.GetSheetAt(sheetNo).GetHyperlinkList();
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
