/*
 * Five separate folder flags, stored as XML attributes and all false by default. Nothing in the
 * class stops several of them, such as ProcessTopLevelOnly and ProcessAllFolders, from being true
 * at once.
 */
using System.Xml.Serialization;
using Pelvera.DocKIT.Controls;
using Pelvera.Windows.Application.Text;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.DocKIT.AllList.Updating.Model
{
    [XmlType(TypeName = "FolderOptions",
         Namespace = "http://schemas.docs.example/DocKIT2010/folderoptions/")]
    public partial class FolderOptions
    {
        [XmlAttribute]
        public bool CreateUnavailableFolders;

        [XmlAttribute]
        public bool ProcessTopLevelOnly;

        [XmlAttribute]
        public bool ProcessFolderItems;

        [XmlAttribute]
        public bool ProcessTopLevelFolderOnly;

        [XmlAttribute]
        public bool ProcessAllFolders;

    }
}
