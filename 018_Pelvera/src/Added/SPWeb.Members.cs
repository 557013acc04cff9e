// What the engine's TaskRunnerCore partials (.cs, .ExportWeb, .ListWebParts, .ExportListItem, .ItemPermissions, .ObjectPermissions, .DestinationAssociation, .ReferenceColumns, .WriteFile, .WorkflowConfigFiles, .WorkflowFileRewrite, .ExportFolder, .EnumerateList, .ProcessList, .BusinessDataValues, .ImportFile, .ImportFolderItem,
// .CreateSiteAndFolders, .MigratePermissions, .UserGroups, .AssignPermissions, .ListPermissionsCsom, .CreateNewItem, .ColumnValues, .SystemUserMapping, .ContentTypeAndComments, .PersistSystemData, .ExportProcess, .InventoryProcess, .AssociateWorkflows, .ListsAndMetadataFiles, .UserColumnRules, .MetadataRuleRows, .ExportControllers, .MigrateWeb) and CAMLSettings read of the
// program's web, version, role and area model (part 032's SPWeb, SPVersion, SPRoleDefinitionCollection, SPRoleDefinition,
// Area) under the names other versions gave it: missing from the first commit. Each member hands on to what 032's classes already hold; where they keep nothing of the kind, the web is read
// through its client context (032's connection, over the client library).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.XPlica.Exporting
{
    internal static class SPWebMembers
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

        /// <summary>A field of the web's current composed look (the design gallery's item "Current"); empty when there is none.</summary>
        private static string ComposedLook(SPWeb web, string fieldName)
        {
            try
            {
                Csom.ClientContext context = web.RequestManager.CreateClientContext(web.Url);
                Csom.List gallery = context.Web.GetList(web.ServerRelativeUrl.TrimEnd('/') + "/_catalogs/design");
                Csom.ListItemCollection looks = gallery.GetItems(Csom.CamlQuery.CreateAllItemsQuery());
                context.Load(looks);
                context.ExecuteQuery();
                Csom.ListItem current = looks.FirstOrDefault(i => string.Equals(i["Title"] as string, "Current", StringComparison.InvariantCultureIgnoreCase));
                object value = current?[fieldName];
                return (value as Csom.FieldUrlValue)?.Url ?? value as string ?? string.Empty;
            }
            catch (Exception)
            {
                return string.Empty;
            }
        }

        /// <summary>The web's list whose URL ends in that path (null when it has none).</summary>
        private static SPList ListAt(SPWeb web, string urlEnd)
        {
            foreach (SPList list in web.Lists)
            {
                if (list.AbsoluteUrl != null && list.AbsoluteUrl.TrimEnd('/').EndsWith(urlEnd, StringComparison.InvariantCultureIgnoreCase))
                    return list;
            }
            return null;
        }

        private static string StyleLibraryId(SPWeb web) => ListAt(web, "/Style Library")?.ID.ToString() ?? string.Empty;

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

            /// <summary>The web the user lookups go to (the web itself).</summary>
            public SPWeb ShimsQueryService => web;
            /// <summary>The loaded web this object stands for (itself).</summary>
            public SPWeb Web => web;

            /// <summary>The library the web's welcome page lies in.</summary>
            public string FolderUrl => web.WelcomePageLibrary;
            /// <summary>The id of the web's style library (empty when it has none), as the list ids it is compared with.</summary>
            public string StyleLibraryID => StyleLibraryId(web);

            // The web's current composed look (theme palette, font scheme), as the site's design gallery keeps it (empty
            // when the web has none).
            public string ThemeUrl => ComposedLook(web, "ThemeUrl");
            public string FontSchemaURL => ComposedLook(web, "FontSchemeUrl");
            /// <summary>Empty (not known): no field of the composed look holds a theme style sheet's URL.</summary>
            public string ThemeCssUrl => string.Empty;

            /// <summary>The title of the web's list template gallery (empty when it has none).</summary>
            public string ListTemplateName_SPName => ListAt(web, "/_catalogs/lt")?.Title ?? string.Empty;
            public bool UseTopNav => web.UseSharedNavigation;
            public List<NavigationNodes> TopLinkNodes => web.TopNavigationNodes;

            public string MasterUrl => LoadClientWeb(web)?.MasterUrl ?? string.Empty;
            public string CustomMasterUrl => LoadClientWeb(web)?.CustomMasterUrl ?? string.Empty;
        }

        public static SPRoleDefinitionCollection GetRoleTemplate(this SPWeb web) => web.RoleDefinitions;
        public static SPRoleDefinitionCollection GetCachedRoles(this SPWeb web) => web.RoleDefinitions;
        public static SPRoleDefinitionCollection getCSRoleManager(this SPWeb web) => web.RoleDefinitions;
        /// <summary>Drops the cached role definitions so the next read sees roles created since.</summary>
        public static void resetRoleManager(this SPWeb web) => web.ResetRoleCollections();

        /// <summary>The web's list of that title, as the run holds lists (null when the web has none).</summary>
        public static IXPlicaList GetSafeWebPartValue(this SPWeb web, string title) => ProcessManagement.SPWebPassThrough.GetListByName(web, title);
        public static IXPlicaList GetSubList(this SPWeb web, string title) => ProcessManagement.SPWebPassThrough.GetListByName(web, title);
        public static SPWeb GetSubWeb(this SPWeb web, string name) => web.Webs[name];
        public static SPWeb GetWeb(this SPWeb web, string name) => web.Webs[name];

        public static SPVersion GetWebVersion(this SPWeb web) => web.Version;
        public static List<NavigationNodes> GetTopLinkNodes(this SPWeb web) => web.TopNavigationNodes;
        public static List<NavigationNodes> QuickLauchNodes(this SPWeb web) => web.QuickLaunchNodes;
        public static int ContentTypesCount(this SPWeb web) => web.ContentTypes.Count;
        /// <summary>Drops the web's cached groups, users and roles, so the next reads see what the run changed.</summary>
        public static void FlushCache(this SPWeb web)
        {
            web.ResetSiteGroups();
            web.ResetRoleCollections();
        }

        /// <summary>The web's list at that URL, as the run holds lists (null when there is none).</summary>
        public static IXPlicaList GetLookUpListByURI(this SPWeb web, string url)
        {
            SPList list = web.GetList(url);
            return list != null ? new IXPlicaList(list) : null;
        }
        public static string GetTitle(this SPWeb web) => web.Title;
        public static string GetDescription(this SPWeb web) => web.Description;
        public static int GetLanguage(this SPWeb web) => web.Language;
        public static string GetHomePageUrl(this SPWeb web) => web.WelcomePage;
        public static string GetWebSiteUrl(this SPWeb web) => web.Url;
        /// <summary>The URL of the web's root folder (its server-relative URL).</summary>
        public static string RootFolderUrl(this SPWeb web) => web.ServerRelativeUrl;
        public static string GetWebID(this SPWeb web) => web.ID.ToString();
        public static string GetSiteCollectionUrl(this SPWeb web) => web.TopSiteUrl;
        public static int GetVersionNumber(this SPWeb web) => web.Version.Major;
        public static bool isUniquePermissions(this SPWeb web) => web.HasUniqueSecurity;
        public static SPWeb GetSubWebByWebID(this SPWeb web, string name) => web.Webs[name];
        public static string GetMasterPageUrl(this SPWeb web) => web.MasterUrl;
        public static string GetCustomMasterUrl(this SPWeb web) => web.CustomMasterUrl;
        /// <summary>The master pages of the site collection's root web.</summary>
        public static string GetSiteMasterUrl(this SPWeb web) => (web.TopRoot ?? web).MasterUrl;
        public static string GetSiteCustomMasterUrl(this SPWeb web) => (web.TopRoot ?? web).CustomMasterUrl;

        /// <summary>
        /// Creates a sub web (032's CreateSubWeb) and gives it the master pages and home page asked for; returns its URL
        /// (empty, with the reason in errorMessage, when it can't be created). The theme, font scheme, logo and sample
        /// web the callers also pass are not applied: they are the design gallery's composed look, not the web's own settings.
        /// </summary>
        public static string CreateWeb(this SPWeb web, string title, string description, string template, string url, int language, bool uniquePermissions,
            string sampleUrl, string themeUrl, string themeCssUrl, string themeFontUrl, string masterUrl, string customMasterUrl, ref string errorMessage)
            => CreateSubWeb(web, title, description, template, url, language, uniquePermissions, null, masterUrl, customMasterUrl, ref errorMessage);

        public static string CreateSite(this SPWeb web, string title, string description, string template, string url, int language, bool uniquePermissions,
            string homePageUrl, string masterUrl, string customMasterUrl, string siteLogoUrl, string fontSchemeForWeb, string fontSchemeForList, ref string errorMessage)
            => CreateSubWeb(web, title, description, template, url, language, uniquePermissions, homePageUrl, masterUrl, customMasterUrl, ref errorMessage);

        private static string CreateSubWeb(SPWeb web, string title, string description, string template, string url, int language, bool uniquePermissions,
            string homePageUrl, string masterUrl, string customMasterUrl, ref string errorMessage)
        {
            string createdUrl = web.CreateSubWeb(title, description, template, url, language, !uniquePermissions, ref errorMessage);
            if (string.IsNullOrEmpty(createdUrl) || (string.IsNullOrEmpty(masterUrl) && string.IsNullOrEmpty(customMasterUrl) && string.IsNullOrEmpty(homePageUrl)))
                return createdUrl;
            try
            {
                Csom.ClientContext context = web.RequestManager.CreateClientContext(createdUrl);
                Csom.Web created = context.Web;
                if (!string.IsNullOrEmpty(masterUrl))
                    created.MasterUrl = masterUrl;
                if (!string.IsNullOrEmpty(customMasterUrl))
                    created.CustomMasterUrl = customMasterUrl;
                created.Update();
                if (!string.IsNullOrEmpty(homePageUrl))
                {
                    created.RootFolder.WelcomePage = homePageUrl;
                    created.RootFolder.Update();
                }
                context.ExecuteQuery();
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
            }
            return createdUrl;
        }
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

        /// <summary>
        /// Whether the created/modified fields can be written through the client object model itself (from 2010 on),
        /// without the program's server service.
        /// </summary>
        public static bool CanUpdateSystemData(this SPWeb web) => web.Version != null && web.Version.Family >= SPVersionFamily.SharePoint2010;

        /// <summary>False: the client library this program runs on keeps no recycle bin, so there is nothing to empty.</summary>
        public static bool HasRecycleBinItems(this SPWeb web) => false;

        /// <summary>The file, folder, item, list or web at the URL, its kind through type.</summary>
        public static object GetItemFromSharePoint(this SPWeb web, string url, ref RemoteObjectType type) => web.GetRemoteObject(url, ref type);
        public static object GetFolderByRelativeURL(this SPWeb web, string url, ref RemoteObjectType type) => web.GetRemoteObject(url, ref type);

        /// <summary>Gives the web its own role assignments (copied from its parent), so the run can set them.</summary>
        public static void SetupUniqueRoleAssignments(this SPWeb web) => web.BreakInheritance();

        /// <summary>The number of items in all the web's lists.</summary>
        public static int GetListItemsCount(this SPWeb web)
        {
            int count = 0;
            foreach (SPList list in web.Lists)
                count += list.ItemCount;
            return count;
        }

        public static int GetItemCount(this SPWeb web) => web.GetListItemsCount();

        /// <summary>Whether the web holds the folder folderName under parentPath (relative to webUrl).</summary>
        public static bool DirectoryExists(this SPWeb web, string parentPath, string folderName, string webUrl)
        {
            string url = string.Join("/", new[] { webUrl, parentPath, folderName }.Where(p => !string.IsNullOrEmpty(p)).Select(p => p.Trim('/')));
            try
            {
                return web.GetFolder(url) != null;
            }
            catch (Exception)
            {
                return false;
            }
        }

        // The site and list templates the web offers (name, title, description; list templates by type).
        public static System.Collections.IList GetWebTemplates(this SPWeb web) => web.GetAvailableTemplateProperties();
        public static System.Collections.IList WebTemplateCollection_SupportedList(this SPWeb web) => web.GetAvailableTemplateProperties();
        public static List<ListTemplate> ListListTemplateCollection_SupportedList(this SPWeb web) => web.GetListTemplates();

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

        // The user lookups of the other versions: 032's QueryUserID (the user's id, its login through loginName) and
        // QueryUserName.
        public static string GetUidFromString(this SPWeb web, string value, UserIDQueryType queryType, ref string loginName) => web.QueryUserID(value, queryType, ref loginName);
        public static string GetUserID(this SPWeb web, string value, UserIDQueryType queryType, ref string loginName) => web.QueryUserID(value, queryType, ref loginName);
        public static string GetUserValueAndID(this SPWeb web, string value, UserIDQueryType queryType, ref string loginName) => web.QueryUserID(value, queryType, ref loginName);
        public static string ManageUser(this SPWeb web, string value, UserIDQueryType queryType, ref string loginName) => web.QueryUserID(value, queryType, ref loginName);
        public static string GetUserLoginName(this SPWeb web, string value, UserNameQueryType queryType) => web.QueryUserName(value, queryType);
        public static string GetDestinationReferenceColumnValue(this SPWeb web, string value, UserNameQueryType queryType) => web.QueryUserName(value, queryType);
        public static string GetDestinationReferenceColumnValue(this SPWeb web, string value, UserIDQueryType queryType, ref string loginName) => web.QueryUserID(value, queryType, ref loginName);

        /// <summary>The user's or group's login on this web (empty, with the reason in errorInfo, when the web knows none).</summary>
        public static string ResolveUserOrGroup(this SPWeb web, string value, UserIDQueryType queryType, ref string errorInfo)
        {
            string loginName = string.Empty;
            string id = web.QueryUserID(value, queryType, ref loginName);
            if (string.IsNullOrEmpty(id) || string.IsNullOrEmpty(loginName))
            {
                errorInfo = value + ": " + web.UserInfoErroMessage;
                return string.Empty;
            }
            return loginName;
        }

        /// <summary>The user's login and e-mail under the run's attribute names, by its id; null when the web knows no such user.</summary>
        public static Dictionary<string, string> GetUserRecord(this SPWeb web, string userId, UserIDQueryType queryType, bool reload)
        {
            string loginName = string.Empty;
            string email = string.Empty;
            web.QueryUserInformation(userId, ref loginName, ref email);
            if (string.IsNullOrEmpty(loginName))
                return null;
            return new Dictionary<string, string> { { ProcessManagement.AppResources.AttributeLoginName, loginName }, { ProcessManagement.AppResources.AttributeEMail, email ?? string.Empty } };
        }

        /// <summary>The user's id on this web under the run's out-parameter name; null when the web knows no such user.</summary>
        public static Dictionary<string, string> GetUserInfo(this SPWeb web, string value, UserIDQueryType queryType, bool reload)
        {
            string loginName = string.Empty;
            string id = web.QueryUserID(value, queryType, ref loginName);
            if (string.IsNullOrEmpty(id))
                return null;
            return new Dictionary<string, string> { { Constants.OUT_PARA, id } };
        }

        public static string FindUserId(this SPWeb web, string value, UserIDQueryType queryType, ref string loginName) => web.QueryUserID(value, queryType, ref loginName);
        public static string getUserNameOrUserID(this SPWeb web, string value, UserIDQueryType queryType, ref string loginName) => web.QueryUserID(value, queryType, ref loginName);
        /// <summary>The name of the user with that id on the web.</summary>
        public static string ResolveUserName(this SPWeb web, int memberId) => web.QueryUserName(memberId.ToString());
        /// <summary>The user's name as asked (display name, login ...).</summary>
        public static string GetUserName(this SPWeb web, string value, UserNameQueryType queryType) => web.QueryUserName(value, queryType);

        /// <summary>The web's group of that name (null when it has none).</summary>
        public static SPGroup GetSharePointGroup(this SPWeb web, string name, bool reload) => web.FindUserGroupByName(name, reload);

        /// <summary>The account the web's connection works under.</summary>
        public static string CurrentUser(this SPWeb web, object unused) => ConnectionUserName(web.RequestManager);

        // The web's and its site collection's activated features, through the client context.
        public static List<string> GetWebFeatures(this SPWeb web) => FeatureIds(web, false);
        public static List<string> GetSiteCollectionFeatures(this SPWeb web) => FeatureIds(web, true);

        private static List<string> FeatureIds(SPWeb web, bool siteCollection)
        {
            Csom.ClientContext context = web.RequestManager.CreateClientContext(web.Url);
            Csom.FeatureCollection features = siteCollection ? context.Site.Features : context.Web.Features;
            context.Load(features);
            context.ExecuteQuery();
            return features.Select(f => f.DefinitionId.ToString()).ToList();
        }

        /// <summary>Whether the feature is activated on the web at webUrl.</summary>
        public static bool IsFeatureActivated(this SPWeb web, string featureId, string webUrl)
        {
            Csom.ClientContext context = web.RequestManager.CreateClientContext(string.IsNullOrEmpty(webUrl) ? web.Url : webUrl);
            Csom.FeatureCollection features = context.Web.Features;
            context.Load(features);
            context.ExecuteQuery();
            Guid id = new Guid(featureId);
            return features.Any(f => f.DefinitionId == id);
        }

        /// <summary>The id of the web's activated feature of that display name (empty when none).</summary>
        public static Guid GetWebFeatureIdByDisplayname(this SPWeb web, string displayName)
        {
            Csom.ClientContext context = web.RequestManager.CreateClientContext(web.Url);
            Csom.FeatureCollection features = context.Web.Features;
            context.Load(features);
            context.ExecuteQuery();
            Csom.Feature feature = features.FirstOrDefault(f => string.Equals(f.DisplayName, displayName, StringComparison.InvariantCultureIgnoreCase));
            return feature != null ? feature.DefinitionId : Guid.Empty;
        }

        public static bool ActivateWebFeature(this SPWeb web, Guid featureId, bool force, out string error) => ActivateFeature(web, featureId, force, false, out error);
        public static bool ActivateSiteCollectionFeature(this SPWeb web, Guid featureId, bool force, out string error) => ActivateFeature(web, featureId, force, true, out error);

        private static bool ActivateFeature(SPWeb web, Guid featureId, bool force, bool siteCollection, out string error)
        {
            error = string.Empty;
            try
            {
                Csom.ClientContext context = web.RequestManager.CreateClientContext(web.Url);
                Csom.FeatureCollection features = siteCollection ? context.Site.Features : context.Web.Features;
                features.Add(featureId, force, Csom.FeatureDefinitionScope.None);
                context.ExecuteQuery();
                return true;
            }
            catch (Exception ex)
            {
                error = ex.Message;
                return false;
            }
        }

        /// <summary>
        /// The id of the web's content type that the content type of that id derives from (the longest id it starts with,
        /// content type ids growing from their parent's); empty when the web has none.
        /// </summary>
        public static string GetParentContentTypeName(this SPWeb web, string contentTypeId)
        {
            string parentId = string.Empty;
            foreach (SPContentType contentType in web.ContentTypes)
            {
                if (!string.IsNullOrEmpty(contentType.ID) && contentTypeId != null && contentTypeId.Length > contentType.ID.Length
                    && contentTypeId.StartsWith(contentType.ID, StringComparison.InvariantCultureIgnoreCase) && contentType.ID.Length > parentId.Length)
                    parentId = contentType.ID;
            }
            return parentId;
        }

        /// <summary>
        /// Creates the list after the source list (032's CreateList) and returns it, its URL through listUrl; null, with the
        /// reason in creationLog, when it can't be created.
        /// </summary>
        public static SPList CreateList(this SPWeb web, SPList sourceList, int templateId, string documentTemplate, string templateFeatureId, ref string creationLog, ref string listUrl)
        {
            listUrl = web.CreateList(sourceList, templateId, documentTemplate, templateFeatureId);
            if (string.IsNullOrEmpty(listUrl))
            {
                creationLog = "The list " + sourceList.Title + " could not be created.";
                return null;
            }
            web.ResetListCollection();
            return web.GetList(listUrl) ?? web.Lists[sourceList.Title];
        }

        /// <summary>Checks the page in when it is checked out; its URL, or empty when that fails.</summary>
        public static string FileCheckIn(this SPWeb web, string pageUrl)
        {
            try
            {
                Csom.ClientContext context = web.RequestManager.CreateClientContext(web.Url);
                Csom.File file = context.Web.GetFileByUrl(pageUrl);
                context.Load(file);
                context.ExecuteQuery();
                if (file.CheckOutType != Csom.CheckOutType.None)
                {
                    file.CheckIn(string.Empty, Csom.CheckinType.MajorCheckIn);
                    context.ExecuteQuery();
                }
                return pageUrl;
            }
            catch (Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "FileCheckIn", pageUrl, ex.Message);
                return string.Empty;
            }
        }

        /// <summary>Writes the stream as the file of that name at the web's root (replacing one there).</summary>
        public static void CopyFilesByUsingStream(this SPWeb web, SPWeb sourceWeb, string fileName, System.IO.Stream stream)
        {
            Csom.ClientContext context = web.RequestManager.CreateClientContext(web.Url);
            Csom.File.SaveBinaryDirect(context, web.ServerRelativeUrl.TrimEnd('/') + "/" + fileName.TrimStart('/'), stream, true);
        }

        /// <summary>Whether the web holds the file (its name relative to the web's URL).</summary>
        public static bool ExistFile(this SPWeb web, string fileName)
        {
            try
            {
                Csom.ClientContext context = web.RequestManager.CreateClientContext(web.Url);
                Csom.File file = context.Web.GetFileByUrl(web.WebUrl + fileName);
                context.Load(file);
                context.ExecuteQuery();
                return file.Exists;
            }
            catch (Exception)
            {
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

        // The portal area (032's Area) under the names the area export (TaskRunnerCore.cs, .DestinationAssociation, .MigrateWeb) reads it by.
        extension(Area area)
        {
            public string Name => area.Title;
            public List<Area> SubAreas => area.Areas;
        }

        public static List<Area> GetSubAreas(this Area area, string name) => area.Areas;
        public static string GetUrl(this Area area) => area.Url;
        /// <summary>The URL of the web the area belongs to (the area's own when it has none).</summary>
        public static string GetWebUrl(this Area area) => area.ParentWeb != null ? area.ParentWeb.Url : area.Url;
        public static Guid GetGuid(this Area area) => area.ID;
        public static SPWeb GetParentWeb(this Area area) => area.ParentWeb;
        public static SPWeb GetSubSite(this Area area) => area.ParentWeb;

        extension(SPVersion version)
        {
            public SPVersionFamily SoftwareVersion => version.VersionFamily;
        }

        /// <summary>The server's major version (12, 14, 15, 16).</summary>
        public static int GetMajorVersion(this SPVersion version) => version.Major;
    }

    /// <summary>How far the runner can reach a web (WebDetailsCache, whose level enum is internal to this part).</summary>
    internal static class SPWebAccessLevel
    {
        extension(SPWeb web)
        {
            /// <summary>
            /// A web the run reached is written through the client object model from 2010 on, through the web services
            /// before; a web that is not there (no id) is not reached.
            /// </summary>
            public ProcessManagement.WebType WebType
                => web == null || !web.Exists ? ProcessManagement.WebType.None
                : (web.RequestManager != null && web.RequestManager.VersionFamily >= SPVersionFamily.SharePoint2010 ? ProcessManagement.WebType.ClientObjectModel : ProcessManagement.WebType.Import);
        }
    }
}
