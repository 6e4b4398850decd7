/*
 * Drives Excel through the ExcelApplication wrapper to save, merge and print the workbooks that a
 * Document's reports were written to. The in-place saves (Save, SheetReportSave, BookReportSave)
 * open a report workbook, recalculate it, export each embedded chart as a PNG into the matching
 * ViewData shape entries, and save it. The SaveAs paths build one combined workbook: a scratch
 * sheet comes first, every report's sheet is copied in, duplicate sheet names are fixed, the
 * scratch sheet is deleted and the book is saved under a new name. PrintOut maps a page-range
 * string onto each report's sheet pages and prints them one page at a time with renumbered headers
 * and footers. The Sheet-mode paths share the cached workbooks/workbook fields, which stay open
 * across calls until Clear or Dispose releases them, and a Document must be supplied before any
 * save or print call.
 */
namespace JalvoRia.VBReport
{
    using System;
    using System.Collections;
    using System.Drawing;
    using System.Windows.Forms;
    using System.IO;
    using System.Collections.Generic;
    using System.Threading;
    
    /// <summary>
    /// Dispose releases the cached workbook and then disposes the Excel application wrapper.
    /// </summary>
    public class ExcelAutomation : IDisposable
    {
        
        /// <summary>
        /// Set once by Dispose(bool), so a second Dispose call does nothing.
        /// </summary>
        protected bool disposed = false;

        /// <summary>
        /// Created by every constructor and used by all Excel operations; Dispose disposes it and
        /// sets it to null, after which IsValid returns false.
        /// </summary>
        private ExcelApplication excelApplication = null;
        /// <summary>
        /// Workbook collection and open workbook cached by Save(string), SheetReportSave and
        /// SheetReportPrintOut. Each is opened only while null, so repeated calls reuse the same
        /// open book until Clear resets both.
        /// </summary>
        private Workbooks workbooks = null;
        private Workbook workbook = null;
        /// <summary>
        /// Report source for every save and print path; it stays null with the parameterless
        /// constructor until the Document setter is used, and the save and print methods
        /// dereference it.
        /// </summary>
        private Document document = null;

        /// <summary>
        /// Handlers return true to request cancellation; the return value is copied into the event
        /// args' Stop flag.
        /// </summary>
        public delegate bool AutomationProgressEventHandler(object sender, AutomationProgressEventArgs e);
        public event AutomationProgressEventHandler AutomationProgress = null;

        /// <summary>
        /// With several handlers attached, a multicast delegate yields only the last handler's
        /// return value, so only that handler decides Stop; with no handler, Stop keeps the value
        /// the args were built with.
        /// </summary>
        protected virtual void OnAutomationProgress(AutomationProgressEventArgs e)
        {
            if (this.AutomationProgress != null)
            {
                e.Stop = this.AutomationProgress(this, e);
            }
        }

        public ExcelAutomation()
        {
            this.excelApplication = new ExcelApplication(); 
        }

        public ExcelAutomation(Document document)
        {
            this.excelApplication = new ExcelApplication(); 

            this.document = document;
        }

        /// <summary>
        /// useTwoExcelTasks is passed unchanged to the ExcelApplication constructor.
        /// </summary>
        public ExcelAutomation(Document document, bool useTwoExcelTasks)
        {
            this.excelApplication = new ExcelApplication(useTwoExcelTasks);

            this.document = document;
        }

        /// <summary>
        /// Write-only; attaches a Document after construction, replacing any earlier one.
        /// </summary>
        public Document Document
        {
            set
            {
                document = value;
            }
        }

        /// <summary>
        /// マシンにInstallされているか？
        /// </summary>
        public static bool IsInstalled
        {
            get
            {
                // Tries the version-independent ProgID first, then versioned ProgIDs from 16 down
                // to 8, stopping at the first that resolves. Type.GetTypeFromProgID returns null
                // for an unregistered ProgID and any exception is swallowed, so a missing Excel
                // yields false rather than an error.
                System.Type x1ApplicationType = null;
                try
                {
                    x1ApplicationType = System.Type.GetTypeFromProgID("Excel.Application");
                }
                catch
                {
                }

                if (x1ApplicationType == null)
                {
                    // Example: with only Excel.Application.14 registered, the loop tests 16 and
                    // 15, then finds 14 and breaks.
                    for (int i = 16; i >= 8; i--)
                    {
                        try
                        {
                            x1ApplicationType = System.Type.GetTypeFromProgID("Excel.Application." + i.ToString());
                        }
                        catch
                        {
                        }
                        if (x1ApplicationType != null)
                            break;
                    }
                }

                return (x1ApplicationType != null);
            }
        }

        /// <summary>
        /// Excel2007ではExcel97/2000/2003フォーマットでは保存出来ない為
        /// Excel2007以上のフォーマットで保存を行う
        /// </summary>
        public ErrorNo Save(string fileName)
        {
            // Every public save entry repeats these two checks and returns ExcelNotInstalled when
            // either the ProgID lookup or the wrapper's IsValid fails.
            if (!IsInstalled) return ErrorNo.ExcelNotInstalled;
            if (!this.excelApplication.IsValid) return ErrorNo.ExcelNotInstalled;

            // The current default save format is remembered and is put back after the workbook has
            // been saved.
            FileFormat fileFormat = excelApplication.DefaultSaveFormat;
            if (fileFormat != FileFormat.OpenXMLWorkbook)
            {
                excelApplication.DefaultSaveFormat = FileFormat.OpenXMLWorkbook;
            }
           
            // Reuses the cached collection and workbook when an earlier call left them open;
            // fileName is used only when no workbook is cached yet, so a later call with another
            // name still saves the first book.
            if (this.workbooks == null)
                this.workbooks = this.excelApplication.Workbooks();

            if (this.workbooks == null)
                return ErrorNo.ExcelCannotWrite;

            if (this.workbook == null)
                this.workbook = this.workbooks.Open(fileName);

            if (this.workbook == null)
                return ErrorNo.ExcelCannotWrite;

            // Forces a full recalculation before the sheet is selected and the book saved, so
            // stored formula results are current.
            this.excelApplication.CalculateFull();
            // DefaultSheet is clamped to the report count; for example DefaultSheet 5 with 3
            // reports selects sheet 3. It is used directly as the Worksheets index here, while the
            // Book SaveAs paths add 1 because their scratch sheet sits at position 1.
            int ds = this.document.Automation.DefaultSheet;
            if (ds > this.document.ReportInfo.Count)
                ds = this.document.ReportInfo.Count;
            Worksheet sht = this.workbook.Worksheets(ds);
            sht.Select(true);
            // GetCellPos returns a zero-based column in X and row in Y, so both are incremented
            // for Cells, which takes the row first; for example "C5" gives (2,4) and Cells(5,3).
            Point cell = this.GetCellPos(this.document.Automation.DefaultCell);
            sht.Cells(cell.Y + 1, cell.X + 1).Activate();
            this.workbook.Save();

            if (fileFormat != FileFormat.OpenXMLWorkbook)
            {
                excelApplication.DefaultSaveFormat = fileFormat;
            }

            // 0 is the success value of ErrorNo throughout this class.
            return 0;
        }

        public ErrorNo Save()
        {
            ErrorNo errNo = 0;
            // Pairs ViewData[i] with ReportInfo[i] by index, so ReportInfo needs at least as many
            // entries as ViewData. The first non-zero result stops the loop and is returned, and
            // an empty ViewData list returns 0.
            for (int i = 0; i < this.document.ViewData.Count; i++)
            {
                ReportInfo reportInfo = this.document.ReportInfo[i];
                ViewData viewData = this.document.ViewData[i];
                errNo = Save(reportInfo.fileName, viewData);
                if (errNo != 0) return errNo;
            }

            return errNo;
        }

        public ErrorNo Save(string fileName,ViewData viewData)
        {
            if (!IsInstalled) return ErrorNo.ExcelNotInstalled;
            if (!this.excelApplication.IsValid) return ErrorNo.ExcelNotInstalled;

            // Report modes other than Sheet and Book fall through and return success without
            // saving anything.
            switch (document.ReportMode)
            {
                case ReportMode.Sheet:
                    return SheetReportSave(fileName, viewData);
                case ReportMode.Book:
                    return BookReportSave(fileName, viewData);
            }
            return 0;
        }

