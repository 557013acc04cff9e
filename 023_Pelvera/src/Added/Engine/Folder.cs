// The engine's destination folder (TaskRunnerCore.5/.15, TaskRunnerCore_2): a folder of the destination list over the
// client library's folder and its list item (in this build the CSOM stand-in). Missing from the first commit.
using System;
using System.Collections.Generic;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class Folder : IDisposable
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
            Properties = new FolderProperties(this);
        }

        /// <summary>The local path of the source folder this destination folder is filled from.</summary>
        public string SourcePath { get; set; }
        public string RelativeUrl { get { return _serverRelativeUrl; } }
        public FolderProperties Properties { get; private set; }

        private Csom.Folder Load()
        {
            if (_folder == null)
            {
                _folder = _context.Web.GetFolderByServerRelativeUrl(_serverRelativeUrl);
                _context.Load(_folder);
                _context.ExecuteQuery();
            }
            return _folder;
        }

        private Csom.ListItem Item { get { return Load().ListItemAllFields; } }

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
        public void ResetStatus() { _exists = null; _folder = null; }

        public string Name { get { return Load().Name; } }
        public DateTime CreatedTime { get { return Load().TimeCreated; } }
        public DateTime ModifiedTime { get { return Load().TimeLastModified; } }
        public Dictionary<string, object> FieldValues { get { return Item.FieldValues; } }
        public string ContentTypeName { get { return Convert.ToString(Value("ContentType")); } }
        public string ApprovalStatus { get { return Convert.ToString(Value("_ModerationStatus")); } }
        public object CreatedBy { get { return Value("Author"); } }
        public object ModifiedBy { get { return Value("Editor"); } }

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
        public string BaseUrl()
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

        /// <summary>The list item (file or folder) named in this folder, or null.</summary>
        public object GetListItem(string name, ref Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType objectType, Pelvera.SharePoint.Remoting.SPViewScope scope)
        {
            Folder sub = GetFolderAt(name);
            if (sub.IsFolder())
            {
                objectType = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.Folder;
                return sub;
            }
            return null;
        }

        public void SetFieldValue(string internalName, object value) { Item[internalName] = value; }
        public void SetSoapFieldValue(string internalName, string value) { Item[internalName] = value; }
        public void ResetUserField(string internalName) { Item[internalName] = null; }

        /// <summary>Writes a date column's value as a local (not UTC) time.</summary>
        public void SetDateTimeKind(string internalName, DateTimeKind kind)
        {
            object value = Item[internalName];
            if (value is DateTime)
            {
                Item[internalName] = DateTime.SpecifyKind((DateTime)value, kind);
            }
        }

        public bool Update(ref string error)
        {
            try
            {
                Item.Update();
                _context.ExecuteQuery();
                return true;
            }
            catch (Exception ex)
            {
                error = ex.Message;
                return false;
            }
        }

        public bool DeleteFolder()
        {
            Load().DeleteObject();
            _context.ExecuteQuery();
            ResetStatus();
            return true;
        }

        public void Dispose() { _folder = null; }

        /// <summary>The folder's column values that the engine stages before Update.</summary>
        public class FolderProperties
        {
            private readonly Folder _owner;
            internal FolderProperties(Folder owner) { _owner = owner; }

            internal void AddPropertyValue(Field field, object value)
            {
                _owner.SetFieldValue(field.InternalName, value);
            }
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
