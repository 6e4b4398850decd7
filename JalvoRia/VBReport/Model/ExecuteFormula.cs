/*
 * Evaluates a worksheet formula in one recursive-descent pass that computes values as it parses,
 * without building a tree. Parse resets the shared cursor p over text and calls Expr, which
 * descends through Concat, Additive, Term, Power, Unary and Primary, so each lower level binds
 * tighter. References stay Range objects until Scalar or Values reads them through ReadCell and
 * the callback. Error values travel as FormulaError results, while syntax errors and unready cells
 * unwind as private exceptions that Parse catches. The callback, offsets, reference cell and name
 * table must be set before Parse, because the parser reads them while it scans.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Text;

namespace JalvoRia.VBReport
{
	/// <summary>
	/// Parses and evaluates a worksheet formula (without its leading '='). Numbers come back as
	/// double, text as string, logical values as bool. ErrorNo: 0 done, 1 syntax error, 2 a cell it
	/// reads is not ready (the CellValue callback said so), 3 an error value (#DIV/0! and the like).
	/// Cell references read through the CellValue callback; without one they read as empty (an
	/// empty result is 0). With ValidateMode set, only the syntax decides ErrorNo.
	/// </summary>
	public class ExecuteFormula
	{
		/// <summary>
		/// Columns and rows are zero-based, and sheetName is null for a reference without a prefix;
		/// a false return becomes NotReady in ReadCell.
		/// </summary>
		public delegate bool CellValue(string sheetName, int column, int row, out object value);

		private CellValue cellValue;
		/// <summary>
		/// Offsets are added only to the relative parts in TryCell, so cells from the range-name
		/// table are never shifted.
		/// </summary>
		private int offsetX;
		private int offsetY;
		private int referenceX;
		private int referenceY;
		/// <summary>
		/// Each Rectangle holds the start column and row in X and Y, and the end column and row in
		/// Width and Height, not sizes; a negative Width or Height means the end equals the start.
		/// </summary>
		private Dictionary<string, Rectangle> rangeNameTable;
		private string text;
		/// <summary>
		/// The cursor shared by every parser method; methods consume input by advancing it, and
		/// Primary and Reference rewind it after a failed try.
		/// </summary>
		private int p;

		public bool ValidateMode;
		public int ErrorNo;

		public void SetCellValue(CellValue cellValue)
		{
			this.cellValue = cellValue;
		}

		/// <summary>Shifts relative references (those without '$') by (x, y).</summary>
		public void SetOffset(int x, int y)
		{
			offsetX = x;
			offsetY = y;
		}

		/// <summary>The cell the formula stands in (for ROW() and COLUMN()).</summary>
		public void SetReferenceCell(int x, int y)
		{
			referenceX = x;
			referenceY = y;
		}

		public void SetRangeNameTable(Dictionary<string, Rectangle> table)
		{
			rangeNameTable = table;
		}

		public object Parse(string formula)
		{
			// Both ErrorNo and the cursor are reset on each call, so one instance can evaluate
			// many formulas in turn.
			ErrorNo = 0;
			text = (formula ?? "").Trim();
			if (text.StartsWith("="))
			{
				text = text.Substring(1);
			}
			p = 0;
			try
			{
				if (text.Length == 0)
				{
					throw new SyntaxError();
				}
				object v = Expr();
				SkipSpace();
				if (p < text.Length)
				{
					throw new SyntaxError();
				}
				// A bare reference yields its top-left cell; for "A1" with no callback the cell
				// reads as null and the result becomes 0.0.
				v = Scalar(v) ?? 0.0;
				if (v is FormulaError)
				{
					if (!ValidateMode)
					{
						ErrorNo = 3;
					}
					// An error value comes back as its text, so "1/0" returns "#DIV/0!" with
					// ErrorNo 3.
					return v.ToString();
				}
				return v;
			}
			catch (SyntaxError)
			{
				ErrorNo = 1;
			}
			catch (NotReady)
			{
				ErrorNo = ValidateMode ? 0 : 2;
			}
			catch (Exception)
			{
				ErrorNo = ValidateMode ? 0 : 3;
			}
			// a result is never null when ErrorNo is 0
			return ErrorNo == 0 ? "" : null;
		}

		#region types
		private class SyntaxError : Exception { }
		private class NotReady : Exception { }

		private class FormulaError
		{
			public readonly string Name;
			public FormulaError(string name) { Name = name; }
			public override string ToString() { return Name; }
		}

		private class Range
		{
			public string Sheet;
			public int SX, SY, EX, EY;
		}
		#endregion

		#region parser
		private void SkipSpace()
		{
			while (p < text.Length && char.IsWhiteSpace(text[p]))
			{
				p++;
			}
		}

		/// <summary>
		/// Leading spaces are skipped even when the match fails, and the match is case-sensitive.
		/// </summary>
		private bool Accept(string s)
		{
			SkipSpace();
			if (string.CompareOrdinal(text, p, s, 0, s.Length) == 0)
			{
				p += s.Length;
				return true;
			}
			return false;
		}

		private object Expr()
		{
			object a = Concat();
			while (true)
			{
				string op = null;
				// Two-character operators are tried first so that "<=" is not read as "<" followed
				// by "=".
				foreach (string o in new[] { "<>", "<=", ">=", "=", "<", ">" })
				{
					if (Accept(o))
					{
						op = o;
						break;
					}
				}
				if (op == null)
				{
					return a;
				}
				object b = Concat();
				// Comparisons chain left to right: "1<2<3" becomes TRUE<3, and TRUE compares as 1,
				// which gives TRUE.
				a = Compare(Scalar(a), Scalar(b), op);
			}
		}

		private object Concat()
		{
			object a = Additive();
			while (Accept("&"))
			{
				object b = Additive();
				object sa = Scalar(a), sb = Scalar(b);
				// The first error value is kept while later operands are still parsed.
				if (sa is FormulaError) { a = sa; continue; }
				if (sb is FormulaError) { a = sb; continue; }
				a = ToText(sa) + ToText(sb);
			}
			return a;
		}

		private object Additive()
		{
			object a = Term();
			while (true)
			{
				if (Accept("+")) { a = Arith(a, Term(), '+'); }
				else if (Accept("-")) { a = Arith(a, Term(), '-'); }
				else { return a; }
			}
		}

		private object Term()
		{
			object a = Power();
			while (true)
			{
				if (Accept("*")) { a = Arith(a, Power(), '*'); }
				else if (Accept("/")) { a = Arith(a, Power(), '/'); }
				else { return a; }
			}
		}

		private object Power()
		{
			object a = Unary();
			// The loop makes "^" left-associative, and Unary binds tighter: "2^3^2" is 64 and
			// "-2^2" is 4.
			while (Accept("^"))
			{
				a = Arith(a, Unary(), '^');
			}
			return a;
		}

		private object Unary()
		{
			if (Accept("-"))
			{
				// Negation is computed as 0 minus the operand, so negating text that is not a
				// number gives #VALUE!.
				return Arith(0.0, Unary(), '-');
			}
			if (Accept("+"))
			{
				return Unary();
			}
			object v = Primary();
			// Each "%" divides by 100 again, so "50%%" is 0.005.
			while (Accept("%"))
			{
				v = Arith(v, 100.0, '/');
			}
			return v;
		}

		private object Primary()
		{
			SkipSpace();
			if (p >= text.Length)
			{
				throw new SyntaxError();
			}
			char c = text[p];
			if (c == '(')
			{
				p++;
				object v = Expr();
				if (!Accept(")"))
				{
					throw new SyntaxError();
				}
				return v;
			}
			if (c == '"')
			{
				StringBuilder sb = new StringBuilder();
				p++;
				while (true)
				{
					if (p >= text.Length)
					{
						throw new SyntaxError();
					}
					if (text[p] == '"')
					{
						// A doubled quote inside a string literal stands for one quote character.
						if (p + 1 < text.Length && text[p + 1] == '"')
						{
							sb.Append('"');
							p += 2;
							continue;
						}
						p++;
						break;
					}
					sb.Append(text[p++]);
				}
				return sb.ToString();
			}
			if (char.IsDigit(c) || c == '.')
			{
				int s = p;
				// Several dots are accepted here, but "1.2.3" then fails TryParse and raises a
				// syntax error.
				while (p < text.Length && (char.IsDigit(text[p]) || text[p] == '.'))
				{
					p++;
				}
				// The exponent is consumed only when digits follow; in "2E" the "E" is left over,
				// and Parse rejects the formula.
				if (p < text.Length && (text[p] == 'E' || text[p] == 'e'))
				{
					int q = p + 1;
					if (q < text.Length && (text[q] == '+' || text[q] == '-'))
					{
						q++;
					}
					if (q < text.Length && char.IsDigit(text[q]))
					{
						p = q;
						while (p < text.Length && char.IsDigit(text[p]))
						{
							p++;
						}
					}
				}
				double d;
				if (!double.TryParse(text.Substring(s, p - s), NumberStyles.Float, CultureInfo.InvariantCulture, out d))
				{
					throw new SyntaxError();
				}
				return d;
			}
			if (c == '#')
			{
				foreach (string e in new[] { "#DIV/0!", "#VALUE!", "#REF!", "#NAME?", "#NUM!", "#N/A", "#NULL!" })
				{
					if (Accept(e))
					{
						return new FormulaError(e);
					}
				}
				throw new SyntaxError();
			}
			string sheet = null;
			if (c == '\'')
			{
				// A quoted sheet name ends at the first "'!", and doubled quotes inside it are
				// reduced to one.
				int end = text.IndexOf("'!", p + 1, StringComparison.Ordinal);
				if (end < 0)
				{
					throw new SyntaxError();
				}
				sheet = text.Substring(p + 1, end - p - 1).Replace("''", "'");
				p = end + 2;
				return Reference(sheet);
			}
			// a word: function, sheet prefix, reference, name, TRUE/FALSE
			int ws = p;
			// The scan accepts letters, digits, "_", "$", "." and non-ASCII characters, so names
			// such as "SUM", "Sheet1" and "$A$1" are each read as one word; ":" stops the scan.
			while (p < text.Length && (char.IsLetterOrDigit(text[p]) || text[p] == '_' || text[p] == '$' || text[p] == '.' || text[p] > 0x7F))
			{
				p++;
			}
			string word = text.Substring(ws, p - ws);
			if (word.Length == 0)
			{
				throw new SyntaxError();
			}
			if (p < text.Length && text[p] == '!')
			{
				p++;
				return Reference(word);
			}
			SkipSpace();
			if (p < text.Length && text[p] == '(')
			{
				p++;
				return Function(word.ToUpperInvariant());
			}
			string upper = word.ToUpperInvariant();
			if (upper == "TRUE")
			{
				return true;
			}
			if (upper == "FALSE")
			{
				return false;
			}
			// The cursor is rewound because TryCell reads from p, and it is rewound again on
			// success because Reference reads the cell itself.
			p = ws;
			int x, y;
			bool ax, ay;
			if (TryCell(out x, out y, out ax, out ay))
			{
				p = ws;
				return Reference(null);
			}
			p = ws + word.Length;
			if (rangeNameTable != null)
			{
				foreach (KeyValuePair<string, Rectangle> kv in rangeNameTable)
				{
					if (string.Compare(kv.Key, word, StringComparison.OrdinalIgnoreCase) == 0)
					{
						Rectangle r = kv.Value;
						// For example, Rectangle(1, 2, 3, -1) gives columns 1 to 3 on row 2; the
						// lookup ignores case and the range has no sheet.
						return new Range { SX = r.X, SY = r.Y, EX = r.Width < 0 ? r.X : r.Width, EY = r.Height < 0 ? r.Y : r.Height };
					}
				}
			}
			// An unknown name becomes a #NAME? value, not a syntax error.
			return new FormulaError("#NAME?");
		}

		/// <summary>Reads $A$1 at p; columns A..XFD, rows from 1.</summary>
		private bool TryCell(out int x, out int y, out bool absX, out bool absY)
		{
			x = y = 0;
			absX = absY = false;
			int q = p;
			if (q < text.Length && text[q] == '$') { absX = true; q++; }
			int cs = q;
			while (q < text.Length && ((text[q] >= 'A' && text[q] <= 'Z') || (text[q] >= 'a' && text[q] <= 'z')))
			{
				q++;
			}
			// The column must have one to three letters; four letters make the word a name instead
			// of a cell.
			if (q == cs || q - cs > 3)
			{
				return false;
			}
			string col = text.Substring(cs, q - cs).ToUpperInvariant();
			if (q < text.Length && text[q] == '$') { absY = true; q++; }
			int rs = q;
			while (q < text.Length && char.IsDigit(text[q]))
			{
				q++;
			}
			if (q == rs)
			{
				return false;
			}
			// A cell must not run straight into a letter, "_" or "(", so the parser does not read
			// "A1B" as a cell.
			if (q < text.Length && (char.IsLetterOrDigit(text[q]) || text[q] == '_' || text[q] == '('))
			{
				return false;
			}
			foreach (char ch in col)
			{
				// Columns are bijective base 26: "AB" gives 1*26+2 = 28, and the decrement makes
				// it 27.
				x = x * 26 + (ch - 'A' + 1);
			}
			x--;
			y = int.Parse(text.Substring(rs, q - rs), CultureInfo.InvariantCulture) - 1;
			// Row 0 is rejected, so "A0" is not a cell.
			if (y < 0)
			{
				return false;
			}
			// With SetOffset(2, 0), "A1" reads C1 (x 2) while "$A1" stays in column A.
			if (!absX) x += offsetX;
			if (!absY) y += offsetY;
			p = q;
			return true;
		}

		private object Reference(string sheet)
		{
			SkipSpace();
			int x, y;
			bool ax, ay;
			if (!TryCell(out x, out y, out ax, out ay))
			{
				throw new SyntaxError();
			}
			Range r = new Range { Sheet = sheet, SX = x, SY = y, EX = x, EY = y };
			// A failed Accept(":") may still have skipped spaces, so the cursor goes back to just
			// after the first cell.
			int save = p;
			if (Accept(":"))
			{
				SkipSpace();
				int x2, y2;
				if (!TryCell(out x2, out y2, out ax, out ay))
				{
					throw new SyntaxError();
				}
				// The corners are put in order, so "B3:A1" covers columns 0 to 1 and rows 0 to 2.
				r.SX = Math.Min(x, x2);
				r.EX = Math.Max(x, x2);
				r.SY = Math.Min(y, y2);
				r.EY = Math.Max(y, y2);
			}
			else
			{
				p = save;
			}
			return r;
		}

		private List<object> Arguments()
		{
			List<object> args = new List<object>();
			if (Accept(")"))
			{
				return args;
			}
			while (true)
			{
				SkipSpace();
				// An omitted argument is stored as null, so in IF(A1,,2) the TRUE branch reads as
				// null and IF returns 0.0.
				if (p < text.Length && (text[p] == ',' || text[p] == ')'))
				{
					args.Add(null);
				}
				else
				{
					args.Add(Expr());
				}
				if (Accept(","))
				{
					continue;
				}
				if (Accept(")"))
				{
					return args;
				}
				throw new SyntaxError();
			}
		}
		#endregion

		#region values
		private object ReadCell(string sheet, int x, int y)
		{
			// Without a callback every cell reads as blank.
			if (cellValue == null)
			{
				return null;
			}
			object v;
			if (!cellValue(sheet, x, y, out v))
			{
				throw new NotReady();
			}
			// Callback numbers are widened to double, dates become OLE Automation serial numbers,
			// and empty strings become blank, so the rest of the code only sees double, string,
			// bool, null or other objects.
			if (v is int || v is long || v is short || v is float || v is decimal)
			{
				v = Convert.ToDouble(v, CultureInfo.InvariantCulture);
			}
			if (v is DateTime)
			{
				v = ((DateTime)v).ToOADate();
			}
			if (v is string && ((string)v).Length == 0)
			{
				v = null;
			}
			return v;
		}

		/// <summary>
		/// A range is read lazily, row by row and left to right, so a NotReady exception can arise
		/// partway through an aggregate.
		/// </summary>
		private IEnumerable<object> Values(object v)
		{
			Range r = v as Range;
			if (r == null)
			{
				yield return v;
				yield break;
			}
			for (int y = r.SY; y <= r.EY; y++)
			{
				for (int x = r.SX; x <= r.EX; x++)
				{
					yield return ReadCell(r.Sheet, x, y);
				}
			}
		}

		/// <summary>
		/// A range used where one value is needed reads only its top-left cell, so "A1:B2+1" uses
		/// A1.
		/// </summary>
		private object Scalar(object v)
		{
			Range r = v as Range;
			if (r != null)
			{
				return ReadCell(r.Sheet, r.SX, r.SY);
			}
			return v;
		}

		private static string ToText(object v)
		{
			if (v == null) return "";
			if (v is bool) return (bool)v ? "TRUE" : "FALSE";
			if (v is double) return ((double)v).ToString(CultureInfo.InvariantCulture);
			return v.ToString();
		}

		/// <summary>A number of a value, or a FormulaError (#VALUE!) when it is none.</summary>
		private static object ToNumber(object v)
		{
			if (v == null) return 0.0;
			if (v is double) return v;
			if (v is bool) return (bool)v ? 1.0 : 0.0;
			if (v is FormulaError) return v;
			double d;
			// The invariant culture applies, so "1,5" gives #VALUE! while " 12 " parses as 12.
			if (double.TryParse(v.ToString(), NumberStyles.Float, CultureInfo.InvariantCulture, out d))
			{
				return d;
			}
			return new FormulaError("#VALUE!");
		}

		private object Arith(object a, object b, char op)
		{
			object na = ToNumber(Scalar(a));
			object nb = ToNumber(Scalar(b));
			if (na is FormulaError) return na;
			if (nb is FormulaError) return nb;
			double x = (double)na, y = (double)nb;
			switch (op)
			{
				case '+': return x + y;
				case '-': return x - y;
				case '*': return x * y;
				case '/':
					// Only an exact zero divisor yields #DIV/0!; the default case handles "^"
					// through Math.Pow.
					if (y == 0) return new FormulaError("#DIV/0!");
					return x / y;
				default: return Math.Pow(x, y);
			}
		}

		private static object Compare(object a, object b, string op)
		{
			if (a is FormulaError) return a;
			if (b is FormulaError) return b;
			int c;
			// Numbers, logical values and blanks compare numerically, with TRUE as 1 and blank as
			// 0, so a blank cell equals both 0 and FALSE.
			if ((a == null || a is double || a is bool) && (b == null || b is double || b is bool)
				|| (a == null && b == null))
			{
				double x = a == null ? 0 : (a is bool ? ((bool)a ? 1 : 0) : (double)a);
				double y = b == null ? 0 : (b is bool ? ((bool)b ? 1 : 0) : (double)b);
				c = x.CompareTo(y);
			}
			else if (a is string || b is string)
			{
				if ((a is double) || (b is double))
				{
					// text is greater than any number
					c = a is string ? 1 : -1;
				}
				else
				{
					// Text compared with text, a blank or a logical value uses ordinal comparison
					// that ignores case, with blank read as "" and logical values as "TRUE" or
					// "FALSE".
					c = string.Compare(ToText(a), ToText(b), StringComparison.OrdinalIgnoreCase);
				}
			}
			else
			{
				// Any other value type from the callback is compared by its text.
				c = string.Compare(ToText(a), ToText(b), StringComparison.OrdinalIgnoreCase);
			}
			switch (op)
			{
				case "=": return c == 0;
				case "<>": return c != 0;
				case "<": return c < 0;
				case ">": return c > 0;
				case "<=": return c <= 0;
				default: return c >= 0;
			}
		}

		private static bool ToBool(object v)
		{
			if (v == null) return false;
			if (v is bool) return (bool)v;
			if (v is double) return (double)v != 0;
			object n = ToNumber(v);
			if (n is double) return (double)n != 0;
			// Text that is not a number has no truth value; IF("x",1,2) therefore ends in Parse
			// with ErrorNo 3 and a null result.
			throw new InvalidOperationException();
		}

		private object Function(string name)
		{
			// All arguments are evaluated before dispatch, so a cell that is not ready in an
			// unused IF branch still gives ErrorNo 2.
			List<object> args = Arguments();
			switch (name)
			{
				case "SUM":
				case "AVERAGE":
				case "MIN":
				case "MAX":
				case "COUNT":
					{
						// Inside ranges only double values count, and text, logical values and
						// blanks are skipped; direct arguments go through ToNumber, so
						// SUM("3",TRUE) is 4 and an omitted argument counts as 0. For example,
						// AVERAGE over cells holding 2, "x", blank and 4 gives 6/2 = 3.
						double sum = 0, min = double.MaxValue, max = double.MinValue;
						int n = 0;
						foreach (object a in args)
						{
							bool inRange = a is Range;
							foreach (object v in Values(a))
							{
								if (v is FormulaError) return v;
								object d = v is double ? v : (inRange ? null : ToNumber(v));
								if (d is FormulaError)
								{
									if (name == "COUNT") continue;
									return d;
								}
								if (!(d is double) || (inRange && v == null)) continue;
								double x = (double)d;
								sum += x;
								min = Math.Min(min, x);
								max = Math.Max(max, x);
								n++;
							}
						}
						switch (name)
						{
							case "SUM": return sum;
							case "COUNT": return (double)n;
							case "AVERAGE": return n == 0 ? (object)new FormulaError("#DIV/0!") : sum / n;
							// When no numbers were found, MIN and MAX give 0 rather than the
							// initial sentinels.
							case "MIN": return n == 0 ? 0.0 : min;
							default: return n == 0 ? 0.0 : max;
						}
					}
				case "COUNTA":
					{
						int n = 0;
						foreach (object a in args)
						{
							foreach (object v in Values(a))
							{
								// A blank cell, or an empty string from the callback, is not
								// counted, while a literal "" is counted.
								if (v != null) n++;
							}
						}
						return (double)n;
					}
				case "IF":
					{
						if (args.Count < 2) throw new SyntaxError();
						object c = Scalar(args[0]);
						if (c is FormulaError) return c;
						// A blank chosen branch gives 0.0, and a missing third argument gives
						// FALSE.
						if (ToBool(c)) return Scalar(args[1]) ?? 0.0;
						return args.Count > 2 ? (Scalar(args[2]) ?? 0.0) : false;
					}
				case "IFERROR":
					{
						if (args.Count < 2) throw new SyntaxError();
						object v = Scalar(args[0]);
						// Only error values are replaced; exceptions such as NotReady still unwind
						// to Parse.
						return v is FormulaError ? Scalar(args[1]) : v;
					}
				case "AND":
				case "OR":
					{
						// With no arguments AND is TRUE and OR is FALSE; blank cells count as
						// false.
						bool and = true, or = false;
						foreach (object a in args)
						{
							foreach (object v in Values(a))
							{
								if (v is FormulaError) return v;
								bool b = ToBool(v);
								and &= b;
								or |= b;
							}
						}
						return name == "AND" ? and : or;
					}
				case "NOT":
					return !ToBool(Scalar(args[0]));
				case "ABS":
				case "INT":
				case "ROUND":
				case "ROUNDUP":
				case "ROUNDDOWN":
				case "MOD":
					{
						object n0 = ToNumber(Scalar(args[0]));
						if (n0 is FormulaError) return n0;
						double x = (double)n0;
						double digits = 0;
						if (args.Count > 1)
						{
							object n1 = ToNumber(Scalar(args[1]));
							if (n1 is FormulaError) return n1;
							digits = (double)n1;
						}
						// The digit count is truncated to an integer; ROUND(1250,-2) scales by
						// 0.01 to 12.5, rounds away from zero to 13, and gives 1300.
						double f = Math.Pow(10, (int)digits);
						switch (name)
						{
							case "ABS": return Math.Abs(x);
							case "INT": return Math.Floor(x);
							case "ROUND": return Math.Round(x * f, MidpointRounding.AwayFromZero) / f;
							// Rounding is done on the magnitude, so ROUNDUP goes away from zero
							// and ROUNDDOWN toward zero: ROUNDDOWN(-2.57,1) gives -2.5.
							case "ROUNDUP": return (x < 0 ? -Math.Ceiling(-x * f) : Math.Ceiling(x * f)) / f;
							case "ROUNDDOWN": return (x < 0 ? -Math.Floor(-x * f) : Math.Floor(x * f)) / f;
							default:
								if (digits == 0) return new FormulaError("#DIV/0!");
								// For MOD the second argument is the divisor, untruncated, and the
								// result takes the sign of the divisor: MOD(-7,3) gives 2 and
								// MOD(7,-3) gives -2.
								return x - digits * Math.Floor(x / digits);
						}
					}
				case "LEN":
					return (double)ToText(Scalar(args[0])).Length;
				case "LEFT":
				case "RIGHT":
					{
						string s = ToText(Scalar(args[0]));
						int n = args.Count > 1 ? (int)(double)ToNumber(Scalar(args[1])) : 1;
						// The count is clamped to the text length, so LEFT("abc",5) returns "abc".
						n = Math.Max(0, Math.Min(n, s.Length));
						return name == "LEFT" ? s.Substring(0, n) : s.Substring(s.Length - n);
					}
				case "MID":
					{
						string s = ToText(Scalar(args[0]));
						// The start position is 1-based; a start past the end returns "".
						int start = (int)(double)ToNumber(Scalar(args[1])) - 1;
						int n = (int)(double)ToNumber(Scalar(args[2]));
						if (start < 0) return new FormulaError("#VALUE!");
						if (start >= s.Length) return "";
						return s.Substring(start, Math.Min(n, s.Length - start));
					}
				case "CONCATENATE":
					{
						StringBuilder sb = new StringBuilder();
						foreach (object a in args)
						{
							sb.Append(ToText(Scalar(a)));
						}
						return sb.ToString();
					}
				case "ISBLANK":
					// TRUE only for a blank cell, an empty string from the callback or an omitted
					// argument; a literal "" is not blank.
					return Scalar(args[0]) == null;
				case "ROW":
					// Without an argument the result is the 1-based reference cell; with one it is
					// the top-left of the range after any offset.
					return args.Count == 0 ? referenceY + 1.0 : ((Range)args[0]).SY + 1.0;
				case "COLUMN":
					return args.Count == 0 ? referenceX + 1.0 : ((Range)args[0]).SX + 1.0;
				case "TODAY":
					// TODAY and NOW read the local clock and return OLE Automation date serial
					// numbers.
					return DateTime.Today.ToOADate();
				case "NOW":
					return DateTime.Now.ToOADate();
				default:
					// Unknown functions yield #NAME? only after their arguments have been parsed
					// and evaluated.
					return new FormulaError("#NAME?");
			}
		}
		#endregion
	}
}
