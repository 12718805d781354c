/*
 * Represents an XML element as a tree of a tag name, optional text, attributes and child elements,
 * and writes that tree recursively to an XmlTextWriter. Callers build the tree through the
 * constructors, the TagName and Text properties and the Attribute and ChildTags lists, then call
 * writeTag on the root.
 */
using System.Collections.Generic;
using System.Xml;
using System;

namespace XMLTag
{
    public class CXMLTag
    {
        private string _TagName;
        private string _Text;
        private List<CXMLTagAttribute> _Attribute;
        private List<CXMLTag> _ChildTags;

        /// <summary>
        /// Leaves the tag name null, so TagName must be set before writeTag uses it as the element
        /// name.
        /// </summary>
        public CXMLTag()
        {
            _Attribute = new List<CXMLTagAttribute>();
            _ChildTags = new List<CXMLTag>();
        }

        public CXMLTag(string TagName)
        {
            _TagName = TagName;
            _Attribute = new List<CXMLTagAttribute>();
            _ChildTags = new List<CXMLTag>();
        }


        /// <summary>
        /// /TagName
        /// </summary>
        public string TagName
        {
            set
            {
                _TagName = value;
            }
            get
            {
                return _TagName;
            }
        }

        /// <summary>
        /// /Text
        /// </summary>
        public string Text
        {
            set
            {
                _Text = value;
            }
            get
            {
                return _Text;
            }
        }

        /// <summary>
        /// /Attribute
        /// </summary>
        public List<CXMLTagAttribute> Attribute
        {
            // There is no setter, so callers add attributes to this returned list.
            get
            {
                return _Attribute;
            }
        }

        /// <summary>
        /// /ChildTags
        /// </summary>
        public List<CXMLTag> ChildTags
        {
            get
            {
                return _ChildTags;
            }
        }

        /// <summary>
        /// Tag/Attribute/text 写到 XmlTextWriter 中
        /// </summary>
        /// <param name="wrt"></param>
        public void writeTag(XmlTextWriter wrt)
        {
            wrt.WriteStartElement(_TagName);
            // Attributes are written right after the start tag, because XmlTextWriter accepts
            // attributes only while the start tag is still open.
            foreach (CXMLTagAttribute a in _Attribute)
            {
                a.writeAttribute(wrt);
            }
            foreach (CXMLTag Tag in _ChildTags)
            {
                Tag.writeTag(wrt);
            }
            // Text is written after all children, so in mixed content it follows them. Null or
            // empty text writes nothing, and an element with no children then closes in short
            // form.
            if (_Text != null && _Text != "")
            {
                wrt.WriteString(_Text);
            }
            wrt.WriteEndElement();
        }
    }
}
