// Methods and joins of the engine ListExporter (ExportJobBase half) that the class calls and no file holds, written
// from their callers: the run's item loop, the status/progress steps, names under which the class reads a value that
// it keeps under another name, and the CAML filter rebuild.
global using ColumnCollectionView = ListExport.MetadataColumnSelector;
global using DocumentRecord = RemoteSiteModel.DocumentRecord;
global using ExportFileVersion = RemoteSiteModel.ExportFileVersion;
global using ExportItem = RemoteSiteModel.ExportItem;
global using ExportView = RemoteSiteModel.ListViewInfo;
global using ListViewDefinition = RemoteSiteModel.ListViewInfo;
global using ViewQueryBuilder = RemoteSiteModel.ItemRequestQuery;
global using ExportItemResult = ExportModel.ExportItemResult;
global using ListItemFileResult = ExportModel.ListItemFileResult;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using Pelvera.SharePoint.Remoting;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.Search;

namespace ListExport
{
    public partial class ListExporter
    {
        // ---- Values the class reads under another name than the one it keeps them under ----

        /// <summary>The metadata file's writer (opened by ExportMetadata) under the name the item rows use.</summary>
        private ExportWriterBase xmlHelper
        {
            get { return _exportedFile; }
        }

        /// <summary>The column formats template (loaded in InitializeExport).</summary>
        private TemplateManager MetadataFormat
        {
            get { return templateManager; }
        }

        private RemoteSiteModel.ExportContext _sourceList
        {
            get { return currentList; }
        }

        private RemoteSiteModel.ExportContext _CurrentItem
        {
            get { return currentList; }
        }

        /// <summary>The task's settings under the name the view exporters read them by.</summary>
        internal TaskSettings ExportOptions
        {
            get { return _taskoptions; }
        }

        /// <summary>The column set of the list being exported (InitializeExport fills it).</summary>
        private ref ColumnCollectionView ColumnSet
        {
            get { return ref _structure; }
        }

        internal ColumnCollectionView ColumnList
        {
            get { return _structure; }
        }

        /// <summary>The metadata file being written (null before one is opened).</summary>
        internal ExportWriterBase MetadataFileExportPath
        {
            get { return _exportedFile; }
        }

        private SearchServiceType searchServiceType;
        private string ADPropertyValue = string.Empty;
        private string lastExportDateVersion = string.Empty;
        private int TotalItemCount;
        private string parentName = string.Empty;
        private string itemCreatedById = string.Empty;
        private string itemId = string.Empty;
        private object exportMethod;
        private object progressTotal;
        private object progressCurrent;
        private object serialNumber;
        private object exportLevel;
        private object fullPath;
        private object operationStatus;
        private object operationType;
        private object reportLocation;
        private string reportXmlFileName = string.Empty;
        private List<ListViewInformation> _lstViewInformation = new List<ListViewInformation>();
        private DataTable propDetails;
        private object currentItem;
        private object gn;
        private object gx;

        /// <summary>Cancels the run: RunTask's exit status then reports the cancellation.</summary>
        private readonly ExportCanceller TaskCanceller = new ExportCanceller();

        internal sealed class ExportCanceller
        {
            internal bool IsCancelled { get; private set; }

            internal void Abort(bool wait)
            {
                IsCancelled = true;
            }
        }

        internal static class MetadataTypeOptions
        {
            internal const MetadataOptions.ExportMetadataType Columns = MetadataOptions.ExportMetadataType.Column;
        }

        // ---- The run ----

        /// <summary>Exports each item (a url) selected in the task, until the run is broken off.</summary>
        internal override void ExportItems()
        {
            // The preparation steps succeeded: the run is ready to export.
            isReady = true;
            DataTable items = _taskoptions.ExportItems.Table;
            SearchResultExporter exporter = new SearchResultExporter(this);
            foreach (DataRow row in items.Rows)
            {
                if (row.RowState == DataRowState.Deleted)
                    continue;
                exporter.ExportSearchResult(Convert.ToString(row[StringTable.Ќ()]));
                if (fe == ExportResult.InCompleteByEvalLimit || fe == ExportResult.InCompleteByCancellation || _abTask)
                    break;
            }
        }

