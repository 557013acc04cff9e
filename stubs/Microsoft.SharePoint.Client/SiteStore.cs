// Stand-in for SharePoint's client library (CSOM): the site store on disk that ClientContext.ExecuteQuery works on.
//
// Store layout (a stand-in HTTP server for the SOAP/REST endpoints reads and writes the same store):
//   root            = environment variable SP_STANDIN_ROOT, else <temp dir>/sp-standin
//   URL             http://HOST:PORT/a/b  ->  <root>/HOST/a/b   (port dropped; path segments URL-decoded and
//                   matched case-insensitively against existing folders)
//   <folder>/_web.json   marks a web (site). Keys: Id, Title, Description, Language, WebTemplate, Configuration,
//                   Created, LastItemModifiedDate, HasUniqueRoleAssignments, AllProperties {name: value},
//                   Fields [field SchemaXml strings], ContentTypes [{Id, Name, Description, Group, FieldRefs []}],
//                   RoleAssignments [{PrincipalId, RoleDefinitionIds []}].
//   The topmost web of a host path (the site collection root) also holds <folder>/_site.json:
//                   Id, NextPrincipalId, Users [{Id, LoginName, Title, Email, IsSiteAdmin}],
//                   Groups [{Id, Title, Description, OwnerId, Users [user ids]}],
//                   RoleDefinitions [{Id, Name, Description, Order, Hidden, RoleTypeKind, Low, High}],
//                   WebTemplates [{Name, Title, Description, Lcid, IsHidden}],
//                   ListTemplates [{Name, InternalName, Type, BaseType, FeatureId, Description, Hidden}].
//   <folder>/_list.json  marks a list; the folder is the list's root folder (e.g. <web>/Shared Documents,
//                   <web>/Lists/Tasks). Keys: Id, Title, Description, BaseTemplate, BaseType, Created, Hidden,
//                   EnableVersioning, EnableMinorVersions, EnableModeration, EnableAttachments, EnableFolderCreation,
//                   ForceCheckout, ContentTypesEnabled, OnQuickLaunch, DraftVersionVisibility, NextItemId,
//                   HasUniqueRoleAssignments, RoleAssignments, Fields [field SchemaXml strings],
//                   Views [{Id, Title, DefaultView, ViewQuery, ViewFields [], RowLimit, Paged, Scope, Type, ...}],
//                   ContentTypes [...], Items [{Id, FSObjType (0 item or file, 1 folder), Values {internal name: value},
//                   Versions [{Label, Created, CreatedById, Size, CheckInComment, Values {}}]}].
//   Item values: text, numbers and booleans as JSON values; DateTime as an ISO-8601 string; user and lookup
//                   values as {LookupId, LookupValue[, Email]}; URL values as {Url, Description}; multi values as arrays.
//                   FileRef (server-relative URL), FileDirRef, FileLeafRef and FSObjType place every item, file and
//                   folder; the Items array is the index of a list.
//   Files of a library are real files at their server-relative path under <root>/HOST, folders are real folders.
//   Earlier versions of a file: <list root>/_vti_history/<item id>/<version label>.
//   Attachments of list items: <list root>/Attachments/<item id>/<file name>.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace Microsoft.SharePoint.Client.StandIn
{
    /// <summary>The folder-based site store of the stand-in.</summary>
    public static class SiteStore
    {
        public const string WebFile = "_web.json";
        public const string SiteFile = "_site.json";
        public const string ListFile = "_list.json";
        private static readonly object Sync = new object();

        public static string Root
        {
            get
            {
                var root = Environment.GetEnvironmentVariable("SP_STANDIN_ROOT");
                if (string.IsNullOrEmpty(root)) root = Path.Combine(Path.GetTempPath(), "sp-standin");
                return root;
            }
        }

        internal static object Lock { get { return Sync; } }

        public static string HostFolder(string host)
        {
            return Path.Combine(Root, host.ToLowerInvariant());
        }

        /// <summary>Splits a server-relative URL into decoded segments.</summary>
        internal static string[] Segments(string serverRelativeUrl)
        {
            var path = serverRelativeUrl ?? "";
            int q = path.IndexOfAny(new[] { '?', '#' });
            if (q >= 0) path = path.Substring(0, q);
            return path.Replace('\\', '/').Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries)
                .Select(s => Uri.UnescapeDataString(s)).ToArray();
        }

        internal static string NormalizeUrl(string serverRelativeUrl)
        {
            return "/" + string.Join("/", Segments(serverRelativeUrl));
        }

        /// <summary>Maps a server-relative URL to a path, matching existing folders case-insensitively.</summary>
        public static string PathFor(string host, string serverRelativeUrl)
        {
            var current = HostFolder(host);
            foreach (var seg in Segments(serverRelativeUrl))
            {
                var candidate = Path.Combine(current, seg);
                if (!System.IO.File.Exists(candidate) && !Directory.Exists(candidate) && Directory.Exists(current))
                {
                    var match = Directory.EnumerateFileSystemEntries(current)
                        .FirstOrDefault(e => string.Equals(Path.GetFileName(e), seg, StringComparison.OrdinalIgnoreCase));
                    if (match != null) candidate = match;
                }
                current = candidate;
            }
            return current;
        }

        internal static JObject Read(string file)
        {
            lock (Sync)
            {
                if (!System.IO.File.Exists(file)) return null;
                return JObject.Parse(System.IO.File.ReadAllText(file, Encoding.UTF8));
            }
        }

        internal static void Write(string file, JObject json)
        {
            lock (Sync)
            {
                Directory.CreateDirectory(Path.GetDirectoryName(file));
                var tmp = file + ".tmp";
                System.IO.File.WriteAllText(tmp, json.ToString(Formatting.Indented), Encoding.UTF8);
                if (System.IO.File.Exists(file)) System.IO.File.Delete(file);
                System.IO.File.Move(tmp, file);
            }
        }

        /// <summary>Opens the web at an absolute URL, or null when no web is stored there.</summary>
        public static StoreWeb OpenWeb(Uri url)
        {
            var rel = NormalizeUrl(url.AbsolutePath);
            return OpenWeb(url.Host, rel);
        }

        public static StoreWeb OpenWeb(string host, string serverRelativeUrl)
        {
            var folder = PathFor(host, serverRelativeUrl);
            var json = Read(Path.Combine(folder, WebFile));
            if (json == null) return null;
            return new StoreWeb(host, NormalizeUrl(serverRelativeUrl), folder, json);
        }

        /// <summary>Finds the web whose folder holds the given server-relative URL (nearest _web.json upwards).</summary>
        public static StoreWeb WebContaining(string host, string serverRelativeUrl)
        {
            var segs = Segments(serverRelativeUrl).ToList();
            for (int n = segs.Count; n >= 0; n--)
            {
                var url = "/" + string.Join("/", segs.Take(n));
                var web = OpenWeb(host, url);
                if (web != null) return web;
            }
            return null;
        }

        /// <summary>Finds the list whose root folder holds the given server-relative URL.</summary>
        public static StoreList ListContaining(string host, string serverRelativeUrl)
        {
            var segs = Segments(serverRelativeUrl).ToList();
            for (int n = segs.Count; n >= 0; n--)
            {
                var url = "/" + string.Join("/", segs.Take(n));
                var folder = PathFor(host, url);
                if (System.IO.File.Exists(Path.Combine(folder, WebFile))) return null;
                if (System.IO.File.Exists(Path.Combine(folder, ListFile)))
                {
                    var web = WebContaining(host, "/" + string.Join("/", segs.Take(Math.Max(0, n - 1))));
                    if (web == null) return null;
                    return web.Lists.FirstOrDefault(l => string.Equals(l.RootUrl, url, StringComparison.OrdinalIgnoreCase));
                }
            }
            return null;
        }

        /// <summary>
        /// Creates a web at the URL (and the site collection data when it is the first web of that path).
        /// Used to set up a site before the client connects; returns the existing web when there is one.
        /// </summary>
        public static StoreWeb EnsureWeb(string url, string title, string ownerLogin = null, string template = "STS#0", int language = 1033)
        {
            var uri = new Uri(url);
            lock (Sync)
            {
                var existing = OpenWeb(uri);
                if (existing != null) return existing;
                var rel = NormalizeUrl(uri.AbsolutePath);
                var folder = PathFor(uri.Host, rel);
                Directory.CreateDirectory(folder);
                var parent = WebContaining(uri.Host, rel);
                var now = DateTime.UtcNow.ToString("o");
                var web = new JObject
                {
                    ["Id"] = Guid.NewGuid().ToString(),
                    ["Title"] = title ?? Segments(rel).LastOrDefault() ?? "",
                    ["Description"] = "",
                    ["Language"] = language,
                    ["WebTemplate"] = template.Split('#')[0],
                    ["Configuration"] = template.Contains("#") ? int.Parse(template.Split('#')[1]) : 0,
                    ["Created"] = now,
                    ["LastItemModifiedDate"] = now,
                    ["HasUniqueRoleAssignments"] = parent == null,
                    ["AllProperties"] = new JObject(),
                    ["Fields"] = new JArray(),
                    ["ContentTypes"] = parent == null ? StoreDefaults.SiteContentTypes() : new JArray(),
                    ["RoleAssignments"] = new JArray()
                };
                Write(Path.Combine(folder, WebFile), web);
                var storeWeb = new StoreWeb(uri.Host, rel, folder, web);
                if (parent == null)
                {
                    var site = StoreDefaults.NewSite();
                    Write(Path.Combine(folder, SiteFile), site);
                    var s = storeWeb.Site;
                    if (!string.IsNullOrEmpty(ownerLogin))
                    {
                        var owner = s.EnsureUser(ownerLogin, null, null);
                        owner["IsSiteAdmin"] = true;
                        var full = s.RoleDefinitions.First(r => (int)r["RoleTypeKind"] == (int)RoleType.Administrator);
                        ((JArray)web["RoleAssignments"]).Add(new JObject { ["PrincipalId"] = owner["Id"], ["RoleDefinitionIds"] = new JArray(full["Id"]) });
                        s.Save();
                        storeWeb.Save();
                    }
                }
                return storeWeb;
            }
        }

        /// <summary>Creates a list in a web from a list template number (folder = url, else derived from the title).</summary>
        public static StoreList CreateList(StoreWeb web, string title, int template, string url = null, string description = null)
        {
            lock (Sync)
            {
                var lt = web.Site.ListTemplates.FirstOrDefault(t => (int)t["Type"] == template);
                int baseType = lt != null ? (int)lt["BaseType"] : (template == 101 || template == 109 || template == 119 || template == 850 ? 1 : 0);
                if (string.IsNullOrEmpty(url))
                {
                    var leaf = new string(title.Where(c => !"\\/:*?\"<>|#%".Contains(c)).ToArray()).Trim();
                    url = baseType == 1 ? leaf : "Lists/" + leaf;
                }
                var rootUrl = NormalizeUrl(web.ServerRelativeUrl.TrimEnd('/') + "/" + url.Trim('/'));
                if (web.Lists.Any(l => string.Equals(l.Title, title, StringComparison.OrdinalIgnoreCase)))
                    throw new InvalidOperationException("A list, survey, discussion board, or document library with the specified title already exists in this Web site.");
                var folder = PathFor(web.Host, rootUrl);
                if (System.IO.File.Exists(Path.Combine(folder, ListFile)))
                    throw new InvalidOperationException("A list or library already uses the URL " + rootUrl + ".");
                Directory.CreateDirectory(folder);
                var json = StoreDefaults.NewList(title, template, baseType, description);
                Write(Path.Combine(folder, ListFile), json);
                var list = new StoreList(web, rootUrl, folder, json);
                web.Touch();
                return list;
            }
        }
    }

    /// <summary>A web in the store.</summary>
    public class StoreWeb
    {
        internal StoreWeb(string host, string serverRelativeUrl, string folder, JObject json)
        {
            Host = host; ServerRelativeUrl = serverRelativeUrl; Folder = folder; Json = json;
        }

        public string Host { get; private set; }
        public string ServerRelativeUrl { get; private set; }
        public string Folder { get; private set; }
        public JObject Json { get; private set; }
        public Guid Id { get { return Guid.Parse((string)Json["Id"]); } }
        public string Title { get { return (string)Json["Title"]; } }

        public void Save() { SiteStore.Write(Path.Combine(Folder, SiteStore.WebFile), Json); }

        public void Reload() { Json = SiteStore.Read(Path.Combine(Folder, SiteStore.WebFile)) ?? Json; }

        /// <summary>Marks the web changed (re-read first, so that a caller's older copy overwrites nothing).</summary>
        internal void Touch()
        {
            Reload();
            Json["LastItemModifiedDate"] = DateTime.UtcNow.ToString("o");
            Save();
        }

        public StoreWeb ParentWeb
        {
            get
            {
                var segs = SiteStore.Segments(ServerRelativeUrl);
                if (segs.Length == 0) return null;
                return SiteStore.WebContaining(Host, "/" + string.Join("/", segs.Take(segs.Length - 1)));
            }
        }

        public StoreWeb RootWeb
        {
            get
            {
                var w = this;
                while (!System.IO.File.Exists(Path.Combine(w.Folder, SiteStore.SiteFile)))
                {
                    var p = w.ParentWeb;
                    if (p == null) break;
                    w = p;
                }
                return w;
            }
        }

        public StoreSite Site
        {
            get
            {
                var root = RootWeb;
                var file = Path.Combine(root.Folder, SiteStore.SiteFile);
                var json = SiteStore.Read(file);
                if (json == null)
                {
                    json = StoreDefaults.NewSite();
                    SiteStore.Write(file, json);
                }
                return new StoreSite(root, file, json);
            }
        }

        public string Url { get { return "http://" + Host + ServerRelativeUrl; } }

        /// <summary>The lists of this web: folders with _list.json below the web, not inside sub webs.</summary>
        public IEnumerable<StoreList> Lists
        {
            get
            {
                var result = new List<StoreList>();
                Scan(Folder, ServerRelativeUrl.TrimEnd('/'), result);
                return result.OrderBy(l => (string)l.Json["Created"]).ThenBy(l => l.Title).ToList();
            }
        }

        private void Scan(string folder, string url, List<StoreList> result)
        {
            if (!Directory.Exists(folder)) return;
            foreach (var dir in Directory.GetDirectories(folder))
            {
                var name = Path.GetFileName(dir);
                var childUrl = url + "/" + name;
                if (System.IO.File.Exists(Path.Combine(dir, SiteStore.WebFile))) continue;
                var listJson = SiteStore.Read(Path.Combine(dir, SiteStore.ListFile));
                if (listJson != null) result.Add(new StoreList(this, childUrl, dir, listJson));
                else Scan(dir, childUrl, result);
            }
        }

        public IEnumerable<StoreWeb> SubWebs
        {
            get
            {
                var result = new List<StoreWeb>();
                ScanWebs(Folder, ServerRelativeUrl.TrimEnd('/'), result);
                return result;
            }
        }

        private void ScanWebs(string folder, string url, List<StoreWeb> result)
        {
            if (!Directory.Exists(folder)) return;
            foreach (var dir in Directory.GetDirectories(folder))
            {
                var childUrl = url + "/" + Path.GetFileName(dir);
                if (System.IO.File.Exists(Path.Combine(dir, SiteStore.ListFile))) continue;
                var web = SiteStore.Read(Path.Combine(dir, SiteStore.WebFile));
                if (web != null) result.Add(new StoreWeb(Host, childUrl, dir, web));
                else ScanWebs(dir, childUrl, result);
            }
        }

        public StoreList ListById(Guid id)
        {
            return Lists.FirstOrDefault(l => l.Id == id);
        }

        public StoreList ListByTitle(string title)
        {
            return Lists.FirstOrDefault(l => string.Equals(l.Title, title, StringComparison.OrdinalIgnoreCase));
        }

        public StoreList ListByUrl(string serverRelativeUrl)
        {
            var url = SiteStore.NormalizeUrl(serverRelativeUrl);
            return Lists.FirstOrDefault(l => string.Equals(l.RootUrl, url, StringComparison.OrdinalIgnoreCase));
        }

        public JArray Fields { get { return (JArray)(Json["Fields"] ?? (Json["Fields"] = new JArray())); } }
        public JArray ContentTypes { get { return (JArray)(Json["ContentTypes"] ?? (Json["ContentTypes"] = new JArray())); } }
        public JArray RoleAssignments { get { return (JArray)(Json["RoleAssignments"] ?? (Json["RoleAssignments"] = new JArray())); } }
        public JObject AllProperties { get { return (JObject)(Json["AllProperties"] ?? (Json["AllProperties"] = new JObject())); } }

        /// <summary>The role assignments that apply (this web's own or the inherited ones).</summary>
        public JArray EffectiveRoleAssignments
        {
            get
            {
                var w = this;
                while (!(bool)(w.Json["HasUniqueRoleAssignments"] ?? false))
                {
                    var p = w.ParentWeb;
                    if (p == null) break;
                    w = p;
                }
                return w.RoleAssignments;
            }
        }
    }

    /// <summary>Site collection data: users, groups, role definitions and templates.</summary>
    public class StoreSite
    {
        private readonly string _file;

        internal StoreSite(StoreWeb rootWeb, string file, JObject json)
        {
            RootWeb = rootWeb; _file = file; Json = json;
        }

        public StoreWeb RootWeb { get; private set; }
        public JObject Json { get; private set; }
        public Guid Id { get { return Guid.Parse((string)Json["Id"]); } }
        public void Save() { SiteStore.Write(_file, Json); }

        public JArray Users { get { return (JArray)(Json["Users"] ?? (Json["Users"] = new JArray())); } }
        public JArray Groups { get { return (JArray)(Json["Groups"] ?? (Json["Groups"] = new JArray())); } }
        public JArray RoleDefinitions { get { return (JArray)(Json["RoleDefinitions"] ?? (Json["RoleDefinitions"] = new JArray())); } }
        public JArray WebTemplates { get { return (JArray)(Json["WebTemplates"] ?? (Json["WebTemplates"] = new JArray())); } }
        public JArray ListTemplates { get { return (JArray)(Json["ListTemplates"] ?? (Json["ListTemplates"] = new JArray())); } }

        public int NewPrincipalId()
        {
            int id = (int)(Json["NextPrincipalId"] ?? 1);
            Json["NextPrincipalId"] = id + 1;
            return id;
        }

        public JObject UserById(int id) { return Users.OfType<JObject>().FirstOrDefault(u => (int)u["Id"] == id); }
        public JObject GroupById(int id) { return Groups.OfType<JObject>().FirstOrDefault(g => (int)g["Id"] == id); }

        public JObject PrincipalById(int id) { return UserById(id) ?? GroupById(id); }

        public JObject UserByLogin(string login)
        {
            if (string.IsNullOrEmpty(login)) return null;
            var bare = StripClaims(login);
            return Users.OfType<JObject>().FirstOrDefault(u =>
                string.Equals((string)u["LoginName"], login, StringComparison.OrdinalIgnoreCase) ||
                string.Equals(StripClaims((string)u["LoginName"]), bare, StringComparison.OrdinalIgnoreCase) ||
                string.Equals((string)u["Email"], login, StringComparison.OrdinalIgnoreCase));
        }

        public JObject GroupByName(string name)
        {
            return Groups.OfType<JObject>().FirstOrDefault(g => string.Equals((string)g["Title"], name, StringComparison.OrdinalIgnoreCase));
        }

        internal static string StripClaims(string login)
        {
            if (login == null) return null;
            int bar = login.LastIndexOf('|');
            return bar >= 0 ? login.Substring(bar + 1) : login;
        }

        /// <summary>Returns the user with that login, adding it to the site users when it is new. Saves when added.</summary>
        public JObject EnsureUser(string login, string title, string email)
        {
            var user = UserByLogin(login);
            if (user != null) return user;
            var bare = StripClaims(login);
            var name = bare.Contains("\\") ? bare.Substring(bare.LastIndexOf('\\') + 1) : bare;
            user = new JObject
            {
                ["Id"] = NewPrincipalId(),
                ["LoginName"] = login,
                ["Title"] = string.IsNullOrEmpty(title) ? name : title,
                ["Email"] = email ?? (bare.Contains("@") ? bare : ""),
                ["IsSiteAdmin"] = false
            };
            Users.Add(user);
            Save();
            return user;
        }
    }

    /// <summary>A list in the store.</summary>
    public class StoreList
    {
        internal StoreList(StoreWeb web, string rootUrl, string folder, JObject json)
        {
            Web = web; RootUrl = SiteStore.NormalizeUrl(rootUrl); Folder = folder; Json = json;
        }

        public StoreWeb Web { get; private set; }
        public string RootUrl { get; private set; }
        public string Folder { get; private set; }
        public JObject Json { get; private set; }
        public Guid Id { get { return Guid.Parse((string)Json["Id"]); } }
        public string Title { get { return (string)Json["Title"]; } }
        public int BaseType { get { return (int)(Json["BaseType"] ?? 0); } }
        public int BaseTemplate { get { return (int)(Json["BaseTemplate"] ?? 100); } }
        public bool IsLibrary { get { return BaseType == 1; } }

        public void Save()
        {
            Json["LastItemModifiedDate"] = DateTime.UtcNow.ToString("o");
            SiteStore.Write(Path.Combine(Folder, SiteStore.ListFile), Json);
        }

        public void Reload() { Json = SiteStore.Read(Path.Combine(Folder, SiteStore.ListFile)) ?? Json; }

        public JArray Items { get { return (JArray)(Json["Items"] ?? (Json["Items"] = new JArray())); } }
        public JArray Fields { get { return (JArray)(Json["Fields"] ?? (Json["Fields"] = new JArray())); } }
        public JArray Views { get { return (JArray)(Json["Views"] ?? (Json["Views"] = new JArray())); } }
        public JArray ContentTypes { get { return (JArray)(Json["ContentTypes"] ?? (Json["ContentTypes"] = new JArray())); } }
        public JArray RoleAssignments { get { return (JArray)(Json["RoleAssignments"] ?? (Json["RoleAssignments"] = new JArray())); } }

        public JObject ItemById(int id) { return Items.OfType<JObject>().FirstOrDefault(i => (int)i["Id"] == id); }

        public JObject ItemByUrl(string serverRelativeUrl)
        {
            var url = SiteStore.NormalizeUrl(serverRelativeUrl);
            return Items.OfType<JObject>().FirstOrDefault(i => string.Equals((string)i["Values"]["FileRef"], url, StringComparison.OrdinalIgnoreCase));
        }

        public string DiskPath(string serverRelativeUrl) { return SiteStore.PathFor(Web.Host, serverRelativeUrl); }

        /// <summary>The field schema element with the internal name (or title when no internal name matches).</summary>
        public System.Xml.Linq.XElement FieldSchema(string name)
        {
            var all = Fields.Select(f => System.Xml.Linq.XElement.Parse((string)f)).ToList();
            return all.FirstOrDefault(x => string.Equals((string)x.Attribute("Name"), name, StringComparison.OrdinalIgnoreCase))
                ?? all.FirstOrDefault(x => string.Equals((string)x.Attribute("StaticName"), name, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>Adds an item with the next id; the caller fills in values and saves.</summary>
        public JObject NewItem(int fsObjType, string fileRef)
        {
            int id = (int)(Json["NextItemId"] ?? 1);
            Json["NextItemId"] = id + 1;
            var leaf = fileRef.Substring(fileRef.LastIndexOf('/') + 1);
            var dir = fileRef.Substring(0, Math.Max(0, fileRef.LastIndexOf('/')));
            var now = DateTime.UtcNow.ToString("o");
            var item = new JObject
            {
                ["Id"] = id,
                ["FSObjType"] = fsObjType,
                ["Values"] = new JObject
                {
                    ["FileRef"] = fileRef,
                    ["FileDirRef"] = dir,
                    ["FileLeafRef"] = leaf,
                    ["Created"] = now,
                    ["Modified"] = now,
                    ["_UIVersionString"] = (bool)(Json["EnableMinorVersions"] ?? false) && fsObjType == 0 && IsLibrary ? "0.1" : "1.0"
                },
                ["Versions"] = new JArray()
            };
            Items.Add(item);
            return item;
        }
    }

    /// <summary>What a new site or list starts with.</summary>
    internal static class StoreDefaults
    {
        internal static JObject NewSite()
        {
            var roles = new JArray();
            int order = 1;
            Action<int, string, string, RoleType, PermissionKind[]> add = (id, name, desc, type, kinds) =>
            {
                var bp = new BasePermissions();
                foreach (var k in kinds) bp.Set(k);
                roles.Add(new JObject
                {
                    ["Id"] = id, ["Name"] = name, ["Description"] = desc, ["Order"] = order++, ["Hidden"] = type == RoleType.Guest,
                    ["RoleTypeKind"] = (int)type, ["Low"] = bp.Low, ["High"] = bp.High
                });
            };
            var read = new[] { PermissionKind.ViewListItems, PermissionKind.OpenItems, PermissionKind.ViewVersions, PermissionKind.ViewPages, PermissionKind.Open, PermissionKind.BrowseUserInfo, PermissionKind.UseClientIntegration, PermissionKind.UseRemoteAPIs, PermissionKind.CreateAlerts, PermissionKind.ViewFormPages };
            var contribute = read.Concat(new[] { PermissionKind.AddListItems, PermissionKind.EditListItems, PermissionKind.DeleteListItems, PermissionKind.DeleteVersions, PermissionKind.BrowseDirectories, PermissionKind.EditMyUserInfo, PermissionKind.ManagePersonalViews, PermissionKind.AddDelPrivateWebParts, PermissionKind.UpdatePersonalWebParts }).ToArray();
            var design = contribute.Concat(new[] { PermissionKind.ManageLists, PermissionKind.CancelCheckout, PermissionKind.ApproveItems, PermissionKind.AddAndCustomizePages, PermissionKind.ApplyThemeAndBorder, PermissionKind.ApplyStyleSheets }).ToArray();
            add(1073741829, "Full Control", "Has full control.", RoleType.Administrator, (PermissionKind[])Enum.GetValues(typeof(PermissionKind)));
            add(1073741828, "Design", "Can view, add, update, delete, approve, and customize.", RoleType.WebDesigner, design);
            add(1073741830, "Edit", "Can add, edit and delete lists; can view, add, update and delete list items and documents.", RoleType.Editor, contribute.Concat(new[] { PermissionKind.ManageLists }).ToArray());
            add(1073741827, "Contribute", "Can view, add, update, and delete list items and documents.", RoleType.Contributor, contribute);
            add(1073741826, "Read", "Can view pages and list items and download documents.", RoleType.Reader, read);
            add(1073741825, "Limited Access", "Can view specific lists, document libraries, list items, folders, or documents when given permissions.", RoleType.Guest, new[] { PermissionKind.ViewFormPages, PermissionKind.Open, PermissionKind.BrowseUserInfo, PermissionKind.UseClientIntegration, PermissionKind.UseRemoteAPIs });

            var webTemplates = new JArray();
            foreach (var t in new[] { new[] { "STS#0", "Team Site" }, new[] { "STS#1", "Blank Site" }, new[] { "STS#2", "Document Workspace" }, new[] { "BLOG#0", "Blog" }, new[] { "WIKI#0", "Wiki Site" }, new[] { "PROJECTSITE#0", "Project Site" } })
                webTemplates.Add(new JObject { ["Name"] = t[0], ["Title"] = t[1], ["Description"] = t[1], ["Lcid"] = 1033, ["IsHidden"] = false });

            var listTemplates = new JArray();
            foreach (var t in new object[][]
            {
                new object[] { "Custom List", "custlist", 100, 0, "00bfea71-de22-43b2-a848-c05709900100" },
                new object[] { "Document Library", "doclib", 101, 1, "00bfea71-e717-4e80-aa17-d0c71b360101" },
                new object[] { "Survey", "survey", 102, 4, "00bfea71-eb8a-40b1-80c7-506be7590102" },
                new object[] { "Links", "links", 103, 0, "00bfea71-2062-426c-90bf-714c59600103" },
                new object[] { "Announcements", "announce", 104, 0, "00bfea71-d1ce-42de-9c63-a44004ce0104" },
                new object[] { "Contacts", "contacts", 105, 0, "00bfea71-7e6d-4186-9ba8-c047ac750105" },
                new object[] { "Calendar", "events", 106, 0, "00bfea71-ec85-4903-972d-ebe475780106" },
                new object[] { "Tasks", "tasks", 107, 0, "00bfea71-a83e-497e-9ba0-7a5c597d0107" },
                new object[] { "Discussion Board", "discuss", 108, 0, "00bfea71-6a49-43fa-b535-d15c05500108" },
                new object[] { "Picture Library", "piclib", 109, 1, "00bfea71-52d4-45b3-b544-b1c71b620109" },
                new object[] { "Wiki Page Library", "webpagelib", 119, 1, "00bfea71-c796-4402-9f2f-0eb9a6e71b18" },
                new object[] { "Issue Tracking", "issue", 1100, 5, "00bfea71-5932-4f9c-ad71-1557e5751100" }
            })
                listTemplates.Add(new JObject { ["Name"] = (string)t[0], ["InternalName"] = (string)t[1], ["Type"] = (int)t[2], ["BaseType"] = (int)t[3], ["FeatureId"] = (string)t[4], ["Description"] = (string)t[0], ["Hidden"] = false });

            return new JObject
            {
                ["Id"] = Guid.NewGuid().ToString(),
                ["NextPrincipalId"] = 1,
                ["Users"] = new JArray(),
                ["Groups"] = new JArray(),
                ["RoleDefinitions"] = roles,
                ["WebTemplates"] = webTemplates,
                ["ListTemplates"] = listTemplates
            };
        }

        /// <summary>The content types a new site collection starts with.</summary>
        internal static JArray SiteContentTypes()
        {
            return new JArray
            {
                new JObject { ["Id"] = "0x01", ["Name"] = "Item", ["Description"] = "Create a new list item.", ["Group"] = "List Content Types", ["FieldRefs"] = new JArray("Title") },
                new JObject { ["Id"] = "0x0101", ["Name"] = "Document", ["Description"] = "Create a new document.", ["Group"] = "Document Content Types", ["FieldRefs"] = new JArray("FileLeafRef", "Title") },
                new JObject { ["Id"] = "0x0120", ["Name"] = "Folder", ["Description"] = "Create a new folder.", ["Group"] = "Folder Content Types", ["FieldRefs"] = new JArray("FileLeafRef") },
                new JObject { ["Id"] = "0x0120D520", ["Name"] = "Document Set", ["Description"] = "Create a document set.", ["Group"] = "Document Set Content Types", ["FieldRefs"] = new JArray("FileLeafRef", "Title") }
            };
        }

        internal static string FieldXml(string id, string name, string title, string type, bool hidden = false, bool readOnly = false, string extra = "")
        {
            return string.Format("<Field ID=\"{{{0}}}\" Name=\"{1}\" StaticName=\"{1}\" DisplayName=\"{2}\" Type=\"{3}\"{4}{5} SourceID=\"http://schemas.microsoft.com/sharepoint/v3\"{6} />",
                id, name, System.Security.SecurityElement.Escape(title), type, hidden ? " Hidden=\"TRUE\"" : "", readOnly ? " ReadOnly=\"TRUE\"" : "", extra);
        }

        internal static JObject NewList(string title, int template, int baseType, string description)
        {
            var fields = new JArray
            {
                FieldXml("1d22ea11-1e32-424e-89ab-9fedbadb6ce1", "ID", "ID", "Counter", false, true),
                FieldXml("fa564e0f-0c70-4ab9-b863-0177e6ddd247", "Title", baseType == 1 ? "Title" : "Title", "Text", false, false, baseType == 1 ? "" : " Required=\"TRUE\""),
                FieldXml("03e45e84-1992-4d42-9116-26f756012634", "ContentTypeId", "Content Type ID", "ContentTypeId", true, true),
                FieldXml("c042a256-787d-4a6f-8a8a-cf6ab767f12d", "ContentType", "Content Type", "Computed", false, true),
                FieldXml("8c06beca-0777-48f7-91c7-6da68bc07b69", "Created", "Created", "DateTime", false, true),
                FieldXml("28cf69c5-fa48-462a-b5cd-27b6f9d2bd5f", "Modified", "Modified", "DateTime", false, true),
                FieldXml("1df5e554-ec7e-46a6-901d-d85a3881cb18", "Author", "Created By", "User", false, true, " List=\"UserInfo\""),
                FieldXml("d31655d1-1d5b-4511-95a1-7a09e9b75bf2", "Editor", "Modified By", "User", false, true, " List=\"UserInfo\""),
                FieldXml("94f89715-e097-4e8b-ba79-ea02aa8b7adb", "FileRef", "URL Path", "Lookup", true, true),
                FieldXml("56605df6-8fa1-47e4-a04c-5b384d59609f", "FileDirRef", "Path", "Lookup", true, true),
                FieldXml("8553196d-ec8d-4564-9861-3dbe931050c8", "FileLeafRef", "Name", "File", baseType != 1, false),
                FieldXml("30bb605f-5bae-48fe-b4e3-1f81d9772af9", "FSObjType", "Item Type", "Lookup", true, true),
                FieldXml("dce8262a-3ae9-45aa-aab4-83bd75fb738a", "_UIVersionString", "Version", "Text", false, true),
                FieldXml("fdc3b2ed-5bf2-4835-a4bc-b885f3396a61", "_ModerationStatus", "Approval Status", "ModStat", true, true),
                FieldXml("34ad21eb-75bd-4544-8c73-0e08330291fe", "_ModerationComments", "Approver Comments", "Note", true, true),
                FieldXml("67df98f4-9dec-48ff-a553-29bece9c5bf4", "Attachments", "Attachments", "Attachments", baseType == 1, false),
                FieldXml("5cc6dc79-3710-4374-b433-61cb4a686c12", "LinkFilename", "Name", "Computed", false, true)
            };
            if (baseType == 1)
            {
                fields.Add(FieldXml("8fca95c0-9b7d-456f-8dae-b41ee2728b85", "File_x0020_Size", "File Size", "Lookup", false, true));
                fields.Add(FieldXml("3881510a-4e4a-4ee8-b102-8ee8e2d0dd4b", "CheckoutUser", "Checked Out To", "User", false, true, " List=\"UserInfo\""));
                fields.Add(FieldXml("58014f77-5463-437b-ab67-eec79532da67", "_CheckinComment", "Check In Comment", "Lookup", true, true));
                fields.Add(FieldXml("0c5e0085-eb30-494b-9cdd-ece1d3c649a2", "HTML_x0020_File_x0020_Type", "HTML File Type", "Text", true, true));
            }
            var listId = Guid.NewGuid();
            string baseCt = baseType == 1 ? "0x0101" : "0x01";
            var cts = new JArray
            {
                new JObject { ["Id"] = baseCt + "00" + listId.ToString("N").ToUpperInvariant(), ["Name"] = baseType == 1 ? "Document" : "Item", ["Description"] = "", ["Group"] = baseType == 1 ? "Document Content Types" : "List Content Types", ["FieldRefs"] = new JArray("Title") },
                new JObject { ["Id"] = "0x012000" + listId.ToString("N").ToUpperInvariant(), ["Name"] = "Folder", ["Description"] = "Create a new folder.", ["Group"] = "Folder Content Types", ["FieldRefs"] = new JArray() }
            };
            var views = new JArray
            {
                new JObject
                {
                    ["Id"] = Guid.NewGuid().ToString(), ["Title"] = baseType == 1 ? "All Documents" : "All Items", ["DefaultView"] = true,
                    ["Url"] = baseType == 1 ? "Forms/AllItems.aspx" : "AllItems.aspx", ["ViewQuery"] = "<OrderBy><FieldRef Name=\"ID\" /></OrderBy>",
                    ["ViewFields"] = baseType == 1 ? new JArray("DocIcon", "LinkFilename", "Modified", "Editor") : new JArray("LinkTitle"),
                    ["RowLimit"] = 30, ["Paged"] = true, ["Type"] = "HTML", ["Scope"] = 0, ["PersonalView"] = false, ["Hidden"] = false
                }
            };
            return new JObject
            {
                ["Id"] = listId.ToString(),
                ["Title"] = title,
                ["Description"] = description ?? "",
                ["BaseTemplate"] = template,
                ["BaseType"] = baseType,
                ["Created"] = DateTime.UtcNow.ToString("o"),
                ["LastItemModifiedDate"] = DateTime.UtcNow.ToString("o"),
                ["Hidden"] = false,
                ["EnableVersioning"] = false,
                ["EnableMinorVersions"] = false,
                ["EnableModeration"] = false,
                ["EnableAttachments"] = baseType != 1,
                ["EnableFolderCreation"] = baseType == 1,
                ["ForceCheckout"] = false,
                ["ContentTypesEnabled"] = false,
                ["OnQuickLaunch"] = true,
                ["DraftVersionVisibility"] = 0,
                ["HasUniqueRoleAssignments"] = false,
                ["NextItemId"] = 1,
                ["Fields"] = fields,
                ["Views"] = views,
                ["ContentTypes"] = cts,
                ["RoleAssignments"] = new JArray(),
                ["Items"] = new JArray()
            };
        }
    }
}
