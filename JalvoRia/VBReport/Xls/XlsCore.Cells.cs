using System;
using System.Collections.Generic;
using JalvoRia.Xls;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;
using NPOI.SS.Util;

namespace JalvoRia.VBReport.Xls
{
	public partial class XlsCore
	{
		#region cells
		/// <summary>The cell (x, y) of the current sheet.</summary>
		public XlsCell Pos(int x, int y)
		{
			if (!IsOpen() || x < 0 || y < 0 || x > 255 || y > 65535)
			{
				if (IsValid() && workbook != null)
				{
					errorNo = ErrorNo.Locate;
				}
				return new XlsCell(null, x, y);
			}
			return new XlsCell(workbook.GetSheetAt(sheetNo), x, y);
		}

		/// <summary>True when the text is a variable name ("**Name").</summary>
		public bool IsKeyword(string text)
		{
			return SheetRead.IsKeyword(text);
		}

		/// <summary>
		/// The variable-name cells of the current sheet, found once per sheet: they stay known after
		/// their cells are filled, and move with inserted and deleted rows.
		/// </summary>
		private XlsVarName GetVarNames()
		{
			XlsVarName names;
			ISheet sheet = workbook.GetSheetAt(sheetNo);
			if (varNameCache.TryGetValue(sheet, out names))
			{
				return names;
			}
			names = new XlsVarName();
			foreach (ICell c in SheetRead.VarNameCells(sheet))
			{
				names.Add(c.StringCellValue.Trim(), c.ColumnIndex, c.RowIndex, c.CellStyle.Index);
			}
			names.Sort();
			varNameCache[sheet] = names;
			return names;
		}

		/// <summary>Moves the known variable names of the current sheet below row by count rows (count &lt; 0 deletes).</summary>
		private void ShiftVarNames(int row, int count)
		{
			XlsVarName names;
			if (!varNameCache.TryGetValue(workbook.GetSheetAt(sheetNo), out names))
			{
				return;
			}
			if (count < 0)
			{
				names.varNameList.RemoveAll(v => v.sy >= row && v.sy < row - count);
			}
			foreach (VarName v in names.varNameList)
			{
				if (v.sy >= row)
				{
					v.sy += count;
				}
			}
		}

		/// <summary>Forgets the variable-name cells found so far (they are looked for again in the cells).</summary>
		public void ClearVarNames()
		{
			varNameCache.Clear();
		}

		/// <summary>
		/// Finds the variable-name cell "**name" (case-insensitive; name with or without "**") in the
		/// current sheet. index: -1 for the first, then the value it returned for the next one.
		/// </summary>
		public bool VarNamePos(string name, ref int x, ref int y, ref int index)
		{
			if (!IsOpen() || string.IsNullOrEmpty(name))
			{
				return false;
			}
			if (!name.StartsWith("**", StringComparison.Ordinal))
			{
				name = "**" + name;
			}
			XlsSheetData sheetData = new XlsSheetData(GetVarNames());
			int xfno = 0;
			if (sheetData.GetVarNameInfo(name, ref x, ref y, ref xfno, ref index) != 0)
			{
				errorNo = ErrorNo.NotVariable;
				return false;
			}
			errorNo = ErrorNo.Normal;
			return true;
		}

		public bool VarNamePos(string name, ref int x, ref int y)
		{
			int index = -1;
			return VarNamePos(name, ref x, ref y, ref index);
		}

		/// <summary>Place of a cell named by "**Name" or an A1 address ("B8", "$B$8").</summary>
		public bool CellPos(string name, ref int x, ref int y)
		{
			if (!IsOpen() || string.IsNullOrEmpty(name))
			{
				errorNo = ErrorNo.Param;
				return false;
			}
			if (name.StartsWith("**", StringComparison.Ordinal))
			{
				return VarNamePos(name, ref x, ref y);
			}
			try
			{
				CellReference cr = new CellReference(name.Replace("$", ""));
				if (cr.Row < 0 || cr.Col < 0)
				{
					errorNo = ErrorNo.Locate;
					return false;
				}
				x = cr.Col;
				y = cr.Row;
				errorNo = ErrorNo.Normal;
				return true;
			}
			catch (Exception)
			{
				return VarNamePos(name, ref x, ref y);
			}
		}
		#endregion

