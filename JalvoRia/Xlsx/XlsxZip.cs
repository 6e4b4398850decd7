/*
 * Reads an xlsx zip package into XmlsEntry objects, lets callers add, copy, look up and remove
 * parts, and writes them to a new zip. xmlsEntry keeps the parts in save order, and searchTable
 * indexes the same objects by full path. Every add in this class puts an entry in both, and Remove
 * takes it from both. LoadXmlx can decrypt a password file into a temporary file first. It then
 * reads each member into memory and opens an XmlReader on .xml, .rels and .vml parts. SaveXmlx
 * writes each part either from its temporary file or from memory.
 */
namespace JalvoRia.Xlsx
{
    using JalvoRia.Compression.Libs.zlib;
    using JalvoRia.VBReport;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Text;
    using System.Xml;

    class XlsxZip : XlsxDisposable
    {
        /// <summary>
        /// Parts in the order they are written by SaveXmlx.
        /// </summary>
        internal List<XmlsEntry> xmlsEntry;
        /// <summary>
        /// Keyed by fullName. Dictionary.Add throws ArgumentException for a path already present,
        /// so each add method fails on a duplicate part name.
        /// </summary>
        internal Dictionary<string, XmlsEntry> searchTable;
        /// <summary>
        /// Caches the last serial handed out per path prefix by GetNextSerial.
        /// </summary>
        internal Dictionary<string, int> serialTable;

        /// <summary>
        /// Folder for every TemporaryFile made here. It is also copied into each entry.
        /// </summary>
        internal string temporaryPath;
        internal StreamMode streamMode;

        /// <summary>
        /// Filled by LoadXmlx, and reset to a new default value when reading it fails.
        /// </summary>
        unz_global_info globalInfo;

        public XlsxZip()
        {
            xmlsEntry = new List<XmlsEntry>();
            searchTable = new Dictionary<string, XmlsEntry>();
            serialTable = new Dictionary<string, int>();
        }

        /// <summary>
        /// Chunk size of 16384 bytes used when copying a file into the zip.
        /// </summary>
        const int ZIP_IO_BUFFER_SIZE = 0x4000;

        /// <summary>
        /// Disposes each entry before clearing both collections. serialTable is left as it is.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (!disposed)
            {
                if (disposing)
                {
                    int count = xmlsEntry.Count;
                    for (int i = 0; i < count; i++)
                    {
                        xmlsEntry[i].Dispose();
                    }

                    xmlsEntry.Clear();
                    xmlsEntry = null;

                    searchTable.Clear();
                    searchTable = null;
                }
                disposed = true;
            }
        }

