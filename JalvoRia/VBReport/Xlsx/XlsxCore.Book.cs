/*
 * XlsxCore (this part): the .xlsx engine's book, sheet, style and page members, over the library's
 * own zip container (XlsxZip) and NPOI's XSSF model read from its entries.
 * Build it with the Document's core check word (new XlsxCore(word)); a core made with another word
 * does nothing (IsValid() is false: every member returns at once).
 * Units and codes are those of XlsCore: zero-based x = column, y = row; column widths 1/256 character;
 * row heights 1/100 point (GetRowHeightEx); margins 0.1 mm (header/footer mm); orientation 1 portrait,
 * 2 landscape. Font colours are 0x00BBGGRR; cell attribute colours are palette indexes (nearest colour
 * of the 64-colour palette, 64 automatic).
 */
using JalvoRia.Xls;
using JalvoRia.Xlsx;
using JalvoRia.VBReport.Xls;
using NPOI.SS.UserModel;
using NPOI.SS.Util;
using NPOI.XSSF.UserModel;
using NPOI.XSSF.UserModel.Extensions;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;

namespace JalvoRia.VBReport.Xlsx
{
    public partial class XlsxCore : ReportCore, System.IDisposable
    {
        private const int _MAX_BUILTINFMT = 163;

        private XlsxBookInfo xlsxBookInfo = new XlsxBookInfo();
        private string cellString = "A1";
        private Stream serializeStream;
        private XlsxSerializer sourceXlsx;
        private XlsxSerializer actualXlsx;
        private bool clearVarNameFlg = true;
        private readonly Dictionary<int, XlsxVarName> varNames = new Dictionary<int, XlsxVarName>();
        private List<ICell> readCells;
        private int shapeIndex;

        public XlsxCore(int checkWord) : base(checkWord, ErrorNo.NC)
        {
            Initialize(true);
        }

        private bool IsOpen()
        {
            if (!IsValid() || xlsxBookInfo.xlsxBookData == null)
            {
                errorNo = ErrorNo.NotOpen;
                return false;
            }
            return true;
        }

        private void SetError(ErrorNo error)
        {
            errorNo = error;
        }

        private ISheet CurrentSheet
        {
            get { return xlsxBookInfo.xlsxSheetData == null ? null : xlsxBookInfo.xlsxSheetData.sheet; }
        }

        private XSSFWorkbook Book
        {
            get { return xlsxBookInfo.xlsxBookData.Workbook; }
        }

        public void Dispose()
        {
            if (!disposed)
            {
                CloseBookData();
                CloseStream();
                disposed = true;
            }
            GC.SuppressFinalize(this);
        }

        #region properties
        /// <summary>When true (the default) variable-name cells ("**Name") read as empty.</summary>
        public bool ClearVarNameFlg
        {
            get { return clearVarNameFlg; }
            set { clearVarNameFlg = value; }
        }

        public int SheetCount
        {
            get { return IsOpen() ? Book.NumberOfSheets : 0; }
        }

        public int SheetNo
        {
            get { return xlsxBookInfo.sheetNo; }
            set
            {
                if (!IsOpen())
                    return;
                if (value < 0 || value >= Book.NumberOfSheets)
                {
                    SetError(ErrorNo.SheetNo);
                    return;
                }
                SelectSheet(value);
            }
        }

        public string SheetName
        {
            get { return IsOpen() ? Book.GetSheetName(xlsxBookInfo.sheetNo) : ""; }
        }

        public bool IsVisibleSheet
        {
            get { return IsOpen() && !Book.IsSheetHidden(xlsxBookInfo.sheetNo) && !Book.IsSheetVeryHidden(xlsxBookInfo.sheetNo); }
        }

        public bool IsDspZeros
        {
            get { return IsOpen() && CurrentSheet.DisplayZeros; }
        }
        #endregion

