using System;
using NPOI.SS.UserModel;

namespace JalvoRia.VBReport.Xls
{
	/// <summary>One cell of the current sheet of an XlsCore (made by XlsCore.Pos).</summary>
	public class XlsCell
	{
		private readonly ISheet sheet;
		private readonly int x;
		private readonly int y;

		internal XlsCell(ISheet sheet, int x, int y)
		{
			this.sheet = sheet;
			this.x = x;
			this.y = y;
		}

		/// <summary>The NPOI cell, made when missing (null for a core that is not open).</summary>
		public ICell Cell
		{
			get
			{
				if (sheet == null)
				{
					return null;
				}
				IRow row = sheet.GetRow(y) ?? sheet.CreateRow(y);
				return row.GetCell(x) ?? row.CreateCell(x);
			}
		}

		private ICell ExistingCell
		{
			get
			{
				if (sheet == null)
				{
					return null;
				}
				IRow row = sheet.GetRow(y);
				return row == null ? null : row.GetCell(x);
			}
		}

		/// <summary>
		/// The value: string, double, bool, an error text, or null for a blank cell; a formula gives its
		/// cached result. Setting takes string, numbers, DateTime, bool; null or "" clears the value
		/// and keeps the attribute.
		/// </summary>
		public object Value
		{
			get
			{
				ICell c = ExistingCell;
				if (c == null)
				{
					return null;
				}
				CellType t = c.CellType == CellType.Formula ? c.CachedFormulaResultType : c.CellType;
				switch (t)
				{
					case CellType.Numeric:
						return c.NumericCellValue;
					case CellType.String:
						string s = c.StringCellValue;
						return string.IsNullOrEmpty(s) ? null : s;
					case CellType.Boolean:
						return c.BooleanCellValue;
					case CellType.Error:
						return NPOI.SS.Formula.Eval.ErrorEval.GetText(c.ErrorCellValue);
					default:
						return null;
				}
			}
			set
			{
				ICell c = Cell;
				if (c == null)
				{
					return;
				}
				if (value == null || (value is string && ((string)value).Length == 0))
				{
					c.SetBlank();
				}
				else if (value is string)
				{
					c.SetCellValue((string)value);
				}
				else if (value is bool)
				{
					c.SetCellValue((bool)value);
				}
				else if (value is DateTime)
				{
					c.SetCellValue(((DateTime)value).ToOADate());
				}
				else if (value is IConvertible && IsNumber(value))
				{
					c.SetCellValue(Convert.ToDouble(value, System.Globalization.CultureInfo.InvariantCulture));
				}
				else
				{
					c.SetCellValue(value.ToString());
				}
			}
		}

		private static bool IsNumber(object v)
		{
			return v is byte || v is sbyte || v is short || v is ushort || v is int || v is uint
				|| v is long || v is ulong || v is float || v is double || v is decimal;
		}

		/// <summary>The cell attribute (XF) number; 15 (the default) for a missing cell.</summary>
		public int AttrNo
		{
			get
			{
				ICell c = ExistingCell;
				if (c != null)
				{
					return c.CellStyle.Index;
				}
				if (sheet != null)
				{
					IRow row = sheet.GetRow(y);
					if (row != null && row.RowStyle != null)
					{
						return row.RowStyle.Index;
					}
					ICellStyle cs = sheet.GetColumnStyle(x);
					if (cs != null)
					{
						return cs.Index;
					}
				}
				return 15;
			}
			set
			{
				ICell c = Cell;
				if (c != null && value >= 0 && value < sheet.Workbook.NumCellStyles)
				{
					c.CellStyle = sheet.Workbook.GetCellStyleAt(value);
				}
			}
		}

		/// <summary>The formula text (without '='), or null; setting it stores a formula.</summary>
		public string Formula
		{
			get
			{
				ICell c = ExistingCell;
				return (c != null && c.CellType == CellType.Formula) ? c.CellFormula : null;
			}
			set
			{
				ICell c = Cell;
				if (c != null)
				{
					c.SetCellFormula(value);
				}
			}
		}
	}
}
