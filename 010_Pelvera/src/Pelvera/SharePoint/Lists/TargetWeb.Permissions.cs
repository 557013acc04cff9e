// What the runner's permission mapping asks of the destination web (missing from the first commit), written from its
// callers: TaskRunner.UserMappingAndNtfsPermissions (GetSystemUserIDFromMapping resolves mapped users, GetNTFSPermissionsAndAssign reads the web as
// the item's ConnectionDetails and checks permission levels), TaskRunner.SharePermissionsAndRoles (share permissions, site groups, the
// connecting site's URL for the list-rights check and the site users service) and TaskRunner.TargetConnectAndMigration (the web's location
// is checked before the library is looked up), over SharePoint's client library (in this build the stand-in in
// stubs/Microsoft.SharePoint.Client).
using System.Globalization;
using Pelvera.SharePoint.Remoting.RequestManagement;
using SP = Microsoft.SharePoint.Client;

namespace Pelvera.SharePoint.Lists
{
    public partial class TargetWeb
    {
        /// <summary>The web's client context (TaskRunner.UserMappingAndNtfsPermissions reads it from the item's ConnectionDetails).</summary>
        public SP.ClientContext ClientContext => Context;

        /// <summary>The URL of the site the task connected to, where the site-level services are asked.</summary>
        public string GetConnectingSiteURLFromAdapterTree()
        {
            return TargetWebURL;
        }

        /// <summary>Reads the web at its URL; a web that cannot be read throws, which TaskRunner.TargetConnectAndMigration reports as a library
        /// that does not exist in the target site.</summary>
        public string GetValidLocation()
        {
            Context.Load(Context.Web);
            Context.ExecuteQuery();
            return Context.Web.Url;
        }

        /// <summary>Whether the web has a permission level of the given name; <paramref name="roleDefinition"/> is that
        /// level when it has.</summary>
        public bool CheckRoleDefinition(string roleName, ref SP.RoleDefinition roleDefinition)
        {
            try
            {
                roleDefinition = GetRoleDefinition(roleName);
                return true;
            }
            catch (SP.ServerException)
            {
                return false;
            }
        }

        /// <summary>The site group of the given name, loaded; a group the site does not hold gives null, or throws when
        /// <paramref name="throwIfMissing"/> is set.</summary>
        public SP.Group GetGroup(string groupName, bool throwIfMissing)
        {
            SP.Group group = Context.Web.SiteGroups.GetByName(groupName);
            Context.Load(group);
            try
            {
                Context.ExecuteQuery();
            }
            catch (SP.ServerException)
            {
                if (throwIfMissing)
                    throw;
                return null;
            }
            return group;
        }

        /// <summary>The site user id of a mapped user (the user is added to the site when missing), with the user's
        /// login name. A name the site cannot resolve gives Resources.SystemNotFoundString, a refused request
        /// Resources.NorightsString: the markers GetSystemUserIDFromMapping tells them by.</summary>
        public string ResolveUserIDByNameUsingProfile(string userName, UserIDQueryType queryType, ref string loginName)
        {
            try
            {
                SP.User user = Context.Web.EnsureUser(userName);
                Context.Load(user);
                Context.ExecuteQuery();
                loginName = user.LoginName;
                return user.Id.ToString(CultureInfo.InvariantCulture);
            }
            catch (SP.ServerUnauthorizedAccessException)
            {
                return Pelvera.Dockit.Importing.Resources.NorightsString;
            }
            catch (SP.ServerException)
            {
                return Pelvera.Dockit.Importing.Resources.SystemNotFoundString;
            }
        }
    }
}
