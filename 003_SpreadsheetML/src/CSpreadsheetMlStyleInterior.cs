/*
 * Describes a cell fill and writes it as an "ss:Interior" element under a style element. It keeps
 * two settings: a color already in output text form, and a fill pattern. Each has a not-set state
 * that suppresses its attribute. One SetColor overload builds a "#RRGGBB" string from three bytes,
 * and the other picks a lowercase named color. SetValue only acts when given an "ss:Style" parent,
 * and it then always appends the element, even with no attributes.
 */
using System;
using XMLTag;

namespace SpreadsheetML
{
    /// <summary>
    /// With the defaults the output is an empty interior element. Set a color, a pattern, or both
    /// before the style is written.
    /// </summary>
    public class CSpreadsheetMlStyleInterior
    {
        /// <summary>
        /// Empty until one of the SetColor overloads runs, and the last call wins.
        /// </summary>
        string _ColorValue = "";
        /// <summary>
        /// NotSet suppresses ss:Pattern, while None is a real value written as "None".
        /// </summary>
        eSpreadsheetMlInteriorPattern _Pattern = eSpreadsheetMlInteriorPattern.NotSet;

        public eSpreadsheetMlInteriorPattern Pattern
        {
            get
            {
                return _Pattern;
            }
            set
            {
                _Pattern = value;
            }
        }

        /// <summary>
        /// For example, (0, 255, 255) becomes "#00FFFF". Each byte yields exactly two digits, so
        /// the result is always seven characters long.
        /// </summary>
        public void SetColor(byte Red, byte Green, byte Blue)
        {
            _ColorValue = "#" + Red.ToString("X2") + Green.ToString("X2") + Blue.ToString("X2");
        }

        /// <summary>
        /// Any enum value outside the listed names leaves the previous color unchanged, including
        /// the empty default.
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
        /// Calling this twice on the same style element adds two interior elements, because nothing
        /// prevents repeats.
        /// </summary>
        public void SetValue(CXMLTag parentTag)
        {
            if(parentTag.TagName == "ss:Style")
            {

                CXMLTag interiorTag = new CXMLTag("ss:Interior");

                // The color attribute, when present, comes before the pattern attribute.
                if(_ColorValue != "")
                {
                    interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Color", _ColorValue));
                }

                // Each pattern member maps to an attribute value spelled exactly like the member
                // name, so Gray125 produces ss:Pattern="Gray125". An undefined value falls through
                // to default and adds no pattern attribute.
                if (_Pattern != eSpreadsheetMlInteriorPattern.NotSet)
                {
                    switch (_Pattern)
                    {
                        case eSpreadsheetMlInteriorPattern.DiagCross:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "DiagCross"));
                            break;
                        case eSpreadsheetMlInteriorPattern.DiagStripe:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "DiagStripe"));
                            break;
                        case eSpreadsheetMlInteriorPattern.Gray0625:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "Gray0625"));
                            break;
                        case eSpreadsheetMlInteriorPattern.Gray125:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "Gray125"));
                            break;
                        case eSpreadsheetMlInteriorPattern.Gray25:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "Gray25"));
                            break;
                        case eSpreadsheetMlInteriorPattern.Gray50:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "Gray50"));
                            break;
                        case eSpreadsheetMlInteriorPattern.Gray75:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "Gray75"));
                            break;
                        case eSpreadsheetMlInteriorPattern.HorzStripe:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "HorzStripe"));
                            break;
                        case eSpreadsheetMlInteriorPattern.None:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "None"));
                            break;
                        case eSpreadsheetMlInteriorPattern.ReverseDiagStripe:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "ReverseDiagStripe"));
                            break;
                        case eSpreadsheetMlInteriorPattern.Solid:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "Solid"));
                            break;
                        case eSpreadsheetMlInteriorPattern.ThickDiagCross:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "ThickDiagCross"));
                            break;
                        case eSpreadsheetMlInteriorPattern.ThinDiagCross:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "ThinDiagCross"));
                            break;
                        case eSpreadsheetMlInteriorPattern.ThinDiagStripe:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "ThinDiagStripe"));
                            break;
                        case eSpreadsheetMlInteriorPattern.ThinHorzCross:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "ThinHorzCross"));
                            break;
                        case eSpreadsheetMlInteriorPattern.ThinHorzStripe:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "ThinHorzStripe"));
                            break;
                        case eSpreadsheetMlInteriorPattern.ThinReverseDiagStripe:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "ThinReverseDiagStripe"));
                            break;
                        case eSpreadsheetMlInteriorPattern.ThinVertStripe:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "ThinVertStripe"));
                            break;
                        case eSpreadsheetMlInteriorPattern.VertStripe:
                            interiorTag.Attribute.Add(new CXMLTagAttribute("ss:Pattern", "VertStripe"));
                            break;
                        default:
                            break;
                    }

                }

                // Added even when no attribute was set, which gives an empty ss:Interior element.
                parentTag.ChildTags.Add(interiorTag);

            }
        }
                    
    }
}
