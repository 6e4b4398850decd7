/*
 * Reads drawn shapes, text boxes and cell details from the selected sheet of the workbook held in
 * xlsxBookInfo, and moves workbook and sheet data to and from serializeStream. Each getter checks
 * IsValid, fetches a draw entry or cell from xlsxBookInfo.xlsxSheetData, and turns OOXML
 * attributes into the SHAPEDATA, TEXTBOXINFO and TEXTBOXDATA structs, filling defaults where
 * attributes are absent. OpenStream sets serializeStream, which the save, restore and position
 * methods depend on. The save methods report a size and LoadStartPosition and LoadSourceReport
 * report the stream's end position; the Restore methods and SaveReportFile take an offset and
 * size, seek there and read that block back. SetSourceReport and LoadSourceReport back up and
 * restore the book through sourceXlsx.
 */
using JalvoRia.Xlsx;
using System;
using System.Drawing;
using System.IO;

namespace JalvoRia.VBReport.Xlsx
{
    public partial class XlsxCore : System.IDisposable
    {
        /// <summary>
        /// Fills shapeData and shapePosition from the draw entry at pos, converting theme and hex
        /// colours to RGB, EMU offsets to pixels and preset names to indexes.
        /// </summary>
        public void GetShapeData(int pos, ref SHAPEDATA shapeData, ref SHAPEPOSITION shapePosition)
		{
			// If the core is invalid or no sheet is selected, both ref structs are left untouched;
			// a missing sheet also records NCSheetEntry.
			if (!IsValid())
				return;

			if (xlsxBookInfo.xlsxSheetData == null) {
				SetError (ErrorNo.NCSheetEntry);
				return;
			}

			// A null draw for pos leaves both structs as the caller passed them and sets no error.
			XlsxDrawValue draw = xlsxBookInfo.xlsxSheetData.GetDrawValue (pos);
			if (draw != null) {
				shapeData.shapeType = draw.ShapeType;
				// Adjustment values start at zero and then take a default for each listed shape
				// type; any shape type not listed keeps zero for both.
				shapeData.yellowPoint1 = shapeData.yellowPoint2 = 0;
				switch ((xlsxShapeType)shapeData.shapeType) {
				case xlsxShapeType.parallelogram:
					shapeData.yellowPoint1 = 5400;
					break;
				case xlsxShapeType.trapezoid:
					shapeData.yellowPoint1 = 5400;
					break;
				case xlsxShapeType.roundRect:
					shapeData.yellowPoint1 = 3600;
					break;
				case xlsxShapeType.octagon:
					shapeData.yellowPoint1 = 6326;
					break;
				case xlsxShapeType.triangle:
					shapeData.yellowPoint1 = 10800;
					break;
				case xlsxShapeType.hexagon:
					shapeData.yellowPoint1 = 5400;
					break;
				case xlsxShapeType.plus:
					shapeData.yellowPoint1 = 5400;
					break;
				case xlsxShapeType.can:
					shapeData.yellowPoint1 = 5400;
					break;
				case xlsxShapeType.cube:
					shapeData.yellowPoint1 = 5400;
					break;
				case xlsxShapeType.bevel:
					shapeData.yellowPoint1 = 2700;
					break;
				case xlsxShapeType.foldedCorner:
					shapeData.yellowPoint1 = 18900;
					break;
				case xlsxShapeType.bracketPair:
					shapeData.yellowPoint1 = 3600;
					break;
				case xlsxShapeType.bracePair:
					shapeData.yellowPoint1 = 1800;
					break;
				case xlsxShapeType.plaque:
					shapeData.yellowPoint1 = 3600;
					break;
				case xlsxShapeType.leftBracket:
					shapeData.yellowPoint1 = 1800;
					break;
				case xlsxShapeType.rightBracket:
					shapeData.yellowPoint1 = 1800;
					break;
				case xlsxShapeType.leftBrace:
					shapeData.yellowPoint1 = 1800;
					shapeData.yellowPoint2 = 10800;
					break;
				case xlsxShapeType.rightBrace:
					shapeData.yellowPoint1 = 1800;
					shapeData.yellowPoint2 = 10800;
					break;
				default:
					break;
				}

				// Explicit adjustment guides in avLst override those defaults. The formula is
				// parsed from its fifth character and scaled by 216/1000, so "val 50000" gives
				// 10800; text that does not parse leaves TryParse's 0, giving 0. Each guide writes
				// its own field, so reading the second guide first does not change the result.
				if (draw.avLst.gd.Count > 1) {
					XlsxDrawAvLst_gd gd2 = draw.avLst.gd[1];
					if (gd2 != null) {
						if (string.Compare (gd2.fmla, 0, "val", 0, 3, true) == 0) {
							int yellowPoint2 = 0;
							int.TryParse (gd2.fmla.Substring (4), out yellowPoint2);
							shapeData.yellowPoint2 = (yellowPoint2 * 216) / 1000;
						}
					}
				}

				if (draw.avLst.gd.Count > 0) {
					XlsxDrawAvLst_gd gd1 = draw.avLst.gd[0];
					if (gd1 != null) {
						if (string.Compare(gd1.fmla, 0, "val", 0, 3, true) == 0) {
							int yellowPoint1 = 0;
							int.TryParse(gd1.fmla.Substring(4), out yellowPoint1);
							shapeData.yellowPoint1 = (yellowPoint1 * 216) / 1000;
						}
					}
				}

				// lineCap is the cap name's index in ST_LineCapValues, or 0 when no cap attribute
				// is present.
				shapeData.lineCap = (draw.ln.cap != null ? ST_LineCapValues.GetIndex(draw.ln.cap) : 0);
				// Line colour priority: no-fill gives -1, then a theme scheme colour with its
				// lumMod, lumOff and shade modifiers, then an explicit hex srgb colour, then the
				// theme colour named by the style's lnRef with no modifiers.
				if (draw.ln.isNoFill) {
					shapeData.lineColor = -1;
				}
				else if (draw.ln.solidFill.schemeClr_val != 0) {
					shapeData.lineColor = (int)GetSchemeColor(Tools.GetColorRGB(GetThemeSchemeColorFromIndex(draw.ln.solidFill.schemeClr_val)), draw.ln.solidFill.schemeClr_lumMod_val, draw.ln.solidFill.schemeClr_lumOff_val, draw.ln.solidFill.schemeClr_shade_val);
				}
				else if (draw.ln.solidFill.srgbClr_val != null && draw.ln.solidFill.srgbClr_val.Length != 0) {
					shapeData.lineColor = (int)Tools.GetColorRGB( (int)XlsxShared.hexToUint(draw.ln.solidFill.srgbClr_val));
				}
				else {
					shapeData.lineColor = (int)GetSchemeColor( Tools.GetColorRGB(GetThemeSchemeColorFromIndex(draw.style.lnRef.schemeClr_val)), 0, 0);
				}

				shapeData.lineDash = (draw.ln.prstDash != null ? ST_PresetLineDashValues.GetIndex(draw.ln.prstDash) : 0);
				// A cmpd of -1 maps to 0; any other value is shifted down by one, so 1 becomes 0
				// and 2 becomes 1.
				shapeData.lineStyle = (draw.ln.cmpd == -1 ? 0 : draw.ln.cmpd - 1);
				// A zero width falls back to 9525 EMU, one pixel at 96 DPI, which is also the
				// divisor used below to turn anchor offsets into pixels.
				shapeData.lineWidth = (draw.ln.w == 0 ? 9525 : draw.ln.w);
				// xfrm_rot is in 60000ths of a degree, so 5400000 becomes 90; integer division
				// drops any fraction.
				shapeData.angle = draw.xfrm_rot != 0 ? draw.xfrm_rot/60000 : 0;
				shapeData.flipH = draw.isFlipH;
				shapeData.flipV = draw.isFlipV;
				shapeData.drawType = (int)draw.DrawType;
				// Each arrow size packs width and length into one value as width index * 3 +
				// length index; a width index of 2 and a length index of 1 give 7. A missing
				// attribute contributes 0.
				shapeData.arrowStyleS = (draw.ln.headEnd_type != null ? ST_LineEndTypes.GetIndex(draw.ln.headEnd_type) : 0);
				shapeData.arrowSizeS  = (draw.ln.headEnd_w != null ? ST_LineEndSizes.GetIndex(draw.ln.headEnd_w) * 3 : 0);
				shapeData.arrowSizeS += (draw.ln.headEnd_len != null ? ST_LineEndSizes.GetIndex(draw.ln.headEnd_len) : 0);
				shapeData.arrowStyleE = (draw.ln.tailEnd_type != null ? ST_LineEndTypes.GetIndex(draw.ln.tailEnd_type) : 0);
				shapeData.arrowSizeE  = (draw.ln.tailEnd_w != null ? ST_LineEndSizes.GetIndex(draw.ln.tailEnd_w) * 3 : 0);
				shapeData.arrowSizeE += (draw.ln.tailEnd_len != null ? ST_LineEndSizes.GetIndex(draw.ln.tailEnd_len) : 0);
				shapeData.isNoFill = draw.isNoFill;
				// Either a scheme alpha or an srgb alpha sets isHalfCls.
				shapeData.isHalfCls = draw.solidFill.schemeClr_alpha_val != 0;
				shapeData.isHalfCls = shapeData.isHalfCls || draw.solidFill.srgbClr_alpha_val != 0;

				// Fill colour follows the same order as the line colour, except that there is no
				// no-fill branch (isNoFill is reported separately) and the fallback uses the
				// style's fillRef.
				if (draw.solidFill.schemeClr_val != 0) {
					shapeData.fillColor = (int)GetSchemeColor( Tools.GetColorRGB(GetThemeSchemeColorFromIndex(draw.solidFill.schemeClr_val)), draw.solidFill.schemeClr_lumMod_val, draw.solidFill.schemeClr_lumOff_val, draw.solidFill.schemeClr_shade_val);
				}
				else if (draw.solidFill.srgbClr_val != null && draw.solidFill.srgbClr_val.Length != 0) {
					shapeData.fillColor = (int)Tools.GetColorRGB( (int)XlsxShared.hexToUint(draw.solidFill.srgbClr_val));
				}
				else {
					shapeData.fillColor = (int)GetSchemeColor( Tools.GetColorRGB(GetThemeSchemeColorFromIndex(draw.style.fillRef.schemeClr_val)), 0, 0);
				}

				// For pictures, the image bytes go into a new array of dwSize bytes through
				// pEntry.CopyTo. bMetafile is set only for file names ending in .emf or .pct, and
				// the comparison is case-sensitive.
				shapeData.isImage = false;
				if (draw.DrawType == XlsxDrawType.Picture) {
					shapeData.isImage = true;
					byte[] image = new byte[draw.dwSize];
					draw.pEntry.CopyTo (image, 0);
					shapeData.image = image;
					if (draw.fileName.EndsWith (".emf") || draw.fileName.EndsWith (".pct")) {
						shapeData.bMetafile = true;
					}
					else
						shapeData.bMetafile = false;
				}

				// A text box whose first paragraph has no runs is reported with isTextBox false.
				shapeData.isTextBox = draw.isTextBox;
				if (shapeData.isTextBox && draw.txBody.ps.Count > 0 && draw.txBody.ps[0].rs.Count == 0) {
					shapeData.isTextBox = false;
				}
				// Margins default to 25 horizontally and 13 vertically. An inset that differs from
				// its default (90000 left and right, 46800 top and bottom) is divided by 3600, so
				// an lIns of 45720 gives 12. Width and Height hold the right and bottom insets,
				// not a size.
				shapeData.textMargin.X = 25;
				shapeData.textMargin.Width = 25;
				shapeData.textMargin.Y = 13;
				shapeData.textMargin.Height = 13;
				if (draw.txBody.lIns != 90000) {
					shapeData.textMargin.X = draw.txBody.lIns / 3600;
				}
				if (draw.txBody.tIns != 46800) {
					shapeData.textMargin.Y = draw.txBody.tIns / 3600;
				}
				if (draw.txBody.rIns != 90000) {
					shapeData.textMargin.Width = draw.txBody.rIns / 3600;
				}
				if (draw.txBody.bIns != 46800) {
					shapeData.textMargin.Height = draw.txBody.bIns / 3600;
				}

				// Column and row offsets are divided by 9525 to give pixels. When the to-anchor is
				// absent (-1), the end cell is the start cell and the end offset is the start
				// offset plus the extent; colOff 19050 with ext_cx 95250 gives sxh 2 and exh 12.
				shapePosition.sx = draw.from.col;
				shapePosition.sxh = draw.from.colOff / 9525;
				shapePosition.sy = draw.from.row;
				shapePosition.syv = draw.from.rowOff / 9525;
				shapePosition.ex = (draw.to.col == -1 ? draw.from.col : draw.to.col);
				shapePosition.exh = (draw.to.colOff == -1 ? shapePosition.sxh + draw.ext_cx / 9525 : draw.to.colOff / 9525);
				shapePosition.ey = (draw.to.row == -1 ? draw.from.row : draw.to.row);
				shapePosition.eyv = (draw.to.rowOff == -1 ? shapePosition.syv + draw.ext_cy / 9525 : draw.to.rowOff / 9525);
				shapeData.fPrintsWithSheet = draw.fPrintsWithSheet;
				shapeData.name = draw.name;
			}
		}
        /// <summary>
        /// Reports alignment, text direction and the paragraph and run layout of the text box at
        /// pos. Returns false when the core is invalid, no sheet is selected or the shape is not a
        /// text box.
        /// </summary>
        public bool GetTextBoxInfo(int pos, ref TEXTBOXINFO textBoxInfo)
		{
			if (!IsValid())
				return false;

			if (xlsxBookInfo.xlsxSheetData == null) {
				SetError (ErrorNo.NCSheetEntry);
				return false;
			}

			XlsxDrawValue draw = xlsxBookInfo.xlsxSheetData.GetDrawValue (pos);
			if (draw != null) {
				if (!draw.isTextBox)
					return false;

				// alcV starts as the anchor value and rot as the vertical-text value, both cast to
				// short; the switch below remaps them.
				textBoxInfo.alcV = (short)draw.txBody.anchor;
				textBoxInfo.rot = (short)draw.txBody.vert;

				// row is the paragraph count and col[i] is the run count of paragraph i; these
				// bound the row and col arguments of GetTextBoxData.
				textBoxInfo.row = draw.txBody.ps.Count;
				textBoxInfo.col = new int[textBoxInfo.row];

				for (int i = 0; i < textBoxInfo.row; i++) {
					XlsxDrawTxBody_p txBodyP = draw.txBody.ps[i];
					// Horizontal alignment comes from the first paragraph only, and a negative
					// index is clamped to 0.
					if (i == 0) {
						textBoxInfo.alcH = (short)ST_TextAlignType.GetIndex(txBodyP.pPr_algn);
					}
					if (textBoxInfo.alcH < 0)
						textBoxInfo.alcH = 0;

					textBoxInfo.col[i] = txBodyP.rs.Count;
				}

				// An alcH of 0 becomes 5, but a nonzero anchorCtr then forces 1 whatever came
				// before; an alcV of 0 becomes 1.
				if (textBoxInfo.alcH == 0)
					textBoxInfo.alcH = 5;
				if (draw.txBody.anchorCtr != 0)
					textBoxInfo.alcH = 1;

				if (textBoxInfo.alcV == 0)
					textBoxInfo.alcV = 1;

				// For rot 1, 7, 4 and 5 the alignments are remapped into the rotated frame; rot 4
				// with alcH 5 and alcV 2, for example, yields alcV 1 and alcH 1. Any other rot
				// keeps the values computed above.
				switch (textBoxInfo.rot) {
				case 1:
				case 7:
					switch (textBoxInfo.alcH) {
					case 1:
						// Under rot 1 or 7 with alcH 1, an alcV of 2 matches no case and both
						// values stay as they are.
						switch (textBoxInfo.alcV) {
						case 1:
							textBoxInfo.alcV = 2;
							textBoxInfo.alcH = 6;
							break;
						case 3:
							textBoxInfo.alcV = 2;
							textBoxInfo.alcH = 5;
							break;
						}
						break;
					case 5:
						switch (textBoxInfo.alcV) {
						case 1:
							textBoxInfo.alcH = 6;
							break;
						case 2:
							textBoxInfo.alcV = 1;
							textBoxInfo.alcH = 1;
							break;
						case 3:
							textBoxInfo.alcV = 1;
							break;
						}
						break;
					case 6:
						switch (textBoxInfo.alcV) {
						case 1:
							textBoxInfo.alcV = 3;
							break;
						case 2:
							textBoxInfo.alcV = 3;
							textBoxInfo.alcH = 1;
							break;
						case 3:
							textBoxInfo.alcV = 3;
							textBoxInfo.alcH = 5;
							break;
						}
						break;
					// This branch is reached only when anchorCtr is 0, because a nonzero anchorCtr
					// has already set alcH to 1; the conditionals therefore pick 1.
					default:
						switch (textBoxInfo.alcV) {
						case 1:
							textBoxInfo.alcV = (draw.txBody.anchorCtr == 0 ? (short)1 : (short)2);
							textBoxInfo.alcH = 6;
							break;
						case 2:
							textBoxInfo.alcV = (draw.txBody.anchorCtr == 0 ? (short)1 : (short)2);
							textBoxInfo.alcH = 1;
							break;
						case 3:
							textBoxInfo.alcV = (draw.txBody.anchorCtr == 0 ? (short)1 : (short)2);
							textBoxInfo.alcH = 5;
							break;
						}
						break;
					}
					break;
				case 4:
					// Under rot 4 the old alcH picks the new alcV (1 gives 2, 5 gives 1, 6 gives
					// 3) and the old alcV picks the new alcH (1 gives 6, 2 gives 1, any other
					// gives 5). Any other alcH leaves both unchanged.
					switch (textBoxInfo.alcH) {
					case 1:
						switch (textBoxInfo.alcV) {
						case 1:
							textBoxInfo.alcV = 2;
							textBoxInfo.alcH = 6;
							break;
						case 2:
							textBoxInfo.alcV = 2;
							textBoxInfo.alcH = 1;
							break;
						default:
							textBoxInfo.alcV = 2;
							textBoxInfo.alcH = 5;
							break;
						}
						break;
					case 5:
						switch (textBoxInfo.alcV) {
						case 1:
							textBoxInfo.alcV = 1;
							textBoxInfo.alcH = 6;
							break;
						case 2:
							textBoxInfo.alcV = 1;
							textBoxInfo.alcH = 1;
							break;
						default:
							textBoxInfo.alcV = 1;
							textBoxInfo.alcH = 5;
							break;
						}
						break;
					case 6:
						switch (textBoxInfo.alcV) {
						case 1:
							textBoxInfo.alcV = 3;
							textBoxInfo.alcH = 6;
							break;
						case 2:
							textBoxInfo.alcV = 3;
							textBoxInfo.alcH = 1;
							break;
						default:
							textBoxInfo.alcV = 3;
							textBoxInfo.alcH = 5;
							break;
						}
						break;
					}
					break;
				// Rot 5 is rot 4 with both results reversed: alcH 5 and 6 give alcV 3 and 1
				// instead of 1 and 3, and alcV 1 and others give alcH 5 and 6 instead of 6 and 5.
				case 5:
					switch (textBoxInfo.alcH) {
					case 1:
						switch (textBoxInfo.alcV) {
						case 1:
							textBoxInfo.alcV = 2;
							textBoxInfo.alcH = 5;
							break;
						case 2:
							textBoxInfo.alcV = 2;
							textBoxInfo.alcH = 1;
							break;
						default:
							textBoxInfo.alcV = 2;
							textBoxInfo.alcH = 6;
							break;
						}
						break;
					case 5:
						switch (textBoxInfo.alcV) {
						case 1:
							textBoxInfo.alcV = 3;
							textBoxInfo.alcH = 5;
							break;
						case 2:
							textBoxInfo.alcV = 3;
							textBoxInfo.alcH = 1;
							break;
						default:
							textBoxInfo.alcV = 3;
							textBoxInfo.alcH = 6;
							break;
						}
						break;
					case 6:
						switch (textBoxInfo.alcV) {
						case 1:
							textBoxInfo.alcV = 1;
							textBoxInfo.alcH = 5;
							break;
						case 2:
							textBoxInfo.alcV = 1;
							textBoxInfo.alcH = 1;
							break;
						default:
							textBoxInfo.alcV = 1;
							textBoxInfo.alcH = 6;
							break;
						}
						break;
					}
					break;
				}
			}

			return true;
		}
        /// <summary>
        /// Fills the text and font attributes of run col in paragraph row of the text box at pos.
        /// row and col index the paragraph and run lists directly with no range check, so they must
        /// come from the counts in GetTextBoxInfo.
        /// </summary>
        public void GetTextBoxData(int pos, int row, int col, ref TEXTBOXDATA textBoxData)
		{
			if (!IsValid())
				return;

			if (xlsxBookInfo.xlsxSheetData == null) {
				SetError (ErrorNo.NCSheetEntry);
				return;
			}

			XlsxDrawValue draw = xlsxBookInfo.xlsxSheetData.GetDrawValue (pos);
			if (draw != null) {
				XlsxDrawTxBody_r r = draw.txBody.ps[row].rs[col];

				// Empty run text becomes a single space. When the run text is empty or is a
				// keyword of the book data, it is replaced by the value of the first run of the
				// first paragraph in txBody_DontTouch, whatever row and col were, provided that
				// node has a value.
				textBoxData.text = (string.IsNullOrEmpty(r.t) == false ? r.t : " ");

				if (xlsxBookInfo.xlsxBookData.IsKeyword (r.t) || string.IsNullOrEmpty(r.t)) {
					CT_p p = (CT_p)draw.txBody_DontTouch.GetFirstChild ();
					if (p != null) {
						CT_r rr = (CT_r)p.GetFirstChild ();
						if (rr != null) {
							if (rr.t != null) {
								if (rr.t.nodeValue != null)
									textBoxData.text = rr.t.nodeValue;
							}
						}
					}
				}

				// fontName stays empty when the run has no typeface or uses the theme minor-font
				// reference "+mn-lt", compared ignoring case.
				textBoxData.fontName = "";
				if (!string.IsNullOrEmpty(r.latin.typeface)) {
					if (string.Compare (r.latin.typeface, "+mn-lt", true) != 0) {
						textBoxData.fontName = r.latin.typeface;
					}
				}

				// sz is in hundredths of a point, so 1100 gives 11.0; a zero sz leaves fontPoint
				// as the caller passed it.
				if (r.sz != 0)
					textBoxData.fontPoint = (r.sz / 100d);

				// fontStyle is OR-ed into and never reset, so bits the caller set remain: 1 bold,
				// 2 italic, 4 single strike, 8 positive baseline, 16 negative baseline.
				if (r.b != 0)
					textBoxData.fontStyle |= 1;
				if (r.i != 0)
					textBoxData.fontStyle |= 2;
				if (string.Compare (r.strike, "sngStrike", true) == 0) 
					textBoxData.fontStyle |= 4;
				if (r.baseline > 0) 
					textBoxData.fontStyle |= 8;
				else if (r.baseline < 0) 
					textBoxData.fontStyle |= 16;

				// fontULine is the underline name's index in ST_CompoundLine and is left as passed
				// when the run has no underline attribute.
				if (r.u != null)
					textBoxData.fontULine = ST_CompoundLine.GetIndex(r.u);

				// Font colour priority: the run's scheme colour with modifiers, then the run's hex
				// colour, then the style's fontRef scheme colour, then black.
				if (r.rPr_solidFill.schemeClr_val != 0) {
					textBoxData.fontColor = (int)GetSchemeColor(Tools.GetColorRGB(GetThemeSchemeColorFromIndex(r.rPr_solidFill.schemeClr_val)), r.rPr_solidFill.schemeClr_lumMod_val, r.rPr_solidFill.schemeClr_lumOff_val, r.rPr_solidFill.schemeClr_shade_val);
				}
				else if (!string.IsNullOrEmpty(r.rPr_solidFill.srgbClr_val)) {
					textBoxData.fontColor = (int)Tools.GetColorRGB( (int)XlsxShared.hexToUint(r.rPr_solidFill.srgbClr_val));
				}
				else if (draw.style.fontRef.schemeClr_val != 0) {
					textBoxData.fontColor = (int)GetSchemeColor(Tools.GetColorRGB(GetThemeSchemeColorFromIndex(draw.style.fontRef.schemeClr_val)), 0, 0, 0);
				}
				else
					textBoxData.fontColor = (int)Tools.RGB(0, 0, 0);
			}
		}
        /// <summary>
        /// Classifies cell (x, y). A missing cell or other value types give 0. A stored value gives
        /// a base type (0 format-only, 2 double, 3 error, long or int64), which Tools.GetDataType
        /// then refines using the cell's number format code.
        /// </summary>
        public int GetDataType(int x, int y)
		{
			if (!IsValid())
				return 0;

			int type = 0;

			CT_c cCell = xlsxBookInfo.xlsxSheetData.worksheet.sheetData.SelectCell(x, y);
			if (cCell == null)
				return type;

			XlsxCellValue cellValue = new XlsxCellValue();
			cCell.GetCellValue(ref cellValue);

			switch (cellValue.valueType) {
			case XlsxCellValueType.XFNO:
			case XlsxCellValueType.Error:
			case XlsxCellValueType.Long:
			case XlsxCellValueType.Int64:
			case XlsxCellValueType.Double:
				if (cellValue.valueType == XlsxCellValueType.XFNO)
					type = 0;
				else if (cellValue.valueType == XlsxCellValueType.Double)
					type = 2;
				else
					type = 3;

				CT_xf cXf = xlsxBookInfo.xlsxBookData.GetXf(cellValue.xfno);
				if (cXf != null) {
					XFKey xfKey = cXf.xfKey;
					CT_numFmt numFmt = xlsxBookInfo.xlsxBookData.GetNumFmtId(xfKey.numFmtId);

					string formatCode = "";
					// A format id from 1 to _MAX_BUILTINFMT with no custom numFmt entry uses the
					// built-in code. Id 0 with no entry leaves formatCode empty, and the empty
					// code is still passed to Tools.GetDataType.
					if (numFmt == null && xfKey.numFmtId > 0 && xfKey.numFmtId <= _MAX_BUILTINFMT) {
						formatCode = CT_numFmt.GetBuiltinNumFmt(xfKey.numFmtId);
					}
					else if (numFmt != null) {
						formatCode = numFmt.numFmtKey.formatCode;
					}
					if (formatCode != null)
						type = Tools.GetDataType(formatCode, type);
				}
				break;
			default:
				type = 0;
				break;
			}
			return type;
		}
        /// <summary>
        /// Returns the top-left cell of the merged range that contains (x, y). It returns (x, y)
        /// itself when the core is invalid, the cell has no record or no xf, or no merge range
        /// covers it.
        /// </summary>
        public Point GetMergeTop(int x, int y)
		{
			Point p = new Point(x, y);

			if (!IsValid())
				return p;

			CT_c cCell = xlsxBookInfo.xlsxSheetData.worksheet.sheetData.SelectCell(x, y);
			if (cCell == null)
				return p;

			XlsxCellValue cellValue = new XlsxCellValue();
			cCell.GetCellValue(ref cellValue);

			CT_xf cXf = xlsxBookInfo.xlsxBookData.GetXf(cellValue.xfno);
			if (cXf == null)
				return p;

			int mergeCellCount = xlsxBookInfo.xlsxSheetData.GetMergeCellCount();
			for (int i = 0; i < mergeCellCount; i++) {
				int lx = -1;
				int ly = -1;
				int rx = -1;
				int ry = -1;

				xlsxBookInfo.xlsxSheetData.GetMergeCell(i, ref lx, ref ly, ref rx, ref ry);

				// The cell is tested as a one-cell rectangle; the first merge range that matches
				// wins and the loop stops.
				if (XlsxShared.IntersectRect(lx, ly, rx, ry, x, y, x, y)) {
					p.X = lx;
					p.Y = ly;
					break;
				}
			}
			return p;
		}
        /// <summary>
        /// version is set to 2007 for a valid core and left unchanged otherwise.
        /// </summary>
        public void GetVersion(
                ref int				version)
        {
            if (!IsValid())
                return;

            version = 2007;
        }
        /// <summary>
        /// False when the core is invalid; otherwise the chart-sheet flag from the book data.
        /// </summary>
        public bool IsIncludeChartSheet
        {
            get
            {
                if (!IsValid())
                    return false;
                return xlsxBookInfo.xlsxBookData.includeChartSheet;
            }
        }
        /// <summary>
        /// Resolves cellString to a starting cell. A variable name in it is looked up with
        /// VarNamePos at index 0; otherwise the parsed cell position is used. Either path yields
        /// (-1, -1) when resolution fails, as it does when no sheet is selected.
        /// </summary>
        public Point GetFirstPos()
		{
			Point p = new Point(-1, -1);
			if (!IsValid())
				return p;

			if (xlsxBookInfo.xlsxSheetData == null) {
				SetError (ErrorNo.NCSheetEntry);
				return p;
			}

			string cs = cellString;

			string cel = "";
			string varname = "";

			Rectangle cell = CellToPosition (xlsxBookInfo.xlsxBookData, cs, ref cel, ref varname);
			if (string.IsNullOrEmpty (varname) == false) {
				p = VarNamePos (varname, 0);
				if (p.X == -1 || p.Y == -1) {
					p.X = -1;
					p.Y = -1;
				}
			}
			else {
				if (cell.X != -1 && cell.Y != -1) {
					p.X = cell.X;
					p.Y = cell.Y;
				}
			}
			return p;
		}