        #region book
        /// <summary>Opens an .xlsx workbook (a password opens an encrypted one).</summary>
        public ErrorNo OpenBook(string fileName, string password)
        {
            if (!IsValid())
                return errorNo = ErrorNo.NotOpen;
            if (xlsxBookInfo.xlsxBookData != null)
                return errorNo = ErrorNo.DupOpen;
            if (string.IsNullOrEmpty(fileName) || !File.Exists(fileName))
                return errorNo = ErrorNo.NotOpen;
            XlsxZip zip = new XlsxZip();
            zip.temporaryPath = temporaryPath;
            XlsxBookData bookData = null;
            try
            {
                if (!zip.LoadXmlx(fileName, password))
                {
                    zip.Dispose();
                    return errorNo = ErrorNo.NotExcel;
                }
                bookData = new XlsxBookData(zip);
                if (bookData.Workbook.NumberOfSheets == 0)
                    throw new InvalidDataException();
            }
            catch (Exception)
            {
                if (bookData != null)
                    bookData.Dispose();
                zip.Dispose();
                return errorNo = ErrorNo.NotExcel;
            }
            xlsxBookInfo = new XlsxBookInfo();
            xlsxBookInfo.xlsxZip = zip;
            xlsxBookInfo.xlsxBookData = bookData;
            xlsxBookInfo.fileName = fileName;
            xlsxBookInfo.openMode = OpenMode.Read;
            CT_font cFont = bookData.GetFont(0);
            if (cFont != null)
            {
                xlsxBookInfo.defaultFontPoint = cFont.fontKey.attr.sz;
                xlsxBookInfo.defaultFontName = Book.GetFontAt(0).FontName;
            }
            sourceXlsx = new XlsxSerializer();
            actualXlsx = new XlsxSerializer();
            varNames.Clear();
            int active = Book.ActiveSheetIndex;
            SelectSheet(active >= 0 && active < Book.NumberOfSheets ? active : 0);
            Initialize(false);
            return errorNo = ErrorNo.Normal;
        }

        /// <summary>Opens a saved report page for reading.</summary>
        public ErrorNo ReadBook(string fileName)
        {
            return OpenBook(fileName, "");
        }

        /// <summary>Closes the book, first writing it back to its file when save is true and it was changed.</summary>
        public ErrorNo CloseBook(bool save)
        {
            if (!IsValid() || xlsxBookInfo.xlsxBookData == null)
                return errorNo = ErrorNo.NotOpen;
            ErrorNo result = ErrorNo.Normal;
            if (save && !string.IsNullOrEmpty(xlsxBookInfo.fileName) && xlsxBookInfo.openMode == OpenMode.Write)
            {
                xlsxBookInfo.xlsxBookData.SetElementData();
                if (!xlsxBookInfo.xlsxZip.SaveXmlx(xlsxBookInfo.fileName))
                    result = ErrorNo.Write;
            }
            CloseBookData();
            return errorNo = result;
        }

        private void CloseBookData()
        {
            if (xlsxBookInfo.xlsxBookData != null)
            {
                xlsxBookInfo.xlsxBookData.Dispose();
                xlsxBookInfo.xlsxBookData = null;
            }
            if (xlsxBookInfo.xlsxZip != null)
            {
                xlsxBookInfo.xlsxZip.Dispose();
                xlsxBookInfo.xlsxZip = null;
            }
            xlsxBookInfo.xlsxSheetData = null;
            varNames.Clear();
            readCells = null;
            palette = null;
            paletteSlots = null;
        }

        private void SelectSheet(int no)
        {
            xlsxBookInfo.sheetNo = no;
            xlsxBookInfo.xlsxSheetData = xlsxBookInfo.xlsxBookData.SelectSheet(no);
            readCells = null;
        }
        #endregion

        #region sheets
        public string SheetName2(int no)
        {
            return IsOpen() ? SheetRead.SheetName(Book, no) : "";
        }

        /// <summary>Number of the sheet named (case-insensitive), or -1.</summary>
        public int SheetNo2(string name)
        {
            return IsOpen() ? SheetRead.SheetNo(Book, name) : -1;
        }
        #endregion

        #region cells and variable names
        /// <summary>The cell (x, y) of the current sheet; it also becomes the current cell.</summary>
        public XlsCell Pos(int x, int y)
        {
            if (!IsOpen() || x < 0 || y < 0 || x > 16383 || y > 1048575)
            {
                if (IsValid() && xlsxBookInfo.xlsxBookData != null)
                    SetError(ErrorNo.Locate);
                return new XlsCell(null, x, y);
            }
            PositionToCell(x, y, x, y);
            return new XlsCell(CurrentSheet, x, y);
        }

        /// <summary>Sets the current cell (range) as its A1 text.</summary>
        private void PositionToCell(int sx, int sy, int ex, int ey)
        {
            cellString = Tools.CellName(sx, sy);
            if (ex != sx || ey != sy)
                cellString += ":" + Tools.CellName(ex, ey);
        }

        /// <summary>
        /// The range of a cell text: an A1 address or range gives (X, Y) first and (Width, Height) last
        /// column and row, and cel its address; a variable name ("**Name") gives varname and -1s.
        /// </summary>
        private Rectangle CellToPosition(XlsxBookData bookData, string cs, ref string cel, ref string varname)
        {
            Rectangle r = new Rectangle(-1, -1, -1, -1);
            cel = "";
            varname = "";
            if (string.IsNullOrEmpty(cs))
                return r;
            string s = cs.Trim();
            if (bookData.IsKeyword(s))
            {
                varname = s;
                return r;
            }
            try
            {
                CellRangeAddress a = CellRangeAddress.ValueOf(s.Replace("$", ""));
                cel = s;
                return new Rectangle(a.FirstColumn, a.FirstRow, a.LastColumn, a.LastRow);
            }
            catch (Exception)
            {
                return r;
            }
        }

