// What the list updater engine (TaskRunnerCore.*, TaskRunner.Core, TaskRunner.Sharepoint.Core, TaskRunnerCore_2) asks
// of its destination list: SharePointList over part 032's list (SPList) and connection (HttpRequestManager), reached
// through SharePointWeb (GetList, .6) – its paths, moderation and attachment settings, content types, folders, items
// and users, and the DateTimeKind the item values are written in. Missing from the first commit.
using System;
using System.Collections.Generic;
using System.Net;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    internal partial class SharePointList : IDisposable
    {
        private SPList _source;
        private SPWeb _web;
        private HttpRequestManager _requestManager;
        private string _objectPath;

        /// <summary>The 032 list this destination list reads and writes through (SharePointWeb.GetList).</summary>
        internal void Attach(SPList source, SPWeb web, HttpRequestManager requestManager)
        {
            _source = source;
            _web = web;
            _requestManager = requestManager;
            Title = source.Title;
            SiteUrl = source.WebUrl;
            Web = new Pelvera.SharePoint.Remoting.ListWeb(source.ClientContext);
            Fields.Clear();
            foreach (SPField field in source.Fields)
            {
                Field engineField = (__n9571a7e38acef1757c493517.__nd840af5e531319a76129f339)field;
                engineField.ListInfo = this;
                Fields.Add(engineField);
            }
        }

        /// <summary>How the date values of the item at hand are written (local, UTC or as given).</summary>
        public DateTimeKind FieldValueDateTimeKind { get; private set; }

        public void SetFieldValueDateTimeKind(DateTimeKind kind) { FieldValueDateTimeKind = kind; _source.DateTimeMetadataValueKind = kind; }
        public void SetLocalTimeMode(DateTimeKind kind) { SetFieldValueDateTimeKind(kind); }
        public void SetDateTimeKind(DateTimeKind kind) { SetFieldValueDateTimeKind(kind); }
        public void Reset(DateTimeKind kind) { SetFieldValueDateTimeKind(kind); }

        /// <summary>The run's user's offset from UTC, in minutes: the engine takes it off local times to write UTC ones.</summary>
        public int UserHourOffset { get { return (int)TimeZoneInfo.Local.GetUtcOffset(DateTime.Now).TotalMinutes; } }

        public Guid ListID { get { return _source.ID; } }
        public string GetName() { return _source.Title; }
        public int GetVersion() { return _source.Version; }
        /// <summary>The list holds new items for approval (their default status is then Pending, TaskRunnerCore.9).</summary>
        public bool IsChecked { get { return _source.EnableModeration; } }
        public bool IsContentApprovalEnabled { get { return _source.EnableModeration; } }
        public bool IsModerationEnabled() { return _source.EnableModeration; }
        public bool EnableModerationStatus() { return _source.EnableModeration; }
        /// <summary>The list's drafts are kept for approvers only, which needs content approval.</summary>
        public bool IsModerationRequired() { return _source.DraftVersionVisibility == DraftVisibilityType.Approver; }
        public bool IsAttachmentEnabled() { return _source.EnableAttachments; }

        /// <summary>The list as a remote object (the run's destination is a list, never a file).</summary>
        public RemoteObjectType Type { get { return RemoteObjectType.List; } }

        /// <summary>The list's root folder, server relative.</summary>
        public string ListRelativeUrl { get { return RootFolderUrl(); } }
        public string ServerRelativePath { get { return ParentWeb.ServerRelativeUrl; } }
        /// <summary>The list's absolute URL.</summary>
        public string ProperPath { get { return BaseUrl(); } }
        /// <summary>The folder path inside the list that the run's objects were set to (EnsureAndSetObjectPath), or empty.</summary>
        public string FolderPath { get { return _objectPath ?? string.Empty; } }

        public string BaseUrl()
        {
            Uri web = new Uri(_source.WebUrl.TrimEnd('/') + "/");
            return web.GetLeftPart(UriPartial.Authority) + RootFolderUrl();
        }

        private string RootFolderUrl()
        {
            Csom.List list = _source.CSOMList;
            Csom.Folder root = list.RootFolder;
            list.Context.Load(root);
            list.Context.ExecuteQuery();
            return root.ServerRelativeUrl;
        }

        public SPWeb ParentWeb { get { return _web ?? _source.ParentWeb; } }
        public SPWeb GetParentWeb() { return ParentWeb; }
        /// <summary>The list itself, as the reference column is looked up in its fields (RemoteFields).</summary>
        public SharePointList ParentList { get { return this; } }
        public FieldCollection RemoteFields { get { return Fields; } }
        public SPList RemotingObject { get { return _source; } }
        public SharePointList DListWeb { get { return this; } }
        public string Url { get { return _source.WebUrl; } }
        public HttpRequestManager RequestManager { get { return _requestManager ?? _source.RequestManager; } }
        public ListPlatform Platform { get { return new ListPlatform(RequestManager.VersionFamily); } }
        public SharePointList DestinationRequestManager { get { return this; } }
        public SharePointList ServerReference { get { return this; } }
        public SharePointList GetWebService() { return this; }
        /// <summary>The destination server's address (the web's URL).</summary>
        public string DestinationServerName0 { get { return _source.WebUrl; } }
        public SPVersion SPVersion { get { return RequestManager.ServerVersion; } }
        public ICredentials DestinationNetworkCredential { get { return RequestManager.Credentials; } }

        private Folder FolderAt(string serverRelativeUrl) { return new Folder(_source.ClientContext, _source.WebUrl, serverRelativeUrl); }

        public Folder GetRootFolder() { return FolderAt(RootFolderUrl()); }
        public Folder RootFolder { get { return GetRootFolder(); } }
        /// <summary>The folder at the server-relative (or list-relative) URL.</summary>
        public Folder GetFolder(string url)
        {
            string root = RootFolderUrl();
            url = (url ?? string.Empty).TrimEnd('/');
            return FolderAt(url.StartsWith(root, StringComparison.OrdinalIgnoreCase) ? url : root + "/" + url.TrimStart('/'));
        }

        /// <summary>The folder (or the list's root) at the URL, with its kind in objectType; null when there is none.</summary>
        public object GetRemoteObject(string url, ref RemoteObjectType objectType)
        {
            string path = new Uri(url).AbsolutePath.TrimEnd('/');
            Folder folder = FolderAt(Uri.UnescapeDataString(path));
            if (!folder.IsFolder())
            {
                return null;
            }
            objectType = string.Equals(folder.RelativeUrl, RootFolderUrl(), StringComparison.OrdinalIgnoreCase) ? RemoteObjectType.RootFolder : RemoteObjectType.Folder;
            return folder;
        }

        /// <summary>Sets the folder the request handlers' items are found in (the list-relative part of the URL).</summary>
        public void EnsureAndSetObjectPath(string url, ref RemoteObjectType objectType)
        {
            string root = BaseUrl();
            _objectPath = url != null && url.StartsWith(root, StringComparison.OrdinalIgnoreCase) ? url.Substring(root.Length).Trim('/') : string.Empty;
            objectType = _objectPath.Length > 0 ? RemoteObjectType.Folder : RemoteObjectType.RootFolder;
        }

        /// <summary>The list item of the file, or else of the folder, at the server-relative URL.</summary>
        private Csom.ListItem ItemAt(string serverRelativeUrl)
        {
            Csom.ClientContext context = _source.ClientContext;
            try
            {
                Csom.ListItem item = context.Web.GetFileByServerRelativeUrl(serverRelativeUrl).ListItemAllFields;
                context.Load(item);
                context.ExecuteQuery();
                return item;
            }
            catch (Csom.ServerException)
            {
                Csom.ListItem item = context.Web.GetFolderByServerRelativeUrl(serverRelativeUrl).ListItemAllFields;
                context.Load(item);
                context.ExecuteQuery();
                return item;
            }
        }

        /// <summary>The item a request answered with (its server-relative URL); IsItem is false for a folder.</summary>
        public Pelvera.DMS.AllList.DListItem EnsureItem(string serverRelativeUrl, string currentFolder, int contentCount)
        {
            Pelvera.Dockit.AllList.Updating.ListManagement.ListItem item = new Pelvera.Dockit.AllList.Updating.ListManagement.ListItem(ItemAt(serverRelativeUrl));
            return new Pelvera.DMS.AllList.DListItem { Url = serverRelativeUrl, IsItem = item.IsItem(), Item = item };
        }

        public Pelvera.DMS.AllList.DListItem EnsureItemByUrl(string fileRef) { return EnsureItem(fileRef, null, 0); }

        public Pelvera.DMS.AllList.DListDocument EnsureDocument(string serverRelativeUrl, string currentFolder, bool isItem)
        {
            Pelvera.Dockit.AllList.Updating.ListManagement.ListItem item = new Pelvera.Dockit.AllList.Updating.ListManagement.ListItem(ItemAt(serverRelativeUrl));
            return new Pelvera.DMS.AllList.DListDocument { Url = serverRelativeUrl, IsItem = isItem && item.IsItem(), Item = item };
        }

        public Folder EnsureFolder(string serverRelativeUrl, string currentFolder, bool create)
        {
            Folder folder = FolderAt(serverRelativeUrl);
            if (create && !folder.IsFolder())
            {
                folder.AddFolder(string.Empty);
            }
            return folder;
        }

        /// <summary>The user's id on the destination site (the user is added to the site when missing); its login name in loginName.</summary>
        public string GetUserID(string userName, UserIDQueryType queryType, out string loginName)
        {
            loginName = string.Empty;
            if (string.IsNullOrEmpty(userName))
            {
                return null;
            }
            Csom.ClientContext context = _source.ClientContext;
            Csom.User user = context.Web.EnsureUser(userName.Trim());
            context.Load(user);
            context.ExecuteQuery();
            loginName = user.LoginName;
            return Convert.ToString(user.Id);
        }

        public string GetUserId(string userName, UserIDQueryType queryType, ref string loginName)
        {
            string login;
            string id = GetUserID(userName, queryType, out login);
            loginName = login;
            return id;
        }

        /// <summary>The user's id and login name as the business-data and user columns take them.</summary>
        public Dictionary<string, string> GetDestinationUserValue(string userName, UserIDQueryType queryType, bool ensure)
        {
            string login;
            string id = GetUserID(userName, queryType, out login);
            Dictionary<string, string> value = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            if (id != null)
            {
                value[id] = login;
            }
            return value;
        }

        public string ResolveUserIdBasedOnGroupMemberships(string userName, UserIDQueryType queryType, ref string loginName) { return GetUserId(userName, queryType, ref loginName); }

        public SPContentType GetContentType(string name) { return _source.ContentTypes[name]; }

        /// <summary>The list's default (first) content type.</summary>
        public SPContentType GetSourceContentType() { return _source.ContentTypes[0]; }

        public FieldCollection GetListFields() { return Fields; }

        public Field GetFieldInfoByName(string name) { return Fields.Load(name); }

        public void Dispose() { _objectPath = null; }

        /// <summary>The list as the remote object model's list (TaskRunnerCore.16 reads its base type and template).</summary>
        public static implicit operator Pelvera.DocKIT.AllList.Updating.RemoteList(SharePointList list)
        {
            return list == null ? null : Pelvera.DocKIT.AllList.Updating.RemoteList.Open(list._source.WebUrl, list.RootFolderUrl(), list.RequestManager.Credentials);
        }

        /// <summary>The list's settings that decide which system values an update writes.</summary>
        public static implicit operator SPListDetails(SharePointList list)
        {
            return list == null ? null : new SPListDetails { IsContentApprovalEnabled = list.IsContentApprovalEnabled };
        }

        /// <summary>The destination's server version (its Version family as an int: 0 for 2007, 1 for 2010 …).</summary>
        internal class ListPlatform
        {
            internal ListPlatform(SPVersionFamily version) { Version = version; }
            public SPVersionFamily Version { get; private set; }
        }
    }

    internal static class SharePointListUserMembers
    {
        /// <summary>Stages a column value on the item the run writes system users and content types to (TaskRunnerCore.13).</summary>
        public static void AssignValue(this Pelvera.Dockit.AllList.Updating.Model.ImportListItem item, Field field, object value)
        {
            ((Pelvera.Dockit.AllList.Updating.ListManagement.ListItem)item).AssignValue(field, value);
        }

        /// <summary>Stages the value of the column of that internal name (the content type columns' mappings).</summary>
        public static void AssignValue(this Pelvera.Dockit.AllList.Updating.Model.ImportListItem item, string internalName, object value)
        {
            ((Pelvera.Dockit.AllList.Updating.ListManagement.ListItem)item).SetValue(internalName, value);
        }

        /// <summary>The user lookups of TaskRunnerCore.15, which hand the login name by ref.</summary>
        public static string GetUserID(this SharePointList list, string userName, UserIDQueryType queryType, ref string loginName)
        {
            return list.GetUserId(userName, queryType, ref loginName);
        }

        /// <summary>The root folder of the client library's list (an item's parent list).</summary>
        public static Folder GetRootFolder(this Csom.List list)
        {
            Csom.Folder root = list.RootFolder;
            list.Context.Load(root);
            list.Context.ExecuteQuery();
            return new Folder((Csom.ClientContext)list.Context, list.Context.Url, root.ServerRelativeUrl);
        }
    }
}
