/*
 * Turns a sheet drawing's XML into a list of XlsxDrawValue objects, one per shape, connector or
 * picture found directly inside a two-cell or one-cell anchor. Read walks the anchors and hands
 * each child, by element name, to ReadShape or ReadPicture. Both of those fill the name, geometry,
 * fill and outline through ReadSpPr, and ReadShape also parses text through ReadTxBody. Read then
 * applies the anchor's from and to cells, its extent and its print flag, so these anchor values
 * override what the shape's own properties set. Picture bytes come from the caller's media
 * callback, and a picture it cannot resolve is dropped.
 */
namespace JalvoRia.Xlsx
{
    using System;
    using System.Collections.Generic;
    using System.Xml.Linq;

    /// <summary>Reads the shapes, connectors and pictures of a sheet's drawing part (xl/drawings/drawingN.xml).</summary>
    static class XlsxDrawReader
    {
        /// <summary>media(rId) gives the part name and bytes of a picture, or null.</summary>
        internal static List<XlsxDrawValue> Read(XDocument doc, Func<string, KeyValuePair<string, byte[]>?> media)
        {
            // An empty list, not null, is returned for a missing document or root, and also when
            // no anchor yields a drawing.
            List<XlsxDrawValue> list = new List<XlsxDrawValue>();
            if (doc == null || doc.Root == null)
                return list;
            XNamespace xdr = XlsxXmlNs.Xdr;
            // Only direct children of the root are examined; any other anchor kind, such as an
            // absolute anchor, is skipped along with everything it contains.
            foreach (XElement anchor in doc.Root.Elements())
            {
                string kind = anchor.Name.LocalName;
                if (kind != "twoCellAnchor" && kind != "oneCellAnchor")
                    continue;
                // Every child of the anchor passes through the switch, including from, to, ext and
                // clientData; those, and unsupported content such as group shapes, leave draw null
                // and are skipped.
                foreach (XElement content in anchor.Elements())
                {
                    XlsxDrawValue draw = null;
                    switch (content.Name.LocalName)
                    {
                        case "sp": draw = ReadShape(content, XlsxDrawType.Shape); break;
                        case "cxnSp": draw = ReadShape(content, XlsxDrawType.Connector); break;
                        case "pic": draw = ReadPicture(content, media); break;
                    }
                    // Null also comes from ReadPicture when the picture's media cannot be found,
                    // so such pictures are left out of the list.
                    if (draw == null)
                        continue;
                    // A missing from or to element leaves that anchor at the defaults of
                    // XlsxDrawValue.
                    ReadAnchor(anchor.Element(xdr + "from"), draw.from);
                    ReadAnchor(anchor.Element(xdr + "to"), draw.to);
                    // Writing ext here, after ReadSpPr, makes the anchor's extent replace any size
                    // taken from the shape's xfrm; a cx or cy that is missing or unparsable
                    // becomes 0.
                    XElement ext = anchor.Element(xdr + "ext");
                    if (ext != null)
                    {
                        draw.ext_cx = XlsxXmlNs.Int(ext.Attribute("cx"), 0);
                        draw.ext_cy = XlsxXmlNs.Int(ext.Attribute("cy"), 0);
                    }
                    XElement clientData = anchor.Element(xdr + "clientData");
                    // fPrintsWithSheet is only overwritten when the attribute exists, so an absent
                    // attribute keeps the default of XlsxDrawValue.
                    if (clientData != null && clientData.Attribute("fPrintsWithSheet") != null)
                        draw.fPrintsWithSheet = XlsxXmlNs.Bool(clientData.Attribute("fPrintsWithSheet"));
                    list.Add(draw);
                }
            }
            return list;
        }

        /// <summary>
        /// Copies col, colOff, row and rowOff from a from or to element; each missing or
        /// non-numeric child becomes 0, and a null element changes nothing.
        /// </summary>
        private static void ReadAnchor(XElement e, XlsxDrawAnchor a)
        {
            if (e == null)
                return;
            XNamespace xdr = XlsxXmlNs.Xdr;
            a.col = ChildInt(e, xdr + "col");
            a.colOff = ChildInt(e, xdr + "colOff");
            a.row = ChildInt(e, xdr + "row");
            a.rowOff = ChildInt(e, xdr + "rowOff");
        }

        private static int ChildInt(XElement e, XName name)
        {
            XElement c = e.Element(name);
            long v;
            // The trimmed text is parsed as a long and then clamped, so overlarge numbers do not
            // fail: 3000000000 gives int.MaxValue (2147483647) and -3000000000 gives int.MinValue,
            // while text that is not an integer gives 0.
            if (c == null || !long.TryParse(c.Value.Trim(), out v))
                return 0;
            return (int)Math.Max(int.MinValue, Math.Min(int.MaxValue, v));
        }

