/*
 * Reads and edits the cell-level data of one sheet held in several record lists. The end list is
 * scanned for conditional-format groups (a CONDFMT record followed by CF records) and for HLINK
 * records. Column XF numbers come from the colWidth list, or from the raw storage stream in read
 * mode. Cell values come from the data list. Row, column and block edits check that a book and its
 * storage exist, forward to the matching method of data and turn any failure into a fixed negative
 * code; row and column deletes and inserts then tell the book's name table to shift addresses.
 * GetData works as a cursor: the first call passes isFirst true to reset it, and MULRK and
 * MULBLANK records are handed out one cell per call through state kept in crc and baseXlsStorage.
 */
namespace JalvoRia.Xls
{
    using JalvoRia.VBReport;
    using System;
    using System.Collections.Generic;
    using System.Text;

    internal partial class XlsSheetData:XlsDisposable
    {
        /**
        <summary>
        条件付き書式取得
        </summary>*/
        private void SetConditionalFormatting()
        {
            // The list is rebuilt from scratch on every call. Each CONDFMT record becomes one
            // ConditionalFormatting, and the CF records that follow it become that object's rules.
            conditionalFormattings = new List<ConditionalFormatting>();

            short id = -1;
            short len = -1;
            byte[] buffer = null;
            // Top rewinds the end list so the scan sees every record from the first one.
            end.Top();
            while (end.Read(ref id, ref len, ref buffer) == 0)
            {
                // CONDFMT. Its range is built from the 16-bit values at byte offsets 8, 4, 10 and
                // 6, passed to CellPosition in that order.
                if (id == 0x01B0) //CONDFMT
                {
                    ConditionalFormatting cf = new ConditionalFormatting();
                    
                    //範囲
                    cf.cellPosition = new CellPosition(XlsBitConverter.ToInt16(buffer, 8), XlsBitConverter.ToInt16(buffer, 4),
                                                XlsBitConverter.ToInt16(buffer, 10), XlsBitConverter.ToInt16(buffer, 6));

                    //条件付き書式ルール -> CF
                    short _id2 = -1;
                    // These locals are separate from id, len and buffer, so the CONDFMT record id
                    // and range stay available while the CF records are parsed.
                    short len2 = -1;
                    byte[] buffer2 = null;
                    // Priorities restart at 0 for each CONDFMT, so its accepted rules are numbered
                    // 1, 2, 3 and so on.
                    int priority = 0;

                    // This loop reads from the same cursor as the outer loop, so the records it
                    // consumes are not seen again there. The first Read here always consumes the
                    // record right after the CONDFMT, whatever its id. The loop stops as soon as
                    // the peeked next node is not a CF (0x01B1).
                    while (end.Read(ref _id2, ref len2, ref buffer2) == 0)
                    {
                        if (_id2 == 0x01B1) //CF
                        {
                            ConditionalFormattingRule rule = new ConditionalFormattingRule();

                            // A CF body shorter than its 12-byte header cannot be parsed. It is
                            // skipped without using a priority number, and the loop goes on only
                            // if another CF follows.
                            if (buffer2 == null || buffer2.Length < 12)
                            {
                                if (end.nextNode == null || end.nextNode.id != 0x01B1) break;
                                continue;
                            }

                            // Byte 0 holds the rule type and byte 1 the operator. The two formula
                            // lengths follow: size2 at offset 2 is the first formula's length, and
                            // size1 at offset 4 is the second's.
                            rule.type = buffer2[0];
                            rule._operator = buffer2[1];
                            int size1 = XlsBitConverter.ToInt16(buffer2, 4);
                            int size2 = XlsBitConverter.ToInt16(buffer2, 2);
                            // The formulas must fit in the bytes after the header. Example: with
                            // Length 30, size1 10 and size2 10, the check finds 20 > 18, so the
                            // rule is dropped.
                            if (size1 < 0 || size2 < 0 || size1 + size2 > buffer2.Length - 12)
                            {
                                if (end.nextNode == null || end.nextNode.id != 0x01B1) break;
                                continue;
                            }
                            if (size1 != 0)
                            {
                                // The formulas sit at the end of the body, with the second one
                                // last: it starts at Length - size1, and the first starts at
                                // Length - size1 - size2. Both are parsed relative to the range's
                                // sx, sy and with the CONDFMT id.
                                rule.formula = new string[2];
                                rule.formula[1] = ParseFormula.FormulaToString(id, buffer2, buffer2.Length - size1, size1, this.xlsBookData, cf.cellPosition.sx, cf.cellPosition.sy);

                            }
                            else
                            {
                                // With no second formula the array has one slot. If size2 is also
                                // 0, that slot stays null.
                                rule.formula = new string[1];
                            }
                            if (size2 != 0)
                            {
                                // Example: Length 40, size1 0 and size2 7 gives a one-slot array,
                                // with formula[0] parsed from byte 33.
                                rule.formula[0] = ParseFormula.FormulaToString(id, buffer2, buffer2.Length - size1 - size2, size2, this.xlsBookData, cf.cellPosition.sx, cf.cellPosition.sy);
                            }
                            short flag = 0;
                            int offset = 12;

                            // Each set bit in the 16-bit word at offset 8 means one formatting
                            // block is present in the body.
                            short  flags= XlsBitConverter.ToInt16(buffer2, 8);
                            // A Formatting object is created even when no flag bits are set.
                            rule.dxf = new Formatting();

                            // 表示形式
                            if ((flags & 0x0200) != 0)
                            {
                                // The number format index is read forward, right after the 12-byte
                                // header. The blocks below are instead located backwards.
                                rule.dxf.ifmt = XlsBitConverter.ToInt16(buffer2, offset);
                                offset += 2;

                            }
                            //
                            offset = buffer2.Length - size1 - size2;
                            // Protection
                            if ((flags & 0x4000) != 0)
                            {
                                // Every block below is located backwards from the start of the
                                // formulas. Each present block lowers offset by its size before it
                                // is read: protection 2, fill 4, border 8, alignment 8, font 50.
                                // The order of these checks must therefore stay as it is. Example:
                                // Length 100 with no formulas, protection and fill both set:
                                // protection is read at 98 and fill at 94.
                                offset -= 2;
                                flag = XlsBitConverter.ToInt16(buffer2, offset);
                                // Bit 0 gives fLocked and bit 1 gives fHidden, each as 0 or 1.
                                rule.dxf.fLocked = (short)(flag & 0x00000001); 
                                rule.dxf.fHidden = (short)((flag & 0x00000002) >> 1);
                            }


                            // Fill
                            if ((flags & 0x2000) != 0)
                            {
                                offset -= 4;
                                flag = XlsBitConverter.ToInt16(buffer2, offset);
                                // The pattern is the top 6 bits of the first word. For example,
                                // 0x0400 gives fls 1.
                                rule.dxf.fls = (short)((flag & 0xfC00) >> 10);
                                flag = XlsBitConverter.ToInt16(buffer2, offset + 2);
                                // The foreground and background colour indexes are 7 bits each, in
                                // bits 0-6 and 7-13 of the second word.
                                rule.dxf.icvFore = (short)(flag & 0x007f); 
                                rule.dxf.icvBack = (short)((flag & 0x3F80) >> 7); 
                                // A zero pattern is raised to 1 when either colour index is below
                                // 64. Example: fls 0, icvFore 10 and icvBack 64 gives fls 1. With
                                // both indexes at 64 or above, fls stays 0.
                                if (rule.dxf.fls == 0)
                                    if ((rule.dxf.icvFore < 64) || (rule.dxf.icvBack < 64))
                                        rule.dxf.fls = 1;
                            }

                            // Border
                            if ((flags & 0x1000) !=0)
                            {
                                offset -= 8;
                                flag = XlsBitConverter.ToInt16(buffer2, offset);
                                // The four 4-bit line styles in the first word are left in bits
                                // 0-3, right in 4-7, top in 8-11 and bottom in 12-15.
                                rule.dxf.dgTop = (short)((flag & 0x0f00) >> 8); 
                                rule.dxf.dgBottom = (short)((flag & 0xf000) >> 12);
                                rule.dxf.dgLeft = (short)(flag & 0x000f); 
                                rule.dxf.dgRight = (short)((flag & 0x00f0) >> 4);

                                flag = XlsBitConverter.ToInt16(buffer2, offset + 2);
                                rule.dxf.icvLeft = (short)(flag & 0x007f); 
                                rule.dxf.icvRight = (short)((flag & 0x3f80) >> 7); 
                                // The second word carries the left colour (bits 0-6), the right
                                // colour (7-13) and grbitDiag (the top two bits).
                                rule.dxf.grbitDiag = (short)((flag & 0xC000) >> 14);

                                int flag2 = XlsBitConverter.ToInt32(buffer2, offset + 4); 
                                // The 32-bit value at offset + 4 carries the top colour (bits
                                // 0-6), the bottom colour (7-13), the diagonal colour (14-20) and
                                // the diagonal style (21-24).
                                rule.dxf.icvTop = (short)(flag2 & 0x0000007f);
                                rule.dxf.icvBottom = (short)((flag2 & 0x00003f80) >> 7); 
                                rule.dxf.icvDiag = (short)((flag2 & 0x001fc000) >> 14);
                                rule.dxf.dgDiag = (short)((flag2 & 0x01E00000) >> 21);

                                // A side whose colour and style are both 0 gets style -1. Example:
                                // icvTop 0 and dgTop 0 gives dgTop -1, while icvTop 8 with dgTop 0
                                // keeps 0. The diagonal is not adjusted.
                                if ((rule.dxf.icvLeft == 0) && (rule.dxf.dgLeft == 0))
                                        rule.dxf.dgLeft = -1;
                                if ((rule.dxf.icvRight == 0) && (rule.dxf.dgRight == 0))
                                    rule.dxf.dgRight = -1;
                                if ((rule.dxf.icvTop == 0) && (rule.dxf.dgTop == 0))
                                    rule.dxf.dgTop = -1;
                                if ((rule.dxf.icvBottom == 0) && (rule.dxf.dgBottom == 0))
                                    rule.dxf.dgBottom = -1;
                                
                            }

                            // Alignment
                            if ((flags & 0x0800) !=0)
                            {
                                offset -= 8;
                                flag = XlsBitConverter.ToInt16(buffer2,offset);
                                // The horizontal alignment is in the low 3 bits. A value of 7 gets
                                // bit 7 added, so it can become 8.
                                rule.dxf.alc = (short)(flag & 0x07); 
                                if (rule.dxf.alc == 7) 
                                    rule.dxf.alc += (short)((flag & 0x0080) >> 7);
                                // Wrap is bit 3, vertical alignment is bits 4-6 and rotation is
                                // the high byte.
                                rule.dxf.fWrap = (short)((flag & 0x0008) >> 3); 
                                rule.dxf.alcV = (short)((flag & 0x0070) >> 4); 
                                rule.dxf.trot = (short)((flag & 0xff00) >> 8);
                                // After this step offset sits 6 below its value before the block,
                                // and the font block is measured from there. Example: offset 90
                                // becomes 82 for the read, then 84; cIndent is read at 86, and a
                                // font block would start at 34.
                                offset += 2;
                                flag = XlsBitConverter.ToInt16(buffer2, offset + 2);
                                // The indent is the low 4 bits of the word at offset + 2.
                                rule.dxf.cIndent = (short)(flag & 0x000f);
                            }

                            // Font
                            if ((flags & 0x0400) !=0)
                            {
                                // The font block is taken as the 50 bytes below the current
                                // offset.
                                offset -= 50;
                                int flag2 = XlsBitConverter.ToInt32(buffer2, offset);
                                // Italic is bit 1 and strikeout is bit 7 of the 32-bit options
                                // word, each turned into 0 or 1.
                                rule.dxf.i = ((flag2 & 2) == 0) ? 0 : 1;
                                rule.dxf.strike = ((flag2 & 0x80) == 0) ? 0 : 1;
                                // Only a weight of exactly 700 counts as bold. Any other weight,
                                // heavier ones included, gives 0.
                                rule.dxf.b = XlsBitConverter.ToInt16(buffer2, offset + 4) == 700 ? 1 : 0;
                                rule.dxf.u = XlsBitConverter.ToInt32(buffer2, offset + 8);
                                // Underline values of 255 or more are stored as -1.
                                if (rule.dxf.u >= 255) rule.dxf.u = -1;
                                rule.dxf.indexed = XlsBitConverter.ToUInt32(buffer2, offset + 12);
                            }

                            // Only rules that passed the header checks use up a priority number.
                            rule.priority = ++priority;

                            cf.cfRules.Add(rule);
                        }
                        // The next node is peeked without being consumed. Whatever record ends the
                        // group stays for the outer loop's next Read.
                        if (end.nextNode == null || end.nextNode.id != 0x01B1) break;
                    }

                    // The CONDFMT is added even when none of its CF records produced a rule.
                    conditionalFormattings.Add(cf);
                }
           }
        }

