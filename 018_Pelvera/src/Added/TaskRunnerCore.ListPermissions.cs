// What MetadataImporter.ListPermissions (the engine copy's list permission and role steps, built as TaskRunnerCore's: .MigratePermissions calls its
// MigrateListPermissions) reads under the copy's names. Missing from the first commit: each name hands on to what the
// engine already holds - the task (ExportConfig), the two lists and webs, the server-service clients, the user and role
// mapping (.SystemUserMapping, .ListPermissionsCsom, .FileImportSetup), the activity row (.ActivityTracking) - and 032's role model (PermissionEntry = SPRoleDefinition).
using System;
using System.Collections.Generic;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.Model;

namespace Pelvera.XPlica.Exporting.SOM
{
    public partial class SPMetadataRemoteUpdater
    {
        /// <summary>
        /// The list's role assignments, read in portions: index tells where the next call goes on (the caller moves it
        /// past each entry it takes), completed that all are read. The service finds the list by its URL.
        /// </summary>
        public XPlicaListManagement12.RoleAssignment[] GetListRoleAssignments(Guid listId, ref int index, ref bool completed)
        {
            return Fetcher().GetAssociatedPermissionForList(ListUrl(listId), ref index, ref completed);
        }

        /// <summary>Gives the user or group (by its id on the web) the roles on the list, its inheritance broken first.</summary>
        public void UpdateUserPermissions(Guid listId, int memberId, string userGroupExistance, string[] roles)
        {
            Fetcher().BreakRoleInheritanceOfList(ListUrl(listId), memberId, userGroupExistance, roles);
        }

        private string ListUrl(Guid listId)
        {
            ClientContext context = _requestManager.CreateClientContext(_webUrl);
            Folder rootFolder = context.Web.Lists.GetById(listId).RootFolder;
            context.Load(rootFolder);
            context.ExecuteQuery();
            return rootFolder.ServerRelativeUrl;
        }
    }
}

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    internal static class ListPermissionMembers
    {
        // The run's lists: name, web ("farm"), id, whether they stop inheriting, their roles with members.
        public static string GetListName(this IXPlicaList list) => list.ListName;
        public static SPWeb GetFarm(this IXPlicaList list) => list.WebDetails;
        public static Guid GetListId(this IXPlicaList list) => list.ListGuid;
        public static bool GetStopInheritRoleFlag(this IXPlicaList list) => list.HasUniqueRoleAssignments();
        public static SPRoleDefinitionCollection GetRoles(this IXPlicaList list) => list.List.RoleDefinitions;

        /// <summary>Hands the list's role assignments to the permission handler, one by one, as a list's.</summary>
        public static void BeginRoleAssignmentsReadingForMigrate(this IXPlicaList list, IPermissionsRequestHandler handler)
        {
            List<Microsoft.SharePoint.Client.RoleAssignment> assignments = list.List.GetAssociatedPermission();
            if (assignments == null)
            {
                return;
            }
            foreach (Microsoft.SharePoint.Client.RoleAssignment assignment in assignments)
            {
                handler.OnAssignRole(assignment, (int)RemoteObjectType.List);
            }
        }

        /// <summary>
        /// .MigratePermissions loads an X86 (SharePoint 2007) source "with the system account" before it reads whether the list has its
        /// own role assignments. The one model's list has no second account to sign in with: HasUniqueRoleAssignments
        /// asks the server on each call through the connection's own account, so there is nothing to load first.
        /// </summary>
        public static void LoadWithSystemAccount(this IXPlicaList list)
        {
        }

        /// <summary>A client context on the web at that URL, through the connection's request manager.</summary>
        public static ClientContext GetNewClientContext(this HttpRequestManager requestManager, string url) => requestManager.GetClientContext(url);

        // A web: its URL, server version, roles, user ids and member logins.
        public static string GetServerUrl(this SPWeb web) => web.Url;
        public static SPVersion GetServerVersion(this SPWeb web) => web.Version;
        public static SPRoleDefinitionCollection GetRoles(this SPWeb web) => web.RoleDefinitions;
        public static string GetUserId(this SPWeb web, string login, UserIDQueryType queryType, ref string loginName) => web.QueryUserID(login, queryType, ref loginName);
        public static string GetMemberLoginName(this SPWeb web, string memberId) => web.QueryUserName(memberId);

        // A web's roles: find one by name, create one from a source role (client object model) or from its parts.
        public static SPRoleDefinition GetAssociatedRole(this SPRoleDefinitionCollection roles, string name) => roles[name];
        public static void CreateRole(this SPRoleDefinitionCollection roles, SPRoleDefinition role, ref string error) => roles.AddCSOM(role, ref error);
        public static void CreateRole(this SPRoleDefinitionCollection roles, string name, string description, SPBasePermission permissions, ref string error) => roles.Add(name, description, permissions, ref error);
        public static void CreateRoleDefinition(this SPRoleDefinitionCollection roles, string name, string description, SPBasePermission permissions, ref string error) => roles.Add(name, description, permissions, ref error);

        // A role and its members.
        public static string GetRoleName(this SPRoleDefinition role) => role.Name;
        public static string GetDescription(this SPRoleDefinition role) => role.Description;
        public static SPBasePermission GetBasePermissions(this SPRoleDefinition role) => role.BasePermissions;
        public static BasePermissions GetBasePermissionsCSOM(this SPRoleDefinition role) => role.BasePermissionsCSOM;
        public static bool GetHidden(this SPRoleDefinition role) => role.Hidden;
        public static List<MemberCollectRequestResult> GetMembers(this SPRoleDefinition role) => role.RoleDefinitionMembers;
        public static string GetLoginName(this MemberCollectRequestResult member) => member.UserName;
    }

