// Stand-in for SharePoint's client library (CSOM): users, groups, role definitions, role assignments, permissions.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Microsoft.SharePoint.Client.StandIn;
using Microsoft.SharePoint.Client.Utilities;
using Newtonsoft.Json.Linq;

namespace Microsoft.SharePoint.Client
{
    public enum PermissionKind
    {
        EmptyMask = 0, ViewListItems = 1, AddListItems = 2, EditListItems = 3, DeleteListItems = 4, ApproveItems = 5,
        OpenItems = 6, ViewVersions = 7, DeleteVersions = 8, CancelCheckout = 9, ManagePersonalViews = 10, ManageLists = 12,
        ViewFormPages = 13, AnonymousSearchAccessList = 14, Open = 17, ViewPages = 18, AddAndCustomizePages = 19,
        ApplyThemeAndBorder = 20, ApplyStyleSheets = 21, ViewUsageData = 22, CreateSSCSite = 23, ManageSubwebs = 24,
        CreateGroups = 25, ManagePermissions = 26, BrowseDirectories = 27, BrowseUserInfo = 28, AddDelPrivateWebParts = 29,
        UpdatePersonalWebParts = 30, ManageWeb = 31, AnonymousSearchAccessWebLists = 32, UseClientIntegration = 37,
        UseRemoteAPIs = 38, ManageAlerts = 39, CreateAlerts = 40, EditMyUserInfo = 41, EnumeratePermissions = 63, FullMask = 65
    }

    public enum RoleType { None = 0, Guest = 1, Reader = 2, Contributor = 3, WebDesigner = 4, Administrator = 5, Editor = 6 }

    /// <summary>A 64-bit permission mask.</summary>
    public class BasePermissions : ClientValueObject
    {
        public uint Low { get; set; }
        public uint High { get; set; }

        public void Set(PermissionKind perm)
        {
            if (perm == PermissionKind.FullMask) { Low = uint.MaxValue; High = 0x7FFFFFFF; return; }
            if (perm == PermissionKind.EmptyMask) { ClearAll(); return; }
            int bit = (int)perm - 1;
            if (bit < 32) Low |= 1u << bit; else High |= 1u << (bit - 32);
        }

        public void Clear(PermissionKind perm)
        {
            int bit = (int)perm - 1;
            if (bit < 0 || bit > 63) return;
            if (bit < 32) Low &= ~(1u << bit); else High &= ~(1u << (bit - 32));
        }

        public void ClearAll() { Low = 0; High = 0; }

        public bool Has(PermissionKind perm)
        {
            if (perm == PermissionKind.EmptyMask) return true;
            if (perm == PermissionKind.FullMask) return High == 0x7FFFFFFF && Low == uint.MaxValue;
            int bit = (int)perm - 1;
            return bit < 32 ? (Low & (1u << bit)) != 0 : (High & (1u << (bit - 32))) != 0;
        }

        public bool HasPermissions(uint high, uint low) { return (High & high) == high && (Low & low) == low; }
        public uint GetHigh() { return High; }
        public uint GetLow() { return Low; }

        internal static BasePermissions From(JObject roleDef)
        {
            return new BasePermissions { Low = (uint)(long)roleDef["Low"], High = (uint)(long)roleDef["High"] };
        }
    }

    internal static class Permissions
    {
        /// <summary>What the caller may do under these role assignments: the union of its roles (all for a site admin).</summary>
        internal static BasePermissions Effective(ClientRuntimeContext ctx, StoreSite site, JArray assignments)
        {
            var result = new BasePermissions();
            var user = ctx.CurrentUser(site);
            if ((bool)(user["IsSiteAdmin"] ?? false)) { result.Set(PermissionKind.FullMask); return result; }
            int uid = (int)user["Id"];
            var principals = new HashSet<int> { uid };
            foreach (var g in site.Groups.OfType<JObject>())
                if (((JArray)(g["Users"] ?? new JArray())).Any(x => (int)x == uid)) principals.Add((int)g["Id"]);
            foreach (var ra in assignments.OfType<JObject>())
            {
                if (!principals.Contains((int)ra["PrincipalId"])) continue;
                foreach (var rid in (JArray)ra["RoleDefinitionIds"])
                {
                    var rd = site.RoleDefinitions.OfType<JObject>().FirstOrDefault(r => (int)r["Id"] == (int)rid);
                    if (rd == null) continue;
                    var bp = BasePermissions.From(rd);
                    result.Low |= bp.Low; result.High |= bp.High;
                }
            }
            return result;
        }
    }

