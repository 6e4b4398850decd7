/*
 * Produces the XML text of every part of a new workbook holding one sheet, each as a string that
 * starts with the same UTF-8 declaration. The parts refer to one another by path and relationship
 * id. The content types list each part name, the package relationships point to the workbook and
 * both property parts, and the workbook's relationships resolve its sheet, theme and styles. app
 * and workbook use the xlsxVersion they receive to pick version-specific values, and core reads
 * the clock on every access.
 */
namespace JalvoRia.Xlsx
{
    /// <summary>
    /// Member values are the year numbers in the names; app and workbook compare only against
    /// Excel2007 and Excel2010, so Excel2013 takes their last branch.
    /// </summary>
    enum xlsxVersion
    {
        Excel2007 = 2007,
        Excel2010 = 2010,
        Excel2013 = 2013,
    }

    /// <summary>The parts of a new, empty workbook with one sheet (XlsxZip.CreateXmlx).</summary>
    static class XlsxInitial
    {
        /// <summary>
        /// Every part begins with this declaration followed by CRLF, marking the XML as UTF-8 and
        /// standalone.
        /// </summary>
        const string Decl = "<?xml version=\"1.0\" encoding=\"UTF-8\" standalone=\"yes\"?>\r\n";
        /// <summary>
        /// Default namespace of the styles and workbook parts.
        /// </summary>
        const string MainNs = "http://schemas.openxmlformats.org/spreadsheetml/2006/main";
        /// <summary>
        /// Bound to the r prefix in workbook so that the sheet's r:id resolves through the workbook
        /// relationships.
        /// </summary>
        const string RelNs = "http://schemas.openxmlformats.org/officeDocument/2006/relationships";

        internal static string Content_Types
        {
            get
            {
                // Override entries give the content type of each named part, and other parts
                // ending in rels or xml fall back to the two Default entries; the part names here
                // must match the relationship targets.
                return Decl + "<Types xmlns=\"http://schemas.openxmlformats.org/package/2006/content-types\">"
                    + "<Default Extension=\"rels\" ContentType=\"application/vnd.openxmlformats-package.relationships+xml\"/>"
                    + "<Default Extension=\"xml\" ContentType=\"application/xml\"/>"
                    + "<Override PartName=\"/xl/workbook.xml\" ContentType=\"application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml\"/>"
                    + "<Override PartName=\"/xl/worksheets/sheet1.xml\" ContentType=\"application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml\"/>"
                    + "<Override PartName=\"/xl/theme/theme1.xml\" ContentType=\"application/vnd.openxmlformats-officedocument.theme+xml\"/>"
                    + "<Override PartName=\"/xl/styles.xml\" ContentType=\"application/vnd.openxmlformats-officedocument.spreadsheetml.styles+xml\"/>"
                    + "<Override PartName=\"/docProps/core.xml\" ContentType=\"application/vnd.openxmlformats-package.core-properties+xml\"/>"
                    + "<Override PartName=\"/docProps/app.xml\" ContentType=\"application/vnd.openxmlformats-officedocument.extended-properties+xml\"/>"
                    + "</Types>";
            }
        }

        internal static string RootRelationships(xlsxVersion version)
        {
            // Package-level relationships, where rId1 of the officeDocument type marks
            // xl/workbook.xml as the main part; ids must stay unique within this part.
            return Decl + "<Relationships xmlns=\"http://schemas.openxmlformats.org/package/2006/relationships\">"
                + "<Relationship Id=\"rId3\" Type=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships/extended-properties\" Target=\"docProps/app.xml\"/>"
                + "<Relationship Id=\"rId2\" Type=\"http://schemas.openxmlformats.org/package/2006/relationships/metadata/core-properties\" Target=\"docProps/core.xml\"/>"
                + "<Relationship Id=\"rId1\" Type=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument\" Target=\"xl/workbook.xml\"/>"
                + "</Relationships>";
        }

