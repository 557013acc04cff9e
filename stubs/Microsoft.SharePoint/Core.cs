// Stand-in for SharePoint's server object model (Microsoft.SharePoint: SPSite, SPWeb, SPList, SPListItem, ...).
// Only the members that the server services (025, 036, 037) and the sandbox web part (031) call. It works on the
// client stand-in's folder store (Microsoft.SharePoint.Client.StandIn.SiteStore, root SP_STANDIN_ROOT), so what a
// service writes is what the client side reads. SPContext.Current takes the web from the HTTP request's URL: the part
// before "/_vti_bin/" (services) or the "site" query value / the page's folder (pages).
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
    public class SPException : Exception
    {
        public SPException() { }
        public SPException(string message) : base(message) { }
        public SPException(string message, Exception inner) : base(message, inner) { }
    }

    /// <summary>The site and web of the current HTTP request.</summary>
    public sealed class SPContext
    {
        private SPSite _site;
        private SPWeb _web;

        private SPContext(SPSite site, SPWeb web) { _site = site; _web = web; }

        public static SPContext Current
        {
            get
            {
                var http = System.Web.HttpContext.Current;
                if (http == null) return null;
                var ctx = http.Items["SPContext"] as SPContext;
                if (ctx != null) return ctx;
                var url = http.Request.Url;
                string path = url.AbsolutePath;
                int vti = path.IndexOf("/_vti_bin", StringComparison.OrdinalIgnoreCase);
                if (vti >= 0) path = path.Substring(0, vti);
                else if (!string.IsNullOrEmpty(http.Request.QueryString["site"])) path = http.Request.QueryString["site"];
                else path = path.Substring(0, path.LastIndexOf('/') + 1);
                var site = new SPSite(url.GetLeftPart(UriPartial.Authority) + "/" + path.Trim('/'));
                ctx = new SPContext(site, site.OpenWeb());
                http.Items["SPContext"] = ctx;
                return ctx;
            }
        }

        public SPWeb Web { get { return _web; } }
        public SPSite Site { get { return _site; } }
    }

    /// <summary>A site collection: the topmost web of the store path that holds the URL.</summary>
    public class SPSite : IDisposable
    {
        internal readonly Uri RequestUri;
        internal readonly StoreWeb Root;
        private SPFeatureCollection _features;

        public SPSite(string requestUrl)
        {
            RequestUri = new Uri(requestUrl);
            var web = SiteStore.WebContaining(RequestUri.Host, RequestUri.AbsolutePath);
            if (web == null) throw new FileNotFoundException("The site " + requestUrl + " could not be found in the Web application.");
            Root = web.RootWeb;
        }

        public SPSite(Guid id) { throw new FileNotFoundException("The site with the id " + id + " could not be found."); }

        public SPSite(string requestUrl, SPUserToken token) : this(requestUrl) { }

        internal string Authority { get { return RequestUri.GetLeftPart(UriPartial.Authority); } }
        public string Url { get { return Authority + (Root.ServerRelativeUrl == "/" ? "" : Root.ServerRelativeUrl); } }
        public string ServerRelativeUrl { get { return Root.ServerRelativeUrl; } }
        public Guid ID { get { return Root.Site.Id; } }
        public SPWeb RootWeb { get { return new SPWeb(this, Root); } }
        public bool AllowUnsafeUpdates { get; set; }
        public SPFeatureCollection Features { get { return _features ?? (_features = new SPFeatureCollection(this, null)); } }
        public SPWebCollection AllWebs { get { return new SPWebCollection(this, AllStoreWebs(Root)); } }
        public SPUserToken SystemAccount { get { return new SPUserToken(); } }
        public SPWebApplication WebApplication { get { return new SPWebApplication(); } }
        public SPFeatureDefinitionCollection FeatureDefinitions { get { return new SPFeatureDefinitionCollection(); } }
        public string HostName { get { return RequestUri.Host; } }

        private static IEnumerable<StoreWeb> AllStoreWebs(StoreWeb w)
        {
            yield return w;
            foreach (var s in w.SubWebs) foreach (var x in AllStoreWebs(s)) yield return x;
        }

        public SPWeb OpenWeb()
        {
            var w = SiteStore.WebContaining(RequestUri.Host, RequestUri.AbsolutePath) ?? Root;
            return new SPWeb(this, w);
        }

        public SPWeb OpenWeb(string strUrl)
        {
            if (strUrl != null && strUrl.StartsWith("http", StringComparison.OrdinalIgnoreCase)) strUrl = new Uri(strUrl).AbsolutePath;
            if (string.IsNullOrEmpty(strUrl)) return OpenWeb();
            var rel = strUrl.StartsWith("/") ? strUrl : Root.ServerRelativeUrl.TrimEnd('/') + "/" + strUrl;
            var w = SiteStore.OpenWeb(RequestUri.Host, rel);
            if (w == null) throw new FileNotFoundException("There is no Web named \"" + rel + "\".");
            return new SPWeb(this, w);
        }

        public SPWeb OpenWeb(Guid gWebId)
        {
            var w = AllStoreWebs(Root).FirstOrDefault(x => x.Id == gWebId);
            if (w == null) throw new FileNotFoundException("There is no Web with the id " + gWebId + ".");
            return new SPWeb(this, w);
        }

        public void Dispose() { }
        public void Close() { }
    }

    public class SPUserToken { }
    public class SPWebApplication
    {
        public string Name { get { return "SharePoint"; } }
        public Administration.SPFarm Farm { get { return Administration.SPFarm.Local; } }
        public Administration.SPWebService WebService { get { return new Administration.SPWebService(); } }
    }

    /// <summary>A web (site) of the store.</summary>
    public class SPWeb : IDisposable
    {
        internal readonly StoreWeb Store;
        private readonly SPSite _site;
        private SPFeatureCollection _features;

        internal SPWeb(SPSite site, StoreWeb web) { _site = site; Store = web; }

        internal StoreSite StoreSite { get { return Store.Site; } }
        public SPSite Site { get { return _site; } }
        public Guid ID { get { return Store.Id; } }
        public string Title { get { return Store.Title; } set { Store.Json["Title"] = value; } }
        public string Description { get { return (string)Store.Json["Description"]; } set { Store.Json["Description"] = value; } }
        public string Url { get { return _site.Authority + (Store.ServerRelativeUrl == "/" ? "" : Store.ServerRelativeUrl); } }
        public string ServerRelativeUrl { get { return Store.ServerRelativeUrl; } }
        public bool AllowUnsafeUpdates { get; set; }
        public bool IsRootWeb { get { return Store.ParentWeb == null; } }
        public uint Language { get { return (uint)(int)(Store.Json["Language"] ?? 1033); } }
        public CultureInfo Locale { get { return new CultureInfo((int)Language); } }
        public string WebTemplate { get { return (string)Store.Json["WebTemplate"]; } }
        public int Configuration { get { return (int)(Store.Json["Configuration"] ?? 0); } }
        public SPWeb ParentWeb { get { var p = Store.ParentWeb; return p == null ? null : new SPWeb(_site, p); } }
        public SPWebCollection Webs { get { return new SPWebCollection(_site, Store.SubWebs); } }
        public SPListCollection Lists { get { return new SPListCollection(this); } }
        public SPFieldCollection Fields { get { return new SPFieldCollection(this, null); } }
        public SPFieldCollection AvailableFields { get { return new SPFieldCollection(this, null); } }
        public SPContentTypeCollection ContentTypes { get { return new SPContentTypeCollection(this, null); } }
        public SPContentTypeCollection AvailableContentTypes { get { return new SPContentTypeCollection(this, null); } }
        public SPRegionalSettings RegionalSettings { get { return new SPRegionalSettings(); } }
        public SPFeatureCollection Features { get { return _features ?? (_features = new SPFeatureCollection(null, this)); } }
        public SPUserCollection SiteUsers { get { return new SPUserCollection(this); } }
        public SPUserCollection AllUsers { get { return new SPUserCollection(this); } }
        public SPUserCollection Users { get { return new SPUserCollection(this); } }
        public SPGroupCollection SiteGroups { get { return new SPGroupCollection(this); } }
        public SPGroupCollection Groups { get { return new SPGroupCollection(this); } }
        public SPRoleDefinitionCollection RoleDefinitions { get { return new SPRoleDefinitionCollection(this); } }
        public SPRoleAssignmentCollection RoleAssignments { get { return new SPRoleAssignmentCollection(this, Store.RoleAssignments, Save); } }
        public bool HasUniqueRoleAssignments { get { return (bool)(Store.Json["HasUniqueRoleAssignments"] ?? false); } }
        public SPAlertCollection Alerts { get { return new SPAlertCollection(this); } }
        public SPAlertTemplateCollection AlertTemplates { get { return new SPAlertTemplateCollection(); } }
        public SPWorkflowTemplateCollectionHost WorkflowTemplates { get { return new SPWorkflowTemplateCollectionHost(); } }
        public Workflow.SPWorkflowAssociationCollection WorkflowAssociations { get { return new Workflow.SPWorkflowAssociationCollection(); } }
        public SPFolder RootFolder { get { return new SPFolder(this, Store.ServerRelativeUrl); } }
        public Hashtable AllProperties { get { var h = new Hashtable(); foreach (var p in Store.AllProperties.Properties()) h[p.Name] = (string)p.Value; return h; } }
        public SPPropertyBag Properties { get { return new SPPropertyBag(); } }
        public SPListTemplateCollection ListTemplates { get { return new SPListTemplateCollection(); } }
        public SPFileCollection Files { get { return RootFolder.Files; } }

        /// <summary>The account that runs the request: the first site administrator of the store, else the system account.</summary>
        public SPUser CurrentUser
        {
            get
            {
                var admin = StoreSite.Users.OfType<JObject>().FirstOrDefault(u => (bool)(u["IsSiteAdmin"] ?? false));
                if (admin == null) admin = StoreSite.EnsureUser("SHAREPOINT\\system", "System Account", "");
                return new SPUser(this, admin);
            }
        }

        public SPUser SiteAdministrator { get { return CurrentUser; } }

        public void Update() { Save(); }
        internal void Save() { Store.Save(); }
        public void Dispose() { }
        public void Close() { }

        internal string ToServerRelative(string url)
        {
            if (string.IsNullOrEmpty(url)) return Store.ServerRelativeUrl;
            if (url.StartsWith("http://", StringComparison.OrdinalIgnoreCase) || url.StartsWith("https://", StringComparison.OrdinalIgnoreCase))
                url = new Uri(url).AbsolutePath;
            url = Uri.UnescapeDataString(url);
            if (!url.StartsWith("/")) url = Store.ServerRelativeUrl.TrimEnd('/') + "/" + url;
            return "/" + string.Join("/", url.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries));
        }

        internal SPList ListAt(string serverRelativeUrl)
        {
            var l = SiteStore.ListContaining(Store.Host, serverRelativeUrl);
            return l == null ? null : new SPList(this, l);
        }

        public SPList GetList(string strUrl)
        {
            var url = ToServerRelative(strUrl);
            var list = ListAt(url);
            if (list == null)
            {
                var leaf = url.Substring(url.LastIndexOf('/') + 1);
                var byTitle = Store.ListByTitle(leaf);
                // no list at that URL: null, as the callers test for
                return byTitle == null ? null : new SPList(this, byTitle);
            }
            return list;
        }

        public SPListItem GetListItem(string strUrl)
        {
            var url = ToServerRelative(strUrl);
            var list = ListAt(url);
            if (list == null) throw new FileNotFoundException("The item " + strUrl + " does not exist.");
            var item = list.Store.ItemByUrl(url);
            if (item == null) throw new FileNotFoundException("The item " + strUrl + " does not exist.");
            return new SPListItem(list, item);
        }

        public SPFile GetFile(string strUrl) { return new SPFile(this, ToServerRelative(strUrl)); }
        public SPFolder GetFolder(string strUrl) { return new SPFolder(this, ToServerRelative(strUrl)); }
        public object GetFileOrFolderObject(string strUrl)
        {
            var f = GetFile(strUrl);
            if (f.Exists) return f;
            return GetFolder(strUrl);
        }

        public SPUser EnsureUser(string logonName)
        {
            if (string.IsNullOrEmpty(logonName)) throw new ArgumentException("The user name is empty.");
            return new SPUser(this, StoreSite.EnsureUser(logonName, null, null));
        }

        public SPWeb OpenWeb() { return this; }

        public bool DoesUserHavePermissions(SPBasePermissions permissionMask) { return true; }

        public string GetServerRelativeUrlFromUrl(string url) { return ToServerRelative(url); }

        public SPWebTemplateCollection GetAvailableWebTemplates(uint lcid) { return new SPWebTemplateCollection(StoreSite); }
        public SPWebTemplateCollection GetAvailableWebTemplates(uint lcid, bool doIncludeCrossLanguage) { return new SPWebTemplateCollection(StoreSite); }

        public SPListItem GetListItemFields(string strUrl, params string[] fields) { return GetListItem(strUrl); }

        internal static string FieldXml(string name, string title, string type, string extra)
        {
            return string.Format("<Field ID=\"{{{0}}}\" Name=\"{1}\" StaticName=\"{1}\" DisplayName=\"{2}\" Type=\"{3}\"{4} />",
                Guid.NewGuid(), name, System.Security.SecurityElement.Escape(title), type, extra ?? "");
        }
    }

    public class SPPropertyBag : Dictionary<string, string> { public void Update() { } }

    public class SPWebCollection : IEnumerable<SPWeb>
    {
        private readonly SPSite _site;
        private readonly List<StoreWeb> _webs;
        internal SPWebCollection(SPSite site, IEnumerable<StoreWeb> webs) { _site = site; _webs = webs.ToList(); }
        public int Count { get { return _webs.Count; } }
        public SPWeb this[int index] { get { return new SPWeb(_site, _webs[index]); } }
        public SPWeb this[string name] { get { var w = _webs.FirstOrDefault(x => string.Equals(x.ServerRelativeUrl.Substring(x.ServerRelativeUrl.LastIndexOf('/') + 1), name, StringComparison.OrdinalIgnoreCase)); if (w == null) throw new ArgumentException(name); return new SPWeb(_site, w); } }
        public SPWeb this[Guid id] { get { return new SPWeb(_site, _webs.First(x => x.Id == id)); } }
        public IEnumerator<SPWeb> GetEnumerator() { return _webs.Select(w => new SPWeb(_site, w)).GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }

        /// <summary>Creates a sub web below the web that holds this collection.</summary>
        public SPWeb Add(string strWebUrl, string strTitle, string strDescription, uint nLCID, string strWebTemplate, bool useUniquePermissions, bool bConvertIfThere)
        {
            var parent = Parent;
            var url = parent.Url.TrimEnd('/') + "/" + strWebUrl.Trim('/');
            var w = SiteStore.EnsureWeb(url.Replace(new Uri(url).GetLeftPart(UriPartial.Authority), "http://" + parent.Store.Host), strTitle, null, strWebTemplate ?? "STS#0", (int)nLCID);
            w.Json["Description"] = strDescription ?? "";
            w.Json["HasUniqueRoleAssignments"] = useUniquePermissions;
            w.Save();
            return new SPWeb(_site, w);
        }

        public SPWeb Add(string strWebUrl, string strTitle, string strDescription, uint nLCID, SPWebTemplate webTemplate, bool useUniquePermissions, bool bConvertIfThere)
        {
            return Add(strWebUrl, strTitle, strDescription, nLCID, webTemplate == null ? null : webTemplate.Name, useUniquePermissions, bConvertIfThere);
        }

        internal SPWeb Parent { get; set; }
    }

    public class SPWebTemplate
    {
        internal SPWebTemplate(string name, string title) { Name = name; Title = title; }
        public string Name { get; private set; }
        public string Title { get; private set; }
        public string Description { get { return Title; } }
        public int ID { get { return 1; } }
    }

    public class SPWebTemplateCollection : IEnumerable<SPWebTemplate>
    {
        private readonly List<SPWebTemplate> _items;
        internal SPWebTemplateCollection(StoreSite site) { _items = site.WebTemplates.OfType<JObject>().Select(t => new SPWebTemplate((string)t["Name"], (string)t["Title"])).ToList(); }
        public int Count { get { return _items.Count; } }
        public SPWebTemplate this[int i] { get { return _items[i]; } }
        public SPWebTemplate this[string name] { get { return _items.FirstOrDefault(t => t.Name == name || t.Title == name); } }
        public IEnumerator<SPWebTemplate> GetEnumerator() { return _items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class SPListTemplate { public string Name { get; set; } public SPListTemplateType Type { get; set; } }
    public class SPListTemplateCollection : List<SPListTemplate> { public SPListTemplate this[string name] { get { return this.FirstOrDefault(t => t.Name == name); } } }

    public class SPRegionalSettings
    {
        public SPTimeZone TimeZone { get { return new SPTimeZone(); } }
        public uint LocaleId { get { return 1033; } }
        public short Time24 { get { return 0; } }
    }

    /// <summary>The web's time zone: the machine's local zone.</summary>
    public class SPTimeZone
    {
        public DateTime UTCToLocalTime(DateTime date) { return DateTime.SpecifyKind(date, DateTimeKind.Utc).ToLocalTime(); }
        public DateTime LocalTimeToUTC(DateTime date) { return DateTime.SpecifyKind(date, DateTimeKind.Local).ToUniversalTime(); }
        public ushort ID { get { return 0; } }
        public string Description { get { return TimeZoneInfo.Local.DisplayName; } }
    }

    [Flags]
    public enum SPBasePermissions : ulong { EmptyMask = 0, ViewListItems = 1, AddListItems = 2, EditListItems = 4, DeleteListItems = 8, ApproveItems = 16, ManageLists = 2048, ManageWeb = 1073741824, FullMask = ulong.MaxValue }
}