        /// <summary>Takes the task's source and file and folder name limits into the engine's fields.</summary>
        private void setExportConfigDetails()
        {
            taskMode = _taskoptions.GetTaskType();
            exportSourceType = taskMode;
            _SPList = taskMode;
            hh = _taskoptions.Destination;
            destinationPath = hh;
        }

        /// <summary>The connection parts the remote client is created with.</summary>
        private string ck
        {
            get { return _taskoptions.SourceSite.URL; }
        }

        private ICredentials cm
        {
            get { return _credentials; }
        }

        private SPAuthenticationMode OVau3Z
        {
            get { return AuthenticationMode; }
        }

        /// <summary>The request parity the remote client is created with (a hidden string of the product).</summary>
        private string cn()
        {
            return StringTable.ReadRequestParity();
        }

        /// <summary>The destination folder joined with a node's name (a name cleaned of invalid characters).</summary>
        private string mp(string rootFolder, string name)
        {
            return Path.Combine(rootFolder, SanitizeFileName(name));
        }

        /// <summary>Rebuilds the item and folder CAML filters from the task's metadata rules.</summary>
        private void mm()
        {
            BuildCamlFilter(ExportSettings.FolderMetadataRules);
            BuildItemCamlFilter(ExportSettings.ItemMetadataRules);
        }

        // ---- Status and progress ----

        /// <summary>Publishes the current status text and progress.</summary>
        private void Lrplb()
        {
            TaskRunnerEventSource.RaiseMessageReceived(dn, dp, du, currentStepPercent);
        }

        private void tmrUpdateProgress()
        {
            TaskRunnerEventSource.RaiseMessageReceived(_curTaskName, du, _tmrProgress.ToString(), _tmrProgress);
        }

        private void RefreshProgress()
        {
            Lrplb();
        }

        private void RemoteProgress()
        {
            Lrplb();
        }

        internal void UpdateStatus()
        {
            TaskRunnerEventSource.RaiseMessageReceived(statusMessage, currentItemTitle);
        }

        internal void OnExportEnded()
        {
            TaskRunnerEventSource.RaiseFlagChanged(false);
        }

        /// <summary>Resets the timing of the row about to be written.</summary>
        private void jt()
        {
            dx = DateTime.Now;
        }

        /// <summary>Marks a new list as the one being exported.</summary>
        private void jw()
        {
            TBRI1Z = currentList.GetFullUrl();
            _statis_listsCount++;
        }

        private void PublishProgress()
        {
            Lrplb();
        }

        private void BeginLogEntry()
        {
            jt();
        }

        private void PrepareRow()
        {
            jt();
        }

        private void WriteReportEntry()
        {
            jt();
        }

        private void StopwatchReport()
        {
            jt();
        }

        private void PrepareFileExport()
        {
            jt();
        }

        private void Logfilepath()
        {
            Lrplb();
        }

        /// <summary>Clears the values of the item before the next one.</summary>
        private void ResetValues()
        {
            itemId = string.Empty;
            itemCreatedById = string.Empty;
            parentName = string.Empty;
        }

        private void SetupServices()
        {
            TaskRunnerEventSource = new App.Core.EventPublisher();
        }

        private void LoadADPropertiesForPath()
        {
            ADPropertyValue = string.Empty;
        }

        /// <summary>A search hit's path, kept for the items file.</summary>
        internal void RegisterSearchResultPath(string path)
        {
            exportedFilePaths.Add(path);
        }

        internal void ExportSearchResult(string title, string path, string modifiedDate, string createdDate)
        {
            new SearchResultExporter(this).ExportSearchResult(path);
        }
    }
}