        /// <summary>
        /// ストリーム要求
        /// </summary>
        public bool OpenStream(string fileName)
        {
            // The file is opened read/write and created when absent. Any exception is swallowed
            // and reported as false, and serializeStream then keeps its previous value.
            try {
                serializeStream = new FileStream(fileName,
                    FileMode.OpenOrCreate,
                    FileAccess.ReadWrite);
            }
            catch {
                return false;
            }
            return true;
        }

        /// <summary>
        /// ストリーム解放
        /// </summary>
        public void CloseStream()
        {
            // Setting serializeStream to null after closing makes a second call a no-op, and later
            // methods that check the stream return early.
            if (serializeStream == null)
                return;
            serializeStream.Close();
            serializeStream = null;
        }
        public void SetSourceReport()
        {
        	// Backs up the current book into sourceXlsx for LoadSourceReport to restore; nothing
        	// happens unless both serializers exist.
        	if (sourceXlsx == null || actualXlsx == null) return;
        	
        	sourceXlsx.TemporaryPath = this.temporaryPath;
        	sourceXlsx.BackupBookData(xlsxBookInfo.xlsxBookData);
        }
        
        /// <summary>
        /// データセーブ後のストリーム位置を取得
        /// </summary>
        public long LoadSourceReport()
        {
            // Restores the book saved by SetSourceReport, clears the error, reloads the default
            // font size from font 0, selects sheet 0 and returns the stream's end position.
            // serializeStream must be open, because it is used without a null check.
            if (sourceXlsx == null || actualXlsx == null)
                return -1;

            sourceXlsx.RestoreBookData(ref xlsxBookInfo.xlsxBookData, ref xlsxBookInfo.xlsxZip);

			errorNo = ErrorNo.NC;

			CT_font cFont = xlsxBookInfo.xlsxBookData.GetFont(0);
			if (cFont != null) {
				FontKey fontKey = cFont.fontKey;
				xlsxBookInfo.defaultFontPoint = fontKey.attr.sz;
			}

			xlsxBookInfo.xlsxSheetData = xlsxBookInfo.xlsxBookData.SelectSheet(0);
			return serializeStream.Seek(0, SeekOrigin.End);
        }

