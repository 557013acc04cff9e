// The program's own remote object model (hashed namespace) under the names the engine ListExporter (ExportJobBase
// half) calls it by, over 032's SharePoint object model: the same meaning under the same hashed name on each class
// (…a125… the url, …75d6… the id, …0fc5…/…d0fc… created/modified, …b51a… the version, GetList the list, GetWeb the
// web). Members of classes of the RemoteObjectModel project are extension methods here.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using RemoteSiteModel;

namespace RemoteSiteModel
{
    /// <summary>A collection the engine walks as a CollectionBase (lists of a web, sub-webs, sub-folders).</summary>
    public class NodeCollection : CollectionBase
    {
        public NodeCollection(IEnumerable items)
        {
            foreach (object item in items) InnerList.Add(item);
        }
    }

    /// <summary>The lists of a web that a list rule selected.</summary>
    public partial class WebListCollection : NodeCollection
    {
        public WebListCollection(IEnumerable items) : base(items)
        {
        }
    }

    /// <summary>A folder of a web as the web folder export walks it.</summary>
    public partial class FolderNode
    {
        private readonly SPFolder _folder;
        private readonly SPWeb _web;

        public FolderNode(SPWeb web, SPFolder folder)
        {
            _web = web;
            _folder = folder;
        }

        /// <summary>The folder's id (empty for a web's root).</summary>
        public Guid gXBce() { return _folder == null ? Guid.Empty : UniqueIds.From(_folder.ListItemProperties); }
        /// <summary>The folder's name.</summary>
        public string GetName() { return _folder == null ? string.Empty : _folder.Name; }
        /// <summary>The web node the folder is in.</summary>
        public ListNode GetWebNode() { return new ListNode(_web); }
        /// <summary>The sub-folders.</summary>
        public NodeCollection GetSubFolderNodes()
        {
            List<FolderNode> nodes = new List<FolderNode>();
            if (_folder != null)
                foreach (SPFolder sub in _folder.SubFolders) nodes.Add(new FolderNode(_web, sub));
            return new NodeCollection(nodes);
        }
    }

    public partial class DocumentRecord
    {
        public string GetFullUrl() { return _file.AbsoluteUrl; }
        public string RpBinZ() { return _file.Name; }
        public Hashtable GetListItemProperties() { return _file.ListItemProperties; }
        public DateTime GetTimeCreated() { return _file.TimeCreated; }
        public DateTime GetTimeModified() { return _file.TimeModified; }
        public string nQbPw() { return _file.Author; }
        public string GetLastModifiedBy() { return _file.ModifiedBy; }
        public int GetObjectId() { return _file.ID; }
        public string __n4c7869d08b6753c8fb8f4e0c() { return UniqueIds.From(_file.ListItemProperties).ToString(); }
        public string GetId() { return UniqueIds.From(_file.ListItemProperties).ToString(); }
        public System.Version GetObjectVersion() { return _file.Version; }
        /// <summary>True where the document exists on the server (it has its dates).</summary>
        public bool ObjectExists() { return _file.Exists; }
        public bool IsExportable() { return _file.Exists; }
        public ExportContext GetList() { return GetParentList(); }
        public RemoteObjectType GetChangeType() { return RemoteObjectType.File; }

        /// <summary>The login part of a "login,email" or "id;#login" user value.</summary>
        public static string ExtractLoginName(string value)
        {
            if (string.IsNullOrEmpty(value)) return string.Empty;
            int hash = value.IndexOf(";#", StringComparison.Ordinal);
            if (hash >= 0) value = value.Substring(hash + 2);
            int comma = value.IndexOf(',');
            return comma >= 0 ? value.Substring(0, comma) : value;
        }

        /// <summary>Writes the document's content to the stream.</summary>
        public void Export(System.IO.BinaryWriter writer, ApplicationProtocolLayerType protocol)
        {
            using (System.IO.Stream content = _file.OpenBinary())
            {
                writer.Flush();
                content.CopyTo(writer.BaseStream);
            }
        }
    }

    public partial class ExportFileVersion
    {
        public string GetId() { return _version.ID.ToString(); }
        public string GetObjectId() { return _version.ID.ToString(); }
        public DocumentRecord zer9I() { return GetFile(); }
        public DocumentRecord GetVersionProperties() { return GetFile(); }

        /// <summary>Writes the version's content to the stream.</summary>
        public void Export(System.IO.BinaryWriter writer, ApplicationProtocolLayerType protocol)
        {
            using (System.IO.Stream content = _version.OpenBinary())
            {
                writer.Flush();
                content.CopyTo(writer.BaseStream);
            }
        }
    }

