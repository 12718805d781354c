using System;
using System.Collections.Generic;
using System.Linq;
using System.Globalization;

namespace SpreadsheetML
{
    /// <summary>
    /// Represents a worksheet's table's cell
    /// </summary>
    /// <remarks>
    /// http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_cell
    /// </remarks>
    public class CSpreadsheetMlTableCell
    {
        #region Fields

        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_data
        /// </summary>
        private CellDataTypes _Datentyp;
        /// <summary>
        /// a private refernce from cell
        /// </summary>
        private String _Name = "";
        /// <summary>
        /// the value of the cell
        /// </summary>
        private String _value = "";
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_formula
        /// </summary>
        private string _formel = "";
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_styleref
        /// </summary>
        private string _StyleID = "";
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_index
        /// </summary>
        private int _index = -1;

        #endregion


        public CSpreadsheetMlTableCell()
        {

        }

        #region Properties

        /// <summary>
        /// The data type of the data in this cell
        /// </summary>
        public CellDataTypes Datentyp
        {
            get { return _Datentyp; }
            set { _Datentyp = value; }
        }

        /// <summary>
        /// creates a new instance of <see cref="CSpreadsheetMlTableCell"/>
        /// </summary>
        /// <param name="Indx"><see cref="Index"/></param>
        public CSpreadsheetMlTableCell(int Indx)
        {
            _index = Indx;
        }
        /// <summary>
        /// a private refernce from cell
        /// </summary>
        /// <remarks>http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_namedcell</remarks>
        public string Name
        {
            get { return _Name; }
            set { _Name = value; }
        }

        /// <summary>
        /// The value of the cell
        /// </summary>
        public string Value
        {
            get { return _value; }
            set { _value = value; }
        }

        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_formula
        /// </summary>
        public string Formel
        {
            get { return _formel; }
            set { _formel = value; }
        }

        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_index
        /// </summary>
        public int Index
        {
            get { return _index; }
            set { _index = value; }
        }
        #endregion

        /// <summary>
        /// Set The Style of the Cell
        /// </summary>
        /// <remarks>Give the parameter <code>NULL</code> to remove the Style from the cell</remarks>
        /// <param name="style">the style which the cell gets</param>
        public void SetStyle(CSpreadsheetMlStyle style)
        {
            // A null style clears the reference, so the cell carries no ss:StyleID.
            _StyleID = style == null ? "" : style.StyleID;
        }

        /// <summary>
        /// Adds the cell to the row provide with parentTag(ss:Row)
        /// </summary>
        /// <param name="parentTag">xmltag where to set this row into</param>
        public void SetValue(XMLTag.CXMLTag parentTag)
        {
            if (parentTag.TagName == "ss:Row")
            {
                XMLTag.CXMLTag rt = new XMLTag.CXMLTag("ss:Cell");
                if (_StyleID != "")
                {
                    rt.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:StyleID", _StyleID));
                }
                if (_formel != "")
                {
                    rt.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Formula", _formel));
                }
                // Only positive indexes are written; the default of -1 and 0 both let the cell
                // follow the previous one.
                if (_index > 0)
                {
                    rt.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Index", _index.ToString()));
                }

                XMLTag.CXMLTag dt = new XMLTag.CXMLTag("ss:Data");
                dt.Text = _value;
                // notSet and any unknown value fall back to the String type.
                switch (_Datentyp)
                {
                    case CellDataTypes.Boolean:
                        dt.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Type", "Boolean"));
                        break;
                    case CellDataTypes.DateTime:
                        dt.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Type", "DateTime"));
                        break;
                    case CellDataTypes.Number:
                        dt.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Type", "Number"));
                        break;
                    case CellDataTypes.String:
                        dt.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Type", "String"));
                        break;
                    default:
                        dt.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Type", "String"));
                        break;
                }
                rt.ChildTags.Add(dt);

                if (_Name != "")
                {
                    XMLTag.CXMLTag nc = new XMLTag.CXMLTag("ss:NamedCell");
                    // The name is written as an ss:Name attribute on an ss:NamedCell child.
                    nc.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Name", _Name));
                    rt.ChildTags.Add(nc);
                }
                parentTag.ChildTags.Add(rt);
            }
        }
    }

    /// <summary>
    /// Represent a row in SpreadSheetML
    /// </summary>
    public class CSpreadsheetMlTableRow
    {
        #region private fields

        /// <summary>
        /// The keys are 1-based insertion positions, not ss:Index values; a cell's Index is
        /// separate and may differ.
        /// </summary>
        private Dictionary<int, CSpreadsheetMlTableCell> _Cells;
        private int _CellCount;
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_styleformat_autofitheight
        /// </summary>
        private bool _AutoFitHeight;
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_height
        /// </summary>
        private double _Height;

        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_hidden
        /// </summary>
        private bool _Hidden;
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_styleref
        /// </summary>
        private string _StyleID = "";
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_index
        /// </summary>
        private int _indx = -1;
        #endregion

