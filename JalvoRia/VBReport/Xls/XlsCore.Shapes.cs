/*
 * Flattens the current sheet's drawing tree into a list and hands its shapes out one at a time.
 * GetShapeCount rebuilds the list from whichever sheet is current and resets the cursor.
 * GetShapeInfo reads the shape at the cursor, advances it, and fills in its drawing data, anchor
 * and text, using SetText for the text. GetImageData returns the bytes that a picture shape's
 * blipNo points to.
 */
using System.Collections.Generic;
using System.Drawing;
using JalvoRia.Xls;
using NPOI.HSSF.UserModel;
using NPOI.SS.UserModel;

namespace JalvoRia.VBReport.Xls
{
	public partial class XlsCore
	{
		/// <summary>
		/// Shapes in depth-first order, each group ahead of its members; null until the first
		/// GetShapeCount.
		/// </summary>
		private List<HSSFShape> shapes;
		/// <summary>
		/// Index of the shape the next GetShapeInfo returns.
		/// </summary>
		private int shapeIndex;

		/// <summary>Number of shapes of the current sheet (groups count with their members) and the next shape number.</summary>
		public ErrorNo GetShapeCount(ref int count, ref int shapeNo)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			shapes = new List<HSSFShape>();
			// A sheet without drawings yields no patriarch, which leaves the list empty and count
			// at 0.
			HSSFPatriarch patriarch = ((HSSFSheet)workbook.GetSheetAt(sheetNo)).DrawingPatriarch as HSSFPatriarch;
			if (patriarch != null)
			{
				foreach (HSSFShape s in patriarch.Children)
				{
					AddShape(s);
				}
			}
			count = shapes.Count;
			shapeNo = 0;
			shapeIndex = 0;
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>
		/// Pre-order recursion: a group holding two rectangles adds three entries with the group
		/// first, so nested groups are counted at every level.
		/// </summary>
		private void AddShape(HSSFShape s)
		{
			shapes.Add(s);
			HSSFShapeGroup g = s as HSSFShapeGroup;
			if (g != null)
			{
				foreach (HSSFShape c in g.Children)
				{
					AddShape(c);
				}
			}
		}

