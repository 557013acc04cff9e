/*
 * Holds folder-import switches that XmlSerializer reads and writes as attributes; a missing
 * attribute leaves its field at the initializer.
 */
using System.Xml.Serialization;

namespace Pelvera.XPlica.Exporting.Model
{
    [XmlType("FolderOptions", Namespace = "http://schemas.pelvera.com/xplica2010/folderoptions/")]
    public class FolderOptions
    {
        /// <summary>
        /// The only switch that is on by default, so a new object keeps the folder structure.
        /// </summary>
        [XmlAttribute]
        public bool ImportWithFolderStructure = true;
        [XmlAttribute]
        public bool CreateRootFolder = false;
        [XmlAttribute]
        public bool ImportTopLevelOnly = false;
        [XmlAttribute]
        public bool ImportFolderStructureOnly = false;
        [XmlAttribute]
        public bool DoNotImportAnyContent = false;
        [XmlAttribute]
        public bool CreateUnavailableFolders = false;

    }
}
