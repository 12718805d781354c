using System;

namespace SpreadsheetML
{
    /// <summary>
    /// The named colors which excel understands natively (used in html also)
    /// </summary>
    public enum SpreadsheetMlColorNames
    {
        /// <summary>
        /// The named color Black
        /// </summary>
        black,
        /// <summary>
        /// The named color Silver
        /// </summary>
        silver,
        /// <summary>
        /// The named color Gray
        /// </summary>
        gray,
        /// <summary>
        /// The named color White
        /// </summary>
        white,
        /// <summary>
        /// The named color Maroon
        /// </summary>
        maroon,
        /// <summary>
        /// The named color Red
        /// </summary>
        red,
        /// <summary>
        /// The named color Purple
        /// </summary>
        purple,
        /// <summary>
        /// The named color Fuchsia
        /// </summary>
        fuchsia,
        /// <summary>
        /// The named color Green
        /// </summary>
        green,
        /// <summary>
        /// The named color Lime
        /// </summary>
        lime,
        /// <summary>
        /// The named color Olive
        /// </summary>
        olive,
        /// <summary>
        /// The named color Yellow
        /// </summary>
        yellow,
        /// <summary>
        /// The named color Navy
        /// </summary>
        navy,
        /// <summary>
        /// The named color Blue
        /// </summary>
        blue,
        /// <summary>
        /// The named color Teal
        /// </summary>
        teal,
        /// <summary>
        /// The named color Aqua
        /// </summary>
        aqua
    }

    /// <summary>
    /// Represent a border in SpreadSheetML
    /// </summary>
    /// <remarks>http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#odc_xmlss_ss:border </remarks>
    public class CSpreadsheetMlBorder
    {
        #region private fields

        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_lineweight
        /// </summary>
        private SpreadsheetMlBorderWeight _Weight = SpreadsheetMlBorderWeight.NotSet;
        /// <summary>
        /// see http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#c_xmlss_borderlinestyle
        /// </summary>
        private SpreadsheetMlBorderLinestyle _LineStyle = SpreadsheetMlBorderLinestyle.notSet;
        /// <summary>
        /// Its default is notSet, the first member, so SetValues emits no ss:Color until one of the
        /// SetColor overloads is called.
        /// </summary>
        private SpreadsheetMlColorType _ColorType;
        /// <summary>
        /// These components are kept, but SetValues only reads _ColorValue.
        /// </summary>
        private byte _RGBColorRed = 255;
        private byte _RGBColorGreen = 255;
        private byte _RGBColorBlue = 255;
        private string _ColorValue = "";

        #endregion

        #region properties

        /// <summary>
        /// style of the border-line
        /// </summary>
        public SpreadsheetMlBorderLinestyle LineStyle
        {
            get { return _LineStyle; }
            set { _LineStyle = value; }
        }
        /// <summary>
        /// weight (width) of the border-line
        /// </summary>
        public SpreadsheetMlBorderWeight Weight
        {
            get { return _Weight; }
            set { _Weight = value; }
        }
        #endregion