        /// <summary>
        /// Returns false for a password file that can't be opened or has 2 bytes or fewer, for
        /// failed decryption, or for a zip that unzOpen can't open. Members that are empty, have no
        /// name or can't be read are skipped without failing the load.
        /// </summary>
        internal bool LoadXmlx(string fileName, string password)
        {
            xmlsEntry.Clear();

            GC.Collect();

            using (TemporaryFile tmpFile = new TemporaryFile(temporaryPath))
            {
                // Only a non-empty password triggers the header check, which reads the first two
                // bytes.
                if (!String.IsNullOrEmpty(password))
                {
                    byte[] header = new byte[2];
                    try
                    {
                        using (FileStream readStream = new FileStream(fileName, FileMode.Open, FileAccess.Read))
                        {
                            if (readStream.Length <= 2)
                            {
                                return false;
                            }
                            readStream.Read(header, 0, 2);
                        }
                    }
                    catch
                    {
                        return false;
                    }

                    // The two header bytes are decoded with the shift_jis code page and compared
                    // with a fixed marker. On a match the file goes to Crypt.DecryptToPackage.
                    // Otherwise it is opened as a plain zip even though a password was given.
                    if (String.Compare(Encoding.GetEncoding("shift_jis").GetString(header), "ﾐﾏ") == 0)
                    {
                        Crypt crypt = new Crypt();

                        // Creating and closing the temporary file first gives it a name on disk
                        // for the decryptor to write to.
                        tmpFile.Create(false);
                        tmpFile.Close();

                        if (crypt.DecryptToPackage(fileName, tmpFile.GetFileName(), password))
                        {
                            // The unzip below reads the decrypted copy. The using block ends only
                            // after unzipping, so that copy stays in place for the whole read.
                            fileName = tmpFile.GetFileName();
                            tmpFile.Close();
                        }
                        else
                        {
                            return false;
                        }
                    }
                }

                UnZip unZip = new UnZip();
                if (!unZip.unzOpen(fileName))
                {
                    return false;
                }

                // A failed global-info read does not stop loading.
                if (unZip.unzGetGlobalInfo(ref globalInfo) != 0)
                {
                    globalInfo = new unz_global_info();
                }

                int ii = 0;
                // This is a do-while, so the current member is handled before unzGoToNextFile is
                // first called. Each continue still runs the loop condition, so a skipped member
                // still moves on to the next one.
                do
                {
                    string comment = "";
                    string investigate = "";
                    unz_file_info fileInfo = new unz_file_info();
                    // The member's path comes back in comment, up to 512 characters. A failure
                    // here ends the loop.
                    if (unZip.unzGetCurrentFileInfo(ref fileInfo, ref comment, 512,
                                        null, 0, ref investigate, 0) != 0)
                    {
                        break;
                    }
                    ii++;

                    XmlsEntry entry = new XmlsEntry();
                    entry.fullName = comment;
                    entry.fileInfo = fileInfo;
                    entry.xlsxXml.namespaceURI = null;

                    entry.fileDataSize = fileInfo.uncompressed_size;

                    // Members with an uncompressed size of 0, such as directory entries, are never
                    // added, so they are absent from a later save.
                    if (entry.fileDataSize <= 0)
                    {
                        continue;
                    }

                    entry.fileData = new byte[entry.fileDataSize];

                    int pos = 0;
                    // fileName is the text after the last '/'. For example,
                    // xl/worksheets/sheet1.xml gives sheet1.xml, and a path ending in '/' gives an
                    // empty name that is skipped below.
                    for (int i = 0; i < comment.Length; i++)
                    {
                        if (comment[i] == '/')
                        {
                            pos = i + 1;
                        }
                    }
                    entry.fileName = comment.Substring(pos);

                    if (String.IsNullOrEmpty(entry.fileName))
                    {
                        continue;
                    }
                    // A member whose read does not return exactly fileDataSize bytes is skipped.
                    if (!ExportToMemory(unZip, entry.fileData, entry.fileDataSize))
                    {
                        continue;
                    }

                    int length = comment.Length;
                    // ext is the last five characters of the path. ".xml" is compared from offset
                    // 1 because it is only four long. For example, xl/workbook.xml gives "k.xml",
                    // which matches from index 1.
                    string ext = length < 5 ? null : comment.Substring(length - 5);
                    if (ext != null &&
                        (String.Compare(ext, 1, ".xml", 0, 4) == 0 ||
                         String.Compare(ext, 0, ".rels", 0, 5) == 0) ||
                         String.Compare(ext, 1, ".vml", 0, 4) == 0)
                    {
                        // XX <br> な文字列がHTMLのタグと勘違いされてXMLパースが中断されるのを回避
                        if (String.Compare(entry.fileName, 0, "vmlDrawing", 0, 10) == 0 &&
                            entry.fileName.EndsWith(".vml") && comment.StartsWith("xl/drawings/"))
                        {
                            // The Replace call limited to start 0 and the declaration's length
                            // removes a utf-16 XML declaration only when it opens the text. That
                            // declaration would contradict the UTF-8 bytes handed to the reader.
                            // SaveXmlx turns the escaped breaks back into <br>, and fileDataSize
                            // is reset because the byte length changes.
                            StringBuilder replaceData = new StringBuilder(Encoding.UTF8.GetString(entry.fileData));
                            replaceData.Replace("<?xml version=\"1.0\" encoding=\"utf-16\"?>", "", 0,
                                "<?xml version=\"1.0\" encoding=\"utf-16\"?>".Length);
                            replaceData.Replace("<br>", "&lt;br&gt;");
                            entry.fileData = Encoding.UTF8.GetBytes(replaceData.ToString());
                            entry.fileDataSize = (uint)entry.fileData.Length;
                        }

                        // Comments and processing instructions are skipped. After Attach,
                        // namespaceURI records the root element's namespace.
                        XmlReaderSettings settings = new XmlReaderSettings();
                        settings.IgnoreComments = true;
                        settings.IgnoreProcessingInstructions = true;
                        entry.xlsxXml.reader = XmlReader.Create(new MemoryStream(entry.fileData), settings);
                        entry.xlsxXml.Attach();
                        entry.xlsxXml.namespaceURI = entry.xlsxXml.reader.NamespaceURI;

                        // In streaming mode a worksheet under xl/worksheets/ gets a new temporary
                        // searchStream and gives up its in-memory bytes. The reader's MemoryStream
                        // still refers to the original array, so parsing can continue.
                        if (streamMode == StreamMode.streaming &&
                            String.Compare(entry.fileName, 0, "sheet", 0, 5) == 0 &&
                            entry.fileName.EndsWith(".xml") && comment.StartsWith("xl/worksheets/"))
                        {
                            int nameLength = entry.fileName.Length;
                            if (String.Compare(entry.fileName, nameLength - 4, ".xml", 0, 4) == 0)
                            {
                                entry.searchStream = new TemporaryFile(temporaryPath);
                                entry.searchStream.Create(false);
                                entry.streamMode = streamMode;
                            }
                            entry.fileData = null;
                            entry.fileDataSize = 0;
                        }

                        // These two parts keep only their reader, and their bytes are released.
                        // The names must match exactly, case included.
                        if (String.Compare(entry.fileName, "sharedStrings.xml") == 0 ||
                            String.Compare(entry.fileName, "calcChain.xml") == 0)
                        {
                            entry.fileData = null;
                            entry.fileDataSize = 0;
                        }
                    }

                    // Every kept member is added to both the ordered list and the path index.
                    entry.temporaryPath = temporaryPath;

                    xmlsEntry.Add(entry);
                    searchTable.Add(entry.fullName, entry);

                } while (unZip.unzGoToNextFile() != UnZip.UNZ_END_OF_LIST_OF_FILE);

                unZip.unzClose();
                unZip = null;
            }

            return true;
        }

