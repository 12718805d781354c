/*
 * Holds a worksheet's single-row autofilter setting and writes it onto a worksheet element,
 * together with an "x:WorksheetOptions" element.
 */
using System;
using XMLTag;

namespace SpreadsheetML
{
    public class CSpreadsheetMlWorksheetOptions
    {
        bool _Autofilter;
        string _AutofilterRange = "";

        public void SetAutofilter(int Row, int StartColumn, int EndColumn)
        {
            // Invalid input is ignored and any earlier filter is kept. For example, row 2 with
            // columns 1 to 4 yields "R2C1:R2C4".
            if(Row > 0 && StartColumn > 0 && EndColumn > 0 && StartColumn <= EndColumn)
            {
                _Autofilter = true;

                _AutofilterRange = "R" + Row.ToString() + "C" + StartColumn.ToString() + ":" +
                "R" + Row.ToString() + "C" + EndColumn.ToString();
            }
        }

        public void RemoveAutoFilter()
        {
            _Autofilter = false;
            _AutofilterRange = "";
        }

        public void SetValue(CXMLTag parentTag)
        {
            if(parentTag.TagName == "ss:Worksheet")
            {
                CXMLTag WorkSheetOptionsTag = new CXMLTag("x:WorksheetOptions");

                // The AutoFilter element is appended to the worksheet element itself, ahead of the
                // options element. The options element is appended with no children.
                if(_Autofilter)
                {
                    CXMLTag autofilter = new CXMLTag("x:AutoFilter");
                    autofilter.Attribute.Add(new CXMLTagAttribute("x:Range", _AutofilterRange));
                    parentTag.ChildTags.Add(autofilter);
                }

                parentTag.ChildTags.Add(WorkSheetOptionsTag);
            }
        }

    }
}