        /// <summary>
        /// Excel2007ではExcel97/2000/2003フォーマットでは保存出来ない為
        /// Excel2007以上のフォーマットで保存を行う
        /// </summary>
        public ErrorNo SheetReportSave(string fileName, ViewData viewData)
        {
            if (!IsInstalled) return ErrorNo.ExcelNotInstalled;
            if (!this.excelApplication.IsValid) return ErrorNo.ExcelNotInstalled;

            FileFormat fileFormat = excelApplication.DefaultSaveFormat;
            if (fileFormat != FileFormat.OpenXMLWorkbook)
            {
                excelApplication.DefaultSaveFormat = FileFormat.OpenXMLWorkbook;
            }

            if (this.workbooks == null)
                this.workbooks = this.excelApplication.Workbooks();

            if (this.workbooks == null)
                return ErrorNo.ExcelCannotWrite;

            // isOpen records whether this call opened the book; only then is it saved at the end,
            // and a book already cached by an earlier call is left unsaved here.
            bool isOpen = false;
            if (this.workbook == null)
            {
                this.workbook = this.workbooks.Open(fileName);
                if (this.workbook == null)
                    return ErrorNo.ExcelCannotWrite;
                isOpen = true;
            }

            this.excelApplication.CalculateFull();
            // cnt2 is a cursor into viewData.shapeInfo that persists across charts, so charts are
            // matched to shape entries in order and an entry behind the cursor is never revisited.
            int cnt2 = 0;
            Worksheet sht = this.workbook.Worksheets(viewData.sheetName);
            sht.Select(true);
            // The active cell and the zoom are captured before the loop; zoom is forced to 100
            // while the charts are exported and put back after the loop.
            Point cell = this.excelApplication.ActiveCellAddress;
            double zoom = this.excelApplication.ActiveWindowZoom;
            this.excelApplication.ActiveWindowZoom = 100;
            int chartCount = sht.ChartObjects().Count;
            // ChartObjects is indexed from 1 here.
            for (int i = 1; i <= chartCount; i++)
            {
                ChartObject chartObject = sht.ChartObjects(i);
                Chart chart = chartObject.Chart;
                double left = chartObject.Left;
                double top = chartObject.Top;
                double width = chartObject.Width;
                double height = chartObject.Height;
                Point tl = chartObject.TopLeftCell;
                // Activates the chart's top-left cell (a zero-based point, hence the +1) before
                // exporting; afterwards the cell captured before the loop is activated again.
                sht.Cells(tl.Y + 1, tl.X + 1).Activate();
                // Temporary PNGs go to the document's TemporaryPath, or to the system temp folder
                // when that is empty. Each file is deleted at the end of its iteration or when the
                // chart is skipped.
                string tempPath = Document.TemporaryPath;
                if (String.IsNullOrEmpty(tempPath))
                    tempPath = Path.GetTempPath();
                string tempFileName = "";
                Tools.GetRandomFileName(tempPath, "", "png", out tempFileName);
                chart.Export(tempFileName, "PNG", false);
                sht.Cells(cell.X, cell.Y).Activate();
                ShapeInfo shapeInfo = new ShapeInfo();
                shapeInfo.graphImage = File.ReadAllBytes(tempFileName);
                shapeInfo.imageType = typeof(System.Drawing.Image);
                // An empty export falls back to copying the chart area through the clipboard: a
                // "PNG" clipboard stream is decoded and re-saved, otherwise a Bitmap is taken, and
                // a null result skips the chart via continue. Any exception, including the one
                // WinForms Clipboard throws on a non-STA thread, is swallowed and leaves
                // graphImage empty, so the chart is not recorded.
                if (shapeInfo.graphImage.Length == 0)
                {
                    try
                    {
                        ChartArea chartArea = chart.ChartArea;
                        System.Windows.Forms.Clipboard.Clear();
                        chartArea.Copy();
                        IDataObject iDataObject = System.Windows.Forms.Clipboard.GetDataObject();
                        if (iDataObject.GetDataPresent("PNG"))
                        {
                            System.IO.MemoryStream ms = (System.IO.MemoryStream)iDataObject.GetData("PNG");
                            if (ms == null)
                            {
                                File.Delete(tempFileName);
                                continue;
                            }
                            System.Drawing.Image reImage = System.Drawing.Image.FromStream(ms);
                            reImage.Save(tempFileName);
                        }
                        else
                        {
                            System.Drawing.Bitmap bitmap = iDataObject.GetData(typeof(System.Drawing.Bitmap)) as System.Drawing.Bitmap;
                            if (bitmap == null)
                            {
                                File.Delete(tempFileName);
                                continue;
                            }
                            bitmap.Save(tempFileName);
                        }
                        shapeInfo.graphImage = File.ReadAllBytes(tempFileName);
                        System.Windows.Forms.Clipboard.Clear();
                    }
                    catch
                    {
                    }
                }
                // graphArea scales the chart's position and size by 96/72; for example a chart 144
                // wide at left 36 gives width 192 and x 48.
                shapeInfo.graphArea = new Rectangle((int)(left * 96 / 72), (int)(top * 96 / 72), 
                    (int)(width * 96 / 72), (int)(height * 96 / 72));
                // rect is built from the top-left cell and the bottom-right cell cast to Size, so
                // its Width and Height hold the bottom-right cell's column and row, not a span.
                // Matching therefore compares both corner cells.
                Point br = chartObject.BottomRightCell;
                shapeInfo.rect = new Rectangle(tl, (Size)br);
                // A chart name of the form "<sheet> <name>" loses the sheet prefix, compared
                // case-insensitively over sheetName.Length + 1 characters; for example sheet
                // "Sales" and chart "sales Chart 1" give "Chart 1".
                string shapeName = chart.Name;
                if (!string.IsNullOrEmpty(viewData.sheetName) && string.Compare(viewData.sheetName + " ", 0, shapeName, 0, viewData.sheetName.Length + 1, true) == 0)
                {
                    shapeName = shapeName.Substring(viewData.sheetName.Length + 1);
                }
              
                // Charts whose image stayed empty are neither matched nor added.
                if (shapeInfo.graphImage.Length != 0)
                {
                    // Scans forward from the cursor for an entry with drawType 5 and shapeType 0
                    // whose corner cells equal this chart's and whose name is empty or equals the
                    // trimmed chart name. The first hit is updated in place with the image, area
                    // and type, and the cursor moves past it.
                    for (; cnt2 < viewData.shapeCount; cnt2++)
                    {
                        ShapeInfo shapeInfo2 = viewData.shapeInfo[cnt2];
                        if (shapeInfo2.drawType == 5 && shapeInfo2.shapeType == 0)
                        {
                            if (shapeInfo2.rect == shapeInfo.rect)
                            {
                                if (string.IsNullOrEmpty(shapeInfo2.name) || shapeInfo2.name == shapeName)
                                {
                                    shapeInfo2.graphImage = shapeInfo.graphImage;
                                    shapeInfo2.graphArea = shapeInfo.graphArea;
                                    shapeInfo2.imageType = shapeInfo.imageType;
                                    shapeInfo = null;
                                    cnt2++;
                                    break;
                                }
                            }
                        }
                    }

                    // When the scan reaches the end without a match, the chart becomes a new entry
                    // and cnt2 is advanced along with shapeCount. From then on the scan has no
                    // entries left, so every later chart of the sheet is appended as well.
                    if (cnt2 >= viewData.shapeCount && shapeInfo != null)
                    {
                        viewData.shapeInfo.Add(shapeInfo);
                        viewData.shapeCount++;
                        cnt2++;
                    }
                }
                File.Delete(tempFileName);
            }
            // Restores the zoom captured before the loop.
            this.excelApplication.ActiveWindowZoom = zoom;
            if (isOpen)
                this.workbook.Save();

            if (fileFormat != FileFormat.OpenXMLWorkbook)
            {
                excelApplication.DefaultSaveFormat = fileFormat;
            }

            return 0;
        }

