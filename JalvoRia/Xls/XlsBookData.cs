using System;
using System.Collections.Generic;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;

namespace JalvoRia.Xls
{
	/// <summary>A BOUNDSHEET entry: where a sheet's substream starts in the Workbook stream.</summary>
	internal class XLBOUNDSHEET
	{
		public int lbPlyPos;
		public string name;
		public XLBOUNDSHEET next;
	}

	/// <summary>State of a cell read that spans several cells (MULRK, MULBLANK).</summary>
	internal class CellReadCtrl
	{
		public int sx;
		public int sy;
		public int ex;
		public int rkCount;
		public int multiRKCount;
		public RKREC[] rkRec = new RKREC[256];

		public void Init()
		{
			sx = sy = ex = rkCount = multiRKCount = 0;
		}
	}

	/// <summary>The workbook's shared strings.</summary>
	internal class SharedString
	{
		private readonly HSSFWorkbook workbook;
		public uint stringCount;

		public SharedString(HSSFWorkbook workbook, uint count)
		{
			this.workbook = workbook;
			stringCount = count;
		}

		public string GetString(int index)
		{
			if (index < 0 || index >= stringCount)
			{
				return "";
			}
			return workbook.Workbook.GetSSTString(index).String;
		}
	}

	/// <summary>
	/// The BIFF8 Workbook stream of a book: records read at a position (Seek, ReadRecord put the
	/// data in buffer), the sheets' start positions, shared strings, and cell reads.
	/// </summary>
	internal class XlsStorage
	{
		private readonly byte[] stream;
		private int position;

		public byte[] buffer = new byte[0];
		public bool isLinkFilesMode;
		public XLBOUNDSHEET sheetList;
		public SharedString sharedString;
		public CellReadCtrl cellReadCtrl = new CellReadCtrl();
		public bool isBlank;
		public ushort[] xfno = new ushort[256];
		public int readLength;

		public XlsStorage(byte[] stream, HSSFWorkbook workbook)
		{
			this.stream = stream;
			uint sstCount = 0;
			XLBOUNDSHEET last = null;
			short type = 0, size = 0;
			Seek(0);
			while (ReadRecord(ref type, ref size) == 0)
			{
				if (type == 0x0085)
				{
					XLBOUNDSHEET b = new XLBOUNDSHEET();
					b.lbPlyPos = XlsBitConverter.ToInt32(buffer, 0);
					b.name = XlsShared.GetUniString(buffer, 7, 1, (buffer.Length > 7 && (buffer[7] & 1) != 0) ? buffer[6] * 2 : buffer[6]);
					if (last == null) sheetList = b; else last.next = b;
					last = b;
				}
				else if (type == 0x00FC)
				{
					sstCount = XlsBitConverter.ToUInt32(buffer, 4);
				}
				else if (type == 0x000A)
				{
					break;
				}
			}
			sharedString = new SharedString(workbook, sstCount);
		}

		public void Seek(int pos)
		{
			position = pos;
		}

		public int Position
		{
			get { return position; }
		}

		/// <summary>Reads the record at the current position into buffer; 0, or -1 at the end.</summary>
		public int ReadRecord(ref short type, ref short size)
		{
			if (position < 0 || position + 4 > stream.Length)
			{
				return -1;
			}
			type = (short)(stream[position] | (stream[position + 1] << 8));
			int len = stream[position + 2] | (stream[position + 3] << 8);
			if (position + 4 + len > stream.Length)
			{
				return -1;
			}
			size = (short)len;
			buffer = new byte[len];
			Array.Copy(stream, position + 4, buffer, 0, len);
			position += 4 + len;
			return 0;
		}

		public static double RKToDouble(int rk, ref bool abort)
		{
			abort = false;
			double d;
			if ((rk & 2) != 0)
			{
				d = rk >> 2;
			}
			else
			{
				long bits = ((long)(uint)(rk & ~3)) << 32;
				d = BitConverter.Int64BitsToDouble(bits);
			}
			if ((rk & 1) != 0)
			{
				d /= 100;
			}
			return d;
		}