        /// <summary>The variable-name cells of the current sheet, sorted by name, then row and column.</summary>
        private XlsxVarName GetVarNames()
        {
            XlsxVarName names;
            if (varNames.TryGetValue(xlsxBookInfo.sheetNo, out names))
                return names;
            names = new XlsxVarName();
            foreach (ICell c in SheetRead.VarNameCells(CurrentSheet))
            {
                XlsxVarNameDef def = new XlsxVarNameDef();
                def.name = c.StringCellValue.Trim();
                def.sx = c.ColumnIndex;
                def.sy = c.RowIndex;
                def.xf = c.CellStyle.Index;
                names.SearchVarNameNo(def, true);
            }
            varNames[xlsxBookInfo.sheetNo] = names;
            return names;
        }

        /// <summary>Cell of the index-th (0 first) cell named name ("**Name"), or (-1, -1).</summary>
        private Point VarNamePos(string name, int index)
        {
            Point p = new Point(-1, -1);
            if (!IsOpen() || CurrentSheet == null || string.IsNullOrEmpty(name))
                return p;
            if (!name.StartsWith("**", StringComparison.Ordinal))
                name = "**" + name;
            int start = 0, count = 0;
            XlsxVarName names = GetVarNames();
            if (!names.GetVarIndexPosition(name, ref start, ref count) || index < 0 || index >= count)
                return p;
            XlsxVarNameDef def = names.GetVarNameDef(start + index);
            return def == null ? p : new Point(def.sx, def.sy);
        }
        #endregion

        #region palette, fonts, attributes, formats
        /// <summary>
        /// The 64 colours of the palette the attribute colours index: the standard palette, with the
        /// cell colours of the book that it lacks put in the slots from 63 down (slots 0-15 and those
        /// the book names by index stay as they are).
        /// </summary>
        public Color[] GetColorPalette()
        {
            if (!IsValid())
                return null;
            if (!IsOpen())
            {
                Color[] standard = new Color[64];
                for (int i = 0; i < 64; i++)
                    standard[i] = Tools.GetDefaultPalette(i);
                return standard;
            }
            return (Color[])BookPalette().Clone();
        }

        private Color[] palette;
        private Dictionary<int, int> paletteSlots;

        private Color[] BookPalette()
        {
            if (palette != null)
                return palette;
            palette = new Color[64];
            for (int i = 0; i < 64; i++)
                palette[i] = Tools.GetDefaultPalette(i);
            paletteSlots = new Dictionary<int, int>();
            List<XSSFColor> used = new List<XSSFColor>();
            for (int i = 0; i < Book.NumCellStyles; i++)
            {
                XSSFCellStyle s = (XSSFCellStyle)Book.GetCellStyleAt(i);
                used.Add(s.FillForegroundXSSFColor);
                used.Add(s.FillBackgroundXSSFColor);
                used.Add(s.GetBorderColor(BorderSide.LEFT));
                used.Add(s.GetBorderColor(BorderSide.RIGHT));
                used.Add(s.GetBorderColor(BorderSide.TOP));
                used.Add(s.GetBorderColor(BorderSide.BOTTOM));
                used.Add(s.DiagonalBorderXSSFColor);
            }
            bool[] reserved = new bool[64];
            foreach (XSSFColor c in used)
            {
                if (c != null && !c.IsAuto && c.IsIndexed && !c.IsRGB && c.Indexed < 64)
                    reserved[c.Indexed] = true;
            }
            int next = 63;
            foreach (XSSFColor c in used)
            {
                if (c == null || c.IsAuto || (c.IsIndexed && !c.IsRGB))
                    continue;
                byte[] rgb = ColorBytes(c);
                if (rgb == null)
                    continue;
                int key = (rgb[0] << 16) | (rgb[1] << 8) | rgb[2];
                if (paletteSlots.ContainsKey(key))
                    continue;
                int exact = Array.FindIndex(palette, 8, 56, p => p.R == rgb[0] && p.G == rgb[1] && p.B == rgb[2]);
                if (exact >= 0)
                {
                    paletteSlots[key] = exact;
                    continue;
                }
                while (next >= 16 && reserved[next])
                    next--;
                if (next < 16)
                    continue;
                palette[next] = Color.FromArgb(rgb[0], rgb[1], rgb[2]);
                reserved[next] = true;
                paletteSlots[key] = next;
                next--;
            }
            return palette;
        }

