// Stand-in for SharePoint's client library (CSOM): features, exception handling scopes, sharing information,
// the Online tenant administration, user profiles and document sets, over the site store.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace Microsoft.SharePoint.Client
{
    public enum FeatureDefinitionScope { None = 0, Farm = 1, Site = 2, Web = 3 }

    /// <summary>An activated feature (its id kept in the web's or site's "Features" array).</summary>
    public class Feature : ClientObject
    {
        internal Feature(ClientRuntimeContext ctx, Guid id) : base(ctx) { Values["DefinitionId"] = id; Loaded = true; }
        internal override void Refresh() { }
        public Guid DefinitionId { get { return Get<Guid>("DefinitionId"); } }
        public string DisplayName { get { return DefinitionId.ToString(); } }
    }

    public class FeatureCollection : ClientObjectCollection<Feature>
    {
        private readonly StoreArray _array;
        internal FeatureCollection(ClientRuntimeContext ctx, StoreArray array) : base(ctx) { _array = array; }

        protected override IEnumerable<Feature> Fetch()
        {
            Action save;
            return _array.Open(out save).Select(t => new Feature(Context, Guid.Parse((string)t))).ToList();
        }

        public Feature GetById(Guid featureId)
        {
            var f = new Feature(Context, featureId);
            return f;
        }

        public Feature Add(Guid featureId, bool force, FeatureDefinitionScope featdefScope)
        {
            var f = new Feature(Context, featureId);
            Context.Enqueue(() =>
            {
                Action save;
                var arr = _array.Open(out save);
                if (arr.Any(t => Guid.Parse((string)t) == featureId))
                {
                    if (!force) throw new ServerException("Feature with Id '" + featureId + "' is already activated at scope.");
                    return;
                }
                arr.Add(featureId.ToString());
                save();
            });
            return f;
        }

        public void Remove(Guid featureId, bool force)
        {
            Context.Enqueue(() =>
            {
                Action save;
                var arr = _array.Open(out save);
                var t = arr.FirstOrDefault(x => Guid.Parse((string)x) == featureId);
                if (t == null) { if (!force) throw new ServerException("Feature with Id '" + featureId + "' is not activated at this scope."); return; }
                t.Remove();
                save();
            });
        }
    }

    /// <summary>
    /// Try/catch/finally around queued requests: what is queued inside StartTry runs with its failure caught,
    /// StartCatch's requests run only after a failure, StartFinally's always.
    /// </summary>
    public class ExceptionHandlingScope
    {
        private readonly ClientRuntimeContext _ctx;
        private int _scopeStart = -1, _tryStart = -1, _catchStart = -1, _finallyStart = -1, _tryEnd = -1, _catchEnd = -1, _finallyEnd = -1;

        public ExceptionHandlingScope(ClientRuntimeContext context) { _ctx = context; }

        public bool HasException { get; private set; }
        public string ErrorMessage { get; private set; }
        public int ServerErrorCode { get; private set; }
        public string ServerErrorTypeName { get; private set; }
        public string ServerErrorValue { get; private set; }
        public string ServerStackTrace { get { return ""; } }
        public bool Processed { get; private set; }
        public Guid ServerErrorDetails { get { return Guid.Empty; } }

        private sealed class Marker : IDisposable
        {
            private readonly Action _end;
            internal Marker(Action end) { _end = end; }
            public void Dispose() { _end(); }
        }

        public IDisposable StartScope()
        {
            _scopeStart = _ctx.QueueCount;
            return new Marker(EndScope);
        }

        public IDisposable StartTry() { _tryStart = _ctx.QueueCount; return new Marker(() => _tryEnd = _ctx.QueueCount); }
        public IDisposable StartCatch() { _catchStart = _ctx.QueueCount; return new Marker(() => _catchEnd = _ctx.QueueCount); }
        public IDisposable StartFinally() { _finallyStart = _ctx.QueueCount; return new Marker(() => _finallyEnd = _ctx.QueueCount); }

        private void EndScope()
        {
            var all = _ctx.TakeQueue(_scopeStart);
            Func<int, int, List<Action>> slice = (from, to) => from < 0 ? new List<Action>() : all.Skip(from - _scopeStart).Take(to - from).ToList();
            var tryActions = slice(_tryStart, _tryEnd);
            var catchActions = slice(_catchStart, _catchEnd);
            var finallyActions = slice(_finallyStart, _finallyEnd);
            _ctx.Enqueue(() =>
            {
                Processed = true;
                try
                {
                    foreach (var a in tryActions) a();
                }
                catch (ServerException ex)
                {
                    HasException = true; ErrorMessage = ex.Message; ServerErrorCode = ex.ServerErrorCode; ServerErrorTypeName = ex.ServerErrorTypeName; ServerErrorValue = ex.ServerErrorValue;
                    foreach (var a in catchActions) a();
                }
                catch (Exception ex)
                {
                    HasException = true; ErrorMessage = ex.Message; ServerErrorCode = -1; ServerErrorTypeName = ex.GetType().FullName;
                    foreach (var a in catchActions) a();
                }
                finally
                {
                    foreach (var a in finallyActions) a();
                }
            });
        }
    }

    public enum SharingLinkKind { Uninitialized = 0, Direct = 1, OrganizationView = 2, OrganizationEdit = 3, AnonymousView = 4, AnonymousEdit = 5, Flexible = 6 }

    public class SharingLinkInfo : ClientValueObject
    {
        public string Url { get; set; }
        public SharingLinkKind LinkKind { get; set; }
        public string Created { get; set; }
        public string Expiration { get; set; }
        public bool IsActive { get; set; }
        public bool AllowsAnonymousAccess { get; set; }
        public bool IsEditLink { get; set; }
        public string ShareId { get; set; }
        public string PasswordLastModified { get; set; }
        public PrincipalInfoValue CreatedBy { get; set; }
        public PrincipalInfoValue LastModifiedBy { get; set; }
    }

    /// <summary>Who created or changed a sharing link.</summary>
    public class PrincipalInfoValue : ClientValueObject
    {
        public int Id { get; set; }
        public string LoginName { get; set; }
        public string Name { get; set; }
        public string Email { get; set; }
    }

    public class ObjectSharingInformationUser : ClientObject
    {
        internal ObjectSharingInformationUser(ClientRuntimeContext ctx, JObject u) : base(ctx)
        {
            Values["Id"] = (int)u["Id"]; Values["LoginName"] = (string)u["LoginName"]; Values["Name"] = (string)u["Title"];
            Values["Email"] = (string)u["Email"]; Values["IsSiteAdmin"] = (bool)(u["IsSiteAdmin"] ?? false); Loaded = true;
        }
        internal override void Refresh() { }
        public int Id { get { return Get<int>("Id"); } }
        public string LoginName { get { return Get<string>("LoginName"); } }
        public string Name { get { return Get<string>("Name"); } }
        public string Email { get { return Get<string>("Email"); } }
        public bool IsSiteAdmin { get { return Get<bool>("IsSiteAdmin"); } }
    }

    /// <summary>Sharing state of an item: the principals with access, from its role assignments. No sharing links are kept.</summary>
    public class ObjectSharingInformation : ClientObject
    {
        private readonly SecurableObject _target;
        private List<ObjectSharingInformationUser> _users = new List<ObjectSharingInformationUser>();

        internal ObjectSharingInformation(ClientRuntimeContext ctx, SecurableObject target) : base(ctx) { _target = target; }

        public static ObjectSharingInformation GetObjectSharingInformation(ClientRuntimeContext context, SecurableObject securableObject, bool excludeCurrentUser, bool excludeSiteAdmin, bool excludeSecurityGroups, bool retrieveAnonymousLinks, bool retrieveUserInfoDetails, bool checkForAccessRequests, bool retrievePermissionLevels = false)
        {
            return new ObjectSharingInformation(context, securableObject);
        }

        public static ObjectSharingInformation GetListItemSharingInformation(ClientRuntimeContext context, Guid listID, int itemID, bool excludeCurrentUser, bool excludeSiteAdmin, bool excludeSecurityGroups, bool retrieveAnonymousLinks, bool retrieveUserInfoDetails, bool checkForAccessRequests, bool retrievePermissionLevels)
        {
            var web = ((ClientContext)context).Web;
            return new ObjectSharingInformation(context, web.Lists.GetById(listID).GetItemById(itemID));
        }

        internal override void Refresh()
        {
            var site = _target.SiteStoreData();
            var assignments = _target.EffectiveRoleAssignmentsJson();
            var ids = assignments.OfType<JObject>().Select(a => (int)a["PrincipalId"]).ToList();
            var users = new List<JObject>();
            foreach (var id in ids)
            {
                var u = site.UserById(id);
                if (u != null) users.Add(u);
                var g = site.GroupById(id);
                if (g != null) users.AddRange(((JArray)(g["Users"] ?? new JArray())).Select(x => site.UserById((int)x)).Where(x => x != null));
            }
            _users = users.GroupBy(u => (int)u["Id"]).Select(g => new ObjectSharingInformationUser(Context, g.First())).ToList();
            SetLoaded(new Dictionary<string, object>
            {
                { "IsSharedWithMany", _users.Count > 1 }, { "IsSharedWithGuest", false }, { "IsSharedWithSecurityGroup", false },
                { "HasPendingAccessRequests", false }, { "CanManagePermissions", true }, { "AnonymousEditLink", "" }, { "AnonymousViewLink", "" },
                { "IsFolder", false }, { "HasPermissionLevels", true }
            });
        }

        public bool IsSharedWithMany { get { return Get<bool>("IsSharedWithMany"); } }
        public bool IsSharedWithGuest { get { return Get<bool>("IsSharedWithGuest"); } }
        public bool IsSharedWithSecurityGroup { get { return Get<bool>("IsSharedWithSecurityGroup"); } }
        public bool HasPendingAccessRequests { get { return Get<bool>("HasPendingAccessRequests"); } }
        public bool CanManagePermissions { get { return Get<bool>("CanManagePermissions"); } }
        public string AnonymousEditLink { get { return Get<string>("AnonymousEditLink"); } }
        public string AnonymousViewLink { get { return Get<string>("AnonymousViewLink"); } }
        public bool IsFolder { get { return Get<bool>("IsFolder"); } }
        public bool HasPermissionLevels { get { return Get<bool>("HasPermissionLevels"); } }
        public SharingLinkInfo[] SharingLinks { get { EnsureLoaded(); return new SharingLinkInfo[0]; } }

        public ObjectSharingInformationUserCollection GetSharedWithUsers()
        {
            var c = new ObjectSharingInformationUserCollection(Context, this);
            return c;
        }

        internal List<ObjectSharingInformationUser> Users { get { EnsureLoaded(); return _users; } }
    }

    public class ObjectSharingInformationUserCollection : ClientObjectCollection<ObjectSharingInformationUser>
    {
        private readonly ObjectSharingInformation _info;
        internal ObjectSharingInformationUserCollection(ClientRuntimeContext ctx, ObjectSharingInformation info) : base(ctx) { _info = info; }
        protected override IEnumerable<ObjectSharingInformationUser> Fetch() { _info.Refresh(); return _info.Users.ToList(); }
    }

    public class ServerUnauthorizedAccessException : ServerException
    {
        public ServerUnauthorizedAccessException(string message) : base(message, null, -2147024891, "System.UnauthorizedAccessException") { }
    }
}