    /// <summary>Objects that carry role assignments (webs, lists, items).</summary>
    public abstract class SecurableObject : ClientObject
    {
        private RoleAssignmentCollection _roleAssignments;

        protected SecurableObject(ClientRuntimeContext ctx) : base(ctx) { }

        public virtual bool HasUniqueRoleAssignments { get { return Get<bool>("HasUniqueRoleAssignments"); } }

        public RoleAssignmentCollection RoleAssignments { get { return _roleAssignments ?? (_roleAssignments = new RoleAssignmentCollection(Context, this)); } }
        public SecurableObject FirstUniqueAncestorSecurableObject { get { return this; } }

        internal abstract JArray OwnRoleAssignments(out Action save);
        internal abstract JArray EffectiveRoleAssignmentsJson();
        internal abstract StoreSite SiteStoreData();
        internal abstract void SetUnique(bool unique, bool copy);

        public virtual void BreakRoleInheritance(bool copyRoleAssignments, bool clearSubscopes)
        {
            Context.Enqueue(() => SetUnique(true, copyRoleAssignments));
        }

        public virtual void ResetRoleInheritance()
        {
            Context.Enqueue(() => SetUnique(false, false));
        }
    }

    public class Principal : ClientObject
    {
        internal int BoundId;
        internal Func<StoreSite, JObject> Resolver;

        internal Principal(ClientRuntimeContext ctx, int id) : base(ctx) { BoundId = id; }

        internal void Bind(int id) { BoundId = id; Loaded = false; Values.Clear(); Values["Id"] = id; }

        internal StoreSite Site() { return Context.OpenWeb().Site; }

        internal JObject Json() { return Json(Site()); }

        /// <summary>The principal's JSON within the given site data (so that changes to it are saved with that site).</summary>
        internal JObject Json(StoreSite site)
        {
            if (Resolver != null)
            {
                var j = Resolver(site);
                if (j != null) BoundId = (int)j["Id"];
                return j;
            }
            return site.PrincipalById(BoundId);
        }

        internal override void Refresh()
        {
            var j = Json();
            if (j == null) throw new ServerException("User cannot be found.", null, -2146232832, "Microsoft.SharePoint.SPException");
            var isGroup = j["Users"] != null;
            var values = new Dictionary<string, object>
            {
                { "Id", (int)j["Id"] },
                { "Title", (string)j["Title"] },
                { "LoginName", isGroup ? (string)j["Title"] : (string)j["LoginName"] },
                { "PrincipalType", isGroup ? PrincipalType.SharePointGroup : PrincipalType.User },
                { "Email", (string)j["Email"] ?? "" },
                { "IsSiteAdmin", (bool)(j["IsSiteAdmin"] ?? false) },
                { "Description", (string)j["Description"] ?? "" },
                { "OwnerId", (int)(j["OwnerId"] ?? 0) }
            };
            SetLoaded(values);
        }

        public int Id { get { if (!Values.ContainsKey("Id") && BoundId != 0 && Resolver == null) return BoundId; return Get<int>("Id"); } }
        public string Title { get { return Get<string>("Title"); } set { Set("Title", value); } }
        public string LoginName { get { return Get<string>("LoginName"); } }
        public PrincipalType PrincipalType { get { return Get<PrincipalType>("PrincipalType"); } }
        public bool IsHiddenInUI { get { return false; } }
    }

    public class User : Principal
    {
        private GroupCollection _groups;
        internal User(ClientRuntimeContext ctx, int id) : base(ctx, id) { }
        public string Email { get { return Get<string>("Email"); } set { Set("Email", value); } }
        public bool IsSiteAdmin { get { return Get<bool>("IsSiteAdmin"); } set { Set("IsSiteAdmin", value); } }
        public UserIdInfo UserId { get { return new UserIdInfo { NameId = LoginName, NameIdIssuer = "urn:office:idp:activedirectory" }; } }
        public GroupCollection Groups { get { return _groups ?? (_groups = new GroupCollection(Context, this)); } }