        /// <summary>
        /// Creates a new zip at fileName and writes parts in xmlsEntry order, each with its
        /// recorded compression method. A part with an xlsxXml temporary file is copied from disk,
        /// and any other part is written from fileData. The per-part results are not checked, so
        /// only a failing zipClose makes this return false.
        /// </summary>
        internal bool SaveXmlx(string fileName)
        {
            Zip zip = new Zip();

            if (!zip.zipOpen(fileName, Zip.APPEND_STATUS_CREATE))
            {
                return false;
            }
            int count = xmlsEntry.Count;
            for (int i = 0; i < count; i++)
            {
                if (xmlsEntry[i].xlsxXml.temporaryFile != null)
                {
                    if (!ZipAppendFromFile(zip, (int)xmlsEntry[i].fileInfo.compression_method, xmlsEntry[i].fullName,
                        xmlsEntry[i].xlsxXml.temporaryFile.GetFileName()))
                    {
                    }
                }
                else
                {
                    // Turns the escaped breaks from LoadXmlx back into <br>. fileData is replaced
                    // in place, so after saving the entry in memory holds the restored text.
                    if (String.Compare(xmlsEntry[i].fileName, 0, "vmlDrawing", 0, 10) == 0 &&
                        xmlsEntry[i].fileName.EndsWith(".vml") && xmlsEntry[i].fullName.StartsWith("xl/drawings/"))
                    {
                        StringBuilder restoreData = new StringBuilder(Encoding.UTF8.GetString(xmlsEntry[i].fileData));

                        restoreData.Replace("&lt;br&gt;", "<br>");
                        xmlsEntry[i].fileData = Encoding.UTF8.GetBytes(restoreData.ToString());
                        xmlsEntry[i].fileDataSize = (uint)xmlsEntry[i].fileData.Length;
                    }

                    ZipAppendFromMemory(zip, (int)xmlsEntry[i].fileInfo.compression_method, xmlsEntry[i].fullName,
                        xmlsEntry[i].fileData, xmlsEntry[i].fileDataSize);
                }
            }

            if (zip.zipClose(null) != Zip.ZIP_OK)
            {
                return false;
            }
            zip = null;

            GC.Collect();
            return true;
        }