namespace Microsoft.SharePoint.Client.DocumentSet
{
    /// <summary>Document sets: folders with a document set content type.</summary>
    public class DocumentSet : ClientObject
    {
        private readonly Folder _folder;
        internal DocumentSet(ClientRuntimeContext ctx, Folder folder) : base(ctx) { _folder = folder; }
        internal override void Refresh() { _folder.Refresh(); Loaded = true; }
        public Folder Folder { get { return _folder; } }

        public static ClientResult<string> Create(ClientRuntimeContext context, Folder parentFolder, string name, ContentTypeId ctid)
        {
            var result = new ClientResult<string>();
            var sub = parentFolder.Folders.Add(name);
            context.Enqueue(() =>
            {
                var url = sub.Url();
                var list = SiteStore.ListContaining(context.Host, url);
                var item = list == null ? null : list.ItemByUrl(url);
                if (item == null) throw ServerException.NotFound("File Not Found.");
                item["Values"]["ContentTypeId"] = ctid == null ? "0x0120D520" : ctid.StringValue;
                item["Values"]["HTML_x0020_File_x0020_Type"] = "SharePoint.DocumentSet";
                var ct = list.ContentTypes.OfType<JObject>().FirstOrDefault(c => ctid != null && (string)c["Id"] == ctid.StringValue);
                item["Values"]["ContentType"] = ct == null ? "Document Set" : (string)ct["Name"];
                list.Save();
                result.Value = url;
            });
            return result;
        }

