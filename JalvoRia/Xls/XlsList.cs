using System;
using System.Collections.Generic;

namespace JalvoRia.Xls
{
	/// <summary>A BIFF record in a list: id, data length, data; slen is the length of the record's own part.</summary>
	internal class XlsListNode
	{
		public short id;
		public short len;
		public int slen;
		public byte[] buffer;
		public XlsListNode next;
	}

	/// <summary>
	/// A singly linked list of BIFF records with a read cursor: Top() starts it, Read() steps it.
	/// nowNode is the record read last, prevNode the one before it, nextNode the one Read gives next.
	/// </summary>
	internal class XlsList
	{
		public XlsListNode firstNode;
		public XlsListNode nowNode;
		public XlsListNode nextNode;
		public XlsListNode prevNode;
		public XlsListNode appendNode;
		public int dataCount;

		public void Top()
		{
			nowNode = null;
			prevNode = null;
			nextNode = firstNode;
		}

		/// <summary>Reads the next record; 0, or -1 at the end.</summary>
		public int Read(ref short type, ref short size, ref byte[] buffer)
		{
			if (nextNode == null)
			{
				return -1;
			}
			prevNode = nowNode;
			nowNode = nextNode;
			nextNode = nowNode.next;
			type = nowNode.id;
			size = nowNode.len;
			buffer = nowNode.buffer;
			return 0;
		}

		/// <summary>Reads in list order, which the lists keep sorted (by column, or row then column).</summary>
		public int SortedRead(ref short type, ref short size, ref byte[] buffer, int mode)
		{
			return Read(ref type, ref size, ref buffer);
		}

		private static XlsListNode NewNode(short type, short size, byte[] data)
		{
			byte[] b = new byte[Math.Max(0, (int)size)];
			if (data != null)
			{
				Array.Copy(data, 0, b, 0, Math.Min(b.Length, data.Length));
			}
			return new XlsListNode { id = type, len = size, slen = size, buffer = b };
		}

		/// <summary>Inserts a record after node (at the head for null); it becomes nowNode.</summary>
		public void Add(XlsListNode after, short type, short size, byte[] data)
		{
			XlsListNode n = NewNode(type, size, data);
			if (after == null)
			{
				n.next = firstNode;
				firstNode = n;
			}
			else
			{
				n.next = after.next;
				after.next = n;
			}
			if (appendNode == after && n.next == null)
			{
				appendNode = n;
			}
			nowNode = n;
			nextNode = n.next;
			dataCount++;
		}

		/// <summary>Adds a record at the end.</summary>
		public void Append(short type, short size, byte[] data)
		{
			XlsListNode last = appendNode;
			if (last == null || last.next != null)
			{
				last = firstNode;
				while (last != null && last.next != null)
				{
					last = last.next;
				}
			}
			XlsListNode n = NewNode(type, size, data);
			if (last == null)
			{
				firstNode = n;
			}
			else
			{
				last.next = n;
			}
			appendNode = n;
			dataCount++;
		}

		/// <summary>Appends a node as it is (its buffer may hold following records past slen).</summary>
		public void AppendNode(XlsListNode n)
		{
			n.next = null;
			Append(0, 0, null);
			XlsListNode last = appendNode;
			last.id = n.id;
			last.len = n.len;
			last.slen = n.slen;
			last.buffer = n.buffer;
		}

		/// <summary>Removes node (prev: the node before it, null at the head); nowNode becomes prev.</summary>
		public void DeleteRecord(XlsListNode node, XlsListNode prev)
		{
			if (node == null)
			{
				return;
			}
			if (prev == null)
			{
				firstNode = node.next;
			}
			else
			{
				prev.next = node.next;
			}
			if (appendNode == node)
			{
				appendNode = prev;
			}
			nowNode = prev;
			nextNode = node.next;
			dataCount--;
		}

