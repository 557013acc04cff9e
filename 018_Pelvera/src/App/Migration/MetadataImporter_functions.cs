/*
 * Copies security principals from a source site to a destination site: user groups with their
 * members and owner, the users and roles inside a group, individual user role assignments, and
 * roles that the destination lacks. Each migration resolves accounts through the same chain.
 * FindMappingRule is tried first, then FindMappingByRules, and then ResolveMappedAccount; a hit
 * from either of the first two is stored with SaveRuleRecord. Source role names are also rewritten
 * through MappingSettings.PermissionsMapping before anything is sent to the destination. Each
 * method sets CurrentAction and calls BeginAction first, then fills the shared SourceName,
 * TargetName, StatusCode and StatusMessage fields before WriteReportEntry records the outcome.
 * MigrateUser also fills MigratedUserGroups and GroupMappings.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Logging;
using Microsoft.SharePoint.Client;
using Principals;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;

namespace App.Migration
{
    /// <summary>
    /// MetadataImporter class.
    /// </summary>
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        /// <summary>
        /// Migrates the user group to the destination site.
        /// </summary>
        /// <param name="userGroup">The source user group.</param>
        /// <param name="destinationSite">The destination site.</param>
        /// <param name="overwrite">if set to <c>true</c> [overwrite].</param>
        /// <param name="errorMessage">The error message.</param>
        /// <returns>bool.</returns>
        private bool MigrateUser(PrincipalSource userGroup, ExportRequest destinationSite, bool overwrite, ref string errorMessage)
        {
            // Starts as true. It becomes false only in the failure branches below or in the outer
            // catch, so a run that creates the group returns true.
            var result = true;
            try
            {
                // The action label is set before BeginAction, so the action starts under this
                // group's name.
                CurrentAction = Strings.MigratingUserGroupAction() + userGroup.GetName();
                BeginAction();
                ExportRequest sourceSite = null;
                // Account data is read from the field-mapping source site when one is configured;
                // otherwise it comes from ConnectionSettings. All later GetUserRow calls in this
                // method use the site chosen here.
                if (FieldMappingSource != null)
                {
                    sourceSite = FieldMappingSource.GetSite();
                }
                else
                {
                    sourceSite = ConnectionSettings;
                }
                // The owner login is resolved against the source site. An empty result is replaced
                // with the default owner just below.
                string owner = sourceSite.ResolveLoginName(userGroup.GetOwner());
                string error = string.Empty;
                // The report fields are set before any work, so every WriteReportEntry call later
                // in this method reports against this group and URL.
                TargetUrl = ItemLookup.GetUrl();
                TargetName = userGroup.GetName();
                SourceName = userGroup.GetName();
                // Collects source-to-target account pairs for the owner and every remapped member.
                // The whole list is handed to CreateUserGroup.
                List<AccountPair> accountPairs = new List<AccountPair>();
                if (string.IsNullOrEmpty(owner))
                {
                    owner = Strings.DefaultOwner();
                }

                // The group is migrated only when the resolved owner differs from the raw owner
                // string. If resolution returned the same text, the else branch at the end reports
                // that the user does not exist on the source. For example, a raw owner "dom\jdoe"
                // that resolves to "dom\jdoe" takes the else branch.
                if (!string.IsNullOrEmpty(owner) && owner != userGroup.GetOwner())
                {
                    string mappedAccount = string.Empty;
                    string mappingStatus = string.Empty;
                    string userId = string.Empty;
                    // Three-step account lookup. The explicit rule is tried first (flag true for
                    // the owner), then the pattern rules, and then ResolveMappedAccount as the
                    // fallback. userId starts empty and reaches ResolveMappedAccount only as
                    // FindMappingRule left it through its ref argument.
                    if (FindMappingRule(owner, true, ref mappedAccount, ref mappingStatus, ref userId))
                    {
                        SaveRuleRecord(owner, mappedAccount);
                    }
                    else if (FindMappingByRules(owner, ref mappedAccount, ref mappingStatus))
                    {
                        SaveRuleRecord(owner, mappedAccount);
                    }
                    else
                    {
                        ResolveMappedAccount(userId, owner, ref mappedAccount, ref mappingStatus);
                    }
                    // Only a status other than "NOT_SET" or "CURRENT" counts as a real mapping. In
                    // that case the pair is recorded and the owner name is replaced by the mapped
                    // account.
                    if (mappingStatus != "NOT_SET" && mappingStatus != "CURRENT")
                    {
                        accountPairs.Add(new AccountPair(owner, mappedAccount));
                        owner = mappedAccount;
                    }
                    // Keeps only the part after the last backslash. "dom\jdoe" becomes "jdoe".
                    // With no backslash, LastIndexOf returns -1, so Substring(0) keeps the whole
                    // name.
                    owner = owner.Substring(owner.LastIndexOf('\\') + 1);
                    // Role changes are first collected into these two lists and applied after the
                    // loops. This way the role collection is not modified while it is being
                    // enumerated.
                    List<string> removedRoles = new List<string>();
                    List<PermissionEntry> addedRoles = new List<PermissionEntry>();
                    if (MappingSettings.PermissionsMapping.PermissionsList.Count > 0)
                    {
                        foreach (PermissionEntry role in userGroup.GetRoles())
                        {
                            foreach (MappingPermissions mapping in MappingSettings.PermissionsMapping.PermissionsList)
                            {
                                // Mapping sources and destinations are comma-separated role names.
                                // They are compared exactly apart from case, so spaces around a
                                // name become part of the comparison.
                                string[] sourceRoles = mapping.Source.Split(Convert.ToChar(','));
                                foreach (string sourceRole in sourceRoles)
                                {
                                    if (string.Equals(sourceRole, role.GetName(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        string[] destinationRoles = mapping.Destination.Split(',');
                                        foreach (string destinationRole in destinationRoles)
                                        {
                                            // A source role is swapped out only for destination
                                            // roles that exist on the destination. For example,
                                            // mapping "Contribute" to "Edit,Approve" when only
                                            // Edit exists removes Contribute and adds Edit. If
                                            // none of the destination roles exist, the source role
                                            // is kept.
                                            if (ItemLookup.GetRoleManager().FindByName(destinationRole) != null)
                                            {
                                                removedRoles.Add(sourceRole);
                                                addedRoles.Add(ItemLookup.GetRoleManager().FindByName(destinationRole));
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        foreach (var removedRole in removedRoles)
                        {
                            userGroup.GetRoles().RemoveByName(removedRole);
                        }
                        foreach (PermissionEntry addedRole in addedRoles)
                        {
                            userGroup.GetRoles().Add(addedRole);
                        }
                    }
                    // Groups owned by a user and groups owned by another group take separate
                    // paths. Both paths collect member account pairs the same way before creating
                    // the group.
                    if (userGroup.OwnerIsUser())
                    {
                        // Looks up the already mapped, domain-stripped owner among the destination
                        // site's users. A null result starts the fallback chain below.
                        UserEntry ownerUser = destinationSite.FindUser(owner);

                        bool groupCreated = false;
                        foreach (UserEntry user in userGroup.GetUsers())
                        {
                            string accountName = string.Empty;
                            string accountId = string.Empty;
                            string targetAccount = string.Empty;
                            string accountStatus = string.Empty;
                            // Each member's account name and id come from the source site's user
                            // row, looked up by system id. When no row is found, both stay empty
                            // and the member adds no pair.
                            DataRow userRow = sourceSite.GetUserRow(user.GetId().ToString(), UserIDQueryType.SystemID, true);
                            if (userRow != null)
                            {
                                accountName = userRow[Strings.AccountNameColumn()].ToString();
                                accountId = userRow[Strings.UserIdColumn()].ToString();
                            }

                            // Members use the same three-step lookup as the owner, but with the
                            // flag set to false. Only mapped results, not "NOT_SET" or "CURRENT",
                            // produce a pair.
                            if (accountName != string.Empty || accountId != string.Empty)
                            {
                                if (FindMappingRule(accountName, false, ref targetAccount, ref accountStatus, ref accountId))
                                {
                                    SaveRuleRecord(accountName, targetAccount);
                                }
                                else if (FindMappingByRules(accountName, ref targetAccount, ref accountStatus))
                                {
                                    SaveRuleRecord(accountName, targetAccount);
                                }
                                else
                                {
                                    ResolveMappedAccount(accountId, accountName, ref targetAccount, ref accountStatus);
                                }
                                if (accountStatus != "NOT_SET" && accountStatus != "CURRENT")
                                {
                                    accountPairs.Add(new AccountPair(accountName, targetAccount));
                                }
                            }
                        }
                        // Owner fallback order: the destination user found by name, then the
                        // principal resolved from the owner name, then the current user found by
                        // name, then the current user resolved as a principal. If none of these
                        // produce an account, the error becomes OwnerNotFoundMessage.
                        if (ownerUser != null)
                        {
                            groupCreated = destinationSite.CreateUserGroup(userGroup, accountPairs, ownerUser.GetLoginName(), Strings.UserOwnerType(), ownerUser.GetLoginName(), overwrite, ref error);
                        }
                        else
                        {
                            string ownerAccount = string.Empty;
                            Pelvera.SharePoint.Remoting.PeopleManagement.PrincipalInfo principal = null;
                            principal = destinationSite.ResolvePrincipal(owner);
                            if (principal != null)
                            {
                                ownerAccount = principal.AccountName;
                            }

                            if (!string.IsNullOrEmpty(ownerAccount))
                            {
                                groupCreated = destinationSite.CreateUserGroup(userGroup, accountPairs, ownerAccount, Strings.UserOwnerType(), ownerAccount, overwrite, ref error);
                            }
                            else
                            {
                                // Failures in the current-user fallback are only logged here.
                                // groupCreated stays false, so the failure branch below reports
                                // whatever error text was set before the exception.
                                try
                                {
                                    string currentUser = string.Empty;
                                    // For the SharePoint provider, the current user name is taken
                                    // from the destination request manager. For other providers,
                                    // the importer's own CurrentUserName is used.
                                    if (ExportConfig.DestinationSite.Provider == StsProvider.Sharepoint)
                                    {
                                        currentUser = destinationSite.RequestManager.GetCurrentUserName();
                                    }
                                    else
                                    {
                                        currentUser = CurrentUserName;
                                    }

                                    ExportLogger.GetInstance().WriteToLog(Strings.ModuleName(), Strings.MigrateUserGroupContext(), new object[] { Strings.CurrentUserLabel(), currentUser });
                                    // The domain prefix is stripped before FindUser, matching how
                                    // the owner name was stripped earlier.
                                    if (currentUser.Contains('\\'))
                                    {
                                        currentUser = currentUser.Substring(currentUser.LastIndexOf('\\') + 1);
                                    }

                                    UserEntry currentUserEntry = destinationSite.FindUser(currentUser);
                                    if (currentUserEntry != null)
                                    {
                                        groupCreated = destinationSite.CreateUserGroup(userGroup, accountPairs, currentUserEntry.GetLoginName(), Strings.UserOwnerType(), currentUserEntry.GetLoginName(), overwrite, ref error);
                                    }
                                    else
                                    {
                                        ownerAccount = string.Empty;
                                        principal = destinationSite.ResolvePrincipal(currentUser);
                                        if (principal != null)
                                        {
                                            ownerAccount = principal.AccountName;
                                        }

                                        if (!string.IsNullOrEmpty(ownerAccount))
                                        {
                                            groupCreated = destinationSite.CreateUserGroup(userGroup, accountPairs, ownerAccount, Strings.UserOwnerType(), ownerAccount, overwrite, ref error);
                                        }
                                        else
                                        {
                                            error = Strings.OwnerNotFoundMessage();
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    ExportLogger.GetInstance().WriteToLog(Strings.ModuleName(), Strings.MigrateUserGroupContext(), new object[] { Strings.CurrentUserLabel(), ex.Message });
                                }
                            }
                        }
                        // On success, the group id is mapped to its name in MigratedUserGroups.
                        // The ContainsKey check keeps a group that is migrated again from being
                        // added a second time.
                        if (groupCreated)
                        {
                            StatusCode = 1;
                            StatusMessage = Strings.UserGroupMigratedMessage();
                            if (!MigratedUserGroups.ContainsKey(userGroup.GetId().ToString()))
                            {
                                MigratedUserGroups.Add(userGroup.GetId().ToString(), userGroup.GetName());
                            }
                        }
                        else
                        {
                            // The failure branch copies the error text into the status, the log
                            // and the caller's errorMessage, and returns false.
                            StatusCode = -5;
                            StatusMessage = error;
                            ExportLogger.GetInstance().WriteToLog(Strings.ModuleName(), Strings.MigrateUserGroupContext(), StatusMessage);
                            errorMessage = error;
                            result = false;
                        }
                        // In the user-owned path, a single report entry is written after either
                        // outcome.
                        WriteReportEntry();
                    }
                    else
                    {
                        // A group owner is looked up by name among the destination site's groups.
                        PrincipalSource ownerGroup = destinationSite.FindGroup(owner);
                        bool groupCreated = false;

                        foreach (UserEntry user in userGroup.GetUsers())
                        {
                            string accountName = string.Empty;
                            string accountId = string.Empty;
                            string targetAccount = string.Empty;
                            string accountStatus = string.Empty;
                            DataRow userRow = sourceSite.GetUserRow(user.GetId().ToString(), UserIDQueryType.SystemID, true);
                            if (userRow != null)
                            {
                                accountName = userRow[Strings.AccountNameColumn()].ToString();
                                accountId = userRow[Strings.UserIdColumn()].ToString();
                            }

                            if (accountName != string.Empty || accountId != string.Empty)
                            {
                                if (FindMappingRule(accountName, false, ref targetAccount, ref accountStatus, ref accountId))
                                {
                                    SaveRuleRecord(accountName, targetAccount);
                                }
                                else if (FindMappingByRules(accountName, ref targetAccount, ref accountStatus))
                                {
                                    SaveRuleRecord(accountName, targetAccount);
                                }
                                else
                                {
                                    ResolveMappedAccount(accountId, accountName, ref targetAccount, ref accountStatus);
                                }
                                if (accountStatus != "NOT_SET" && accountStatus != "CURRENT")
                                {
                                    accountPairs.Add(new AccountPair(accountName, targetAccount));
                                }
                            }
                        }
                        // When the owner group exists on the destination, it becomes the owner,
                        // and the default owner is passed as the user argument.
                        if (ownerGroup != null)
                        {
                            groupCreated = destinationSite.CreateUserGroup(userGroup, accountPairs, ownerGroup.GetName(), Strings.GroupOwnerType(), Strings.DefaultOwner(), overwrite, ref error);
                        }
                        else
                        {
                            // When no matching owner group exists, the group is created under the
                            // default owner. After that succeeds, the intended owner name is
                            // stored against the group in GroupMappings, unless it already equals
                            // the default owner (ignoring case).
                            if (destinationSite.CreateUserGroup(userGroup, accountPairs, Strings.DefaultOwner(), Strings.UserOwnerType(), Strings.DefaultOwner(), overwrite, ref error))
                            {
                                groupCreated = true;
                                if (!string.Equals(owner, Strings.DefaultOwner(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    if (GroupMappings != null)
                                    {
                                        GroupMappings.Add(userGroup, owner);
                                    }
                                }
                            }
                        }
                        if (groupCreated)
                        {
                            StatusCode = 1;
                            StatusMessage = Strings.UserGroupMigratedMessage();
                            if (!MigratedUserGroups.ContainsKey(userGroup.GetId().ToString()))
                            {
                                MigratedUserGroups.Add(userGroup.GetId().ToString(), userGroup.GetName());
                            }
                            WriteReportEntry();
                        }
                        else
                        {
                            // In this path the report entry is written before the log line. It is
                            // also written only inside each outcome branch.
                            StatusCode = -5;
                            StatusMessage = error;
                            WriteReportEntry();
                            ExportLogger.GetInstance().WriteToLog(Strings.ModuleName(), Strings.MigrateUserGroupContext(), StatusMessage);
                            errorMessage = error;
                            result = false;
                        }
                    }
                }
                else
                {
                    // Reached when the resolved owner equals the raw owner. The status text and
                    // the returned errorMessage are built identically from the group name and the
                    // owner in parentheses.
                    StatusCode = -5;
                    StatusMessage = "ACTION_USER_DOES_NOT_EXIST_ON_SOURCE" + ' ' + userGroup.GetName() + "(" + owner + ")";
                    ExportLogger.GetInstance().WriteToLog(Strings.ModuleName(), Strings.MigrateUserGroupContext(), StatusMessage);
                    WriteReportEntry();
                    errorMessage = "ACTION_USER_DOES_NOT_EXIST_ON_SOURCE" + ' ' + userGroup.GetName() + "(" + owner + ")";
                    result = false;
                }
            }
            catch (Exception ex)
            {
                // An exception anywhere outside the inner try is logged and makes the method
                // return false. No status fields are set and no report entry is written for it.
                ExportLogger.GetInstance().WriteToLog(Strings.ModuleName(), Strings.MigrateUserGroupContext(), ex.Message);
                result = false;
            }
            return result;
        }

        /// <summary>
        /// Migrates the users and roles of a user group.
        /// </summary>
        /// <param name="assignRoles">if set to <c>true</c> [assign roles].</param>
        /// <param name="sourceGroup">The source group.</param>
        /// <param name="targetGroup">The target group.</param>
        private void MigrateUserGroup(bool assignRoles, PrincipalSource sourceGroup, PrincipalSource targetGroup)
        {
            // The ExportConfig setting for users and groups picks the behaviour. With Add,
            // permissions are always applied without overwrite. With Overwrite, they are applied
            // with overwrite only if the target group already exists. Any other option does
            // nothing. Exceptions are logged and not rethrown.
            try
            {
                // SiteSettings' site is used when configured; otherwise the ItemLookup destination
                // is used. This site receives the group roles and users.
                ExportRequest site = null;
                if (SiteSettings != null)
                {
                    site = SiteSettings.GetSite();
                }
                else
                {
                    site = ItemLookup;
                }

                string error = string.Empty;
                if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Add)
                {
                    ApplyGroupPermissions(sourceGroup, targetGroup, site, assignRoles, false, ref error);
                }
                else if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                {
                    // Passing false as the second argument to GroupExists keeps whatever behaviour
                    // that flag selects. A missing group is skipped silently, without a report
                    // entry.
                    if (site.GroupExists(targetGroup.GetName(), false))
                    {
                        ApplyGroupPermissions(sourceGroup, targetGroup, site, assignRoles, true, ref error);
                    }
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.ModuleName(), Strings.ManageGroupUsersContext(), ex.Message);
            }
        }

        /// <summary>
        /// Manages the user group users.
        /// </summary>
        /// <param name="sourceGroup">The source group.</param>
        /// <param name="targetGroup">The target group.</param>
        /// <param name="site">The site.</param>
        /// <param name="assignRoles">if set to <c>true</c> [assign roles].</param>
        /// <param name="overwrite">if set to <c>true</c> [overwrite].</param>
        /// <param name="errorMessage">The error message.</param>
        /// <returns>bool.</returns>
        private bool ApplyGroupPermissions(PrincipalSource sourceGroup, PrincipalSource targetGroup, ExportRequest site, bool assignRoles, bool overwrite, ref string errorMessage)
        {
            // Set to false only when role assignment or user addition reports an error text. An
            // exception is caught and logged below without changing it.
            bool result = true;
            string roleError = string.Empty;
            string userError = string.Empty;
            // The report names are set before the try. The source group's name is also used in the
            // action label.
            TargetName = targetGroup.GetName();
            SourceName = sourceGroup.GetName();
            List<AccountPair> accountPairs = new List<AccountPair>();
            try
            {
                CurrentAction = Strings.ManagingGroupUsersAction() + SourceName;
                BeginAction();
                List<string> removedRoles = new List<string>();
                List<PermissionEntry> addedRoles = new List<PermissionEntry>();
                // The same PermissionsMapping rewrite used in MigrateUser is applied here to the
                // source group's roles, in place. Roles assigned below therefore already carry
                // destination names.
                if (MappingSettings.PermissionsMapping.PermissionsList.Count > 0)
                {
                    foreach (PermissionEntry role in sourceGroup.GetRoles())
                    {
                        foreach (MappingPermissions mapping in MappingSettings.PermissionsMapping.PermissionsList)
                        {
                            string[] sourceRoles = mapping.Source.Split(Convert.ToChar(','));
                            foreach (string sourceRole in sourceRoles)
                            {
                                if (string.Equals(sourceRole, role.GetName(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    string[] destinationRoles = mapping.Destination.Split(',');
                                    foreach (string destinationRole in destinationRoles)
                                    {
                                        if (ItemLookup.GetRoleManager().FindByName(destinationRole) != null)
                                        {
                                            removedRoles.Add(sourceRole);
                                            addedRoles.Add(ItemLookup.GetRoleManager().FindByName(destinationRole));
                                        }
                                    }
                                }
                            }
                        }
                    }
                    foreach (var removedRole in removedRoles)
                    {
                        sourceGroup.GetRoles().RemoveByName(removedRole);
                    }
                    foreach (PermissionEntry addedRole in addedRoles)
                    {
                        sourceGroup.GetRoles().Add(addedRole);
                    }
                }

                // Roles are assigned only when asked. For a destination with a version value of at
                // least 2 and the Overwrite option, the group's existing bindings on the web are
                // cleared first, so the assignment replaces them instead of adding to them.
                if (assignRoles)
                {
                    if ((int)site.GetServerInfo().GetVersion() >= 2)
                    {
                        ClientContext context = ClientContextFactory2.GetContext(site.GetUrl());

                        //Delete User Group permissions with overwrite
                        if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                        {
                            try
                            {
                                // Two round trips: the first loads the group and the web's role
                                // assignments so the principal can be resolved, and the second
                                // commits the cleared bindings. Any exception is ignored, and role
                                // assignment continues.
                                Group group = context.Web.SiteGroups.GetByName(targetGroup.GetName());
                                context.Load<Group>(group);
                                context.Load<RoleAssignmentCollection>(context.Web.RoleAssignments);
                                context.ExecuteQuery();
                                RoleAssignment roleAssignment = context.Web.RoleAssignments.GetByPrincipal(group);
                                roleAssignment.RoleDefinitionBindings.RemoveAll();
                                roleAssignment.Update();
                                context.ExecuteQuery();
                            }
                            catch (Exception)
                            {
                            }
                        }
                    }
                    // Assigns the rewritten role list to the target group by name. Problems are
                    // reported through roleError, not by an exception.
                    site.AssignGroupRoles(sourceGroup.GetRoles(), targetGroup.GetName(), null, ref roleError);
                }

                foreach (UserEntry user in sourceGroup.GetUsers())
                {
                    string accountName = string.Empty;
                    string accountId = string.Empty;
                    string targetAccount = string.Empty;
                    string accountStatus = string.Empty;
                    // Member rows are read from ConnectionSettings here with the flag set to
                    // false, unlike MigrateUser, which reads from the field-mapping source when
                    // one is present.
                    DataRow userRow = ConnectionSettings.GetUserRow(user.GetId().ToString(), UserIDQueryType.SystemID, false);
                    if (userRow != null)
                    {
                        accountName = userRow[Strings.AccountNameColumn()].ToString();
                        accountId = userRow[Strings.UserIdColumn()].ToString();
                    }

                    if (accountName != string.Empty || accountId != string.Empty)
                    {
                        if (FindMappingRule(accountName, false, ref targetAccount, ref accountStatus, ref accountId))
                        {
                            SaveRuleRecord(accountName, targetAccount);
                        }
                        else if (FindMappingByRules(accountName, ref targetAccount, ref accountStatus))
                        {
                            SaveRuleRecord(accountName, targetAccount);
                        }
                        else
                        {
                            ResolveMappedAccount(accountId, accountName, ref targetAccount, ref accountStatus);
                        }
                        if (accountStatus != "NOT_SET" && accountStatus != "CURRENT")
                        {
                            accountPairs.Add(new AccountPair(accountName, targetAccount));
                        }
                    }
                }

                // All source users are passed along. accountPairs holds only those whose lookup
                // produced a real mapping, with "NOT_SET" and "CURRENT" excluded.
                site.AddGroupUsers(sourceGroup.GetUsers(), accountPairs, targetGroup.GetName(), null, ref userError);

                // An error from either roles or users marks failure. However, StatusDetails and
                // the caller's errorMessage receive only the user error text.
                if (roleError != string.Empty || userError != string.Empty)
                {
                    if (overwrite)
                    {
                        StatusMessage = Strings.GroupUsersOverwriteFailedMessage();
                    }
                    else
                    {
                        StatusMessage = Strings.GroupUsersAddFailedMessage();
                    }

                    // This method uses status 5 for failure, while the other methods in this file
                    // use -5.
                    StatusCode = 5;
                    StatusDetails = userError;
                    WriteReportEntry();
                    errorMessage = userError;
                    result = false;
                }
                else
                {
                    // On success, the message depends only on the overwrite flag: added for false,
                    // overwritten for true.
                    StatusCode = 1;
                    if (!overwrite)
                    {
                        StatusMessage = Strings.GroupUsersAddedMessage();
                    }
                    else
                    {
                        StatusMessage = Strings.GroupUsersOverwrittenMessage();
                    }

                    WriteReportEntry();
                }
            }
            catch (Exception ex)
            {
                // Logs both group names with the exception message. The report entry is skipped,
                // and the method returns the current result.
                ExportLogger.GetInstance().WriteToLog(Strings.ModuleName(), Strings.ManageGroupUsersContext(), targetGroup.GetName(), sourceGroup.GetName(), ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Migrates the role to the target site.
        /// </summary>
        /// <param name="role">The role.</param>
        private void MigrateRoles(PermissionEntry role)
        {
            // Works only when migrateRoles is set to Migrate. A role with no same-named role on
            // the destination goes to MigrateUnmatchedPermission. An existing role goes to
            // MigrateItemPermissions unless the option for existing roles is Ignore.
            try
            {
                if (ExportConfig.PermissionSettings.migrateRoles == SPPermissionSettings.PermissionOption.Migrate)
                {
                    try
                    {
                        PermissionEntry targetRole = ItemLookup.GetRoleManager().FindByName(role.GetName());
                        if (targetRole == null)
                        {
                            MigrateUnmatchedPermission(role);
                        }
                        else if (ExportConfig.PermissionSettings.migrateRolesIfAvailable != SPPermissionSettings.updateObjectsOption.Ignore)
                        {
                            MigrateItemPermissions(role, targetRole);
                        }
                    }
                    catch (Exception ex)
                    {
                        ExportLogger.GetInstance().WriteToLog(Strings.ModuleName(), Strings.MigrateRoleContext(), ex.Message);
                    }
                    finally
                    {
                        // ItemLookup's roles are refreshed after every attempt, whether it
                        // succeeded or threw.
                        ItemLookup.RefreshRoles();
                    }
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetInstance().WriteToLog(Strings.ModuleName(), Strings.MigrateRolesContext(), ex.Message);
            }
        }

        /// <summary>
        /// Manages the role permission of a user.
        /// </summary>
        /// <param name="user">The user.</param>
        private void MigrateUserPermissions(UserEntry user)
        {
            // error stays empty on the client-object-model path below; only AssignUserRoles fills
            // it.
            string error = string.Empty;
            ClientContext context = null;
            if ((int)ConnectionSettings.GetServerInfo().GetVersion() >= 2)
            {
                ClientContextFactory.GetContext(ConnectionSettings.GetUrl());
            }
            // context is created from the destination URL only for a version value of at least 2;
            // otherwise it stays null.
            if ((int)ItemLookup.GetServerInfo().GetVersion() >= 2)
            {
                context = ClientContextFactory2.GetContext(ItemLookup.GetUrl());
            }
            try
            {
                // context is set only when the destination server version is at least 2. Below
                // that, the web's role collections are not loaded.
                if (ExportConfig.PermissionSettings.migrateUserAndUserGroups != SPPermissionSettings.PermissionOption.DoNotMigrate)
                {
                    // Loads the web's role assignments and role definitions in one round trip.
                    // This happens before bindings are built or GetByPrincipal is called.
                    if (context != null)
                    {
                        Web web = context.Web;
                        context.Load<RoleAssignmentCollection>(web.RoleAssignments);
                        context.Load<RoleDefinitionCollection>(web.RoleDefinitions);
                        context.ExecuteQuery();
                    }
                    error = string.Empty;
                    string mappedAccount = string.Empty;
                    // Starts as "NOT_SET". If none of the lookups change it, userName keeps the
                    // domain-stripped login below.
                    string mappingStatus = "NOT_SET";
                    // The alternate id is passed by ref to FindMappingRule, which may change it.
                    // ResolveMappedAccount receives the alternate id read again from the user.
                    string userKey = user.GetAlternateId();
                    // Default target name: the login after its last backslash. For example,
                    // "dom\jdoe" gives "jdoe", and a login without a backslash is kept whole.
                    string userName = user.GetLoginName().Substring(user.GetLoginName().LastIndexOf('\\') + 1);

                    if (FindMappingRule(user.GetLoginName(), false, ref mappedAccount, ref mappingStatus, ref userKey))
                    {
                        SaveRuleRecord(user.GetLoginName(), mappedAccount);
                    }
                    else if (FindMappingByRules(user.GetLoginName(), ref mappedAccount, ref mappingStatus))
                    {
                        SaveRuleRecord(user.GetLoginName(), mappedAccount);
                    }
                    else
                    {
                        ResolveMappedAccount(user.GetAlternateId(), user.GetLoginName(), ref mappedAccount, ref mappingStatus);
                    }
                    // A real mapping replaces userName with the mapped account as returned,
                    // without stripping its domain.
                    if (mappingStatus != "NOT_SET" && mappingStatus != "CURRENT")
                    {
                        userName = mappedAccount;
                    }

                    // Returns without a report entry when user migration is off on the source and
                    // MigrateAllUsers is false. The mapping lookups and SaveRuleRecord calls above
                    // have already run by then.
                    if (!ConnectionSettings.IsUserMigrationEnabled() && !MigrateAllUsers)
                    {
                        return;
                    }

                    CurrentAction = Strings.MigratingUserPermissionsAction() + user.GetName();
                    BeginAction();
                    List<string> removedRoles = new List<string>();
                    List<PermissionEntry> addedRoles = new List<PermissionEntry>();

                    // Same role rewrite as elsewhere, but without the count check. An empty
                    // mapping list simply leaves the user's roles unchanged.
                    foreach (PermissionEntry role in user.GetRoles())
                    {
                        foreach (MappingPermissions mapping in MappingSettings.PermissionsMapping.PermissionsList)
                        {
                            string[] sourceRoles = mapping.Source.Split(Convert.ToChar(','));
                            foreach (string sourceRole in sourceRoles)
                            {
                                if (string.Equals(sourceRole, role.GetName(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    string[] destinationRoles = mapping.Destination.Split(',');
                                    foreach (string destinationRole in destinationRoles)
                                    {
                                        if (ItemLookup.GetRoleManager().FindByName(destinationRole) != null)
                                        {
                                            removedRoles.Add(sourceRole);
                                            addedRoles.Add(ItemLookup.GetRoleManager().FindByName(destinationRole));
                                        }
                                    }
                                }
                            }
                        }
                    }

                    // Bindings exist only when a context was created. The block that uses them
                    // requires a destination version value of at least 2, which is also the
                    // condition for creating the context.
                    RoleDefinitionBindingCollection bindings = context != null ? new RoleDefinitionBindingCollection(context) : null;
                    bool noRoles = true;
                    foreach (var removedRole in removedRoles)
                    {
                        user.GetRoles().RemoveByName(removedRole);
                    }
                    foreach (PermissionEntry addedRole in addedRoles)
                    {
                        user.GetRoles().Add(addedRole);
                    }
                    // When both the source and destination have a version value of at least 2,
                    // roles are bound directly through the client object model. For example, with
                    // roles Read and a hidden role, only Read is bound. If nothing is bound, only
                    // a log line is written.
                    if ((int)ConnectionSettings.GetServerInfo().GetVersion() >= 2 && (int)ItemLookup.GetServerInfo().GetVersion() >= 2)
                    {
                        foreach (PermissionEntry role in user.GetRoles())
                        {
                            PermissionEntry targetRole = ItemLookup.GetRoleManager().FindByName(role.GetName());
                            // A role name that does not exist on the destination is skipped.
                            if (targetRole != null && !targetRole.IsHidden())
                            {
                                bindings.Add(context.Web.RoleDefinitions.GetByName(role.GetName()));
                                noRoles = false;
                            }
                        }
                        if (!noRoles)
                        {
                            // EnsureUser adds or resolves the user on the destination web. With
                            // Overwrite, the existing bindings are cleared first, and any
                            // exception during that step is ignored.
                            User targetUser = context.Web.EnsureUser(userName);
                            if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                            {
                                try
                                {
                                    RoleAssignment roleAssignment = context.Web.RoleAssignments.GetByPrincipal(targetUser);
                                    roleAssignment.RoleDefinitionBindings.RemoveAll();
                                    roleAssignment.Update();
                                    context.ExecuteQuery();
                                }
                                catch (Exception)
                                {
                                }
                            }
                            // Adds one role assignment carrying every collected binding, then
                            // commits it with a round trip.
                            context.Web.RoleAssignments.Add(targetUser, bindings);
                            context.ExecuteQuery();
                        }
                        else
                        {
                            ExportLogger.GetInstance().WriteToLog(Strings.ModuleName(), Strings.NoRolesToAssignMessage(), userName, Strings.NoRolesLabel());
                        }
                    }
                    else
                    {
                        // Otherwise, if only the destination has a version value of at least 2,
                        // the user is still ensured, and cleared under Overwrite. The roles
                        // themselves are then assigned through ItemLookup.AssignUserRoles, which
                        // reports problems through error.
                        if ((int)ItemLookup.GetServerInfo().GetVersion() >= 2)
                        {
                            User targetUser = context.Web.EnsureUser(userName);
                            if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                            {
                                try
                                {
                                    RoleAssignment roleAssignment = context.Web.RoleAssignments.GetByPrincipal(targetUser);
                                    roleAssignment.RoleDefinitionBindings.RemoveAll();
                                    roleAssignment.Update();
                                    context.ExecuteQuery();
                                }
                                catch (Exception)
                                {
                                }
                            }
                        }
                        ItemLookup.AssignUserRoles(user.GetRoles(), userName, ref error);
                    }
                    // Both report names use the final user name, mapped or stripped, because the
                    // user name is the same on both sides.
                    SourceName = userName;
                    TargetName = userName;
                    // A non-empty error from AssignUserRoles gives status -5 with that text;
                    // otherwise the status is 1 with the migrated message.
                    if (error != string.Empty)
                    {
                        StatusCode = -5;
                        StatusMessage = error;
                    }
                    else
                    {
                        StatusCode = 1;
                        StatusMessage = Strings.UserPermissionsMigratedMessage();
                    }

                    WriteReportEntry();
                }
            }
            catch (Exception ex)
            {
                // Exceptions, including failed round trips, are logged only. No report entry is
                // written for that user.
                ExportLogger.GetInstance().WriteToLog(Strings.ModuleName(), Strings.MigrateUserPermissionsContext(), ex.Message);
            }
        }

        /// <summary>
        /// Migrates a role that is missing on the target site.
        /// </summary>
        /// <param name="role">The role.</param>
        private void MigrateUnmatchedPermission(PermissionEntry role)
        {
            // Handles a role that has no same-named role on the destination.
            try
            {
                CurrentAction = Strings.MigratingRoleAction() + role.GetName();
                BeginAction();
                string error = string.Empty;
                List<string> mappedRoles = new List<string>();
                bool isMapped = false;
                // FindMappedRoles fills the list of destination names for this role. Each mapped
                // name is added with the source role's permission mask and description, and all of
                // them share one error variable.
                FindMappedRoles(role, out mappedRoles);
                if (mappedRoles.Count > 0)
                {
                    isMapped = true;

                    foreach (string mappedRole in mappedRoles)
                    {
                        ItemLookup.GetRoleManager().AddRole(mappedRole, role.GetPermissionMask(), role.GetDescription(), ref error);
                    }
                }
                else
                {
                    // Without a mapping, the role is created as a whole. CreateRole is used when
                    // both sides have a version value of at least 2; AddRole is used otherwise.
                    if ((int)ConnectionSettings.GetServerInfo().GetVersion() >= 2 && (int)ItemLookup.GetServerInfo().GetVersion() >= 2)
                    {
                        ItemLookup.GetRoleManager().CreateRole(role, ref error);
                    }
                    else
                    {
                        ItemLookup.GetRoleManager().AddRole(role, ref error);
                    }
                }

                TargetUrl = ItemLookup.GetUrl();
                if (isMapped)
                {
                    // Joins the mapped names with commas. For example, ["A","B"] builds "A,B,",
                    // and TrimEnd drops the final comma to give "A,B". The Trim call before it
                    // removes only whitespace.
                    TargetName = string.Empty;
                    foreach (string mappedRole in mappedRoles)
                    {
                        TargetName = TargetName + mappedRole + ',';
                    }

                    TargetName = TargetName.Trim().TrimEnd(Convert.ToChar(','));
                    SourceName = role.GetName();
                }
                else
                {
                    TargetName = role.GetName();
                    SourceName = role.GetName();
                }
                // Any error text marks the role as failed with status -5. Otherwise the success
                // message tells mapped roles apart from roles created directly.
                if (string.Empty != error)
                {
                    ExportLogger.GetInstance().WriteToLog(Strings.ModuleName(), Strings.MigrateRoleErrorContext(), error);
                    StatusCode = -5;
                    StatusMessage = error;
                }
                else
                {
                    StatusCode = 1;
                    StatusMessage = isMapped ? Strings.MappedRoleMigratedMessage() : Strings.RoleMigratedMessage();
                }

                // A report entry is written for both outcomes. It is skipped only when an
                // exception reaches the catch below.
                WriteReportEntry();
            }
            catch (Exception ex)
            {
                // Exceptions are logged with the unmatched-role context and are not rethrown, so
                // MigrateRoles continues with its refresh.
                ExportLogger.GetInstance().WriteToLog(Strings.ModuleName(), Strings.MigrateUnmatchedRoleContext(), ex.Message);
            }
        }
    }
}
