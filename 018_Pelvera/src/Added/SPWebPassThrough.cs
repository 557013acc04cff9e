// The program's web, list and version model (part 032) under the names the engine's files read it.
using System;
using Pelvera.SharePoint.Remoting;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class SPWebPassThrough
    {
        /// <summary>The web's list as the run holds it (null when the web has no such list).</summary>
        private static IXPlicaList Wrap(SPList list) => list != null ? new IXPlicaList(list) : null;

        public static string GetUrl(this SPWeb web) => web.Url;
        public static SPVersion GetVersion(this SPWeb web) => web.Version;
        public static string GetWebUrl(this SPWeb web) => web.Url;
        public static IXPlicaList GetListByName(this SPWeb web, string title) => Wrap(web.Lists[title]);
        public static IXPlicaList GetListByID(this SPWeb web, Guid id) => Wrap(web.Lists[id]);
        // The list by its id as text (the form workflow configuration XML holds it in).
        public static IXPlicaList GetListByID(this SPWeb web, string id) => Wrap(web.Lists[new Guid(id)]);
        public static IXPlicaList GetListById(this SPWeb web, Guid id) => Wrap(web.Lists[id]);
        public static SPWeb GetWeb(this SPList list) => list.ParentWeb;
        public static string GetListUrl(this SPList list) => list.AbsoluteUrl;
        public static SPWeb GetParentWeb(this SPList list) => list.ParentWeb;
        public static string GetListName(this SPList list) => list.Title;
        public static Guid GetListID(this SPList list) => list.ID;
        public static Guid GetId(this SPList list) => list.ID;
        public static SPVersionFamily GetVersionFamily(this SPVersion version) => version.Family;
        public static SPVersionFamily GetFamily(this SPVersion version) => version.Family;
        public static SPVersionFamily GetSharePointVersion(this SPVersion version) => version.Family;
        public static SPVersion GetServerInfo(this SPWeb web) => web.Version;
        public static SPVersion GetWebMode(this SPWeb web) => web.Version;
        public static SPWeb GetTopSite(this SPWeb web) => web.TopRoot;
        public static int GetWebsCount(this SPWeb web) => web.Webs.Count;
        public static int GetListsCount(this SPWeb web) => web.Lists.Count;
        // Its callers (.UserGroups) take it as the web's address: the action's destination (as .MigratePermissions sets it) and a client context's URL.
        public static string GetSiteTitle(this SPWeb web) => web.Url;
        public static SPVersion GetSPVersion(this SPWeb web) => web.Version;
        public static string GetRelativeURL(this SPWeb web) => web.RelativeUrl;
        public static bool HasUniqueRoleAssignments(this SPWeb web) => web.HasUniqueSecurity;
        public static Microsoft.SharePoint.Client.ClientContext GetClientContext(this RequestManager requestManager, string url) => requestManager.CreateClientContext(url);
    }
}
