/*
 * Shows a Document's pages in a scrolling panel, with commands to print or save them. A tool strip
 * drives zoom, page jumps, layout and saving. Each change goes through Relayout, which recomputes
 * every page rectangle from the zoom and paper sizes, resizes the scroll area and repaints.
 * PagePanel hands its painting to PaintPages, which places each visible page by the scroll
 * position and lets ReportPageRenderer draw it under a scale transform. Printing and PDF output go
 * to ReportPrinter, and each print or save stores its ErrorNo so ErrorMessage reports the last
 * result.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;

namespace JalvoRia.VBReport
{
	/// <summary>
	/// Shows the pages of a Document (made by CellReport.Report.End), prints them (PrintDocument) and
	/// saves them as PDF or as the Excel workbook. A tool strip holds the page, zoom, layout and save
	/// buttons; the pages lie one below the other (lengthwise) or side by side (aside).
	/// </summary>
	public class ViewerControl : UserControl
	{
		private Document document;
		/// <summary>
		/// Positive values are a percentage. -2 fits the first page's width, and any other value
		/// fits the whole first page.
		/// </summary>
		private int viewZoom = 100;
		private bool overFit;
		private SaveKind saveKind = SaveKind.None;
		private string saveMessage;
		private string saveFileName;
		private bool showProgressDialog;
		private string[] progressDescription;
		private ReportFrame showReportFrame = ReportFrame.None;
		private bool showUseExcelPrint;
		/// <summary>
		/// Result of the latest print or save; it is reset when the document changes or is cleared.
		/// </summary>
		private ErrorNo errorNo = ErrorNo.Normal;
		private bool aside;

		private readonly ToolStrip toolStrip;
		private readonly ToolStripButton allButton;
		private readonly ToolStripButton nextButton;
		private readonly ToolStripButton lastButton;
		private readonly ToolStripButton asideButton;
		private readonly ToolStripButton lengthwiseButton;
		private readonly ToolStripComboBox zoomButton;
		private readonly ToolStripButton saveButton;
		private readonly PagePanel panel;

		/// <summary>
		/// Pixels around and between pages. It is also the edge against which CurrentPage judges
		/// which page is shown.
		/// </summary>
		private const int PageGap = 12;

		public ViewerControl()
		{
			// The fill panel is added before the tool strip. The strip, docked at the top by
			// default, then takes its space first and the panel fills the rest.
			panel = new PagePanel(this);
			panel.Dock = DockStyle.Fill;
			toolStrip = new ToolStrip();
			toolStrip.GripStyle = ToolStripGripStyle.Hidden;
			allButton = new ToolStripButton("全体");
			allButton.Click += (s, e) => ViewZoom = -1;
			nextButton = new ToolStripButton("次ページ");
			// Next goes one past the first visible page. Past the last page, GoToPage ignores it.
			nextButton.Click += (s, e) => GoToPage(CurrentPage() + 1);
			lastButton = new ToolStripButton("最終ページ");
			lastButton.Click += (s, e) => GoToPage(PageCount - 1);
			asideButton = new ToolStripButton("横並び");
			asideButton.Click += (s, e) => { aside = true; Relayout(); };
			lengthwiseButton = new ToolStripButton("縦並び");
			lengthwiseButton.Click += (s, e) => { aside = false; Relayout(); };
			zoomButton = new ToolStripComboBox();
			zoomButton.DropDownStyle = ComboBoxStyle.DropDownList;
			// The first two items select the width fit and the whole-page fit. The rest are
			// percentages that ZoomSelected parses.
			zoomButton.Items.AddRange(new object[] { "幅", "全体", "50%", "75%", "100%", "150%", "200%" });
			zoomButton.SelectedIndexChanged += (s, e) => ZoomSelected();
			saveButton = new ToolStripButton("保存");
			saveButton.Click += (s, e) => SaveClicked();
			saveButton.Visible = false;
			toolStrip.Items.AddRange(new ToolStripItem[] { nextButton, lastButton, allButton, asideButton, lengthwiseButton, zoomButton, saveButton });
			Controls.Add(panel);
			Controls.Add(toolStrip);
		}

		#region properties
		/// <summary>The document shown; setting it shows its first page.</summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Document Document
		{
			get { return document; }
			set
			{
				// A null document disables the control. Any change recomputes the layout and
				// scrolls back to the top-left.
				document = value;
				errorNo = ErrorNo.Normal;
				Enabled = value != null;
				Relayout();
				panel.AutoScrollPosition = Point.Empty;
			}
		}

		/// <summary>Zoom in percent; -1 the whole page, -2 the page width.</summary>
		public int ViewZoom
		{
			get { return viewZoom; }
			set
			{
				viewZoom = value;
				Relayout();
			}
		}

		/// <summary>With a fitting zoom, the fit is worked out again when the layout turns.</summary>
		public bool OverFit
		{
			get { return overFit; }
			set { overFit = value; }
		}

		public SaveKind SaveKind
		{
			get { return saveKind; }
			set { saveKind = value; }
		}

		/// <summary>Title of the save dialog.</summary>
		public string SaveMessage
		{
			get { return saveMessage; }
			set { saveMessage = value; }
		}

		/// <summary>The file name the save dialog proposes.</summary>
		public string SaveFileName
		{
			get { return saveFileName; }
			set { saveFileName = value; }
		}

		/// <summary>Shows a progress window while a PDF is written.</summary>
		public bool ShowProgressDialog
		{
			get { return showProgressDialog; }
			set { showProgressDialog = value; }
		}

		/// <summary>Lines of the progress window.</summary>
		public string[] ProgressDescription
		{
			get { return progressDescription; }
			set { progressDescription = value; }
		}

		public ReportFrame ShowReportFrame
		{
			get { return showReportFrame; }
			set
			{
				showReportFrame = value;
				panel.Invalidate();
			}
		}

		public bool ShowUseExcelPrint
		{
			get { return showUseExcelPrint; }
			set { showUseExcelPrint = value; }
		}

		public bool ShowAllButton
		{
			get { return allButton.Visible; }
			set { allButton.Visible = value; }
		}

		public bool ShowAsideButton
		{
			get { return asideButton.Visible; }
			set { asideButton.Visible = value; }
		}

		public bool ShowLastButton
		{
			get { return lastButton.Visible; }
			set { lastButton.Visible = value; }
		}

		public bool ShowLengthwiseButton
		{
			get { return lengthwiseButton.Visible; }
			set { lengthwiseButton.Visible = value; }
		}

		public bool ShowNextButton
		{
			get { return nextButton.Visible; }
			set { nextButton.Visible = value; }
		}

		public bool ShowZoomButton
		{
			get { return zoomButton.Visible; }
			set { zoomButton.Visible = value; }
		}

		public bool ShowSaveButton
		{
			get { return saveButton.Visible; }
			set { saveButton.Visible = value; }
		}

		public bool EnableSaveButton
		{
			get { return saveButton.Enabled; }
			set { saveButton.Enabled = value; }
		}

		/// <summary>Result of the last print or save.</summary>
		[Browsable(false)]
		public ErrorNo ErrorNo
		{
			get { return errorNo; }
		}

		[Browsable(false)]
		public string ErrorMessage
		{
			get { return Document.GetErrorMessage(errorNo); }
		}
		#endregion

		#region methods
		/// <summary>Lets go of the document shown.</summary>
		public void Clear()
		{
			// Unlike setting Document to null, this leaves Enabled and the scroll position as they
			// are.
			document = null;
			errorNo = ErrorNo.Normal;
			Relayout();
		}

		/// <summary>Prints every page on the default printer.</summary>
		public ErrorNo PrintOut()
		{
			// A null name and null pages mean the default document name and every page.
			return PrintOut(null, null, 1);
		}

		/// <summary>Prints the pages pageInfo names ("1-3,5"; empty = all) copies times.</summary>
		public ErrorNo PrintOut(string documentName, string pageInfo, short printCopies)
		{
			if (document == null)
			{
				// Each result is stored in errorNo before it is returned, so ErrorMessage
				// describes it.
				return errorNo = ErrorNo.NoData;
			}
			return errorNo = ReportPrinter.Print(document, documentName, pageInfo, printCopies);
		}

		/// <summary>Saves the pages as a PDF file.</summary>
		public ErrorNo SavePdf(string fileName)
		{
			if (document == null)
			{
				return errorNo = ErrorNo.NoData;
			}
			if (string.IsNullOrEmpty(fileName))
			{
				return errorNo = ErrorNo.Param;
			}
			// The modeless window is refreshed once so its text is painted before the save blocks
			// this thread. The finally block closes it whether the save returns or throws.
			Form progress = null;
			if (showProgressDialog)
			{
				progress = new Form();
				progress.FormBorderStyle = FormBorderStyle.FixedDialog;
				progress.StartPosition = FormStartPosition.CenterParent;
				progress.ControlBox = false;
				progress.Size = new Size(360, 120);
				Label label = new Label();
				label.Dock = DockStyle.Fill;
				label.TextAlign = ContentAlignment.MiddleCenter;
				label.Text = progressDescription != null ? string.Join(Environment.NewLine, progressDescription) : "";
				progress.Controls.Add(label);
				progress.Show(FindForm());
				progress.Refresh();
			}
			try
			{
				return errorNo = ReportPrinter.SavePdf(document, fileName);
			}
			finally
			{
				if (progress != null)
				{
					progress.Close();
					progress.Dispose();
				}
			}
		}

		/// <summary>Saves the workbook of the report.</summary>
		public ErrorNo SaveAs(string fileName, ExcelVersion version)
		{
			if (document == null || document.ReportInfo.Count == 0)
			{
				return errorNo = ErrorNo.NoData;
			}
			if (string.IsNullOrEmpty(fileName))
			{
				return errorNo = ErrorNo.Param;
			}
			try
			{
				document.Save(fileName);
			}
			catch (IOException)
			{
				return errorNo = ErrorNo.Write;
			}
			catch (UnauthorizedAccessException)
			{
				return errorNo = ErrorNo.Write;
			}
			// A save that threw nothing still counts as Write if the file is missing afterwards.
			return errorNo = File.Exists(fileName) ? ErrorNo.Normal : ErrorNo.Write;
		}
		#endregion

		#region view
		private int PageCount
		{
			get { return document == null ? 0 : document.ViewData.Count; }
		}

		/// <summary>Zoom factor from 1/100 inch to pixels.</summary>
		internal float Scale()
		{
			float dpi;
			using (Graphics g = CreateGraphics())
			{
				dpi = g.DpiX;
			}
			// One hundredth of an inch is dpi / 100 pixels, and a positive zoom multiplies that:
			// 150% at 96 dpi gives 1.44.
			float unit = dpi / 100F;
			if (viewZoom > 0 || PageCount == 0)
			{
				return unit * (viewZoom > 0 ? viewZoom : 100) / 100F;
			}
			// Fit modes use only the first page's paper. The area leaves a gap on each side, the
			// width also leaves a scroll bar, and 32 pixels is the least. An 800-pixel panel with
			// a 17-pixel bar leaves 759, so an 826.8-wide paper fits at about 0.918.
			SizeF paper = ReportPageRenderer.PaperSize(document.ViewData[0]);
			float w = Math.Max(panel.ClientSize.Width - 2 * PageGap - SystemInformation.VerticalScrollBarWidth, 32);
			float h = Math.Max(panel.ClientSize.Height - 2 * PageGap, 32);
			float fitWidth = w / paper.Width;
			if (viewZoom == -2)
			{
				return fitWidth;
			}
			// The smaller of the two factors keeps the whole page visible.
			return Math.Min(fitWidth, h / paper.Height);
		}

		/// <summary>Places of the pages in pixels at the current zoom.</summary>
		internal List<RectangleF> PageRects()
		{
			List<RectangleF> rects = new List<RectangleF>();
			if (PageCount == 0)
			{
				return rects;
			}
			float k = Scale();
			// Pages start one gap from the corner and advance by their own size plus a gap. They
			// move along x when aside and along y otherwise, so pages of different paper keep
			// their own sizes.
			float x = PageGap, y = PageGap;
			foreach (ViewData vd in document.ViewData)
			{
				SizeF paper = ReportPageRenderer.PaperSize(vd);
				RectangleF r = new RectangleF(x, y, paper.Width * k, paper.Height * k);
				rects.Add(r);
				if (aside)
				{
					x += r.Width + PageGap;
				}
				else
				{
					y += r.Height + PageGap;
				}
			}
			return rects;
		}

		private void Relayout()
		{
			List<RectangleF> rects = PageRects();
			float w = 0, h = 0;
			foreach (RectangleF r in rects)
			{
				// The scroll area reaches one gap past the furthest page edge, rounded up to whole
				// pixels.
				w = Math.Max(w, r.Right + PageGap);
				h = Math.Max(h, r.Bottom + PageGap);
			}
			panel.AutoScrollMinSize = new Size((int)Math.Ceiling(w), (int)Math.Ceiling(h));
			panel.Invalidate();
		}

		private int CurrentPage()
		{
			List<RectangleF> rects = PageRects();
			// AutoScrollPosition reads as negative offsets, so adding it gives each page edge as
			// seen in the panel.
			Point scroll = panel.AutoScrollPosition;
			for (int i = 0; i < rects.Count; i++)
			{
				// The current page is the first whose far edge still lies beyond the leading gap.
				// If there is none, page 0 is returned.
				if ((aside ? rects[i].Right + scroll.X : rects[i].Bottom + scroll.Y) > PageGap)
				{
					return i;
				}
			}
			return 0;
		}

		private void GoToPage(int index)
		{
			List<RectangleF> rects = PageRects();
			// Out-of-range indexes do nothing, so Next on the last page, or Last with no pages,
			// leaves the view unchanged.
			if (index < 0 || index >= rects.Count)
			{
				return;
			}
			RectangleF r = rects[index];
			// Positive coordinates scroll the page to one gap from the top or left edge, and the
			// other axis returns to zero.
			panel.AutoScrollPosition = aside ? new Point((int)r.X - PageGap, 0) : new Point(0, (int)r.Y - PageGap);
			panel.Invalidate();
		}

		private void ZoomSelected()
		{
			switch (zoomButton.SelectedIndex)
			{
				case 0: ViewZoom = -2; break;
				case 1: ViewZoom = -1; break;
				default:
					// Later items have the percent sign stripped before parsing, so "75%" gives
					// 75.
					ViewZoom = int.Parse(((string)zoomButton.SelectedItem).TrimEnd('%'));
					break;
			}
		}

		private void SaveClicked()
		{
			if (document == null)
			{
				return;
			}
			using (SaveFileDialog dlg = new SaveFileDialog())
			{
				dlg.Title = string.IsNullOrEmpty(saveMessage) ? "保存" : saveMessage;
				dlg.Filter = "PDF (*.pdf)|*.pdf|Excel (*.xls)|*.xls";
				dlg.FileName = saveFileName ?? "";
				if (dlg.ShowDialog(FindForm()) != DialogResult.OK)
				{
					return;
				}
				// Filter index 2 is the Excel entry, saved as ver2003; any other choice writes a
				// PDF.
				ErrorNo e = dlg.FilterIndex == 2
					? SaveAs(dlg.FileName, ExcelVersion.ver2003)
					: SavePdf(dlg.FileName);
				if (e != ErrorNo.Normal)
				{
					// ErrorMessage reads the errorNo that SaveAs or SavePdf just stored.
					MessageBox.Show(FindForm(), ErrorMessage, dlg.Title, MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
		}

		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			// Only fit zooms depend on the panel size, so only they relayout on resize.
			if (viewZoom < 0)
			{
				Relayout();
			}
		}

		internal void PaintPages(Graphics g, Rectangle clip)
		{
			g.Clear(SystemColors.AppWorkspace);
			if (PageCount == 0)
			{
				return;
			}
			float k = Scale();
			List<RectangleF> rects = PageRects();
			Point scroll = panel.AutoScrollPosition;
			for (int i = 0; i < rects.Count; i++)
			{
				RectangleF r = rects[i];
				// Pages are shifted by the scroll position and skipped when they lie outside the
				// clip rectangle.
				r.Offset(scroll.X, scroll.Y);
				if (!r.IntersectsWith(clip))
				{
					continue;
				}
				g.FillRectangle(Brushes.White, r);
				if (showReportFrame != ReportFrame.None)
				{
					g.DrawRectangle(Pens.Black, r.X, r.Y, r.Width, r.Height);
				}
				// Saving the state first makes each page start from the untransformed Graphics.
				// The scale k lets the renderer keep drawing in 1/100 inch.
				System.Drawing.Drawing2D.GraphicsState state = g.Save();
				g.SetClip(r);
				g.TranslateTransform(r.X, r.Y);
				g.ScaleTransform(k, k);
				ReportPageRenderer.Draw(document, document.ViewData[i], new ViewGraphics(g, GraphicsMode.Graphics));
				g.Restore(state);
			}
		}
		#endregion

		/// <summary>The scrolling surface the pages are painted on.</summary>
		private class PagePanel : Panel
		{
			private readonly ViewerControl owner;

			internal PagePanel(ViewerControl owner)
			{
				this.owner = owner;
				AutoScroll = true;
				DoubleBuffered = true;
				// These styles send all painting through OnPaint into a double buffer, and
				// AutoScroll scrolls to AutoScrollMinSize.
				SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.OptimizedDoubleBuffer, true);
			}

			protected override void OnPaint(PaintEventArgs e)
			{
				owner.PaintPages(e.Graphics, e.ClipRectangle);
			}

			protected override void OnScroll(ScrollEventArgs se)
			{
				base.OnScroll(se);
				// The whole panel is repainted after a scroll so the pages are redrawn at their
				// new offsets.
				Invalidate();
			}
		}
	}
}