		#region rows and columns
		/// <summary>Copies row srcRow over row dstRow: cells, styles, values, formulas, height and merges in the row.</summary>
		public ErrorNo RowCopy(int srcRow, int dstRow)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			if (srcRow < 0 || dstRow < 0 || srcRow > 65535 || dstRow > 65535)
			{
				return errorNo = ErrorNo.Param;
			}
			if (srcRow == dstRow)
			{
				return errorNo = ErrorNo.Normal;
			}
			ISheet sheet = workbook.GetSheetAt(sheetNo);
			IRow src = sheet.GetRow(srcRow);
			IRow dst = sheet.GetRow(dstRow);
			if (dst != null)
			{
				sheet.RemoveRow(dst);
			}
			dst = sheet.CreateRow(dstRow);
			if (src != null)
			{
				dst.Height = src.Height;
				dst.ZeroHeight = src.ZeroHeight;
				if (src.RowStyle != null)
				{
					dst.RowStyle = src.RowStyle;
				}
				foreach (ICell s in src)
				{
					ICell d = dst.CreateCell(s.ColumnIndex);
					d.CellStyle = s.CellStyle;
					switch (s.CellType)
					{
						case CellType.String:
							d.SetCellValue(s.StringCellValue);
							break;
						case CellType.Numeric:
							d.SetCellValue(s.NumericCellValue);
							break;
						case CellType.Boolean:
							d.SetCellValue(s.BooleanCellValue);
							break;
						case CellType.Error:
							d.SetCellErrorValue(s.ErrorCellValue);
							break;
						case CellType.Formula:
							d.SetCellFormula(ShiftFormula(s.CellFormula, dstRow - srcRow));
							break;
					}
				}
			}
			// merges lying in the source row
			for (int i = sheet.NumMergedRegions - 1; i >= 0; i--)
			{
				CellRangeAddress r = sheet.GetMergedRegion(i);
				if (r.FirstRow == dstRow && r.LastRow == dstRow)
				{
					sheet.RemoveMergedRegion(i);
				}
			}
			int count = sheet.NumMergedRegions;
			for (int i = 0; i < count; i++)
			{
				CellRangeAddress r = sheet.GetMergedRegion(i);
				if (r.FirstRow == srcRow && r.LastRow == srcRow)
				{
					sheet.AddMergedRegion(new CellRangeAddress(dstRow, dstRow, r.FirstColumn, r.LastColumn));
				}
			}
			readCells = null;
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Moves the relative row references of a formula by dy rows.</summary>
		private string ShiftFormula(string formula, int dy)
		{
			try
			{
				NPOI.SS.Formula.PTG.Ptg[] ptgs = NPOI.HSSF.Model.HSSFFormulaParser.Parse(formula, workbook, NPOI.SS.Formula.FormulaType.Cell, sheetNo);
				foreach (NPOI.SS.Formula.PTG.Ptg p in ptgs)
				{
					NPOI.SS.Formula.PTG.RefPtgBase rp = p as NPOI.SS.Formula.PTG.RefPtgBase;
					if (rp != null && rp.IsRowRelative)
					{
						rp.Row += dy;
					}
					NPOI.SS.Formula.PTG.AreaPtgBase ap = p as NPOI.SS.Formula.PTG.AreaPtgBase;
					if (ap != null)
					{
						if (ap.IsFirstRowRelative) ap.FirstRow += dy;
						if (ap.IsLastRowRelative) ap.LastRow += dy;
					}
				}
				return NPOI.HSSF.Model.HSSFFormulaParser.ToFormulaString(workbook, ptgs);
			}
			catch (Exception)
			{
				return formula;
			}
		}