        #region properties
        /// <summary>
        /// Anzahl der Zellen in der Zeile
        /// </summary>
        public int CellCount
        {
            get { return _CellCount; }
        }
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_index
        /// </summary>
        public int Indx
        {
            get { return _indx; }
            set { _indx = value; }
        }

        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_hidden
        /// </summary>
        /// <remarks>Hides the row</remarks>
        public bool Hidden
        {
            get { return _Hidden; }
            set { _Hidden = value; }
        }
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_height
        /// </summary>
        public double Height
        {
            get { return _Height; }
            set { _Height = value; }
        }
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_styleformat_autofitheight
        /// </summary>
        public bool AutoFitHeight
        {
            get { return _AutoFitHeight; }
            set { _AutoFitHeight = value; }
        }
        #endregion
        /// <summary>
        /// creates a new instance of CSpreadsheetMlTableRow
        /// </summary>
        public CSpreadsheetMlTableRow()
        {
            _Cells = new Dictionary<int, CSpreadsheetMlTableCell>();
            _CellCount = 0;
        }
        /// <summary>
        /// creates a new instance of CSpreadsheetMlTableRow
        /// </summary>
        /// <param name="CellCount">the number of cells in this row</param>
        public CSpreadsheetMlTableRow(int CellCount)
        {
            _Cells = new Dictionary<int, CSpreadsheetMlTableCell>();
            _CellCount = CellCount;
            for (int i = 0; i < CellCount; i++)
            {
                // Pre-created cells take keys 1 through CellCount, so a later AddCell continues at
                // CellCount+1.
                _Cells.Add(i + 1, new CSpreadsheetMlTableCell());
            }
        }

        /// <summary>
        /// Get the table's row cell by the index
        /// </summary>
        /// <param name="indx">The indx of the cell</param>
        /// <returns>The cell or null</returns>
        public CSpreadsheetMlTableCell GetCell(int indx)
        {
            // An unknown key returns null instead of throwing.
            if (_Cells.ContainsKey(indx) == true)
            {
                return _Cells[indx];
            }
            return null;
        }

        /// <summary>
        /// Add a new Cell to the the Row
        /// </summary>
        /// <returns>the new Cell</returns>
        public CSpreadsheetMlTableCell AddCell()
        {
            CSpreadsheetMlTableCell tc = new CSpreadsheetMlTableCell();
            _CellCount++;
            // The key is the running count, so it stays unique only while cells are added solely
            // through AddCell.
            _Cells.Add(_CellCount, tc);
            return tc;
        }

        /// <summary>
        /// Add a new Cell to the the Row
        /// </summary>
        /// <param name="Indx"><see cref="CSpreadsheetMlTableCell.Index"/></param>
        /// <returns>the new Cell</returns>
        public CSpreadsheetMlTableCell AddCell(int Indx)
        {
            CSpreadsheetMlTableCell tc = new CSpreadsheetMlTableCell(Indx);
            // The Indx argument sets only the cell's ss:Index; the dictionary key is still the
            // next sequential count.
            _CellCount++;
            _Cells.Add(_CellCount, tc);
            return tc;
        }

        /// <summary>
        /// Set The Style of the Row
        /// </summary>
        /// <remarks>Give the parameter <code>NULL</code> to remove the Style from the row</remarks>
        /// <param name="style">the style which the row gets</param>
        public void SetStyle(CSpreadsheetMlStyle style)
        {
            _StyleID = style == null ? "" : style.StyleID;
        }

        /// <summary>
        /// Add this Row to the Table in the XML
        /// </summary>
        /// <param name="parentTag">the ss:Table Tag</param>
        public void SetValue(XMLTag.CXMLTag parentTag)
        {
            if (parentTag.TagName == "ss:Table")
            {
                XMLTag.CXMLTag rt = new XMLTag.CXMLTag("ss:Row");
                if (_StyleID != "")
                {
                    rt.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:StyleID", _StyleID));
                }
                if (_AutoFitHeight)
                {
                    rt.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:AutoFitHeight", "1"));
                }
                // A height of 0 or less omits the attribute. "0.000" uses the invariant culture, so
                // a period decimal separator is always written.
                if (_Height > 0d)
                {
                    rt.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Height", _Height.ToString("0.000", CultureInfo.InvariantCulture)));
                }
                if (_Hidden == true)
                {
                    rt.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Hidden", "1"));
                }
                if (_indx > 0)
                {
                    rt.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Index", _indx.ToString()));
                }
                // The cells are written in the dictionary's enumeration order, which follows
                // insertion order here because nothing is ever removed.
                foreach (CSpreadsheetMlTableCell c in _Cells.Values)
                {
                    c.SetValue(rt);
                }
                parentTag.ChildTags.Add(rt);
            }
        }
        /// <summary>
        /// Gets the Cells in this Row
        /// </summary>
        public Dictionary<int, CSpreadsheetMlTableCell> Cells
        {
            get { return _Cells; }
        }
    }
    /// <summary>
    /// The data types of a cell
    /// </summary>
    public enum CellDataTypes { notSet, Number, DateTime, Boolean, String }
}