        public static DocumentSet GetDocumentSet(ClientRuntimeContext context, Folder folder) { return new DocumentSet(context, folder); }
    }
}

namespace Microsoft.SharePoint.Client.UserProfiles
{
    /// <summary>User profiles, read from the site users of the store.</summary>
    public class PeopleManager : ClientObject
    {
        public PeopleManager(ClientRuntimeContext context) : base(context) { Loaded = true; }
        internal override void Refresh() { }

        public PersonProperties GetPropertiesFor(string accountName) { return new PersonProperties(Context, accountName); }
        public PersonProperties GetMyProperties() { return new PersonProperties(Context, null); }

        public ClientResult<string> GetUserProfilePropertyFor(string accountName, string propertyName)
        {
            var p = GetPropertiesFor(accountName);
            var r = new ClientResult<string>();
            Context.Enqueue(() => { p.Refresh(); string v; r.Value = p.UserProfileProperties.TryGetValue(propertyName, out v) ? v : null; });
            return r;
        }

        public void SetSingleValueProfileProperty(string accountName, string propertyName, string propertyValue)
        {
            Context.Enqueue(() =>
            {
                var site = Context.OpenWeb().Site;
                var u = site.UserByLogin(accountName);
                if (u == null) throw new ServerException("User profile not found: " + accountName);
                var props = (JObject)(u["Profile"] ?? (u["Profile"] = new JObject()));
                props[propertyName] = propertyValue;
                site.Save();
            });
        }
    }

