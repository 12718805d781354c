using System;
using System.Linq;
using System.Data;

namespace SpreadsheetML
{
    /// <summary>
    /// Contains extensions methods which helps to export Data from different Data Sources to spreadsheetml
    /// </summary>
    public static class CSpreadsheetMlFromDataSources
    {
        /// <summary>
        /// Write the date of <see cref="DataTable"/> to <paramref name="path"/>
        /// </summary>
        /// <param name="tbl"></param>
        /// <param name="path">the path without filename and extension: e.g. C:\Temp\ (you can use System.IO.Directory.CreateDirectory(path) to create the path)</param>
        /// <param name="HeaderStyle">a header style (fontstyle, backcolor, fontcolor, ...)</param>
        /// <param name="CellStyle">a cell style (fontstyle, backcolor, fontcolor, ...)</param>
        /// <param name="Autofilter">if true displays the autofilter-buttons in header</param>
        public static void SpreadsheetMlFromDataTable(DataTable tbl, string path, CSpreadsheetMlStyle HeaderStyle, CSpreadsheetMlStyle CellStyle, bool Autofilter)
        {
            CSpreadsheetMLDocument doc = new CSpreadsheetMLDocument();
            // The same document overload is used for one table or many, which keeps style
            // registration and sheet layout in one place.
            CSpreadsheetMlFromDataSources.SpreadsheetMlFromDataTable(tbl, doc, HeaderStyle, CellStyle, Autofilter);
            doc.WriteDocument(path);
        }

        /// <summary>
        /// creates a new Excel_File with every <see cref="DataTable"/> of the <see cref="DataSet"/> to a Sheet
        /// </summary>
        /// <param name="ds">the <see cref="DataSet"/></param>
        /// <param name="path">the path without filename and extension: e.g. C:\Temp\ (you can use System.IO.Directory.CreateDirectory(path) to create the path)</param>
        /// <param name="HeaderStyle">a header style (fontstyle, backcolor, fontcolor, ...)</param>
        /// <param name="CellStyle">a cell style (fontstyle, backcolor, fontcolor, ...)</param>
        /// <param name="Autofilter">if true displays the autofilter-buttons in header</param>
        public static void SpreadsheetMLFromDataSet(DataSet ds, string path, CSpreadsheetMlStyle HeaderStyle, CSpreadsheetMlStyle CellStyle, bool Autofilter)
        {
            CSpreadsheetMLDocument doc = new CSpreadsheetMLDocument();
            
            // Each table becomes its own worksheet, and the same styles are passed to doc.AddStyle
            // again for every table.
            foreach (DataTable t in ds.Tables)
            {
                CSpreadsheetMlFromDataSources.SpreadsheetMlFromDataTable(t, doc, HeaderStyle, CellStyle, Autofilter);
            }            
            doc.WriteDocument(path);
        }

        /// <summary>
        /// Create a SpreadSheetMLDocument from a DataView and
        /// save it to a file given by <paramref name="Path"/>
        /// </summary>
        /// <param name="dv">the dataview</param>
        /// <param name="Path">the file name of the new document</param>
        /// <param name="HeaderStyle">a header style (fontstyle, backcolor, fontcolor, ...)</param>
        /// <param name="CellStyle">a cell style (fontstyle, backcolor, fontcolor, ...)</param>
        /// <param name="Autofilter">if true displays the autofilter-buttons in header</param>
        public static void SpreadsheetMlFromDataView(DataView dv, string Path, CSpreadsheetMlStyle HeaderStyle, CSpreadsheetMlStyle CellStyle, bool Autofilter)
        {
            // ToTable copies only the rows and columns visible through the view's filter and sort,
            // so the file reflects the view rather than the whole table.
            DataTable dt = dv.ToTable();
            SpreadsheetMlFromDataTable(dt, Path, HeaderStyle, CellStyle, Autofilter);
        }

        /// <summary>
        /// create a new worksheet (sheet) in an already existing spreadsheetml document with the data od the given dataTable
        /// </summary>
        /// <param name="tbl">the datatable</param>
        /// <param name="doc">the SpreadSheetML-Document which will get a new sheet</param>
        /// <param name="HeaderStyle">a header style (fontstyle, backcolor, fontcolor, ...)</param>
        /// <param name="CellStyle">a cell style (fontstyle, backcolor, fontcolor, ...)</param>
        /// <param name="Autofilter">if true displays the autofilter-buttons in header</param>
        public static void SpreadsheetMlFromDataTable(DataTable tbl, CSpreadsheetMLDocument doc, CSpreadsheetMlStyle HeaderStyle, CSpreadsheetMlStyle CellStyle, bool Autofilter)
        {
            // The styles are registered with the document before any cell refers to them by ID.
            if (CellStyle != null)
            {
                doc.AddStyle(CellStyle);
            }
            if (HeaderStyle != null)
            {
                doc.AddStyle(HeaderStyle);
            }


            // An unnamed table is renamed in place, so the caller's DataTable keeps "Table1" as
            // its name afterwards.
            if (tbl.TableName == "") { tbl.TableName = "Table1"; }
            CSpreadsheetMlWorksheet ws = doc.AddWorkSheet(tbl.TableName);
            if (Autofilter)
            {
                CSpreadsheetMlWorksheetOptions opt = new CSpreadsheetMlWorksheetOptions();
                // The filter covers row 1 and columns 1 through the column count; for example, 5
                // columns gives a filter over columns 1 to 5 of the header row.
                opt.SetAutofilter(1, 1, tbl.Columns.Count);
                ws.WorksheetOptions = opt;
            }


            
            CSpreadsheetMlTableRow hre = ws.Tbl.AddRow();
            int ColCount = 0;
            String Title;
            CSpreadsheetMlTableCell cell;
            foreach (DataColumn col in tbl.Columns)
            {
                ColCount++;
                // The header text falls back from Caption to ColumnName to "ColumnN", for example
                // "Column3" for an unnamed third column.
                Title = col.Caption.Trim();
                if (Title == "") { Title = col.ColumnName.Trim(); }
                if (Title == "") { Title = "Column" + ColCount.ToString(); }
                cell = hre.AddCell();
                cell.Value = Title;
                if (HeaderStyle != null)
                {
                    cell.SetStyle(HeaderStyle);
                }
            }

            foreach (DataRow row in tbl.Rows)
            {
                CSpreadsheetMlTableRow dre = ws.Tbl.AddRow();
                // ColCount comes from the header loop, so every data row gets exactly one cell per
                // column, in column order.
                for (int i = 0; i < ColCount; i++)
                {
                    cell = dre.AddCell();
                    // Every value is written as text, and DBNull becomes an empty string; Datentyp
                    // is left unset, so the cell is written with the String type.
                    cell.Value = row[i].ToString();
                    if (CellStyle != null)
                    {
                        cell.SetStyle(CellStyle);
                    }
                }
            }
        }
    }
}
