using System;
using System.Drawing;
using System.IO;
using NPOI.HSSF.Record;
using NPOI.HSSF.UserModel;

namespace JalvoRia.VBReport
{
	/// <summary>Shared helpers of the report library: colours, data types, names, paper.</summary>
	public static class Tools
	{
		/// <summary>Paper kinds above this number are user-defined paper.</summary>
		public const int MaxPaper = 118;

		/// <summary>Colour as 0x00BBGGRR.</summary>
		public static uint RGB(int r, int g, int b)
		{
			return (uint)((r & 0xFF) | ((g & 0xFF) << 8) | ((b & 0xFF) << 16));
		}

		/// <summary>Turns 0x00RRGGBB (as written in OOXML) into 0x00BBGGRR.</summary>
		public static uint GetColorRGB(int rgb)
		{
			return RGB((rgb >> 16) & 0xFF, (rgb >> 8) & 0xFF, rgb & 0xFF);
		}

		/// <summary>
		/// The data type of a cell by its number format: TextType.DateTime for a date or time format,
		/// otherwise the given type.
		/// </summary>
		public static int GetDataType(string fmt, int type)
		{
			if (!string.IsNullOrEmpty(fmt) && NPOI.SS.UserModel.DateUtil.IsADateFormat(0, fmt))
			{
				return (int)TextType.DateTime;
			}
			return type;
		}

		/// <summary>Colour of a palette index in the default BIFF8 palette (64 black, 65 white).</summary>
		public static Color GetDefaultPalette(int index)
		{
			if (index == 65)
			{
				return Color.White;
			}
			if (index < 0 || index >= 64)
			{
				return Color.Black;
			}
			HSSFPalette palette = new HSSFPalette(new PaletteRecord());
			NPOI.HSSF.Util.HSSFColor c = palette.GetColor((short)index);
			if (c == null)
			{
				return Color.Black;
			}
			byte[] t = c.RGB;
			return Color.FromArgb(t[0], t[1], t[2]);
		}

		/// <summary>Makes a new file name in path that does not exist yet: prefix + random + "." + extension.</summary>
		public static int GetRandomFileName(string path, string prefix, string extension, out string fileName)
		{
			for (int i = 0; i < 100; i++)
			{
				string name = prefix + Path.GetFileNameWithoutExtension(Path.GetRandomFileName());
				if (!string.IsNullOrEmpty(extension))
				{
					name += "." + extension;
				}
				fileName = Path.Combine(path, name);
				if (!File.Exists(fileName))
				{
					return 0;
				}
			}
			fileName = Path.Combine(path, prefix + Guid.NewGuid().ToString("N") + "." + extension);
			return 0;
		}

		/// <summary>The leading integer of a string (0 when there is none).</summary>
		public static int wtoi(string s)
		{
			if (s == null)
			{
				return 0;
			}
			int i = 0;
			while (i < s.Length && char.IsWhiteSpace(s[i]))
			{
				i++;
			}
			int sign = 1;
			if (i < s.Length && (s[i] == '-' || s[i] == '+'))
			{
				if (s[i] == '-')
				{
					sign = -1;
				}
				i++;
			}
			long n = 0;
			while (i < s.Length && s[i] >= '0' && s[i] <= '9' && n < int.MaxValue)
			{
				n = n * 10 + (s[i] - '0');
				i++;
			}
			return (int)(sign * Math.Min(n, int.MaxValue));
		}

		/// <summary>A1 name of a zero-based cell.</summary>
		public static string CellName(int x, int y)
		{
			return ColumnName(x) + (y + 1).ToString();
		}

		public static string ColumnName(int x)
		{
			string s = "";
			x++;
			while (x > 0)
			{
				int m = (x - 1) % 26;
				s = (char)('A' + m) + s;
				x = (x - 1) / 26;
			}
			return s;
		}
	}

	/// <summary>Paper sizes of the printer paper kinds.</summary>
	public static class ExTools
	{
		/// <summary>Width and height of a paper kind in 0.1 mm; A4 for a kind not listed.</summary>
		public static Size GetPaperSize(int kind)
		{
			switch (kind)
			{
				case 1: return new Size(2159, 2794);   // Letter
				case 3: return new Size(2794, 4318);   // Tabloid
				case 5: return new Size(2159, 3556);   // Legal
				case 7: return new Size(1842, 2667);   // Executive
				case 8: return new Size(2970, 4200);   // A3
				case 9: return new Size(2100, 2970);   // A4
				case 11: return new Size(1480, 2100);  // A5
				case 12: return new Size(2570, 3640);  // B4 (JIS)
				case 13: return new Size(1820, 2570);  // B5 (JIS)
				case 20: return new Size(1048, 2413);  // Envelope #10
				case 27: return new Size(1100, 2200);  // Envelope DL
				case 43: return new Size(1000, 1480);  // Japanese postcard
				case 70: return new Size(1050, 1480);  // A6
				case 88: return new Size(1280, 1820);  // B6 (JIS)
				default: return new Size(2100, 2970);
			}
		}
	}
}