        /// <summary>Palette index of a colour (its own slot, else the nearest colour); automatic for none.</summary>
        private int PaletteIndex(XSSFColor c, int automatic)
        {
            if (c == null || c.IsAuto)
                return automatic;
            if (c.IsIndexed && !c.IsRGB && c.Indexed < 64)
                return c.Indexed;
            byte[] rgb = ColorBytes(c);
            if (rgb == null)
                return automatic;
            Color[] colors = BookPalette();
            int slot;
            if (paletteSlots.TryGetValue((rgb[0] << 16) | (rgb[1] << 8) | rgb[2], out slot))
                return slot;
            int best = 8;
            int bestDistance = int.MaxValue;
            for (int i = 8; i < 64; i++)
            {
                Color p = colors[i];
                int dr = p.R - rgb[0], dg = p.G - rgb[1], db = p.B - rgb[2];
                int d = dr * dr + dg * dg + db * db;
                if (d < bestDistance)
                {
                    bestDistance = d;
                    best = i;
                }
            }
            return best;
        }

        /// <summary>R, G, B of a colour with its tint applied, or null.</summary>
        private static byte[] ColorBytes(XSSFColor c)
        {
            byte[] rgb = null;
            try
            {
                rgb = c.GetRgbWithTint() ?? c.RGB;
            }
            catch (Exception)
            {
            }
            if (rgb == null)
                return null;
            if (rgb.Length == 4)
                return new byte[] { rgb[1], rgb[2], rgb[3] };
            return rgb;
        }

        /// <summary>
        /// Font ifnt: name, size in points, colour (0x00BBGGRR), style (bit0 bold, bit1 italic, bit2
        /// strike) and underline (0 none, 1 single, 2 double, 3/4 accounting).
        /// </summary>
        public ErrorNo GetFont(int ifnt, ref string fontName, ref double fontPoint, ref int color, ref int style, ref int underLine)
        {
            if (!IsOpen())
                return errorNo;
            if (ifnt < 0 || ifnt >= Book.NumberOfFonts)
                return errorNo = ErrorNo.Param;
            XSSFFont f = (XSSFFont)Book.GetFontAt((short)ifnt);
            fontName = f.FontName;
            fontPoint = f.FontHeightInPoints;
            XSSFColor fc = f.GetXSSFColor();
            byte[] rgb = (fc == null || fc.IsAuto) ? null : ColorBytes(fc);
            color = rgb == null ? 0 : (int)Tools.RGB(rgb[0], rgb[1], rgb[2]);
            SheetRead.FontStyle(f, ref style, ref underLine);
            return errorNo = ErrorNo.Normal;
        }

        /// <summary>Header and footer of the current sheet as "&amp;L..&amp;C..&amp;R.." texts.</summary>
        public ErrorNo GetHeaderFooter2(ref string header, ref string footer)
        {
            if (!IsOpen())
                return errorNo;
            SheetRead.HeaderFooter(CurrentSheet, ref header, ref footer);
            return errorNo = ErrorNo.Normal;
        }

        /// <summary>Highest attribute (XF) index, a start index (0) and the highest font index.</summary>
        public ErrorNo GetAttrCount(ref int attrCount, ref int index, ref int fontCount)
        {
            if (!IsOpen())
                return errorNo;
            attrCount = Book.NumCellStyles - 1;
            index = 0;
            fontCount = Book.NumberOfFonts - 1;
            return errorNo = ErrorNo.Normal;
        }

        /// <summary>Attribute (XF) number no.</summary>
        public ErrorNo GetAttr(int no, ref CellAttrInfo ci)
        {
            if (!IsOpen())
                return errorNo;
            if (no < 0 || no >= Book.NumCellStyles)
                return errorNo = ErrorNo.Param;
            if (ci == null)
                ci = new CellAttrInfo();
            XSSFCellStyle s = (XSSFCellStyle)Book.GetCellStyleAt(no);
            SheetRead.Attr(s, ci);
            ci.trot = s.Rotation;
            ci.alcO = ci.trot == 0xFF ? 1 : 0;
            ci.icvLeft = PaletteIndex(s.GetBorderColor(BorderSide.LEFT), 64);
            ci.icvRight = PaletteIndex(s.GetBorderColor(BorderSide.RIGHT), 64);
            ci.icvTop = PaletteIndex(s.GetBorderColor(BorderSide.TOP), 64);
            ci.icvBottom = PaletteIndex(s.GetBorderColor(BorderSide.BOTTOM), 64);
            ci.icvDiag = ci.dgDiag > 0 ? PaletteIndex(s.DiagonalBorderXSSFColor, 64) : 0;
            ci.icvFore = PaletteIndex(s.FillForegroundXSSFColor, 64);
            ci.icvBack = PaletteIndex(s.FillBackgroundXSSFColor, 65);
            return errorNo = ErrorNo.Normal;
        }

