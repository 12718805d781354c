/*
 * Describes a cell font and writes it as an "ss:Font" element inside a style. Each setting has a
 * not-set state (an empty string, zero, or a NotSet enum value), so only attributes the caller
 * chose appear in the output. Colors are stored in their final output text, either a "#RRGGBB" hex
 * string or a lowercase color name. SetValue expects the "ss:Style" element as its parent and
 * ignores any other parent.
 */
using System;
using XMLTag;

namespace SpreadsheetML
{
    public class CSpreadsheetMlFont
    {

        /// <summary>
        /// Empty means no ss:FontName attribute is written.
        /// </summary>
        private string _FontName = "";
        /// <summary>
        /// 0 means not set. The setter accepts only positive values, so once set the size cannot go
        /// back to 0.
        /// </summary>
        private int _FontSize = 0;
        /// <summary>
        /// Already formatted for output, for example "#FF8000" or "red". Empty means no color
        /// attribute is written.
        /// </summary>
        private string _ColorValue = "";

        /// <summary>
        /// NotSet leaves the attribute out, while Off is written explicitly as "0".
        /// </summary>
        private eSwitcher _Bold = eSwitcher.NotSet;
        private eSwitcher _Italic = eSwitcher.NotSet;
        private eSwitcher _StrikeThrough = eSwitcher.NotSet;

        private eSpreadsheetMlUnderlineTypes _Underline = eSpreadsheetMlUnderlineTypes.NotSet;
        private eSpreadsheetMlFontFamily _FontFamily = eSpreadsheetMlFontFamily.NotSet;

        /// <summary>
        /// Maps On to 1 and everything else to 0. NotSet also returns 0, which is why SetValue
        /// checks for NotSet before calling this.
        /// </summary>
        public static int eSwitcherToInt(eSwitcher val)
        {
            switch(val)
            {
                case eSwitcher.On:
                    return 1;
                case eSwitcher.Off:
                    return 0;
                default:
                    return 0;
            };
        }

        public int FontSize
        {
            get
            {
                return _FontSize;
            }
            set
            {
                // Zero or negative values are silently ignored and the previous size is kept. For
                // example, setting 11 and then -4 leaves 11.
                if(value > 0)
                {
                    _FontSize = value;
                }
            }
        }

        public eSpreadsheetMlFontFamily FontFamily
        {
            get
            {
                return _FontFamily;
            }
            set
            {
                _FontFamily = value;
            }
        }

        public eSpreadsheetMlUnderlineTypes Underline
        {
            get
            {
                return _Underline;
            }
            set
            {
                _Underline = value;
            }
        }

        public eSwitcher StrikeThrough
        {
            get
            {
                return _StrikeThrough;
            }
            set
            {
                _StrikeThrough = value;
            }
        }

        public eSwitcher Italic
        {
            get
            {
                return _Italic;
            }
            set
            {
                _Italic = value;
            }
        }

        public eSwitcher Bold
        {
            get
            {
                return _Bold;
            }
            set
            {
                _Bold = value;
            }
        }


        public string FontName
        {
            get 
            { 
                return _FontName; 
            }
            set
            {
                _FontName = value;
            }
        }

        public void SetColor(byte Red, byte Green, byte Blue)
        {
            // X2 gives two uppercase hex digits per channel, so (255, 128, 0) becomes "#FF8000"
            // and (0, 0, 10) becomes "#00000A".
            _ColorValue = "#" + Red.ToString("X2") + Green.ToString("X2") + Blue.ToString("X2");
        }

        /// <summary>
        /// Stores the member's name in lowercase. An undefined enum value reaches default and keeps
        /// the current color.
        /// </summary>
        public void SetColor(SpreadsheetMlColorNames colorName)
        {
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
                default:
                    break;
            }
        }