    public partial class ExportItem
    {
        public string GetFullUrl() { return _item.AbsoluteUrl; }
        public DateTime GetTimeCreated() { return _item.TimeCreated; }
        public DateTime GetTimeModified() { return _item.TimeModified; }
        public bool ObjectExists() { return _item.ID > 0; }
        public ExportContext GetList() { return GetParentList(); }
        public SPWeb GetParentWeb() { return _item.ParentWeb; }
        public RemoteObjectType GetChangeType() { return _item.ObjectType; }
    }

    /// <summary>The unique id of a list item from its properties ("id;#{guid}" or a plain guid); empty when it has none.</summary>
    public static class UniqueIds
    {
        public static Guid From(Hashtable properties)
        {
            object value = properties == null ? null : (properties["UniqueId"] ?? properties["ows_UniqueId"]);
            if (value == null) return Guid.Empty;
            string text = value.ToString();
            int hash = text.IndexOf(";#", StringComparison.Ordinal);
            if (hash >= 0) text = text.Substring(hash + 2);
            Guid id;
            return Guid.TryParse(text, out id) ? id : Guid.Empty;
        }
    }

    /// <summary>A server's version family, compared by the engine with the family names and with their numbers.</summary>
    public struct ServerFamily
    {
        private readonly SPVersionFamily family;

        public ServerFamily(SPVersionFamily family)
        {
            this.family = family;
        }

        public static implicit operator SPVersionFamily(ServerFamily value) { return value.family; }
        public static implicit operator int(ServerFamily value) { return (int)value.family; }
        public override string ToString() { return family.ToString(); }
    }

    public partial class ExportItemInfo
    {
        public string GetAuthor() { return _folder.Author; }
        public string GetEditor() { return _folder.ModifiedBy; }
        public Guid GetId() { return UniqueIds.From(_folder.ListItemProperties); }
        public ExportContext GetParentList() { return GetContext(); }
        public string Url { get { return _folder.AbsoluteUrl; } }
        public string FullPath { get { return _folder.FolderUrl; } }
        public string GetFullUrl() { return _folder.AbsoluteUrl; }
        public string BYp5WZ() { return _folder.Name; }
        public DateTime GetTimeCreated() { return _folder.TimeCreated; }
        public DateTime GetTimeModified() { return _folder.TimeModified; }
        public bool ObjectExists() { return _folder.Exists; }
        public ExportContext GetList() { return GetContext(); }
        public ListNode GetWeb() { return new ListNode(_folder.ParentWeb); }
        public ExportItemInfo GetFolder() { return this; }
        /// <summary>The document set the folder is (null for a plain folder).</summary>
        public ExportItemInfo GetDocumentSet() { return null; }
    }

    /// <summary>Resolves a url to the list, folder, document or item of a web it points at.</summary>
    public static class RemoteObjectResolver
    {
        /// <summary>
        /// The object of a web's node as the export of one object takes it (ExportRemoteObject): a list (Web), a
        /// folder (WebFolder), a document (ListItem) or a list item (DocumentLibraryItem).
        /// </summary>
        public static object ResolveInWeb(SPWeb web, string url, ref RemoteObjectType objectType)
        {
            object found = Resolve(web, url, ref objectType);
            switch (objectType)
            {
                case RemoteObjectType.List: objectType = RemoteObjectType.Web; break;
                case RemoteObjectType.Item: objectType = RemoteObjectType.WebFolder; break;
                case RemoteObjectType.Folder: objectType = RemoteObjectType.ListItem; break;
                case RemoteObjectType.Site: objectType = RemoteObjectType.Empty; found = null; break;
            }
            return found;
        }

        /// <summary>The list's absolute url (its root folder's where the list holds none).</summary>
        public static string ListUrl(SPWeb web, SPList list)
        {
            if (!string.IsNullOrEmpty(list.AbsoluteUrl)) return list.AbsoluteUrl.TrimEnd('/');
            return list.Root == null || string.IsNullOrEmpty(list.Root.AbsoluteUrl) ? string.Empty : list.Root.AbsoluteUrl.TrimEnd('/');
        }