        #region ハイパーリンク関係
        /**
       <summary>
       Hyperlink数取得
       </summary>
       */
        internal int GetHyperlinkCount()
        {
            // Without a book or storage the count is 0, and the same is true in read mode.
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return 0;

            if (xlsBookData.isReadMode) return 0;

            // The whole end list is scanned on every call, apart from the hyperlinks cache. The
            // count therefore matches the number of entries SetHyperlink would add, null ones
            // included.
            int num = 0;
            short id = -1;
            short len = -1;
            byte[] buffer = null;
            end.Top();
            while (end.Read(ref id, ref len, ref buffer) == 0)
            {
                if (id == 0x01B8) //HLINK
                {
                    num++;
                }
            }
            return num;
        }

        /**
       <summary>
       Hyperlink取得
       </summary>
       <param name="index">Hyperlinkインデックス</param>
       */
        internal Hyperlink GetHyperlink(int index)
        {
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return null;

            if (xlsBookData.isReadMode) return null;

            // The list is built on the first request and reused afterwards.
            if (this.hyperlinks == null) SetHyperlink();
            if (this.hyperlinks == null) return null;

            // Only an index at or beyond Count is turned into null here. A stored entry can itself
            // be null when its record was not read as a URL.
            if (hyperlinks.Count <= index) return null;
            return hyperlinks[index];
        }