        private static XlsxDrawValue ReadShape(XElement sp, XlsxDrawType type)
        {
            XNamespace xdr = XlsxXmlNs.Xdr, a = XlsxXmlNs.A;
            XlsxDrawValue draw = new XlsxDrawValue();
            draw.DrawType = type;
            // A connector reads its name from nvCxnSpPr and any other shape from nvSpPr; a missing
            // name element leaves name at its default, and a missing name attribute gives an empty
            // string.
            XElement nv = sp.Element(xdr + (type == XlsxDrawType.Connector ? "nvCxnSpPr" : "nvSpPr"));
            XElement cNvPr = nv == null ? null : nv.Element(xdr + "cNvPr");
            if (cNvPr != null)
                draw.name = (string)cNvPr.Attribute("name") ?? "";
            ReadSpPr(sp.Element(xdr + "spPr"), draw);
            // Set after ReadSpPr so that a connector is always a line, whatever prstGeom ReadSpPr
            // mapped.
            if (type == XlsxDrawType.Connector)
                draw.ShapeType = (int)xlsxShapeType.line;

            XElement style = sp.Element(xdr + "style");
            // With a style, the theme references for line, fill and font are kept as read, and the
            // fill and outline flags stay as ReadSpPr left them.
            if (style != null)
            {
                draw.style.lnRef = XlsxDrawFill.From(style.Element(a + "lnRef"));
                draw.style.fillRef = XlsxDrawFill.From(style.Element(a + "fillRef"));
                draw.style.fontRef = XlsxDrawFill.From(style.Element(a + "fontRef"));
            }
            else
            {
                // Without a style, a shape has only the fill and outline its own properties give.
                XElement spPr = sp.Element(xdr + "spPr");
                // isNoFill may already be true from a noFill element read in ReadSpPr; here it is
                // also set whenever spPr has no solidFill.
                if (spPr == null || spPr.Element(a + "solidFill") == null)
                    draw.isNoFill = true;
                if (spPr == null || spPr.Element(a + "ln") == null)
                    draw.ln.isNoFill = true;
            }

            XElement txBody = sp.Element(xdr + "txBody");
            if (txBody != null)
            {
                draw.isTextBox = true;
                // A deep copy of the raw txBody is kept next to the parsed form below; the copy
                // has no parent, so it is detached from the source document.
                draw.txBody_DontTouch.element = new XElement(txBody);
                ReadTxBody(txBody, draw.txBody);
            }
            return draw;
        }

