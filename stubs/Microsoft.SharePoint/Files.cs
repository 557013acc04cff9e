// Stand-in for SharePoint's server object model: files, folders, users, groups, role assignments, features and
// alerts over the client stand-in's store (files are real files under <root>/HOST, users are in _site.json).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using Microsoft.SharePoint.Client.StandIn;
using Newtonsoft.Json.Linq;

namespace Microsoft.SharePoint
{
    /// <summary>A file of a document library (a real file on disk plus its item in the list).</summary>
    public class SPFile
    {
        private readonly SPWeb _web;
        private readonly string _url;

        internal SPFile(SPWeb web, string serverRelativeUrl) { _web = web; _url = serverRelativeUrl; }

        public enum SPCheckOutStatus { None = 0, ShortTerm = 1, LongTerm = 2, ShortTermOffline = 3, LongTermOffline = 4 }
        public enum SPCheckOutType { Online = 0, Offline = 1, None = 2 }

        private StoreList StoreList { get { return SiteStore.ListContaining(_web.Store.Host, _url); } }
        private string DiskPath { get { return SiteStore.PathFor(_web.Store.Host, _url); } }
        private JObject ItemJson { get { var l = StoreList; return l == null ? null : l.ItemByUrl(_url); } }

        public bool Exists { get { return System.IO.File.Exists(DiskPath); } }
        public string Name { get { return _url.Substring(_url.LastIndexOf('/') + 1); } }
        public string ServerRelativeUrl { get { return _url; } }
        public string Url { get { return _url.StartsWith(_web.ServerRelativeUrl) ? _url.Substring(_web.ServerRelativeUrl.TrimEnd('/').Length).TrimStart('/') : _url; } }
        public long Length { get { return new FileInfo(DiskPath).Length; } }
        public int TotalLength { get { return (int)Length; } }
        public SPWeb Web { get { return _web; } }
        public SPListItem Item { get { var l = StoreList; var j = ItemJson; return j == null ? null : new SPListItem(new SPList(_web, l), j); } }
        public SPFolder ParentFolder { get { return new SPFolder(_web, _url.Substring(0, _url.LastIndexOf('/'))); } }
        public string UIVersionLabel { get { var j = ItemJson; return j == null ? "1.0" : (string)j["Values"]["_UIVersionString"]; } }
        public int UIVersion { get { var p = UIVersionLabel.Split('.'); return int.Parse(p[0], CultureInfo.InvariantCulture) * 512 + int.Parse(p[1], CultureInfo.InvariantCulture); } }
        public DateTime TimeCreated { get { return System.IO.File.GetCreationTimeUtc(DiskPath); } }
        public DateTime TimeLastModified { get { return System.IO.File.GetLastWriteTimeUtc(DiskPath); } }
        public SPFileVersionCollection Versions { get { return new SPFileVersionCollection(); } }
        public string CheckInComment { get { var j = ItemJson; return j == null ? "" : (string)j["Values"]["_CheckinComment"] ?? ""; } }

        private JObject CheckoutUser { get { var j = ItemJson; return j == null ? null : j["Values"]["CheckoutUser"] as JObject; } }
        public SPCheckOutStatus CheckOutStatus { get { return CheckoutUser != null ? SPCheckOutStatus.ShortTerm : SPCheckOutStatus.None; } }
        public SPCheckOutType CheckOutType { get { return CheckoutUser != null ? SPCheckOutType.Online : SPCheckOutType.None; } }
        public SPUser CheckedOutBy { get { var c = CheckoutUser; return c == null ? null : _web.SiteUsers.GetByID((int)c["LookupId"]); } }
        public SPUser CheckedOutByUser { get { return CheckedOutBy; } }
        public SPUser Author { get { var u = ItemJson?["Values"]?["Author"] as JObject; return u == null ? null : _web.SiteUsers.GetByID((int)u["LookupId"]); } }
        public SPUser ModifiedBy { get { var u = ItemJson?["Values"]?["Editor"] as JObject; return u == null ? null : _web.SiteUsers.GetByID((int)u["LookupId"]); } }
        public SPModerationInformation ModerationInformation { get { var i = Item; return i == null ? null : i.ModerationInformation; } }
        public SPFileLevel Level { get { return CheckoutUser != null ? SPFileLevel.Checkout : UIVersionLabel.EndsWith(".0") ? SPFileLevel.Published : SPFileLevel.Draft; } }

        public byte[] OpenBinary() { return System.IO.File.ReadAllBytes(DiskPath); }
        public Stream OpenBinaryStream() { return System.IO.File.OpenRead(DiskPath); }