namespace ListExport
{
    public partial class ListExporter
    {
        /// <summary>The document one ExportItem call exports, and its permissions read beside the download.</summary>
        private sealed class ExportContext
        {
            internal ListExporter Owner;
            internal RemoteSiteModel.DocumentRecord Document;

            internal string ExportPermissions()
            {
                return Owner.ReadItemPermissions(Document.GetParentList(), Document.File.ID);
            }
        }

        /// <summary>The item's role assignments as the permissions column holds them.</summary>
        private string ExportListItemPermissions(RemoteSiteModel.ExportItem item)
        {
            return ReadItemPermissions(item.GetParentList(), item.Item.ID);
        }

        private string ReadItemPermissions(RemoteSiteModel.ExportContext list, int itemId)
        {
            using (Microsoft.SharePoint.Client.ClientContext context = new Microsoft.SharePoint.Client.ClientContext(list.GetWebUrl()))
            {
                context.Credentials = _credentials;
                Microsoft.SharePoint.Client.ListItem listItem = context.Web.Lists.GetById(list.GetId()).GetItemById(itemId);
                context.Load(listItem.RoleAssignments);
                context.ExecuteQuery();
                return BuildRoleAssignmentText(listItem.RoleAssignments);
            }
        }
    }
}

namespace ListExport
{
    // What the engine's list view requests call on an item handler (each handler holds these).
    public partial interface IListItemExportHandler
    {
        void Prepare(ListExporter owner, RemoteSiteModel.ExportContext sourceList, RemoteSiteModel.ListViewInfo view, string destinationUrl, string parentENodePath);
        RemoteSiteModel.ItemRequestQuery GetQueryString(ref RemoteSiteModel.ItemRequestQuery query);
        void Export(ExportModel.ExportItemResult itemResult);
    }

    public partial class ListExporter
    {
        // The handlers keep their kind as HandlerType; the requests read it as ExportHandlerType.
        private partial class ItemExporter
        {
            public Pelvera.SPListX.Exporting.ProcessManagement.ListItemExportHandlerType ExportHandlerType { get { return HandlerType; } }
        }

        private partial class FolderRequestPayload
        {
            public Pelvera.SPListX.Exporting.ProcessManagement.ListItemExportHandlerType ExportHandlerType { get { return HandlerType; } }
        }

        private partial class FolderExportHandler
        {
            public Pelvera.SPListX.Exporting.ProcessManagement.ListItemExportHandlerType ExportHandlerType { get { return HandlerType; } }
        }
    }
}

namespace ExportModel
{
    /// <summary>
    /// Opens the webs the engine exports from, over 032's request manager (created with the product's request
    /// parity; 032 refuses a parity it does not know).
    /// </summary>
    public class RemoteClientFactory
    {
        private readonly string siteUrl;
        private readonly HttpRequestManager manager;

        public RemoteClientFactory(string siteUrl, string requestParity, System.Net.ICredentials credentials, StsProvider provider, SPAuthenticationMode authenticationMode)
            : this(siteUrl, new HttpRequestManager(credentials, requestParity, authenticationMode, provider, null))
        {
        }

        /// <summary>The factory over a request manager already made.</summary>
        public RemoteClientFactory(string siteUrl, HttpRequestManager manager)
        {
            this.siteUrl = siteUrl;
            this.manager = manager;
        }

        /// <summary>The web that holds the url.</summary>
        public RemoteWeb OpenWeb(string url, ref string webUrl, Pelvera.Windows.Application.UI.ProcessStatusUpdater updater)
        {
            SPWeb web = manager.Connect(url, ref webUrl, updater);
            return web == null ? null : new RemoteWeb(web, manager);
        }

        /// <summary>The site's root web.</summary>
        public RemoteWeb GetRootWeb()
        {
            string fileUrl = string.Empty;
            return new RemoteWeb(manager.Connect(siteUrl, ref fileUrl, null), manager);
        }

        /// <summary>Sets how the manager reaches the server.</summary>
        public void SetConnectionType(ConnectionType connectionType)
        {
            manager.ConnectionType = connectionType;
        }
    }