        /// <summary>
        /// Fills the transform, geometry, adjust values, fill and outline from an spPr element; a
        /// null spPr leaves draw unchanged, and each absent child leaves its fields unchanged.
        /// </summary>
        private static void ReadSpPr(XElement spPr, XlsxDrawValue draw)
        {
            if (spPr == null)
                return;
            XNamespace a = XlsxXmlNs.A;
            XElement xfrm = spPr.Element(a + "xfrm");
            if (xfrm != null)
            {
                // rot and the xfrm size fall back to 0 when their attributes are missing.
                draw.xfrm_rot = XlsxXmlNs.Int(xfrm.Attribute("rot"), 0);
                draw.isFlipH = XlsxXmlNs.Bool(xfrm.Attribute("flipH"));
                draw.isFlipV = XlsxXmlNs.Bool(xfrm.Attribute("flipV"));
                XElement ext = xfrm.Element(a + "ext");
                if (ext != null)
                {
                    draw.ext_cx = XlsxXmlNs.Int(ext.Attribute("cx"), 0);
                    draw.ext_cy = XlsxXmlNs.Int(ext.Attribute("cy"), 0);
                }
            }
            XElement geom = spPr.Element(a + "prstGeom");
            if (geom != null)
            {
                string prst = (string)geom.Attribute("prst") ?? "";
                xlsxShapeType st;
                // Connector presets share one line type: straightConnector1 ends with Connector1
                // and bentConnector3 starts with bentConnector, so both give line. Other names are
                // matched against xlsxShapeType by exact, case-sensitive name, and unknown names
                // give notPrimitive.
                if (prst.EndsWith("Connector1", StringComparison.Ordinal) || prst.StartsWith("bentConnector", StringComparison.Ordinal)
                    || prst.StartsWith("curvedConnector", StringComparison.Ordinal))
                    draw.ShapeType = (int)xlsxShapeType.line;
                else if (Enum.TryParse(prst, out st))
                    draw.ShapeType = (int)st;
                else
                    draw.ShapeType = (int)xlsxShapeType.notPrimitive;
                XElement avLst = geom.Element(a + "avLst");
                if (avLst != null)
                {
                    // Adjust guides keep their document order; a missing name stays null, while a
                    // missing fmla becomes an empty string.
                    foreach (XElement gd in avLst.Elements(a + "gd"))
                        draw.avLst.gd.Add(new XlsxDrawAvLst_gd { name = (string)gd.Attribute("name"), fmla = (string)gd.Attribute("fmla") ?? "" });
                }
            }
            // noFill only ever sets isNoFill and never clears it; solidFill is still read even
            // when noFill is also present.
            if (spPr.Element(a + "noFill") != null)
                draw.isNoFill = true;
            XElement solid = spPr.Element(a + "solidFill");
            if (solid != null)
                draw.solidFill = XlsxDrawFill.From(solid);

            XElement ln = spPr.Element(a + "ln");
            if (ln != null)
            {
                // ln.w falls back to 0; cap is kept as raw text and is null when absent.
                draw.ln.w = XlsxXmlNs.Int(ln.Attribute("w"), 0);
                draw.ln.cap = (string)ln.Attribute("cap");
                string cmpd = (string)ln.Attribute("cmpd");
                // An absent cmpd is recorded as -1; a present one is turned into an index by
                // ST_CompoundLine.GetIndex.
                draw.ln.cmpd = cmpd == null ? -1 : ST_CompoundLine.GetIndex(cmpd);
                // Assigned rather than only set, so an ln without noFill leaves the outline marked
                // as drawn.
                draw.ln.isNoFill = ln.Element(a + "noFill") != null;
                XElement lsolid = ln.Element(a + "solidFill");
                if (lsolid != null)
                    draw.ln.solidFill = XlsxDrawFill.From(lsolid);
                XElement dash = ln.Element(a + "prstDash");
                if (dash != null)
                    draw.ln.prstDash = (string)dash.Attribute("val");
                // Arrow ends keep type, width and length as raw strings; any missing attribute
                // stays null.
                XElement head = ln.Element(a + "headEnd");
                if (head != null)
                {
                    draw.ln.headEnd_type = (string)head.Attribute("type");
                    draw.ln.headEnd_w = (string)head.Attribute("w");
                    draw.ln.headEnd_len = (string)head.Attribute("len");
                }
                XElement tail = ln.Element(a + "tailEnd");
                if (tail != null)
                {
                    draw.ln.tailEnd_type = (string)tail.Attribute("type");
                    draw.ln.tailEnd_w = (string)tail.Attribute("w");
                    draw.ln.tailEnd_len = (string)tail.Attribute("len");
                }
            }
        }