        internal static string Relationships
        {
            get
            {
                // Targets are relative to the xl folder that holds the workbook part, and rId1
                // must stay in step with the r:id of the sheet in workbook.
                return Decl + "<Relationships xmlns=\"http://schemas.openxmlformats.org/package/2006/relationships\">"
                    + "<Relationship Id=\"rId3\" Type=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships/styles\" Target=\"styles.xml\"/>"
                    + "<Relationship Id=\"rId2\" Type=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships/theme\" Target=\"theme/theme1.xml\"/>"
                    + "<Relationship Id=\"rId1\" Type=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet\" Target=\"worksheets/sheet1.xml\"/>"
                    + "</Relationships>";
            }
        }

        internal static string app(xlsxVersion version)
        {
            // Excel2007 gives 12.0000, Excel2010 gives 14.0300, and every other value, Excel2013
            // included, gives 15.0300.
            string appVersion = version == xlsxVersion.Excel2007 ? "12.0000" : version == xlsxVersion.Excel2010 ? "14.0300" : "15.0300";
            return Decl + "<Properties xmlns=\"http://schemas.openxmlformats.org/officeDocument/2006/extended-properties\" xmlns:vt=\"http://schemas.openxmlformats.org/officeDocument/2006/docPropsVTypes\">"
                + "<Application>Microsoft Excel</Application><DocSecurity>0</DocSecurity><ScaleCrop>false</ScaleCrop>"
                + "<LinksUpToDate>false</LinksUpToDate><SharedDoc>false</SharedDoc><HyperlinksChanged>false</HyperlinksChanged>"
                + "<AppVersion>" + appVersion + "</AppVersion></Properties>";
        }

        internal static string core
        {
            get
            {
                // The clock is read once per access, so created and modified carry the same UTC
                // instant, and each access reads it again; the Z in the format is literal text
                // marking UTC.
                string now = System.DateTime.UtcNow.ToString("yyyy-MM-ddTHH:mm:ssZ");
                return Decl + "<cp:coreProperties xmlns:cp=\"http://schemas.openxmlformats.org/package/2006/metadata/core-properties\" xmlns:dc=\"http://purl.org/dc/elements/1.1/\" xmlns:dcterms=\"http://purl.org/dc/terms/\" xmlns:dcmitype=\"http://purl.org/dc/dcmitype/\" xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\">"
                    + "<dcterms:created xsi:type=\"dcterms:W3CDTF\">" + now + "</dcterms:created>"
                    + "<dcterms:modified xsi:type=\"dcterms:W3CDTF\">" + now + "</dcterms:modified>"
                    + "</cp:coreProperties>";
            }
        }

        internal static string styles(xlsxVersion version)
        {
            // Each count attribute equals the number of child entries, and the single cellXfs
            // entry points at font 0, fill 0, border 0 and cell style 0; adding an entry means
            // raising its count and keeping these indexes valid. The two fills are the none and
            // gray125 patterns, in that order.
            return Decl + "<styleSheet xmlns=\"" + MainNs + "\">"
                + "<fonts count=\"1\"><font><sz val=\"11\"/><color theme=\"1\"/><name val=\"ＭＳ Ｐゴシック\"/><family val=\"3\"/><charset val=\"128\"/><scheme val=\"minor\"/></font></fonts>"
                + "<fills count=\"2\"><fill><patternFill patternType=\"none\"/></fill><fill><patternFill patternType=\"gray125\"/></fill></fills>"
                + "<borders count=\"1\"><border><left/><right/><top/><bottom/><diagonal/></border></borders>"
                + "<cellStyleXfs count=\"1\"><xf numFmtId=\"0\" fontId=\"0\" fillId=\"0\" borderId=\"0\"><alignment vertical=\"center\"/></xf></cellStyleXfs>"
                + "<cellXfs count=\"1\"><xf numFmtId=\"0\" fontId=\"0\" fillId=\"0\" borderId=\"0\" xfId=\"0\"><alignment vertical=\"center\"/></xf></cellXfs>"
                + "<cellStyles count=\"1\"><cellStyle name=\"標準\" xfId=\"0\" builtinId=\"0\"/></cellStyles>"
                + "<dxfs count=\"0\"/><tableStyles count=\"0\" defaultTableStyle=\"TableStyleMedium9\" defaultPivotStyle=\"PivotStyleLight16\"/>"
                + "</styleSheet>";
        }