        /// <summary>
        /// Attributes are appended in a fixed order whatever order they were set in: name, size,
        /// color, bold, italic, strikethrough, underline, family. The font element is added even
        /// when nothing is set, which gives an empty ss:Font.
        /// </summary>
        public void SetValue(CXMLTag parentTag)
        {
            if( parentTag.TagName == "ss:Style")
            {
                CXMLTag fontElement = new CXMLTag("ss:Font");

                if(_FontName != "")
                {
                    fontElement.Attribute.Add(new CXMLTagAttribute("ss:FontName",_FontName));
                }

                if (_FontSize > 0)
                {
                    fontElement.Attribute.Add(new CXMLTagAttribute("ss:Size", _FontSize.ToString()));
                }
               
                if(_ColorValue != "")
                {
                    fontElement.Attribute.Add(new CXMLTagAttribute("ss:Color", _ColorValue));
                }

                if (_Bold != eSwitcher.NotSet)
                {
                    // For example, Bold = On writes ss:Bold="1" and Bold = Off writes ss:Bold="0".
                    fontElement.Attribute.Add(new CXMLTagAttribute("ss:Bold", eSwitcherToInt(_Bold).ToString()));
                }

                if (_Italic != eSwitcher.NotSet)
                {
                    fontElement.Attribute.Add(new CXMLTagAttribute("ss:Italic", eSwitcherToInt(_Italic).ToString()));
                }
 
                if (_StrikeThrough != eSwitcher.NotSet)
                {
                    fontElement.Attribute.Add(new CXMLTagAttribute("ss:StrikeThrough", eSwitcherToInt(_StrikeThrough).ToString()));
                }

                // None is distinct from NotSet, because it writes ss:Underline="None" explicitly.
                if (_Underline != eSpreadsheetMlUnderlineTypes.NotSet)
                {
                    // Each member is written spelled exactly like its name, and an undefined value
                    // adds no attribute.
                    switch (_Underline)
                    {
                        case eSpreadsheetMlUnderlineTypes.Double:
                            fontElement.Attribute.Add(new CXMLTagAttribute("ss:Underline", "Double"));
                            break;
                        case eSpreadsheetMlUnderlineTypes.DoubleAccounting:
                            fontElement.Attribute.Add(new CXMLTagAttribute("ss:Underline", "DoubleAccounting"));
                            break;
                        case eSpreadsheetMlUnderlineTypes.None:
                            fontElement.Attribute.Add(new CXMLTagAttribute("ss:Underline", "None"));
                            break;
                        case eSpreadsheetMlUnderlineTypes.Single:
                            fontElement.Attribute.Add(new CXMLTagAttribute("ss:Underline", "Single"));
                            break;
                        case eSpreadsheetMlUnderlineTypes.SingleAccounting:
                            fontElement.Attribute.Add(new CXMLTagAttribute("ss:Underline", "SingleAccounting"));
                            break;
                        default:
                            break;
                    }

                }


                // The family attribute carries the x: prefix, unlike the other font attributes, so
                // it falls in the namespace that the workbook root binds to x.
                if (_FontFamily != eSpreadsheetMlFontFamily.NotSet)
                {

                    switch (_FontFamily)
                    {
                        case eSpreadsheetMlFontFamily.Automatic:
                            fontElement.Attribute.Add(new CXMLTagAttribute("x:Family", "Automatic"));
                            break;
                        case eSpreadsheetMlFontFamily.Decorative:
                            fontElement.Attribute.Add(new CXMLTagAttribute("x:Family", "Decorative"));
                            break;
                        case eSpreadsheetMlFontFamily.Modern:
                            fontElement.Attribute.Add(new CXMLTagAttribute("x:Family", "Modern"));
                            break;
                        case eSpreadsheetMlFontFamily.Roman:
                            fontElement.Attribute.Add(new CXMLTagAttribute("x:Family", "Roman"));
                            break;
                        case eSpreadsheetMlFontFamily.Script:
                            fontElement.Attribute.Add(new CXMLTagAttribute("x:Family", "Script"));
                            break;
                        case eSpreadsheetMlFontFamily.Swiss:
                            fontElement.Attribute.Add(new CXMLTagAttribute("x:Family", "Swiss"));
                            break;
                        default:
                            break;
                    }

                }

                parentTag.ChildTags.Add(fontElement);

            }
        }

    }

}
