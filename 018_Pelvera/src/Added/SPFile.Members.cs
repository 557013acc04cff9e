// The file model (part 032's SPFile) under the names the main version's TaskRunnerCore partials read it by (missing from
// the first commit): .3, .9, .21, .22, .32, .33, .38, .39, .40, .58, .59 call these on their source and target files
// (XFile, SPFileCore, IContent, DocumentItem, FileEntity, ..., all joined onto SPFile in the project file). Each hands on
// to what SPFile, its list, web and request managers already do.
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
    public static class SPFileMembers
    {
        extension(SPFile file)
        {
            public int ItemID => file.ID;
            public string LeafName => file.Name;
            public string ServerRelativeUrl => file.Url;
            public string ClientRelativeUrl => file.Url;
            /// <summary>The file's address for the server-service updater (its absolute URL).</summary>
            public string DestinationObjectIntraLink => file.AbsoluteUrl;
            public SPList ParentList => file.ContainingList;
            public System.Version MajorMinorVersionUI => file.Version;
            /// <summary>The file's field values (internal name → value).</summary>
            public Hashtable Item => file.Properties;
            /// <summary>The values set on the file for its update (column → value).</summary>
            public NameValueCollection ObjectNames => file.Metadata;
            public bool IsCheckedOutInAnyView => file.IsCheckedOut;
            // The incremental modes' record of earlier runs: see ObjectMigrationStatus (SPListItem.Members.cs).
            public bool FromDateStatus => false;
            public DateTime FromDate => DateTime.MinValue;
            public ObjectMigrationStatus MigrationStatus => ObjectMigrationStatus.NotRecorded;

            public string GetName() => file.Name;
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
            /// <summary>The file's type (extension), which .3 compares with the publishing pages' type.</summary>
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

            /// <summary>A user field of the file (.33): its value is set through SetFieldValue like any other, so nothing is
            /// left to register here.</summary>
            public void RegisterUserField(string internalName)
            {
            }

            /// <summary>Removes the file from the drop-off library once it was routed to its target library (.21).</summary>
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
    }
}