        public void Update()
        {
            var dirty = Dirty.ToList();
            Context.Enqueue(() =>
            {
                var site = Site();
                var j = Json(site);
                foreach (var k in dirty) { object v; if (Values.TryGetValue(k, out v)) j[k] = v == null ? JValue.CreateNull() : JToken.FromObject(v); }
                site.Save();
                Dirty.Clear();
            });
        }
    }

    public class UserIdInfo : ClientValueObject
    {
        public string NameId { get; set; }
        public string NameIdIssuer { get; set; }
    }

    public class Group : Principal
    {
        private UserCollection _users;
        internal Group(ClientRuntimeContext ctx, int id) : base(ctx, id) { }

        public string Description { get { return Get<string>("Description"); } set { Set("Description", value); } }
        public UserCollection Users { get { return _users ?? (_users = new UserCollection(Context, null, 0) { Group = this }); } }
        public bool AllowMembersEditMembership { get { return false; } set { } }
        public bool AllowRequestToJoinLeave { get { return false; } set { } }
        public bool AutoAcceptRequestToJoinLeave { get { return false; } set { } }
        public bool OnlyAllowMembersViewMembership { get { return false; } set { } }
        public string OwnerTitle { get { var o = Owner; return o == null ? null : o.Title; } }

        public Principal Owner
        {
            get
            {
                int ownerId = Get<int>("OwnerId");
                if (ownerId == 0) return null;
                var site = Site();
                if (site.GroupById(ownerId) != null) return new Group(Context, ownerId);
                return new User(Context, ownerId);
            }
            set { Set("OwnerId", value == null ? 0 : value.Id); }
        }

        public void Update()
        {
            var dirty = Dirty.ToList();
            Context.Enqueue(() =>
            {
                var site = Site();
                var j = Json(site);
                foreach (var k in dirty) { object v; if (Values.TryGetValue(k, out v)) j[k] = v == null ? JValue.CreateNull() : JToken.FromObject(v); }
                site.Save();
                Dirty.Clear();
            });
        }
    }

    public class UserCreationInformation
    {
        public string LoginName { get; set; }
        public string Title { get; set; }
        public string Email { get; set; }
    }

    public class GroupCreationInformation
    {
        public string Title { get; set; }
        public string Description { get; set; }
    }

    /// <summary>Site users (web), or the members of a group.</summary>
    public class UserCollection : ClientObjectCollection<User>
    {
        private readonly Web _web;
        internal Group Group;
        internal UserCollection(ClientRuntimeContext ctx, Web web, int unused) : base(ctx) { _web = web; }

        private StoreSite Site() { return _web != null ? _web.Store().Site : Context.OpenWeb().Site; }

        private JObject GroupJson(StoreSite site)
        {
            var g = Group.Json(site);
            if (g == null) throw new ServerException("Group cannot be found.");
            return g;
        }

        protected override IEnumerable<User> Fetch()
        {
            var site = Site();
            IEnumerable<JObject> users = site.Users.OfType<JObject>();
            if (Group != null)
            {
                var ids = ((JArray)(GroupJson(site)["Users"] ?? new JArray())).Select(x => (int)x).ToList();
                users = ids.Select(site.UserById).Where(u => u != null);
            }
            return users.Select(u => { var user = new User(Context, (int)u["Id"]); user.Refresh(); return user; }).ToList();
        }

        public User GetById(int id) { return new User(Context, id); }

        public User GetByLoginName(string loginName)
        {
            var u = new User(Context, 0);
            u.Resolver = s => s.UserByLogin(loginName);
            return u;
        }

        public User GetByEmail(string emailAddress)
        {
            var u = new User(Context, 0);
            u.Resolver = s => s.Users.OfType<JObject>().FirstOrDefault(x => string.Equals((string)x["Email"], emailAddress, StringComparison.OrdinalIgnoreCase));
            return u;
        }

        public User AddUser(User user)
        {
            Context.Enqueue(() =>
            {
                var site = Site();
                var uj = user.Json(site);
                if (uj == null) throw new ServerException("User cannot be found.");
                if (Group != null)
                {
                    var g = GroupJson(site);
                    var members = (JArray)(g["Users"] ?? (g["Users"] = new JArray()));
                    if (!members.Any(x => (int)x == (int)uj["Id"])) members.Add((int)uj["Id"]);
                    site.Save();
                }
            });
            return user;
        }

