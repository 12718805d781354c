/*
 * Represents one named worksheet that owns a table of cell data and optional worksheet options,
 * and writes both inside an "ss:Worksheet" element. The workbook calls SetValue with its root
 * "ss:Workbook" element. The sheet adds its name attribute, lets the options append their
 * elements, and then appends the table, so options come before the table in the output.
 */
using System;
using XMLTag;

namespace SpreadsheetML
{
    public class CSpreadsheetMlWorksheet
    {
        private CSpreadsheetMlTable _tbl = null;
        private string _Name = "";
        private bool _protected = false;
        private bool _rightToLeft = false;

        private CSpreadsheetMlWorksheetOptions _WorksheetOptions = null;

        public CSpreadsheetMlWorksheetOptions WorksheetOptions
        {
            get
            {
                return _WorksheetOptions;
            }
            set
            {
                _WorksheetOptions = value;
            }
        }

        public string Name
        {
            get
            {
                return _Name;
            }
            set
            {
                // Blank or whitespace-only names are ignored and the old name is kept, and a null
                // value makes Trim throw NullReferenceException. The constructors assign the name
                // directly, without this check.
                if(value.Trim() != "")
                {
                    _Name = value;
                }
            }
        }

        /// <summary>
        /// Read-only: the constructor creates the table, and it can be filled but not replaced.
        /// </summary>
        public CSpreadsheetMlTable Tbl
        {
            get
            {
                return _tbl;
            }
        }

        public CSpreadsheetMlWorksheet(string Name)
        {
            _Name = Name;
            _tbl = new CSpreadsheetMlTable();
        }

        public CSpreadsheetMlWorksheet(string Name, int Rows)
        {
            _Name = Name;
            _tbl = new CSpreadsheetMlTable(Rows);
        }

        public CSpreadsheetMlWorksheet(string Name, int Rows, int Columns)
        {
            _Name = Name;
            _tbl = new CSpreadsheetMlTable(Rows, Columns);
        }

        public void SetValue(CXMLTag parentTag)
        {
            if(parentTag.TagName == "ss:Workbook")
            {
                CXMLTag wsTag = new CXMLTag("ss:Worksheet");
                wsTag.Attribute.Add(new CXMLTagAttribute("ss:Name", _Name));

                if(_WorksheetOptions != null)
                {
                    // The options may append more than one element here, and all of them land
                    // before the table.
                    _WorksheetOptions.SetValue(wsTag);
                }

                if(_protected)
                {
                    wsTag.Attribute.Add(new CXMLTagAttribute("ss:Protected", "1"));
                }

                if(_rightToLeft)
                {
                    wsTag.Attribute.Add(new CXMLTagAttribute("ss:RightToLeft", "1"));
                }

                _tbl.SetValues(wsTag);

                parentTag.ChildTags.Add(wsTag);
            }
        }
    }
}