        /// <summary>
        /// Uses 2007 as the default version.
        /// </summary>
        internal bool CreateXmlx()
        {
            return CreateXmlx(2007);
        }

        /// <summary>
        /// Builds a minimal new package of eight parts from the XlsxInitial templates, passing
        /// version cast to xlsxVersion. Parts added with true keep their bytes for saving. The
        /// others keep only their reader, and their bytes are released. It always returns true.
        /// </summary>
        internal bool CreateXmlx(int version)
        {

            AppendXmlsEntry("[Content_Types].xml", null, XlsxInitial.Content_Types);
            AppendXmlsEntry("_rels/.rels", null, XlsxInitial.RootRelationships((xlsxVersion)version), true);
            AppendXmlsEntry("docProps/app.xml", null, XlsxInitial.app((xlsxVersion)version), true);
            AppendXmlsEntry("docProps/core.xml", null, XlsxInitial.core, true);
            AppendXmlsEntry("xl/styles.xml", null, XlsxInitial.styles((xlsxVersion)version));
            AppendXmlsEntry("xl/workbook.xml", null, XlsxInitial.workbook((xlsxVersion)version));
            AppendXmlsEntry("xl/_rels/workbook.xml.rels", null, XlsxInitial.Relationships);
            AppendXmlsEntry("xl/theme/theme1.xml", null, XlsxInitial.theme((xlsxVersion)version), true);

            return true;
        }

        internal XmlsEntry AppendXmlsEntry(string name, string namespaceURI, string docData)
        {
            return AppendXmlsEntry(name, namespaceURI, docData, false);
        }

        /// <summary>
        /// Encodes docData as UTF-8 and opens a reader on it at the root element. The namespaceURI
        /// argument is replaced by the root's namespace read from that reader. When setData is
        /// false the bytes are released and fileDataSize is set to 0.
        /// </summary>
        internal XmlsEntry AppendXmlsEntry(string name, string namespaceURI, string docData, bool setData)
        {
            XmlsEntry entry = new XmlsEntry();

            entry.fullName = name;

            int pos = 0;
            for (int i = 0; i < name.Length; i++)
            {
                if (name[i] == '/')
                {
                    pos = i + 1;
                }
            }
            entry.fileName = name.Substring(pos);

            entry.xlsxXml.namespaceURI = namespaceURI;

            entry.fileData = Encoding.UTF8.GetBytes(docData);
            entry.fileDataSize = (uint)entry.fileData.Length;

            XmlReaderSettings settings = new XmlReaderSettings();
            settings.IgnoreComments = true;
            settings.IgnoreProcessingInstructions = true;
            entry.xlsxXml.reader = XmlReader.Create(new MemoryStream(entry.fileData), settings);
            entry.xlsxXml.Attach();

            entry.xlsxXml.namespaceURI = entry.xlsxXml.reader.NamespaceURI;

            // Unlike LoadXmlx, there is no xl/worksheets/ path test here. Any name starting with
            // sheet and ending in .xml gets a search stream in streaming mode.
            if (streamMode == StreamMode.streaming &&
                String.Compare(entry.fileName, 0, "sheet", 0, 5) == 0 &&
                entry.fileName.EndsWith(".xml"))
            {
                entry.searchStream = new TemporaryFile(temporaryPath);
                entry.searchStream.Create(false);
                entry.streamMode = streamMode;
            }

            if (!setData)
            {
                entry.fileData = null;
                entry.fileDataSize = 0;
            }

            entry.temporaryPath = temporaryPath;

            xmlsEntry.Add(entry);
            searchTable.Add(entry.fullName, entry);

            return entry;
        }

