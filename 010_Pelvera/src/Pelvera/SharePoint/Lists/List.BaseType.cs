// The kind of a target list as TaskRunner.12's GetSiteRelativeURL reads it (missing from the first commit; callers
// TaskRunner.15 and 23): a document library's paths are taken relative to its web, other lists' to their root folder.
namespace Pelvera.SharePoint.Lists
{
    public partial class List
    {
        /// <summary>The list's base type by name ("DocumentLibrary", "GenericList" …).</summary>
        public string BaseType => _list.BaseType.ToString();
    }
}