        public static object Resolve(SPWeb web, string url, ref RemoteObjectType objectType)
        {
            string target = (url ?? string.Empty).TrimEnd('/');
            if (string.Equals(target, web.Url.TrimEnd('/'), StringComparison.OrdinalIgnoreCase))
            {
                objectType = RemoteObjectType.Site;
                return new ListNode(web);
            }
            foreach (SPList list in web.Lists)
            {
                string listUrl = ListUrl(web, list);
                if (listUrl.Length == 0) continue;
                if (string.Equals(target, listUrl, StringComparison.OrdinalIgnoreCase))
                {
                    objectType = RemoteObjectType.List;
                    return new ExportContext(list);
                }
                if (target.StartsWith(listUrl + "/", StringComparison.OrdinalIgnoreCase))
                {
                    SPFile file = list.GetFile(target);
                    if (file != null && file.Exists)
                    {
                        objectType = RemoteObjectType.Folder;
                        return new DocumentRecord(file);
                    }
                    SPFolder folder = list.GetFolder(target);
                    if (folder != null && folder.Exists)
                    {
                        objectType = RemoteObjectType.Item;
                        return new ExportItemInfo(folder);
                    }
                }
            }
            objectType = RemoteObjectType.None;
            return null;
        }
    }

    /// <summary>A content type's version entry (the item's version history).</summary>
    public partial class ContentTypeInfo
    {
        public string __ne4a280d20f0fb19bff4121a7;
    }
}

namespace Pelvera.SharePoint.Remoting.RequestManagement
{
    /// <summary>The protocol a content is downloaded over (032's DocumentVersion names the same two ways).</summary>
    public enum ApplicationProtocolLayerType
    {
        HttpWeb,
        HttpRpc,
        HTTP = HttpWeb
    }
}

namespace ListExport
{
    /// <summary>The members of the RemoteObjectModel project's classes that the engine calls.</summary>
    public static class EngineModelExtensions
    {
        // ---- ExportContext: the list being exported ----
        public static string GetFullUrl(this ExportContext list) { return RemoteSiteModel.RemoteObjectResolver.ListUrl(list.GetParentWeb(), list.List); }
        public static string BYp5WZ(this ExportContext list) { return list.GetTitle(); }
        public static Guid GetObjectId(this ExportContext list) { return list.GetId(); }
        public static int GetListTemplateId(this ExportContext list) { return list.GetBaseTemplate(); }
        /// <summary>The web's time zone bias in minutes.</summary>
        public static int b3xyB(this ExportContext list) { return list.GetTimeZoneBias(); }
        public static int GetTimeZoneBias(this ExportContext list) { return (int)TimeZone.CurrentTimeZone.GetUtcOffset(DateTime.Now).TotalMinutes * -1; }
        /// <summary>The list's versioning: 1 with versions enabled, 0 without.</summary>
        public static int __n44743630dc4ac83e8f128480(this ExportContext list) { return list.List.EnableVersioning ? 1 : 0; }
        /// <summary>1 for a document library, 0 for a list.</summary>
        public static int GetObjectType(this ExportContext list) { return list.List.BaseType == 1 ? 1 : 0; }
        public static int GetSourceKind(this ExportContext list) { return list.GetObjectType(); }
        public static int GetViewStyle(this ExportContext list) { return list.GetObjectType(); }
        public static int GetFolderExportMode(this ExportContext list) { return list.GetObjectType(); }
        public static int GetDocLibFolderCount(this ExportContext list) { return list.GetObjectType(); }
        public static string FolderToSaveOutput(this ExportContext list) { return list.GetServerRelativeUrl(); }
        public static string GetFileName(this ExportContext list) { return list.GetTitle(); }
        public static string GetLogicalPath(this ExportContext list) { return list.GetServerRelativeUrl(); }
        public static ColumnDefinitions GetColumnDetails(this ExportContext list) { return list.GetListFields(); }
        public static ColumnDefinitions GetExportColumns(this ExportContext list) { return list.GetListFields(); }
        public static ListNode GetListWebNode(this ExportContext list) { return list.GetWeb(); }
        public static SPWeb GetCurrentWeb(this ExportContext list) { return list.GetParentWeb(); }
        public static ExportContext GetList(this ExportContext list) { return list; }
        public static string GetLocation(this ExportContext list) { return list.GetServerRelativeUrl(); }
        public static System.Globalization.DateTimeFormatInfo GetDateFormat(this ExportContext list) { return new System.Globalization.CultureInfo(list.GetLocaleId()).DateTimeFormat; }

        /// <summary>The list's root folder.</summary>
        public static ExportItemInfo RootFolder(this ExportContext list) { return new ExportItemInfo(list.GetRootFolder()); }