        private void Change(Action<StoreList, JObject> change)
        {
            var l = StoreList;
            if (l == null) throw new SPException("The file " + _url + " is not in a document library.");
            l.Reload();
            var j = l.ItemByUrl(_url);
            if (j == null) throw new SPException("The file " + _url + " does not exist.");
            change(l, j);
            l.Save();
        }

        public void CheckOut()
        {
            var me = _web.CurrentUser;
            Change((l, j) => j["Values"]["CheckoutUser"] = new JObject { ["LookupId"] = me.ID, ["LookupValue"] = me.Name, ["Email"] = me.Email });
        }

        /// <summary>Checks the file in: an overwrite check-in keeps the version label, a major one makes a published version.</summary>
        public void CheckIn(string checkinComment, SPCheckinType checkinType)
        {
            Change((l, j) =>
            {
                var v = (JObject)j["Values"];
                if (!(v["CheckoutUser"] is JObject)) throw new SPException("The file \"" + _url + "\" is not checked out.");
                v["CheckoutUser"] = JValue.CreateNull();
                v["_CheckinComment"] = checkinComment ?? "";
                var label = (string)v["_UIVersionString"] ?? "1.0";
                var p = label.Split('.');
                int major = int.Parse(p[0], CultureInfo.InvariantCulture), minor = int.Parse(p[1], CultureInfo.InvariantCulture);
                if (checkinType == SPCheckinType.MajorCheckIn) v["_UIVersionString"] = (minor == 0 && major > 0 ? major : major + 1) + ".0";
                else if (checkinType == SPCheckinType.MinorCheckIn) v["_UIVersionString"] = major + "." + (minor + 1);
                if ((bool)(l.Json["EnableModeration"] ?? false) && checkinType == SPCheckinType.MajorCheckIn) v["_ModerationStatus"] = (int)SPModerationStatusType.Pending;
            });
        }

        public void CheckIn(string checkinComment) { CheckIn(checkinComment, SPCheckinType.MinorCheckIn); }
        public void UndoCheckOut() { Change((l, j) => j["Values"]["CheckoutUser"] = JValue.CreateNull()); }
        public void Publish(string comment)
        {
            Change((l, j) =>
            {
                var v = (JObject)j["Values"];
                var label = (string)v["_UIVersionString"] ?? "0.1";
                var major = int.Parse(label.Split('.')[0], CultureInfo.InvariantCulture);
                v["_UIVersionString"] = (major + 1) + ".0";
                if ((bool)(l.Json["EnableModeration"] ?? false)) v["_ModerationStatus"] = (int)SPModerationStatusType.Pending;
            });
        }
        public void Approve(string comment) { Change((l, j) => { j["Values"]["_ModerationStatus"] = (int)SPModerationStatusType.Approved; j["Values"]["_ModerationComments"] = comment ?? ""; }); }
        public void Deny(string comment) { Change((l, j) => { j["Values"]["_ModerationStatus"] = (int)SPModerationStatusType.Denied; j["Values"]["_ModerationComments"] = comment ?? ""; }); }
        public void UnPublish(string comment) { Change((l, j) => j["Values"]["_ModerationStatus"] = (int)SPModerationStatusType.Draft); }
        public void Update() { }
        public void Delete()
        {
            var l = StoreList;
            if (l != null) { l.Reload(); var j = l.ItemByUrl(_url); if (j != null) j.Remove(); l.Save(); }
            if (System.IO.File.Exists(DiskPath)) System.IO.File.Delete(DiskPath);
        }
        public void SaveBinary(byte[] file) { System.IO.File.WriteAllBytes(DiskPath, file); }
        public SPFileCollection Files { get { return ParentFolder.Files; } }
        /// <summary>Links found in the file: the stand-in does not parse documents, so none.</summary>
        public List<SPLink> ForwardLinks { get { return new List<SPLink>(); } }
        public void ReplaceLink(string oldUrl, string newUrl) { }
    }

    public enum SPFileLevel { Published = 1, Draft = 2, Checkout = 255 }

    public class SPFileVersion { public string VersionLabel { get; set; } }
    public class SPFileVersionCollection : List<SPFileVersion> { }