    /// <summary>A web opened for an export: the object a url points at, and what the user may read there.</summary>
    public class RemoteWeb : IDisposable
    {
        private readonly SPWeb web;
        private readonly HttpRequestManager manager;

        public RemoteWeb(SPWeb web, HttpRequestManager manager)
        {
            this.web = web;
            this.manager = manager;
        }

        public object GetObject(string url, ref RemoteObjectType objectType)
        {
            return RemoteSiteModel.RemoteObjectResolver.Resolve(web, url, ref objectType);
        }

        /// <summary>True where the web's role assignments can be read by the user.</summary>
        public bool CanReadPermissions()
        {
            try
            {
                return web.RoleAssignmentsCSOM != null;
            }
            catch (Exception)
            {
                return false;
            }
        }

        public RemoteUser GetCurrentUser()
        {
            return new RemoteUser(manager.Credentials);
        }

        public void Dispose()
        {
        }
    }

    /// <summary>The user an export runs as.</summary>
    public class RemoteUser
    {
        private readonly System.Net.ICredentials credentials;

        public RemoteUser(System.Net.ICredentials credentials)
        {
            this.credentials = credentials;
        }

        public string GetLoginName()
        {
            System.Net.NetworkCredential credential = credentials as System.Net.NetworkCredential;
            if (credential == null) return string.Empty;
            return string.IsNullOrEmpty(credential.Domain) ? credential.UserName : credential.Domain + "\\" + credential.UserName;
        }
    }
}

namespace ListExport
{
    public partial class ListExporter
    {
        /// <summary>
        /// The web opened for the url being fetched (FetchRemoteObject, which disposes it); the metadata steps read
        /// the web of the list being exported under the same name.
        /// </summary>
        private ExportModel.RemoteWeb _cObject
        {
            get
            {
                if (openedWeb != null || currentList == null) return openedWeb;
                Pelvera.SharePoint.Remoting.SPWeb web = currentList.GetParentWeb();
                return new ExportModel.RemoteWeb(web, web.RequestManager);
            }
            set { openedWeb = value; }
        }

        private ExportModel.RemoteWeb openedWeb;
        private Microsoft.SharePoint.Client.ClientContext clientContext;
        /// <summary>The temporary file of the item being exported (deleted with the item).</summary>
        private FileInfo qFzLeZ;
        private string cg
        {
            get { return _curTaskName; }
        }

        /// <summary>The directory settings (the user lookups read their domains from them).</summary>
        private ADSettings reportingInformations
        {
            get { return AD_Settings; }
        }

        /// <summary>The site connection of the list being exported.</summary>
        private SiteConnection sourceContext
        {
            get { return currentList == null ? null : currentList.GetSiteContext(); }
        }

        internal SiteConnection SourceContext
        {
            get { return sourceContext; }
        }

        internal SiteConnection RequestContext
        {
            get { return sourceContext; }
        }

        private ListFieldInfo CurrentFieldInfo
        {
            get { return new ListFieldInfo(this); }
        }

        private readonly FieldValueResolver FieldValueResolver = new FieldValueResolver();

        /// <summary>The permission and user facts of the list being exported, as the value formatting reads them.</summary>
        internal sealed class ListFieldInfo
        {
            private readonly ListExporter owner;

            internal ListFieldInfo(ListExporter owner)
            {
                this.owner = owner;
            }

            private PermissionSettings Options
            {
                get { return owner._taskoptions.PermissionOptions; }
            }

            public bool HasPermissions() { return Options.ExportPermission; }
            public bool IsPermissionExportAvailable() { return Options.ExportPermission; }
            public bool CanExportPermissions() { return Options.ExportPermission; }
            public bool HasListItemVersioning() { return Options.ExportItemPermissions; }
            public string GetSiteUrl() { return owner.currentList.GetWebUrl(); }
            public object GetCurrentItem() { return owner.currentList; }
            public Pelvera.SharePoint.Remoting.SPVersion GetObjectVersion() { return owner.currentList.GetParentWeb().Version; }