    public class PersonProperties : ClientObject
    {
        private readonly string _account;
        internal PersonProperties(ClientRuntimeContext ctx, string account) : base(ctx) { _account = account; }

        internal override void Refresh()
        {
            var site = Context.OpenWeb().Site;
            var u = _account == null ? Context.CurrentUser(site) : site.UserByLogin(_account);
            if (u == null) throw new ServerException("User profile not found: " + _account);
            var props = new Dictionary<string, string>
            {
                { "AccountName", (string)u["LoginName"] }, { "PreferredName", (string)u["Title"] }, { "WorkEmail", (string)u["Email"] ?? "" }
            };
            var extra = u["Profile"] as JObject;
            if (extra != null) foreach (var p in extra.Properties()) props[p.Name] = (string)p.Value;
            SetLoaded(new Dictionary<string, object>
            {
                { "AccountName", (string)u["LoginName"] }, { "DisplayName", (string)u["Title"] }, { "Email", (string)u["Email"] ?? "" },
                { "UserProfileProperties", props }, { "ServerObjectIsNullValue", false }
            });
        }

        public string AccountName { get { return Get<string>("AccountName"); } }
        public string DisplayName { get { return Get<string>("DisplayName"); } }
        public string Email { get { return Get<string>("Email"); } }
        public string Title { get { string v; return UserProfileProperties.TryGetValue("Title", out v) ? v : ""; } }
        public string PersonalUrl { get { return ""; } }
        public string PictureUrl { get { return ""; } }
        public IDictionary<string, string> UserProfileProperties { get { return Get<Dictionary<string, string>>("UserProfileProperties") ?? new Dictionary<string, string>(); } }
    }
}

namespace Microsoft.Online.SharePoint.TenantAdministration
{
    using Microsoft.SharePoint.Client;

    /// <summary>A long-running tenant operation; the stand-in completes each operation when it runs.</summary>
    public class SpoOperation : ClientObject
    {
        internal SpoOperation(ClientRuntimeContext ctx) : base(ctx) { Values["IsComplete"] = false; Values["PollingInterval"] = 1000; Loaded = true; }
        internal override void Refresh() { }
        public bool IsComplete { get { return Get<bool>("IsComplete"); } }
        public int PollingInterval { get { return Get<int>("PollingInterval"); } }
        internal void Complete() { Values["IsComplete"] = true; }
    }

    public class SiteCreationProperties
    {
        public string Url { get; set; }
        public string Title { get; set; }
        public string Owner { get; set; }
        public string Template { get; set; }
        public uint Lcid { get; set; }
        public int TimeZoneId { get; set; }
        public long StorageMaximumLevel { get; set; }
        public double UserCodeMaximumLevel { get; set; }
        public int CompatibilityLevel { get; set; }
    }

