/*
 * Holds the settings that XmlSerializer reads from and writes to the configuration XML, under a
 * root element named after the class.
 */
using System;
using System.Windows.Forms;
using System.Xml.Serialization;
using Pelvera.Windows.Application;

namespace Pelvera.SPListX
{
    [System.Serializable]

    [System.Xml.Serialization.XmlRoot]
    public class Configuration
    {
        /// <summary>
        /// If this element is missing from the file, the field stays null after loading.
        /// </summary>
        [System.Xml.Serialization.XmlElement("CommonUserDataPath")]
        public string CommonUserDataPath;
    }
}
