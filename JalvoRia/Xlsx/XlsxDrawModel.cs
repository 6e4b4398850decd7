/*
 * Holds the in-memory model of a sheet's DrawingML drawing part, and the small converters that
 * turn its attribute strings into numbers. XlsxDrawValue gathers one shape's anchors, line, fill,
 * style references, text body and picture fields; XlsxDrawFill, XlsxDrawLn, XlsxDrawTxBody and
 * XlsxDrawAnchor are its parts, all initialised to empty instances. The ST_ classes map DrawingML
 * enumeration names to integer codes, with a fallback code for names they do not list. XlsxXmlNs
 * supplies the namespaces and tolerant attribute parsers used by XlsxDrawFill.From. CT_txBody
 * keeps the raw a:txBody element, and exposes only the text of its first paragraph's first run
 * through a chain of wrappers.
 */
namespace JalvoRia.Xlsx
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Globalization;
    using System.Xml.Linq;

    /// <summary>A drawing shape as the xlsx core hands it to the Document (XlsxCore.GetShapeData).</summary>
    public class SHAPEDATA
    {
        public int shapeType;
        public int drawType;
        /// <summary>
        /// Defaults to an empty string rather than null.
        /// </summary>
        public string name = "";
        public int angle;
        public int yellowPoint1;
        public int yellowPoint2;
        public bool flipH;
        public bool flipV;
        public int lineCap;
        public int lineColor;
        public int lineDash;
        public int lineStyle;
        public int lineWidth;
        public int arrowStyleS;
        public int arrowSizeS;
        public int arrowStyleE;
        public int arrowSizeE;
        public bool isNoFill;
        public bool isHalfCls;
        public int fillColor;
        public int fillEffect;
        public bool isImage;
        public byte[] image;
        public bool bMetafile;
        public bool isTextBox;
        public Rectangle textMargin;
        /// <summary>
        /// Starts true, so a shape prints with the sheet unless a reader clears it.
        /// </summary>
        public bool fPrintsWithSheet = true;
    }

    /// <summary>Anchor of a shape: start/end cell and the offsets in them (pixels).</summary>
    public class SHAPEPOSITION
    {
        public int sx, sxh, sy, syv;
        public int ex, exh, ey, eyv;
    }

    /// <summary>Text layout of a text box: alignment codes, direction, paragraphs and runs per paragraph.</summary>
    public class TEXTBOXINFO
    {
        public short alcH;
        public short alcV;
        public short rot;
        public int row;
        /// <summary>
        /// Starts as an empty array rather than null, so Length can be read before any column is
        /// assigned.
        /// </summary>
        public int[] col = new int[0];
    }

    /// <summary>One text run of a text box with its font.</summary>
    public class TEXTBOXDATA
    {
        public string text = "";
        public string fontName = "";
        public double fontPoint;
        public int fontStyle;
        public int fontULine;
        public int fontColor;
    }

    /// <summary>
    /// The members take the implicit values 0, 1 and 2.
    /// </summary>
    enum XlsxDrawType
    {
        Shape = 0,
        Connector,
        Picture,
    }

    /// <summary>Preset shapes with their Office drawing (msosp) numbers.</summary>
    enum xlsxShapeType
    {
        notPrimitive = 0,
        rect = 1,
        roundRect = 2,
        ellipse = 3,
        diamond = 4,
        triangle = 5,
        rtTriangle = 6,
        parallelogram = 7,
        trapezoid = 8,
        hexagon = 9,
        octagon = 10,
        plus = 11,
        star5 = 12,
        rightArrow = 13,
        /// <summary>
        /// The numbers are not consecutive (14, 17 and 18 are skipped). Casting an unlisted number
        /// to this enum gives a value with no named member.
        /// </summary>
        homePlate = 15,
        cube = 16,
        arc = 19,
        line = 20,
        plaque = 21,
        can = 22,
        donut = 23,
        foldedCorner = 65,
        frame = 75,
        bevel = 84,
        leftBracket = 85,
        rightBracket = 86,
        leftBrace = 87,
        rightBrace = 88,
        bracketPair = 185,
        bracePair = 186,
        textBox = 202,
    }

    /// <summary>A colour of DrawingML: a theme colour (schemeClr, 1-based index, 0 none) with its changes, or RGB hex.</summary>
    class XlsxDrawFill
    {
        /// <summary>
        /// Zero means no theme colour, because SchemeIndex returns 0 for missing or unknown names.
        /// </summary>
        internal int schemeClr_val;
        /// <summary>
        /// These hold the raw val attribute of the matching child element, or 0 when the child is
        /// absent, so an explicit 0 cannot be told apart from a missing modifier.
        /// </summary>
        internal int schemeClr_lumMod_val;
        internal int schemeClr_lumOff_val;
        internal int schemeClr_shade_val;
        internal int schemeClr_alpha_val;
        /// <summary>
        /// Stays null when the element has neither srgbClr nor sysClr.
        /// </summary>
        internal string srgbClr_val;
        internal int srgbClr_alpha_val;

        /// <summary>Theme colour names by index (1 dk1 ... 12 folHlink; tx/bg are their aliases).</summary>
        internal static int SchemeIndex(string val)
        {
            // Aliases share an index: "bg1" gives 2, the same as "lt1". A null or unknown name
            // falls to the default case and gives 0.
            switch (val)
            {
                case "dk1": case "tx1": return 1;
                case "lt1": case "bg1": return 2;
                case "dk2": case "tx2": return 3;
                case "lt2": case "bg2": return 4;
                case "accent1": return 5;
                case "accent2": return 6;
                case "accent3": return 7;
                case "accent4": return 8;
                case "accent5": return 9;
                case "accent6": return 10;
                case "hlink": return 11;
                case "folHlink": return 12;
                default: return 0;
            }
        }

        /// <summary>Reads the colour element (solidFill, a style reference, ...) holding schemeClr/srgbClr/sysClr.</summary>
        internal static XlsxDrawFill From(XElement e)
        {
            XlsxDrawFill f = new XlsxDrawFill();
            // A missing element yields a fill with every number at 0 and srgbClr_val null.
            if (e == null)
                return f;
            XNamespace a = XlsxXmlNs.A;
            XElement scheme = e.Element(a + "schemeClr");
            if (scheme != null)
            {
                f.schemeClr_val = SchemeIndex((string)scheme.Attribute("val"));
                f.schemeClr_lumMod_val = ChildVal(scheme, "lumMod");
                f.schemeClr_lumOff_val = ChildVal(scheme, "lumOff");
                f.schemeClr_shade_val = ChildVal(scheme, "shade");
                f.schemeClr_alpha_val = ChildVal(scheme, "alpha");
            }
            // The theme and RGB parts are read independently, so one element can fill both sets of
            // fields.
            XElement srgb = e.Element(a + "srgbClr");
            if (srgb != null)
            {
                f.srgbClr_val = (string)srgb.Attribute("val");
                f.srgbClr_alpha_val = ChildVal(srgb, "alpha");
            }
            // Read last, so when both srgbClr and sysClr are present, sysClr's lastClr replaces
            // the srgbClr value. A sysClr without lastClr leaves srgbClr_val null.
            XElement sys = e.Element(a + "sysClr");
            if (sys != null)
            {
                f.srgbClr_val = (string)sys.Attribute("lastClr");
                f.srgbClr_alpha_val = ChildVal(sys, "alpha");
            }
            return f;
        }

        /// <summary>
        /// For &lt;a:lumMod val="75000"/&gt; this returns 75000. A missing child or a val that is
        /// not an integer returns 0.
        /// </summary>
        private static int ChildVal(XElement e, string name)
        {
            XElement c = e.Element(XlsxXmlNs.A + name);
            return c == null ? 0 : XlsxXmlNs.Int(c.Attribute("val"), 0);
        }
    }

    class XlsxDrawLn
    {
        internal string cap;
        internal bool isNoFill;
        internal XlsxDrawFill solidFill = new XlsxDrawFill();
        internal string prstDash;
        /// <summary>
        /// Starts at -1, which differs from the 0 that ST_CompoundLine.GetIndex returns for "none"
        /// or null.
        /// </summary>
        internal int cmpd = -1;
        internal int w;
        internal string headEnd_type, headEnd_w, headEnd_len;
        internal string tailEnd_type, tailEnd_w, tailEnd_len;
    }

    class XlsxDrawStyle
    {
        internal XlsxDrawFill lnRef = new XlsxDrawFill();
        internal XlsxDrawFill fillRef = new XlsxDrawFill();
        internal XlsxDrawFill fontRef = new XlsxDrawFill();
    }

    class XlsxDrawAvLst_gd
    {
        internal string name;
        internal string fmla;
    }

    class XlsxDrawAvLst
    {
        internal List<XlsxDrawAvLst_gd> gd = new List<XlsxDrawAvLst_gd>();
    }

    class XlsxDrawLatin
    {
        internal string typeface;
    }

    class XlsxDrawTxBody_r
    {
        internal string t;
        internal XlsxDrawLatin latin = new XlsxDrawLatin();
        internal int sz;
        internal int b;
        internal int i;
        internal string strike;
        internal int baseline;
        internal string u;
        internal XlsxDrawFill rPr_solidFill = new XlsxDrawFill();
    }

    class XlsxDrawTxBody_p
    {
        internal string pPr_algn;
        internal List<XlsxDrawTxBody_r> rs = new List<XlsxDrawTxBody_r>();
    }

    class XlsxDrawTxBody
    {
        internal List<XlsxDrawTxBody_p> ps = new List<XlsxDrawTxBody_p>();
        /// <summary>
        /// The defaults are 90000 EMU (2.5 mm) left and right and 46800 EMU (1.3 mm) top and
        /// bottom, at 360000 EMU per centimetre.
        /// </summary>
        internal int lIns = 90000;
        internal int tIns = 46800;
        internal int rIns = 90000;
        internal int bIns = 46800;
        internal int anchor;
        internal int vert;
        internal int anchorCtr;
    }

    /// <summary>A cell anchor: column/row and the offset in it in EMU; -1 when absent.</summary>
    class XlsxDrawAnchor
    {
        /// <summary>
        /// Every value starts at -1, so an anchor that was never read can be told apart from cell 0
        /// with offset 0.
        /// </summary>
        internal int col = -1;
        internal int colOff = -1;
        internal int row = -1;
        internal int rowOff = -1;
    }

    /// <summary>One shape, connector or picture of a sheet's drawing part.</summary>
    class XlsxDrawValue
    {
        internal XlsxDrawType DrawType;
        internal int ShapeType;
        internal string name = "";
        internal XlsxDrawAvLst avLst = new XlsxDrawAvLst();
        internal XlsxDrawLn ln = new XlsxDrawLn();
        internal XlsxDrawStyle style = new XlsxDrawStyle();
        internal int xfrm_rot;
        internal bool isFlipH;
        internal bool isFlipV;
        internal bool isNoFill;
        internal XlsxDrawFill solidFill = new XlsxDrawFill();
        internal byte[] pEntry;
        internal int dwSize;
        internal string fileName = "";
        internal bool isTextBox;
        internal XlsxDrawTxBody txBody = new XlsxDrawTxBody();
        internal CT_txBody txBody_DontTouch = new CT_txBody();
        internal XlsxDrawAnchor from = new XlsxDrawAnchor();
        internal XlsxDrawAnchor to = new XlsxDrawAnchor();
        internal int ext_cx;
        internal int ext_cy;
        internal bool fPrintsWithSheet = true;
    }

    /// <summary>The text body of a shape as written in the file (a:txBody), kept untouched.</summary>
    class CT_txBody
    {
        internal XElement element;

        /// <summary>
        /// Returns the first a:p wrapped in CT_p, or null. The result is typed object, so callers
        /// cast it and then walk CT_p.GetFirstChild and CT_r.t.nodeValue to reach the first run's
        /// text.
        /// </summary>
        internal object GetFirstChild()
        {
            if (element == null)
                return null;
            XElement p = element.Element(XlsxXmlNs.A + "p");
            return p == null ? null : new CT_p(p);
        }

        internal void Copy(CT_txBody source)
        {
            // The XElement copy constructor makes a deep copy, so later edits to either body do
            // not reach the other. A source with no element leaves this one null. source itself
            // must not be null.
            element = source.element == null ? null : new XElement(source.element);
        }
    }

    class CT_p
    {
        /// <summary>
        /// Holds the element itself, not a copy, so it sees the same XML as the owning CT_txBody.
        /// </summary>
        private readonly XElement element;

        internal CT_p(XElement element)
        {
            this.element = element;
        }

        internal object GetFirstChild()
        {
            XElement r = element.Element(XlsxXmlNs.A + "r");
            return r == null ? null : new CT_r(r);
        }
    }

    class CT_r
    {
        internal CT_t t;

        internal CT_r(XElement element)
        {
            XElement te = element.Element(XlsxXmlNs.A + "t");
            // t is null when the run has no a:t. Value joins all text of a:t into one string.
            t = te == null ? null : new CT_t { nodeValue = te.Value };
        }
    }

    class CT_t
    {
        internal string nodeValue;
    }

    /// <summary>Names of the DrawingML values, with their numbers as the Document reads them.</summary>
    static class ST_LineCapValues
    {
        internal static int GetIndex(string s)
        {
            // A null or unknown cap gives 0, the same as "flat".
            switch (s) { case "flat": return 0; case "sq": return 1; case "rnd": return 2; default: return 0; }
        }
    }

    static class ST_PresetLineDashValues
    {
        /// <summary>
        /// The position in this array is the code: "solid" is 0 and "lgDash" is 3.
        /// </summary>
        private static readonly string[] names = { "solid", "dot", "dash", "lgDash", "dashDot", "lgDashDot", "lgDashDotDot",
            "sysDash", "sysDot", "sysDashDot", "sysDashDotDot" };

        internal static int GetIndex(string s)
        {
            int i = Array.IndexOf(names, s);
            // A null or unlisted name gives 0, the same as "solid", because IndexOf returns -1 for
            // it.
            return i < 0 ? 0 : i;
        }
    }

    static class ST_LineEndTypes
    {
        /// <summary>
        /// "oval" gives 4. A null or unknown type gives 0, the same as "none".
        /// </summary>
        private static readonly string[] names = { "none", "triangle", "stealth", "diamond", "oval", "arrow" };

        internal static int GetIndex(string s)
        {
            int i = Array.IndexOf(names, s);
            return i < 0 ? 0 : i;
        }
    }

    static class ST_LineEndSizes
    {
        internal static int GetIndex(string s)
        {
            // A null or unknown size gives 1, the same as "med", not the smallest size.
            switch (s) { case "sm": return 0; case "med": return 1; case "lg": return 2; default: return 1; }
        }
    }

    /// <summary>Compound line kinds (1 single ... 5 triple), also read for the underline of a text run (1 single, 2 double).</summary>
    static class ST_CompoundLine
    {
        internal static int GetIndex(string s)
        {
            // The explicit null case lets a missing attribute give 0. Any other unlisted name,
            // such as "wavy", gives 1, the same as a single line.
            switch (s)
            {
                case "sng": return 1;
                case "dbl": return 2;
                case "thickThin": return 3;
                case "thinThick": return 4;
                case "tri": return 5;
                case null: case "none": return 0;
                default: return 1;
            }
        }
    }

    /// <summary>Paragraph alignment: 1 ctr, 2 dist, 3 just, 4 justLow, 5 l, 6 r, 7 thaiDist; -1 unknown.</summary>
    static class ST_TextAlignType
    {
        private static readonly string[] names = { "ctr", "dist", "just", "justLow", "l", "r", "thaiDist" };

        internal static int GetIndex(string s)
        {
            // A null alignment gives 0, which differs from the -1 returned for a name not in the
            // list.
            if (s == null)
                return 0;
            int i = Array.IndexOf(names, s);
            // The code is shifted by one, so "l" at index 4 gives 5 and "ctr" at index 0 gives 1.
            return i < 0 ? -1 : i + 1;
        }
    }

    static class XlsxShared
    {
        /// <summary>True when the ranges (l1,t1)-(r1,b1) and (l2,t2)-(r2,b2) share a cell.</summary>
        internal static bool IntersectRect(int l1, int t1, int r1, int b1, int l2, int t2, int r2, int b2)
        {
            // All bounds are inclusive. (0,0)-(5,5) and (5,5)-(9,9) intersect, because they share
            // cell (5,5). (0,0)-(4,4) and (5,5)-(9,9) do not.
            return l1 <= r2 && l2 <= r1 && t1 <= b2 && t2 <= b1;
        }

        /// <summary>"RRGGBB" (or "AARRGGBB") as a number; 0 for text that is not hex.</summary>
        internal static uint hexToUint(string s)
        {
            uint v;
            // HexNumber accepts no "#" or "0x" prefix, so such text returns 0. Text longer than
            // eight hex digits overflows uint, fails to parse and also returns 0.
            if (string.IsNullOrEmpty(s) || !uint.TryParse(s, NumberStyles.HexNumber, CultureInfo.InvariantCulture, out v))
                return 0;
            // The mask keeps only the low 24 bits: "80FF0000" and "FF0000" both give 0xFF0000, and
            // the alpha byte is dropped.
            return v & 0xFFFFFF;
        }
    }

    /// <summary>XML namespaces of the package parts and small attribute readers.</summary>
    static class XlsxXmlNs
    {
        internal static readonly XNamespace A = "http://schemas.openxmlformats.org/drawingml/2006/main";
        internal static readonly XNamespace Xdr = "http://schemas.openxmlformats.org/drawingml/2006/spreadsheetDrawing";
        internal static readonly XNamespace R = "http://schemas.openxmlformats.org/officeDocument/2006/relationships";
        internal static readonly XNamespace PkgRel = "http://schemas.openxmlformats.org/package/2006/relationships";
        internal static readonly XNamespace Main = "http://schemas.openxmlformats.org/spreadsheetml/2006/main";

        internal static int Int(XAttribute a, int def)
        {
            long v;
            if (a == null || !long.TryParse(a.Value, NumberStyles.Integer, CultureInfo.InvariantCulture, out v))
                return def;
            // The value is parsed as long and then clamped, so "3000000000" gives int.MaxValue.
            // Text outside the long range or not an integer returns def.
            return (int)Math.Max(int.MinValue, Math.Min(int.MaxValue, v));
        }

        internal static bool Bool(XAttribute a)
        {
            // The match is exact and case-sensitive: only "1" and "true" count, so "True" and a
            // missing attribute both give false.
            return a != null && (a.Value == "1" || a.Value == "true");
        }
    }
}