        /// <summary>
        /// set the of the border color by giving a probabby <b>rgb</b> color
        /// </summary>
        /// <param name="Red">&lt;red&gt;</param>
        /// <param name="Green"><a href="http://msdn.microsoft.com/library/office/aa140066(v=office.10).aspx#dt_xmlss_rgbcolor">&lt;green&gt;</a></param>
        /// <param name="Blue">&lt;blue&gt;</param>
        public void SetColor(byte Red, byte Green, byte Blue)
        {
            _ColorType = SpreadsheetMlColorType.RGB;
            _RGBColorBlue = Blue;
            _RGBColorGreen = Green;
            _RGBColorRed = Red;
            // X2 gives two uppercase hex digits for each component, so 255, 0, 16 becomes
            // "#FF0010".
            _ColorValue = "#" + Red.ToString("X2") + Green.ToString("X2") + Blue.ToString("X2");
        }
        /// <summary>
        /// set the of the border color by giving a <see cref="SpreadsheetMlColorNames">color name</see>
        /// </summary>
        /// <param name="colorName">the name of the color</param>
        public void SetColor(SpreadsheetMlColorNames colorName)
        {
            // The lower-case names are written as they are, matching the names in the enum.
            _ColorType = SpreadsheetMlColorType.namedWindowsColor;
            switch (colorName)
            {
                case SpreadsheetMlColorNames.aqua:
                    _ColorValue = "aqua";
                    break;
                case SpreadsheetMlColorNames.black:
                    _ColorValue = "black";
                    break;
                case SpreadsheetMlColorNames.blue:
                    _ColorValue = "blue";
                    break;
                case SpreadsheetMlColorNames.fuchsia:
                    _ColorValue = "fuchsia";
                    break;
                case SpreadsheetMlColorNames.gray:
                    _ColorValue = "gray";
                    break;
                case SpreadsheetMlColorNames.green:
                    _ColorValue = "green";
                    break;
                case SpreadsheetMlColorNames.lime:
                    _ColorValue = "lime";
                    break;
                case SpreadsheetMlColorNames.maroon:
                    _ColorValue = "maroon";
                    break;
                case SpreadsheetMlColorNames.navy:
                    _ColorValue = "navy";
                    break;
                case SpreadsheetMlColorNames.olive:
                    _ColorValue = "olive";
                    break;
                case SpreadsheetMlColorNames.purple:
                    _ColorValue = "purple";
                    break;
                case SpreadsheetMlColorNames.red:
                    _ColorValue = "red";
                    break;
                case SpreadsheetMlColorNames.silver:
                    _ColorValue = "silver";
                    break;
                case SpreadsheetMlColorNames.teal:
                    _ColorValue = "teal";
                    break;
                case SpreadsheetMlColorNames.white:
                    _ColorValue = "white";
                    break;
                case SpreadsheetMlColorNames.yellow:
                    _ColorValue = "yellow";
                    break;
            }
        }

 
        /// <summary>
        /// sets the attributes of the &lt;ss:Border&gt; tag
        /// </summary>
        /// <param name="Border">the ss:Border tag</param>
        public void SetValues(XMLTag.CXMLTag Border)
        {
            // Tags other than ss:Border are ignored. The Position attribute is added by the caller
            // before this method runs.
            if (Border.TagName == "ss:Border")
            {
                if (_ColorType != SpreadsheetMlColorType.notSet)
                {
                    Border.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Color", _ColorValue));
                }
                if (_Weight != SpreadsheetMlBorderWeight.NotSet)
                {
                    switch (_Weight)
                    {

                        // The written weight is the numeric code, so Hairline must be emitted as
                        // "0" even though 0 looks like no weight.
                        case SpreadsheetMlBorderWeight.Hairline:
                            Border.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Weight", "0"));
                            break;
                        case SpreadsheetMlBorderWeight.Medium:
                            Border.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Weight", "2"));
                            break;
                        case SpreadsheetMlBorderWeight.Thick:
                            Border.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Weight", "3"));
                            break;
                        case SpreadsheetMlBorderWeight.Thin:
                            Border.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:Weight", "1"));
                            break;
                    }
                }
                if (_LineStyle != SpreadsheetMlBorderLinestyle.notSet)
                {

                    switch (_LineStyle)
                    {
                        case SpreadsheetMlBorderLinestyle.Continuous:
                            Border.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:LineStyle", "Continuous"));
                            break;
                        case SpreadsheetMlBorderLinestyle.Dash:
                            Border.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:LineStyle", "Dash"));
                            break;
                        case SpreadsheetMlBorderLinestyle.DashDot:
                            Border.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:LineStyle", "DashDot"));
                            break;
                        case SpreadsheetMlBorderLinestyle.DashDotDot:
                            Border.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:LineStyle", "DashDotDot"));
                            break;
                        case SpreadsheetMlBorderLinestyle.Dot:
                             Border.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:LineStyle", "Dot"));
                            break;
                        case SpreadsheetMlBorderLinestyle.Double:
                            Border.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:LineStyle", "Double"));
                            break;
                        // None is written explicitly as "None", which is distinct from notSet,
                        // where the attribute is omitted.
                        case SpreadsheetMlBorderLinestyle.None:
                            Border.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:LineStyle", "None"));
                            break;
                        case SpreadsheetMlBorderLinestyle.SlantDashDot:
                            Border.Attribute.Add(new XMLTag.CXMLTagAttribute("ss:LineStyle", "SlantDashDot"));
                            break;
                    }
                }
            }
        }
    }
}
