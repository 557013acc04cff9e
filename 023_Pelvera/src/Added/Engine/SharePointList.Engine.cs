// The engine's destination list (the TaskRunnerCore partials but TaskRunnerCore.cs, .Start and .Formulas; TaskRunner.Core, TaskRunner.Sharepoint.Core,
// TaskRunnerCore.FolderMetadata): the list that SharePointWeb.GetList opens, over 032's SPList (built, read through the client
// library – in this build the CSOM stand-in). Its folders are the engine's Folder, its items are found and written
// through the list's client context, its fields are the engine's Field read from the list's columns. The members are
// those the engine calls. Missing from the first commit.
using System;
using System.Collections.Generic;
using System.Globalization;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal partial class SharePointList
    {
        private readonly SPList _list;
        private readonly SharePointWeb _web;
        private Pelvera.DocKIT.AllList.Updating.RemoteList _remoteList;
        private DestinationConnection _connection;

        internal SharePointList(SharePointWeb web, SPList list)
        {
            _web = web;
            _list = list;
            Title = list.Title;
            SiteUrl = web.WebProperties.WebUrl;
            FolderPath = string.Empty;
            Type = RemoteObjectType.List;
            Web = new ListWeb(Context);
            SourceField = new ListSourceSettings();
            foreach (SPField field in list.Fields)
            {
                Field engineField = new RemoteSiteModel.RemoteListField(field);
                engineField.ListInfo = this;
                Fields.Add(engineField);
            }
        }

        private Csom.ClientContext _context;
        private Csom.List _csomList;

        /// <summary>The list's client context: the one the list was read with, else one the connection opens on its web.</summary>
        internal Csom.ClientContext ClientContext { get { return Context; } }

        private Csom.ClientContext Context
        {
            get { return _context ?? (_context = _list.ClientContext ?? _list.RequestManager.CreateClientContext(SiteUrl)); }
        }

        private Csom.List CsomList
        {
            get { return _csomList ?? (_csomList = _list.CSOMList ?? Context.Web.GetList(ServerRelativePath)); }
        }

        /// <summary>What the run's URL named: the list itself (a URL to a file inside it is not a list).</summary>
        public RemoteObjectType Type { get; private set; }
        /// <summary>The list-relative folder the last EnsureAndSetObjectPath set ("" for the list's root).</summary>
        public string FolderPath { get; private set; }

        public Guid ListID { get { return _list.ID; } }
        public bool EnableVersioning { get { return _list.EnableVersioning; } }
        public bool EnableMinorVersions { get { return _list.EnableMinorVersion; } }
        public bool EnableModeration { get { return _list.EnableModeration; } }
        /// <summary>Content approval is on: new items start pending.</summary>
        public bool IsContentApprovalEnabled { get { return _list.EnableModeration; } }
        public bool IsChecked { get { return _list.EnableModeration; } }
        public bool IsModerationEnabled() { return _list.EnableModeration; }
        public bool EnableModerationStatus() { return _list.EnableModeration; }
        /// <summary>Drafts are shown to approvers only, which takes content approval: the list asks for moderation.</summary>
        public bool IsModerationRequired() { return _list.DraftVersionVisibility == DraftVisibilityType.Approver; }
        public bool IsAttachmentEnabled() { return _list.EnableAttachments; }
        public string GetName() { return _list.Title; }
        public int GetVersion() { return _list.Version; }

        /// <summary>The minutes between the list's dates and the user's; the client library hands dates over in the
        /// site's own time, so none.</summary>
        public int UserHourOffset { get { return 0; } }

        // The kind the next date values are written in (Local, Utc or Unspecified), under the names the partials use.
        public void SetLocalTimeMode(DateTimeKind kind) { _list.DateTimeMetadataValueKind = kind; }
        public void SetDateTimeKind(DateTimeKind kind) { _list.DateTimeMetadataValueKind = kind; }
        public void SetFieldValueDateTimeKind(DateTimeKind kind) { _list.DateTimeMetadataValueKind = kind; }
        public void Reset(DateTimeKind kind) { _list.DateTimeMetadataValueKind = kind; }

        // Paths: ProperPath is the list's absolute URL, ServerRelativePath its server-relative one, ListRelativeUrl the
        // part below its web.
        public string ServerRelativePath { get { return _list.OriginalServerRelativeUrl.TrimEnd('/'); } }
        public string ProperPath { get { return BaseUrl(); } }
        public string BaseUrl()
        {
            Uri web = new Uri(SiteUrl + "/");
            return web.GetLeftPart(UriPartial.Authority) + ServerRelativePath;
        }
        public string ListRelativeUrl
        {
            get
            {
                string web = (_list.ParentWeb.ServerRelativeUrl ?? string.Empty).TrimEnd('/');
                return ServerRelativePath.Substring(web.Length).TrimStart('/');
            }
        }

        public SPWeb ParentWeb { get { return _list.ParentWeb; } }
        public SharePointWeb GetParentWeb() { return _web; }
        /// <summary>The site the list is in (its URL is an action's base).</summary>
        public SharePointWeb RemotingObject { get { return _web; } }
        public SharePointList ParentList { get { return this; } }
        public FieldCollection RemoteFields { get { return Fields; } }
        public SPFolder RootFolder { get { return _list.Root; } }

        public Folder GetRootFolder() { return new Folder(Context, SiteUrl, ServerRelativePath); }

        /// <summary>The folder at a server-relative path (or one relative to the list), whether or not it exists.</summary>
        public Folder GetFolder(string path)
        {
            string url = (path ?? string.Empty).Trim().TrimEnd('/');
            if (!url.StartsWith("/", StringComparison.Ordinal))
            {
                url = url.Length == 0 ? ServerRelativePath : ServerRelativePath + "/" + url;
            }
            return new Folder(Context, SiteUrl, url);
        }

        /// <summary>The object at an absolute URL inside the list: its folder (Folder), its item (ListItem) or none.</summary>
        public object GetRemoteObject(string url, ref RemoteObjectType objectType)
        {
            string path = ToServerRelative(url);
            Folder folder = GetFolder(path);
            if (folder.IsFolder())
            {
                objectType = RemoteObjectType.Folder;
                return folder;
            }
            Csom.ListItem item = FindItem(path);
            if (item != null)
            {
                objectType = RemoteObjectType.ListItem;
                return new Pelvera.Dockit.AllList.Updating.ListManagement.ListItem(item);
            }
            objectType = RemoteObjectType.None;
            return null;
        }

        /// <summary>Sets the folder the next items are ensured in (the list's root when the URL is the list's).</summary>
        public void EnsureAndSetObjectPath(string url, ref RemoteObjectType objectType)
        {
            string path = ToServerRelative(url);
            FolderPath = path.Length > ServerRelativePath.Length ? path.Substring(ServerRelativePath.Length).Trim('/') : string.Empty;
            objectType = FolderPath.Length == 0 ? RemoteObjectType.List : RemoteObjectType.Folder;
        }

        public Pelvera.DMS.AllList.DListItem EnsureItemByUrl(string fileRef)
        {
            Csom.ListItem item = FindItem(ToServerRelative(fileRef));
            return new Pelvera.DMS.AllList.DListItem { Url = AbsoluteUrl(ToServerRelative(fileRef)), IsItem = item != null && !IsFolderItem(item) };
        }

        /// <summary>The item at the URL (server-relative, or a name in the folder given), found in the list.</summary>
        public Pelvera.DMS.AllList.DListItem EnsureItem(string serverRelativeUrl, string currentFolder, int contentCount)
        {
            string url = InFolder(serverRelativeUrl, currentFolder);
            Csom.ListItem item = FindItem(url);
            return new Pelvera.DMS.AllList.DListItem { Url = AbsoluteUrl(url), IsItem = item != null && !IsFolderItem(item) };
        }

        public Pelvera.DMS.AllList.DListDocument EnsureDocument(string serverRelativeUrl, string currentFolder, bool includeVersions)
        {
            string url = InFolder(serverRelativeUrl, currentFolder);
            Csom.ListItem item = FindItem(url);
            return new Pelvera.DMS.AllList.DListDocument { Url = AbsoluteUrl(url), IsItem = item != null && !IsFolderItem(item) };
        }

        public Pelvera.DMS.AllList.IDListFolder EnsureFolder(string serverRelativeUrl, string currentFolder, bool loadItem)
        {
            return GetFolder(InFolder(serverRelativeUrl, currentFolder));
        }

        /// <summary>The list's content type by name, null when the list has none of that name.</summary>
        public SPContentType GetContentType(string name) { return _list.ContentTypes[name]; }
        /// <summary>The content type of the folder path's items: the list's default one.</summary>
        public SPContentType GetSourceContentType() { return _list.GetDefaultContentType; }

        public ImportField GetFieldInfoByName(string name)
        {
            Field field = Fields.Load(name);
            return field != null ? new ImportField(field) : null;
        }

        public ListFields GetListFields() { return new ListFields(Fields); }

        // Users of the destination site.

        /// <summary>The site user's id for a login (or an id for IDorLoginName); "-1" when the site has no such user.</summary>
        public string GetUserID(string name, UserIDQueryType queryType, out string loginName)
        {
            loginName = string.Empty;
            Csom.User user = FindUser(name, queryType);
            if (user == null)
            {
                return "-1";
            }
            loginName = user.LoginName;
            return user.Id.ToString(CultureInfo.InvariantCulture);
        }

        internal Csom.User FindUser(string name, UserIDQueryType queryType)
        {
            if (string.IsNullOrEmpty(name))
            {
                return null;
            }
            try
            {
                int id;
                Csom.User user = queryType == UserIDQueryType.IDorLoginName && int.TryParse(name, NumberStyles.Integer, CultureInfo.InvariantCulture, out id)
                    ? Context.Web.SiteUsers.GetById(id)
                    : Context.Web.EnsureUser(name.Trim());
                Context.Load(user);
                Context.ExecuteQuery();
                return user;
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>The user lookups of the site (a name checked against the site's users).</summary>
        public DestinationConnection GetWebService() { return DestinationRequestManager; }
        public DestinationConnection ServerReference { get { return DestinationRequestManager; } }

        /// <summary>The list's connection: the server's name and version, its credential, its user lookups.</summary>
        public DestinationConnection DestinationRequestManager
        {
            get { return _connection ?? (_connection = new DestinationConnection(this, _list.RequestManager)); }
        }

        /// <summary>The destination web as the request handlers (TaskRunnerCore.RequestHandlers) take it.</summary>
        public Pelvera.DMS.AllList.DListWebInfo DListWeb
        {
            get
            {
                return new Pelvera.DMS.AllList.DListWebInfo
                {
                    Url = SiteUrl,
                    RequestManager = _list.RequestManager,
                    Platform = new Pelvera.DMS.AllList.DListWebInfo.PlatformInfo { Version = _web.SPServiceVersion }
                };
            }
        }

        /// <summary>The list's settings that decide which system values the service writes.</summary>
        public static implicit operator SPListDetails(SharePointList list)
        {
            return list == null ? null : new SPListDetails { IsContentApprovalEnabled = list.IsContentApprovalEnabled };
        }

        /// <summary>The same list in the remote object model (opened once, with the connection's credential).</summary>
        public static implicit operator Pelvera.DocKIT.AllList.Updating.RemoteList(SharePointList list)
        {
            if (list == null)
            {
                return null;
            }
            if (list._remoteList == null)
            {
                list._remoteList = Pelvera.DocKIT.AllList.Updating.RemoteList.Open(list.SiteUrl, list.ServerRelativePath, list._list.RequestManager.Credentials);
            }
            return list._remoteList;
        }

        private string ToServerRelative(string url)
        {
            string path = (url ?? string.Empty).Trim();
            Uri uri;
            if (Uri.TryCreate(path, UriKind.Absolute, out uri) && (uri.Scheme == Uri.UriSchemeHttp || uri.Scheme == Uri.UriSchemeHttps))
            {
                path = Uri.UnescapeDataString(uri.AbsolutePath);
            }
            return path.TrimEnd('/');
        }

        private string AbsoluteUrl(string serverRelativeUrl)
        {
            return new Uri(SiteUrl + "/").GetLeftPart(UriPartial.Authority) + serverRelativeUrl;
        }

        private string InFolder(string url, string folder)
        {
            string path = ToServerRelative(url);
            if (path.StartsWith("/", StringComparison.Ordinal) || string.IsNullOrEmpty(folder))
            {
                return path.StartsWith("/", StringComparison.Ordinal) ? path : GetFolder(path).RelativeUrl;
            }
            return ToServerRelative(folder) + "/" + path;
        }

        private static bool IsFolderItem(Csom.ListItem item)
        {
            return Convert.ToString(item["FSObjType"], CultureInfo.InvariantCulture) == "1";
        }

        /// <summary>The list's item at the server-relative URL (by its FileRef), null when none.</summary>
        private Csom.ListItem FindItem(string serverRelativeUrl)
        {
            Csom.CamlQuery query = new Csom.CamlQuery();
            query.ViewXml = "<View Scope=\"RecursiveAll\"><Query><Where><Eq><FieldRef Name=\"FileRef\" /><Value Type=\"Text\">"
                + System.Security.SecurityElement.Escape(serverRelativeUrl) + "</Value></Eq></Where></Query></View>";
            Csom.ListItemCollection items = CsomList.GetItems(query);
            Context.Load(items);
            Context.ExecuteQuery();
            foreach (Csom.ListItem item in items)
            {
                return item;
            }
            return null;
        }
    }

    /// <summary>The ref form of GetUserID that TaskRunnerCore.FolderUsersAndContentType calls (a class cannot hold both the out and the ref form).</summary>
    internal static class SharePointListUsers
    {
        public static string GetUserID(this SharePointList list, string name, UserIDQueryType queryType, ref string loginName)
        {
            string login;
            string id = list.GetUserID(name, queryType, out login);
            if (id != "-1")
            {
                loginName = login;
            }
            return id;
        }

        /// <summary>A field of the list's fields by internal name (TaskRunnerCore.UpdateProcess's reference field), null when none.</summary>
        public static Field GetFieldByInternalName(this FieldCollection fields, string internalName)
        {
            return fields.Find(f => string.Equals(f.InternalName, internalName, StringComparison.OrdinalIgnoreCase));
        }
    }

    /// <summary>The destination list's connection as the engine reads it.</summary>
    internal class DestinationConnection
    {
        private readonly SharePointList _list;
        private readonly HttpRequestManager _requestManager;

        internal DestinationConnection(SharePointList list, HttpRequestManager requestManager)
        {
            _list = list;
            _requestManager = requestManager;
            RequestManager = new Credentials(requestManager);
        }

        /// <summary>The URL of the destination's site.</summary>
        public string DestinationServerName0 { get { return _list.SiteUrl; } }
        public VersionInfo SPVersion { get { return new VersionInfo(_requestManager.ServerVersion); } }
        public Credentials RequestManager { get; private set; }

        /// <summary>The user (or group member) the value names: its "id;#login" under the user property, null when none.</summary>
        public Dictionary<string, string> GetDestinationUserValue(string value, UserIDQueryType queryType, bool ensure)
        {
            Microsoft.SharePoint.Client.User user = _list.FindUser(value, queryType);
            if (user == null)
            {
                return null;
            }
            Dictionary<string, string> result = new Dictionary<string, string>();
            result[Resource.StringValue_UserProperty] = user.Id.ToString(CultureInfo.InvariantCulture) + ";#" + user.LoginName;
            return result;
        }

        /// <summary>Finds the user; status is SuccessText when the site has it (userName then its login), else errorText.</summary>
        public string GetUserId(string name, UserIDQueryType queryType, ref string userName)
        {
            string login;
            if (_list.GetUserID(name, queryType, out login) == "-1")
            {
                return StringConstantsLabelsWrapper.Instance.errorText;
            }
            userName = login;
            return StringConstantsLabelsWrapper.Instance.SuccessText;
        }

        /// <summary>Resolved when the site knows the user (domain then holds its login), else NA.</summary>
        public string ResolveUserIdBasedOnGroupMemberships(string userName, UserIDQueryType queryType, ref string domain)
        {
            Microsoft.SharePoint.Client.User user = _list.FindUser(userName, queryType);
            if (user == null)
            {
                return XPlicaListFieldValue.NA;
            }
            domain = user.LoginName;
            return XPlicaListFieldValue.Resolved;
        }

        internal class VersionInfo
        {
            internal VersionInfo(SPVersion version) { SPMajorVersion = version != null ? version.Major : 0; }
            public int SPMajorVersion { get; private set; }
        }

        internal class Credentials
        {
            private readonly HttpRequestManager _requestManager;
            internal Credentials(HttpRequestManager requestManager) { _requestManager = requestManager; }
            public System.Net.ICredentials DestinationNetworkCredential { get { return _requestManager.Credentials; } }
        }
    }

    /// <summary>A field of the destination list as a row's value is assigned to it (its internal name).</summary>
    internal class ImportField
    {
        internal ImportField(Field field) { Field = field; }
        public Field Field { get; private set; }
        public static implicit operator string(ImportField field) { return field != null ? field.Field.InternalName : null; }
    }

    /// <summary>A field of the destination list as a folder's value is set to it (its internal name).</summary>
    internal class ListField : ImportField
    {
        internal ListField(Field field) : base(field) { }
    }

    /// <summary>The destination list's fields, found by internal or display name.</summary>
    internal class ListFields
    {
        private readonly FieldCollection _fields;
        internal ListFields(FieldCollection fields) { _fields = fields; }
        public ListField GetFieldByName(string name)
        {
            Field field = _fields.Load(name);
            return field != null ? new ListField(field) : null;
        }
    }
}