        /// <summary>
        /// Excel2007ではExcel97/2000/2003フォーマットでは保存出来ない為
        /// Excel2007以上のフォーマットで保存を行う
        /// </summary>
        public ErrorNo BookReportSave(string fileName, ViewData viewData)
        {
            if (!IsInstalled) return ErrorNo.ExcelNotInstalled;
            if (!this.excelApplication.IsValid) return ErrorNo.ExcelNotInstalled;

            FileFormat fileFormat = excelApplication.DefaultSaveFormat;
            if (fileFormat != FileFormat.OpenXMLWorkbook)
            {
                excelApplication.DefaultSaveFormat = FileFormat.OpenXMLWorkbook;
            }

            // Unlike SheetReportSave, this opens its own book from fileName regardless of the
            // cached fields, and saves, closes, removes and releases it at the end of the call.
            Workbooks books = this.excelApplication.Workbooks();
            if (books == null)
                return ErrorNo.ExcelCannotWrite;
            Workbook book = books.Open(fileName);
            if (book == null)
                return ErrorNo.ExcelCannotWrite;
            this.excelApplication.CalculateFull();
            int cnt2 = 0;
            // The sheet is looked up but not selected, so ActiveCellAddress below reads whatever
            // cell is active in the freshly opened book.
            Worksheet sht = book.Worksheets(viewData.sheetName);
            Point cell = this.excelApplication.ActiveCellAddress;
            double zoom = this.excelApplication.ActiveWindowZoom;
            this.excelApplication.ActiveWindowZoom = 100;
            int chartCount = sht.ChartObjects().Count;
            // Chart export and shape matching follow the same steps and the same in-order cursor
            // rule as SheetReportSave.
            for (int i = 1; i <= chartCount; i++)
            {
                ChartObject chartObject = sht.ChartObjects(i);
                Chart chart = chartObject.Chart;
                double left = chartObject.Left;
                double top = chartObject.Top;
                double width = chartObject.Width;
                double height = chartObject.Height;
                Point tl = chartObject.TopLeftCell;
                sht.Cells(tl.Y + 1, tl.X + 1).Activate();
                string tempPath = Document.TemporaryPath;
                if (String.IsNullOrEmpty(tempPath))
                    tempPath = Path.GetTempPath();
                string tempFileName = "";
                Tools.GetRandomFileName(tempPath, "", "png", out tempFileName);
                chart.Export(tempFileName, "PNG", false);
                sht.Cells(cell.X, cell.Y).Activate();
                ShapeInfo shapeInfo = new ShapeInfo();
                shapeInfo.graphImage = File.ReadAllBytes(tempFileName);
                shapeInfo.imageType = typeof(System.Drawing.Image);
                if (shapeInfo.graphImage.Length == 0)
                {
                    try
                    {
                        ChartArea chartArea = chart.ChartArea;
                        System.Windows.Forms.Clipboard.Clear();
                        chartArea.Copy();
                        IDataObject iDataObject = System.Windows.Forms.Clipboard.GetDataObject();
                        if (iDataObject.GetDataPresent("PNG"))
                        {
                            System.IO.MemoryStream ms = (System.IO.MemoryStream)iDataObject.GetData("PNG");
                            if (ms == null)
                            {
                                File.Delete(tempFileName);
                                continue;
                            }
                            System.Drawing.Image reImage = System.Drawing.Image.FromStream(ms);
                            reImage.Save(tempFileName);
                        }
                        else
                        {
                            System.Drawing.Bitmap bitmap = iDataObject.GetData(typeof(System.Drawing.Bitmap)) as System.Drawing.Bitmap;
                            if (bitmap == null)
                            {
                                File.Delete(tempFileName);
                                continue;
                            }
                            bitmap.Save(tempFileName);
                        }
                        shapeInfo.graphImage = File.ReadAllBytes(tempFileName);
                        System.Windows.Forms.Clipboard.Clear();
                    }
                    catch
                    {
                    }
                }
                shapeInfo.graphArea = new Rectangle((int)(left * 96 / 72), (int)(top * 96 / 72),
                    (int)(width * 96 / 72), (int)(height * 96 / 72));
                Point br = chartObject.BottomRightCell;
                shapeInfo.rect = new Rectangle(tl, (Size)br);
                string shapeName = chart.Name;
                if (!string.IsNullOrEmpty(viewData.sheetName) && string.Compare(viewData.sheetName + " ", 0, shapeName, 0, viewData.sheetName.Length + 1, true) == 0)
                {
                    shapeName = shapeName.Substring(viewData.sheetName.Length + 1);
                }
                if (shapeInfo.graphImage.Length != 0)
                {
                    for (; cnt2 < viewData.shapeCount; cnt2++)
                    {
                        ShapeInfo shapeInfo2 = viewData.shapeInfo[cnt2];
                        if (shapeInfo2.drawType == 5 && shapeInfo2.shapeType == 0)
                        {
                            if (shapeInfo2.rect == shapeInfo.rect)
                            {
                                if (string.IsNullOrEmpty(shapeInfo2.name) || shapeInfo2.name == shapeName)
                                {
                                    shapeInfo2.graphImage = shapeInfo.graphImage;
                                    shapeInfo2.graphArea = shapeInfo.graphArea;
                                    shapeInfo2.imageType = shapeInfo.imageType;
                                    shapeInfo = null;
                                    cnt2++;
                                    break;
                                }
                            }
                        }
                    }

                    if (cnt2 >= viewData.shapeCount && shapeInfo != null)
                    {
                        viewData.shapeInfo.Add(shapeInfo);
                        viewData.shapeCount++;
                        cnt2++;
                    }
                }
                File.Delete(tempFileName);
            }
            this.excelApplication.ActiveWindowZoom = zoom;
            // Saved first, then closed without saving again, removed from the collection and
            // released, in this order.
            book.Save();
            book.Close(false);
            books.Remove(book);
            book.Release();

            if (fileFormat != FileFormat.OpenXMLWorkbook)
            {
                excelApplication.DefaultSaveFormat = fileFormat;
            }

            return 0;
        }

        /// <summary>
        /// Loads an image from a file through a read-only FileStream that is closed before the
        /// image is returned.
        /// </summary>
        private static System.Drawing.Image CreateImage(string fileName)
        {
            System.IO.FileStream strType = new System.IO.FileStream(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read);
            System.Drawing.Image img = System.Drawing.Image.FromStream(strType);
            strType.Close();
            return img;
        }

        /// <summary>
        /// Ignores version and delegates to Save(fileName), so Sheet mode saves the cached or newly
        /// opened book in place rather than writing a converted copy.
        /// </summary>
        private ErrorNo SheetReportSaveAs2(string fileName, int version)
        {
            return Save(fileName);
        }

        /// <summary>
        /// Excel97以降のフォーマットで保存を行う
        /// </summary>
        public ErrorNo SaveAs(string fileName, int version)
        {
            if (!IsInstalled) return ErrorNo.ExcelNotInstalled;
            // Returns ExcelNotReady here, while the Save paths return ExcelNotInstalled for the
            // same condition.
            if (!this.excelApplication.IsValid) return ErrorNo.ExcelNotReady;
            // Version routing: Excel above 12 with a target of 2007 or later goes to SaveAs2;
            // Excel below 12 with such a target is refused; Excel exactly 12, or any target below
            // 2007, falls through to the mode dispatch. For example Excel 14 with 2010 uses
            // SaveAs2, and Excel 12 with 2007 in Book mode uses BookReportSaveAs.
            if (excelApplication.Version > 12 && version >= 2007)
                return SaveAs2(fileName, version);
            if (excelApplication.Version < 12 && version >= 2007)
                return ErrorNo.ExcelOldVersionNotSave;

            switch (document.ReportMode)
            {
                case ReportMode.Sheet:
                    return SheetReportSaveAs(fileName, version);
                case ReportMode.Book:
                    return BookReportSaveAs(fileName, version);
            }
            return 0;
        }

        /// <summary>
        /// version is unused; this is the same in-place save as SheetReportSaveAs2.
        /// </summary>
        private ErrorNo SheetReportSaveAs(string fileName, int version)
        {
            return Save(fileName);
        }

