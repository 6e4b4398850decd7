using System;
using System.Text;
using NPOI.HSSF.Model;
using NPOI.SS.Formula.PTG;
using NPOI.Util;

namespace JalvoRia.Xls
{
	/// <summary>Base of the Xls engine's classes that hold data to release.</summary>
	internal abstract class XlsDisposable : IDisposable
	{
		protected bool disposed;

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		protected virtual void Dispose(bool disposing)
		{
			disposed = true;
		}
	}

	/// <summary>Return codes of the Xls engine.</summary>
	internal enum RetNum
	{
		ERR_FILENOTOPEN = -3,
	}

	/// <summary>Little-endian reads from BIFF record bytes; a read past the end gives 0.</summary>
	internal static class XlsBitConverter
	{
		public static short ToInt16(byte[] b, int i)
		{
			if (b == null || i < 0 || i + 2 > b.Length) return 0;
			return (short)(b[i] | (b[i + 1] << 8));
		}

		public static ushort ToUInt16(byte[] b, int i)
		{
			return (ushort)ToInt16(b, i);
		}

		public static int ToInt32(byte[] b, int i)
		{
			if (b == null || i < 0 || i + 4 > b.Length) return 0;
			return b[i] | (b[i + 1] << 8) | (b[i + 2] << 16) | (b[i + 3] << 24);
		}

		public static uint ToUInt32(byte[] b, int i)
		{
			return (uint)ToInt32(b, i);
		}
	}

	/// <summary>A BIFF8 string's character count and option flags (bit0: 16-bit characters).</summary>
	internal struct BiffString
	{
		public int cch;
		public byte grbit;
	}

	internal static class XlsShared
	{
		public const int XLS_MAXROW = 65536;

		public static bool ArrayEquals(byte[] a, byte[] b, int count)
		{
			if (a == null || b == null || a.Length < count || b.Length < count) return false;
			for (int i = 0; i < count; i++)
			{
				if (a[i] != b[i]) return false;
			}
			return true;
		}

		/// <summary>
		/// A BIFF8 string at offset. mode 1: a flag byte at offset (bit0: 16-bit characters), then
		/// the characters; mode 0: 8-bit characters from offset. byteLength: bytes of characters
		/// (-1: to the end).
		/// </summary>
		public static string GetUniString(byte[] b, int offset, int mode, int byteLength)
		{
			if (b == null || offset < 0 || offset >= b.Length) return "";
			bool wide = false;
			int start = offset;
			if (mode == 1)
			{
				wide = (b[offset] & 1) != 0;
				start = offset + 1;
			}
			int len = byteLength < 0 ? b.Length - start : Math.Min(byteLength, b.Length - start);
			if (len <= 0) return "";
			if (wide)
			{
				return Encoding.Unicode.GetString(b, start, len - (len & 1));
			}
			StringBuilder sb = new StringBuilder(len);
			for (int i = 0; i < len; i++)
			{
				sb.Append((char)b[start + i]);
			}
			return sb.ToString();
		}

		public static string GetUniString(byte[] b, int offset, int mode)
		{
			return GetUniString(b, offset, mode, -1);
		}

		/// <summary>The characters of s as BIFF8 stores them (8-bit when they fit, else UTF-16).</summary>
		public static byte[] SetString(string s, ref BiffString biffString)
		{
			s = s ?? "";
			bool wide = false;
			foreach (char c in s)
			{
				if (c > 0xFF)
				{
					wide = true;
					break;
				}
			}
			biffString.cch = s.Length;
			biffString.grbit = (byte)(wide ? 1 : 0);
			if (wide) return Encoding.Unicode.GetBytes(s);
			byte[] b = new byte[s.Length];
			for (int i = 0; i < s.Length; i++) b[i] = (byte)s[i];
			return b;
		}
	}

	/// <summary>Cell records: each takes the record data (without its 4-byte header).</summary>
	internal class BLANK
	{
		public ushort rw, col, ixfe;
		public BLANK(byte[] b) { rw = XlsBitConverter.ToUInt16(b, 0); col = XlsBitConverter.ToUInt16(b, 2); ixfe = XlsBitConverter.ToUInt16(b, 4); }
	}

