using System.Globalization;
using System.Xml;
using System.Xml.Linq;

namespace Lanvono.Dialogs.Common.Helpers
{
    public static class Extensions
    {
        /// <summary>
        /// The attribute's value, or the current value when the attribute is missing.
        /// </summary>
        public static string SetParameter(this XElement xelem, string name, string current)
        {
            XAttribute attribute = xelem.Attribute(XHelper.AttributeName(name));
            return attribute == null ? current : attribute.Value;
        }

        /// <summary>
        /// The attribute's value, or the current value when the attribute is missing.
        /// </summary>
        public static bool SetParameter(this XElement xelem, string name, bool current)
        {
            XAttribute attribute = xelem.Attribute(XHelper.AttributeName(name));
            return attribute == null ? current : XmlConvert.ToBoolean(attribute.Value);
        }

        /// <summary>
        /// A number as the user writes it (current culture).
        /// </summary>
        public static double ToDouble(this string value)
        {
            return double.Parse(value, CultureInfo.CurrentCulture);
        }

        /// <summary>
        /// A number as the user writes it (current culture); null for an empty field.
        /// </summary>
        public static double? ToDoubleNullable(this string value)
        {
            if ( string.IsNullOrWhiteSpace(value) )
            {
                return null;
            }
            return value.ToDouble();
        }
    }
}