    public class SiteProperties : ClientObject
    {
        internal SiteProperties(ClientRuntimeContext ctx, StoreWeb root) : base(ctx)
        {
            var site = root.Site;
            Values["Url"] = "http://" + ctx.SiteUri.Authority + root.ServerRelativeUrl.TrimEnd('/');
            Values["Title"] = root.Title;
            Values["Template"] = (string)root.Json["WebTemplate"] + "#" + (int)(root.Json["Configuration"] ?? 0);
            var owner = site.Users.OfType<JObject>().FirstOrDefault(u => (bool)(u["IsSiteAdmin"] ?? false));
            Values["Owner"] = owner == null ? "" : (string)owner["LoginName"];
            Values["Status"] = "Active";
            Values["LastContentModifiedDate"] = DateTime.Parse((string)root.Json["LastItemModifiedDate"], null, System.Globalization.DateTimeStyles.RoundtripKind);
            Loaded = true;
        }
        internal override void Refresh() { }
        public string Url { get { return Get<string>("Url"); } }
        public string Title { get { return Get<string>("Title"); } }
        public string Template { get { return Get<string>("Template"); } }
        public string Owner { get { return Get<string>("Owner"); } }
        public string Status { get { return Get<string>("Status"); } }
        public DateTime LastContentModifiedDate { get { return Get<DateTime>("LastContentModifiedDate"); } }
        public long StorageMaximumLevel { get { return 0; } }
        public long StorageUsage { get { return 0; } }
        public int LockState { get { return 0; } }
    }

    public class SPOSitePropertiesEnumerable : ClientObjectCollection<SiteProperties>
    {
        private readonly Func<IEnumerable<SiteProperties>> _fetch;
        internal SPOSitePropertiesEnumerable(ClientRuntimeContext ctx, Func<IEnumerable<SiteProperties>> fetch) : base(ctx) { _fetch = fetch; }
        protected override IEnumerable<SiteProperties> Fetch() { return _fetch().ToList(); }
        public int NextStartIndex { get { return -1; } }
    }

    /// <summary>Tenant administration over the store: site collections are the top webs of each host folder.</summary>
    public class Tenant : ClientObject
    {
        public Tenant(ClientRuntimeContext context) : base(context) { }
        internal override void Refresh() { Loaded = true; }

        private string Host(string url) { return new Uri(url).Host; }

        public SpoOperation SetSiteAdmin(string siteUrl, string loginName, bool isSiteAdmin)
        {
            var op = new SpoOperation(Context);
            Context.Enqueue(() =>
            {
                var web = SiteStore.OpenWeb(new Uri(siteUrl));
                if (web == null) throw ServerException.NotFound("Cannot get site " + siteUrl + ".");
                if (string.IsNullOrEmpty(loginName)) throw new ServerException("The user does not exist or is not unique.");
                var site = web.Site;
                var u = site.EnsureUser(loginName, null, null);
                u["IsSiteAdmin"] = isSiteAdmin;
                site.Save();
                op.Complete();
            });
            return op;
        }

        public SpoOperation CreateSite(SiteCreationProperties siteCreationProperties)
        {
            var op = new SpoOperation(Context);
            Context.Enqueue(() =>
            {
                var uri = new Uri(siteCreationProperties.Url);
                if (SiteStore.OpenWeb(uri) != null) throw new ServerException("A site already exists at url " + siteCreationProperties.Url + ".");
                SiteStore.EnsureWeb(siteCreationProperties.Url, siteCreationProperties.Title, siteCreationProperties.Owner,
                    string.IsNullOrEmpty(siteCreationProperties.Template) ? "STS#0" : siteCreationProperties.Template,
                    siteCreationProperties.Lcid == 0 ? 1033 : (int)siteCreationProperties.Lcid);
                op.Complete();
            });
            return op;
        }

        public SpoOperation RemoveSite(string siteUrl)
        {
            var op = new SpoOperation(Context);
            Context.Enqueue(() =>
            {
                var web = SiteStore.OpenWeb(new Uri(siteUrl));
                if (web == null) throw ServerException.NotFound("Cannot get site " + siteUrl + ".");
                System.IO.Directory.Delete(web.Folder, true);
                op.Complete();
            });
            return op;
        }

        public SiteProperties GetSitePropertiesByUrl(string url, bool includeDetail)
        {
            var web = SiteStore.OpenWeb(new Uri(url));
            if (web == null) throw ServerException.NotFound("Cannot get site " + url + ".");
            return new SiteProperties(Context, web.RootWeb);
        }