#if MAIN_TASKRUNNERCORE
    public partial class TaskRunnerCore
    {
        // The task, the two webs (the destination's roles are created on its web), the lists, the server-service clients
        // (the source's reads role assignments, the destination's assigns them) and the permission mapping.
        private TaskSettings ExportConfig => _taskSettings;
        private SPWeb ItemLookup => _destinationWeb;
        private SPWeb ConnectionSettings => _sourceWeb;
        private IXPlicaList sourceList => _sourceList;
        private IXPlicaList targetList => _destinationList;
        private SOM.SPMetadataRemoteUpdater sourceRoleAssignmentWS => _x64updaterSource;
        private SOM.SPMetadataRemoteUpdater ViewUpdater => _x64updater;
        private UserMappingSettings FieldsMappingPermissions => _permissionMappingSettings;

        // Whether the source list has its own role assignments (.MigratePermissions reads it before the step) and whether the run goes on.
        private bool isList { get => _listHasUniqueRole; set => _listHasUniqueRole = value; }
        private bool ErrorFlag => CanProceed;

        // The activity row (.ActivityTracking TrackImportProcess): its action, source and destination, result and status.
        private string logMessage { get => _actionName; set => _actionName = value; }
        private string sourceSiteUrl { get => _actionSourceBaseURL; set => _actionSourceBaseURL = value; }
        private string targetTitle { get => _actionDestinationItemName; set => _actionDestinationItemName = value; }
        private int currentPassStatus { get => _actionResult; set => _actionResult = value; }
        private string currentPassReason { get => _actionStatus; set => _actionStatus = value; }
        private string currentPermLoginName;

        private void AddMigrationHistory() => TrackImportProcess();
        private void LogActionTakenForRole() => UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
        private string ActionTaken() => _actionName;

        // The user mapping (.SystemUserMapping: mapped user, domain, e-mail) and its record (.FileImportSetup), the role mapping and creation (.ListPermissionsCsom).
        private bool ResolveMappedUser(string login, bool fromSource, ref string mappedLogin, ref string userType, ref string ruleName) => QueryMappedUser(login, fromSource, ref mappedLogin, ref userType, ref ruleName);
        private bool ResolveListedUser(string login, ref string mappedLogin, ref string userType) => QueryMappedDomain(login, ref mappedLogin, ref userType);
        private void ResolveDefaultUser(string ruleName, string login, ref string mappedLogin, ref string userType) => QueryEmailMapping(ruleName, login, ref mappedLogin, ref userType);
        private void SaveRuleRecord(string login, string mappedLogin) => AddUserMappingRow(login, mappedLogin);
        private void FindMappedRoles(SPRoleDefinition role, out List<string> roleNames) => GetMappedRole(role, out roleNames);
        private bool TryMapRole(string roleName) => TryCreateUnAvailableRole(roleName);
        private bool CheckForDefaultRole(string roleName) => _destinationWeb.RoleDefinitions[roleName] != null;
        private void ApplyListRoleAssignment(XPlicaListManagement12.RoleAssignment assignment, ClientContext context, List list) => Assign2007ListPermissionWS(assignment, context, list);

        /// <summary>The client contexts of the destination's connection.</summary>
        private HttpRequestManager ClientContextFactory2 => _destinationRequestManager;

        /// <summary>
        /// The copy's localized texts. Its user-type markers are the values the user mapping (.SystemUserMapping) leaves when no mapping
        /// applies; its other texts are not in the first commit: each key stands for itself.
        /// </summary>
        private static class LocalizedMessage
        {
            internal static string GetLocalizedString(string key)
            {
                switch (key)
                {
                    case "strConst1": return EXPORT_PROCESS_NOTMAPPED_CONST;
                    case "strConst2": return EXPORT_PROCESS_NOTMAPPED_CONSTNOTMAPPED;
                    default: return key;
                }
            }
        }
    }
#endif
}
