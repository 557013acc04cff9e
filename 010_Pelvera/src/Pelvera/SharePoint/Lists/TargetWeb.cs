// The web of an import task's destination as the runner holds it (_web, missing from the first commit), written from
// its callers (TaskRunner.MetadataRuleRows, FileImportConditions, TargetConnectAndMigration, LibraryProcess, FolderProcess): the web that SPRequestManager.RetrieveWebReference found through 032's
// sign-in (SPWeb), its client context, its server's version and the destination library looked up in it (List).
using System;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Lists
{
    /// <summary>The destination web of an import task.</summary>
    public partial class TargetWeb
    {
        private readonly SPWeb _web;
        private SP.ClientContext _context;

        public TargetWeb(SPRequestManager requestManager, SPWeb web)
        {
            RequestManager = requestManager;
            _web = web;
        }

        /// <summary>The connection the web was found through.</summary>
        public SPRequestManager RequestManager { get; }

        /// <summary>The web's full URL (no trailing slash).</summary>
        public string TargetWebURL => _web.Url.TrimEnd('/');

        public string Url => TargetWebURL;

        public string Title => _web.Title;

        /// <summary>The web's language (locale id).</summary>
        public int LcidOfWeb => _web.LCID;

        /// <summary>How values that fill in choice fields are appended (the task's mapping setting).</summary>
        public Pelvera.Dockit.Importing.Model.FillInFieldAppendType FillInAppendType { get; private set; }

        public void BuildFillInAppendType(Pelvera.Dockit.Importing.Model.FillInFieldAppendType appendType)
        {
            FillInAppendType = appendType;
        }

        /// <summary>The web's client context.</summary>
        public SP.ClientContext Context => _context ?? (_context = RequestManager.CreateClientContext(TargetWebURL));

        /// <summary>The web's client context (TaskRunner.SharePermissionsAndRoles).</summary>
        public SP.ClientContext GetClientContext()
        {
            return Context;
        }

        /// <summary>The web's permission level of the given name (TaskRunner.SharePermissionsAndRoles gives it to mapped users).</summary>
        public SP.RoleDefinition GetRoleDefinition(string roleName)
        {
            SP.RoleDefinition role = Context.Web.RoleDefinitions.GetByName(roleName);
            Context.Load(role);
            Context.ExecuteQuery();
            return role;
        }

        /// <summary>The web's server version.</summary>
        public SPVersion GetServer()
        {
            return _web.Version ?? RequestManager.ServerVersion;
        }

        public SPVersion GetServerVersion()
        {
            return GetServer();
        }

        /// <summary>The web's server version (TaskRunner.RequestHandlers).</summary>
        public SPVersion ServerInfo => GetServer();

        /// <summary>The web's server version (TaskRunner.Main).</summary>
        public SPVersion Version => GetServer();

        /// <summary>The web's server version (TaskRunner.FileImportProcess reads its family).</summary>
        public SPVersion ServerVersion => GetServer();

        /// <summary>The web's server-relative URL.</summary>
        public string ServerRelativeUrl => _web.ServerRelativeUrl;

        /// <summary>The server's major version, which sets what names and lengths it accepts (TaskRunner.FolderImportConditions).</summary>
        public int CompatibilityLevel => GetMajorVersionNumber();

        public int GetMajorVersionNumber()
        {
            SPVersion version = GetServer();
            return version != null ? version.Major : 0;
        }

        /// <summary>The library that holds <paramref name="destinationPath"/> (a library or folder URL in this web, full or
        /// server-relative).</summary>
        public List RetrieveListReference(string destinationPath)
        {
            string path = destinationPath;
            if (path.StartsWith(TargetWebURL, StringComparison.OrdinalIgnoreCase))
                path = path.Substring(TargetWebURL.Length);
            else if (path.StartsWith(ServerRelativeUrl.TrimEnd('/') + "/", StringComparison.OrdinalIgnoreCase))
                path = path.Substring(ServerRelativeUrl.TrimEnd('/').Length);
            path = path.Trim('/');
            string libraryPath = path.Split('/')[0];
            SP.List list = Context.Web.GetList(TargetWebURL + "/" + libraryPath);
            return Load(list);
        }

        public List RetrieveListById(string listId)
        {
            return Load(Context.Web.Lists.GetById(new Guid(listId)));
        }

        public List RetrieveListByName(string listName)
        {
            return Load(Context.Web.Lists.GetByTitle(listName));
        }

        private List Load(SP.List list)
        {
            Context.Load(list);
            Context.Load(list.RootFolder);
            Context.Load(list.ParentWeb);
            Context.ExecuteQuery();
            return new List(list, list.Title) { Web = this };
        }

        public string GetUrl()
        {
            return TargetWebURL;
        }

        /// <summary>The id of the site user with the given name (login, e-mail or display name): the user is added to the
        /// site when missing. A name the site cannot resolve gives ValueResolutionError, any other failure GeneralError.</summary>
        /// <param name="assignedUserName">The login name of the user found.</param>
        public string GetSystemUserIDFromName(string userName, UserIDQueryType queryType, ref string assignedUserName)
        {
            try
            {
                SP.User user = Context.Web.EnsureUser(userName);
                Context.Load(user);
                Context.ExecuteQuery();
                assignedUserName = user.LoginName;
                return user.Id.ToString();
            }
            catch (SP.ServerException)
            {
                return Pelvera.Dockit.Importing.ProcessManagement.SystemUserIDMessageTypes.ValueResolutionError;
            }
            catch (Exception)
            {
                return Pelvera.Dockit.Importing.ProcessManagement.SystemUserIDMessageTypes.GeneralError;
            }
        }

        public string GetSystemUserIDByName(string userName, UserIDQueryType queryType, ref string userIdentity)
        {
            return GetSystemUserIDFromName(userName, queryType, ref userIdentity);
        }

        /// <summary>The same lookup under the markers its caller (TaskRunner.SharePermissionsAndRoles's IsUserOrGroupExist) tells failures by:
        /// Resources.NOTEXIST for a name the site cannot resolve, Resources.UNKNOWNERROR for any other failure.</summary>
        public string GetUserIdentity(string userName, UserIDQueryType queryType, ref string assignedUserName)
        {
            string userId = GetSystemUserIDFromName(userName, queryType, ref assignedUserName);
            if (userId == Pelvera.Dockit.Importing.ProcessManagement.SystemUserIDMessageTypes.ValueResolutionError)
                return Pelvera.Dockit.Importing.Resources.NOTEXIST;
            if (userId == Pelvera.Dockit.Importing.ProcessManagement.SystemUserIDMessageTypes.GeneralError)
                return Pelvera.Dockit.Importing.Resources.UNKNOWNERROR;
            return userId;
        }

        public string GetSPUserAndUpdateLDAPUser(string userName, UserIDQueryType queryType, ref string assignedUserName)
        {
            return GetSystemUserIDFromName(userName, queryType, ref assignedUserName);
        }

        /// <summary>The site user id of a user (the value a user field takes), with the user's e-mail address.</summary>
        public string ResolveUserLogin(string userName, UserIDQueryType queryType, ref string email)
        {
            try
            {
                SP.User user = Context.Web.EnsureUser(userName);
                Context.Load(user);
                Context.ExecuteQuery();
                email = user.Email;
                return user.Id.ToString();
            }
            catch (SP.ServerException)
            {
                return Pelvera.Dockit.Importing.ProcessManagement.SystemUserIDMessageTypes.ValueResolutionError;
            }
        }

        public string GetSystemUserID(string userName, UserIDQueryType queryType, ref string userIdentity)
        {
            return GetSystemUserIDFromName(userName, queryType, ref userIdentity);
        }
    }

    /// <summary>The server version of a client context under the call form the runner uses (TaskRunner.MetadataRuleRows:
    /// Context.GetServerMajorVersion()).</summary>
    public static class ClientContextExtensions
    {
        /// <summary>The major version of the server a client context talks to.</summary>
        public static int GetServerMajorVersion(this SP.ClientRuntimeContext context)
        {
            return context.ServerVersion.Major;
        }
    }
}

namespace Pelvera.SharePoint.Remoting
{
    /// <summary>The server version's family and major version under the call forms the runner uses (TaskRunner.FolderProcess:
    /// GetServer().GetVersionFamily(), TaskRunner.FieldsAndBusinessData: GetServerVersion().GetMajorVersion()).</summary>
    public static class SPVersionExtensions
    {
        public static SPVersionFamily GetVersionFamily(this SPVersion version)
        {
            return version.VersionFamily;
        }

        public static int GetMajorVersion(this SPVersion version)
        {
            return version.Major;
        }
    }
}
