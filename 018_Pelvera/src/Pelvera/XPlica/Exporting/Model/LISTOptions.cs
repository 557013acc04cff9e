/*
 * Serializes a list conflict choice and an alert flag as XML attributes; neither field has an
 * initializer, so they start as Skip (0) and false.
 */
using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.Model
{
    [XmlType("ListSettings", Namespace = "http://schemas.pelvera.com/xplica2010/listsettings/")]
    public class ListSettings
    {
        [XmlAttribute]
        public ListOptions Option;
        [XmlAttribute]
        public bool alertOption;

        public enum ListOptions
        {
            Skip = 0,
            Merge = 1,
            Replace = 2
        }

        public ListSettings()
        {
        }
    }
}