        /// <summary>Number format text of format index ifmt ("" when there is none).</summary>
        public string GetFormat(int ifmt)
        {
            return IsOpen() ? SheetRead.GetFormat(Book, ifmt) : "";
        }

        /// <summary>Attribute (XF) number set for a whole column, or -1.</summary>
        public int GetColXfNo(int col)
        {
            if (!IsOpen())
                return -1;
            return SheetRead.ColXfNo(CurrentSheet, col, 0);
        }
        #endregion

        #region cell reading
        /// <summary>
        /// Reads the cells of the current sheet one by one, row by row: readIndex 0 starts at the first
        /// cell; nextIndex is where the next call reads, and 0 after the last cell. type: 0 blank,
        /// 1 text (logical and error values as text), 2 number. formula: the formula text of a formula
        /// cell. A variable-name cell reads as blank while ClearVarNameFlg is set.
        /// </summary>
        public void GetReadBin(ref int x, ref int y, ref int xfno, ref string s, ref int type, ref double dbl,
            ref int num, ref string formula, int readIndex, ref int nextIndex)
        {
            if (!IsOpen())
            {
                nextIndex = 0;
                return;
            }
            if (readIndex == 0 || readCells == null)
                readCells = SheetRead.Cells(CurrentSheet);
            if (readIndex < 0 || readIndex >= readCells.Count)
            {
                nextIndex = 0;
                return;
            }
            ICell cell = readCells[readIndex];
            nextIndex = readIndex + 1;
            if (SheetRead.ReadCell(cell, ref x, ref y, ref xfno, ref s, ref type, ref dbl, ref num, ref formula) == CellType.String
                && clearVarNameFlg && xlsxBookInfo.xlsxBookData.IsKeyword(s.Trim()))
            {
                s = "";
                type = 0;
            }
        }

        /// <summary>
        /// The text of a value as its number format shows it. type 1 is text (a text section of the
        /// format is applied), others are numbers. changeColor gets the palette index of a [Colour]
        /// of the section used, isDateTime whether the format is a date or time.
        /// </summary>
        public string FormatCellData(int type, string s, double dbl, string fmt, int ifmt, bool doubleMode,
            ref int changeColor, ref bool isDateTime)
        {
            if (!IsValid())
                return "";
            return SheetRead.FormatCellData(type, s, dbl, fmt, ifmt, doubleMode, ref changeColor, ref isDateTime);
        }
        #endregion

        #region merges, names, print area, breaks
        public int GetMergeCellCount()
        {
            return IsOpen() ? xlsxBookInfo.xlsxSheetData.GetMergeCellCount() : 0;
        }

        /// <summary>Merged ranges: X, Y the first column and row, Width, Height the last column and row.</summary>
        public Rectangle[] GetMergeCellScope()
        {
            if (!IsOpen())
                return new Rectangle[0];
            XlsxSheetData sd = xlsxBookInfo.xlsxSheetData;
            Rectangle[] rects = new Rectangle[sd.GetMergeCellCount()];
            for (int i = 0; i < rects.Length; i++)
            {
                int lx = 0, ly = 0, rx = 0, ry = 0;
                sd.GetMergeCell(i, ref lx, ref ly, ref rx, ref ry);
                rects[i] = new Rectangle(lx, ly, rx, ry);
            }
            return rects;
        }

        private static bool IsBuiltInName(string name)
        {
            return name.StartsWith("_xlnm.", StringComparison.OrdinalIgnoreCase) || SheetRead.BuiltInNames.Contains(name);
        }

        /// <summary>Names defined in the book for the current sheet (not the built-in ones), or null.</summary>
        public string[] RangeNames()
        {
            if (!IsOpen())
                return null;
            return SheetRead.RangeNames(Book, xlsxBookInfo.sheetNo,
                n => n.IsFunctionName || string.IsNullOrEmpty(n.NameName) || IsBuiltInName(n.NameName));
        }

        /// <summary>The ranges a name refers to (X, Y first column and row; Width, Height last ones), or null.</summary>
        public Rectangle[] NameRangePos(string name)
        {
            if (!IsOpen() || string.IsNullOrEmpty(name))
                return null;
            return SheetRead.NameRangePos(Book, xlsxBookInfo.sheetNo, name);
        }

        /// <summary>Print areas of the current sheet (X, Y first column and row; Width, Height last ones), or null.</summary>
        public Rectangle[] GetPrintArea()
        {
            if (!IsOpen())
                return null;
            return SheetRead.RangesOf(Book.GetPrintArea(xlsxBookInfo.sheetNo));
        }

