// The engine's list item (TaskRunnerCore.MetadataRuleChecks/.ProcessFoldersAndItems/.ItemMetadataAndAttachments/.ItemMetadataValues/.ItemFunctionValuesAndDates, TaskRunner.Sharepoint.Core): one item of the destination
// list under the names its partials give it – ListManagement.ListItem, Item, DrabedorList, AllListManager.ListItem and
// SPFileItemProperties (the project file aliases those names to this class) – over the client library's list item (in
// this build the CSOM stand-in), or over the remote object model's folder that TaskRunnerCore.FolderMetadataValues hands on. Missing from
// the first commit.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.AllList.Updating.ListManagement
{
    /// <summary>A list item of the destination list: its column values, staged and written back by Update.</summary>
    public partial class ListItem
    {
        private Csom.ListItem _item;
        private Pelvera.DocKIT.AllList.Updating.RemoteFolder _remoteFolder;
        private readonly ItemProperties _properties;
        private bool _versionSuppressed;
        /// <summary>Made by Folder.GetFolderAt for a reference that names no item: not in the list until Update.</summary>
        internal bool IsNew;

        public ListItem()
        {
            _properties = new ItemProperties(this);
        }

        public ListItem(Csom.ListItem item) : this()
        {
            Attach(item);
        }

        /// <summary>The remote object model's folder as the engine's item (TaskRunnerCore.FolderMetadataValues hands it to .ItemMetadataValues's setters): the
        /// values set on the item are the folder's metadata, and Update writes them.</summary>
        public static implicit operator ListItem(Pelvera.DocKIT.AllList.Updating.RemoteFolder folder)
        {
            if (folder == null)
            {
                return null;
            }
            ListItem item = new ListItem();
            item._remoteFolder = folder;
            foreach (KeyValuePair<string, string> pair in folder.Metadata)
            {
                item._properties[pair.Key] = pair.Value;
            }
            return item;
        }

        /// <summary>The item as the remote object model's item (TaskRunnerCore.TaxonomyAndReferenceQuery's taxonomy setter takes it): the folder's own
        /// item for a remote folder, else the list's item with this item's id.</summary>
        public static implicit operator Pelvera.DocKIT.AllList.Updating.RemoteItem(ListItem item)
        {
            if (item == null)
            {
                return null;
            }
            if (item._remoteFolder != null)
            {
                return item._remoteFolder.GetFolderItem();
            }
            Csom.ListItem clientItem = item.ClientItem;
            Csom.List list = clientItem.ParentList;
            Csom.Folder root = list.RootFolder;
            clientItem.Context.Load(root);
            clientItem.Context.ExecuteQuery();
            return Pelvera.DocKIT.AllList.Updating.RemoteList.Open(clientItem.Context.Url, root.ServerRelativeUrl, clientItem.Context.Credentials).GetItemById(clientItem.Id);
        }

        /// <summary>New for an item not yet in the list, Update for one that stands.</summary>
        public Pelvera.Dockit.AllList.Updating.Model.TaskExecuteType TaskExecuteType
        {
            get { return IsExistingItem() ? Pelvera.Dockit.AllList.Updating.Model.TaskExecuteType.Update : Pelvera.Dockit.AllList.Updating.Model.TaskExecuteType.New; }
        }

        /// <summary>The user id of the item's last editor (0 when none is known).</summary>
        public int ModifiedById
        {
            get
            {
                Csom.FieldUserValue editor = _properties["Editor"] as Csom.FieldUserValue;
                return editor != null ? editor.LookupId : Convert.ToInt32(_properties["EditorId"] ?? 0);
            }
        }

        // The item's own values as TaskRunnerCore.CamlCriteriaAndItemInfo (GatherDestinationListItemInformation) reads them.
        public bool IsDocumentList { get { return ClientItem != null && ClientItem.ParentList.BaseType == Csom.BaseType.DocumentLibrary; } }
        public DateTime CreatedDateTime { get { return Convert.ToDateTime(_properties["Created"] ?? DateTime.MinValue); } }
        public DateTime LastModifiedDateTime { get { return Convert.ToDateTime(_properties["Modified"] ?? DateTime.MinValue); } }
        public string LeafRefName { get { return Convert.ToString(_properties["FileLeafRef"]); } }
        public string ContentType { get { return Convert.ToString(_properties["ContentType"]); } }
        public string ContentApprovalStatus { get { return Convert.ToString(_properties["_ModerationStatus"]); } }
        public string CreatedBy { get { return UserName("Author"); } }
        public string ModifiedBy { get { return UserName("Editor"); } }

        private string UserName(string internalName)
        {
            Csom.FieldUserValue user = _properties[internalName] as Csom.FieldUserValue;
            return user != null ? user.LookupValue : Convert.ToString(_properties[internalName]);
        }

        /// <summary>Stages the column's value (a user column takes the user's id).</summary>
        internal void AssignValue(Pelvera.SharePoint.Remoting.Field field, object value)
        {
            SetValue(field.InternalName, value);
        }

        /// <summary>Joins the item to the client library's item that holds it on the server and reads its values.</summary>
        public void Attach(Csom.ListItem item)
        {
            _item = item;
            _properties.Clear();
            _properties.Changed.Clear();
            if (item != null)
            {
                foreach (KeyValuePair<string, object> pair in item.FieldValues)
                {
                    _properties[pair.Key] = pair.Value;
                }
            }
        }

        protected virtual Csom.ListItem ClientItem { get { return _item; } }
        internal Csom.ListItem GetClientItem() { return ClientItem; }

        public int ID { get { return ClientItem != null ? ClientItem.Id : Convert.ToInt32(_properties["ID"] ?? 0); } }
        /// <summary>The column values by internal name.</summary>
        public ItemProperties Properties { get { return _properties; } }
        public Csom.List ParentList { get { return ClientItem != null ? ClientItem.ParentList : null; } }
        public Csom.List GetParentList() { return ParentList; }

        /// <summary>The source file the item is filled from (its dates become the item's system dates).</summary>
        public string SourcePath { get; set; }

        public object GetValue(string internalName) { return _properties[internalName]; }

        public bool SetValue(string internalName, object value)
        {
            _properties[internalName] = value;
            _properties.Changed.Add(internalName);
            if (_remoteFolder != null)
            {
                _remoteFolder.SetFieldValue(internalName, value == null ? null : Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture));
            }
            return true;
        }

        public virtual void SetFieldValue(string internalName, object value) { SetValue(internalName, value); }
        internal void SetFieldValue(Field field, object value) { SetValue(field.GetTargetFieldName(), value); }

        /// <summary>Marks a date column's value as local, UTC or unspecified time.</summary>
        public void SetDateTimeKind(string internalName, DateTimeKind kind)
        {
            object value = _properties[internalName];
            DateTime parsed;
            if (value is DateTime)
            {
                SetValue(internalName, DateTime.SpecifyKind((DateTime)value, kind));
            }
            else if (value is string && DateTime.TryParse((string)value, out parsed))
            {
                SetValue(internalName, DateTime.SpecifyKind(parsed, kind));
            }
        }

        public void SetFieldDateTimeKind(string internalName) { SetDateTimeKind(internalName, DateTimeKind.Utc); }
        public void SetFieldDateTimeKind(string internalName, DateTimeKind kind) { SetDateTimeKind(internalName, kind); }

        /// <summary>True for an item the list holds (not a folder); the new item that a row creates (no ID yet) is none.</summary>
        public bool IsItem() { return ClientItem != null && _properties["ID"] != null && ClientItem.FileSystemObjectType != Csom.FileSystemObjectType.Folder; }
        public bool IsExistingItem() { return ClientItem != null || (_remoteFolder != null && _remoteFolder.ExistsInDestination()); }
        public string VersionNo() { return Convert.ToString(_properties["_UIVersionString"]); }
        public object GetBaseObject() { return VersionNo(); }

        /// <summary>The item's absolute URL.</summary>
        public virtual string BaseUrl()
        {
            string fileRef = Convert.ToString(_properties["FileRef"]);
            if (ClientItem == null || string.IsNullOrEmpty(fileRef))
            {
                return fileRef;
            }
            return new Uri(new Uri(ClientItem.Context.Url), fileRef).AbsoluteUri;
        }

        public string GetReferenceDataForLogging() { return BaseUrl(); }
        public string GetListItemIdentity() { return ID + ";" + BaseUrl(); }

        public DateTime GetSourceCreatedDateTime() { return File.GetCreationTimeUtc(SourcePath); }
        public DateTime GetSourceLastModifiedDateTime() { return File.GetLastWriteTimeUtc(SourcePath); }
        public ItemWebService GetWebService() { return new ItemWebService(ClientItem); }

        public bool HasUniqueRoleAssignments() { return ClientItem != null && ClientItem.HasUniqueRoleAssignments; }

        public void ResetRoleInheritance()
        {
            ClientItem.ResetRoleInheritance();
            ClientItem.Context.ExecuteQuery();
        }

        public bool IsContentApprovalEnabled() { return ClientItem != null && ClientItem.ParentList.EnableModeration; }

        /// <summary>The server's version family (the client library answers for SharePoint 2013 and later).</summary>
        public Pelvera.SharePoint.Remoting.SPVersionFamily GetServiceVersionFamily() { return Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2013; }
        public Pelvera.SharePoint.Remoting.SPVersionFamily GetDataModelInterfaceVersionFamily() { return GetServiceVersionFamily(); }

        /// <summary>With suppression on, Update overwrites the current version instead of adding one.</summary>
        public void SetSPMetadataVersionMode(bool suppressVersion) { _versionSuppressed = suppressVersion; }
        public void ResetSPMetadataVersionMode() { _versionSuppressed = false; }

        /// <summary>Staged changes are written by CommitChanges (the client library sends them in one update).</summary>
        public bool StartTransaction(bool keepTransaction) { return keepTransaction; }
        public void CommitChanges() { Update(); }

        /// <summary>Writes the staged column values to the server.</summary>
        public bool Update()
        {
            Csom.ListItem item = ClientItem;
            if (item == null)
            {
                string message = null;
                return _remoteFolder != null && _remoteFolder.SetMetadata(ref message);
            }
            foreach (string name in _properties.Changed)
            {
                item[name] = ToClientValue(_properties[name]);
            }
            if (_versionSuppressed)
            {
                item.UpdateOverwriteVersion();
            }
            else
            {
                item.Update();
            }
            item.Context.ExecuteQuery();
            _properties.Changed.Clear();
            IsNew = false;
            return true;
        }

        /// <summary>A managed metadata value as TaskRunnerCore.TaxonomyAndReferenceQuery compiles it ("wssid;#label/term id") as the term's value;
        /// any other value as it is.</summary>
        private static object ToClientValue(object value)
        {
            string text = value as string;
            if (text == null)
            {
                return value;
            }
            int hash = text.IndexOf(";#", StringComparison.Ordinal);
            int slash = text.LastIndexOf('/');
            int wssId;
            Guid termId;
            if (hash > 0 && slash > hash && int.TryParse(text.Substring(0, hash), out wssId) && Guid.TryParse(text.Substring(slash + 1), out termId))
            {
                return new Csom.Taxonomy.TaxonomyFieldValue { WssId = wssId, Label = text.Substring(hash + 2, slash - hash - 2), TermGuid = termId.ToString() };
            }
            return value;
        }

        public bool Update(ref string error)
        {
            try
            {
                return Update();
            }
            catch (Exception ex)
            {
                error = ex.Message;
                return false;
            }
        }

        public bool DeleteListItem()
        {
            Csom.ListItem item = ClientItem;
            if (item == null)
            {
                return false;
            }
            item.DeleteObject();
            item.Context.ExecuteQuery();
            _item = null;
            // A new item stands for no item of the list: the delete drops it and fails (TaskRunnerCore.ProcessFoldersAndItems logs -800).
            return !IsNew;
        }

        public virtual void ResetStatus()
        {
            Attach(ClientItem);
        }

        /// <summary>Adds the file as an attachment of the item; empty when done, else the error.</summary>
        public string CheckIn(string fileName, Stream content)
        {
            try
            {
                Csom.AttachmentCreationInformation info = new Csom.AttachmentCreationInformation();
                info.FileName = fileName;
                info.ContentStream = content;
                ClientItem.AttachmentFiles.Add(info);
                ClientItem.Context.ExecuteQuery();
                return string.Empty;
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        /// <summary>The column values of an item; what is set through SetValue or AddPropertyValue is written by Update.</summary>
        public class ItemProperties : Hashtable
        {
            private readonly ListItem _owner;

            internal ItemProperties(ListItem owner) : base(StringComparer.OrdinalIgnoreCase)
            {
                _owner = owner;
                Changed = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            }

            internal HashSet<string> Changed { get; private set; }

            internal void AddPropertyValue(Field field, object value)
            {
                _owner.SetValue(field.InternalName, value);
            }
        }

        /// <summary>The web that holds the item, as far as the engine asks it.</summary>
        public class ItemWebService
        {
            private readonly Csom.ListItem _item;
            internal ItemWebService(Csom.ListItem item) { _item = item; }

            /// <summary>Created/Modified may be written when the item is on a server (the client library writes them).</summary>
            public bool CanSetSystemDates() { return _item != null; }
        }
    }
}