        /// <summary>
        /// Builds one workbook from all reports and saves it as fileName. The scratch first sheet
        /// must exist before the other sheets are deleted, because Excel will not remove a
        /// workbook's last sheet. Every exit goes through THEEND, which closes books, re-enables
        /// alerts, deletes the temporary copy and restores the save format.
        /// </summary>
        private ErrorNo BookReportSaveAs(string fileName, int version)
        {
            FileFormat fileFormat = excelApplication.DefaultSaveFormat;
            if (fileFormat != FileFormat.OpenXMLWorkbook)
            {
                excelApplication.DefaultSaveFormat = FileFormat.OpenXMLWorkbook;
            }

            bool isCanceled = false;
            ErrorNo errNo = 0;

            // Alerts stay off for the whole build, so sheet deletes and SaveAs overwrites raise no
            // prompts; THEEND turns them back on.
            excelApplication.DisplayAlerts = false;

            string newTempFile = "";
            Workbook workbook = null;
            Workbook sourceBook = null;
            Worksheet sheet = null;

            Workbooks workbooks;
            List<ReportInfo> reportInfo = document.ReportInfo;
            // With reports and a non-Create report type, the document's file is copied to a
            // temporary file and opened, so edits go to the copy rather than to document.FileName.
            // The inner ReportType test always holds here and adds a new sheet that becomes sheet
            // 1, the scratch sheet.
            if (reportInfo.Count > 0 && document.ReportType != ReportType.Create)
            {
                if (!string.IsNullOrEmpty(Document.TemporaryPath))
                {
                    newTempFile = document.GetRandomExcelName();
                }
                else
                {
                    newTempFile = Path.GetTempFileName();
                }
                string position = document.FileName;
                Thread.Sleep(1);
                File.Copy(position, newTempFile, true);
                // File.Copy carries the source's attributes over, so they are reset to Normal to
                // leave the copy writable.
                File.SetAttributes(newTempFile, FileAttributes.Normal);
                Thread.Sleep(1);
                workbooks = excelApplication.Workbooks();
                workbook = workbooks.Open(newTempFile);
                if (document.ReportType != ReportType.Create)
                {
                    if (!workbook.Sheets(1).Select(true))
                    {
                        errNo = ErrorNo.ExcelCannotWrite;
                        goto THEEND;
                    }
                    workbook.Sheets().Add();	//（ワーク at 1枚目）
                }
                sheet = workbook.Sheets(1);
            }
            else {
                // Otherwise a new workbook is added and its "Sheet1" becomes the scratch sheet;
                // newTempFile stays empty, so THEEND deletes no file.
                workbooks = excelApplication.Workbooks();
                workbook = workbooks.Add();
                sheet = workbook.Sheets("Sheet1");
            }

            // Removes every defined name, walking from the last index down so deletions do not
            // shift the indexes still to visit. Each name is first pointed at "=R1" and renamed
            // "__NAME_Modify__<i>" before Delete and Release.
            for (int i = workbook.Names.Count; i > 0; i--)
            {
                string str = "__NAME_Modify__";
                Name n = workbook.Names.Item(i);
                str += i.ToString();
                n.RefersToR1C1 = "=R1";
                n.NameValue = str;
                n.Delete();
                n.Release();

            }

            // The scratch sheet gets a fixed name; BookReportSaveAs2 later finds it by this same
            // name.
            sheet.Name = "__WorkSheet66234__";

            ArrayList sheetNameList = new ArrayList();

            // Count is read once and sheet 2 is deleted count - 1 times, because each delete
            // shifts the next sheet into position 2; for example 4 sheets lead to three deletes,
            // leaving only the scratch sheet.
            int sheetCount = workbook.Sheets().Count;
            for (int i = 2; i <= sheetCount; i++)
            {
                if (!workbook.Sheets(2).Delete())
                {
                    errNo = ErrorNo.ExcelCannotWrite;
                    goto THEEND;
                }
            }

            for (int i = 0; i < reportInfo.Count; i++)
            {
                ReportInfo reportInfo2 = reportInfo[i];
                
                // Progress reports the 1-based sheet number and the total; a true Stop ends with
                // UserCanceled through THEEND.
                AutomationProgressEventArgs args = new AutomationProgressEventArgs(ProgressType.SheetCopy, i + 1, reportInfo.Count, isCanceled);
                this.OnAutomationProgress(args);
                isCanceled = args.Stop;
                if (isCanceled)
                {
                    errNo = ErrorNo.UserCanceled;
                    goto THEEND;
                }
                // A report without a file is first written by document.Save(i), and its entry is
                // fetched from the list again before opening.
                if (reportInfo2.fileName == "")
                {
                    document.Save(i);
                    reportInfo2 = reportInfo[i];
                }
                sourceBook = workbooks.Open(reportInfo2.fileName);
                if (sourceBook == null)
                {
                    errNo = ErrorNo.ExcelCannotWrite;
                    goto THEEND;
                }
                // Styles are merged from the first source book only.
                if (i == 0 && !workbook.Styles.Merge(sourceBook))
                {
                    workbooks.Close();
                    errNo = ErrorNo.ExcelCannotWrite;
                    goto THEEND;
                }
                // The target's current last sheet is the anchor passed to Copy.
                int index = workbook.Sheets().Count;
                Worksheet sheets = workbook.Sheets(index);
                Worksheet sheet2 = sourceBook.Sheets(reportInfo2.sheetName);
                int num3 = -1;
                int copyIndex = 0;
                // sheetNameList is re-sorted with SortComparer after each insert so that
                // BinarySearch with SearchComparer can look names up; a found name has its count
                // raised, a new name starts at 1. For example reports "A", "B", "A" give copies
                // named "A (1)", "B (1)", "A (2)".
                IComparer comparer;
                if (sheetNameList.Count > 0)
                {
                    comparer = new SearchComparer();
                    num3 = sheetNameList.BinarySearch(reportInfo2.sheetName, comparer);
                }
                if (num3 < 0)
                {
                    SheetNameInfo item = new SheetNameInfo();
                    item.sheetName = reportInfo2.sheetName;
                    copyIndex = item.count = 1;
                    sheetNameList.Add(item);
                    IComparer comparer2 = new SortComparer();
                    sheetNameList.Sort(comparer2);
                }
                else
                {
                    SheetNameInfo info2 = (SheetNameInfo)sheetNameList[num3];
                    copyIndex = ++info2.count;
                    sheetNameList[num3] = info2;
                }
                // The sheet is renamed inside the source book before copying, so the copy carries
                // the numbered name; the source is then closed without saving, so the rename is
                // not kept there.
                sheet2.Name = GetCopySheetName(reportInfo2.sheetName, copyIndex);
                if (!sheet2.Copy(sheets, false))
                {
                    errNo = ErrorNo.ExcelCannotWrite;
                    goto THEEND;
                }
                if (!sourceBook.Close(false))
                {
                    errNo = ErrorNo.ExcelCannotWrite;
                    goto THEEND;
                }
                // sourceBook is nulled after removal so THEEND does not close it a second time.
                workbooks.Remove(sourceBook);
                sourceBook = null;
                int sheetIndex = workbook.Sheets().Count;
            }

           // Only the first copy of each name gets its plain name back and later duplicates keep
           // their suffix; for example "A (1)", "B (1)", "A (2)" end as "A", "B", "A (2)".
           foreach (SheetNameInfo info3 in sheetNameList)
           {
               workbook.Worksheets(GetCopySheetName(info3.sheetName, 1)).Name = info3.sheetName;
           }
            // ds + 1 skips the scratch sheet that still occupies position 1; DefaultSheet is
            // clamped to the report count first.
            int ds = this.document.Automation.DefaultSheet;
            if (ds > reportInfo.Count)
                ds = reportInfo.Count;
            Worksheet sht = workbook.Worksheets(ds + 1);
            sht.Select(true);
            Point cell = GetCellPos(this.document.Automation.DefaultCell);
            sht.Cells(cell.Y + 1, cell.X + 1).Activate();
            if (!sheet.Delete())
            {
                errNo = ErrorNo.ExcelCannotWrite;
                goto THEEND;
            }
            else
            {
                // The format code passed to SaveAs is -4143 when Excel is below 12, and 56 for
                // ExcelFileType.Normal on 12 and above; otherwise the single-argument SaveAs is
                // used.
                bool isCreated;
                if (excelApplication.Version < 12)
                {
                    isCreated = workbook.SaveAs(fileName, -4143);
                }
                else
                {
                    if (document.ExcelFileType == ExcelFileType.Normal)
                    {
                        isCreated = workbook.SaveAs(fileName, 56);
                    }
                    else {
                        isCreated = workbook.SaveAs(fileName);
                    }
                }
                
                if (!isCreated)
                {
                    errNo = ErrorNo.ExcelCannotWrite;
                    goto THEEND;
                }
            }
        // Cleanup runs on success and on every error path: a source book still open is closed
        // unsaved and released, and the target is closed unsaved after its SaveAs; a failed close
        // turns the result into ExcelCannotWrite.
        THEEND:

            if (sourceBook != null)
            {
                sourceBook.Close(false);

                workbooks.Remove(sourceBook);

                sourceBook.Release();
            }

            if (workbook != null)
            {
                if (!workbook.Close(false))
                {
                    errNo = ErrorNo.ExcelCannotWrite;
                }

                workbooks.Remove(workbook);

                workbook.Release();
            }

            excelApplication.DisplayAlerts = true;

            // Deleting the temporary copy is tried up to three times, one second apart; each
            // exception is swallowed, and after three failures the file is left in place.
            if (!string.IsNullOrEmpty(newTempFile))
            {
                for (int retry = 0; retry < 3; retry++)
                {
                    try
                    {
                        File.Delete(newTempFile);
                    }
                    catch 
                    {
                        Thread.Sleep(1000);
                        continue;
                    }
                    break;
                }
            }

            if (fileFormat != FileFormat.OpenXMLWorkbook)
            {
                excelApplication.DefaultSaveFormat = fileFormat;
            }

            return errNo;

        }
        /// <summary>
        /// Excel97以降のフォーマットで保存を行う
        /// </summary>
        public ErrorNo SaveAs2(string fileName, int version)
        {
            // Dispatches by report mode: Sheet mode ignores version and saves in place, while Book
            // mode builds the merged workbook in batches.
            if (!IsInstalled) return ErrorNo.ExcelNotInstalled;
            if (!this.excelApplication.IsValid) return ErrorNo.ExcelNotReady;
                switch (document.ReportMode)
                {
                    case ReportMode.Sheet:
                        return SheetReportSaveAs2(fileName, version);
                    case ReportMode.Book:
                        return BookReportSaveAs2(fileName, version);
                }
            return 0;
        }