        public ErrorNo GetBreakCount(ref int vCount, ref int hCount)
        {
            if (!IsOpen())
                return errorNo;
            vCount = CurrentSheet.ColumnBreaks.Length;
            hCount = CurrentSheet.RowBreaks.Length;
            return errorNo = ErrorNo.Normal;
        }

        /// <summary>Column breaks into vBreak, at most count of them.</summary>
        public ErrorNo GetVBreak(int[] vBreak, int count)
        {
            if (!IsOpen())
                return errorNo;
            SheetRead.CopyBreaks(CurrentSheet.ColumnBreaks, vBreak, count);
            return errorNo = ErrorNo.Normal;
        }

        /// <summary>Row breaks into hBreak, at most count of them.</summary>
        public ErrorNo GetHBreak(int[] hBreak, int count)
        {
            if (!IsOpen())
                return errorNo;
            SheetRead.CopyBreaks(CurrentSheet.RowBreaks, hBreak, count);
            return errorNo = ErrorNo.Normal;
        }
        #endregion

        #region page
        /// <summary>Paper kind, zoom percent, orientation (1 portrait, 2 landscape) and print resolution.</summary>
        public ErrorNo GetPageMode2(ref int paperKind, ref int scale, ref int orientation, ref int resolution)
        {
            if (!IsOpen())
                return errorNo;
            SheetRead.PageMode(CurrentSheet, ref paperKind, ref scale, ref orientation, ref resolution);
            return errorNo = ErrorNo.Normal;
        }

        /// <summary>Paper size of the sheet in 0.1 mm (0 when it is the standard size of its kind) and its name.</summary>
        public ErrorNo GetPaperSize(ref int height, ref int width, ref string name)
        {
            if (!IsOpen())
                return errorNo;
            SheetRead.PaperSize(CurrentSheet, ref height, ref width, ref name);
            return errorNo = ErrorNo.Normal;
        }

        /// <summary>Margins: X left, Y top, Width right, Height bottom in 0.1 mm; header and footer in mm.</summary>
        public ErrorNo GetMargin(ref Rectangle margin, ref short header, ref short footer)
        {
            if (!IsOpen())
                return errorNo;
            SheetRead.Margin(CurrentSheet, ref margin, ref header, ref footer);
            return errorNo = ErrorNo.Normal;
        }

        /// <summary>Page order (1 across then down, 0 down then across) and centring (bit0 horizontal, bit1 vertical).</summary>
        public ErrorNo GetSheetMode(ref int order, ref int center)
        {
            if (!IsOpen())
                return errorNo;
            SheetRead.SheetMode(CurrentSheet, ref order, ref center);
            return errorNo = ErrorNo.Normal;
        }

        /// <summary>Widths of the first count columns in 1/256 character (0 for a hidden column).</summary>
        public ErrorNo GetColWidthEx(ref int[] widths, int count)
        {
            if (!IsOpen())
                return errorNo;
            if (widths == null || widths.Length < count)
                Array.Resize(ref widths, Math.Max(0, count));
            ISheet sheet = CurrentSheet;
            for (int i = 0; i < count; i++)
                widths[i] = sheet.IsColumnHidden(i) ? 0 : (int)sheet.GetColumnWidth(i);
            return errorNo = ErrorNo.Normal;
        }

        /// <summary>Heights of the first count rows in 1/100 point (0 for a hidden row).</summary>
        public ErrorNo GetRowHeightEx(int[] heights, int count)
        {
            if (!IsOpen())
                return errorNo;
            ISheet sheet = CurrentSheet;
            for (int i = 0; i < count && i < heights.Length; i++)
            {
                IRow r = sheet.GetRow(i);
                double points = r == null ? sheet.DefaultRowHeightInPoints : (r.ZeroHeight ? 0 : r.HeightInPoints);
                heights[i] = (int)Math.Round(points * 100);
            }
            return errorNo = ErrorNo.Normal;
        }
        #endregion

        #region validations, conditional formats, hyperlinks
        public int GetDataValidationCount()
        {
            return IsOpen() ? CurrentSheet.GetDataValidations().Count : 0;
        }

        public int GetConditionalFormattingCount()
        {
            return IsOpen() ? CurrentSheet.SheetConditionalFormatting.NumConditionalFormattings : 0;
        }