        /// <summary>
        /// 先頭のストリーム位置を取得
        /// </summary>
        public long LoadStartPosition()
        {
            // Returns the end of serializeStream, or -1 when a serializer or the stream is
            // missing; the stream position moves to the end as a side effect.
            if (sourceXlsx == null || actualXlsx == null)
                return -1;

            if (serializeStream == null)
                return -1;

            return serializeStream.Seek(0, SeekOrigin.End);
        }
        
        /// <summary>
        /// レポートデータ一括保存
        /// </summary>
        public int SaveReport()
        {
            if (sourceXlsx == null || actualXlsx == null)
                return -1;

            // Optionally marks the book for full recalculation, then backs up the whole book into
            // actualXlsx, writes it to serializeStream and returns actualXlsx.GetSize().
            if (xlsxBookInfo.fullCalcOnLoad)
            	xlsxBookInfo.xlsxBookData.FullCalcOnLoad();

        	actualXlsx.TemporaryPath = this.temporaryPath;
            actualXlsx.BackupBookData(xlsxBookInfo.xlsxBookData);
            actualXlsx.SaveFile(serializeStream);

        	return actualXlsx.GetSize();
        }

        /// <summary>
        /// シートのみデータ保存
        /// </summary>
        public int SaveSheetReport()
        {
        	if (xlsxBookInfo.xlsxSheetData == null) {
				SetError (ErrorNo.NCSheetEntry);
				return -1;
			}

            
            if (sourceXlsx == null || actualXlsx == null)
                return -1;
            
            // The sheet's in-memory elements are written into its entry first, and its temporary
            // file is disposed and cleared before the backup.
            xlsxBookInfo.xlsxSheetData.SetElementDataOnMemory(xlsxBookInfo.xlsxSheetData.xmlsEntry);
            
            if (xlsxBookInfo.xlsxSheetData.xmlsEntry.xlsxXml.temporaryFile != null) {
				xlsxBookInfo.xlsxSheetData.xmlsEntry.xlsxXml.temporaryFile.Dispose();
				xlsxBookInfo.xlsxSheetData.xmlsEntry.xlsxXml.temporaryFile = null;
			}

			actualXlsx.TemporaryPath = this.temporaryPath;
			actualXlsx.BackupSheetData(xlsxBookInfo.xlsxSheetData.xmlsEntry);
			actualXlsx.SaveFile(serializeStream);

			// After writing, the entry's file data is dropped to free memory; the sheet itself
			// stays selected.
			xlsxBookInfo.xlsxSheetData.xmlsEntry.fileData = null;
			xlsxBookInfo.xlsxSheetData.xmlsEntry.fileDataSize = 0;

        	return actualXlsx.GetSize();
        }
		public int SaveBookData()
		{
			// Works like SaveReport but passes false as BackupBookData's second argument, and
			// reports NCSheetEntry when there is no book data.
			if (xlsxBookInfo.xlsxBookData == null) {
				SetError (ErrorNo.NCSheetEntry);
				return -1;
			}

			if (sourceXlsx == null || actualXlsx == null)
				return -1;

			if (xlsxBookInfo.fullCalcOnLoad)
				xlsxBookInfo.xlsxBookData.FullCalcOnLoad();

			actualXlsx.TemporaryPath = this.temporaryPath;
			actualXlsx.BackupBookData(xlsxBookInfo.xlsxBookData, false);
			actualXlsx.SaveFile(serializeStream);

			return actualXlsx.GetSize();
		}
        /// <summary>
        /// メモリ解放
        /// </summary>
        public void ReleaseReport()
        {
            // Destroys the book data and zip through actualXlsx and then releases that serializer;
            // both serializers must exist.
            if (sourceXlsx == null || actualXlsx == null)
                return;
            
            actualXlsx.DestroyBookData(ref xlsxBookInfo.xlsxBookData, ref xlsxBookInfo.xlsxZip);
            actualXlsx.Release();
        }
        /// <summary>
        /// シートのみメモリ解放
        /// </summary>
        public void ReleaseSheetReport()
        {
            // Destroys only the selected sheet data through actualXlsx and then releases that
            // serializer.
            if (sourceXlsx == null || actualXlsx == null)
                return;
            
            actualXlsx.DestroySheetData(ref xlsxBookInfo.xlsxSheetData);
            actualXlsx.Release();
        }

