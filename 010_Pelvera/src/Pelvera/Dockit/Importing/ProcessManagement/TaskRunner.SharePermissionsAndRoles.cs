/*
 * Maps source share permissions onto SharePoint role assignments for a migrated file or folder,
 * and answers rights questions about users, groups and the running account.
 * GetSharePermissionsAndAssign works through the mapped users. For each one it looks up the share
 * permission, turns it into role names through the permission mapping values, and keeps only
 * destinations that IsUserOrGroupExist and HasUserOrGroupExists accept. It passes the collected
 * principals and roles to AssignRolesAndPermissions, which writes them at the site, list, folder
 * or item level. The existence checks share four name sets on the task runner (source and target,
 * resolved and unresolved), so a name found in them is answered without asking the server again
 * and a failure is logged only once. The IMoveFile members store the activity log path and run the
 * move process.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml;
using Microsoft.SharePoint.Client;
using System.Data.SqlClient;
using Pelvera.DMS.Controls;
using Pelvera.Dockit.Configuration;
using Pelvera.Controls.Logging;
using Pelvera.Dockit.Importing.SharePointManagement;
using Pelvera.Dockit.Importing.Migration;
using Pelvera.Dockit.Importing.Model;
using static Pelvera.Dockit.Importing.Model.FileOptions;
using Pelvera.Dockit.Importing.Model.Migration;
using Pelvera.Dockit.Importing.Model.Refresh;
using Pelvera.Dockit.Importing.Model.Transformation;
using Pelvera.Dockit.Importing.Model.Update;
using Pelvera.Dockit.Importing.Model.UserGroupManagement;
using Pelvera.Dockit.Importing.Transformation;
using Pelvera.Dockit.Importing.UserGroupManagement;
using Pelvera.DMS;
using Pelvera.DMS.Adapter.Sql;
using Pelvera.DMS.Controls.Filters;
using Pelvera.DMS.Controls.Queries.JoinFilter;
using Pelvera.DMS.MetaData;
using Pelvera.Licensing;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.FileSystem;
using MappingUsers = Pelvera.DocKIT.Controls.MappingUsers;
using GroupCollection = Microsoft.SharePoint.Client.GroupCollection;
using Pelvera.XPlica;
using Web = Pelvera.SharePoint.Remoting.Web;
using Pelvera.DMS.Adapter.Csv;
using Pelvera.DMS.Database;
using Pelvera.DMS.Adapter.FileSystem;
using Pelvera.DMS.Adapter.OleDb;
using Pelvera.DMS.Adapter.Office365List;
using Pelvera.DMS.Controls.Queries.SortFilter;
using Pelvera.DMS.ErrorHandling;
using Pelvera.Dockit.Importing.Model.DBConnect;
using Pelvera.Dockit.Importing.Model.ListContent;
using Pelvera.DMS.ItemSettings;
using Pelvera.DMS.DocumentSetSettings;
using Microsoft.SharePoint.Client.DocumentSet;
using Pelvera.DMS.Log;
using System.Net.Http.Headers;
using System.Net.Http;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.Online.SharePoint.TenantManagement;
using Pelvera.Dockit.Importing.Exceptions;
using Pelvera.Dockit.Importing.SharePointManagement.Office365Graph;
using System.Windows.Forms;
using Pelvera.Dockit.Importing.Model.Permissions;
using Pelvera.SharePoint.Remoting.RequestManagement;
using User = Microsoft.SharePoint.Client.User;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        /// <summary>
        /// sharePermissions must be keyed by lower-cased source names, because a mapped user whose
        /// source is not a key gets no roles. A failure for one user is logged and the loop moves
        /// on to the next user. A failure before the loop is logged and ends the method.
        /// errorMessage is passed on to AssignRolesAndPermissions.
        /// </summary>
        private void GetSharePermissionsAndAssign(BaseContainer folder, string sourcepath, List<MappingUsers> usersList, Dictionary<string, string> sharePermissions, ref string errorMessage)
        {
            // Declared outside the try so the finally block can still reach it when a later step
            // throws. It stays null if the failure comes before versioning is switched off, and
            // then nothing is restored.
            List versionedList = null;
            try
            {
                BaseFS srcBaseFs = null;
                string listFileFullUrlOrPath = string.Empty;
                ClientContext siteContext = null;
                List<Pelvera.DocKIT.Controls.MappingPermissions> mappingPermissions = null;
                Dictionary<Principal, RoleDefinitionBindingCollection> targetUsersAndRoles = null;
                ListItem item = null;

                mappingPermissions = new List<Pelvera.DocKIT.Controls.MappingPermissions>();
                targetUsersAndRoles = new Dictionary<Principal, RoleDefinitionBindingCollection>();
                listFileFullUrlOrPath = folder.RelativeUrl;
                // A client context for the connecting site. The file's list item is read through
                // it by server-relative URL, so folder.RelativeUrl must be server-relative.
                siteContext = folder.GetOwnerSiteOrWeb().RequestManager.AddSiteUrl(folder.GetOwnerSiteOrWeb().GetConnectingSiteURLFromAdapterTree());
                srcBaseFs = folder.GetOwnerSiteOrWeb();
                item = siteContext.Web.GetFileByServerRelativeUrl(listFileFullUrlOrPath).ListItemAllFields;

                List fileList = item.ParentList;
                // Load is only queued here. The ExecuteQuery below sends it in the same batch as
                // the versioning change.
                siteContext.Load(item);

                // Versioning is switched off here so the permission update does not add a version.
                // It is restored from the list settings when this method finishes.
                fileList.EnableVersioning = false;
                fileList.Update();
                siteContext.ExecuteQuery();
                // Set only after that query returns, so RestoreVersioning acts only once the
                // versioning change has been sent.
                versionedList = fileList;

                // With no mapping values the empty list created above is kept, so no roles are
                // collected and nothing is assigned.
                if (_permissionMappingValues != null && _permissionMappingValues.Count > 0)
                {
                    mappingPermissions = this._permissionMappingValues;
                }

                foreach (MappingUsers item1 in usersList)
                {
                    try
                    {
                        string source = string.Empty;
                        string destUserOrGroup = string.Empty;
                        List<string> roleLst = null;

                        roleLst = new List<string>();
                        // The source is lower-cased to match the sharePermissions keys. The
                        // destination is only trimmed and is used as given for both existence
                        // checks.
                        source = item1.Source.ToLower(CultureInfo.CurrentCulture);
                        destUserOrGroup = item1.Destination.Trim();

                        Principal user;
                        // One binding collection per user, tied to the site context. It is stored
                        // only when at least one role name was found.
                        RoleDefinitionBindingCollection userRoleAssignment = new RoleDefinitionBindingCollection(siteContext);
                        // Both checks must pass. The first resolves the name through the source
                        // web's identity lookup. The second builds the Principal and checks its
                        // rights unless GrantUserPermissions is Always. Because of short-circuit
                        // evaluation, a principal is only built for names that resolved.
                        if (IsUserOrGroupExist(srcBaseFs, destUserOrGroup) && HasUserOrGroupExists(srcBaseFs, destUserOrGroup, out user))
                        {
                            // If no share permission exists for this source, roleLst stays empty
                            // and the user is not assigned anything.
                            if (sharePermissions.ContainsKey(source.ToLower()))
                            {
                                string sharePermission = string.Empty;
                                sharePermissions.TryGetValue(source.ToLower(), out sharePermission);

                                // Each mapping row whose Source fits the share permission adds its
                                // comma-separated Destination roles. Owner takes the
                                // RequestorObject and Owner rows, Member takes Member rows, and
                                // Visitor takes Visitor rows. With _isMapDependents set, lower
                                // levels join in: Owner also takes Member and Visitor rows, and
                                // Member also takes Visitor rows. For example, Member with
                                // dependents set and rows Member→"Contribute" and Visitor→"Read"
                                // gives ["Contribute","Read"].
                                foreach (Pelvera.DocKIT.Controls.MappingPermissions item2 in mappingPermissions)
                                {
                                    if (string.Equals(sharePermission, MembershipGroupType.Owner, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (!this._isMapDependents)
                                        {
                                            if (string.Equals(item2.Source, MembershipGroupType.RequestorObject, StringComparison.InvariantCultureIgnoreCase) || string.Equals(item2.Source, MembershipGroupType.Owner, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                roleLst.AddRange(item2.Destination.Split(','));
                                            }
                                        }
                                        else
                                        {
                                            if (string.Equals(item2.Source, MembershipGroupType.RequestorObject, StringComparison.InvariantCultureIgnoreCase) || string.Equals(item2.Source, MembershipGroupType.Owner, StringComparison.InvariantCultureIgnoreCase) || string.Equals(item2.Source, MembershipGroupType.Member, StringComparison.InvariantCultureIgnoreCase) ||
                                            string.Equals(item2.Source, MembershipGroupType.Visitor, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                roleLst.AddRange(item2.Destination.Split(','));
                                            }
                                        }
                                    }
                                    else if (string.Equals(sharePermission, MembershipGroupType.Member, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (!this._isMapDependents)
                                        {
                                            if (string.Equals(item2.Source, MembershipGroupType.Member, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                roleLst.AddRange(item2.Destination.Split(','));
                                            }
                                        }
                                        else
                                        {
                                            if (string.Equals(item2.Source, MembershipGroupType.Member, StringComparison.InvariantCultureIgnoreCase) || string.Equals(item2.Source, MembershipGroupType.Visitor, StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                roleLst.AddRange(item2.Destination.Split(','));
                                            }
                                        }
                                    }
                                    else if (string.Equals(sharePermission, MembershipGroupType.Visitor, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (string.Equals(item2.Source, MembershipGroupType.Visitor, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            roleLst.AddRange(item2.Destination.Split(','));
                                        }
                                    }
                                }
                            }

                            // A user whose permission matched no mapping row gets no dictionary
                            // entry, so AssignRolesAndPermissions never sees that user.
                            if (roleLst.Count > 0)
                            {
                                // Repeated names from several mapping rows are dropped. Each name
                                // is trimmed before its role definition is looked up on the source
                                // web.
                                foreach (string roleName in roleLst.Distinct().ToList())
                                {
                                    RoleDefinition roleDefintionName = srcBaseFs.GetRoleDefinition(roleName.Trim());
                                    userRoleAssignment.Add(roleDefintionName);

                                }
                                targetUsersAndRoles.Add(user, userRoleAssignment);
                            }
                        }
                        else
                        {
                            // A destination that failed either check is logged with its name and
                            // skipped.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunnerErrorLogGroup, Resources.PermissionsErrorLog, new object[] { Resources.DestinationUserOrGroupLog, destUserOrGroup });
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunnerErrorLogGroup, Resources.PermissionsErrorLog, new object[] { Resources.ErrorWhilePermission, ex.Message });
                    }
                }

                // hasFolder is passed as true. In the Item case this selects the
                // existing-permissions branch whenever _isNewFolderCreated is false.
                if (targetUsersAndRoles.Count > 0)
                {
                    this.AssignRolesAndPermissions(srcBaseFs, item, targetUsersAndRoles, true, ref errorMessage);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunnerErrorLogGroup, Resources.PermissionsErrorLog, ex.Message);
            }
            finally
            {
                // Runs whether the method succeeded or failed.
                RestoreVersioning(versionedList, Resources.TaskRunnerErrorLogGroup, Resources.PermissionsErrorLog);
            }
        }

        /// <summary>
        /// Restores the versioning of a list that a permission update switched off, from the list
        /// settings. A failure is logged under the caller's group and message.
        /// </summary>
        private void RestoreVersioning(List versionedList, string logGroup, string logMessage)
        {
            if (versionedList != null)
            {
                try
                {
                    // The values come from _list, the task's source adapter list, and not from the
                    // SharePoint list being updated.
                    versionedList.EnableVersioning = this._list.CanMaintainMinorVersions();
                    versionedList.EnableMinorVersions = this._list.CanMaintainFileCheckOutVersion();
                    versionedList.Update();
                    // Uses the list's own context, so the caller does not have to supply a
                    // ClientContext.
                    versionedList.Context.ExecuteQuery();
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(logGroup, logMessage, ex.Message);
                }
            }
        }

        /// <summary>
        /// Queues the inheritance break and role additions on the chosen object, then queues the
        /// list's versioning settings from _list. All of it is sent in one ExecuteQuery at the end.
        /// An exception anywhere is logged, and none of the queued batch is sent.
        /// </summary>
        private void AssignRolesAndPermissions(BaseFS oweb, ListItem item, Dictionary<Principal, RoleDefinitionBindingCollection> targetRoles, bool hasFolder, ref string errorMessage)
        {
            try
            {
                bool isFolder = hasFolder;
                List oList = item.ParentList;
                // Every operation below is queued on the item's own context, which is the context
                // executed at the end.
                ClientContext ctx = item.Context as ClientContext;

                // The assignment option overrides the chosen level: RespectiveLevels forces Item and
                // Consolidate forces Folder. This writes to the shared task settings, so the
                // change lasts for later calls too.
                if (_taskSettings.PermissionsMappingOptions.AssignmentOption == AssignmentOption.RespectiveLevels)
                {
                    _taskSettings.PermissionsMappingOptions.LevelofAssignment = LevelofAssignment.Item;
                }
                else if (_taskSettings.PermissionsMappingOptions.AssignmentOption == AssignmentOption.Consolidate)
                {
                    _taskSettings.PermissionsMappingOptions.LevelofAssignment = LevelofAssignment.Folder;
                }

                switch (_taskSettings.PermissionsMappingOptions.LevelofAssignment)
                {
                    case LevelofAssignment.Site:
                        {
                            // Site and List break inheritance on the web or list, and the
                            // assignments are added to that web's or list's RoleAssignments.
                            item.ParentList.ParentWeb.BreakRoleInheritance(false, false);
                            foreach (KeyValuePair<Principal, RoleDefinitionBindingCollection> uAndRole in targetRoles)
                            {
                                item.ParentList.ParentWeb.RoleAssignments.Add(uAndRole.Key, uAndRole.Value);
                            }
                            item.ParentList.ParentWeb.Update();
                            break;
                        }
                    case LevelofAssignment.List:
                        {
                            item.ParentList.BreakRoleInheritance(false, false);
                            foreach (KeyValuePair<Principal, RoleDefinitionBindingCollection> uAndRole in targetRoles)
                            {
                                item.ParentList.RoleAssignments.Add(uAndRole.Key, uAndRole.Value);
                            }
                            item.ParentList.Update();
                            break;
                        }
                    case LevelofAssignment.Folder:
                        {
                             // The assignments go onto the list item of
                             // _topFolderServerRelativeUrl rather than onto the item passed in.
                             ListItem fitem = ctx.Web.GetFileByServerRelativeUrl(this._topFolderServerRelativeUrl).ListItemAllFields;
                            // BreakRoleInheritance(false, false) copies no parent assignments and
                            // leaves child scopes as they are, so only the mapped principals hold
                            // rights on this object.
                            fitem.BreakRoleInheritance(false, false);
                            foreach (KeyValuePair<Principal, RoleDefinitionBindingCollection> uAndRole in targetRoles)
                            {
                                fitem.RoleAssignments.Add(uAndRole.Key, uAndRole.Value);
                            }
                            fitem.Update();
                            break;
                        }
                    case LevelofAssignment.Item:
                        // The existing-permissions option applies only when the target already
                        // existed: a folder that was not newly created, or an existing file
                        // written as a new version. In every other case the item is treated as new
                        // and gets only the mapped roles.
                        if ((isFolder && !_isNewFolderCreated) || (_isFileAlreadyExist && (_fileOption == ExistingFileSettingsOptions.CreateNewVersion)))
                        {
                            // If the option is neither Merge nor Replace, nothing is queued for
                            // the item.
                            if (_taskSettings.PermissionsMappingOptions.PermissionsExistingOptions == PermissionsExistingOptions.Merge)
                            {

                                // Merge copies the current assignments into the unique scope
                                // first, so the mapped roles are added alongside them.
                                item.BreakRoleInheritance(true, false);
                                foreach (KeyValuePair<Principal, RoleDefinitionBindingCollection> uAndRole in targetRoles)
                                {
                                    item.RoleAssignments.Add(uAndRole.Key, uAndRole.Value);
                                }
                                item.Update();

                            }
                            else if (_taskSettings.PermissionsMappingOptions.PermissionsExistingOptions == PermissionsExistingOptions.Replace)
                            {
                                // Replace first resets the item to inherited permissions, which
                                // drops its unique assignments. It then breaks without copying, so
                                // only the mapped roles remain.
                                item.ResetRoleInheritance();
                                item.BreakRoleInheritance(false, false);
                                foreach (KeyValuePair<Principal, RoleDefinitionBindingCollection> uAndRole in targetRoles)
                                {
                                    item.RoleAssignments.Add(uAndRole.Key, uAndRole.Value);
                                }
                                item.Update();
                            }

                        }
                        else
                        {
                            item.BreakRoleInheritance(false, false);
                            foreach (KeyValuePair<Principal, RoleDefinitionBindingCollection> uAndRole in targetRoles)
                            {
                                item.RoleAssignments.Add(uAndRole.Key, uAndRole.Value);
                            }
                            item.Update();
                        }
                        break;
                }

                // Versioning is set from _list in the same batch as the assignments.
                oList.EnableVersioning = this._list.CanMaintainMinorVersions();
                oList.EnableMinorVersions = this._list.CanMaintainFileCheckOutVersion();
                oList.Update();

                ctx.ExecuteQuery();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunnerErrorLogGroup, Resources.RoleAssignmentsForItems, ex.Message);
            }
        }

        /// <summary>
        /// Returns true when GetGroup finds a group by that name. id is -1 when no group is found.
        /// Errors are logged and reported as not found.
        /// </summary>
        bool IsSharePointGroup(string groupName, BaseFS web, out int id)
        {
            bool isFound = false;
            int groupId = -1;
            try
            {
                var group = web.GetGroup(groupName, false);
                if (group != null)
                {
                    // int.TryParse sets groupId to 0 when the ID text does not parse, so a found
                    // group can come back with id 0.
                    int.TryParse(group.GetID(), out groupId);
                    isFound = true;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunnerErrorLogGroup, Resources.UserGroupExist, ex.Message);
                isFound = false;
            }

            id = groupId;
            return isFound;
        }

        /// <summary>
        /// Checks the source-side sets first. A name in neither set is looked up once with
        /// GetUserIdentity by login, and the result is recorded, so later calls with the same name
        /// make no server call. A name is logged only the first time it fails.
        /// </summary>
        private bool IsUserOrGroupExist(BaseFS web, string userOrGroupName)
        {
            bool isUser = false;
            try
            {

                string userID = Resources.NOTEXIST;
                string upn = string.Empty;

                if (_sourceResolveUsersOrGroups.Contains(userOrGroupName))
                {
                    return true;
                }
                else if (_sourceUnResolveUsersOrGroups.Contains(userOrGroupName))
                {
                    return false;
                }

                userID = web.GetUserIdentity(userOrGroupName, UserIDQueryType.USERLOGINS, ref upn);

                // Both the not-exist marker and the unknown-error marker count as unresolved.
                if ((userID != Resources.NOTEXIST) && (userID != Resources.UNKNOWNERROR))
                {
                    if (!_sourceResolveUsersOrGroups.Contains(userOrGroupName))
                    {
                        _sourceResolveUsersOrGroups.Add(userOrGroupName);
                    }
                    isUser = true;
                }
                else
                {
                    if (!_sourceUnResolveUsersOrGroups.Contains(userOrGroupName))
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunnerErrorLogGroup, Resources.IsValidUserOrGroup, new object[] { Resources.UserOrGroupLog, userOrGroupName });
                        _sourceUnResolveUsersOrGroups.Add(userOrGroupName);
                    }
                    isUser = false;
                }
            }
            catch (Exception ex)
            {
                // A name that throws is logged but not added to either set, so the next call for
                // it tries the lookup again.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunnerErrorLogGroup, Resources.IsValidUserOrGroup, ex.Message);
                isUser = false;
            }

            return isUser;
        }

        /// <summary>
        /// principal is assigned on every path before any return, including when false is returned.
        /// A name that IsSharePointGroup finds becomes that site group, fetched by ID. Any other
        /// name goes through EnsureUser.
        /// </summary>
        private bool HasUserOrGroupExists(BaseFS web, string userOrGroupName, out Principal principal)
        {
            bool isExists = true;

            int groupId = -1;
            ClientContext context = web.GetClientContext();

            if (this.IsSharePointGroup(userOrGroupName, web, out groupId))
            {
                // Uses the ID from IsSharePointGroup, which can be 0 when the group's ID text did
                // not parse.
                principal = context.Web.SiteGroups.GetById(groupId);
            }
            else
            {
                principal = context.Web.EnsureUser(userOrGroupName);
            }

            context.Load(principal);

            // With GrantUserPermissions set to Always, no rights check is made and the method
            // returns true once the principal object is built. The principal is then loaded by the
            // caller's next ExecuteQuery.
            if (_taskSettings.PermissionsMappingOptions.GrantUserPermissions != GrantPermissionsOption.Always)
            {
                // The target sets are checked only after the principal is built, so a cached name
                // still hands the caller a principal.
                if (_targetResolveUsersOrGroups.Contains(userOrGroupName))
                {
                    return true;
                }
                else if (_targetUnResolveUsersOrGroups.Contains(userOrGroupName))
                {
                    return false;
                }

                RoleDefinitionBindingCollection roleDefinitioncollection = null;
                Site site = context.Site;
                try
                {
                    // First test: the principal's own role bindings on the root web. If this query
                    // throws, the error is logged and the principal counts as not found, which
                    // leads to the group search below.
                    roleDefinitioncollection = site.RootWeb.RoleAssignments.GetByPrincipal(principal).RoleDefinitionBindings;
                    context.Load(roleDefinitioncollection);
                    context.ExecuteQuery();

                    if (roleDefinitioncollection != null)
                    {
                        // Passes only if CheckPermissionLevel accepts the bindings loaded for the
                        // principal.
                        isExists = this.CheckPermissionLevel(roleDefinitioncollection, principal.LoginName);
                    }
                    else
                    {
                        isExists = false;
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunnerErrorLogGroup, Resources.ExistUserOrGroup, new object[] { Resources.PermissionCheck, Resources.UserLog, ex.Message });
                    isExists = false;
                }

                if (!isExists)
                {
                    try
                    {
                        // Second test: the root web's site groups are searched for one that
                        // contains the principal and holds acceptable bindings. The first group
                        // that passes ends the search.
                        GroupCollection userCollection = site.RootWeb.SiteGroups;
                        context.Load(principal);
                        context.Load(userCollection);
                        context.ExecuteQuery();
                        foreach (Microsoft.SharePoint.Client.Group group in userCollection)
                        {
                            try
                            {
                                // If this lookup or anything else in the group's batch throws, the
                                // empty catch below skips to the next group.
                                group.Users.GetById(principal.Id);
                                Principal principals = site.RootWeb.SiteGroups.GetById(group.Id);
                                roleDefinitioncollection = site.RootWeb.RoleAssignments.GetByPrincipal(principals).RoleDefinitionBindings;
                                context.Load(roleDefinitioncollection);
                                context.ExecuteQuery();
                                if (roleDefinitioncollection != null)
                                {
                                    // A group's result replaces the earlier one, so the final
                                    // value comes from the last group checked or from the group
                                    // that passed.
                                    isExists = this.CheckPermissionLevel(roleDefinitioncollection, group.Title);
                                }
                                else
                                {
                                    isExists = false;
                                }
                                if (isExists)
                                {
                                    break;
                                }
                            }
                            catch { }
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunnerErrorLogGroup, Resources.ExistUserOrGroup, ex.Message);
                        isExists = false;
                    }
                }

                // Stores the outcome in the target sets so the same name is not checked again. A
                // failing name is logged only the first time.
                if (isExists)
                {
                    if (!_targetResolveUsersOrGroups.Contains(userOrGroupName))
                    {
                        _targetResolveUsersOrGroups.Add(userOrGroupName);
                    }
                }
                else
                {
                    if (!_targetUnResolveUsersOrGroups.Contains(userOrGroupName))
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunnerErrorLogGroup, Resources.ExistUserOrGroup, new object[] { Resources.UserOrGroupLog, userOrGroupName });
                        _targetUnResolveUsersOrGroups.Add(userOrGroupName);
                    }
                }
            }
            return isExists;
        }

        /// <summary>
        /// Judges a set of role bindings by count. More than one binding counts as enough and none
        /// as not enough. With exactly one binding, Id 1073741825 gives false and any other Id
        /// gives true. A failure while reading the collection is logged and gives false.
        /// </summary>
        private bool CheckPermissionLevel(RoleDefinitionBindingCollection roleDefinitioncollection, string userName)
        {
            bool isExists = true;
            
            try
            {
                if (roleDefinitioncollection.Count > 1)
                {
                    isExists = true;
                }
                else if (roleDefinitioncollection.Count == 0)
                {
                    isExists = false;
                }
                else
                {
                    foreach (RoleDefinition roleDefintion in roleDefinitioncollection)
                    {
                        if (roleDefintion.Id == 1073741825)
                        {
                            isExists = false;
                        }
                        else
                        {
                            isExists = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunnerErrorLogGroup, Resources.CheckPermissionLevel, ex.Message);
                isExists = false;
            }
            return isExists;
        }

        /// <summary>
        /// Only for authentication types at or above Sharepoint2010Basic in enum order does it load
        /// the list's EffectiveBasePermissions. It returns true only when ManageLists is included.
        /// Lower types are logged and give false, and so do errors.
        /// </summary>
        private bool DoesUserHavePermission()
        {
            try
            {
                ServicePointAuthenticationTypes authType = _list.GetOwnerSiteOrWeb().RequestManager.GetAuthenticationType();
                if (authType >= ServicePointAuthenticationTypes.Sharepoint2010Basic)
                {
                    ClientContext siteContext = _list.GetOwnerSiteOrWeb().RequestManager.AddSiteUrl(_list.GetOwnerSiteOrWeb().GetConnectingSiteURLFromAdapterTree());
                    List list = siteContext.Web.Lists.GetById(_list.GetID());
                    siteContext.Load(list, l => l.EffectiveBasePermissions);
                    siteContext.ExecuteQuery();
                    // Has tests the ManageLists bit in the effective permission mask loaded for
                    // the list.
                    if (list.EffectiveBasePermissions.Has(PermissionKind.ManageLists))
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunnerErrorLogGroup, Resources.DoesUserHavePermission, Resources.AdminRightsLog);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunnerErrorLogGroup, Resources.DoesUserHavePermission, ex.Message);
                return false;
            }
            return false;
        }

        /// <summary>
        /// Calls a UserGroup web service under _vti_bin at the connecting site, using the request
        /// manager's credentials and request handler, and scans the users element it returns. true
        /// comes only from a user node that matches on LoginName or Name, ignoring case, and whose
        /// IsSiteAdmin attribute reads True. A null _list, empty data or a missing users element
        /// each give false.
        /// </summary>
        private bool IsSiteAdministrator(string userName)
        {
            try
            {
                UserGroup userGroup = null;
                XmlNode usersCollectionData = null;
                XmlElement users = null;

                if (_list != null)
                {
                    userGroup = new UserGroup();
                    userGroup.Url = _list.GetOwnerSiteOrWeb().GetConnectingSiteURLFromAdapterTree() + @"/_vti_bin/Pelvera.Dockit.Importing.ExtensionUserGroup/UserGroup.asmx";
                    userGroup.Credentials = _list.GetOwnerSiteOrWeb().RequestManager.GetCredentials();
                    _list.GetOwnerSiteOrWeb().RequestManager.AddWebRequestHandler(userGroup, _list.GetOwnerSiteOrWeb().GetConnectingSiteURLFromAdapterTree());
                    // The service is called on every check, because no result is cached between
                    // calls.
                    usersCollectionData = userGroup.GetUserCollectionFromSite();
                    if (usersCollectionData != null && usersCollectionData.HasChildNodes)
                    {
                        users = usersCollectionData["users"];
                        if (users != null)
                        {
                            foreach (XmlNode user in users)
                            {
                                try
                                {
                                    // A node without one of the read attributes throws. That is
                                    // logged and the scan moves to the next node.
                                    if (string.Equals(user.Attributes[Resources.LoginName].Value, userName, StringComparison.InvariantCultureIgnoreCase) ||
                                        string.Equals(user.Attributes[Resources.Name].Value, userName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (string.Equals(user.Attributes["IsSiteAdmin"].Value, "True", StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            return true;
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunnerErrorLogGroup, Resources.IsSiteAdministrator, ex.Message);
                                }
                            }
                            return false;
                        }
                        else
                        {
                            return false;
                        }
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    return false;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunnerErrorLogGroup, Resources.IsSiteAdministrator, ex.Message);
                return false;
            }
        }

        #region IMoveFile

        /// <summary>
        /// The path stored by MoveProcess(string) plus the log extension. It holds a meaningful
        /// value only after that method has stored a path.
        /// </summary>
        public string MoveActivityLogFile
        {
            get
            {
                return this._activityLogPath + Resources.Logextension;
            }
        }

        /// <summary>
        /// The path is stored before the move starts, so MoveActivityLogFile holds it even if the
        /// move throws. A thrown exception is logged, and _moveProcessResults is returned in
        /// whatever state the move left it.
        /// </summary>
        public MoveProcessResult MoveProcess(string activityLogPath)
        {
            this._activityLogPath = activityLogPath;
            try
            {
                this.MoveProcess();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.MovefilesErrorLogGroup, Resources.MoveFiles, ex.Message);
            }

            return this._moveProcessResults;
        }

        #endregion
    }
}