        /// <summary>
        /// Conditional format index: its first range and its rules. type 1 compares the cell value,
        /// 2 is a formula; _operator is 1 beginsWith, 2 between, 3 containsText, 4 endsWith, 5 equal,
        /// 6 greaterThan, 7 greaterThanOrEqual, 8 lessThan, 9 lessThanOrEqual, 10 notBetween,
        /// 11 notContains, 12 notEqual.
        /// </summary>
        public ConditionalFormatting GetConditionalFormatting(int index)
        {
            if (!IsOpen())
                return null;
            ISheetConditionalFormatting scf = CurrentSheet.SheetConditionalFormatting;
            if (index < 0 || index >= scf.NumConditionalFormattings)
                return null;
            IConditionalFormatting f = scf.GetConditionalFormattingAt(index);
            ConditionalFormatting cf = SheetRead.FirstRange(f);
            for (int i = 0; i < f.NumberOfRules; i++)
            {
                XSSFConditionalFormattingRule rule = (XSSFConditionalFormattingRule)f.GetRule(i);
                ConditionalFormattingRule cr = new ConditionalFormattingRule();
                string text = null;
                cr.type = rule.ConditionType == ConditionType.CellValueIs ? 1 : 2;
                cr._operator = 0;
                if (rule.ConditionType == ConditionType.CellValueIs)
                {
                    switch (rule.ComparisonOperation)
                    {
                        case ComparisonOperator.Between: cr._operator = 2; break;
                        case ComparisonOperator.Equal: cr._operator = 5; break;
                        case ComparisonOperator.GreaterThan: cr._operator = 6; break;
                        case ComparisonOperator.GreaterThanOrEqual: cr._operator = 7; break;
                        case ComparisonOperator.LessThan: cr._operator = 8; break;
                        case ComparisonOperator.LessThanOrEqual: cr._operator = 9; break;
                        case ComparisonOperator.NotBetween: cr._operator = 10; break;
                        case ComparisonOperator.NotEqual: cr._operator = 12; break;
                    }
                }
                else
                {
                    text = rule.Text;
                    switch (rule.ConditionFilterType)
                    {
                        case ConditionFilterType.BEGINS_WITH: cr._operator = 1; break;
                        case ConditionFilterType.CONTAINS_TEXT: cr._operator = 3; break;
                        case ConditionFilterType.ENDS_WITH: cr._operator = 4; break;
                        case ConditionFilterType.NOT_CONTAINS_TEXT: cr._operator = 11; break;
                    }
                }
                string f1 = rule.Formula1;
                if (string.IsNullOrEmpty(f1) && text != null)
                    f1 = "\"" + text + "\"";
                if (string.IsNullOrEmpty(f1))
                    continue;
                cr.formula = rule.Formula2 != null ? new string[] { f1, rule.Formula2 } : new string[] { f1 };
                cr.priority = rule.Priority;
                cr.stopIfTrue = rule.StopIfTrue ? 1 : 0;
                Formatting dxf = new Formatting();
                dxf.dgLeft = dxf.dgRight = dxf.dgTop = dxf.dgBottom = -1;
                IFontFormatting font = rule.FontFormatting;
                if (font != null)
                {
                    dxf.b = font.IsBold ? 1 : 0;
                    dxf.i = font.IsItalic ? 1 : 0;
                    dxf.u = (int)font.UnderlineType;
                    dxf.indexed = (uint)PaletteIndex(font.FontColor as XSSFColor, 64);
                }
                IBorderFormatting border = rule.BorderFormatting;
                if (border != null)
                {
                    dxf.dgLeft = (int)border.BorderLeft;
                    dxf.dgRight = (int)border.BorderRight;
                    dxf.dgTop = (int)border.BorderTop;
                    dxf.dgBottom = (int)border.BorderBottom;
                    dxf.icvLeft = PaletteIndex(border.LeftBorderColorColor as XSSFColor, 64);
                    dxf.icvRight = PaletteIndex(border.RightBorderColorColor as XSSFColor, 64);
                    dxf.icvTop = PaletteIndex(border.TopBorderColorColor as XSSFColor, 64);
                    dxf.icvBottom = PaletteIndex(border.BottomBorderColorColor as XSSFColor, 64);
                }
                IPatternFormatting pattern = rule.PatternFormatting;
                if (pattern != null)
                {
                    dxf.fls = (int)pattern.FillPattern;
                    dxf.icvFore = PaletteIndex(pattern.FillForegroundColorColor as XSSFColor, 64);
                    dxf.icvBack = PaletteIndex(pattern.FillBackgroundColorColor as XSSFColor, 64);
                    // In a conditional format a pattern without a kind is a solid fill of its background colour.
                    if (dxf.fls == 0 && (dxf.icvFore < 64 || dxf.icvBack < 64))
                    {
                        dxf.fls = 1;
                        if (dxf.icvFore >= 64)
                            dxf.icvFore = dxf.icvBack;
                    }
                }
                cr.dxf = dxf;
                cf.cfRules.Add(cr);
            }
            return cf;
        }