        internal static string workbook(xlsxVersion version)
        {
            return Decl + "<workbook xmlns=\"" + MainNs + "\" xmlns:r=\"" + RelNs + "\">"
                + "<bookViews><workbookView xWindow=\"0\" yWindow=\"0\" windowWidth=\"16000\" windowHeight=\"9000\"/></bookViews>"
                + "<sheets><sheet name=\"Sheet1\" sheetId=\"1\" r:id=\"rId1\"/></sheets>"
                + "<calcPr calcId=\"" + (version == xlsxVersion.Excel2007 ? "125725" : "145621") + "\"/>"
                + "</workbook>";
        }

        internal static string theme(xlsxVersion version)
        {
            // A fixed theme: the colour scheme gives concrete RGB or system colours, both font
            // schemes set a Jpan script face, and each fill, line, effect and background list
            // holds three entries, with phClr standing for the colour supplied by whatever
            // references the style.
            return Decl + "<a:theme xmlns:a=\"http://schemas.openxmlformats.org/drawingml/2006/main\" name=\"Office Theme\"><a:themeElements>"
                + "<a:clrScheme name=\"Office\">"
                + "<a:dk1><a:sysClr val=\"windowText\" lastClr=\"000000\"/></a:dk1><a:lt1><a:sysClr val=\"window\" lastClr=\"FFFFFF\"/></a:lt1>"
                + "<a:dk2><a:srgbClr val=\"1F497D\"/></a:dk2><a:lt2><a:srgbClr val=\"EEECE1\"/></a:lt2>"
                + "<a:accent1><a:srgbClr val=\"4F81BD\"/></a:accent1><a:accent2><a:srgbClr val=\"C0504D\"/></a:accent2>"
                + "<a:accent3><a:srgbClr val=\"9BBB59\"/></a:accent3><a:accent4><a:srgbClr val=\"8064A2\"/></a:accent4>"
                + "<a:accent5><a:srgbClr val=\"4BACC6\"/></a:accent5><a:accent6><a:srgbClr val=\"F79646\"/></a:accent6>"
                + "<a:hlink><a:srgbClr val=\"0000FF\"/></a:hlink><a:folHlink><a:srgbClr val=\"800080\"/></a:folHlink></a:clrScheme>"
                + "<a:fontScheme name=\"Office\"><a:majorFont><a:latin typeface=\"Cambria\"/><a:ea typeface=\"\"/><a:cs typeface=\"\"/><a:font script=\"Jpan\" typeface=\"ＭＳ Ｐゴシック\"/></a:majorFont>"
                + "<a:minorFont><a:latin typeface=\"Calibri\"/><a:ea typeface=\"\"/><a:cs typeface=\"\"/><a:font script=\"Jpan\" typeface=\"ＭＳ Ｐゴシック\"/></a:minorFont></a:fontScheme>"
                + "<a:fmtScheme name=\"Office\">"
                + "<a:fillStyleLst><a:solidFill><a:schemeClr val=\"phClr\"/></a:solidFill><a:solidFill><a:schemeClr val=\"phClr\"/></a:solidFill><a:solidFill><a:schemeClr val=\"phClr\"/></a:solidFill></a:fillStyleLst>"
                + "<a:lnStyleLst><a:ln w=\"9525\"><a:solidFill><a:schemeClr val=\"phClr\"/></a:solidFill></a:ln><a:ln w=\"25400\"><a:solidFill><a:schemeClr val=\"phClr\"/></a:solidFill></a:ln><a:ln w=\"38100\"><a:solidFill><a:schemeClr val=\"phClr\"/></a:solidFill></a:ln></a:lnStyleLst>"
                + "<a:effectStyleLst><a:effectStyle><a:effectLst/></a:effectStyle><a:effectStyle><a:effectLst/></a:effectStyle><a:effectStyle><a:effectLst/></a:effectStyle></a:effectStyleLst>"
                + "<a:bgFillStyleLst><a:solidFill><a:schemeClr val=\"phClr\"/></a:solidFill><a:solidFill><a:schemeClr val=\"phClr\"/></a:solidFill><a:solidFill><a:schemeClr val=\"phClr\"/></a:solidFill></a:bgFillStyleLst>"
                + "</a:fmtScheme></a:themeElements><a:objectDefaults/><a:extraClrSchemeLst/></a:theme>";
        }
    }
}