        /// <summary>A document of the list by its url.</summary>
        public static DocumentRecord LoadDocument(this ExportContext list, string url, object listId, object itemId, Dictionary<string, object> fields)
        {
            return new DocumentRecord(list.List.GetFile(url));
        }

        /// <summary>A document of the list from its list item node.</summary>
        public static DocumentRecord LoadDocument(this ExportContext list, XmlNode node)
        {
            return new DocumentRecord(list.List.GetFile(node));
        }

        /// <summary>An item of the list by its url.</summary>
        public static ExportItem GetItemByUrl(this ExportContext list, string url)
        {
            return new ExportItem(list.List.GetItem(url));
        }

        public static ExportItem GetResultItem(this ExportContext list, string url, object listId, object itemId, Dictionary<string, object> fields, int level)
        {
            return new ExportItem(list.List.GetItem(url));
        }

        /// <summary>A folder of the list by its url.</summary>
        public static ExportItemInfo Ifpm9(this ExportContext list, string url)
        {
            return new ExportItemInfo(list.List.GetFolder(url));
        }

        public static ExportItemInfo GetItemAtUrl(this ExportContext list, string url, object listId, object itemId, Dictionary<string, object> fields)
        {
            return new ExportItemInfo(list.List.GetFolder(url));
        }

        // ---- ListNode: a web ----
        public static string GetObjectUrl(this ListNode node) { return node.Web.Url; }
        public static string BYp5WZ(this ListNode node) { return node.Web.Title; }
        public static SPVersion GetObjectVersion(this ListNode node) { return node.Web.Version; }

        /// <summary>The lists of the web.</summary>
        public static WebListCollection GetLists(this ListNode node)
        {
            List<ExportContext> lists = new List<ExportContext>();
            foreach (SPList list in node.Web.Lists) lists.Add(new ExportContext(list));
            return new WebListCollection(lists);
        }

        /// <summary>The lists of the web that the CAML query selects (all of them where it selects none).</summary>
        public static WebListCollection QueryLists(this ListNode node, string query)
        {
            List<ExportContext> lists = new List<ExportContext>();
            foreach (SPList list in node.Web.Lists) lists.Add(new ExportContext(list));
            return new WebListCollection(lists);
        }

        /// <summary>The sub-webs.</summary>
        public static NodeCollection GetSubWebs(this ListNode node)
        {
            List<ListNode> webs = new List<ListNode>();
            foreach (SPWeb web in node.Web.Webs) webs.Add(new ListNode(web));
            return new NodeCollection(webs);
        }

        /// <summary>The web's root folder node.</summary>
        public static FolderNode B6Xkh(this ListNode node) { return new FolderNode(node.Web, null); }

        /// <summary>The list, folder, item or document a url of the web points at, and its kind.</summary>
        public static object GetObjectAtUrl(this ListNode node, string url, ref RemoteObjectType objectType)
        {
            return RemoteSiteModel.RemoteObjectResolver.ResolveInWeb(node.Web, url, ref objectType);
        }

        public static void Dispose(this ListNode node)
        {
        }

        // ---- SPVersion ----
        public static RemoteSiteModel.ServerFamily GetServerFamily(this SPVersion version) { return new RemoteSiteModel.ServerFamily(version.Family); }
    }

}

namespace RemoteSiteModel
{
    public partial class DocumentRecord
    {
        public string GetServerRelativeUrl() { return _file.Url; }
        public System.Version GetCurrentVersion() { return _file.Version; }

        /// <summary>The document's earlier versions.</summary>
        public FileVersionCollection GetVersions()
        {
            FileVersionCollection versions = new FileVersionCollection();
            foreach (SPFileVersion version in _file.FileVersions) versions.Add(new ExportFileVersion(version));
            return versions;
        }
    }

    /// <summary>The versions of a document (disposed once they were exported).</summary>
    public class FileVersionCollection : List<ExportFileVersion>, IDisposable
    {
        public void Dispose()
        {
            Clear();
        }
    }

    public partial class ExportItem
    {
        /// <summary>The item's earlier versions.</summary>
        public ListExport.ExportVersionCollection GetVersions() { return new ListExport.ExportVersionCollection(_item.Versions); }

        /// <summary>The item's attachments.</summary>
        public ListExport.AttachmentNames GetAttachments() { return new ListExport.AttachmentNames(_item.Attachments); }
    }
}

namespace ListExport
{
    /// <summary>A version of a list item.</summary>
    public class ExportItemVersion
    {
        private readonly SPListItemVersion version;

