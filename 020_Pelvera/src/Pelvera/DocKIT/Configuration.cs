/*
 * Settings object that XmlSerializer maps to and from XML.
 */
using System;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace Pelvera.DocKIT
{
    [Serializable()]
    [XmlRoot()]
    public class Configuration
    {
        /// <summary>
        /// XmlSerializer needs this public parameterless constructor to create instances.
        /// </summary>
        public Configuration()
        {
        }

        [XmlElement("CommonUserDataPath")]
        public string CommonUserDataPath;
    }
}