        /// <summary>
        /// Parses the text-body insets, vertical anchor, text direction and paragraphs of runs into
        /// body; when bodyPr is missing, those body settings keep their defaults.
        /// </summary>
        private static void ReadTxBody(XElement txBody, XlsxDrawTxBody body)
        {
            XNamespace a = XlsxXmlNs.A;
            XElement bodyPr = txBody.Element(a + "bodyPr");
            if (bodyPr != null)
            {
                // Insets missing from bodyPr get 90000 on the left and right and 46800 on the top
                // and bottom, in the same units as the attributes.
                body.lIns = XlsxXmlNs.Int(bodyPr.Attribute("lIns"), 90000);
                body.tIns = XlsxXmlNs.Int(bodyPr.Attribute("tIns"), 46800);
                body.rIns = XlsxXmlNs.Int(bodyPr.Attribute("rIns"), 90000);
                body.bIns = XlsxXmlNs.Int(bodyPr.Attribute("bIns"), 46800);
                // Anchor codes: t gives 1, ctr, just and dist all give 2, and b gives 3; a missing
                // or other value leaves anchor as it was.
                switch ((string)bodyPr.Attribute("anchor"))
                {
                    case "t": body.anchor = 1; break;
                    case "ctr": case "just": case "dist": body.anchor = 2; break;
                    case "b": body.anchor = 3; break;
                }
                // Direction codes run from 1 to 7 in the order of the cases, so vert270 gives 5; a
                // missing or other value leaves vert unchanged.
                switch ((string)bodyPr.Attribute("vert"))
                {
                    case "wordArtVert": body.vert = 1; break;
                    case "horz": body.vert = 2; break;
                    case "mongolianVert": body.vert = 3; break;
                    case "vert": body.vert = 4; break;
                    case "vert270": body.vert = 5; break;
                    case "wordArtVertRtl": body.vert = 6; break;
                    case "eaVert": body.vert = 7; break;
                }
                body.anchorCtr = XlsxXmlNs.Bool(bodyPr.Attribute("anchorCtr")) ? 1 : 0;
            }
            // Each a:p becomes one paragraph even when it has no runs; only a:r children become
            // runs, so other paragraph content such as line breaks or fields is not read.
            foreach (XElement p in txBody.Elements(a + "p"))
            {
                XlsxDrawTxBody_p para = new XlsxDrawTxBody_p();
                XElement pPr = p.Element(a + "pPr");
                if (pPr != null)
                    para.pPr_algn = (string)pPr.Attribute("algn");
                foreach (XElement r in p.Elements(a + "r"))
                {
                    XlsxDrawTxBody_r run = new XlsxDrawTxBody_r();
                    XElement t = r.Element(a + "t");
                    // A run without t gets an empty string rather than null.
                    run.t = t == null ? "" : t.Value;
                    XElement rPr = r.Element(a + "rPr");
                    if (rPr != null)
                    {
                        // Size and baseline fall back to 0, and bold and italic are stored as 1 or
                        // 0, while strike and u stay raw strings that may be null.
                        run.sz = XlsxXmlNs.Int(rPr.Attribute("sz"), 0);
                        run.b = XlsxXmlNs.Bool(rPr.Attribute("b")) ? 1 : 0;
                        run.i = XlsxXmlNs.Bool(rPr.Attribute("i")) ? 1 : 0;
                        run.strike = (string)rPr.Attribute("strike");
                        run.baseline = XlsxXmlNs.Int(rPr.Attribute("baseline"), 0);
                        run.u = (string)rPr.Attribute("u");
                        XElement latin = rPr.Element(a + "latin");
                        XElement ea = rPr.Element(a + "ea");
                        // A Japanese run names its face in ea; latin is the face of Western text.
                        XElement face = ea ?? latin;
                        if (face != null)
                            run.latin.typeface = (string)face.Attribute("typeface");
                        XElement solid = rPr.Element(a + "solidFill");
                        if (solid != null)
                            run.rPr_solidFill = XlsxDrawFill.From(solid);
                    }
                    para.rs.Add(run);
                }
                body.ps.Add(para);
            }
        }

        /// <summary>
        /// Builds a picture value whose bytes come from media for the blip's r:embed id; it returns
        /// null when blipFill, blip or the id is missing, when the callback gives null, or when the
        /// callback gives null bytes.
        /// </summary>
        private static XlsxDrawValue ReadPicture(XElement pic, Func<string, KeyValuePair<string, byte[]>?> media)
        {
            XNamespace xdr = XlsxXmlNs.Xdr, a = XlsxXmlNs.A;
            XlsxDrawValue draw = new XlsxDrawValue();
            draw.DrawType = XlsxDrawType.Picture;
            draw.ShapeType = (int)xlsxShapeType.frame;
            XElement nv = pic.Element(xdr + "nvPicPr");
            XElement cNvPr = nv == null ? null : nv.Element(xdr + "cNvPr");
            if (cNvPr != null)
                draw.name = (string)cNvPr.Attribute("name") ?? "";
            ReadSpPr(pic.Element(xdr + "spPr"), draw);
            // Set again after ReadSpPr because a prstGeom in the picture's spPr would otherwise
            // replace frame.
            draw.ShapeType = (int)xlsxShapeType.frame;
            XElement blipFill = pic.Element(xdr + "blipFill");
            XElement blip = blipFill == null ? null : blipFill.Element(a + "blip");
            // The id is the embed attribute in the relationships namespace; the callback is never
            // called without one.
            string rid = blip == null ? null : (string)blip.Attribute(XlsxXmlNs.R + "embed");
            KeyValuePair<string, byte[]>? m = rid == null ? null : media(rid);
            if (m == null || m.Value.Value == null)
                return null;
            // fileName is the part name from the callback's key and dwSize is the byte count;
            // pEntry holds the array the callback returned.
            draw.fileName = m.Value.Key;
            draw.pEntry = m.Value.Value;
            draw.dwSize = m.Value.Value.Length;
            // A picture without its own outline draws none.
            if (pic.Element(xdr + "spPr") == null || pic.Element(xdr + "spPr").Element(a + "ln") == null)
                draw.ln.isNoFill = true;
            return draw;
        }
    }
}
