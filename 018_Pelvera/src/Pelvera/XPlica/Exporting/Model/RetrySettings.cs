/*
 * Holds retry settings that XmlSerializer maps to XML attributes of one element in its own
 * namespace: a retry choice that defaults to No, an import-errors string that starts empty, and a
 * parent node value.
 */
namespace Pelvera.XPlica.Exporting.Model
{
    using System.Xml.Serialization;
    using System.Windows.Forms;
    using Pelvera.XPlica.Exporting.XPlicaListManagement15;

    [System.Xml.Serialization.XmlType("RetrySettings", Namespace = "http://schemas.pelvera.com/xplica2010/RetrySettings/")]
    public class RetrySettings
    {

        [System.Xml.Serialization.XmlAttribute]
        public retry option = retry.No;

        [System.Xml.Serialization.XmlAttribute]
        public string RetryImportErrors = string.Empty;

        [System.Xml.Serialization.XmlAttribute]
        public string ParentNode = br.sr();
        /// <summary>
        /// Aliases share numeric values, so CurrentJob equals Yes (0), and NA and none equal No
        /// (1).
        /// </summary>
        public enum retry
        {
            Yes = 0,
            No = 1,
            CurrentJob = Yes,
            // The names that 039's task wizard pages use.
            NA = No,
            none = No
        }
    }
}
