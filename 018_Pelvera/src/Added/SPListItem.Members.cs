// The list item model (part 032's SPListItem) under the names the main version's TaskRunnerCore partials read it by
// (missing from the first commit): .ExportListItem, .ItemPermissions, .ReferenceColumns, .FolderItemsAndAttachments, .WriteListItem, .ImportFolderItem, .FolderImport, .ListViews, .ListPermissionsCsom, .CreateNewItem, .UpdateItems, .MetadataValues, .ColumnValues, .PersistMetadata, .InventoryProcess, .IncrementalRules, .MigrateWeb call
// these on their source and target items (XListItem, SOMListItem, IItem, SourceListItem, XPlicaListItem, RemoteItem, ...,
// all joined onto SPListItem in the project file), and on the item versions they export (032's SPListItemVersion). Each
// hands on to what SPListItem, its list, web and request managers already do.
using System;
using System.Collections;
using System.IO;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// What an earlier run recorded of an object for the incremental modes (.IncrementalRules): whether it was created by it, and whether
    /// it was found equal to the target. The program keeps no such record on its objects, so both stay false and the
    /// incremental run overwrites, as .IncrementalRules does for an object without a record.
    /// </summary>
    public sealed class ObjectMigrationStatus
    {
        public static readonly ObjectMigrationStatus NotRecorded = new ObjectMigrationStatus();
        public bool Created { get; }
        public bool Equal { get; }
    }

    internal static class SPListItemMembers
    {
        extension(SPListItem item)
        {
            public int Id => item.ID;
            public int ItemID => item.ID;
            public DateTime Created => item.TimeCreated;
            public DateTime Modified => item.TimeModified;
            public string CreatedBy => item.Author;
            public string CreatedById => item.AuthorID;
            public string ModifiedById => item.EditorID;
            public string ContentType => item.ContentTypeName;
            public string FileRef => item.Url;
            public string RelativeUrl => item.Url;
            public string FolderPath => item.ParentFolder != null ? item.ParentFolder.FolderUrl : string.Empty;
            public string WebUrl => item.ParentWeb.Url;
            /// <summary>The web the item is stored in (.MetadataValues reads its WebUrl as the item's destination).</summary>
            public SPWeb FilePhysicalPath => item.ParentWeb;
            public SPWeb SourceSite => item.ParentWeb;
            /// <summary>The item's field values (internal name → value), read by name and tested with Contains.</summary>
            public Hashtable ObjectNames => item.Properties;
            public Hashtable Metadata => item.Properties;
            public Hashtable Item => item.Properties;
            /// <summary>The item's field values as the client object model returns them (the display name among them).</summary>
            public Hashtable ObjectAttributes => item.ListItemProperties;
            public Hashtable TaxonomyFieldNames => item.ListItemProperties;
            public System.Version VersionID => item.Version;
            /// <summary>The time of the item's current version (.ExportListItem hands it to CanExportFile as the version's date).</summary>
            public DateTime VersionLabel => item.TimeModified;
            /// <summary>Whether the item is of the video content type (.FolderItemsAndAttachments hands it on to ImportFolderItem).</summary>
            public bool IsVideoFile => string.Equals(item.ContentTypeName, "Video", StringComparison.OrdinalIgnoreCase);
            /// <summary>Whether the folder the item stands in exists (items of the root folder: the list's).</summary>
            public bool IsFolderExists => item.ParentFolder == null || item.ParentFolder.Exists;
            /// <summary>The item is saved through UpdateMetadata, never through a separate system update, so the regular
            /// update always runs.</summary>
            public bool IsSystemUpdateUsed => false;
            /// <summary>Deletes the target item whose ID the ID-retention loop (.CreateNewItem) moves past; false when it can't be deleted.</summary>
            public bool CanDeleteItem => item.Delete();
            // The incremental modes' record of earlier runs: see ObjectMigrationStatus.
            public bool FromDateStatus => false;
            public DateTime FromDate => DateTime.MinValue;
            public ObjectMigrationStatus MigrationStatus => ObjectMigrationStatus.NotRecorded;

            public string Path => item.Url;
            public string DisplayName => item.GetDisplayName();

            /// <summary>The item's latest version (the one with the highest number).</summary>
            public SPListItemVersion ListItemVersion
            {
                get
                {
                    SPListItemVersion latest = null;
                    if (item.Versions != null)
                    {
                        foreach (SPListItemVersion version in item.Versions)
                        {
                            if (latest == null || version.ID > latest.ID)
                            {
                                latest = version;
                            }
                        }
                    }
                    return latest;
                }
            }

            /// <summary>The versions of the item's file (a document library's item).</summary>
            public SPFileVersionCollection GetAllFileVersions() => item.File()?.FileVersions;

            public int GetID() => item.ID;
            public int getUserID() => item.ID;
            public string GetName() => item.Name;
            public string GetTitle() => item.Title;
            public string GetDisplayName() => string.IsNullOrEmpty(item.Title) ? item.Name : item.Title;
            public string GetPath() => item.Url;
            public string ServerRelativeUrl() => item.Url;
            public string GetItemUrl() => item.AbsoluteUrl;
            public string GetTargetAbsoluteURL() => item.AbsoluteUrl.Substring(0, item.AbsoluteUrl.Length - item.Url.Length);
            public string GetTargetRelativePath() => item.Url;
            public bool HasNoURL() => string.IsNullOrEmpty(item.Url);
            public System.Version GetVersion() => item.Version;
            public System.Version GetDestinationItemVersion() => item.Version;
            public DateTime GetTimeCreated() => item.TimeCreated;
            public DateTime GetTimeLastModified() => item.TimeModified;
            public DateTime GetLastChangedTime() => item.TimeModified;
            public string GetCreatedBy() => item.Author;
            public string GetModifiedBy() => item.ModifiedBy;
            public string GetCreatedById() => item.AuthorID;
            public string GetModifiedById() => item.EditorID;
            public string GetContentType() => item.ContentTypeName;
            public string GetApprovalStatus() => item.ApprovalStatus;
            public string GetApproverComments() => item.ApproverComments;
            public Hashtable GetFieldValues() => item.Properties;
            public bool GetExistStatus() => item.Exists;
            public bool IsExisting() => item.Exists;
            public bool HasVersions() => item.Versions != null && item.Versions.Count > 1;
            public SPList GetList() => item.ContainingList;
            public SPList GetParentList() => item.ContainingList;
            public SPWeb GetParentWeb() => item.ParentWeb;
            public SPWeb GetStore() => item.ParentWeb;
            /// <summary>The web the item is read and written through (its request manager and version).</summary>
            public SPWeb Context() => item.ParentWeb;
            public bool IsLibraryFile() => item.ContainingList.BaseType == (int)SPBaseType.DocumentLibrary;

            // The item's metadata as .UpdateSystemData's UpdateSystemData(FileFolderMetadata, bool) fills it before the item's update sends it.
            /// <summary>The field of the item's list with that internal name; null where the list has none.</summary>
            public SPField GetField(string internalName) => item.ContainingList != null ? item.ContainingList.Fields[internalName] : null;
            /// <summary>032's update encodes each value as it sends it, so no quote is escaped in the values held here.</summary>
            public void EscapeQuote(DateTimeKind kind) { }
            /// <summary>The locale (LCID) of the item's list, else the program's.</summary>
            public int GetUiCulture() => item.ContainingList != null && item.ContainingList.Locale > 0 ? item.ContainingList.Locale : System.Globalization.CultureInfo.CurrentUICulture.LCID;
            public void SetMetaInfo(SPField field, string value) => item.SetMetadataValue(field, value);
            public void SetMetaInfo(string column, string value) => item.SetMetadataValue(column, value);
            /// <summary>Whether the item's list has content approval (moderation) on.</summary>
            public bool HasModerationAndIsFolder() => item.ContainingList != null && item.ContainingList.EnableModeration;

            /// <summary>The item's file, for the items of a document library (null when its folder holds no such file).</summary>
            public SPFile File()
            {
                SPFolder folder = item.ParentFolder;
                if (folder == null || folder.Files == null)
                {
                    return null;
                }
                foreach (SPFile file in folder.Files)
                {
                    if (string.Equals(file.Name, item.Name, StringComparison.OrdinalIgnoreCase))
                    {
                        return file;
                    }
                }
                return null;
            }

            /// <summary>Whether the item's file is checked out (list items without a file never are).</summary>
            public bool IsCheckedOut()
            {
                SPFile file = item.File();
                return file != null && file.IsCheckedOut;
            }

            public bool UndoCheckOut()
            {
                SPFile file = item.File();
                return file != null && file.UndoCheckOut();
            }

            /// <summary>Whether the item stands in a document set (its folder's content type is one).</summary>
            public bool IsCreatedFromDocumentSet()
            {
                SPFolder folder = item.ParentFolder;
                return folder != null && folder.ContentTypeName != null
                    && folder.ContentTypeName.IndexOf("Document Set", StringComparison.OrdinalIgnoreCase) >= 0;
            }

            public string SetFieldValue(string internalName, string value) => item.SetMetadataValue(internalName, value);
            public string SetFieldValue(SPField field, string value) => item.SetMetadataValue(field, value);
            public string SetProperty(string internalName, string value) => item.SetMetadataValue(internalName, value);
            public object RemoveFieldValue(string internalName) => item.RemoveMetadataValue(internalName);
            public object SetDateTimeKind(string internalName, DateTimeKind kind) => item.SetDateTimeList(internalName, kind);
            public string setFileName(string fileName) => item.SetMetadataValue("FileLeafRef", fileName);

            /// <summary>Sets the item's object type (file or folder) before it is saved.</summary>
            public string SetFSObjType(Enum objectType) => item.SetMetadataValue("FSObjType", Convert.ToInt32(objectType).ToString());

            /// <summary>Sets the value of the list's field with this id (e.g. the title) on the item.</summary>
            public string SetFieldValueWithoutAttach(Guid fieldId, string value)
            {
                foreach (SPField field in item.ContainingList.Fields)
                {
                    if (field.ID == fieldId)
                    {
                        return item.SetMetadataValue(field.InternalName, value);
                    }
                }
                return string.Empty;
            }

            /// <summary>A user field of the item (.ColumnValues): the SPField overload of SetFieldValue that the caller uses for its value
            /// records the field's type with the value, so nothing is left to register here.</summary>
            public void RegisterUserField(string internalName)
            {
            }

            /// <summary>The login of the item's last editor.</summary>
            public string GetUpdateBy() => item.ModifiedBy;
            public System.Version CheckInVersion() => item.Version;
            public string SetValue(string internalName, object value) => item.SetMetadataValue(internalName, Convert.ToString(value));
            public string MapItemField(string internalName, string value) => item.SetMetadataValue(internalName, value);

            public bool Update() => item.UpdateMetadata();
            public bool Commit() => item.UpdateMetadata();
            public bool Save() => item.UpdateMetadata();
            public bool UpdateListItem() => item.UpdateMetadata();
            /// <summary>Saves the item's values (the batch definition the callers name is the one UpdateMetadata sends).</summary>
            public bool UpdateCustomListItem(string definition) => item.UpdateMetadata();
            /// <summary>Drops what was loaded of the item, so its values are read again on the next use.</summary>
            public void Refresh() => item.ResetStatus();
            /// <summary>Loads the item's field values at once (before the export reads them one by one).</summary>
            public void UseRawDataAccelerator()
            {
                _ = item.ListItemProperties;
            }
            /// <summary>Deletes the target item in the ID-retention loop (.ListPermissionsCsom); false when it can't be deleted.</summary>
            public bool needToDelete() => item.Delete();

            /// <summary>A list item holds no child items: the count stays as it is and the answer is false.</summary>
            public bool AreItemsAvailable(SPListItem listItem, ref int childItemCount) => false;

            public bool CanAddAttachment(bool onlyPublished)
                => item.ContainingList.EnableAttachments && (!onlyPublished || item.Version == null || item.Version.Minor == 0);

            public bool HasAttachment(string fileName)
            {
                if (item.Attachments == null)
                {
                    return false;
                }
                foreach (string url in item.Attachments)
                {
                    if (url.EndsWith("/" + fileName, StringComparison.OrdinalIgnoreCase))
                    {
                        return true;
                    }
                }
                return false;
            }

            /// <summary>Adds the attachment through the Lists web service; an empty answer means success, else the error.</summary>
            public string AddAttachment(string fileName, Stream stream)
            {
                byte[] content;
                using (MemoryStream buffer = new MemoryStream())
                {
                    stream.CopyTo(buffer);
                    content = buffer.ToArray();
                }
                bool added = item.RequestManager.Soap.AddAttachments(item.ParentWeb.Url, item.ContainingList.ID.ToString(), item.ID.ToString(), fileName, content);
                if (added)
                {
                    item.ResetAttachmentStatus();
                    return string.Empty;
                }
                return "The attachment could not be added: " + fileName;
            }

            /// <summary>The content of one of the item's attachments (by its URL).</summary>
            public Stream _GetAttachment(string attachmentUrl) => item.RequestManager.DownloadDocument(item.ParentWeb.Url, attachmentUrl);

            /// <summary>Hands the item's role assignments to the permission handler, one by one.</summary>
            public void GetPermissions(IPermissionsRequestHandler handler)
            {
                bool hasUniqueRoleAssignment = false;
                var assignments = item.GetAssociatedPermissionForItem(ref hasUniqueRoleAssignment);
                if (assignments == null)
                {
                    return;
                }
                foreach (Microsoft.SharePoint.Client.RoleAssignment assignment in assignments)
                {
                    handler.OnAssignRole(assignment, (int)RemoteObjectType.ListItem);
                }
            }
        }
            // A version of a list item (032's SPListItemVersion), as .FolderItemsAndAttachments and .WriteListItem read the versions they export.
        extension(SPListItemVersion version)
        {
            public SPListItem ListItem => version.Item;
            public System.Version VersionNumber => version.ID;
            public DateTime VersionCreated => version.Created;
            public string ContentType => version.ContentTypeName;
            public string CreatedById => version.AuthorID;

            public SPListItem GetItem() => version.Item;
            public System.Version GetVersionLabel() => version.ID;
            public DateTime GetTimeLastModified() => version.Created;
            /// <summary>The version's author, who is also the one who last changed the item in it.</summary>
            public string GetModifiedBy() => version.CreatedBy;
            public string GetCreatedById() => version.AuthorID;
            public string GetContentType() => version.ContentTypeName;
            public string GetApprovalStatus() => version.ApprovalStatus;
            public string GetApproverComments() => version.ApproverComments;
        }
    }
}