        public SPOSitePropertiesEnumerable GetSiteProperties(int startIndex, bool includeDetail)
        {
            return new SPOSitePropertiesEnumerable(Context, () =>
            {
                var hostFolder = SiteStore.HostFolder(Context.Host);
                var roots = new List<StoreWeb>();
                Action<string, string> scan = null;
                scan = (dir, url) =>
                {
                    if (!System.IO.Directory.Exists(dir)) return;
                    if (System.IO.File.Exists(System.IO.Path.Combine(dir, SiteStore.SiteFile)))
                    {
                        var w = SiteStore.OpenWeb(Context.Host, url);
                        if (w != null) roots.Add(w);
                        return;
                    }
                    foreach (var d in System.IO.Directory.GetDirectories(dir)) scan(d, url.TrimEnd('/') + "/" + System.IO.Path.GetFileName(d));
                };
                scan(hostFolder, "/");
                return roots.Skip(startIndex).Select(r => new SiteProperties(Context, r));
            });
        }
    }
}

namespace Microsoft.Online.SharePoint.TenantManagement
{
    public enum SharingCapabilities { Disabled = 0, ExternalUserSharingOnly = 1, ExternalUserAndGuestSharing = 2, ExistingExternalUserSharingOnly = 3 }
}

namespace Microsoft.Online.SharePoint.Client.Tenant
{
    /// <summary>Tenant client helpers; the tenant's own types live in TenantAdministration.</summary>
    public static class TenantClientInfo
    {
        public const string Name = "Tenant";
    }
}

namespace Microsoft.BusinessData.MetadataModel
{
    using Microsoft.BusinessData.MetadataModel.Collections;
    using Microsoft.BusinessData.Runtime;
    using Microsoft.SharePoint.Client;

    /// <summary>
    /// An external content type, kept in _site.json "ExternalData":
    /// [{Namespace, Name, LobSystem, Instances [names], IdentifierField, Rows [{field: value}]}].
    /// </summary>
    public class Entity : ClientObject
    {
        private readonly string _namespace, _name;
        internal Entity(ClientRuntimeContext ctx, string ns, string name) : base(ctx) { _namespace = ns; _name = name; }

        internal JObject Json()
        {
            var site = Context.OpenWeb().Site;
            var all = (JArray)(site.Json["ExternalData"] ?? new JArray());
            var j = all.OfType<JObject>().FirstOrDefault(e => (string)e["Namespace"] == _namespace && (string)e["Name"] == _name);
            if (j == null) throw new ServerException("The external content type " + _namespace + "." + _name + " does not exist.");
            return j;
        }

        internal override void Refresh()
        {
            var j = Json();
            SetLoaded(new Dictionary<string, object> { { "Namespace", _namespace }, { "Name", _name }, { "EstimatedInstanceCount", ((JArray)(j["Rows"] ?? new JArray())).Count } });
        }

        public string Namespace { get { return _namespace; } }
        public string Name { get { return _name; } }
        public int EstimatedInstanceCount { get { return Get<int>("EstimatedInstanceCount"); } }

        public LobSystem GetLobSystem() { return new LobSystem(Context, this); }

        public EntityInstance FindSpecificDefault(EntityIdentity identity, LobSystemInstance lobSystemInstance)
        {
            return new EntityInstance(Context, () =>
            {
                var j = Json();
                var idField = (string)j["IdentifierField"] ?? "Id";
                var key = Convert.ToString(identity.Identifiers.FirstOrDefault(), System.Globalization.CultureInfo.InvariantCulture);
                var row = ((JArray)(j["Rows"] ?? new JArray())).OfType<JObject>().FirstOrDefault(r => Convert.ToString(((JValue)r[idField]).Value, System.Globalization.CultureInfo.InvariantCulture) == key);
                if (row == null) throw new ServerException("No external item with identifier " + key + ".");
                return row;
            });
        }

        public EntityInstanceCollection FindFiltered(FilterCollection filterList, string nameOfFinder, LobSystemInstance lobSystemInstance)
        {
            return new EntityInstanceCollection(Context, () =>
            {
                var rows = ((JArray)(Json()["Rows"] ?? new JArray())).OfType<JObject>();
                foreach (var f in filterList.Filters)
                {
                    var filter = f;
                    if (filter.Value == null) continue;
                    var text = Convert.ToString(filter.Value).Trim('*', '%');
                    rows = rows.Where(r => r[filter.Name] != null && Convert.ToString(((JValue)r[filter.Name]).Value).IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0);
                }
                return rows.ToList();
            });
        }

