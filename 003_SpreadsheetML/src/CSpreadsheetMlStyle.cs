/*
 * Holds the formatting settings of one named style and writes them out as an ss:Style element.
 * Callers fill in properties, borders, font and interior, then call SetValue with the document's
 * ss:Styles tag. SetValue builds the element's children in a fixed order: Alignment, Borders, the
 * font's and interior's output, then NumberFormat. An enum setting left at its notSet or NotSet
 * member, or a reference left null, adds nothing to the XML. Cells and rows refer to a style only
 * through the StyleID string, so that ID ties the written style to the cells that use it.
 */
using System;
using System.Linq;

namespace SpreadsheetML
{
    /// <summary>
    /// Create Style for Spreadsheet XMl
    /// </summary>
    /// <remarks>See also https://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx</remarks>    
    public class CSpreadsheetMlStyle
    {
        #region private Fields

        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:alignment
        /// </summary>
        private bool _WrapText = false;
        /// <summary>
        /// The default notSet means no ss:Horizontal attribute is written; every other member is
        /// written under its own name.
        /// </summary>
        private eStyleAlignmentHorizontal _HoriAlignement = eStyleAlignmentHorizontal.notSet;
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:alignment
        /// </summary>
        /// <remarks>see also http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#c_xmlss_verticalalignment</remarks>
        private eStyleAlignmentVertical _VertiAlignement = eStyleAlignmentVertical.notSet;
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:alignment
        /// </summary>
        /// <remarks>see also http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:readingorder</remarks>
        private eStyleAlignmentReadingOrder _ReadingOrder = eStyleAlignmentReadingOrder.notSet;
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:border
        /// </summary>
        private CSpreadsheetMlBorder _borderTop;
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:border
        /// </summary>
        private CSpreadsheetMlBorder _borderLeft;
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:border
        /// </summary>
        private CSpreadsheetMlBorder _borderRight;
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:border
        /// </summary>
        private CSpreadsheetMlBorder _borderBottom;
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:interior
        /// </summary>
        private CSpreadsheetMlStyleInterior _Interior;
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:font
        /// </summary>
        private CSpreadsheetMlFont _font;
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:numberformat
        /// </summary>
        private eStyleNumberFormat _NumberFormat = eStyleNumberFormat.NotSet;
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:numberformat
        /// </summary>
        private string _NumberFormatString = "";

        #endregion


        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_styleformat
        /// </summary>
        private string _StyleID = "";
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_stylename
        /// </summary>
        /// <remarks>Displays a named style in the Style( dialog box)</remarks>
        private string _Name = "";
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:style
        /// </summary>
        /// <remarks>inherit all the attributes from the specified style, then overrride those that come later</remarks>
        private string _Parent = "";

