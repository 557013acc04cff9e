/*
 * Migrates list-level permissions from a source SharePoint list to a destination through the
 * client object model, as part of the TaskRunnerCore partial class. Assign2010ListPermissionCSOM
 * first resolves a source role assignment's member to a destination principal. It may create the
 * destination group through TryCreateUnAvailableGroup and missing role definitions through
 * TryCreateUnAvailableRole, then applies the Overwrite or Ignore setting before binding the mapped
 * roles. GetMappedRole applies the same comma-separated permission mapping rules to one role
 * without a server call. RetainItemID keeps creating destination items until a target item's ID
 * catches up with the source item's ID. Shared runner fields such as _actionResult and
 * _actionStatus are set before TrackImportProcess is called.
 */
using DMS;
using DMS.Common;
using DMS.V2010;
using DMS.V2013;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Utilities;
using Microsoft.SharePoint.Client.WorkflowServices;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.Win32;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Pelvera.Common;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.FilterManagement;
using Pelvera.SharePoint.Remoting.ListManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.ItemManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.SharePoint.Remoting.FileManagement;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Scaffold;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Constants

        /// <summary>
        /// Compared with the destination list's template in RetainItemID; when it matches, each
        /// recreated item is also passed ExportStrings.ContentTypeDocument through SetFSObjType.
        /// </summary>
        private const uint DiscussionBoardListTemplate = 108;

        #endregion

        #region Methods

        /// <summary>
        /// Assign given list permissions
        /// </summary>
        /// <param name="roleAssignment"></param>
        /// <param name="context"></param>
        /// <param name="list"></param>
        private void Assign2010ListPermissionCSOM(RoleAssignment roleAssignment, ClientContext context, List list)
        {
            // movableMemberID and memberType are filled by whichever lookup below succeeds;
            // memberType starts as the user type, so a member that no lookup changes is treated as
            // a user.
            String movableMemberID = String.Empty;
            String memberType = ExportStrings.userType;

            // memberLoginName and rolemember start equal, but QueryMappedUser may rewrite
            // memberLoginName by ref, and that value is what QueryEmailMapping receives;
            // rolemember keeps the source login for the mapping row.
            String memberLoginName = roleAssignment.Member.LoginName;

            String rolemember = roleAssignment.Member.LoginName;

            // Lookups run in a fixed order: explicit user mapping, then domain mapping, then email
            // mapping. The first two record the source-to-destination pair through
            // AddUserMappingRow; the email path does not.
            if (QueryMappedUser(rolemember, true, ref movableMemberID, ref memberType, ref memberLoginName) == true)
            {

                AddUserMappingRow(rolemember, movableMemberID);

            }
            else if (QueryMappedDomain(rolemember, ref movableMemberID, ref memberType) == true)
            {
                AddUserMappingRow(rolemember, movableMemberID);
            }
            else
            {
                QueryEmailMapping(
                    memberLoginName,
                    rolemember,
                    ref movableMemberID,
                    ref memberType);
            }

            // For any member type other than the user and group types, the mapped destination
            // identifier replaces the source login, so every later lookup, message and the
            // EnsureUser call use that identifier.
            if (memberType != ExportStrings.userType && memberType != ExportStrings.groupType)
            {
                rolemember = movableMemberID;
            }

            // The boolean result is not checked; any error text lands in _remarksBehindReverting
            // and processing continues either way.
            TryCreateUnAvailableGroup(rolemember, ref _remarksBehindReverting);

            _actionName = ExportMessages.ActionPermissionMigraton + rolemember;
            UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

            string iden = string.Empty;
            // The returned string is either a sentinel equal to the user or group type constant,
            // or a destination ID or name; the two sentinels are handled below as "not found" and
            // "type mismatch".
            string destinationUserIDorName = _destinationList.getSourceToDestinationUserIDandEmail().getUserNameOrUserID(rolemember, UserIDQueryType.GroupView, ref iden);

            // Both sentinel cases set result code 2 and return before any server call, so no role
            // assignment is touched for this member.
            if (destinationUserIDorName == ExportStrings.userType)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ADAMessages.AD, AutoMessages.PermissionAssignUser,
                    new object[] { rolemember, AutoMessages.DestUserGrpNotExist });
                _actionResult = 2;
                _actionStatus = string.Format(ExportMessages.PermissionAssignNotExistUser, rolemember);
                TrackImportProcess();
                return;
            }
            else if (destinationUserIDorName == ExportStrings.groupType)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ADAMessages.AD, AutoMessages.PermissionAssignUser,
                    new object[] { rolemember, AutoMessages.DestUserGrpMisMatched });
                _actionResult = 2;
                _actionStatus = string.Format(ExportMessages.PermissionAssignMisMatchUserGroup, rolemember);
                TrackImportProcess();
                return;
            }


            // destinationUserIDorName is tried as a numeric site-group ID. A non-numeric value
            // makes int.Parse throw and a missing group makes ExecuteQuery throw; both leave group
            // null, so the member falls back to being resolved as a user.
            Group group = null;
            User user = null;
            try
            {
                group = context.Web.SiteGroups.GetById(int.Parse(destinationUserIDorName));

                context.Load(group);
                context.ExecuteQuery();
            }
            catch (Exception)
            {
                group = null;
            }

            if (group == null)
            {
                // EnsureUser is only queued here; it reaches the server with the next
                // ExecuteQuery, which is in the Overwrite or Ignore block or in the final
                // RoleAssignments.Add.
                user = context.Web.EnsureUser(rolemember);
            }

            // Overwrite clears every existing binding of this principal on the list before new
            // ones are added below; any failure in this step is only logged, and the code goes on
            // to add the new bindings.
            if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
            {
                try
                {
                    if (group != null)
                    {
                        RoleAssignment roassign = list.RoleAssignments.GetByPrincipal(group);
                        roassign.RoleDefinitionBindings.RemoveAll();
                        roassign.Update();
                        context.ExecuteQuery();
                    }
                    else if (user != null)
                    {
                        RoleAssignment roassign = list.RoleAssignments.GetByPrincipal(user);
                        roassign.RoleDefinitionBindings.RemoveAll();
                        roassign.Update();
                        context.ExecuteQuery();
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ADMessages.AD, AutoMessages.RBFRemoving, ex.Message);
                }
            }
            else if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Ignore)
            {
                // Ignore keeps an existing assignment: when loading the principal's bindings
                // succeeds, the method returns without changing anything. Only a failed load,
                // which is logged, lets execution reach the binding code below.
                RoleAssignment roassign = null;
                try
                {
                    if (group != null)
                    {
                        roassign = list.RoleAssignments.GetByPrincipal(group);
                        context.Load(roassign, ras => ras.RoleDefinitionBindings);
                        context.ExecuteQuery();
                    }
                    else if (user != null)
                    {
                        roassign = list.RoleAssignments.GetByPrincipal(user);
                        context.Load(roassign, ras => ras.RoleDefinitionBindings);
                        context.ExecuteQuery();
                    }
                    return;
                }
                catch (Exception ex)
                {
                    roassign = null;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ADMessages.AD, AutoMessages.RBFRemoving, ex.Message);
                }
            }

            // Collects every destination role to bind; one assignment holding all of them is added
            // after the loop.
            RoleDefinitionBindingCollection roleDBC = new RoleDefinitionBindingCollection(context);


            // isDiff is reset for each source role and marks whether the mapping added anything
            // for it. isTrue stays true until at least one binding is added across all roles, and
            // it decides between adding the assignment and only logging.
            bool isDiff = false;
            bool isTrue = true;
            foreach (RoleDefinition roledef in roleAssignment.RoleDefinitionBindings)
            {
                isDiff = false;
                string roleName = roledef.Name;

                // If the first mapping entry's Source equals the everyone constant, its
                // destinations are applied to every source role regardless of name. Otherwise each
                // entry whose comma-separated Source list contains the role name
                // (case-insensitive) contributes all of its destinations. Splitting does not trim,
                // so a space after a comma stays part of the name.
                if (_permissionMappingSettings.PermissionsMapping.PermissionsList.Count > 0)
                {
                    MappingPermissions permission = _permissionMappingSettings.PermissionsMapping.PermissionsList[0];

                    if (string.Equals(permission.Source, ExportStrings.everyone, StringComparison.InvariantCultureIgnoreCase))
                    {
                        foreach (string destinationRoleName in permission.Destination.Split(new char[] { ',' }))
                        {
                            // A destination role is bound only if it exists (or is created now)
                            // and isHttpSafe() returns false; roles failing either test are
                            // skipped without a log entry.
                            if (_destinationWeb.getCSRoleManager().getRoleName(destinationRoleName) != null)
                            {
                                if (_destinationWeb.getCSRoleManager().getRoleName(destinationRoleName).isHttpSafe() == false)
                                {
                                    isDiff = true;
                                    roleDBC.Add(context.Web.RoleDefinitions.GetByName(destinationRoleName));
                                    isTrue = false;
                                }

                            }
                            else
                            {
                                // TryCreateUnAvailableRole resets the destination role manager, so
                                // the following getRoleName call sees the role just created.
                                if (TryCreateUnAvailableRole(destinationRoleName) == true
                                    && _destinationWeb.getCSRoleManager().getRoleName(destinationRoleName).isHttpSafe() == false)
                                {
                                    isDiff = true;
                                    roleDBC.Add(context.Web.RoleDefinitions.GetByName(destinationRoleName));
                                    isTrue = false;
                                }
                            }
                        }
                    }
                    else
                    {
                        foreach (MappingPermissions permissionInPermissions in _permissionMappingSettings.PermissionsMapping.PermissionsList)
                        {
                            foreach (string sourceRoleName in permissionInPermissions.Source.Split(new char[] { ',' }))
                            {
                                // Example: an entry with Source "Contribute,Edit" and Destination
                                // "Read,Design" matches a source role named "edit", so Read and
                                // Design are each added if present on the destination and not
                                // http-safe.
                                if (string.Equals(sourceRoleName, roleName, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    foreach (string destinationRoleName in permissionInPermissions.Destination.Split(new char[] { ',' }))
                                    {
                                        if (_destinationWeb.getCSRoleManager().getRoleName(destinationRoleName) != null)
                                        {
                                            if (_destinationWeb.getCSRoleManager().getRoleName(destinationRoleName).isHttpSafe() == false)
                                            {
                                                isDiff = true;
                                                roleDBC.Add(context.Web.RoleDefinitions.GetByName(destinationRoleName));
                                                isTrue = false;
                                            }
                                        }
                                        else
                                        {
                                            if (TryCreateUnAvailableRole(destinationRoleName) == true
                                                 && _destinationWeb.getCSRoleManager().getRoleName(destinationRoleName).isHttpSafe() == false)
                                            {
                                                isDiff = true;
                                                roleDBC.Add(context.Web.RoleDefinitions.GetByName(destinationRoleName));
                                                isTrue = false;
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                // When no mapping added a role for this source role, the role with the same name
                // is bound under the same existence and isHttpSafe rules. Example: with the
                // mapping above, a source role "Full Control" matches nothing and is bound as
                // "Full Control".
                if (isDiff == false)
                {
                    if (_destinationWeb.getCSRoleManager().getRoleName(roleName) != null)
                    {
                        if (_destinationWeb.getCSRoleManager().getRoleName(roleName).isHttpSafe() == false)
                        {
                            roleDBC.Add(context.Web.RoleDefinitions.GetByName(roleName));
                            isDiff = false;
                            isTrue = false;
                        }
                    }
                    else
                    {
                        if (TryCreateUnAvailableRole(roleName) == true && _destinationWeb.getCSRoleManager().getRoleName(roleName).isHttpSafe() == false)
                        {
                            roleDBC.Add(context.Web.RoleDefinitions.GetByName(roleName));
                            isDiff = false;
                            isTrue = false;
                        }
                    }
                }
            }//role definition

            // When at least one binding was collected, the assignment goes to the group if one was
            // resolved, otherwise to the user from EnsureUser. Failures set result code -5 and are
            // reported through TrackImportProcess; success reports nothing here.
            if (isTrue == false)
            {
                if (group != null)
                {
                    try
                    {
                        list.RoleAssignments.Add(group, roleDBC);
                        context.ExecuteQuery();
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ADAMessages.AD, AutoMessages.SPGroupPermissionAssignment, ex.Message);
                        _actionRemarks = ex.Message;
                        _actionResult = -5;
                        _actionStatus = string.Format(ExportMessages.SPGroupPermissionAssignmentFailed, rolemember);
                        TrackImportProcess();
                    }
                }
                else
                {
                    try
                    {
                        list.RoleAssignments.Add(user, roleDBC);
                        context.ExecuteQuery();
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ADAMessages.AD, AutoMessages.SPUserPermissionAssignment, ex.Message);
                        _actionRemarks = ex.Message;
                        _actionResult = -5;
                        _actionStatus = string.Format(ExportMessages.SPGroupPermissionAssignmentFailed, rolemember);
                        TrackImportProcess();
                    }
                }

            }
            else
            {
                // No role passed the checks, so only a log entry is written, and this member's
                // list permissions stay as the Overwrite/Ignore step left them.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    ADAMessages.AD, AutoMessages.NotExistInDestinationNotCreated,
                    new object[] { rolemember, AutoMessages.PermissionIsHttpSafe });
            }

        }//Assign2010ListPermissionCSOM

        /// <summary>
        /// Try to create unavailable user group
        /// </summary>
        /// <param name="member"></param>
        /// <param name="err"></param>
        /// <returns></returns>
        private bool TryCreateUnAvailableGroup(string member, ref string err)
        {
            // Defaults to true, so a member that is not a source group, or a group the settings
            // leave alone, counts as success; only CreateUserGroup or UpdateGroup can make it
            // false.
            bool isTrue = true;
            err = string.Empty;
            try
            {
                string msg = string.Empty;
                // _groupIds is replaced on every call, so it only holds entries added during this
                // call.
                _groupIds = new Dictionary<SourceGroup, string>();
                bool containsGroup = false;

                // isUnique is true when the list has no unique role assignments or the settings
                // ask to migrate permissions as inherited; it is handed to the create and update
                // helpers.
                bool isUnique = !_listHasUniqueRole
                    || _taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance == SPPermissionSettings.ListInheritanceOption.Inherit;

                // The group exists in the source but is missing on the destination, so it is
                // created from the source group through the destination group manager.
                if (_sourceList.getCSGroupManager().getGroup(member, true) != null
                    && _destinationList.getCSGroupManager().getGroup(member, true) == null)
                {
                    isTrue = CreateUserGroup(_sourceList.getCSGroupManager().getGroup(member, true),
                        _destinationList.getCSGroupManager(), isUnique, ref err);
                }
                else if (_sourceList.getCSGroupManager().getGroup(member, true) != null
                    && _destinationList.getCSGroupManager().getGroup(member, true) != null)
                {
                    SourceGroup sourceGroup = _sourceList.getCSGroupManager().getGroup(member, true);
                    SourceGroup destGroup = _destinationList.getCSGroupManager().getGroup(member, true);
                    // The group is present on both sides. Ignore calls UpdateGroup with false as
                    // its fifth argument, Overwrite calls UpdateUserGroups, and any other option
                    // returns true without changes.
                    if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable ==
                        SPPermissionSettings.updateObjectsOption.Ignore)
                    {
                        isTrue = UpdateGroup(sourceGroup,
                            destGroup, _destinationList.getCSGroupManager(), isUnique, false, ref err);
                    }
                    else if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable ==
                        SPPermissionSettings.updateObjectsOption.Overwrite)
                    {

                        // A source group whose ID is already recorded in
                        // _xplicaCreatedGroupCollection with the same metadata value (exact,
                        // culture-invariant comparison) is not updated again.
                        if (_xplicaCreatedGroupCollection.ContainsKey(sourceGroup.getUserID().ToString()) &&
                            string.Equals(_xplicaCreatedGroupCollection[sourceGroup.getUserID().ToString()],
                            sourceGroup.getMetaDataValue(), StringComparison.InvariantCulture))
                        {
                            return true;
                        }

                        UpdateUserGroups(isUnique, sourceGroup, destGroup);
                    }
                    else//ignore
                    {
                        return true;
                    }
                }
                //group may contain child group
                if (_groupIds.Count > 0 & containsGroup == true)
                {
                    foreach (KeyValuePair<SourceGroup, string> kp in _groupIds)
                    {
                        if (_destinationList.getCSGroupManager().getGroup(kp.Value, true) != null)
                        {
                            if (_destinationList.getCSGroupManager().addMember(kp.Key.getMetaDataValue(),
                                kp.Value, UserIDQueryType.GroupView, kp.Key.getUserType(), ref msg) == false)
                            {
                                _actionSourceItemName = kp.Key.getMetaDataValue();
                                _actionDestinationItemName = kp.Key.getMetaDataValue();
                                _actionResult = -5;
                                _actionStatus = ADAMessages.unable_to_add_user_to_group + kp.Key.getMetaDataValue() +
                                    ADAMessages.to + kp.Value + ExportMessages.withReason + msg;

                                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                                    ADMessages.xplicaListDocXPlicaAdmin,
                                    ADAMessages.BottomMostRootLevel,
                                    _actionStatus);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Exceptions are only logged. The method then returns isTrue as it stood, which is
                // still true if the throw came from inside CreateUserGroup or UpdateGroup before
                // they returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ADMessages.xplicaListDocXPlicaAdmin, ADMessages.CreateUnAvailableGroup, ex.Message);
            }
            return isTrue;
        }//TryCreateUnAvailableGroup

        /// <summary>
        /// Try to create unavailable role
        /// </summary>
        /// <param name="roleName"></param>
        /// <returns></returns>
        private bool TryCreateUnAvailableRole(string roleName)
        {
            // Returns true only when role migration is enabled and CreateRole completes without
            // throwing; with migration off it returns false and nothing is created.
            bool isTrue = false;

            if (_taskSettings.PermissionSettings.migrateRoles ==
                SPPermissionSettings.PermissionOption.Migrate)
            {
                try
                {
                    // CreateRole receives the source web's role with the requested name.
                    SourceRole role = _sourceWeb.getCSRoleManager().getRoleName(roleName);
                    CreateRole(role);
                    isTrue = true;
                }
                catch (Exception ex)
                {
                    isTrue = false;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ADMessages.xplicaListDocXPlicaAdmin, ADMessages.CreateUnAvailableRole, ex.Message);
                }
                finally
                {
                    // The destination role manager is reset in every outcome, so later getRoleName
                    // lookups reflect the destination's current roles.
                    // Assign2010ListPermissionCSOM relies on this right after calling this method.
                    _destinationWeb.resetRoleManager();
                }
            }
            return isTrue;
        }//TryCreateUnAvailableRole

        /// <summary>
        /// Applies the same mapping rules as Assign2010ListPermissionCSOM to one source role
        /// without contacting the server. roleNames receives every mapped destination name. The
        /// return value is the destination role looked up for the last such name; it is null if
        /// that last name is unknown on the destination or if no mapping applies.
        /// </summary>
        private SourceRole GetMappedRole(SourceRole roleDef, out List<string> roleNames)
        {
            SourceRole destRoleDef = null;
            roleNames = new List<string>();
            if (_permissionMappingSettings != null && _permissionMappingSettings.PermissionsMapping.PermissionsList.Count > 0)
            {
                List<MappingPermissions> permissionsList = _permissionMappingSettings.PermissionsMapping.PermissionsList;
                MappingPermissions permission = _permissionMappingSettings.PermissionsMapping.PermissionsList[0];
                // In the everyone case roleDef is not consulted, so every source role maps to the
                // first entry's destinations. Example: Destination "Read,Contribute" yields
                // roleNames [Read, Contribute] and returns the Contribute role.
                if (string.Equals(permission.Source, ExportStrings.everyone, StringComparison.InvariantCultureIgnoreCase))
                {
                    foreach (string destinationRoleName in permission.Destination.Split(new char[] { ',' }))
                    {
                        roleNames.Add(destinationRoleName);
                        destRoleDef = _destinationWeb.getCSRoleManager().getRoleName(destinationRoleName);
                    }
                }
                else
                {
                    // Entries are scanned in order and several can match, so roleNames may collect
                    // names from more than one entry, repeats included.
                    foreach (MappingPermissions permissionInPermissions in permissionsList)
                    {
                        foreach (string sourceRoleName in permissionInPermissions.Source.Split(new char[] { ',' }))
                        {
                            if (string.Equals(roleDef.getMetaDataValue(), sourceRoleName, StringComparison.InvariantCultureIgnoreCase))
                            {
                                foreach (string destinationRoleName in permissionInPermissions.Destination.Split(new char[] { ',' }))
                                {
                                    roleNames.Add(destinationRoleName);
                                    destRoleDef = _destinationWeb.getCSRoleManager().getRoleName(destinationRoleName);
                                }
                            }
                        }
                    }
                }
            }
            return destRoleDef;
        }//GetMappedRole

        /// <summary>
        /// While the source item's ID is greater than the target's, a new item is created in
        /// destinationFolder and imported, and the loop checks again against that new item.
        /// Example: with source ID 7 and target ID 5, the loop runs until a created target reports
        /// an ID of 7 or more. The returned value is result from the last UpdateMetadataValues
        /// call, or the passed-in result if no pass got that far.
        /// </summary>
        private bool RetainItemID(SourceListItem sourceItem, SourceFolder destinationFolder, string absoluteSourceFilePath, bool isFolderItem, bool hasUnique,
                ref SourceListItem targetItem, bool result, ref string errorMessage, ref bool isImportFailed)
        {
            try
            {
                // The loop ends as soon as the target ID is equal to or above the source ID.
                while (sourceItem.getUserID() != targetItem.getUserID() && sourceItem.getUserID() > targetItem.getUserID())
                {
                    errorMessage = string.Empty;
                    // isImportFailed is set at the start of each pass and cleared only when
                    // BeginListItemImport succeeds, so the caller sees a failure if a pass stops
                    // early.
                    isImportFailed = true;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ADMessages.xplicaListDocXPlicaAdmin, AutoMessages.SourceUserIdGreater, new object[]
                    {
                    });

                    // A target flagged for deletion has its status reset and is replaced. Any
                    // other target cannot be replaced, so the method logs and returns result
                    // unchanged, with isImportFailed still true.
                    if (targetItem.needToDelete())
                    {
                        targetItem.ResetStatus();
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ADMessages.xplicaListDocXPlicaAdmin, AutoMessages.ItemResettoInitial, new object[]
                        {
                        });
                    }
                    else
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ADMessages.xplicaListDocXPlicaAdmin, AutoMessages.ItemResetNeeded, new object[]
                        {
                        });
                        return result;
                    }

                    {
                        targetItem = destinationFolder.createItem();
                    }

                    // The new item goes through the prepare-then-begin sequence. If preparation
                    // fails, _isItemImportFailed is set and the loop re-tests the IDs against this
                    // new item.
                    if (PrepareListItemImport(targetItem, absoluteSourceFilePath, 1) == true)
                    {
                        if (BeginListItemImport(targetItem, 1) == true)
                        {
                            isImportFailed = false;
                            string targetCheckOutBy = string.Empty;
                            string targetCheckInComment = string.Empty;

                            // Folders get the folder FSObjType; files get a fixed placeholder name
                            // so the item can be validated without file content.
                            if (isFolderItem == true)
                            {
                                SetFSObjType(targetItem, ExportStrings.fsObjTypeFolder);
                            }
                            else
                            {
                                targetItem.setFileName(ExportStrings.FileNameComment);// To validate the item without content
                            }

                            // For a discussion board destination, the FSObjType helper is called
                            // again with the document content type value.
                            if (_destinationList.getListTemplate() == DiscussionBoardListTemplate)
                            {
                                SetFSObjType(targetItem, ExportStrings.ContentTypeDocument);
                            }

                            // Metadata is copied from the source item onto the new target. The
                            // check-out and check-in outputs are not used here, and errorMessage
                            // carries any failure text to the caller.
                            result = UpdateMetadataValues(targetItem, sourceItem, absoluteSourceFilePath, hasUnique,
                            true, out targetCheckOutBy, out targetCheckInComment, out errorMessage);

                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ADMessages.xplicaListDocXPlicaAdmin, AutoMessages.ItemResetSuccess, new object[]
                            {
                            });


                        }
                    }
                    else
                    {
                        _isItemImportFailed = true;
                    }

                }
            }
            catch (Exception ex)
            {
                // An exception ends the loop and is logged; the method then returns whatever
                // result held at that point.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ADMessages.xplicaListDocXPlicaAdmin, ADMessages.RetainItemID, ex.Message);
            }
            return result;
        }//RetainItemID

        #endregion

    }//END CLASS DEFINITION TaskRunnerCore
}