        public FilterCollection GetFilters(string methodName) { return new FilterCollection(Context); }
    }

    public class LobSystem : ClientObject
    {
        private readonly Entity _entity;
        internal LobSystem(ClientRuntimeContext ctx, Entity entity) : base(ctx) { _entity = entity; }
        internal override void Refresh() { SetLoaded(new Dictionary<string, object> { { "Name", (string)_entity.Json()["LobSystem"] } }); }
        public string Name { get { return Get<string>("Name"); } }
        public LobSystemInstanceCollection GetLobSystemInstances() { return new LobSystemInstanceCollection(Context, _entity); }
    }

    public class LobSystemInstance : ClientObject
    {
        internal LobSystemInstance(ClientRuntimeContext ctx, string name) : base(ctx) { Values["Name"] = name; Loaded = true; }
        internal override void Refresh() { }
        public string Name { get { return Get<string>("Name"); } }
    }

    public class Filter : ClientObject
    {
        internal Filter(ClientRuntimeContext ctx, string name) : base(ctx) { Values["Name"] = name; Loaded = true; }
        internal override void Refresh() { }
        public string Name { get { return Get<string>("Name"); } }
        public object Value { get; set; }
    }
}

namespace Microsoft.BusinessData.MetadataModel.Collections
{
    using Microsoft.BusinessData.Runtime;
    using Microsoft.SharePoint.Client;

    public class LobSystemInstanceCollection : ClientObjectCollection<LobSystemInstance>
    {
        private readonly Microsoft.BusinessData.MetadataModel.Entity _entity;
        internal LobSystemInstanceCollection(ClientRuntimeContext ctx, Microsoft.BusinessData.MetadataModel.Entity entity) : base(ctx) { _entity = entity; }
        protected override IEnumerable<LobSystemInstance> Fetch()
        {
            var j = _entity.Json();
            return ((JArray)(j["Instances"] ?? new JArray((string)j["LobSystem"] ?? "Instance"))).Select(n => new LobSystemInstance(Context, (string)n)).ToList();
        }
    }

    public class EntityInstanceCollection : ClientObjectCollection<EntityInstance>
    {
        private readonly Func<List<JObject>> _rows;
        internal EntityInstanceCollection(ClientRuntimeContext ctx, Func<List<JObject>> rows) : base(ctx) { _rows = rows; }
        protected override IEnumerable<EntityInstance> Fetch()
        {
            return _rows().Select(r => { var row = r; var e = new EntityInstance(Context, () => row); e.Refresh(); return e; }).ToList();
        }
    }
}

namespace Microsoft.BusinessData.Runtime
{
    using Microsoft.SharePoint.Client;

    public class EntityIdentity : ClientObject
    {
        public EntityIdentity(ClientRuntimeContext context, object[] identifierValues) : base(context) { Identifiers = identifierValues ?? new object[0]; Loaded = true; }
        internal override void Refresh() { }
        public object[] Identifiers { get; private set; }
    }

    public class EntityInstance : ClientObject
    {
        private readonly Func<JObject> _row;
        internal EntityInstance(ClientRuntimeContext ctx, Func<JObject> row) : base(ctx) { _row = row; }
        internal override void Refresh()
        {
            var r = _row();
            SetLoaded(r.Properties().ToDictionary(p => p.Name, p => p.Value is JValue ? ((JValue)p.Value).Value : (object)p.Value.ToString()));
        }
        public IDictionary<string, object> FieldValues { get { EnsureLoaded(); return new Dictionary<string, object>(Values); } }
        public object this[string fieldName] { get { EnsureLoaded(); object v; return Values.TryGetValue(fieldName, out v) ? v : null; } set { Values[fieldName] = value; } }
    }
}

namespace Microsoft.BusinessData.MetadataModel
{
    using Microsoft.SharePoint.Client;

    public class FilterCollection : ClientObjectCollection<Filter>
    {
        internal readonly List<Filter> Filters = new List<Filter>();
        internal FilterCollection(ClientRuntimeContext ctx) : base(ctx) { Loaded = true; }
        protected override IEnumerable<Filter> Fetch() { return Filters.ToList(); }
        public bool SetFilterValue(string filterName, uint valueIndex, object value)
        {
            var f = Filters.FirstOrDefault(x => x.Name == filterName);
            if (f == null) { f = new Filter(Context, filterName); Filters.Add(f); Items.Add(f); }
            f.Value = value;
            return true;
        }
    }
}