		public IEnumerable<XlsListNode> Nodes()
		{
			for (XlsListNode n = firstNode; n != null; n = n.next)
			{
				yield return n;
			}
		}
	}

	/// <summary>Page breaks of a sheet, sorted.</summary>
	internal class XlsBreakList : List<ushort>
	{
		/// <summary>True when value is a break; index is its place, or where it would go.</summary>
		public bool Search(ushort value, ref int index)
		{
			int i = BinarySearch(value);
			if (i >= 0)
			{
				index = i;
				return true;
			}
			index = ~i;
			return false;
		}

		public int GetData(int index)
		{
			return this[index];
		}
	}

	/// <summary>
	/// The cell records of a sheet, sorted by row then column, one cell per record (the row is the
	/// first word of each, the column the second). A FORMULA keeps its STRING result after slen.
	/// Row, column and block operations move, copy, clear and paste them; a copy to -1 only takes
	/// the records to the clipboard, which a paste puts down.
	/// </summary>
	internal class XlsCellStore : XlsList
	{
		private const int MaxRow = 65535;
		private const int MaxCol = 255;
		private List<XlsListNode> clip = new List<XlsListNode>();

		private static int Row(XlsListNode n) { return XlsBitConverter.ToUInt16(n.buffer, 0); }
		private static int Col(XlsListNode n) { return XlsBitConverter.ToUInt16(n.buffer, 2); }

		private static void SetPos(XlsListNode n, int row, int col)
		{
			n.buffer[0] = (byte)row;
			n.buffer[1] = (byte)(row >> 8);
			n.buffer[2] = (byte)col;
			n.buffer[3] = (byte)(col >> 8);
		}

		private static XlsListNode Clone(XlsListNode n)
		{
			return new XlsListNode { id = n.id, len = n.len, slen = n.slen, buffer = (byte[])n.buffer.Clone() };
		}

		private List<XlsListNode> All()
		{
			return new List<XlsListNode>(Nodes());
		}

		/// <summary>Rebuilds the list from nodes, sorted by row and column, one record per cell.</summary>
		private void Rebuild(List<XlsListNode> nodes)
		{
			nodes.RemoveAll(n => Row(n) > MaxRow || Col(n) > MaxCol);
			nodes.Sort((a, b) => Row(a) != Row(b) ? Row(a) - Row(b) : Col(a) - Col(b));
			firstNode = appendNode = null;
			dataCount = 0;
			XlsListNode last = null;
			foreach (XlsListNode n in nodes)
			{
				if (last != null && Row(last) == Row(n) && Col(last) == Col(n))
				{
					// a later record for the same cell replaces the earlier one
					last.id = n.id; last.len = n.len; last.slen = n.slen; last.buffer = n.buffer;
					continue;
				}
				n.next = null;
				if (last == null) firstNode = n; else last.next = n;
				last = n;
				dataCount++;
			}
			appendNode = last;
			Top();
		}

		/// <summary>Adds a cell record in its sorted place.</summary>
		public void AddCell(XlsListNode n)
		{
			List<XlsListNode> nodes = All();
			nodes.Add(n);
			Rebuild(nodes);
		}

		public int RowDelete(int y)
		{
			List<XlsListNode> nodes = All();
			nodes.RemoveAll(n => Row(n) == y);
			foreach (XlsListNode n in nodes) if (Row(n) > y) SetPos(n, Row(n) - 1, Col(n));
			Rebuild(nodes);
			return 0;
		}

		public int RowClear(int y)
		{
			return BlockClear(0, y, MaxCol + 1, 1);
		}

		public int RowInsert(int y)
		{
			List<XlsListNode> nodes = All();
			foreach (XlsListNode n in nodes) if (Row(n) >= y) SetPos(n, Row(n) + 1, Col(n));
			Rebuild(nodes);
			return 0;
		}

		public int RowCopy(int sy, int dy)
		{
			return BlockCopy(0, sy, MaxCol + 1, 1, dy < 0 ? -1 : 0, dy);
		}

