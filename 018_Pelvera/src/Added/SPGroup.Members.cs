// The group migration's model (TaskRunnerCore.MigratePermissions and .UserGroups: CreateUserGroup, UpdateGroup, UpdateUserGroups; missing from the
// first commit): .UserGroups reads the groups .MigratePermissions hands it (032's SPGroup, under the name UserGroup) as a group with its roles and
// members, and asks the web to find, create, fill and remove groups. The group's roles and members are those of 032's
// SPUserGroup of the same name on its web (AssociatedRoles, Members), its members 032's SharePointUser (SiteUser in .UserGroups).
// Creating and changing groups goes through the web's client context (032's SPUserGroupCollection.Add covers only the
// web-service servers before 2010), with 032's own member and role helpers.
using System;
using System.Collections.Generic;
using System.Linq;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.PeopleManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Report;
using Csom = Microsoft.SharePoint.Client;

namespace Pelvera.XPlica.Exporting
{
    internal static class SPGroupMembers
    {
        /// <summary>The web's group of that name with its roles and members (null when the web has none).</summary>
        private static SPUserGroup UserGroupOf(SPWeb web, string name)
        {
            if (web == null || string.IsNullOrEmpty(name))
                return null;
            try
            {
                return web.UserGroupCollection[name];
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "UserGroup", name, ex.Message);
                return null;
            }
        }

        /// <summary>The run's user mappings as 032's group helpers take them (source login, mapped login).</summary>
        private static List<UserMapped> ToUserMapped(IEnumerable<GroupOwnerMapping> mappings)
            => (mappings ?? Enumerable.Empty<GroupOwnerMapping>()).Select(m => new UserMapped(m.SourceUser, m.MappedUser)).ToList();

        extension(SPGroup group)
        {
            public string GroupName => group.Name;
            public int GroupID => group.ID;
            /// <summary>The group's id on the web it was created on (the run creates it under the same object).</summary>
            public int NewGroupId => group.ID;
            /// <summary>The roles the group holds on its web (null when the web no longer has the group).</summary>
            public SPRoleDefinitionCollection Permissions => UserGroupOf(group.Web, group.Name)?.AssociatedRoles;
            /// <summary>Whether the group's owner is a user (else a group).</summary>
            public bool OwnerPrincipalIsUser => group.OwnerIsUser;
            /// <summary>The group's members (empty when none).</summary>
            public SharePointUserCollection SourceUsersDetails => UserGroupOf(group.Web, group.Name)?.Members ?? new SharePointUserCollection(group.Web);
        }

        // The group's name, id and kind under the names of the other versions' group caches (.ListPermissionsCsom).
        public static string getMetaDataValue(this SPGroup group) => group.Name;
        public static int getUserID(this SPGroup group) => group.ID;
        public static SPPrincipalType getUserType(this SPGroup group) => SPPrincipalType.SharePointGroup;
        public static SPGroup getGroup(this SPWeb web, string name, bool reload) => FindUserGroupByName(web, name, reload);

