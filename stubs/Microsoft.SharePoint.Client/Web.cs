// Stand-in for SharePoint's client library (CSOM): Site, Web and the web-level collections over the site store.
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace Microsoft.SharePoint.Client
{
    public class Site : ClientObject
    {
        private Web _rootWeb;

        internal Site(ClientRuntimeContext ctx) : base(ctx) { }

        internal override void Refresh()
        {
            var web = Context.OpenWeb();
            var root = web.RootWeb;
            var site = web.Site;
            SetLoaded(new Dictionary<string, object>
            {
                { "Id", site.Id },
                { "Url", "http://" + Context.SiteUri.Authority + root.ServerRelativeUrl.TrimEnd('/') },
                { "ServerRelativeUrl", root.ServerRelativeUrl }
            });
        }

        public Guid Id { get { return Get<Guid>("Id"); } }
        public string Url { get { return Get<string>("Url"); } }
        public string ServerRelativeUrl { get { return Get<string>("ServerRelativeUrl"); } }
        public bool AllowSelfServiceUpgrade { get { return false; } }

        public FeatureCollection Features
        {
            get { return new FeatureCollection(Context, new StoreArray(() => { var s = Context.OpenWeb().Site; return Tuple.Create((JArray)(s.Json["Features"] ?? (s.Json["Features"] = new JArray())), (Action)s.Save); })); }
        }
        public int CompatibilityLevel { get { return 15; } }

        public Web RootWeb
        {
            get
            {
                if (_rootWeb == null)
                {
                    var web = Context.OpenWeb();
                    _rootWeb = new Web(Context, web.RootWeb.ServerRelativeUrl);
                }
                return _rootWeb;
            }
        }

        public User Owner
        {
            get
            {
                var web = Context.OpenWeb();
                var admin = web.Site.Users.OfType<JObject>().FirstOrDefault(u => (bool)(u["IsSiteAdmin"] ?? false));
                return admin == null ? null : new User(Context, (int)admin["Id"]);
            }
        }

        public Web OpenWeb(string strUrl)
        {
            var root = Context.OpenWeb().RootWeb.ServerRelativeUrl.TrimEnd('/');
            var url = strUrl.StartsWith("/") ? strUrl : root + "/" + strUrl;
            return new Web(Context, SiteStore.NormalizeUrl(url));
        }

        public Web OpenWebById(Guid gWebId)
        {
            var root = Context.OpenWeb().RootWeb;
            var all = new List<StoreWeb> { root };
            for (int i = 0; i < all.Count; i++) all.AddRange(all[i].SubWebs);
            var w = all.FirstOrDefault(x => x.Id == gWebId);
            if (w == null) throw ServerException.NotFound("Web " + gWebId + " not found.");
            return new Web(Context, w.ServerRelativeUrl);
        }
    }

    public class WebCreationInformation
    {
        public string Title { get; set; }
        public string Description { get; set; }
        public string Url { get; set; }
        public string WebTemplate { get; set; }
        public int Language { get; set; }
        public bool UseSamePermissionsAsParentSite { get; set; }
    }

    public class SubwebQuery
    {
        public int ConfigurationFilter { get; set; } = -1;
        public int WebTemplateFilter { get; set; } = -1;
    }

    public class Web : SecurableObject
    {
        private string _url; // server-relative; null = the context's web
        private WebCreationInformation _pending;
        private StoreWeb _pendingParent;
        private ListCollection _lists;
        private WebCollection _webs;
        private FieldCollection _fields, _availableFields;
        private ContentTypeCollection _contentTypes, _availableContentTypes;
        private GroupCollection _siteGroups;
        private UserCollection _siteUsers;
        private RoleDefinitionCollection _roleDefinitions;
        private PropertyValues _allProperties;
        private List _userInfoList;
        private ListTemplateCollection _listTemplates;
        private Navigation _navigation;

        internal Web(ClientRuntimeContext ctx, string serverRelativeUrl) : base(ctx) { _url = serverRelativeUrl; }

        internal Web(ClientRuntimeContext ctx, StoreWeb parent, WebCreationInformation info) : base(ctx)
        {
            _pendingParent = parent; _pending = info; Loaded = true;
            Values["Title"] = info.Title; Values["Description"] = info.Description;
            _url = SiteStore.NormalizeUrl(parent.ServerRelativeUrl.TrimEnd('/') + "/" + info.Url);
        }

        internal string UrlKey { get { return _url ?? Context.WebServerRelativeUrl; } }

        internal StoreWeb Store()
        {
            var w = SiteStore.OpenWeb(Context.Host, UrlKey);
            if (w == null)
            {
                if (_url == null) Context.OpenWeb();
                throw ServerException.NotFound("File Not Found. No web at " + UrlKey);
            }
            return w;
        }

        internal void CreatePending()
        {
            if (_pending == null) return;
            var info = _pending;
            _pending = null;
            var url = "http://" + Context.SiteUri.Authority + _url;
            if (SiteStore.OpenWeb(Context.Host, _url) != null)
                throw new ServerException("The Web site address \"" + _url + "\" is already in use.", null, -2147024713, "Microsoft.SharePoint.SPException");
            var web = SiteStore.EnsureWeb(url, info.Title, null, string.IsNullOrEmpty(info.WebTemplate) ? "STS#0" : info.WebTemplate, info.Language == 0 ? 1033 : info.Language);
            web.Json["Description"] = info.Description ?? "";
            web.Json["HasUniqueRoleAssignments"] = !info.UseSamePermissionsAsParentSite;
            if (!info.UseSamePermissionsAsParentSite)
                web.Json["RoleAssignments"] = new JArray(_pendingParent.EffectiveRoleAssignments.Select(t => t.DeepClone()));
            web.Save();
        }

        internal override void Refresh()
        {
            CreatePending();
            var w = Store();
            var j = w.Json;
            SetLoaded(new Dictionary<string, object>
            {
                { "Id", w.Id },
                { "Title", (string)j["Title"] },
                { "Description", (string)j["Description"] },
                { "Language", (int)(j["Language"] ?? 1033) },
                { "ServerRelativeUrl", w.ServerRelativeUrl },
                { "Url", "http://" + Context.SiteUri.Authority + w.ServerRelativeUrl.TrimEnd('/') },
                { "Created", DateTime.Parse((string)j["Created"], null, System.Globalization.DateTimeStyles.RoundtripKind) },
                { "LastItemModifiedDate", DateTime.Parse((string)j["LastItemModifiedDate"], null, System.Globalization.DateTimeStyles.RoundtripKind) },
                { "HasUniqueRoleAssignments", (bool)(j["HasUniqueRoleAssignments"] ?? false) },
                { "WebTemplate", (string)j["WebTemplate"] },
                { "Configuration", (short)(int)(j["Configuration"] ?? 0) },
                { "MasterUrl", (string)j["MasterUrl"] ?? w.RootWeb.ServerRelativeUrl.TrimEnd('/') + "/_catalogs/masterpage/seattle.master" },
                { "CustomMasterUrl", (string)j["CustomMasterUrl"] ?? w.RootWeb.ServerRelativeUrl.TrimEnd('/') + "/_catalogs/masterpage/seattle.master" },
                { "QuickLaunchEnabled", (bool)(j["QuickLaunchEnabled"] ?? true) },
                { "TreeViewEnabled", (bool)(j["TreeViewEnabled"] ?? false) },
                { "UIVersion", (int)(j["UIVersion"] ?? 15) },
                { "RecycleBinEnabled", true },
                { "ServerRelativeUrlParent", w.ParentWeb == null ? null : w.ParentWeb.ServerRelativeUrl }
            });
        }

        public Guid Id { get { return Get<Guid>("Id"); } }
        public string Title { get { return Get<string>("Title"); } set { Set("Title", value); } }
        public string Description { get { return Get<string>("Description"); } set { Set("Description", value); } }
        public uint Language { get { return Get<uint>("Language"); } }
        public string ServerRelativeUrl { get { return Get<string>("ServerRelativeUrl") ?? UrlKey; } set { Set("ServerRelativeUrl", value); } }
        public string Url { get { return Get<string>("Url"); } }
        public DateTime Created { get { return Get<DateTime>("Created"); } }
        public DateTime LastItemModifiedDate { get { return Get<DateTime>("LastItemModifiedDate"); } }
        public string WebTemplate { get { return Get<string>("WebTemplate"); } }
        public short Configuration { get { return Get<short>("Configuration"); } }
        public string MasterUrl { get { return Get<string>("MasterUrl"); } set { Set("MasterUrl", value); } }
        public string CustomMasterUrl { get { return Get<string>("CustomMasterUrl"); } set { Set("CustomMasterUrl", value); } }
        public bool QuickLaunchEnabled { get { return Get<bool>("QuickLaunchEnabled"); } set { Set("QuickLaunchEnabled", value); } }
        public bool TreeViewEnabled { get { return Get<bool>("TreeViewEnabled"); } set { Set("TreeViewEnabled", value); } }
        public int UIVersion { get { return Get<int>("UIVersion"); } set { Set("UIVersion", value); } }
        public bool RecycleBinEnabled { get { return Get<bool>("RecycleBinEnabled"); } }
        public bool IsMultilingual { get { return false; } }
        public bool NoCrawl { get { return Get<bool>("NoCrawl"); } set { Set("NoCrawl", value); } }

        public override bool HasUniqueRoleAssignments { get { return Get<bool>("HasUniqueRoleAssignments"); } }

        internal override JArray OwnRoleAssignments(out Action save)
        {
            var w = Store();
            save = w.Save;
            return w.RoleAssignments;
        }

        internal override JArray EffectiveRoleAssignmentsJson() { return Store().EffectiveRoleAssignments; }
        internal override StoreSite SiteStoreData() { return Store().Site; }
        internal override void SetUnique(bool unique, bool copy)
        {
            var w = Store();
            if (unique && !(bool)(w.Json["HasUniqueRoleAssignments"] ?? false))
                w.Json["RoleAssignments"] = copy ? new JArray(w.EffectiveRoleAssignments.Select(t => t.DeepClone())) : new JArray();
            w.Json["HasUniqueRoleAssignments"] = unique;
            w.Save();
            Values["HasUniqueRoleAssignments"] = unique;
        }

        public ListCollection Lists { get { return _lists ?? (_lists = new ListCollection(Context, this)); } }
        public WebCollection Webs { get { return _webs ?? (_webs = new WebCollection(Context, this, false)); } }
        public FieldCollection Fields { get { return _fields ?? (_fields = new FieldCollection(Context, this, null, false)); } }
        public FieldCollection AvailableFields { get { return _availableFields ?? (_availableFields = new FieldCollection(Context, this, null, true)); } }
        public ContentTypeCollection ContentTypes { get { return _contentTypes ?? (_contentTypes = new ContentTypeCollection(Context, this, null, false)); } }
        public ContentTypeCollection AvailableContentTypes { get { return _availableContentTypes ?? (_availableContentTypes = new ContentTypeCollection(Context, this, null, true)); } }
        public GroupCollection SiteGroups { get { return _siteGroups ?? (_siteGroups = new GroupCollection(Context, this)); } }
        public UserCollection SiteUsers { get { return _siteUsers ?? (_siteUsers = new UserCollection(Context, this, 0)); } }
        public RoleDefinitionCollection RoleDefinitions { get { return _roleDefinitions ?? (_roleDefinitions = new RoleDefinitionCollection(Context, this)); } }
        public PropertyValues AllProperties { get { return _allProperties ?? (_allProperties = new PropertyValues(Context, this)); } }
        public List SiteUserInfoList { get { return _userInfoList ?? (_userInfoList = List.UserInfo(Context, this)); } }
        public ListTemplateCollection ListTemplates { get { return _listTemplates ?? (_listTemplates = new ListTemplateCollection(Context, this)); } }
        public Navigation Navigation { get { return _navigation ?? (_navigation = new Navigation(Context, this)); } }
        public Workflow.WorkflowAssociationCollection WorkflowAssociations
        {
            get { return new Workflow.WorkflowAssociationCollection(Context, StoreArray.OfWeb(this, "WorkflowAssociations"), () => Tuple.Create(Store().Id, Guid.Empty)); }
        }

        public Microsoft.BusinessData.MetadataModel.Entity GetEntity(string @namespace, string name) { return new Microsoft.BusinessData.MetadataModel.Entity(Context, @namespace, name); }

        public Workflow.WorkflowTemplateCollection WorkflowTemplates { get { return new Workflow.WorkflowTemplateCollection(Context, this); } }

        public FeatureCollection Features { get { return new FeatureCollection(Context, StoreArray.OfWeb(this, "Features")); } }

        public Folder RootFolder
        {
            get { var f = new Folder(Context, null); f.UrlResolver = () => UrlKey; return f; }
        }

        public Web ParentWeb { get { var p = Store().ParentWeb; return p == null ? null : new Web(Context, p.ServerRelativeUrl); } }

        public User CurrentUser
        {
            get
            {
                var u = new User(Context, 0);
                u.Resolver = site => Context.CurrentUser(site);
                return u;
            }
        }

        public BasePermissions EffectiveBasePermissions
        {
            get { return Permissions.Effective(Context, SiteStoreData(), EffectiveRoleAssignmentsJson()); }
        }

        public ClientResult<bool> DoesUserHavePermissions(BasePermissions permissionMask)
        {
            var result = new ClientResult<bool>();
            Context.Enqueue(() =>
            {
                var eff = EffectiveBasePermissions;
                result.Value = (eff.Low & permissionMask.Low) == permissionMask.Low && (eff.High & permissionMask.High) == permissionMask.High;
            });
            return result;
        }

        public File GetFileByServerRelativeUrl(string serverRelativeUrl) { return new File(Context, Absolutize(serverRelativeUrl)); }
        public File GetFileByUrl(string fileUrl) { return new File(Context, Absolutize(fileUrl)); }
        public Folder GetFolderByServerRelativeUrl(string serverRelativeUrl) { return new Folder(Context, Absolutize(serverRelativeUrl)); }
        public List GetList(string strUrl) { return List.ByUrl(Context, this, Absolutize(strUrl)); }
        public List GetListUsingPath(string strUrl) { return GetList(strUrl); }

        /// <summary>Server-relative form of a URL given absolute, server-relative or relative to this web.</summary>
        internal string Absolutize(string url)
        {
            if (string.IsNullOrEmpty(url)) return UrlKey;
            Uri abs;
            if (Uri.TryCreate(url, UriKind.Absolute, out abs) && (abs.Scheme == "http" || abs.Scheme == "https")) return SiteStore.NormalizeUrl(abs.AbsolutePath);
            if (url.StartsWith("/")) return SiteStore.NormalizeUrl(url);
            return SiteStore.NormalizeUrl(UrlKey.TrimEnd('/') + "/" + url);
        }

        public ListItem GetListItem(string strUrl) { return new File(Context, Absolutize(strUrl)).ListItemAllFields; }

        public User EnsureUser(string logonName)
        {
            var user = new User(Context, 0);
            Context.Enqueue(() =>
            {
                var site = Store().Site;
                var u = site.EnsureUser(logonName, null, null);
                user.Bind((int)u["Id"]);
            });
            return user;
        }

        public User GetUserById(int userId) { return new User(Context, userId); }

        public WebCollection GetSubwebsForCurrentUser(SubwebQuery query) { return new WebCollection(Context, this, true); }

        public WebTemplateCollection GetAvailableWebTemplates(uint lcid, bool doIncludeCrossLanguage)
        {
            return new WebTemplateCollection(Context, this, lcid, doIncludeCrossLanguage);
        }

        public void Update()
        {
            var dirty = Dirty.ToList();
            Context.Enqueue(() =>
            {
                var w = Store();
                foreach (var key in dirty)
                {
                    object v;
                    if (!Values.TryGetValue(key, out v)) continue;
                    w.Json[key] = v == null ? JValue.CreateNull() : JToken.FromObject(v);
                }
                w.Save();
                foreach (var k in dirty) Dirty.Remove(k);
            });
        }

        public void DeleteObject()
        {
            Context.Enqueue(() =>
            {
                var w = Store();
                if (w.ParentWeb == null) throw ServerException.Argument("The root web of a site cannot be deleted.");
                if (w.SubWebs.Any()) throw new ServerException("Attempt to delete a Web site that has subsites.");
                System.IO.Directory.Delete(w.Folder, true);
            });
        }
    }

    public class WebCollection : ClientObjectCollection<Web>
    {
        private readonly Web _parent;
        internal WebCollection(ClientRuntimeContext ctx, Web parent, bool forCurrentUser) : base(ctx) { _parent = parent; }

        protected override IEnumerable<Web> Fetch()
        {
            return _parent.Store().SubWebs.Select(w =>
            {
                var web = new Web(Context, w.ServerRelativeUrl);
                web.Refresh();
                return web;
            });
        }

        public Web Add(WebCreationInformation parameters)
        {
            var parent = _parent.Store();
            var web = new Web(Context, parent, parameters);
            Context.Enqueue(web.CreatePending);
            return web;
        }
    }

    /// <summary>A property bag (of a web, or of a folder), read from and written to the store.</summary>
    public class PropertyValues : ClientObject
    {
        private readonly Func<JObject> _bag;   // the bag in freshly read store JSON
        private readonly Action<JObject> _save; // saves the JSON that holds the bag

        internal PropertyValues(ClientRuntimeContext ctx, Web web) : base(ctx)
        {
            StoreWeb current = null;
            _bag = () => { current = web.Store(); return current.AllProperties; };
            _save = bag => current.Save();
        }

        internal PropertyValues(ClientRuntimeContext ctx, Func<JObject> bag, Action<JObject> save) : base(ctx) { _bag = bag; _save = save; }

        internal override void Refresh()
        {
            var props = _bag() ?? new JObject();
            Values.Clear();
            foreach (var p in props.Properties()) Values[p.Name] = p.Value is JValue ? ((JValue)p.Value).Value : p.Value.ToString();
            Loaded = true;
        }

        public Dictionary<string, object> FieldValues { get { EnsureLoaded(); return new Dictionary<string, object>(Values); } }

        public object this[string fieldName]
        {
            get { object v; if (!Values.TryGetValue(fieldName, out v)) { EnsureLoaded(); Values.TryGetValue(fieldName, out v); } return v; }
            set
            {
                Set(fieldName, value);
                Context.Enqueue(() =>
                {
                    var bag = _bag();
                    if (bag == null) throw ServerException.NotFound("File Not Found.");
                    bag[fieldName] = value == null ? JValue.CreateNull() : new JValue(value);
                    _save(bag);
                    Dirty.Remove(fieldName);
                });
            }
        }

        public bool FieldValueExists(string fieldName) { EnsureLoaded(); return Values.ContainsKey(fieldName); }
    }

    public class WebTemplate : ClientObject
    {
        internal WebTemplate(ClientRuntimeContext ctx, JObject j) : base(ctx)
        {
            Values["Name"] = (string)j["Name"]; Values["Title"] = (string)j["Title"]; Values["Description"] = (string)j["Description"];
            Values["Lcid"] = (int)(j["Lcid"] ?? 1033); Values["IsHidden"] = (bool)(j["IsHidden"] ?? false);
            Loaded = true;
        }
        internal override void Refresh() { }
        public string Name { get { return Get<string>("Name"); } }
        public string Title { get { return Get<string>("Title"); } }
        public string Description { get { return Get<string>("Description"); } }
        public uint Lcid { get { return Get<uint>("Lcid"); } }
        public bool IsHidden { get { return Get<bool>("IsHidden"); } }
        public bool IsRootWebOnly { get { return false; } }
        public bool IsSubWebOnly { get { return false; } }
        public int Id { get { int n; return int.TryParse((Name ?? "").Split('#').Last(), out n) ? n : 0; } }
        public string DisplayCategory { get { return "Collaboration"; } }
    }

    public class WebTemplateCollection : ClientObjectCollection<WebTemplate>
    {
        private readonly Web _web; private readonly uint _lcid; private readonly bool _cross;
        internal WebTemplateCollection(ClientRuntimeContext ctx, Web web, uint lcid, bool cross) : base(ctx) { _web = web; _lcid = lcid; _cross = cross; }
        protected override IEnumerable<WebTemplate> Fetch()
        {
            return _web.Store().Site.WebTemplates.OfType<JObject>()
                .Where(t => _cross || (uint)(int)(t["Lcid"] ?? 1033) == _lcid)
                .Select(t => new WebTemplate(Context, t));
        }
        public WebTemplate GetByName(string name) { return this.FirstOrDefault(t => string.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase)); }
    }

    public class ListTemplate : ClientObject
    {
        internal ListTemplate(ClientRuntimeContext ctx, JObject j) : base(ctx)
        {
            Values["Name"] = (string)j["Name"]; Values["InternalName"] = (string)j["InternalName"]; Values["ListTemplateTypeKind"] = (int)j["Type"];
            Values["BaseType"] = (int)j["BaseType"]; Values["FeatureId"] = Guid.Parse((string)j["FeatureId"]); Values["Description"] = (string)j["Description"];
            Values["Hidden"] = (bool)(j["Hidden"] ?? false);
            Loaded = true;
        }
        internal override void Refresh() { }
        public string Name { get { return Get<string>("Name"); } }
        public string InternalName { get { return Get<string>("InternalName"); } }
        public int ListTemplateTypeKind { get { return Get<int>("ListTemplateTypeKind"); } }
        public BaseType BaseType { get { return Get<BaseType>("BaseType"); } }
        public Guid FeatureId { get { return Get<Guid>("FeatureId"); } }
        public string Description { get { return Get<string>("Description"); } }
        public bool Hidden { get { return Get<bool>("Hidden"); } }
        public bool IsCustomTemplate { get { return false; } }
        public bool OnQuickLaunch { get { return true; } }
        public bool Unique { get { return false; } }
        public bool AllowsFolderCreation { get { return BaseType == BaseType.DocumentLibrary; } }
        public string ImageUrl { get { return ""; } }
    }

    public class ListTemplateCollection : ClientObjectCollection<ListTemplate>
    {
        private readonly Web _web;
        internal ListTemplateCollection(ClientRuntimeContext ctx, Web web) : base(ctx) { _web = web; }
        protected override IEnumerable<ListTemplate> Fetch()
        {
            return _web.Store().Site.ListTemplates.OfType<JObject>().Select(t => new ListTemplate(Context, t));
        }
        public ListTemplate GetByName(string name) { return this.FirstOrDefault(t => string.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase)); }
    }

    /// <summary>Navigation nodes of a web, kept in _web.json (QuickLaunch, TopNavigationBar).</summary>
    public class Navigation : ClientObject
    {
        private readonly Web _web;
        internal Navigation(ClientRuntimeContext ctx, Web web) : base(ctx) { _web = web; }
        internal override void Refresh()
        {
            var j = _web.Store().Json;
            SetLoaded(new Dictionary<string, object> { { "UseShared", (bool)(j["InheritTopNavigation"] ?? true) } });
        }
        public bool UseShared { get { return Get<bool>("UseShared"); } set { Set("UseShared", value); } }
        public NavigationNodeCollection QuickLaunch { get { return new NavigationNodeCollection(Context, _web, "QuickLaunch", null); } }
        public NavigationNodeCollection TopNavigationBar { get { return new NavigationNodeCollection(Context, _web, "TopNavigationBar", null); } }
    }

    public class NavigationNodeCreationInformation
    {
        public string Title { get; set; }
        public string Url { get; set; }
        public bool IsExternal { get; set; }
        public bool AsLastNode { get; set; }
        public NavigationNode PreviousNode { get; set; }
    }

    public class NavigationNode : ClientObject
    {
        private readonly NavigationNodeCollection _owner;
        internal NavigationNode(ClientRuntimeContext ctx, NavigationNodeCollection owner, JObject j) : base(ctx)
        {
            _owner = owner;
            Values["Id"] = (int)(j["Id"] ?? 0); Values["Title"] = (string)j["Title"]; Values["Url"] = (string)j["Url"]; Values["IsExternal"] = (bool)(j["IsExternal"] ?? false);
            Json = j; Loaded = true;
        }
        internal JObject Json;
        internal override void Refresh() { }
        public int Id { get { return Get<int>("Id"); } }
        public string Title { get { return Get<string>("Title"); } set { Set("Title", value); } }
        public string Url { get { return Get<string>("Url"); } set { Set("Url", value); } }
        public bool IsExternal { get { return Get<bool>("IsExternal"); } }
        public bool IsVisible { get { return true; } }
        public NavigationNodeCollection Children { get { return _owner.ChildrenOf(this); } }
    }

    public class NavigationNodeCollection : ClientObjectCollection<NavigationNode>
    {
        private readonly Web _web; private readonly string _key; private readonly NavigationNode _parent;
        internal NavigationNodeCollection(ClientRuntimeContext ctx, Web web, string key, NavigationNode parent) : base(ctx) { _web = web; _key = key; _parent = parent; }

        private JArray Array(StoreWeb w)
        {
            if (_parent != null) return (JArray)(_parent.Json["Children"] ?? (_parent.Json["Children"] = new JArray()));
            return (JArray)(w.Json[_key] ?? (w.Json[_key] = new JArray()));
        }

        protected override IEnumerable<NavigationNode> Fetch()
        {
            return Array(_web.Store()).OfType<JObject>().Select(j => new NavigationNode(Context, this, j));
        }

        internal NavigationNodeCollection ChildrenOf(NavigationNode node) { return new NavigationNodeCollection(Context, _web, _key, node); }

        public NavigationNode Add(NavigationNodeCreationInformation parameters)
        {
            var j = new JObject { ["Title"] = parameters.Title, ["Url"] = parameters.Url, ["IsExternal"] = parameters.IsExternal, ["Children"] = new JArray() };
            var node = new NavigationNode(Context, this, j);
            Context.Enqueue(() =>
            {
                var w = _web.Store();
                var site = w.Site;
                j["Id"] = site.NewPrincipalId() + 1000;
                site.Save();
                Array(w).Add(j);
                w.Save();
                node.Values["Id"] = (int)j["Id"];
            });
            return node;
        }
    }
}