    public class SPFileCollection : IEnumerable<SPFile>
    {
        private readonly SPFolder _folder;
        internal SPFileCollection(SPFolder folder) { _folder = folder; }
        private List<SPFile> All { get { var p = _folder.DiskPath; return Directory.Exists(p) ? Directory.GetFiles(p).Where(f => !Path.GetFileName(f).StartsWith("_")).Select(f => new SPFile(_folder.Web, _folder.ServerRelativeUrl + "/" + Path.GetFileName(f))).ToList() : new List<SPFile>(); } }
        public int Count { get { return All.Count; } }
        public SPFile this[int i] { get { return All[i]; } }
        public SPFile this[string url] { get { return _folder.Web.GetFile(url.StartsWith("/") ? url : _folder.ServerRelativeUrl + "/" + url); } }

        /// <summary>Adds (or overwrites) a file and its item in the library.</summary>
        public SPFile Add(string urlOfFile, byte[] file, bool overwrite)
        {
            var url = urlOfFile.StartsWith("/") || urlOfFile.StartsWith("http") ? _folder.Web.ToServerRelative(urlOfFile) : _folder.ServerRelativeUrl + "/" + urlOfFile;
            var path = SiteStore.PathFor(_folder.Web.Store.Host, url);
            if (System.IO.File.Exists(path) && !overwrite) throw new SPException("A file with the name " + url + " already exists.");
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            System.IO.File.WriteAllBytes(path, file);
            var l = SiteStore.ListContaining(_folder.Web.Store.Host, url);
            if (l != null)
            {
                l.Reload();
                var j = l.ItemByUrl(url);
                if (j == null)
                {
                    j = l.NewItem(0, url);
                    j["UniqueId"] = Guid.NewGuid().ToString();
                    var me = _folder.Web.CurrentUser;
                    var user = new JObject { ["LookupId"] = me.ID, ["LookupValue"] = me.Name, ["Email"] = me.Email };
                    j["Values"]["Author"] = user; j["Values"]["Editor"] = user.DeepClone();
                    j["Values"]["File_x0020_Size"] = file.Length;
                    if ((bool)(l.Json["EnableModeration"] ?? false)) j["Values"]["_ModerationStatus"] = (int)SPModerationStatusType.Pending;
                }
                else j["Values"]["Modified"] = DateTime.UtcNow.ToString("o");
                l.Save();
            }
            return new SPFile(_folder.Web, url);
        }

        public SPFile Add(string urlOfFile, byte[] file) { return Add(urlOfFile, file, false); }