        /**
        <summary>
        Hyperlink情報をセットする
        </summary>*/
        private void SetHyperlink()
        {
            Hyperlink link;
            // Every HLINK record adds exactly one entry, in record order, so indexes line up with
            // GetHyperlinkCount.
            hyperlinks = new List<Hyperlink>();

            //シート内の全Hyperlinkレコードをリストに登録
            short id = -1;
            short len = -1;
            byte[] buffer = null;
            end.Top();
            while (end.Read(ref id, ref len, ref buffer) == 0)
            {
                if (id == 0x01B8) //HLINK
                {
                    link = null;
                    //URLかどうかチェック
                    int index = 28;
                    // The link is decoded only when the 32-bit value at byte 28 equals 23. Any
                    // other value leaves a null entry.
                    if (XlsBitConverter.ToInt32(buffer, index) == 23)
                    {
                        try
                        {
                            link = new Hyperlink();
                            // The cell range comes from the 16-bit values at offsets 4, 0, 6 and
                            // 2.
                            link.cellPosition = new CellPosition(XlsBitConverter.ToInt16(buffer, 4), XlsBitConverter.ToInt16(buffer, 0),
                                XlsBitConverter.ToInt16(buffer, 6), XlsBitConverter.ToInt16(buffer, 2));

                            index += 4;
                            // The value at byte 32 is a count of 16-bit characters, doubled here
                            // into bytes. The next value is then found past that text plus another
                            // 16 bytes.
                            int n = XlsBitConverter.ToInt32(buffer, index) * 2;
                            index += 4;
                            int i = n + index + 16;
                            // The value at i, minus 48 and doubled, is the byte length of the URL
                            // text. That text is decoded as UTF-16 from i + 4. Example: a count of
                            // 5 at 32 gives n = 10 and i = 62; a value of 60 at 62 gives 24 bytes,
                            // which is 12 characters read from 66.
                            n = (XlsBitConverter.ToInt32(buffer, i) - 48) * 2;
                            i += 4;
                            link.hyperlink = Encoding.Unicode.GetString(buffer, i, n);
                        }
                        catch
                        {
                            // An exception from reading past the buffer or from decoding leaves a
                            // null entry for this record instead of ending the scan.
                            link = null;
                        }
                    }
                    hyperlinks.Add(link);
                }
            }
        }

        /**
        <summary>
        列に対応するXF番号 取得
        -1:存在しない
        </summary>*/
        internal int GetColXfNo(int col)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            short type = -1;
            short len = -1;

            //非読込モード
            if (!xlsBookData.isReadMode)
            {
                // Outside read mode the COLINFO ranges come from the in-memory colWidth list.
                byte[] buffer = null;
                COLINFO colInfo = new COLINFO();

                // The cursor nodes are cleared as well as rewound before the SortedRead scan
                // starts.
                colWidth.Top();
                colWidth.prevNode = colWidth.nowNode = null;

                // The scan relies on the ranges arriving in ascending column order. Example: with
                // ranges 0-2 and 5-9, col 4 skips the first range and then stops at the second
                // because 5 > 4, so the result is -1.
                while (colWidth.SortedRead(ref type, ref len, ref buffer, 0) == 0)
                {
                    colInfo.SetBytes(buffer);
                    if (colInfo.colLast >= col)
                    {
                        //読込対象列より大きくなったら終了
                        if (colInfo.colFirst > col) break;

                        //対象列 発見
                        if (colInfo.colFirst <= col && colInfo.colLast >= col)
                        {
                            return colInfo.ixfe;
                        }
                    }
                }

                // -1 means no COLINFO range covers the column.
                return -1;
            }

            //--- ここから下は読込モード
         
            //シートが変更されたらログ開始位置を再計算
            if (xlsBookData.colSheetNo2 != xlsBookData.currentSheetNo)
            {
                // colOffset2 is reset when the current sheet differs from the one it was counted
                // for. Below, it grows by header plus body for each record walked, but this method
                // seeks from GetStartPos and never reads it.
                xlsBookData.colOffset2 = 0;
                xlsBookData.colSheetNo2 = (short)xlsBookData.currentSheetNo;
            }

            int startPos = xlsBookData.GetStartPos(xlsBookData.currentSheetNo);
            XlsStorage st = xlsBookData.baseXlsStorage;
            // The search starts at the current sheet's first record in the raw stream.
            st.Seek(startPos); //シートの開始位置
            while (st.ReadRecord(ref type, ref len) == 0)
            {
                switch (type)
                {

                    // The search ends at the sheet's EOF or at its first ROW record, so only
                    // COLINFO records placed before the rows are examined.
                    case 0x000A: //シート終了 EOF
                    case 0x0208: //行レコードに到達したら終了 ROW
                        return -1;

                    case 0x007D: //列レコード COLINFO
                        // In a COLINFO body the first column is at offset 0, the last column at 2
                        // and the XF number at 6.
                        int fc = XlsBitConverter.ToInt16(st.buffer, 0);
                        int lc = XlsBitConverter.ToInt16(st.buffer, 2);
                        //
                        if (col >= fc && col <= lc)
                        {
                            return XlsBitConverter.ToInt16(st.buffer, 6);
                       }

                        break;

                }
                // The break above leaves only the switch, so every record walked, COLINFO
                // included, adds its body length plus the 4-byte header.
                xlsBookData.colOffset2 += len + 4;  //次ポインタ移動

            } //while

            return -1;
        }


        /**
        <summary>
        フォント情報取得
        </summary>
        <param name="x">セルX座標</param>
        <param name="y">セルY座標</param>
        <param name="fontName">フォント名</param>
        <param name="fontPoint">フォントサイズ</param>
        <param name="color">フォント色</param>
        <param name="style">フォントスタイル(bit0:B bit1:I bit2:S)</param>
        <param name="underLine">アンダーライン(0:無 1:単線 2:2倍線 3:見開き単線 4:見開き2倍線)</param>
        <returns>0:Cell無し 1以上:正系列 負数:エラー</returns>
    */
        internal int GetFontItem(int x, int y, ref string fontName, ref double fontPoint, ref int color, ref int style, ref int underLine)
        {
            // The font number is taken into a local and discarded.
            int fontNo = -1;
            return GetFontItem(x, y, ref fontName, ref fontPoint, ref color, ref style, ref underLine, ref fontNo);
        }

        /*
        <summary>
        フォント情報取得
        </summary>
        <param name="x">セルX座標</param>
        <param name="y">セルY座標</param>
        <param name="fontName">フォント名</param>
        <param name="fontPoint">フォントサイズ</param>
        <param name="color">フォント色</param>
        <param name="style">フォントスタイル(bit0:B bit1:I bit2:S)</param>
        <param name="underLine">アンダーライン(0:無 1:単線 2:2倍線 3:見開き単線 4:見開き2倍線)</param>
        <param name="fontNo">フォント番号</param>
        <returns>0:Cell無し 1以上:正系列 負数:エラー</returns>
    */
        