        public int GetHyperlinkCount()
        {
            return IsOpen() ? CurrentSheet.GetHyperlinkList().Count : 0;
        }

        public Hyperlink GetHyperlink(int index)
        {
            if (!IsOpen())
                return null;
            return SheetRead.GetHyperlink(CurrentSheet, index);
        }
        #endregion

        #region shapes
        /// <summary>Number of shapes, connectors and pictures of the current sheet, and the first shape number.</summary>
        public ErrorNo GetShapeCount(ref int count, ref int shapeNo)
        {
            if (!IsOpen())
                return errorNo;
            count = xlsxBookInfo.xlsxSheetData.Draws.Count;
            shapeNo = 0;
            shapeIndex = 0;
            return errorNo = ErrorNo.Normal;
        }

        /// <summary>
        /// Kind of shape shapeNo (1 line, 2 rectangle, 3 oval, 6 text box, 8 picture, 30 other shape)
        /// and the number of the next shape.
        /// </summary>
        public ErrorNo GetShapeType(ref int shapeType, ref int shapeNo)
        {
            if (!IsOpen())
                return errorNo;
            XlsxDrawValue draw = xlsxBookInfo.xlsxSheetData.GetDrawValue(shapeNo);
            if (draw == null)
            {
                shapeType = -1;
                return errorNo = ErrorNo.EndOfData;
            }
            if (draw.DrawType == XlsxDrawType.Picture)
                shapeType = 8;
            else if (draw.DrawType == XlsxDrawType.Connector || draw.ShapeType == (int)xlsxShapeType.line)
                shapeType = 1;
            else if (draw.ShapeType == (int)xlsxShapeType.rect)
                shapeType = draw.isTextBox && draw.txBody.ps.Exists(p => p.rs.Count > 0) ? 6 : 2;
            else if (draw.ShapeType == (int)xlsxShapeType.ellipse)
                shapeType = 3;
            else
                shapeType = 30;
            shapeNo++;
            shapeIndex = shapeNo;
            return errorNo = ErrorNo.Normal;
        }

        /// <summary>Theme colour index (1 dk1 ... 12 folHlink) as 0xRRGGBB.</summary>
        private int GetThemeSchemeColorFromIndex(int index)
        {
            if (!IsOpen())
                return 0;
            return xlsxBookInfo.xlsxBookData.ThemeColor(index);
        }

        private uint GetSchemeColor(uint bgr, int lumMod, int lumOff)
        {
            return GetSchemeColor(bgr, lumMod, lumOff, 0);
        }

        /// <summary>
        /// A 0x00BBGGRR colour changed as DrawingML does: luminance times lumMod plus lumOff, then
        /// darkened by shade (all in 1/1000 percent; 0 = not given).
        /// </summary>
        private uint GetSchemeColor(uint bgr, int lumMod, int lumOff, int shade)
        {
            double r = (bgr & 0xFF) / 255.0, g = ((bgr >> 8) & 0xFF) / 255.0, b = ((bgr >> 16) & 0xFF) / 255.0;
            if (lumMod != 0 || lumOff != 0)
            {
                double max = Math.Max(r, Math.Max(g, b)), min = Math.Min(r, Math.Min(g, b));
                double l = (max + min) / 2, h = 0, s = 0;
                if (max != min)
                {
                    double d = max - min;
                    s = l > 0.5 ? d / (2 - max - min) : d / (max + min);
                    if (max == r) h = (g - b) / d + (g < b ? 6 : 0);
                    else if (max == g) h = (b - r) / d + 2;
                    else h = (r - g) / d + 4;
                    h /= 6;
                }
                l = l * (lumMod == 0 ? 1.0 : lumMod / 100000.0) + lumOff / 100000.0;
                l = Math.Max(0, Math.Min(1, l));
                if (s == 0)
                    r = g = b = l;
                else
                {
                    double q = l < 0.5 ? l * (1 + s) : l + s - l * s, p = 2 * l - q;
                    r = Hue(p, q, h + 1.0 / 3);
                    g = Hue(p, q, h);
                    b = Hue(p, q, h - 1.0 / 3);
                }
            }
            if (shade != 0)
            {
                double k = shade / 100000.0;
                r *= k;
                g *= k;
                b *= k;
            }
            return Tools.RGB((int)Math.Round(r * 255), (int)Math.Round(g * 255), (int)Math.Round(b * 255));
        }

        private static double Hue(double p, double q, double t)
        {
            if (t < 0) t += 1;
            if (t > 1) t -= 1;
            if (t < 1.0 / 6) return p + (q - p) * 6 * t;
            if (t < 0.5) return q;
            if (t < 2.0 / 3) return p + (q - p) * (2.0 / 3 - t) * 6;
            return p;
        }
        #endregion
    }
}
