/*
 * Reads and edits xlsx workbooks by pairing a list of package entries (XlsxZip) with an NPOI
 * XSSFWorkbook that is built from those entries only when first needed. XlsxPackage zips the
 * entries into a stream for NPOI and unzips NPOI's output back into entries. It also resolves
 * relationship targets, so the book can find its workbook, sheet, theme, drawing and media parts.
 * XlsxBookData keeps one XlsxSheetData per sheet index. Its workbook changes reach the entries
 * only through SetElementData, and after the entries change another way, ReloadFromZip must drop
 * the cached workbook. XlsxSerializer packs entries into a length-prefixed byte snapshot that is
 * appended to a stream, and later rebuilds a whole book or one sheet from it.
 */
namespace JalvoRia.Xlsx
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.IO.Compression;
    using System.Text;
    using System.Xml;
    using System.Xml.Linq;
    using JalvoRia.VBReport;
    using NPOI.SS.UserModel;
    using NPOI.XSSF.UserModel;

    enum OpenMode
    {
        Read = 0,
        Write,
    }

    /// <summary>
    /// Turns the entries of an XlsxZip into a zip package stream and back, and resolves the package's
    /// relationships (part names as the zip names them, without a leading '/').
    /// </summary>
    static class XlsxPackage
    {
        /// <summary>
        /// An entry's bytes. An XML entry whose data the zip reader left only in its XmlReader
        /// (shared strings, calc chain, sheets read in streaming mode) is written out from the reader.
        /// </summary>
        internal static byte[] EntryData(XmlsEntry e)
        {
            // When the entry has no bytes but its XML was spilled to a temporary file, the file's
            // contents become the entry's data and are cached on it, so later calls skip this
            // step.
            if (e.fileData == null && e.xlsxXml != null && e.xlsxXml.temporaryFile != null)
            {
                e.fileData = File.ReadAllBytes(e.xlsxXml.temporaryFile.GetFileName());
                e.fileDataSize = (uint)e.fileData.Length;
            }
            // Otherwise a reader positioned on an element is copied out. WriteNode consumes the
            // reader, so this can only happen once; the result is cached in fileData so later
            // calls no longer need the reader.
            if (e.fileData == null && e.xlsxXml != null && e.xlsxXml.reader != null
                && e.xlsxXml.reader.ReadState == ReadState.Interactive && e.xlsxXml.reader.NodeType == XmlNodeType.Element)
            {
                var ms = new MemoryStream();
                // UTF8Encoding(false) writes no byte-order mark, and WriteStartDocument(true) adds
                // a standalone="yes" declaration.
                var settings = new XmlWriterSettings { Encoding = new UTF8Encoding(false) };
                using (XmlWriter w = XmlWriter.Create(ms, settings))
                {
                    w.WriteStartDocument(true);
                    w.WriteNode(e.xlsxXml.reader, true);
                }
                e.fileData = ms.ToArray();
                e.fileDataSize = (uint)e.fileData.Length;
            }
            // An entry with no data at all becomes an empty part instead of failing the zip or the
            // load.
            if (e.fileData == null)
                return new byte[0];
            // The buffer may be longer than its content, and only the first fileDataSize bytes
            // count. For example, a 100-byte buffer with size 80 gives an 80-byte copy, while a
            // size equal to or above the length returns the buffer itself.
            if (e.fileDataSize < e.fileData.Length)
            {
                byte[] cut = new byte[e.fileDataSize];
                Array.Copy(e.fileData, cut, cut.Length);
                return cut;
            }
            return e.fileData;
        }

        /// <summary>The zip package of all entries, for NPOI to read.</summary>
        internal static MemoryStream ToStream(XlsxZip zip)
        {
            // Entries go in the zip's list order. leaveOpen true keeps ms usable after the archive
            // is disposed, and that disposal is what writes the central directory.
            var ms = new MemoryStream();
            using (var archive = new ZipArchive(ms, ZipArchiveMode.Create, true))
            {
                foreach (XmlsEntry e in zip.xmlsEntry)
                {
                    ZipArchiveEntry ze = archive.CreateEntry(e.fullName, CompressionLevel.Fastest);
                    byte[] data = EntryData(e);
                    using (Stream s = ze.Open())
                        s.Write(data, 0, data.Length);
                }
            }
            // Rewound so that NPOI reads from the start of the package.
            ms.Position = 0;
            return ms;
        }

        /// <summary>Replaces the zip's entries by those of a package stream.</summary>
        internal static void FromStream(Stream stream, XlsxZip zip)
        {
            // Old entries are disposed and both lookup tables cleared before refilling, so names
            // from the previous package can't be found any more.
            foreach (XmlsEntry e in zip.xmlsEntry)
                e.Dispose();
            zip.xmlsEntry.Clear();
            zip.searchTable.Clear();
            zip.serialTable.Clear();
            using (var archive = new ZipArchive(stream, ZipArchiveMode.Read, true))
            {
                foreach (ZipArchiveEntry ze in archive.Entries)
                {
                    // Directory entries (names ending in '/') carry no data and are skipped.
                    if (ze.FullName.EndsWith("/", StringComparison.Ordinal))
                        continue;
                    var ms = new MemoryStream();
                    using (Stream s = ze.Open())
                        s.CopyTo(ms);
                    byte[] data = ms.ToArray();
                    XmlsEntry entry = zip.AppendBinaryEntry(ze.FullName, data, (uint)data.Length);
                    // Marks the entry as deflated, which is method 8 in the zip format.
                    entry.fileInfo.compression_method = 8;
                }
            }
        }

        /// <summary>
        /// Names are looked up without a leading '/', so '/xl/workbook.xml' and 'xl/workbook.xml'
        /// find the same entry; a null name gives null.
        /// </summary>
        internal static XmlsEntry Find(XlsxZip zip, string name)
        {
            if (name == null)
                return null;
            XmlsEntry e;
            return zip.searchTable.TryGetValue(name.TrimStart('/'), out e) ? e : null;
        }

        /// <summary>
        /// A missing part and malformed XML both give null, so callers handle them the same way.
        /// </summary>
        internal static XDocument Load(XlsxZip zip, string name)
        {
            XmlsEntry e = Find(zip, name);
            if (e == null)
                return null;
            try
            {
                using (var ms = new MemoryStream(EntryData(e)))
                    return XDocument.Load(ms);
            }
            catch (XmlException)
            {
                return null;
            }
        }

        /// <summary>The relationships of a part: id → (type, target part name).</summary>
        internal static Dictionary<string, KeyValuePair<string, string>> Relationships(XlsxZip zip, string partName)
        {
            var result = new Dictionary<string, KeyValuePair<string, string>>();
            int slash = partName.LastIndexOf('/');
            string dir = slash < 0 ? "" : partName.Substring(0, slash);
            // The .rels part sits in a _rels folder beside the part. 'xl/workbook.xml' gives
            // 'xl/_rels/workbook.xml.rels', and the empty name used for the package root gives
            // '_rels/.rels'.
            string relsName = (dir.Length > 0 ? dir + "/" : "") + "_rels/" + partName.Substring(partName.LastIndexOf('/') + 1) + ".rels";
            XDocument rels = Load(zip, relsName);
            if (rels == null || rels.Root == null)
                return result;
            foreach (XElement r in rels.Root.Elements(XlsxXmlNs.PkgRel + "Relationship"))
            {
                string id = (string)r.Attribute("Id");
                string target = (string)r.Attribute("Target");
                // Relationships lacking Id or Target, and external ones (links outside the
                // package), are left out. A repeated Id keeps the last one.
                if (id == null || target == null || (string)r.Attribute("TargetMode") == "External")
                    continue;
                // A missing Type becomes empty; the target is resolved against the folder of the
                // part that owns the .rels.
                result[id] = new KeyValuePair<string, string>((string)r.Attribute("Type") ?? "", Resolve(dir, target));
            }
            return result;
        }

        /// <summary>
        /// Absolute targets just lose their leading '/'. Relative ones are joined to dir segment by
        /// segment: '..' drops one segment but never goes above the root, and '.' or empty segments
        /// are ignored. For example, dir 'xl/worksheets' with '../drawings/drawing1.xml' gives
        /// 'xl/drawings/drawing1.xml'.
        /// </summary>
        private static string Resolve(string dir, string target)
        {
            if (target.StartsWith("/", StringComparison.Ordinal))
                return target.TrimStart('/');
            List<string> parts = new List<string>(dir.Length > 0 ? dir.Split('/') : new string[0]);
            foreach (string p in target.Split('/'))
            {
                if (p == "..")
                {
                    if (parts.Count > 0)
                        parts.RemoveAt(parts.Count - 1);
                }
                else if (p != "." && p.Length > 0)
                    parts.Add(p);
            }
            return string.Join("/", parts.ToArray());
        }
    }

    /// <summary>
    /// A workbook: its package entries (XlsxZip) and, read from them when first needed, NPOI's
    /// XSSFWorkbook with the sheets, styles and names.
    /// </summary>
    class XlsxBookData : XlsxDisposable
    {
        internal XlsxZip zip;
        internal bool includeChartSheet;
        private XSSFWorkbook workbook;
        private bool modified;
        /// <summary>
        /// Sheet wrappers keyed by sheet index, made on the first SelectSheet and dropped on reload
        /// or dispose.
        /// </summary>
        private readonly Dictionary<int, XlsxSheetData> sheets = new Dictionary<int, XlsxSheetData>();
        /// <summary>
        /// Slot i holds the part name of the i-th worksheet, with chart sheets left out, or null
        /// when its relationship couldn't be resolved.
        /// </summary>
        private List<string> sheetParts;
        private int[] themeColors;
        private string bookPart = "xl/workbook.xml";

        internal XlsxBookData(XlsxZip zip)
        {
            this.zip = zip;
            // Sheet part names come from the raw entries here, without building the NPOI workbook.
            ReadSheetParts();
        }

        internal XSSFWorkbook Workbook
        {
            get
            {
                // Built once from a fresh zip of all entries. Later entry changes aren't seen
                // until ReloadFromZip clears it.
                if (workbook == null)
                {
                    using (MemoryStream ms = XlsxPackage.ToStream(zip))
                        workbook = new XSSFWorkbook(ms);
                }
                return workbook;
            }
        }

        /// <summary>Part names of the sheets in workbook order (chart sheets noted in includeChartSheet).</summary>
        private void ReadSheetParts()
        {
            sheetParts = new List<string>();
            includeChartSheet = false;
            bookPart = "xl/workbook.xml";
            // The package root's officeDocument relationship names the workbook part; without one,
            // the default name stays.
            foreach (var rel in XlsxPackage.Relationships(zip, "").Values)
            {
                if (rel.Key.EndsWith("/officeDocument", StringComparison.Ordinal))
                    bookPart = rel.Value;
            }
            XDocument book = XlsxPackage.Load(zip, bookPart);
            if (book == null || book.Root == null)
                return;
            var rels = XlsxPackage.Relationships(zip, bookPart);
            XNamespace ns = book.Root.Name.Namespace;
            XElement sheetsElement = book.Root.Element(ns + "sheets");
            if (sheetsElement == null)
                return;
            foreach (XElement s in sheetsElement.Elements(ns + "sheet"))
            {
                XAttribute id = null;
                // The id attribute is matched by local name, so r:id is found whatever prefix or
                // namespace it carries; if several match, the last wins.
                foreach (XAttribute a in s.Attributes())
                {
                    if (a.Name.LocalName == "id")
                        id = a;
                }
                KeyValuePair<string, string> rel;
                if (id != null && rels.TryGetValue(id.Value, out rel))
                {
                    // Chart sheets take no slot, so sheetParts indexes count only the other
                    // sheets.
                    if (rel.Key.EndsWith("/chartsheet", StringComparison.Ordinal))
                    {
                        includeChartSheet = true;
                        continue;
                    }
                    sheetParts.Add(rel.Value);
                }
                else
                    sheetParts.Add(null);
            }
        }

        internal string SheetPart(int no)
        {
            // Out-of-range numbers give null, which Find also turns into null.
            return no >= 0 && no < sheetParts.Count ? sheetParts[no] : null;
        }

        internal bool IsKeyword(string text)
        {
            return SheetRead.IsKeyword(text);
        }

        /// <summary>Makes Excel recalculate every formula when it opens the book.</summary>
        internal void FullCalcOnLoad()
        {
            // Setting modified makes the next SetElementData write the workbook back into the
            // entries.
            Workbook.SetForceFormulaRecalculation(true);
            modified = true;
        }

        internal CT_font GetFont(uint no)
        {
            // An index at or past the font count gives null instead of an NPOI error.
            if (no >= (uint)Workbook.NumberOfFonts)
                return null;
            return new CT_font((XSSFFont)Workbook.GetFontAt((short)no));
        }

        internal CT_xf GetXf(uint no)
        {
            if (no >= (uint)Workbook.NumCellStyles)
                return null;
            return new CT_xf(Workbook.GetCellStyleAt((int)no));
        }

        /// <summary>The book's own number format numFmtId, or null (built-in formats are not the book's).</summary>
        internal CT_numFmt GetNumFmtId(int numFmtId)
        {
            string code;
            // Only formats stored in the book's styles are found. Ids without such an entry give
            // null, and for those GetBuiltinNumFmt gives the built-in text.
            if (Workbook.GetStylesSource().GetNumberFormats().TryGetValue((short)numFmtId, out code) && code != null)
                return new CT_numFmt(code);
            return null;
        }

        internal XlsxSheetData SelectSheet(int no)
        {
            if (no < 0 || no >= Workbook.NumberOfSheets)
                return null;
            XlsxSheetData sd;
            // Each index gets one wrapper that is reused, so its lazily read drawings are read
            // once.
            if (!sheets.TryGetValue(no, out sd))
            {
                sd = new XlsxSheetData(this, no);
                sheets[no] = sd;
            }
            return sd;
        }

        /// <summary>Writes the workbook back into the zip entries when it was changed.</summary>
        internal void SetElementData()
        {
            // Nothing is written when the workbook was never built or isn't marked changed.
            // Otherwise every entry is replaced by NPOI's output; the true argument keeps ms open
            // so it can be rewound and read.
            if (workbook == null || !modified)
                return;
            var ms = new MemoryStream();
            workbook.Write(ms, true);
            ms.Position = 0;
            XlsxPackage.FromStream(ms, zip);
            modified = false;
        }

        /// <summary>Forgets the workbook read so far: the zip entries were changed.</summary>
        internal void ReloadFromZip()
        {
            // Closing also resets modified, so workbook changes not yet written by SetElementData
            // are lost. The sheet parts are then reread from the current entries, and the next
            // Workbook access builds from them.
            CloseWorkbook();
            sheets.Clear();
            themeColors = null;
            ReadSheetParts();
        }

        /// <summary>Colour of theme index (1 dk1, 2 lt1, 3 dk2, 4 lt2, 5-10 accent1-6, 11 hlink, 12 folHlink) as 0xRRGGBB.</summary>
        internal int ThemeColor(int index)
        {
            if (themeColors == null)
            {
                // Defaults for slots 1 to 12. A default stays for any colour the theme lacks or
                // gives without an sRGB value; slot 0 is unused so the slot numbers match the
                // index numbering.
                themeColors = new int[] { 0, 0x000000, 0xFFFFFF, 0x1F497D, 0xEEECE1, 0x4F81BD, 0xC0504D, 0x9BBB59, 0x8064A2, 0x4BACC6, 0xF79646, 0x0000FF, 0x800080 };
                string themePart = null;
                foreach (var rel in XlsxPackage.Relationships(zip, bookPart).Values)
                {
                    if (rel.Key.EndsWith("/theme", StringComparison.Ordinal))
                        themePart = rel.Value;
                }
                // The theme part comes from the workbook's relationships, or else the usual
                // default name is used.
                XDocument theme = XlsxPackage.Load(zip, themePart ?? "xl/theme/theme1.xml");
                XElement scheme = null;
                if (theme != null)
                {
                    foreach (XElement e in theme.Descendants(XlsxXmlNs.A + "clrScheme"))
                    {
                        // Only the first colour scheme found is used.
                        scheme = e;
                        break;
                    }
                }
                if (scheme != null)
                {
                    string[] names = { "dk1", "lt1", "dk2", "lt2", "accent1", "accent2", "accent3", "accent4", "accent5", "accent6", "hlink", "folHlink" };
                    for (int i = 0; i < names.Length; i++)
                    {
                        XElement c = scheme.Element(XlsxXmlNs.A + names[i]);
                        if (c == null)
                            continue;
                        XlsxDrawFill f = XlsxDrawFill.From(c);
                        // names[i] fills slot i + 1; for example, accent1 at names index 4 fills
                        // slot 5.
                        if (!string.IsNullOrEmpty(f.srgbClr_val))
                            themeColors[i + 1] = (int)XlsxShared.hexToUint(f.srgbClr_val);
                    }
                }
            }
            // An index of 0 or below, or past 12, gives 0 (black).
            return index > 0 && index < themeColors.Length ? themeColors[index] : 0;
        }

        private void CloseWorkbook()
        {
            if (workbook != null)
            {
                workbook.Close();
                workbook = null;
            }
            modified = false;
        }

        protected override void Dispose(bool disposing)
        {
            // A second Dispose does nothing; sheet wrappers are only dropped from the map, not
            // disposed here.
            if (!disposed)
            {
                if (disposing)
                {
                    CloseWorkbook();
                    sheets.Clear();
                }
                disposed = true;
            }
        }
    }

    /// <summary>One sheet of a workbook: its cells (NPOI), merges and drawing.</summary>
    class XlsxSheetData : XlsxDisposable
    {
        internal readonly XlsxBookData book;
        internal readonly int sheetNo;
        internal readonly ISheet sheet;
        internal CT_worksheet worksheet;
        /// <summary>
        /// The sheet part's entry at creation, or null. SetElementDataOnMemory later points it at
        /// the snapshot entry.
        /// </summary>
        internal XmlsEntry xmlsEntry;
        private List<XlsxDrawValue> draws;

        internal XlsxSheetData(XlsxBookData book, int sheetNo)
        {
            this.book = book;
            this.sheetNo = sheetNo;
            // Building the sheet builds the NPOI workbook if it isn't built yet.
            sheet = book.Workbook.GetSheetAt(sheetNo);
            worksheet = new CT_worksheet { sheetData = new CT_sheetData(sheet) };
            xmlsEntry = XlsxPackage.Find(book.zip, book.SheetPart(sheetNo));
        }

        /// <summary>Shapes, connectors and pictures of the sheet's drawing, in file order.</summary>
        internal List<XlsxDrawValue> Draws
        {
            get
            {
                // Read on first use and kept, so later changes to the drawing part aren't seen by
                // this wrapper.
                if (draws == null)
                    draws = ReadDraws();
                return draws;
            }
        }

        private List<XlsxDrawValue> ReadDraws()
        {
            string part = book.SheetPart(sheetNo);
            if (part == null)
                return new List<XlsxDrawValue>();
            // Only the first drawing relationship of the sheet is read. XlsxDrawReader gets a
            // callback that maps a relationship id inside the drawing to the target part's name
            // and bytes, or null when the id or part is missing.
            foreach (var rel in XlsxPackage.Relationships(book.zip, part).Values)
            {
                if (!rel.Key.EndsWith("/drawing", StringComparison.Ordinal))
                    continue;
                string drawingPart = rel.Value;
                var drawingRels = XlsxPackage.Relationships(book.zip, drawingPart);
                XDocument doc = XlsxPackage.Load(book.zip, drawingPart);
                return XlsxDrawReader.Read(doc, rid =>
                {
                    KeyValuePair<string, string> target;
                    if (!drawingRels.TryGetValue(rid, out target))
                        return null;
                    XmlsEntry media = XlsxPackage.Find(book.zip, target.Value);
                    if (media == null)
                        return null;
                    return new KeyValuePair<string, byte[]>(target.Value, XlsxPackage.EntryData(media));
                });
            }
            return new List<XlsxDrawValue>();
        }

        internal XlsxDrawValue GetDrawValue(int pos)
        {
            return pos >= 0 && pos < Draws.Count ? Draws[pos] : null;
        }

        internal int GetMergeCellCount()
        {
            return sheet.NumMergedRegions;
        }

        internal void GetMergeCell(int index, ref int lx, ref int ly, ref int rx, ref int ry)
        {
            // An out-of-range index leaves the ref arguments as they were, so the caller's
            // starting values come back.
            if (index < 0 || index >= sheet.NumMergedRegions)
                return;
            NPOI.SS.Util.CellRangeAddress r = sheet.GetMergedRegion(index);
            lx = r.FirstColumn;
            ly = r.FirstRow;
            rx = r.LastColumn;
            ry = r.LastRow;
        }

        /// <summary>Puts the sheet's current XML into entry (its name and data), for a snapshot.</summary>
        internal void SetElementDataOnMemory(XmlsEntry entry)
        {
            // Pending workbook changes are written to the entries first so the snapshot includes
            // them. That rebuilds every entry, which is why the part is looked up again instead of
            // using the old xmlsEntry.
            book.SetElementData();
            XmlsEntry current = XlsxPackage.Find(book.zip, book.SheetPart(sheetNo));
            if (current == null)
                return;
            // With no entry given, a new one is made; either way it becomes this sheet's
            // xmlsEntry.
            if (entry == null)
                entry = xmlsEntry = new XmlsEntry();
            byte[] data = XlsxPackage.EntryData(current);
            entry.fullName = current.fullName;
            entry.fileName = current.fileName;
            entry.fileData = data;
            entry.fileDataSize = (uint)data.Length;
            xmlsEntry = entry;
        }
    }

    class CT_worksheet
    {
        internal CT_sheetData sheetData;
    }

    class CT_sheetData
    {
        private readonly ISheet sheet;

        internal CT_sheetData(ISheet sheet)
        {
            this.sheet = sheet;
        }

        /// <summary>The cell at column x, row y, or null when it is not in the file.</summary>
        internal CT_c SelectCell(int x, int y)
        {
            // A missing row or cell gives null; NPOI rows and columns count from 0.
            IRow row = sheet.GetRow(y);
            ICell cell = row == null ? null : row.GetCell(x);
            return cell == null ? null : new CT_c(cell);
        }
    }

    enum XlsxCellValueType
    {
        XFNO = 0,
        String,
        Bool,
        Error,
        Long,
        Int64,
        Double,
    }

    class XlsxCellValue
    {
        internal XlsxCellValueType valueType;
        internal uint xfno;
    }

    class CT_c
    {
        private readonly ICell cell;

        internal CT_c(ICell cell)
        {
            this.cell = cell;
        }

        /// <summary>The kind of value the cell holds (a formula gives its result's kind) and its attribute number.</summary>
        internal void GetCellValue(ref XlsxCellValue value)
        {
            if (value == null)
                value = new XlsxCellValue();
            // A negative style index is clamped to 0.
            value.xfno = (uint)Math.Max(0, (int)cell.CellStyle.Index);
            // A formula reports the kind of its cached result, so a formula giving text counts as
            // String.
            CellType t = cell.CellType == CellType.Formula ? cell.CachedFormulaResultType : cell.CellType;
            switch (t)
            {
                // Every number maps to Double; Long and Int64 are never chosen here, and blank or
                // other types map to XFNO.
                case CellType.Numeric: value.valueType = XlsxCellValueType.Double; break;
                case CellType.String: value.valueType = XlsxCellValueType.String; break;
                case CellType.Boolean: value.valueType = XlsxCellValueType.Bool; break;
                case CellType.Error: value.valueType = XlsxCellValueType.Error; break;
                default: value.valueType = XlsxCellValueType.XFNO; break;
            }
        }
    }

    class XFKey
    {
        internal int numFmtId;
    }

    class CT_xf
    {
        internal XFKey xfKey = new XFKey();

        internal CT_xf(ICellStyle style)
        {
            // The style's format id, which may name a built-in format or one stored in the book.
            xfKey.numFmtId = style.DataFormat;
        }
    }

    class NumFmtKey
    {
        internal string formatCode;
    }

    class CT_numFmt
    {
        internal NumFmtKey numFmtKey = new NumFmtKey();

        internal CT_numFmt(string formatCode)
        {
            numFmtKey.formatCode = formatCode;
        }

        /// <summary>Text of a built-in number format, or null.</summary>
        internal static string GetBuiltinNumFmt(int numFmtId)
        {
            return BuiltinFormats.GetBuiltinFormat(numFmtId);
        }
    }

    class FontAttr
    {
        internal double sz;
    }

    class FontKey
    {
        internal FontAttr attr = new FontAttr();
    }

    class CT_font
    {
        internal FontKey fontKey = new FontKey();

        internal CT_font(XSSFFont font)
        {
            // Size in points, as NPOI gives it.
            fontKey.attr.sz = font.FontHeightInPoints;
        }
    }

    /// <summary>
    /// Snapshots of a book or of one sheet (its package entries) in memory, written to and read from
    /// the report stream: [kind 'B' or 'S'][entry count]{[name][data length][data]}.
    /// </summary>
    class XlsxSerializer
    {
        private byte[] buffer;
        private readonly bool isLoadReader = true;

        internal string TemporaryPath { get; set; }

        internal XlsxSerializer()
        {
        }

        internal XlsxSerializer(bool isLoadReader)
        {
            this.isLoadReader = isLoadReader;
        }

        internal void BackupBookData(XlsxBookData bookData)
        {
            BackupBookData(bookData, true);
        }

        /// <summary>
        /// Takes the whole book. The sheets are always kept too (withSheets only tells that sheet
        /// snapshots follow), so the book restores complete; a later sheet snapshot replaces its sheet.
        /// </summary>
        internal void BackupBookData(XlsxBookData bookData, bool withSheets)
        {
            // Workbook changes are written to the entries first, then every entry is packed,
            // sheets included.
            bookData.SetElementData();
            buffer = Pack('B', bookData.zip.xmlsEntry);
        }

        internal void BackupSheetData(XmlsEntry entry)
        {
            buffer = Pack('S', new List<XmlsEntry> { entry });
        }

        /// <summary>
        /// BinaryWriter writes the kind as one UTF-8 char, the count and lengths as 4-byte
        /// little-endian ints, and the name with a length prefix. For example, kind 'B' with one
        /// entry 'xl/a.xml' of 3 bytes gives 1 + 4 + 9 + 4 + 3 = 21 bytes.
        /// </summary>
        private static byte[] Pack(char kind, List<XmlsEntry> entries)
        {
            var ms = new MemoryStream();
            using (var w = new BinaryWriter(ms, Encoding.UTF8, true))
            {
                w.Write(kind);
                w.Write(entries.Count);
                foreach (XmlsEntry e in entries)
                {
                    byte[] data = XlsxPackage.EntryData(e);
                    w.Write(e.fullName);
                    w.Write(data.Length);
                    w.Write(data);
                }
            }
            return ms.ToArray();
        }

        private List<KeyValuePair<string, byte[]>> Unpack(out char kind)
        {
            var list = new List<KeyValuePair<string, byte[]>>();
            kind = '\0';
            // A missing or empty buffer gives kind '\0' and no entries, so neither restore changes
            // anything.
            if (buffer == null || buffer.Length == 0)
                return list;
            using (var r = new BinaryReader(new MemoryStream(buffer), Encoding.UTF8))
            {
                // Fields are read back in the same order that Pack wrote them.
                kind = r.ReadChar();
                int count = r.ReadInt32();
                for (int i = 0; i < count; i++)
                {
                    string name = r.ReadString();
                    int length = r.ReadInt32();
                    list.Add(new KeyValuePair<string, byte[]>(name, r.ReadBytes(length)));
                }
            }
            return list;
        }

        /// <summary>Appends the snapshot at the end of the stream.</summary>
        internal void SaveFile(Stream stream)
        {
            if (buffer == null)
                return;
            // The snapshot is always appended at the end, whatever the position. The same byte
            // count, which GetSize gives, is what LoadFile needs to read it back.
            stream.Seek(0, SeekOrigin.End);
            stream.Write(buffer, 0, buffer.Length);
            stream.Flush();
        }

        internal int GetSize()
        {
            return buffer == null ? 0 : buffer.Length;
        }

        /// <summary>Reads a snapshot of size bytes from the stream's current position.</summary>
        internal void LoadFile(Stream stream, int size)
        {
            // A negative size gives an empty buffer. The loop repeats because Read may return
            // fewer bytes than asked; if the stream ends early it stops, and the rest of the
            // buffer stays zero.
            buffer = new byte[Math.Max(0, size)];
            int total = 0;
            while (total < buffer.Length)
            {
                int n = stream.Read(buffer, total, buffer.Length - total);
                if (n <= 0)
                    break;
                total += n;
            }
        }

        internal void RestoreBookData(ref XlsxBookData bookData, ref XlsxZip xlsxZip)
        {
            RestoreBookData(ref bookData, ref xlsxZip, false, false);
        }

        /// <summary>Makes the book (and its zip) of a book snapshot, in place of those given.</summary>
        internal void RestoreBookData(ref XlsxBookData bookData, ref XlsxZip xlsxZip, bool isOverwrite, bool isSave)
        {
            char kind;
            List<KeyValuePair<string, byte[]>> entries = Unpack(out kind);
            // A buffer that isn't a book snapshot leaves both refs untouched.
            if (kind != 'B')
                return;
            // The old book and zip are disposed and set to null before new ones are built.
            DestroyBookData(ref bookData, ref xlsxZip);
            xlsxZip = new XlsxZip();
            // The temporary path is set before any entry is appended.
            xlsxZip.temporaryPath = TemporaryPath;
            foreach (var e in entries)
                xlsxZip.AppendBinaryEntry(e.Key, e.Value, (uint)e.Value.Length).fileInfo.compression_method = 8;
            // The new book reads its sheet parts from the restored entries; the NPOI workbook is
            // built only when first used.
            bookData = new XlsxBookData(xlsxZip);
        }

        /// <summary>Puts the sheet of a sheet snapshot into the book, in place of the part of that name.</summary>
        internal void RestoreSheetData(ref XlsxBookData bookData)
        {
            char kind;
            List<KeyValuePair<string, byte[]>> entries = Unpack(out kind);
            if (kind != 'S' || bookData == null)
                return;
            foreach (var e in entries)
            {
                // An entry of the same name is removed first so each name stays unique in the zip.
                XmlsEntry old = XlsxPackage.Find(bookData.zip, e.Key);
                if (old != null)
                    bookData.zip.Remove(old);
                bookData.zip.AppendBinaryEntry(e.Key, e.Value, (uint)e.Value.Length).fileInfo.compression_method = 8;
            }
            // The reload drops the cached workbook, sheet wrappers and any unsaved workbook
            // changes, so the next access sees the restored sheet.
            bookData.ReloadFromZip();
        }

        internal void DestroyBookData(ref XlsxBookData bookData, ref XlsxZip xlsxZip)
        {
            // Each ref is set to null after disposal, so a repeated call does nothing.
            if (bookData != null)
            {
                bookData.Dispose();
                bookData = null;
            }
            if (xlsxZip != null)
            {
                xlsxZip.Dispose();
                xlsxZip = null;
            }
        }

        internal void DestroySheetData(ref XlsxSheetData sheetData)
        {
            if (sheetData != null)
            {
                sheetData.Dispose();
                sheetData = null;
            }
        }

        internal void Release()
        {
            // After this, GetSize gives 0, SaveFile writes nothing, and both restores do nothing.
            buffer = null;
        }
    }
}
