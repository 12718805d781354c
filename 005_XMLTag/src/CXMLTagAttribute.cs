using System.Xml;

namespace XMLTag
{
    /// <summary>
    /// One attribute of a CXMLTag: a (possibly prefixed) name and its value.
    /// </summary>
    public class CXMLTagAttribute
    {
        private string _Name;
        private string _Value;

        public CXMLTagAttribute(string Name, string Value)
        {
            _Name = Name;
            _Value = Value;
        }

        public string Name
        {
            get
            {
                return _Name;
            }
        }

        public string Value
        {
            get
            {
                return _Value;
            }
        }

        /// <summary>
        /// Writes the attribute into the element that wrt has open.
        /// </summary>
        public void writeAttribute(XmlTextWriter wrt)
        {
            wrt.WriteAttributeString(_Name, _Value);
        }
    }
}
