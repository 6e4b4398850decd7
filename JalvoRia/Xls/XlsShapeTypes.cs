using System.Drawing;

namespace JalvoRia.Xls
{
	/// <summary>Drawing data of one shape of an .xls sheet (colours 0x00BBGGRR, or 0x1000000 | palette index).</summary>
	public struct SHAPEDATA
	{
		public string name;
		public int shapeType;
		public int figureNo;
		public int angle;
		public int yellowPoint1;
		public int yellowPoint2;
		public uint lineColor;
		public uint lineForeColor;
		public uint lineBackColor;
		public int lineWidth;
		public int lineDash;
		public int lineStyle;
		public int linePattern;
		public int arrowStyleS;
		public int arrowStyleE;
		public int arrowSizeS;
		public int arrowSizeE;
		public bool isNoFill;
		public bool isHalfCls;
		public int fillEffect;
		public uint fillColor;
		public uint foreColor;
		public uint backColor;
		public int patternNo;
		public int textureNo;
		public uint gradForeColor;
		public uint gradBackColor;
		public int colorType;
		public int gradation;
		public int fixedType;
		public int variation;
		public Rectangle textMargin;
		public bool isTextBox;
		public bool isImage;
		public bool isOle;
		public bool bMetafile;
		public int blipNo;
	}

	/// <summary>Anchor of a shape: cells (sx,sy)-(ex,ey) and offsets in them (sxh,syv,exh,eyv).</summary>
	public struct SHAPEPOSITION
	{
		public int sx;
		public int sy;
		public int ex;
		public int ey;
		public int sxh;
		public int syv;
		public int exh;
		public int eyv;
	}

	/// <summary>Text box of a shape: its layout (textBox) and its text with font runs (textData).</summary>
	public class TEXTBOXINFO
	{
		public TEXTBOX textBox = new TEXTBOX();
		public TEXTDATA textData = new TEXTDATA();
		public int alcH;
		public int alcV;
		public int rot;
		public int row;
		public int[] col = new int[0];

		public void Init()
		{
			textBox = new TEXTBOX();
			textData = new TEXTDATA();
			alcH = alcV = rot = row = 0;
			col = new int[0];
		}
	}

	/// <summary>Text box layout: alignment (1 left/top .. 3 right/bottom, 4 justify, 7 distributed), rotation, runs.</summary>
	public class TEXTBOX
	{
		public int alcH;
		public int alcV;
		public int rot;
		public bool isSpace;
		public int cch;
		public int cbRuns;
	}

	/// <summary>Text of a text box; run j starts at first[j] and uses font fntNo[j]; the last entry ends the text.</summary>
	public class TEXTDATA
	{
		public string s = "";
		public int[] first = new int[0];
		public int[] fntNo = new int[0];
	}
}
