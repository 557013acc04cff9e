// What the engine's TaskRunnerCore partials (.2, .4, .5, .6, .7, .10, .12, .15, .17, .18, .19, .21, .26, .27, .28, .29, .33,
// .37, .40, .44, .45, .47, .56, .57, .63) read of the program's web, role and group model (part 032's SPWeb, SPVersion,
// SPRoleDefinitionCollection, SPRoleDefinition, SPGroup) under the names other versions gave it: missing from the first
// commit. Each member hands on to what 032's classes already hold; where they keep nothing of the kind, the web is read
// through its client context (032's connection, over the client library).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public static class SPWebMembers
    {
        /// <summary>The web as the client library loads it through the web's own connection (null when it can't be loaded).</summary>
        internal static Csom.Web LoadClientWeb(SPWeb web)
        {
            if (web == null || web.RequestManager == null || string.IsNullOrEmpty(web.Url))
                return null;
            Csom.ClientContext context = web.RequestManager.CreateClientContext(web.Url);
            Csom.Web clientWeb = context.Web;
            context.Load(clientWeb);
            context.ExecuteQuery();
            return clientWeb;
        }

        /// <summary>The user name the connection signs in with (empty when it holds no named credential).</summary>
        internal static string ConnectionUserName(HttpRequestManager requestManager)
        {
            NetworkCredential credential = requestManager?.Credentials as NetworkCredential;
            if (credential == null || string.IsNullOrEmpty(credential.UserName))
                return string.Empty;
            return string.IsNullOrEmpty(credential.Domain) ? credential.UserName : credential.Domain + "\\" + credential.UserName;
        }

        extension(SPWeb web)
        {
            // The server's version under the names the other versions read it by (each caller reads VersionFamily,
            // Major or hands it to the server-service client).
            public SPVersion Parent => web.Version;
            public SPVersion WebApplication => web.Version;
            public SPVersion SharePointVersion => web.Version;
            public SPVersion Site => web.Version;
            public SPVersion XPV => web.Version;
            public SPVersion MajorMinorVersionUILatest => web.Version;
            public SPVersionFamily SPServerVersion => web.Version.VersionFamily;
            /// <summary>The site collection's root web (its relative URL is the base of the copy-source paths).</summary>
            public SPWeb BaseURL => web.TopRoot ?? web;

            /// <summary>The connection the web was read through (its credentials and server version).</summary>
            public HttpRequestManager Context => web.RequestManager;

            // The web's role definitions, under the names of the other versions' role caches.
            public SPRoleDefinitionCollection CacheUpdater => web.RoleDefinitions;
            public SPRoleDefinitionCollection Roles => web.RoleDefinitions;

            /// <summary>The web's name in its URL (the last segment).</summary>
            public string Name => web.InternalName;
            public bool UniquePermissions => web.HasUniqueSecurity;
            public bool TreeViewEnabled => web.IsTreeViewEnabled;
            public bool QuickLaunchEnabled => web.IsQuickLaunchEnabled;
            public string WelcomePageUrl => web.WelcomePage;
            public string StartPageUrl => web.WelcomePage;
            /// <summary>The site collection's URL (the top web's).</summary>
            public string SiteUrl => web.TopSiteUrl;
            public SPWeb ParentSite => web.ParentWeb;
            public bool IsRootWeb => web.ParentWeb == null;
            /// <summary>The web's id as text, the name the server-service client and its link queries take.</summary>
            public string WebId => web.ID.ToString();

            public string MasterUrl => LoadClientWeb(web)?.MasterUrl ?? string.Empty;
            public string CustomMasterUrl => LoadClientWeb(web)?.CustomMasterUrl ?? string.Empty;
        }

        public static SPRoleDefinitionCollection GetRoleTemplate(this SPWeb web) => web.RoleDefinitions;
        public static SPRoleDefinitionCollection GetCachedRoles(this SPWeb web) => web.RoleDefinitions;
        public static SPRoleDefinitionCollection getCSRoleManager(this SPWeb web) => web.RoleDefinitions;
        /// <summary>Drops the cached role definitions so the next read sees roles created since.</summary>
        public static void resetRoleManager(this SPWeb web) => web.ResetRoleCollections();

        /// <summary>The web's list of that title, as the run holds lists (null when the web has none).</summary>
        public static IXPlicaList GetSafeWebPartValue(this SPWeb web, string title) => web.GetListByName(title);
        public static IXPlicaList GetSubList(this SPWeb web, string title) => web.GetListByName(title);
        public static SPWeb GetSubWeb(this SPWeb web, string name) => web.Webs[name];

        public static SPVersion GetWebVersion(this SPWeb web) => web.Version;
        public static SPVersion GetLatestSPOspVersionInfo(this SPWeb web) => web.Version;
        public static HttpRequestManager GetIfRequestManagerIsRemoting(this SPWeb web) => web.RequestManager;
        public static string GetSiteUrl(this SPWeb web) => web.TopSiteUrl;
        public static Guid GetId(this SPWeb web) => web.ID;
        public static string GetDisplayName(this SPWeb web) => web.DisplayName;
        public static string urlOfThis(this SPWeb web) => web.Url;
        public static string GetSharepointUrl(this SPWeb web) => web.Url;
        public static string GetWelcomePageUrl(this SPWeb web) => web.WelcomePage;
        public static string GetVirtualWebName(this SPWeb web) => web.InternalName;
        /// <summary>The account the web's connection signs in with.</summary>
        public static string GetLogin(this SPWeb web) => ConnectionUserName(web.RequestManager);
        public static string GetUserName(this SPWeb web) => ConnectionUserName(web.RequestManager);
        public static bool CanUseCsom(this SPWeb web) => web.RequestManager != null && web.RequestManager.UseCsomApi;
        public static SPFieldCollection FieldCollection(this SPWeb web) => web.Fields;
        public static SPContentType GetContentType(this SPWeb web, string name) => web.ContentTypes[name];
        public static SPContentType GetContentTypeByName(this SPWeb web, string name) => web.ContentTypes[name];
        public static int GetListCount(this SPWeb web) => web.Lists.Count;
        public static int GetSubWebCount(this SPWeb web) => web.Webs.Count;

        /// <summary>Sets how values the fill-in choice fields don't hold yet are added (the run's option, same values).</summary>
        public static void SetFillInFieldAppendOption(this SPWeb web, Pelvera.XPlica.Exporting.Model.FillInFieldAppendType option)
            => web.FillInFieldAppend = (Pelvera.SharePoint.Remoting.FillInFieldAppendType)(int)option;

        /// <summary>Deletes the web on the server (through its client context); false when that fails.</summary>
        public static bool Delete(this SPWeb web)
        {
            try
            {
                Csom.ClientContext context = web.RequestManager.CreateClientContext(web.Url);
                context.Web.DeleteObject();
                context.ExecuteQuery();
                return true;
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "Delete", ex.Message);
                return false;
            }
        }

        // The role definition by name (null when the web has none), under the other versions' names.
        public static SPRoleDefinition QueryRoleDefinitionByName(this SPRoleDefinitionCollection roles, string name) => roles[name];
        public static SPRoleDefinition GetRoleDefinition(this SPRoleDefinitionCollection roles, string name) => roles[name];
        public static SPRoleDefinition GetByName(this SPRoleDefinitionCollection roles, string name) => roles[name];
        public static SPRoleDefinition GetCachedRole(this SPRoleDefinitionCollection roles, string name) => roles[name];
        public static SPRoleDefinition getRoleName(this SPRoleDefinitionCollection roles, string name) => roles[name];

        // A hidden role (the server's own, such as Limited Access) is never bound by the run.
        public static bool isHttpSafe(this SPRoleDefinition role) => role.Hidden;
        public static bool IsDefaultPermission(this SPRoleDefinition role) => role.Hidden;
        public static string getMetaDataValue(this SPRoleDefinition role) => role.Name;

        extension(SPRoleDefinition role)
        {
            public string PermissionName => role.Name;
        }

        /// <summary>The server's major version (12, 14, 15, 16).</summary>
        public static int GetMajorVersion(this SPVersion version) => version.Major;
    }
}
