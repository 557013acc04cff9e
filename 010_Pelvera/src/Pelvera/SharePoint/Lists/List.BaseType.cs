// The kind of a target list as TaskRunner.MetadataRuleRows's GetSiteRelativeURL reads it (missing from the first commit; callers
// TaskRunner.TargetConnectAndMigration and FileAndUpdateProcess): a document library's paths are taken relative to its web, other lists' to their root folder.
namespace Pelvera.SharePoint.Lists
{
    public partial class List
    {
        /// <summary>The list's base type by name ("DocumentLibrary", "GenericList" …).</summary>
        public string BaseType => _list.BaseType.ToString();
    }
}
