// How the runner's permission mapping reaches the web and the list item of the file or folder it assigns permissions to
// (missing from the first commit), written from its callers: TaskRunner.UserMappingAndNtfsPermissions (GetSystemUserIDFromMapping: the library's
// ConnectionDetails; GetNTFSPermissionsAndAssign: a folder's FolderPath and a file's or folder's ConnectionDetails) and
// TaskRunner.SharePermissionsAndRoles (GetSharePermissionsAndAssign: the item's RelativeUrl and GetOwnerSiteOrWeb). The web is the one the
// library was found in (TargetWeb).
namespace Pelvera.SharePoint.Lists
{
    public abstract partial class RemoteItem
    {
        /// <summary>The web that holds the item.</summary>
        public TargetWeb ConnectionDetails => List.Web;

        public TargetWeb GetOwnerSiteOrWeb()
        {
            return List.Web;
        }

        /// <summary>The item's URL relative to its web, without a leading slash ("Docs/F1/a.docx").</summary>
        public abstract string RelativeUrl { get; }
    }

    public partial class RemoteFolder
    {
        /// <summary>The folder's server-relative URL, by which its list item is found.</summary>
        public string FolderPath => ServerRelativeUrl;
    }

    public partial class List
    {
        /// <summary>The library's web, through which mapped users are resolved.</summary>
        public TargetWeb ConnectionDetails => Web;
    }
}