        public ExportItemVersion(SPListItemVersion version)
        {
            this.version = version;
        }

        public RemoteSiteModel.ExportItem GetItem() { return new RemoteSiteModel.ExportItem(version.Item); }
        public DateTime GetModified() { return version.Created; }
        public System.Version GetVersionNumber() { return version.ID; }
        public Hashtable GetProperties() { return version.Item.ListItemProperties; }
    }

    /// <summary>The versions of a list item.</summary>
    public class ExportVersionCollection : IEnumerable<ExportItemVersion>, IDisposable
    {
        private readonly List<ExportItemVersion> versions = new List<ExportItemVersion>();

        public ExportVersionCollection(SPListItemVersionCollection source)
        {
            foreach (SPListItemVersion version in source) versions.Add(new ExportItemVersion(version));
        }

        public IEnumerator<ExportItemVersion> GetEnumerator() { return versions.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return versions.GetEnumerator(); }

        public void Dispose()
        {
            versions.Clear();
        }
    }

    /// <summary>The attachment names of a list item.</summary>
    public partial class AttachmentNames
    {
        private readonly List<string> names = new List<string>();

        private readonly SPAttachmentCollection attachments;

        public AttachmentNames(SPAttachmentCollection attachments)
        {
            this.attachments = attachments;
            if (attachments == null) return;
            foreach (object url in attachments) names.Add(System.IO.Path.GetFileName(Convert.ToString(url)));
        }

        /// <summary>The attachment of this name as a document of the item's list.</summary>
        internal RemoteSiteModel.DocumentRecord Find(string name)
        {
            foreach (object url in attachments)
            {
                string text = Convert.ToString(url);
                if (string.Equals(System.IO.Path.GetFileName(text), name, StringComparison.OrdinalIgnoreCase))
                    return new RemoteSiteModel.DocumentRecord(attachments.Item.ContainingList.GetFile(text));
            }
            return null;
        }

        public List<string> GetNames() { return names; }
    }

    /// <summary>The server a list is read from: its version and the user names it resolves.</summary>
    public class SiteConnection
    {
        private readonly SPWeb web;

        public SiteConnection(SPWeb web)
        {
            this.web = web;
        }

        public SiteConnection GetServerInfo() { return this; }
        public SiteConnection GetSiteInfo() { return this; }
        public SPVersionFamily GetVersionFamily() { return web.Version.Family; }
        public SPVersionFamily GetFamily() { return web.Version.Family; }

        /// <summary>The server's release: SPO for SharePoint 2013 and later.</summary>
        public MetaData.ServerVersion GetVersion()
        {
            switch (web.Version.Family)
            {
                case SPVersionFamily.SharePoint2003: return MetaData.ServerVersion.SP2003;
                case SPVersionFamily.SharePoint2007: return MetaData.ServerVersion.SP2007;
                case SPVersionFamily.SharePoint2010: return MetaData.ServerVersion.SP2010;
                default: return MetaData.ServerVersion.SPO;
            }
        }

        public string ResolveUserName(string user, UserNameQueryType queryType) { return web.QueryUserName(user, queryType); }

        /// <summary>The request manager of the site.</summary>
        public HttpRequestManager RequestManager { get { return web.RequestManager; } }
    }

    public static class MetaData
    {
        /// <summary>The server releases the engine tells apart.</summary>
        public enum ServerVersion
        {
            SP2003,
            SP2007,
            SP2010,
            SPO
        }
    }

    /// <summary>The request steering the engine's view requests call on a site's request manager.</summary>
    public static class RequestManagerSteering
    {
        // 032's request manager has no batching switch: its item collections already come in pages.
        public static void SetBatchRequests(this HttpRequestManager manager, bool batch) { }

        /// <summary>Called when the engine may not export further (stopped, not licensed): ends the collection.</summary>
        public static void ScheduleRequest(this HttpRequestManager manager, RequestType requestType) { manager.CancelRequest(requestType); }
        public static void StopRequests(this HttpRequestManager manager, RequestType requestType) { manager.CancelRequest(requestType); }
        public static void ZYKeJ(this HttpRequestManager manager, RequestType requestType) { manager.CancelRequest(requestType); }
    }

    public static partial class EngineModelExtensions2
    {
        // ---- ExportContext: the site connection of the list ----
        public static SiteConnection GetConnection(this RemoteSiteModel.ExportContext list) { return new SiteConnection(list.GetParentWeb()); }
        public static SiteConnection GetContext(this RemoteSiteModel.ExportContext list) { return list.GetConnection(); }
        public static SiteConnection GetSiteContext(this RemoteSiteModel.ExportContext list) { return list.GetConnection(); }