        public User Add(UserCreationInformation parameters)
        {
            var user = new User(Context, 0);
            Context.Enqueue(() =>
            {
                var site = Site();
                var u = site.EnsureUser(parameters.LoginName, parameters.Title, parameters.Email);
                user.Bind((int)u["Id"]);
                if (Group != null)
                {
                    var g = site.GroupByName((string)GroupJson(site)["Title"]);
                    var members = (JArray)(g["Users"] ?? (g["Users"] = new JArray()));
                    if (!members.Any(x => (int)x == (int)u["Id"])) members.Add((int)u["Id"]);
                }
                site.Save();
            });
            return user;
        }

        public void Remove(User user) { RemoveWhere(s => user.Json(s)); }
        public void RemoveById(int id) { RemoveWhere(s => s.UserById(id)); }
        public void RemoveByLoginName(string loginName) { RemoveWhere(s => s.UserByLogin(loginName)); }

        private void RemoveWhere(Func<StoreSite, JObject> find)
        {
            Context.Enqueue(() =>
            {
                var site = Site();
                var u = find(site);
                if (u == null) throw new ServerException("User cannot be found.");
                int id = (int)u["Id"];
                if (Group != null)
                {
                    var g = site.GroupByName((string)GroupJson(site)["Title"]);
                    var members = (JArray)(g["Users"] ?? new JArray());
                    foreach (var m in members.Where(x => (int)x == id).ToList()) m.Remove();
                }
                else
                {
                    foreach (var x in site.Users.OfType<JObject>().Where(x => (int)x["Id"] == id).ToList()) x.Remove();
                }
                site.Save();
            });
        }
    }

    /// <summary>Site groups (web), or the groups a user belongs to.</summary>
    public class GroupCollection : ClientObjectCollection<Group>
    {
        private readonly Web _web; private readonly User _user;
        internal GroupCollection(ClientRuntimeContext ctx, Web web) : base(ctx) { _web = web; }
        internal GroupCollection(ClientRuntimeContext ctx, User user) : base(ctx) { _user = user; }

        private StoreSite Site() { return _web != null ? _web.Store().Site : Context.OpenWeb().Site; }

        protected override IEnumerable<Group> Fetch()
        {
            var site = Site();
            IEnumerable<JObject> groups = site.Groups.OfType<JObject>();
            if (_user != null)
            {
                var uj = _user.Json(site);
                int uid = uj == null ? -1 : (int)uj["Id"];
                groups = groups.Where(g => ((JArray)(g["Users"] ?? new JArray())).Any(x => (int)x == uid));
            }
            return groups.Select(g => { var grp = new Group(Context, (int)g["Id"]); grp.Refresh(); return grp; }).ToList();
        }

        public Group GetById(int id) { return new Group(Context, id); }

        public Group GetByName(string name)
        {
            var g = new Group(Context, 0);
            g.Resolver = s => s.GroupByName(name);
            return g;
        }

        public Group Add(GroupCreationInformation parameters)
        {
            var group = new Group(Context, 0);
            Context.Enqueue(() =>
            {
                var site = Site();
                if (site.GroupByName(parameters.Title) != null)
                    throw new ServerException("The specified name is already in use.", null, -2146232832, "Microsoft.SharePoint.SPException");
                var owner = Context.CurrentUser(site);
                var g = new JObject
                {
                    ["Id"] = site.NewPrincipalId(),
                    ["Title"] = parameters.Title,
                    ["Description"] = parameters.Description ?? "",
                    ["OwnerId"] = owner["Id"],
                    ["Users"] = new JArray()
                };
                site.Groups.Add(g);
                site.Save();
                group.Bind((int)g["Id"]);
            });
            return group;
        }

        public void Remove(Group group) { RemoveWhere(s => group.Json(s)); }
        public void RemoveById(int id) { RemoveWhere(s => s.GroupById(id)); }
        public void RemoveByLoginName(string loginName) { RemoveWhere(s => s.GroupByName(loginName)); }

