// Stand-in for SharePoint's server object model: lists, items, fields, views and content types over the client
// stand-in's store (the list's _list.json: Fields as schema XML, Views, ContentTypes, Items with Values).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace Microsoft.SharePoint
{
    public enum SPListTemplateType
    {
        InvalidType = -1, NoListTemplate = 0, GenericList = 100, DocumentLibrary = 101, Survey = 102, Links = 103, Announcements = 104,
        Contacts = 105, Events = 106, Tasks = 107, DiscussionBoard = 108, PictureLibrary = 109, DataSources = 110, WebTemplateCatalog = 111,
        UserInformation = 112, WebPartCatalog = 113, ListTemplateCatalog = 114, XMLForm = 115, MasterPageCatalog = 116, NoCodeWorkflows = 117,
        WorkflowProcess = 118, WebPageLibrary = 119, CustomGrid = 120, DataConnectionLibrary = 130, WorkflowHistory = 140, GanttTasks = 150,
        Meetings = 200, Agenda = 201, MeetingUser = 202, Decision = 204, MeetingObjective = 207, TextBox = 210, ThingsToBring = 211,
        HomePageLibrary = 212, Posts = 301, Comments = 302, Categories = 303, IssueTracking = 1100, AdminTasks = 1200
    }

    public enum SPBaseType { UnspecifiedBaseType = -1, GenericList = 0, DocumentLibrary = 1, Unused = 2, DiscussionBoard = 3, Survey = 4, Issue = 5 }
    public enum SPModerationStatusType { Approved = 0, Denied = 1, Pending = 2, Draft = 3, Scheduled = 4 }
    public enum SPFileSystemObjectType { Invalid = -1, File = 0, Folder = 1, Web = 2 }
    public enum SPCheckinType { MinorCheckIn = 0, MajorCheckIn = 1, OverwriteCheckIn = 2 }
    public enum SPViewScope { Default = 0, Recursive = 1, RecursiveAll = 2, FilesOnly = 3 }
    [Flags] public enum SPAddFieldOptions { Default = 0, AddToDefaultContentType = 1, AddToNoContentType = 2, AddToAllContentTypes = 4, AddFieldInternalNameHint = 8, AddFieldToDefaultView = 16, AddFieldCheckDisplayName = 32 }
    public enum SPFieldType
    {
        Invalid = 0, Integer = 1, Text = 2, Note = 3, DateTime = 4, Counter = 5, Choice = 6, Lookup = 7, Boolean = 8, Number = 9, Currency = 10,
        URL = 11, Computed = 12, Threading = 13, Guid = 14, MultiChoice = 15, GridChoice = 16, Calculated = 17, File = 18, Attachments = 19,
        User = 20, Recurrence = 21, CrossProjectLink = 22, ModStat = 23, Error = 24, ContentTypeId = 25, PageSeparator = 26, ThreadIndex = 27,
        WorkflowStatus = 28, AllDayEvent = 29, WorkflowEventType = 30, MaxItems = 31
    }

    /// <summary>A list of the store.</summary>
    public class SPList
    {
        internal StoreList Store;
        private readonly SPWeb _web;

        internal SPList(SPWeb web, StoreList list) { _web = web; Store = list; }

        public SPWeb ParentWeb { get { return _web; } }
        public Guid ID { get { return Store.Id; } }
        public string Title { get { return Store.Title; } set { Store.Json["Title"] = value; } }
        public string Description { get { return (string)Store.Json["Description"]; } set { Store.Json["Description"] = value; } }
        public SPListTemplateType BaseTemplate { get { return (SPListTemplateType)Store.BaseTemplate; } }
        public SPBaseType BaseType { get { return (SPBaseType)Store.BaseType; } }
        public bool Hidden { get { return Flag("Hidden"); } set { Store.Json["Hidden"] = value; } }
        public bool EnableModeration { get { return Flag("EnableModeration"); } set { Store.Json["EnableModeration"] = value; } }
        public bool EnableVersioning { get { return Flag("EnableVersioning"); } set { Store.Json["EnableVersioning"] = value; } }
        public bool EnableMinorVersions { get { return Flag("EnableMinorVersions"); } set { Store.Json["EnableMinorVersions"] = value; } }
        public bool EnableAttachments { get { return Flag("EnableAttachments"); } set { Store.Json["EnableAttachments"] = value; } }
        public bool EnableFolderCreation { get { return Flag("EnableFolderCreation"); } set { Store.Json["EnableFolderCreation"] = value; } }
        public bool ForceCheckout { get { return Flag("ForceCheckout"); } set { Store.Json["ForceCheckout"] = value; } }
        public bool ContentTypesEnabled { get { return Flag("ContentTypesEnabled"); } set { Store.Json["ContentTypesEnabled"] = value; } }
        public bool OnQuickLaunch { get { return Flag("OnQuickLaunch"); } set { Store.Json["OnQuickLaunch"] = value; } }
        public bool HasUniqueRoleAssignments { get { return Flag("HasUniqueRoleAssignments"); } }
        public int ItemCount { get { return Store.Items.Count; } }
        public string DefaultViewUrl { get { var v = DefaultView; return v == null ? Store.RootUrl : v.Url; } }
        public SPFolder RootFolder { get { return new SPFolder(_web, Store.RootUrl); } }
        public SPFieldCollection Fields { get { return new SPFieldCollection(_web, this); } }
        public SPViewCollection Views { get { return new SPViewCollection(this); } }
        public SPView DefaultView { get { return Views.Cast<SPView>().FirstOrDefault(v => v.DefaultView); } }
        public SPContentTypeCollection ContentTypes { get { return new SPContentTypeCollection(_web, this); } }
        public SPListItemCollection Items { get { return new SPListItemCollection(this, Store.Items.OfType<JObject>().Where(i => (int)(i["FSObjType"] ?? 0) == 0)); } }
        public SPListItemCollection Folders { get { return new SPListItemCollection(this, Store.Items.OfType<JObject>().Where(i => (int)(i["FSObjType"] ?? 0) == 1)); } }
        public SPRoleAssignmentCollection RoleAssignments { get { return new SPRoleAssignmentCollection(_web, Store.RoleAssignments, Update); } }
        public Workflow.SPWorkflowAssociationCollection WorkflowAssociations { get { return new Workflow.SPWorkflowAssociationCollection(); } }
        public SPEventReceiverDefinitionCollection EventReceivers { get { return new SPEventReceiverDefinitionCollection(); } }
        public DraftVisibilityType DraftVersionVisibility { get { return (DraftVisibilityType)(int)(Store.Json["DraftVersionVisibility"] ?? 0); } set { Store.Json["DraftVersionVisibility"] = (int)value; } }
        public int MajorVersionLimit { get { return (int)(Store.Json["MajorVersionLimit"] ?? 0); } set { Store.Json["MajorVersionLimit"] = value; } }
        public int MajorWithMinorVersionsLimit { get { return (int)(Store.Json["MajorWithMinorVersionsLimit"] ?? 0); } set { Store.Json["MajorWithMinorVersionsLimit"] = value; } }
        public bool AllowMultiResponses { get { return Flag("AllowMultiResponses"); } set { Store.Json["AllowMultiResponses"] = value; } }
        public bool ShowUser { get { return Store.Json["ShowUser"] == null || Flag("ShowUser"); } set { Store.Json["ShowUser"] = value; } }
        public Workflow.SPWorkflowAssociation AddWorkflowAssociation(Workflow.SPWorkflowAssociation association) { return association; }
        public void UpdateWorkflowAssociation(Workflow.SPWorkflowAssociation association) { }

        private bool Flag(string name) { return (bool)(Store.Json[name] ?? false); }

        public void Update() { Store.Save(); }
        public void Update(bool bFromMigration) { Update(); }

        public SPListItem GetItemById(int id)
        {
            var j = Store.ItemById(id);
            if (j == null) throw new ArgumentException("Item does not exist. It may have been deleted by another user.");
            return new SPListItem(this, j);
        }

        public SPListItem GetItemByUniqueId(Guid uniqueId)
        {
            var j = Store.Items.OfType<JObject>().FirstOrDefault(i => (string)i["UniqueId"] == uniqueId.ToString());
            if (j == null) throw new ArgumentException("Item does not exist.");
            return new SPListItem(this, j);
        }

        public SPListItemCollection GetItems(SPQuery query) { return Items; }

        public SPListItem AddItem() { return AddItem(Store.RootUrl, SPFileSystemObjectType.File, null); }

        public SPListItem AddItem(string folderUrl, SPFileSystemObjectType underlyingObjectType) { return AddItem(folderUrl, underlyingObjectType, null); }

        /// <summary>A new item (saved by Update); a folder item also gets its folder on disk.</summary>
        public SPListItem AddItem(string folderUrl, SPFileSystemObjectType underlyingObjectType, string leafName)
        {
            var folder = string.IsNullOrEmpty(folderUrl) ? Store.RootUrl : _web.ToServerRelative(folderUrl);
            return new SPListItem(this, null) { PendingFolder = folder, PendingType = underlyingObjectType, PendingLeaf = leafName };
        }

        public void BreakRoleInheritance(bool copyRoleAssignments)
        {
            Store.Json["HasUniqueRoleAssignments"] = true;
            if (!copyRoleAssignments) Store.RoleAssignments.Clear();
            else if (Store.RoleAssignments.Count == 0) foreach (var r in _web.Store.EffectiveRoleAssignments) Store.RoleAssignments.Add(r.DeepClone());
            Store.Save();
        }

        public void ResetRoleInheritance() { Store.Json["HasUniqueRoleAssignments"] = false; Store.RoleAssignments.Clear(); Store.Save(); }

        public void Delete() { Directory.Delete(Store.Folder, true); }
    }

    public class SPEventReceiverDefinitionCollection : List<object> { }
    public enum DraftVisibilityType { Reader = 0, Author = 1, Approver = 2 }

    public class SPListCollection : IEnumerable<SPList>
    {
        private readonly SPWeb _web;
        internal SPListCollection(SPWeb web) { _web = web; }
        private List<SPList> All { get { return _web.Store.Lists.Select(l => new SPList(_web, l)).ToList(); } }
        public int Count { get { return All.Count; } }
        public SPList this[int index] { get { return All[index]; } }
        public SPList this[string strListName]
        {
            get
            {
                var l = _web.Store.ListByTitle(strListName);
                if (l == null) throw new ArgumentException("List '" + strListName + "' does not exist at site with URL '" + _web.Url + "'.");
                return new SPList(_web, l);
            }
        }
        public SPList this[Guid uniqueID]
        {
            get
            {
                var l = _web.Store.ListById(uniqueID);
                if (l == null) throw new ArgumentException("List does not exist.");
                return new SPList(_web, l);
            }
        }
        public SPList TryGetList(string listTitle) { var l = _web.Store.ListByTitle(listTitle); return l == null ? null : new SPList(_web, l); }
        public SPList GetList(Guid id, bool bFetchMetadata) { return this[id]; }

        public Guid Add(string title, string description, SPListTemplateType templateType) { return SiteStore.CreateList(_web.Store, title, (int)templateType, null, description).Id; }
        public Guid Add(string title, string description, string url, string featureId, int templateType, string docTemplateType) { return SiteStore.CreateList(_web.Store, title, templateType, url, description).Id; }
        public Guid Add(string title, string description, SPListTemplate template) { return Add(title, description, template.Type); }
        public void Delete(Guid uniqueID) { this[uniqueID].Delete(); }
        public IEnumerator<SPList> GetEnumerator() { return All.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class SPQuery
    {
        public string Query { get; set; }
        public string ViewFields { get; set; }
        public uint RowLimit { get; set; }
        public string ViewAttributes { get; set; }
        public int MeetingInstanceId { get; set; }
        public SPFolder Folder { get; set; }
    }

    public class SPListItemCollection : IEnumerable<SPListItem>
    {
        private readonly SPList _list;
        private readonly List<JObject> _items;
        internal SPListItemCollection(SPList list, IEnumerable<JObject> items) { _list = list; _items = items.ToList(); }
        public int Count { get { return _items.Count; } }
        public SPListItem this[int index] { get { return new SPListItem(_list, _items[index]); } }
        public SPListItem GetItemById(int id) { return _list.GetItemById(id); }
        public SPListItem Add() { return _list.AddItem(); }
        public SPListItem Add(string folderUrl, SPFileSystemObjectType type, string leafName) { return _list.AddItem(folderUrl, type, leafName); }
        public SPListItem Add(string folderUrl, SPFileSystemObjectType type) { return _list.AddItem(folderUrl, type, null); }
        public void Delete(int index) { this[index].Delete(); _items.RemoveAt(index); }
        public IEnumerator<SPListItem> GetEnumerator() { return _items.Select(i => new SPListItem(_list, i)).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>An item of a list. Values are kept in the store's form (see SiteStore.cs) and written by Update.</summary>
    public class SPListItem
    {
        private readonly SPList _list;
        internal JObject Json;
        internal string PendingFolder;
        internal SPFileSystemObjectType PendingType;
        internal string PendingLeaf;
        private readonly Dictionary<string, JToken> _changes = new Dictionary<string, JToken>(StringComparer.OrdinalIgnoreCase);

        internal SPListItem(SPList list, JObject json) { _list = list; Json = json; }

        public SPList ParentList { get { return _list; } }
        public SPWeb Web { get { return _list.ParentWeb; } }
        public int ID { get { return Json == null ? 0 : (int)Json["Id"]; } }
        public Guid UniqueId { get { return Json == null || Json["UniqueId"] == null ? Guid.Empty : Guid.Parse((string)Json["UniqueId"]); } }
        private JObject Values { get { return (JObject)Json["Values"]; } }
        public string Url { get { var r = FileRef; return r.StartsWith(_list.ParentWeb.ServerRelativeUrl) ? r.Substring(_list.ParentWeb.ServerRelativeUrl.TrimEnd('/').Length).TrimStart('/') : r; } }
        internal string FileRef { get { return (string)Values["FileRef"]; } }
        public string Name { get { return (string)Values["FileLeafRef"]; } }
        public string DisplayName { get { return (string)this["Title"] ?? Name; } }
        public string Title { get { return (string)this["Title"]; } }
        public SPFileSystemObjectType FileSystemObjectType { get { return (SPFileSystemObjectType)(int)(Json["FSObjType"] ?? 0); } }
        public SPFile File { get { return FileSystemObjectType == SPFileSystemObjectType.File && _list.Store.IsLibrary ? new SPFile(_list.ParentWeb, FileRef) : null; } }
        public SPFolder Folder { get { return FileSystemObjectType == SPFileSystemObjectType.Folder ? new SPFolder(_list.ParentWeb, FileRef) : null; } }
        public SPFieldCollection Fields { get { return _list.Fields; } }
        public SPAttachmentCollection Attachments { get { return new SPAttachmentCollection(this); } }
        public SPModerationInformation ModerationInformation { get { return _list.EnableModeration ? new SPModerationInformation(this) : null; } }
        public SPContentType ContentType { get { return _list.ContentTypes.Cast<SPContentType>().FirstOrDefault(); } }
        public SPListItemVersionCollection Versions { get { return new SPListItemVersionCollection(this); } }
        public SPRoleAssignmentCollection RoleAssignments { get { return new SPRoleAssignmentCollection(_list.ParentWeb, (JArray)(Json["RoleAssignments"] ?? (Json["RoleAssignments"] = new JArray())), () => _list.Store.Save()); } }
        public bool HasUniqueRoleAssignments { get { return (bool)(Json["HasUniqueRoleAssignments"] ?? false); } }
        public Workflow.SPWorkflowCollection Workflows { get { return new Workflow.SPWorkflowCollection(); } }
        public Hashtable Properties { get { return new Hashtable(); } }

        internal SPField FieldFor(string name)
        {
            return _list.Fields.TryGet(name);
        }

        public object this[string fieldName]
        {
            get
            {
                var f = FieldFor(fieldName);
                var key = f != null ? f.InternalName : fieldName;
                JToken t;
                if (!_changes.TryGetValue(key, out t)) t = Json == null ? null : Values[key];
                return FromStore(f, key, t);
            }
            set
            {
                var f = FieldFor(fieldName);
                var key = f != null ? f.InternalName : fieldName;
                _changes[key] = ToStore(f, value);
            }
        }

        public object this[Guid fieldId]
        {
            get { var f = _list.Fields[fieldId]; return this[f.InternalName]; }
            set { var f = _list.Fields[fieldId]; this[f.InternalName] = value; }
        }

        public object this[int index] { get { return this[_list.Fields[index].InternalName]; } set { this[_list.Fields[index].InternalName] = value; } }

        internal object FromStore(SPField f, string key, JToken t)
        {
            if (t == null || t.Type == JTokenType.Null) return null;
            var type = f == null ? null : f.TypeAsString;
            if (t.Type == JTokenType.Object)
            {
                var o = (JObject)t;
                if (o["TermGuid"] != null) return new Taxonomy.TaxonomyFieldValue { Label = (string)o["Label"], TermGuid = (string)o["TermGuid"], WssId = (int)(o["WssId"] ?? -1) }.ToString();
                if (o["Url"] != null) return (string)o["Url"] + ", " + (string)o["Description"];
                return (int)(o["LookupId"] ?? 0) + ";#" + (string)o["LookupValue"];
            }
            if (t.Type == JTokenType.Array)
                return string.Join(";#", t.Select(x => x.Type == JTokenType.Object ? (int)(x["LookupId"] ?? 0) + ";#" + (string)x["LookupValue"] : (string)x));
            if (type == "DateTime" || key == "Created" || key == "Modified")
            {
                DateTime d;
                if (DateTime.TryParse(t.ToString(), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind, out d)) return d.Kind == DateTimeKind.Utc ? d.ToLocalTime() : d;
            }
            if (key == "_ModerationStatus") return ((SPModerationStatusType)(int)t).ToString();
            var v = ((JValue)t).Value;
            if (v is long && (type == "Integer" || type == "Counter")) return Convert.ToInt32(v);
            if (v is long && (type == "Number" || type == "Currency")) return Convert.ToDouble(v);
            return v;
        }

        internal JToken ToStore(SPField f, object value)
        {
            if (value == null) return JValue.CreateNull();
            var user = value as SPUser;
            if (user != null) return new JObject { ["LookupId"] = user.ID, ["LookupValue"] = user.Name, ["Email"] = user.Email };
            var uv = value as SPFieldUserValue;
            if (uv != null) { var u = uv.User ?? (uv.LookupId > 0 ? _list.ParentWeb.SiteUsers.GetByID(uv.LookupId) : null); return u == null ? JValue.CreateNull() : ToStore(f, u); }
            var lv = value as SPFieldLookupValue;
            if (lv != null) return new JObject { ["LookupId"] = lv.LookupId, ["LookupValue"] = lv.LookupValue };
            var tv = value as Taxonomy.TaxonomyFieldValue;
            if (tv != null) return new JObject { ["Label"] = tv.Label, ["TermGuid"] = tv.TermGuid, ["WssId"] = tv.WssId };
            if (value is DateTime) return ((DateTime)value).ToUniversalTime().ToString("o");
            if (value is SPModerationStatusType) return (int)value;
            var s = value as string;
            var type = f == null ? null : f.TypeAsString;
            if (s != null && (type == "User" || type == "Lookup") && s.Contains(";#"))
            {
                var parts = s.Split(new[] { ";#" }, StringSplitOptions.None);
                int id;
                if (int.TryParse(parts[0], out id))
                {
                    if (type == "User") { var u = _list.ParentWeb.StoreSite.UserById(id); if (u != null) return new JObject { ["LookupId"] = id, ["LookupValue"] = u["Title"], ["Email"] = u["Email"] }; }
                    return new JObject { ["LookupId"] = id, ["LookupValue"] = parts.Length > 1 ? parts[1] : "" };
                }
            }
            if (s != null && (type == "TaxonomyFieldType" || type == "TaxonomyFieldTypeMulti") && s.Contains("|"))
            {
                var tax = new Taxonomy.TaxonomyFieldValue(s);
                return new JObject { ["Label"] = tax.Label, ["TermGuid"] = tax.TermGuid, ["WssId"] = tax.WssId };
            }
            if (s != null && type == "DateTime")
            {
                DateTime d;
                if (DateTime.TryParse(s, CultureInfo.CurrentCulture, DateTimeStyles.None, out d)) return d.ToUniversalTime().ToString("o");
            }
            if (value is Enum) return Convert.ToInt32(value);
            return JToken.FromObject(value);
        }

        private void Save(bool touch, bool newVersion)
        {
            var store = _list.Store;
            store.Reload();
            if (Json == null)
            {
                var leaf = PendingLeaf;
                if (string.IsNullOrEmpty(leaf))
                {
                    JToken title;
                    _changes.TryGetValue("Title", out title);
                    leaf = PendingType == SPFileSystemObjectType.Folder ? (string)title : ((int)(store.Json["NextItemId"] ?? 1)) + "_.000";
                }
                Json = store.NewItem((int)PendingType, PendingFolder.TrimEnd('/') + "/" + leaf);
                Json["UniqueId"] = Guid.NewGuid().ToString();
                if (PendingType == SPFileSystemObjectType.Folder) Directory.CreateDirectory(store.DiskPath(FileRef));
                var me = _list.ParentWeb.CurrentUser;
                var userJson = new JObject { ["LookupId"] = me.ID, ["LookupValue"] = me.Name, ["Email"] = me.Email };
                Values["Author"] = userJson;
                Values["Editor"] = userJson.DeepClone();
                if (_list.EnableModeration) Values["_ModerationStatus"] = (int)SPModerationStatusType.Pending;
            }
            else
            {
                var fresh = store.ItemById(ID);
                if (fresh != null) Json = fresh;
                if (touch && !_changes.ContainsKey("Modified")) Values["Modified"] = DateTime.UtcNow.ToString("o");
                if (touch && !_changes.ContainsKey("Editor"))
                {
                    var me = _list.ParentWeb.CurrentUser;
                    Values["Editor"] = new JObject { ["LookupId"] = me.ID, ["LookupValue"] = me.Name, ["Email"] = me.Email };
                }
            }
            if (newVersion && _list.EnableVersioning)
            {
                var versions = (JArray)(Json["Versions"] ?? (Json["Versions"] = new JArray()));
                versions.Add(new JObject { ["Label"] = Values["_UIVersionString"], ["Created"] = Values["Modified"], ["Values"] = Values.DeepClone() });
                var label = (string)Values["_UIVersionString"] ?? "1.0";
                var major = int.Parse(label.Split('.')[0], CultureInfo.InvariantCulture);
                Values["_UIVersionString"] = (major + 1) + ".0";
            }
            foreach (var c in _changes)
            {
                if (c.Key == "FSObjType") continue;
                Values[c.Key] = c.Value;
            }
            if (_changes.ContainsKey("FileLeafRef") && (string)_changes["FileLeafRef"] != null)
            {
                var oldRef = FileRef;
                var newRef = (string)Values["FileDirRef"] + "/" + (string)_changes["FileLeafRef"];
                if (!string.Equals(oldRef, newRef, StringComparison.Ordinal))
                {
                    var from = store.DiskPath(oldRef);
                    var to = Path.Combine(Path.GetDirectoryName(from), (string)_changes["FileLeafRef"]);
                    if (System.IO.File.Exists(from)) System.IO.File.Move(from, to);
                    else if (Directory.Exists(from)) Directory.Move(from, to);
                    Values["FileRef"] = newRef;
                }
            }
            _changes.Clear();
            store.Save();
        }

        public void Update() { Save(true, true); }
        public void SystemUpdate() { Save(false, false); }
        public void SystemUpdate(bool incrementListItemVersion) { Save(false, incrementListItemVersion); }
        public void UpdateOverwriteVersion() { Save(false, false); }

        public void Delete()
        {
            var store = _list.Store;
            store.Reload();
            var j = store.ItemById(ID);
            if (j != null) j.Remove();
            var path = store.DiskPath(FileRef);
            if (System.IO.File.Exists(path)) System.IO.File.Delete(path);
            else if (Directory.Exists(path)) Directory.Delete(path, true);
            store.Save();
        }

        public void BreakRoleInheritance(bool copyRoleAssignments)
        {
            Json["HasUniqueRoleAssignments"] = true;
            var ra = (JArray)(Json["RoleAssignments"] ?? (Json["RoleAssignments"] = new JArray()));
            if (!copyRoleAssignments) ra.Clear();
            SaveJson();
        }

        public void ResetRoleInheritance() { Json["HasUniqueRoleAssignments"] = false; Json["RoleAssignments"] = new JArray(); SaveJson(); }

        internal void SaveJson()
        {
            var store = _list.Store;
            var copy = Json;
            store.Reload();
            var j = store.ItemById(ID);
            if (j != null) j.Replace(copy);
            store.Save();
            Json = copy;
        }
    }

    public class SPModerationInformation
    {
        private readonly SPListItem _item;
        internal SPModerationInformation(SPListItem item) { _item = item; }
        public SPModerationStatusType Status
        {
            get { var v = _item.Json == null ? null : _item.Json["Values"]["_ModerationStatus"]; return v == null || v.Type == JTokenType.Null ? SPModerationStatusType.Approved : (SPModerationStatusType)(int)v; }
            set { _item["_ModerationStatus"] = (int)value; }
        }
        public string Comment
        {
            get { return (string)_item.Json["Values"]["_ModerationComments"]; }
            set { _item["_ModerationComments"] = value; }
        }
    }

    public class SPListItemVersion
    {
        private readonly JObject _json;
        internal SPListItemVersion(JObject json) { _json = json; }
        public string VersionLabel { get { return (string)_json["Label"]; } }
        public DateTime Created { get { return DateTime.Parse((string)_json["Created"], CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind); } }
        public object this[string name] { get { var v = _json["Values"]?[name]; return v == null ? null : (object)v.ToString(); } }
        public bool IsCurrentVersion { get; internal set; }
        public SPFieldCollection Fields { get; internal set; }
    }

    public class SPListItemVersionCollection : IEnumerable<SPListItemVersion>
    {
        private readonly List<SPListItemVersion> _items;
        internal SPListItemVersionCollection(SPListItem item)
        {
            var vals = (JObject)item.Json["Values"];
            _items = new List<SPListItemVersion> { new SPListItemVersion(new JObject { ["Label"] = vals["_UIVersionString"], ["Created"] = vals["Modified"], ["Values"] = vals }) { IsCurrentVersion = true, Fields = item.Fields } };
            _items.AddRange(((JArray)(item.Json["Versions"] ?? new JArray())).OfType<JObject>().Reverse().Select(v => new SPListItemVersion(v) { Fields = item.Fields }));
        }
        public int Count { get { return _items.Count; } }
        public SPListItemVersion this[int i] { get { return _items[i]; } }
        public IEnumerator<SPListItemVersion> GetEnumerator() { return _items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class SPAttachmentCollection : IEnumerable<string>
    {
        private readonly SPListItem _item;
        internal SPAttachmentCollection(SPListItem item) { _item = item; }
        private string Folder { get { return Path.Combine(_item.ParentList.Store.Folder, "Attachments", _item.ID.ToString(CultureInfo.InvariantCulture)); } }
        private List<string> Names { get { return Directory.Exists(Folder) ? Directory.GetFiles(Folder).Select(Path.GetFileName).ToList() : new List<string>(); } }
        public int Count { get { return Names.Count; } }
        public string this[int i] { get { return Names[i]; } }
        public string UrlPrefix { get { return _item.ParentList.Store.RootUrl + "/Attachments/" + _item.ID + "/"; } }
        public void Add(string leafName, byte[] data) { Directory.CreateDirectory(Folder); System.IO.File.WriteAllBytes(Path.Combine(Folder, leafName), data); }
        public void Delete(string leafName) { var p = Path.Combine(Folder, leafName); if (!System.IO.File.Exists(p)) throw new ArgumentException("The attachment " + leafName + " does not exist."); System.IO.File.Delete(p); }
        public void Recycle(string leafName) { Delete(leafName); }
        public IEnumerator<string> GetEnumerator() { return Names.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }
}
