using System;
using System.Collections.Generic;
using JalvoRia.VBReport;

namespace JalvoRia.Xls
{
	/// <summary>Packed cell place (row &lt;&lt; 8 | column) bounding the used cells.</summary>
	internal class XlsPoint
	{
		public int value;
	}

	/// <summary>
	/// The part of XlsSheetData that holds a sheet's BIFF records: cells (data), column records
	/// (colWidth), merged ranges (mergeCell), page breaks, data validations (dv) and the records after
	/// the cells (end: conditional formats, hyperlinks and the rest), plus the sheet's variable names.
	/// </summary>
	internal partial class XlsSheetData
	{
		internal XlsBookData xlsBookData;
		internal XlsVarName xlsVarName = new XlsVarName();
		internal XlsCellStore data = new XlsCellStore();
		internal XlsList colWidth = new XlsList();
		internal XlsList mergeCell = new XlsList();
		internal XlsList dv = new XlsList();
		internal XlsList end = new XlsList();
		internal XlsBreakList pageRowBreak = new XlsBreakList();
		internal XlsBreakList pageColBreak = new XlsBreakList();
		internal XlsPoint sPoint = new XlsPoint();
		internal XlsPoint ePoint = new XlsPoint();
		internal MERGECELL MERGECELL = new MERGECELL();
		internal List<ConditionalFormatting> conditionalFormattings;
		internal List<Hyperlink> hyperlinks;

		/// <summary>A sheet known only by its variable names (for GetVarNameInfo).</summary>
		internal XlsSheetData(XlsVarName varName)
		{
			xlsVarName = varName ?? new XlsVarName();
		}