        /// <summary>
        /// Same merge as BookReportSaveAs, but each source book stays open until 20 have been
        /// copied. Then the target is closed with Close(true), the batch of sources is closed, and
        /// the target is reopened from newTempFile, which needs the target to have come from the
        /// temporary copy, as it does whenever there are reports.
        /// </summary>
        private ErrorNo BookReportSaveAs2(string fileName, int version)
        {
            FileFormat fileFormat = excelApplication.DefaultSaveFormat;
            if (fileFormat != FileFormat.OpenXMLWorkbook)
            {
                excelApplication.DefaultSaveFormat = FileFormat.OpenXMLWorkbook;
            }

            bool isCanceled = false;
            ErrorNo errNo = 0;

            excelApplication.DisplayAlerts = false;

            string newTempFile = "";
            Workbooks workbooks = null;
            Workbook workbook = null;
            Workbook[] sourceBook = null;
            
            Worksheet sheet = null;

            List<ReportInfo> reportInfo = document.ReportInfo;
            // Here any non-empty report list works on a temporary copy of document.FileName,
            // ReportType.Create included; for Create no sheet is added and the copy's existing
            // first sheet becomes the scratch sheet.
            if (reportInfo.Count > 0)
            {
                if (!string.IsNullOrEmpty(Document.TemporaryPath))
                {
                    newTempFile = document.GetRandomExcelName();
                }
                else
                {
                    newTempFile = Path.GetTempFileName();
                }
                string position = document.FileName;
                Thread.Sleep(1);
                File.Copy(position, newTempFile, true);
                File.SetAttributes(newTempFile, FileAttributes.Normal);
                Thread.Sleep(1);
                workbooks = excelApplication.Workbooks();
                workbook = workbooks.Open(newTempFile);
                if (document.ReportType != ReportType.Create)
                {
                    if (!workbook.Sheets(1).Select(true))
                    {
                        errNo = ErrorNo.ExcelCannotWrite;
                        goto THEEND;
                    }
                    workbook.Sheets().Add();	//（ワーク at 1枚目）
                }
                sheet = workbook.Sheets(1);
            }
            else
            {
                workbooks = excelApplication.Workbooks();
                workbook = workbooks.Add();
                sheet = workbook.Sheets("Sheet1");
            }

            for (int i = workbook.Names.Count; i > 0; i--)
            {
                string str = "__NAME_Modify__";
                Name n = workbook.Names.Item(i);
                str += i.ToString();
                n.RefersToR1C1 = "=R1";
                n.NameValue = str;
                n.Delete();
                n.Release();

            }

            sheet.Name = "__WorkSheet66234__";

            ArrayList sheetNameList = new ArrayList();

            int sheetCount = workbook.Sheets().Count;
            for (int i = 2; i <= sheetCount; i++)
            {
                // A sheet whose Visible is 2 is set to 0 before deletion; sheets with other values
                // are deleted as they are.
                Worksheet deleteSheet = workbook.Sheets(2);
                if (deleteSheet.Visible == 2)
                {
                    deleteSheet.Visible = 0;
                }
                if (!deleteSheet.Delete())
                {
                    errNo = ErrorNo.ExcelCannotWrite;
                    goto THEEND;
                }
            }
            // cnt2 counts the sources opened in the current batch and indexes sourceBook, whose
            // size is the batch limit of 20.
            int cnt2 = 0;

            sourceBook = new Workbook[20];

            for (int i = 0; i < reportInfo.Count; i++)
            {
                ReportInfo reportInfo2 = reportInfo[i];

                AutomationProgressEventArgs args = new AutomationProgressEventArgs(ProgressType.SheetCopy, i + 1, reportInfo.Count, isCanceled);
                this.OnAutomationProgress(args);
                isCanceled = args.Stop;
                if (isCanceled)
                {
                    errNo = ErrorNo.UserCanceled;
                    goto THEEND;
                }
                if (reportInfo2.fileName == "")
                {
                    document.Save(i);
                    reportInfo2 = reportInfo[i];
                }
                // Each source book stays open after its sheet is copied, until its batch is
                // flushed.
                sourceBook[cnt2] = workbooks.Open(reportInfo2.fileName);
                if (sourceBook[cnt2] == null)
                {
                    errNo = ErrorNo.ExcelCannotWrite;
                    goto THEEND;
                }
                // A failed style merge exits through THEEND, which closes the open source books.
                if (i == 0 && !workbook.Styles.Merge(sourceBook[cnt2]))
                {
                    errNo = ErrorNo.ExcelCannotWrite;
                    goto THEEND;
                }
                int index = workbook.Sheets().Count;
                Worksheet sheets = workbook.Sheets(index);
                Worksheet sheet2 = sourceBook[cnt2].Sheets(reportInfo2.sheetName);
                int num3 = -1;
                int copyIndex = 0;
                IComparer comparer;
                if (sheetNameList.Count > 0)
                {
                    comparer = new SearchComparer();
                    num3 = sheetNameList.BinarySearch(reportInfo2.sheetName, comparer);
                }
                if (num3 < 0)
                {
                    SheetNameInfo item = new SheetNameInfo();
                    item.sheetName = reportInfo2.sheetName;
                    copyIndex = item.count = 1;
                    sheetNameList.Add(item);
                    IComparer comparer2 = new SortComparer();
                    sheetNameList.Sort(comparer2);
                }
                else
                {
                    SheetNameInfo info2 = (SheetNameInfo)sheetNameList[num3];
                    copyIndex = ++info2.count;
                    sheetNameList[num3] = info2;
                }
                sheet2.Name = GetCopySheetName(reportInfo2.sheetName, copyIndex);
                if (!sheet2.Copy(sheets, false))
                {
                    errNo = ErrorNo.ExcelCannotWrite;
                    goto THEEND;
                }
                // Batch flush: for example 45 reports flush after the 20th and 40th copies, and
                // the remaining 5 are flushed after the loop.
                cnt2++;
                if (cnt2 == 20)
                {
                    // The target is closed with Close(true) and reopened from newTempFile after
                    // the sources are closed. Sheet references taken earlier, such as the scratch
                    // sheet, belong to the closed book, so the scratch sheet is later looked up by
                    // name.
                    if (!workbook.Close(true))
                    {
                        errNo = ErrorNo.ExcelCannotWrite;
                        goto THEEND;
                    }
                    // Closed sources are removed and nulled so THEEND skips them.
                    for (int j = 0; j < cnt2; j++)
                    {
                        if (!sourceBook[j].Close(false))
                        {
                            errNo = ErrorNo.ExcelCannotWrite;
                            goto THEEND;
                        }
                        workbooks.Remove(sourceBook[j]);
                        sourceBook[j] = null;
                    }
                    sourceBook = new Workbook[20];
                    workbook = workbooks.Open(newTempFile);
                    cnt2 = 0;
                }
                int sheetIndex = workbook.Sheets().Count;
            }

            // Flushes the final partial batch the same way; with a multiple of 20 reports cnt2 is
            // 0 here and the book reopened by the last in-loop flush is used as is.
            if (cnt2 > 0)
            {
                if (!workbook.Close(true))
                {
                    errNo = ErrorNo.ExcelCannotWrite;
                    goto THEEND;
                }
                for (int i = 0; i < cnt2; i++)
                {
                    if (!sourceBook[i].Close(false))
                    {
                        errNo = ErrorNo.ExcelCannotWrite;
                        goto THEEND;
                    }
                    workbooks.Remove(sourceBook[i]);
                    sourceBook[i] = null;
                }
                workbook = workbooks.Open(newTempFile);
            }

            // Restores plain names for the first copy of each sheet name, as in BookReportSaveAs.
            foreach (SheetNameInfo info3 in sheetNameList)
            {
                workbook.Worksheets(GetCopySheetName(info3.sheetName, 1)).Name = info3.sheetName;
            }
           
            int ds = this.document.Automation.DefaultSheet;
            if (ds > reportInfo.Count)
                ds = reportInfo.Count;
            Worksheet sht = workbook.Worksheets(ds + 1);
            sht.Select(true);
            Point cell = GetCellPos(this.document.Automation.DefaultCell);
            sht.Cells(cell.Y + 1, cell.X + 1).Activate();
            // Found by name because the book may have been reopened since sheet was taken.
            if (!workbook.Sheets("__WorkSheet66234__").Delete())
            {
                errNo = ErrorNo.ExcelCannotWrite;
                goto THEEND;
            }
            else
            {
                bool isCreated;
                if (excelApplication.Version < 12)
                {
                    isCreated = workbook.SaveAs(fileName, -4143);
                }
                else
                {
                    if (document.ExcelFileType == ExcelFileType.Normal)
                    {
                        isCreated = workbook.SaveAs(fileName, 56);
                    }
                    else
                    {
                        isCreated = workbook.SaveAs(fileName);
                    }
                }
                
                if (!isCreated)
                {
                    errNo = ErrorNo.ExcelCannotWrite;
                    goto THEEND;
                }
            }
        THEEND:

            if (sourceBook != null)
            {
                // Walks the whole array and closes every source still open, which covers exits in
                // the middle of a batch.
                for (int i = sourceBook.Length, j = 0; j < i; j++)
                {
                    if (sourceBook[j] != null)
                    {
                        sourceBook[j].Close(false);
                        workbooks.Remove(sourceBook[j]);
                        sourceBook[j] = null;
                    }
                }
                sourceBook = null;
            }

            if (workbook != null)
            {
                if (!workbook.Close(false))
                {
                    errNo = ErrorNo.ExcelCannotWrite;
                }

                workbooks.Remove(workbook);

                workbook.Release();
            }

            excelApplication.DisplayAlerts = true;

            if (!string.IsNullOrEmpty(newTempFile))
            {
                for (int retry = 0; retry < 3; retry++)
                {
                    try
                    {
                        File.Delete(newTempFile);
                    }
                    catch
                    {
                        Thread.Sleep(1000);
                        continue;
                    }
                    break;
                }
            }

            if (fileFormat != FileFormat.OpenXMLWorkbook)
            {
                excelApplication.DefaultSaveFormat = fileFormat;
            }

            return errNo;

        }

