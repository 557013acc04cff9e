/*
 * Copies the permissions of one source item onto the matching destination item, choosing one of
 * two routes by how many role assignments the destination list holds. With two or more, it opens a
 * client object model context on the destination web and either lets the source item drive a
 * PermissionsRequestHandler or pages through source role assignments itself. For each source
 * assignment it maps the member, resolves mapped role definitions and adds a role assignment. With
 * fewer, it pages the same source bindings and passes mapped role names to _x64updater. Outcomes
 * are reported through the shared _actionResult, _actionStatus and _actionRemarks fields followed
 * by TrackImportProcess.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Model;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase
    {
        /// <summary>
        /// the migration of item single level permissions - UniqueRoleAssignments inheritance is Broken.
        /// </summary>
        /// <remarks>
        /// This method migrates the item level permission. It evaluates all the users or group associated
        /// with a item permission and scan through their permission assignment. It processess the complete xml definitions
        /// and performs a tranformation on that permission xml based on Permission Mapping, if exists.
        /// On completion of that, the evaluates all the users and groups mapping and assign the tranformed permission
        /// to the item in destination.
        /// </remarks>
        public bool BreakRoleInheritance(SPListItem spItem, String sourceUrl, bool itemHasUniquerole, SPListItem sourceItem)
        {
            // Result of the method when no early return fires; only the PermissionsRequestHandler
            // route overwrites it, taking the value of _canProceedItemMigration.
            bool canproceed = true;
            // Passed by ref to TryCreateUnAvailableGroup so that call can report a message;
            // nothing else in this method reads it.
            string errormsg = string.Empty;

            // Any exception escaping either route is recorded as an Error with
            // Item_BreakRoleInheritance_Fail, and the method then returns whatever canproceed held
            // at that moment.
            try
            {
                // The destination list's role assignment count picks the route: two or more uses
                // the client context below, while a count of 0 or 1 goes to the _x64updater route
                // in the else branch.
                if (_destinationList.RoleAssignmentCount >= 2)
                {
                    // When the inheritance option equals the enum's default value, only items with
                    // unique role assignments are migrated; returning true here means "done,
                    // nothing to copy" for an item that inherits.
                    if (_taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance == default(SPPermissionSettings.ListInheritanceOption))
                    {
                        // With two or more source assignments the caller's itemHasUniquerole flag
                        // decides; otherwise _x64updaterSource is asked by URL. If
                        // _x64updaterSource is null, neither test returns and the method carries
                        // on.
                        if (_sourceList.RoleAssignmentCount >= 2)
                        {
                            if (!itemHasUniquerole)
                            {
                                return true;
                            }
                        }
                        else if (_x64updaterSource != null && !_x64updaterSource.DoesItemHasUniqueRoleAssignment(sourceUrl))
                        {
                            return true;
                        }
                    }

                    // Switches the destination request manager to CSOM before the context is
                    // built; the finally block switches it back even after an early return or an
                    // exception.
                    if (IsRomWSAccessible) _destinationList.RequestManager.SwitchToCSOM(true);

                    // The using block disposes the context on every exit, including the return
                    // inside the paging loop.
                    using (var clientContext = _destinationRequestManager.GetClientContext(_destinationList.WebUrl))
                    {
                        // The destination item is looked up by the destination list title and
                        // spItem.ID, so spItem must carry the destination item's ID.
                        ListItem item = clientContext.Web.Lists.GetByTitle(_destinationList.ListName).GetItemById(spItem.ID);

                        // Two batches go to the server: the first loads the web and only the Name
                        // of each role definition, the second the site groups, the item and its
                        // current role assignments.
                        clientContext.Load(clientContext.Web);
                        clientContext.LoadQuery(clientContext.Web.RoleDefinitions.Include(roleDefinition => roleDefinition.Name));
                        clientContext.ExecuteQuery();
                        clientContext.Load(clientContext.Web.SiteGroups);
                        clientContext.Load(item);
                        clientContext.Load(item.RoleAssignments);
                        clientContext.ExecuteQuery();

                        // The same source-list threshold splits the work again: two or more source
                        // assignments go through the handler, fewer go through the paged
                        // web-service fetch, and that path also needs _x64updaterSource.
                        if (_sourceList.RoleAssignmentCount >= 2)
                        {
                            // With both arguments false the item stops inheriting without copying
                            // the parent's assignments and without clearing child scopes; the
                            // request is only queued and reaches the server with the next
                            // ExecuteQuery on this context.
                            item.BreakRoleInheritance(false, false);
                            if (sourceItem != null)
                            {
                                // The handler gets this runner, the context and the destination
                                // item, and sourceItem.GetPermissions feeds it the source
                                // permissions.
                                PermissionsRequestHandler requestHandler = new PermissionsRequestHandler(this, clientContext, item);
                                sourceItem.GetPermissions(requestHandler);
                                // _canProceedItemMigration is read as this item's result and then
                                // reset to true, so a false value cannot carry over to the next
                                // item.
                                canproceed = _canProceedItemMigration;
                                _canProceedItemMigration = true;
                            }
                        }
                        else if (_sourceList.RoleAssignmentCount < 2 && _x64updaterSource != null)
                        {
                            // propIndex and permissionsCompleted are passed by ref on each fetch
                            // so the source can hand back bindings in rounds. permissionsCompleted
                            // starts true, but the do-while still makes one fetch, and the fetch
                            // may set it false to ask for another round.
                            int propIndex = 0;
                            bool permissionsCompleted = true;

                            ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - initiated in SP2013Compatibility environment");

                            do
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - initiated do-while loop to processess item Permission levels");

                                // Besides returning this round's assignments, the call may update
                                // itemHasUniquerole, propIndex and permissionsCompleted through
                                // their refs.
                                XPlicaListManagement12.RoleAssignment[] sourceRoleAssignments = _x64updaterSource.GetAssociatedPermissionBindings(sourceUrl, ref itemHasUniquerole, ref propIndex, ref permissionsCompleted);

                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - updated FetchPermissions Response in SP2013Compatibility environment");

                                // A null array skips the round's work, but the loop still repeats
                                // while permissionsCompleted is false.
                                if (sourceRoleAssignments != null)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - Initatiated migration of item permissions bsed on Permission Radio Buuton");

                                    foreach (var sourceRoleAssignment in sourceRoleAssignments)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - Iterating RoleAssignments in SP2013Compatibility environment");

                                        // propIndex advances once per returned entry, null entries
                                        // included, before the next fetch uses it. For example, a
                                        // round of 3 entries starting at 0 leaves it at 3.
                                        propIndex = propIndex + 1;

                                        if (sourceRoleAssignment != null)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - updated RoleAssignment Object in SP2013Compatibility environment");

                                            // This test uses itemHasUniquerole as refreshed by the
                                            // fetch. An inheriting item therefore returns true on
                                            // the first non-null assignment, before any
                                            // destination change in this loop.
                                            if (_taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance == default(SPPermissionSettings.ListInheritanceOption))
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - Round2. Inside Permission Radio Buuton in SP2013Compatibility environment");

                                                if (!itemHasUniquerole)
                                                {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - permissionsCompleted of both List & Item Level Set to True in SP2013Compatibility environment");
                                                    return true;
                                                }
                                            }

                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - initiated MappedUser determination in SP2013Compatibility environment");

                                            // RoleBindings holds XML whose Permission elements
                                            // name the source roles. mappedGroupId starts at
                                            // skipChar, so if no lookup changes it, userId keeps
                                            // the source login.
                                            var permissionBindings = sourceRoleAssignment.RoleBindings;
                                            var userId = string.Empty;
                                            var mappeduserName = string.Empty;
                                            var mappedUserEmail = string.Empty;
                                            var mappedGroupId = XPlicaConstants.skipChar;

                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - Completing MappedUser determination in SP2013Compatibility environment");

                                            // Turns the source MemberId into the login name used
                                            // for every mapping lookup below.
                                            userId = _sourceList.ConstructLoginNamefromID(sourceRoleAssignment.MemberId);

                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - Constructing LogonName from ID is:");

                                            // Lookups run in a fixed order: user mapping, then
                                            // domain mapping, then email mapping. Only a user or
                                            // domain match is written to the mapping table through
                                            // AddUserMappingRow.
                                            if (QueryMappedUser(userId, true, ref mappeduserName, ref mappedGroupId, ref mappedUserEmail))
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - user exists in mapping file in SP2013Compatibility environment");

                                                AddUserMappingRow(userId, mappeduserName);

                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - updated Datatable in SP2013Compatibility environment");
                                            }
                                            else if (QueryMappedDomain(userId, ref mappeduserName, ref mappedGroupId))
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - domain exists in mapping file in SP2013Compatibility environment");

                                                AddUserMappingRow(userId, mappeduserName);

                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - updated Datatable in SP2013Compatibility environment");
                                            }
                                            else
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - user exists as email in mapping file in SP2013Compatibility environment");

                                                // The email passed here is whatever QueryMappedUser
                                                // left in mappedUserEmail, which starts empty.
                                                QueryEmailMapping(mappedUserEmail, userId, ref mappeduserName, ref mappedGroupId);

                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - updated Datatable in SP2013Compatibility environment");
                                            }

                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - mappedUserName value retrieved is:");

                                            // The mapped name replaces the source login only when
                                            // mappedGroupId is neither skipChar nor discardChar;
                                            // either marker keeps the source login.
                                            if (mappedGroupId != XPlicaConstants.skipChar && mappedGroupId != XPlicaConstants.discardChar)
                                            {
                                                userId = mappeduserName;
                                            }

                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - if ID is not equal to -1 in SP2013Compatibility environment");

                                            // Gives the runner a chance to create the principal if
                                            // it is a missing group, before the destination ID is
                                            // resolved; any message lands in errormsg.
                                            TryCreateUnAvailableGroup(userId, ref errormsg);

                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - checked availability of group in SP2013Compatibility environment");

                                            // break only leaves the foreach, so
                                            // permissionsCompleted is forced to true first to stop
                                            // the outer do-while as well.
                                            if (!canproceed)
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - cannot proceed with item permissions in SP2013Compatibility environment");
                                                permissionsCompleted = true;
                                                break;
                                            }

                                            // Shows which principal is being processed; _index is
                                            // the runner's current position.
                                            _actionName = XPlicaConstants.MigrationFor + userId;
                                            UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - initiated migration of permissions to user in SP2013Compatibility environment");

                                            // A principal is processed only if it has both a
                                            // non-empty login and binding XML; otherwise it is
                                            // skipped without any status.
                                            if (userId != string.Empty && !string.IsNullOrEmpty(permissionBindings))
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - permissionBindings & User data shouldnt be empty in SP2013Compatibility environment");

                                                // Queued once per qualifying principal on the same
                                                // item. Nothing is sent until the next ExecuteQuery,
                                                // which here is the group lookup below.
                                                item.BreakRoleInheritance(false, false);
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - Breaking DestinationItem Inheritance in SP2013Compatibility environment");

                                                String GetUserId = string.Empty;
                                                // The result is either skipChar, discardChar or a
                                                // destination ID string; both markers are reported
                                                // as Error and nothing is assigned for that
                                                // principal.
                                                string getResult = _destinationList.GetUserId(userId, UserIDQueryType.TryRetainPromised, ref GetUserId);

                                                if (getResult == XPlicaConstants.skipChar)
                                                {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - if user doesnt exists in SP2013Compatibility environment");

                                                    _actionResult = OperationStatus.Error;
                                                    _actionStatus = String.Format(XPlicaMessageConstants.Item_Assigning_Permission_To_UserGroup_Fail, userId);
                                                    TrackImportProcess();
                                                }
                                                else if (getResult == XPlicaConstants.discardChar)
                                                {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - if user or group doesnt exists in SP2013Compatibility environment");

                                                    _actionResult = OperationStatus.Error;
                                                    _actionStatus = String.Format(XPlicaMessageConstants.Item_Assigning_Permission_To_UserGroup_Response_Discard, userId);
                                                    TrackImportProcess();
                                                }
                                                else
                                                {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - user or group exists, going to assign permissions in SP2013Compatibility environment");

                                                    Group group = null;
                                                    User user = null;

                                                    // The ID is first tried as a site group. A
                                                    // non-numeric ID or a failed lookup throws, and the
                                                    // catch leaves group null so the principal is
                                                    // treated as a user. This ExecuteQuery also sends
                                                    // any requests still queued, such as the inheritance
                                                    // break.
                                                    try
                                                    {
                                                        group = clientContext.Web.SiteGroups.GetById(int.Parse(getResult));
                                                        clientContext.Load(group);
                                                        clientContext.ExecuteQuery();
                                                    }
                                                    catch (Exception)
                                                    {
                                                        group = null;
                                                    }

                                                    if (group == null)
                                                    {
                                                        // EnsureUser resolves the login on the destination
                                                        // web; the returned User is only queued and becomes
                                                        // real on the next ExecuteQuery.
                                                        user = clientContext.Web.EnsureUser(userId);
                                                    }

                                                    Principal principal = group != null ? group : user;

                                                    try
                                                    {
                                                        // With Overwrite, every role binding of the
                                                        // principal's existing assignment on the item is
                                                        // removed before new ones are added. If the
                                                        // principal has no assignment yet, the lookup throws
                                                        // and the failure is only logged.
                                                        if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                                                        {
                                                            try
                                                            {
                                                                var existingAssignment = item.RoleAssignments.GetByPrincipal(principal);
                                                                clientContext.Load(existingAssignment, assignment => assignment.RoleDefinitionBindings);
                                                                existingAssignment.RoleDefinitionBindings.RemoveAll();
                                                                existingAssignment.Update();
                                                                clientContext.ExecuteQuery();
                                                            }
                                                            catch (Exception exp)
                                                            {
                                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - existing Role Assignment exception in SP2013Compatibility environment", exp.Message);
                                                            }
                                                        }
                                                        else if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Ignore)
                                                        {
                                                            // With Ignore, a successful load shows the principal
                                                            // already has an assignment, and continue moves on
                                                            // to the next source assignment without adding
                                                            // roles. If the load throws, there is no assignment,
                                                            // so the code goes on to add one.
                                                            try
                                                            {
                                                                var existingAssignment = item.RoleAssignments.GetByPrincipal(principal);
                                                                clientContext.Load(existingAssignment, assignment => assignment.RoleDefinitionBindings);
                                                                clientContext.ExecuteQuery();
                                                                continue;
                                                            }
                                                            catch (Exception exp)
                                                            {
                                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - existing Role Assignment exception in SP2013Compatibility environment", exp.Message);
                                                            }
                                                        }
                                                    }
                                                    catch (Exception exp)
                                                    {
                                                        // Any other failure while checking the existing
                                                        // assignment is recorded as Fatal, but processing
                                                        // still continues to the role mapping below.
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - updating existing Role Assignment failed in SP2013Compatibility environment", userId, exp.Message);

                                                        _actionRemarks = exp.Message;
                                                        _actionResult = OperationStatus.Fatal;
                                                        _actionStatus = String.Format(XPlicaMessageConstants.Item_Assigning_Permission_To_User_Fail, userId);
                                                        TrackImportProcess();
                                                    }

                                                    // binds collects the destination role definitions
                                                    // for this principal.
                                                    // onlyDefaultPermissionsAvailable stays true unless
                                                    // at least one non-default role is added, and only
                                                    // then is an assignment created.
                                                    XmlDocument permissionBindingsXmlTransformed = new XmlDocument();
                                                    permissionBindingsXmlTransformed.LoadXml(permissionBindings);
                                                    bool canMigratePermission = false;
                                                    bool onlyDefaultPermissionsAvailable = true;
                                                    RoleDefinitionBindingCollection binds = new RoleDefinitionBindingCollection(clientContext);

                                                    // Each Permission element's Name attribute is a
                                                    // source role name; all its mapped destination roles
                                                    // are gathered into the same binds collection.
                                                    foreach (XmlNode node in permissionBindingsXmlTransformed.GetElementsByTagName(XPlicaConstants.Permission))
                                                    {
                                                        canMigratePermission = false;
                                                        string sourceRoleName = node.Attributes[XPlicaConstants.Name].Value;

                                                        // Source and Destination in each mapping are
                                                        // comma-separated, compared case-insensitively and
                                                        // not trimmed. For example, Source "Read,View" with
                                                        // Destination "Reader,Viewer" makes a source role
                                                        // "read" bind both Reader and Viewer, while "Read,
                                                        // View" would never match "View" because of the
                                                        // space.
                                                        foreach (var permissionMapping in _permissionMappingSettings.PermissionsMapping.PermissionsList)
                                                        {
                                                            foreach (string roleSource in permissionMapping.Source.Split(','))
                                                            {
                                                                if (string.Equals(roleSource, sourceRoleName, StringComparison.InvariantCultureIgnoreCase))
                                                                {
                                                                    foreach (var mappedval in permissionMapping.Destination.Split(','))
                                                                    {
                                                                        // A mapped role missing from the cached roles is
                                                                        // created with TryCreateUnAvailableRole and then
                                                                        // read again from the cache. Default-permission
                                                                        // roles are never bound.
                                                                        var mappedRole = _destinationWeb.GetCachedRoles().GetCachedRole(mappedval);
                                                                        if (mappedRole != null)
                                                                        {
                                                                            if (!mappedRole.IsDefaultPermission())
                                                                            {
                                                                                canMigratePermission = true;
                                                                                binds.Add(clientContext.Web.RoleDefinitions.GetByName(mappedval));
                                                                                onlyDefaultPermissionsAvailable = false;
                                                                            }
                                                                        }
                                                                        else if (TryCreateUnAvailableRole(mappedval))
                                                                        {
                                                                            if (!_destinationWeb.GetCachedRoles().GetCachedRole(mappedval).IsDefaultPermission())
                                                                            {
                                                                                canMigratePermission = true;
                                                                                binds.Add(clientContext.Web.RoleDefinitions.GetByName(mappedval));
                                                                                onlyDefaultPermissionsAvailable = false;
                                                                            }
                                                                        }
                                                                    }
                                                                }
                                                            }
                                                        }

                                                        // Fallback when no mapping produced a non-default
                                                        // role, either because none matched or because all
                                                        // mapped roles were default: the source role name
                                                        // itself is looked up or created on the destination.
                                                        if (!canMigratePermission)
                                                        {
                                                            var mappedRole = _destinationWeb.GetCachedRoles().GetCachedRole(sourceRoleName);
                                                            if (mappedRole != null)
                                                            {
                                                                if (!mappedRole.IsDefaultPermission())
                                                                {
                                                                    binds.Add(clientContext.Web.RoleDefinitions.GetByName(sourceRoleName));
                                                                    canMigratePermission = false;
                                                                    onlyDefaultPermissionsAvailable = false;
                                                                }
                                                            }
                                                            else if (TryCreateUnAvailableRole(sourceRoleName))
                                                            {
                                                                if (!_destinationWeb.GetCachedRoles().GetCachedRole(sourceRoleName).IsDefaultPermission())
                                                                {
                                                                    binds.Add(clientContext.Web.RoleDefinitions.GetByName(sourceRoleName));
                                                                    canMigratePermission = false;
                                                                    onlyDefaultPermissionsAvailable = false;
                                                                }
                                                            }
                                                        }
                                                    }

                                                    // Creates an assignment only if at least one
                                                    // non-default role was bound. For example, a
                                                    // principal holding only a default-permission role
                                                    // gets no assignment, and only a log line is
                                                    // written.
                                                    if (!onlyDefaultPermissionsAvailable)
                                                    {
                                                        // The principal type chosen earlier decides which
                                                        // overload is used; a failed add is recorded as
                                                        // Fatal, with a group or user message to match.
                                                        if (group != null)
                                                        {
                                                            try
                                                            {
                                                                item.RoleAssignments.Add(group, binds);
                                                                clientContext.ExecuteQuery();
                                                            }
                                                            catch (Exception exp)
                                                            {
                                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - Role Definition Assignment exception in SP2013Compatibility environment", exp.Message);

                                                                _actionRemarks = exp.Message;
                                                                _actionResult = OperationStatus.Fatal;

                                                                _actionStatus = String.Format(XPlicaMessageConstants.Item_Assigning_Permission_To_Group_Fail, userId);
                                                                TrackImportProcess();
                                                            }
                                                        }
                                                        else
                                                        {
                                                            try
                                                            {
                                                                item.RoleAssignments.Add(user, binds);
                                                                clientContext.ExecuteQuery();
                                                            }
                                                            catch (Exception exp)
                                                            {
                                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - Role Definition Assignment exception in SP2013Compatibility environment", exp.Message);

                                                                _actionRemarks = exp.Message;
                                                                _actionResult = OperationStatus.Fatal;

                                                                _actionStatus = String.Format(XPlicaMessageConstants.Item_Assigning_Permission_To_User_Fail, userId);
                                                                TrackImportProcess();
                                                            }
                                                        }
                                                    }
                                                    else
                                                    {
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - permission bindings has default permissions assignments exists in SP2013 Compatibility environment", userId);
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                            while (!permissionsCompleted);

                            // Reached once the paging loop ends, either because the fetch reported
                            // completion or because the canproceed check forced it.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - permissions to ItemLevel while loop has completed in SP2013Compatibility environment");

                        }

                    }
                }
                else
                {
                    // Web-service route: the same paging contract as above, with propIndex and
                    // permissionsCompleted shared by ref with each fetch.
                    int propIndex = 0;
                    bool permissionsCompleted = true;

                    // Returns early for items the source reports as inheriting when the default
                    // inheritance option is set. This test runs only when _x64updaterSource is
                    // present.
                    if (this._taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance == default(SPPermissionSettings.ListInheritanceOption) && this._x64updaterSource != null && !this._x64updaterSource.DoesItemHasUniqueRoleAssignment(sourceUrl))
                    {
                        return true;
                    }

                    do
                    {
                        // Fetches the next round of source assignments, possibly updating
                        // itemHasUniquerole, propIndex and permissionsCompleted.
                        var sourceRoleAssignments = _x64updaterSource.GetAssociatedPermissionBindings(sourceUrl, ref itemHasUniquerole, ref propIndex, ref permissionsCompleted);

                        // Work is done only when the round returned data, _x64updater exists and
                        // the option is not Inherit; otherwise the round is skipped and the loop
                        // condition decides whether to fetch again.
                        if (sourceRoleAssignments != null && _x64updater != null && _taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance != SPPermissionSettings.ListInheritanceOption.Inherit)
                        {
                            // Uses itemHasUniquerole as refreshed by this fetch, so an inheriting
                            // item stops here with true.
                            if (this._taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance == default(SPPermissionSettings.ListInheritanceOption) && !itemHasUniquerole)
                            {
                                return true;
                            }

                            foreach (var sourceRoleAssignment in sourceRoleAssignments)
                            {
                                propIndex = propIndex + 1;

                                if (sourceRoleAssignment != null)
                                {
                                    // mappedUserEmail starts at skipChar and sits in the ref slots
                                    // that the CSOM route fills with mappedGroupId; it is the
                                    // value tested below to decide whether the mapped name
                                    // replaces the source login.
                                    var permissionBindings = sourceRoleAssignment.RoleBindings;
                                    var userId = _sourceList.ConstructLoginNamefromID(sourceRoleAssignment.MemberId);
                                    var mappedUserName = string.Empty;
                                    var mappedGroupId = string.Empty;
                                    var mappedUserEmail = XPlicaConstants.skipChar;

                                    if (QueryMappedUser(userId, true, ref mappedUserName, ref mappedUserEmail, ref mappedGroupId))
                                    {
                                        AddUserMappingRow(userId, mappedUserName);
                                    }
                                    else if (QueryMappedDomain(userId, ref mappedUserName, ref mappedUserEmail))
                                    {
                                        AddUserMappingRow(userId, mappedUserName);
                                    }
                                    else
                                    {
                                        QueryEmailMapping(mappedGroupId, userId, ref mappedUserName, ref mappedUserEmail);
                                    }

                                    // When the tested value is neither skipChar nor discardChar,
                                    // the mapped name is used instead of the source login.
                                    if (mappedUserEmail != XPlicaConstants.skipChar && mappedUserEmail != XPlicaConstants.discardChar)
                                    {
                                        userId = mappedUserName;
                                    }

                                    _actionName = XPlicaConstants.MigrationFor + userId;
                                    UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

                                    if (userId != string.Empty && !string.IsNullOrEmpty(permissionBindings))
                                    {
                                        String getUserIdResponse = string.Empty;
                                        // The returned ID must be a real value: skipChar and
                                        // discardChar are reported as errors below, and an empty
                                        // string skips the principal silently.
                                        var UserId = _destinationList.GetUserId(userId, UserIDQueryType.TryRetainPromised, ref getUserIdResponse);
                                        if (UserId != XPlicaConstants.skipChar && UserId != XPlicaConstants.discardChar && UserId != string.Empty)
                                        {
                                            XmlDocument permissionBindingsXmlTransformed = new XmlDocument();
                                            permissionBindingsXmlTransformed.LoadXml(permissionBindings);
                                            bool permissionExistence = false;

                                            // transformedRoles gathers plain role names for the
                                            // web service; duplicates are not removed.
                                            List<string> transformedRoles = new List<string>();
                                            foreach (XmlNode node in permissionBindingsXmlTransformed.GetElementsByTagName(XPlicaConstants.Permission))
                                            {
                                                permissionExistence = false;
                                                string sourceRoleName = node.Attributes[XPlicaConstants.Name].Value;

                                                foreach (var permissionMapping in _permissionMappingSettings.PermissionsMapping.PermissionsList)
                                                {
                                                    foreach (string roleSource in permissionMapping.Source.Split(','))
                                                    {
                                                        if (string.Equals(roleSource, sourceRoleName, StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            foreach (var mappedval in permissionMapping.Destination.Split(','))
                                                            {
                                                                // Here a mapped role is kept only if it already
                                                                // exists in the cached roles. Nothing is created,
                                                                // and default roles are not filtered out.
                                                                if (_destinationWeb.GetCachedRoles().GetCachedRole(mappedval) != null)
                                                                {
                                                                    permissionExistence = true;
                                                                    transformedRoles.Add(mappedval);
                                                                }

                                                            }
                                                        }

                                                    }
                                                }

                                                // Falls back to the source role name only when no
                                                // mapped role was found and the node's
                                                // isDefaultPermission attribute parses to false. A
                                                // missing or non-boolean attribute throws and ends
                                                // in the outer catch.
                                                if (!permissionExistence && !bool.Parse(node.Attributes[XPlicaConstants.isDefaultPermission].Value))
                                                {
                                                    transformedRoles.Add(sourceRoleName);
                                                    permissionExistence = false;
                                                }

                                            }
                                            // Sends the assignment for _targetItem with the parsed
                                            // numeric ID, the option's enum name as text, and the
                                            // gathered role names; the array may be empty.
                                            _x64updater.AssignPermissionsToListItem(_targetItem.AbsoluteUrl, int.Parse(UserId),
                                                _taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable.ToString(), transformedRoles.ToArray());
                                        }
                                        else if (UserId == XPlicaConstants.skipChar)
                                        {
                                            // skipChar means the principal could not be found on
                                            // the destination; the failure is tracked as Error and
                                            // the loop goes on to the next assignment.
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - if user doesnt exists in SP2013 Compatibility environment", userId);
                                            _actionResult = OperationStatus.Error;
                                            _actionStatus = String.Format(XPlicaMessageConstants.Item_Assigning_Permission_To_UserGroup_Fail, userId);
                                            TrackImportProcess();
                                        }
                                        else if (UserId == XPlicaConstants.discardChar)
                                        {
                                            // discardChar is reported with its own discard
                                            // message, also as Error.
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance - if user or group doesnt exists in SP2013 Compatibility environment");
                                            _actionResult = OperationStatus.Error;
                                            _actionStatus = String.Format(XPlicaMessageConstants.Item_Assigning_Permission_To_UserGroup_Response_Discard, userId);
                                            TrackImportProcess();
                                        }
                                    }
                                }
                            }
                        }
                    }
                    while (!permissionsCompleted);
                }
            }
            catch (Exception exp)
            {
                // The shared action fields are filled before TrackImportProcess records them;
                // canproceed is not changed here.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"SPListRunnerCore: BreakRoleInheritance", exp.Message);

                _actionResult = OperationStatus.Error;
                _actionStatus = XPlicaMessageConstants.Item_BreakRoleInheritance_Fail;
                _actionRemarks = exp.Message;
                TrackImportProcess();
            }
            finally
            {
                // Inside this if, IsRomWSAccessible is true, so the ternary always passes false
                // and the UseCsomApi setting is never used here.
                if (IsRomWSAccessible) _destinationList.RequestManager.SwitchToCSOM(IsRomWSAccessible ? false : _taskSettings.ItemOptions.UseCsomApi);
            }
            // true unless the PermissionsRequestHandler route reported that item migration cannot
            // continue.
            return canproceed;
        }

    }
}
