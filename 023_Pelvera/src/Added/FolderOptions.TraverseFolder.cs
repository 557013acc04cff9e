using System.Xml.Serialization;

// The task's folder options under the names 022's folder options page (App/MetadataPages/FolderOptionsPage) reads and
// writes: what an update does with a traversed folder's properties and what a delete does with a traversed folder
// (saved with the task; no runner reads them).
namespace Pelvera.DocKIT.AllList.Updating.Model
{
    public partial class FolderOptions
    {
        [XmlAttribute]
        public FolderUpdateOption TraverseFolderForUpdateAction = FolderUpdateOption.NoAction;

        [XmlAttribute]
        public Pelvera.DocKIT.AllList.Updating.FolderDeleteOption TraverseFolderForDeleteAction = Pelvera.DocKIT.AllList.Updating.FolderDeleteOption.NoAction;
    }
}