        private void RemoveWhere(Func<StoreSite, JObject> find)
        {
            Context.Enqueue(() =>
            {
                var site = Site();
                var g = find(site);
                if (g == null) throw new ServerException("Group cannot be found.");
                int id = (int)g["Id"];
                foreach (var x in site.Groups.OfType<JObject>().Where(x => (int)x["Id"] == id).ToList()) x.Remove();
                site.Save();
            });
        }
    }

    public class RoleDefinitionCreationInformation
    {
        public string Name { get; set; }
        public string Description { get; set; }
        public BasePermissions BasePermissions { get; set; }
        public int Order { get; set; }
    }

    public class RoleDefinition : ClientObject
    {
        internal Func<StoreSite, JObject> Finder;

        internal RoleDefinition(ClientRuntimeContext ctx, Func<StoreSite, JObject> finder) : base(ctx) { Finder = finder; }

        internal StoreSite Site() { return Context.OpenWeb().Site; }

        internal JObject Json(StoreSite site)
        {
            var j = Finder(site);
            if (j == null) throw new ServerException("Cannot find the role definition.", null, -2146232832, "Microsoft.SharePoint.SPException");
            return j;
        }

        internal override void Refresh()
        {
            var j = Json(Site());
            SetLoaded(new Dictionary<string, object>
            {
                { "Id", (int)j["Id"] }, { "Name", (string)j["Name"] }, { "Description", (string)j["Description"] },
                { "Order", (int)(j["Order"] ?? 0) }, { "Hidden", (bool)(j["Hidden"] ?? false) },
                { "RoleTypeKind", (RoleType)(int)(j["RoleTypeKind"] ?? 0) }, { "BasePermissions", BasePermissions.From(j) }
            });
        }

        public int Id { get { return Get<int>("Id"); } }
        public string Name { get { return Get<string>("Name"); } set { Set("Name", value); } }
        public string Description { get { return Get<string>("Description"); } set { Set("Description", value); } }
        public int Order { get { return Get<int>("Order"); } set { Set("Order", value); } }
        public bool Hidden { get { return Get<bool>("Hidden"); } }
        public RoleType RoleTypeKind { get { return Get<RoleType>("RoleTypeKind"); } }
        public BasePermissions BasePermissions { get { return Get<BasePermissions>("BasePermissions"); } set { Set("BasePermissions", value); } }

        public void Update()
        {
            var dirty = Dirty.ToList();
            Context.Enqueue(() =>
            {
                var site = Site();
                var j = Json(site);
                foreach (var k in dirty)
                {
                    object v;
                    if (!Values.TryGetValue(k, out v)) continue;
                    var bp = v as BasePermissions;
                    if (bp != null) { j["Low"] = bp.Low; j["High"] = bp.High; }
                    else j[k] = v == null ? JValue.CreateNull() : JToken.FromObject(v);
                }
                site.Save();
                Dirty.Clear();
            });
        }

        public void DeleteObject()
        {
            Context.Enqueue(() =>
            {
                var site = Site();
                Json(site).Remove();
                site.Save();
            });
        }
    }

    public class RoleDefinitionCollection : ClientObjectCollection<RoleDefinition>
    {
        private readonly Web _web;
        internal RoleDefinitionCollection(ClientRuntimeContext ctx, Web web) : base(ctx) { _web = web; }

        protected override IEnumerable<RoleDefinition> Fetch()
        {
            var site = _web.Store().Site;
            return site.RoleDefinitions.OfType<JObject>().OrderBy(r => (int)(r["Order"] ?? 0)).Select(r =>
            {
                int id = (int)r["Id"];
                var rd = new RoleDefinition(Context, s => s.RoleDefinitions.OfType<JObject>().FirstOrDefault(x => (int)x["Id"] == id));
                rd.Refresh();
                return rd;
            }).ToList();
        }

        public RoleDefinition GetById(int id)
        {
            return new RoleDefinition(Context, s => s.RoleDefinitions.OfType<JObject>().FirstOrDefault(x => (int)x["Id"] == id));
        }

        public RoleDefinition GetByName(string name)
        {
            return new RoleDefinition(Context, s => s.RoleDefinitions.OfType<JObject>().FirstOrDefault(x => string.Equals((string)x["Name"], name, StringComparison.OrdinalIgnoreCase)));
        }

