using System.Xml;
using System.Xml.Linq;

namespace Lanvono.Dialogs.Common.Helpers
{
    /// <summary>
    /// Builds the attributes of the dialogs' XML. Key names that are not valid XML names (such as
    /// "o_exit equal_entry") are encoded, and <see cref="Extensions.SetParameter(XElement, string, string)"/> reads them back.
    /// </summary>
    public static class XHelper
    {
        public static XName AttributeName(string name)
        {
            return XmlConvert.EncodeLocalName(name);
        }

        public static XAttribute CreateAttribute(string name, string value)
        {
            return new XAttribute(AttributeName(name), value ?? "");
        }

        public static XAttribute CreateAttribute(string name, bool value)
        {
            return new XAttribute(AttributeName(name), value);
        }
    }
}