        #region Properties

        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:numberformat
        /// </summary>
        /// <remarks>user-defined format code (usual file as Format -> Number -> Format Codes)</remarks>
        public string NumberFormatString
        {
            get { return _NumberFormatString; }
            // Read by SetValue only when NumberFormat is ExcelNumberFormatSyntax; in every other
            // case this string is ignored.
            set { _NumberFormatString = value; }
        }
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:numberformat
        /// </summary>
        public eStyleNumberFormat NumberFormat
        {
            get { return _NumberFormat; }
            // Leaving this at NotSet omits the whole ss:NumberFormat element;
            // ExcelNumberFormatSyntax switches output to NumberFormatString.
            set { _NumberFormat = value; }
        }
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:border
        /// </summary>
        public CSpreadsheetMlBorder BorderTop
        {
            get { return _borderTop; }
            // The border object is stored by reference, so changes made to it after assignment
            // still appear when SetValue runs; null means no Top border element.
            set { _borderTop = value; }
        }
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:border
        /// </summary>
        public CSpreadsheetMlBorder BorderLeft
        {
            get { return _borderLeft; }
            set { _borderLeft = value; }
        }
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:border
        /// </summary>
        public CSpreadsheetMlBorder BorderRight
        {
            get { return _borderRight; }
            set { _borderRight = value; }
        }
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:border
        /// </summary>
        public CSpreadsheetMlBorder BorderBottom
        {
            get { return _borderBottom; }
            set { _borderBottom = value; }
        }
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:interior
        /// </summary>
        public CSpreadsheetMlStyleInterior Interior
        {
            get { return _Interior; }
            // Null omits interior output; otherwise SetValue passes the ss:Style tag to the
            // interior's own SetValue after the Borders element.
            set { _Interior = value; }
        }
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:font
        /// </summary>
        public CSpreadsheetMlFont Font
        {
            get { return _font; }
            // Null omits font output; otherwise the font's SetValue receives the ss:Style tag
            // after Alignment and Borders are added.
            set { _font = value; }
        }

        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#c_xmlss_styleformathorizontalalignment
        /// </summary>
        public eStyleAlignmentHorizontal HoriAlignement
        {
            get { return _HoriAlignement; }
            // Any value other than notSet makes SetValue create an ss:Alignment element, even when
            // no other alignment setting is given.
            set { _HoriAlignement = value; }
        }
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#c_xmlss_styleformatverticalalignment
        /// </summary>
        public eStyleAlignmentVertical VertiAlignement
        {
            get { return _VertiAlignement; }
            set { _VertiAlignement = value; }
        }
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#c_xmlss_readingorder
        /// </summary>
        public eStyleAlignmentReadingOrder ReadingOrder
        {
            get { return _ReadingOrder; }
            set { _ReadingOrder = value; }
        }
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_styleformat_wraptext
        /// </summary>
        public bool WrapText
        {
            get { return _WrapText; }
            // True writes ss:WrapText="1"; false writes nothing rather than "0", so false cannot
            // override a parent style's wrap setting.
            set { _WrapText = value; }
        }
        #endregion

        /// <summary>
        /// create a new instance of CSpreadsheetMlStyle
        /// </summary>
        /// <param name="ID">the styleId</param>
        public CSpreadsheetMlStyle (string ID)
	    {
            // The ID is stored unchecked; it becomes ss:ID and is the only link that cells, rows
            // and child styles keep, so an empty or repeated ID is passed straight into the XML.
            _StyleID = ID;
	    }

        /// <summary>
        /// the styleid
        /// </summary>
        public string StyleID
        {
            // Read-only, so the ID copied into cells, rows and child styles by SetStyle or
            // SetParentStyle stays in step with what SetValue writes.
            get { return _StyleID; }
        }

        /// <summary>
        /// Set Parent style
        /// </summary>
        /// <param name="parent">another style</param>
        public void SetParentStyle(CSpreadsheetMlStyle parent)
        {
            // Only the parent's ID string is kept, not the object; passing null throws a
            // NullReferenceException when StyleID is read.
            _Parent = parent.StyleID;
        }