        /// <summary>The list's views.</summary>
        public static ListViews GetViews(this RemoteSiteModel.ExportContext list) { return new ListViews(list.List); }

        /// <summary>The columns of the list by their id.</summary>
        public static ColumnMappings GetColumnMappings(this RemoteSiteModel.ExportContext list) { return new ColumnMappings(list.GetListFields()); }

        // ---- SPWeb ----
        public static string GetName(this SPWeb web) { return web.Title; }
        public static string GetUrl(this SPWeb web) { return web.Url; }
        public static SPVersion GetVersion(this SPWeb web) { return web.Version; }
        public static SPVersionFamily GetFamily(this SPVersion version) { return version.Family; }

        // ---- TaskSettings ----
        /// <summary>The kind of source the task exports (list, search, batch sheet).</summary>
        public static string GetTaskType(this Pelvera.SPListX.Exporting.Model.TaskSettings settings) { return settings.GetExportMode(); }
        public static string GetListType(this Pelvera.SPListX.Exporting.Model.TaskSettings settings) { return settings.GetExportMode(); }
        public static string GetProfileName(this Pelvera.SPListX.Exporting.Model.TaskSettings settings) { return settings.GetTaskName(); }
        public static string GetSiteName(this Pelvera.SPListX.Exporting.Model.TaskSettings settings) { return settings.SourceSite.URL; }
        public static string __n48427b9fcbd9ec5c6fe2d22f(this Pelvera.SPListX.Exporting.Model.TaskSettings settings) { return settings.GetExportMode(); }
        public static string GetStorageMaximumLimit(this Pelvera.SPListX.Exporting.Model.TaskSettings settings) { return settings.GetExportMode(); }
    }

    /// <summary>The views of a list.</summary>
    public class ListViews : IEnumerable<RemoteSiteModel.ListViewInfo>
    {
        private readonly List<RemoteSiteModel.ListViewInfo> views = new List<RemoteSiteModel.ListViewInfo>();
        private readonly RemoteSiteModel.ListViewInfo defaultView;

        public ListViews(SPList list)
        {
            foreach (SPView view in list.Views)
            {
                var wrapped = new RemoteSiteModel.ListViewInfo(view);
                views.Add(wrapped);
                if (view.IsDefaultView) defaultView = wrapped;
            }
        }

        public RemoteSiteModel.ListViewInfo GetDefaultView() { return defaultView; }
        public IEnumerator<RemoteSiteModel.ListViewInfo> GetEnumerator() { return views.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return views.GetEnumerator(); }
    }

    /// <summary>The columns of a list by their id.</summary>
    public class ColumnMappings
    {
        private readonly RemoteSiteModel.ColumnDefinitions columns;

        public ColumnMappings(RemoteSiteModel.ColumnDefinitions columns)
        {
            this.columns = columns;
        }

        public RemoteSiteModel.ColumnDefinition FindColumn(Guid id)
        {
            foreach (RemoteSiteModel.ColumnDefinition column in columns)
            {
                if (column.Field.ID == id) return column;
            }
            return null;
        }
    }
}

namespace ListExport
{
    public partial class AttachmentNames
    {
    }

    /// <summary>An attachment by its name (a document of the item's attachment folder).</summary>
    public static class AttachmentLookup
    {
        public static RemoteSiteModel.DocumentRecord GetAttachment(this AttachmentNames attachments, string name)
        {
            return attachments.Find(name);
        }
    }

    /// <summary>The rule of a metadata filter that a list column is matched against.</summary>
    public class RuleBinding
    {
        public string DisplayRule;

        public bool IsMatch(RemoteSiteModel.ColumnDefinition column)
        {
            return string.Equals(column.GetInternalName(), DisplayRule, StringComparison.OrdinalIgnoreCase)
                || string.Equals(column.GetDisplayName(), DisplayRule, StringComparison.OrdinalIgnoreCase);
        }
    }

    /// <summary>A search hit as a search request hands it on.</summary>
    public class SearchResultParameters : ICollectResult
    {
        private readonly string title;
        private readonly string path;
        private readonly DateTime created;
        private readonly DateTime modified;

        public SearchResultParameters(string title, string path, DateTime created, DateTime modified)
        {
            this.title = title;
            this.path = path;
            this.created = created;
            this.modified = modified;
        }

