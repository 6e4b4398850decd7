/*
 * Combines every page of an SvgDocument into one SVG file written to the output stream. Close
 * builds the whole file in memory: an outer svg element sized from the first page, a desc holding
 * the page count, one symbol per page with its metadata and markup, an optional use element for
 * the default page, and optional desc elements holding the Excel and PDF strings set through the
 * properties. The bytes are optionally gzip-compressed through SvgDocument.GetGZip, then written,
 * and the output stream is closed.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Web;

namespace JalvoRia.Svg
{
    public class SvgWriter
    {
        private SvgDocument document;
        private Stream stream;

        private string excelStream = "";
        private string pdfStream = "";

        public SvgWriter(SvgDocument document, Stream stream)
        {
            this.document = document;
            this.stream = stream;
        }

        public string ExcelStream
        {
            set { this.excelStream = value; }
        }

        public string PdfStream
        {
            set { this.pdfStream = value; }
        }

        public void Flush()
        {
            if (null == this.document || null == this.stream)
            {
                return;
            }
            
            // Only clears the pending Excel and PDF strings; nothing is written to the stream.
            this.excelStream = "";
            this.pdfStream = "";
        }

        public void Close()
        {
            Close(-1, false);
        }

        public void Close(int defaultPage)
        {
            Close(defaultPage, false);
        }

        public void CloseGZip(int defaultPage)
        {
            Close(defaultPage, true);
        }

        /// <summary>
        /// defaultPage is 1-based to match the symbol ids; any value of 0 or below, such as the -1
        /// used by Close(), writes no use element.
        /// </summary>
        public void Close(int defaultPage, bool isCompress)
        {
            if (null == this.document || null == this.stream)
            {
                return;
            }

            MemoryStream memoryStream = new MemoryStream();
            StreamWriter writer = new StreamWriter(memoryStream);

            List<SvgPage> list = this.document.Pages;
            // A missing or empty page list returns before anything reaches the output stream,
            // which stays open.
            if (null == list || 0 == list.Count)
            {
                return;
            }

            // Only the first page sets the outer size; pages of other sizes keep theirs through
            // their own symbol viewbox.
            writer.WriteLine(String.Format(CultureInfo.InvariantCulture, "<svg width=\"{0}pt\" height=\"{1}pt\" version=\"{2}\" xmlns=\"http://www.w3.org/2000/svg\" xmlns:xlink=\"http://www.w3.org/1999/xlink\">", list[0].PaperSize.Width, list[0].PaperSize.Height, this.document.Version));
            writer.WriteLine(String.Format("<desc id=\"cellReportTotalPage\">{0}</desc>", list.Count));

            // Symbol ids count from 1, so the third page becomes cellReportPage3.
            int i = 1;
            foreach (SvgPage page in list)
            {
                // Paper and sheet names are HTML-encoded because they are attribute values, while
                // the page body from GetPage() goes in as-is, without its own svg wrapper.
                writer.WriteLine(String.Format(CultureInfo.InvariantCulture, "<symbol viewbox=\"{0} {1} {2} {3}\" id=\"cellReportPage{4}\" papername=\"{5}\"  orientation=\"{6}\"  sheetname=\"{7}\">", 0, 0, page.PaperSize.Width, page.PaperSize.Height, i++, HttpUtility.HtmlEncode(page.PaperName), page.Orientation, HttpUtility.HtmlEncode(page.SheetName)));
                writer.Write(page.GetPage());
                writer.WriteLine("</symbol>");
            }

            if (defaultPage > 0)
            {
                writer.WriteLine(String.Format("<use xlink:href=\"#cellReportPage{0}\"/>", defaultPage));
            }

            if (!String.IsNullOrEmpty(this.excelStream))
            {
                // The Excel and PDF strings are inserted exactly as given, with no encoding.
                writer.WriteLine(String.Format("<desc id=\"cellReportExcelData\">{0}</desc>", this.excelStream));
            }

            if (!String.IsNullOrEmpty(this.pdfStream))
            {
                writer.WriteLine(String.Format("<desc id=\"cellReportPdfData\">{0}</desc>", this.pdfStream));
            }

            writer.WriteLine("</svg>");
            memoryStream.Flush();
            writer.Close();

            // Closing the writer also closes the memory stream, but ToArray still works on a
            // closed MemoryStream.
            Byte[] data = null;
            if (isCompress)
            {
                data = SvgDocument.GetGZip(memoryStream.ToArray());
            }
            else
            {
                data = memoryStream.ToArray();
            }
            this.stream.Write(data, 0, data.Length);

            memoryStream.Close();
            this.stream.Close();

            // Cleared so these strings do not carry over into a later Close.
            this.excelStream = "";
            this.pdfStream = "";
        }
    }
}