		/// <summary>Copies count rows from sy of another sheet's store to dy of this one.</summary>
		public int RowCopyEx(int sy, int count, XlsCellStore source, int dy)
		{
			if (source == null || count < 1) return -1;
			clip = new List<XlsListNode>();
			foreach (XlsListNode n in source.Nodes())
			{
				if (Row(n) >= sy && Row(n) < sy + count)
				{
					XlsListNode c = Clone(n);
					SetPos(c, Row(n) - sy, Col(n));
					clip.Add(c);
				}
			}
			return dy < 0 ? 0 : PasteClip(0, dy, MaxCol + 1, count);
		}

		public int RowPaste(int dy)
		{
			int rows = 0;
			foreach (XlsListNode n in clip) rows = Math.Max(rows, Row(n) + 1);
			return PasteClip(0, dy, MaxCol + 1, Math.Max(rows, 1));
		}

		public int BlockClear(int sx, int sy, int dxCount, int dyCount)
		{
			if (dxCount < 1 || dyCount < 1) return -1;
			List<XlsListNode> nodes = All();
			nodes.RemoveAll(n => Row(n) >= sy && Row(n) < sy + dyCount && Col(n) >= sx && Col(n) < sx + dxCount);
			Rebuild(nodes);
			return 0;
		}

		public int BlockCopy(int sx, int sy, int dxCount, int dyCount, int dx, int dy)
		{
			if (dxCount < 1 || dyCount < 1) return -1;
			clip = new List<XlsListNode>();
			foreach (XlsListNode n in Nodes())
			{
				if (Row(n) >= sy && Row(n) < sy + dyCount && Col(n) >= sx && Col(n) < sx + dxCount)
				{
					XlsListNode c = Clone(n);
					SetPos(c, Row(n) - sy, Col(n) - sx);
					clip.Add(c);
				}
			}
			if (dx < 0 || dy < 0) return 0;
			return PasteClip(dx, dy, dxCount, dyCount);
		}

		public int BlockPaste(int dx, int dy, XlsCellStore source)
		{
			int cols = 0, rows = 0;
			foreach (XlsListNode n in clip)
			{
				cols = Math.Max(cols, Col(n) + 1);
				rows = Math.Max(rows, Row(n) + 1);
			}
			return PasteClip(dx, dy, Math.Max(cols, 1), Math.Max(rows, 1));
		}

		/// <summary>Clears the target block, then puts the clipboard's records down at (dx, dy).</summary>
		private int PasteClip(int dx, int dy, int cols, int rows)
		{
			if (dx < 0 || dy < 0) return -1;
			List<XlsListNode> nodes = All();
			nodes.RemoveAll(n => Row(n) >= dy && Row(n) < dy + rows && Col(n) >= dx && Col(n) < dx + cols);
			foreach (XlsListNode c in clip)
			{
				XlsListNode n = Clone(c);
				SetPos(n, Row(c) + dy, Col(c) + dx);
				nodes.Add(n);
			}
			Rebuild(nodes);
			return 0;
		}

		public int ColumnDelete(int sx, int count)
		{
			if (count < 1) return -1;
			List<XlsListNode> nodes = All();
			nodes.RemoveAll(n => Col(n) >= sx && Col(n) < sx + count);
			foreach (XlsListNode n in nodes) if (Col(n) >= sx + count) SetPos(n, Row(n), Col(n) - count);
			Rebuild(nodes);
			return 0;
		}

		public int ColumnClear(int sx, int count)
		{
			return BlockClear(sx, 0, count, MaxRow + 1);
		}

		public int ColumnInsert(int sx, int count)
		{
			if (count < 1) return -1;
			List<XlsListNode> nodes = All();
			foreach (XlsListNode n in nodes) if (Col(n) >= sx) SetPos(n, Row(n), Col(n) + count);
			Rebuild(nodes);
			return 0;
		}

