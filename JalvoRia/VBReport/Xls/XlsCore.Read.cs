using System;
using System.Drawing;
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
			SheetRead.IndexedFont(workbook.GetFontAt((short)ifnt), ref fontName, ref fontPoint, ref color, ref style, ref underLine);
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
			SheetRead.HeaderFooter(workbook.GetSheetAt(sheetNo), ref header, ref footer);
			return errorNo = ErrorNo.Normal;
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
			SheetRead.Attr(s, ci);
			short rot = s.Rotation;
			ci.trot = rot == 0xFF ? 0xFF : (rot < 0 ? 90 - rot : rot);
			ci.alcO = ci.trot == 0xFF ? 1 : 0;
			ci.icvLeft = s.LeftBorderColor;
			ci.icvRight = s.RightBorderColor;
			ci.icvTop = s.TopBorderColor;
			ci.icvBottom = s.BottomBorderColor;
			ci.icvDiag = s.BorderDiagonalColor;
			ci.icvFore = s.FillForegroundColor;
			ci.icvBack = s.FillBackgroundColor;
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Number format text of format index ifmt ("" when there is none).</summary>
		public string GetFormat(int ifmt)
		{
			return IsOpen() ? SheetRead.GetFormat(workbook, ifmt) : "";
		}

		/// <summary>Attribute (XF) number set for a whole column, or -1.</summary>
		public int GetColXfNo(int col)
		{
			if (!IsOpen())
			{
				return -1;
			}
			return SheetRead.ColXfNo(workbook.GetSheetAt(sheetNo), col, 15);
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
				readCells = SheetRead.Cells(workbook.GetSheetAt(sheetNo));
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
			SheetRead.ReadCell(cell, ref x, ref y, ref xfno, ref s, ref type, ref dbl, ref num, ref formula);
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
			return SheetRead.FormatCellData(type, s, dbl, fmt, ifmt, doubleMode, ref changeColor, ref isDateTime);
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

		/// <summary>Names defined in the book (not the built-in ones), or null.</summary>
		public string[] RangeNames()
		{
			if (!IsOpen())
			{
				return null;
			}
			return SheetRead.RangeNames(workbook, sheetNo,
				n => n.IsFunctionName || ((HSSFName)n).IsDeleted || string.IsNullOrEmpty(n.NameName) || SheetRead.BuiltInNames.Contains(n.NameName));
		}

		/// <summary>The ranges a name refers to (X, Y first column and row; Width, Height last ones), or null.</summary>
		public Rectangle[] NameRangePos(string name)
		{
			if (!IsOpen() || string.IsNullOrEmpty(name))
			{
				return null;
			}
			return SheetRead.NameRangePos(workbook, sheetNo, name);
		}

		/// <summary>Print areas of the current sheet (X, Y first column and row; Width, Height last ones), or null.</summary>
		public Rectangle[] GetPrintArea()
		{
			if (!IsOpen())
			{
				return null;
			}
			return SheetRead.RangesOf(workbook.GetPrintArea(sheetNo));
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
			SheetRead.CopyBreaks(workbook.GetSheetAt(sheetNo).ColumnBreaks, vBreak, count);
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Row breaks (first row of each new page) into hBreak, at most count of them.</summary>
		public ErrorNo GetHBreak(int[] hBreak, int count)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			SheetRead.CopyBreaks(workbook.GetSheetAt(sheetNo).RowBreaks, hBreak, count);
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
			SheetRead.PageMode(workbook.GetSheetAt(sheetNo), ref paperKind, ref scale, ref orientation, ref resolution);
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Paper size of the sheet in 0.1 mm (0 when it is the standard size of its kind) and its name.</summary>
		public ErrorNo GetPaperSize(ref int height, ref int width, ref string name)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			SheetRead.PaperSize(workbook.GetSheetAt(sheetNo), ref height, ref width, ref name);
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Margins: X left, Y top, Width right, Height bottom in 0.1 mm; header and footer in mm.</summary>
		public ErrorNo GetMargin(ref Rectangle margin, ref short header, ref short footer)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			SheetRead.Margin(workbook.GetSheetAt(sheetNo), ref margin, ref header, ref footer);
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Page order (1 across then down, 0 down then across) and centring (bit0 horizontal, bit1 vertical).</summary>
		public ErrorNo GetSheetMode(ref int order, ref int center)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			SheetRead.SheetMode(workbook.GetSheetAt(sheetNo), ref order, ref center);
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
			ConditionalFormatting cf = SheetRead.FirstRange(f);
			for (int i = 0; i < f.NumberOfRules; i++)
			{
				IConditionalFormattingRule rule = f.GetRule(i);
				ConditionalFormattingRule cr = new ConditionalFormattingRule();
				cr.type = rule.ConditionType.Id;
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
			return SheetRead.GetHyperlink(workbook.GetSheetAt(sheetNo), index);
		}
		#endregion
	}
}