		/// <summary>Sheet sheetNo of book; outside read mode its records are loaded into the lists.</summary>
		internal XlsSheetData(XlsBookData book, int sheetNo)
		{
			xlsBookData = book;
			if (book.isReadMode)
			{
				return;
			}
			XlsStorage st = book.baseXlsStorage;
			int pos = book.GetStartPos(sheetNo);
			if (pos < 0)
			{
				return;
			}
			st.Seek(pos);
			short type = 0, size = 0;
			int depth = 0;
			bool cellsSeen = false;
			XlsListNode lastFormula = null;
			while (st.ReadRecord(ref type, ref size) == 0)
			{
				byte[] b = st.buffer;
				if (type == 0x0809)
				{
					depth++;
					continue;
				}
				if (type == 0x000A)
				{
					if (--depth <= 0) break;
					continue;
				}
				if (depth > 1)
				{
					continue;
				}
				if (lastFormula != null && (type == 0x0207 || type == 0x0221 || type == 0x0236 || type == 0x04BC))
				{
					// keep a formula's STRING (and shared/array/table) records after its own part
					byte[] nb = new byte[lastFormula.buffer.Length + 4 + b.Length];
					Array.Copy(lastFormula.buffer, nb, lastFormula.buffer.Length);
					int at = lastFormula.buffer.Length;
					nb[at] = (byte)type; nb[at + 1] = (byte)(type >> 8);
					nb[at + 2] = (byte)size; nb[at + 3] = (byte)(size >> 8);
					Array.Copy(b, 0, nb, at + 4, b.Length);
					lastFormula.buffer = nb;
					lastFormula.len = (short)Math.Min(short.MaxValue, nb.Length);
					continue;
				}
				lastFormula = null;
				switch (type)
				{
					case 0x0200: // DIMENSIONS
						int rwMic = XlsBitConverter.ToInt32(b, 0), rwMac = XlsBitConverter.ToInt32(b, 4);
						int colMic = XlsBitConverter.ToUInt16(b, 8), colMac = XlsBitConverter.ToUInt16(b, 10);
						sPoint.value = (rwMic << 8) | colMic;
						ePoint.value = (Math.Max(rwMac - 1, 0) << 8) | Math.Max(colMac - 1, 0);
						break;
					case 0x007D: // COLINFO
						colWidth.Append(type, size, b);
						break;
					case 0x00E5: // MERGECELLS
						int n = XlsBitConverter.ToUInt16(b, 0);
						for (int i = 0; i < n && 2 + i * 8 + 8 <= b.Length; i++)
						{
							byte[] m = new byte[8];
							Array.Copy(b, 2 + i * 8, m, 0, 8);
							mergeCell.Append(229, 8, m);
						}
						break;
					case 0x001B: // HORIZONTALPAGEBREAKS
					case 0x001A: // VERTICALPAGEBREAKS
						int cnt = XlsBitConverter.ToUInt16(b, 0);
						for (int i = 0; i < cnt; i++)
						{
							ushort v = XlsBitConverter.ToUInt16(b, 2 + i * 6);
							(type == 0x001B ? pageRowBreak : pageColBreak).Add(v);
						}
						break;
					case 0x01B2: // DVAL
					case 0x01BE: // DV
						dv.Append(type, size, b);
						break;
					case 0x00BD: // MULRK: one RK per cell
						{
							int rw = XlsBitConverter.ToUInt16(b, 0), col = XlsBitConverter.ToUInt16(b, 2);
							int count = (b.Length - 6) / 6;
							for (int i = 0; i < count; i++)
							{
								byte[] r = new byte[10];
								Array.Copy(b, 0, r, 0, 2);
								Array.Copy(BitConverter.GetBytes((ushort)(col + i)), 0, r, 2, 2);
								Array.Copy(b, 4 + i * 6, r, 4, 6);
								data.Append(0x027E, 10, r);
							}
							cellsSeen = true;
						}
						break;
					case 0x00BE: // MULBLANK: one BLANK per cell
						{
							MULBLANK mb = new MULBLANK(b);
							int count = Math.Max(0, mb.rgixfe.Length - 1);
							for (int i = 0; i < count; i++)
							{
								byte[] r = new byte[6];
								Array.Copy(BitConverter.GetBytes(mb.rw), 0, r, 0, 2);
								Array.Copy(BitConverter.GetBytes((ushort)(mb.colFirst + i)), 0, r, 2, 2);
								Array.Copy(BitConverter.GetBytes(mb.rgixfe[i]), 0, r, 4, 2);
								data.Append(0x0201, 6, r);
							}
							cellsSeen = true;
						}
						break;
					case 0x0201: case 0x0203: case 0x0204: case 0x0205: case 0x00FD: case 0x027E: case 0x00D6:
						data.Append(type, size, b);
						cellsSeen = true;
						break;
					case 0x0006: // FORMULA
						data.Append(type, size, b);
						lastFormula = data.appendNode;
						cellsSeen = true;
						break;
					case 0x0208: // ROW
					case 0x00D7: // DBCELL
						break;
					default:
						if (cellsSeen)
						{
							end.Append(type, size, b);
						}
						break;
				}
			}
			pageRowBreak.Sort();
			pageColBreak.Sort();
			// the cell records come row by row; keep them sorted by row, then column
			List<XlsListNode> cells = new List<XlsListNode>(data.Nodes());
			data = new XlsCellStore();
			foreach (XlsListNode c in cells)
			{
				data.AppendNode(c);
			}
			foreach (XlsListNode c in data.Nodes())
			{
				if (c.id == 0x0006 && c.buffer.Length > c.slen)
				{
					continue;
				}
				if (c.id == 0x00FD || c.id == 0x0204)
				{
					string s = c.id == 0x00FD ? book.baseXlsStorage.sharedString.GetString(XlsBitConverter.ToInt32(c.buffer, 6))
						: XlsShared.GetUniString(new LABEL(c.buffer).rgch, 0, 1);
					if (s != null && s.StartsWith("**", StringComparison.Ordinal) && s.Length > 2)
					{
						xlsVarName.Add(s.Trim(), XlsBitConverter.ToUInt16(c.buffer, 2), XlsBitConverter.ToUInt16(c.buffer, 0), XlsBitConverter.ToUInt16(c.buffer, 4));
					}
				}
			}
			xlsVarName.Sort();
		}

		/// <summary>The record of cell (x, y); len is the place of its XF number in it. Null when missing.</summary>
		internal byte[] GetXfAddr(int x, int y, ref int len)
		{
			short type = 0;
			byte[] b = null;
			short md = -1;
			int addr = -1;
			if (data.CellDataGet(x, y, ref type, ref b, ref md, ref addr) != 0)
			{
				len = -1;
				return null;
			}
			len = 4;
			return b;
		}
	}
}