        /// <summary>
        /// 印刷
        /// </summary>
        /// <param name="printPageInfo">印刷ページ（1,3-5）（ページ番号は印刷されるシート範囲）</param>
        /// <param name="copies">印刷部数（ページ毎の部数）</param>
        public ErrorNo PrintOut(string printPageInfo, int copies)
        {
            if (!IsInstalled) return ErrorNo.ExcelNotInstalled;
            if (!this.excelApplication.IsValid) return ErrorNo.ExcelNotReady;

            // With Excel below 12, a document whose ExcelFileType is Ex2007_10 is refused with
            // ExcelOldVersionNotSave.
            if (excelApplication.Version < 12)
            {
                if (document.ExcelFileType == ExcelFileType.Ex2007_10)
                {
                    return ErrorNo.ExcelOldVersionNotSave;
                }
            }

            // Other report modes print nothing and return 0.
            switch (document.ReportMode)
            {
                case ReportMode.Sheet:
                    return SheetReportPrintOut(printPageInfo, copies);
                case ReportMode.Book:
                    return BookReportPrintOut(printPageInfo, copies);
            }
            return 0;
        }

        /// <summary>
        /// Prints the requested pages from the single cached workbook, which holds one sheet per
        /// report. Page numbers in printPageInfo are global across all reports: total is the page
        /// count of the reports already processed, count walks the global numbers, and GetPrintPage
        /// turns each requested page into one sheet page and a FirstPageNumber.
        /// </summary>
        private ErrorNo SheetReportPrintOut(string printPageInfo, int copies)
        {
            bool isCanceled = false;
            int num;
            int count = 1;
            int startNo = 1;
            int from = 1;
            int to = 1;
            int total = 0;
            ErrorNo errNo = ErrorNo.NoError;

            excelApplication.DisplayAlerts = false;
            List<ReportInfo> reportInfo = document.ReportInfo;

            if (this.workbooks == null)
                this.workbooks = this.excelApplication.Workbooks();
            // Needs at least one report: only the first report's fileName is opened, and every
            // report's sheet is then taken from that book by name.
            ReportInfo reportInfo2 = reportInfo[0];
            if (this.workbook == null)
                this.workbook = this.workbooks.Open(reportInfo2.fileName);
            if (this.workbook == null)
            {
                errNo = ErrorNo.CannotPrint;
                goto THEEND;
            }
            this.excelApplication.CalculateFull();
            int pageCnt = 1;
            int allPage = 0;

            // allPage counts how many of pages 1 to AllPage fall in the requested range and serves
            // as the progress total; for example "1,3-5" with AllPage 6 gives 4.
            FromTo pageRange = new FromTo(printPageInfo);
            for (int i2 = 0; i2 < document.Automation.AllPage; i2++)
            {
                if (pageRange.Check(i2 + 1))
                {
                    allPage++;
                }
            }

            for (num = 0; num < reportInfo.Count; num++)
            {
                //仮の値
                count = total + 1;
                reportInfo2 = reportInfo[num];
                AutomationProgressEventArgs args = new AutomationProgressEventArgs(ProgressType.PrintSheet, pageCnt, allPage, isCanceled);
                this.OnAutomationProgress(args);
                isCanceled = args.Stop;
                if (isCanceled)
                {
                    errNo = ErrorNo.PrintCanceled;
                    break;
                }
                Worksheet worksheet2 = this.workbook.Sheets(reportInfo2.sheetName);
                if (!worksheet2.Select(true))
                {
                    errNo = ErrorNo.CannotPrint;
                    break;
                }
                // Each pass finds the next requested page inside this report; GetPrintPage returns
                // false once count passes the report's last page or AllPage, and count++ moves
                // past the page just found.
                while (true)
                {
                    bool isPrint = GetPrintPage(num, ref count, ref startNo, ref from, ref to, total, printPageInfo, this.document.Automation.AllPage);
                    if (!isPrint)
                    {
                        break;
                    }
                    count++;
                    args = new AutomationProgressEventArgs(ProgressType.PreparePrint, pageCnt, allPage, isCanceled);
                    this.OnAutomationProgress(args);
                    isCanceled = args.Stop;
                    if (isCanceled)
                    {
                        errNo = ErrorNo.PrintCanceled;
                        goto THEEND;
                    }
                    PageSetup pageSetup = worksheet2.PageSetup;
                    // FirstPageNumber is set so that the sheet page being printed is numbered with
                    // its global page number.
                    pageSetup.FirstPageNumber = startNo;

                    // Each non-empty header and footer section is prefixed with its &L, &C or &R
                    // code and the three are joined, so FormatHeaderFooter can substitute &N and
                    // &F and split the text back into sections; empty sections stay empty.
                    string left, center, right, leftFooter, centerFooter, rightFooter;
                    left = pageSetup.LeftHeader.Length != 0 ? "&L" + pageSetup.LeftHeader : "";
                    center = pageSetup.CenterHeader.Length != 0 ? "&C" + pageSetup.CenterHeader : "";
                    right = pageSetup.RightHeader.Length != 0 ? "&R" + pageSetup.RightHeader : "";
                    leftFooter = pageSetup.LeftFooter.Length != 0 ? "&L" + pageSetup.LeftFooter : "";
                    centerFooter = pageSetup.CenterFooter.Length != 0 ? "&C" + pageSetup.CenterFooter : "";
                    rightFooter = pageSetup.RightFooter.Length != 0 ? "&R" + pageSetup.RightFooter : "";
                    FormatHeaderFooter(
                        left + center + right,
                        ref left, ref center, ref right,
                        document.Automation.AllPage);
                    FormatHeaderFooter(
                        leftFooter + centerFooter + rightFooter,
                        ref leftFooter, ref centerFooter, ref rightFooter,
                        document.Automation.AllPage);

                    pageSetup.LeftHeader = left;
                    pageSetup.CenterHeader = center;
                    pageSetup.RightHeader = right;
                    pageSetup.LeftFooter = leftFooter;
                    pageSetup.CenterFooter = centerFooter;
                    pageSetup.RightFooter = rightFooter;

                    // from and to are equal, so each call prints a single sheet page.
                    worksheet2.PrintOut(from, to, copies, false, document.Automation.PrinterName);
                    Thread.Sleep(1);
                    pageCnt++;
                }

                // total advances by the report's realPageCount, not by the pages printed, which
                // keeps the global numbering aligned for the next report.
                total += reportInfo2.realPageCount;
            }


        // A cancel or failure breaks or jumps here; the cached workbook is left open for later
        // calls.
        THEEND:

            excelApplication.DisplayAlerts = true;

            return errNo;
        }