        /// <summary>
        /// Copies the first size bytes of data into a new array. No reader is opened, so
        /// xlsxXml.reader stays null. Array.Copy throws if data is shorter than size.
        /// </summary>
        internal XmlsEntry AppendBinaryEntry(string name, byte[] data, uint size)
        {
            XmlsEntry entry = new XmlsEntry();

            entry.fullName = name;

            int pos = 0;
            for (int i = 0; i < name.Length; i++)
            {
                if (name[i] == '/')
                {
                    pos = i + 1;
                }
            }
            entry.fileName = name.Substring(pos);

            entry.fileDataSize = size;
            entry.fileData = new byte[entry.fileDataSize];

            Array.Copy(data, entry.fileData, entry.fileDataSize);

            entry.temporaryPath = temporaryPath;

            xmlsEntry.Add(entry);
            searchTable.Add(entry.fullName, entry);

            return entry;
        }

        /// <summary>
        /// A source with bytes whose name ends neither in .xml nor .vml is copied as a binary part.
        /// Otherwise the namespace and isStrict flag are carried over. If bytes exist they are
        /// copied and a fresh reader re-reads the root namespace. A source without bytes, such as a
        /// released or streamed part, yields an entry with no data and no reader. The source's
        /// temporary file is not carried over.
        /// </summary>
        internal XmlsEntry CopyEntry(string name, XmlsEntry sourceXmlsEntry)
        {
            if (sourceXmlsEntry.fileData != null &&
                !sourceXmlsEntry.fileName.EndsWith(".xml") && !sourceXmlsEntry.fileName.EndsWith(".vml"))
            {
                return AppendBinaryEntry(name, sourceXmlsEntry.fileData, sourceXmlsEntry.fileDataSize);
            }

            XmlsEntry entry = new XmlsEntry();

            entry.fullName = name;

            int pos = 0;
            for (int i = 0; i < name.Length; i++)
            {
                if (name[i] == '/')
                {
                    pos = i + 1;
                }
            }
            entry.fileName = name.Substring(pos);
            entry.xlsxXml.namespaceURI = sourceXmlsEntry.xlsxXml.namespaceURI;
            entry.xlsxXml.isStrict = sourceXmlsEntry.xlsxXml.isStrict;

            if (sourceXmlsEntry.fileData != null)
            {
                entry.fileDataSize = sourceXmlsEntry.fileDataSize;
                entry.fileData = new byte[entry.fileDataSize];

                Array.Copy(sourceXmlsEntry.fileData, entry.fileData, entry.fileDataSize);

                XmlReaderSettings settings = new XmlReaderSettings();
                settings.IgnoreComments = true;
                settings.IgnoreProcessingInstructions = true;
                entry.xlsxXml.reader = XmlReader.Create(new MemoryStream(entry.fileData), settings);
                entry.xlsxXml.Attach();
                entry.xlsxXml.namespaceURI = entry.xlsxXml.reader.NamespaceURI;

                if (streamMode == StreamMode.streaming &&
                    String.Compare(entry.fileName, 0, "sheet", 0, 5) == 0 && entry.fileName.EndsWith(".xml"))
                {
                    entry.searchStream = new TemporaryFile(temporaryPath);
                    entry.searchStream.Create(false);
                    entry.streamMode = streamMode;
                }
            }

            entry.temporaryPath = temporaryPath;

            xmlsEntry.Add(entry);
            searchTable.Add(entry.fullName, entry);

            return entry;
        }