        internal int GetFontItem(int x, int y, ref string fontName, ref double fontPoint, ref int color, ref int style, ref int underLine, ref int fontNo )
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            //該当範囲外
            int chk = (y << 8) | x;
            // The cell is packed as row << 8 | column and compared with the packed used-range
            // bounds in sPoint and ePoint. Example: x 3, y 10 gives 2563. A position below the
            // start or above the end returns 0 (no cell).
            if (this.sPoint.value > chk) return 0;
            if (this.ePoint.value < chk) return 0;

            //XFフォーマット
            int len = -1;
            int ixfe = -1;
            // GetXfAddr returns the cell's record bytes and sets len to the offset of the XF
            // number inside them. A len of -1 means no XF was found.
            byte[] buffer = GetXfAddr(x,y,ref len);

            //xf番号取得
            if (buffer != null && len != -1)
            {
                ixfe = XlsBitConverter.ToInt16(buffer, len);
            }

            // A missing XF number and XF 15 both return 0.
            if (ixfe < 0 || ixfe == 15) return 0;

            //存在しないセルのフォントが参照されている時のために、FONTレコード番号を取得する
            int fno = this.xlsBookData.GetCellFntNo((short)ixfe);
            // The font is found through the XF's FONT record number. This also works when the cell
            // itself does not exist, and a negative number gives -1.
            if (fno < 0) return -1;

