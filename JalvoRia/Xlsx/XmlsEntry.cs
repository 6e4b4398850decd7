/*
 * One package part. It holds zip header info, the full path and its last segment, optional
 * in-memory bytes with a separate size, a temporary folder, an optional search stream for
 * streaming mode, and its XlsxXml state. The constructor sets compression_method to 8, the zip
 * deflate method, so new parts are deflated on save. Dispose releases the XlsxXml temporary file,
 * and releases the search stream only in streaming mode.
 */
namespace JalvoRia.Xlsx
{
    using JalvoRia.Compression.Libs.zlib;
    using JalvoRia.VBReport;

    class XmlsEntry : XlsxDisposable
    {
        internal unz_file_info fileInfo;

        internal string fullName;
        internal string fileName;
        internal byte[] fileData;
        /// <summary>
        /// This is the length SaveXmlx writes. XlsxZip sets it to 0 whenever it releases fileData.
        /// </summary>
        internal uint fileDataSize;

        internal string temporaryPath;
        internal TemporaryFile searchStream;
        internal StreamMode streamMode;

        internal XlsxXml xlsxXml;

        public XmlsEntry()
        {
            fileInfo = new unz_file_info();
            fileInfo.compression_method = 8;
            xlsxXml = new XlsxXml();
        }

        protected override void Dispose(bool disposing)
        {
            if (!disposed)
            {
                if (disposing)
                {
                    if ((xlsxXml != null) && (xlsxXml.temporaryFile != null))
                    {
                        xlsxXml.temporaryFile.Dispose();
                    }
                    if (streamMode == StreamMode.streaming)
                    {
                        if (searchStream != null)
                        {
                            searchStream.Dispose();
                        }
                    }
                }
                disposed = true;
            }
        }
    }
}