        public RoleDefinition GetByType(RoleType roleType)
        {
            return new RoleDefinition(Context, s => s.RoleDefinitions.OfType<JObject>().FirstOrDefault(x => (int)(x["RoleTypeKind"] ?? 0) == (int)roleType));
        }

        public RoleDefinition Add(RoleDefinitionCreationInformation parameters)
        {
            var name = parameters.Name;
            var rd = GetByName(name);
            Context.Enqueue(() =>
            {
                var site = _web.Store().Site;
                if (site.RoleDefinitions.OfType<JObject>().Any(x => string.Equals((string)x["Name"], name, StringComparison.OrdinalIgnoreCase)))
                    throw new ServerException("The role definition name \"" + name + "\" is already in use.");
                var bp = parameters.BasePermissions ?? new BasePermissions();
                int id = 1073741924 + site.NewPrincipalId();
                site.RoleDefinitions.Add(new JObject
                {
                    ["Id"] = id, ["Name"] = name, ["Description"] = parameters.Description ?? "",
                    ["Order"] = parameters.Order == 0 ? site.RoleDefinitions.Count + 1 : parameters.Order, ["Hidden"] = false,
                    ["RoleTypeKind"] = 0, ["Low"] = bp.Low, ["High"] = bp.High
                });
                site.Save();
            });
            return rd;
        }
    }

    /// <summary>Role definitions to bind in a role assignment.</summary>
    public class RoleDefinitionBindingCollection : ClientObjectCollection<RoleDefinition>
    {
        private readonly List<RoleDefinition> _added = new List<RoleDefinition>();
        internal RoleAssignment Owner;

        public RoleDefinitionBindingCollection(ClientRuntimeContext context) : base(context) { Loaded = true; }

        protected override IEnumerable<RoleDefinition> Fetch()
        {
            if (Owner == null) return _added.ToList();
            var ids = Owner.RoleDefinitionIds();
            return ids.Select(id =>
            {
                var rd = new RoleDefinition(Context, s => s.RoleDefinitions.OfType<JObject>().FirstOrDefault(x => (int)x["Id"] == id));
                rd.Refresh();
                return rd;
            }).ToList();
        }

        public void Add(RoleDefinition roleDefinition)
        {
            _added.Add(roleDefinition);
            Items.Add(roleDefinition);
            if (Owner != null) Owner.ChangeBinding(roleDefinition, true);
        }

        public void Remove(RoleDefinition roleDefinition)
        {
            _added.Remove(roleDefinition);
            Items.Remove(roleDefinition);
            if (Owner != null) Owner.ChangeBinding(roleDefinition, false);
        }

        public void RemoveAll()
        {
            foreach (var rd in Items.ToList()) Remove(rd);
            _added.Clear();
        }

        public bool Contains(RoleDefinition roleDefinition) { return this.Any(r => r.Id == roleDefinition.Id); }

        internal List<RoleDefinition> Pending { get { return _added; } }
    }

    public class RoleAssignment : ClientObject
    {
        private readonly SecurableObject _owner;
        private RoleDefinitionBindingCollection _bindings;
        internal int PrincipalIdValue;

        internal RoleAssignment(ClientRuntimeContext ctx, SecurableObject owner, int principalId) : base(ctx) { _owner = owner; PrincipalIdValue = principalId; Loaded = true; }

        internal override void Refresh()
        {
            if (Assignment() == null) throw new ServerException("Can not find the principal with id: " + PrincipalIdValue + ".");
        }

        internal JObject Assignment()
        {
            return _owner.EffectiveRoleAssignmentsJson().OfType<JObject>().FirstOrDefault(a => (int)a["PrincipalId"] == PrincipalIdValue);
        }

        internal List<int> RoleDefinitionIds()
        {
            var a = Assignment();
            return a == null ? new List<int>() : ((JArray)a["RoleDefinitionIds"]).Select(x => (int)x).ToList();
        }

        internal void ChangeBinding(RoleDefinition rd, bool add)
        {
            Context.Enqueue(() =>
            {
                Action save;
                var own = _owner.OwnRoleAssignments(out save);
                var a = own.OfType<JObject>().FirstOrDefault(x => (int)x["PrincipalId"] == PrincipalIdValue);
                if (a == null) throw new ServerException("This operation is not allowed on an object that inherits permissions.");
                var ids = (JArray)a["RoleDefinitionIds"];
                int id = (int)rd.Json(rd.Site())["Id"];
                if (add) { if (!ids.Any(x => (int)x == id)) ids.Add(id); }
                else foreach (var x in ids.Where(x => (int)x == id).ToList()) x.Remove();
                save();
            });
        }

