// The engine's destination folder (TaskRunnerCore.MetadataRuleChecks/.ProcessFoldersAndItems/.Formulas/.FolderUsersAndContentType/.RequestHandlers, TaskRunnerCore.FolderMetadata, TaskRunner.Core,
// TaskRunner.Sharepoint.Core): one folder of the destination list under the names its partials give it – Folder,
// ListFolder, SPFolderItem, ClientSafeSPFolder, SPTargetFolder and IDListFolder (the project file aliases those names to
// this class) – over the client library's folder and its list item (in this build the CSOM stand-in). Missing from the
// first commit.
using System;
using System.Collections.Generic;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class Folder : Pelvera.Dockit.AllList.Updating.ListManagement.ListItem, Pelvera.DMS.AllList.IDListFolder
    {
        private Csom.Folder _folder;
        private readonly Csom.ClientContext _context;
        private readonly string _serverRelativeUrl;
        private readonly string _webUrl;
        private bool? _exists;

        public Folder(Csom.ClientContext context, string webUrl, string serverRelativeUrl)
        {
            _context = context;
            _webUrl = (webUrl ?? string.Empty).TrimEnd('/');
            _serverRelativeUrl = (serverRelativeUrl ?? string.Empty).TrimEnd('/');
        }

        public string RelativeUrl { get { return _serverRelativeUrl; } }
        /// <summary>The folder's absolute URL (the names ClientSafeSPFolder and SPFolderItem read it by).</summary>
        public string Url { get { return BaseUrl(); } }
        public string ChannelFolderUrl { get { return BaseUrl(); } }
        /// <summary>The folder's server-relative URL, as the system-data updater takes it (SPTargetFolder).</summary>
        public string SharePointFolder { get { return _serverRelativeUrl; } }
        /// <summary>True when the folder's system values are to be written after the import.</summary>
        public bool IsImportRequired { get; set; }

        /// <summary>The list and the web that hold the folder (IDListFolder).</summary>
        public Pelvera.DMS.AllList.DListInfo DList
        {
            get
            {
                Csom.List list = Load().ListItemAllFields.ParentList;
                _context.Load(list);
                _context.ExecuteQuery();
                return new Pelvera.DMS.AllList.DListInfo { Guid = list.Id, ItemCount = list.ItemCount };
            }
        }

        public Pelvera.DMS.AllList.DListWebInfo DListWeb { get { return new Pelvera.DMS.AllList.DListWebInfo { Url = _webUrl }; } }

        private Csom.Folder Load()
        {
            if (_folder == null)
            {
                _folder = _context.Web.GetFolderByServerRelativeUrl(_serverRelativeUrl);
                _context.Load(_folder);
                _context.ExecuteQuery();
                Attach(_folder.ListItemAllFields);
            }
            return _folder;
        }

        protected override Csom.ListItem ClientItem { get { return Load().ListItemAllFields; } }

        public bool IsFolder()
        {
            if (!_exists.HasValue)
            {
                try { _exists = Load().Exists; }
                catch (Exception) { _exists = false; _folder = null; }
            }
            return _exists.Value;
        }

        public bool Exists { get { return IsFolder(); } }
        public bool IsValid() { return IsFolder(); }
        public override void ResetStatus() { _exists = null; _folder = null; }

        public string Name { get { return Load().Name; } }
        public DateTime CreatedTime { get { return Load().TimeCreated; } }
        public DateTime ModifiedTime { get { return Load().TimeLastModified; } }
        public Dictionary<string, object> FieldValues { get { return ClientItem.FieldValues; } }
        public string ContentTypeName { get { return Convert.ToString(Value("ContentType")); } }
        public string ApprovalStatus { get { return Convert.ToString(Value("_ModerationStatus")); } }
        public new object CreatedBy { get { return Value("Author"); } }
        public new object ModifiedBy { get { return Value("Editor"); } }

        private object Value(string name)
        {
            object value;
            return FieldValues.TryGetValue(name, out value) ? value : null;
        }

        public string GetModifiedBy()
        {
            Csom.FieldUserValue user = ModifiedBy as Csom.FieldUserValue;
            return user != null ? user.LookupValue : Convert.ToString(ModifiedBy);
        }

        public bool HasUniqueId() { return Load().UniqueId != Guid.Empty; }

        /// <summary>The folder's absolute URL.</summary>
        public override string BaseUrl()
        {
            Uri web = new Uri(_webUrl + "/");
            return web.GetLeftPart(UriPartial.Authority) + _serverRelativeUrl;
        }

        public FolderWeb GetWeb() { return new FolderWeb(_webUrl); }

        /// <summary>Creates the folder (its parent must exist); name empty creates this folder itself.</summary>
        public bool AddFolder(string name)
        {
            string parent = _serverRelativeUrl.Substring(0, Math.Max(0, _serverRelativeUrl.LastIndexOf('/')));
            string url = string.IsNullOrEmpty(name) ? _serverRelativeUrl : _serverRelativeUrl + "/" + name;
            Csom.Folder parentFolder = _context.Web.GetFolderByServerRelativeUrl(string.IsNullOrEmpty(name) ? parent : _serverRelativeUrl);
            parentFolder.Folders.Add(url);
            _context.ExecuteQuery();
            ResetStatus();
            return true;
        }

        /// <summary>The sub folder at the given relative path.</summary>
        public Folder GetFolderAt(string relativePath)
        {
            return new Folder(_context, _webUrl, _serverRelativeUrl + "/" + (relativePath ?? string.Empty).Trim('/'));
        }

        /// <summary>A new list item in this folder (CreateNewListItem, TaskRunnerCore.ProcessFoldersAndItems): Update adds it to the list.</summary>
        public Pelvera.Dockit.AllList.Updating.ListManagement.ListItem GetFolderAt()
        {
            Csom.List list = Load().ListItemAllFields.ParentList;
            Csom.ListItem item = list.AddItem(new Csom.ListItemCreationInformation { FolderUrl = _serverRelativeUrl });
            return new Pelvera.Dockit.AllList.Updating.ListManagement.ListItem(item) { IsNew = true };
        }

        /// <summary>The list item (file or folder) named in this folder, or that the CAML query (TaskRunnerCore.ProcessFoldersAndItems: a
        /// &lt;Where&gt; on the reference column) finds in it (in its subfolders too for a recursive scope); null when none.</summary>
        public object GetListItem(string name, ref Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType objectType, Pelvera.SharePoint.Remoting.SPViewScope scope)
        {
            if (!string.IsNullOrEmpty(name) && name.TrimStart().StartsWith("<", StringComparison.Ordinal))
            {
                Csom.List list = Load().ListItemAllFields.ParentList;
                string view = scope == Pelvera.SharePoint.Remoting.SPViewScope.Recursive || scope == Pelvera.SharePoint.Remoting.SPViewScope.RecursiveAll
                    ? "<View Scope='RecursiveAll'><Query>" + name + "</Query></View>" : "<View><Query>" + name + "</Query></View>";
                Csom.ListItemCollection found = list.GetItems(new Csom.CamlQuery { FolderServerRelativeUrl = _serverRelativeUrl, ViewXml = view });
                _context.Load(found);
                _context.ExecuteQuery();
                foreach (Csom.ListItem item in found)
                {
                    if (Convert.ToString(item["FSObjType"]) == "1")
                    {
                        objectType = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.Folder;
                        return new Folder(_context, _webUrl, Convert.ToString(item["FileRef"]));
                    }
                    objectType = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.ListItem;
                    return new Pelvera.Dockit.AllList.Updating.ListManagement.ListItem(item);
                }
                return null;
            }
            Folder sub = GetFolderAt(name);
            if (sub.IsFolder())
            {
                objectType = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.Folder;
                return sub;
            }
            return null;
        }

        public void SetSoapFieldValue(string internalName, string value) { SetValue(internalName, value); }
        public void ResetUserField(string internalName) { SetValue(internalName, null); }

        public bool DeleteFolder()
        {
            Load().DeleteObject();
            _context.ExecuteQuery();
            ResetStatus();
            return true;
        }

        public void Dispose() { _folder = null; }

        /// <summary>The folder as the remote object model's folder (TaskRunnerCore.FolderMetadataValues's folder setters take it).</summary>
        public static implicit operator Pelvera.DocKIT.AllList.Updating.RemoteFolder(Folder folder)
        {
            if (folder == null)
            {
                return null;
            }
            return folder.OpenRemoteList().GetFolder(folder._serverRelativeUrl);
        }

        /// <summary>The list that holds the folder, opened in the remote object model.</summary>
        internal Pelvera.DocKIT.AllList.Updating.RemoteList OpenRemoteList()
        {
            Csom.List list = Load().ListItemAllFields.ParentList;
            Csom.Folder root = list.RootFolder;
            _context.Load(root);
            _context.ExecuteQuery();
            return Pelvera.DocKIT.AllList.Updating.RemoteList.Open(_webUrl, root.ServerRelativeUrl, _context.Credentials);
        }

        /// <summary>The web that holds the folder.</summary>
        public class FolderWeb
        {
            private readonly string _url;
            internal FolderWeb(string url) { _url = url; }
            public string WebUrl() { return _url; }
        }
    }
}
