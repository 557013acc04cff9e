// Which folders below an entry get the entry's metadata, as App.Importing's DocumentExporter names it (FolderQuery);
// missing from the first commit. The members are those of the runner's TaskRunner.FolderOption.
namespace App.Importing
{
    public partial class DocumentExporter
    {
        public enum FolderOption
        {
            UpdateTopFolderOnly,
            UpdateAllFolders,
            UpdateAllFoldersOnly,
            UpdateAllFilesAndFolders
        }
    }
}