		/// <summary>Value of one cell record in buffer: its type (0 blank, 2 number, 4 text); false for no cell record.</summary>
		private bool CellValue(short type, ref int x, ref int y, ref int xf, ref int cellType, ref int num, ref double dbl, ref string s)
		{
			bool abort = false;
			switch (type)
			{
				case 0x0201: BLANK bl = new BLANK(buffer); x = bl.col; y = bl.rw; xf = bl.ixfe; cellType = 0; return true;
				case 0x0203: NUMBER nu = new NUMBER(buffer); x = nu.col; y = nu.rw; xf = nu.ixfe; dbl = nu.num; num = (int)dbl; cellType = 2; return true;
				case 0x027E: RK rk = new RK(buffer); x = rk.col; y = rk.rw; xf = rk.rkrec.ixfe; dbl = RKToDouble(rk.rkrec.rk, ref abort); num = (int)dbl; cellType = 2; return true;
				case 0x00FD: LABELSST ls = new LABELSST(buffer); x = ls.col; y = ls.rw; xf = ls.ixfe; s = sharedString.GetString((int)ls.isst); cellType = 4; return true;
				case 0x0204: LABEL la = new LABEL(buffer); x = la.col; y = la.rw; xf = la.ixfe; s = XlsShared.GetUniString(la.rgch, 0, 1); cellType = 4; return true;
				case 0x0205: BOOLERR be = new BOOLERR(buffer); x = be.col; y = be.rw; xf = be.ixfe; s = be.fError == 0 ? (be.bBoolErr != 0 ? "TRUE" : "FALSE") : "#N/A"; cellType = 4; return true;
				case 0x0006:
					FORMULA fo = new FORMULA(buffer); x = fo.col; y = fo.rw; xf = fo.ixfe;
					if (XlsBitConverter.ToUInt16(buffer, 12) == 0xFFFF)
					{
						cellType = 4;
						s = "";
						if (buffer[6] == 0)
						{
							int save = position;
							short t = 0, z = 0;
							while (ReadRecord(ref t, ref z) == 0 && (t == 0x0221 || t == 0x0236 || t == 0x04BC)) { }
							if (t == 0x0207)
							{
								STRING sr = new STRING(buffer, 0);
								s = XlsShared.GetUniString(sr.rgch, 0, sr.grbit);
							}
							Seek(save);
						}
						else if (buffer[6] == 1)
						{
							s = buffer[8] != 0 ? "TRUE" : "FALSE";
						}
					}
					else
					{
						dbl = fo.num;
						num = (int)dbl;
						cellType = 2;
					}
					return true;
			}
			return false;
		}

		/// <summary>Finds cell (x, y) from position lenPtr of a sheet; 0 when found, -3 when not.</summary>
		public int GetCellData(int x, int y, ref int cellType, ref int num, ref double dbl, ref string s, int lenPtr)
		{
			short type = 0, size = 0;
			Seek(lenPtr);
			while (ReadRecord(ref type, ref size) == 0)
			{
				if (type == 0x000A) break;
				int cx = 0, cy = 0, xf = 0;
				if (CellValue(type, ref cx, ref cy, ref xf, ref cellType, ref num, ref dbl, ref s) && cx == x && cy == y)
				{
					return 0;
				}
			}
			cellType = -1;
			return -3;
		}

		/// <summary>Reads the next cell of a sheet from offset; returns the offset after it, or -1 at the sheet's end.</summary>
		public int GetReadBin(int sheetNo, ref int x, ref int y, ref int xfno, ref string s, ref int type, ref double dbl, ref int num, ref string formulaString, int offset, int lbPlyPos)
		{
			short id = 0, size = 0;
			Seek(offset < lbPlyPos ? lbPlyPos : offset);
			while (ReadRecord(ref id, ref size) == 0)
			{
				if (id == 0x000A) return -1;
				if (CellValue(id, ref x, ref y, ref xfno, ref type, ref num, ref dbl, ref s))
				{
					return position;
				}
			}
			return -1;
		}
	}

	/// <summary>One area a name refers to: ptg kind (58 cell, 59 range, 60/61 error), XTI index, cells.</summary>
	internal class OneArea
	{
		public int nameType;
		public int sheetNo;
		public int sx;
		public int sy;
		public int ex;
		public int ey;
	}

	/// <summary>A NAME record and the areas its formula refers to.</summary>
	internal class NameArea
	{
		public byte[] record;
		public List<OneArea> oneAreaList = new List<OneArea>();
	}

	/// <summary>The book's names with their areas.</summary>
	internal class NameInfo
	{
		private readonly HSSFWorkbook workbook;
		public List<NameArea> nameAreas = new List<NameArea>();

		public NameInfo(HSSFWorkbook workbook)
		{
			this.workbook = workbook;
		}

