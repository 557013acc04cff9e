// The folder model (part 032's SPFolder) under the names the main version's TaskRunnerCore partials read it by (missing
// from the first commit): .WriteFile, .FolderItemsAndAttachments, .WriteListItem, .ExportFolder, .MigrateList, .ImportFolderItem, .CreateSiteAndFolders, .FolderImport, .UpdateItems, .ColumnValues, .SystemDates, .ContentTypeAndComments, .PersistSystemData, .IncrementalRules, .MetadataRuleRows, .ExportControllers, .MigrateWeb and the
// request handlers of TaskRunnerCore.cs call these on their source and target folders (ISPFolder, XFolder, IFolder,
// RemoteFolder, SourceFolder, ..., all joined onto SPFolder in the project file). Each hands on to what SPFolder, its list
// and web already do. .AssociateWorkflows reads the web URL of a list's URL (a string) the same way.
using System;
using System.Collections;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class SPFolderMembers
    {
        /// <summary>The URL of the web a list's URL (a string, .AssociateWorkflows) lies in: what stands before "/Lists/", or, for a library
        /// at the web's root, before its last part.</summary>
        public static string GetWebUrl(this string listUrl)
        {
            string url = listUrl.TrimEnd('/');
            int lists = url.IndexOf("/Lists/", StringComparison.OrdinalIgnoreCase);
            if (lists >= 0)
            {
                return url.Substring(0, lists);
            }
            int last = url.LastIndexOf('/');
            return last > url.IndexOf("//", StringComparison.Ordinal) + 1 ? url.Substring(0, last) : url;
        }

        extension(SPFolder folder)
        {
            public int ItemID => folder.ID;
            public string DisplayName => folder.Title;
            public string FolderItemProperty => folder.Name;
            /// <summary>The folder's address in the run's log (its absolute URL).</summary>
            public string DocumentID => folder.AbsoluteUrl;
            public string URL => folder.FolderUrl;
            public string FullPath => folder.FolderUrl;
            public string ServerRelativeUrl => folder.FolderUrl;
            public string ServerRelativeURL => folder.FolderUrl;
            public string ClientRelativeUrl => folder.FolderUrl;
            public string RelativeURL => folder.RelativeUrl;
            public SPList ParentList => folder.ContainingList;
            /// <summary>The list's root folder (its base URL in the log).</summary>
            public SPFolder RootFolder => folder.ContainingList.Root;
            public SPFolder RootFolderBaseURL => folder.ContainingList.Root;
            /// <summary>The folder as the explorer view shows it, and the folder that holds it.</summary>
            public SPFolder Explorer => folder;
            public SPFolder ParentExplorer => folder.ParentFolder;
            public bool IsFolderExists => folder.Exists;
            public bool IsAvailable => folder.Exists;
            public DateTime DiscussionLastActiveDateTime => folder.DiscussionLastUpdated;
            public SPContentType ContentTypeOb => folder.ContentType;
            /// <summary>The folder's values as the web services return them (their RPC names among them).</summary>
            public Hashtable ItemParams => folder.Properties;
            public Hashtable Metadata => folder.Properties;
            /// <summary>The folder's values of its current version, as .ImportFolderItem hands them to FetchMetadata (its Hashtable of properties).</summary>
            public Hashtable SPVersionFamily => folder.Properties;
            // The incremental modes' record of earlier runs: see ObjectMigrationStatus (SPListItem.Members.cs).
            public bool FromDateStatus => false;
            public DateTime FromDate => DateTime.MinValue;
            public DateTime FromDateUptoNow => DateTime.MinValue;
            public ObjectMigrationStatus MigrationStatus => ObjectMigrationStatus.NotRecorded;

            public string GetName() => folder.Name;
            public string GetTitle() => folder.Title;
            public string GetPath() => folder.FolderUrl;
            public string GetServerRelativeUrl() => folder.FolderUrl;
            public string GetRelativeUrl() => folder.RelativeUrl;
            /// <summary>The folder whose items a collection request gathered (the run's log names it).</summary>
            public string GetCollectionPath() => folder.FolderUrl;
            public string FullUrl() => folder.AbsoluteUrl;
            public string GetItemUrl() => folder.AbsoluteUrl;
            public string GetSharepointDocumentFilePath() => folder.AbsoluteUrl;
            public SPWeb GetWeb() => folder.ParentWeb;
            public SPList GetList() => folder.ContainingList;
            public SPList GetListParent() => folder.ContainingList;
            public SPList RetrieveListDetails() => folder.ContainingList;
            public SPListItem GetItem() => folder.AssociatedItem;
            public bool IsUrlExist() => folder.Exists;
            public bool IsValid() => !string.IsNullOrEmpty(folder.Name) || !string.IsNullOrEmpty(folder.RelativeUrl);
            /// <summary>The folder when it stands on the server, else null.</summary>
            public SPFolder GetRealFolderIfFounded() => folder.Exists ? folder : null;
            public DateTime RetrieveSystemCreatedDate() => folder.TimeCreated;
            public DateTime RetrieveSystemLastModifiedDate() => folder.TimeModified;
            public DateTime RetrieveSystemLastUpdatedDate() => folder.DiscussionLastUpdated;

            /// <summary>The file, folder or item the query names within the folder (and the kind it is).</summary>
            public object ItemExists(string query, ref RemoteObjectType type, SPViewScope viewScope)
                => folder.GetRemoteObjectByReference(query, ref type, viewScope);

            public SPListItem AddItem() => folder.CreateNewItem();
            public SPListItem CreateItem() => folder.CreateNewItem();
            public SPListItem createItem() => folder.CreateNewItem();
            public bool CreateUnmanagedFolder() => folder.CreateFolder();
            /// <summary>Creates the folder with its content type; its values are written by the client object model.</summary>
            public bool CreateFolder_SystemUpdateByCsom(string contentTypeId) => folder.CreateFolder(contentTypeId);

            public string SetFieldValue(string internalName, string value) => folder.SetMetadataValue(internalName, value);
            public object SetDateTimeKind(string internalName, DateTimeKind kind) => folder.SetDateTimeList(internalName, kind);
            /// <summary>A required column's default for a folder that stands on the server: set where it holds no value.</summary>
            public string AddFileMetadata(string internalName, string value) => folder.SetMetadataValueIfUnavail(internalName, value);
            /// <summary>... and for a folder still to be created.</summary>
            public string AddDirectoryMetadata(string internalName, string value) => folder.SetMetadataValueIfUnavail(internalName, value);

            /// <summary>A user field of the folder (.ColumnValues): its value is set through SetFieldValue like any other, so nothing is
            /// left to register here.</summary>
            public void RegisterUserField(string name)
            {
            }

            /// <summary>The folder reaches its request manager through its list and web (RequestManager), so there is
            /// nothing to hand it.</summary>
            public void AssignRequestManagerList()
            {
            }

            public void AssignRequestManagerWeb()
            {
            }

            /// <summary>Folders (document sets among them) are not checked out in this model: there is no checkout to undo.</summary>
            public void UndoCheckout()
            {
            }
        }
    }
}
