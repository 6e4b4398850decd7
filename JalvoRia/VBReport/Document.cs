/*
 * Builds and keeps the data for one report: per-sheet layout (ViewData) read from xls or xlsx
 * workbooks through XlsCore or XlsxCore, one ReportInfo per produced report file, and a shared
 * work stream of cell and shape text records. SetViewData, XlsReadItem and XlsxReadItem fill page,
 * font, attribute, shape and cell data for each sheet. ReadData later reloads only the cell
 * records of one sheet from its report file through XlsGetData or XlsxGetData. Each cell record
 * goes to the end of the work stream as an attribute index, a text length and an optional TextInfo
 * block, and CellData.pos keeps its offset so the XML writers can seek back and read it in the
 * same layout. The Save overloads rebuild workbook files from byte ranges of the report document
 * stream. Dispose calls Clear, which waits for isProcessing to drop, deletes the temporary files
 * and disposes every ViewData.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Threading;
using System.Xml;

using JalvoRia.VBReport.Xls;
using JalvoRia.VBReport.Xlsx;
using JalvoRia.VBReport.Properties;
using JalvoRia.Xls;
using JalvoRia.Xlsx;

namespace JalvoRia.VBReport
{
    public class Document : IDisposable
    {
		#region 宣言
		/// <summary>
		/// Passed unchanged to every XlsCore and XlsxCore this class constructs; nothing here reads
		/// or compares the value itself.
		/// </summary>
		private const int coreCheckWord = 800912677;

		/// <summary>
		/// Set by Dispose(bool) so that a second Dispose call does not run Clear again.
		/// </summary>
		protected bool disposed;
		/// <summary>
		/// One entry per produced report file. XlsReadData and XlsxReadData use the same index into
		/// this list and viewDataArray, so the two lists must line up entry for entry. Save(string)
		/// and Save(Stream) only ever use entry 0.
		/// </summary>
		private List<ReportInfo> reportInfoArray = new List<ReportInfo>();
		/// <summary>
		/// Filled by the SetViewData family. Clear disposes every entry and then empties the list.
		/// </summary>
		private List<ViewData> viewDataArray = new List<ViewData>();
		private string documentName;
		/// <summary>
		/// Temporary file behind workStream in Independency mode. Clear deletes it after the stream
		/// is closed.
		/// </summary>
		private string workFileName;
		/// <summary>
		/// Shared append-and-seek store. Cell and shape-text records are always appended after
		/// Seek(0, End), and readers seek to a recorded offset. Because of this, every writer must
		/// seek to the end before writing rather than trust the current position.
		/// </summary>
		private WorkStream workStream;
		/// <summary>
		/// Path of the report document stream that every Save overload opens with OpenStream. Clear
		/// deletes it.
		/// </summary>
		private string reportDocumentName;
		private bool isOpen;
		private bool isViewing;
		/// <summary>
		/// While true, Clear spins in a 1 ms sleep loop. Whoever sets it is responsible for
		/// resetting it.
		/// </summary>
		private bool isProcessing;
		/// <summary>
		/// Starts true and only Clear sets it to false.
		/// </summary>
		private bool isValid = true;
		/// <summary>
		/// Formula pre-evaluation in XlsGetData and XlsxGetData runs only when applyFormula is true
		/// and this flag is false.
		/// </summary>
		private bool excelMode;
		/// <summary>
		/// Forwarded to FormatCellData for every cell that has a value to format.
		/// </summary>
		private bool doubleMode;
		private bool applyFormula;
		
		/// <summary>
		/// Default PDF metadata. Within this class these four strings are only read and written
		/// through their properties.
		/// </summary>
		private string pdfTitle = "VB-Report 10.0 for .NET";
		private string pdfApplication = "VB-Report 10.0 for .NET";
		private string pdfProducer = "VB-Report 10.0 for .NET";
		private string pdfAuthor = "Example Corp.";
		private string pdfSubject;
		private bool pdfIsReplaceYenSign = true;
		private ImageType pdfImageType;
		private string[] pdfEmbedFonts;
		private int pdfQuality;
		private int pdfPatternQuality;
		private bool pdfIsRegacyFontStyle;
		private string[][] pdfEudcFiles;
		private bool pdfApplyPrintArea;

		private string sourceFileName;
		/// <summary>
		/// Fallback target for Save(string) when it receives an empty name. The xls paths of
		/// Save(int), Save(string, int) and Save(Stream, int) copy or stream from this file after
		/// SaveReportFile. Clear deletes it unless it was already deleted as a report file.
		/// </summary>
		private string deleteFileName;
		private ReportType reportType;
		private ExcelFileType excelFileType;
		/// <summary>
		/// Filled from the first sheet read by XlsReadItem or XlsxReadItem and then kept for the
		/// document's life. GetPalette falls back to default colours while it is null.
		/// </summary>
		private Color[] colorPalettes;
		/// <summary>
		/// Static, so one value is shared by every Document. It is read by Initialize,
		/// GetRandomExcelName and every Save overload, which hands it to the core.
		/// </summary>
		private static string temporaryPath;
		private bool saveAsLowMemoryMode;
		/// <summary>
		/// (-1, -1) means no limit, and each axis is tested on its own. Shapes, cells and
		/// hyperlinks whose end column or row exceeds a non-negative limit are left out of the
		/// layout.
		/// </summary>
		private Point limitCellPosition = new Point(-1, -1);
		private bool useTwoExcelTasks = true;
		private ReleaseExcelTask releaseExcelTask;
	    /// <summary>
	    /// These three are assigned only by SetFormatFileName, and only when its key check passes.
	    /// </summary>
	    public FormatFileName formatFileName;
	    public bool savePlural;
	    public int overWrite;
		/// <summary>
		/// Byte range of the book-level data inside the report document stream. The Save overloads
		/// pass it to RestoreBookData before restoring each sheet's range.
		/// </summary>
		public long bookDataOffset;
		public int bookDataSize;

		/// <summary>
		/// Independency makes Clear close and dispose the cached cores. Overwrite makes ReadData
		/// close its book right after reading and makes the xlsx restore calls receive true.
		/// </summary>
		private ReportMode reportMode;
		private ViewMode viewMode;
		/// <summary>
		/// Each constructor points this object back at the Document. Dispose disposes it before
		/// calling Clear.
		/// </summary>
		private ReportAutomation reportAutomation = new ReportAutomation();
		/// <summary>
		/// Readers cached by XlsReadData and XlsxReadData. They are reused across calls until
		/// Overwrite mode or Clear in Independency mode releases them.
		/// </summary>
		private JalvoRia.VBReport.Xls.XlsCore xlsCore;
		private JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore;
		private string pdfOwnerPassword;
		private string pdfUserPassword;
		private PdfPermit pdfPermit;
		private PdfEncryptionType pdfEncryptionType = PdfEncryptionType.None;
		#endregion

		#region コンストラクタ
		/// <summary>
		/// Each constructor wires the automation object back to this document before Initialize.
		/// The overloads without a StreamMode use Independency, which backs the work stream with a
		/// temporary file.
		/// </summary>
		public Document(){
			reportAutomation.Document = this;
			Initialize(StreamMode.Independency);
		}

		public Document(string name){
			documentName = name;
			reportAutomation.Document = this;
			Initialize(StreamMode.Independency);
		}

		/// <summary>
		/// Any StreamMode other than Independency creates a WorkStream without a file name, so
		/// workFileName stays null and Clear has no work file to delete.
		/// </summary>
		public Document(string name,StreamMode streamMode){
			documentName = name;
			reportAutomation.Document = this;
			Initialize(streamMode);
		}
		#endregion

		#region dispose
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Only the disposing branch releases anything. disposed is set either way, so repeated
        /// calls are no-ops.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!this.disposed)
            {
                if (disposing)
                {
					reportAutomation.Dispose();
                    Clear();
                }

                disposed = true;
            }
        }
        #endregion
        #region メソッド
        /// <summary>
        /// Prepares the work stream and marks the document open. TemporaryPath decides where the
        /// backing file goes.
        /// </summary>
        private void Initialize(StreamMode streamMode){
			if(streamMode == StreamMode.Independency){
				if(string.IsNullOrEmpty(temporaryPath)){
					// Path.GetTempFileName creates an empty file. Opening it below with
					// FileMode.Create truncates and reuses it.
					workFileName = Path.GetTempFileName();
				} else {
					Tools.GetRandomFileName(temporaryPath, "", "tmp", out workFileName);
				}
				// The stream is opened read/write because records are appended and later read back
				// by offset.
				workStream = new WorkStream(workFileName,FileMode.Create,FileAccess.ReadWrite);
			} else {
				workStream = new WorkStream();
			}
			isOpen = true;
		}

		/// <summary>
		/// Returns the live list, not a copy, so changes made by callers affect Save, ReadData and
		/// Clear.
		/// </summary>
		public List<ReportInfo> ReportInfo{ 
			get { 
				return reportInfoArray; 
			}
		}

		public List<ViewData> ViewData{
			get{
				return viewDataArray;
			}
		}

		public string DocumentName{
			get{
				return documentName;
			}
			set{
				documentName = value;
			}
		}

		/// <summary>
		/// Only Close clears this flag; Clear leaves it unchanged.
		/// </summary>
		public bool IsOpen{
			get{
				return isOpen;
			}
		}

		public bool IsViewing{
			get{
				return isViewing;
			}
			set{
				isViewing = value;
			}
		}

		public bool IsProcessing{
			get{
				return isProcessing;
			}
			set{
				isProcessing = value;
			}
		}

		/// <summary>
		/// False after Clear has run. Nothing in this class sets it back to true.
		/// </summary>
		public bool IsValid{
			get{
				return isValid;
			}
		}
		
		public string FileName{
			get{
				return sourceFileName;
			}
			set{
				sourceFileName = value;
			}
		}
		
		/// <summary>
		/// This file is used as the fallback save target and as the source for the xls per-index
		/// saves.
		/// </summary>
		public string DeleteFileName{
			get{
				return deleteFileName;
			}
			set{
				deleteFileName = value;
			}
		}

		public ExcelFileType ExcelFileType {
			get { return excelFileType; }
			set { excelFileType = value; }
		}

		public ReportType ReportType{
			get{
				return reportType;
			}
			set{
				reportType = value;
			}
		}

		/// <summary>
		/// Controls core lifetime in Clear and ReadData, and the overwrite flag in the xlsx restore
		/// calls.
		/// </summary>
		public ReportMode ReportMode{
			get{
				return reportMode;
			}
			set{
				reportMode = value;
			}
		}
	
		public ViewMode ViewMode {
			get { return viewMode; }
			set { viewMode = value; }
		}

        /// <summary>
        /// VB-ReportオートメーションメソッドやオートメーションプロパティにアクセスするReportAutomationを取得します。
        /// </summary>
        public ReportAutomation Automation{
			get{
				return reportAutomation;
			}
		}
 
		public string ReportDocumentName{
			get{
				return reportDocumentName;
			}
			set{
				reportDocumentName = value;
			}
		}

		public bool ExcelMode{
			get{
				return excelMode;
			}
			set{
				excelMode = value;
			}
		}

		/// <summary>
		/// Effective only together with ExcelMode being false. See the pre-pass in XlsGetData.
		/// </summary>
		public bool ApplyFormula{
			get{
				return applyFormula;
			}
			set{
				applyFormula = value;
			}
		}

		public bool DoubleMode
        {
            get
            {
                return doubleMode;
            }
            set
            {
                doubleMode = value;
            }
        }

        public string PdfTitle{
			get{
				return pdfTitle;
			}
			set{
				pdfTitle = value;
			}
		}

		public string PdfAuthor{
			get{
				return pdfAuthor;
			}
			set{
				pdfAuthor = value;
			}
		}

		public string PdfSubject{
			get{
				return pdfSubject;
			}
			set{
				pdfSubject = value;
			}
		}

		public string PdfApplication{
			get{
				return pdfApplication;
			}
			set{
				pdfApplication = value;
			}
		}

		public string PdfProducer{
			get{
				return pdfProducer;
			}
			set{
				pdfProducer = value;
			}
		}

		public ImageType PdfImageType{
			get{
				return pdfImageType;
			}
			set{
				pdfImageType = value;
			}
		}

		/// <summary>
		/// The incoming array is copied, so later changes to the caller's array do not reach the
		/// document. A null value is ignored and keeps the previous list.
		/// </summary>
		public string[] PdfEmbedFonts{
			get{
				return pdfEmbedFonts;
			}
			set{
				if(value != null){
					pdfEmbedFonts = new string[value.Length];
					value.CopyTo(pdfEmbedFonts,0);
				}
			}
		}

		public int PdfQuality{
			get{
				return pdfQuality;
			}
			set{
				pdfQuality = value;
			}
		}

		public int PdfPatternQuality{
			get{
				return pdfPatternQuality;
			}
			set{
				pdfPatternQuality = value;
			}
		}

		public bool PdfIsReplaceYenSign{
			get{
				return pdfIsReplaceYenSign;
			}
			set{
				pdfIsReplaceYenSign = value;
			}
		}

		[EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
		public bool PdfIsRegacyFontStyle{
			get{
				return pdfIsRegacyFontStyle;
			}
			set{
				pdfIsRegacyFontStyle = value;
			}
		}

		public bool PdfApplyPrintArea{
			get{
				return pdfApplyPrintArea;
			}
			set{
				pdfApplyPrintArea = value;
			}
		}

		public string PdfOwnerPassword{
			get{
				return pdfOwnerPassword;
			}
			set{
				pdfOwnerPassword = value;
			}
		}

		public string PdfUserPassword{
			get{
				return pdfUserPassword;
			}
			set{
				pdfUserPassword = value;
			}
		}

		public PdfEncryptionType PdfEncryptionType{
			get{
				return pdfEncryptionType;
			}
			set{
				pdfEncryptionType = value;
			}
		}

		public PdfPermit PdfPermit{
			get{
				return pdfPermit;
			}
			set{
				pdfPermit = value;
			}
		}

		/// <summary>
		/// Only the outer array is copied. The inner string arrays are still shared with the
		/// caller. A null value is ignored.
		/// </summary>
		public string[][] PdfEUDCFiles{
			get { 
				return pdfEudcFiles; 
			}
			set{
				if(value != null){
					pdfEudcFiles = new string[value.Length][];
					value.CopyTo(pdfEudcFiles,0);
				}
			}
		}
		
		/// <summary>
		/// Static setter: changing it affects every Document created afterwards and every later
		/// save or random name from any instance.
		/// </summary>
		public static string TemporaryPath{
			get{
				return temporaryPath;
			}
			set{
				temporaryPath = value;
			}
		}

		/// <summary>
		/// Write-only. Set it before reading sheets, because the limits are applied while shapes,
		/// cells and hyperlinks are read.
		/// </summary>
		public Point LimitCellPosition{
			set{
				limitCellPosition = value;
			}
		}

		/// <summary>
		/// Releases everything this document owns, in a fixed order. Cached cores are closed first,
		/// in Independency mode only. Then it waits for processing to end and deletes report files.
		/// Then it closes and deletes the work file, and deletes the report document and the delete
		/// file. Finally it disposes the view data. All file deletions ignore errors.
		/// </summary>
		public void Clear(){
			// In other report modes the cached cores are left untouched here. ReadData releases
			// them itself in Overwrite mode.
			if(reportMode == ReportMode.Independency){
				if(xlsCore != null){
					xlsCore.CloseBook(false);
					xlsCore.Dispose();
					xlsCore = null;
				}
				if(xlsxCore != null){
					xlsxCore.CloseBook(false);
					xlsxCore.Dispose();
					xlsxCore = null;
				}
			}
			// Tracks paths already deleted, so a file shared by several ReportInfo entries, or
			// equal to deleteFileName, is deleted only once.
			List<string> deleteFileList = new List<string>();

			// There is no timeout. Clear returns only after another party resets isProcessing.
			while(isProcessing){
				Thread.Sleep(1);
			}

			// Entries with an empty fileName are skipped.
			foreach(ReportInfo ri in reportInfoArray){
				if(ri.fileName.Length > 0){
					if(!deleteFileList.Contains(ri.fileName)){
						deleteFileList.Add(ri.fileName);
						try{
							File.Delete(ri.fileName);
						} catch {}
					}
				}
			}
			// The stream holds workFileName open, so it must be closed before the delete can
			// succeed.
			workStream.Close();
			if(!string.IsNullOrEmpty(workFileName)){
				try{
					File.Delete(workFileName);
				} catch {}
			}

			if(!string.IsNullOrEmpty(reportDocumentName)){
				try{
					File.Delete(reportDocumentName);
				} catch {}
			}

			// Skipped when the same path was already deleted as a report file.
			if((!string.IsNullOrEmpty(deleteFileName)) && (!deleteFileList.Contains(deleteFileName))){
				try{
					File.Delete(deleteFileName);
				} catch {}
			}

			// After this point ReportInfo is empty, so every Save overload and ReadData becomes a
			// no-op or fails its index lookup.
			reportInfoArray.Clear();

			int count = viewDataArray.Count; 
			for(int i=0;i<count;i++){
				viewDataArray[i].Dispose();
			}
			viewDataArray.Clear();
			isValid = false;
		}

		/// <summary>
		/// Only marks the document closed. Files, streams and cores stay until Clear or Dispose.
		/// </summary>
		public void Close(){
			isOpen = false;
		}
		
		/// <summary>
		/// Normalises and sorts merge rectangles. X and Y are the start column and row; Width and
		/// Height hold the inclusive end column and row, not sizes. The result is ordered by start
		/// row, then start column. XlsGetData and XlsxGetData rely on this order to stop their
		/// merge scans early. Null input gives an empty array.
		/// </summary>
		public Rectangle[] GetSortedMergeCellScope(Rectangle[] source){
		    Rectangle rect;
		    if (source == null) return new Rectangle[0];
			SortedList<long, string> sortedList = new SortedList<long,string>();
			int count = 0;
			foreach(Rectangle rcSource in source){
				rect = rcSource;
				int sw;
				// Rectangles with any field below -1 are dropped and are not counted in the result
				// length.
				if(rect.X < -1 || rect.Y < -1 || rect.Width < -1 || rect.Height < -1){
					continue;
				}
				// Swaps start and end when they are reversed. Example: (3, 5, 1, 2) becomes X=1,
				// Width=3, Y=2, Height=5.
				if(rect.X > rect.Width){
					sw = rect.X;
					rect.X = rect.Width;
					rect.Width = sw;
				}
				if(rect.Y > rect.Height){
					sw = rect.Y;
					rect.Y = rect.Height;
					rect.Height = sw;
				}
				// count sizes the result array, so it must grow once per rectangle that survives
				// the filter.
				count++;
				// Shifting by one makes an allowed -1 coordinate become 0, so it fits the unsigned
				// key parts.
				rect.X++;
				rect.Y++;
				// The key is (row+1) in the high 32 bits plus (column+1) as an unsigned 16-bit
				// value in the low bits. SortedList therefore orders by row, then column. Example:
				// start (1, 2) gives key 3<<32 + 2 = 12884901890.
				long key = rect.Y;
				key <<= 32;
				key += (UInt16)rect.X;
				// Rectangles with the same start cell share one key. Their end pairs are joined
				// with '=' so each one still comes out as its own rectangle.
				if(!sortedList.ContainsKey(key)){
					sortedList.Add(key,rect.Width + "," + rect.Height);
				} else {
					sortedList[key] = sortedList[key] + "=" + rect.Width + "," + rect.Height;
				}
			}
			// Sized by the accepted count, which equals the total number of "w,h" pairs stored
			// across all keys.
			Rectangle[] rectArray = new Rectangle[count];
			int index = 0;
			foreach(KeyValuePair<long,string> kp in sortedList){
				foreach(string s in kp.Value.Split('=')){
					string[] size = s.Split(',');
					// Undoes the +1 shift. The low 32 bits give the column and the high 32 bits
					// give the row, so key 12884901890 comes back as X=1, Y=2.
					rectArray[index].X = (int)kp.Key - 1;
					rectArray[index].Y = (int)(kp.Key >> 32) - 1;
					rectArray[index].Width = Convert.ToInt32(size[0]);
					rectArray[index].Height = Convert.ToInt32(size[1]);
					index++;
				}
			}
			return rectArray;
		}

		/// <summary>
		/// The four public XlsxCore overloads only forward. Without allPage, only the core's
		/// current sheet is read.
		/// </summary>
		public int SetViewData(JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore){
			return SetXlsxViewData(xlsxCore, false);
		}

		public int SetViewData(JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore, bool allPage){
			return SetXlsxViewData(xlsxCore, allPage);
		}

		public int SetViewData(JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore, bool allPage, int sheetOffset){
			return SetXlsxViewData(xlsxCore, allPage, sheetOffset, null);
		}

		public int SetViewData(JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore, bool allPage, int sheetOffset, string[] refSheets){
			return SetXlsxViewData(xlsxCore, allPage, sheetOffset, refSheets);
		}

		private int SetXlsxViewData(JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore, bool allPage){
			return SetXlsxViewData(xlsxCore, allPage, 0, null);
		}

		/// <summary>
		/// Adds one ViewData per selected sheet of an already open xlsx core and returns a sheet
		/// count. With allPage false the loop bound is 1, so only the current sheet, named by
		/// SheetName, is read when sheetOffset is 0. With allPage true, sheets sheetOffset through
		/// SheetCount-1 are read by index.
		/// </summary>
		private int SetXlsxViewData(JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore, bool allPage, int sheetOffset, string[] refSheets){
			int sheetCount = xlsxCore.SheetCount;
			if(sheetCount == 0){
				return sheetCount;
			}
			// Limiting the bound to 1 means a sheetOffset of 1 or more adds nothing when allPage
			// is false.
			if(!allPage){
				sheetCount = 1;
			}
			int deleteCount = 0;
			string backSheetName = xlsxCore.SheetName;
			for(int i=sheetOffset; i<sheetCount; i++){
				ViewData vd = new ViewData();
				// Current-sheet mode uses the core's selected sheet name. All-page mode asks for
				// the name at index i.
				vd.sheetName = !allPage ? xlsxCore.SheetName : xlsxCore.SheetName2(i);
				vd.area = "1-99999";
				XlsxReadItem(xlsxCore, vd);
				viewDataArray.Add(vd);
				Thread.Sleep(1);	// 戻りがすぐにならないように
			}
			sheetCount -= deleteCount;
			// Returns the bound, not the number of sheets added. Example: 4 sheets, sheetOffset 2
			// and allPage true add 2 entries but return 4.
			return sheetCount;
		}

		public int SetViewData(JalvoRia.VBReport.Xls.XlsCore xlsCore){
			return SetXlsViewData(xlsCore, false);
		}

		public int SetViewData(JalvoRia.VBReport.Xls.XlsCore xlsCore, bool allPage){
			return SetXlsViewData(xlsCore, allPage);
		}

		public int SetViewData(JalvoRia.VBReport.Xls.XlsCore xlsCore, bool allPage, int sheetOffset){
			return SetXlsViewData(xlsCore, allPage, sheetOffset, null);
		}

		public int SetViewData(JalvoRia.VBReport.Xls.XlsCore xlsCore, bool allPage, int sheetOffset, string[] refSheets){
			return SetXlsViewData(xlsCore, allPage, sheetOffset, refSheets);
		}

		private int SetXlsViewData(JalvoRia.VBReport.Xls.XlsCore xlsCore, bool allPage){
			return SetXlsViewData(xlsCore, allPage, 0, null);
		}

		/// <summary>
		/// Same algorithm as the xlsx version, driven through XlsCore and XlsReadItem.
		/// </summary>
		private int SetXlsViewData(JalvoRia.VBReport.Xls.XlsCore xlsCore, bool allPage, int sheetOffset, string[] refSheets){
			int sheetCount = xlsCore.SheetCount;
			if(sheetCount == 0){
				return sheetCount;
			}
			if(!allPage){
				sheetCount = 1;
			}
			int deleteCount = 0;
			string backSheetName = xlsCore.SheetName;
			for(int i=sheetOffset; i<sheetCount; i++){
				ViewData vd = new ViewData();
				vd.sheetName = !allPage ? xlsCore.SheetName : xlsCore.SheetName2(i);
				vd.area = "1-99999";
				XlsReadItem(xlsCore, vd);
				viewDataArray.Add(vd);
				Thread.Sleep(1);	// 戻りがすぐにならないように
			}
			sheetCount -= deleteCount;
			return sheetCount;
		}

		/// <summary>
		/// Any ExcelFileType other than Xls takes the xlsx path.
		/// </summary>
		public int SetViewData(string fileName){
			if(excelFileType == ExcelFileType.Xls){
				return SetXlsViewData(fileName);
			} else {
				return SetXlsxViewData(fileName);
			}
		}

		/// <summary>
		/// Opens the file in its own core, reads every sheet into a new ViewData, and closes the
		/// book without saving. Both variable-insert flags are combined with a bitwise OR into one
		/// mode value.
		/// </summary>
		private int SetXlsViewData(string fileName){
			JalvoRia.VBReport.Xls.XlsCore xlsCore = new JalvoRia.VBReport.Xls.XlsCore(coreCheckWord);
			xlsCore.VarNameMode = VarNameMode.IndependenceWithArea;
			// 印刷モードを可変領域としていると、オートシェイプがずれてしまうので
			// 暫定的に印刷モードも可変領域としておく
			xlsCore.VarInsertMode = (VarInsertMode)((int)VarInsertMode.FreeAreaPrintAfter | (int)VarInsertMode.FreeAreaViewAfter);
			xlsCore.OpenBook(fileName, "");

			int sheetCount = xlsCore.SheetCount;
			if(sheetCount == 0){
				return sheetCount;
			}

			// Unlike the core-taking overloads, this reads every sheet from index 0 regardless of
			// the current sheet.
			for(int i=0;i<sheetCount;i++){
				ViewData vd = new ViewData();
				vd.sheetName = xlsCore.SheetName2(i);
				vd.area = "1-99999";
				XlsReadItem(xlsCore, vd);
				viewDataArray.Add(vd);
				Thread.Sleep(1);	// 戻りがすぐにならないように
			}
		    // false is passed so the workbook read for display is not written back.
		    xlsCore.CloseBook(false);

		    return sheetCount;
		}

		/// <summary>
		/// Same flow as SetXlsViewData(string) but with XlsxCore and XlsxReadItem.
		/// </summary>
		private int SetXlsxViewData(string fileName){
			JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore = new JalvoRia.VBReport.Xlsx.XlsxCore(coreCheckWord);
			xlsxCore.VarNameMode = VarNameMode.IndependenceWithArea;
			xlsxCore.VarInsertMode = (VarInsertMode)((int)VarInsertMode.FreeAreaPrintAfter | (int)VarInsertMode.FreeAreaViewAfter);
			xlsxCore.OpenBook(fileName, "");

			int sheetCount = xlsxCore.SheetCount;
			if(sheetCount == 0){
				return sheetCount;
			}

			for(int i=0;i<sheetCount;i++){
				ViewData vd = new ViewData();
				vd.sheetName = xlsxCore.SheetName2(i);
				vd.area = "1-99999";
				XlsxReadItem(xlsxCore, vd);
				viewDataArray.Add(vd);
				Thread.Sleep(1);	// 戻りがすぐにならないように
			}
			xlsxCore.CloseBook(false);

			return sheetCount;
		}

		/// <summary>
		/// Writes the combined workbook of the first report entry to fileName. The first call
		/// rebuilds it from the report document: book data, then each sheet's range in ReportInfo
		/// order. The result goes to ri.fileName and is copied to the target when the paths differ.
		/// Later calls find isRestore set and only copy. Does nothing when there are no report
		/// entries.
		/// </summary>
		public void Save(string fileName){
			if(reportInfoArray.Count == 0){
				return;
			}
			// Only entry 0 is used; its file receives the whole restored book, covering all sheet
			// ranges.
			ReportInfo ri = reportInfoArray[0];

			if(excelFileType == ExcelFileType.Xls){
				// An empty target falls back to deleteFileName.
				if(string.IsNullOrEmpty(fileName)){
					fileName = deleteFileName;
				}
				// isRestore makes the rebuild happen once per entry. Clearing it would rebuild and
				// overwrite ri.fileName again.
				if(!ri.isRestore){
					using(JalvoRia.VBReport.Xls.XlsCore xlsCore = new JalvoRia.VBReport.Xls.XlsCore(coreCheckWord)){
						xlsCore.TemporaryPath = temporaryPath;
						xlsCore.OpenStream(reportDocumentName);
						// Book data must be restored before the sheets, because RestoreSheetData
						// is called with increasing indexes after it.
						xlsCore.RestoreBookData(bookDataOffset , bookDataSize);

						// Each ReportInfo contributes its own offset and size, and its list index
						// is used as the sheet index.
						for(int i=0; i<ReportInfo.Count; i++){
							xlsCore.RestoreSheetData(ReportInfo[i].offset ,ReportInfo[i].size, i);
						}
		
						xlsCore.SaveRestoreData(ri.fileName);

						// The comparison is an exact string match. When the paths differ,
						// File.Copy overwrites any existing target.
						if(!ri.fileName.Equals(fileName)){
							File.Copy(ri.fileName, fileName, true);
						}

						xlsCore.CloseStream();

						// Set only after the copy succeeded. An exception leaves it false, so the
						// next call rebuilds.
						ri.isRestore = true;
					}
				} else {
					if(!ri.fileName.Equals(fileName)){
						File.Copy(ri.fileName, fileName, true);
					}
				}
			} else {
				if(string.IsNullOrEmpty(fileName)){
					fileName = deleteFileName;
				}
				if(!ri.isRestore){
					using(JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore = new JalvoRia.VBReport.Xlsx.XlsxCore(coreCheckWord)){
						xlsxCore.TemporaryPath = temporaryPath;
						xlsxCore.OpenStream(reportDocumentName);
						// Only on the xlsx side, restore receives whether the report mode is
						// Overwrite.
						xlsxCore.RestoreBookData(bookDataOffset , bookDataSize, reportMode == ReportMode.Overwrite);

						for(int i=0; i<ReportInfo.Count; i++){
							xlsxCore.RestoreSheetData(ReportInfo[i].offset, ReportInfo[i].size, i, reportMode == ReportMode.Overwrite);
						}
		
						xlsxCore.SaveRestoreData(ri.fileName);

						if(!ri.fileName.Equals(fileName)){
							File.Copy(ri.fileName, fileName, true);
						}

						xlsxCore.CloseStream();

						ri.isRestore = true;
					}
				} else {
					if(!ri.fileName.Equals(fileName)){
						File.Copy(ri.fileName, fileName, true);
					}
				}
			}

			// Reached on both paths, including the copy-only path.
			ri.isSaved = true;
		}

		/// <summary>
		/// Rebuilds the combined workbook every time, ignoring isRestore. Writes it to ri.fileName,
		/// then streams that file's bytes to saveStream.
		/// </summary>
		public void Save(Stream saveStream){
			// Entry 0 is taken without a count check, so at least one ReportInfo must exist before
			// calling.
			ReportInfo ri = reportInfoArray[0];

			if(excelFileType == ExcelFileType.Xls){
				using(JalvoRia.VBReport.Xls.XlsCore xlsCore = new JalvoRia.VBReport.Xls.XlsCore(coreCheckWord)){
					xlsCore.TemporaryPath = temporaryPath;
					xlsCore.OpenStream(reportDocumentName);
					xlsCore.RestoreBookData(bookDataOffset , bookDataSize);

					for(int i=0; i<ReportInfo.Count; i++){
						xlsCore.RestoreSheetData(ReportInfo[i].offset ,ReportInfo[i].size, i);
					}
		
					xlsCore.SaveRestoreData(ri.fileName);

					// The whole file is loaded into one buffer and written in a single call. The
					// caller's stream is left open and its position advances by the file length.
					using(FileStream fs = new FileStream(ri.fileName,FileMode.Open)){
						byte[] buf = new byte[fs.Length];
						fs.Read(buf,0,(int)fs.Length);
						saveStream.Write(buf,0,(int)fs.Length);
					}

					xlsCore.CloseStream();
				}
			} else {
				using(JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore = new JalvoRia.VBReport.Xlsx.XlsxCore(coreCheckWord)){
					xlsxCore.TemporaryPath = temporaryPath;
					xlsxCore.OpenStream(reportDocumentName);
					xlsxCore.RestoreBookData(bookDataOffset , bookDataSize, reportMode == ReportMode.Overwrite);

					for(int i=0; i<ReportInfo.Count; i++){
						xlsxCore.RestoreSheetData(ReportInfo[i].offset ,ReportInfo[i].size, i, reportMode == ReportMode.Overwrite);
					}
		
					xlsxCore.SaveRestoreData(ri.fileName);

					using(FileStream fs = new FileStream(ri.fileName,FileMode.Open)){
						byte[] buf = new byte[fs.Length];
						fs.Read(buf,0,(int)fs.Length);
						saveStream.Write(buf,0,(int)fs.Length);
					}

					xlsxCore.CloseStream();
				}
			}

			ri.isSaved = true;
		}

		/// <summary>
		/// Extracts one report entry to a fresh temporary file and streams its bytes. Returns
		/// without writing anything when the index is past the list end or the entry was already
		/// saved.
		/// </summary>
		public void Save(Stream saveStream, int index){
			if(index >= reportInfoArray.Count){
				return;
			}
			ReportInfo ri = reportInfoArray[index];
			if(ri.isSaved){
				return;
			}

			// GetRandomExcelName is used when TemporaryPath is set, otherwise
			// Path.GetTempFileName. A previous ri.fileName is overwritten.
			if(!string.IsNullOrEmpty(TemporaryPath)){
				ri.fileName = GetRandomExcelName();
			} else {
				ri.fileName = Path.GetTempFileName();
			}

			if(excelFileType == ExcelFileType.Xls){
				using(JalvoRia.VBReport.Xls.XlsCore xlsCore = new JalvoRia.VBReport.Xls.XlsCore(coreCheckWord)){
					xlsCore.TemporaryPath = temporaryPath;
					xlsCore.OpenStream(reportDocumentName);
					// The xls core is given only the byte range. The bytes streamed below are then
					// read from deleteFileName, not from ri.fileName.
					xlsCore.SaveReportFile(ri.offset, ri.size);

					using(FileStream fs = new FileStream(deleteFileName,FileMode.Open)){
						byte[] buf = new byte[fs.Length];
						fs.Read(buf,0,(int)fs.Length);
						saveStream.Write(buf,0,(int)fs.Length);
					}
					// The xls output is copied from deleteFileName into the entry's own file, so
					// ri.fileName ends up with the same content that was streamed.
					File.Copy(deleteFileName, ri.fileName, true);
					xlsCore.CloseStream();
				}
			} else {
				using(JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore = new JalvoRia.VBReport.Xlsx.XlsxCore(coreCheckWord)){
					xlsxCore.TemporaryPath = temporaryPath;
					xlsxCore.OpenStream(reportDocumentName);
					// The xlsx core writes straight to ri.fileName, and that file is what gets
					// streamed.
					xlsxCore.SaveReportFile(ri.fileName, ri.offset, ri.size);

					using(FileStream fs = new FileStream(ri.fileName,FileMode.Open)){
						byte[] buf = new byte[fs.Length];
						fs.Read(buf,0,(int)fs.Length);
						saveStream.Write(buf,0,(int)fs.Length);
					}
					xlsxCore.CloseStream();
				}
			}
			ri.isSaved = true;
		}

        /// <summary>
        /// Same extraction as Save(Stream, int), but the target path comes from the caller and
        /// nothing is streamed. An index past the end or an already saved entry is ignored.
        /// </summary>
        public void Save(string fileName, int index)
        {
            if (index >= reportInfoArray.Count)
            {
                return;
            }
            ReportInfo ri = reportInfoArray[index];
            if (ri.isSaved)
            {
                return;
            }

            // The entry adopts the caller's path, so Clear will later delete this file too.
            ri.fileName = fileName;
        
            if (excelFileType == ExcelFileType.Xls)
            {
                using (JalvoRia.VBReport.Xls.XlsCore xlsCore = new JalvoRia.VBReport.Xls.XlsCore(coreCheckWord))
                {
                    xlsCore.TemporaryPath = temporaryPath;
                    xlsCore.OpenStream(reportDocumentName);
                    xlsCore.SaveReportFile(ri.offset, ri.size);
                    // As in the other xls per-index saves, the written report is taken from
                    // deleteFileName.
                    File.Copy(deleteFileName, ri.fileName, true);
                    xlsCore.CloseStream();
                }
            }
            else
            {
                using (JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore = new JalvoRia.VBReport.Xlsx.XlsxCore(coreCheckWord))
                {
                    xlsxCore.TemporaryPath = temporaryPath;
                    xlsxCore.OpenStream(reportDocumentName);
                    xlsxCore.SaveReportFile(ri.fileName, ri.offset, ri.size);
                    xlsxCore.CloseStream();
                }
            }
            ri.isSaved = true;
        }

        /// <summary>
        /// Extracts one entry to a new temporary file only. Combine with ReportInfo[index].fileName
        /// to find where it went.
        /// </summary>
        public void Save(int index){
			if(index >= reportInfoArray.Count){
				return;
			}
			ReportInfo ri = reportInfoArray[index];
			if(ri.isSaved){
				return;
			}

			if(!string.IsNullOrEmpty(TemporaryPath)){
				ri.fileName = GetRandomExcelName();
			} else {
				ri.fileName = Path.GetTempFileName();
			}

			if(excelFileType == ExcelFileType.Xls){
				using(JalvoRia.VBReport.Xls.XlsCore xlsCore = new JalvoRia.VBReport.Xls.XlsCore(coreCheckWord)){
					xlsCore.TemporaryPath = temporaryPath;
					xlsCore.OpenStream(reportDocumentName);
					xlsCore.SaveReportFile(ri.offset, ri.size);
					File.Copy(deleteFileName, ri.fileName, true);
					xlsCore.CloseStream();
				}
			} else {
				using(JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore = new JalvoRia.VBReport.Xlsx.XlsxCore(coreCheckWord)){
					xlsxCore.TemporaryPath = temporaryPath;
					xlsxCore.OpenStream(reportDocumentName);
					xlsxCore.SaveReportFile(ri.fileName, ri.offset, ri.size);
					xlsxCore.CloseStream();
				}
			}
			
			ri.isSaved = true;
		}

		/// <summary>
		/// Maps an ErrorNo to its resource message. Normal maps to an empty string. Values without
		/// a case, and resources that come back null, map to a fixed fallback message.
		/// </summary>
		public static string GetErrorMessage(ErrorNo errorNo){
			string errorMessage = "";
		    switch (errorNo){
				case ErrorNo.Work:
					errorMessage = Resources.CannotOpen;
					break;
				case ErrorNo.Io:
					errorMessage = Resources.FileHandle;
					break;
				case ErrorNo.NotOpen:
					errorMessage = Resources.NotOpen;
					break;
				case ErrorNo.SheetNo:
					errorMessage = Resources.SheetNo;
					break;
				case ErrorNo.Write:
					errorMessage = Resources.Write;
					break;
				case ErrorNo.Action:
					errorMessage = Resources.Action;
					break;
				case ErrorNo.DataKind:
					errorMessage = Resources.DataKind;
					break;
				case ErrorNo.ErrorValue:
					errorMessage = Resources.ErrorValue;
					break;
				case ErrorNo.Combo:
					errorMessage = Resources.ComboFile;
					break;
				case ErrorNo.Clear:
					errorMessage = Resources.Clear;
					break;
				case ErrorNo.Copy:
					errorMessage = Resources.Copy;
					break;
				case ErrorNo.PasteSize:
					errorMessage = Resources.Paste;
					break;
				case ErrorNo.Insert:
					errorMessage = Resources.Insert;
					break;
				case ErrorNo.Delete:
					errorMessage = Resources.Delete;
					break;
				case ErrorNo.Length:
					errorMessage = Resources.Length;
					break;
				case ErrorNo.Locate:
					errorMessage = Resources.Locate;
					break;
				case ErrorNo.Attr:
					errorMessage = Resources.Attr;
					break;
				case ErrorNo.Param:
					errorMessage = Resources.Param;
					break;
				case ErrorNo.NoData:
					errorMessage = Resources.NoData;
					break;
				case ErrorNo.EndOfData:
					errorMessage = Resources.EndOfData;
					break;
				case ErrorNo.VarPoint:
					errorMessage = Resources.VarPoint;
					break;
				case ErrorNo.BreakCount:
					errorMessage = Resources.BreakCount;
					break;
				case ErrorNo.Memory:
					errorMessage = Resources.InternalMemory;
					break;
				case ErrorNo.MemoryPos:
					errorMessage = Resources.Memory;
					break;
				case ErrorNo.SystemError:
					errorMessage = Resources.Internal;
					break;
				case ErrorNo.FunctionError:
					errorMessage = Resources.Function;
					break;
				case ErrorNo.DupOpen:
					errorMessage = Resources.DupOpen;
					break;
				case ErrorNo.NotExcel:
					errorMessage = Resources.NotExcel;
					break;
				case ErrorNo.ExcelOpen:
					errorMessage = Resources.ExcelOpen;
					break;
				case ErrorNo.OpenClose:
					errorMessage = Resources.StartEnd;
					break;
				case ErrorNo.NotSheet:
					errorMessage = Resources.NotSheet;
					break;
				case ErrorNo.NotPrinter:
					errorMessage = Resources.NotPrinter;
					break;
				case ErrorNo.Cancel:
					errorMessage = Resources.SaveStop;
					break;
				case ErrorNo.Abort:
					errorMessage = Resources.SaveAbort;
					break;
				case ErrorNo.NotVariable:
					errorMessage = Resources.NotVariable;
					break;
				case ErrorNo.PrintStop:
					errorMessage = Resources.PrintStop;
					break;
				case ErrorNo.PrintAbort:
					errorMessage = Resources.PrintAbort;
					break;
				case ErrorNo.FileType:
					errorMessage = Resources.FileType;
					break;
				case ErrorNo.NowPrint:
					errorMessage = Resources.NowPrint;
					break;
				case ErrorNo.RepeatNext:
					errorMessage = Resources.RepeatNext;
					break;
				case ErrorNo.InRepeatNext:
					errorMessage = Resources.InRepeatNext;
					break;
				case ErrorNo.Version:
					errorMessage = Resources.Version;
					break;
				case ErrorNo.SaveStream:
					errorMessage = Resources.SaveStream;
					break;
				case ErrorNo.SaveDelete:
					errorMessage = Resources.SaveDelete;
					break;
				case ErrorNo.Start:
					errorMessage = Resources.Start;
					break;
				case ErrorNo.Create:
					errorMessage = Resources.Create;
					break;
				case ErrorNo.TempCreate:
					errorMessage = Resources.TempCreate;
					break;
				case ErrorNo.TempOpen:
					errorMessage = Resources.TempOpen;
					break;
				case ErrorNo.Stream:
					errorMessage = Resources.Stream;
					break;
				case ErrorNo.Protect:
					errorMessage = Resources.Protect;
					break;
				case ErrorNo.Double:
					errorMessage = Resources.Mutex;
					break;
				case ErrorNo.PathLength:
					errorMessage = Resources.MaxFileName;
					break;
				case ErrorNo.PathInfo:
					errorMessage = Resources.InvalidFileName;
					break;
				case ErrorNo.EmbedFile:
					errorMessage = Resources.EmbedFile;
					break;
				case ErrorNo.DocumentError:
					errorMessage = Resources.Document;
					break;
				case ErrorNo.ReportingError:
					errorMessage = Resources.Reporting;
					break;
				// Normal keeps the empty string, so callers can test the result for emptiness.
				case ErrorNo.Normal:
					break;
				default:
					errorMessage = "エラーメッセージが取得できません。";
					break;
			}
		    // Catches resource lookups that return null, so the result is never null.
		    if(errorMessage == null){
				errorMessage = "エラーメッセージが取得できません。";
			}
			return errorMessage;
		}

        /// <summary>
        /// Enables plural saving only when key equals the expected constant. Any other key leaves
        /// format and overWrite unchanged and savePlural false.
        /// </summary>
        public void SetFormatFileName(FormatFileName format, int overWrite, int key)
        {
            // Reset first, so a rejected call also switches plural saving off.
            savePlural = false;
            if (key != 776219008){ return; }
            formatFileName = (FormatFileName)format;
            this.overWrite = overWrite;
            savePlural = true;
        }

		/// <summary>
		/// Every work-stream wrapper below swallows exceptions. Seek reports 0 on failure, which is
		/// indistinguishable from a real offset of 0.
		/// </summary>
		public long Seek(long offset, SeekOrigin origin){
			long lastPosition = 0;
			try{
				lastPosition = workStream.Seek(offset,origin);
			} catch {}
			return lastPosition;
		}

		/// <summary>
		/// Records are written as an int attribute index followed by an int text length; these
		/// wrappers carry both.
		/// </summary>
		public void Write(int data){
			try{
				workStream.Write(data);
			} catch {}
		}

		public void Write(long data){
			try{
				workStream.Write(data);
			} catch {}
		}

		/// <summary>
		/// A failed read raises nothing. The caller keeps whatever value the ref variable ends up
		/// with.
		/// </summary>
		public void Read(ref int data){
			try{
				workStream.Read(ref data);
			} catch {}
		}

		public void Read(ref long data){
			try{
				workStream.Read(ref data);
			} catch {}
		}

		/// <summary>
		/// Writes a block of TextInfo entries. GetTextInfoCount and ReadTextInfo read such a block
		/// back from the current position.
		/// </summary>
		public void WriteTextInfo(TextInfo[] textInfo){
			try{
				workStream.WriteTextInfo(textInfo);
			} catch {}
		}

		/// <summary>
		/// Returns 0 when the read fails. XML export then writes an empty list for that entry.
		/// </summary>
		public int GetTextInfoCount(){
			int count = 0;
			try{
				count = workStream.GetTextInfoCount();
			} catch {}
			return count;
		}

		public void ReadTextInfo(TextInfo[] textInfo){
			try{
				workStream.ReadTextInfo(textInfo);
			} catch {}
		}

		/// <summary>
		/// Reads the static layout of one xls sheet into vd and appends shape text to the work
		/// stream. The layout covers sheet flags, palette, default font, header and footer,
		/// attributes, formats, fonts, shapes, page setup, cell records, column widths, row
		/// heights, page breaks and print areas. maxX and maxY collect the furthest shape cell plus
		/// one and seed the cell pass, so shapes outside the data area still widen the sheet.
		/// </summary>
		public void XlsReadItem(JalvoRia.VBReport.Xls.XlsCore xlsCore, ViewData vd){
			int i,j;
			int maxX = 0;
			int maxY = 0;
			// A sheetNo of -1 means only the name is known. The resolved number is stored in vd so
			// later calls select by number.
			if(vd.sheetNo != -1){
				xlsCore.SheetNo = vd.sheetNo;
			} else {
				xlsCore.SheetNo = vd.sheetNo = xlsCore.SheetNo2(vd.sheetName);
			}
			
			vd.isVisible = xlsCore.IsVisibleSheet;
			vd.isDspZeros = xlsCore.IsDspZeros;

			// The palette is fetched once per Document, from whichever sheet is read first.
			if(colorPalettes == null){
				colorPalettes = xlsCore.GetPalette();
			}
			// Font index 0 supplies the sheet's default font values.
			xlsCore.GetFont(0 /*ifnt:既定のカテゴリ名*/, 
				ref vd.defFontName, ref vd.defFontPoint, ref vd.defFontColor, 
				ref vd.defFontStyle, ref vd.defFontULine);

			// Reset here because XlsGetData below appends cell records and counts them in
			// dataCount.
			vd.dataCount = 0;
                
			//ヘッダ・フッタ取得
			string headerString = "";
			string footerString = "";
			// Header and footer text without a leading &L, &C or &R section code is placed in the
			// centre section. Example: "Page &P" becomes "&CPage &P", and an empty string becomes
			// "&C".
			xlsCore.GetHeaderFooter(ref headerString,ref footerString);
			if(headerString.IndexOf("&L") != 0 
				&& headerString.IndexOf("&C") != 0 
				&& headerString.IndexOf("&R") != 0)
			{
				StringBuilder ss = new StringBuilder("&C");
				ss.Append(headerString);
				vd.headerString = ss.ToString();
			} else {
				vd.headerString = headerString;
			}
			if(footerString.IndexOf("&L") != 0 
				&& footerString.IndexOf("&C") != 0 
				&& footerString.IndexOf("&R") != 0)
			{
				StringBuilder ss = new StringBuilder("&C");
				ss.Append(footerString);
				vd.footerString = ss.ToString();
			} else {
				vd.footerString = footerString;
			}

			//cellAttrInfo構造体数、cellAttrInfo頭出しポインタ取得
			int cellAttrInfoIndex = 0;
			int formatCount = 0;
			// attrCount and fontCount are last indexes, not counts: the loops below run from 0
			// through them inclusive. Example: attrCount 20 yields 21 CellAttrInfo entries.
			xlsCore.GetAttrCount(ref vd.attrCount,ref cellAttrInfoIndex,ref vd.fontCount);

			//ポインタが最終データまで達するまで繰り返す
			for(i=0 ; i <= vd.attrCount ; i++){
				CellAttrInfo ci = new CellAttrInfo();
				xlsCore.GetAttr(i,ref ci);
				vd.attrInfo.Add(ci);
				if(ci.ifmt > formatCount){
					formatCount = ci.ifmt;
				}
			}
			
			// フォーマット文字列
			vd.formatArray = new string[formatCount+1];
			// The array gets the highest format index seen plus one, so every attribute's ifmt is
			// a valid index into it.
			for(i=0 ; i<=formatCount ; i++){
				vd.formatArray[i] = xlsCore.GetFormat(i);
			}

			// フォント構造体数
			double fontPoint = 0;
			int fontColor = 0;
			int fontStyle = 0;
			int fontULine = 0;
			string fontName = "";
			// Inclusive loop, so fontInfo ends with fontCount+1 entries and any attribute's ifnt
			// up to fontCount indexes it.
			for(i=0 ; i<=vd.fontCount ; i++){
				xlsCore.GetFont(i, ref fontName,ref fontPoint, 
							ref fontColor, ref fontStyle, ref fontULine);
				// A font colour of 0 is stored as palette index 64.
				if(fontColor == 0){
					fontColor = 64; // black
				}
					
				FontInfo fi = new FontInfo();
				fi.fontName = fontName;
				fi.fontPoint = fontPoint;
				fi.fontColor = fontColor;
				fi.fontStyle = fontStyle;
				fi.fontULine = fontULine;
				vd.fontInfo.Add(fi);
				// The out-values are cleared so a font that leaves them unset does not inherit the
				// previous font's colour, style or underline. Name and point size are not cleared.
				fontULine = fontStyle = fontColor = 0;
			}

			int shapeCount = 0;
			int shapeNo = 0;
			int shapeType = 0;
			JalvoRia.Xls.SHAPEDATA si = new JalvoRia.Xls.SHAPEDATA();
			JalvoRia.Xls.SHAPEPOSITION pos = new JalvoRia.Xls.SHAPEPOSITION();
			JalvoRia.Xls.TEXTBOXINFO ti = new JalvoRia.Xls.TEXTBOXINFO();
			// オートシェイプ数、オートシェイプ種類、オートシェイプ数、オートシェイプ データ構造体
			xlsCore.GetShapeCount(ref shapeCount,ref shapeNo);
			// Shape records are appended to vd.shapeInfo in enumeration order. Shapes filtered out
			// below leave no entry.
			for(i=0; i<shapeCount; i++){
				// Text-box data is reset per shape, so a shape without text does not keep the
				// previous shape's runs.
				ti.Init();
				// The last argument is true only for the first shape of the sheet.
				xlsCore.GetShapeInfo(ref shapeType, ref si, ref pos, ref ti, (i == 0 ? true : false));
				// グループ
				if(shapeType == 5){
					// Group shapes (type 5) widen the extents here, before any filtering, so even
					// a group skipped later still enlarges the sheet.
					if(maxX <= pos.sx){
						maxX = pos.sx + 1;
					}
					if(maxY <= pos.sy){
						maxY = pos.sy + 1;
					}
					if(maxX <= pos.ex){
						maxX = pos.ex + 1;
					}
					if(maxY <= pos.ey){
						maxY = pos.ey + 1;
					}
				}
				
				// Only types 0, 1, 2, 3, 5, 6, 8 and 30 continue. Every other type is marked -1
				// and produces no ShapeInfo.
				switch(shapeType){
					case 0:
					case 1:
					case 2:
					case 3:
					case 5:
					case 6:
					case 8:
					case 30:
						break;
					default:
						shapeType = -1;
						break;
				}
				if(shapeType != -1){
					// Shapes anchored at a negative cell are dropped.
					if(pos.sx < 0 || pos.sy < 0 || pos.ex < 0 || pos.ey < 0){
						continue;
					}
					// A shape whose start and end column are both 0, with zero offsets, has no
					// width and is dropped; the next test does the same for height.
					if(pos.sx == 0 && pos.ex == 0 && pos.sxh == 0 && pos.exh == 0){
						continue;
					}
					if(pos.sy == 0 && pos.ey == 0 && pos.syv == 0 && pos.eyv == 0){
						continue;
					}
					// Type 0 passes the switch but is dropped here, so it never gets a ShapeInfo.
					if(shapeType == 0 || shapeType == 25){
						continue;
					}
                	
					// The ShapeInfo is added and counted before the limit tests below. A shape
					// past limitCellPosition therefore stays in the list with only its geometry
					// and type fields set.
					ShapeInfo shapeInfo = new ShapeInfo();
					vd.shapeInfo.Add(shapeInfo);

					vd.shapeCount++;
					shapeInfo.shapeType = si.figureNo;
					shapeInfo.angle = si.angle;
					shapeInfo.yellowPoint1 = si.yellowPoint1;
					shapeInfo.yellowPoint2 = si.yellowPoint2;
					// Like merge rectangles, rect holds start column, start row, end column and
					// end row in X, Y, Width and Height. rectRelative holds the offsets inside
					// those cells.
					shapeInfo.rect = new Rectangle(pos.sx,pos.sy,pos.ex,pos.ey);
					shapeInfo.rectRelative = new Rectangle(pos.sxh,pos.syv,pos.exh,pos.eyv);

					// Groups keep only geometry and name, with drawType 5 and shapeType 0. Line,
					// fill, text and image handling is skipped for them.
					if(shapeType == 5){
						shapeInfo.drawType = 5;
						shapeInfo.shapeType = 0;
						shapeInfo.name = si.name;
						continue;
					}

					// Shapes ending past the column or row limit get no line, fill, text or image
					// and do not widen the extents.
					if(limitCellPosition.X >= 0 && pos.ex > limitCellPosition.X){
						continue;
					}
					if(limitCellPosition.Y >= 0 && pos.ey > limitCellPosition.Y){
						continue;
					}
					// Extents are one past the furthest start or end cell. Example: a shape from
					// column 2 to 7 gives maxX = 8 unless it is already larger.
					if(maxX <= pos.sx){
						maxX = pos.sx + 1;
					}
					if(maxY <= pos.sy){
						maxY = pos.sy + 1;
					}
					if(maxX <= pos.ex){
						maxX = pos.ex + 1;
					}
					if(maxY <= pos.ey){
						maxY = pos.ey + 1;
					}
					
					#region line
					// A line colour of all ones leaves shapeLine as created and builds no line
					// description.
					if(si.lineColor != 0xFFFFFFFF){
						shapeInfo.shapeLine = new ShapeLine();
						shapeInfo.shapeLine.width = si.lineWidth;
						// The low bits of style encode the dash kind. Dash codes not listed add
						// nothing.
						switch(si.lineDash){
							case 0:
								shapeInfo.shapeLine.style |= 1u;
								break;
							case 1:
								shapeInfo.shapeLine.style |= 14u;
								break;
							case 2:
								shapeInfo.shapeLine.style |= 3u;
								break;
							case 3:
								shapeInfo.shapeLine.style |= 2u;
								break;
							case 6:
								shapeInfo.shapeLine.style |= 4u;
								break;
							case 7:
								shapeInfo.shapeLine.style |= 6u;
								break;
							case 8:
								shapeInfo.shapeLine.style |= 5u;
								break;
							case 9:
								shapeInfo.shapeLine.style |= 7u;
								break;
							case 10:
								shapeInfo.shapeLine.style |= 8u;
								break;
						}
						// Line style adds a value in bits 4 to 6. Example: dash code 2 with style
						// code 1 gives 3 | 32 = 35.
						switch(si.lineStyle){
							case 0:
								shapeInfo.shapeLine.style |= 16u;
								break;
							case 1:
								shapeInfo.shapeLine.style |= 32u;
								break;
							case 2:
								shapeInfo.shapeLine.style |= 48u;
								break;
							case 3:
								shapeInfo.shapeLine.style |= 64u;
								break;
							case 4:
								shapeInfo.shapeLine.style |= 80u;
								break;
						}
						// A non-zero pattern number is stored from bit 8 up as its distance from
						// 195. Example: pattern 197 adds 2 << 8 = 512.
						if(si.linePattern != 0){
							shapeInfo.shapeLine.style |= (uint)((si.linePattern - 195) << 8);
						}
						// Bit 0x1000000 marks a palette reference whose index is in the low 16
						// bits. Otherwise the value is RGB with red in the low byte.
						if((si.lineForeColor & 0x1000000) != 0){
							shapeInfo.shapeLine.foreColor = GetPalette((short)(si.lineForeColor & 0xFFFF));
						} else {
							// Colour 0 becomes black. Otherwise the bytes are split as red, green,
							// blue; for example 0x0000FF gives pure red.
							shapeInfo.shapeLine.foreColor = (si.lineForeColor == 0x00000000 ? Color.Black 
								: Color.FromArgb((int)si.lineForeColor & 0xFF ,
								((int)si.lineForeColor & 0xFF00) >> 8,
								((int)si.lineForeColor & 0xFF0000) >> 16));
						}
						if((si.lineBackColor & 0x1000000) != 0){
							shapeInfo.shapeLine.backColor = GetPalette((short)(si.lineBackColor & 0xFFFF));
						} else {
							shapeInfo.shapeLine.backColor = (si.lineBackColor == 0x00000000 ? Color.Black 
								: Color.FromArgb((int)si.lineBackColor & 0xFF ,
								((int)si.lineBackColor & 0xFF00) >> 8,
								((int)si.lineBackColor & 0xFF0000) >> 16));
						}
						shapeInfo.shapeLine.arrowStyleS = (byte)si.arrowStyleS;
						shapeInfo.shapeLine.arrowStyleE = (byte)si.arrowStyleE;
						// The size code n maps to 64*(n mod 3) + 16*(n div 3). For example, 4
						// gives 80 and 8 gives 160. Codes above 8 leave the field as created.
						switch(si.arrowSizeS){
							case 0:
								shapeInfo.shapeLine.arrowSizeS = 0;
								break;
							case 1:
								shapeInfo.shapeLine.arrowSizeS = 64;
								break;
							case 2:
								shapeInfo.shapeLine.arrowSizeS = 128;
								break;
							case 3:
								shapeInfo.shapeLine.arrowSizeS = 16;
								break;
							case 4:
								shapeInfo.shapeLine.arrowSizeS = 80;
								break;
							case 5:
								shapeInfo.shapeLine.arrowSizeS = 144;
								break;
							case 6:
								shapeInfo.shapeLine.arrowSizeS = 32;
								break;
							case 7:
								shapeInfo.shapeLine.arrowSizeS = 96;
								break;
							case 8:
								shapeInfo.shapeLine.arrowSizeS = 160;
								break;
						}
						switch(si.arrowSizeE){
							case 0:
								shapeInfo.shapeLine.arrowSizeE = 0;
								break;
							case 1:
								shapeInfo.shapeLine.arrowSizeE = 64;
								break;
							case 2:
								shapeInfo.shapeLine.arrowSizeE = 128;
								break;
							case 3:
								shapeInfo.shapeLine.arrowSizeE = 16;
								break;
							case 4:
								shapeInfo.shapeLine.arrowSizeE = 80;
								break;
							case 5:
								shapeInfo.shapeLine.arrowSizeE = 144;
								break;
							case 6:
								shapeInfo.shapeLine.arrowSizeE = 32;
								break;
							case 7:
								shapeInfo.shapeLine.arrowSizeE = 96;
								break;
							case 8:
								shapeInfo.shapeLine.arrowSizeE = 160;
								break;
						}
					}
					#endregion
					#region fill
					// Shapes flagged as having no fill keep shapeFill as created.
					if(!si.isNoFill){
						// The isHalfCls flag forces the None fill type but still takes the colour
						// branch below.
						if(si.isHalfCls){
							shapeInfo.shapeFill.style = (uint)FillType.None;
						} else {
							shapeInfo.shapeFill.style = (uint)si.fillEffect;
						}

						switch((FillType)shapeInfo.shapeFill.style){
							case FillType.None:
							case FillType.Solid:
								// For None and Solid only the fill colour is decoded, with the
								// same palette-or-RGB rule as the line colours.
								if((si.fillColor & 0x1000000) != 0){
									shapeInfo.shapeFill.foreColor = GetPalette((short)(si.fillColor & 0xFFFF));
								} else {
									shapeInfo.shapeFill.foreColor = (si.fillColor == 0x00000000 ? Color.Black 
										: Color.FromArgb((int)si.fillColor & 0xFF ,
										((int)si.fillColor & 0xFF00) >> 8,
										((int)si.fillColor & 0xFF0000) >> 16));
								}
								break;
							case FillType.Pattern:
								// Pattern number minus 195 goes into bits 8 and up, next to the
								// fill type in the low bits.
								shapeInfo.shapeFill.style |= (uint)((si.patternNo - 195) << 8);
								if((si.foreColor & 0x1000000) != 0){
									shapeInfo.shapeFill.foreColor = GetPalette((short)(si.foreColor & 0xFFFF));
								} else {
									shapeInfo.shapeFill.foreColor = (si.foreColor == 0x00000000 
										? Color.Black 
										: Color.FromArgb((int)si.foreColor & 0xFF ,
										((int)si.foreColor & 0xFF00) >> 8,
										((int)si.foreColor & 0xFF0000) >> 16));
								}
								if((si.backColor & 0x1000000) != 0){
									shapeInfo.shapeFill.backColor = GetPalette((short)(si.backColor & 0xFFFF));
								} else {
									shapeInfo.shapeFill.backColor = (si.backColor == 0x00000000 
										? Color.Black 
										: Color.FromArgb((int)si.backColor & 0xFF ,
										((int)si.backColor & 0xFF00) >> 8,
										((int)si.backColor & 0xFF0000) >> 16));
								}
								break;
							case FillType.Texture:
								// The texture number plus one is stored from bit 14, so texture 0
								// is still non-zero in the style.
								shapeInfo.shapeFill.style |= (uint)(si.textureNo + 1) << 14;
								break;
							case FillType.Gradation:
								if((si.gradForeColor & 0x1000000) != 0){
									shapeInfo.shapeFill.foreColor = GetPalette((short)(si.gradForeColor & 0xFFFF));
								} else {
									shapeInfo.shapeFill.foreColor = (si.gradForeColor == 0x00000000 
										? Color.Black 
										: Color.FromArgb((int)si.gradForeColor));
								}
								if((si.gradBackColor & 0x1000000) != 0){
									shapeInfo.shapeFill.backColor = GetPalette((short)(si.gradBackColor & 0xFFFF));
								} else {
									shapeInfo.shapeFill.backColor = (si.gradBackColor == 0x00000000 
										? Color.Black 
										: Color.FromArgb((int)si.gradBackColor));
								}
								// Colour type goes into bits 3 and 4 and gradation into bit 5 and
								// up, both next to the fill type.
								shapeInfo.shapeFill.style |= (uint)si.colorType << 3;
								shapeInfo.shapeFill.style |= (uint)si.gradation << 5;
								// For colour type 3 the back colour only carries an alpha value of
								// fixedType minus 135 in its top byte.
								if(si.colorType == 3){
									// 単色
									shapeInfo.shapeFill.backColor = Color.FromArgb((si.fixedType - 135) << 24);
								}
								// The variation value selects the 2-bit field at bit 20: 100 gives
								// 0, 50 gives 3, and 4294967246 (which is -50 read as unsigned)
								// gives 2. Any other value gives 1.
								switch((uint)si.variation){
									case 100:
										shapeInfo.shapeFill.style |= 0x00000000;
										break;
									case 50:
										shapeInfo.shapeFill.style |= 0x03 << 20;
										break;
									case 4294967246:
										shapeInfo.shapeFill.style |= 0x02 << 20;
										break;
									default:
										shapeInfo.shapeFill.style |= 0x01 << 20;
										break;
								}
								break;
						}

					}
					#endregion
					#region text
					// Text is taken only when the box has runs and a positive character count.
					if(ti.textBox.cbRuns != 0 && ti.textBox.cch > 0){
						shapeInfo.shapeText.margin = si.textMargin;
						// Horizontal codes 1 to 3 and 7 pass through, and 4 becomes 5. Other codes
						// leave alcH unchanged.
						switch(ti.textBox.alcH){
							case 1:
								shapeInfo.shapeText.alcH = 1;
								break;
							case 2:
								shapeInfo.shapeText.alcH = 2;
								break;
							case 3:
								shapeInfo.shapeText.alcH = 3;
								break;
							case 4:
								shapeInfo.shapeText.alcH = 5;
								break;
							case 7:
								shapeInfo.shapeText.alcH = 7;
								break;
						}
						// Vertical codes 1 to 4 move down by one, and 7 becomes 4.
						switch(ti.textBox.alcV){
							case 1:
								shapeInfo.shapeText.alcV = 0;
								break;
							case 2:
								shapeInfo.shapeText.alcV = 1;
								break;
							case 3:
								shapeInfo.shapeText.alcV = 2;
								break;
							case 4:
								shapeInfo.shapeText.alcV = 3;
								break;
							case 7:
								shapeInfo.shapeText.alcV = 4;
								break;
						}
						// Rotation codes become angles of 0, 90 and 180, with 0xFF for code 1.
						switch(ti.textBox.rot){
							case 0:
								shapeInfo.shapeText.alcO97 = 0;
								break;
							case 1:
								shapeInfo.shapeText.alcO97 = 0xFF;
								break;
							case 2:
								shapeInfo.shapeText.alcO97 = 90;
								break;
							case 3:
								shapeInfo.shapeText.alcO97 = 180;
								break;
						}
						shapeInfo.shapeText.space = (byte)(ti.textBox.isSpace ? 1 : 0);
						
						// text
						int oldfirst = 0;
						string textString = ti.textData.s;
						// Keyword text is stored only when the core's VarInsertMode is PrintOnly.
						// Otherwise only plain text is stored here.
						if(!xlsCore.IsKeyword(textString) || xlsCore.VarInsertMode == VarInsertMode.PrintOnly){
							List<TextInfo> textInfoList = new List<TextInfo>();
							// cbRuns counts run starts including a terminating one, so cbRuns-1
							// runs are built. Run j covers first[j] up to first[j+1]. Example:
							// text "AB CD" with first {0, 2, 5} and cbRuns 3 gives "AB" and " CD".
							for(j=0;j<ti.textBox.cbRuns-1;j++){
								TextInfo textinfo = new TextInfo();
								textinfo.type = (int)TextType.String;
								// fntNo indexes vd.fontInfo, which was filled above, so each run
								// gets the font of its own range.
								FontInfo fontinfo = vd.fontInfo[ti.textData.fntNo[j]];
								textinfo.fontName = fontinfo.fontName;
								textinfo.fontPoint = fontinfo.fontPoint;
								textinfo.fontColor = fontinfo.fontColor;
								textinfo.fontStyle = fontinfo.fontStyle;
								textinfo.fontULine = fontinfo.fontULine;
								textinfo.isEmpty = true;
								// A run whose next start is 0 produces no TextInfo and does not
								// advance the text cursor.
								if(ti.textData.first[j + 1] > 0){
									int len = ti.textData.first[j + 1] - ti.textData.first[j];
									textinfo.text = textString.Substring(oldfirst, len);
									oldfirst += len;
									textInfoList.Add(textinfo);
								}
							}
							// The runs are appended at the end of the work stream, and this offset
							// is what WriteXmlShepeTextInfoList later seeks to.
							shapeInfo.shapeText.pos = Seek(0, SeekOrigin.End);
							TextInfo[] textInfoArr = new TextInfo[textInfoList.Count];
							textInfoArr = textInfoList.ToArray();
							WriteTextInfo(textInfoArr);
						}
						// text
					}
					#endregion

					// Images are fetched only for picture shapes (type 8) that are not OLE
					// objects.
					if(shapeType == 8 && !si.isOle){
						shapeInfo.image = xlsCore.GetImageData(si.blipNo);
					}
				}
			}

			// ページ情報取得
			short headerMargin = 0;
			short footerMargin = 0;
			// Page setup values are read straight into the ViewData fields by reference.
			xlsCore.GetPageMode2(ref vd.paperKind, ref vd.scale, ref vd.orientation, ref vd.resolution);
			xlsCore.GetPaperSize(ref vd.paperHeightOrg, ref vd.paperWidthOrg, ref vd.paperName);
			// Paper kinds above Tools.MaxPaper are treated as user-defined sizes in
			// SetPaperSizeCommon.
			if(vd.paperKind > Tools.MaxPaper){
				vd.userPaper = true;
			}
			SetPaperSizeCommon(vd);
			xlsCore.GetMargin(ref vd.marginOrg, ref headerMargin, ref footerMargin);
			// Header and footer margins are stored at ten times the core's value; for example, 5
			// becomes 50.
			vd.headerOrg = (headerMargin * 10);
			vd.footerOrg = (footerMargin * 10);
			// Passing the shape extents with mode true lets XlsGetData also read validations,
			// conditional formats and hyperlinks, and allocate widthOrg and heightOrg for the
			// returned area.
			Point cellArea = XlsGetData(xlsCore, vd, maxX, maxY, true);

			xlsCore.GetColWidth(-1);
			for(i=0 ; i<cellArea.X ; i++){
				vd.widthOrg[i] = xlsCore.GetColWidth(i);
			}
			xlsCore.GetRowHeight(-1);
			for(i=0 ; i<cellArea.Y ; i++){
				// Row heights are kept as hundredths, truncated. For example, 13.5 becomes 1350.
				// This overwrites the row markers XlsGetData left in heightOrg.
				vd.heightOrg[i] = (int)(xlsCore.GetRowHeight(i) * 100);
			}

			int countV = 0;
			int countH = 0;
			// When there are breaks, countV+1 and countH+1 values are read and all of them are
			// kept.
			xlsCore.GetBreakCount(ref countV, ref countH);
			if(countV != 0){
				int[] vbreak = new int[countV+1];
				xlsCore.GetVBreak(vbreak,countV+1);
				for(i=0 ; i<countV+1 ; i++){
					vd.breakV.Add(vbreak[i]);
				}
			}
			if(countH != 0){
				int[] hbreak = new int[countH+1];
				xlsCore.GetHBreak(hbreak,countH+1);
				for(i=0 ; i<countH+1 ; i++){
					vd.breakH.Add(hbreak[i]);
				}
			}
			// Page order and centring flags are read into vd.order and vd.center by reference.
			xlsCore.GetSheetMode(ref vd.order, ref vd.center);

			vd.printAreas = xlsCore.GetPrintArea();
		}

		/// <summary>
		/// The xlsx counterpart of XlsReadItem, with some differences. Shapes are walked with
		/// GetShapeType, and their data and text-box contents are read by shape number. Group
		/// shapes (type 5) are not accepted. Shapes not printed with the sheet are skipped. Text
		/// boxes are read row by row and column by column instead of as runs.
		/// </summary>
		public void XlsxReadItem(JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore, ViewData vd){
			int maxX = 0;
			int maxY = 0;
			int i;
			if(vd.sheetNo != -1){
				xlsxCore.SheetNo = vd.sheetNo;
			} else {
				xlsxCore.SheetNo = vd.sheetNo = xlsxCore.SheetNo2(vd.sheetName);
			}
			
			vd.isVisible = xlsxCore.IsVisibleSheet;
			vd.isDspZeros = xlsxCore.IsDspZeros;

			// The palette is fetched only if no sheet has supplied one yet.
			if(colorPalettes == null){
				colorPalettes = xlsxCore.GetColorPalette();
			}
			xlsxCore.GetFont(0 /*ifnt:既定のカテゴリ名*/, 
				ref vd.defFontName, ref vd.defFontPoint, ref vd.defFontColor, 
				ref vd.defFontStyle, ref vd.defFontULine);

			vd.dataCount = 0;
            
			//ヘッダ・フッタ取得
			string s1;
			string s2;
			s1 = "";
			s2 = "";
			// Same rule as the xls path: text without a leading section code is put in the centre
			// section.
			xlsxCore.GetHeaderFooter2(ref s1,ref s2);
			if(s1.IndexOf("&L") != 0 
				&& s1.IndexOf("&C") != 0 
				&& s1.IndexOf("&R") != 0)
			{
				vd.headerString = "&C";
				vd.headerString = vd.headerString + s1;
			} else {
				vd.headerString = s1;
			}
			if(s2.IndexOf("&L") != 0 
				&& s2.IndexOf("&C") != 0 
				&& s2.IndexOf("&R") != 0)
			{
				vd.footerString = "&C";
				vd.footerString = vd.footerString + s2;
			} else {
				vd.footerString = s2;
			}

			//cellAttrInfo構造体数、cellAttrInfo頭出しポインタ取得
			int formatCount = 0;
			int cellAttrInfoIndex = 0;
			// As in the xls path, the counts are last indexes and the loops below include them.
			xlsxCore.GetAttrCount(ref vd.attrCount,ref cellAttrInfoIndex,ref vd.fontCount);

			//ポインタが最終データまで達するまで繰り返す
			for(i=0 ; i <= vd.attrCount ; i++){
				CellAttrInfo ci = new CellAttrInfo();
				xlsxCore.GetAttr(i,ref ci);
				vd.attrInfo.Add(ci);
				if(ci.ifmt > formatCount){
					formatCount = ci.ifmt;
				}
			}
			
			// フォーマット文字列
			vd.formatArray = new string[formatCount+1];
			for(i=0 ; i<=formatCount ; i++){
				vd.formatArray[i] = xlsxCore.GetFormat(i);
			}

			// フォント構造体数
			double fontPoint = 0;
			int fontColor = 0;
			int fontStyle = 0;
			int fontULine = 0;
			string fontName = "";
			// Unlike the xls path, a font colour of 0 is kept as 0.
			for(i=0 ; i<=vd.fontCount ; i++){
				xlsxCore.GetFont(i, ref fontName, ref fontPoint, 
					ref fontColor, ref fontStyle, ref fontULine);
					
				FontInfo fi = new FontInfo();
				fi.fontName = fontName;
				fi.fontPoint = fontPoint;
				fi.fontColor = fontColor;
				fi.fontStyle = fontStyle;
				fi.fontULine = fontULine;
				vd.fontInfo.Add(fi);
				fontULine = fontStyle = fontColor = 0;
			}

			int shapeCount = 0;
			int shapeNo = 0;
			int shapeType = 0;
			int number = 0;
			JalvoRia.Xlsx.SHAPEDATA si = new JalvoRia.Xlsx.SHAPEDATA();
			JalvoRia.Xlsx.SHAPEPOSITION pos = new JalvoRia.Xlsx.SHAPEPOSITION();
			JalvoRia.Xlsx.TEXTBOXINFO ti = new JalvoRia.Xlsx.TEXTBOXINFO();
			JalvoRia.Xlsx.TEXTBOXDATA td = new JalvoRia.Xlsx.TEXTBOXDATA();
			
			// オートシェイプ数、オートシェイプ
			xlsxCore.GetShapeCount(ref shapeCount, ref shapeNo);
			// shapeNo acts as a cursor: GetShapeType advances it, so number keeps the id of the
			// shape being examined.
			for(i=0; i<shapeCount; i++){
				number = shapeNo;
				xlsxCore.GetShapeType(ref shapeType, ref shapeNo);
				// Type 5 is not in this list, so xlsx groups never become ShapeInfo entries.
				switch(shapeType){
					case 0:
					case 1:
					case 2:
					case 3:
					case 6:
					case 8:
					case 30:
						break;
					default:
						shapeType = -1;
						break;
				}
				if(shapeType != -1){
					xlsxCore.GetShapeData(number, ref si, ref pos);
					if(pos.sx < 0 || pos.sy < 0 || pos.ex < 0 || pos.ey < 0){
						continue;
					}
					if(pos.sx == 0 && pos.ex == 0 && pos.sxh == 0 && pos.exh == 0){
						continue;
					}
					if(pos.sy == 0 && pos.ey == 0 && pos.syv == 0 && pos.eyv == 0){
						continue;
					}
					//各シートのオートシェイプ情報格納
					if(shapeType == 25 || !si.fPrintsWithSheet){
						// Shapes of type 25, and shapes not printed with the sheet, produce no
						// entry.
						continue;
					}

					// As in the xls path, the entry is added before the limit tests, so shapes
					// past the limit remain with geometry only.
					ShapeInfo shapeInfo = new ShapeInfo();
					vd.shapeInfo.Add(shapeInfo);
					vd.shapeCount++;

					shapeInfo.shapeType = si.shapeType;
					shapeInfo.angle = si.angle;
					shapeInfo.yellowPoint1 = si.yellowPoint1;
					shapeInfo.yellowPoint2 = si.yellowPoint2;
					shapeInfo.flipH = si.flipH;
					shapeInfo.flipV = si.flipV;
					shapeInfo.drawType = si.drawType;
					shapeInfo.rect = new Rectangle(pos.sx,pos.sy,pos.ex,pos.ey);
					shapeInfo.rectRelative = new Rectangle(pos.sxh,pos.syv,pos.exh,pos.eyv);
					shapeInfo.name = si.name;
					
					if(limitCellPosition.X >= 0 && pos.ex > limitCellPosition.X){
						continue;
					}
					if(limitCellPosition.Y >= 0 && pos.ey > limitCellPosition.Y){
						continue;
					}
					if(maxX <= pos.sx){
						maxX = pos.sx + 1;
					}
					if(maxY <= pos.sy){
						maxY = pos.sy + 1;
					}
					if(maxX <= pos.ex){
						maxX = pos.ex + 1;
					}
					if(maxY <= pos.ey){
						maxY = pos.ey + 1;
					}
					//ライン色
					if(si.lineColor != -1){
						// Here a line colour of -1 means no line description is built.
						shapeInfo.shapeLine = new ShapeLine();
						shapeInfo.shapeLine.width = si.lineWidth;
						// The xlsx dash codes use their own table. Code 1 also looks at the line
						// cap, where cap 2 picks 10 and every other cap picks 3.
						switch(si.lineDash){
							case 0:
								shapeInfo.shapeLine.style |= 1u;
								break;
							case 1:
								switch(si.lineCap){
									case 0:
									case 1:
										shapeInfo.shapeLine.style |= 3u;
										break;
									case 2:
										shapeInfo.shapeLine.style |= 10u;
										break;
									case 3:
										shapeInfo.shapeLine.style |= 3u;
										break;
								}
								break;
							case 2:
								shapeInfo.shapeLine.style |= 14u;
								break;
							case 3:
								shapeInfo.shapeLine.style |= 4u;
								break;
							case 4:
								shapeInfo.shapeLine.style |= 5u;
								break;
							case 5:
								shapeInfo.shapeLine.style |= 6u;
								break;
							case 6:
								shapeInfo.shapeLine.style |= 7u;
								break;
							case 7:
								shapeInfo.shapeLine.style |= 8u;
								break;
						}
						switch(si.lineStyle){
							case 0:
								shapeInfo.shapeLine.style |= 16u;
								break;
							case 1:
								shapeInfo.shapeLine.style |= 32u;
								break;
							case 2:
								shapeInfo.shapeLine.style |= 48u;
								break;
							case 3:
								shapeInfo.shapeLine.style |= 64u;
								break;
							case 4:
								shapeInfo.shapeLine.style |= 80u;
								break;
						}
						// The line colour is decoded as RGB with red in the low byte, and 0 means
						// black. There is no palette lookup on this side.
						shapeInfo.shapeLine.foreColor = (si.lineColor == 0 ? Color.Black 
							: Color.FromArgb(si.lineColor & 0xFF , (si.lineColor & 0xFF00) >> 8 , (si.lineColor & 0xFF0000) >> 16));
						shapeInfo.shapeLine.arrowStyleS = (byte)si.arrowStyleS;
						shapeInfo.shapeLine.arrowStyleE = (byte)si.arrowStyleE;
						switch(si.arrowSizeS){
							case 0:
								shapeInfo.shapeLine.arrowSizeS = 0;
								break;
							case 1:
								shapeInfo.shapeLine.arrowSizeS = 64;
								break;
							case 2:
								shapeInfo.shapeLine.arrowSizeS = 128;
								break;
							case 3:
								shapeInfo.shapeLine.arrowSizeS = 16;
								break;
							case 4:
								shapeInfo.shapeLine.arrowSizeS = 80;
								break;
							case 5:
								shapeInfo.shapeLine.arrowSizeS = 144;
								break;
							case 6:
								shapeInfo.shapeLine.arrowSizeS = 32;
								break;
							case 7:
								shapeInfo.shapeLine.arrowSizeS = 96;
								break;
							case 8:
								shapeInfo.shapeLine.arrowSizeS = 160;
								break;
						}
						switch(si.arrowSizeE){
							case 0:
								shapeInfo.shapeLine.arrowSizeE = 0;
								break;
							case 1:
								shapeInfo.shapeLine.arrowSizeE = 64;
								break;
							case 2:
								shapeInfo.shapeLine.arrowSizeE = 128;
								break;
							case 3:
								shapeInfo.shapeLine.arrowSizeE = 16;
								break;
							case 4:
								shapeInfo.shapeLine.arrowSizeE = 80;
								break;
							case 5:
								shapeInfo.shapeLine.arrowSizeE = 144;
								break;
							case 6:
								shapeInfo.shapeLine.arrowSizeE = 32;
								break;
							case 7:
								shapeInfo.shapeLine.arrowSizeE = 96;
								break;
							case 8:
								shapeInfo.shapeLine.arrowSizeE = 160;
								break;
						}
					}
					
					// Only None and Solid fills get a colour on the xlsx side; other fill types
					// keep only their style value.
					if(!si.isNoFill){
						if(si.isHalfCls){
							shapeInfo.shapeFill.style = (uint)FillType.None;
						} else {
							shapeInfo.shapeFill.style = (uint)si.fillEffect;
						}
						FillType ft = ((FillType)shapeInfo.shapeFill.style);
						if(ft == FillType.None || ft == FillType.Solid){
							shapeInfo.shapeFill.foreColor = (si.fillColor == 0 ? Color.Black 
								: Color.FromArgb(si.fillColor & 0xFF , (si.fillColor & 0xFF00) >> 8 , (si.fillColor & 0xFF0000) >> 16));
							}
					}
					#region text
					// Cleared before the call so a shape without alignment does not inherit the
					// previous shape's values.
					ti.alcH = ti.alcV = 0;
					// GetTextBoxInfo returning false means the shape has no text box, and
					// shapeText stays as created.
					if(xlsxCore.GetTextBoxInfo(number, ref ti))
					{
						shapeInfo.shapeText.margin = si.textMargin;
						// xlsx horizontal codes 1, 5 and 6 become 2, 1 and 3. Any other code
						// leaves alcH unchanged.
						switch(ti.alcH){
							case 1:
								shapeInfo.shapeText.alcH = 2;
								break;
							case 5:
								shapeInfo.shapeText.alcH = 1;
								break;
							case 6:
								shapeInfo.shapeText.alcH = 3;
								break;
						}
						switch(ti.alcV){
							case 1:
								shapeInfo.shapeText.alcV = 0;
								break;
							case 2:
								shapeInfo.shapeText.alcV = 1;
								break;
							case 3:
								shapeInfo.shapeText.alcV = 2;
								break;
						}
						// Rotation codes 1 and 7 map to 255, and 2, 4 and 5 map to 0, 180 and 90.
						switch(ti.rot){
							case 1:
								shapeInfo.shapeText.alcO97 = 255;
								break;
							case 2:
								shapeInfo.shapeText.alcO97 = 0;
								break;
							case 4:
								shapeInfo.shapeText.alcO97 = 180;
								break;
							case 5:
								shapeInfo.shapeText.alcO97 = 90;
								break;
							case 7:
								shapeInfo.shapeText.alcO97 = 255;
								break;
						}
						shapeInfo.shapeText.space = 0;
						
						// text
						int count = 0;
						List<TextInfo> textInfoList = new List<TextInfo>();
						// ti.row is the number of paragraphs and ti.col[row] the number of runs in
						// each.
						for(int row = 0; row < ti.row; row++){
							// An empty paragraph becomes a single newline run.
							if(ti.col[row] == 0){
								TextInfo textinfo = new TextInfo();
								textinfo.type = (int)TextType.String;
								// td is shared across rows and shapes, so an empty paragraph takes
								// the font of the last run read. A fixed font name and 11 points
								// are used when none has been read.
								textinfo.fontName = (td.fontName != null ? td.fontName : "ＭＳ Ｐゴシック");
								textinfo.fontPoint = ((td.fontPoint != 0) ? td.fontPoint : 11.0);
								textinfo.fontColor = td.fontColor;
								textinfo.textColor = System.Drawing.Color.FromArgb(
														textinfo.fontColor & 0xFF,					// red
														(textinfo.fontColor & 0xFF00) >> 8,			// green 
														(textinfo.fontColor & 0xFF0000) >> 16);		// blue
								textinfo.fontStyle = td.fontStyle;
								textinfo.fontULine = td.fontULine;
								textinfo.text = "\n";
								count += textinfo.text.Length;
								textInfoList.Add(textinfo);
							} else {
								for(int column=0; column<ti.col[row]; column++){
									// Style, underline and text are cleared before each read, so a
									// run that does not set them does not inherit the previous
									// run's values.
									td.fontULine = td.fontStyle = 0;
									td.text = "";
									xlsxCore.GetTextBoxData(number, row, column, ref td);
									TextInfo textinfo = new TextInfo();
									textinfo.type = (int)TextType.String;
									textinfo.fontName = td.fontName;
									textinfo.fontPoint = td.fontPoint;
									textinfo.fontColor = td.fontColor;
									textinfo.textColor = System.Drawing.Color.FromArgb(
															textinfo.fontColor & 0xFF,					// red
															(textinfo.fontColor & 0xFF00) >> 8,			// green 
															(textinfo.fontColor & 0xFF0000) >> 16);		// blue
									textinfo.fontStyle = td.fontStyle;
									textinfo.fontULine = td.fontULine;
									textinfo.text = td.text;
									// The last run of every paragraph except the final one gets a
									// newline, so paragraphs stay separated when the runs are
									// joined.
									if(row < ti.row - 1 && column == (ti.col[row] - 1)){
										textinfo.text += "\n";
										count++;
									}
									count += td.text.Length;
									textInfoList.Add(textinfo);
								}
							}
						}
						// Nothing is written for a text box with no runs, so shapeText.pos keeps
						// its initial value.
						if(textInfoList.Count != 0){
							shapeInfo.shapeText.pos = Seek(0,SeekOrigin.End);
							TextInfo[] textInfoArr = new TextInfo[textInfoList.Count];
							textInfoArr = textInfoList.ToArray();
							WriteTextInfo(textInfoArr);
						}
						// text
					}
					#endregion
					
					// Image bytes come with the shape data. The Metafile or Bitmap type is
					// recorded so WriteXmlImage can decode them.
					if(si.isImage){
						shapeInfo.image = si.image;
						if(si.bMetafile){
							shapeInfo.imageType = typeof(Metafile);
						} else {
							shapeInfo.imageType = typeof(System.Drawing.Bitmap);
						}
					}
				}
			}

			// ページ情報取得
			short headerMargin = 0;
			short footerMargin = 0;
			// Page setup, paper size and margins are handled exactly as in XlsReadItem.
			xlsxCore.GetPageMode2(ref vd.paperKind, ref vd.scale, ref vd.orientation, ref vd.resolution);
			xlsxCore.GetPaperSize(ref vd.paperHeightOrg, ref vd.paperWidthOrg, ref vd.paperName);
			if(vd.paperKind > Tools.MaxPaper){
				vd.userPaper = true;
			}
			SetPaperSizeCommon(vd);
			xlsxCore.GetMargin(ref vd.marginOrg, ref headerMargin, ref footerMargin);
			vd.headerOrg = headerMargin * 10;
			vd.footerOrg = footerMargin * 10;
			// XlsxGetData has no mode argument. Passing the shape extents still makes it return
			// the sheet area and read validations, conditional formats and hyperlinks.
			Point cellArea = XlsxGetData(xlsxCore, vd, maxX, maxY);

			// Column widths and row heights are filled in bulk for the area XlsxGetData returned.
			xlsxCore.GetColWidthEx(ref vd.widthOrg, cellArea.X);
			xlsxCore.GetRowHeightEx(vd.heightOrg, cellArea.Y);
			int countV = 0;
			int countH = 0;
			xlsxCore.GetBreakCount(ref countV, ref countH);
			if(countV != 0){
				int[] vbreak = new int[countV+1];
				xlsxCore.GetVBreak(vbreak,countV+1);
				for(i=0 ; i<countV+1 ; i++){
					vd.breakV.Add(vbreak[i]);
				}
			}
			if(countH != 0){
				int[] hbreak = new int[countH+1];
				xlsxCore.GetHBreak(hbreak,countH+1);
				for(i=0 ; i<countH+1 ; i++){
					vd.breakH.Add(hbreak[i]);
				}
			}
			xlsxCore.GetSheetMode(ref vd.order, ref vd.center);

			vd.printAreas = xlsxCore.GetPrintArea();
		}

		/// <summary>
		/// Reloads the cell records of one report entry from its file. The xls or xlsx reader is
		/// chosen by ExcelFileType.
		/// </summary>
		public void ReadData(int index){
			if(ExcelFileType == ExcelFileType.Xls){
				XlsReadData(index);
			} else {
				XlsxReadData(index);
			}
		}

		[EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
		public string GetRandomExcelName(){
			string s = "";
			int retryCount = 0;
			try{
				while(true){
					s = "";
					// The counter is checked before each attempt, so an 11th pass clears s and
					// ends the loop with an empty result.
					if((++retryCount) > 10){
						break;
					}
					// A separator is added only when the folder does not already end with a
					// backslash.
					s = TemporaryPath;
					if(!s.EndsWith("\\")){
						s += "\\";
					} 
					s += Path.GetRandomFileName() + ".tmp";
					if(s != "" && !File.Exists(s)){
						break;
					}
				}
			} catch {
				s = "";
			}
			return s;
		}

		/// <summary>
		/// Resolves a palette index. Without a cached palette every index goes to the default
		/// table. With one, 65 is white, anything outside 0 to 63 is black, and the rest index the
		/// cached palette. Example: the xls decoders pass the low 16 bits as a short, so 0xFFFF
		/// arrives as -1 and gives black.
		/// </summary>
		public Color GetPalette(int index){
			if(colorPalettes == null){
				return Tools.GetDefaultPalette(index);
			}
			if(index == 65){
                return Color.White;
            }
			if(index < 0 || index >= 64){
				return Color.Black;
			}
		    return colorPalettes[index];
		}

		/// <summary>
		/// Fills vd.paperInfo from the raw kind, name and size. When the stored size is missing, or
		/// the kind has its own table size, the table size for the kind replaces it.
		/// </summary>
		private void SetPaperSizeCommon(ViewData vd){
			if(vd.paperInfo == null){
				vd.paperInfo = new PaperInfo();
			}

			vd.paperInfo.Kind = vd.paperKind;
			vd.paperInfo.PaperName = vd.paperName;
			vd.paperInfo.Width = vd.paperWidthOrg;
			vd.paperInfo.Height = vd.paperHeightOrg;

			// A zero width or height means the sheet gave no size, so the kind's table size is
			// used.
			if((vd.paperWidthOrg == 0) || (vd.paperHeightOrg == 0)){
				Size size = ExTools.GetPaperSize(vd.paperKind);
				vd.paperInfo.Width = size.Width;
				vd.paperInfo.Height = size.Height;
				return;
			}

			// For non-user kinds other than 9, the table size wins, unless the table gives exactly
			// 2100 by 2970. In that case the stored size is kept.
			if((!vd.userPaper && (vd.paperKind != 9))){
				Size size = ExTools.GetPaperSize(vd.paperKind);
				if(size.Height != 2970 || size.Width != 2100){
					vd.paperInfo.Width = size.Width;
					vd.paperInfo.Height = size.Height;
					return;
				}
			} else if(!vd.userPaper && vd.orientation == 0){
				// Reached for kind 9 or user paper. Only kind 9 in orientation 0 gets the swap
				// check.
				Size size = ExTools.GetPaperSize(vd.paperKind);
				// When the stored size is the table size turned sideways, within 10 units, it is
				// swapped back. Example: table 2100 x 2970 with stored width 2970 and height 2100
				// gives width 2100 and height 2970.
				if(Math.Abs(size.Width - vd.paperHeightOrg) <= 10 
					&& Math.Abs(size.Height - vd.paperWidthOrg) <= 10)
				{
					int work = vd.paperWidthOrg;
					vd.paperInfo.Width = vd.paperHeightOrg;
					vd.paperInfo.Height = work;
				}
			}
		}

		/// <summary>
		/// Reloads the cell records of report entry index into the ViewData with the same index.
		/// Attributes, formats and fonts are re-read only when the counts changed. Indexes past the
		/// report list are ignored.
		/// </summary>
		private void XlsReadData(int index){
			if(index >= reportInfoArray.Count){
				return;
			}
			ReportInfo ri = reportInfoArray[index];
			ViewData vd = viewDataArray[index];
			// The cached core is reused as is. It keeps the book read when it was created until
			// Overwrite mode or Clear releases it.
			if(xlsCore == null){
				xlsCore = new JalvoRia.VBReport.Xls.XlsCore(coreCheckWord);
                xlsCore.ReadBook(ri.fileName);
			}
			// Selection is by name, because report files can hold the sheets in a different order.
			xlsCore.SheetNo = xlsCore.SheetNo2(vd.sheetName);
			
			//cellDtaInfo構造体数、cellDataInfo頭出しポインタ取得
			vd.cellData.Clear();
			// Old cell records stay in the work stream. Only the index in vd is reset, and new
			// records are appended after the old ones.
			vd.dataCount = 0;
			int cellDataInfoIndex = 0;
			int formatCount = 0;
			int attrCount = 0;
			int fontCount = 0;
			xlsCore.GetAttrCount(ref attrCount,ref cellDataInfoIndex,ref fontCount);
			// Attributes, formats and fonts are re-read only when their counts changed, as in the
			// xlsx path.
			if(vd.attrCount != attrCount || vd.fontCount != fontCount){
				vd.attrInfo.Clear();
				vd.attrCount = attrCount;
				//ポインタが最終データまで達するまで繰り返す
				for(int i=0 ; i <= vd.attrCount ; i++){
					CellAttrInfo ci = new CellAttrInfo();
					xlsCore.GetAttr(i,ref ci);
					vd.attrInfo.Add(ci);
					if(ci.ifmt > formatCount){
						formatCount = ci.ifmt;
					}
				}

				// フォーマット文字列
				vd.formatArray = new string[formatCount+1];
				for(int i=0 ; i<=formatCount ; i++){
					vd.formatArray[i] = xlsCore.GetFormat(i);
				}

				vd.fontInfo.Clear();
				vd.fontCount = fontCount;
				double fontPoint = 0;
				int fontColor = 0;
				int fontStyle = 0;
				int fontULine = 0;
				string fontName = "";
				for(int i=0 ; i<=vd.fontCount ; i++){
					xlsCore.GetFont(i, ref fontName,ref fontPoint, 
						ref fontColor, ref fontStyle, ref fontULine);
					if(fontColor == 0){
						fontColor = 64; // black
					}
						
					FontInfo fi = new FontInfo();
					fi.fontName = fontName;
					fi.fontPoint = fontPoint;
					fi.fontColor = fontColor;
					fi.fontStyle = fontStyle;
					fi.fontULine = fontULine;
					vd.fontInfo.Add(fi);
					fontULine = fontStyle = fontColor = 0;
				}
			}
			
			// -1 for both extents puts XlsGetData into record-only mode. It returns right after
			// the cell pass and does not rebuild widthOrg, heightOrg, validations, conditional
			// formats or hyperlinks.
			XlsGetData(xlsCore, vd, -1, -1, false);

			// In Overwrite mode the book is closed with true, then disposed, so the next ReadData
			// opens a fresh one.
			if(reportMode == ReportMode.Overwrite){
				xlsCore.CloseBook(true);
				xlsCore.Dispose();
				xlsCore = null;
			}
			// Marks the entry as having been reloaded; SaveXMLReportData exports this flag.
			ri.isReload = true;
		}

		/// <summary>
		/// Reads every cell of the selected sheet and appends one record per visible cell to the
		/// work stream. Each record gets a CellData with merge span, type, format, sign and
		/// optional formula. Formula results can be pre-computed. Merged-cell borders are folded
		/// into the anchor cell, and cells hidden inside a merge are dropped. With real extents it
		/// then reads conditional formats and hyperlinks, allocates widthOrg and heightOrg, and
		/// adds empty cells for columns with their own format.
		/// </summary>
		private Point XlsGetData(JalvoRia.VBReport.Xls.XlsCore xlsCore, ViewData vd, int maxX, int maxY, bool mode){
			// Both extents -1 is the reload case from XlsReadData.
			bool rectSizeMode = ((maxX == -1 && maxY == -1)? true : false);
			// The sorted order, by start row then column, is what lets the merge scans below stop
			// at the first merge starting below the current row.
			vd.mergeRectArray = GetSortedMergeCellScope(xlsCore.GetMergeCellScope());

			int i;				// ループの変数
			int j;				// ループの変数
			int emptyLength;	// 空セルの文字列数
			int mergeCount = vd.mergeRectArray.Length;		// 結合セル数
			Rectangle[] mergeRect = vd.mergeRectArray;	// 結合セルの座標
			
			//ワーク変数(別ループで使う変数も含む)
			int cellSizeX;		//XLSファイルワーク用変数
			int cellSizeY;		//XLSファイルワーク用変数
			int cellEndX;		// 結合セルを考慮した終了列
			int cellEndY;		// 結合セルを考慮した終了行
			int attrIndex;		//XLSファイルワーク用変数
			int cellValueType;	//XLSファイルワーク用変数
			int cellLongValue;	//XLSファイルワーク用変数
			int readIndex = 0;
			double cellRealValue; //XLSファイルワーク用変数
			string cellStringValue;	//XLSファイルワーク用変数
			string displayString;	// 表示文字列
			string fmt;				// フォーマット文字列
			string formulaString;

			bool first = true;
			// Excelの名前付き範囲を取得
			string[] names = xlsCore.RangeNames();
			// Range names are sorted longest first. A name that is a prefix of a longer one is
			// then replaced only after the longer one.
			if(names != null){
				vd.nameArray = new List<string>(names);
				vd.nameArray.Sort(new NameComparer());
			}
			// 数式評価用
			ExecuteFormula exForm = new ExecuteFormula();
			// This evaluator only checks each cell's formula for parse errors; its results are not
			// used as values.
			exForm.ValidateMode = true;
			Dictionary<Point,object> formulaValues = null;
			ExecuteFormula.CellValue cellValue = null;
			int mergeStart;
			int dataCount;
			
			// Pre-pass: collect every formula and its cell, then evaluate them all before any cell
			// is recorded. The main loop can then show computed results in place of stored values.
			if(applyFormula && (!excelMode)){
				formulaValues = new Dictionary<Point, object>();
				List<CellPosition> formulaStrings = new List<CellPosition>(); 
				while(true){
					formulaString = "";
					fmt = "";
					displayString = "";
					cellStringValue = "";
					cellSizeX = 0;
					cellSizeY = 0;
					cellEndX = 0;
					cellEndY = 0;
					attrIndex = 0;
					cellValueType = 0;
					cellLongValue = 0;
					cellRealValue = 0;
					// mode is passed unchanged to every GetReadBin call. XlsReadItem passes true
					// and XlsReadData passes false.
					bool found = xlsCore.GetReadBin(ref cellSizeX, ref cellSizeY, ref attrIndex, ref 
								cellStringValue, ref cellValueType, ref cellRealValue, ref cellLongValue, ref formulaString,
								readIndex, ref readIndex, first, mode);
					first = false;
					if(!found){
						break;
					}

					// Formula cells are kept as single-cell positions holding the formula text.
					if(!string.IsNullOrEmpty(formulaString)){
						CellPosition cellPosition = new CellPosition(formulaString, 
							cellSizeX, cellSizeY, cellSizeX, cellSizeY);
						formulaStrings.Add(cellPosition);
					}
				}
				string currentSheetName = xlsCore.SheetName;
				int currentSheetNo = xlsCore.SheetNo2(currentSheetName);
				// Each range name maps to the first rectangle it covers. A duplicate name keeps
				// its first entry.
				Dictionary<string, Rectangle> rangeNameTable = new Dictionary<string, Rectangle>();
				string[] xlsRangeNames = xlsCore.RangeNames();
				if(xlsRangeNames != null){
					foreach(string rangeName in xlsRangeNames){
						Rectangle[] ranges =  xlsCore.NameRangePos(rangeName);
						if(ranges != null && ranges.Length > 0 && !rangeNameTable.ContainsKey(rangeName)){
							rangeNameTable.Add(rangeName, ranges[0]);
						}
					}
				}
				// The delegate supplies cell values to the evaluator. It refuses cells that still
				// hold an unevaluated formula, so dependent formulas can wait for a later pass of
				// CalcateFormula.
				CalcateFormula(formulaStrings, rangeNameTable, formulaValues,
					delegate(string sheetName, int column, int row, out object value){
						value = null;
						int limit = formulaStrings.Count;

						// ワークシートではない場合のみ対象とする
						if(!string.IsNullOrEmpty(sheetName) && currentSheetName != sheetName){
							// References to other sheets switch the core's sheet, read the raw
							// cell value and always switch back. The answer is whether that sheet
							// exists.
							bool foundSheet = false;
							int sheetNo = xlsCore.SheetNo2(sheetName);
							if(sheetNo > -1){
								foundSheet = true;
								xlsCore.SheetNo = sheetNo;
								value = xlsCore.Pos(column, row).Value;
							}
							// Restoring the current sheet here keeps the surrounding reads on the
							// sheet being processed.
							xlsCore.SheetNo = currentSheetNo;
							return foundSheet;
						}

						// formulaStrings is the same list CalcateFormula shrinks. A hit here means
						// the referenced formula has not been settled yet.
						for(int k=limit-1; k >=0; k--){
							CellPosition cp = formulaStrings[k];
							if(cp.sx == column && cp.sy == row){
								return false; // 数式だったら失敗扱いとする
							}
						}
						Point cellPos = new Point(column, row);
						// Computed results take priority over the stored cell value.
						if(formulaValues.ContainsKey(cellPos)){
							value = formulaValues[cellPos];
						} else {
							value = xlsCore.Pos(column, row).Value;
							// Empty cells are given to the evaluator as an empty string, not null.
							if(value == null){
								value = "";
							}
						}
						return true;
					}
				);
			}
			// The main pass restarts the reader with the same first flag as the pre-pass. Merge
			// scanning starts again from the first merge.
			first = true;
			mergeStart = 0;
			while(true){
				// FormatCellData can report a colour chosen by the number format. -1 means none
				// was chosen.
				int changeColor = -1;		// 書式で色が設定されていた場合の色

				formulaString = "";
				fmt = "";
				displayString = "";
				cellStringValue = "";
				cellSizeX = 0;
				cellSizeY = 0;
				cellEndX = 0;
				cellEndY = 0;
				attrIndex = 0;
				cellValueType = 0;
				cellLongValue = 0;
				cellRealValue = 0;
				
				// The main pass reads the same cells again, this time to build records.
				if(!xlsCore.GetReadBin(ref cellSizeX, ref cellSizeY, ref attrIndex, ref 
					cellStringValue, ref cellValueType, ref cellRealValue, ref cellLongValue, ref formulaString,
					readIndex, ref readIndex, first, mode))
				{
					break; // データの終わり
				}

				#region 数式データ取得
				// When a result was computed, it replaces the stored value. Booleans become the
				// text TRUE or FALSE as string cells, strings become type 1, ints type 3 and
				// doubles type 2.
				if(applyFormula && !excelMode){
					Point cPoint = new Point(cellSizeX, cellSizeY);
					if(formulaValues.ContainsKey(cPoint)){
						object formulaData = formulaValues[cPoint];
						// Results of any other type leave the cell's stored value untouched.
						if(formulaData.GetType() == typeof(bool)){
							if((bool)formulaData == true){
								cellStringValue = "TRUE";
							} else {
								cellStringValue = "FALSE";
							}
							cellValueType = 1;
							cellRealValue = 0.0;
							cellLongValue = 0;
						} else if(formulaData.GetType() == typeof(string)){
							cellStringValue = formulaData.ToString();
							cellValueType = 1;
							cellRealValue = 0.0;
							cellLongValue = 0;
						} else if(formulaData.GetType() == typeof(int)){
							cellStringValue = "";
							cellValueType = 3;
							cellRealValue = 0.0;
							cellLongValue = Convert.ToInt32(formulaData);
						} else if(formulaData.GetType() == typeof(double)){
							cellStringValue = "";
							cellValueType = 2;
							cellRealValue = Convert.ToDouble(formulaData);
							cellLongValue = 0;
						}
					}
				}
				// An empty string cell with no numbers is treated as having no value (type 0).
				// This affects the extent test, display and type below.
				if(cellStringValue == "" && cellRealValue == 0.0 && cellLongValue == 0 && cellValueType == 1){
					cellValueType = 0;
				}
				#endregion
                
				first = false;
				TextInfo ti = new TextInfo();
				// Types 2 and 3 are numeric. Type 3's integer is copied into cellRealValue, so
				// later sign, zero and date tests see it.
				if(cellValueType == 2){
					ti.type = (int)TextType.Number;
				} else if(cellValueType == 3){
					ti.type = (int)TextType.Number;
					cellRealValue = cellLongValue;
				} else {
					ti.type = (int)TextType.String;
				}
				// Indexed by the attribute number from the reader. attrInfo must already hold this
				// index from XlsReadItem or the reload above.
				CellAttrInfo ci = vd.attrInfo[attrIndex]; // 作成された属性者報データがコピーされている
				ci.fMergeCell = 0;

				// Marks whether the cell lies inside any merge from mergeStart onward. A merged
				// cell widens the extents even when it is empty.
				for(i = mergeStart; i<mergeCount; i++){
					Rectangle r = mergeRect[i];
					if(r.X <= cellSizeX && r.Width >= cellSizeX
						&& r.Y <= cellSizeY && r.Height >= cellSizeY)
					{
						ci.fMergeCell = 1;
						break;
					}
					// Merges are sorted by start row, so once one starts below this cell no later
					// one can contain it.
					if(r.Y > cellSizeY){
						break;
					}
				}

				// 制限位置座標を見て継続するかどうかを判断
				if(limitCellPosition.X >= 0){
					// Cells past the column or row limit are skipped entirely: no record, no
					// extent change.
					if(cellSizeX > limitCellPosition.X){
						continue;
					}
				}
				if(limitCellPosition.Y >= 0){
					if(cellSizeY > limitCellPosition.Y){
						continue;
					}
				}
	
				//SIZE取得
				if(cellValueType != 0 || cellStringValue.Length != 0
					|| ci.dgTop != 0 || ci.dgBottom != 0 || ci.dgLeft != 0 || ci.dgRight != 0 || ci.dgDiag != 0
					|| ci.grbitDiag != 0 || ci.fls != 0 || ci.fMergeCell != 0 || ci.alc == 6)
				{
					// Only cells with content or visible formatting widen the sheet. That means a
					// value, text, any border, a diagonal, a pattern fill, merge membership, or
					// alignment 6.
					if(maxX <= cellSizeX){
						maxX = cellSizeX + 1;
					}
					if(maxY <= cellSizeY){
						maxY = cellSizeY + 1;
					}
				}
				
				// フォーマット文字列がテキストを示しているかどうかを判断
				fmt = vd.formatArray[ci.ifmt];
				// A format starting with "@" is a text format, so the cell is typed as a string
				// even if it holds a number.
				if(fmt.IndexOf("@",0) == 0){
					ti.type = (int)TextType.String;
				}

                //セルの値を書式を元に文字列に変換
				bool isDateTime = false;	// 日時
				// Empty string and empty-value cells skip formatting.
				if(cellValueType <= 1 && string.IsNullOrEmpty(cellStringValue)){
					displayString = "";		// ""
				} else {
					// FormatCellData turns the value into display text. It may report a format
					// colour through changeColor and set isDateTime.
					displayString = xlsCore.FormatCellData(cellValueType, cellStringValue, cellRealValue, fmt, ci.ifmt, doubleMode, ref changeColor, ref isDateTime);
				}
				
				// ゼロ値を表示しない場合は空にする
				if(!vd.isDspZeros && cellValueType != 1 && cellRealValue == 0.0 && cellLongValue == 0){
					// When the sheet hides zeros, a numeric or empty cell whose value is 0 shows
					// nothing. String cells (type 1) are not affected.
					cellStringValue = displayString = "";
				}

                //フォントシートをワーク変数へset
				FontInfo fi = vd.fontInfo[ci.ifnt]; //ワークへset
				// The cell's text takes the font of its attribute. A format colour, when present,
				// replaces the font colour just below.
				ti.fontName = fi.fontName;
				ti.fontPoint = fi.fontPoint;
				ti.fontColor = fi.fontColor;
				ti.fontStyle = fi.fontStyle;
				ti.fontULine = fi.fontULine;
				if(changeColor != -1){	// 書式で色変更されていた場合の対応
					ti.fontColor = changeColor;
				}
				
				//ワーク変数から、セルサイズ、表示値
				if(ci.alc == 7 || ci.alc == 8 || ci.fWrap == 1){
					string s;
					// For alignments 7 and 8, or wrapped text, trailing ASCII and full-width
					// spaces are trimmed. If trimming would leave nothing, the text is kept.
					// Example: "abc  " becomes "abc", while "   " stays.
					s = displayString.TrimEnd(new char[]{' ','　'});
					if(s.Length > 0){
						displayString = s;
					}
				}
				
				// 結合セルを考慮して終了位置を求める
				cellEndX = cellSizeX;
				// Without a merge, a cell ends where it starts.
				cellEndY = cellSizeY;
				// lineArea tracks the lowest end row among the merges scanned so far.
				int lineArea = 0;
				for(i = mergeStart; i < mergeCount; i++){
					Rectangle r = mergeRect[i];
					if(lineArea < r.Height){
						lineArea = r.Height;
					}
					// While even the lowest end row seen is above this cell's row, every merge up
					// to i is finished. mergeStart moves past them for the following cells.
					// Example: merges ending on rows 1 and 2, with a cell on row 5, advance
					// mergeStart to 2.
					if(lineArea < cellSizeY){
						mergeStart = i + 1;
					}
					// The cell is a merge's top-left anchor, so its record spans to the merge's
					// end.
					if(r.X == cellSizeX && r.Y == cellSizeY){
						cellEndX = r.Width;
						cellEndY = r.Height;
						break;
					}
					// The cell is the bottom-left or top-right corner of a merge. Its bottom or
					// right border belongs to the merged block, so it is copied onto the anchor's
					// attributes.
					if((r.X == cellSizeX && r.Height == cellSizeY)
						|| (r.Y == cellSizeY && r.Width == cellSizeX))
					{
						// 縦または横両方に結合している場合もやる
						for(j=vd.dataCount-1; j>=0; j--){
							// The anchor's record is searched for backwards from the newest
							// record.
							CellData c = vd.cellData[j];
							if(c.start.X == r.X && c.start.Y == r.Y){
								break;
							}
						}
						// Without an anchor record, this merge is skipped entirely, including the
						// containment test below.
						if(j < 0 || j >= vd.cellData.Count){
							continue;
						}
						CellData cd = vd.cellData[j];
						// The anchor's attribute index is read back from the first int of its
						// record. Later appends seek to the end again, so moving the position here
						// is harmless.
						Seek(cd.pos,SeekOrigin.Begin);
						Read(ref attrIndex);
						// A copy is modified and stored back under the anchor's index. The anchor
						// got its own attribute index when it was recorded, so other cells sharing
						// the original attribute are not changed.
						CellAttrInfo ci2 = vd.attrInfo[attrIndex].CopyTo();
						// Bottom-left corner: the bottom border comes from this cell, and the left
						// border too when the anchor has none. Example: merge (1,1)-(3,3) and cell
						// (1,3).
						if(r.X == cellSizeX && r.Height == cellSizeY){
							ci2.dgBottom = ci.dgBottom;
							ci2.icvBottom = ci.icvBottom;
							if(ci2.dgLeft <= 0){
								ci2.dgLeft = ci.dgLeft;
								ci2.icvLeft = ci.icvLeft;
							}
						}
						// Top-right corner: the right border comes from this cell, and the top
						// border too when the anchor has none. Example: merge (1,1)-(3,3) and cell
						// (3,1).
						if(r.Y == cellSizeY && r.Width == cellSizeX){
							ci2.dgRight = ci.dgRight;
							ci2.icvRight = ci.icvRight;
							if(ci2.dgTop <= 0){
								ci2.dgTop = ci.dgTop;
								ci2.icvTop = ci.icvTop;
							}
						}
						// Stored back under the anchor's own attribute index.
						vd.attrInfo[attrIndex] = ci2;
						// 縦または横両方に結合している場合もやる end
					}
					// Any non-anchor cell inside a merge is dropped by marking its column -1.
					if(r.X <= cellSizeX && r.Y <= cellSizeY && r.Width >= cellSizeX && r.Height >= cellSizeY){
						cellSizeX = -1;
						break;
					}
					// The list is sorted by start row, so a merge starting below this cell ends
					// the scan.
					if(r.Y > cellSizeY){
						break;
					}
				}
				// 結合セルを考慮して終了位置を求める end
				
				if(cellSizeX != -1){
					// A merge anchor gets its own copy of its attribute under a new index.
					// attrCount is the last index, so with 21 entries it becomes 21 and the copy
					// is added at index 21.
					if(cellSizeX != cellEndX || cellSizeY != cellEndY){
						vd.attrCount++;
						attrIndex = vd.attrCount;
						vd.attrInfo.Add(ci.CopyTo());
					}

					CellData cd = new CellData();
					// The record starts at the current end of the work stream, and CellData keeps
					// that offset.
					cd.pos = Seek(0,SeekOrigin.End);
					// start holds the start column and row and the inclusive end column and row,
					// matching the merge rectangles.
					cd.start = new Rectangle(cellSizeX, cellSizeY, cellEndX, cellEndY);

					// The formatter's date/time flag takes priority over the value type.
					if(isDateTime){
						cd.type = (int)TextType.DateTime;
					} else {
						cd.type = cellValueType;
					}
					// A cell without a value takes its type from the format string, so an empty
					// cell with a date format is still typed accordingly.
					if(cellValueType == 0 && !string.IsNullOrEmpty(fmt)){
						cd.type = Tools.GetDataType(fmt, cellValueType);
					}
					// A date/time below 1.0 has no date part. It is typed as time unless the cell
					// is completely empty.
					if(cd.type == (int)TextType.DateTime){
						if(cellRealValue < 1.0){
							if(cellValueType != 0 || cellRealValue != 0){
								// 日付モードがおかしい場合 (excel2007あたり)
								cd.type = (int)TextType.Time;
							}
						}
					}
					// Numeric types 2 and 3 keep a cleaned format string and the sign of the
					// value.
					if(cd.type == 2 || cd.type == 3){
                        //"\"→"¥"として返却
						string work;
						// A quoted backslash becomes a quoted yen sign, then every remaining
						// backslash is removed. Example: "\"#,##0 becomes "¥"#,##0, and \#,##0
						// becomes #,##0.
						work = fmt.Replace("\"\\\"", ("\"" + new String('¥', 1) + "\""));
						//"\"→空白
						cd.fmt = work.Replace(@"\",@"");
						//Sizeの符号set(Cellの色・文字色で利用)
						if(cellRealValue < 0){
							// The sign is taken from cellRealValue, which also carries integer
							// values after the copy above.
							cd.sign = -1;
						} else if(cellRealValue > 0){
							cd.sign = 1;
						} else {
							cd.sign = 0;
						}
					}

					// Formula cells store their formula text after range names have been replaced
					// with cell references. isValidFormula is set only when the evaluator accepts
					// it.
					if(!string.IsNullOrEmpty(formulaString)){
						if(vd.nameArray != null){
							// Names are tried longest first. A contained shorter name therefore
							// sees the formula only after the longer name has been replaced.
							foreach(string name in vd.nameArray){
								if(!string.IsNullOrEmpty(name) && formulaString.Contains(name)){
									Rectangle[] cellRanges = xlsCore.NameRangePos(name);
									// NameRangePos gives every rectangle of the name;
									// ReplaceCellName joins them with commas.
									formulaString = ReplaceCellName(formulaString, name, cellRanges);
								}
							}
						}
						
						// 数式解析
						exForm.Parse(formulaString);
						// The stored formula is the rewritten one, whether or not it parsed.
						cd.formula = formulaString;
						if(exForm.ErrorNo == 0){
							cd.isValidFormula = true;
						}
					}

					// dataCount is kept equal to cellData.Count, because the anchor search above
					// scans by dataCount.
					vd.cellData.Add(cd);
					vd.dataCount++;
					// Record layout: attribute index, text length, then one TextInfo block only
					// when the length is non-zero. WriteXmlCellTextInfoList reads exactly this
					// sequence back.
					Write(attrIndex);
					// Text is stored when the cell has a string value, when the display text is
					// longer than one character, or when it is one printable character. A single
					// control character counts as empty.
					if(!string.IsNullOrEmpty(cellStringValue) || displayString.Length > 1 || (displayString.Length == 1 && displayString[0] >= ' ')){
						Write(displayString.Length);
						TextInfo[] ta = new TextInfo[1];
						ti.text = displayString;
						ti.isEmpty = true;
						ta[0] = ti;
						WriteTextInfo(ta);
					} else {
						// A zero length marks a record without a text block.
						Write(0);
					}
				}
			}
			// Record-only mode stops here and returns (-1, -1). Everything below needs the real
			// extents and is rebuilt only by XlsReadItem.
			if(rectSizeMode){
				return new Point(-1, -1);
			}

			// dataValidations : 入力規則
			vd.dataValidations = null;
			xlsCore.GetDataValidationCount();
			
			// conditionalFormattings : 条件付き書式
			int conditionalFormattingCount;
			vd.conditionalFormattings = null;
			conditionalFormattingCount = 0;
			// Every conditional format with a range gets, for each of its rules, the list of cells
			// that rule matches. Matching uses computed formula values where available.
			conditionalFormattingCount = xlsCore.GetConditionalFormattingCount();
			if(conditionalFormattingCount != 0){
				vd.conditionalFormattings = new ConditionalFormatting[conditionalFormattingCount];

				for(i=0; i<conditionalFormattingCount; i++){
					vd.conditionalFormattings[i] = xlsCore.GetConditionalFormatting(i);

					// セル単位の位置判定を行いリストに入れておく
					if(vd.conditionalFormattings[i] != null && vd.conditionalFormattings[i].cellPosition != null){
						CellPosition cellPosition = vd.conditionalFormattings[i].cellPosition;
						ExecuteFormula exFormula = new ExecuteFormula();
						string fs = "";
						// One cell-value delegate is created on first use and shared by all
						// formats. It prefers computed results and otherwise reads the raw cell,
						// even when that is null.
						exFormula.SetCellValue(cellValue ?? (cellValue = delegate(string sheetName, int column, int row, out object value){
							value = null;

							Point cellPos = new Point(column, row);
							if(formulaValues != null && formulaValues.ContainsKey(cellPos)){
								value = formulaValues[cellPos];
							} else {
								value = xlsCore.Pos(column, row).Value;
							}
							return true;
						}));
						// Cells already matched by an earlier rule of this format are not tested
						// again. On the xls side every match is recorded here.
						HashSet<Point> conditionalFormattingSkipPoints = new HashSet<Point>();

						// Rules are ordered by ascending priority, so a lower priority number is
						// evaluated first and claims its cells first.
						vd.conditionalFormattings[i].cfRules.Sort((a, b)=>{return a.priority - b.priority;});

						foreach(ConditionalFormattingRule cfrule in vd.conditionalFormattings[i].cfRules){
							List<Point> fitPosition = new List<Point>();
							// Type-2 rules evaluate their first formula for each cell. The offset
							// from the range's top-left cell lets relative references move with
							// the cell.
							if(cfrule.type == 2){
								fs = cfrule.formula[0];
								for(int y=cellPosition.sy; y<=cellPosition.ey; y++){
									// The range is clipped to the sheet extents; loops stop once
									// past maxX or maxY.
									if(y > maxY){
										break;
									}
									for(int x=cellPosition.sx; x<=cellPosition.ex; x++){
										if(x > maxX){
											break;
										}
										Point cp = new Point(x, y);
										if(conditionalFormattingSkipPoints.Contains(cp)){
											continue;
										}
										exFormula.SetOffset(x - cellPosition.sx, y - cellPosition.sy);
										object obj = exFormula.Parse(fs);
										bool result = false;
										// A result counts as true when it is boolean true or a
										// non-zero int or double. Parse errors count as false.
										if(exFormula.ErrorNo == 0){
											if(obj.GetType() == typeof(bool) && (bool)obj == true){
												result = true;
											} else if(obj.GetType() == typeof(int) && Convert.ToInt32(obj) != 0){
												result = true;
											} else if(obj.GetType() == typeof(double) && Convert.ToDouble(obj) != 0){
												result = true;
											}
										}
										if(result){
											fitPosition.Add(cp);
											conditionalFormattingSkipPoints.Add(cp);
										}
									}
								}
							} else {
								// Other rule types compare the cell's value with the rule's
								// operands through ConditionalFormattingRuleResult, using the xls
								// operator codes.
								for(int y=cellPosition.sy; y<=cellPosition.ey; y++){
									if(y > maxY){
										break;
									}
									for(int x=cellPosition.sx; x<=cellPosition.ex; x++){
										if(x > maxX){
											break;
										}
										Point cp = new Point(x, y);
										if(conditionalFormattingSkipPoints.Contains(cp)){
											continue;
										}

										object valueData = null;
										if(formulaValues != null && formulaValues.ContainsKey(cp)){
											valueData = formulaValues[cp];
										} else {
											valueData = xlsCore.Pos(x, y).Value;
										}

										if(ConditionalFormattingRuleResult(valueData, cfrule, false)){
											fitPosition.Add(cp);
											conditionalFormattingSkipPoints.Add(cp);
										}
									}
								}
							}
							// Replaces the rule's previous result each time the sheet is read.
							cfrule.fitPosition = fitPosition.ToArray();
						}
					}
				}
			}

			// hyperlinks : ハイパーリンク
			int hyperlinkCount;
			vd.hyperlinks = null;
			hyperlinkCount = 0;
			// Hyperlinks extend the sheet to their end cell plus one, unless they lie past the
			// limit.
			hyperlinkCount = xlsCore.GetHyperlinkCount();
			if(hyperlinkCount != 0){
				vd.hyperlinks = new Hyperlink[hyperlinkCount];

				for(i=0; i<hyperlinkCount; i++){
					vd.hyperlinks[i] = xlsCore.GetHyperlink(i);

					// 座標整合性を見て継続するかどうかを判断
					if(vd.hyperlinks[i] != null && vd.hyperlinks[i].cellPosition != null){
						CellPosition cellPosition = vd.hyperlinks[i].cellPosition;
						// End column and row plus one, in the same one-past form as maxX and maxY.
						int ex = cellPosition.ex + 1;
						int ey = cellPosition.ey + 1;
						if(limitCellPosition.X >= 0){
							if(ex > limitCellPosition.X){
								continue;
							}
						}
						if(limitCellPosition.Y >= 0){
							if(ey > limitCellPosition.Y){
								continue;
							}
						}
						if(ex > maxX){
							maxX = ex;
						}
						if(ey > maxY){
							maxY = ey;
						}
					}
				}
			}

			// Sized to the final extents. heightOrg first serves as a row marker in the column
			// pass below; XlsReadItem then fills it with real heights.
			vd.widthOrg = new int[maxX];
			vd.heightOrg = new int[maxY];

			// 列書式が設定されている列の空セルを追加
			dataCount = vd.dataCount;
			// Empty records written below have length 0 and no text block.
			emptyLength = 0;
			// For each column with its own format, every row not covered by an existing cell
			// record in that column gets an empty record carrying the column's attribute.
			for(i=0; i<maxX; i++){
				// -1 means the column has no column-level attribute.
				attrIndex = xlsCore.GetColXfNo(i);
				if(attrIndex != -1){
					for(j=0; j<dataCount; j++){
						CellData cd = vd.cellData[j];
						// Only records present before this pass are scanned. Rows they span in
						// this column are marked 1, clipped to the last row.
						if(cd.start.X <= i && cd.start.Width >= i){
							for(int row=cd.start.Y; row<=Math.Min(maxY - 1, cd.start.Bottom); row++){
								vd.heightOrg[row] = 1;
							}
						}
					}
					// Each unmarked row gets a one-cell empty record at (i, j) with the column's
					// attribute.
					for(j=0; j<maxY; j++){
						if(vd.heightOrg[j] == 0){
							CellData cd = new CellData();
							cd.pos = Seek(0,SeekOrigin.End);
							cd.start = new Rectangle(i, j, i, j);
							vd.cellData.Add(cd);
							vd.dataCount++;
							Write(attrIndex);
							Write(emptyLength);
						}
					}
				}
			}
			// Returned as the sheet area. XlsReadItem uses it as the loop bound for column widths
			// and row heights.
			return new Point(maxX, maxY);
		}

		/// <summary>
		/// Leaner variant of XlsGetData. Display text is the raw value, there is no formula
		/// handling and no merged-border folding. It scans the merge list from the start for every
		/// cell, and allocates cellWidth and cellHeight instead of widthOrg and heightOrg.
		/// </summary>
		private Point XlsGetDataOnly(JalvoRia.VBReport.Xls.XlsCore xlsCore, ViewData vd, int maxX, int maxY, bool mode){
			bool rectSizeMode = ((maxX == -1 && maxY == -1)? true : false);
			int i;				// ループの変数
			int j;				// ループの変数
			// The merge rectangles are used as returned by the core, unsorted, so every cell
			// checks the whole list.
			int mergeCount = xlsCore.GetMergeCellCount();	// 結合セル数
			vd.mergeRectArray = xlsCore.GetMergeCellScope();	// 結合セルの座標
			Rectangle[] mergeRect = vd.mergeRectArray;	// 結合セルの座標
			
			//ワーク変数(別ループで使う変数も含む)
			int cellSizeX;		//XLSファイルワーク用変数
			int cellSizeY;		//XLSファイルワーク用変数
			int cellEndX;		// 結合セルを考慮した終了列
			int cellEndY;		// 結合セルを考慮した終了行
			int attrIndex;		//XLSファイルワーク用変数
			int cellValueType;	//XLSファイルワーク用変数
			int cellLongValue;	//XLSファイルワーク用変数
			int readIndex = 0;
			double cellRealValue; //XLSファイルワーク用変数
			string cellStringValue;	//XLSファイルワーク用変数
			string displayString;
			string fmt;
			string formulaString;
			
			bool first = true;
			while(true){
				formulaString = "";
				fmt = "";
				displayString = "";
				cellStringValue = "";
				cellSizeX = 0;
				cellSizeY = 0;
				cellEndX = 0;
				cellEndY = 0;
				attrIndex = 0;
				cellValueType = 0;
				cellLongValue = 0;
				cellRealValue = 0;

				//データ取得
				if(!xlsCore.GetReadBin(ref cellSizeX, ref cellSizeY, ref attrIndex, ref 
					cellStringValue, ref cellValueType, ref cellRealValue, ref cellLongValue, ref formulaString, readIndex, ref readIndex, first, mode))
				{
					break; // データの終わり
				}
				first = false;
				TextInfo ti = new TextInfo();
				// Numbers are shown with double.ToString, with no number format applied.
				if(cellValueType == 2){
					ti.type = (int)TextType.Number;
					displayString = cellRealValue.ToString();
				} else if(cellValueType == 3){
					ti.type = (int)TextType.Number;
					cellRealValue = cellLongValue;
					displayString = cellRealValue.ToString();
				} else {
					ti.type = (int)TextType.String;
					displayString = cellStringValue;
				}
				if(cellStringValue == "" && cellRealValue == 0.0 && cellLongValue == 0 && cellValueType == 1){
					//空白セルは戻り値を-1でセットしVB-Reportの処理と合わせる
					cellValueType = 0;
				}
				
				// 制限位置座標を見て継続するかどうかを判断
				if(limitCellPosition.X >= 0){
					if(cellSizeX > limitCellPosition.X){
						continue;
					}
				}
				if(limitCellPosition.Y >= 0){
					if(cellSizeY > limitCellPosition.Y){
						continue;
					}
				}

				//SIZE取得
				if(cellValueType != 0 || cellStringValue.Length != 0){
					if(maxX <= cellSizeX){
						maxX = cellSizeX + 1;
					}
					if(maxY <= cellSizeY){
						maxY = cellSizeY + 1;
					}
				}
            
				// End defaults to the start cell unless an anchor match below changes it.
				cellEndX = cellSizeX;
				cellEndY = cellSizeY;
            
				//結合セル始点から終点の座標を結合数分確認し
				//結合セル最終行・最終列の座標を取得
				for(i = 0; i < mergeCount; i++){
					if(mergeRect[i].X == cellSizeX && mergeRect[i].Y == cellSizeY){
						cellEndX = mergeRect[i].Width;
						cellEndY = mergeRect[i].Height;
						break;
					}
					if((mergeRect[i].X == cellSizeX && mergeRect[i].Height == cellSizeY)
						|| (mergeRect[i].Y == cellSizeY && mergeRect[i].Width == cellSizeX))
					{
						// 縦または横両方に結合している場合もやる
						for(j=vd.dataCount-1; j>=0; j--){
							CellData c = vd.cellData[j];
							if(c.start.X == mergeRect[i].X && c.start.Y == mergeRect[i].Y){
								break;
							}
						}
						if(j < 0 || j >= vd.cellData.Count){
							continue;
						}
					}
					// As in XlsGetData, any non-anchor cell inside a merge is dropped.
					if(mergeRect[i].X <= cellSizeX && mergeRect[i].Y <= cellSizeY
						&& mergeRect[i].Width >= cellSizeX && mergeRect[i].Height >= cellSizeY)
					{
						cellSizeX = -1;
						break;
					}
				}
				
				if(cellSizeX != -1){
					CellData cd = new CellData();
					cd.pos = Seek(0,SeekOrigin.End);
					cd.start = new Rectangle(cellSizeX, cellSizeY, cellEndX, cellEndY);
                
					// fmt stays empty in this method, so cd.type comes straight from cellValueType
					// and numeric cells get an empty cd.fmt.
					cd.type = cellValueType;
					if(cellValueType == 0 && !string.IsNullOrEmpty(fmt)){
						cd.type = Tools.GetDataType(fmt, cellValueType);
					}
					if(cd.type == (int)TextType.DateTime){
						if(cellRealValue < 1.0){
							if(cellValueType != 0 || cellRealValue != 0){
								// 日付モードがおかしい場合 (excel2007あたり)
								cd.type = (int)TextType.Time;
							}
						}
					}
					if(cd.type == 2 || cd.type == 3){
						//"\"→"¥"として返却
						string work;
						work = fmt.Replace("\"\\\"", ("\"" + new String('¥', 1) + "\""));
						//"\"→空白
						cd.fmt = work.Replace(@"\",@"");
                    
						//Sizeの符号set(Cellの色・文字色で利用)
						if(cellRealValue < 0){
							cd.sign = -1;
						} else if(cellRealValue > 0){
							cd.sign = 1;
						} else {
							cd.sign = 0;
						}
					}

					vd.cellData.Add(cd);
					vd.dataCount++;
					Write(attrIndex);
					if(!string.IsNullOrEmpty(cellStringValue) || displayString.Length > 1 || (displayString.Length == 1 && displayString[0] >= ' ')){
						Write(displayString.Length);
						TextInfo[] ta = new TextInfo[1];
						ti.text = displayString;
						ti.isEmpty = true;
						ta[0] = ti;
						WriteTextInfo(ta);
					} else {
						Write(0);
					}
				}
			}

			// Allocated before the record-only check, so these arrays are replaced even when the
			// method returns (-1, -1).
			vd.cellWidth = new int[maxX];
			vd.cellHeight = new int[maxY];
            
			if(rectSizeMode){
				return new Point(-1, -1);
			}
			return new Point(maxX, maxY);
		}

		/// <summary>
		/// Evaluates pending formulas until a pass settles none of them. Each pass walks the list
		/// from the end. A result with ErrorNo 0 is stored under the formula's cell, and every
		/// outcome other than ErrorNo 2 removes the entry. Entries that keep reporting 2 stay and
		/// never get a value. Example: a list of three where pass one settles two and pass two the
		/// last takes three passes, the third settling nothing.
		/// </summary>
		private void CalcateFormula(List<CellPosition> formulaStrings, Dictionary<string,Rectangle> rangeNameTable, 
									Dictionary<Point, object> dic, ExecuteFormula.CellValue cellValue){
			int listCount = formulaStrings.Count;
			ExecuteFormula exForm = new ExecuteFormula();
			// The caller's delegate searches this same list, so removing an entry is what lets
			// other formulas read that cell.
			exForm.SetCellValue(new ExecuteFormula.CellValue(cellValue));
			int cn = 0;
			do {
				cn = 0;
				// Walking backwards keeps RemoveAt from shifting entries that have not been
				// visited yet.
				for(int i=formulaStrings.Count - 1; i>=0 ; i--){
					CellPosition cp = formulaStrings[i];
					exForm.SetReferenceCell(cp.sx, cp.sy);
					exForm.SetRangeNameTable(rangeNameTable);
					object obj = exForm.Parse(cp.CellString);
					// Indexing by the formula's own cell overwrites any earlier result for that
					// cell.
					if(exForm.ErrorNo == 0){
						dic[new Point(cp.sx, cp.sy)] = obj;
					}

					// ErrorNo 2 keeps the formula for another pass. Success and every other error
					// remove it.
					if(exForm.ErrorNo != 2){
						cn++;
						formulaStrings.RemoveAt(i);
					}
				}
			} while(cn > 0);
		}

		/// <summary>
		/// The xlsx counterpart of XlsReadData. The core is cached the same way, with
		/// ClearVarNameFlg set to false before the book is read.
		/// </summary>
		private void XlsxReadData(int index){
			if(index >= reportInfoArray.Count){
				return;
			}
			ReportInfo ri = reportInfoArray[index];
			ViewData vd = viewDataArray[index];
			if(xlsxCore == null){
				xlsxCore = new JalvoRia.VBReport.Xlsx.XlsxCore(coreCheckWord);
				// Set before ReadBook so the flag is in effect while the book loads.
				xlsxCore.ClearVarNameFlg = false;
				xlsxCore.ReadBook(ri.fileName);
			}
			xlsxCore.SheetNo = xlsxCore.SheetNo2(vd.sheetName);

			vd.cellData.Clear();
			vd.dataCount = 0;
			int cellDataInfoIndex = 0;
			int formatCount = 0;
			int attrCount = 0;
			int fontCount = 0;
			xlsxCore.GetAttrCount(ref attrCount,ref cellDataInfoIndex,ref fontCount);
			// As in the xls path, attributes, formats and fonts are re-read only when a count
			// changed, and font colour 0 is kept.
			if(vd.attrCount != attrCount || vd.fontCount != fontCount){
				vd.attrInfo.Clear();
				vd.attrCount = attrCount;
				for(int i=0 ; i <= vd.attrCount ; i++){
					CellAttrInfo ci = new CellAttrInfo();
					xlsxCore.GetAttr(i,ref ci);
					vd.attrInfo.Add(ci);
					if(ci.ifmt > formatCount){
						formatCount = ci.ifmt;
					}
				}

				// フォーマット文字列
				vd.formatArray = new string[formatCount+1];
				for(int i=0 ; i<=formatCount ; i++){
					vd.formatArray[i] = xlsxCore.GetFormat(i);
				}

				vd.fontInfo.Clear();
				vd.fontCount = fontCount;
				double fontPoint = 0;
				int fontColor = 0;
				int fontStyle = 0;
				int fontULine = 0;
				string fontName = "";
				for(int i=0 ; i<=vd.fontCount ; i++){
					xlsxCore.GetFont(i, ref fontName,ref fontPoint, 
						ref fontColor, ref fontStyle, ref fontULine);
						
					FontInfo fi = new FontInfo();
					fi.fontName = fontName;
					fi.fontPoint = fontPoint;
					fi.fontColor = fontColor;
					fi.fontStyle = fontStyle;
					fi.fontULine = fontULine;
					vd.fontInfo.Add(fi);
					fontULine = fontStyle = fontColor = 0;
				}
			}

			// Record-only mode, as in the xls path.
			XlsxGetData(xlsxCore, vd, -1, -1);

			if(reportMode == ReportMode.Overwrite){
				xlsxCore.CloseBook(true);
				xlsxCore.Dispose();
				xlsxCore = null;
			}
			ri.isReload = true;
		}

		/// <summary>
		/// Replaces a range name in a formula with the comma-joined cell references of its
		/// rectangles. Occurrences followed by "!" or "(" before the next comma are left alone.
		/// Example: "SUM(Total)" has a "(" before the name, so the loop runs. At the occurrence no
		/// "!" or "(" follows, so everything from there to the end is replaced.
		/// </summary>
		private string ReplaceCellName(string formulaString, string name, Rectangle[] cellRanges){
			// A name with no rectangles leaves the formula unchanged.
			if(cellRanges == null){
				return formulaString;
			}

			StringBuilder cellNames = new StringBuilder();
			// Each rectangle becomes its CellPosition cell string, and the strings are joined with
			// commas.
			foreach(Rectangle r in cellRanges){
				if(cellNames.Length != 0){
					cellNames = cellNames.Append(",");
				}
				CellPosition cp = new CellPosition(r);
				cellNames = cellNames.Append(cp.CellString);
			}
			// With no "!" or "(" anywhere, every occurrence is replaced at once.
			if(IndexOfNotCellName(formulaString) < 0){
				return formulaString.Replace(name, cellNames.ToString());
			}

			// index jumps to each occurrence in turn; the ++ in the loop header resumes the search
			// one character later.
			for(int index=0 ; index<formulaString.Length ; ++index){
				index = formulaString.IndexOf(name, index);
				if(index < 0){
					break;
				}
				// sep and nn are the first comma and the first "!" or "(" at or after the
				// occurrence.
				int sep = formulaString.IndexOf(",", index);
				int nn = IndexOfNotCellName(formulaString, index);
				// With no "!" or "(" after this occurrence, all occurrences from here to the end
				// are replaced and the result returned.
				if(nn < 0){
					StringBuilder s2 = new StringBuilder(formulaString);
					s2.Replace(name, cellNames.ToString(), index, s2.Length - index);
					return s2.ToString();
				}
				// Without a following comma the search jumps to that "!" or "(", leaving this
				// occurrence as is.
				if(sep < 0){
					index = nn;
				} else if(sep < nn){
					// When a comma comes first, only occurrences between here and that comma are
					// replaced.
					StringBuilder s2 = new StringBuilder(formulaString);
					s2.Replace(name, cellNames.ToString(), index, sep - index);
					formulaString = s2.ToString();
				}
			}
			return formulaString;
		}

		/// <summary>
		/// Returns the earliest position of "!" or "(", or -1 when the string has neither.
		/// </summary>
		private int IndexOfNotCellName(string formulaString){
			return IndexOfNotCellName(formulaString, 0);
		}

		/// <summary>
		/// Starting from startIndex, takes the smallest non-negative position of "!" or "(".
		/// Example: "!" at 5 and "(" at 3 gives 3; "!" missing and "(" at 3 also gives 3.
		/// </summary>
		private int IndexOfNotCellName(string formulaString, int startIndex){
			int min = -1;
			string[] ss = new string[]{"!", "("};
			for(int i=0 ; i<ss.Length ; ++i){
				int nn = formulaString.IndexOf(ss[i], startIndex);
				// A negative min is always replaced, and a later non-negative hit replaces min
				// only when it is smaller.
				if((min < 0) || ((nn >= 0) && (nn < min))){
					min = nn;
				}
			}
			return min;
		}

		/// <summary>
		/// The xlsx counterpart of XlsGetData, with the same passes and record layout. Differences:
		/// the reader ends when readIndex drops to 0 or below. Text colours are resolved into
		/// textColor. Merge-corner borders are written to the stored attribute object without
		/// CopyTo. Text-comparison conditional rules are evaluated as formulas, and stopIfTrue
		/// decides whether a matched cell is closed to later rules.
		/// </summary>
		private Point XlsxGetData(JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore, ViewData vd, int maxX, int maxY){
			bool rectSizeMode = ((maxX == -1 && maxY == -1)? true : false);
			vd.mergeRectArray = GetSortedMergeCellScope(xlsxCore.GetMergeCellScope());	// 結合セルの座標
			int i;				// ループの変数
			int j;				// ループの変数
			int emptyLength;	// 空セルの文字列数
			int mergeCount = vd.mergeRectArray.Length;		// 結合セル数
			Rectangle[] mergeRect = vd.mergeRectArray;	// 結合セルの座標
			
			//ワーク変数(別ループで使う変数も含む)
			int cellSizeX=0;		//XLSXファイルワーク用変数
			int cellSizeY=0;		//XLSXファイルワーク用変数
			int cellEndX=0;			// 結合セルを考慮した終了列
			int cellEndY=0;			// 結合セルを考慮した終了行
			int attrIndex=0;		//XLSXファイルワーク用変数
			int readIndex=0;
			int cellValueType=0;	//XLSXファイルワーク用変数
			int cellLongValue=0;	//XLSXファイルワーク用変数
			double cellRealValue; //XLSXファイルワーク用変数
			string cellStringValue;	//XLSXファイルワーク用変数
			string displayString;	// 表示文字列
			string fmt;				// フォーマット文字列
			string formulaString;

			// Excelの名前付き範囲を取得
			string[] names = xlsxCore.RangeNames();
			if(names != null){
				vd.nameArray = new List<string>(names);
				vd.nameArray.Sort(new NameComparer());
			}
			// 数式評価用
			ExecuteFormula exForm = new ExecuteFormula();
			exForm.ValidateMode = true;
			Dictionary<Point,object> formulaValues = null;
			ExecuteFormula.CellValue cellValue = null;
			int mergeStart;
			int dataCount;
			
			if(applyFormula && (!excelMode)){
				formulaValues = new Dictionary<Point,object>(); //計算結果
				List<CellPosition> formulaStrings = new List<CellPosition>();
				while(true){
					formulaString = "";
					fmt = "";
					displayString = "";
					cellStringValue = "";
					cellSizeX = 0;
					cellSizeY = 0;
					cellEndX = 0;
					cellEndY = 0;
					attrIndex = 0;
					cellValueType = 0;
					cellLongValue = 0;
					cellRealValue = 0;
					// This GetReadBin has no first or mode arguments. The reader advances through
					// readIndex alone.
					xlsxCore.GetReadBin(ref cellSizeX, ref cellSizeY, ref attrIndex, ref cellStringValue, ref cellValueType, ref cellRealValue, ref cellLongValue, ref formulaString, readIndex, ref readIndex);
					// readIndex of 0 or below signals the end; whatever that call filled in is not
					// used.
					if(readIndex <= 0){
						break;
					}
					if(!string.IsNullOrEmpty(formulaString)){
						CellPosition cp = new CellPosition(formulaString, 
							cellSizeX, cellSizeY, cellSizeX, cellSizeY);
						formulaStrings.Add(cp);
					}
				}
				string currentSheetName = xlsxCore.SheetName;
				int currentSheetNo = xlsxCore.SheetNo2(currentSheetName);
				Dictionary<string, Rectangle> rangeNameTable = new Dictionary<string, Rectangle>();
				string[] xlsxRangeNames = xlsxCore.RangeNames();
				if(xlsxRangeNames != null){
					foreach(string rangeName in xlsxRangeNames){
						Rectangle[] ranges =  xlsxCore.NameRangePos(rangeName);
						if(ranges != null && ranges.Length > 0 && !rangeNameTable.ContainsKey(rangeName)){
							rangeNameTable.Add(rangeName, ranges[0]);
						}
					}
				}
				CalcateFormula(formulaStrings, rangeNameTable, formulaValues,
					delegate(string sheetName, int column, int row, out object value){
						value = null;
						int limit = formulaStrings.Count;
						
						// ワークシートではない場合のみ対象とする
						if(!string.IsNullOrEmpty(sheetName) && currentSheetName != sheetName){
							bool foundSheet = false;
							int sheetNo = xlsxCore.SheetNo2(sheetName);
							if(sheetNo > -1){
								foundSheet = true;
								xlsxCore.SheetNo = sheetNo;
								value = xlsxCore.Pos(column, row).Value;
							}
							xlsxCore.SheetNo = currentSheetNo;
							return foundSheet;
						}

						for(int k=limit-1; k >=0; k--){
							CellPosition cp = formulaStrings[k];
							if(cp.sx == column && cp.sy == row){
								return false; // 数式だったら失敗扱いとする
							}
						}
						Point cellPos = new Point(column, row);
						if(formulaValues.ContainsKey(cellPos)){
							value = formulaValues[cellPos];
						} else {
							value = xlsxCore.Pos(column, row).Value;
							if(value == null){
								value = "";
							}
						}
						return true;
					}
				);
			}

			// The cursor and work values are reset so the main pass reads from the first cell
			// again.
			cellSizeX = 0;
			cellSizeY = 0;
			cellEndX = 0;
			cellEndY = 0;
			attrIndex = 0;
			readIndex = 0;
			cellValueType = 0;
			cellLongValue = 0;
			cellRealValue = 0;
			mergeStart = 0;
			while(true){
				int changeColor = -1;		// 書式で色が設定されていた場合の色

				cellStringValue = "";
				displayString = "";
				fmt = "";
				formulaString = "";
				cellRealValue = 0;
				cellLongValue = cellValueType = 0;

				// Main pass over the same cells, now building records.
				xlsxCore.GetReadBin(ref cellSizeX, ref cellSizeY, ref attrIndex, ref cellStringValue, ref cellValueType, 
					ref cellRealValue, ref cellLongValue, ref formulaString, readIndex, ref readIndex);
				if(readIndex <= 0){
					break; // データの終わり
				}
                                
                if(applyFormula && !excelMode){
					Point cPoint = new Point(cellSizeX, cellSizeY);
					if(formulaValues.ContainsKey(cPoint)){
						object formulaData = formulaValues[cPoint];
						if(formulaData.GetType() == typeof(bool)){
							if((bool)formulaData == true){
								cellStringValue = "TRUE";
							} else {
								cellStringValue = "FALSE";
							}
							cellValueType = 1;
							cellRealValue = 0.0;
							cellLongValue = 0;
						} else if(formulaData.GetType() == typeof(string)){
							cellStringValue = formulaData.ToString();
							cellValueType = 1;
							cellRealValue = 0.0;
							cellLongValue = 0;
						} else if(formulaData.GetType() == typeof(int)){
							cellStringValue = "";
							cellValueType = 3;
							cellRealValue = 0.0;
							cellLongValue = Convert.ToInt32(formulaData);
						} else if(formulaData.GetType() == typeof(double)){
							cellStringValue = "";
							cellValueType = 2;
							cellRealValue = Convert.ToDouble(formulaData);
							cellLongValue = 0;
						}
					}
				}
				if(cellStringValue == "" && cellRealValue == 0.0 && cellLongValue == 0 && cellValueType == 1){
					//空白セルは戻り値を-1でセットしVB-Reportの処理と合わせる
					cellValueType = 0;
				}
				
				TextInfo ti = new TextInfo();
				if(cellValueType == 2){
					ti.type = (int)TextType.Number;
				} else if(cellValueType == 3){
					ti.type = (int)TextType.Number;
					cellRealValue = cellLongValue;
				} else {
					ti.type = (int)TextType.String;
				}
				CellAttrInfo ci = vd.attrInfo[attrIndex]; // 作成された属性者報データがコピーされている
				ci.fMergeCell = 0;

				for(i = mergeStart; i<mergeCount; i++){
					Rectangle r = mergeRect[i];
					if(r.X <= cellSizeX && r.Width >= cellSizeX
						&& r.Y <= cellSizeY && r.Height >= cellSizeY)
					{
						ci.fMergeCell = 1;
						break;
					}
					if(r.Y > cellSizeY){
						break;
					}
				}

				// 制限位置座標を見て継続するかどうかを判断
				if(limitCellPosition.X >= 0){
					if(cellSizeX > limitCellPosition.X){
						continue;
					}
				}
				if(limitCellPosition.Y >= 0){
					if(cellSizeY > limitCellPosition.Y){
						continue;
					}
				}
	
				//SIZE取得
				if(cellValueType != 0 || cellStringValue.Length != 0
					|| ci.dgTop > 0 || ci.dgBottom > 0 || ci.dgLeft > 0 || ci.dgRight > 0 || ci.icvDiag != 0 
					|| ci.dgDiag > 0 || ci.fls != 0 || ci.fMergeCell != 0 || ci.alc == 6)
				{
					if(maxX <= cellSizeX){
						maxX = cellSizeX + 1;
					}
					if(maxY <= cellSizeY){
						maxY = cellSizeY + 1;
					}
				}
				
                //フォーマット文字列を取得し、テキストの場合はType以外をattrの内容で判定する
				fmt = vd.formatArray[ci.ifmt];
				if(fmt.IndexOf("@",0) == 0){
					ti.type = (int)TextType.String;
				}

                //セルの値を書式を元に文字列に変換
				bool isDateTime = false;	// 日時
				if(cellValueType <= 1 && cellStringValue.Length == 0){
					displayString = "";		// ""
				} else {
					displayString = xlsxCore.FormatCellData(cellValueType, cellStringValue, cellRealValue, fmt, ci.ifmt, doubleMode, ref changeColor, ref isDateTime);
				}
				
				// ゼロ値を表示しない場合は空にする
				if(!vd.isDspZeros && cellValueType != 1 && cellRealValue == 0.0 && cellLongValue == 0){
					cellStringValue = displayString = "";
				}

                //フォントシートをワーク変数へset
				FontInfo fi = vd.fontInfo[ci.ifnt]; //ワークへset
				ti.fontName = fi.fontName;
				ti.fontPoint = fi.fontPoint;
				ti.fontColor = fi.fontColor;
				ti.fontStyle = fi.fontStyle;
				ti.fontULine = fi.fontULine;
				// A format colour is resolved through the palette. Otherwise the font colour is
				// split as RGB with red in the low byte.
				if(changeColor != -1){	// 書式で色変更されていた場合の対応
					ti.fontColor = changeColor;
					ti.textColor = GetPalette((short)changeColor);
				} else {
					ti.textColor = (System.Drawing.Color.FromArgb(
											ti.fontColor & 0xFF,				// red
											(ti.fontColor & 0xFF00) >> 8,		// green 
											(ti.fontColor & 0xFF0000) >> 16));	// blue
				}

				//ワーク変数から、セルサイズ、表示値
				if(ci.alc == 7 || ci.alc == 8 || ci.fWrap == 1){
					string s;
					s = displayString.TrimEnd(new char[]{' ','　'});
					if(s.Length > 0){
						displayString = s;
					}
				}
				
				// 結合セルを考慮して終了位置を求める
				cellEndX = cellSizeX;
				cellEndY = cellSizeY;
				int lineArea = 0;
				for(i = mergeStart; i < mergeCount; i++){
					Rectangle r = mergeRect[i];
					if(lineArea < r.Height){
						lineArea = r.Height;
					}
					if(lineArea < cellSizeY){
						mergeStart = i + 1;
					}
					if(r.X == cellSizeX && r.Y == cellSizeY){
						cellEndX = r.Width;
						cellEndY = r.Height;
						break;
					}
					if((r.X == cellSizeX && r.Height == cellSizeY)
						|| (r.Y == cellSizeY && r.Width == cellSizeX))
					{
						// 縦または横両方に結合している場合もやる
						for(j=vd.dataCount-1; j>=0; j--){
							CellData c = vd.cellData[j];
							if(c.start.X == r.X && c.start.Y == r.Y){
								break;
							}
						}
						if(j < 0 || j >= vd.cellData.Count){
							continue;
						}
						CellData cd = vd.cellData[j];
						Seek(cd.pos, SeekOrigin.Begin);
						Read(ref attrIndex);
						// Here the stored attribute object itself is modified and stored back
						// under the anchor's index.
						CellAttrInfo ci2 = vd.attrInfo[attrIndex];
						if(r.X == cellSizeX && r.Height == cellSizeY){
							ci2.dgBottom = ci.dgBottom;
							ci2.icvBottom = ci.icvBottom;
							if(ci2.dgLeft <= 0){
								ci2.dgLeft = ci.dgLeft;
								ci2.icvLeft = ci.icvLeft;
							}
						}
						if(r.Y == cellSizeY && r.Width == cellSizeX){
							ci2.dgRight = ci.dgRight;
							ci2.icvRight = ci.icvRight;
							if(ci2.dgTop <= 0){
								ci2.dgTop = ci.dgTop;
								ci2.icvTop = ci.icvTop;
							}
						}
						vd.attrInfo[attrIndex] = ci2;
						// 縦または横両方に結合している場合もやる end
					}
					if(r.X <= cellSizeX && r.Y <= cellSizeY && r.Width >= cellSizeX && r.Height >= cellSizeY){
						cellSizeX = -1;
						break;
					}
					if(r.Y > cellSizeY){
						break;
					}
				}
				// 結合セルを考慮して終了位置を求める end
				
				if(cellSizeX != -1){
					// As on the xls side, a merge anchor gets its own attribute copy at the next
					// index.
					if(cellSizeX != cellEndX || cellSizeY != cellEndY){
						vd.attrCount++;
						attrIndex = vd.attrCount;
						vd.attrInfo.Add(ci.CopyTo());
					}
					CellData cd = new CellData();
					cd.pos = Seek(0,SeekOrigin.End);
					cd.start = new Rectangle(cellSizeX, cellSizeY, cellEndX, cellEndY);

					if(isDateTime){
						cd.type = (int)TextType.DateTime;
					} else {
						cd.type = cellValueType;
					}
					if(cellValueType == 0 && !string.IsNullOrEmpty(fmt)){
						cd.type = Tools.GetDataType(fmt, cellValueType);
					}
					if(cd.type == (int)TextType.DateTime){
						if(cellRealValue < 1.0){
							if(cellValueType != 0 || cellRealValue != 0){
								// 日付モードがおかしい場合 (excel2007あたり)
								cd.type = (int)TextType.Time;
							}
						}
					}
					if(cd.type == 2 || cd.type == 3){
						//"\"→"¥"として返却
						string work;
						work = fmt.Replace("\"\\\"", ("\"" + new String('¥', 1) + "\""));
						//"\"→空白
						cd.fmt = work.Replace(@"\",@"");
                    
						//Sizeの符号set(Cellの色・文字色で利用)
						if(cellRealValue < 0){
							cd.sign = -1;
						} else if(cellRealValue > 0){
							cd.sign = 1;
						} else {
							cd.sign = 0;
						}
					}

					if(!string.IsNullOrEmpty(formulaString)){
						if(vd.nameArray != null){
							foreach(string name in vd.nameArray){
								if(!string.IsNullOrEmpty(name) && formulaString.Contains(name)){
									Rectangle[] cellRanges = xlsxCore.NameRangePos(name);
									formulaString = ReplaceCellName(formulaString, name, cellRanges);
								}
							}
						}
						
						// 数式解析
						exForm.Parse(formulaString);
						cd.formula = formulaString;
						if(exForm.ErrorNo == 0){
							cd.isValidFormula = true;
						}
					}

					vd.cellData.Add(cd);
					vd.dataCount++;
					Write(attrIndex);
					if(cellStringValue.Length != 0 || displayString.Length > 1 || (displayString.Length == 1 && displayString[0] >= ' ')){
						Write(displayString.Length);
						TextInfo[] ta = new TextInfo[1];
						ti.text = displayString;
						ti.isEmpty = false;
						ta[0] = ti;
						WriteTextInfo(ta);
					} else {
						Write(0);
					}
				}
			}
			if(rectSizeMode){
				return new Point(-1, -1);
			}

			// dataValidations : 入力規則
			vd.dataValidations = null;
			xlsxCore.GetDataValidationCount();

			// conditionalFormattings : 条件付き書式
			int conditionalFormattingCount;
			vd.conditionalFormattings = null;
			conditionalFormattingCount = 0;
			conditionalFormattingCount = xlsxCore.GetConditionalFormattingCount();
			if(conditionalFormattingCount != 0){
				vd.conditionalFormattings = new ConditionalFormatting[conditionalFormattingCount];

				for(i=0; i<conditionalFormattingCount; i++){
					vd.conditionalFormattings[i] = xlsxCore.GetConditionalFormatting(i);

					// セル単位の位置判定を行いリストに入れておく
					if(vd.conditionalFormattings[i] != null && vd.conditionalFormattings[i].cellPosition != null){
						CellPosition cellPosition = vd.conditionalFormattings[i].cellPosition;
						ExecuteFormula exFormula = new ExecuteFormula();
						string fs = "";
						exFormula.SetCellValue(cellValue ?? (cellValue = delegate(string sheetName, int column, int row, out object value){
							value = null;

							Point cellPos = new Point(column, row);
							if(formulaValues != null && formulaValues.ContainsKey(cellPos)){
								value = formulaValues[cellPos];
							} else {
								value = xlsxCore.Pos(column, row).Value;
							}
							return true;
						}));
						HashSet<Point> conditionalFormattingSkipPoints = new HashSet<Point>();
						
						vd.conditionalFormattings[i].cfRules.Sort((a, b)=>{return a.priority - b.priority;});

						foreach(ConditionalFormattingRule cfrule in vd.conditionalFormattings[i].cfRules){
							List<Point> fitPosition = new List<Point>();
							// Formula rules, and text rules with operators 1, 3, 4 and 11, are
							// evaluated by parsing their first formula for each cell at its offset
							// within the range.
							if(cfrule.type == 2 || cfrule._operator == 1 || cfrule._operator == 3 
								|| cfrule._operator == 4 || cfrule._operator == 11){
								fs = cfrule.formula[0];
								for(int y=cellPosition.sy; y<=cellPosition.ey; y++){
									if(y > maxY){
										break;
									}
									for(int x=cellPosition.sx; x<=cellPosition.ex; x++){
										if(x > maxX){
											break;
										}
										Point cp = new Point(x, y);
										if(conditionalFormattingSkipPoints.Contains(cp)){
											continue;
										}
										exFormula.SetOffset(x - cellPosition.sx, y - cellPosition.sy);
										object obj = exFormula.Parse(fs);
										bool result = false;
										if(exFormula.ErrorNo == 0){
											if(obj.GetType() == typeof(bool) && (bool)obj == true){
												result = true;
											} else if(obj.GetType() == typeof(int) && Convert.ToInt32(obj) != 0){
												result = true;
											} else if(obj.GetType() == typeof(double) && Convert.ToDouble(obj) != 0){
												result = true;
											}
										}
										if(result){
											fitPosition.Add(cp);
											// A matched cell is closed to later rules only when
											// the rule has stopIfTrue set.
											if(cfrule.stopIfTrue > 0){
												conditionalFormattingSkipPoints.Add(cp);
											}
										}
									}
								}
							} else {
								for(int y=cellPosition.sy; y<=cellPosition.ey; y++){
									if(y > maxY){
										break;
									}
									for(int x=cellPosition.sx; x<=cellPosition.ex; x++){
										if(x > maxX){
											break;
										}
										Point cp = new Point(x, y);
										if(conditionalFormattingSkipPoints.Contains(cp)){
											continue;
										}

										object valueData = null;
										if(formulaValues != null && formulaValues.ContainsKey(cp)){
											valueData = formulaValues[cp];
										} else {
											valueData = xlsxCore.Pos(x, y).Value;
										}

										// The remaining rules compare the cell's value using xlsx
										// operator codes directly.
										if(ConditionalFormattingRuleResult(valueData, cfrule, true)){
											fitPosition.Add(cp);
											if(cfrule.stopIfTrue > 0){
												conditionalFormattingSkipPoints.Add(cp);
											}
										}
									}
								}
							}
							cfrule.fitPosition = fitPosition.ToArray();
						}
					}
				}
			}

			// hyperlinks : ハイパーリンク
			int hyperlinkCount;
			vd.hyperlinks = null;
			hyperlinkCount = 0;
			hyperlinkCount = xlsxCore.GetHyperlinkCount();
			if(hyperlinkCount != 0){
				vd.hyperlinks = new Hyperlink[hyperlinkCount];

				for(i=0; i<hyperlinkCount; i++){
					vd.hyperlinks[i] = xlsxCore.GetHyperlink(i);

					// 座標整合性を見て継続するかどうかを判断
					if(vd.hyperlinks[i] != null && vd.hyperlinks[i].cellPosition != null){
						CellPosition cellPosition = vd.hyperlinks[i].cellPosition;
						int ex = cellPosition.ex + 1;
						int ey = cellPosition.ey + 1;
						if(limitCellPosition.X >= 0){
							if(ex > limitCellPosition.X){
								continue;
							}
						}
						if(limitCellPosition.Y >= 0){
							if(ey > limitCellPosition.Y){
								continue;
							}
						}
						if(ex > maxX){
							maxX = ex;
						}
						if(ey > maxY){
							maxY = ey;
						}
					}
				}
			}

			vd.widthOrg = new int[maxX];
			vd.heightOrg = new int[maxY];

			// 列書式が設定されている列の空セルを追加
			dataCount = vd.dataCount;
			emptyLength = 0;
			for(i=0; i<maxX; i++){
				attrIndex = xlsxCore.GetColXfNo(i);
				if(attrIndex != -1){
					for(j=0; j<dataCount; j++){
						CellData cd = vd.cellData[j];
						if(cd.start.X <= i && cd.start.Width >= i){
							for(int row=cd.start.Y; row<=Math.Min(maxY - 1, cd.start.Bottom); row++){
								vd.heightOrg[row] = 1;
							}
						}
					}
					for(j=0; j<maxY; j++){
						if(vd.heightOrg[j] == 0){
							CellData cd = new CellData();
							cd.pos = Seek(0,SeekOrigin.End);
							cd.start = new Rectangle(i, j, i, j);
							vd.cellData.Add(cd);
							vd.dataCount++;
							Write(attrIndex);
							Write(emptyLength);
						}
					}
				}
			}
			return new Point(maxX, maxY);
		}

		/// <summary>
		/// The xlsx counterpart of XlsGetDataOnly: raw display values, unsorted merges scanned in
		/// full, and cellWidth and cellHeight allocated to the extents.
		/// </summary>
		private Point XlsxGetDataOnly(JalvoRia.VBReport.Xlsx.XlsxCore xlsxCore, ViewData vd, int maxX, int maxY){
			bool rectSizeMode = ((maxX == -1 && maxY == -1)? true : false);
			int i;				// ループの変数
			int j;				// ループの変数
			int mergeCount = xlsxCore.GetMergeCellCount();	// 結合セル数
			vd.mergeRectArray = xlsxCore.GetMergeCellScope();	// 結合セルの座標
			Rectangle[] mergeRect = vd.mergeRectArray;	// 結合セルの座標
			
			//ワーク変数(別ループで使う変数も含む)
			int cellSizeX=0;		//XLSXファイルワーク用変数
			int cellSizeY=0;		//XLSXファイルワーク用変数
			int cellEndX=0;			// 結合セルを考慮した終了列
			int cellEndY=0;			// 結合セルを考慮した終了行
			int attrIndex=0;		//XLSXファイルワーク用変数
			int readIndex=0;
			int cellValueType=0;	//XLSXファイルワーク用変数
			int cellLongValue=0;	//XLSXファイルワーク用変数
			double cellRealValue=0; //XLSXファイルワーク用変数

			while(true){
				string cellStringValue = "";
				string displayString = "";
				string fmt = "";
				string formulaString = "";
				cellRealValue = 0;
				cellLongValue = cellValueType = 0;

				//データ取得
				xlsxCore.GetReadBin(ref cellSizeX, ref cellSizeY, ref attrIndex, ref cellStringValue, ref cellValueType, 
					ref cellRealValue, ref cellLongValue, ref formulaString, readIndex, ref readIndex);
				// Same end signal as XlsxGetData.
				if(readIndex <= 0){
					break; // データの終わり
				}
				TextInfo ti = new TextInfo();
				if(cellValueType == 2){
					ti.type = (int)TextType.Number;
					displayString = cellRealValue.ToString();
				} else if(cellValueType == 3){
					ti.type = (int)TextType.Number;
					cellRealValue = cellLongValue;
					displayString = cellRealValue.ToString();
				} else {
					ti.type = (int)TextType.String;
					displayString = cellStringValue;
				}
				if(cellStringValue == "" && cellRealValue == 0.0 && cellLongValue == 0 && cellValueType == 1){
					//空白セルは戻り値を-1でセットしVB-Reportの処理と合わせる
					cellValueType = 0;
				}
				
				// 制限位置座標を見て継続するかどうかを判断
				if(limitCellPosition.X >= 0){
					if(cellSizeX > limitCellPosition.X){
						continue;
					}
				}
				if(limitCellPosition.Y >= 0){
					if(cellSizeY > limitCellPosition.Y){
						continue;
					}
				}

				//SIZE取得
				if(cellValueType != 0 || cellStringValue.Length != 0){
					if(maxX <= cellSizeX){
						maxX = cellSizeX + 1;
					}
					if(maxY <= cellSizeY){
						maxY = cellSizeY + 1;
					}
				}
            
				cellEndX = cellSizeX;
				cellEndY = cellSizeY;
            
				//結合セル始点から終点の座標を結合数分確認し
				//結合セル最終行・最終列の座標を取得
				for(i = 0; i < mergeCount; i++){
					if(mergeRect[i].X == cellSizeX && mergeRect[i].Y == cellSizeY){
						cellEndX = mergeRect[i].Width;
						cellEndY = mergeRect[i].Height;
						break;
					}
					if((mergeRect[i].X == cellSizeX && mergeRect[i].Height == cellSizeY)
						|| (mergeRect[i].Y == cellSizeY && mergeRect[i].Width == cellSizeX))
					{
						// 縦または横両方に結合している場合もやる
						for(j=vd.dataCount-1; j>=0; j--){
							CellData c = vd.cellData[j];
							if(c.start.X == mergeRect[i].X && c.start.Y == mergeRect[i].Y){
								break;
							}
						}
						if(j < 0 || j >= vd.cellData.Count){
							continue;
						}
					}
					if(mergeRect[i].X <= cellSizeX && mergeRect[i].Y <= cellSizeY
						&& mergeRect[i].Width >= cellSizeX && mergeRect[i].Height >= cellSizeY)
					{
						cellSizeX = -1;
						break;
					}
				}
				
				if(cellSizeX != -1){
					CellData cd = new CellData();
					cd.pos = Seek(0,SeekOrigin.End);
					cd.start = new Rectangle(cellSizeX, cellSizeY, cellEndX, cellEndY);
                
					cd.type = cellValueType;
					if(cellValueType == 0 && !string.IsNullOrEmpty(fmt)){
						cd.type = Tools.GetDataType(fmt, cellValueType);
					}
					if(cd.type == (int)TextType.DateTime){
						if(cellRealValue < 1.0){
							if(cellValueType != 0 || cellRealValue != 0){
								// 日付モードがおかしい場合 (excel2007あたり)
								cd.type = (int)TextType.Time;
							}
						}
					}
					if(cd.type == 2 || cd.type == 3){
						//"\"→"¥"として返却
						string work;
						work = fmt.Replace("\"\\\"", ("\"" + new String('¥', 1) + "\""));
						//"\"→空白
						cd.fmt = work.Replace(@"\",@"");
                    
						//Sizeの符号set(Cellの色・文字色で利用)
						if(cellRealValue < 0){
							cd.sign = -1;
						} else if(cellRealValue > 0){
							cd.sign = 1;
						} else {
							cd.sign = 0;
						}
					}

					vd.cellData.Add(cd);
					vd.dataCount++;
					Write(attrIndex);
					if(cellStringValue.Length != 0 || displayString.Length > 1 || (displayString.Length == 1 && displayString[0] >= ' ')){
						Write(displayString.Length);
						TextInfo[] ta = new TextInfo[1];
						ti.text = displayString;
						ti.isEmpty = false;
						ta[0] = ti;
						WriteTextInfo(ta);
					} else {
						Write(0);
					}
				}
			}
                        
			vd.cellWidth = new int[maxX];
			vd.cellHeight = new int[maxY];
            
			if(rectSizeMode){
				return new Point(-1, -1);
			}
			return new Point(maxX, maxY);
		}

		/// <summary>
		/// Tests one value against a value-comparison rule. xls operator codes are first translated
		/// to the xlsx numbering. Codes 1, 3, 4, 5, 11 and 12 compare text. Codes 2 and 6 to 10
		/// compare numbers. Any other code gives false.
		/// </summary>
		private bool ConditionalFormattingRuleResult(object value, ConditionalFormattingRule rule, bool isXlsx){
			// 書式の種類が xls/xlsx で異なるので xlsx にあわせる
			int _operator = rule._operator;
			// Only xls rules are translated; xlsx codes are used as they are. Code 7 is the same
			// in both numberings.
			if(!isXlsx){
				if(rule._operator == 1){ // xls: between
					_operator = 2;
				} else if(rule._operator == 2){ // xls: not between
					_operator = 10;
				} else if(rule._operator == 3){ // xls: equal
					_operator = 5;
				} else if(rule._operator == 4){ // xls: not equal
					_operator = 12;
				} else if(rule._operator == 5){ // xls: greater than
					_operator = 6;
				} else if(rule._operator == 6){ // xls: less than
					_operator = 8;
				} else if(rule._operator == 7){ // xls: greater than or equal
					_operator = 7;
				} else if(rule._operator == 8){ // xls: less than or equal
					_operator = 9;
				}
			}
			// Stays false for any operator without a case below.
			bool matched = false;
			switch(_operator){
				// Text operators compare the value's string form with the rule's first formula
				// evaluated without cell context.
				case 1: // begins with
				case 3: // contains
				case 4: // ends with
				case 5: // equal
				case 11: // not contains
				case 12: // not equal
					// A missing value compares as the empty string.
					string cValue = (value == null ? "" : value.ToString());
					string fValue = "";
					// If the formula fails to parse or throws, the expected text stays empty. For
					// example, "contains" then matches every value.
					try{
						ExecuteFormula exFormula = new ExecuteFormula();
						object obj = exFormula.Parse(rule.formula[0]);
						if(exFormula.ErrorNo == 0){
							if(obj is string){
								fValue = (string)obj;
							} else {
								fValue = obj.ToString();
							}
						}
					} catch {
					}
					switch(_operator){
						case 2:
							break;
						case 1:
							// StartsWith and EndsWith use their default culture-sensitive
							// comparison, while Contains and == compare ordinally.
							matched = cValue.StartsWith(fValue);
							break;
						case 3:
							matched = cValue.Contains(fValue);
							break;
						case 4:
							matched = cValue.EndsWith(fValue);
							break;
						case 5:
							matched = (cValue == fValue);
							// An empty cell is taken as equal to "0", so equal matches and not
							// equal fails for that pair.
							if(cValue == "" && fValue == "0"){
								matched = true; // xlsx の場合　空白と0は等しい扱いとなる
							}
							break;
						case 11:
							matched = (!cValue.Contains(fValue));
							break;
						case 12:
							matched = (cValue != fValue);
							if(cValue == "" && fValue == "0"){
								matched = false; // xlsx の場合　空白と0は等しい扱いとなる
							}
							break;
					}
					break;
				// Numeric operators need the first operand and the cell value to parse as doubles.
				// Otherwise there is no match.
				case 2: // between
				case 6: // greater than
				case 7: // greater than or equal
				case 8: // less than
				case 9: // less than or equal
				case 10: // not between
					double fLower = 0;
					double fUpper = 0;
					double fValue2 = 0;
					// 比較条件式の解析結果が数字でない場合はマッチしない扱いとする
					// rule.formula[0] の場合は比較対象値かその範囲の低ければ
					// rule.formula[1] の場合は範囲の高い方を見る
					matched = true;
					// The lower bound, or single comparison value, must parse; if it does not, the
					// rule fails.
					matched &= double.TryParse(rule.formula[0], out fLower);
					// An upper bound that is missing or does not parse stays 0.
					if(rule.formula.Length >= 2){
						double.TryParse(rule.formula[1], out fUpper);
					}
					// 対象のセルの値が数字でない場合はマッチしない扱いとする
					if(value == null){
						// A missing value is compared as 0 and can still match. Example: "less
						// than 10" matches an empty cell.
						fValue2 = 0;
					} else {
						// A non-numeric value such as "abc" makes the rule fail.
						matched &= double.TryParse(value.ToString(), out fValue2);
					}
					if(matched){
						switch(_operator){
							case 2:
								// Between includes both ends. Example: bounds 10 and 20 match 10,
								// 15 and 20.
								matched = ((fLower <= fValue2) && (fUpper >= fValue2));
								break;
							case 6:
								matched = (fValue2 > fLower);
								break;
							case 7:
								matched = (fValue2 >= fLower);
								break;
							case 8:
								matched = (fValue2 < fLower);
								break;
							case 9:
								matched = (fValue2 <= fLower);
								break;
							case 10:
								// Not between excludes both ends. Example: bounds 10 and 20 match
								// 9 and 21 but not 10.
								matched = ((fLower > fValue2) || (fUpper < fValue2));
								break;
						}
					}
					break;
			}
			return matched;
		}

	    /// <summary>
	    /// Writes the report state as XML to stream and returns Normal on success. If currentError
	    /// is not Normal, only an error element is written and Abort is returned. Any exception
	    /// during writing also returns Abort.
	    /// </summary>
	    public ErrorNo SaveXMLReportData(Stream stream, ErrorNo currentError){
			ErrorNo errNo = ErrorNo.Normal;
			XmlWriterSettings settings = new XmlWriterSettings();
			try{
				// Character checking is turned off, so the writer does not reject characters in
				// cell and shape text that XML does not allow.
				settings.CheckCharacters = false;
				// UTF-8 without a byte-order mark.
				settings.Encoding = new System.Text.UTF8Encoding(false);
			    settings.Indent = true;
			    settings.IndentChars = "\t";

				// CloseOutput keeps its default of false, so closing the writer below leaves the
				// caller's stream open.
				XmlWriter writer = XmlWriter.Create(stream, settings);
				int reportCount = ReportInfo.Count;
				writer.WriteStartElement("ReportData");
				// In the error case the element carries the DocumentError code, not currentError
				// itself.
				if(currentError != ErrorNo.Normal){
					writer.WriteElementString("errorInfo", ((int)ErrorNo.DocumentError).ToString());
					errNo = ErrorNo.Abort;
				} else {
					// Enum values are written as their integer codes.
					writer.WriteElementString("excelFileType", ((int)excelFileType).ToString());
					writer.WriteElementString("reportQuality", pdfQuality.ToString());
					writer.WriteStartElement("ReportInfoList");
					writer.WriteAttributeString("Count", reportCount.ToString());
					for(int i=0; i<reportCount; i++){
						WriteXmlReportInfo(writer, ReportInfo[i]);
					}
					writer.WriteEndElement();
					int viewCount = ViewData.Count;
					writer.WriteStartElement("ViewDataList");
					writer.WriteAttributeString("Count", viewCount.ToString());
					for(int i=0; i<viewCount; i++){
						WriteXmlViewData(writer, ViewData[i]);
					}
					writer.WriteEndElement();
				}
				// Closes the root element and flushes. The writer is closed only on the success
				// path.
				writer.WriteEndElement();
				writer.Close();
			} catch{
				// Any failure, including a null field reached by the writers below, is reported as
				// Abort.
				errNo = ErrorNo.Abort;
			}
			return errNo;
		}

		/// <summary>
		/// Element names match the ReportInfo fields one for one; booleans are written with
		/// bool.ToString.
		/// </summary>
		private void WriteXmlReportInfo(XmlWriter writer, ReportInfo ri){
			writer.WriteStartElement("ReportInfo");
			
			writer.WriteElementString("fileName", ri.fileName);
			writer.WriteElementString("sheetName", ri.sheetName);
			writer.WriteElementString("pageInfo", ri.pageInfo);
			writer.WriteElementString("pageCount", ri.pageCount.ToString());
			writer.WriteElementString("realPageCount", ri.realPageCount.ToString());
			writer.WriteElementString("offset", ri.offset.ToString());
			writer.WriteElementString("size", ri.size.ToString());
			writer.WriteElementString("isSaved", ri.isSaved.ToString());
			writer.WriteElementString("isReload", ri.isReload.ToString());

			writer.WriteEndElement();
		}

		/// <summary>
		/// Writes one ViewData. The arrays cellWidth, cellHeight, formatArray, widthOrg and
		/// heightOrg, the paper info and the lists are read directly, so they must all be set
		/// before export. The text of shapes and cells is read back from the work stream at the
		/// end.
		/// </summary>
		private void WriteXmlViewData(XmlWriter writer, ViewData vd){
			int count = 0;
			writer.WriteStartElement("ViewData");

			writer.WriteElementString("scale", vd.scale.ToString());
			writer.WriteElementString("paperKind", vd.paperKind.ToString());
			WriteXmlPaperInfo(writer, "paperInfo", vd.paperInfo);
			writer.WriteElementString("orientation", vd.orientation.ToString());
			writer.WriteElementString("resolution", vd.resolution.ToString());
			writer.WriteElementString("attrCount", vd.attrCount.ToString());
			writer.WriteElementString("fontCount", vd.fontCount.ToString());
			writer.WriteElementString("headerMargin", vd.headerMargin.ToString());
			writer.WriteElementString("footerMargin", vd.footerMargin.ToString());
			writer.WriteElementString("paperWidth", vd.paperWidth.ToString());
			writer.WriteElementString("paperHeight", vd.paperHeight.ToString());
			writer.WriteElementString("pageRectCount", vd.pageRectCount.ToString());
			writer.WriteElementString("dataCount", vd.dataCount.ToString());
			WriteXmlRectangle(writer, "marginArea", vd.marginArea);
			writer.WriteElementString("sheetName", vd.sheetName);

			// Each array is written with a Count attribute followed by one element per item.
			count = vd.cellWidth.Length;
			writer.WriteStartElement("cellWidthArray");
			writer.WriteAttributeString("Count", count.ToString());
			for(int i=0; i<=vd.cellWidth.Length-1; i++){
				writer.WriteElementString("cellWidth", vd.cellWidth[i].ToString());
			}
			writer.WriteEndElement();

			count = vd.cellHeight.Length;
			writer.WriteStartElement("cellHeightArray");
			writer.WriteAttributeString("Count", count.ToString());
			for(int i=0; i<=vd.cellHeight.Length-1; i++){
				writer.WriteElementString("cellHeight", vd.cellHeight[i].ToString());
			}
			writer.WriteEndElement();

			writer.WriteStartElement("pageRectList");
			for(int i=0; i<=vd.pageRect.Count-1; i++){
				WriteXmlRectangle(writer, "pageRect", vd.pageRect[i]);
			}
			writer.WriteEndElement();

			writer.WriteStartElement("cellDataList");
			for(int i=0; i<=vd.cellData.Count-1; i++){
				WriteXmlCellData(writer, "cellData", vd.cellData[i]);
			}
			writer.WriteEndElement();

			writer.WriteStartElement("attrInfoList");
			for(int i=0; i<=vd.attrInfo.Count-1; i++){
				WriteXmlCellAttrInfo(writer, "attrInfo", vd.attrInfo[i]);
			}
			writer.WriteEndElement();
			
			writer.WriteStartElement("fontInfoList");
			for(int i=0; i<=vd.fontInfo.Count-1; i++){
				WriteXmlFontInfo(writer, "fontInfo", vd.fontInfo[i]);
			}
			writer.WriteEndElement();

			count = vd.formatArray.Length;
			writer.WriteStartElement("formatArrayArray");
			writer.WriteAttributeString("Count", count.ToString());
			for(int i=0; i<=vd.formatArray.Length-1; i++){
				// Missing format strings are written as empty elements.
				writer.WriteElementString("formatArray", vd.formatArray[i] == null ? "" : vd.formatArray[i].ToString());
			}
			writer.WriteEndElement();
			
			writer.WriteElementString("headerString", vd.headerString);
			writer.WriteElementString("footerString", vd.footerString);
			writer.WriteElementString("area", vd.area);
			writer.WriteElementString("defFontName", vd.defFontName.ToString());
			writer.WriteElementString("defFontPoint", vd.defFontPoint.ToString());
			writer.WriteElementString("defFontColor", vd.defFontColor.ToString());
			writer.WriteElementString("defFontStyle", vd.defFontStyle.ToString());
			writer.WriteElementString("defFontULine", vd.defFontULine.ToString());

			WriteXmlRectangle(writer, "marginOrg", vd.marginOrg);
			writer.WriteElementString("headerOrg", vd.headerOrg.ToString());
			writer.WriteElementString("footerOrg", vd.footerOrg.ToString());
			writer.WriteElementString("paperWidthOrg", vd.paperWidthOrg.ToString());
			writer.WriteElementString("paperHeightOrg", vd.paperHeightOrg.ToString());

			count = vd.widthOrg.Length;
			writer.WriteStartElement("widthOrgArray");
			writer.WriteAttributeString("Count", count.ToString());
			for(int i=0; i<=vd.widthOrg.Length-1; i++){
				writer.WriteElementString("widthOrg", vd.widthOrg[i].ToString());
			}
			writer.WriteEndElement();

			count = vd.heightOrg.Length;
			writer.WriteStartElement("heightOrgArray");
			writer.WriteAttributeString("Count", count.ToString());
			for(int i=0; i<=vd.heightOrg.Length-1; i++){
				writer.WriteElementString("heightOrg", vd.heightOrg[i].ToString());
			}
			writer.WriteEndElement();

			writer.WriteElementString("paperName", vd.paperName.ToString());
			writer.WriteElementString("userPaper", vd.userPaper.ToString());

			writer.WriteStartElement("breakVList");
			for(int i=0; i<=vd.breakV.Count-1; i++){
				writer.WriteElementString("breakV", vd.breakV[i].ToString());
			}
			writer.WriteEndElement();

			writer.WriteStartElement("breakHList");
			for(int i=0; i<=vd.breakH.Count-1; i++){
				writer.WriteElementString("breakH", vd.breakH[i].ToString());
			}
			writer.WriteEndElement();

			writer.WriteStartElement("shapeInfoList");
			for(int i=0; i<=vd.shapeInfo.Count-1; i++){
				WriteXmlShapeInfo(writer, "shapeInfo", vd.shapeInfo[i]);
			}
			writer.WriteEndElement();

			writer.WriteElementString("shapeCount", vd.shapeCount.ToString());
			writer.WriteElementString("order", vd.order.ToString());
			writer.WriteElementString("center", vd.center.ToString());
			WriteXmlPoint(writer, "offset", vd.offset);
			writer.WriteElementString("setPage", vd.setPage.ToString());
			writer.WriteElementString("isComplete", vd.isComplete.ToString());
			writer.WriteElementString("isVisible", vd.isVisible.ToString());
			writer.WriteElementString("isDspZeros", vd.isDspZeros.ToString());

			// Both text lists seek around in the work stream. Any later append must seek to the
			// end first, as the record writers do.
			WriteXmlShepeTextInfoList(writer, vd);
			WriteXmlCellTextInfoList(writer, vd);

			writer.WriteEndElement();
		}

		/// <summary>
		/// Line, fill, text and object parts come first, followed by the scalar fields and both
		/// rectangles.
		/// </summary>
		private static void WriteXmlShapeInfo(XmlWriter writer, string element, ShapeInfo si){
			writer.WriteStartElement(element);

			WriteXmlShapeLine(writer, "shapeLine", si.shapeLine);
			WriteXmlShapeFill(writer, "shapeFill", si.shapeFill);
			WriteXmlShapeText(writer, "shapeText", si.shapeText);
			WriteXmlShapeObject(writer, "shapeObject", si.shapeObject);

			writer.WriteElementString("shapeType", si.shapeType.ToString());
			writer.WriteElementString("angle", si.angle.ToString());
			writer.WriteElementString("yellowPoint1", si.yellowPoint1.ToString());
			writer.WriteElementString("yellowPoint2", si.yellowPoint2.ToString());
			WriteXmlRectangle(writer, "rect", si.rect);
			WriteXmlRectangle(writer, "rectRelative", si.rectRelative);
			WriteXmlImage(writer, "image", si.image, si.imageType);
			writer.WriteElementString("flipH", si.flipH.ToString());
			writer.WriteElementString("flipV", si.flipV.ToString());
			writer.WriteElementString("drawType", si.drawType.ToString());

			writer.WriteEndElement();
		}

		/// <summary>
		/// The OLE image is always decoded as a Metafile.
		/// </summary>
		private static void WriteXmlShapeObject(XmlWriter writer, string element, ShapeObject so){
			writer.WriteStartElement(element);

			writer.WriteElementString("pos", so.pos.ToString());
			writer.WriteElementString("handle", so.handle.ToString());
			WriteXmlImage(writer, "oleImage", so.oleImage, typeof(System.Drawing.Imaging.Metafile));

			writer.WriteEndElement();
		}

		private static void WriteXmlShapeText(XmlWriter writer, string element, ShapeText st){
			writer.WriteStartElement(element);

			writer.WriteElementString("alcH", st.alcH.ToString());
			writer.WriteElementString("alcV", st.alcV.ToString());
			writer.WriteElementString("alcO97", st.alcO97.ToString());
			writer.WriteElementString("space", st.space.ToString());
			writer.WriteElementString("pos", st.pos.ToString());
			WriteXmlRectangle(writer, "margin", st.margin);

			writer.WriteEndElement();
		}

		/// <summary>
		/// Colours are written as signed ARGB integers from Color.ToArgb.
		/// </summary>
		private static void WriteXmlShapeFill(XmlWriter writer, string element, ShapeFill sf){
			writer.WriteStartElement(element);

			writer.WriteElementString("style", sf.style.ToString());
			writer.WriteElementString("foreColor", sf.foreColor.ToArgb().ToString());
			writer.WriteElementString("backColor", sf.backColor.ToArgb().ToString());

			writer.WriteEndElement();
		}

		private static void WriteXmlShapeLine(XmlWriter writer, string element, ShapeLine sl){
			writer.WriteStartElement(element);

			writer.WriteElementString("width", sl.width.ToString());
			writer.WriteElementString("style", sl.style.ToString());
			writer.WriteElementString("foreColor", sl.foreColor.ToArgb().ToString());
			writer.WriteElementString("backColor", sl.backColor.ToArgb().ToString());
			writer.WriteElementString("arrowStyleS", sl.arrowStyleS.ToString());
			writer.WriteElementString("arrowSizeS", sl.arrowSizeS.ToString());
			writer.WriteElementString("arrowStyleE", sl.arrowStyleE.ToString());
			writer.WriteElementString("arrowSizeE", sl.arrowSizeE.ToString());

			writer.WriteEndElement();
		}
		
		/// <summary>
		/// Writes the PaperInfo built by SetPaperSizeCommon.
		/// </summary>
		private static void WriteXmlPaperInfo(XmlWriter writer, string element, PaperInfo pi){
			writer.WriteStartElement(element);

			writer.WriteElementString("Kind", pi.Kind.ToString());
			writer.WriteElementString("PaperName", pi.PaperName);
			writer.WriteElementString("Width", pi.Width.ToString());
			writer.WriteElementString("Height", pi.Height.ToString());

			writer.WriteEndElement();
		}

		private static void WriteXmlFontInfo(XmlWriter writer, string element, FontInfo fi){
			writer.WriteStartElement(element);
			
			writer.WriteElementString("fontName", fi.fontName.ToString());
			writer.WriteElementString("fontPoint", fi.fontPoint.ToString());
			writer.WriteElementString("fontColor", fi.fontColor.ToString());
			writer.WriteElementString("fontStyle", fi.fontStyle.ToString());
			writer.WriteElementString("fontULine", fi.fontULine.ToString());

			writer.WriteEndElement();
		}

		/// <summary>
		/// The element names are short codes that do not match the field names. For example, alc is
		/// written as alcH, fWrap as alcK, and the dg and icv border fields as s and p prefixes.
		/// </summary>
		private static void WriteXmlCellAttrInfo(XmlWriter writer, string element, CellAttrInfo cai){
			writer.WriteStartElement(element);
			
			writer.WriteElementString("FntNo", cai.ifnt.ToString());
			writer.WriteElementString("FmtNo", cai.ifmt.ToString());
			writer.WriteElementString("alcH", cai.alc.ToString());
			writer.WriteElementString("alcK", cai.fWrap.ToString());
			writer.WriteElementString("alcV", cai.alcV.ToString());
			writer.WriteElementString("alcO", cai.alcO.ToString());
			writer.WriteElementString("sTop", cai.dgTop.ToString());
			writer.WriteElementString("sBtm", cai.dgBottom.ToString());
			writer.WriteElementString("sLft", cai.dgLeft.ToString());
			writer.WriteElementString("sRit", cai.dgRight.ToString());
			writer.WriteElementString("pTop", cai.icvTop.ToString());
			writer.WriteElementString("pBtm", cai.icvBottom.ToString());
			writer.WriteElementString("pLft", cai.icvLeft.ToString());
			writer.WriteElementString("pRit", cai.icvRight.ToString());
			writer.WriteElementString("fPat", cai.fls.ToString());
			writer.WriteElementString("fPatFG", cai.icvFore.ToString());
			writer.WriteElementString("fPatBG", cai.icvBack.ToString());
			writer.WriteElementString("fSFit", cai.fShrinkToFit.ToString());
			writer.WriteElementString("fMCell", cai.fMergeCell.ToString());
			writer.WriteElementString("sgDiag", cai.grbitDiag.ToString());
			writer.WriteElementString("sDiag", cai.dgDiag.ToString());
			writer.WriteElementString("pDiag", cai.icvDiag.ToString());
			writer.WriteElementString("sIdnt", cai.cIndent.ToString());
			writer.WriteElementString("alcO97", cai.trot.ToString());
			writer.WriteElementString("Locked", cai.fLocked.ToString());
			writer.WriteElementString("Hidden", cai.fHidden.ToString());

			writer.WriteEndElement();
		}
		
		/// <summary>
		/// start and end use the generic rectangle layout, even though start holds start and end
		/// cells rather than a size.
		/// </summary>
		private static void WriteXmlCellData(XmlWriter writer, string element, CellData cd){
			writer.WriteStartElement(element);

			WriteXmlRectangle(writer, "start", cd.start);
			WriteXmlRectangle(writer, "end", cd.end);
			writer.WriteElementString("pos", cd.pos.ToString());
			
			writer.WriteEndElement();
		}

		/// <summary>
		/// Writes the text runs of every shape, in vd.shapeInfo order, as one list per shape.
		/// </summary>
		private void WriteXmlShepeTextInfoList(XmlWriter writer, ViewData vd){
			writer.WriteStartElement("shepeTextInfoList");
			int count = vd.shapeInfo.Count;
			writer.WriteAttributeString("Count", count.ToString());
			for(int i=0; i<count; i++){
				writer.WriteStartElement("shepeTextInfo");
				writer.WriteStartElement("textInfoList");
				// A pos of -1 is written as an empty list. Any other value is treated as the
				// offset of a TextInfo block.
				if(vd.shapeInfo[i].shapeText.pos == -1){
					writer.WriteAttributeString("Count", "0");
				} else {
					// The block starts with its count, which GetTextInfoCount reads before the
					// runs themselves are read.
					Seek(vd.shapeInfo[i].shapeText.pos,SeekOrigin.Begin);
					int tcount = GetTextInfoCount();
					writer.WriteAttributeString("Count", tcount.ToString());
					TextInfo[] textInfoArr = new TextInfo[tcount];
					ReadTextInfo(textInfoArr);
					for(int j=0; j<tcount; j++){
						WriteXmlTextInfo(writer, textInfoArr[j]);
					}
				}
				writer.WriteEndElement();
				writer.WriteEndElement();
			}
			writer.WriteEndElement();
		}
		
		/// <summary>
		/// Walks every cell record by its stored offset, reading the same layout the record writers
		/// produced.
		/// </summary>
		private void WriteXmlCellTextInfoList(XmlWriter writer, ViewData vd){
			int count = vd.cellData.Count; // シート内データ(属性) 件数
			int cellAttrInfoIndex=0;	// 属性保存バッファ
			int tic=0;		//テキストデータ保存配列カウント
			writer.WriteStartElement("cellTextInfoList");
			writer.WriteAttributeString("Count", count.ToString());
			for(int i=0; i<count; i++){
				CellData cd = vd.cellData[i]; // 属性
				writer.WriteStartElement("cellTextInfo");
				// The first int of each record is the attribute index, exported as xfno.
				Seek(cd.pos, SeekOrigin.Begin);
				Read(ref cellAttrInfoIndex);
				writer.WriteElementString("xfno",cellAttrInfoIndex.ToString());
				// The second int is the text length, and 0 means no text block follows.
				Read(ref tic); // 文字列数を取得
				writer.WriteStartElement("textInfoList");
				if(tic == 0){
					writer.WriteAttributeString("Count", "0");
				} else {
					// The block's own count, not the text length, sizes the array of runs.
					int csCount = GetTextInfoCount(); // 文字列配列数
					writer.WriteAttributeString("Count", csCount.ToString());
					//配列を初期化しないと、ReadTextInfo時にエラーとなってしまう。
					TextInfo[] textInfoArr = new TextInfo[csCount];
					for(int j=0;j<csCount;j++){
						textInfoArr[j] = new TextInfo();
					}
					ReadTextInfo(textInfoArr); // 文字列取得
					for(int j=0; j<csCount; j++){
						WriteXmlTextInfo(writer, textInfoArr[j]);
					}
				}
				writer.WriteEndElement();
				writer.WriteEndElement();
			}
			writer.WriteEndElement();
		}

		/// <summary>
		/// A null entry is exported as TextInfo.Blank, so every list element still has all its
		/// fields.
		/// </summary>
		private static void WriteXmlTextInfo(XmlWriter writer, TextInfo textinfo){
			TextInfo textInfo;
			if(textinfo != null){
				textInfo = textinfo;
			} else {
				textInfo = TextInfo.Blank;
			}
			writer.WriteStartElement("textInfo");
			
			writer.WriteElementString("type", textInfo.type.ToString());
			writer.WriteElementString("fontName", textInfo.fontName.ToString());
			writer.WriteElementString("fontPoint", textInfo.fontPoint.ToString());
			writer.WriteElementString("fontColor", textInfo.fontColor.ToString());
			writer.WriteElementString("fontStyle", textInfo.fontStyle.ToString());
			writer.WriteElementString("isEmpty", textInfo.isEmpty.ToString());
			writer.WriteElementString("textColor", textInfo.textColor.ToArgb().ToString());
			writer.WriteElementString("fontULine", textInfo.fontULine.ToString());
			writer.WriteElementString("text", textInfo.text);

			writer.WriteEndElement();
		}

		/// <summary>
		/// Shared by every rectangle export; the fields are written as X, Y, Width and Height
		/// whatever they mean in context.
		/// </summary>
		private static void WriteXmlRectangle(XmlWriter writer, string element, Rectangle rect){
			writer.WriteStartElement(element);
			
			writer.WriteElementString("X", rect.X.ToString());
			writer.WriteElementString("Y", rect.Y.ToString());
			writer.WriteElementString("Width", rect.Width.ToString());
			writer.WriteElementString("Height", rect.Height.ToString());
			
			writer.WriteEndElement();
		}

		private static void WriteXmlPoint(XmlWriter writer, string element, Point pt){
			writer.WriteStartElement(element);

			writer.WriteElementString("X", pt.X.ToString());
			writer.WriteElementString("Y", pt.Y.ToString());
			
			writer.WriteEndElement();
		}

		/// <summary>
		/// Decodes the stored bytes through ImageBinary using the given type, re-encodes them with
		/// ImageConverter, and writes Base64. When the re-encoded bytes are empty the element is
		/// written empty.
		/// </summary>
		private static void WriteXmlImage(XmlWriter writer, string element, byte[] imageBinary, Type imageType){
			ImageBinary imgbin = new ImageBinary(imageBinary, imageType);
			Image img = imgbin.ReadImage();
			ImageConverter converter = new ImageConverter();
			byte[] bin = (byte[])converter.ConvertTo(img, typeof(byte[]));
			string cstr = "";
            if (bin.Length != 0){
				cstr = Convert.ToBase64String(bin);
			}
			writer.WriteElementString(element, cstr);
		}

		/// <summary>
		/// Orders range names for formula substitution. Non-null names come before null, longer
		/// names come first, and names of equal length sort in descending ordinal order. Example:
		/// "A", "Total", "Tax" sorts to "Total", "Tax", "A", and "AB", "AC" sorts to "AC", "AB".
		/// </summary>
		private class NameComparer : IComparer<String>{
			public int Compare(String item1, String item2) {
				// Two nulls compare equal. Otherwise the non-null name is placed first.
				if((item1 == null) || (item2 == null)) {
					if(item1 != null) return -1;
					else if(item2 != null) return 1;
					return 0;
				}
				// A positive result when item2 is longer puts longer names first.
				if(item1.Length != item2.Length) {
					return item2.Length - item1.Length;
				}
				// The arguments are swapped, which reverses ordinal order.
				return String.Compare(item2, item1, StringComparison.Ordinal);
			}
		}
		#endregion
	}
}