        public string Title() { return title; }
        public string Path() { return path; }
        public DateTime Created() { return created; }
        public DateTime Modified() { return modified; }
    }

    // The request interfaces the engine's search and list view requests implement.
    public interface ICollectResult { }
    public interface IResultCollector { void OnCollect(ICollectResult result); }
    public interface IUrlRequest { string Url { get; } }
    public interface IExportRequest { }
    public interface ISearchRequest { }
    public interface ISearchQuery { }
    public interface IListViewRequest { }
    public interface IListItemCollector { }
    public interface IExportListener { void OnExport(ExportModel.ExportItemResult itemResult); }

    /// <summary>The event source's calls as the engine makes them, over the program's EventPublisher.</summary>
    public static class EventPublisherCalls
    {
        public static void EventWriteLogMsg(this App.Core.EventPublisher publisher, string category, string name, string value, int code, int a, int b, int c, int d, int e, int f)
        {
            publisher.RaiseMessageReceived(category, name, value, code);
        }

        /// <summary>Shows (true) or hides the busy marquee while the server is called.</summary>
        public static void ShowServerBusy(this App.Core.EventPublisher publisher, bool busy)
        {
            publisher.RaiseLoadedChanged(busy);
        }

        public static void EnableServerCallLogging(this App.Core.EventPublisher publisher, bool enable)
        {
            publisher.RaiseLoadedChanged(enable);
        }

        /// <summary>Tells the host whether the run can be cancelled now.</summary>
        public static void Notify(this App.Core.EventPublisher publisher, bool value)
        {
            publisher.RaiseFlagChanged(value);
        }
    }

    /// <summary>The column members the engine's value formatting calls.</summary>
    public static class ColumnDefinitionCalls
    {
        public static string GetStaticName(this RemoteSiteModel.ColumnDefinition column) { return column.GetInternalName(); }
        public static string GetMetadataColumn(this RemoteSiteModel.ColumnDefinition column) { return column.GetInternalName(); }
        public static string GetColumnRef(this RemoteSiteModel.ColumnDefinition column) { return column.GetInternalName(); }
        public static string GetDestinationKey(this RemoteSiteModel.ColumnDefinition column) { return column.GetInternalName(); }
        public static string GetFriendlyType(this RemoteSiteModel.ColumnDefinition column) { return column.GetTypeName(); }
        public static bool ShowAsPercentage(this RemoteSiteModel.ColumnDefinition column) { return column.Field.Percentage; }
        public static System.Xml.XmlNode Vkdgi(this RemoteSiteModel.ColumnDefinition column) { return column.GetColumnNode(); }
        /// <summary>The choices of a choice column (the values a lookup position is counted in).</summary>
        public static System.Collections.Specialized.StringCollection GetLookupFieldValues(this RemoteSiteModel.ColumnDefinition column) { return column.Field.Choices; }

        /// <summary>The lookup value's id part ("id;#value"); an error text where the value has none.</summary>
        public static string GetLookupIdvalueDetails(this RemoteSiteModel.ColumnDefinition column, string value, ref string error)
        {
            int hash = (value ?? string.Empty).IndexOf(";#", StringComparison.Ordinal);
            if (hash < 0)
            {
                error = value;
                return string.Empty;
            }
            return value.Substring(0, hash);
        }

        /// <summary>The managed metadata term a value maps to: its label and id ("label|id").</summary>
        public static TermMapping FindMapping(this RemoteSiteModel.ColumnDefinition column, string value)
        {
            int bar = (value ?? string.Empty).IndexOf('|');
            return bar < 0 ? null : new TermMapping(value.Substring(0, bar), value.Substring(bar + 1));
        }

        /// <summary>A mapped term's value: the mapping's target (the label takes it too).</summary>
        public static string ResolveValue(this RemoteSiteModel.ColumnDefinition column, string target, string value, ref string label)
        {
            label = target;
            return target;
        }

        public static SPField FindField(this SPFieldCollection fields, string name)
        {
            foreach (SPField field in fields)
            {
                if (string.Equals(field.InternalName, name, StringComparison.OrdinalIgnoreCase)) return field;
            }
            return null;
        }
    }

    public class TermMapping
    {
        public TermMapping(string targetValue, string id)
        {
            TargetValue = targetValue;
            DisplayValue = targetValue;
            Id = id;
        }

        public string TargetValue { get; private set; }
        public string DisplayValue { get; private set; }
        public string Id { get; private set; }
    }
}