	internal class NUMBER
	{
		public ushort rw, col, ixfe;
		public double num;
		public NUMBER(byte[] b) { rw = XlsBitConverter.ToUInt16(b, 0); col = XlsBitConverter.ToUInt16(b, 2); ixfe = XlsBitConverter.ToUInt16(b, 4); num = b.Length >= 14 ? BitConverter.ToDouble(b, 6) : 0; }
	}

	/// <summary>LABEL: rgch holds the flag byte and the characters.</summary>
	internal class LABEL
	{
		public ushort rw, col, ixfe, cch;
		public byte[] rgch;
		public LABEL(byte[] b)
		{
			rw = XlsBitConverter.ToUInt16(b, 0); col = XlsBitConverter.ToUInt16(b, 2); ixfe = XlsBitConverter.ToUInt16(b, 4);
			cch = XlsBitConverter.ToUInt16(b, 6);
			if (b.Length > 8)
			{
				bool wide = (b[8] & 1) != 0;
				int n = Math.Min(b.Length - 8, 1 + (wide ? cch * 2 : cch));
				rgch = new byte[n];
				Array.Copy(b, 8, rgch, 0, n);
			}
		}
	}

	internal class LABELSST
	{
		public ushort rw, col, ixfe;
		public uint isst;
		public LABELSST(byte[] b) { rw = XlsBitConverter.ToUInt16(b, 0); col = XlsBitConverter.ToUInt16(b, 2); ixfe = XlsBitConverter.ToUInt16(b, 4); isst = XlsBitConverter.ToUInt32(b, 6); }
	}

	internal class RKREC
	{
		public ushort ixfe;
		public int rk;
		public RKREC(byte[] b, int offset) { ixfe = XlsBitConverter.ToUInt16(b, offset); rk = XlsBitConverter.ToInt32(b, offset + 2); }
	}

	internal class RK
	{
		public ushort rw, col;
		public RKREC rkrec;
		public RK(byte[] b) { rw = XlsBitConverter.ToUInt16(b, 0); col = XlsBitConverter.ToUInt16(b, 2); rkrec = new RKREC(b, 4); }
	}

	internal class MULBLANK
	{
		public ushort rw, colFirst;
		public ushort[] rgixfe;
		public MULBLANK(byte[] b)
		{
			rw = XlsBitConverter.ToUInt16(b, 0); colFirst = XlsBitConverter.ToUInt16(b, 2);
			int n = Math.Max(0, (b.Length - 6) / 2);
			rgixfe = new ushort[n];
			for (int i = 0; i < n; i++) rgixfe[i] = XlsBitConverter.ToUInt16(b, 4 + i * 2);
		}
	}

	internal class FORMULA
	{
		public ushort rw, col, ixfe;
		public double num;
		public FORMULA(byte[] b) { rw = XlsBitConverter.ToUInt16(b, 0); col = XlsBitConverter.ToUInt16(b, 2); ixfe = XlsBitConverter.ToUInt16(b, 4); num = b.Length >= 14 ? BitConverter.ToDouble(b, 6) : 0; }
	}

	/// <summary>STRING (a formula's text result) read at offset: grbit 1 means rgch starts with the flag byte.</summary>
	internal class STRING
	{
		public byte grbit;
		public byte[] rgch;
		public STRING(byte[] b, int offset)
		{
			int cch = XlsBitConverter.ToUInt16(b, offset);
			if (offset + 2 >= b.Length)
			{
				rgch = new byte[0];
				grbit = 0;
				return;
			}
			bool wide = (b[offset + 2] & 1) != 0;
			int n = Math.Min(b.Length - offset - 2, 1 + (wide ? cch * 2 : cch));
			rgch = new byte[n];
			Array.Copy(b, offset + 2, rgch, 0, n);
			grbit = 1;
		}
	}

