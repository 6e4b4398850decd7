/*
 * Reads and edits per-sheet settings of the current sheet: defined names pointing at one or two
 * cell ranges, row and column page breaks, merged ranges, data-validation rules and conditional
 * formats. Most methods branch on xlsBookData.isReadMode. When it is false they work on in-memory
 * lists (name, pageRowBreak, pageColBreak, mergeCell, dv, end). When it is true they seek
 * baseXlsStorage to the current sheet's start and scan records until a stop type. Every method
 * first checks that the book and its storage exist, and otherwise returns an error code, zero or
 * null. Ranges travel as Rectangle values whose X, Y, Width and Height carry start column, start
 * row, end column and end row, not a size.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using JalvoRia.VBReport;

namespace JalvoRia.Xls
{
	internal partial class XlsSheetData : XlsDisposable
	{
		/// <summary>
		/// Builds a sheet-scoped type 24 name record whose formula refers to one cell, one area or
		/// two areas of the current sheet, and replaces any existing name with the same key.
		/// Returns 0 or a negative error code. Passing -1 for all of sx, sy, ex and ey adds
		/// nothing, so the call only deletes matching names.
		/// </summary>
		internal int SetName(int sx, int sy, int ex, int ey,
			int specialOption, string name,
			int sx2, int sy2, int ex2, int ey2)
		{
			//エラー対処 Temporaryブック, Sheet対応
			if (xlsBookData == null || xlsBookData.baseXlsStorage == null)
				return (int)RetNum.ERR_FILENOTOPEN;

			byte[] tmp = null;

			// Link-files mode is refused with -34 before anything is changed.
			if (xlsBookData.baseXlsStorage.isLinkFilesMode)
				return -34;
			// 外部参照リストが空だった
			if (xlsBookData.nameXTI.dataCount == 0)
			{
				// 外部参照WORKBOOKを追加する
				tmp = new byte[4];
				// The 4-byte type 430 record holds the sheet count as a ushort followed by the
				// constant 1025; it is appended only while nameXTI reports no data.
				Array.Copy(BitConverter.GetBytes((ushort)xlsBookData.maxSheet), 0, tmp, 0, 2);
				Array.Copy(BitConverter.GetBytes((ushort)1025), 0, tmp, 2, 2);
				xlsBookData.nameEx.Append(430, 4, tmp);
			}

			// セルリンクがあるか？
			bool flg1 = true;
			// All four values equal to -1 means no range; flg1 then stays false and no record is
			// added later.
			if (sx == ex && sy == ey && sx == sy && sx == -1)
				flg1 = false;
			else
			{
				// A -1 end collapses to the start, and reversed corners are swapped; for example
				// sx=5, sy=3, ex=2, ey=-1 becomes columns 2..5 on row 3.
				if (ey == -1) ey = sy;
				if (ex == -1) ex = sx;
				if (sx > ex)
				{
					int e = sx;
					sx = ex;
					ex = e;
				}
				if (sy > ey)
				{
					int e = sy;
					sy = ey;
					ey = e;
				}

				// エラー処理
				if (sy < 0 || ey > XlsShared.XLS_MAXROW)
					return -32;
				// Columns are accepted up to 256 and rows up to XlsShared.XLS_MAXROW; anything
				// outside returns -32 before any list is touched.
				if (sx < 0 || ex > 256)
					return -32;

			}
			// セルリンク２があるか？
			bool flg2 = true;
			// The second range follows the same rules; when present it turns the formula into two
			// areas, unless the first range is a single cell.
			if (sx2 == ex2 && sy2 == ey2 && sx2 == sy2 && sx2 == -1)
				flg2 = false;
			else
			{
				if (ey2 == -1) ey2 = sy2;
				if (ex2 == -1) ex2 = sx2;
				if (sx2 > ex2)
				{
					int e = sx2;
					sx2 = ex2;
					ex2 = e;
				}
				if (sy2 > ey2)
				{
					int e = sy2;
					sy2 = ey2;
					ey2 = e;
				}

				// エラー処理
				if (sy2 < 0 || ey2 > XlsShared.XLS_MAXROW)
					return -32;
				if (sx2 < 0 || ex2 > 256)
					return -32;

			}

			// The value returned here is written as the sheet reference in every cell or area
			// token below.
			int rk = xlsBookData.RefTableAccess(xlsBookData.currentSheetNo, false);

			// レコードのデータ部NAME作成
			int pos;
			NAME name1 = new NAME();
			// A nonzero specialOption stores a one-character name whose byte is the option's low 8
			// bits, with flag byte 0; pos is 1, the index of that last name byte.
			if (specialOption != 0)
			{
				pos = 1;
				name1.grbit = 32;
				if (name1.rgch == null) name1.rgch = new byte[32];
				name1.rgch[0] = 0;
				name1.cch = 1;
				name1.rgch[1] = (byte)(specialOption & 0xff);
			}
			else
			{
				// Otherwise rgch[0] receives the encoded string's flag byte and the encoded bytes
				// follow from index 1, so pos = tmp.Length is again the index of the last name
				// byte.
				BiffString biffString = new BiffString();
				tmp = XlsShared.SetString(name, ref biffString);
				// The 32 spare bytes cover the largest formula, which ends 26 bytes past the name
				// at pos + 1 + 0x19.
				if (name1.rgch == null || name1.rgch.Length < tmp.Length) name1.rgch = new byte[tmp.Length + 32];
				name1.rgch[0] = biffString.grbit;
				name1.cch = (byte)biffString.cch;
				Array.Copy(tmp, 0, name1.rgch, 1, tmp.Length);
				pos = tmp.Length;
			}
			if (name1.cch > 0xff) return -34;

			// itab is the current sheet number plus one; together with grbit, cch and the name
			// bytes it forms the key used to find duplicates below.
			name1.itab = (ushort)(xlsBookData.currentSheetNo + 1);

			// pos1 is the first formula byte, directly after the name.
			int pos1 = pos + 1;
			// A single first cell wins even when a second range was given: token 58, sheet
			// reference, row and column, 7 bytes.
			if (sx == ex && sy == ey)
			{
				name1.cce = 2 + 1 + 2 + 2;
				name1.rgch[pos1 + 0] = 58;
				Array.Copy(BitConverter.GetBytes((ushort)rk), 0, name1.rgch, pos1 + 1, 2);
				Array.Copy(BitConverter.GetBytes((ushort)sy), 0, name1.rgch, pos1 + 3, 2);
				Array.Copy(BitConverter.GetBytes((ushort)sx), 0, name1.rgch, pos1 + 5, 2);
			}
			else if (flg2 == false)
			{
				// One area: token 59, sheet reference, first and last row, first and last column,
				// 11 bytes.
				name1.cce = 1 + 2 + 2 + 2 + 2 + 2;
				name1.rgch[pos1] = 59;
				Array.Copy(BitConverter.GetBytes((ushort)rk), 0, name1.rgch, pos1 + 1, 2);
				Array.Copy(BitConverter.GetBytes((ushort)sy), 0, name1.rgch, pos1 + 3, 2);
				Array.Copy(BitConverter.GetBytes((ushort)ey), 0, name1.rgch, pos1 + 5, 2);
				Array.Copy(BitConverter.GetBytes((ushort)sx), 0, name1.rgch, pos1 + 7, 2);
				Array.Copy(BitConverter.GetBytes((ushort)ex), 0, name1.rgch, pos1 + 9, 2);
			}
			else
			{
				// Two areas: a 3-byte header, two 11-byte area tokens and a trailing byte 0x10, 26
				// bytes in all.
				name1.cce = 3
					+ (1 + 2 + 2 + 2 + 2 + 2)
					+ (1 + 2 + 2 + 2 + 2 + 2) + 1;

				name1.rgch[pos1] = 41;
				// 0x17 is 23, the byte count from pos1 + 3 through pos1 + 0x19, that is both areas
				// plus the trailing byte.
				name1.rgch[pos1 + 1] = 0x17;
				name1.rgch[pos1 + 3] = 59;
				Array.Copy(BitConverter.GetBytes((ushort)rk), 0, name1.rgch, pos1 + 4, 2);
				Array.Copy(BitConverter.GetBytes((ushort)sy), 0, name1.rgch, pos1 + 6, 2);
				Array.Copy(BitConverter.GetBytes((ushort)ey), 0, name1.rgch, pos1 + 8, 2);
				Array.Copy(BitConverter.GetBytes((ushort)sx), 0, name1.rgch, pos1 + 10, 2);
				Array.Copy(BitConverter.GetBytes((ushort)ex), 0, name1.rgch, pos1 + 12, 2);

				name1.rgch[pos1 + 0xE] = 59;
				Array.Copy(BitConverter.GetBytes((ushort)rk), 0, name1.rgch, pos1 + 0xF, 2);
				Array.Copy(BitConverter.GetBytes((ushort)sy2), 0, name1.rgch, pos1 + 0x11, 2);
				Array.Copy(BitConverter.GetBytes((ushort)ey2), 0, name1.rgch, pos1 + 0x13, 2);
				Array.Copy(BitConverter.GetBytes((ushort)sx2), 0, name1.rgch, pos1 + 0x15, 2);
				Array.Copy(BitConverter.GetBytes((ushort)ex2), 0, name1.rgch, pos1 + 0x17, 2);

				name1.rgch[pos1 + 0x19] = 0x10;
			}

			// Record length is 15 + pos + cce; a special option pointing at one cell gives 15 + 1
			// + 7 = 23.
			short size1 = (short)(15 + pos + name1.cce);

			// 同一名前は消去する
			short x = -1;
			short y = -1;
			tmp = null;
			XlsList nameList = xlsBookData.name;
			NAME name2 = new NAME();
			nameList.Top();
			// Walks every record of the book's name list; only type 24 entries are decoded and
			// compared.
			while (nameList.Read(ref x, ref y, ref tmp) == 0)
			{
				if (x == 24)
				{
					name2.SetBytes(tmp);
					// 同一シート
					if (name2.itab == name1.itab && name2.grbit == name1.grbit && name2.cch == name1.cch)
					{
						// Bit 0 of the flag byte makes each character 2 bytes. A 3-character name
						// therefore compares 7 bytes with the bit set and 4 without, the flag byte
						// included.
						int size2 = (name2.rgch[0] & 1) != 0 ? name2.cch * 2 : name2.cch;
						if (XlsShared.ArrayEquals(name2.rgch, name1.rgch, size2 + 1))
						{
							// Neighbours are captured before DeleteRecord so appendNode can be
							// moved off the removed node; the first node is deleted with a null
							// predecessor.
							XlsListNode nowNode = nameList.nowNode;
							XlsListNode nextNode = nameList.nextNode;
							XlsListNode firstNode = nameList.firstNode;
							nameList.DeleteRecord(nameList.nowNode,
								(firstNode == nowNode) ? null : nameList.prevNode);
							if (nameList.appendNode == nowNode)
								nameList.appendNode = nextNode;
							// Only the first match is replaced in place; clearing flg1 makes later
							// matches plain deletions.
							if (flg1)
							{
								nameList.Add(nameList.nowNode, 24,
									size1, name1.GetBytes());
								flg1 = false;
							}
						}
					}
				}
			}
			// With no match the new record goes to the end of the list.
			if (flg1) nameList.Append(24, size1, name1.GetBytes());

			return 0;
		}

		/// <summary>
		/// Adds (flg true) or removes (flg false) a page break: mode 1 uses y in pageRowBreak, mode
		/// 0 uses x in pageColBreak, mode 2 both. Returns 0, -3 when no book is open, or -34 for a
		/// bad mode, a full list, or a value below -1 when x or y is 0.
		/// </summary>
		internal int Break(int mode, int x, int y, bool flg)
		{
			//エラー対処 Temporaryブック, Sheet対応
			if (xlsBookData == null || xlsBookData.baseXlsStorage == null)
				return -3;

			if (x == 0 || y == 0)
			{
				if (x < -1 || y < -1)
					return -34;
			}

			if (mode < 0
				|| mode > 2)
				return -34;

			bool flgH = false;
			bool flgV = false;
			int indexV = -1;
			int indexH = -1;

			ushort set_x = (ushort)x;
			ushort set_y = (ushort)y;

			// The index set by Search is the position later used by RemoveAt or Insert.
			if (mode == 1 || mode == 2)
				flgV = pageRowBreak.Search(set_y, ref indexH);
			if (mode == 0 || mode == 2)
				flgH = pageColBreak.Search(set_x, ref indexV);

			// Removing a value that is not listed does nothing and still returns 0.
			if (flg == false)
			{
				if (mode == 1 || mode == 2)
				{
					if (flgV) pageRowBreak.RemoveAt(indexH);
				}
				if (mode == 0 || mode == 2)
				{
					if (flgH) pageColBreak.RemoveAt(indexV);
				}
				return 0;
			}

			// Both capacity checks run before any insert, so in mode 2 a full row list (1026) or
			// full column list (256) blocks both additions.
			if (mode == 1 || mode == 2)
			{
				if (pageRowBreak.Count >= 1026)
					return -34;
			}
			if (mode == 0 || mode == 2)
			{
				if (pageColBreak.Count >= 256)
					return -34;
			}

			// A value already present, or 0, is never inserted.
			if (mode == 1 || mode == 2)
			{
				// not found
				if (flgV == false && y != 0)
					pageRowBreak.Insert(indexH, set_y);
			}
			if (mode == 0 || mode == 2)
			{
				// not found
				if (flgH == false && x != 0)
					pageColBreak.Insert(indexV, set_x);
			}

			return 0;
		}

		/// <summary>
		/// Reports column (vCount) and row (hCount) break counts through the ref parameters and
		/// returns 0 or -3.
		/// </summary>
		internal int GetBreakCount(ref int vCount, ref int hCount)
		{
			//エラー対処 Temporaryブック, Sheet対応
			if (xlsBookData == null || xlsBookData.baseXlsStorage == null)
				return -3;

			if (xlsBookData.isReadMode == false)
			{
				vCount = pageColBreak.Count;
				hCount = pageRowBreak.Count;
				if (vCount < 0) vCount = 0;
				if (hCount < 0) hCount = 0;
				return 0;
			}

			short type = -1;
			short size = -1;
			// In read mode the sheet is scanned from its start until type 20 or 10. The first
			// ushort of a type 27 record gives hCount, and that of a type 26 record gives vCount.
			// A count whose record is missing keeps the caller's value, raised to 0 if negative.
			int pos = xlsBookData.GetStartPos(xlsBookData.currentSheetNo);
			XlsStorage st = xlsBookData.baseXlsStorage;
			st.Seek(pos);
			while (st.ReadRecord(ref type, ref size) == 0)
			{
				if (type == 20 || type == 10)
					break;
				if (type == 26 || type == 27)
				{
					if (type == 27)
						hCount = XlsBitConverter.ToUInt16(st.buffer, 0);
					if (type == 26)
						vCount = XlsBitConverter.ToUInt16(st.buffer, 0);
				}
			}
			if (vCount < 0) vCount = 0;
			if (hCount < 0) hCount = 0;
			return 0;
		}

		/// <summary>
		/// Fills vBreak with up to vCount column-break values; the caller must supply an array of
		/// at least vCount elements.
		/// </summary>
		internal int GetVBreak(ref int[] vBreak, int vCount)
		{
			//エラー対処 Temporaryブック, Sheet対応
			if (xlsBookData == null || xlsBookData.baseXlsStorage == null)
				return -3;

			if (xlsBookData.isReadMode == false)
			{
				// vCount is capped at the list size, so slots beyond it are left untouched.
				if (vCount > pageColBreak.Count) vCount = pageColBreak.Count;
				for (int i = 0; i < vCount; i++)
					vBreak[i] = pageColBreak.GetData(i);
				return 0;
			}

			short type = -1;
			short size = -1;
			int pos = xlsBookData.GetStartPos(xlsBookData.currentSheetNo);
			XlsStorage st = xlsBookData.baseXlsStorage;
			st.Seek(pos);
			while (st.ReadRecord(ref type, ref size) == 0)
			{
				if (type == 20 || type == 10)
					break;
				// Entries are 6 bytes each after a 2-byte count, and the value is the first ushort
				// of each entry. The loop stops when an entry's first 4 bytes would pass size, so
				// size 14 yields entries at offsets 2 and 8. Only the first type 26 record is
				// read.
				if (type == 26)
				{
					for (int j = 0; j < vCount; j++)
					{
						if (j * 6 + 4 > size) break;
						vBreak[j] = XlsBitConverter.ToUInt16(st.buffer, j * 6 + 2);
					}
					break;
				}
			}
			return 0;
		}

		/// <summary>
		/// Works like GetVBreak for row breaks, taken from pageRowBreak or the first type 27
		/// record.
		/// </summary>
		internal int GetHBreak(ref int[] hBreak, int hCount)
		{
			//エラー対処 Temporaryブック, Sheet対応
			if (xlsBookData == null || xlsBookData.baseXlsStorage == null)
				return -3;

			if (xlsBookData.isReadMode == false)
			{
				if (hCount > pageRowBreak.Count) hCount = pageRowBreak.Count;
				for (int i = 0; i < hCount; i++)
					hBreak[i] = pageRowBreak.GetData(i);
				return 0;
			}

			short type = -1;
			short size = -1;
			int pos = xlsBookData.GetStartPos(xlsBookData.currentSheetNo);
			XlsStorage st = xlsBookData.baseXlsStorage;
			st.Seek(pos);
			while (st.ReadRecord(ref type, ref size) == 0)
			{
				if (type == 20 || type == 10)
					break;
				if (type == 27)
				{
					for (int j = 0; j < hCount; j++)
					{
						if (j * 6 + 4 > size) break;
						hBreak[j] = XlsBitConverter.ToUInt16(st.buffer, j * 6 + 2);
					}
					break;
				}
			}
			return 0;
		}

		/// <summary>
		/// Returns the number of merged ranges on the current sheet, or -3 when no book is open, so
		/// a negative result must be checked.
		/// </summary>
		internal int GetMergeCellCount()
		{
			//エラー対処 Temporaryブック, Sheet対応
			if (xlsBookData == null || xlsBookData.baseXlsStorage == null)
				return -3;

			if (xlsBookData.isReadMode == false)
				return mergeCell.dataCount;

			int mergeCellCount = 0;
			bool tableflg = false;
			short type = -1;
			short size = -1;
			int pos = xlsBookData.GetStartPos(xlsBookData.currentSheetNo);
			XlsStorage st = xlsBookData.baseXlsStorage;
			st.Seek(pos);
			while (st.ReadRecord(ref type, ref size) == 0)
			{
				// A type 93 record whose ushort at offset 4 is 5 opens a stretch skipped up to and
				// including the next type 10. Only a type 10 outside such a stretch ends the scan.
				if (tableflg)
				{
					if (type == 10)
						tableflg = false;
					continue;
				}

				if (type == 93)
				{
					if (XlsBitConverter.ToUInt16(st.buffer, 4) == 5)
						tableflg = true;
				}
				else
				{
					if (type == 10) break;
					// Each type 229 record adds its leading ushort, so counts from several records
					// accumulate.
					if (type == 229)
						mergeCellCount += XlsBitConverter.ToUInt16(st.buffer, 0);
				}
			}
			return mergeCellCount;
		}

		/// <summary>
		/// Returns merged ranges as Rectangles, or null when no book is open.
		/// </summary>
		internal Rectangle[] GetMergeCellScope(int mergeCellCount)
		{
			//エラー対処 Temporaryブック, Sheet対応
			if (xlsBookData == null || xlsBookData.baseXlsStorage == null)
				return null;

			short type = -1;
			short size = -1;

			List<Rectangle> retValue = new List<Rectangle>();

			// Write mode returns every mergeCell entry regardless of mergeCellCount.
			if (xlsBookData.isReadMode == false)
			{
				byte[] tmp = null;
				MERGECELL mCell = new MERGECELL();
				mergeCell.Top();
				while (mergeCell.Read(ref type, ref size, ref tmp) == 0)
				{
					mCell.SetBytes(tmp);
					Rectangle rect = new Rectangle(mCell.sx, mCell.sy, mCell.ex, mCell.ey);
					retValue.Add(rect);
				}
				return retValue.ToArray();
			}

			int count = 0;
			int j = 0;
			bool tableflag = false;
			int pos = xlsBookData.GetStartPos(xlsBookData.currentSheetNo);
			XlsStorage st = xlsBookData.baseXlsStorage;
			st.Seek(pos);
			// Read mode skips the same stretches as GetMergeCellCount and collects the 8-byte
			// entries after each record's 2-byte count, stopping when an entry would start at or
			// past size.
			while (st.ReadRecord(ref type, ref size) == 0)
			{
				if (tableflag)
				{
					if (type == 10)
						tableflag = false;
					continue;
				}

				if (type == 93)
				{
					if (XlsBitConverter.ToUInt16(st.buffer, 4) == 5)
						tableflag = true;
				}
				else
				{
					if (type == 10) break;
					if (type == 229)
					{
						int len = XlsBitConverter.ToUInt16(st.buffer, 0);
						for (j = 0; j < len; j++)
						{
							if (j * 8 + 2 >= size) break;

							// X comes from offset +6 of the entry, Y from +2, Width from +8 and
							// Height from +4.
							Rectangle rect = new Rectangle(
								XlsBitConverter.ToUInt16(st.buffer, j * 8 + 6),
								XlsBitConverter.ToUInt16(st.buffer, j * 8 + 2),
								XlsBitConverter.ToUInt16(st.buffer, j * 8 + 8),
								XlsBitConverter.ToUInt16(st.buffer, j * 8 + 4));
							retValue.Add(rect);
							count++;
						}
						// The limit is tested only after a whole record, so more than
						// mergeCellCount ranges can be returned, and 0 stops after the first type
						// 229 record.
						if (count >= mergeCellCount)
							break;
					}
				}
			}
			return retValue.ToArray();
		}

		/// <summary>
		/// Only write mode is served; read mode, like a closed book, yields 0. The count is the
		/// Int32 at offset 14 of the first type 434 record in dv.
		/// </summary>
		internal int GetDataValidationCount()
		{
			if (xlsBookData == null || xlsBookData.baseXlsStorage == null)
				return 0;
			if (xlsBookData.isReadMode)
				return 0;

			short type = -1;
			short size = -1;
			byte[] tmp = null;
			this.dv.Top();
			while (this.dv.Read(ref type, ref size, ref tmp) == 0)
			{
				if (type == 434)
				{
					return XlsBitConverter.ToInt32(tmp, 14);
				}
			}
			return 0;
		}

		/// <summary>
		/// Decodes the index-th non-434 record of dv, counting from 0. Returns null in read mode,
		/// past the end, for an unsupported type or formula shape, or when parsing throws.
		/// </summary>
		internal DataValidation GetDataValidation(int index)
		{
			if (xlsBookData == null || xlsBookData.baseXlsStorage == null)
				return null;
			if (xlsBookData.isReadMode)
				return null;

			short type = -1;
			short size = -1;
			byte[] tmp = null;
			int count = 0;
			DataValidation dv = new DataValidation();
			this.dv.Top();
			while (this.dv.Read(ref type, ref size, ref tmp) == 0)
			{
				if (type == 434) continue;
				if (count != index) { count++; continue; }
				try
				{
					int pos = 0;
					dv.min = dv.max = 0.0;

					// The leading Int32 packs the type in bits 0-3, allowBlank in bit 8,
					// showInputMessage in bit 18, showErrorMessage in bit 19 and the operator in
					// bits 20-23.
					int grbit = XlsBitConverter.ToInt32(tmp, 0);
					dv.type = (DataValidationType)(grbit & 0xf);
					dv.allowBlank = (grbit & 0x00000100) >> 8;
					dv.showInputMessage = (grbit & 0x00040000) >> 18;
					dv.showErrorMessage = (grbit & 0x00080000) >> 19;
					dv._operator = (DataValidationOperator)((grbit >> 20) & 0xf);
					pos += 4;

					// Four strings follow: prompt title, error title, prompt and error. Each is a
					// 2-byte count, a flag byte and the characters, 2 bytes each when flag bit 0
					// is set; count 3 with the bit set spans 9 bytes. Trailing NULs are trimmed.
					short len = XlsBitConverter.ToInt16(tmp, pos);
					pos += 2;

					byte grbitStr = tmp[pos];
					dv.promptTitle = XlsShared.GetUniString(tmp, pos, 1,
						((grbitStr & 0x1) != 0) ? len * 2 : len).Trim('\0');
					pos += ((grbitStr & 0x1) != 0) ? len * 2 + 1 : len + 1;

					len = XlsBitConverter.ToInt16(tmp, pos);
					pos += 2;
					grbitStr = tmp[pos];
					dv.errorTitle = XlsShared.GetUniString(tmp, pos, 1,
						((grbitStr & 0x1) != 0) ? len * 2 : len).Trim('\0');
					pos += ((grbitStr & 0x1) != 0) ? len * 2 + 1 : len + 1;

					len = XlsBitConverter.ToInt16(tmp, pos);
					pos += 2;
					grbitStr = tmp[pos];
					dv.prompt = XlsShared.GetUniString(tmp, pos, 1,
						((grbitStr & 0x1) != 0) ? len * 2 : len).Trim('\0');
					pos += ((grbitStr & 0x1) != 0) ? len * 2 + 1 : len + 1;

					len = XlsBitConverter.ToInt16(tmp, pos);
					pos += 2;
					grbitStr = tmp[pos];
					dv.error = XlsShared.GetUniString(tmp, pos, 1,
						((grbitStr & 0x1) != 0) ? len * 2 : len).Trim('\0');
					pos += ((grbitStr & 0x1) != 0) ? len * 2 + 1 : len + 1;

					// This Int16 is the first formula's length, which decides how the
					// type-specific part is read.
					len = XlsBitConverter.ToInt16(tmp, pos);
					pos += 2;
					switch (dv.type)
					{
						case DataValidationType.DTN_NO_RESTRICTION:
							pos += 6;
							break;
						case DataValidationType.DTN_TEXT_LENGTH:
						case DataValidationType.DTN_WHOLE_NUMBER:
						case DataValidationType.DTN_DECIMAL:
						case DataValidationType.DTN_TIME:
						case DataValidationType.DTN_DATE:
							// Length 3 holds a ushort at pos + 3 and occupies 5 bytes; length 9
							// holds a double at pos + 3 and occupies 11. Any other length rejects
							// the rule. The following Int16 is the second formula's length.
							switch (len)
							{
								case 0x03:
									dv.min = XlsBitConverter.ToUInt16(tmp, pos + 3);
									pos += 5;
									len = XlsBitConverter.ToInt16(tmp, pos);
									pos += 2;
									break;
								case 9:
									dv.min = BitConverter.ToDouble(tmp, pos + 3);
									pos += 11;
									len = XlsBitConverter.ToInt16(tmp, pos);
									pos += 2;
									break;
								default:
									return null;
							}
							// max keeps min's value when the second formula has neither shape.
							dv.max = dv.min;
							switch (len)
							{
								case 0x03:
									dv.max = XlsBitConverter.ToUInt16(tmp, pos + 3);
									pos += 5;
									break;
								case 9:
									dv.max = BitConverter.ToDouble(tmp, pos + 3);
									pos += 11;
									break;
								default:
									pos += 2;
									break;
							}
							break;
						case DataValidationType.DDL_DOWNLIST:
							// The byte at pos + 2 selects the list source: 23 an inline string, 37
							// a range on the current sheet, 35 a defined name; any other value
							// gives null.
							byte rgce = tmp[pos + 2];
							if (rgce != 23 && rgce != 37 && rgce != 35)
								return null;
							pos += 3;
							// The inline list is a length byte, a flag byte and the characters,
							// with items separated by NUL characters.
							if (rgce == 23)
							{
								len = tmp[pos++];
								grbitStr = tmp[pos];
								string _str = XlsShared.GetUniString(tmp, pos, 1,
									((grbitStr & 0x1) != 0) ? len * 2 : len);
								dv.data = _str.Split('\0');
								pos += ((grbitStr & 0x1) != 0) ? len * 2 + 1 : len + 1;
							}
							else
							{
								List<string> _data = new List<string>();
								Rectangle[] _range = null;
								List<int> _sheetno = new List<int>();
								// Values are read in the order r1, r2, c1, c2 and stored as
								// Rectangle(c1, r1, c2, r2).
								if (rgce == 37)
								{
									int r1 = XlsBitConverter.ToInt16(tmp, pos);
									int r2 = XlsBitConverter.ToInt16(tmp, pos + 2);
									int c1 = XlsBitConverter.ToInt16(tmp, pos + 4);
									int c2 = XlsBitConverter.ToInt16(tmp, pos + 6);
									Rectangle _cPos = new Rectangle(c1, r1, c2, r2);
									_range = new Rectangle[] { _cPos };
									_sheetno.Add(xlsBookData.currentSheetNo);
									pos += 8;
								}
								else
								{
									// The Int16 is a 1-based count over nameAreas that skips names
									// with cch 1, rgch[0] 0, rgch[1] at most 13 and grbit bit 0
									// set. With 2 the second non-skipped name is used; 1 or less
									// picks the first.
									int count1 = XlsBitConverter.ToInt16(tmp, pos);
									List<Rectangle> _range1 = new List<Rectangle>();
									for (int i = 0, l = xlsBookData.nameInfo.nameAreas.Count; i < l; i++)
									{
										NameArea nameArea = xlsBookData.nameInfo.nameAreas[i];
										NAME name = new NAME(nameArea.record);
										if (name.cch == 1 && name.rgch[0] == 0x00 &&
											name.rgch[1] <= 13 &&
											(name.grbit & 1) == 1)
											continue;
										count1--;
										if (count1 > 0) continue;

										for (int j = 0, l2 = nameArea.oneAreaList.Count; j < l2; j++)
										{
											OneArea oneData = nameArea.oneAreaList[j];
											// Areas of nameType 60 or 61 are left out; only
											// nameType 59 keeps its end corner, and the others
											// store -1 there to mean one cell.
											if (oneData.nameType == 60 ||
												oneData.nameType == 61)
												continue;
											Rectangle cPos = new Rectangle(oneData.sx, oneData.sy,
												oneData.nameType == 59 ? oneData.ex : -1,
												oneData.nameType == 59 ? oneData.ey : -1);
											_range1.Add(cPos);
											// A negative result from IndexToSheetNo falls back to
											// the stored sheet number.
											int sheetNoTmp = xlsBookData.nameInfo.IndexToSheetNo(oneData.sheetNo);
											if (sheetNoTmp < 0) sheetNoTmp = oneData.sheetNo;
											_sheetno.Add(sheetNoTmp);
										}
										break;
									}
									_range = _range1.ToArray();
									pos += 4;
								}
								if (_range != null)
								{
									for (int i = 0; i < _range.Length; i++)
									{
										Rectangle r = _range[i];
										int no = _sheetno[i];
										// Width holds the end column and Height the end row, and
										// -1 falls back to the start, so each range is walked row
										// by row from (X, Y) to its end corner.
										int startCol = r.Width >= 0 ? r.Width : r.X;
										int endCol = r.Height >= 0 ? r.Height : r.Y;
										for (int row = r.Y; row <= endCol; row++)
										{
											for (int col = r.X; col <= startCol; col++)
											{
												object obj = null;
												int intValue = 0;
												double doubleValue = 0;
												string stringValue = null;
												short errValue = 0;
												string formula = null;
												int t = 0;
												// Cells on another sheet are read through that
												// sheet's XlsSheetData.
												if (no == xlsBookData.currentSheetNo)
													t = GetCellData(col, row, ref intValue, ref doubleValue,
														ref stringValue, ref errValue, ref formula);
												else
													t = xlsBookData.xlsSheetData[no].GetCellData(col, row, ref intValue, ref doubleValue,
														ref stringValue, ref errValue, ref formula);
												try
												{
													// Result 1 is kept as an int, 2 and 3 as a double, 4
													// as a string; any other result leaves obj null and
													// the cell is not listed.
													switch (t)
													{
														case 1:
															obj = intValue;
															break;
														case 2:
														case 3:
															obj = doubleValue;
															break;
														case 4:
															obj = stringValue;
															break;
													}
												}
												catch
												{
													obj = "";
												}
												if (obj != null)
													_data.Add(obj.ToString());
											}
										}
									}
								}
								dv.data = _data.ToArray();
							}
							// Four more bytes are skipped after any list source, before the
							// cell-range count.
							pos += 4;
							break;
						default:
							return null;
					}
					// The trailing Int16 counts 8-byte entries read as r, c1, c2, c3 and stored as
					// CellPosition(c2, r, c3, c1); with 0 entries cellPositions stays unset.
					count = XlsBitConverter.ToInt16(tmp, pos);
					pos += 2;
					if (count != 0)
					{
						dv.cellPositions = new CellPositionCollection();
						for (int i = 0; i < count; i++)
						{
							int r = XlsBitConverter.ToInt16(tmp, pos);
							int c1 = XlsBitConverter.ToInt16(tmp, pos + 2);
							int c2 = XlsBitConverter.ToInt16(tmp, pos + 4);
							int c3 = XlsBitConverter.ToInt16(tmp, pos + 6);
							CellPosition cPos = new CellPosition(c2, r, c3, c1);
							dv.cellPositions.Add(cPos);
							pos += 8;
						}
					}
				}
				catch
				{
					return null;
				}
				return dv;
			}
			return null;
		}

		/// <summary>
		/// Counts type 432 records in the end list; read mode or a closed book returns 0.
		/// </summary>
		internal int GetConditionalFormattingCount()
		{
			if (xlsBookData == null || xlsBookData.baseXlsStorage == null)
				return 0;
			if (xlsBookData.isReadMode)
				return 0;

			int count = 0;
			short type = -1;
			short size = -1;
			byte[] tmp = null;
			this.end.Top();
			while (this.end.Read(ref type, ref size, ref tmp) == 0)
			{
				if (type == 432) count++;
			}
			return count;
		}

		internal ConditionalFormatting GetConditionalFormatting(int index)
		{
			if (xlsBookData == null || xlsBookData.baseXlsStorage == null)
				return null;
			if (xlsBookData.isReadMode)
				return null;

			// The list is built on first use by SetConditionalFormatting and reused afterwards; a
			// list that is still null, or an index at or past Count, returns null.
			if (conditionalFormattings == null)
				SetConditionalFormatting();
			if (conditionalFormattings == null || conditionalFormattings.Count <= index)
				return null;

			return conditionalFormattings[index];
		}
	}
}