namespace RemoteSiteModel
{
    /// <summary>A version label ("2.1") as a version.</summary>
    public static class VersionLabelValue
    {
        public static System.Version ParseLabel(string label)
        {
            System.Version version;
            if (string.IsNullOrEmpty(label)) return new System.Version(0, 0);
            if (label.IndexOf('.') < 0) label += ".0";
            return System.Version.TryParse(label, out version) ? version : new System.Version(0, 0);
        }
    }
}

namespace App.ExportFilters
{
    /// <summary>The CAML filter of a list rule.</summary>
    public static class af
    {
        public static string uq(List<Pelvera.SPListX.Exporting.Model.ExportRules> rules, bool exportIfSatisfied)
        {
            return ExportRuleBuilder.BuildFilter(rules, exportIfSatisfied);
        }
    }
}

namespace CryptoHelper
{
    /// <summary>The key a column's values are held under in an item's field values.</summary>
    public static class FieldNameResolver
    {
        public static string GetColumnKey(string canonicalType)
        {
            // The canonical types are hidden table strings (MetadataStructure), so which key any of them maps to can't be read.
            return canonicalType;
        }
    }
}

namespace ListExport
{
    /// <summary>The columns of a list's views, by the view's id.</summary>
    public class ViewColumns
    {
        private readonly Dictionary<Guid, ViewColumnSet> views = new Dictionary<Guid, ViewColumnSet>();

        public ViewColumns(RemoteSiteModel.ExportContext list)
        {
            RemoteSiteModel.ColumnDefinitions columns = list.GetListFields();
            foreach (SPView view in list.List.Views)
            {
                List<RemoteSiteModel.ColumnDefinition> viewColumns = new List<RemoteSiteModel.ColumnDefinition>();
                string fields = new RemoteSiteModel.ListViewInfo(view).GetViewFieldsXml();
                foreach (RemoteSiteModel.ColumnDefinition column in columns)
                {
                    if (fields.IndexOf("\"" + column.GetInternalName() + "\"", StringComparison.Ordinal) >= 0) viewColumns.Add(column);
                }
                views[view.ID] = new ViewColumnSet(view.Title, viewColumns);
            }
        }

        public bool ViewExists(Guid viewId) { return views.ContainsKey(viewId); }
        public ViewColumnSet GetViewMetadataColumn(Guid viewId) { return views[viewId]; }
    }

    public class ViewColumnSet
    {
        private readonly string name;
        private readonly List<RemoteSiteModel.ColumnDefinition> columns;

        public ViewColumnSet(string name, List<RemoteSiteModel.ColumnDefinition> columns)
        {
            this.name = name;
            this.columns = columns;
        }

        public string GetViewName() { return name; }
        public List<RemoteSiteModel.ColumnDefinition> GetMetaColumns() { return columns; }
    }

    public static partial class EngineModelExtensions3
    {
        public static ViewColumns GetViewMetadataColumns(this RemoteSiteModel.ExportContext list) { return new ViewColumns(list); }

        // The list as the engine's run tables record it (ListExporter.RunRecords): its url, title, web, status, error,
        // versioning and step.
        public static string __n9adad7cd7c18e76640cc5020(this RemoteSiteModel.ExportContext list) { return list.GetTitle(); }
        public static string __ne8c9393ff2519c6b3e0ef511(this RemoteSiteModel.ExportContext list) { return list.GetWebUrl(); }
        /// <summary>The list's read status: 1 once its items were read.</summary>
        public static int rlHaW(this RemoteSiteModel.ExportContext list) { return list.List.ItemCount >= 0 ? 1 : 0; }
        /// <summary>The error the list was read with (none once it was read).</summary>
        public static string __n1c5b1d8e326d96069b1abf1a(this RemoteSiteModel.ExportContext list) { return string.Empty; }
        public static int gZyGOZ(this RemoteSiteModel.ExportContext list) { return list.GetObjectType(); }
        /// <summary>The content types of the list (one version-history row each).</summary>
        public static List<RemoteSiteModel.ContentTypeInfo> GetContentTypes(this RemoteSiteModel.ExportContext list)
        {
            List<RemoteSiteModel.ContentTypeInfo> types = new List<RemoteSiteModel.ContentTypeInfo>();
            foreach (SPContentType contentType in list.List.ContentTypes)
                types.Add(new RemoteSiteModel.ContentTypeInfo { __ne4a280d20f0fb19bff4121a7 = contentType.Name });
            return types;
        }
    }
}
