// Stand-in for SharePoint's client library (CSOM): lists, list items, queries and field values over the site store.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Security;
using System.Text;
using System.Xml.Linq;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace Microsoft.SharePoint.Client
{
    public enum BaseType { Invalid = -1, GenericList = 0, DocumentLibrary = 1, Unused = 2, DiscussionBoard = 3, Survey = 4, Issue = 5 }
    public enum FileSystemObjectType { Invalid = -1, File = 0, Folder = 1, Web = 2 }
    public enum QuickLaunchOptions { Off = 0, On = 1, DefaultValue = 2 }
    public enum DraftVisibilityType { Reader = 0, Author = 1, Approver = 2 }
    public enum PageType { Invalid = -1, DefaultView = 0, NormalView = 1, DialogView = 2, View = 3, DisplayForm = 4, DisplayFormDialog = 5, EditForm = 6, EditFormDialog = 7, NewForm = 8, NewFormDialog = 9, SolutionForm = 10, PAGE_MAXITEMS = 11 }

    public enum ListTemplateType
    {
        InvalidType = -1, NoListTemplate = 0, GenericList = 100, DocumentLibrary = 101, Survey = 102, Links = 103, Announcements = 104,
        Contacts = 105, Events = 106, Tasks = 107, DiscussionBoard = 108, PictureLibrary = 109, DataSources = 110, WebTemplateCatalog = 111,
        UserInformation = 112, WebPartCatalog = 113, ListTemplateCatalog = 114, XMLForm = 115, MasterPageCatalog = 116, WebPageLibrary = 119, WorkflowProcess = 118, WorkflowHistory = 140, WorkflowTask = 171,
        CustomGrid = 120, GanttTasks = 150, IssueTracking = 1100, TasksWithTimelineAndHierarchy = 171, HomePageLibrary = 212, AssetLibrary = 851
    }

    public class ListCreationInformation
    {
        public string Title { get; set; }
        public string Description { get; set; }
        public string Url { get; set; }
        public int TemplateType { get; set; }
        public Guid TemplateFeatureId { get; set; }
        public int? DocumentTemplateType { get; set; }
        public QuickLaunchOptions QuickLaunchOption { get; set; }
        public string CustomSchemaXml { get; set; }
        public string DataSourceProperties { get; set; }
    }

    public class ListItemCreationInformation
    {
        public string LeafName { get; set; }
        public string FolderUrl { get; set; }
        public FileSystemObjectType UnderlyingObjectType { get; set; }
    }

    public class ListCollection : ClientObjectCollection<List>
    {
        private readonly Web _web;
        internal ListCollection(ClientRuntimeContext ctx, Web web) : base(ctx) { _web = web; }

        protected override IEnumerable<List> Fetch()
        {
            return _web.Store().Lists.Select(l =>
            {
                var list = List.ById(Context, _web, l.Id);
                list.Fill(l);
                return list;
            }).ToList();
        }

        public List GetById(Guid id) { return List.ById(Context, _web, id); }
        public List GetById(string id) { return List.ById(Context, _web, new Guid(id)); }
        public List GetByTitle(string title) { return List.ByTitle(Context, _web, title); }

        public List Add(ListCreationInformation parameters)
        {
            var list = List.ByTitle(Context, _web, parameters.Title);
            Context.Enqueue(() =>
            {
                var web = _web.Store();
                var created = SiteStore.CreateList(web, parameters.Title, parameters.TemplateType == 0 ? 100 : parameters.TemplateType, parameters.Url, parameters.Description);
                if (parameters.QuickLaunchOption == QuickLaunchOptions.Off) created.Json["OnQuickLaunch"] = false;
                if (parameters.TemplateFeatureId != Guid.Empty) created.Json["TemplateFeatureId"] = parameters.TemplateFeatureId.ToString();
                if (parameters.DocumentTemplateType.HasValue) created.Json["DocumentTemplateType"] = parameters.DocumentTemplateType.Value;
                created.Save();
                list.BindId(created.Id);
                list.Fill(created);
            });
            return list;
        }

        public List EnsureSiteAssetsLibrary() { return GetByTitle("Site Assets"); }
    }

    public class List : SecurableObject
    {
        internal Web ParentWebObject;
        private Guid _id; private string _title; private string _url; private bool _userInfo;
        private Folder _rootFolder;
        private FieldCollection _fields;
        private ViewCollection _views;
        private ContentTypeCollection _contentTypes;
        private FormCollection _forms;

        internal List(ClientRuntimeContext ctx, Web web) : base(ctx) { ParentWebObject = web; }

        internal static List ById(ClientRuntimeContext ctx, Web web, Guid id) { return new List(ctx, web) { _id = id }; }
        internal static List ByTitle(ClientRuntimeContext ctx, Web web, string title) { return new List(ctx, web) { _title = title }; }
        internal static List ByUrl(ClientRuntimeContext ctx, Web web, string url) { return new List(ctx, web) { _url = url }; }
        internal static List UserInfo(ClientRuntimeContext ctx, Web web) { return new List(ctx, web) { _userInfo = true }; }
        internal static List For(ClientRuntimeContext ctx, StoreList l) { var list = new List(ctx, new Web(ctx, l.Web.ServerRelativeUrl)) { _id = l.Id }; return list; }

        internal bool IsUserInfo { get { return _userInfo; } }
        internal void BindId(Guid id) { _id = id; _title = null; _url = null; }

        internal StoreList Store()
        {
            var web = ParentWebObject.Store();
            StoreList l = null;
            if (_id != Guid.Empty) l = web.ListById(_id);
            else if (_title != null) l = web.ListByTitle(_title);
            else if (_url != null) l = web.ListByUrl(_url) ?? SiteStore.ListContaining(web.Host, _url);
            if (l == null)
            {
                var what = _id != Guid.Empty ? _id.ToString() : (_title ?? _url);
                throw new ServerException("List '" + what + "' does not exist at site with URL '" + web.Url + "'.", null, -2130575322, "System.ArgumentException");
            }
            _id = l.Id;
            return l;
        }

        internal void Fill(StoreList l)
        {
            var j = l.Json;
            var web = l.Web;
            var defaultView = l.Views.OfType<JObject>().FirstOrDefault(v => (bool)(v["DefaultView"] ?? false));
            var values = new Dictionary<string, object>
            {
                { "Id", l.Id }, { "Title", l.Title }, { "Description", (string)j["Description"] },
                { "BaseTemplate", l.BaseTemplate }, { "BaseType", (BaseType)l.BaseType },
                { "ItemCount", l.Items.Count },
                { "Created", DateTime.Parse((string)j["Created"], null, DateTimeStyles.RoundtripKind) },
                { "LastItemModifiedDate", DateTime.Parse((string)(j["LastItemModifiedDate"] ?? j["Created"]), null, DateTimeStyles.RoundtripKind) },
                { "Hidden", (bool)(j["Hidden"] ?? false) },
                { "EnableVersioning", (bool)(j["EnableVersioning"] ?? false) },
                { "EnableMinorVersions", (bool)(j["EnableMinorVersions"] ?? false) },
                { "EnableModeration", (bool)(j["EnableModeration"] ?? false) },
                { "EnableAttachments", (bool)(j["EnableAttachments"] ?? false) },
                { "EnableFolderCreation", (bool)(j["EnableFolderCreation"] ?? false) },
                { "ForceCheckout", (bool)(j["ForceCheckout"] ?? false) },
                { "ContentTypesEnabled", (bool)(j["ContentTypesEnabled"] ?? false) },
                { "OnQuickLaunch", (bool)(j["OnQuickLaunch"] ?? true) },
                { "DraftVersionVisibility", (DraftVisibilityType)(int)(j["DraftVersionVisibility"] ?? 0) },
                { "HasUniqueRoleAssignments", (bool)(j["HasUniqueRoleAssignments"] ?? false) },
                { "MajorVersionLimit", (int)(j["MajorVersionLimit"] ?? 0) },
                { "MajorWithMinorVersionsLimit", (int)(j["MajorWithMinorVersionsLimit"] ?? 0) },
                { "EnableFolderCreationSet", true },
                { "ParentWebUrl", web.ServerRelativeUrl },
                { "RootFolderUrl", l.RootUrl },
                { "DefaultViewUrl", defaultView == null ? l.RootUrl : l.RootUrl + "/" + (string)defaultView["Url"] },
                { "TemplateFeatureId", Guid.Parse((string)j["TemplateFeatureId"] ?? Guid.Empty.ToString()) },
                { "DocumentTemplateUrl", l.IsLibrary ? l.RootUrl + "/Forms/template.dotx" : null },
                { "ValidationFormula", (string)j["ValidationFormula"] ?? "" },
                { "ValidationMessage", (string)j["ValidationMessage"] ?? "" },
                { "NoCrawl", (bool)(j["NoCrawl"] ?? false) },
                { "MultipleDataList", (bool)(j["MultipleDataList"] ?? false) },
                { "Direction", (string)j["Direction"] ?? "none" },
                { "ImageUrl", (string)j["ImageUrl"] ?? "/_layouts/15/images/itgen.png" },
                { "SchemaXml", SchemaXmlOf(l) }
            };
            SetLoaded(values);
            _id = l.Id;
        }

        internal static string SchemaXmlOf(StoreList l)
        {
            var j = l.Json;
            var defaultView = l.Views.OfType<JObject>().FirstOrDefault(v => (bool)(v["DefaultView"] ?? false));
            Func<string, string> b = k => (bool)(j[k] ?? false) ? "True" : "False";
            var x = new XElement("List",
                new XAttribute("DocTemplateUrl", l.IsLibrary ? l.RootUrl + "/Forms/template.dotx" : ""),
                new XAttribute("DefaultViewUrl", defaultView == null ? "" : l.RootUrl + "/" + (string)defaultView["Url"]),
                new XAttribute("MobileDefaultViewUrl", ""),
                new XAttribute("ID", "{" + l.Id.ToString().ToUpperInvariant() + "}"),
                new XAttribute("Title", l.Title),
                new XAttribute("Description", (string)j["Description"] ?? ""),
                new XAttribute("ImageUrl", (string)j["ImageUrl"] ?? "/_layouts/15/images/itgen.png"),
                new XAttribute("Name", "{" + l.Id.ToString().ToUpperInvariant() + "}"),
                new XAttribute("BaseType", l.BaseType),
                new XAttribute("FeatureId", (string)j["TemplateFeatureId"] ?? ""),
                new XAttribute("ServerTemplate", l.BaseTemplate),
                new XAttribute("Created", DateTime.Parse((string)j["Created"], null, DateTimeStyles.RoundtripKind).ToString("yyyyMMdd HH:mm:ss")),
                new XAttribute("Modified", DateTime.Parse((string)(j["LastItemModifiedDate"] ?? j["Created"]), null, DateTimeStyles.RoundtripKind).ToString("yyyyMMdd HH:mm:ss")),
                new XAttribute("Version", 0),
                new XAttribute("ItemCount", l.Items.Count),
                new XAttribute("RootFolder", l.RootUrl),
                new XAttribute("EnableAttachments", b("EnableAttachments")),
                new XAttribute("EnableModeration", b("EnableModeration")),
                new XAttribute("EnableVersioning", b("EnableVersioning")),
                new XAttribute("EnableMinorVersion", b("EnableMinorVersions")),
                new XAttribute("RequireCheckout", b("ForceCheckout")),
                new XAttribute("EnableFolderCreation", b("EnableFolderCreation")),
                new XAttribute("Hidden", b("Hidden")),
                new XAttribute("AllowMultiResponses", "False"),
                new XAttribute("Ordered", "False"),
                new XAttribute("ShowUser", "True"),
                new XAttribute("WebFullUrl", l.Web.ServerRelativeUrl),
                new XAttribute("WebId", l.Web.Id.ToString()),
                new XElement("Fields", l.Fields.Select(f => XElement.Parse((string)f))),
                new XElement("RegionalSettings", new XElement("Language", (int)(l.Web.Json["Language"] ?? 1033)), new XElement("Locale", (int)(l.Web.Json["Language"] ?? 1033))));
            return x.ToString(SaveOptions.DisableFormatting);
        }

        internal override void Refresh()
        {
            if (_userInfo) { SetLoaded(new Dictionary<string, object> { { "Title", "User Information List" }, { "BaseTemplate", 112 } }); return; }
            Fill(Store());
        }

        public Guid Id { get { return Get<Guid>("Id"); } }
        public string Title { get { return Get<string>("Title"); } set { Set("Title", value); } }
        public string Description { get { return Get<string>("Description"); } set { Set("Description", value); } }
        public int BaseTemplate { get { return Get<int>("BaseTemplate"); } }
        public BaseType BaseType { get { return Get<BaseType>("BaseType"); } }
        public int ItemCount { get { return Get<int>("ItemCount"); } }
        public DateTime Created { get { return Get<DateTime>("Created"); } }
        public DateTime LastItemModifiedDate { get { return Get<DateTime>("LastItemModifiedDate"); } }
        public bool Hidden { get { return Get<bool>("Hidden"); } set { Set("Hidden", value); } }
        public bool EnableVersioning { get { return Get<bool>("EnableVersioning"); } set { Set("EnableVersioning", value); } }
        public bool EnableMinorVersions { get { return Get<bool>("EnableMinorVersions"); } set { Set("EnableMinorVersions", value); } }
        public bool EnableModeration { get { return Get<bool>("EnableModeration"); } set { Set("EnableModeration", value); } }
        public bool EnableAttachments { get { return Get<bool>("EnableAttachments"); } set { Set("EnableAttachments", value); } }
        public bool EnableFolderCreation { get { return Get<bool>("EnableFolderCreation"); } set { Set("EnableFolderCreation", value); } }
        public bool ForceCheckout { get { return Get<bool>("ForceCheckout"); } set { Set("ForceCheckout", value); } }
        public bool ContentTypesEnabled { get { return Get<bool>("ContentTypesEnabled"); } set { Set("ContentTypesEnabled", value); } }
        public bool OnQuickLaunch { get { return Get<bool>("OnQuickLaunch"); } set { Set("OnQuickLaunch", value); } }
        public DraftVisibilityType DraftVersionVisibility { get { return Get<DraftVisibilityType>("DraftVersionVisibility"); } set { Set("DraftVersionVisibility", (int)value); } }
        public int MajorVersionLimit { get { return Get<int>("MajorVersionLimit"); } set { Set("MajorVersionLimit", value); } }
        public int MajorWithMinorVersionsLimit { get { return Get<int>("MajorWithMinorVersionsLimit"); } set { Set("MajorWithMinorVersionsLimit", value); } }
        public bool NoCrawl { get { return Get<bool>("NoCrawl"); } set { Set("NoCrawl", value); } }
        public bool MultipleDataList { get { return Get<bool>("MultipleDataList"); } set { Set("MultipleDataList", value); } }
        public string ValidationFormula { get { return Get<string>("ValidationFormula"); } set { Set("ValidationFormula", value); } }
        public string ValidationMessage { get { return Get<string>("ValidationMessage"); } set { Set("ValidationMessage", value); } }
        public string Direction { get { return Get<string>("Direction"); } set { Set("Direction", value); } }
        public string ImageUrl { get { return Get<string>("ImageUrl"); } set { Set("ImageUrl", value); } }
        public string ParentWebUrl { get { return Get<string>("ParentWebUrl"); } }
        public string DefaultViewUrl { get { return Get<string>("DefaultViewUrl"); } }
        public string DefaultDisplayFormUrl { get { return FormUrl("DispForm.aspx"); } }
        public string DefaultEditFormUrl { get { return FormUrl("EditForm.aspx"); } }
        public string DefaultNewFormUrl { get { return FormUrl(BaseType == BaseType.DocumentLibrary ? "Upload.aspx" : "NewForm.aspx"); } }
        public string DocumentTemplateUrl { get { return Get<string>("DocumentTemplateUrl"); } }
        public Guid TemplateFeatureId { get { return Get<Guid>("TemplateFeatureId"); } }
        public string SchemaXml { get { return Get<string>("SchemaXml"); } }
        public bool IsApplicationList { get { return false; } }
        public bool IsCatalog { get { return false; } }
        public bool IsSiteAssetsLibrary { get { return false; } }
        public bool AllowContentTypes { get { return true; } }
        public string EntityTypeName { get { return (Get<string>("Title") ?? "").Replace(" ", "_x0020_") + (BaseType == BaseType.DocumentLibrary ? "" : "List"); } }

        private string FormUrl(string page)
        {
            var root = Get<string>("RootFolderUrl");
            return BaseType == BaseType.DocumentLibrary ? root + "/Forms/" + page : root + "/" + page;
        }

        public Web ParentWeb { get { return ParentWebObject; } }

        public Folder RootFolder
        {
            get
            {
                if (_rootFolder == null)
                {
                    _rootFolder = new Folder(Context, null);
                    _rootFolder.UrlResolver = () => Store().RootUrl;
                }
                return _rootFolder;
            }
        }

        public FieldCollection Fields { get { return _fields ?? (_fields = new FieldCollection(Context, ParentWebObject, this, false)); } }
        public ViewCollection Views { get { return _views ?? (_views = new ViewCollection(Context, this)); } }
        public ContentTypeCollection ContentTypes { get { return _contentTypes ?? (_contentTypes = new ContentTypeCollection(Context, ParentWebObject, this, false)); } }
        public FormCollection Forms { get { return _forms ?? (_forms = new FormCollection(Context, this)); } }
        public View DefaultView { get { return View.Default(Context, this); } }

        public Workflow.WorkflowAssociationCollection WorkflowAssociations
        {
            get { return new Workflow.WorkflowAssociationCollection(Context, StoreArray.OfList(this, "WorkflowAssociations"), () => { var l = Store(); return Tuple.Create(l.Web.Id, l.Id); }); }
        }

        public BasePermissions EffectiveBasePermissions
        {
            get { return Permissions.Effective(Context, SiteStoreData(), EffectiveRoleAssignmentsJson()); }
        }

        internal override JArray OwnRoleAssignments(out Action save)
        {
            var l = Store();
            save = l.Save;
            return l.RoleAssignments;
        }

        internal override JArray EffectiveRoleAssignmentsJson()
        {
            var l = Store();
            return (bool)(l.Json["HasUniqueRoleAssignments"] ?? false) ? l.RoleAssignments : l.Web.EffectiveRoleAssignments;
        }

        internal override StoreSite SiteStoreData() { return ParentWebObject.Store().Site; }

        internal override void SetUnique(bool unique, bool copy)
        {
            var l = Store();
            if (unique && !(bool)(l.Json["HasUniqueRoleAssignments"] ?? false))
                l.Json["RoleAssignments"] = copy ? new JArray(l.Web.EffectiveRoleAssignments.Select(t => t.DeepClone())) : new JArray();
            l.Json["HasUniqueRoleAssignments"] = unique;
            l.Save();
            Values["HasUniqueRoleAssignments"] = unique;
        }

        public ListItemCollection GetItems(CamlQuery query) { return new ListItemCollection(Context, this, query); }

        public ListItem GetItemById(int id) { return new ListItem(Context, this, id); }
        public ListItem GetItemById(string id) { return new ListItem(Context, this, int.Parse(id, CultureInfo.InvariantCulture)); }

        public ListItem AddItem(ListItemCreationInformation parameters)
        {
            return new ListItem(Context, this, parameters ?? new ListItemCreationInformation());
        }

        public View GetView(Guid viewGuid) { return Views.GetById(viewGuid); }

        public void Update()
        {
            var dirty = Dirty.ToList();
            Context.Enqueue(() =>
            {
                var l = Store();
                foreach (var key in dirty)
                {
                    object v;
                    if (!Values.TryGetValue(key, out v)) continue;
                    l.Json[key] = v == null ? JValue.CreateNull() : JToken.FromObject(v);
                }
                l.Save();
                foreach (var k in dirty) Dirty.Remove(k);
                Fill(l);
            });
        }

        public void DeleteObject()
        {
            Context.Enqueue(() =>
            {
                var l = Store();
                System.IO.Directory.Delete(l.Folder, true);
                l.Web.Touch();
            });
        }

        public ClientResult<Guid> Recycle()
        {
            var r = new ClientResult<Guid>(Guid.NewGuid());
            DeleteObject();
            return r;
        }
    }

    public class Form : ClientObject
    {
        internal Form(ClientRuntimeContext ctx, PageType type, string url) : base(ctx)
        {
            Values["FormType"] = type; Values["ServerRelativeUrl"] = url; Values["Id"] = Guid.NewGuid(); Loaded = true;
        }
        internal override void Refresh() { }
        public Guid Id { get { return Get<Guid>("Id"); } }
        public PageType FormType { get { return Get<PageType>("FormType"); } }
        public string ServerRelativeUrl { get { return Get<string>("ServerRelativeUrl"); } }
    }

    /// <summary>The list forms (display, edit, new), derived from the kind of list.</summary>
    public class FormCollection : ClientObjectCollection<Form>
    {
        private readonly List _list;
        internal FormCollection(ClientRuntimeContext ctx, List list) : base(ctx) { _list = list; }
        protected override IEnumerable<Form> Fetch()
        {
            var l = _list.Store();
            var prefix = l.IsLibrary ? l.RootUrl + "/Forms/" : l.RootUrl + "/";
            return new[]
            {
                new Form(Context, PageType.DisplayForm, prefix + "DispForm.aspx"),
                new Form(Context, PageType.EditForm, prefix + "EditForm.aspx"),
                new Form(Context, PageType.NewForm, prefix + (l.IsLibrary ? "Upload.aspx" : "NewForm.aspx"))
            };
        }
        public Form GetByPageType(PageType formType) { return this.FirstOrDefault(f => f.FormType == formType); }
    }

    public class ListItemCollectionPosition : ClientValueObject
    {
        public string PagingInfo { get; set; }
    }

    public class CamlQuery : ClientValueObject
    {
        public string ViewXml { get; set; }
        public string FolderServerRelativeUrl { get; set; }
        public ListItemCollectionPosition ListItemCollectionPosition { get; set; }
        public bool DatesInUtc { get; set; }
        public bool AllowIncrementalResults { get; set; }

        public static CamlQuery CreateAllItemsQuery()
        {
            return new CamlQuery { ViewXml = "<View Scope=\"RecursiveAll\"><Query></Query></View>" };
        }

        public static CamlQuery CreateAllItemsQuery(int rowLimit, params string[] viewFields)
        {
            var fields = string.Concat((viewFields ?? new string[0]).Select(f => "<FieldRef Name=\"" + SecurityElement.Escape(f) + "\" />"));
            return new CamlQuery { ViewXml = "<View Scope=\"RecursiveAll\"><Query></Query><ViewFields>" + fields + "</ViewFields><RowLimit>" + rowLimit + "</RowLimit></View>" };
        }

        public static CamlQuery CreateAllFoldersQuery()
        {
            return new CamlQuery { ViewXml = "<View Scope=\"RecursiveAll\"><Query><Where><Eq><FieldRef Name=\"FSObjType\" /><Value Type=\"Integer\">1</Value></Eq></Where></Query></View>" };
        }
    }

    public class ListItemCollection : ClientObjectCollection<ListItem>
    {
        private readonly List _list; private readonly CamlQuery _query;
        internal ListItemCollection(ClientRuntimeContext ctx, List list, CamlQuery query) : base(ctx) { _list = list; _query = query ?? new CamlQuery(); }

        public ListItemCollectionPosition ListItemCollectionPosition { get; private set; }

        protected override IEnumerable<ListItem> Fetch()
        {
            if (_list.IsUserInfo)
            {
                var site = _list.ParentWebObject.Store().Site;
                var users = site.Users.OfType<JObject>().Concat(site.Groups.OfType<JObject>()).Select(u => ListItem.UserInfoValues(u)).ToList();
                var matchingUsers = Caml.Apply(users, _query, null, null, out var pos);
                ListItemCollectionPosition = pos;
                return matchingUsers.Select(v => { var i = new ListItem(Context, _list, Convert.ToInt32(v["ID"])); i.SetLoaded(v); return i; }).ToList();
            }
            var l = _list.Store();
            var rows = l.Items.OfType<JObject>().Select(i => ListItem.ReadValues(l, i)).ToList();
            var folder = string.IsNullOrEmpty(_query.FolderServerRelativeUrl) ? l.RootUrl : SiteStore.NormalizeUrl(_query.FolderServerRelativeUrl);
            var matching = Caml.Apply(rows, _query, l, folder, out var position);
            ListItemCollectionPosition = position;
            return matching.Select(v =>
            {
                var item = new ListItem(Context, _list, Convert.ToInt32(v["ID"]));
                item.SetLoaded(v);
                return item;
            }).ToList();
        }

        public ListItem GetById(int id) { return _list.GetItemById(id); }
        public ListItem GetById(string id) { return _list.GetItemById(id); }
    }

    public class ListItem : SecurableObject
    {
        private readonly List _list;
        private int _id;
        private ListItemCreationInformation _create;
        internal Func<StoreList> ListResolver; // for items found by file or folder URL
        internal string FileUrl;
        private File _file;
        private Folder _folder;
        private AttachmentCollection _attachments;
        internal bool JustCreated; // created in this batch: its first update is part of version 1

        internal ListItem(ClientRuntimeContext ctx, List list, int id) : base(ctx) { _list = list; _id = id; }

        internal ListItem(ClientRuntimeContext ctx, List list, ListItemCreationInformation create) : base(ctx)
        {
            _list = list; _create = create; Loaded = true;
            Context.Enqueue(CreatePending);
        }

        internal ListItem(ClientRuntimeContext ctx, string fileUrl) : base(ctx) { FileUrl = fileUrl; }

        internal static Dictionary<string, object> UserInfoValues(JObject principal)
        {
            bool isGroup = principal["Users"] != null;
            return new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase)
            {
                { "ID", (int)principal["Id"] }, { "Id", (int)principal["Id"] },
                { "Title", (string)principal["Title"] },
                { "Name", isGroup ? (string)principal["Title"] : (string)principal["LoginName"] },
                { "EMail", (string)principal["Email"] ?? "" },
                { "IsSiteAdmin", (bool)(principal["IsSiteAdmin"] ?? false) },
                { "Notes", (string)principal["Description"] ?? "" },
                { "ContentType", isGroup ? "SharePointGroup" : "Person" },
                { "FSObjType", 0 }
            };
        }

        internal StoreList StoreListOf()
        {
            if (ListResolver != null) return ListResolver();
            return _list.Store();
        }

        /// <summary>The item's JSON in the store (throws when gone).</summary>
        internal JObject StoreItem(out StoreList list)
        {
            list = StoreListOf();
            JObject item;
            if (FileUrl != null)
            {
                item = list == null ? null : list.ItemByUrl(FileUrl);
                if (item == null) throw ServerException.NotFound("File Not Found.");
                _id = (int)item["Id"];
                return item;
            }
            item = list.ItemById(_id);
            if (item == null) throw ServerException.Argument("Item does not exist. It may have been deleted by another user.");
            return item;
        }

        internal static Dictionary<string, object> ReadValues(StoreList l, JObject item)
        {
            var values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
            foreach (var p in ((JObject)item["Values"]).Properties())
                values[p.Name] = FieldValueStore.FromStore(l, p.Name, p.Value);
            int id = (int)item["Id"];
            values["ID"] = id;
            values["Id"] = id;
            values["FSObjType"] = (int)(item["FSObjType"] ?? 0);
            values["FileSystemObjectType"] = (FileSystemObjectType)(int)(item["FSObjType"] ?? 0);
            values["HasUniqueRoleAssignments"] = (bool)(item["HasUniqueRoleAssignments"] ?? false);
            values["GUID"] = (string)item["UniqueId"] ?? "";
            object title;
            if (!values.TryGetValue("Title", out title) || title == null)
                values["Title"] = null;
            var ct = (string)item["Values"]["ContentType"];
            if (ct == null) values["ContentType"] = (int)(item["FSObjType"] ?? 0) == 1 ? "Folder" : (l.IsLibrary ? "Document" : "Item");
            return values;
        }

        internal override void Refresh()
        {
            if (_list != null && _list.IsUserInfo)
            {
                var site = _list.ParentWebObject.Store().Site;
                var p = site.PrincipalById(_id);
                if (p == null) throw ServerException.Argument("Item does not exist. It may have been deleted by another user.");
                SetLoaded(UserInfoValues(p));
                return;
            }
            StoreList l;
            var item = StoreItem(out l);
            Values.Clear();
            SetLoaded(ReadValues(l, item));
        }

        private void CreatePending()
        {
            if (_create == null) return;
            var info = _create;
            _create = null;
            var l = _list.Store();
            var folder = string.IsNullOrEmpty(info.FolderUrl) ? l.RootUrl : SiteStore.NormalizeUrl(info.FolderUrl.StartsWith("/") ? info.FolderUrl : l.RootUrl + "/" + info.FolderUrl);
            if (!folder.StartsWith(l.RootUrl, StringComparison.OrdinalIgnoreCase)) folder = l.RootUrl;
            JObject item;
            var user = Context.CurrentUser(l.Web.Site);
            if (info.UnderlyingObjectType == FileSystemObjectType.Folder)
            {
                var leaf = info.LeafName;
                if (string.IsNullOrEmpty(leaf)) throw ServerException.Argument("The folder name is empty.");
                var url = folder + "/" + leaf;
                if (l.ItemByUrl(url) != null) throw new ServerException("A file or folder with the name " + url + " already exists.", null, -2130575257, "Microsoft.SharePoint.SPException");
                System.IO.Directory.CreateDirectory(l.DiskPath(url));
                item = l.NewItem(1, url);
                item["Values"]["ContentType"] = "Folder";
                item["Values"]["Title"] = leaf;
                var folderCt = l.ContentTypes.OfType<JObject>().FirstOrDefault(c => ((string)c["Id"]).StartsWith("0x0120"));
                if (folderCt != null) item["Values"]["ContentTypeId"] = (string)folderCt["Id"];
            }
            else
            {
                int next = (int)(l.Json["NextItemId"] ?? 1);
                item = l.NewItem(0, folder + "/" + next + "_.000");
                var ct = l.ContentTypes.OfType<JObject>().FirstOrDefault();
                if (ct != null) { item["Values"]["ContentType"] = (string)ct["Name"]; item["Values"]["ContentTypeId"] = (string)ct["Id"]; }
            }
            item["UniqueId"] = Guid.NewGuid().ToString();
            var userValue = FieldValueStore.UserJson(user);
            item["Values"]["Author"] = userValue;
            item["Values"]["Editor"] = userValue.DeepClone();
            l.Save();
            JustCreated = true;
            _id = (int)item["Id"];
            Values["ID"] = _id; Values["Id"] = _id;
            Values["FileSystemObjectType"] = info.UnderlyingObjectType;
        }

        public int Id { get { if (_id != 0 && !Values.ContainsKey("ID")) return _id; return Get<int>("ID"); } }
        public FileSystemObjectType FileSystemObjectType { get { return Get<FileSystemObjectType>("FileSystemObjectType"); } }
        public string DisplayName { get { var t = Get<object>("Title"); return t != null ? t.ToString() : Get<string>("FileLeafRef"); } }
        public Dictionary<string, object> FieldValues { get { EnsureLoaded(); return new Dictionary<string, object>(Values, StringComparer.Ordinal); } }
        public FieldStringValues FieldValuesAsText { get { EnsureLoaded(); return new FieldStringValues(Context, Values); } }
        public FieldStringValues FieldValuesAsHtml { get { return FieldValuesAsText; } }
        public FieldStringValues FieldValuesForEdit { get { return FieldValuesAsText; } }

        public object this[string fieldName]
        {
            get { object v; if (!Values.TryGetValue(fieldName, out v)) { EnsureLoaded(); Values.TryGetValue(fieldName, out v); } return v; }
            set { Set(fieldName, value); }
        }

        public List ParentList
        {
            get
            {
                if (_list != null) return _list;
                var l = StoreListOf();
                return List.For(Context, l);
            }
        }

        public File File
        {
            get
            {
                if (_file == null)
                {
                    _file = new File(Context, null);
                    _file.UrlResolver = () => { StoreList l; return (string)StoreItem(out l)["Values"]["FileRef"]; };
                }
                return _file;
            }
        }

        public Folder Folder
        {
            get
            {
                if (_folder == null)
                {
                    _folder = new Folder(Context, null);
                    _folder.UrlResolver = () => { StoreList l; return (string)StoreItem(out l)["Values"]["FileRef"]; };
                }
                return _folder;
            }
        }

        public ContentType ContentType
        {
            get
            {
                var ct = new ContentType(Context, null, ParentList, null);
                ct.Finder = (web, list) =>
                {
                    StoreList l; var item = StoreItem(out l);
                    var id = (string)item["Values"]["ContentTypeId"];
                    var name = (string)item["Values"]["ContentType"];
                    return l.ContentTypes.OfType<JObject>().FirstOrDefault(c => (string)c["Id"] == id)
                        ?? l.ContentTypes.OfType<JObject>().FirstOrDefault(c => (string)c["Name"] == name);
                };
                return ct;
            }
        }

        public AttachmentCollection AttachmentFiles { get { return _attachments ?? (_attachments = new AttachmentCollection(Context, this)); } }

        public BasePermissions EffectiveBasePermissions
        {
            get { return Permissions.Effective(Context, SiteStoreData(), EffectiveRoleAssignmentsJson()); }
        }

        internal override JArray OwnRoleAssignments(out Action save)
        {
            StoreList l; var item = StoreItem(out l);
            save = l.Save;
            return (JArray)(item["RoleAssignments"] ?? (item["RoleAssignments"] = new JArray()));
        }

        internal override JArray EffectiveRoleAssignmentsJson()
        {
            StoreList l; var item = StoreItem(out l);
            if ((bool)(item["HasUniqueRoleAssignments"] ?? false)) return (JArray)(item["RoleAssignments"] ?? new JArray());
            return (bool)(l.Json["HasUniqueRoleAssignments"] ?? false) ? l.RoleAssignments : l.Web.EffectiveRoleAssignments;
        }

        internal override StoreSite SiteStoreData() { return StoreListOf().Web.Site; }

        internal override void SetUnique(bool unique, bool copy)
        {
            StoreList l; var item = StoreItem(out l);
            if (unique && !(bool)(item["HasUniqueRoleAssignments"] ?? false))
                item["RoleAssignments"] = copy ? new JArray(EffectiveRoleAssignmentsJson().Select(t => t.DeepClone())) : new JArray();
            item["HasUniqueRoleAssignments"] = unique;
            l.Save();
            Values["HasUniqueRoleAssignments"] = unique;
        }

        public void Update() { QueueSave(true, true); }
        public void SystemUpdate() { QueueSave(false, false); }
        public void UpdateOverwriteVersion() { QueueSave(true, false); }

        private void QueueSave(bool stampEditor, bool newVersion)
        {
            var changes = Dirty.ToDictionary(k => k, k => Values.ContainsKey(k) ? Values[k] : null, StringComparer.OrdinalIgnoreCase);
            Dirty.Clear();
            Context.Enqueue(() =>
            {
                StoreList l; var item = StoreItem(out l);
                var values = (JObject)item["Values"];
                if (newVersion && !JustCreated && (bool)(l.Json["EnableVersioning"] ?? false) && (int)(item["FSObjType"] ?? 0) == 0 && !(values["CheckoutUser"] is JObject))
                    Versioning.Snapshot(l, item, Context, false);
                JustCreated = false;
                foreach (var kv in changes)
                    FieldValueStore.Write(l, values, kv.Key, kv.Value, Context);
                if (stampEditor)
                {
                    var user = Context.CurrentUser(l.Web.Site);
                    if (!changes.ContainsKey("Modified")) values["Modified"] = DateTime.UtcNow.ToString("o");
                    if (!changes.ContainsKey("Editor")) values["Editor"] = FieldValueStore.UserJson(user);
                }
                if (changes.ContainsKey("FileLeafRef") && (int)(item["FSObjType"] ?? 0) == 1)
                    Versioning.RenameFolder(l, item, (string)values["FileLeafRef"]);
                l.Save();
                Values.Clear();
                SetLoaded(ReadValues(l, item));
            });
        }

        public void DeleteObject()
        {
            Context.Enqueue(() =>
            {
                StoreList l; var item = StoreItem(out l);
                Versioning.DeleteItem(l, item);
                l.Save();
            });
        }

        public ClientResult<Guid> Recycle()
        {
            var r = new ClientResult<Guid>(Guid.NewGuid());
            DeleteObject();
            return r;
        }

        public void ValidateUpdateListItem(IList<ListItemFormUpdateValue> formValues, bool bNewDocumentUpdate)
        {
            foreach (var v in formValues) this[v.FieldName] = v.FieldValue;
            Update();
        }
    }

    public class ListItemFormUpdateValue : ClientValueObject
    {
        public string FieldName { get; set; }
        public string FieldValue { get; set; }
        public bool HasException { get; set; }
        public string ErrorMessage { get; set; }
    }

    public class FieldStringValues : ClientObject
    {
        internal FieldStringValues(ClientRuntimeContext ctx, IDictionary<string, object> source) : base(ctx)
        {
            foreach (var kv in source) Values[kv.Key] = FieldValueStore.AsText(kv.Value);
            Loaded = true;
        }
        internal override void Refresh() { }
        public Dictionary<string, string> FieldValues { get { return Values.ToDictionary(k => k.Key, k => (string)k.Value); } }
        public string this[string fieldName] { get { object v; return Values.TryGetValue(fieldName, out v) ? (string)v : null; } }
    }

    // ---------------- field values ----------------

    public class FieldLookupValue : ClientValueObject
    {
        public int LookupId { get; set; }
        public string LookupValue { get; internal set; }
        public override string ToString() { return LookupId + ";#" + LookupValue; }
    }

    public class FieldUserValue : FieldLookupValue
    {
        public string Email { get; internal set; }
        public static FieldUserValue FromUser(string userName)
        {
            return new FieldUserValue { LookupValue = userName, PendingLogin = userName };
        }
        internal string PendingLogin;
    }

    public class FieldUrlValue : ClientValueObject
    {
        public string Url { get; set; }
        public string Description { get; set; }
        public override string ToString() { return Url + ", " + Description; }
    }

    public class FieldGeolocationValue : ClientValueObject
    {
        public double Latitude { get; set; }
        public double Longitude { get; set; }
        public double Altitude { get; set; }
        public double Measure { get; set; }
    }

    /// <summary>Converts item values between the store's JSON and the client value types, by field type.</summary>
    internal static class FieldValueStore
    {
        internal static JObject UserJson(JObject user)
        {
            return new JObject { ["LookupId"] = user["Id"], ["LookupValue"] = user["Title"], ["Email"] = user["Email"] };
        }

        internal static string TypeOf(StoreList l, string name)
        {
            if (l == null) return null;
            var f = l.FieldSchema(name);
            return f == null ? null : (string)f.Attribute("Type");
        }

        internal static object FromStore(StoreList l, string name, JToken token)
        {
            if (token == null || token.Type == JTokenType.Null) return null;
            var type = TypeOf(l, name);
            if (token.Type == JTokenType.Array)
            {
                var arr = (JArray)token;
                if (type == "UserMulti" || type == "User") return arr.Select(t => (FieldUserValue)FromObject(t, true)).ToArray();
                if (type == "LookupMulti" || type == "Lookup") return arr.Select(t => (FieldLookupValue)FromObject(t, false)).ToArray();
                return arr.Select(t => t.ToString()).ToArray();
            }
            if (token.Type == JTokenType.Object)
            {
                var o = (JObject)token;
                if (o["Url"] != null) return new FieldUrlValue { Url = (string)o["Url"], Description = (string)o["Description"] };
                if (o["TermGuid"] != null)
                    return new Taxonomy.TaxonomyFieldValue { Label = (string)o["Label"], TermGuid = (string)o["TermGuid"], WssId = (int)(o["WssId"] ?? -1) };
                return FromObject(o, type == "User" || type == "UserMulti" || o["Email"] != null);
            }
            if (type == "DateTime" || name == "Created" || name == "Modified")
            {
                DateTime d;
                if (DateTime.TryParse(token.ToString(), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind, out d)) return d;
            }
            var v = ((JValue)token).Value;
            if (v is long && (type == "Integer" || type == "Counter")) return Convert.ToInt32(v);
            if (v is long && (type == "Number" || type == "Currency")) return Convert.ToDouble(v);
            if (v is DateTime) return v;
            return v;
        }

        private static FieldLookupValue FromObject(JToken t, bool user)
        {
            if (user) return new FieldUserValue { LookupId = (int)(t["LookupId"] ?? 0), LookupValue = (string)t["LookupValue"], Email = (string)t["Email"] };
            return new FieldLookupValue { LookupId = (int)(t["LookupId"] ?? 0), LookupValue = (string)t["LookupValue"] };
        }

        internal static string AsText(object v)
        {
            if (v == null) return "";
            if (v is DateTime) return ((DateTime)v).ToLocalTime().ToString("g", CultureInfo.CurrentCulture);
            var lv = v as FieldLookupValue;
            if (lv != null) return lv.LookupValue;
            var arr = v as Array;
            if (arr != null && !(v is string)) return string.Join("; ", arr.Cast<object>().Select(AsText));
            return Convert.ToString(v, CultureInfo.InvariantCulture);
        }

        private static readonly string[] Writable = { "Title", "ContentType", "ContentTypeId", "Created", "Modified", "Author", "Editor", "FileLeafRef", "_ModerationStatus", "_ModerationComments", "HTML_x0020_File_x0020_Type", "_CheckinComment" };

        /// <summary>Writes one value into the item's values, converted by the field's type.</summary>
        internal static void Write(StoreList l, JObject values, string name, object value, ClientRuntimeContext ctx)
        {
            var schema = l.FieldSchema(name);
            if (schema == null && !Writable.Contains(name, StringComparer.OrdinalIgnoreCase))
                throw ServerException.Argument("Column '" + name + "' does not exist. It may have been deleted by another user.");
            var key = schema != null ? (string)schema.Attribute("Name") : name;
            var type = schema != null ? (string)schema.Attribute("Type") : null;
            if (value == null || (value is string && (string)value == "" && type != "Text" && type != "Note"))
            {
                values[key] = JValue.CreateNull();
                return;
            }
            values[key] = ToStore(l, type, key, value, ctx);
        }

        private static JToken ToStore(StoreList l, string type, string key, object value, ClientRuntimeContext ctx)
        {
            if (key == "Created" || key == "Modified") type = "DateTime";
            if (key == "Author" || key == "Editor") type = "User";
            if (key == "_ModerationStatus") type = "Integer";
            switch (type)
            {
                case "DateTime":
                    {
                        DateTime d;
                        if (value is DateTime) d = (DateTime)value;
                        else if (!DateTime.TryParse(Convert.ToString(value, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.AssumeLocal, out d)
                            && !DateTime.TryParse(Convert.ToString(value), CultureInfo.CurrentCulture, DateTimeStyles.AssumeLocal, out d))
                            throw ServerException.Argument("Invalid date/time value for field '" + key + "'.");
                        if (d.Kind == DateTimeKind.Unspecified) d = DateTime.SpecifyKind(d, DateTimeKind.Local);
                        return d.ToUniversalTime().ToString("o");
                    }
                case "Number":
                case "Currency":
                    return Convert.ToDouble(value, value is string ? CultureInfo.InvariantCulture : CultureInfo.CurrentCulture);
                case "Integer":
                case "Counter":
                    return Convert.ToInt32(value, CultureInfo.InvariantCulture);
                case "Boolean":
                    {
                        var s = Convert.ToString(value, CultureInfo.InvariantCulture).Trim();
                        return s == "1" || s.Equals("true", StringComparison.OrdinalIgnoreCase) || s.Equals("yes", StringComparison.OrdinalIgnoreCase);
                    }
                case "URL":
                    {
                        var u = value as FieldUrlValue;
                        if (u == null)
                        {
                            var s = Convert.ToString(value);
                            int comma = s.IndexOf(", ", StringComparison.Ordinal);
                            u = comma >= 0 ? new FieldUrlValue { Url = s.Substring(0, comma), Description = s.Substring(comma + 2) } : new FieldUrlValue { Url = s, Description = s };
                        }
                        return new JObject { ["Url"] = u.Url, ["Description"] = u.Description };
                    }
                case "User":
                case "UserMulti":
                    return Lookups(l, value, true, ctx, type == "UserMulti");
                case "Lookup":
                case "LookupMulti":
                    return Lookups(l, value, false, ctx, type == "LookupMulti");
                case "MultiChoice":
                    {
                        var arr = value as IEnumerable<string>;
                        if (arr == null) arr = Convert.ToString(value).Split(new[] { ";#" }, StringSplitOptions.RemoveEmptyEntries);
                        return new JArray(arr.ToArray());
                    }
                default:
                    {
                        var tax = value as Taxonomy.TaxonomyFieldValue;
                        if (tax != null) return new JObject { ["Label"] = tax.Label, ["TermGuid"] = tax.TermGuid, ["WssId"] = tax.WssId };
                        if (value is DateTime) return ((DateTime)value).ToUniversalTime().ToString("o");
                        if (value is bool || value is int || value is long || value is double) return JToken.FromObject(value);
                        var lv = value as FieldLookupValue;
                        if (lv != null) return new JObject { ["LookupId"] = lv.LookupId, ["LookupValue"] = lv.LookupValue };
                        return Convert.ToString(value, CultureInfo.InvariantCulture);
                    }
            }
        }

        /// <summary>Lookup and user values: FieldLookupValue(s), ids, "id;#text" strings or (users) login names.</summary>
        private static JToken Lookups(StoreList l, object value, bool user, ClientRuntimeContext ctx, bool multi)
        {
            var parts = new List<object>();
            if (value is Array && !(value is string)) parts.AddRange(((Array)value).Cast<object>());
            else if (value is string)
            {
                var s = (string)value;
                var tokens = s.Split(new[] { ";#" }, StringSplitOptions.None);
                int dummy;
                if (tokens.Length >= 2 && int.TryParse(tokens[0], out dummy))
                    for (int i = 0; i < tokens.Length; i += 2) parts.Add(tokens[i] + (i + 1 < tokens.Length ? ";#" + tokens[i + 1] : ""));
                else if (s.Contains(";") && multi) parts.AddRange(s.Split(';').Select(p => (object)p.Trim()).Where(p => (string)p != ""));
                else parts.Add(s);
            }
            else parts.Add(value);

            var site = l.Web.Site;
            var result = new JArray();
            foreach (var p in parts)
            {
                var lv = p as FieldLookupValue;
                int id = 0; string text = null;
                if (lv != null)
                {
                    var uv = lv as FieldUserValue;
                    if (uv != null && uv.PendingLogin != null) { var u = site.EnsureUser(uv.PendingLogin, null, null); id = (int)u["Id"]; }
                    else id = lv.LookupId;
                    text = lv.LookupValue;
                }
                else if (p is int || p is long) id = Convert.ToInt32(p);
                else
                {
                    var s = Convert.ToString(p, CultureInfo.InvariantCulture).Trim();
                    var idx = s.IndexOf(";#", StringComparison.Ordinal);
                    if (idx >= 0) { int.TryParse(s.Substring(0, idx), out id); text = s.Substring(idx + 2); }
                    else if (!int.TryParse(s, out id))
                    {
                        if (!user) throw ServerException.Argument("Invalid lookup value '" + s + "'.");
                        var u = site.UserByLogin(s) ?? site.GroupByName(s) ?? site.Users.OfType<JObject>().FirstOrDefault(x => string.Equals((string)x["Title"], s, StringComparison.OrdinalIgnoreCase));
                        if (u == null) u = site.EnsureUser(s, null, null);
                        id = (int)u["Id"];
                    }
                }
                if (user)
                {
                    var u = site.PrincipalById(id);
                    if (u == null) throw ServerException.Argument("The user does not exist or is not unique.");
                    result.Add(new JObject { ["LookupId"] = id, ["LookupValue"] = u["Title"], ["Email"] = u["Email"] ?? "" });
                }
                else
                {
                    result.Add(new JObject { ["LookupId"] = id, ["LookupValue"] = text ?? id.ToString(CultureInfo.InvariantCulture) });
                }
            }
            if (multi) return result;
            return result.Count == 0 ? (JToken)JValue.CreateNull() : result[0];
        }
    }
}
