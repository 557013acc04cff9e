// What the folder metadata rule reads of the folder being imported (missing from the first commit): TaskRunner.MetadataRuleRows's
// PrepareMetadataRule (FileMapping, the project file points that name here; TaskRunner.FolderImportConditions hands it the RemoteFolder
// it imports to) asks whether the folder was imported, when it was written and created in the library, and under
// which address the run's imported items keep it, under the names of the runner's other version.
using System;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Lists
{
    public partial class RemoteFolder
    {
        /// <summary>Whether the folder is in the library, i.e. was imported before.</summary>
        public bool imported => IsFolderAvailable();

        /// <summary>When the folder was last written in the library (the last import of it).</summary>
        public DateTime sourceTime => LoadedFolder().TimeLastModified;

        /// <summary>When the folder was created in the library (its first import).</summary>
        public DateTime sourceCreatedTime => LoadedFolder().TimeCreated;

        /// <summary>The folder's full URL: the destination key of the run's imported items (TaskRunner.FolderProcess adds them by GetUrl).</summary>
        public string destinationItemPath => GetUrl();

        private SP.Folder LoadedFolder()
        {
            SP.Folder folder = GetFolder();
            List.ClientContext.Load(folder);
            List.ClientContext.ExecuteQuery();
            return folder;
        }
    }
}