        /// <summary>
        /// The key is prefix and name joined with no separator, and a null prefix counts as empty.
        /// For example, "xl/" and "workbook.xml" look up xl/workbook.xml. It returns null when the
        /// key is absent.
        /// </summary>
        internal XmlsEntry Search(string prefix, string name)
        {
            string key = String.Format("{0}{1}", prefix != null ? prefix : "", name);
            if (!searchTable.ContainsKey(key))
            {
                return null;
            }
            return searchTable[key];
        }

        /// <summary>
        /// The first call for a filePath scans entries whose fullName starts with it, matching
        /// case. It runs the rest of each name through Tools.wtoi, keeps the largest result, and
        /// caches and returns that plus 1. Later calls only increment the cache. For example, if
        /// the remainders give 1 and 3, calls return 4, then 5. Parts added after the first call
        /// are not counted.
        /// </summary>
        internal int GetNextSerial(string filePath)
        {
            if (serialTable.ContainsKey(filePath))
            {
                return ++serialTable[filePath];
            }

            int serialNo = 0;
            int count = xmlsEntry.Count;
            int length = filePath.Length;
            for (int i = 0; i < count; i++)
            {
                XmlsEntry entry = xmlsEntry[i];
                if (entry.fullName.Length == 0 || String.Compare(entry.fullName, 0, filePath, 0, length, false) == 0)
                {
                    int num = Tools.wtoi(entry.fullName.Substring(length));
                    if (num > serialNo)
                    {
                        serialNo = num;
                    }
                }
            }

            serialTable.Add(filePath, serialNo + 1);

            return serialNo + 1;
        }

        /// <summary>
        /// Membership is checked by value. A part that is present is removed from both collections
        /// and then disposed.
        /// </summary>
        internal bool Remove(XmlsEntry removeXmlsEntry)
        {
            if (!searchTable.ContainsValue(removeXmlsEntry))
            {
                return false;
            }

            searchTable.Remove(removeXmlsEntry.fullName);
            xmlsEntry.Remove(removeXmlsEntry);
            removeXmlsEntry.Dispose();

            return true;
        }