		/// <summary>
		/// The next shape (first restarts): shapeType 1 line, 2 rectangle, 3 oval, 5 group,
		/// 6 text box, 8 picture, 0 other; its drawing data, anchor and text.
		/// </summary>
		public ErrorNo GetShapeInfo(ref int shapeType, ref SHAPEDATA si, ref SHAPEPOSITION pos, ref TEXTBOXINFO ti, bool first)
		{
			if (!IsOpen())
			{
				return errorNo;
			}
			// Calling GetShapeInfo before GetShapeCount builds the list here.
			if (shapes == null)
			{
				int c = 0, n = 0;
				GetShapeCount(ref c, ref n);
			}
			if (first)
			{
				shapeIndex = 0;
			}
			// Past the last shape only shapeType and errorNo change; si, pos and ti keep what they
			// held.
			if (shapeIndex >= shapes.Count)
			{
				shapeType = 0;
				return errorNo = ErrorNo.EndOfData;
			}
			HSSFShape s = shapes[shapeIndex++];
			si = new SHAPEDATA();
			pos = new SHAPEPOSITION();
			// A ti passed in is reused, and SetText leaves it untouched for a shape without text.
			if (ti == null)
			{
				ti = new TEXTBOXINFO();
			}
			HSSFClientAnchor a = s.Anchor as HSSFClientAnchor;
			if (a != null)
			{
				pos.sx = a.Col1;
				pos.sy = a.Row1;
				pos.ex = a.Col2;
				pos.ey = a.Row2;
				pos.sxh = a.Dx1;
				pos.syv = a.Dy1;
				pos.exh = a.Dx2;
				pos.eyv = a.Dy2;
			}
			else
			{
				// -1 marks a shape whose anchor is not a client anchor, such as a member of a
				// group.
				pos.sx = pos.sy = pos.ex = pos.ey = -1;
			}
			si.name = s.ShapeName ?? "";
			si.angle = s.RotationDegree;
			// 0xFFFFFFFF stands for no line; real colours keep only their low 24 bits.
			si.lineColor = s.IsNoFill && s.LineStyle == LineStyle.None ? 0xFFFFFFFF : (uint)(s.LineStyleColor & 0xFFFFFF);
			if (s.LineStyle == LineStyle.None)
			{
				si.lineColor = 0xFFFFFFFF;
			}
			// Holds the line colour even when lineColor says there is no line.
			si.lineForeColor = (uint)(s.LineStyleColor & 0xFFFFFF);
			si.lineWidth = (int)s.LineWidth;
			si.lineDash = (int)s.LineStyle;
			si.isNoFill = s.IsNoFill;
			si.fillColor = (uint)(s.FillColor & 0xFFFFFF);
			if (s is HSSFShapeGroup)
			{
				shapeType = 5;
			}
			else if (s is HSSFPicture)
			{
				shapeType = 8;
				si.isImage = true;
				si.blipNo = ((HSSFPicture)s).PictureIndex;
				si.figureNo = 75;
			}
			else if (s is HSSFTextbox)
			{
				shapeType = 6;
				si.isTextBox = true;
				si.figureNo = 202;
				HSSFTextbox tb = (HSSFTextbox)s;
				si.textMargin = new Rectangle(tb.MarginLeft, tb.MarginTop, tb.MarginRight, tb.MarginBottom);
				ti.textBox.alcH = (int)tb.HorizontalAlignment;
				ti.textBox.alcV = (int)tb.VerticalAlignment;
				SetText(tb.String as HSSFRichTextString, ti);
			}
			else if (s is HSSFSimpleShape)
			{
				HSSFSimpleShape ss = (HSSFSimpleShape)s;
				switch (ss.ShapeType)
				{
					case HSSFSimpleShape.OBJECT_TYPE_LINE:
						shapeType = 1;
						si.figureNo = 20;
						break;
					case HSSFSimpleShape.OBJECT_TYPE_RECTANGLE:
						shapeType = 2;
						si.figureNo = 1;
						break;
					case HSSFSimpleShape.OBJECT_TYPE_OVAL:
						shapeType = 3;
						si.figureNo = 3;
						break;
					default:
						shapeType = 0;
						break;
				}
				SetText(ss.String as HSSFRichTextString, ti);
			}
			else
			{
				shapeType = 0;
			}
			return errorNo = ErrorNo.Normal;
		}

		/// <summary>Text and font runs of a shape into ti.textData; the last run entry marks the end.</summary>
		private void SetText(HSSFRichTextString text, TEXTBOXINFO ti)
		{
			if (text == null || string.IsNullOrEmpty(text.String))
			{
				return;
			}
			string s = text.String;
			int runs = text.NumFormattingRuns;
			List<int> first = new List<int>();
			List<int> font = new List<int>();
			// A leading entry (0, font 0) covers text before the first run. For example, "Hello"
			// with one run at 2 using font 5 gives first [0,2,5], fntNo [0,5,0] and cbRuns 3.
			if (runs == 0 || text.GetIndexOfFormattingRun(0) > 0)
			{
				first.Add(0);
				font.Add(0);
			}
			for (int i = 0; i < runs; i++)
			{
				first.Add(text.GetIndexOfFormattingRun(i));
				font.Add(text.GetFontOfFormattingRun(i));
			}
			first.Add(s.Length);
			font.Add(0);
			ti.textData.s = s;
			ti.textData.first = first.ToArray();
			ti.textData.fntNo = font.ToArray();
			ti.textBox.cch = s.Length;
			ti.textBox.cbRuns = first.Count;
		}

		/// <summary>Bytes of picture blipNo (1-based) of the book, or null.</summary>
		public byte[] GetImageData(int blipNo)
		{
			if (!IsOpen())
			{
				return null;
			}
			// If the result is not a generic list, the non-generic branch below reads it as
			// IPictureData.
			IList<HSSFPictureData> pictures = workbook.GetAllPictures() as IList<HSSFPictureData>;
			if (pictures == null)
			{
				System.Collections.IList all = workbook.GetAllPictures();
				// blipNo is 1-based, so blipNo 1 reads element 0; values out of range give null.
				if (blipNo < 1 || blipNo > all.Count)
				{
					return null;
				}
				return ((IPictureData)all[blipNo - 1]).Data;
			}
			if (blipNo < 1 || blipNo > pictures.Count)
			{
				return null;
			}
			return pictures[blipNo - 1].Data;
		}
	}
}
