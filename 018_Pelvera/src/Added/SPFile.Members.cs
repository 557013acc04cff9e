// The file model (part 032's SPFile) under the names the main version's TaskRunnerCore partials read it by (missing from
// the first commit): .ListWebParts, .ReferenceColumns, .ImportFile, .ImportFolderItem, .MetadataValues, .ColumnValues, .ContentTypeAndComments, .PersistMetadata, .PersistSystemData, .IncrementalRules, .MetadataRuleRows call these on their source and target files
// (XFile, SPFileCore, IContent, DocumentItem, FileEntity, ..., all joined onto SPFile in the project file). Each hands on
// to what SPFile, its list, web and request managers already do; the versions .ExportListItem and .WriteFile export (032's SPFileVersion)
// likewise.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class SPFileMembers
    {
        /// <summary>A file version's label, e.g. "2.0".</summary>
        public static string GetVersionLabel(this System.Version version) => version.ToString();

        extension(SPFile file)
        {
            public int ItemID => file.ID;
            public string LeafName => file.Name;
            public string ServerRelativeUrl => file.Url;
            public string ClientRelativeUrl => file.Url;
            public string RelativeUrl => file.Url;
            /// <summary>The file's address for the server-service updater (its absolute URL).</summary>
            public string DestinationObjectIntraLink => file.AbsoluteUrl;
            public SPList ParentList => file.ContainingList;
            /// <summary>The folder the file stands in (.RunTask exports a single file through it).</summary>
            public SPFolder Parent => file.ParentFolder;
            public System.Version MajorMinorVersionUI => file.Version;
            /// <summary>The file's field values (internal name → value).</summary>
            public Hashtable Item => file.Properties;
            /// <summary>The values set on the file for its update (column → value).</summary>
            public NameValueCollection ObjectNames => file.Metadata;
            public bool IsCheckedOutInAnyView => file.IsCheckedOut;
            public string URL => file.Url;
            public string FileFullName => file.Url;
            public string AbsoluteURL => file.AbsoluteUrl;
            public string WebUrl => file.ParentWeb.Url;
            public SPWeb ParentListWeb => file.ParentWeb;
            public string ContentType => file.ContentTypeName;
            public string FileExtention => file.FileType;
            public string CreatedBy => file.Author;
            public string CreatedById => file.AuthorID;
            public string ModifiedById => file.EditorID;
            public DateTime TimeLastModified => file.TimeModified;
            public bool IsCheckOutRequired => file.ContainingList.RequireCheckOut;
            public bool IsWebPartPage => file.HasWebParts;
            /// <summary>The list item that holds the file's values.</summary>
            public SPListItem ListItem => file.AssociatedItem;
            public Hashtable ContentTypeProperties => file.Properties;
            /// <summary>The values set on the file for its next update (read, cleared and set again by .WriteFile).</summary>
            public NameValueCollection MetaInfo => file.Metadata;
            public bool HasUniqueRoleAssignments
            {
                get
                {
                    bool hasUniqueRole = false;
                    file.GetAssociatedPermission(ref hasUniqueRole);
                    return hasUniqueRole;
                }
            }
            // The incremental modes' record of earlier runs: see ObjectMigrationStatus (SPListItem.Members.cs).
            public bool FromDateStatus => false;
            public DateTime FromDate => DateTime.MinValue;
            public ObjectMigrationStatus MigrationStatus => ObjectMigrationStatus.NotRecorded;

            public string GetName() => file.Name;
            public Guid GetListGuid() => file.ContainingList.ID;
            public System.Version GetListFileVersion() => file.Version;
            public bool GetListFileInfoExists() => file.Exists;
            public bool HasFileXmlNode() => file.FileXMLNode != null;
            /// <summary>The page that the web-part edit left checked out (.ExportWeb checks it in again).</summary>
            public bool IsNeedToCheckOutPage() => file.IsCheckedOut;
            /// <summary>System metadata (authors, times) can be written on a file that stands on the server.</summary>
            public bool IsAbleToMigrateFileAndFolderMetaData() => file.Exists;
            /// <summary>Whether the source page broke the inheritance of the list's date and time fields: no model of this
            /// program records that on a file, so the answer is "not broken" and the page keeps its list's fields.</summary>
            public bool IsListAssetDatetimeFieldsInheritanceBroken() => false;
            public Stream ReadFile() => file.OpenBinary();
            public Stream ReadFile(object readOption, Enum protocol) => file.OpenBinary();
            public HttpWebResponse GetFileResponse() => file.GetWebResponse();
            public object CheckInOrCheckOutFile(string comment, CheckInType type) => file.CheckIn(comment, type);
            public string AddMetaInfo(string internalName, string value) => file.SetMetadataValue(internalName, value);
            /// <summary>Writes the values set on the file (MetaInfo).</summary>
            public void UpdateMetaInfo(bool refill, string comment) => file.Update();
            public string GetServerRelativeUrl() => file.Url;
            public string GetSharepointUrl() => file.Url;
            public string FullUrl() => file.AbsoluteUrl;
            public string GetItemUrl() => file.AbsoluteUrl;
            public string GetSharepointDocumentFilePath() => file.AbsoluteUrl;
            public string GetListUrl() => file.ContainingList.AbsoluteUrl;
            public string GetRelativeFolder() => file.ParentFolder.FolderUrl;
            public SPFolder GetParentFolder() => file.ParentFolder;
            public SPWeb GetWeb() => file.ParentWeb;
            public System.Version GetVersion() => file.Version;
            public Hashtable GetPropertyBag() => file.Properties;
            /// <summary>The file's type (extension), which .ListWebParts compares with the publishing pages' type.</summary>
            public string GetPublishing() => file.FileType;
            public bool GetVersionEnabled() => file.ContainingList.EnableVersioning;
            public bool IsCheckInEnabled() => file.ContainingList.RequireCheckOut;
            public bool HasCheckedOutVersion() => file.IsCheckedOut;
            public bool IsExisting() => file.Exists;
            /// <summary>Whether the upload added a version to a file that stood there before (more than one version).</summary>
            public bool IsNewFileVersion() => file.VersionCount > 1;
            /// <summary>Whether the file was saved again after it was created.</summary>
            public bool IsModified() => file.TimeModified > file.TimeCreated;
            /// <summary>A page of a publishing site.</summary>
            public bool IsPublishingPage()
                => string.Equals(file.FileType, "aspx", StringComparison.OrdinalIgnoreCase) && file.ParentWeb.IsPublishingFeatureActivated();

            public string SetProperty(string internalName, string value) => file.SetMetadataValue(internalName, value);
            public string SetFieldValue(string internalName, string value) => file.SetMetadataValue(internalName, value);
            public object SetDateTimeKind(string internalName, DateTimeKind kind) => file.SetDateTimeList(internalName, kind);
            public object ChangeToDateTimeKind(string internalName, DateTimeKind kind) => file.SetDateTimeList(internalName, kind);

            /// <summary>A user field of the file (.ColumnValues): its value is set through SetFieldValue like any other, so nothing is
            /// left to register here.</summary>
            public void RegisterUserField(string internalName)
            {
            }

            /// <summary>Removes the file from the drop-off library once it was routed to its target library (.ImportFile).</summary>
            public bool Cleanup() => file.Delete();

            /// <summary>The file's content.</summary>
            public Stream GetContentStream(string userId, Enum protocol) => file.OpenBinary();

            /// <summary>The server's response to a GET of the file; its stream is the file's content.</summary>
            public HttpWebResponse GetWebResponse()
                => (HttpWebResponse)file.RequestManager.CreateWebRequest(file.ParentWeb.Url, file.AbsoluteUrl, "GET").GetResponse();

            /// <summary>Uploads the content with the file's values, checking the file out before and in after where asked.</summary>
            public bool UploadFile(Stream content, bool checkIn, string comment, bool checkOut, bool refillMetadata)
            {
                if (checkOut && file.Exists)
                {
                    file.CheckOut();
                }
                bool uploaded = file.SaveBinary(content, comment, refillMetadata);
                if (uploaded && checkIn)
                {
                    uploaded = file.CheckIn(comment);
                }
                return uploaded;
            }

            public bool UploadFile(Stream content, string comment, bool checkIn, bool refillMetadata)
                => file.UploadFile(content, checkIn, comment, false, refillMetadata);

            /// <summary>Uploads the content the response carries with the file's values, then checks it in: as a major
            /// (published) version where asked.</summary>
            public bool CommitWithCheckin(HttpWebResponse response, string comment, string size, bool isPublishNeeded, bool createdByAsFileAuthor, bool isPublish)
            {
                bool uploaded;
                using (Stream content = response.GetResponseStream())
                {
                    uploaded = file.SaveBinary(content, comment, true);
                }
                if (uploaded && file.ContainingList.RequireCheckOut)
                {
                    CheckInType type = isPublishNeeded || isPublish ? CheckInType.MajorCheckIn : CheckInType.MinorCheckIn;
                    uploaded = Convert.ToBoolean(file.CheckIn(comment, type));
                }
                return uploaded;
            }

            /// <summary>Uploads the content and checks the file in (.WorkflowConfigFiles's workflow files).</summary>
            public bool CheckInListFile(Stream content, string comment, bool checkOut, bool refillMetadata)
                => file.UploadFile(content, true, comment, checkOut, refillMetadata);

            /// <summary>... as a published (major) version where asked.</summary>
            public bool CheckInListFile(Stream content, bool publish, string comment, bool checkOut, bool refillMetadata)
            {
                if (checkOut && file.Exists)
                {
                    file.CheckOut();
                }
                bool uploaded = file.SaveBinary(content, comment, refillMetadata);
                if (uploaded)
                {
                    uploaded = Convert.ToBoolean(file.CheckIn(comment, publish ? CheckInType.MajorCheckIn : CheckInType.MinorCheckIn));
                }
                return uploaded;
            }

            /// <summary>Saves the content and checks the file in, published where asked (.WorkflowFileRewrite's pages on servers other than
            /// Online; SPFile's own SaveBinary takes no publish flag).</summary>
            public bool SaveBinary(Stream content, bool publish, string comment, bool checkOut, bool refillMetadata)
                => file.CheckInListFile(content, publish, comment, checkOut, refillMetadata);

            /// <summary>Gives the target page the published state of the source page: a published (major) source version is
            /// checked in as a major version here. The state is handed back for the run's remarks.</summary>
            public bool ModifyFilePublishedState(SPFile sourceFile, out string fileStatus)
            {
                bool published = sourceFile.Version != null && sourceFile.Version.Minor == 0;
                fileStatus = published ? "Published" : "Draft";
                if (!published || (file.Version != null && file.Version.Minor == 0))
                {
                    return true;
                }
                return Convert.ToBoolean(file.CheckIn(string.Empty, CheckInType.MajorCheckIn));
            }

            /// <summary>Whether every taxonomy field of the (target) file resolved; the names of those that did not are listed.</summary>
            public bool getTaxonomyTermset(SPFile sourceFile, ref string missingTerms)
            {
                List<SPField> unresolved = file.UnresolvedTaxonomyFields;
                if (unresolved == null || unresolved.Count == 0)
                {
                    return true;
                }
                List<string> names = new List<string>();
                foreach (SPField field in unresolved)
                {
                    names.Add(field.InternalName);
                }
                missingTerms = string.Join(", ", names.ToArray());
                return false;
            }
        }
            // A version of a file (032's SPFileVersion), as .ExportListItem and .WriteFile read the versions they export.
        extension(SPFileVersion version)
        {
            public SPFile ParentFile => version.File;
            public System.Version Version => version.ID;
            public System.Version VersionID => version.ID;
            /// <summary>The time of the version (.ExportListItem hands it to CanExportFile as the version's date).</summary>
            public DateTime VersionLabel => version.Created;
            public DateTime TimeLastModified => version.Created;
            /// <summary>The version's author, who is also the one who last changed the file in it.</summary>
            public string ModifiedBy => version.CreatedBy;
            public string CreatedById => version.AuthorID;
            public string ContentType => version.ContentTypeName;
            public Hashtable Metadata => version.Properties;
            public bool IsCheckOutRequired => version.File.ContainingList.RequireCheckOut;
            public Stream ReadFile() => version.OpenBinary();

            /// <summary>The server's response to a GET of the version; its stream is the version's content.</summary>
            public HttpWebResponse GetFileResponse()
            {
                string url = version.Url;
                if (!Uri.IsWellFormedUriString(url, UriKind.Absolute))
                {
                    url = new Uri(new Uri(version.File.ParentWeb.Url), url).ToString();
                }
                return (HttpWebResponse)version.File.RequestManager.CreateWebRequest(version.File.ParentWeb.Url, url, "GET").GetResponse();
            }
        }
    }
}
