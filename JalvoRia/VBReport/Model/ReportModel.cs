/*
 * Plain data holders for the report model, with almost no behaviour of their own: ViewData gathers
 * one drawn page, meaning its cell attributes, fonts, shapes, cells, merges, validations and page
 * geometry, while ReportInfo tracks a page's place in the report stream. CellData and the shape
 * parts keep long positions into the work stream rather than the content itself. CellPosition
 * turns a zero-based range into A1 text through Tools.CellName. The conditional-formatting,
 * validation and hyperlink types hang off ViewData as arrays that stay null until set.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

namespace JalvoRia.VBReport
{
	/// <summary>One page (sheet) of a report as the viewer draws it.</summary>
	public class ViewData : IDisposable
	{
		public string sheetName = "";
		/// <summary>
		/// Starts at -1, the same value SheetRead.SheetNo returns when no sheet has the name asked
		/// for.
		/// </summary>
		public int sheetNo = -1;
		public string area = "";
		public bool isVisible = true;
		public bool isDspZeros = true;
		public bool isComplete;

		public string defFontName = "";
		public double defFontPoint;
		public int defFontColor;
		public int defFontStyle;
		public int defFontULine;

		public string headerString = "";
		public string footerString = "";
		public int headerOrg;
		public int footerOrg;
		public int headerMargin;
		public int footerMargin;
		public Rectangle marginOrg;
		public Rectangle marginArea;

		/// <summary>
		/// These counts are kept apart from the lists below; Dispose empties the lists but leaves
		/// the counts unchanged.
		/// </summary>
		public int attrCount;
		public int fontCount;
		public int dataCount;
		public int shapeCount;
		public List<CellAttrInfo> attrInfo = new List<CellAttrInfo>();
		public List<FontInfo> fontInfo = new List<FontInfo>();
		/// <summary>
		/// Starts as an empty array, not null, unlike nameArray and the arrays after
		/// mergeRectArray.
		/// </summary>
		public string[] formatArray = new string[0];
		public List<ShapeInfo> shapeInfo = new List<ShapeInfo>();
		public List<CellData> cellData = new List<CellData>();
		public List<string> nameArray;
		public Rectangle[] mergeRectArray = new Rectangle[0];
		public DataValidation[] dataValidations;
		public ConditionalFormatting[] conditionalFormattings;
		public Hyperlink[] hyperlinks;

		public int paperKind;
		/// <summary>
		/// 100 percent by default, the same fallback SheetRead.PageMode uses when the print setup's
		/// scale is zero or negative.
		/// </summary>
		public int scale = 100;
		/// <summary>
		/// SheetRead.PageMode writes 1 for portrait and 2 for landscape, so the default 0 is
		/// neither.
		/// </summary>
		public int orientation;
		public int resolution;
		public string paperName = "";
		public int paperWidthOrg;
		public int paperHeightOrg;
		public int paperWidth;
		public int paperHeight;
		public bool userPaper;
		public PaperInfo paperInfo;

		public int[] widthOrg = new int[0];
		public int[] heightOrg = new int[0];
		public int[] cellWidth = new int[0];
		public int[] cellHeight = new int[0];
		public List<int> breakV = new List<int>();
		public List<int> breakH = new List<int>();
		public int order;
		public int center;
		public Rectangle[] printAreas;

		public List<Rectangle> pageRect = new List<Rectangle>();
		public int pageRectCount;
		public Point offset;
		public int setPage;

		/// <summary>
		/// Only the five lists are cleared; the arrays, counts and geometry keep their values, and
		/// the object can still be used with empty lists.
		/// </summary>
		public void Dispose()
		{
			attrInfo.Clear();
			fontInfo.Clear();
			shapeInfo.Clear();
			cellData.Clear();
			pageRect.Clear();
		}
	}

	/// <summary>One page of a report in the report stream: where its data lies and its saved file.</summary>
	public class ReportInfo
	{
		public string fileName = "";
		public string sheetName = "";
		public string pageInfo = "";
		public int pageCount;
		public int realPageCount;
		public long offset;
		public int size;
		public bool isSaved;
		public bool isReload;
		public bool isRestore;
	}

	/// <summary>Cell attribute (an XF record): font, format, alignment, borders, fill.</summary>
	public class CellAttrInfo
	{
		/// <summary>
		/// SheetRead.Attr sets ifnt through fls but leaves alcO, trot, fMergeCell and the icv
		/// colour fields for the caller.
		/// </summary>
		public int ifnt;
		public int ifmt;
		public int fLocked;
		public int fHidden;
		public int alc;
		public int fWrap;
		public int alcV;
		public int alcO;
		public int trot;
		public int cIndent;
		public int fShrinkToFit;
		public int fMergeCell;
		public int dgLeft;
		public int dgRight;
		public int dgTop;
		public int dgBottom;
		public int dgDiag;
		public int icvLeft;
		public int icvRight;
		public int icvTop;
		public int icvBottom;
		public int icvDiag;
		public int grbitDiag;
		public int fls;
		public int icvFore;
		public int icvBack;

		/// <summary>
		/// MemberwiseClone keeps the runtime type, and every field is an int, so cloning a
		/// Formatting returns an independent Formatting with b, i, u, strike and indexed copied
		/// too.
		/// </summary>
		public CellAttrInfo CopyTo()
		{
			return (CellAttrInfo)MemberwiseClone();
		}
	}

	/// <summary>The format part of a conditional-formatting rule.</summary>
	public class Formatting : CellAttrInfo
	{
		public int b;
		public int i;
		public int u;
		public int strike;
		public uint indexed;
	}

	/// <summary>
	/// The fields match what SheetRead.IndexedFont outputs: points are FontHeight / 20, the colour
	/// is a palette index (64 meaning automatic), and style bits are 1 bold, 2 italic, 4 strikeout.
	/// </summary>
	public class FontInfo
	{
		public string fontName = "";
		public double fontPoint;
		public int fontColor;
		public int fontStyle;
		public int fontULine;
	}

	/// <summary>A run of text with its font, as written to the work stream.</summary>
	public class TextInfo
	{
		/// <summary>
		/// WorkStream.WriteTextInfo writes this shared instance in place of null entries, so
		/// changing its fields changes what every null entry is written as.
		/// </summary>
		public static readonly TextInfo Blank = new TextInfo();

		public int type;
		public string fontName = "";
		public double fontPoint;
		public int fontColor;
		public int fontStyle;
		public int fontULine;
		public bool isEmpty;
		/// <summary>
		/// WorkStream stores this as ToArgb and reads it back with FromArgb, so a named colour
		/// comes back as an unnamed Color with the same ARGB value.
		/// </summary>
		public Color textColor = Color.Black;
		public string text = "";
	}

	/// <summary>One cell of a page: its area (X,Y start; Width,Height end) and its record in the work stream.</summary>
	public class CellData
	{
		/// <summary>
		/// Held as a long to match the offsets WorkStream.Seek takes.
		/// </summary>
		public long pos;
		public Rectangle start;
		public Rectangle end;
		public int type;
		public string fmt;
		public int sign;
		public string formula;
		public bool isValidFormula;
	}

	public class PaperInfo
	{
		public int Kind;
		public string PaperName = "";
		public int Width;
		public int Height;
	}

	/// <summary>A cell range (sx,sy)-(ex,ey), zero-based, with an A1 text or a formula text.</summary>
	public class CellPosition
	{
		public int sx;
		public int sy;
		public int ex;
		public int ey;
		/// <summary>
		/// Null unless the second constructor set it; when set, CellString returns it as is, even
		/// if it does not match sx..ey.
		/// </summary>
		private string cellString;

		public CellPosition(int sx, int sy, int ex, int ey)
		{
			this.sx = sx;
			this.sy = sy;
			this.ex = ex;
			this.ey = ey;
		}

		public CellPosition(string cellString, int sx, int sy, int ex, int ey) : this(sx, sy, ex, ey)
		{
			this.cellString = cellString;
		}

		/// <summary>From a rectangle whose Width and Height hold the end column and row.</summary>
		public CellPosition(Rectangle r) : this(r.X, r.Y, r.Width < 0 ? r.X : r.Width, r.Height < 0 ? r.Y : r.Height)
		{
		}

		public string CellString
		{
			get
			{
				if (cellString != null)
				{
					return cellString;
				}
				// Example: (0,0)-(2,4) gives "A1:C5", while (27,1)-(27,1) gives just "AB2", since
				// ColumnName maps 27 to 28, then takes remainder 1 ('B') and quotient 1 ('A').
				string s = Tools.CellName(sx, sy);
				if (ex != sx || ey != sy)
				{
					s += ":" + Tools.CellName(ex, ey);
				}
				return s;
			}
		}
	}

	public class CellPositionCollection : List<CellPosition>
	{
	}

	public class ShapeInfo
	{
		public int shapeType;
		public int drawType;
		public string name = "";
		public int angle;
		public int yellowPoint1;
		public int yellowPoint2;
		public bool flipH;
		public bool flipV;
		public Rectangle rect;
		public Rectangle rectRelative;
		/// <summary>
		/// These four parts are created with the shape, so they are never null unless replaced.
		/// </summary>
		public ShapeLine shapeLine = new ShapeLine();
		public ShapeFill shapeFill = new ShapeFill();
		public ShapeText shapeText = new ShapeText();
		public ShapeObject shapeObject = new ShapeObject();
		public byte[] image;
		public Type imageType;
	}

	public class ShapeLine
	{
		public int width;
		public uint style;
		public Color foreColor = Color.Black;
		public Color backColor = Color.White;
		public byte arrowStyleS;
		public byte arrowStyleE;
		public int arrowSizeS;
		public int arrowSizeE;
	}

	public class ShapeFill
	{
		public uint style;
		public Color foreColor = Color.White;
		public Color backColor = Color.White;
	}

	public class ShapeText
	{
		public int alcH;
		public int alcV;
		public int alcO97;
		public byte space;
		/// <summary>
		/// Starts at -1 rather than 0, because 0 is a real position at the start of the stream.
		/// </summary>
		public long pos = -1;
		public Rectangle margin;
	}

	public class ShapeObject
	{
		public long pos = -1;
		public int handle;
		public byte[] oleImage;
	}

	public class ConditionalFormatting
	{
		/// <summary>
		/// SheetRead.FirstRange fills this from the first range only and leaves it null when there
		/// are no ranges.
		/// </summary>
		public CellPosition cellPosition;
		/// <summary>
		/// FirstRange returns with this list empty; rules are added afterwards.
		/// </summary>
		public List<ConditionalFormattingRule> cfRules = new List<ConditionalFormattingRule>();
	}

	public class ConditionalFormattingRule
	{
		public int type;
		/// <summary>
		/// The leading underscore is needed because operator is a C# keyword.
		/// </summary>
		public int _operator;
		public int priority;
		public int stopIfTrue;
		public string[] formula = new string[0];
		public Formatting dxf;
		public Point[] fitPosition;
	}

	public class Hyperlink
	{
		public CellPosition cellPosition;
		public string hyperlink;
	}

	public enum DataValidationType
	{
		DTN_NO_RESTRICTION = 0,
		DTN_WHOLE_NUMBER = 1,
		DTN_DECIMAL = 2,
		DDL_DOWNLIST = 3,
		DTN_DATE = 4,
		DTN_TIME = 5,
		DTN_TEXT_LENGTH = 6,
	}

	public enum DataValidationOperator
	{
	}

	public class DataValidation
	{
		public DataValidationType type;
		public DataValidationOperator _operator;
		public int allowBlank;
		public int showInputMessage;
		public int showErrorMessage;
		public string promptTitle;
		public string errorTitle;
		public string prompt;
		public string error;
		public double min;
		public double max;
		public string[] data;
		public CellPositionCollection cellPositions;
	}

	/// <summary>Automation access of a Document (the Excel automation part uses the rest).</summary>
	public class ReportAutomation : IDisposable
	{
		public Document Document;

		public void Dispose()
		{
			// This only drops the reference; the Document itself is not disposed here.
			Document = null;
		}
	}

	/// <summary>Ends the Excel tasks the automation part started (no Excel here).</summary>
	public class ReleaseExcelTask
	{
	}
}
