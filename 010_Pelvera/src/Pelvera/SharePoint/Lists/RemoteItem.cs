// What a file and a folder of a target library share as the runner hands them between its steps (missing from the
// first commit): the item being imported under the names of the runner's versions (TaskRunner.TaxonomyAndContentType, FieldsAndBusinessData RemoteObject,
// TaskRunner.FieldValueAssignment RemoteObjectDetails, TaskRunner.Main DocitFileInfo; the project file and those files point the names
// here). The steps tell files from folders by the item's type (RemoteFile, RemoteFolder).
namespace Pelvera.SharePoint.Lists
{
    /// <summary>A file or folder of a target library.</summary>
    public abstract partial class RemoteItem
    {
        protected RemoteItem(List list)
        {
            List = list;
        }

        /// <summary>The library that holds the item.</summary>
        public List List { get; }

        /// <summary>The library's web (TaskRunner.Main: Site).</summary>
        public TargetWeb Site => List.Web;

        /// <summary>The library (TaskRunner.FileAndUpdateProcess: GetStrategies; TaskRunner.FolderSystemMetadata: GetListDetails).</summary>
        public List GetStrategies()
        {
            return List;
        }

        public List GetListDetails()
        {
            return List;
        }

        public TargetWeb GetWeb()
        {
            return List.Web;
        }

        /// <summary>The item's full URL (TaskRunner.FileImportConditions: DestinationLocation).</summary>
        public string DestinationLocation => GetUrl();

        /// <summary>The item's full URL.</summary>
        public abstract string GetUrl();

        public string Url => GetUrl();

        /// <summary>Whether the item is in the library.</summary>
        public abstract bool Exists { get; }

        /// <summary>A field value (by internal name) for the item's list item, written with the item.</summary>
        public abstract void SetFieldValue(string fieldName, string value);

        /// <summary>Forgets what was read of the item so that the next question asks the server.</summary>
        public abstract void ResetStatus();

        /// <summary>The folder that holds the item.</summary>
        public abstract RemoteFolder ParentFolder { get; }
    }
}
