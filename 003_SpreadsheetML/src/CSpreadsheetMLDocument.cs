/*
 * Collects document properties, workbook options, styles and worksheets, then serialises them as
 * one SpreadsheetML XML file. Callers configure the object through the Set and Add methods in any
 * order, and nothing is written until WriteDocument. WriteDocument builds a CXMLTag tree under an
 * "ss:Workbook" root, lets each part append its own elements, and streams the tree to the file.
 * Parts left null or empty are skipped, except that a workbook with no worksheets still gets one
 * empty sheet.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using XMLTag;

namespace SpreadsheetML
{
    public class CSpreadsheetMLDocument
    {
        /// <summary>
        /// Null until set. A null value means no document-properties element and no workbook
        /// options are written.
        /// </summary>
        private CDocumentInfo _docInfo = null;
        private CSpreadsheetMLWorkbookOptions _wbOptions = null;

        private List<CSpreadsheetMlStyle> _styles = null;
        private List<CSpreadsheetMlWorksheet> _workSheets = null;


        public List<CSpreadsheetMlWorksheet> WorkSheets
        {
            get
            {
                return _workSheets;
            }
        }
        public CSpreadsheetMLDocument()
        {
            _styles = new List<CSpreadsheetMlStyle>();
            _workSheets = new List<CSpreadsheetMlWorksheet>();
        }

        public void SetDocumentInfo(CDocumentInfo nfo)
        {
            _docInfo = nfo;
        }

        public void SetWorkbookOptions(CSpreadsheetMLWorkbookOptions options)
        {
            _wbOptions = options;
        }

        public void AddStyle(CSpreadsheetMlStyle style)
        {
                // Duplicates are detected with List.Contains, which uses the style type's
                // equality, so the same instance added twice is written once.
                if (!_styles.Contains(style))
                {
                    _styles.Add(style);
                }
        }

        public CSpreadsheetMlWorksheet AddWorkSheet(string name)
        {
            // The sheet is returned so the caller can fill its table. Sheets are written in the
            // order they were added.
            CSpreadsheetMlWorksheet newSheet = new CSpreadsheetMlWorksheet(name);
            _workSheets.Add(newSheet);
            return newSheet;
        }

        public void WriteDocument(string Path)
        {
           // UTF-8 is the default encoding.
           WriteDocument(Path, System.Text.Encoding.UTF8);
        }

        public void WriteDocument(string Path, System.Text.Encoding enc)
        {
            CXMLTag wb = new CXMLTag("ss:Workbook");
            // The default namespace and the ss prefix are bound to the same URI, so unprefixed and
            // ss: names belong to one namespace.
            wb.Attribute.Add(new CXMLTagAttribute("xmlns", "urn:schemas-microsoft-com:office:spreadsheet"));
            wb.Attribute.Add(new CXMLTagAttribute("xmlns:o", "urn:schemas-microsoft-com:office:office"));
            wb.Attribute.Add(new CXMLTagAttribute("xmlns:x", "urn:schemas-microsoft-com:office:excel"));
            wb.Attribute.Add(new CXMLTagAttribute("xmlns:ss", "urn:schemas-microsoft-com:office:spreadsheet"));
            wb.Attribute.Add(new CXMLTagAttribute("xmlns:html", "http://www.w3.org/TR/REC-html40"));

            // Document Properties...
            if (_docInfo != null)
            {
                // This element is attached even if no property is set, which gives an empty
                // properties element.
                CXMLTag docProps = new CXMLTag("o:DocumentProperties");
                _docInfo.SetValues(docProps);
                wb.ChildTags.Add(docProps);
            }

            // Workbook options...
            if (_wbOptions != null)
            {
                _wbOptions.SetValues(wb);
            }

            // Styles are written before the worksheets that refer to them by ID, in the order
            // AddStyle accepted them.
            if (_styles.Count > 0)
            {
                CXMLTag styles = new CXMLTag("ss:Styles");
                foreach (CSpreadsheetMlStyle style in _styles)
                {
                    style.SetValue(styles);
                }
                wb.ChildTags.Add(styles);
            }

            if (_workSheets.Count > 0)
            {
                foreach (CSpreadsheetMlWorksheet worksheet in _workSheets)
                {
                    worksheet.SetValue(wb);
                }
            }
            else
            {
                // With no worksheets, a bare worksheet named "Table1" with no table is emitted so
                // that the workbook still contains a sheet.
                CXMLTag ws = new CXMLTag("ss:Worksheet");
                ws.Attribute.Add(new CXMLTagAttribute("ss:Name", "Table1"));
                wb.ChildTags.Add(ws);
            }

            // The writer creates or overwrites the file at Path. The XML declaration comes first,
            // then the processing instruction, then the root element tree.
            XmlTextWriter writer = new XmlTextWriter(Path, enc);
            writer.Formatting = Formatting.Indented;
            writer.WriteStartDocument();

            writer.WriteProcessingInstruction("mso-application", "progid=\"Excel.Sheet\"");

            wb.writeTag(writer);
            // Flush followed by Close pushes the buffered output into the file.
            writer.Flush();
            writer.Close();

        }
    }
}
