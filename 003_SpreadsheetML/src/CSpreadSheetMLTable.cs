/*
 * Represents a worksheet's grid as rows keyed by 1-based row number, and writes it out as a
 * SpreadsheetML "ss:Table" element. The constructors can pre-create empty rows, AddRow appends one
 * more under the next number, and GetCell finds a cell through its row. SetValues, called by the
 * owning worksheet, adds table-level attributes only for values that were actually set. It then
 * asks each row to write itself inside the table before attaching the table to the worksheet
 * element.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using XMLTag;

namespace SpreadsheetML
{
    public class CSpreadsheetMlTable
    {
        /// <summary>
        /// Keys start at 1, because the constructors use i + 1 and AddRow uses the already
        /// incremented count.
        /// </summary>
        private Dictionary<int, CSpreadsheetMlTableRow> _Rows = null;
        /// <summary>
        /// Highest key handed out so far, and AddRow uses _RowCount + 1 as the next key. It is not
        /// updated when callers add rows directly through Rows.
        /// </summary>
        private int _RowCount = 0;
        
        /// <summary>
        /// The -1 defaults mean not set. SetValues writes these four only when they are greater
        /// than zero, so 0 is also treated as unset.
        /// </summary>
        private double _DefaultColumnWidth = -1.0;
        private double _DefaultRowHeight = -1.0;
        private int _LeftCell = -1;
        private int _TopCell = -1;

        /// <summary>
        /// Empty means no table style attribute is written.
        /// </summary>
        private string _StyleID = "";
        
        public double DefaultColumnWidth
        {
            get
            {
                return _DefaultColumnWidth;
            }
            set
            {
                _DefaultColumnWidth = value;
            }
        }

        public double DefaultRowHeight
        {
            get
            {
                return _DefaultRowHeight;
            }
            set
            {
                _DefaultRowHeight = value;
            }
        }

        public int LeftCell
        {
            get
            {
                return _LeftCell;
            }
            set
            {
                _LeftCell = value;
            }
        }

        public int TopCell
        {
            get
            {
                return _TopCell;
            }
            set
            {
                _TopCell = value;
            }
        }

        public CSpreadsheetMlTable()
        {
            _Rows = new Dictionary<int, CSpreadsheetMlTableRow>();
            _RowCount = 0;
        }
        public CSpreadsheetMlTable(int rows)
        {
            _Rows = new Dictionary<int, CSpreadsheetMlTableRow>();

            for(int i=0; i<rows; i++)
            {
                // With rows = 3 this creates keys 1, 2 and 3. A rows value of zero or less creates
                // none.
                _Rows.Add(i+1, new CSpreadsheetMlTableRow());
            }

            _RowCount = rows;
        }

        public CSpreadsheetMlTable(int rows, int columns)
        {
            _Rows = new Dictionary<int, CSpreadsheetMlTableRow>();

            for (int i = 0; i < rows; i++)
            {
                _Rows.Add(i + 1, new CSpreadsheetMlTableRow(columns));
            }

            _RowCount = rows;
        }

        public CSpreadsheetMlTableCell GetCell(int Row, int Column)
        {
            if (_Rows.ContainsKey(Row))
            {
                // A missing row gives null rather than an exception. The row's GetCell decides
                // what happens for a missing column.
                return _Rows[Row].GetCell(Column);
            }
            else
                return null;
        }

        public void SetStyle(CSpreadsheetMlStyle style)
        {
            // Only the style's ID is copied, so later changes to the style object's ID do not
            // reach the table. The style element itself is written only if the style was also
            // added through the document's AddStyle.
            _StyleID = style.StyleID;
        }

        public CSpreadsheetMlTableRow AddRow()
        {
            CSpreadsheetMlTableRow row = new CSpreadsheetMlTableRow();
            _RowCount++;
            // Dictionary.Add throws ArgumentException if this key already exists, for example
            // after a caller inserted that key through Rows.
            _Rows.Add(_RowCount, row);
            return row;
        }

        public void SetValues(CXMLTag parentTag)
        {
            if(parentTag.TagName == "ss:Worksheet")
            {
                CXMLTag tbl = new CXMLTag("ss:Table");

                if(_DefaultColumnWidth > 0)
                {
                    // Uses three decimals, for example 12.5 becomes "12.500". The text always uses
                    // a period as the decimal separator.
                    tbl.Attribute.Add(new CXMLTagAttribute("ss:DefaultColumnWidth", _DefaultColumnWidth.ToString("0.000", CultureInfo.InvariantCulture)));
                }
              
                if(_DefaultRowHeight > 0)
                {
                    tbl.Attribute.Add(new CXMLTagAttribute("ss:DefaultRowHeight", _DefaultRowHeight.ToString("0.000", CultureInfo.InvariantCulture)));
                }
 
                if(_LeftCell > 0)
                {
                    tbl.Attribute.Add(new CXMLTagAttribute("ss:LeftCell", _LeftCell.ToString()));
                }
             
                if(_TopCell > 0)
                {
                    tbl.Attribute.Add(new CXMLTagAttribute("ss:TopCell", _TopCell.ToString()));
                }

                if (_StyleID != "")
                {
                    tbl.Attribute.Add(new CXMLTagAttribute("ss:StyleID", _StyleID));
                }

                // Rows are written in the dictionary's enumeration order, not sorted by key.
                foreach(CSpreadsheetMlTableRow r in _Rows.Values)
                {
                    r.SetValue(tbl);
                }

                // The table is attached after the worksheet's other children, such as the options
                // elements, so it follows them in the output.
                parentTag.ChildTags.Add(tbl);

            }
          

        }

        public Dictionary<int, CSpreadsheetMlTableRow> Rows
        {
            get
            {
                return _Rows;
            }
        }

    }
}