            private SiteUserGroup.UserGroupDataTable userGroups;

            /// <summary>
            /// The users and groups of the list's site (read once): email, login name, name and principal type, the
            /// columns the user value formatting fills its placeholders from.
            /// </summary>
            public SiteUserGroup.UserGroupDataTable GetUserGroups()
            {
                if (userGroups != null) return userGroups;
                var table = new SiteUserGroup.UserGroupDataTable();
                using (Microsoft.SharePoint.Client.ClientContext context = new Microsoft.SharePoint.Client.ClientContext(owner.currentList.GetWebUrl()))
                {
                    context.Credentials = owner._credentials;
                    Microsoft.SharePoint.Client.UserCollection users = context.Web.SiteUsers;
                    Microsoft.SharePoint.Client.GroupCollection groups = context.Web.SiteGroups;
                    context.Load(users);
                    context.Load(groups);
                    context.ExecuteQuery();
                    foreach (Microsoft.SharePoint.Client.User user in users)
                        table.Rows.Add(user.Email, user.LoginName, user.Title, user.PrincipalType.ToString());
                    foreach (Microsoft.SharePoint.Client.Group group in groups)
                        table.Rows.Add(string.Empty, group.LoginName, group.Title, group.PrincipalType.ToString());
                }
                userGroups = table;
                return table;
            }
            public string GetUserGroupError() { return string.Empty; }
        }

        private sealed partial class UserGroupFilter
        {
            /// <summary>True for a user row whose login name, name or email is the value.</summary>
            public bool Matches(DataRow row)
            {
                foreach (DataColumn column in row.Table.Columns)
                {
                    if (string.Equals(Convert.ToString(row[column]), Value, StringComparison.OrdinalIgnoreCase)) return true;
                }
                return false;
            }
        }

        /// <summary>The unique id of the list item with this id.</summary>
        private string GetItemUniqueId(RemoteSiteModel.ExportContext list, string id)
        {
            using (Microsoft.SharePoint.Client.ClientContext context = new Microsoft.SharePoint.Client.ClientContext(list.GetWebUrl()))
            {
                context.Credentials = _credentials;
                Microsoft.SharePoint.Client.ListItem item = context.Web.Lists.GetById(list.GetId()).GetItemById(Convert.ToInt32(id));
                context.Load(item);
                context.ExecuteQuery();
                return Convert.ToString(item["UniqueId"]);
            }
        }

        /// <summary>The kinds of principal the permission rows list (users, groups).</summary>
        private string GetPermissibleEntities(bool users, bool groups, RemoteSiteModel.ExportContext list)
        {
            List<string> kinds = new List<string>();
            if (users) kinds.Add(Microsoft.SharePoint.Client.Utilities.PrincipalType.User.ToString());
            if (groups) kinds.Add(Microsoft.SharePoint.Client.Utilities.PrincipalType.SharePointGroup.ToString());
            return string.Join(";", kinds.ToArray());
        }

        /// <summary>The folder name an item's files go in: its title, cleaned of invalid characters.</summary>
        private string GetPhysicalFileFolderName(RemoteSiteModel.ExportItem item, RemoteObjectType objectType)
        {
            return SanitizeFileName(item.GetTitle());
        }

        /// <summary>Writes the members of the list's web's groups beside the metadata file.</summary>
        private void WriteMembershipFile(string metadataFileName)
        {
            string path = Path.Combine(_taskoptions.Metadata.MetadataFileExportPath, metadataFileName + "_members.xml");
            using (System.Xml.XmlTextWriter writer = new System.Xml.XmlTextWriter(path, System.Text.Encoding.UTF8))
            {
                writer.Formatting = System.Xml.Formatting.Indented;
                writer.WriteStartDocument();
                writer.WriteStartElement("Groups");
                using (Microsoft.SharePoint.Client.ClientContext context = new Microsoft.SharePoint.Client.ClientContext(currentList.GetWebUrl()))
                {
                    context.Credentials = _credentials;
                    Microsoft.SharePoint.Client.GroupCollection groups = context.Web.SiteGroups;
                    context.Load(groups);
                    context.ExecuteQuery();
                    foreach (Microsoft.SharePoint.Client.Group group in groups)
                    {
                        writer.WriteStartElement("Group");
                        writer.WriteAttributeString("Name", group.LoginName);
                        writer.WriteEndElement();
                    }
                }
                writer.WriteEndElement();
                writer.WriteEndDocument();
            }
        }