        /// <summary>
        /// データ保存
        /// </summary>
        public void SaveReportFile(
                string      fileName,
                long        offset,
                int  size)
        {
            // Reads the block of size bytes at offset with a new serializer into local book and
            // zip objects, writes them to fileName and disposes both; xlsxBookInfo is not touched.
            if (serializeStream == null)
                return;

            XlsxZip xlsxZip = null;
            XlsxBookData xlsxBookData = null;

            serializeStream.Seek(offset, SeekOrigin.Begin);
            XlsxSerializer xlsx = new XlsxSerializer();

			xlsx.TemporaryPath = this.temporaryPath;

            xlsx.LoadFile(serializeStream, size);
            xlsx.RestoreBookData(ref xlsxBookData, ref xlsxZip, false, true);

			xlsxZip.temporaryPath = this.temporaryPath;

            if (xlsxBookData != null)
                xlsxBookData.SetElementData();
            if (xlsxZip != null)
                xlsxZip.SaveXmlx(fileName);

            xlsxBookData.Dispose();
            xlsxBookData = null;

            xlsxZip.Dispose();
            xlsxZip = null;
        }

        /// <summary>
        /// ブック情報復元
        /// </summary>
        public void RestoreBookData(
                long               offset,
                int         size)
        {
            // Overload that loads with isLoadReader set to true.
            RestoreBookData(offset, size, true);

        }
        /// <summary>
        /// ブック情報復元
        /// </summary>
        public void RestoreBookData(
                long               offset,
                int         size,
				bool isLoadReader)
        {
            if (serializeStream == null)
                return;

            // Seeks to offset and restores size bytes into xlsxBookInfo's book data and zip
            // through their ref fields; the zip's temporary path is then set from this core.
            serializeStream.Seek(offset, SeekOrigin.Begin);
            XlsxSerializer xlsx = new XlsxSerializer(isLoadReader);

			xlsx.TemporaryPath = this.temporaryPath;

            xlsx.LoadFile(serializeStream, size);
            xlsx.RestoreBookData(ref xlsxBookInfo.xlsxBookData, ref xlsxBookInfo.xlsxZip, false, false);

			xlsxBookInfo.xlsxZip.temporaryPath = this.temporaryPath;

        }
        /// <summary>
        /// シート情報復元
        /// </summary>
        public void RestoreSheetData(
                long               offset,
                int         size,
                int         index)
		{
			// Overload that loads with isLoadReader set to true.
			RestoreSheetData(offset, size, index, true);
		}
		/// <summary>
		/// シート情報復元
		/// </summary>
		public void RestoreSheetData(
                long               offset,
                int         size,
                int         index,
				bool isLoadReader)
		{
			if (serializeStream == null)
				return;

			// Seeks to offset and restores size bytes of sheet data into xlsxBookInfo's book data.
			serializeStream.Seek(offset, SeekOrigin.Begin);
			XlsxSerializer xlsx = new XlsxSerializer(isLoadReader);

			xlsx.TemporaryPath = this.temporaryPath;

			xlsx.LoadFile(serializeStream, size);
			xlsx.RestoreSheetData(ref xlsxBookInfo.xlsxBookData);
		}

        /// <summary>
        /// 復元した情報を保存して、元データを開放
        /// </summary>
        public void SaveRestoreData(string fileName)
        {
            if (serializeStream == null)
                return;

            // Writes the restored zip to fileName, then disposes and clears both the book data and
            // the zip, so both must be restored again before further use.
            if (xlsxBookInfo.xlsxZip != null)
                xlsxBookInfo.xlsxZip.SaveXmlx(fileName);
            xlsxBookInfo.xlsxBookData.Dispose();
            xlsxBookInfo.xlsxBookData = null;

            xlsxBookInfo.xlsxZip.Dispose();
            xlsxBookInfo.xlsxZip = null;
        }
        
        void Initialize(bool clearError)
        {
			// Resets the cell position through PositionToCell(0, 0, 0, 0); the error number is
			// kept when clearError is false.
			PositionToCell(0, 0, 0, 0);
			if (clearError)
				errorNo = ErrorNo.NC;
		}
    }
}