        /// <summary>
        /// Adds this style to the &lt;ss:Styles&gt; tag
        /// </summary>
        /// <param name="parentTag">a XML-Tag</param>
        public void SetValue(XMLTag.CXMLTag parentTag)
        {
            // For any other tag name the method returns without changes, so passing the wrong
            // element fails silently.
            if (parentTag.TagName == "ss:Styles")
            {
                // The ss:Style element is built in full here and only attached to the parent as
                // the last step.
                XMLTag.CXMLTag t = new XMLTag.CXMLTag("ss:Style");
                t.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:ID", _StyleID));
                // An empty name or parent ID is treated as absent and writes no attribute.
                if (_Name != "")
                {
                    t.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Name", _Name));
                }
                if (_Parent != "")
                {
                    t.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Parent", _Parent));
                }

                // The Alignment element is created only if at least one of the four alignment
                // settings is present, so a style without alignment gets no empty ss:Alignment
                // child.
                if (_WrapText || _VertiAlignement != eStyleAlignmentVertical.notSet || _ReadingOrder != eStyleAlignmentReadingOrder.notSet || _HoriAlignement != eStyleAlignmentHorizontal.notSet)
                {
                    XMLTag.CXMLTag at = new XMLTag.CXMLTag("ss:Alignment");
                    // Attributes are added in the order WrapText, Vertical, Horizontal,
                    // ReadingOrder, whatever order the properties were set in.
                    if (_WrapText)
                    {
                        at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:WrapText", "1"));
                    }
                    if (_VertiAlignement != eStyleAlignmentVertical.notSet)
                    {
                        // Each member maps to the attribute value of the same name, e.g. Center
                        // gives ss:Vertical="Center".
                        switch (_VertiAlignement)
                        {
                            case eStyleAlignmentVertical.Automatic:
                                at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Vertical", "Automatic"));
                                break;
                            case eStyleAlignmentVertical.Bottom:
                                at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Vertical", "Bottom"));
                                break;
                            case eStyleAlignmentVertical.Center:
                                at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Vertical", "Center"));
                                break;
                            case eStyleAlignmentVertical.Top:
                                at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Vertical", "Top"));
                                break;
                        }
                    }
                    if (_HoriAlignement != eStyleAlignmentHorizontal.notSet)
                    {
                        // Same mapping by name: CenterAcrossSelection gives
                        // ss:Horizontal="CenterAcrossSelection", Left gives "Left".
                        switch (_HoriAlignement)
                        {
                            case eStyleAlignmentHorizontal.Automatic:
                                at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Horizontal", "Automatic"));
                                break;
                            case eStyleAlignmentHorizontal.Center:
                                at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Horizontal", "Center"));
                                break;
                            case eStyleAlignmentHorizontal.CenterAcrossSelection:
                                at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Horizontal", "CenterAcrossSelection"));
                                break;
                            case eStyleAlignmentHorizontal.Distributed:
                                at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Horizontal", "Distributed"));
                                break;
                            case eStyleAlignmentHorizontal.Fill:
                                at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Horizontal", "Fill"));
                                break;
                            case eStyleAlignmentHorizontal.Justify:
                                at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Horizontal", "Justify"));
                                break;
                            case eStyleAlignmentHorizontal.JustifyDistributed:
                                at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Horizontal", "JustifyDistributed"));
                                break;
                            case eStyleAlignmentHorizontal.Left:
                                at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Horizontal", "Left"));
                                break;
                            case eStyleAlignmentHorizontal.Right:
                                at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Horizontal", "Right"));
                                break;
                        }
                    }
                    if (_ReadingOrder != eStyleAlignmentReadingOrder.notSet)
                    {
                        // Only the two real directions have cases; each is written under its own
                        // name.
                        switch (_ReadingOrder)
                        {
                            case eStyleAlignmentReadingOrder.LeftToRight:
                                at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:ReadingOrder", "LeftToRight"));
                                break;
                            case eStyleAlignmentReadingOrder.RightToLeft:
                                at.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:ReadingOrder", "RightToLeft"));
                                break;
                        }
                    }
                    // Added as the first child, so ss:Alignment comes before ss:Borders in the
                    // output.
                    t.ChildTags.Add(at);
                }


                // The ss:Borders container is created only when at least one side has a border
                // object, so a style without borders gets no empty container.
                if (_borderBottom != null || _borderLeft != null || _borderRight != null || _borderTop != null)
                {
                    XMLTag.CXMLTag bt = new XMLTag.CXMLTag("ss:Borders");
                    // Sides are always written Top, Left, Right, Bottom, whatever order the
                    // properties were assigned in.
                    if (_borderTop != null)
                    {
                        // The tag is named ss:Border so the border's SetValues check passes;
                        // ss:Position is added first, so it comes before the color, weight and
                        // line style attributes.
                        XMLTag.CXMLTag bot = new XMLTag.CXMLTag("ss:Border");
                        bot.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Position", "Top"));
                        _borderTop.SetValues(bot);
                        bt.ChildTags.Add(bot);
                    }
                    if (_borderLeft != null)
                    {
                        XMLTag.CXMLTag bot = new XMLTag.CXMLTag("ss:Border");
                        bot.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Position", "Left"));
                        _borderLeft.SetValues(bot);
                        bt.ChildTags.Add(bot);
                    }
                    if (_borderRight != null)
                    {
                        XMLTag.CXMLTag bot = new XMLTag.CXMLTag("ss:Border");
                        bot.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Position", "Right"));
                        _borderRight.SetValues(bot);
                        bt.ChildTags.Add(bot);
                    }
                    if (_borderBottom != null)
                    {
                        XMLTag.CXMLTag bot = new XMLTag.CXMLTag("ss:Border");
                        bot.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Position", "Bottom"));
                        _borderBottom.SetValues(bot);
                        bt.ChildTags.Add(bot);
                    }
                    t.ChildTags.Add(bt);
                }

                // Font output is added after Borders and before Interior, keeping the child order
                // fixed.
                if (_font != null)
                {
                    _font.SetValue(t);
                }

                if (_Interior != null)
                {
                    _Interior.SetValue(t);
                }

                // Built only when a format is chosen; NotSet leaves the style without an
                // ss:NumberFormat element.
                if (_NumberFormat != eStyleNumberFormat.NotSet)
                {
                    XMLTag.CXMLTag nft = new XMLTag.CXMLTag("ss:NumberFormat");
                    switch (_NumberFormat)
                    {
                        case eStyleNumberFormat.Currency:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "Currency"));
                            break;
                        case eStyleNumberFormat.EuroCurrency:
                            // Several members are written with spaces or slashes, e.g.
                            // EuroCurrency gives "Euro Currency" and OnOff gives "On/Off", so the
                            // output is not simply the member name.
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "Euro Currency"));
                            break;
                        case eStyleNumberFormat.Fixed:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "Fixed"));
                            break;
                        case eStyleNumberFormat.General:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "General"));
                            break;
                        case eStyleNumberFormat.GeneralDate:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "General Date"));
                            break;
                        case eStyleNumberFormat.GeneralNumber:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "General Number"));
                            break;
                        case eStyleNumberFormat.LongDate:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "Long Date"));
                            break;
                        case eStyleNumberFormat.LongTime:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "Long Time"));
                            break;
                        case eStyleNumberFormat.MediumDate:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "Medium Date"));
                            break;
                        case eStyleNumberFormat.MediumTime:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "Medium Time"));
                            break;
                        case eStyleNumberFormat.OnOff:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "On/Off"));
                            break;
                        case eStyleNumberFormat.Percent:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "Percent"));
                            break;
                        case eStyleNumberFormat.Scientific:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "Scientific"));
                            break;
                        case eStyleNumberFormat.ShortDate:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "Short Date"));
                            break;
                        case eStyleNumberFormat.ShortTime:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "Short Time"));
                            break;
                        case eStyleNumberFormat.Standard:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "Standard"));
                            break;
                        case eStyleNumberFormat.TrueFalse:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "True/False"));
                            break;
                        case eStyleNumberFormat.YesNo:
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", "Yes/No"));
                            break;
                        case eStyleNumberFormat.ExcelNumberFormatSyntax:
                            // The custom string is copied as is: NumberFormatString "0.00%" gives
                            // ss:Format="0.00%"; if the string is still empty, ss:Format="" is
                            // written.
                            nft.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Format", _NumberFormatString));
                            break;
                    }
                    t.ChildTags.Add(nft);
                }
                // Appended last, so styles appear under ss:Styles in the order SetValue is called
                // on them.
                parentTag.ChildTags.Add(t);
            }
        }
    }

    /// <summary>
    /// A switch value (on, off or not set)
    /// </summary>
    public enum eSwitcher
    {
        /// <summary>
        /// 1
        /// </summary>
        On = 1,
        /// <summary>
        /// 0
        /// </summary>
        Off = 0, 
        /// <summary>
        /// no value
        /// </summary>
        NotSet = -1
    }
}