		/// <summary>Reads the areas of a NAME record (3-D references, tokens 0x3A/0x3B and their other classes).</summary>
		public void Add(byte[] record)
		{
			NameArea na = new NameArea();
			na.record = record;
			NAME n = new NAME(record);
			int nameBytes = (n.rgch.Length > 0 && (n.rgch[0] & 1) != 0) ? n.cch * 2 : n.cch;
			int p = 1 + nameBytes;
			int end = Math.Min(n.rgch.Length, p + n.cce);
			while (p < end)
			{
				int ptg = n.rgch[p] & 0x1F | 0x20;
				if (ptg == 0x3A && p + 7 <= end)
				{
					int row = XlsBitConverter.ToUInt16(n.rgch, p + 3), col = XlsBitConverter.ToUInt16(n.rgch, p + 5) & 0x3FFF;
					na.oneAreaList.Add(new OneArea { nameType = 58, sheetNo = XlsBitConverter.ToUInt16(n.rgch, p + 1), sx = col, sy = row, ex = col, ey = row });
					p += 7;
				}
				else if (ptg == 0x3B && p + 11 <= end)
				{
					na.oneAreaList.Add(new OneArea
					{
						nameType = 59,
						sheetNo = XlsBitConverter.ToUInt16(n.rgch, p + 1),
						sy = XlsBitConverter.ToUInt16(n.rgch, p + 3),
						ey = XlsBitConverter.ToUInt16(n.rgch, p + 5),
						sx = XlsBitConverter.ToUInt16(n.rgch, p + 7) & 0x3FFF,
						ex = XlsBitConverter.ToUInt16(n.rgch, p + 9) & 0x3FFF,
					});
					p += 11;
				}
				else if (ptg == 0x3C && p + 7 <= end)
				{
					na.oneAreaList.Add(new OneArea { nameType = 60, sheetNo = XlsBitConverter.ToUInt16(n.rgch, p + 1) });
					p += 7;
				}
				else if (ptg == 0x3D && p + 11 <= end)
				{
					na.oneAreaList.Add(new OneArea { nameType = 61, sheetNo = XlsBitConverter.ToUInt16(n.rgch, p + 1) });
					p += 11;
				}
				else
				{
					// other tokens (union, parentheses, memory areas) carry no area; step over known sizes
					switch (n.rgch[p])
					{
						case 0x10: case 0x15: p += 1; break;
						case 0x29: case 0x49: case 0x69: p += 3; break;
						case 0x26: case 0x46: case 0x66: p += 7; break;
						default: p = end; break;
					}
				}
			}
			nameAreas.Add(na);
		}

		/// <summary>Sheet number of an EXTERNSHEET (XTI) index, or -1.</summary>
		public int IndexToSheetNo(int xti)
		{
			try
			{
				return workbook.Workbook.GetFirstSheetIndexFromExternSheetIndex(xti);
			}
			catch (Exception)
			{
				return -1;
			}
		}

		/// <summary>
		/// Moves the name areas of sheetNo after deleting (delX columns from x, delY rows from y) or
		/// inserting (insX columns at x, insY rows at y) cells; an area wholly deleted becomes an error.
		/// </summary>
		public void ChangeAddress(int sheetNo, int x, int y, int delX, int delY, int insX, int insY, XlsCellStore data)
		{
			foreach (NameArea na in nameAreas)
			{
				foreach (OneArea a in na.oneAreaList)
				{
					if ((a.nameType != 58 && a.nameType != 59) || IndexToSheetNo(a.sheetNo) != sheetNo)
					{
						continue;
					}
					if (delY > 0)
					{
						if (a.sy >= y && a.ey < y + delY) { a.nameType = a.nameType == 58 ? 60 : 61; continue; }
						if (a.sy >= y + delY) a.sy -= delY; else if (a.sy >= y) a.sy = y;
						if (a.ey >= y + delY) a.ey -= delY; else if (a.ey >= y) a.ey = y - 1;
					}
					if (delX > 0)
					{
						if (a.sx >= x && a.ex < x + delX) { a.nameType = a.nameType == 58 ? 60 : 61; continue; }
						if (a.sx >= x + delX) a.sx -= delX; else if (a.sx >= x) a.sx = x;
						if (a.ex >= x + delX) a.ex -= delX; else if (a.ex >= x) a.ex = x - 1;
					}
					if (insY > 0)
					{
						if (a.sy >= y) a.sy += insY;
						if (a.ey >= y) a.ey += insY;
					}
					if (insX > 0)
					{
						if (a.sx >= x) a.sx += insX;
						if (a.ex >= x) a.ex += insX;
					}
				}
			}
		}
	}

