// More of the program's web, version and connection model (part 032's SPWeb, SPList, SPVersionFamily, HttpRequestManager)
// and of the client library's credentials, under the names the main version's TaskRunnerCore partials read them by:
// missing from the first commit. Each member hands on to what 032's classes (or the client library stand-in) already do.
// Callers: TaskRunnerCore.cs (GetWebManager, GetWebById), .ExportWeb (LoadWebDetails), .ListWebParts (GetLibraryRootFolderName,
// GetStsGroupName), .ExportProcess (WebSkeleton), .ExportListItem
// (SourceWeb, SourceSiteCollection, SourceSite, Version), .ReferenceColumns (SPFileCollection.Url), .WorkflowFileRewrite (SpVersion), .MigrateList
// (implicitMajorVersion), .ProcessList (SetAlert), .ImportFolderItem (GetSPList), .ListViews (GetAbsPathSegments), .SystemUserMapping (GetUserProperties), .ContentTypeAndComments
// (GetUserIDOf), .ExportProcess (CreateSPOSubSite), .CreateContentTypes (VersionFamily, CreateContentTypeHierarchy), .Workflows2013 (GetListByTitle), .TemplatesAndNavigation
// (GetURL, GetDestinationUser), .PauseWorkflows (GetSharePointVersion, MajorVersion), .PrepareExport (GetTargetAdminURL), .ListsAndMetadataFiles
// (GetObjectResolver, GetObject), .Export (GetVersion).
using System;
using System.Collections.Generic;
using System.Net;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Microsoft.Online.SharePoint.TenantAdministration;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.XPlica.Exporting
{
    internal static class SPWebRunnerMembers
    {
        extension(SPWeb web)
        {
            /// <summary>The site collection the web belongs to (its top web).</summary>
            public SPWeb SourceSiteCollection => web.TopRoot ?? web;
            /// <summary>The web itself, as the site whose version .ExportListItem reads (SourceSiteCollection.SourceSite.SPVersion).</summary>
            public SPWeb SourceSite => web;
            /// <summary>The web's structure as .ExportProcess compares source and destination (WebSkeleton: 032's Area): its portal area.</summary>
            public Area WebSkeleton => web.AssociatedArea;
        }

        extension(SPList list)
        {
            /// <summary>The list's web (.ExportListItem reads the source site's version through it).</summary>
            public SPWeb SourceWeb => list.ParentWeb;
        }

        extension(SPVersionFamily family)
        {
            /// <summary>The family itself, as .ExportListItem compares SPVersion.Version with a family.</summary>
            public SPVersionFamily Version => family;
            /// <summary>The server's major version number of the family (2003: 11, 2007: 12, 2010: 14, 2013: 15, online: 16).</summary>
            public int implicitMajorVersion => MajorVersionOf(family);
        }

        extension(SPVersion version)
        {
            /// <summary>The server's family, as .PauseWorkflows compares GetSharePointVersion().MajorVersion with a family.</summary>
            public SPVersionFamily MajorVersion => version.Family;
        }

        /// <summary>The server's family, as .Export compares GetServerInfo().GetVersion() with 2 (2010).</summary>
        public static SPVersionFamily GetVersion(this SPVersion version) => version.Family;

        /// <summary>The server version of the list's web (.PauseWorkflows).</summary>
        public static SPVersion GetSharePointVersion(this IXPlicaList list) => list.List.ParentWeb.Version;

        extension(SPFileCollection files)
        {
            /// <summary>The URL of the folder the files are in (.ReferenceColumns: the source list's root folder).</summary>
            public string Url => files.Folder?.Url ?? string.Empty;
        }

        private static int MajorVersionOf(SPVersionFamily family)
        {
            switch (family)
            {
                case SPVersionFamily.SharePoint2003: return 11;
                case SPVersionFamily.SharePoint2007: return 12;
                case SPVersionFamily.SharePoint2010:
                case SPVersionFamily.SP2010ODB: return 14;
                case SPVersionFamily.SharePoint2013: return 15;
                case SPVersionFamily.SharePointOnline: return 16;
                default: return 0;
            }
        }

        /// <summary>The non-empty segments of the URL's path (.ListViews copies the quick launch setting only below the top web).</summary>
        public static IEnumerable<string> GetAbsPathSegments(this string url)
            => new Uri(url).AbsolutePath.Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries);

        /// <summary>
        /// The server family a client context's credentials sign in to: online credentials reach the online service; any
        /// other credentials reach an on-premises server with the client object model, that is 2010 or later.
        /// </summary>
        public static SPVersionFamily SpVersion(this ICredentials credentials)
            => credentials is Csom.SharePointOnlineCredentials ? SPVersionFamily.SharePointOnline : SPVersionFamily.SharePoint2010;

        /// <summary>
        /// The user's account (login) name, e-mail, display name and id on the web, found by name or id, keyed as the
        /// runner reads them (.SystemUserMapping); null when the web knows no such user.
        /// </summary>
        public static Dictionary<string, string> GetUserProperties(this SPWeb web, string value, UserIDQueryType queryType, bool reload)
        {
            string loginName = string.Empty;
            string id = web.QueryUserID(value, queryType, ref loginName);
            if (string.IsNullOrEmpty(id))
                return null;
            string email = string.Empty;
            string login = string.Empty;
            web.QueryUserInformation(id, ref login, ref email);
            if (string.IsNullOrEmpty(login))
                login = string.IsNullOrEmpty(loginName) ? value : loginName;
            string displayName = web.QueryUserDisplayName(login, UserNameQueryType.DisplayName);
            return new Dictionary<string, string>
            {
                { ProcessManagement.TaskRunnerCore.UserPropertyAccountName, login },
                { ProcessManagement.TaskRunnerCore.UserPropertyUserName, email ?? string.Empty },
                { ProcessManagement.TaskRunnerCore.UserPropertyDisplayName, string.IsNullOrEmpty(displayName) ? login : displayName },
                { ProcessManagement.TaskRunnerCore.UserPropertyId, id }
            };
        }

        /// <summary>
        /// The root folder name of the web's list or library that holds the web-relative path (.ListWebParts: "Lists/T/AllItems.aspx"
        /// gives T); empty when no list of the web holds it.
        /// </summary>
        public static string GetLibraryRootFolderName(this SPWeb web, string webRelativePath)
        {
            string webPath = (web.ServerRelativeUrl ?? string.Empty).TrimEnd('/');
            string path = "/" + (webRelativePath ?? string.Empty).TrimStart('/');
            foreach (SPList list in web.Lists)
            {
                string listPath = (list.ServerRelativeUrl ?? string.Empty).TrimEnd('/');
                if (listPath.StartsWith(webPath, StringComparison.OrdinalIgnoreCase))
                    listPath = listPath.Substring(webPath.Length);
                if (listPath.Length > 0 && (path.Equals(listPath, StringComparison.OrdinalIgnoreCase) || path.StartsWith(listPath + "/", StringComparison.OrdinalIgnoreCase)))
                    return listPath.Substring(listPath.LastIndexOf('/') + 1);
            }
            return string.Empty;
        }

        /// <summary>
        /// The tenant administration URL of the web's server (.PrepareExport opens the workflow context there): an online host
        /// "name.sharepoint.com" has it at "name-admin.sharepoint.com"; any other server administers at its own base URL.
        /// </summary>
        public static string GetTargetAdminURL(this SPWeb web)
        {
            Uri uri = new Uri(web.Url);
            int dot = uri.Host.IndexOf('.');
            if (dot > 0 && uri.Host.IndexOf(".sharepoint.", StringComparison.OrdinalIgnoreCase) == dot && !uri.Host.Substring(0, dot).EndsWith("-admin", StringComparison.OrdinalIgnoreCase))
                return uri.Scheme + "://" + uri.Host.Substring(0, dot) + "-admin" + uri.Host.Substring(dot);
            return uri.GetLeftPart(UriPartial.Authority);
        }

        public static string GetURL(this SPWeb web) => web.Url;

        /// <summary>The name the server-service client knows the web by (only for its log, .ListWebParts): the web's title.</summary>
        public static string GetStsGroupName(this SPWeb web) => web.Title;

        /// <summary>The portal area the web stands for (.ExportWeb walks a 2007 source's areas from it; null for a plain web).</summary>
        public static Area LoadWebDetails(this SPWeb web) => web.AssociatedArea;

        /// <summary>The web's server family (.CreateContentTypes picks how content types are created by it).</summary>
        public static SPVersionFamily VersionFamily(this SPWeb web) => web.Version.Family;

        /// <summary>The web's list of that title (032's GetListbyTitle).</summary>
        public static SPList GetListByTitle(this SPWeb web, string title) => web.GetListbyTitle(title);

        /// <summary>Creates the chain of content types (parents first) on the web (.CreateContentTypes); returns the server's error text, empty when created.</summary>
        public static string CreateContentTypeHierarchy(this SPWeb web, List<SPContentType> contentTypes, ref string errorMessage)
            => web.ContentTypes.CreateContentTypesCSOM(contentTypes) ?? string.Empty;

        /// <summary>The destination user's id for a source logon name, with its logon name in loginName (032's QueryUserID).</summary>
        public static string GetDestinationUser(this SPWeb web, string value, UserIDQueryType queryType, ref string loginName) => web.QueryUserID(value, queryType, ref loginName);

        /// <summary>The user's id on the web by name or login (032's QueryUserID); empty, with the reason in exceptionMessage, when it fails.</summary>
        public static string GetUserIDOf(this SPWeb web, string value, UserIDQueryType queryType, out string exceptionMessage)
        {
            exceptionMessage = string.Empty;
            try
            {
                string loginName = string.Empty;
                return web.QueryUserID(value, queryType, ref loginName) ?? string.Empty;
            }
            catch (Exception ex)
            {
                exceptionMessage = ex.Message;
                return string.Empty;
            }
        }

        /// <summary>
        /// Creates a source alert for the user on the web's list (.ProcessList) through the program's server service (its
        /// CreateAlerts operation, as the other alert steps do); returns the service's error text, empty when it was created.
        /// </summary>
        public static string SetAlert(this SPWeb web, Guid listId, int itemId, string title, int alertType, int eventType, int deliveryChannel,
            string alertTemplate, int alertFrequency, string filter, string alertTime, bool alwaysNotify, int userId)
        {
            try
            {
                SPList list = web.Lists[listId];
                AlertDetail alert = new AlertDetail
                {
                    Title = title,
                    UserName = web.QueryUserName(userId.ToString(System.Globalization.CultureInfo.InvariantCulture)),
                    ListName = list != null ? list.Title : string.Empty,
                    ItemID = itemId,
                    AlertTemplate = alertTemplate,
                    AlertTime = alertTime,
                    AlertFrequency = alertFrequency,
                    AlertType = alertType,
                    EventType = eventType,
                    DeliveryChannel = deliveryChannel,
                    AlwaysNotify = alwaysNotify,
                    Filter = filter
                };
                using (SOM.SPMetadataRemoteUpdater updater = new SOM.SPMetadataRemoteUpdater(web.Url, web.Title, web.RequestManager, web.Version))
                {
                    string logMessage;
                    string[] status;
                    string[] errors = updater.CreateAlerts(new[] { alert }, out logMessage, out status);
                    return errors != null ? string.Join(Environment.NewLine, errors) : string.Empty;
                }
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
        }

        /// <summary>The web's list that holds the URL (032's GetList; null when no list of the web holds it), as .ImportFolderItem opens the destination folder's list.</summary>
        public static IXPlicaList GetSPList(this SPWeb web, string url)
        {
            SPList list = web.GetList(url);
            return list != null ? new IXPlicaList(list) : null;
        }

        /// <summary>The object a URL names on the server and its kind (032's GetRemoteObject).</summary>
        public static object GetObject(this SPWeb web, string url, ref RemoteObjectType objectType) => web.GetRemoteObject(url, ref objectType);

        /// <summary>The connection the web was read through (TaskRunnerCore.cs then opens other webs with it).</summary>
        public static HttpRequestManager GetWebManager(this SPWeb web) => web.RequestManager;

        /// <summary>The web at the URL, read through this connection (null when it can't be reached).</summary>
        public static SPWeb GetWebById(this HttpRequestManager requestManager, string url, Pelvera.Windows.Application.UI.ProcessStatusUpdater updater, bool reload)
        {
            string errorMessage = string.Empty;
            return requestManager.GetWeb(url, ref errorMessage, updater);
        }

        /// <summary>The web that resolves the server's URLs to their objects (032's SPWeb.GetRemoteObject): the connection's top web.</summary>
        public static SPWeb GetObjectResolver(this HttpRequestManager requestManager)
        {
            string fileUrl = string.Empty;
            return requestManager.Connect(requestManager.GetBaseURL(), ref fileUrl, null);
        }

        /// <summary>
        /// Creates a site collection at the URL through the tenant administration at adminUrl (.ExportProcess, online destinations);
        /// false, with the server's message in status, when it can't be created.
        /// </summary>
        public static bool CreateSPOSubSite(this HttpRequestManager requestManager, string adminUrl, string title, string owner, string url, string template, int lcid, ref string status)
        {
            try
            {
                Csom.ClientContext context = requestManager.CreateClientContext(adminUrl);
                Tenant tenant = new Tenant(context);
                tenant.CreateSite(new SiteCreationProperties { Url = url, Title = title, Owner = owner, Template = template, Lcid = (uint)lcid });
                context.ExecuteQuery();
                status = string.Empty;
                return true;
            }
            catch (Exception ex)
            {
                status = ex.Message;
                return false;
            }
        }
    }
}