        private ErrorNo BookReportPrintOut(string printPageInfo, int copies)
        {
            bool isCanceled = false;
            int num;
            int count = 1;
            int startNo = 1;
            int from = 1;
            int to = 1;
            int total = 0;
            ErrorNo errNo = ErrorNo.NoError;

            excelApplication.DisplayAlerts = false;
            List<ReportInfo> reportInfo = document.ReportInfo;

            // Opens each report's own workbook only when it contains at least one requested page,
            // and closes it unsaved after printing.
            Workbooks workbooks = excelApplication.Workbooks();
            Workbook workbook = null;

            int pageCnt = 1;
            int allPage = 0;

            FromTo pageRange = new FromTo(printPageInfo);
            for (int i2 = 0; i2 < document.Automation.AllPage; i2++)
            {
                if (pageRange.Check(i2 + 1))
                {
                    allPage++;
                }
            }

            for (num = 0; num < reportInfo.Count; num++)
            {
                //仮の値
                count = total + 1;
                ReportInfo reportInfo2 = reportInfo[num];
                AutomationProgressEventArgs args = new AutomationProgressEventArgs(ProgressType.PrintSheet, pageCnt, allPage, isCanceled);
                this.OnAutomationProgress(args);
                isCanceled = args.Stop;
                if (isCanceled)
                {
                    errNo = ErrorNo.PrintCanceled;
                    break;
                }
                // This first call only decides whether the report is needed. It may move count to
                // the first requested page, which the loop below finds again because count is not
                // incremented in between.
                bool isPrint = GetPrintPage(num, ref count, ref startNo, ref from, ref to, total, printPageInfo, this.document.Automation.AllPage);
                if (!isPrint)
                {
                    total += reportInfo2.realPageCount;
                    continue;
                }
                if (reportInfo2.fileName == "")
                {
                    document.Save(num);
                    reportInfo2 = reportInfo[num];
                }
                // Workbooks are opened one at a time; workbook is nulled after removal, so THEEND
                // closes only a book left open by a break or a cancel.
                workbook = workbooks.Open(reportInfo2.fileName);
                if (workbook == null)
                {
                    errNo = ErrorNo.CannotPrint;
                    break;
                }
                this.excelApplication.CalculateFull();
                Worksheet worksheet2 = workbook.Sheets(reportInfo2.sheetName);
                if (!worksheet2.Select(true))
                {
                    errNo = ErrorNo.CannotPrint;
                    break;
                }
                while (true)
                {
                    isPrint = GetPrintPage(num, ref count, ref startNo, ref from, ref to, total, printPageInfo, this.document.Automation.AllPage);
                    if (!isPrint)
                    {
                        break;
                    }
                    count++;
                    args = new AutomationProgressEventArgs(ProgressType.PreparePrint, pageCnt, allPage, isCanceled);
                    this.OnAutomationProgress(args);
                    isCanceled = args.Stop;
                    if (isCanceled)
                    {
                        errNo = ErrorNo.PrintCanceled;
                        goto THEEND;
                    }
                    PageSetup pageSetup = worksheet2.PageSetup;
                    pageSetup.FirstPageNumber = startNo;

                    string left, center, right, leftFooter, centerFooter, rightFooter;
                    left = pageSetup.LeftHeader.Length != 0 ? "&L" + pageSetup.LeftHeader : "";
                    center = pageSetup.CenterHeader.Length != 0 ? "&C" + pageSetup.CenterHeader : "";
                    right = pageSetup.RightHeader.Length != 0 ? "&R" + pageSetup.RightHeader : "";
                    leftFooter = pageSetup.LeftFooter.Length != 0 ? "&L" + pageSetup.LeftFooter : "";
                    centerFooter = pageSetup.CenterFooter.Length != 0 ? "&C" + pageSetup.CenterFooter : "";
                    rightFooter = pageSetup.RightFooter.Length != 0 ? "&R" + pageSetup.RightFooter : "";
                    FormatHeaderFooter(
                        left + center + right,
                        ref left, ref center, ref right,
                        document.Automation.AllPage);
                    FormatHeaderFooter(
                        leftFooter + centerFooter + rightFooter,
                        ref leftFooter, ref centerFooter, ref rightFooter,
                        document.Automation.AllPage);

                    pageSetup.LeftHeader = left;
                    pageSetup.CenterHeader = center;
                    pageSetup.RightHeader = right;
                    pageSetup.LeftFooter = leftFooter;
                    pageSetup.CenterFooter = centerFooter;
                    pageSetup.RightFooter = rightFooter;

                    worksheet2.PrintOut(from, to, copies, false, document.Automation.PrinterName);
                    Thread.Sleep(1);
                    pageCnt++;
                }
                // A failed close is reported as PrintCanceled.
                if (!workbook.Close(false))
                {
                    errNo = ErrorNo.PrintCanceled;
                    break;
                }
                workbooks.Remove(workbook);
                workbook = null;
                total += reportInfo2.realPageCount;
            }

        THEEND:

            if (workbook != null)
            {
                workbook.Close(false);
                workbooks.Remove(workbook);
            }

            excelApplication.DisplayAlerts = true;

            return errNo;
        }


        /// <summary>
        /// Finds the next requested global page of report count1 and maps it to a sheet page.
        /// count2 advances while it stays within allPage and within this report (total +
        /// realPageCount) until FromTo(printPageInfo) accepts it; with no hit it returns false. For
        /// a hit, tmp = count2 - total is the page's position in the report, from is the tmp-th
        /// sheet page accepted by the report's pageInfo, to equals from, and startNo numbers sheet
        /// page from as count2.
        /// </summary>
        internal bool GetPrintPage(int count1, ref int count2, ref int startNo, ref int from, ref int to, int total, string printPageInfo, int allPage) 
        {
            bool check = false;
            while (count2 <= allPage && document.ReportInfo[count1].realPageCount + total >= count2)
            {
                check = new FromTo(printPageInfo).Check(count2);//指定範囲内
                if (check)
                {
                    break;
                }
                count2++;
           }
            if (check)
            {
                // Example: total 3, report pageInfo "2,4-5", requested global page 5: tmp is 2,
                // sheet pages 2 and 4 are accepted, so from = to = 4 and startNo = 5 - 4 + 1 = 2,
                // which numbers page 4 as 5.
                int tmp = count2;
                tmp -= total;
                FromTo fromTo = new FromTo(document.ReportInfo[count1].pageInfo);
                int cnt = 0;
                from = 1;
                // This scan has no upper bound and relies on the report's pageInfo accepting at
                // least tmp pages.
                while (true)
                {
                    if (fromTo.Check(from))		//印刷範囲内？
                    {
                        cnt++;
                    }
                    if (cnt == tmp)
                    {
                        break;
                    }
                    from++;
                }
                startNo = count2 - from + 1;
                to = from;
            }
            return check;
        }