		/// <summary>Inserts count empty rows before row (the rows below move down).</summary>
		public ErrorNo RowInsert(int row, int count)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			ISheet sheet = workbook.GetSheetAt(sheetNo);
			if (row < 0 || count < 1 || sheet.LastRowNum + count > 65535)
			{
				return errorNo = ErrorNo.Param;
			}
			if (row <= sheet.LastRowNum)
			{
				sheet.ShiftRows(row, sheet.LastRowNum, count, true, false);
			}
			ShiftVarNames(row, count);
			readCells = null;
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Deletes count rows from row (the rows below move up).</summary>
		public ErrorNo RowDelete(int row, int count)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			ISheet sheet = workbook.GetSheetAt(sheetNo);
			if (row < 0 || count < 1)
			{
				return errorNo = ErrorNo.Param;
			}
			for (int r = row; r < row + count; r++)
			{
				IRow rr = sheet.GetRow(r);
				if (rr != null)
				{
					sheet.RemoveRow(rr);
				}
			}
			if (row + count <= sheet.LastRowNum)
			{
				sheet.ShiftRows(row + count, sheet.LastRowNum, -count, true, false);
			}
			ShiftVarNames(row, -count);
			readCells = null;
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Row height in points (0 hides the row).</summary>
		public ErrorNo SetRowHeight(int row, double points)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			if (row < 0 || row > 65535 || points < 0 || points > 409)
			{
				return errorNo = ErrorNo.Param;
			}
			ISheet sheet = workbook.GetSheetAt(sheetNo);
			IRow r = sheet.GetRow(row) ?? sheet.CreateRow(row);
			if (points == 0)
			{
				r.ZeroHeight = true;
			}
			else
			{
				r.ZeroHeight = false;
				r.HeightInPoints = (float)points;
			}
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Row height in points (0 for a hidden row; -1 resets nothing and returns 0).</summary>
		public double GetRowHeight(int row)
		{
			if (!IsOpen() || row < 0)
			{
				return 0;
			}
			ISheet sheet = workbook.GetSheetAt(sheetNo);
			IRow r = sheet.GetRow(row);
			if (r == null)
			{
				return sheet.DefaultRowHeightInPoints;
			}
			return r.ZeroHeight ? 0 : r.HeightInPoints;
		}

		/// <summary>Column width in 1/256 of a character (0 hides the column).</summary>
		public ErrorNo SetColWidth(int col, int width)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			if (col < 0 || col > 255 || width < 0 || width > 255 * 256)
			{
				return errorNo = ErrorNo.Param;
			}
			ISheet sheet = workbook.GetSheetAt(sheetNo);
			if (width == 0)
			{
				sheet.SetColumnHidden(col, true);
			}
			else
			{
				sheet.SetColumnHidden(col, false);
				sheet.SetColumnWidth(col, width);
			}
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Column width in 1/256 of a character (0 for a hidden column; -1 returns 0).</summary>
		public int GetColWidth(int col)
		{
			if (!IsOpen() || col < 0)
			{
				return 0;
			}
			ISheet sheet = workbook.GetSheetAt(sheetNo);
			if (sheet.IsColumnHidden(col))
			{
				return 0;
			}
			return (int)sheet.GetColumnWidth(col);
		}
		#endregion

		#region page setup
		/// <summary>Paper kind (printer paper number), orientation and zoom percent of the current sheet.</summary>
		public ErrorNo SetPaper(int paperKind, bool landscape, int scale)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			if (paperKind < 0 || scale < 10 || scale > 400)
			{
				return errorNo = ErrorNo.Param;
			}
			IPrintSetup ps = workbook.GetSheetAt(sheetNo).PrintSetup;
			ps.PaperSize = (short)paperKind;
			ps.Landscape = landscape;
			ps.Scale = (short)scale;
			ps.NoOrientation = false;
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Margins of the current sheet in inches.</summary>
		public ErrorNo SetMargin(double left, double right, double top, double bottom, double header, double footer)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			if (left < 0 || right < 0 || top < 0 || bottom < 0 || header < 0 || footer < 0)
			{
				return errorNo = ErrorNo.Param;
			}
			ISheet sheet = workbook.GetSheetAt(sheetNo);
			sheet.SetMargin(MarginType.LeftMargin, left);
			sheet.SetMargin(MarginType.RightMargin, right);
			sheet.SetMargin(MarginType.TopMargin, top);
			sheet.SetMargin(MarginType.BottomMargin, bottom);
			sheet.SetMargin(MarginType.HeaderMargin, header);
			sheet.SetMargin(MarginType.FooterMargin, footer);
			return errorNo = ErrorNo.Normal;
		}

		public ErrorNo SetCenter(bool horizontal, bool vertical)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			ISheet sheet = workbook.GetSheetAt(sheetNo);
			sheet.HorizontallyCenter = horizontal;
			sheet.VerticallyCenter = vertical;
			return errorNo = ErrorNo.Normal;
		}
		#endregion
	}
}
