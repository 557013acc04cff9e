// The engine's list items and their column values (TaskRunnerCore.2/.5/.10/.11/.12/.14, TaskRunner.Core,
// TaskRunner.Sharepoint.Core name them ListItem, ListFolder, Item, AllListManager.ListItem, DrabedorList,
// SharePointFolder, SPFolderItem, SPRemoteObject, SPFileItemProperties, SPTargetFolder): an item of the destination
// list over the client library's list item (in this build the CSOM stand-in). Missing from the first commit.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.Dockit.AllList.Updating.ListManagement
{
    /// <summary>A list item of the destination list: its column values, written back by Update.</summary>
    public class ListItem
    {
        private Csom.ListItem _item;
        private readonly Hashtable _properties = new Hashtable(StringComparer.OrdinalIgnoreCase);

        public ListItem()
        {
        }

        public ListItem(Csom.ListItem item)
        {
            Attach(item);
        }

        /// <summary>Joins the item to the client library's item that holds it on the server.</summary>
        public void Attach(Csom.ListItem item)
        {
            _item = item;
            _properties.Clear();
            if (item != null)
            {
                foreach (KeyValuePair<string, object> pair in item.FieldValues)
                {
                    _properties[pair.Key] = pair.Value;
                }
            }
        }

        protected Csom.ListItem ClientItem { get { return _item; } }

        public int ID { get { return _item != null ? _item.Id : Convert.ToInt32(_properties["ID"] ?? 0); } }
        /// <summary>The column values by internal name.</summary>
        public Hashtable Properties { get { return _properties; } }
        public object ParentList { get { return _item != null ? _item.ParentList : null; } }
        public object GetParentList() { return ParentList; }

        public object GetValue(string internalName) { return _properties[internalName]; }

        public bool SetValue(string internalName, object value)
        {
            _properties[internalName] = value;
            return true;
        }

        public void SetFieldValue(string internalName, object value) { SetValue(internalName, value); }

        /// <summary>Marks a date column's value as local, UTC or unspecified time.</summary>
        public void SetDateTimeKind(string internalName, DateTimeKind kind)
        {
            object value = _properties[internalName];
            if (value is DateTime)
            {
                _properties[internalName] = DateTime.SpecifyKind((DateTime)value, kind);
            }
            else if (value is string)
            {
                DateTime parsed;
                if (DateTime.TryParse((string)value, out parsed))
                {
                    _properties[internalName] = DateTime.SpecifyKind(parsed, kind);
                }
            }
        }

        public void SetFieldDateTimeKind(string internalName) { SetDateTimeKind(internalName, DateTimeKind.Utc); }
        public void SetFieldDateTimeKind(string internalName, DateTimeKind kind) { SetDateTimeKind(internalName, kind); }

        public bool IsItem() { return _item == null || _item.FileSystemObjectType != Csom.FileSystemObjectType.Folder; }
        public bool IsExistingItem() { return _item != null; }
        public string VersionNo() { return Convert.ToString(_properties["_UIVersionString"]); }

        /// <summary>The item's absolute URL.</summary>
        public string BaseUrl()
        {
            string fileRef = Convert.ToString(_properties["FileRef"]);
            if (_item == null || string.IsNullOrEmpty(fileRef))
            {
                return fileRef;
            }
            return new Uri(new Uri(_item.Context.Url), fileRef).AbsoluteUri;
        }

        public string GetReferenceDataForLogging() { return BaseUrl(); }
        public string GetListItemIdentity() { return ID + ";" + BaseUrl(); }

        /// <summary>Writes the staged column values to the server.</summary>
        public bool Update()
        {
            if (_item == null)
            {
                return false;
            }
            foreach (DictionaryEntry entry in _properties)
            {
                _item[(string)entry.Key] = entry.Value;
            }
            _item.Update();
            _item.Context.ExecuteQuery();
            return true;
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
            if (_item == null)
            {
                return false;
            }
            _item.DeleteObject();
            _item.Context.ExecuteQuery();
            _item = null;
            return true;
        }

        public void ResetStatus()
        {
            Attach(_item);
        }
    }

    /// <summary>A folder item of the destination list (TaskRunnerCore.2 reads its column values).</summary>
    public class ListFolder : ListItem
    {
        public ListFolder() { }
        public ListFolder(Csom.ListItem item) : base(item) { }
    }
}

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    using Pelvera.Dockit.AllList.Updating.ListManagement;

    /// <summary>A list item of the destination list whose columns TaskRunnerCore.11 sets.</summary>
    public class Item : ListItem
    {
        private bool _versionSuppressed;

        public Item() { }
        public Item(Csom.ListItem item) : base(item) { }

        internal void SetFieldValue(SPMField field, object value) { SetValue(field.GetTargetFieldName(), value); }

        /// <summary>With suppression on, Update overwrites the current version instead of adding one.</summary>
        public void SetSPMetadataVersionMode(bool suppressVersion) { _versionSuppressed = suppressVersion; }
        public void ResetSPMetadataVersionMode() { _versionSuppressed = false; }

        public new bool Update()
        {
            if (!_versionSuppressed || ClientItem == null)
            {
                return base.Update();
            }
            foreach (DictionaryEntry entry in Properties)
            {
                ClientItem[(string)entry.Key] = entry.Value;
            }
            ClientItem.UpdateOverwriteVersion();
            ClientItem.Context.ExecuteQuery();
            return true;
        }
    }

    /// <summary>An item whose dates and columns TaskRunnerCore.12 sets from the source file.</summary>
    public class DrabedorList : ListItem
    {
        public DrabedorList() { }
        public DrabedorList(Csom.ListItem item) : base(item) { }

        /// <summary>The source file the item is filled from (its dates become the item's system dates).</summary>
        public string SourcePath { get; set; }

        public DateTime GetSourceCreatedDateTime() { return File.GetCreationTimeUtc(SourcePath); }
        public DateTime GetSourceLastModifiedDateTime() { return File.GetLastWriteTimeUtc(SourcePath); }

        internal void SetFieldValue(Field field, object value) { SetValue(field.InternalName, value); }

        public ItemWebService GetWebService() { return new ItemWebService(ClientItem); }

        /// <summary>The web that holds the item, as far as the engine asks it.</summary>
        public class ItemWebService
        {
            private readonly Csom.ListItem _item;
            internal ItemWebService(Csom.ListItem item) { _item = item; }

            /// <summary>Created/Modified may be written when the item is on a server (the client library writes them).</summary>
            public bool CanSetSystemDates() { return _item != null; }
        }
    }

    /// <summary>The engine's list objects under the names the upload partial (TaskRunnerCore.10) gives them.</summary>
    internal static class AllListManager
    {
        /// <summary>A list item or document that the upload fills and checks in.</summary>
        public class ListItem : Pelvera.Dockit.AllList.Updating.ListManagement.ListItem
        {
            private bool _inTransaction;

            public ListItem() { }
            public ListItem(Csom.ListItem item) : base(item) { }

            public bool HasUniqueRoleAssignments() { return ClientItem != null && ClientItem.HasUniqueRoleAssignments; }

            public void ResetRoleInheritance()
            {
                ClientItem.ResetRoleInheritance();
                ClientItem.Context.ExecuteQuery();
            }

            public bool IsContentApprovalEnabled()
            {
                return ClientItem != null && ClientItem.ParentList.EnableModeration;
            }

            public object GetBaseObject() { return GetValue("_UIVersionString"); }

            /// <summary>The server's version family (the client library answers for SharePoint 2013 and later).</summary>
            public Pelvera.SharePoint.Remoting.SPVersionFamily GetServiceVersionFamily() { return Pelvera.SharePoint.Remoting.SPVersionFamily.SharePoint2013; }
            public Pelvera.SharePoint.Remoting.SPVersionFamily GetDataModelInterfaceVersionFamily() { return GetServiceVersionFamily(); }

            /// <summary>Starts collecting changes; CommitChanges writes them in one update.</summary>
            public bool StartTransaction(bool keepTransaction)
            {
                _inTransaction = keepTransaction;
                return _inTransaction;
            }

            public void CommitChanges()
            {
                _inTransaction = false;
                Update();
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
        }

        /// <summary>A column of the list as the upload checks mandatory values.</summary>
        public class Field : Pelvera.Dockit.AllList.Updating.ProcessManagement.Field
        {
            public string type { get { return TypeAsString; } }
        }
    }
}