        public int PrincipalId { get { return PrincipalIdValue; } }

        public Principal Member
        {
            get
            {
                var site = _owner.SiteStoreData();
                if (site.GroupById(PrincipalIdValue) != null) return new Group(Context, PrincipalIdValue);
                return new User(Context, PrincipalIdValue);
            }
        }

        public RoleDefinitionBindingCollection RoleDefinitionBindings
        {
            get { return _bindings ?? (_bindings = new RoleDefinitionBindingCollection(Context) { Owner = this }); }
        }

        public void DeleteObject()
        {
            Context.Enqueue(() =>
            {
                Action save;
                var own = _owner.OwnRoleAssignments(out save);
                foreach (var a in own.OfType<JObject>().Where(x => (int)x["PrincipalId"] == PrincipalIdValue).ToList()) a.Remove();
                save();
            });
        }

        public void Update() { }
    }

    public class RoleAssignmentCollection : ClientObjectCollection<RoleAssignment>
    {
        private readonly SecurableObject _owner;
        internal RoleAssignmentCollection(ClientRuntimeContext ctx, SecurableObject owner) : base(ctx) { _owner = owner; }

        protected override IEnumerable<RoleAssignment> Fetch()
        {
            return _owner.EffectiveRoleAssignmentsJson().OfType<JObject>()
                .Select(a => new RoleAssignment(Context, _owner, (int)a["PrincipalId"])).ToList();
        }

        public SecurableObject Groups { get { return _owner; } }

        public RoleAssignment GetByPrincipal(Principal principalToFind)
        {
            var ra = new RoleAssignment(Context, _owner, 0);
            Context.Enqueue(() => { principalToFind.Json(); ra.PrincipalIdValue = principalToFind.BoundId; });
            if (principalToFind.BoundId != 0) ra.PrincipalIdValue = principalToFind.BoundId;
            return ra;
        }

        public RoleAssignment GetByPrincipalId(int principalId) { return new RoleAssignment(Context, _owner, principalId); }

        public RoleAssignment Add(Principal principal, RoleDefinitionBindingCollection roleBindings)
        {
            var ra = new RoleAssignment(Context, _owner, principal.BoundId);
            var pending = roleBindings.Pending.ToList();
            Context.Enqueue(() =>
            {
                var pj = principal.Json();
                if (pj == null) throw new ServerException("User cannot be found.");
                int pid = (int)pj["Id"];
                ra.PrincipalIdValue = pid;
                Action save;
                var own = _owner.OwnRoleAssignments(out save);
                if (!_owner.HasUniqueRoleAssignmentsInStore())
                    throw new ServerException("This operation is not allowed on an object that inherits permissions.");
                var a = own.OfType<JObject>().FirstOrDefault(x => (int)x["PrincipalId"] == pid);
                if (a == null) { a = new JObject { ["PrincipalId"] = pid, ["RoleDefinitionIds"] = new JArray() }; own.Add(a); }
                var ids = (JArray)a["RoleDefinitionIds"];
                foreach (var rd in pending)
                {
                    int id = (int)rd.Json(rd.Site())["Id"];
                    if (!ids.Any(x => (int)x == id)) ids.Add(id);
                }
                save();
            });
            return ra;
        }
    }

    internal static class SecurableExtensions
    {
        internal static bool HasUniqueRoleAssignmentsInStore(this SecurableObject o)
        {
            o.Loaded = false;
            o.Values.Remove("HasUniqueRoleAssignments");
            try { o.Refresh(); } catch (ServerException) { }
            return o.HasUniqueRoleAssignments;
        }
    }
}

namespace Microsoft.SharePoint.Client.Utilities
{
    [Flags]
    public enum PrincipalType { None = 0, User = 1, DistributionList = 2, SecurityGroup = 4, SharePointGroup = 8, All = 15 }

    public enum PrincipalSource { None = 0, UserInfoList = 1, Windows = 2, MembershipProvider = 4, RoleProvider = 8, All = 15 }
}