        /// <summary>Creates the folder of a document's own folder tree under the export folder.</summary>
        private void ExportFolderTree(RemoteSiteModel.DocumentRecord document, string processPath, string directoryPath, Guid mappingId)
        {
            if (!Directory.Exists(processPath)) Directory.CreateDirectory(processPath);
        }

        /// <summary>Records the item's row before its files are exported.</summary>
        private void ExportItemDetails(RemoteSiteModel.ExportItemInfo item, string destPath, string fileName, Guid webId)
        {
            AddOrUpdateItemRow(item.GetFullUrl(), destPath, 0, 0, 0, 0);
        }

        /// <summary>Creates the item's folder under the destination.</summary>
        private void ExportItemFile(RemoteSiteModel.ExportItemInfo item, bool isFolderObject, bool createTopLevelFolder, string destPath, string parentFolderName, ExportItemInfo itemInfo, ref bool applyFolderTime)
        {
            if (!_exportSettings.FileOptions.ExportPhysicalFile) return;
            string folder = isFolderObject ? Path.Combine(destPath, SanitizeFileName(item.GetName())) : destPath;
            if (!Directory.Exists(folder))
            {
                Directory.CreateDirectory(folder);
                applyFolderTime = true;
            }
        }

        /// <summary>Creates a folder entry's folder; the destination moves into it.</summary>
        private void ExportFolderEntry(bool isFolder, RemoteSiteModel.ListViewInfo view, ref string destPath, ExportItemInfo itemInfo, ref bool applyFolderTime)
        {
            if (isFolder && _exportSettings.FileOptions.ExportPhysicalFile && !Directory.Exists(destPath))
            {
                Directory.CreateDirectory(destPath);
                applyFolderTime = true;
            }
        }

        /// <summary>Exports the item's metadata row (its files go with the view's requests); false when it failed.</summary>
        private bool QueueExportRequests(RemoteSiteModel.ExportItemInfo item, bool result, bool isPageExport, bool createParentFolder, string fileName, string destPath, string parentFolderPath, RemoteSiteModel.ListViewInfo view, double fileSize, ExportItemInfo itemInfo)
        {
            try
            {
                AddOrUpdateItemRow(item.GetFullUrl(), destPath, 1, 1, 0, fileSize);
                return true;
            }
            catch (Exception ex)
            {
                Diagnostics.LogProvider.GetLogger().WriteToLog(GetType().Name, "QueueExportRequests", ex.Message);
                return false;
            }
        }

        private partial struct ExportItemInfo
        {
            /// <summary>The search condition the item was found with (empty outside a search).</summary>
            internal string SearchCondition;
        }

        private partial class FolderRequestPayload
        {
            private Guid _listGuid;
        }

        private partial class ItemExporter
        {
            private SiteConnection sourceContext;
        }

        private partial class FolderExportHandler
        {
            private Guid _listGuid;
            private string po;
        }
    }

    /// <summary>The users of a site as the value formatting looks them up.</summary>
    public class SiteUserGroup
    {
        public class UserGroupDataTable : DataTable, IEnumerable<UserGroupRow>
        {
            public IEnumerator<UserGroupRow> GetEnumerator()
            {
                foreach (DataRow row in Rows) yield return (UserGroupRow)row;
            }

            IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }

            public UserGroupDataTable()
            {
                TableName = "UserGroup";
                Columns.Add(StringTable.ReadStringAt1810Len4(), typeof(string));
                Columns.Add(StringTable.ReadStringAt33078Len18(), typeof(string));
                Columns.Add(StringTable.ReadText138(), typeof(string));
                Columns.Add(StringTable.ReadStringAt364Len8(), typeof(string));
            }

            protected override Type GetRowType() { return typeof(UserGroupRow); }
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new UserGroupRow(builder); }
        }

        public class UserGroupRow : DataRow
        {
            internal UserGroupRow(DataRowBuilder builder) : base(builder)
            {
            }
        }
    }

    /// <summary>A column value as the metadata file shows it: file links and user values resolved.</summary>
    public class FieldValueResolver
    {
        private readonly ValueReader reader = new ValueReader();

        public ValueReader GetValueReader() { return reader; }
        public ValueReader GetFormatter() { return reader; }

        public class ValueReader
        {
            private string author = string.Empty;
            private string editor = string.Empty;
            private string checkedOutTo = string.Empty;

            /// <summary>The url of a link value ("url, description"); an error text for a value that is no link.</summary>
            public string ResolveFileLink(string value, RemoteSiteModel.ExportContext list, ref string resolved, bool description)
            {
                if (string.IsNullOrEmpty(value)) return string.Empty;
                int comma = value.IndexOf(", ", StringComparison.Ordinal);
                resolved = comma < 0 ? value : (description ? value.Substring(comma + 2) : value.Substring(0, comma));
                return string.Empty;
            }

            /// <summary>The login names of a user value ("id;#name;#id;#name"), joined by ';'.</summary>
            public string ResolveUserValue(object item, FieldValueResolver resolver, string value, RemoteSiteModel.ExportContext list, ref string error)
            {
                if (string.IsNullOrEmpty(value)) return string.Empty;
                string[] parts = value.Split(new[] { ";#" }, StringSplitOptions.None);
                List<string> names = new List<string>();
                for (int i = 1; i < parts.Length; i += 2) names.Add(list.GetConnection().ResolveUserName(parts[i], UserNameQueryType.AccountName));
                string result = names.Count == 0 ? value : ";" + string.Join(";", names.ToArray());
                author = editor = checkedOutTo = result;
                return result;
            }

            public string ResolveValue(string siteUrl, FieldValueResolver resolver, string value, RemoteSiteModel.ExportContext list, ref string original)
            {
                // Its one caller picks it by a hidden type name (ReadText134), so what it must resolve can't be told.
                original = value;
                return value;
            }

            public string GetAuthor() { return author; }
            public string GetEditor() { return editor; }
            public string GetCheckedOutTo() { return checkedOutTo; }
        }
    }

    internal partial interface IArchiveWriter
    {
        /// <summary>The path a version (or the current document where none) is written to under the destination.</summary>
        string PrepareExport(string absoluteDestinationPath, RemoteSiteModel.DocumentRecord sourceFileInstance, RemoteSiteModel.ExportFileVersion version, bool createVersionFolder);
    }
}

namespace ListExport
{
    public partial class ListExporter
    {
        // The outcome of one metadata entry, set by the metadata writers before they call TrackMetadata.
        private string metadataActionName = string.Empty;
        private int metadataActionResult;
        private string metadataColumnName = string.Empty;
        private string metadataRemarks = string.Empty;

        public string ActionName { set { metadataActionName = value; } }
        public int ActionResult { set { metadataActionResult = value; } }
        public string ColumnName { set { metadataColumnName = value; } }
        public string MetadataRemarks { set { metadataRemarks = value; } }
        /// <summary>The insert statement of the Access metadata writer.</summary>
        public string InsertQuery { get; set; }

        internal partial class ExportStateTracker
        {
            /// <summary>Exports the search hit at this url, keeping it as the last one exported.</summary>
            public void ExportSearchResult(string fileUrl)
            {
                this.lastSearchResultUrl = fileUrl;
                new SearchResultExporter(this.trackerExporter).ExportSearchResult(fileUrl);
            }
        }
    }
}
