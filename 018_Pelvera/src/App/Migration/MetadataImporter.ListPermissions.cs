/*
 * Migrates SharePoint role definitions and list-level role assignments from a source list to a
 * target list, inside the TaskRunnerCore partial class. MigrateItemPermissions creates or merges
 * one role definition on the destination. Which it does depends on whether mapped role names exist
 * and on the migrateRolesIfAvailable option; it then sets status and reason fields and calls
 * AddMigrationHistory. MigrateListPermissions chooses a path from the server version families of
 * both farms: a CSOM target fed by a paged web service, by a callback-driven reader or by an
 * in-memory role list, or a pre-CSOM target updated through ViewUpdater. Both methods share
 * instance fields such as targetTitle, sourceTitle, logMessage, isList, currentPassStatus and
 * currentPassReason, and both end in a catch that only logs the exception message.
 */
using System;
using System.Collections.Generic;
using System.Xml;

using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica;
using Pelvera.XPlica.Client;
using Microsoft.SharePoint.Client;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.Windows.Application;
using AuthModels;
using Logging;
using RoleModels;
using App.Migration;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        #region Method for ListRoles
        /// <summary>
        /// Used to migrate roles.
        /// </summary>
        /// <param name="sourceRole"></param>
        /// <param name="targetRole"></param>
        private void MigrateItemPermissions(PermissionEntry sourceRole, PermissionEntry targetRole)
        {
            try
            {
                // Role-creation calls may write failure text into this string through ref. After
                // the branches, any value other than String.Empty marks the run as failed, so it
                // must start empty.
                string errRoleRelatedOperations = String.Empty;
                // pass is set only on the DontOverwrite path and coExists only when mapped role
                // names were found; together they choose which success reason is recorded further
                // down.
                bool pass = false;
                bool coExists = false;

                // These values go into shared instance fields rather than locals; targetTitle is
                // rebuilt below when mapped roles exist.
                sourceSiteUrl = ItemLookup.GetServerUrl();
                targetTitle = targetRole.GetRoleName();
                sourceTitle = sourceRole.GetRoleName();

                List<string> coExistingRoles = new List<string>();

                // FindMappedRoles must assign its out list, so the list built just above is
                // replaced. A non-empty result means the source role maps to one or more other
                // role names on the destination.
                FindMappedRoles(sourceRole, out coExistingRoles);

                if (coExistingRoles.Count > 0)
                {
                    coExists = true;
                    // Each mapped name is created as its own role carrying the source role's
                    // description and base permissions; the DontOverwrite/Overwrite option is not
                    // consulted on this path.
                    foreach (string key in coExistingRoles)
                    {
                        ItemLookup.GetRoles().CreateRole(key, sourceRole.GetDescription(), sourceRole.GetBasePermissions(), ref errRoleRelatedOperations);
                    }
                }
                else
                {
                    //Step 2: if 'migrate role if available' option is checked then migrate role with basePermissions
                    if (ExportConfig.PermissionSettings.migrateRolesIfAvailable == SPPermissionSettings.updateObjectsOption.DontOverwrite)
                    {
                        // DontOverwrite keeps the destination role and only adds rights it lacks,
                        // so the outcome is the union of source and target permissions.
                        logMessage = UpdateRoleOption.DontOverwrite + targetRole.GetRoleName();

                        LogActionTakenForRole();

                        // The CSOM permission object is used only when both the connection
                        // settings and ItemLookup report a version family at or above SP2010CSOM;
                        // otherwise the older SPBasePermission flags are merged with a bitwise OR.
                        if (ConnectionSettings.GetServerVersion().GetVersionFamily() >= SPVersionFamily.SP2010CSOM && ItemLookup.GetServerVersion().GetVersionFamily() >= SPVersionFamily.SP2010CSOM)
                        {
                            // Walking every PermissionKind name and parsing it back visits each
                            // enum member. A kind is set only when the source has it and the
                            // target lacks it, so this loop never clears a target right.
                            string[] roles = Enum.GetNames(typeof(PermissionKind));
                            Microsoft.SharePoint.Client.BasePermissions sourceBasePermission = sourceRole.GetBasePermissionsCSOM();
                            Microsoft.SharePoint.Client.BasePermissions targetBasePermission = targetRole.GetBasePermissionsCSOM();
                            foreach (string role in roles)
                            {
                                PermissionKind rType = (PermissionKind)Enum.Parse(typeof(PermissionKind), role);
                                if (sourceBasePermission.Has(rType) && !targetBasePermission.Has(rType))
                                {
                                    targetRole.GetBasePermissionsCSOM().Set(rType);
                                }
                            }

                            // targetRole is passed after the Set calls above have run on its CSOM
                            // permissions; any failure text comes back in
                            // errRoleRelatedOperations.
                            ItemLookup.GetRoles().CreateRole(targetRole, ref errRoleRelatedOperations);

                        }
                        else
                        {
                            // The target value is written as text and parsed case-insensitively as
                            // SPBasePermission, then ORed with the source flags. For example,
                            // source A|B and target A|C give A|B|C.
                            SPBasePermission sourceRoleBasePermission = sourceRole.GetBasePermissions() | (SPBasePermission)Enum.Parse(typeof(SPBasePermission), targetRole.GetBasePermissions().ToString(), true);

                            // The definition keeps the target's name but takes the source's
                            // description together with the merged flags.
                            ItemLookup.GetRoles().CreateRoleDefinition(targetRole.GetRoleName(), sourceRole.GetDescription(), sourceRoleBasePermission, ref errRoleRelatedOperations);
                        }

                        // Selects strRoleMigratedSucceedMessage later, unless an error string came
                        // back from the create call.
                        pass = true;

                    }

                    else if (ExportConfig.PermissionSettings.migrateRolesIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                    {
                        // Overwrite replaces the destination role with the source definition, but
                        // only when CheckForDefaultRole accepts the target name; otherwise only a
                        // warning is written to the history log.
                        if (CheckForDefaultRole(targetRole.GetRoleName()))
                        {
                            logMessage = UpdateRoleOption.Overwrite + targetRole.GetRoleName();

                            LogActionTakenForRole();

                            // Same version test as on the DontOverwrite path: CSOM sends the whole
                            // source role, while the older call sends its name, description and
                            // base permissions.
                            if (ConnectionSettings.GetServerVersion().GetVersionFamily() >= SPVersionFamily.SP2010CSOM && ItemLookup.GetServerVersion().GetVersionFamily() >= SPVersionFamily.SP2010CSOM)
                            {
                                ItemLookup.GetRoles().CreateRole(sourceRole, ref errRoleRelatedOperations);
                            }
                            else
                            {
                                ItemLookup.GetRoles().CreateRoleDefinition(sourceRole.GetRoleName(), sourceRole.GetDescription(), sourceRole.GetBasePermissions(), ref errRoleRelatedOperations);
                            }
                        }
                        //Log warning history about the roles which are not migrated.
                        else
                        {
                            // This branch writes no error string, so the run still ends with
                            // status 1 and the overwrite reason.
                            ExportLogger.GetInstance().WriteToLog(Strings.LogFileName(), Strings.LogHistoryCategory(), "The role definition named " + targetRole.GetRoleName() + " could not be migrated or updated as it doesn't exist in the destination list.");
                        }

                    }

                }
                // Any value other than empty counts as failure, including null written by a
                // callee. The ?? below turns such a null into an empty reason.
                if (errRoleRelatedOperations != string.Empty)
                {
                    ExportLogger.GetInstance().WriteToLog(Strings.LogFileName(), Strings.LogHistoryCategory(), errRoleRelatedOperations);
                    currentPassStatus = 5;
                    currentPassReason = errRoleRelatedOperations ?? "";
                }
                else
                {
                    currentPassStatus = 1;
                    if (coExists)
                    {
                        currentPassReason = ActionTaken();
                        targetTitle = string.Empty;

                        // Mapped role names are joined into targetTitle. For example, ["Edit",
                        // "Review"] becomes "Edit;Review;" and then "Edit;Review" once the
                        // trailing semicolon is trimmed.
                        foreach (String roleName in coExistingRoles)
                        {
                            targetTitle += roleName + ';';
                        }

                        targetTitle = targetTitle.Trim().TrimEnd(';');
                    }
                    else if (pass)
                    {
                        currentPassReason = LocalizedMessage.GetLocalizedString("strRoleMigratedSucceedMessage");
                    }
                    else
                    {
                        // Reached on the Overwrite path, including the warning-only case, and for
                        // any other migrateRolesIfAvailable value, because none of these sets pass
                        // or coExists.
                        currentPassReason = LocalizedMessage.GetLocalizedString("strRoleMigratedOverwriteMessage");
                    }
                }
                // Runs once on every path that does not throw, after status, reason and titles
                // have been settled.
                AddMigrationHistory();
            }
            catch (Exception ex)
            {
                // An exception skips AddMigrationHistory, so the failure leaves only this log
                // entry carrying the exception message.
                ExportLogger.GetInstance().WriteToLog(Strings.LogFileName(), Strings.LogErrorCategory(), ex.Message);
            }
        }
        #endregion

        #region Method for ListPermissions

        /// <summary>
        /// Used to migrate Permission.
        /// </summary>
        private void MigrateListPermissions()
        {
            try
            {
                // The start marker goes to the permission log file, while the outer catch writes
                // to the general log file.
                ExportLogger.GetInstance().WriteToLog(Strings.PermissionLogFileName(), Strings.LogMethodsCategory(), Strings.LogMethodStart());

                targetTitle = targetList.GetListName();
                sourceTitle = sourceList.GetListName();

                // && binds tighter than ||, so this reads CreateRootFolder && (isList ||
                // !stopInheritFlag). With CreateRootFolder on, nothing is migrated unless isList
                // is false and the target list has its stop-inherit flag set.
                if (ExportConfig.FolderOptions.CreateRootFolder && isList || ExportConfig.FolderOptions.CreateRootFolder && !targetList.GetStopInheritRoleFlag())
                    return;

                // The target farm's version picks the API: CSOM for SP2010CSOM and above,
                // otherwise the web-service path at the bottom. Inside the CSOM branch, the source
                // version picks one of three ways of reading assignments.
                if (targetList.GetFarm().GetServerVersion().GetVersionFamily() >= SPVersionFamily.SP2010CSOM)
                {

                    // The client context is disposed when this block ends, including on the early
                    // returns inside it.
                    using (ClientContext context = ClientContextFactory2.GetNewClientContext(targetList.GetFarm().GetServerUrl()))
                    {
                        // A MOSS source is read through the paged role-assignment web service.
                        // Assignments are applied only when isList is set; otherwise the method
                        // ends here.
                        if (sourceList.GetFarm().GetServerVersion().GetVersionFamily() == SPVersionFamily.MOSS && sourceRoleAssignmentWS != null)
                        {
                            int itemIndex = 0;
                            bool moreData = true;
                            Microsoft.SharePoint.Client.List tagetListOfCSOM = context.Web.Lists.GetByTitle(targetList.GetListName());
                            // BreakRoleInheritance(false, false) copies no parent assignments and
                            // leaves child scopes as they are. Like other CSOM calls, it is only
                            // queued until the context next runs ExecuteQuery.
                            if (isList)
                                tagetListOfCSOM.BreakRoleInheritance(false, false);
                            else
                                return;

                            #region stopInheritMigrate
                            // Each call returns one page of assignments and updates itemIndex and
                            // moreData by ref; the loop repeats while moreData is false.
                            do
                            {
                                //Get ListRoleAssignments of source Item.

                                Pelvera.XPlica.Exporting.XPlicaListManagement12.RoleAssignment[] roleInfosOfSourceList = sourceRoleAssignmentWS.GetListRoleAssignments(sourceList.GetListId(), ref itemIndex, ref moreData);
                                if (roleInfosOfSourceList != null)
                                {
                                    foreach (Pelvera.XPlica.Exporting.XPlicaListManagement12.RoleAssignment rAssignment in roleInfosOfSourceList)
                                    {
                                        // itemIndex counts every entry returned, null ones
                                        // included, and is passed back on the next call.
                                        itemIndex = itemIndex + 1;
                                        if (rAssignment != null)
                                        {
                                            ApplyListRoleAssignment(rAssignment, context, tagetListOfCSOM);
                                            // When ErrorFlag is false after an assignment,
                                            // moreData is forced true and the foreach is left.
                                            // This also ends the do loop, because it repeats only
                                            // while moreData is false.
                                            if (ErrorFlag == false)
                                            {
                                                moreData = true;
                                                break;
                                            }
                                        } //if rAssignment != null
                                    } //foreach rAssignment in roleInfosOfSourceList
                                } //if roleInfosOfSourceList != null
                            } // do ends
                            while (moreData == false);
                            #endregion
                        }
                        else if (sourceList.GetFarm().GetServerVersion().GetVersionFamily() >= SPVersionFamily.SP2010CSOM)
                        {
                            Microsoft.SharePoint.Client.List tagetListOfCSOM = context.Web.Lists.GetByTitle(targetList.GetListName());
                            // Inheritance is broken when the option is BreakInheritance, or when
                            // it is AsInSource and the source list has stopped inheriting.
                            // Otherwise the target is reset to inherit and the method returns.
                            if ((ExportConfig.PermissionSettings.migratePermissionsRegardLessOfInheritance == SPPermissionSettings.ListInheritanceOption.AsInSource && sourceList.GetStopInheritRoleFlag()) || ExportConfig.PermissionSettings.migratePermissionsRegardLessOfInheritance == SPPermissionSettings.ListInheritanceOption.BreakInheritance)
                            {

                                tagetListOfCSOM.BreakRoleInheritance(false, false);
                            }
                            else
                            {
                                try
                                {
                                    // The reset is sent at once with ExecuteQuery so the return
                                    // can follow. If it throws, the error is logged and execution
                                    // falls through to the assignment copy below, without
                                    // inheritance having been broken.
                                    tagetListOfCSOM.ResetRoleInheritance();
                                    context.ExecuteQuery();
                                    return;
                                }
                                catch (Exception e)
                                {
                                    ExportLogger.GetInstance().WriteToLog(Strings.PermissionLogFileName(), Strings.ResetInheritanceErrorCategory(), e.Message);
                                }
                            }
                            // BreakInheritanceCallback holds this runner, the shared context and
                            // the target list, and is handed to the source list's assignment
                            // reader. Any queued BreakRoleInheritance reaches the server only when
                            // that context next executes a query.
                            BreakInheritanceCallback MigrationManager = new BreakInheritanceCallback(this, context, tagetListOfCSOM);
                            sourceList.BeginRoleAssignmentsReadingForMigrate(MigrationManager);
                        }

                        else if (sourceList.GetFarm().GetServerVersion().GetVersionFamily() == SPVersionFamily.SP2010)
                        {
                            // This path works from the role list already held by sourceList; a
                            // null list skips the branch and leaves the target's inheritance
                            // unchanged.
                            if (sourceList.GetRoles() != null)
                            {
                                Microsoft.SharePoint.Client.List tagetListOfCSOM = context.Web.Lists.GetByTitle(targetList.GetListName());
                                // Same inheritance decision as the CSOM-source branch; a
                                // successful reset returns before any role is copied.
                                if ((ExportConfig.PermissionSettings.migratePermissionsRegardLessOfInheritance == SPPermissionSettings.ListInheritanceOption.AsInSource && sourceList.GetStopInheritRoleFlag()) || ExportConfig.PermissionSettings.migratePermissionsRegardLessOfInheritance == SPPermissionSettings.ListInheritanceOption.BreakInheritance)
                                {
                                    tagetListOfCSOM.BreakRoleInheritance(false, false);
                                }
                                else
                                {
                                    try
                                    {
                                        tagetListOfCSOM.ResetRoleInheritance();
                                        context.ExecuteQuery();
                                        return;
                                    }
                                    catch (Exception e)
                                    {
                                        ExportLogger.GetInstance().WriteToLog(Strings.PermissionLogFileName(), Strings.ResetListInheritanceErrorCategory(), e.Message);
                                    }
                                }
                                // Each source role is applied member by member. A member that
                                // cannot be placed is recorded in the history, and the loop moves
                                // on to the next member.
                                foreach (PermissionEntry sourceRole in sourceList.GetRoles())
                                {
                                    // These are declared per role, not per member, so a member's
                                    // resolution can begin from the values the previous member of
                                    // the same role left behind.
                                    string mappedLoginName = string.Empty;
                                    string mappedUserType = LocalizedMessage.GetLocalizedString("strConst1");
                                    string ruleName = string.Empty;
                                    string loginName = string.Empty;
                                    foreach (PrincipalMember member in sourceRole.GetMembers())
                                    {
                                        loginName = member.GetLoginName();
                                        // Mapping is tried in order: ResolveMappedUser, then
                                        // ResolveListedUser, each saving a rule record when it
                                        // succeeds. If both fail, ResolveDefaultUser runs with any
                                        // ruleName the first call returned.
                                        if (ResolveMappedUser(loginName, true, ref mappedLoginName, ref mappedUserType, ref ruleName))
                                        {
                                            SaveRuleRecord(loginName, mappedLoginName);
                                        }
                                        else if (ResolveListedUser(loginName, ref mappedLoginName, ref mappedUserType))
                                        {
                                            SaveRuleRecord(loginName, mappedLoginName);
                                        }
                                        else
                                        {
                                            ResolveDefaultUser(ruleName, loginName, ref mappedLoginName, ref mappedUserType);
                                        }
                                        // The mapped login replaces the source login only when
                                        // mappedUserType ends up different from both the strConst1
                                        // and the strConst2 resource strings.
                                        if (mappedUserType != LocalizedMessage.GetLocalizedString("strConst1") && mappedUserType != LocalizedMessage.GetLocalizedString("strConst2"))
                                        {
                                            loginName = mappedLoginName;
                                        }
                                        logMessage = LocalizedMessage.GetLocalizedString("strMigratingMessage") + loginName;
                                        LogActionTakenForRole();
                                        string msg = string.Empty;
                                        // GetUserId runs against the target farm; sourceLoginName
                                        // holds its result. The strConst1 and strConst2 resource
                                        // strings are handled as the not-in-site-users and
                                        // not-in-groups cases below.
                                        string sourceLoginName = targetList.GetFarm().GetUserId(loginName, RequestManagement.UserIDQueryType.LoginName, ref msg);
                                        if (sourceLoginName == LocalizedMessage.GetLocalizedString("strConst1"))
                                        {
                                            ExportLogger.GetInstance().WriteToLog(Strings.PermissionLogFileName(), Strings.LogMethodsCategory(), loginName, " could not be migrated as it is not available in the site users of destination site.");
                                            // A missing principal gets status 2 and its own
                                            // history entry, and no role is assigned for it.
                                            currentPassStatus = 2;
                                            currentPassReason = string.Format(LocalizedMessage.GetLocalizedString("strMigrateUnsuccessReason"), loginName);
                                            AddMigrationHistory();
                                            continue;

                                        }
                                        else if (sourceLoginName == LocalizedMessage.GetLocalizedString("strConst2"))
                                        {
                                            ExportLogger.GetInstance().WriteToLog(Strings.PermissionLogFileName(), Strings.LogMethodsCategory(), loginName, " could not be migrated as it is not available in the groups of destination site.");
                                            currentPassStatus = 2;
                                            currentPassReason = string.Format(LocalizedMessage.GetLocalizedString("strGMigrateUnsuccessReason"), loginName);
                                            AddMigrationHistory();
                                            continue;
                                        }

                                        Group userGroup = null;
                                        User userOrGroupObject = null;

                                        try
                                        {
                                            // The returned ID is first tried as a site group. A
                                            // non-numeric ID makes Int32.Parse throw and a missing
                                            // group makes ExecuteQuery throw; either way userGroup
                                            // stays null and the login is treated as a user.
                                            userGroup = context.Web.SiteGroups.GetById(Int32.Parse(sourceLoginName));
                                            context.Load(userGroup);
                                            context.ExecuteQuery();
                                        }
                                        catch (Exception)
                                        {
                                            userGroup = null;
                                        }
                                        if (userGroup == null)
                                        {
                                            // EnsureUser is queued, and it is resolved by the same
                                            // ExecuteQuery that sends the role assignment below.
                                            userOrGroupObject = context.Web.EnsureUser(loginName);
                                        }
                                        // Bindings are collected for every matching role, and the
                                        // assignment is added only if at least one visible role
                                        // was found.
                                        RoleDefinitionBindingCollection roles = new RoleDefinitionBindingCollection(context);
                                        String ActualPrincipalRoleName = sourceRole.GetRoleName();
                                        bool isPermissionRoleInMappingPermissionsList = false;
                                        bool noRolesFound = true;
                                        // Mapping Source and Destination values are
                                        // comma-separated and split without trimming, so " Read"
                                        // does not match "Read", while case is ignored. Example:
                                        // Source "Contribute,Edit" with Destination "Edit" maps a
                                        // source role named "edit" to the target role "Edit".
                                        foreach (Pelvera.XPlica.MappingPermissions perms in FieldsMappingPermissions.PermissionsMapping.PermissionsList)
                                        {
                                            string[] corresSourceRoles = perms.Source.Split(',');
                                            foreach (string corresSourceRole in corresSourceRoles)
                                            {
                                                if (String.Equals(corresSourceRole, ActualPrincipalRoleName, StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    string[] mappedRoles;
                                                    mappedRoles = perms.Destination.Split(',');

                                                    foreach (string mappedRole in mappedRoles)
                                                    {
                                                        // A Source match marks the role as mapped even when
                                                        // no destination role turns out usable. That stops
                                                        // the fallback to the source role's own name below.
                                                        isPermissionRoleInMappingPermissionsList = true;
                                                        PermissionEntry targetRoleOfSPCSOM2010 = ItemLookup.GetRoles().GetAssociatedRole(mappedRole);
                                                        // A hidden target role is never bound. When no role
                                                        // is found, TryMapRole is tried, and on true the
                                                        // lookup is repeated before the hidden check.
                                                        if (targetRoleOfSPCSOM2010 != null)
                                                        {
                                                            if (!targetRoleOfSPCSOM2010.GetHidden())
                                                            {
                                                                RoleDefinition roleTarget = context.Web.RoleDefinitions.GetByName(mappedRole);
                                                                roles.Add(roleTarget);
                                                                noRolesFound = false;
                                                            }
                                                        }
                                                        else if (TryMapRole(mappedRole))
                                                        {
                                                            PermissionEntry MappedDefaultRole = ItemLookup.GetRoles().GetAssociatedRole(mappedRole);

                                                            if (!MappedDefaultRole.GetHidden())
                                                            {
                                                                RoleDefinition roleTarget = context.Web.RoleDefinitions.GetByName(mappedRole);
                                                                roles.Add(roleTarget);
                                                                noRolesFound = false;
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }

                                        // Roles absent from the mapping list fall back to a target
                                        // role of the same name, with the same hidden check and
                                        // TryMapRole retry.
                                        if (!isPermissionRoleInMappingPermissionsList)
                                        {
                                            PermissionEntry targetRole = ItemLookup.GetRoles().GetAssociatedRole(sourceRole.GetRoleName());

                                            if (targetRole != null)
                                            {
                                                if (!targetRole.GetHidden())
                                                {
                                                    RoleDefinition role = context.Web.RoleDefinitions.GetByName(sourceRole.GetRoleName());
                                                    roles.Add(role);
                                                    isPermissionRoleInMappingPermissionsList = false;
                                                    noRolesFound = false;
                                                }
                                            }
                                            else if (TryMapRole(sourceRole.GetRoleName()))
                                            {
                                                PermissionEntry targetRoleOfDefaultType = ItemLookup.GetRoles().GetAssociatedRole(sourceRole.GetRoleName());
                                                if (!targetRoleOfDefaultType.GetHidden())
                                                {
                                                    RoleDefinition roleOfDefaultType = context.Web.RoleDefinitions.GetByName(sourceRole.GetRoleName());
                                                    roles.Add(roleOfDefaultType);
                                                    isPermissionRoleInMappingPermissionsList = false;
                                                    noRolesFound = false;
                                                }
                                            }

                                        }
                                        // Principals with at least one binding are added as a
                                        // group when the group lookup succeeded, otherwise as the
                                        // ensured user.
                                        if (!noRolesFound)
                                        {
                                            if (userGroup != null)
                                            {
                                                try
                                                {
                                                    tagetListOfCSOM.RoleAssignments.Add(userGroup, roles);
                                                    context.ExecuteQuery();
                                                }
                                                catch (Exception e)
                                                {
                                                    // A failed add is logged and recorded with status 1
                                                    // and the strRoleAssignmentMsg reason. A successful
                                                    // add writes no history entry in this method.
                                                    ExportLogger.GetInstance().WriteToLog(Strings.PermissionLogFileName(), Strings.GroupAssignmentErrorCategory(), loginName, e.Message);
                                                    currentPermLoginName = string.Empty;
                                                    currentPassStatus = 1;
                                                    currentPassReason = string.Format(LocalizedMessage.GetLocalizedString("strRoleAssignmentMsg"), loginName);
                                                    AddMigrationHistory();
                                                }
                                            }
                                            else
                                            {
                                                try
                                                {
                                                    tagetListOfCSOM.RoleAssignments.Add(userOrGroupObject, roles);
                                                    context.ExecuteQuery();
                                                }
                                                catch (Exception e)
                                                {
                                                    ExportLogger.GetInstance().WriteToLog(Strings.PermissionLogFileName(), Strings.UserAssignmentErrorCategory(), loginName, e.Message);
                                                    currentPermLoginName = string.Empty;
                                                    currentPassStatus = 1;
                                                    currentPassReason = string.Format(LocalizedMessage.GetLocalizedString("strRoleAssignmentMsg"), loginName);
                                                    AddMigrationHistory();
                                                }
                                            }
                                        }
                                        else
                                        {
                                            // With no bindings, only a log line is written and no
                                            // history entry is added.
                                            ExportLogger.GetInstance().WriteToLog(Strings.PermissionLogFileName(), Strings.RoleNotFoundCategory(), loginName, " : the target site has no matching role definition.");
                                        }
                                    }
                                }
                            }

                        }
                    }
                }
                else
                {
                    // Pre-CSOM targets are fed from the source web service and updated through
                    // ViewUpdater; without a service object, nothing is migrated.
                    if (sourceRoleAssignmentWS != null)
                    {
                        int itemIndex = 0;
                        bool moreData = true;

                        // isList is overwritten here with whether the source list has unique role
                        // assignments, which drives the AsInSource check below.
                        isList = sourceRoleAssignmentWS.HasUniqueRoleAssignments(sourceList.GetListId());

                        #region stopInheritMigrate
                        // Pages are fetched as in the MOSS branch: itemIndex and moreData come
                        // back by ref, and the loop repeats while moreData is false.
                        do
                        {
                            //Get ListRoleAssignments of source Item.
                            Pelvera.XPlica.Exporting.XPlicaListManagement12.RoleAssignment[] roleInfosOfSourceList = sourceRoleAssignmentWS.GetListRoleAssignments(sourceList.GetListId(), ref itemIndex, ref moreData);
                            // With the Inherit option no page is applied. With AsInSource, a
                            // source list without unique assignments ends the method on the first
                            // non-null page.
                            if (roleInfosOfSourceList != null && ExportConfig.PermissionSettings.migratePermissionsRegardLessOfInheritance != SPPermissionSettings.ListInheritanceOption.Inherit)
                            {
                                if (ExportConfig.PermissionSettings.migratePermissionsRegardLessOfInheritance == SPPermissionSettings.ListInheritanceOption.AsInSource && !isList)
                                {
                                    return;
                                }
                                foreach (Pelvera.XPlica.Exporting.XPlicaListManagement12.RoleAssignment rAssignment in roleInfosOfSourceList)
                                {
                                    // itemIndex counts every returned entry, null ones included,
                                    // before it is passed back on the next page request.
                                    itemIndex = itemIndex + 1;
                                    if (rAssignment != null)
                                    {
                                        // RoleBindings is XML naming the roles bound to this
                                        // member; the login is looked up on the source farm from
                                        // MemberId.
                                        string roleBindings = rAssignment.RoleBindings;
                                        string loginName = sourceList.GetFarm().GetMemberLoginName(rAssignment.MemberId);
                                        string mappedLoginName = string.Empty;
                                        string mappedUserType = LocalizedMessage.GetLocalizedString("strConst1");
                                        string ruleName = string.Empty;
                                        // Same three-step user mapping as in the SP2010 branch;
                                        // here the variables are fresh for each assignment.
                                        if (ResolveMappedUser(loginName, true, ref mappedLoginName, ref mappedUserType, ref ruleName))
                                        {
                                            SaveRuleRecord(loginName, mappedLoginName);
                                        }
                                        else if (ResolveListedUser(loginName, ref mappedLoginName, ref mappedUserType))
                                        {
                                            SaveRuleRecord(loginName, mappedLoginName);
                                        }
                                        else
                                        {
                                            ResolveDefaultUser(ruleName, loginName, ref mappedLoginName, ref mappedUserType);
                                        }
                                        if (mappedUserType != LocalizedMessage.GetLocalizedString("strConst1") && mappedUserType != LocalizedMessage.GetLocalizedString("strConst2"))
                                        {
                                            loginName = mappedLoginName;
                                        }
                                        logMessage = LocalizedMessage.GetLocalizedString("strMigratingMessage") + loginName;
                                        LogActionTakenForRole();
                                        // Assignments with an empty login or no bindings are
                                        // skipped without a history entry.
                                        if (loginName != string.Empty && !string.IsNullOrEmpty(roleBindings))
                                        {
                                            string msg = string.Empty;
                                            string userId = targetList.GetFarm().GetUserId(loginName, RequestManagement.UserIDQueryType.LoginName, ref msg);
                                            // An empty ID also skips the assignment with no log or
                                            // history, since none of the branches below handles
                                            // it.
                                            if (userId != LocalizedMessage.GetLocalizedString("strConst1") && userId != LocalizedMessage.GetLocalizedString("strConst2") && userId != string.Empty)
                                            {
                                                XmlDocument roleBindingsXml = new XmlDocument();
                                                // A null XmlResolver keeps LoadXml from resolving
                                                // external DTDs or entities while parsing the
                                                // bindings.
                                                roleBindingsXml.XmlResolver = null;
                                                roleBindingsXml.LoadXml(roleBindings);
                                                bool isMapped = false;
                                                List<string> targetRoleNames = new List<string>();
                                                foreach (XmlNode roleNode in roleBindingsXml.GetElementsByTagName(Strings.RoleElementName()))
                                                {
                                                    isMapped = false;
                                                    // If a role element lacks the name attribute, the
                                                    // indexer returns null and .Value throws, ending the
                                                    // whole method in the outer catch.
                                                    string roleName = roleNode.Attributes[Strings.NameAttribute()].Value;
                                                    // A binding role is replaced by every mapped
                                                    // destination role that exists on the target. For
                                                    // example, "Contribute" mapped to "Edit,Approve"
                                                    // where only "Edit" exists yields ["Edit"]. If no
                                                    // destination exists, the source name is kept, and
                                                    // several matching mappings can add the same name
                                                    // more than once.
                                                    foreach (Pelvera.XPlica.MappingPermissions perms in FieldsMappingPermissions.PermissionsMapping.PermissionsList)
                                                    {
                                                        string[] corresSourceRoles = perms.Source.Split(',');
                                                        foreach (string corresSourceRole in corresSourceRoles)
                                                        {
                                                            if (String.Equals(corresSourceRole, roleName, StringComparison.InvariantCultureIgnoreCase))
                                                            {
                                                                string[] mappedRoles = perms.Destination.Split(',');
                                                                foreach (string mappedRole in mappedRoles)
                                                                {
                                                                    if (ItemLookup.GetRoles().GetAssociatedRole(mappedRole) != null)
                                                                    {
                                                                        isMapped = true;
                                                                        targetRoleNames.Add(mappedRole);
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }
                                                    if (!isMapped)
                                                    {
                                                        targetRoleNames.Add(roleName);
                                                        isMapped = false;
                                                    }
                                                }
                                                // int.Parse throws on a non-numeric ID, which ends
                                                // the method through the outer catch. The option
                                                // reaches ViewUpdater as its enum name text.
                                                ViewUpdater.UpdateUserPermissions(targetList.GetListId(), int.Parse(userId), ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable.ToString(), targetRoleNames.ToArray());
                                            }
                                            else if (userId == LocalizedMessage.GetLocalizedString("strConst1"))
                                            {
                                                // Missing users and groups are recorded with status
                                                // 2 and a history entry, as in the SP2010 branch.
                                                ExportLogger.GetInstance().WriteToLog(Strings.PermissionLogFileName(), Strings.LogMethodsCategory(), loginName, " could not be migrated as it is not available in the site users of destination site.");
                                                currentPassStatus = 2;
                                                currentPassReason = string.Format(LocalizedMessage.GetLocalizedString("strMigrateUnsuccessReason"), loginName);
                                                AddMigrationHistory();
                                            }
                                            else if (userId == LocalizedMessage.GetLocalizedString("strConst2"))
                                            {
                                                ExportLogger.GetInstance().WriteToLog(Strings.PermissionLogFileName(), Strings.LogMethodsCategory(), loginName, " could not be migrated as it is not available in the groups of destination site.");
                                                currentPassStatus = 2;
                                                currentPassReason = string.Format(LocalizedMessage.GetLocalizedString("strGMigrateUnsuccessReason"), loginName);
                                                AddMigrationHistory();
                                            }
                                        }
                                    }//if rAssignment != null
                                } //foreach rAssignment in roleInfosOfSourceList
                            } //if roleInfosOfSourceList != null
                        } // do ends
                        while (moreData == false);
                        #endregion
                    }
                }
            }

            catch (Exception ex)
            {
                // Any exception stops the remaining assignments and is only logged, here to the
                // general log file rather than the permission log.
                ExportLogger.GetInstance().WriteToLog(Strings.LogFileName(), Strings.PermissionErrorCategory(), ex.Message);
            }

        }

        #endregion
    }
}