            //v0.3.0 アンダーラインなどを返すように変更
            fontNo = fno;
            // GetCellFont's return value is passed on as it is; fontNo has already been set.
            return this.xlsBookData.GetCellFont(fno, ref fontName, ref fontPoint, ref color, ref style, ref underLine);
        }


        #endregion

        #region 行構造操作関数
        /**
        <summary>
        行削除
        </summary>
        <param name="sy">削除開始行</param>
        <param name="count">削除行数</param>
        <returns>0:正常終了 負数:エラー</returns>*/
        internal int RowDelete(int sy, int count)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            //不正パラメータ
            if (count < 1 || sy + count > XlsShared.XLS_MAXROW) return -32;

            //行削除
            for (int cnt = 0; cnt < count; cnt++)
            {
                // Rejected earlier with -32 are a count below 1 and sy + count above XLS_MAXROW.
                // Each pass deletes at sy itself, unlike RowClear, which moves on to sy + cnt. A
                // failure returns -24 at once, with earlier passes kept and the name table not
                // updated.
                if (data.RowDelete(sy) != 0) return -24;
            }

            //変更点 CELL/ROW
            xlsBookData.nameInfo.ChangeAddress(xlsBookData.currentSheetNo, 0, sy, 0, count, 0, 0, data);
            // The name table is told about count rows deleted at sy. Across this file the four
            // count arguments go in the order column deletes, row deletes, column inserts, row
            // inserts.
            return 0;
        }

        /**
        <summary>
        行クリア
        </summary>
        <param name="sy">クリア開始行</param>
        <param name="count">クリア行数</param>
        <returns>0:正常終了 負数:エラー</returns>*/
        internal int RowClear(int sy, int count)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            //不正パラメータ
            if (count < 1 || sy + count > XlsShared.XLS_MAXROW) return -32;

            for (int cnt = 0; cnt < count; cnt++)
            {
                // The rows from sy to sy + count - 1 are cleared one at a time. The first failure
                // stops the loop with -20, leaving the rows already cleared.
                if (data.RowClear(sy + cnt) != 0) return -20;
            }

            return 0;
        }

        /**
        <summary>
        行挿入
        </summary>
        <param name="sy">挿入開始行</param>
        <param name="count">挿入行数</param>
        <returns>0:正常終了 負数:エラー</returns>*/
        internal int RowInsert(int sy, int count)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            //不正パラメータ
            if (count < 1 || sy + count > XlsShared.XLS_MAXROW) return -32;

            //行挿入
            for (int cnt = 0; cnt < count; cnt++)
            {
                // Each pass inserts at sy. The first failure returns -23 before the used range or
                // the name table are updated.
                if (data.RowInsert(sy) != 0) return -23;
            }
            

            //使用範囲更新
            if (this.sPoint.value >= (sy << 8))
                this.sPoint.value += (count << 8);
            // Each packed used-range bound at or after row sy moves down count rows, because count
            // << 8 is added. Example: sy 5, count 2 and an end at row 10, column 3 (2563) gives
            // 3075, which is row 12, column 3.
            if (this.ePoint.value >= (sy << 8))
                this.ePoint.value += (count << 8);

            //変更点 CELL/ROW
            xlsBookData.nameInfo.ChangeAddress(xlsBookData.currentSheetNo, 0, sy, 0, 0, 0, count, data);

            // 0 comes back only after data, the used range and the name table have all been
            // updated.
            return 0;
        }

        /**
        <summary>
        行コピー
        </summary>
        <param name="sy">コピー元行</param>
        <param name="dy">コピー先行</param>
        <returns>0:正常終了 負数:エラー</returns>*/
        internal int RowCopy(int sy, int dy)
        {
            //対応BookDataがない
           if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            //行クリップ
            if (data.RowCopy(sy, dy) != 0) return -10;
 
            // Every failure of data.RowCopy becomes -10.
            return 0;
        }

        /**
        <summary>
        別シートの行をコピー
        </summary>
        <param name="sy">コピー開始行</param>
        <param name="count">コピー行数</param>
        <param name="sheetNo">シート番号</param>
        <param name="dy">貼付先開始行</param>
        <returns>0:正常終了 負数:エラー</returns>*/
        internal int RowCopyEx(int sy, int count, int sheetNo, int dy)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            //対象シートクラス 取得
            XlsSheetData xsdCopy = xlsBookData.xlsSheetData[sheetNo];
            // sheetNo is used as an index into xlsSheetData without a range check. An empty slot
            // gives -6.
            if (xsdCopy == null) return -6;

            //行クリップ
            if (data.RowCopyEx(sy, count, xsdCopy.data, dy) != 0) return -21; 
            
            // The other sheet's data object is passed to data.RowCopyEx, and any failure becomes
            // -21.
            return 0;
        }

        /**
        <summary>
        行クリップ
        </summary>
        <param name="sy">クリップ元行</param>
        <returns>0:正常終了 負数:エラー</returns>*/
        internal int RowClip(int sy)
        {
            // RowClip is RowCopy with destination -1, so it shares RowCopy's checks and its error
            // -10.
            return RowCopy(sy, -1);
        }

        /**
        <summary>
        行ペースト
        行クリップで取り込んだ範囲をペースト(別シートへの行クリップも対象)
        </summary>
        <param name="dy">ペースト先</param>
        <returns>0:正常終了 負数:エラー</returns>*/
        internal int RowPaste(int dy)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            // 貼付
            if (data.RowPaste(dy) != 0) return -22;
          
            return 0;
        }
        #endregion

        #region ブロック構造操作関数

        /**
        <summary>
        ブロッククリア
        </summary>
        <param name="sx">クリア開始列</param>
        <param name="sy">クリア開始行</param>
        <param name="dxCount">クリア列数</param>
        <param name="dyCount">クリア行数</param>
        <returns>0:正常終了 負数:エラー</returns>
        */
        internal int BlockClear(int sx, int sy, int dxCount, int dyCount)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            // MERGECELL.sx is set to 0xFFFF before the clear runs, whether or not the clear
            // succeeds.
            this.MERGECELL.sx = 0xFFFF;

            //ブロッククリア
            if (data.BlockClear(sx, sy, dxCount, dyCount) != 0) return -20;
          
            return 0;
        }
    
        /**
        <summary>
        ブロックコピー
        </summary>
        <param name="sx">コピー開始列</param>
        <param name="sy">コピー開始行</param>
        <param name="dxCount">コピー列数</param>
        <param name="dyCount">コピー行数</param>
        <param name="dx">コピー先開始列</param>
        <param name="dy">コピー先開始行</param>
        <returns>0:正常終了 負数:エラー</returns>
        */
        internal int BlockCopy(int sx, int sy, int dxCount, int dyCount, int dx, int dy)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            //ブロックコピー
            if (data.BlockCopy(sx, sy, dxCount, dyCount, dx, dy) != 0) return -21;
            
            return 0;
        }

        /**
        <summary>
        ブロッククリップ
        </summary>
        <param name="sx">クリップ開始列</param>
        <param name="sy">クリップ開始行</param>
        <param name="dxCount">クリップ列数</param>
        <param name="dyCount">クリップ行数</param>
        <returns>0:正常終了 負数:エラー</returns>
        */
        internal int BlockClip(int sx, int sy, int dxCount, int dyCount)
        {
            // BlockClip is BlockCopy with destination -1, -1, so any failure gives -21.
            return BlockCopy(sx, sy, dxCount, dyCount, -1, -1);
        }

        /**
        <summary>
        ブロックペースト
        ブロッククリップで取り込んだ範囲をペースト(行単位クリップで取り込んだ範囲も対象)
        </summary>
        <param name="dx">ペースト先開始列</param>
        <param name="dy">ペースト先開始行</param>
        <returns>0:正常終了 負数:エラー</returns>
        */
        internal int BlockPaste(int dx, int dy)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;   

            //ペースト
            if (data.BlockPaste(dx, dy, null) != 0) return -21;
   
            return 0;
        }
        #endregion

        #region 列構造操作関数
        /**
        <summary>
        列削除
        </summary>
        <param name="sx">削除開始列</param>
        <param name="count">削除列数</param>
        <returns>0:正常終了 負数:エラー</returns>
        */
        internal int ColumnDelete(int sx, int count)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            //列削除
            if (data.ColumnDelete(sx, count) != 0) return -24;

            //変更点 CELL/ROW
            xlsBookData.nameInfo.ChangeAddress(xlsBookData.currentSheetNo, sx, 0, count, 0, 0, 0, data);
            // Any failure of data.ColumnDelete returns -24 before the name table is updated. On
            // success the column delete count goes in the third count slot.
            return 0;
        }

        /**
        <summary>
        列クリア
        </summary>
        <param name="sx">クリア開始列</param>
        <param name="count">クリア列数</param>
        <returns>0:正常終了 負数:エラー</returns>
        */
        internal int ColumnClear(int sx, int count)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            //列クリア
            if (data.ColumnClear(sx, count) != 0) return -20;

            return 0;
        }

        /**
        <summary>
        列挿入
        </summary>
        <param name="sx">挿入開始列</param>
        <param name="count">挿入列数</param>
        <returns>0:正常終了 負数:エラー</returns>
        */
        internal int ColumnInsert(int sx, int count)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            //列挿入
            if (data.ColumnInsert(sx, count) != 0) return -23;
          
            //変更点 CELL/ROW
            xlsBookData.nameInfo.ChangeAddress(xlsBookData.currentSheetNo, sx, 0, 0, 0, count, 0, data);
            // The inserted count goes in the column insert slot of ChangeAddress.
            return 0;
        }

        /**
        <summary>
        列コピー
        本来の列コピーとは意味が異なるが仕方がない
        １行単位での動作
        </summary>
        <param name="sx">コピー開始列</param>
        <param name="dx">コピー先開始列</param>
        <returns>0:正常終了 負数:エラー</returns>
        */
        internal int ColumnCopy(int sx, int dx)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            //列クリップ
            if (data.ColumnCopy(sx, dx) != 0) return -21;
          
            return 0;
        }

        /**
        <summary>
        列クリップ
        </summary>
        <param name="sx">クリップ開始列</param>
        <returns>0:正常終了 負数:エラー</returns>
        */
        internal int ColumnClip(int sx)
        {
            // ColumnClip is ColumnCopy with destination -1 and reports its failures as -21.
            return ColumnCopy(sx, -1);
        }

        /**
        <summary>
        列ペースト
        列クリップで取り込んだ範囲をペースト(別シートへの列クリップも対象)
        </summary>
        <param name="dx">ペースト先</param>
        <returns>0:正常終了 負数:エラー</returns>
        */
        internal int ColumnPaste(int dx)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            //列ペースト
            if (data.ColumnPaste(dx) != 0) return -22;
  
            return 0;
        }
        #endregion

        #region 取得系関数
        /**
        <summary>
        セル属性番号取得
        </summary>
        <param name="x">指定セルX座標</param>
        <param name="y">指定セルY座標</param>
        <returns>0以上:属性番号 負数:エラー</returns>
        */
         internal int GetCellAttrNo(int x, int y)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            // The result code of CellDataGet is not checked. md starts at -1, so -1 comes back
            // unless the call writes md.
            short type = -1;
            byte[] b = null;
            short md = -1;
            int formulaAddrs = -1;
            data.CellDataGet(x, y, ref type, ref b, ref md, ref formulaAddrs);
            return md;
        }

       /**
      <summary>
      指定セル内容の取得
      </summary>
      <param name="x">指定セルX座標</param>
      <param name="y">指定セルY座標</param>
      <param name="num">整数値(RC_NUMBER以外での取得は正式内容が返ってこない)</param>
      <param name="dbl">実数値</param>
      <param name="s">文字列データ</param>
      <param name="xfno">XF番号</param>
      <param name="formulaString">数式文字列</param>
      <returns>0以上:セルタイプ 負数:エラー</returns>
      */
        internal int GetCellData(int x, int y, ref int num, ref double dbl, ref string s, ref short xfno, ref string formulaString)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            // In read mode the cell is read straight from storage through the row's offset, and
            // xfno and formulaString are left untouched.
            if (xlsBookData.isReadMode)
            {
                //シートデータは読込モードの時、大容量対応の制約がある
                int lenPtr = xlsBookData.GetRowOffset(y); //指定行のオフセット取得
                // A row without a known offset gives -7. A storage result of -3 gives -8, any
                // other failure -7, and success returns the storage's cell type.
                if (lenPtr < 0) return -7;

                int cellType = 0;
                int result = xlsBookData.baseXlsStorage.GetCellData(x, y, ref cellType, ref num, ref dbl, ref s, lenPtr);
                if (result == -3) return -8;
                if (result != 0) return -7;
                return cellType;
            }


            byte[] buf = null;
            // The type codes from CellDataGetEx are rewritten below so callers see 4 for every
            // kind of text.
            int type = data.CellDataGetEx(x, y, ref num, ref dbl, ref buf, ref xfno, ref formulaString, xlsBookData);
            // Type 4 holds a shared-string index in buf's first four bytes. Example: buf 3,0,0,0
            // reads shared string 3.
            if (type == 4)
            {
                s = "";
                if (buf == null) return -1;
                s = xlsBookData.baseXlsStorage.sharedString.GetString(XlsBitConverter.ToInt32(buf, 0));
            }

            // Type 6 is inline text decoded from offset 0. A null buf returns -1 with s empty.
            if (type == 6)
            {
                s = "";
                if (buf == null) return -1;

                type = 4;
                s = XlsShared.GetUniString(buf, 0, 1);
            }

            // Type 5 is text decoded from offset 2 of buf and also reported as 4.
            if (type == 5)
            {
                type = 4;
                s = XlsShared.GetUniString(buf, 2, 1);
            }

            // A cell of type -1 that still has a formula is reported as type 4 with empty text.
            if (type == -1 && !string.IsNullOrEmpty(formulaString))
            {
                type = 4;
                s = "";
            }
            return type;
        }
  

        /**
        <summary>
        指定セル取得(X座標、Y座標、Type三つ取得で使われることを前提)
        loop処理内では使い方が解らない為、一切チェックなし
        </summary>
        <param name="x">指定セルX座標</param>
        <param name="y">指定セルY座標</param>
        <param name="xfno">XF番号</param>
        <param name="s">文字列データ</param>
        <param name="type">データタイプ</param>
        <param name="dbl">実数値</param>
        <param name="num">整数値(RC_NUMBER以外での取得は正式内容が返ってこない)</param>
        <param name="formulaString">数式文字列</param>
        <param name="isFirst">初回のみtrue</param>
        <returns>true:取得 false:エラー or データなし</returns>
        */
        internal bool GetData(ref int x, ref int y, ref int xfno, ref string s, ref int type, ref double dbl, ref int num, ref string formulaString, bool isFirst)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return false;

            // The RK decode flag is written on each decode but never read.
            bool Abort = false;

            //データ
            CellReadCtrl crc = this.xlsBookData.baseXlsStorage.cellReadCtrl;
            // isFirst restarts the read: it resets the MULRK/MULBLANK state in crc, rewinds data
            // and clears the MULRK marker. Calls without it continue from the previous one.
            if (isFirst)
            {
                crc.Init();

                data.Top();
                this.xlsBookData.baseXlsStorage.isBlank = false;
            }

            //MULRK続く場合、次の処理へスキップ
            if (crc.multiRKCount > 0 && this.xlsBookData.baseXlsStorage.isBlank)
            {
                // isBlank true marks a MULRK run that has cells left. rkCount is advanced before
                // it is used, and sx is post-incremented for the column. Example: a MULRK over
                // columns 2-4 returns column 2 when read, then 3 and 4 here. After the last,
                // multiRKCount is 0 and readLength goes back to 0.
                crc.rkCount++;
                x = crc.sx++;
                y = crc.sy;
                xfno = crc.rkRec[crc.rkCount].ixfe;
                type = 2;
                crc.multiRKCount--;
                dbl = XlsStorage.RKToDouble(crc.rkRec[crc.rkCount].rk, ref Abort);
                if (crc.multiRKCount == 0) this.xlsBookData.baseXlsStorage.readLength = 0;
                return true;
            }
            // Cleared here so that a pending count without the marker can only mean a MULBLANK
            // run.
            this.xlsBookData.baseXlsStorage.isBlank = false;

                
                    //MULBLANK続く場合、次の処理へスキップ
                if (crc.multiRKCount > 0)
                    {
                        // MULBLANK cells take their XF numbers from the xfno array filled when the
                        // record was read, and are reported as type 0 (blank).
                        crc.rkCount++;
                    x = crc.sx++;
                    y = crc.sy;
                        xfno = this.xlsBookData.baseXlsStorage.xfno[crc.rkCount];
                        type = 0;
                        crc.multiRKCount--;
                        if (crc.multiRKCount == 0) this.xlsBookData.baseXlsStorage.readLength = 0;
                        return true;
                    }

            //SortedRead利用 : SSTの読込み高速化
            short id, len;
            byte[] buffer;
            id = -1;
            len = -1;
            buffer = null;
                   // Each pass reads one record. A matched case or the return after the switch
                   // ends the call, so exactly one record is consumed per call. false comes only
                   // when SortedRead runs out.
                   while( data.SortedRead(ref id, ref len, ref buffer, 0) == 0  )
                   {
                // Only the low byte of the id is compared, so 0x0001 and 0x0201 both reach the
                // BLANK case, and 0x0003 and 0x0203 both reach NUMBER.
                int nType = id & 0xFF;
                switch (nType)
                    {
                    // Type codes are 0 for blank, 1 for text and 2 for number.
                    case 0x01: //BLANK
                        BLANK bl = new BLANK(buffer);
                        x = bl.col;
                        y = bl.rw;
                        xfno = bl.ixfe;
                        type = 0;
                        return true;

                    case 0x04: //LABEL
                    case 0xD6: //214;
                        LABEL la = new LABEL(buffer);
                        x = la.col;
                        y = la.rw;
                        xfno = la.ixfe;
                        type = 1;
                        // An empty label leaves s as the caller passed it.
                        if (la.cch != 0 && la.rgch != null)
                        {
                            s = XlsShared.GetUniString(la.rgch, 0, 1);
                        }
                        return true;

                    case 0xBE: //190 MULBLANK
                        MULBLANK mb = new MULBLANK(buffer); //マルチブランク
                        crc.rkCount = 0; //次のNextData用
                        crc.sx = mb.colFirst; //先頭位置
                        crc.sy = mb.rw; //先頭位置
                        // The last column is read from the record's final 2 bytes. The run length
                        // is last - first + 1, capped by the XF entries in the record and by the
                        // size of the shared xfno array. Example: columns 1-5 give 5.
                        crc.ex = XlsBitConverter.ToInt16(buffer, len - 2); //終了位置
                        crc.multiRKCount = crc.ex - crc.sx + 1; //残数
                        // A run that is empty after capping returns true without setting a
                        // position.
                        if (crc.multiRKCount > mb.rgixfe.Length) crc.multiRKCount = mb.rgixfe.Length;
                        if (crc.multiRKCount > this.xlsBookData.baseXlsStorage.xfno.Length) crc.multiRKCount = this.xlsBookData.baseXlsStorage.xfno.Length;
                        if (crc.multiRKCount < 1) return true;
                        // The XF numbers are kept in storage so the following calls can return the
                        // rest of the run.
                        Array.Copy(mb.rgixfe, this.xlsBookData.baseXlsStorage.xfno, crc.multiRKCount);
                        x = crc.sx++;
                        y = crc.sy;
                        xfno = this.xlsBookData.baseXlsStorage.xfno[crc.rkCount];
                        type = 0;
                        crc.multiRKCount--;
                        // While a run is pending, readLength holds the record size including its
                        // 4-byte header.
                        this.xlsBookData.baseXlsStorage.readLength = len + 4;
                        return true;

                    case 0xFD: //253 LABELSST
                        LABELSST ls = new LABELSST(buffer);
                        x = ls.col;
                        y = ls.rw;
                        xfno = ls.ixfe;
                        type = 1;
                        // isst indexes the shared-string table.
                        s = this.xlsBookData.baseXlsStorage.sharedString.GetString((int)ls.isst);
                        return true;

                    case 0x03: //NUMBER
                        NUMBER nu = new NUMBER(buffer);
                        x = nu.col;
                        y = nu.rw;
                        xfno = nu.ixfe;
                        type = 2;
                        // NUMBER carries a 64-bit double read directly.
                        dbl = nu.num;
                        return true;
                    
                    case 0x7E: //126 RK
                        RK rk = new RK(buffer);
                        x = rk.col;
                        y = rk.rw;
                        xfno = rk.rkrec.ixfe;
                        type = 2;
                        Abort = false;
                        dbl = XlsStorage.RKToDouble(rk.rkrec.rk, ref Abort);
                        return true;
                    
                    case 0xBD: //189 MULRK
                        // The RK constructor reads the row and column at the start. The per-cell
                        // entries are read separately below.
                        rk = new RK(buffer); //常に index 0 が入っている
                        crc.rkCount = 0; //次のNextData用
                        crc.sx = rk.col; //先頭位置
                        crc.sy = rk.rw; //先頭位置
                        crc.ex = XlsBitConverter.ToInt16(buffer, len - 2); //終了位置
                        crc.multiRKCount = crc.ex - crc.sx + 1; //残数
                        // The body is a 4-byte row/column header, 6-byte entries and a trailing
                        // 2-byte last column. The count is therefore capped at (len - 6) / 6.
                        // Example: len 24 allows 3 entries.
                        if (crc.multiRKCount > (len - 6) / 6) crc.multiRKCount = (len - 6) / 6;
                        if (crc.multiRKCount < 1) return true;
                        for (int j = 0; j < crc.multiRKCount; j++)
                        {
                            // Entry j starts at byte 4 + j * 6.
                            crc.rkRec[j] = new RKREC(buffer, 4 + j * 6); //4=最初に読んだRK分
                        }
                        x = crc.sx++;
                        y = crc.sy;
                        xfno = crc.rkRec[crc.rkCount].ixfe;
                        type = 2;
                        crc.multiRKCount--;
                        Abort = false;
                        dbl = XlsStorage.RKToDouble(crc.rkRec[crc.rkCount].rk, ref Abort);
                        // Marks the MULRK run for the branch at the top of the next call.
                        this.xlsBookData.baseXlsStorage.isBlank = true;
                        this.xlsBookData.baseXlsStorage.readLength = len + 4; //EOF対策
                        return true;

                    case 0x06: //FORMULA
                        // The formula text is produced for every FORMULA record before its result
                        // is decoded.
                        formulaString = ParseFormula.FormulaToString(id, buffer, xlsBookData);
                        FORMULA fo = new FORMULA(buffer); //通常の式
                        x = fo.col;
                        y = fo.rw;
                        xfno = fo.ixfe;
                        // A 16-bit value of -1 at offset 12 means the result is not a number. Byte
                        // 6 then gives the result kind and byte 8 its value.
                        if (XlsBitConverter.ToInt16(buffer, 12) == -1)
                        { //文字列判定
                            short fOption = buffer[6]; //先頭データがどのタイプ化を示すオプション
                            short data0 = buffer[8]; //文字列データ(※特殊な形態 FORMULAバイナリ末尾にSTRINGレコードがある
                            // nowNode.slen is taken as the end of the FORMULA body inside buffer.
                            // Records that follow it are examined from there.
                            int addrs = (data.nowNode.slen); //FORMULAデータ終端位置取得
                            //数式その他特殊なフォーマットの時
                            switch (fOption)
                            {
                                // A boolean result becomes the text TRUE or FALSE.
                                case 0x01: //論理値
                                    type = 1;
                                    if (data0 != 0) s = "TRUE";
                                    else s = "FALSE";
                                    break;
                                case 0x02: //エラー
                                    type = 1;
                                    switch (data0)
                                    {
                                        // Any error code not listed, including 0, becomes #NULL!.
                                        case 0x07: s = "#DIV/0!"; break; //ゼロ除算
                                        case 0x0F: s = "#VALUE!"; break; //不正値
                                        case 0x17: s = "#REF!"; break; //参照エラー
                                        case 0x1D: s = "#NAME?"; break; //名前定義エラー
                                        case 0x24: s = "#NUM!"; break; //数値オーバー
                                        case 0x2A: s = "#N/A"; break; //参照なし
                                        default: s = "#NULL!"; break; //空参照              
                                    }
                                    break;
                                case 0x03: //空文字列
                                    type = 1;
                                    // An empty-string result is reported as text with s null.
                                    s = null;
                                    break;
                                default:
                                    // At least 6 bytes past the FORMULA body mean a record header
                                    // and some body follow.
                                    if (len >= (addrs + 6))
                                    { //STRINGレコードが存在する
                                        short r0 = XlsBitConverter.ToInt16(buffer, addrs); //ID=0207
                                        short r1 = XlsBitConverter.ToInt16(buffer, addrs + 2); //LENGTH
                                        short adj = 0; //反復オフセット値
                                        // Records with id 0x0221 or 0x0236 are skipped by adding
                                        // header plus length to adj. Example: a skipped record of
                                        // length 20 moves the next header 24 bytes on.
                                        while ((r0 == 0x0221) || (r0 == 0x0236))
                                        {
                                            adj += (short)(r1 + 4);
                                            if (buffer.Length <= addrs + adj) break;
                                            r0 = XlsBitConverter.ToInt16(buffer, addrs + adj);
                                            r1 = XlsBitConverter.ToInt16(buffer, addrs + adj + 2);
                                        }
                                        // Only a STRING record (0x0207) gives the text result.
                                        // Otherwise type and s keep the caller's values.
                                        if (r0 == 0x0207) //STRING
                                        {
                                            STRING sr = new STRING(buffer, addrs + adj + 4);
                                            type = 1;
                                            s = XlsShared.GetUniString(sr.rgch, 0, sr.grbit);
                                            break;
                                        }
                                    }
                                    break;
                            }
                        }
                        else
                        {
                            // A numeric result is returned as type 2 from fo.num.
                            type = 2;
                            dbl = fo.num;
                        }

                        return true;

                    case 0x07:
                        formulaString = ParseFormula.FormulaToString(id, buffer, xlsBookData);
                        // A STRING record on its own only sets formulaString and leaves the
                        // switch.
                        break;

                    case 0x05: //BOOLERR
                        BOOLERR be = new BOOLERR(buffer);
                        x = be.col;
                        y = be.rw;
                        xfno = be.ixfe;
                        type = 1;
                        // An fError of 0 means a boolean taken from bBoolErr. Otherwise s is
                        // chosen by switching on fError.
                        if (be.fError == 0)
                        {
                            if (be.bBoolErr != 0) s = "TRUE";
                            else s = "FALSE";
                        }
                        else
                        {
                            switch (be.fError)
                            {
                                case 0x07: s = "#DIV/0!"; break; //ゼロ除算
                                case 0x0F: s = "#VALUE!"; break; //不正値
                                case 0x17: s = "#REF!"; break; //参照エラー
                                case 0x1D: s = "#NAME?"; break; //名前定義エラー
                                case 0x24: s = "#NUM!"; break; //数値オーバー
                                case 0x2A: s = "#N/A"; break; //参照なし
                                default: s = "#NULL!"; break; //空参照              
                            }
                        }
                        return true;

                    default:
                        break;
                    }
                // Records that match no case, and 0x07, end here. true comes back with x, y and
                // type left as the caller passed them.
                return true;
            }

            return false;
        }

        /**
        <summary>
        指定位置以降の任意のセルを取得
        NextData を使い切った状態で一旦呼ばれ、その内容をリストにキャッシュして情報取得を行うロジックになっている。
        </summary>
        <remarks>連番で呼ばれても動かない</remarks>
        <param name="x">検索を開始するX座標(引数で変更される)</param>
        <param name="y">検索を開始するY座標(引数で変更される)</param>
        <param name="xfno">XF番号</param>
        <param name="s">文字列</param>
        <param name="type">タイプ</param>
        <param name="dbl">実数値</param>
        <param name="num">整数値(RC_NUMBER以外での取得は正式内容が返ってこない)</param>
        <param name="formulaString">数式文字列</param>
        <returns>0:正常終了 負数:エラー</returns>
        */
        internal int GetReadBin(ref int x, ref int y, ref int xfno, ref string s, ref int type, ref double dbl, ref int num, ref string formulaString, ref int offset)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            // The sheet list is walked in BOUNDSHEET order up to the current sheet, to reach that
            // sheet's start position lbPlyPos.
            XLBOUNDSHEET p = this.xlsBookData.baseXlsStorage.sheetList;
            //boundSheetの登録数で展開
            //GetStorageCurrentNoで取得したシート番号はboundSheetの並び順になっているので、
            //このシート番号までループすれば次ページ以降のポインタ数がわかる
            if (p == null) return -1;
            {
                int i = xlsBookData.maxSheet;
                for (int j = 0; j < i; j++)
                {
                    // A negative offset stops the walk at once. The first sheet's entry is then
                    // used whatever the current sheet is.
                    if (offset < 0)
                    {
                        break;
                    }
                    if (xlsBookData.currentSheetNo == j)
                    {
                        // An offset at or beyond the sheet start is taken as absolute.
                        if (offset >= p.lbPlyPos)
                        {
                            break;
                        }
                        else
                        {
                            // A smaller offset is taken as relative to the sheet start. Example:
                            // lbPlyPos 4096 and offset 100 give 4196.
                            offset = offset + p.lbPlyPos;
                            break;
                        }
                    }
                    p = p.next;
                }
                // The storage reads from offset with the reached sheet's start passed alongside.
                return this.xlsBookData.baseXlsStorage.GetReadBin(this.xlsBookData.currentSheetNo, ref x, ref y, ref xfno, ref s, ref type, ref dbl, ref num, ref formulaString, offset, p.lbPlyPos);
            }
        }

        /**
        <summary>
        共有文字列数の取得
        </summary>
        <returns>共有文字列数(デフォルト値:0) もしくは負数:エラー</returns>
        */
        internal int GetSharedStringCount()
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            // The stored string count is cast to int.
            return (int)this.xlsBookData.baseXlsStorage.sharedString.stringCount;
        }

        /**
        <summary>
        共有文字列の取得
        </summary>
        <param name="index">インデックス</param>
        <returns>共有文字列 or NULL(エラー)</returns>
        */
        internal string GetSharedString(int index)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return null;

            return this.xlsBookData.baseXlsStorage.sharedString.GetString(index);
        }

        /**
        <summary>
        変数名情報の取得
        </summary>
        <param name="varName">変数名</param>
        <param name="x">検索を開始するX座標(引数で変更される)</param>
        <param name="y">検索を開始するY座標(引数で変更される)</param>
        <param name="xfno">XF番号</param>
        <param name="index">索引</param>
        <returns>0:正常終了 負数:エラー</returns>
        */
        internal int GetVarNameInfo(string varName, ref int x, ref int y, ref int xfno, ref int index)
        {
            // index is a cursor. A negative index starts a new search through xlsVarName.start,
            // which sets i. Otherwise the entry right after index is checked.
            int i = index + 1;
            if (index < 0 && xlsVarName.start(varName, ref i) == false) return -37;
            if (i >= xlsVarName.varNameList.Count) return -37;
            VarName vName = xlsVarName.varNameList[i];
            if (vName == null) return -37;
            // Only an entry with the same name, ignoring case, is accepted. A match sets index to
            // its position, so repeated calls walk consecutive matching entries until one differs,
            // which gives -37.
            if (string.Compare(vName.str, varName, StringComparison.OrdinalIgnoreCase) != 0) return -37;
            index = i;
            x = vName.sx;
            y = vName.sy;
            xfno = vName.ixfe;
            return 0;
        }

        /**
        <summary>
        変数名数の取得
        </summary>
        <returns>変数名数(デフォルト値:0) もしくは負数:エラー</returns>
        */
        internal int GetVarNameCount()
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            return xlsVarName.varNameList.Count;
        }

        /**
        <summary>
        全変数名の取得
        </summary>
        <param name="s">変数名 全ての要素が入る</param>
        <param name="x">検索を開始するX座標 全ての要素が入る</param>
        <param name="y">検索を開始するY座標 全ての要素が入る</param>
        <returns>変数名数(デフォルト値:0) もしくは負数:エラー</returns>
        */
        internal int GetAllVarNames(ref string[] s, ref int[] x, ref int[] y)
        {
            //対応BookDataがない
            if (this.xlsBookData == null || this.xlsBookData.baseXlsStorage == null) return (int)RetNum.ERR_FILENOTOPEN;

            int cnt = 0;
            int count = xlsVarName.varNameList.Count;
            // s is replaced when it is null or too short. A longer array keeps its extra entries
            // unchanged.
            if (s == null || s.Length < count) s = new string[count];
            for (int i = 0; i < count; i++)
            {
                VarName vName = xlsVarName.varNameList[i];
                s[i] = vName.str;
                // x and y are never reallocated. They are filled only as far as their own lengths
                // reach.
                if (x != null && x.Length > i) x[i] = vName.sx;
                if (y != null && y.Length > i) y[i] = vName.sy;
                cnt++;
            }
            // The count equals the number of names in the list.
            return cnt;
        }
        #endregion
    }
}