		public int ColumnCopy(int sx, int dx)
		{
			return BlockCopy(sx, 0, 1, MaxRow + 1, dx, dx < 0 ? -1 : 0);
		}

		public int ColumnPaste(int dx)
		{
			int rows = 0;
			foreach (XlsListNode n in clip) rows = Math.Max(rows, Row(n) + 1);
			return PasteClip(dx, 0, 1, Math.Max(rows, 1));
		}

		private XlsListNode Find(int x, int y)
		{
			foreach (XlsListNode n in Nodes())
			{
				int r = Row(n);
				if (r > y) break;
				if (r == y && Col(n) == x) return n;
			}
			return null;
		}

		/// <summary>The record of cell (x, y): its id, data and XF number (md); -1 in md when missing.</summary>
		public int CellDataGet(int x, int y, ref short type, ref byte[] b, ref short md, ref int formulaAddrs)
		{
			XlsListNode n = Find(x, y);
			if (n == null)
			{
				md = -1;
				return -1;
			}
			type = n.id;
			b = n.buffer;
			md = XlsBitConverter.ToInt16(n.buffer, 4);
			formulaAddrs = n.id == 0x0006 ? n.slen : -1;
			return 0;
		}

		/// <summary>
		/// The value of cell (x, y): -1 none, 0 blank, 2 number (dbl), 4 shared string (buf: its index),
		/// 5 text (buf: count word, flag byte, characters), 6 text (buf: flag byte, characters). A formula
		/// gives its result and its text in formulaString.
		/// </summary>
		public int CellDataGetEx(int x, int y, ref int num, ref double dbl, ref byte[] buf, ref short xfno, ref string formulaString, XlsBookData book)
		{
			XlsListNode n = Find(x, y);
			if (n == null) return -1;
			byte[] b = n.buffer;
			xfno = XlsBitConverter.ToInt16(b, 4);
			switch (n.id & 0xFF)
			{
				case 0x01:
					return 0;
				case 0x03:
					dbl = new NUMBER(b).num;
					num = (int)dbl;
					return 2;
				case 0x7E:
					bool abort = false;
					dbl = XlsStorage.RKToDouble(new RK(b).rkrec.rk, ref abort);
					num = (int)dbl;
					return 2;
				case 0xFD:
					buf = BitConverter.GetBytes((int)new LABELSST(b).isst);
					return 4;
				case 0x04:
				case 0xD6:
					buf = new LABEL(b).rgch;
					return 6;
				case 0x05:
					BOOLERR be = new BOOLERR(b);
					buf = new byte[] { 0, 0, 0 };
					string t = be.fError == 0 ? (be.bBoolErr != 0 ? "TRUE" : "FALSE") : "#N/A";
					buf = new byte[3 + t.Length];
					buf[0] = (byte)t.Length;
					for (int i = 0; i < t.Length; i++) buf[3 + i] = (byte)t[i];
					return 5;
				case 0x06:
					formulaString = ParseFormula.FormulaToString(n.id, b, book);
					if (XlsBitConverter.ToUInt16(b, 12) == 0xFFFF)
					{
						if (b[6] == 0 && n.slen + 4 < b.Length)
						{
							int at = n.slen;
							while (at + 4 <= b.Length && XlsBitConverter.ToUInt16(b, at) != 0x0207)
							{
								at += 4 + XlsBitConverter.ToUInt16(b, at + 2);
							}
							if (at + 6 <= b.Length)
							{
								STRING sr = new STRING(b, at + 4);
								buf = new byte[2 + sr.rgch.Length];
								Array.Copy(b, at + 4, buf, 0, 2);
								Array.Copy(sr.rgch, 0, buf, 2, sr.rgch.Length);
								return 5;
							}
						}
						return -1;
					}
					dbl = new FORMULA(b).num;
					num = (int)dbl;
					return 2;
				default:
					return -1;
			}
		}
	}
}