        /// <summary>Adds a file with the given authors and dates (the migration overload).</summary>
        public SPFile Add(string urlOfFile, byte[] file, SPUser createdBy, SPUser modifiedBy, DateTime timeCreated, DateTime timeLastModified)
        {
            var f = Add(urlOfFile, file, true);
            var item = f.Item;
            if (item != null)
            {
                if (createdBy != null) item["Author"] = createdBy;
                if (modifiedBy != null) item["Editor"] = modifiedBy;
                item["Created"] = timeCreated;
                item["Modified"] = timeLastModified;
                item.SystemUpdate(false);
            }
            return f;
        }
        public SPFile Add(string urlOfFile, Stream file, bool overwrite) { var ms = new MemoryStream(); file.CopyTo(ms); return Add(urlOfFile, ms.ToArray(), overwrite); }
        public IEnumerator<SPFile> GetEnumerator() { return All.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>A folder: a real folder on disk (and, inside a list, its folder item).</summary>
    public class SPFolder
    {
        internal readonly SPWeb Web;
        private readonly string _url;

        internal SPFolder(SPWeb web, string serverRelativeUrl) { Web = web; _url = "/" + serverRelativeUrl.Trim('/'); }

        internal string DiskPath { get { return SiteStore.PathFor(Web.Store.Host, _url); } }
        public bool Exists { get { return Directory.Exists(DiskPath); } }
        public string Name { get { return _url.Substring(_url.LastIndexOf('/') + 1); } }
        public string ServerRelativeUrl { get { return _url; } }
        public string Url { get { return _url.StartsWith(Web.ServerRelativeUrl) ? _url.Substring(Web.ServerRelativeUrl.TrimEnd('/').Length).TrimStart('/') : _url; } }
        public SPFileCollection Files { get { return new SPFileCollection(this); } }
        public SPFolderCollection SubFolders { get { return new SPFolderCollection(this); } }
        public SPFolder ParentFolder { get { return new SPFolder(Web, _url.Substring(0, Math.Max(0, _url.LastIndexOf('/')))); } }
        public Hashtable Properties { get { return new Hashtable(); } }
        public string WelcomePage { get; set; }
        public Guid ParentListId { get { var l = SiteStore.ListContaining(Web.Store.Host, _url); return l == null ? Guid.Empty : l.Id; } }

        public SPListItem Item
        {
            get
            {
                var l = SiteStore.ListContaining(Web.Store.Host, _url);
                if (l == null) return null;
                var j = l.ItemByUrl(_url);
                return j == null ? null : new SPListItem(new SPList(Web, l), j);
            }
        }

        public void Update() { }

        public void Delete()
        {
            if (!Exists) throw new FileNotFoundException("The folder " + _url + " does not exist.");
            var l = SiteStore.ListContaining(Web.Store.Host, _url);
            if (l != null)
            {
                l.Reload();
                foreach (var j in l.Items.OfType<JObject>().Where(i => ((string)i["Values"]["FileRef"]).Equals(_url, StringComparison.OrdinalIgnoreCase) || ((string)i["Values"]["FileRef"]).StartsWith(_url + "/", StringComparison.OrdinalIgnoreCase)).ToList())
                    j.Remove();
                l.Save();
            }
            Directory.Delete(DiskPath, true);
        }
    }

    public class SPFolderCollection : IEnumerable<SPFolder>
    {
        private readonly SPFolder _parent;
        internal SPFolderCollection(SPFolder parent) { _parent = parent; }
        private List<SPFolder> All { get { var p = _parent.DiskPath; return Directory.Exists(p) ? Directory.GetDirectories(p).Select(d => new SPFolder(_parent.Web, _parent.ServerRelativeUrl + "/" + Path.GetFileName(d))).ToList() : new List<SPFolder>(); } }
        public int Count { get { return All.Count; } }
        public SPFolder this[int i] { get { return All[i]; } }
        public SPFolder this[string name] { get { return new SPFolder(_parent.Web, _parent.ServerRelativeUrl + "/" + name); } }
        public SPFolder Add(string strUrl)
        {
            var url = strUrl.StartsWith("/") ? strUrl : _parent.ServerRelativeUrl + "/" + strUrl;
            Directory.CreateDirectory(SiteStore.PathFor(_parent.Web.Store.Host, url));
            return new SPFolder(_parent.Web, url);
        }
        public IEnumerator<SPFolder> GetEnumerator() { return All.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public abstract class SPPrincipal
    {
        internal readonly SPWeb Web;
        internal readonly JObject Json;
        internal SPPrincipal(SPWeb web, JObject json) { Web = web; Json = json; }
        public int ID { get { return (int)Json["Id"]; } }
        public virtual string Name { get { return (string)Json["Title"]; } }
        public string LoginName { get { return (string)Json["LoginName"] ?? (string)Json["Title"]; } }
        public SPWeb ParentWeb { get { return Web; } }
    }

    public class SPUser : SPPrincipal
    {
        internal SPUser(SPWeb web, JObject json) : base(web, json) { }
        public string Email { get { return (string)Json["Email"] ?? ""; } set { Json["Email"] = value; } }
        public bool IsSiteAdmin { get { return (bool)(Json["IsSiteAdmin"] ?? false); } }
        public bool IsDomainGroup { get { return (bool)(Json["IsDomainGroup"] ?? false); } }
        public string Sid { get { return ""; } }
        public SPGroupCollection Groups { get { return new SPGroupCollection(Web, ID); } }
        public SPUserToken UserToken { get { return new SPUserToken(); } }
        public IEnumerable<SPAlert> Alerts { get { return Web.Alerts.Where(a => a.UserId == ID).ToList(); } }
        public void Update() { Web.StoreSite.Save(); }
        public override string ToString() { return LoginName; }
    }

    public class SPGroup : SPPrincipal
    {
        internal SPGroup(SPWeb web, JObject json) : base(web, json) { }
        public string Description { get { return (string)Json["Description"]; } }
        public SPUserCollection Users { get { return new SPUserCollection(Web, ((JArray)(Json["Users"] ?? new JArray())).Select(u => (int)u).ToList()); } }
        public void AddUser(SPUser user)
        {
            var site = Web.StoreSite;
            var g = site.GroupById(ID);
            var users = (JArray)(g["Users"] ?? (g["Users"] = new JArray()));
            if (!users.Any(u => (int)u == user.ID)) users.Add(user.ID);
            site.Save();
        }
        public void Update() { }
    }

    public class SPUserCollection : IEnumerable<SPUser>
    {
        private readonly SPWeb _web;
        private readonly List<int> _only;
        internal SPUserCollection(SPWeb web, List<int> only = null) { _web = web; _only = only; }
        private List<SPUser> All { get { return _web.StoreSite.Users.OfType<JObject>().Where(u => _only == null || _only.Contains((int)u["Id"])).Select(u => new SPUser(_web, u)).ToList(); } }
        public int Count { get { return All.Count; } }
        public SPUser this[int index] { get { return All[index]; } }
        public SPUser this[string loginName] { get { var u = _web.StoreSite.UserByLogin(loginName); if (u == null) throw new SPException("User cannot be found."); return new SPUser(_web, u); } }
        public SPUser GetByID(int id) { var u = _web.StoreSite.UserById(id); if (u == null) throw new SPException("User cannot be found."); return new SPUser(_web, u); }
        public SPUser GetByEmail(string emailAddress) { return this[emailAddress]; }
        public void Add(string loginName, string email, string name, string notes) { _web.StoreSite.EnsureUser(loginName, name, email); }
        public IEnumerator<SPUser> GetEnumerator() { return All.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class SPGroupCollection : IEnumerable<SPGroup>
    {
        private readonly SPWeb _web;
        private readonly int? _member;
        internal SPGroupCollection(SPWeb web, int? member = null) { _web = web; _member = member; }
        private List<SPGroup> All { get { return _web.StoreSite.Groups.OfType<JObject>().Where(g => _member == null || ((JArray)(g["Users"] ?? new JArray())).Any(u => (int)u == _member.Value)).Select(g => new SPGroup(_web, g)).ToList(); } }
        public int Count { get { return All.Count; } }
        public SPGroup this[int index] { get { return All[index]; } }
        public SPGroup this[string name] { get { var g = _web.StoreSite.GroupByName(name); if (g == null) throw new SPException("Group cannot be found."); return new SPGroup(_web, g); } }
        public SPGroup GetByID(int id) { var g = _web.StoreSite.GroupById(id); if (g == null) throw new SPException("Group cannot be found."); return new SPGroup(_web, g); }
        public void Add(string name, SPMember owner, SPUser defaultUser, string description)
        {
            var site = _web.StoreSite;
            site.Groups.Add(new JObject { ["Id"] = site.NewPrincipalId(), ["Title"] = name, ["Description"] = description ?? "", ["OwnerId"] = owner == null ? 0 : owner.ID, ["Users"] = defaultUser == null ? new JArray() : new JArray(defaultUser.ID) });
            site.Save();
        }
        public IEnumerator<SPGroup> GetEnumerator() { return All.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class SPMember { public int ID { get; set; } }

    public class SPRoleDefinition
    {
        internal readonly JObject Json;
        internal SPRoleDefinition(JObject json) { Json = json; }
        public int Id { get { return (int)Json["Id"]; } }
        public string Name { get { return (string)Json["Name"]; } }
        public string Description { get { return (string)Json["Description"]; } }
        public bool Hidden { get { return (bool)(Json["Hidden"] ?? false); } }
    }

    public class SPRoleDefinitionCollection : IEnumerable<SPRoleDefinition>
    {
        private readonly SPWeb _web;
        internal SPRoleDefinitionCollection(SPWeb web) { _web = web; }
        private List<SPRoleDefinition> All { get { return _web.StoreSite.RoleDefinitions.OfType<JObject>().Select(r => new SPRoleDefinition(r)).ToList(); } }
        public int Count { get { return All.Count; } }
        public SPRoleDefinition this[string name] { get { var r = All.FirstOrDefault(x => string.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase)); if (r == null) throw new SPException("Permission level cannot be found."); return r; } }
        public SPRoleDefinition this[int index] { get { return All[index]; } }
        public SPRoleDefinition GetById(int id) { return All.First(r => r.Id == id); }
        public IEnumerator<SPRoleDefinition> GetEnumerator() { return All.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class SPRoleDefinitionBindingCollection : List<SPRoleDefinition>
    {
        public string Xml { get { return new System.Xml.Linq.XElement("RoleDefinitionBindings", this.Select(r => new System.Xml.Linq.XElement("RoleDefinition", new System.Xml.Linq.XAttribute("ID", r.Id), new System.Xml.Linq.XAttribute("Name", r.Name)))).ToString(System.Xml.Linq.SaveOptions.DisableFormatting); } }
        public bool Contains(string name) { return this.Any(r => r.Name == name); }
    }

    public class SPRoleAssignment
    {
        private SPPrincipal _member;
        private readonly SPRoleDefinitionBindingCollection _bindings = new SPRoleDefinitionBindingCollection();

        public SPRoleAssignment(SPPrincipal principal) { _member = principal; }
        internal SPRoleAssignment(SPPrincipal principal, IEnumerable<SPRoleDefinition> roles) { _member = principal; _bindings.AddRange(roles); }

        public SPPrincipal Member { get { return _member; } }
        public SPRoleDefinitionBindingCollection RoleDefinitionBindings { get { return _bindings; } }
        public void Update() { }
    }

    public class SPRoleAssignmentCollection : IEnumerable<SPRoleAssignment>
    {
        private readonly SPWeb _web;
        private readonly JArray _arr;
        private readonly Action _save;
        internal SPRoleAssignmentCollection(SPWeb web, JArray arr, Action save) { _web = web; _arr = arr; _save = save; }

        private SPPrincipal Principal(int id)
        {
            var site = _web.StoreSite;
            var u = site.UserById(id);
            if (u != null) return new SPUser(_web, u);
            var g = site.GroupById(id);
            return g == null ? null : new SPGroup(_web, g);
        }

        private List<SPRoleAssignment> All
        {
            get
            {
                var defs = _web.RoleDefinitions;
                return _arr.OfType<JObject>().Select(a => new SPRoleAssignment(Principal((int)a["PrincipalId"]),
                    ((JArray)a["RoleDefinitionIds"]).Select(r => defs.GetById((int)r)))).Where(a => a.Member != null).ToList();
            }
        }

        public int Count { get { return All.Count; } }
        public SPRoleAssignment this[int index] { get { return All[index]; } }
        public string Xml { get { return new System.Xml.Linq.XElement("RoleAssignments", All.Select(a => new System.Xml.Linq.XElement("RoleAssignment", new System.Xml.Linq.XAttribute("Member", a.Member.ID), a.RoleDefinitionBindings.Select(r => new System.Xml.Linq.XElement("RoleDefinition", new System.Xml.Linq.XAttribute("ID", r.Id)))))).ToString(System.Xml.Linq.SaveOptions.DisableFormatting); } }
        public SPRoleAssignment GetAssignmentByPrincipal(SPPrincipal principal) { return All.First(a => a.Member.ID == principal.ID); }

        public void Add(SPRoleAssignment roleAssignment)
        {
            var id = roleAssignment.Member.ID;
            var existing = _arr.OfType<JObject>().FirstOrDefault(a => (int)a["PrincipalId"] == id);
            if (existing == null) { existing = new JObject { ["PrincipalId"] = id, ["RoleDefinitionIds"] = new JArray() }; _arr.Add(existing); }
            var ids = (JArray)existing["RoleDefinitionIds"];
            foreach (var r in roleAssignment.RoleDefinitionBindings) if (!ids.Any(x => (int)x == r.Id)) ids.Add(r.Id);
            _save();
        }

        public void Remove(SPPrincipal principal) { var hit = _arr.OfType<JObject>().FirstOrDefault(a => (int)a["PrincipalId"] == principal.ID); if (hit != null) { hit.Remove(); _save(); } }
        public void Remove(int index) { _arr.RemoveAt(index); _save(); }

        public IEnumerator<SPRoleAssignment> GetEnumerator() { return All.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public enum SPFeatureScope { ScopeInvalid = 0, Farm = 1, WebApplication = 2, Site = 3, Web = 4 }

    public class SPFeatureDefinition
    {
        public Guid Id { get; internal set; }
        public string DisplayName { get; internal set; }
        public SPFeatureScope Scope { get; internal set; }
        public bool Hidden { get; internal set; }
        public string GetTitle(CultureInfo culture) { return DisplayName; }
    }

    public class SPFeatureDefinitionCollection : List<SPFeatureDefinition>
    {
        public SPFeatureDefinition this[Guid id] { get { return this.FirstOrDefault(d => d.Id == id); } }
        public SPFeatureDefinition this[string name] { get { return this.FirstOrDefault(d => d.DisplayName == name); } }
    }

    public class SPFeature
    {
        internal SPFeature(Guid id, object parent) { DefinitionId = id; Parent = parent; }
        public Guid DefinitionId { get; private set; }
        public object Parent { get; private set; }
        public SPFeatureDefinition Definition { get { return new SPFeatureDefinition { Id = DefinitionId, DisplayName = DefinitionId.ToString(), Scope = Parent is SPSite ? SPFeatureScope.Site : SPFeatureScope.Web }; } }
    }

    /// <summary>Activated features of a site collection or web: ids kept in the web's AllProperties ("_Features").</summary>
    public class SPFeatureCollection : IEnumerable<SPFeature>
    {
        private readonly SPSite _site;
        private readonly SPWeb _web;
        internal SPFeatureCollection(SPSite site, SPWeb web) { _site = site; _web = web; }

        private StoreWeb Holder { get { return _web != null ? _web.Store : _site.Root; } }
        private string Key { get { return _web != null ? "_WebFeatures" : "_SiteFeatures"; } }
        private List<Guid> Ids
        {
            get
            {
                Holder.Reload();
                var s = (string)Holder.AllProperties[Key] ?? "";
                return s.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries).Select(Guid.Parse).ToList();
            }
        }

        public int Count { get { return Ids.Count; } }
        public SPFeature this[Guid featureId] { get { return Ids.Contains(featureId) ? new SPFeature(featureId, (object)_web ?? _site) : null; } }

        public SPFeature Add(Guid featureId) { return Add(featureId, false); }

        public SPFeature Add(Guid featureId, bool force)
        {
            var ids = Ids;
            if (ids.Contains(featureId))
            {
                if (!force) throw new InvalidOperationException("Feature '" + featureId + "' is already activated at scope '" + (_web != null ? _web.Url : _site.Url) + "'.");
            }
            else
            {
                ids.Add(featureId);
                Holder.AllProperties[Key] = string.Join(";", ids);
                Holder.Save();
            }
            return new SPFeature(featureId, (object)_web ?? _site);
        }

        public void Remove(Guid featureId) { Remove(featureId, false); }
        public void Remove(Guid featureId, bool force)
        {
            var ids = Ids;
            if (!ids.Remove(featureId) && !force) throw new InvalidOperationException("Feature '" + featureId + "' is not activated at this scope.");
            Holder.AllProperties[Key] = string.Join(";", ids);
            Holder.Save();
        }

        public IEnumerator<SPFeature> GetEnumerator() { return Ids.Select(i => new SPFeature(i, (object)_web ?? _site)).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class SPFeatureReceiverProperties
    {
        public SPFeature Feature { get; set; }
        public SPFeatureDefinition Definition { get; set; }
    }

    public abstract class SPFeatureReceiver
    {
        public virtual void FeatureActivated(SPFeatureReceiverProperties properties) { }
        public virtual void FeatureDeactivating(SPFeatureReceiverProperties properties) { }
        public virtual void FeatureInstalled(SPFeatureReceiverProperties properties) { }
        public virtual void FeatureUninstalling(SPFeatureReceiverProperties properties) { }
    }

    public enum SPAlertType { Item = 0, List = 1, Custom = 2 }
    public enum SPAlertStatus { On = 0, Off = 1, Error = 2 }
    public enum SPAlertFrequency { Immediate = 0, Daily = 1, Weekly = 2 }
    [Flags] public enum SPAlertDeliveryChannels { Email = 1, Sms = 2 }
    [Flags] public enum SPEventType { Add = 1, Modify = 2, Delete = 4, Discussion = 4080, All = -1 }

    public class SPAlertTemplate { public string Name { get; set; } public Guid Id { get; set; } }
    public class SPAlertTemplateCollection : List<SPAlertTemplate>
    {
        public SPAlertTemplateCollection() { }
        public SPAlertTemplateCollection(Administration.SPWebService webService) { }
        public SPAlertTemplate this[string name] { get { return this.FirstOrDefault(t => t.Name == name); } }
    }

    /// <summary>An alert (kept in the web's AllProperties "_Alerts" as JSON).</summary>
    public class SPAlert
    {
        internal readonly JObject Json;
        internal readonly SPAlertCollection Owner;
        internal SPAlert(SPAlertCollection owner, JObject json) { Owner = owner; Json = json; }
        public Guid ID { get { return Guid.Parse((string)Json["Id"]); } }
        public string Title { get { return (string)Json["Title"]; } set { Json["Title"] = value; } }
        public SPAlertType AlertType { get { return (SPAlertType)(int)(Json["AlertType"] ?? 1); } set { Json["AlertType"] = (int)value; } }
        public SPEventType EventType { get { return (SPEventType)(int)(Json["EventType"] ?? -1); } set { Json["EventType"] = (int)value; } }
        public SPAlertFrequency AlertFrequency { get { return (SPAlertFrequency)(int)(Json["AlertFrequency"] ?? 0); } set { Json["AlertFrequency"] = (int)value; } }
        public SPAlertStatus Status { get { return (SPAlertStatus)(int)(Json["Status"] ?? 0); } set { Json["Status"] = (int)value; } }
        public SPAlertDeliveryChannels DeliveryChannels { get { return (SPAlertDeliveryChannels)(int)(Json["DeliveryChannels"] ?? 1); } set { Json["DeliveryChannels"] = (int)value; } }
        public SPAlertTemplate AlertTemplate { get; set; }
        public string AlertTemplateName { get { return (string)Json["AlertTemplateName"]; } }
        public bool AlwaysNotify { get { return (bool)(Json["AlwaysNotify"] ?? false); } set { Json["AlwaysNotify"] = value; } }
        public string DynamicRecipient { get { return (string)Json["DynamicRecipient"]; } set { Json["DynamicRecipient"] = value; } }
        public Guid MatchId { get { var s = (string)Json["MatchId"]; return s == null ? Guid.Empty : Guid.Parse(s); } set { Json["MatchId"] = value.ToString(); } }
        public DateTime AlertTime { get; set; }
        public string Filter { get { return (string)Json["Filter"]; } set { Json["Filter"] = value; } }
        public SPList List { get { var id = (string)Json["ListId"]; return id == null ? null : Owner.Web.Lists[Guid.Parse(id)]; } set { Json["ListId"] = value == null ? null : value.ID.ToString(); } }
        public Guid ListID { get { var id = (string)Json["ListId"]; return id == null ? Guid.Empty : Guid.Parse(id); } }
        public string ListUrl { get { var l = List; return l == null ? "" : l.RootFolder.Url; } }
        public SPListItem Item { get; set; }
        public int ItemID { get { return (int)(Json["ItemId"] ?? 0); } }
        public SPUser User { get { return Owner.Web.SiteUsers.GetByID((int)Json["UserId"]); } set { Json["UserId"] = value.ID; } }
        public int UserId { get { return (int)(Json["UserId"] ?? 0); } }
        public Hashtable Properties { get { return new Hashtable(); } }
        public void Update() { Owner.Save(this); }
        public void Update(bool sendCreationEmail) { Update(); }
    }

    public class SPAlertCollection : IEnumerable<SPAlert>
    {
        internal readonly SPWeb Web;
        internal SPAlertCollection(SPWeb web) { Web = web; }
        private JArray Arr { get { Web.Store.Reload(); var s = (string)Web.Store.AllProperties["_Alerts"]; return string.IsNullOrEmpty(s) ? new JArray() : JArray.Parse(s); } }
        private List<SPAlert> All { get { return Arr.OfType<JObject>().Select(a => new SPAlert(this, a)).ToList(); } }
        public int Count { get { return All.Count; } }
        public SPAlert this[int index] { get { return All[index]; } }
        public SPAlert this[Guid id] { get { return All.FirstOrDefault(a => a.ID == id); } }
        public SPAlert Add() { return new SPAlert(this, new JObject { ["Id"] = Guid.NewGuid().ToString() }); }
        public Guid Add(SPList list, SPEventType eventType, SPAlertFrequency alertFrequency)
        {
            var a = Add(); a.List = list; a.EventType = eventType; a.AlertFrequency = alertFrequency; a.Json["UserId"] = Web.CurrentUser.ID; a.Update(); return a.ID;
        }
        internal void Save(SPAlert alert)
        {
            var arr = Arr;
            var hit = arr.OfType<JObject>().FirstOrDefault(a => (string)a["Id"] == (string)alert.Json["Id"]);
            if (hit != null) hit.Replace(alert.Json); else arr.Add(alert.Json);
            Web.Store.AllProperties["_Alerts"] = arr.ToString(Newtonsoft.Json.Formatting.None);
            Web.Store.Save();
        }
        public void Delete(Guid idAlert)
        {
            var arr = Arr;
            var hit = arr.OfType<JObject>().FirstOrDefault(a => (string)a["Id"] == idAlert.ToString());
            if (hit != null) hit.Remove();
            Web.Store.AllProperties["_Alerts"] = arr.ToString(Newtonsoft.Json.Formatting.None);
            Web.Store.Save();
        }
        public IEnumerator<SPAlert> GetEnumerator() { return All.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class SPWorkflowTemplateCollectionHost : Workflow.SPWorkflowTemplateCollection { }

    /// <summary>Runs code with elevated rights: the stand-in has one account, so it runs the code as it is.</summary>
    public static class SPSecurity
    {
        public delegate void CodeToRunElevated();
        public static void RunWithElevatedPrivileges(CodeToRunElevated secureCode) { secureCode(); }
    }

    public class SPServiceContext
    {
        public static SPServiceContext Current { get { return new SPServiceContext(); } }
        public static SPServiceContext GetContext(SPSite site) { return new SPServiceContext(); }
        public static SPServiceContext GetContext(System.Web.HttpContext context) { return new SPServiceContext(); }
    }

    /// <summary>A link (an item reference) of a file.</summary>
    public class SPLink { public string ServerRelativeUrl { get; set; } public bool IsInternal { get; set; } }
}