	/// <summary>
	/// A book at BIFF level, made from an NPOI workbook's Workbook stream. In read mode the sheets are
	/// read from the stream as they lie; otherwise each sheet's records are loaded into lists
	/// (XlsSheetData) that can be changed.
	/// </summary>
	internal class XlsBookData : XlsDisposable
	{
		public HSSFWorkbook workbook;
		public XlsStorage baseXlsStorage;
		public bool isReadMode;
		public int maxSheet;
		public int currentSheetNo;
		public XlsList name = new XlsList();
		public XlsList nameEx = new XlsList();
		public XlsList nameXTI = new XlsList();
		public NameInfo nameInfo;
		public XlsSheetData[] xlsSheetData;
		public int colOffset2;
		public short colSheetNo2 = -1;

		public XlsBookData(HSSFWorkbook workbook, bool readMode)
		{
			this.workbook = workbook;
			isReadMode = readMode;
			baseXlsStorage = new XlsStorage(workbook.GetBytes(), workbook);
			nameInfo = new NameInfo(workbook);
			short type = 0, size = 0;
			baseXlsStorage.Seek(0);
			while (baseXlsStorage.ReadRecord(ref type, ref size) == 0)
			{
				if (type == 0x000A) break;
				if (type == 0x0018)
				{
					name.Append(type, size, baseXlsStorage.buffer);
					nameInfo.Add(baseXlsStorage.buffer);
				}
				else if (type == 0x01AE || type == 0x0023)
				{
					nameEx.Append(type, size, baseXlsStorage.buffer);
				}
				else if (type == 0x0017)
				{
					int count = XlsBitConverter.ToUInt16(baseXlsStorage.buffer, 0);
					for (int i = 0; i < count; i++)
					{
						byte[] xti = new byte[6];
						Array.Copy(baseXlsStorage.buffer, 2 + i * 6, xti, 0, Math.Min(6, baseXlsStorage.buffer.Length - 2 - i * 6));
						nameXTI.Append(type, 6, xti);
					}
				}
			}
			maxSheet = workbook.NumberOfSheets;
			xlsSheetData = new XlsSheetData[maxSheet];
			for (int i = 0; i < maxSheet; i++)
			{
				xlsSheetData[i] = new XlsSheetData(this, i);
			}
		}

		protected override void Dispose(bool disposing)
		{
			xlsSheetData = null;
			baseXlsStorage = null;
			base.Dispose(disposing);
		}

		/// <summary>Position of the BOF record of sheet sheetNo in the Workbook stream, or -1.</summary>
		public int GetStartPos(int sheetNo)
		{
			XLBOUNDSHEET p = baseXlsStorage.sheetList;
			for (int i = 0; p != null && i < sheetNo; i++)
			{
				p = p.next;
			}
			return p == null ? -1 : p.lbPlyPos;
		}

		/// <summary>Where reads for row y start: the current sheet's start.</summary>
		public int GetRowOffset(int y)
		{
			return GetStartPos(currentSheetNo);
		}

		/// <summary>EXTERNSHEET index of sheetNo (made when it is missing).</summary>
		public int RefTableAccess(int sheetNo, bool readOnly)
		{
			return workbook.Workbook.CheckExternSheet(sheetNo);
		}

		/// <summary>Font number of attribute (XF) ixfe, or -1.</summary>
		public int GetCellFntNo(short ixfe)
		{
			if (ixfe < 0 || ixfe >= workbook.NumCellStyles) return -1;
			return workbook.GetCellStyleAt(ixfe).FontIndex;
		}

		/// <summary>Font fno: name, points, colour index (64 automatic), style (bit0 bold, bit1 italic, bit2 strike), underline (0-4); 1, or -1.</summary>
		public int GetCellFont(int fno, ref string fontName, ref double fontPoint, ref int color, ref int style, ref int underLine)
		{
			try
			{
				JalvoRia.VBReport.SheetRead.IndexedFont(workbook.GetFontAt((short)fno), ref fontName, ref fontPoint, ref color, ref style, ref underLine);
				return 1;
			}
			catch (Exception)
			{
				return -1;
			}
		}
	}
}