        /// <summary>
        /// Reads the current zip member into data and always closes it after the read. It succeeds
        /// only if exactly fileSize bytes came back.
        /// </summary>
        private bool ExportToMemory(UnZip unZip, byte[] data, uint fileSize)
        {
            if (unZip.unzOpenCurrentFile() != 0)
            {
                return false;
            }
            int err = unZip.unzReadCurrentFile(ref data, fileSize);
            unZip.unzCloseCurrentFile();
            if (err != fileSize)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Builds an MS-DOS date-time from the file's CreationTime, and returns false if the file
        /// is missing. time holds the date fields: day in bits 0-4, month in bits 5-8, and year
        /// minus 1980 in bits 9-15. date holds the time fields: half-seconds in bits 0-4, minute in
        /// bits 5-10, hour in bits 11-15. dt then puts the date fields in the high word and the
        /// time fields in the low word.
        /// </summary>
        private bool SetTimeStamp(string fileName, ref uint dt)
        {
            FileInfo oFileInfo = new FileInfo(fileName);
            if (!oFileInfo.Exists)
            {
                return false;
            }

            DateTime dwLastWriteTime = oFileInfo.CreationTime;

            ushort time = 0;

            time |= (ushort)(0x1f & dwLastWriteTime.Day);
            time |= (ushort)((0x0f & dwLastWriteTime.Month) << 5);
            time |= (ushort)((0x7f & (dwLastWriteTime.Year - 1980)) << 9);

            ushort date = 0;

            // Odd seconds round up. For example, 14:30:07 gives a seconds field of 4, and 59
            // seconds gives 30.
            if (dwLastWriteTime.Second % 2 == 0)
            {
                date |= (ushort)(0x1f & (dwLastWriteTime.Second / 2));
            }
            else
            {
                date |= (ushort)(0x1f & ((dwLastWriteTime.Second / 2) + 1));
            }
            date |= (ushort)((0x3f & dwLastWriteTime.Minute) << 5);
            date |= (ushort)((0x1f & dwLastWriteTime.Hour) << 11);

            dt = ((uint)((ushort)(0xffff & time)) << 16) | ((ushort)(0xffff & date));

            return true;
        }

        /// <summary>
        /// Uses deflate level 1 unless method is Z_NO_COMPRESSION, in which case the part is
        /// stored. The file is streamed in 16384-byte chunks, and its creation time becomes the
        /// entry's timestamp.
        /// </summary>
        private bool ZipAppendFromFile(Zip zip, int method, string zipFileName, string fileName)
        {
            const int bufferSize = ZIP_IO_BUFFER_SIZE;

            int level = 1;
            if (method == Zip.Z_NO_COMPRESSION)
            {
                level = Zip.Z_NO_COMPRESSION;
            }

            zip_fileinfo zi = new zip_fileinfo();

            if (!SetTimeStamp(fileName, ref zi.dosDate))
            {
                return false;
            }

            int err = Zip.ZIP_OK;

            using (FileStream inStream = new FileStream(fileName, FileMode.Open, FileAccess.Read))
            {
                if (inStream == null)
                {
                    return false;
                }

                if (zip.zipOpenNewFileInZip(zipFileName,
                    zi,
                    null, 0,
                    null, 0, null,
                    (level != 0) ? Zip.Z_DEFLATED : 0,
                    level) != Zip.ZIP_OK)
                {
                    inStream.Close();
                    return false;
                }

                byte[] buffer = new byte[bufferSize];
                uint readSize;
                while ((readSize = (uint)inStream.Read(buffer, 0, bufferSize)) > 0)
                {
                    if (zip.zipWriteInFileInZip(buffer, readSize) < 0)
                    {
                        err = Zip.ZIP_ERRNO;
                        break;
                    }
                }
            }

            // The zip entry is closed even after a write error, which keeps the archive usable. A
            // write error still makes this return false.
            if (zip.zipCloseFileInZip() != Zip.ZIP_OK)
            {
                return false;
            }

            if (err != Zip.ZIP_OK)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Uses the same choice of compression level as ZipAppendFromFile and writes the whole
        /// buffer in one call.
        /// </summary>
        private bool ZipAppendFromMemory(Zip zip, int method, string zipFileName, byte[] data, uint fileSize)
        {
            zip_fileinfo zi = new zip_fileinfo();

            int level = 1;
            if (method == Zip.Z_NO_COMPRESSION)
            {
                level = Zip.Z_NO_COMPRESSION;
            }

            // Only the day-of-month field is set, to 1. The other date fields keep their defaults.
            zi.tmz_date.tm_mday = 1;

            if (zip.zipOpenNewFileInZip(zipFileName,
                zi,
                null, 0,
                null, 0, null,
                (level != 0) ? Zip.Z_DEFLATED : 0,
                level) != Zip.ZIP_OK)
            {
                return false;
            }

            int err = Zip.ZIP_OK;

            if (zip.zipWriteInFileInZip(data, fileSize) < 0)
            {
                err = Zip.ZIP_ERRNO;
            }

            if (zip.zipCloseFileInZip() != Zip.ZIP_OK)
            {
                return false;
            }

            if (err != Zip.ZIP_OK)
            {
                return false;
            }

            return true;
        }
    }
}