	internal class BOOLERR
	{
		public ushort rw, col, ixfe;
		public byte bBoolErr, fError;
		public BOOLERR(byte[] b) { rw = XlsBitConverter.ToUInt16(b, 0); col = XlsBitConverter.ToUInt16(b, 2); ixfe = XlsBitConverter.ToUInt16(b, 4); bBoolErr = b.Length > 6 ? b[6] : (byte)0; fError = b.Length > 7 ? b[7] : (byte)0; }
	}

	internal class COLINFO
	{
		public ushort colFirst, colLast, colWidth, ixfe;
		public void SetBytes(byte[] b) { colFirst = XlsBitConverter.ToUInt16(b, 0); colLast = XlsBitConverter.ToUInt16(b, 2); colWidth = XlsBitConverter.ToUInt16(b, 4); ixfe = XlsBitConverter.ToUInt16(b, 6); }
	}

	/// <summary>One merged range (an entry of MERGECELLS): rows sy..ey, columns sx..ex.</summary>
	internal class MERGECELL
	{
		public int sx, sy, ex, ey;
		public void SetBytes(byte[] b) { sy = XlsBitConverter.ToUInt16(b, 0); ey = XlsBitConverter.ToUInt16(b, 2); sx = XlsBitConverter.ToUInt16(b, 4); ex = XlsBitConverter.ToUInt16(b, 6); }
	}

	/// <summary>NAME record: a 14-byte head, then rgch = flag byte, name characters, formula (cce bytes).</summary>
	internal class NAME
	{
		public ushort grbit;
		public byte cch;
		public short cce;
		public ushort itab;
		public byte[] rgch;

		public NAME() { }

		public NAME(byte[] b) { SetBytes(b); }

		public void SetBytes(byte[] b)
		{
			grbit = XlsBitConverter.ToUInt16(b, 0);
			cch = b.Length > 3 ? b[3] : (byte)0;
			cce = XlsBitConverter.ToInt16(b, 4);
			itab = XlsBitConverter.ToUInt16(b, 8);
			int n = Math.Max(0, b.Length - 14);
			rgch = new byte[Math.Max(n, 2)];
			if (n > 0) Array.Copy(b, 14, rgch, 0, n);
		}

		public byte[] GetBytes()
		{
			int nameBytes = (rgch.Length > 0 && (rgch[0] & 1) != 0) ? cch * 2 : cch;
			int n = Math.Min(rgch.Length, 1 + nameBytes + cce);
			byte[] b = new byte[14 + n];
			Array.Copy(BitConverter.GetBytes(grbit), 0, b, 0, 2);
			b[3] = cch;
			Array.Copy(BitConverter.GetBytes(cce), 0, b, 4, 2);
			Array.Copy(BitConverter.GetBytes(itab), 0, b, 8, 2);
			Array.Copy(rgch, 0, b, 14, n);
			return b;
		}
	}

	/// <summary>Formula tokens to text, through NPOI's formula parser.</summary>
	internal static class ParseFormula
	{
		/// <summary>The formula of a FORMULA record (id 6); "" for other records.</summary>
		public static string FormulaToString(short id, byte[] buffer, XlsBookData book)
		{
			if (id != 0x0006 || buffer == null || buffer.Length < 22) return "";
			int cce = XlsBitConverter.ToUInt16(buffer, 20);
			return FormulaToString(id, buffer, 22, cce, book, XlsBitConverter.ToUInt16(buffer, 2), XlsBitConverter.ToUInt16(buffer, 0));
		}

		/// <summary>The formula of size token bytes at offset (x, y: the cell it belongs to).</summary>
		public static string FormulaToString(short id, byte[] buffer, int offset, int size, XlsBookData book, int x, int y)
		{
			if (buffer == null || book == null || book.workbook == null || size <= 0 || offset < 0 || offset + size > buffer.Length) return "";
			try
			{
				Ptg[] ptgs = Ptg.ReadTokens(size, new LittleEndianByteArrayInputStream(buffer, offset, size));
				return HSSFFormulaParser.ToFormulaString(book.workbook, ptgs);
			}
			catch (Exception)
			{
				return "";
			}
		}
	}
}
