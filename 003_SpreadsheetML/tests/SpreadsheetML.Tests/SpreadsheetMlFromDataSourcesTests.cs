/*
 * Round-trip checks on the SpreadsheetML writers: each test builds a workbook in memory, writes it
 * to a temporary XML file, reloads it with XmlDocument and queries it through XPath with the ss
 * prefix bound to the spreadsheet namespace. The first test converts a DataTable and checks the
 * sheet name, rows, header style and autofilter. The second test writes under a comma-decimal
 * culture and checks number formatting, cell names and border weight.
 */
using System.Data;
using System.Globalization;
using System.IO;
using System.Xml;
using SpreadsheetML;
using Xunit;

public class SpreadsheetMlFromDataSourcesTests
{
    const string SS = "urn:schemas-microsoft-com:office:spreadsheet";

    [Fact]
    public void DataTableIsWrittenAsWorkbookWithHeaderStyleAndAutofilter()
    {
        var tbl = new DataTable("Results");
        tbl.Columns.Add("Sample");
        tbl.Columns.Add("Absorbance");
        tbl.Rows.Add("A1", "0.512");
        tbl.Rows.Add("A2", "1.024");
        var header = new CSpreadsheetMlStyle("Header");
        // A random file name keeps runs apart, and the finally block deletes the file even when an
        // assertion fails.
        var path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".xml");
        try
        {
            CSpreadsheetMlFromDataSources.SpreadsheetMlFromDataTable(tbl, path, header, null, true);

            var doc = new XmlDocument();
            doc.Load(path);
            var ns = new XmlNamespaceManager(doc.NameTable);
            ns.AddNamespace("ss", SS);
            ns.AddNamespace("x", "urn:schemas-microsoft-com:office:excel");
            var sheet = doc.SelectSingleNode("/ss:Workbook/ss:Worksheet", ns);
            Assert.Equal("Results", sheet.Attributes["Name", SS].Value);
            var rows = sheet.SelectNodes("ss:Table/ss:Row", ns);
            // Three rows means one header row built from the column names plus the two data rows.
            Assert.Equal(3, rows.Count);
            Assert.Equal("Sample", rows[0].SelectSingleNode("ss:Cell/ss:Data", ns).InnerText);
            // rows[2] is the second data row, and index 1 is its Absorbance cell.
            Assert.Equal("1.024", rows[2].SelectNodes("ss:Cell/ss:Data", ns)[1].InnerText);
            var headerStyle = rows[0].SelectSingleNode("ss:Cell", ns).Attributes["StyleID", SS].Value;
            Assert.NotNull(doc.SelectSingleNode("/ss:Workbook/ss:Styles/ss:Style[@ss:ID='" + headerStyle + "']", ns));
            // R1C1:R1C2 spans row 1 from column 1 to column 2, which is the header row across both
            // columns.
            Assert.Equal("R1C1:R1C2", sheet.SelectSingleNode("x:AutoFilter", ns).Attributes["Range", "urn:schemas-microsoft-com:office:excel"].Value);
        }
        finally
        {
            File.Delete(path);
        }
    }

    [Fact]
    public void SizesCellNamesAndThickBordersAreWrittenAsTheFormatReadsThemUnderACommaCulture()
    {
        // The current culture is saved here so the finally block can restore it and de-DE does not
        // leak into later code on this thread.
        var culture = CultureInfo.CurrentCulture;
        var doc = new CSpreadsheetMLDocument();
        var thick = new CSpreadsheetMlStyle("Thick");
        thick.BorderTop = new CSpreadsheetMlBorder { Weight = SpreadsheetMlBorderWeight.Thick };
        doc.AddStyle(thick);
        var sheet = doc.AddWorkSheet("Sizes");
        sheet.Tbl.DefaultColumnWidth = 12.5;
        var row = sheet.Tbl.AddRow();
        row.Height = 20.25;
        row.AddCell().Name = "Sample";
        var path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".xml");
        try
        {
            // de-DE uses a comma as its decimal separator, so the period-separated values asserted
            // below show that sizes are formatted independently of the current culture.
            CultureInfo.CurrentCulture = new CultureInfo("de-DE");
            doc.WriteDocument(path);

            var xml = new XmlDocument();
            xml.Load(path);
            var ns = new XmlNamespaceManager(xml.NameTable);
            ns.AddNamespace("ss", SS);
            Assert.Equal("12.500", xml.SelectSingleNode("//ss:Table/@ss:DefaultColumnWidth", ns).Value);
            Assert.Equal("20.250", xml.SelectSingleNode("//ss:Row/@ss:Height", ns).Value);
            Assert.Equal("Sample", xml.SelectSingleNode("//ss:Cell/ss:NamedCell/@ss:Name", ns).Value);
            // The Thick border weight is expected to be written as "3".
            Assert.Equal("3", xml.SelectSingleNode("//ss:Style[@ss:ID='Thick']//ss:Border/@ss:Weight", ns).Value);
        }
        finally
        {
            CultureInfo.CurrentCulture = culture;
            File.Delete(path);
        }
    }
}