        /// <summary>Adds the user (or domain group) of that login to the web's group; false, with the reason, when that fails.</summary>
        public static bool addMember(this SPWeb web, string groupName, string memberLogin, UserIDQueryType queryType, SPPrincipalType memberType, ref string errorMessage)
        {
            try
            {
                Csom.ClientContext context = web.RequestManager.CreateClientContext(web.Url);
                Csom.Group group = context.Web.SiteGroups.GetByName(groupName);
                group.Users.AddUser(context.Web.EnsureUser(memberLogin));
                context.ExecuteQuery();
                return true;
            }
            catch (Exception ex)
            {
                errorMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "addMember", groupName, memberLogin, ex.Message);
                return false;
            }
        }

        // The permission handlers attached to a web (.MigratePermissions: AddRequest, LoadWithGroups, RemoveRequest).
        private static readonly System.Runtime.CompilerServices.ConditionalWeakTable<SPWeb, List<ProcessManagement.IPermissionsRequestHandler>> _handlers
            = new System.Runtime.CompilerServices.ConditionalWeakTable<SPWeb, List<ProcessManagement.IPermissionsRequestHandler>>();

        public static void AddRequest(this SPWeb web, object handler)
        {
            ProcessManagement.IPermissionsRequestHandler permissionsHandler = handler as ProcessManagement.IPermissionsRequestHandler;
            if (permissionsHandler != null)
                _handlers.GetOrCreateValue(web).Add(permissionsHandler);
        }

        public static void RemoveRequest(this SPWeb web, object handler)
        {
            List<ProcessManagement.IPermissionsRequestHandler> handlers;
            if (_handlers.TryGetValue(web, out handlers))
                handlers.Remove(handler as ProcessManagement.IPermissionsRequestHandler);
        }

        /// <summary>Hands each of the web's groups to the handler (and the handlers attached to the web), while they can proceed.</summary>
        public static void LoadWithGroups(this SPWeb web, object handler)
        {
            List<ProcessManagement.IPermissionsRequestHandler> handlers = new List<ProcessManagement.IPermissionsRequestHandler>();
            List<ProcessManagement.IPermissionsRequestHandler> attached;
            if (_handlers.TryGetValue(web, out attached))
                handlers.AddRange(attached);
            ProcessManagement.IPermissionsRequestHandler permissionsHandler = handler as ProcessManagement.IPermissionsRequestHandler;
            if (permissionsHandler != null && !handlers.Contains(permissionsHandler))
                handlers.Add(permissionsHandler);
            web.ResetSiteGroups();
            foreach (SPUserGroup userGroup in web.UserGroupCollection)
            {
                SPGroup group = SPGroup.FromUserGroup(web, userGroup);
                foreach (ProcessManagement.IPermissionsRequestHandler h in handlers)
                {
                    if (h.CanProceed)
                        h.OnCreateUnavailableGroup(group);
                }
            }
        }

        /// <summary>False: 032's SPGroup is a SharePoint group; a domain group reaches the run as a user (SPUser.IsDomainGroup).</summary>
        public static bool IsDomain(this SPGroup group) => false;

        extension(SharePointUser user)
        {
            public string UserID => user.ID;
            public string AccountName => user.LoginName;
        }

        // The group's role list, under the names .UserGroups changes it by.
        public static void RemoveByRoleName(this SPRoleDefinitionCollection roles, string roleName) => roles.RemoveFromCollection(roleName);
        public static void AddPermission(this SPRoleDefinitionCollection roles, SPRoleDefinition role) => roles.AddToCollection(role);

        /// <summary>The web's group of that name (null when there is none).</summary>
        public static SPGroup GetUserGroup(this SPWeb web, string name, bool reload) => FindUserGroupByName(web, name, reload);

        public static SPGroup FindUserGroupByName(this SPWeb web, string name, bool reload)
        {
            if (reload)
                web.ResetSiteGroups();
            SPUserGroup userGroup = UserGroupOf(web, name);
            if (userGroup == null)
                return null;
            return SPGroup.FromUserGroup(web, userGroup);
        }

        /// <summary>The login (a user) or name (a group) of the owner of the group with that id; empty when it has none.</summary>
        public static string GetGroupOwner(this SPWeb web, string groupId)
        {
            try
            {
                Csom.ClientContext context = web.RequestManager.CreateClientContext(web.Url);
                Csom.Principal owner = context.Web.SiteGroups.GetById(int.Parse(groupId)).Owner;
                if (owner == null)
                    return string.Empty;
                return owner is Csom.User ? owner.LoginName : owner.Title;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetGroupOwner", groupId, ex.Message);
                return string.Empty;
            }
        }

        /// <summary>The web's user with that login (null when the web has none).</summary>
        public static SharePointUser GetUserInfo(this SPWeb web, string loginName)
        {
            if (string.IsNullOrEmpty(loginName))
                return null;
            try
            {
                return web.AllUsers[loginName.Substring(loginName.LastIndexOf('\\') + 1)];
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "GetUserInfo", loginName, ex.Message);
                return null;
            }
        }

        /// <summary>The account as the server resolves it (null when it resolves none).</summary>
        public static PrincipalInfo GetAccountInfo(this SPWeb web, string account)
        {
            PrincipalInfo principal = web.ResolvePrincipalLoginName(account);
            return principal != null && principal.IsResolved ? principal : null;
        }

        /// <summary>The user's account (AzureID) and e-mail (Email), by its id on the web; null when the web knows no such user.</summary>
        public static Dictionary<string, string> GetAccountInfo(this SPWeb web, string userId, UserIDQueryType queryType, bool reload)
        {
            string loginName = string.Empty;
            string email = string.Empty;
            web.QueryUserInformation(userId, ref loginName, ref email);
            if (string.IsNullOrEmpty(loginName) && string.IsNullOrEmpty(email))
                return null;
            return new Dictionary<string, string> { { "AzureID", loginName ?? string.Empty }, { "Email", email ?? string.Empty } };
        }

        /// <summary>
        /// Creates the group on this web with the source group's description, owner (a user, or a group when ownerType
        /// names groups), members (each under its mapped login) and, when asked, roles. False, with the reason in
        /// failedLog, when the group can't be created; members or roles that fail are added to failedLog.
        /// </summary>
        public static bool CreateUserGroup(this SPWeb web, SPGroup group, IEnumerable<GroupOwnerMapping> ownerMappings, string ownerIdentifier, string ownerType, string defaultUserLoginName, bool isRoleAssociationRequired, ref string failedLog)
        {
            SPUserGroup source = UserGroupOf(group.Web, group.Name);
            if (web.Version.Family < SPVersionFamily.SharePoint2010 && source != null)
            {
                web.UserGroupCollection.MappedUsers = ToUserMapped(ownerMappings);
                return web.UserGroupCollection.Add(source, ownerIdentifier, ownerType, defaultUserLoginName, isRoleAssociationRequired, ref failedLog);
            }
            try
            {
                Csom.ClientContext context = web.RequestManager.CreateClientContext(web.Url);
                Csom.Group created = context.Web.SiteGroups.Add(new Csom.GroupCreationInformation { Title = group.Name, Description = group.Description });
                context.ExecuteQuery();
                string owner = string.IsNullOrEmpty(ownerIdentifier) ? defaultUserLoginName : ownerIdentifier;
                if (!string.IsNullOrEmpty(owner))
                {
                    bool ownerIsGroup = string.Equals(ownerType, Pelvera.XPlica.Exporting.Properties.Resources.AD_GROUPS, StringComparison.InvariantCultureIgnoreCase);
                    created.Owner = ownerIsGroup ? context.Web.SiteGroups.GetByName(owner) : context.Web.EnsureUser(owner);
                    created.Update();
                    context.ExecuteQuery();
                }
            }
            catch (Exception ex)
            {
                failedLog = "Could not add the Group [" + group.Name + "] " + ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "CreateUserGroup", failedLog);
                return false;
            }
            web.ResetSiteGroups();
            string error = string.Empty;
            SetUsersToUserGroup(web, source?.Members, ownerMappings, group.Name, null, ref error);
            if (isRoleAssociationRequired)
                SetPermissionToPermissionLevels(web, source?.AssociatedRoles, group.Name, null, ref error);
            if (!string.IsNullOrEmpty(error))
                failedLog += error;
            return true;
        }

        /// <summary>Adds the users (each under its mapped login, else its own) to the web's group; failures go to errorMessage.</summary>
        public static void SetUsersToUserGroup(this SPWeb web, SharePointUserCollection users, IEnumerable<GroupOwnerMapping> mappings, string groupName, Csom.ClientContext context, ref string errorMessage)
        {
            if (users == null)
                return;
            try
            {
                context = context ?? web.RequestManager.CreateClientContext(web.Url);
                web.UserGroupCollection.MappedUsers = ToUserMapped(mappings);
                web.UserGroupCollection.AddAssociatedUsersToGroup(users, context.Web.SiteGroups.GetByName(groupName), context, ref errorMessage);
            }
            catch (Exception ex)
            {
                errorMessage += ex.Message + Environment.NewLine;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "SetUsersToUserGroup", groupName, ex.Message);
            }
        }

        /// <summary>Binds the web's roles of those names to the group (hidden roles and roles the web lacks are left out).</summary>
        public static void SetPermissionToPermissionLevels(this SPWeb web, SPRoleDefinitionCollection roles, string groupName, Csom.ClientContext context, ref string errorMessage)
        {
            if (roles == null)
                return;
            try
            {
                context = context ?? web.RequestManager.CreateClientContext(web.Url);
                Csom.RoleDefinitionBindingCollection bindings = new Csom.RoleDefinitionBindingCollection(context);
                int count = 0;
                foreach (SPRoleDefinition role in roles)
                {
                    SPRoleDefinition target = web.RoleDefinitions[role.Name];
                    if (target == null || target.Hidden)
                        continue;
                    bindings.Add(context.Web.RoleDefinitions.GetByName(target.Name));
                    count++;
                }
                if (count == 0)
                    return;
                context.Web.RoleAssignments.Add(context.Web.SiteGroups.GetByName(groupName), bindings);
                context.ExecuteQuery();
            }
            catch (Exception ex)
            {
                errorMessage += ex.Message + Environment.NewLine;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "SetPermissionToPermissionLevels", groupName, ex.Message);
            }
        }

        /// <summary>Removes the web's group of that name; false when that fails.</summary>
        public static bool RemoveUserGroup(this SPWeb web, string groupName, bool isRoleRemovalRequired)
        {
            try
            {
                Csom.ClientContext context = web.RequestManager.CreateClientContext(web.Url);
                context.Web.SiteGroups.RemoveByLoginName(groupName);
                context.ExecuteQuery();
                web.ResetSiteGroups();
                return true;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("SPWeb", "RemoveUserGroup", groupName, ex.Message);
                return false;
            }
        }

        /// <summary>Makes the principal of that name (a group, else a user) the owner of the web's group; false, with the reason, when that fails.</summary>
        public static bool MigrateGroupOwner(this SPWeb web, string groupName, string ownerName, string ownerRole, int groupId, ref string statusMessage)
        {
            try
            {
                Csom.ClientContext context = web.RequestManager.CreateClientContext(web.Url);
                Csom.Group group = context.Web.SiteGroups.GetByName(groupName);
                Csom.Principal owner = UserGroupOf(web, ownerName) != null ? context.Web.SiteGroups.GetByName(ownerName) : context.Web.EnsureUser(ownerName);
                group.Owner = owner;
                group.Update();
                context.ExecuteQuery();
                return true;
            }
            catch (Exception ex)
            {
                statusMessage = ex.Message;
                return false;
            }
        }
    }
}
