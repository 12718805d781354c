/*
 * Appends one empty x:ExcelWorkbook element to an ss:Workbook tag; any other tag stays untouched.
 */
namespace SpreadsheetML
{
    public class CSpreadsheetMLWorkbookOptions
    {
        public void SetValues(XMLTag.CXMLTag parentTag)
        {
            if (parentTag.TagName == "ss:Workbook")
            {
                XMLTag.CXMLTag t = new XMLTag.CXMLTag("x:ExcelWorkbook");
                parentTag.ChildTags.Add(t);
            }
        }
    }
}
