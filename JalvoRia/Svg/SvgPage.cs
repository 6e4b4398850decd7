/*
 * Buffers one page of SVG markup in memory. SvgGraphics, handed out by GetGraphics, writes through
 * a StreamWriter into a MemoryStream. Flush, Close, GetBytes or GetPage flush that writer and
 * decode the buffer into a string snapshot. Page metadata (sheet name, paper size and name,
 * orientation, SVG version) is kept alongside for callers such as SvgWriter. GetPage(true) wraps
 * the snapshot in a standalone svg element sized from PaperSize. After Dispose the buffer is gone,
 * so GetBytes returns null, GetPage returns an empty string and Flush does nothing.
 */
using System;
using System.Globalization;
using System.Text;
using System.IO;
using System.Drawing;

namespace JalvoRia.Svg
{
    public class SvgPage: IDisposable
    {
        /// <summary>
        /// Created once per page around the page's writer; every caller of GetGraphics gets this
        /// same instance, so all drawing lands in one buffer.
        /// </summary>
        private SvgGraphics svgGraphics = null;

        private TextWriter writer;
        private MemoryStream memoryStream;
        private Encoding encoding;
        /// <summary>
        /// Last decoded snapshot of the buffer; each read method overwrites it, and GetPage embeds
        /// it in its result.
        /// </summary>
        private string data = "";


        private string sheetName;
        /// <summary>
        /// Width and height in points. They are zero until set, unless the width/height constructor
        /// is used. GetPage(true) puts them into width, height and viewBox.
        /// </summary>
        private SizeF paperSize;
        private string paperName;
        private int orientation;
        /// <summary>
        /// Goes into the version attribute of GetPage(true); the Version property can only set it.
        /// </summary>
        private float version = 1.1f;

        private bool disposed = false;

        public SvgPage()
        {
            this.memoryStream = new MemoryStream();
            // Encoding.Default is the system ANSI code page. The constructor that takes width and
            // height uses UTF-8 (without a byte-order mark) instead; every read-back decodes with the
            // encoding the page was written in.
            this.encoding = Encoding.Default;
            this.writer = new StreamWriter(memoryStream, this.encoding);
            this.svgGraphics = new SvgGraphics(this.writer);
            this.sheetName = "";
            this.paperSize = new SizeF(0, 0);
        }

        public SvgPage(float version)
        {
            this.memoryStream = new MemoryStream();
            this.encoding = Encoding.Default;
            this.writer = new StreamWriter(memoryStream, this.encoding);
            this.svgGraphics = new SvgGraphics(this.writer);
            this.sheetName = "";
            this.paperSize = new SizeF(0, 0);
            this.version = version;
        }

        public SvgPage(float width, float height, float version)
        {
            this.memoryStream = new MemoryStream();
            // Unlike the other constructors, this one encodes as UTF-8 with no byte-order mark, so
            // GetBytes output starts directly with markup.
            this.encoding = new UTF8Encoding(false);
            this.writer = new StreamWriter(memoryStream, this.encoding);
            this.svgGraphics = new SvgGraphics(this.writer);
            this.sheetName = "";
            this.paperSize = new SizeF(width, height);
            this.version = version;
        }

        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// The disposed flag makes the body run once. It drops the writer reference and disposes
        /// the memory stream, and later reads find a null stream and return early.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!this.disposed)
            {
                if (disposing)
                {
                    if (this.writer != null)
                    {
                        this.writer = null;
                    }

                    if (this.memoryStream != null)
                    {
                        this.memoryStream.Dispose();
                    }
                    this.memoryStream = null;
                }
                this.disposed = true;
            }
        }

        public void Close()
        {
            if (this.writer != null)
            {
                // StreamWriter buffers characters, so without this flush the decoded bytes would
                // miss the most recent drawing; nothing is closed, and drawing can continue
                // afterwards.
                this.writer.Flush();
                this.data = this.encoding.GetString(this.memoryStream.ToArray());
            }
        }

        public string SheetName
        {
            get { return this.sheetName; }
            set
            {
                // Null and empty both store an empty string, so the getter never returns null.
                if (String.IsNullOrEmpty(value))
                {
                    this.sheetName = "";
                }
                else
                {
                    this.sheetName = value;
                }
            }
        }

        public SizeF PaperSize
        {
            get { return this.paperSize; }
            set { this.paperSize = value; }
        }

        public string PaperName
        {
            get { return this.paperName; }
            set { this.paperName = value; }
        }

        public int Orientation
        {
            get { return this.orientation; }
            set { this.orientation = value; }
        }

        public float Version
        {
            set { this.version = value; }
        }
        
        public SvgGraphics GetGraphics()
        {
            return this.svgGraphics;
        }

        /// <summary>
        /// Takes a snapshot of the text written so far.
        /// </summary>
        internal void Flush() 
        {
            if (null == this.memoryStream)
            {
                return;
            }

            this.writer.Flush();
            this.data = this.encoding.GetString(this.memoryStream.ToArray());
        }

        /// <summary>
        /// Returns the raw bytes in the page's own encoding and refreshes the string snapshot as a
        /// side effect.
        /// </summary>
        public Byte[] GetBytes()
        {
            if (null == this.memoryStream)
            {
                return null;
            }

            this.writer.Flush();
            this.data = this.encoding.GetString(this.memoryStream.ToArray());
            return this.memoryStream.ToArray();
        }

        public string GetPage()
        {
            return GetPage(false);
        }
        
        public string GetPage(bool isSvg)
        {
            if (null == this.memoryStream)
            {
                return "";
            }

            // Each call reads the buffer again, so drawing done after an earlier read is included
            // and isSvg always decides the wrapper.
            this.writer.Flush();
            this.data =this.encoding.GetString(this.memoryStream.ToArray());

            if (isSvg)
            {

                // InvariantCulture keeps periods as decimal marks: a 595.5 by 842 page gives
                // width="595.5pt" and viewBox="0 0 595.5 842" whatever the thread culture is.
                return String.Format(CultureInfo.InvariantCulture, "<svg width=\"{0}pt\" height=\"{1}pt\" viewBox=\"0 0 {0} {1}\" style=\"overflow: scroll\" version=\"{2}\" xmlns=\"http://www.w3.org/2000/svg\" xmlns:xlink=\"http://www.w3.org/1999/xlink\">\n{3}\n</svg>", this.paperSize.Width, this.paperSize.Height, this.version, this.data);
            }
            else
            {
                return this.data;
            }
        }
    }
}