        /// <summary>
        /// Closes the cached workbook without saving, releases it and the collection, then nulls
        /// both so the next Sheet-mode save or print opens the file again; with no workbook cached
        /// it only releases the collection if present.
        /// </summary>
        public void Clear()
        {
            if (this.workbook != null)
            {
                this.workbook.Close(false);
                if (this.workbooks != null)
                    this.workbooks.Remove(this.workbook);
                this.workbook.Release();
                if (this.workbooks != null)
                    this.workbooks.Release(false);
                this.workbook = null;
                this.workbooks = null;
            }
            else
            {
                if (this.workbooks != null)
                    this.workbooks.Release(false);
                this.workbooks = null;
                this.workbook = null;
            }
        }

        #region IDisposable メンバ

        public void Dispose()
        {
            Dispose(true);
            System.GC.SuppressFinalize(this);
        }

        #endregion

        /// <summary>
        /// Only an explicit Dispose call (disposing true) releases Excel: the cached workbook is
        /// cleared before the application wrapper is disposed and nulled, and the disposed flag
        /// turns repeated calls into no-ops.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!this.disposed)
            {
                if (disposing)
                {
                    this.Clear();
                    this.excelApplication.Dispose();
                    this.excelApplication = null;
                }
                this.disposed = true;			
            }
        }

        /// <summary>
        /// Parses an A1-style reference of up to three letters and a row number into a zero-based
        /// point (X column, Y row). crsA holds the last three letter values, seeded with 24 and 25
        /// so that missing leading letters cancel out modulo 17576 after adding 703. For example
        /// "A1" gives (24*676 + 25*26 + 0 + 703) % 17576 = 1, so (0,0), and "AA10" gives 27, so
        /// (26,9).
        /// </summary>
        private Point GetCellPos(string cell)
        {
            Point pos = new Point(0, 0);


            string cellRef = cell.ToUpper().Trim();
            int[] crsA = new int[3] { 0, 24, 25 };
            int i = 0;
            for (; i < 3; i++)
            {
                if (i >= cellRef.Length ||
                    cellRef[i] < 'A' ||
                    cellRef[i] > 'Z')
                    break;

                crsA[0] = crsA[1];
                crsA[1] = crsA[2];
                crsA[2] = cellRef[i] - 'A';
            }
            // Input with no leading letter, more than three letters, or a row part that does not
            // parse leaves the point at (0,0).
            if (i > 0)
            {
                int x = (crsA[0] * 676 + crsA[1] * 26 + crsA[2] + 703) % 17576;	//26 * 26 * 26
                int y;
                if (int.TryParse(cellRef.Substring(i), out y))
                {
                    pos.Y = y - 1;
                    pos.X = x - 1;
                }
            }
            return pos;

        }

        /// <summary>
        /// Appends " (index)" and shortens the base so the result has at most 31 characters,
        /// Excel's sheet-name limit; for example a 30-character name with index 2 keeps its first
        /// 27 characters.
        /// </summary>
        private string GetCopySheetName(string sheetName, int index)
        {
            string sheetName2 = sheetName;
            string copyString = string.Format(" ({0})", index);
            if ((sheetName2.Length + copyString.Length) > 31)
            {
                sheetName2 = sheetName2.Substring(0, 31 - copyString.Length);
            }
            sheetName2 = sheetName2 + copyString;
            return sheetName2.Clone() as string;
        }

        /// <summary>
        /// Substitutes &amp;N or &amp;n with allPage and &amp;F or &amp;f with the literal
        /// "(FileName)", then splits the text into left, center and right parts with
        /// GetTokenString; text without any section code goes wholly to center. Example:
        /// "&amp;LPage &amp;P of &amp;N" with allPage 10 gives left "Page &amp;P of 10" and empty
        /// center and right. Because &amp;N becomes the whole document's page count, every printed
        /// sheet shows the overall total.
        /// </summary>
        private void FormatHeaderFooter(
            string headerFooter,
            ref string left, ref string center, ref string right,
            int allPage)
        {
            string wkLeft, wkCenter, wkRight;
            string wkString;
            bool isFormatted = false;

            if (headerFooter.IndexOf("&N") >= 0 ||
                    headerFooter.IndexOf("&n") >= 0 ||
                    headerFooter.IndexOf("&F") >= 0 ||
                    headerFooter.IndexOf("&f") >= 0)
            {
                wkString = headerFooter;
                wkString = wkString.Replace("&N", allPage.ToString());
                wkString = wkString.Replace("&n", allPage.ToString());

                wkString = wkString.Replace("&F", "(FileName)");
                wkString = wkString.Replace("&f", "(FileName)");
            }
            else
            {
                wkString = headerFooter;
            }

            wkLeft = GetTokenString(wkString, "&L");
            if (wkLeft != "")
            {
                isFormatted = true;
            }

            wkCenter = GetTokenString(wkString, "&C");
            if (wkCenter != "")
            {
                isFormatted = true;
            }

            wkRight = GetTokenString(wkString, "&R");
            if (wkRight != "")
            {
                isFormatted = true;
            }

            if (!isFormatted && wkString.Length > 0)
            {
                wkCenter = wkString;
            }

            left = wkLeft;
            center = wkCenter;
            right = wkRight;
        }

        /// <summary>
        /// Returns the text of every section introduced by tokenString, joined and without the
        /// codes, or "" when the token is absent. Other two-character &amp; sequences such as
        /// &amp;P are copied as text. Example: "&amp;Lab&amp;Ccd&amp;Lef" gives "abef" for "&amp;L"
        /// and "cd" for "&amp;C", and "xy&amp;Cz" gives "xyz" for "&amp;C".
        /// </summary>
        private string GetTokenString(string sourceString, string tokenString)
        {

            int slen;
            string wkToken;
            int wkPos = 0, wkPos1 = 0;
            string tokenString2 = "";
            wkPos = sourceString.IndexOf(tokenString);
            if (wkPos >= 0)
            {
                slen = sourceString.Length;
                if (wkPos != 0)
                {
                    // Looks for the first section code before the match; leading text is copied
                    // only when that code is tokenString itself, otherwise it belongs to another
                    // section and is left out.
                    for (wkPos1 = 0; wkPos1 < wkPos; wkPos1++)
                    {
                        wkPos1 = sourceString.IndexOf("&", wkPos1);
                        wkToken = sourceString.Substring(wkPos1, 2);
                        if (wkToken == "&L" || wkToken == "&C" || wkToken == "&R")
                        {
                            if (wkPos1 != wkPos)
                            {
                                //存在しないトークンの前の"&"を処理
                                break;
                            }
                            tokenString2 += sourceString.Substring(0, wkPos);
                            break;
                        }
                    }
                }
                // Skips the two-character code, then copies characters to the end. A different
                // section code jumps to the next occurrence of tokenString, or stops when there is
                // none, and the same code is skipped, so repeated sections are joined.
                wkPos += 2;
                for (; wkPos < slen; wkPos++)
                {
                    // The last character is copied on its own because Substring(wkPos, 2) would
                    // run past the end.
                    if (wkPos == slen - 1)
                    {
                        tokenString2 += sourceString[wkPos];
                        break;
                    }

                    wkToken = sourceString.Substring(wkPos, 2);
                    if (wkToken == "&L" || wkToken == "&C" || wkToken == "&R")
                    {
                        if (wkToken != tokenString)
                        {
                            wkPos = sourceString.IndexOf(tokenString, wkPos + 1);
                            if (wkPos < 0)
                            {
                                break;
                            }
                        }
                        wkPos++;
                    }
                    else
                    {
                        tokenString2 += sourceString[wkPos];
                    }
                }
            }

            return tokenString2;
        }

        /// <summary>
        /// Returns false after Dispose, when the application wrapper has been nulled.
        /// </summary>
        public bool IsValid()
        {
            if (this.excelApplication == null)
                return false;

            return this.excelApplication.IsValid;
        }

        /// <summary>
        /// Returns 0.0 when Excel is not available, otherwise the wrapper's version number, the
        /// same value that the save and print paths compare against 12.
        /// </summary>
        public double Version()
        {
            if (!IsValid())
                return 0.0;
            
            return this.excelApplication.Version;
        }
    }

}
