/*
 * Holds the state for one workbook in plain internal fields and has no behaviour of its own. The
 * fields are the zip package, book and sheet data, open mode, sheet number, file and embed names,
 * default font and width values, an output stream and two formula-calculation flags.
 */
namespace JalvoRia.VBReport.Xlsx
{
    using JalvoRia.Xlsx;
    using System.IO;

    class XlsxBookInfo
    {
        internal XlsxZip xlsxZip;
        internal XlsxBookData xlsxBookData;
        internal XlsxSheetData xlsxSheetData;
        internal OpenMode openMode;
        internal int sheetNo;
        internal string fileName;
        internal string embedName;
        internal string defaultFontName;
        internal double defaultFontPoint;
        internal int defaultColWidth;
        internal int defaultCharWidth;
        internal Stream outStream;
        internal bool initFormulaAnswer;
        internal bool fullCalcOnLoad;

        public XlsxBookInfo()
        {
        }
    }
}
