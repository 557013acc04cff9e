// The run's list (IXPlicaList: RemoteObjectModel's list over 032's SPList) under the names the main version's
// TaskRunnerCore partials read it by. Missing from the first commit: RemoteObjectModel's class holds only the
// names 023 and ListDetailsCache use. Each member hands on to the 032 list it wraps (IXPlicaList.List), to the
// list's web (the site, server and store the partials name) or to its fields and content types.
// Callers: TaskRunnerCore.ExportListItem, .ItemPermissions, .ObjectPermissions, .ReferenceColumns, .WorkflowConfigFiles, .FolderItemsAndAttachments, .WriteListItem, .ExportFolder, .MigrateList, .EnumerateList, .ProcessList, .BusinessDataValues, .ImportFile, .ImportFolderItem, .CreateSiteAndFolders, .FolderImport, .ListViews, .MigratePermissions, .CreateNewItem, .UpdateItems, .MetadataValues, .ColumnValues, .SpecificValues, .SystemDatesAndUsers, .ContentTypeAndComments, .PersistMetadata, .InventoryProcess, .PrepareExport, .RunTask, .ListsAndMetadataFiles, .MetadataRuleRows, .ActivityTracking, .ExportControllers.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.CompilerServices;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.XPlica.Exporting
{
    internal static class IXPlicaListMembers
    {
        // The date and time halves of the mask the list's date values are read with (032's SPList.DateTimeMask):
        // the partials set them one at a time.
        private sealed class DateTimeParts
        {
            public string Date = string.Empty;
            public string Time = string.Empty;
        }

        private static readonly ConditionalWeakTable<SPList, DateTimeParts> _dateTimeParts = new ConditionalWeakTable<SPList, DateTimeParts>();

        internal static void SetMask(SPList list, string date, string time)
        {
            DateTimeParts parts = _dateTimeParts.GetOrCreateValue(list);
            if (date != null) parts.Date = date;
            if (time != null) parts.Time = time;
            list.DateTimeMask = (parts.Date + " " + parts.Time).Trim();
        }

        extension(IXPlicaList list)
        {
            /// <summary>The date format of the list's date values (the first half of its date/time mask).</summary>
            public string DateFormat
            {
                get { return _dateTimeParts.GetOrCreateValue(list.List).Date; }
                set { SetMask(list.List, value ?? string.Empty, null); }
            }

            /// <summary>The time format of the list's date values (the second half of its date/time mask).</summary>
            public string TimeFormat
            {
                get { return _dateTimeParts.GetOrCreateValue(list.List).Time; }
                set { SetMask(list.List, null, value ?? string.Empty); }
            }

            /// <summary>Whether the list's date values are written as local or UTC times.</summary>
            public DateTimeKind UtcDateTimeKind
            {
                get { return list.List.DateTimeMetadataValueKind; }
                set { list.List.DateTimeMetadataValueKind = value; }
            }

            public DateTimeKind DateTimeKind
            {
                get { return list.List.DateTimeMetadataValueKind; }
                set { list.List.DateTimeMetadataValueKind = value; }
            }

            /// <summary>How the list's user values are resolved.</summary>
            public UserIDQueryType UserIDQueryType
            {
                get { return list.List.UserValueType; }
                set { list.List.UserValueType = value; }
            }

            public UserIDQueryType UserIdQueryType
            {
                get { return list.List.UserValueType; }
                set { list.List.UserValueType = value; }
            }

            /// <summary>The list's fields as the metadata rules read them (RemoteObjectModel's fields of the list).</summary>
            public RemoteSiteModel.RemoteFieldCollection MetadataFields => list.GetListFields();

            /// <summary>The files of the list's root folder.</summary>
            public SPFileCollection SPFiles => list.List.Root.Files;

            /// <summary>The list's fields (032's field collection).</summary>
            public SPFieldCollection SPFields => list.List.Fields;

            /// <summary>The web the list is on: the site, server and store the partials read versions, users and URLs from.</summary>
            public SPWeb Server => list.List.ParentWeb;
            public SPWeb Parent => list.List.ParentWeb;
            public SPWeb ParentSite => list.List.ParentWeb;
            public SPWeb WebDetails => list.List.ParentWeb;
            public SPWeb DestinationSiteSPVFc => list.List.ParentWeb;
            public SPWeb OwnerSiteSettings => list.List.ParentWeb;

            /// <summary>The list's template number (TaskRunnerCore.Names' SPListType).</summary>
            public int ListType => list.List.ServerTemplate;

            /// <summary>The list's template number under the name .ExportListItem tests the newsfeed (MicroFeed, 544) list by.</summary>
            public int FeatureIds => list.List.ServerTemplate;

            /// <summary>The list's root folder.</summary>
            public SPFolder RootFolder => list.List.Root;

            public bool Hidden => list.List.IsHidden;
            public Guid ListId => list.List.ID;
            public int SPItemCount => list.List.ItemCount;
            public bool doesListHasItems => list.List.ItemCount > 0;

            /// <summary>1 when a file must be checked out before it is edited, else 0.</summary>
            public int CheckoutType => list.List.RequireCheckOut ? 1 : 0;

            /// <summary>The number of the list's role assignments (its own when it breaks inheritance).</summary>
            public int RoleAssignmentCount
            {
                get
                {
                    List<Microsoft.SharePoint.Client.RoleAssignment> assignments = list.List.GetAssociatedPermission();
                    return assignments != null ? assignments.Count : 0;
                }
            }

            /// <summary>The list's time zone offset in minutes (what 032 adds to local date values).</summary>
            public int CurrentTimeOffset => list.List.TimeZone;
            public int TimeZoneBiasMinutes => list.List.TimeZone;

            /// <summary>The culture name of the list's locale (its web's regional settings).</summary>
            public string SPWebRegionalCalenderName => new CultureInfo(list.List.Locale).Name;

            /// <summary>The URL of the site collection the list is in.</summary>
            public string SiteCollectionName => list.List.ParentWeb.TopRoot?.Url;

            /// <summary>The web's version family (compared with the SharePoint versions by number).</summary>
            public SPVersionFamily SharepointSiteVersion => list.List.ParentWeb.Version.Family;

            /// <summary>The server-relative URL of the list's root folder, the start of the paths it enumerates.</summary>
            public string ReflectedSourceUrl => list.List.ServerRelativeUrl;

            /// <summary>The name a default template row names the list by.</summary>
            public string ReferenceName => list.List.Title;
        }

        public static void SetDateFormat(this IXPlicaList list, string format) => SetMask(list.List, format ?? string.Empty, null);
        public static void SetTimeFormat(this IXPlicaList list, string format) => SetMask(list.List, null, format ?? string.Empty);
        // .EnumerateList sets the date half of the mask under this name (beside SetTimeFormat), as .ProcessList does with SetDateFormat.
        public static void SetCalendarType(this IXPlicaList list, string format) => SetMask(list.List, format ?? string.Empty, null);
        // .EnumerateList and .ProcessList set how user values are resolved under these names.
        public static void LoadProperty(this IXPlicaList list, UserIDQueryType queryType) => list.List.UserValueType = queryType;
        public static void SetNTNameQueryType(this IXPlicaList list, UserIDQueryType queryType) => list.List.UserValueType = queryType;

        // The list's template number (101 document library, 102 survey, 106 events, 108 discussion board, 117 ...).
        public static int GetBaseTemplateNo(this IXPlicaList list) => list.List.ServerTemplate;
        public static int GetServerTemplate(this IXPlicaList list) => list.List.ServerTemplate;
        public static int GetListTemplatetype(this IXPlicaList list) => list.List.ServerTemplate;
        public static int getListTemplate(this IXPlicaList list) => list.List.ServerTemplate;
        public static int GetOrigntalVersion(this IXPlicaList list) => list.List.ServerTemplate;
        public static int DocType(this IXPlicaList list) => list.List.ServerTemplate;
        // The list's base type (0 list, 1 document library).
        public static int GetListType(this IXPlicaList list) => list.List.BaseType;
        public static int DataType(this IXPlicaList list) => list.List.BaseType;
        public static int GetCategory(this IXPlicaList list) => list.List.BaseType;
        // 1 for a document library, whose values are written through RPC (.BusinessDataValues then names the field by its RPC name).
        public static int GetUpdateMode(this IXPlicaList list) => list.List.BaseType;

        public static bool IsListModerated(this IXPlicaList list) => list.List.EnableModeration;
        public static bool GetContentApprovalSettings(this IXPlicaList list) => list.List.EnableModeration;
        public static bool IsFilePublishingEnabled(this IXPlicaList list) => list.List.EnableMinorVersion;
        public static bool IsCheckOutRequired(this IXPlicaList list) => list.List.RequireCheckOut;
        public static bool CanVersion(this IXPlicaList list) => list.List.EnableVersioning;
        public static bool ConsidersVersions(this IXPlicaList list) => list.List.EnableVersioning;
        public static bool Attachments(this IXPlicaList list) => list.List.EnableAttachments;
        public static bool HasContentTypes(this IXPlicaList list) => list.List.AllowContentTypes;
        public static bool GetOnQuickLaunch(this IXPlicaList list) => list.List.OnQuickLaunch;
        public static int ItemContentTypesCount(this IXPlicaList list) => list.List.ContentTypes.Count;
        public static SPContentType GetDefaultContentType(this IXPlicaList list) => list.List.GetDefaultContentType;
        public static SPContentType GetContentType(this IXPlicaList list, string name) => list.List.ContentTypes[name];
        public static SPContentType GetContentTypeByName(this IXPlicaList list, string name) => list.List.ContentTypes[name];
        public static SPContentType GetContentTypeById(this IXPlicaList list, string id) => list.List.ContentTypes.GetContentTypeByID(id);
        public static int GetListItemsCount(this IXPlicaList list) => list.List.ItemCount;

        // The list's URL as the run's log rows show it.
        public static string GetTargetAbsoluteURL(this IXPlicaList list) => list.List.AbsoluteUrl;
        public static string GetPath(this IXPlicaList list) => list.List.AbsoluteUrl;
        public static string GetCollectionPath(this IXPlicaList list) => list.List.AbsoluteUrl;

        // The list's fields.
        public static SPFieldCollection GetFields(this IXPlicaList list) => list.List.Fields;
        public static SPFieldCollection GetFieldMetadataCollection(this IXPlicaList list) => list.List.Fields;
        public static SPField GetField(this IXPlicaList list, Guid id) => list.List.Fields[id];

        // The list's web.
        public static SPWeb GetStore(this IXPlicaList list) => list.List.ParentWeb;
        public static SPWeb Context(this IXPlicaList list) => list.List.ParentWeb;
        public static SPWeb GetList_ContainedWeb(this IXPlicaList list) => list.List.ParentWeb;
        // The list's web as .PrepareExport hands it to the web cache (WebDetailsCache) and reads the admin URL from it.
        public static SPWeb ClientList(this IXPlicaList list) => list.List.ParentWeb;
        // The repository .ContentTypeAndComments resolves users through (the destination web when there is no list).
        public static SPWeb GetRepository(this IXPlicaList list) => list.List.ParentWeb;
        public static SPWeb GetSiteInfo(this IXPlicaList list) => list.List.ParentWeb.TopRoot;
        public static bool IsPublishingSite(this IXPlicaList list) => list.List.ParentWeb.IsPublishingFeatureActivated();

        /// <summary>True when the list is on its site collection's root web.</summary>
        public static bool IsInRootWeb(this IXPlicaList list)
        {
            SPWeb web = list.List.ParentWeb;
            SPWeb root = web.TopRoot;
            return root != null && string.Equals(web.Url.TrimEnd('/'), root.Url.TrimEnd('/'), StringComparison.OrdinalIgnoreCase);
        }

        // The list's folders.
        public static SPFolder GetFolder(this IXPlicaList list, string url) => list.List.GetFolder(url);
        public static SPFolder GetFolderByURL(this IXPlicaList list, string url) => list.List.GetFolder(url);
        public static SPFolder Retrieve(this IXPlicaList list, string url) => list.List.GetFolder(url);
        /// <summary>The default column values that apply in a folder of the list.</summary>
        public static Dictionary<string, string> GetDefaultColumnValues(this IXPlicaList list, string serverRelativeUrl, SPFolder folder) => list.List.GetDefaultValues(serverRelativeUrl, folder);
        public static Dictionary<string, string> GetDefaultMetadataKeyValue(this IXPlicaList list, string serverRelativeUrl, SPFolder folder) => list.List.GetDefaultValues(serverRelativeUrl, folder);

        // The list by another name (as .AssociateWorkflows reads the web's lists through SPWeb.GetSafeWebPartValue).
        public static Guid GetGuid(this IXPlicaList list) => list.List.ID;
        /// <summary>True when the lookup found the list.</summary>
        public static bool HasValue(this IXPlicaList list) => list != null;
        /// <summary>The list's description without its rich text markup.</summary>
        public static string GetPlainTextFromRichText(this IXPlicaList list)
        {
            string description = list.List.Description ?? string.Empty;
            return System.Net.WebUtility.HtmlDecode(System.Text.RegularExpressions.Regex.Replace(description, "<[^>]*>", string.Empty)).Trim();
        }

        // The list's files and folders at a server-relative URL.
        /// <summary>The file at this URL (032's handle, which reports whether the file exists).</summary>
        public static SPFile GetFile(this IXPlicaList list, string fileName, string serverRelativeUrl, bool isNew) => list.List.GetFastFile(fileName, serverRelativeUrl);
        public static SPFile _GetFile(this IXPlicaList list, string fileName, string serverRelativeUrl, bool isNew) => list.List.GetFastFile(fileName, serverRelativeUrl);
        /// <summary>The item with this id at this URL (032's handle, whose values the caller sets and updates).</summary>
        public static SPListItem AddListItem(this IXPlicaList list, string itemName, string serverRelativeUrl, int itemId) => list.List.GetFastItem(itemName, serverRelativeUrl, itemId);
        public static SPFolder CheckAndCreateDocumentFolder(this IXPlicaList list, string folderName, string serverRelativeUrl, bool createIfMissing) => list.CreateFolder(folderName, serverRelativeUrl, createIfMissing);
        /// <summary>The folder at this URL, created when it does not exist yet.</summary>
        public static SPFolder CreateFolder(this IXPlicaList list, string folderName, string serverRelativeUrl, bool createIfMissing)
        {
            SPFolder folder = list.List.GetFastFolder(folderName, serverRelativeUrl);
            if (createIfMissing && !folder.Exists)
            {
                folder.CreateFolder();
            }
            return folder;
        }
        public static SPFolder AddFolder(this IXPlicaList list, string serverRelativeUrl)
        {
            string url = serverRelativeUrl.TrimEnd('/');
            return list.CreateFolder(url.Substring(url.LastIndexOf('/') + 1), url, true);
        }

        // The web's permissions and users, reached through the list (the group manager, the source-to-destination user
        // lookup and the hashed user service of the renamed copy: MetadataImporter.MigrateContent reads the server name through it).
        public static SPWeb getCSGroupManager(this IXPlicaList list) => list.List.ParentWeb;
        public static SPWeb getSourceToDestinationUserIDandEmail(this IXPlicaList list) => list.List.ParentWeb;
        public static SPWeb GetWeb(this IXPlicaList list) => list.List.ParentWeb;

        /// <summary>The kind of source the list is: 1, a SharePoint list (the run's lists always are; .PersistSystemData checks attachment names then).</summary>
        public static int GetSiteType(this IXPlicaList list) => 1;
        /// <summary>True for a site pages library (template 119), whose modern pages go through the page import.</summary>
        public static bool IsModernPagesLibrary(this IXPlicaList list) => list.List.ServerTemplate == 119;
        /// <summary>The list's time zone offset in minutes, as the CAML settings subtract it from date values.</summary>
        public static int GetServerTimeZone(this IXPlicaList list) => list.List.TimeZone;
        public static int GetSourceTimeZone(this IXPlicaList list) => list.List.TimeZone;

        // Content approval, which .EnumerateList and .ProcessList switch on for the length of an export and back.
        public static bool GetDraftRequired(this IXPlicaList list) => list.List.EnableModeration;
        public static bool SetDraftRequired(this IXPlicaList list, bool required) => list.SetContentApprovalSettings(required);
        public static bool SetContentApprovalSettings(this IXPlicaList list, bool enabled)
        {
            list.List.SetEnableModeration(enabled);
            return list.List.Update();
        }

        // The list's items and folders from their list service XML.
        public static SPListItem CreateNewListItem(this IXPlicaList list, System.Xml.XmlNode itemNode) => list.List.GetItem((System.Xml.XmlElement)itemNode);
        public static SPFolder CreateNewFolderItem(this IXPlicaList list, System.Xml.XmlNode folderNode) => list.List.GetFolder(folderNode);
        /// <summary>The item whose value in this field (its id) is the one given.</summary>
        public static SPListItem GetItemByItemId(this IXPlicaList list, SPField field, object value) => list.List.GetItemByReference(field, Convert.ToString(value, CultureInfo.InvariantCulture));
        // The list's document library enumeration (.RunTask): the list itself, which finds the object at a path under its
        // root folder (ReflectedSourceUrl) through its web.
        public static IXPlicaList InitiateDocumentLibEnumeration(this IXPlicaList list) => list;
        public static object EnumerateSourceFolder(this IXPlicaList list, string url, ref RemoteObjectType objectType) => list.List.ParentWeb.GetRemoteObject(url, ref objectType);
        /// <summary>The web object (list, folder, file, item) at a URL, and its kind.</summary>
        public static object GetFolderByRelativeURL(this IXPlicaList list, string url, ref RemoteObjectType objectType) => list.List.ParentWeb.GetRemoteObject(url, ref objectType);

        // The web's users, as the list's permissions and user columns name them.
        /// <summary>The destination's user id for a login (the web's user lookup); the ref parameter gets the resolved login.</summary>
        public static string GetUserId(this IXPlicaList list, string login, UserIDQueryType queryType, ref string loginName) => list.List.ParentWeb.QueryUserID(login, queryType, ref loginName);
        /// <summary>The login name of the user with this member id.</summary>
        public static string ConstructLoginNamefromID(this IXPlicaList list, string memberId) => list.List.ParentWeb.QueryUserName(memberId);
        public static string GetUserNameFromRomID(this IXPlicaList list, string memberId) => list.List.ParentWeb.QueryUserName(memberId);
    }
}
