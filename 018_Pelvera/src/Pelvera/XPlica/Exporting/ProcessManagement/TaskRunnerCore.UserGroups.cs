/*
 * Creates and updates destination SharePoint groups from source groups, and migrates one role
 * definition, as steps of a migration task. CreateUserGroup resolves a new group's owner through
 * the user, domain and email mapping lookups, rewrites its permission levels through the
 * configured permission mappings, and then creates the group on the destination web.
 * UpdateUserGroups chooses between merging into an existing group and deleting and recreating it,
 * and both paths go through UpdateGroup. Each step records its outcome in the shared _action*
 * fields and then calls TrackImportProcess, so those fields must be set before that call.
 * Exceptions are logged and not rethrown.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Pelvera.Common.ActiveDirectory;
using Pelvera.Windows.Application.Logging;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.ListManagement;
using Pelvera.SharePoint.Remoting.UserGroupManagement;
using Pelvera.SharePoint.Remoting.MigrationManagement;
using Pelvera.SharePoint.Remoting.PeopleManagement;
using Pelvera.SharePoint.Remoting.ListManagement.ViewManagement;
using Pelvera.SharePoint.Remoting.ListManagement.ContentTypeManagement;
using Pelvera.SharePoint.Remoting.ListManagement.ItemManagement;
using Pelvera.SharePoint.Remoting.WorkflowManagement;
using Pelvera.SharePoint.Remoting.WorkflowManagement2013;
using Pelvera.SharePoint.Remoting.ContentTypeManagement;
using Pelvera.SharePoint.Remoting.FarmManagement;
using Pelvera.SharePoint.Remoting.SecurityManagement;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Report;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting.SiteManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Folder = Pelvera.SharePoint.Remoting.SPFolder;
using Permission = Pelvera.SharePoint.Remoting.SPRoleDefinition;
using UserGroup = Pelvera.SharePoint.Remoting.SPGroup;
using SiteUser = Pelvera.SharePoint.Remoting.SharePointUser;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
    {
        #region "User Group Migration"
        /// <summary>
        /// Creates one source group on destinationWeb and returns false when creation fails or the
        /// owner cannot be used; err then holds the reason. Group creation goes to destinationWeb,
        /// while the report site title and the permission lookups use the _destinationWeb field.
        /// Resolved member mappings are gathered in ownerMappingDetails and passed to the create
        /// call. Exceptions are logged by the outer catch and not rethrown. After such an exception
        /// the method returns isSuccess as it stood at that point, which is true unless a failure
        /// branch had already run.
        /// </summary>
        private bool CreateUserGroup(UserGroup group, WebBase destinationWeb, bool isRoleAssociationRequired, ref string err)
        {
            bool isSuccess = true;
            try
            {
                // Shows progress first, so the UI names the group even if a later step throws.
                _actionName = (Resources.MigratingGroup + group.GroupName);
                UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                WebBase srcWeb;
                // The owner is read from the source list's parent web when a list is being
                // migrated, and from the source web otherwise.
                if (_sourceList != null)
                {
                    srcWeb = _sourceList.ParentWeb;
                }
                else
                {
                    srcWeb = _sourceWeb;
                }
                // The owner is looked up by the group's numeric ID converted to a string, and it
                // is compared against that same string further down.
                string groupOwner = srcWeb.GetGroupOwner(group.GroupID.ToString());
                string failedUserMappingLog = string.Empty;
                _actionDestination = _destinationWeb.GetSiteTitle();
                _actionDestinationItemName = group.GroupName;
                _actionSourceItemName = group.GroupName;
                // Holds the source-to-destination account pairs found for the owner and the
                // members. CreateUserGroup receives these pairs so that it can substitute the
                // mapped accounts.
                List<Exporting.Report.GroupOwnerMapping> ownerMappingDetails = new List<Exporting.Report.GroupOwnerMapping>();

                // A source group that reports no owner is given the configured default owner
                // instead of failing here.
                if (string.IsNullOrEmpty(groupOwner))
                {
                    groupOwner = Resources.DefaultOwner;
                }
                // An owner that equals the group's own ID is treated as missing, and the method
                // goes to the failure branch at the end.
                if (!string.IsNullOrEmpty(groupOwner) && groupOwner != group.GroupID.ToString())
                {
                    string mappedSiteGroupUser = string.Empty;
                    string mappedSiteGroupEmail = string.Empty;
                    string destinationUserStatus = string.Empty;

                    // The mapping lookups run in a fixed order: explicit user mapping, then domain
                    // mapping, then email mapping. The first two add a mapping report row when
                    // they return true. The email lookup runs only when both of them return false.
                    if (QueryMappedUser(groupOwner, true, ref mappedSiteGroupUser, ref destinationUserStatus, ref mappedSiteGroupEmail))
                    {
                        AddUserMappingRow(groupOwner, mappedSiteGroupUser);
                    }
                    else if (QueryMappedDomain(groupOwner, ref mappedSiteGroupUser, ref destinationUserStatus))
                    {
                        AddUserMappingRow(groupOwner, mappedSiteGroupUser);
                    }
                    else
                    {
                        QueryEmailMapping(mappedSiteGroupEmail, groupOwner, ref mappedSiteGroupUser, ref destinationUserStatus);
                    }

                    // When the lookup status is neither _COMPLETE nor _FAILED, the pair is
                    // recorded and the mapped account replaces the owner for everything that
                    // follows.
                    if (destinationUserStatus != _COMPLETE && destinationUserStatus != _FAILED)
                    {
                        ownerMappingDetails.Add(new GroupOwnerMapping(groupOwner, mappedSiteGroupUser));
                        groupOwner = mappedSiteGroupUser;
                    }

                    // Keeps only the part after the last backslash, so "DOMAIN\alice" becomes
                    // "alice". A name without a backslash gives LastIndexOf -1, and the whole name
                    // is kept.
                    groupOwner = groupOwner.Substring(groupOwner.LastIndexOf("\\") + 1);

                    List<string> existingPermissionList = new List<string>();
                    List<Permission> destinationPermissionList = new List<Permission>();
                    // Permission rewriting runs only when at least one mapping is configured. It
                    // collects names to remove and role definitions to add, and applies them only
                    // after all of the group's permissions have been scanned. Changing
                    // group.Permissions inside the foreach over that collection would break the
                    // enumeration.
                    if (_permissionMappingSettings.PermissionsMapping.PermissionsList.Count > 0)
                    {
                        foreach (Permission p in group.Permissions)
                        {
                            // Only the first mapping entry decides whether global mode applies,
                            // and it is re-read for every source permission.
                            MappingPermissions permission = _permissionMappingSettings.PermissionsMapping.PermissionsList[0];
                            // In global mode the source permission's name is ignored. The
                            // destination roles of the first entry that exist on the destination
                            // web are queued for each source permission. With three source
                            // permissions and Destination "Read", "Read" is queued three times for
                            // removal and three times for adding.
                            if (string.Equals(permission.Source, Resources.Global, StringComparison.InvariantCultureIgnoreCase))
                            {
                                // Split does not trim entries, so "Read, Edit" yields " Edit", and
                                // the leading space stays part of the role name in the lookup.
                                string[] destinationRoles = permission.Destination.Split(',');

                                foreach (string destinationRole in destinationRoles)
                                {
                                    if (_destinationWeb.GetRoleTemplate().GetRoleDefinition(destinationRole) != null)
                                    {
                                        existingPermissionList.Add(destinationRole);
                                        destinationPermissionList.Add(_destinationWeb.GetRoleTemplate().GetRoleDefinition(destinationRole));
                                    }
                                }
                                // Skips the per-role matching for this permission because global
                                // mode has already handled it.
                                continue;
                            }
                            {
                                // Each mapping's Source can list several comma-separated roles,
                                // compared case-insensitively with the permission's name. For
                                // example, the entry Source "Contribute,Design" and Destination
                                // "Edit", with a source permission "contribute", queues
                                // "Contribute" for removal and the destination's Edit definition
                                // for adding, provided Edit exists there.
                                foreach (MappingPermissions mappingPermissions in _permissionMappingSettings.PermissionsMapping.PermissionsList)
                                {
                                    string[] sourceRoles = mappingPermissions.Source.Split(',');
                                    foreach (string sourceRole in sourceRoles)
                                    {
                                        if (string.Equals(sourceRole, p.PermissionName, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            string[] destinationRoles = mappingPermissions.Destination.Split(',');
                                            foreach (string destinationRole in destinationRoles)
                                            {
                                                if (_destinationWeb.GetRoleTemplate().GetRoleDefinition(destinationRole) != null)
                                                {
                                                    existingPermissionList.Add(sourceRole);
                                                    destinationPermissionList.Add(_destinationWeb.GetRoleTemplate().GetRoleDefinition(destinationRole));
                                                }
                                                    
                                            }
                                        }
                                    }
                                } 
                            }
                        }
                        // Removal runs before adding, so a mapped role that has the same name as a
                        // removed one is still present at the end.
                        foreach (string existPermission in existingPermissionList)
                        {
                            group.Permissions.RemoveByRoleName(existPermission);
                        }

                        foreach (Permission newPermission in destinationPermissionList)
                        {
                            group.Permissions.AddPermission(newPermission);
                        }
                    }

                    // Domain groups are created with Resources.AD_DOMAINS. The owner is resolved
                    // through a chain of fallbacks, and CreateUserGroup is called at most once.
                    if (group.IsDomain())
                    {
                        string destinationDistributionEmail = string.Empty;
                        // A null result means the stripped owner name is not a known user on the
                        // destination web, and the fallbacks below are tried.
                        SiteUser existingSharePointUser = destinationWeb.GetUserInfo(groupOwner);
                        bool result = false;

                        foreach (SiteUser user in group.SourceUsersDetails)
                        {
                            string email = string.Empty;
                            string azureId = string.Empty;
                            string mappedUser = string.Empty;
                            string userStatus = string.Empty;

                            // Member details come from the source web, queried by the member's
                            // numeric ID. When a dictionary is returned it must contain both
                            // "AzureID" and "Email". A missing key throws and ends the method
                            // through the outer catch.
                            System.Collections.Generic.Dictionary<string, string> userinformations = srcWeb
                                .GetAccountInfo(user.UserID.ToString(),
                                                UserIDQueryType.UserID, true);
                            if (userinformations != null)
                            {
                                azureId = userinformations["AzureID"].ToString();
                                email = userinformations["Email"].ToString();
                            }

                            // Members with neither an ID nor an email are skipped and get no
                            // mapping entry.
                            if (azureId != string.Empty || email != string.Empty)
                            {
                                // The members go through the same user, domain and email lookup
                                // order as the owner. The found pairs are added to
                                // ownerMappingDetails for the create call.
                                if (QueryMappedUser(azureId, false,
                                                    ref mappedUser,
                                                    ref userStatus,
                                                    ref email))
                                {
                                    AddUserMappingRow(azureId, mappedUser);
                                }
                                else if (QueryMappedDomain(azureId,
                                                           ref mappedUser,
                                                           ref userStatus))
                                {
                                    AddUserMappingRow(azureId, mappedUser);
                                }
                                else
                                {
                                    QueryEmailMapping(email, azureId, ref mappedUser, ref userStatus);
                                }

                                if (userStatus != _COMPLETE && userStatus != _FAILED)
                                {
                                    ownerMappingDetails.Add(new GroupOwnerMapping(azureId, mappedUser));
                                    azureId = mappedUser;
                                }

                            }
                        }

                        // The owner is tried in this order: the existing destination user, then
                        // the account info lookup, then the identity the task runs as. The first
                        // one that resolves is passed as both owner arguments.
                        if (existingSharePointUser != null)
                        {
                            result = destinationWeb.CreateUserGroup(group,
                                                                    ownerMappingDetails,
                                                                    existingSharePointUser.AccountName,
                                                                    Resources.AD_DOMAINS,
                                                                    existingSharePointUser.AccountName,
                                                                    isRoleAssociationRequired,
                                                                    ref failedUserMappingLog);
                        }
                        else
                        {
                            string alternateMapping = string.Empty;
                            // Resolves the stripped owner name through the destination web's
                            // account lookup when it is not already a site user.
                            PrincipalInfo principalUser = destinationWeb.GetAccountInfo(groupOwner);
                            if (principalUser != null)
                            {
                                alternateMapping = principalUser.AccountName;
                            }

                            if (!string.IsNullOrEmpty(alternateMapping))
                            {
                                result = destinationWeb.CreateUserGroup(group,
                                                                    ownerMappingDetails,
                                                                    alternateMapping,
                                                                    Resources.AD_DOMAINS,
                                                                    alternateMapping,
                                                                    isRoleAssociationRequired,
                                                                    ref failedUserMappingLog);
                            }
                            else
                            {
                                // This last fallback has its own try, so a failure here is logged
                                // and the result stays false, which leads to the failure branch
                                // below.
                                try
                                {
                                    string accountName = string.Empty;
                                    
                                    // For SharePoint Online the signed-in identity comes from the
                                    // request manager; otherwise the configured destination domain
                                    // user name is used.
                                    if (_taskSettings.DestinationSite.Provider == StsProvider.SharePoint_Online)
                                    {
                                        accountName = destinationWeb.RequestManager.GetCurrentIdentityName();
                                    }
                                    else
                                    {
                                        accountName = _destinationDomainUserName;
                                    }

                                    // Logs that the owner was not available before falling back to
                                    // the running identity.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunner,
                                                                            Resources.CreateUserGroupFailed,
                                                                            Resources.UserNotAvailableMessage,
                                                                            accountName);

                                    // Removes the domain prefix, as for the owner, so "DOMAIN\svc"
                                    // is looked up as "svc".
                                    if (accountName.Contains("\\"))
                                    {
                                        accountName = accountName.Substring(accountName.LastIndexOf("\\") + 1);
                                    }

                                    SiteUser currentSPUser = destinationWeb.GetUserInfo(accountName);
                                    if (currentSPUser != null)
                                    {
                                        result = destinationWeb.CreateUserGroup(group,
                                                                                ownerMappingDetails,
                                                                                currentSPUser.AccountName,
                                                                                Resources.AD_DOMAINS,
                                                                                currentSPUser.AccountName,
                                                                                isRoleAssociationRequired,
                                                                                ref failedUserMappingLog);
                                    }
                                    else
                                    {
                                        alternateMapping = string.Empty;
                                        // Tries the running identity through the account lookup
                                        // when it is not a site user.
                                        principalUser = destinationWeb.GetAccountInfo(accountName);
                                        if (principalUser != null)
                                        {
                                            alternateMapping = principalUser.AccountName;
                                        }

                                        if (!string.IsNullOrEmpty(alternateMapping))
                                        {
                                            result = destinationWeb.CreateUserGroup(group,
                                                                                    ownerMappingDetails,
                                                                                    alternateMapping,
                                                                                    Resources.AD_DOMAINS,
                                                                                    alternateMapping,
                                                                                    isRoleAssociationRequired,
                                                                                    ref failedUserMappingLog);
                                        }
                                        else
                                        {
                                            // No candidate resolved, so the group is not created
                                            // and InvalidOwner becomes the failure text.
                                            failedUserMappingLog = Resources.InvalidOwner;
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Any exception in the fallback is only logged. The result
                                    // stays false and err receives the failure log text below.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunner,
                                                                         Resources.CreateUserGroupFailed,
                                                                         Resources.UserNotAvailableMessage,
                                                                         ex.Message);
                                }
                            }
                        }

                        // On success the group ID is remembered in _xplicaCreatedGroupCollection.
                        // The ContainsKey check keeps a second success for the same ID from adding
                        // a duplicate key.
                        if (result)
                        {
                            _actionResult = (int)TaskStatus.Success;
                            _actionStatus = Resources.ActionResultSuccess;

                            if (!_xplicaCreatedGroupCollection.ContainsKey(group.GroupID.ToString()))
                            {
                                _xplicaCreatedGroupCollection.Add(group.GroupID.ToString(), group.GroupName);
                            }
                        }
                        else
                        {
                            // Failure is reported with TaskStatus.Overwrite as the result code,
                            // and the mapping log as the status. The same text goes to err.
                            _actionResult = (int)TaskStatus.Overwrite;
                            _actionStatus = failedUserMappingLog;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunner, Resources.CreateUserGroupFailed, _actionStatus);
                            err = failedUserMappingLog;
                            isSuccess = false;
                        }
                        
                        // Runs after the result fields are set on either outcome, so the tracked
                        // row reflects this group.
                        TrackImportProcess();
                    }
                    else
                    {
                        {
                            // For non-domain groups the owner may itself be a group on the
                            // destination web, and it is looked up by name here.
                            UserGroup userGroup = destinationWeb.GetUserGroup(groupOwner, true);

                            bool result = false;

                            foreach (SiteUser user in group.SourceUsersDetails)
                            {
                                string email = string.Empty;
                                string azureId = string.Empty;
                                string mappedUser = string.Empty;
                                string userStatus = string.Empty;

                                System.Collections.Generic.Dictionary<string, string> userinformations = srcWeb
                                    .GetAccountInfo(user.UserID.ToString(),
                                                    UserIDQueryType.UserID, true);
                                if (userinformations != null)
                                {
                                    azureId = userinformations["AzureID"].ToString();
                                    email = userinformations["Email"].ToString();
                                }

                                if (azureId != string.Empty || email != string.Empty)
                                {
                                    if (QueryMappedUser(azureId, false,
                                                        ref mappedUser,
                                                        ref userStatus,
                                                        ref email))
                                    {
                                        AddUserMappingRow(azureId, mappedUser);
                                    }
                                    else if (QueryMappedDomain(azureId,
                                                               ref mappedUser,
                                                               ref userStatus))
                                    {
                                        AddUserMappingRow(azureId, mappedUser);
                                    }
                                    else
                                    {
                                        QueryEmailMapping(email, azureId, ref mappedUser, ref userStatus);
                                    }

                                    if (userStatus != _COMPLETE && userStatus != _FAILED)
                                    {
                                        ownerMappingDetails.Add(new GroupOwnerMapping(azureId, mappedUser));
                                        azureId = mappedUser;
                                    }
                                }
                            }

                            // When the owner group exists, it is passed as the owner with
                            // AD_GROUPS, and the default owner fills the other owner argument.
                            if (userGroup != null)
                            {
                                result = destinationWeb.CreateUserGroup(group,
                                                                        ownerMappingDetails,
                                                                        userGroup.GroupName,
                                                                        Resources.AD_GROUPS,
                                                                        Resources.DefaultOwner,
                                                                        isRoleAssociationRequired,
                                                                        ref failedUserMappingLog);                                
                            }
                            else
                            {
                                // Without a destination owner group, the group is created under
                                // the default owner.
                                if (destinationWeb.CreateUserGroup(group,
                                    ownerMappingDetails,
                                    Resources.DefaultOwner,
                                    Resources.AD_DOMAINS,
                                    Resources.DefaultOwner,
                                    isRoleAssociationRequired,
                                    ref failedUserMappingLog))
                                {
                                    result = true;
                                    // When the real owner was not the default owner, the group and
                                    // its intended owner are recorded in _groupIds, but only when
                                    // that collection is not null.
                                    if (!string.Equals(groupOwner, Resources.DefaultOwner, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (_groupIds != null)
                                        {
                                            _groupIds.Add(group,
                                                          groupOwner);
                                        }
                                    }
                                }
                            }

                            // Both outcomes set the result fields before TrackImportProcess. On
                            // failure, tracking runs before the error is logged, and err and the
                            // return value are set.
                            if (result)
                            {
                                _actionResult = (int)TaskStatus.Success;
                                _actionStatus = Resources.ActionResultSuccess;
                                if (!_xplicaCreatedGroupCollection.ContainsKey(group.GroupID.ToString()))
                                {
                                    _xplicaCreatedGroupCollection.Add(group.GroupID.ToString(), group.GroupName);
                                }
                                TrackImportProcess();
                            }
                            else
                            {
                                _actionResult = (int)TaskStatus.Overwrite;
                                _actionStatus = failedUserMappingLog;
                                TrackImportProcess();
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunner, Resources.CreateUserGroupFailed, _actionStatus);
                                err = failedUserMappingLog;
                                isSuccess = false;
                            }
                        }                        
                    }
                        
                }
                else
                {
                    // Reached when the owner resolved to the group's own ID. The status and err
                    // both name the group and that owner value.
                    _actionResult = (int)TaskStatus.Overwrite;
                    _actionStatus = Resources.GroupOwnerMissing + group.GroupName + Resources.GroupOwner + groupOwner + Resources.GroupNotFount1;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunner, Resources.CreateUserGroupFailed, _actionStatus);
                    TrackImportProcess();
                    err = Resources.GroupOwnerMissing + group.GroupName + Resources.GroupOwner + groupOwner + Resources.GroupNotFount1;
                    isSuccess = false;
                }
            }
            catch (Exception ex)
            {
                // Exceptions from lookups or creation are logged without changing the return
                // value.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunner,Resources.CreateUserGroupFailed ,ex.Message);
            }
            return isSuccess;
        }

        /// <summary>
        /// Applies the configured action to a group that already exists on the destination. Ignore
        /// merges into the existing group without deleting it. Overwrite deletes the destination
        /// group first and continues only if RemoveUserGroup returns true. Any other option does
        /// nothing. The result and error text from UpdateGroup are discarded here.
        /// </summary>
        private void UpdateUserGroups(bool isRoleAssociationRequired, UserGroup sourceGroup, UserGroup destinationGroup)
        {
            try
            {
                WebBase destWeb;
                // The destination list's parent web is used when a list is the target, and the
                // destination web otherwise.
                if (_destinationList != null)
                {
                    destWeb = _destinationList.ParentWeb;
                }
                else
                {
                    destWeb = _destinationWeb;
                }

                string status = string.Empty;
                if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Ignore)
                {
                    string errorMessage = string.Empty;
                    UpdateGroup(sourceGroup, destinationGroup, destWeb, isRoleAssociationRequired, false, ref errorMessage);
                }
                else if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                {
                    string errorMessage = string.Empty;
                    // If removal fails, UpdateGroup is skipped and no tracking entry is written
                    // for this group.
                    if (destWeb.RemoveUserGroup(destinationGroup.GroupName, false))
                    {
                        UpdateGroup(sourceGroup, destinationGroup, destWeb, isRoleAssociationRequired, true, ref errorMessage);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunner, Resources.ActionResultError, ex.Message);
            }
        }

        /// <summary>
        /// Updates an existing destination group from the source group. It applies the permission
        /// mappings, optionally replaces its role bindings, adds the mapped members, and then
        /// records the outcome. It returns false when either the permission step or the member step
        /// reports an error.
        /// </summary>
        private bool UpdateGroup(UserGroup sourceGroup, UserGroup destinationGroup, WebBase destinationWeb, bool isRoleAsspciationRequired, bool isOverWritten, ref string err)
        {
            bool isSuccess = true;
            string result = string.Empty;
            string mappingError = string.Empty;
            // These fields are set before the try, so a null group throws to the caller instead of
            // being logged here.
            _actionDestinationItemName = destinationGroup.GroupName;
            _actionSourceItemName = sourceGroup.GroupName;
            List<Exporting.Report.GroupOwnerMapping> ownerMappingDetails = new List<Exporting.Report.GroupOwnerMapping>();
            try
            {
                _actionName = (Resources.MigratingGroup + _actionSourceItemName);
                UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                List<string> existingPermissionList = new List<string>();
                List<Permission> destinationPermissionList = new List<Permission>();
                // Uses the same mapping rules as CreateUserGroup, including global mode decided by
                // the first entry and comma splitting without trimming. Here the rules change
                // sourceGroup.Permissions, which is then used for the bindings below.
                if (_permissionMappingSettings.PermissionsMapping.PermissionsList.Count > 0)
                {
                    foreach (Permission p in sourceGroup.Permissions)
                    {
                        MappingPermissions permission = _permissionMappingSettings.PermissionsMapping.PermissionsList[0];
                        if (string.Equals(permission.Source, Resources.Global, StringComparison.InvariantCultureIgnoreCase))
                        {
                            string[] destinationRoles = permission.Destination.Split(',');

                            foreach (string destinationRole in destinationRoles)
                            {
                                if (_destinationWeb.GetRoleTemplate().GetRoleDefinition(destinationRole) != null)
                                {
                                    existingPermissionList.Add(destinationRole);
                                    destinationPermissionList.Add(_destinationWeb.GetRoleTemplate().GetRoleDefinition(destinationRole));
                                }
                            }
                            continue;
                        }
                        {
                            foreach (MappingPermissions mappingPermissions in _permissionMappingSettings.PermissionsMapping.PermissionsList)
                            {
                                string[] sourceRoles = mappingPermissions.Source.Split(',');
                                foreach (string sourceRole in sourceRoles)
                                {
                                    if (string.Equals(sourceRole, p.PermissionName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        string[] destinationRoles = mappingPermissions.Destination.Split(',');
                                        foreach (string destinationRole in destinationRoles)
                                        {
                                            if (_destinationWeb.GetRoleTemplate().GetRoleDefinition(destinationRole) != null)
                                            {
                                                existingPermissionList.Add(sourceRole);
                                                destinationPermissionList.Add(_destinationWeb.GetRoleTemplate().GetRoleDefinition(destinationRole));
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                    foreach (string existPermission in existingPermissionList)
                    {
                        sourceGroup.Permissions.RemoveByRoleName(existPermission);
                    }

                    foreach (Permission newPermission in destinationPermissionList)
                    {
                        sourceGroup.Permissions.AddPermission(newPermission);
                    }
                }
                // Permissions are touched only when role association is required; members are
                // synchronised either way.
                if (isRoleAsspciationRequired)
                {
                    // Role bindings are cleared through the client object model only for
                    // SharePoint 2010 and later.
                    if (destinationWeb.GetIfRequestManagerIsRemoting().GetSPVersion() >= SPVersionFamily.MOSS2010)
                    {
                        ClientContext destinationClientContext =
                            _destinationRequestManager.GetClientObject(
                                destinationWeb.GetSiteTitle());
                        // In Overwrite mode, every existing role binding of the destination
                        // principal is removed before the new bindings are added.
                        if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                        {
                            try
                            {
                                if (destinationGroup.IsDomain())
                                {
                                    // A domain group is resolved as a user principal with
                                    // EnsureUser; a SharePoint group is resolved by name from
                                    // SiteGroups.
                                    Microsoft.SharePoint.Client.User destinationUser = destinationClientContext.Web.EnsureUser(destinationGroup.GroupName);
                                    destinationClientContext.Load(destinationUser);
                                    destinationClientContext.Load(destinationClientContext.Web.RoleAssignments);
                                    // The first ExecuteQuery loads the principal and the web's
                                    // role assignments, which GetByPrincipal needs. The second
                                    // sends the removal of the bindings.
                                    destinationClientContext.ExecuteQuery();
                                    Microsoft.SharePoint.Client.RoleAssignment roleAssignments = destinationClientContext.Web.RoleAssignments.GetByPrincipal(destinationUser);
                                    roleAssignments.RoleDefinitionBindings.RemoveAll();
                                    roleAssignments.Update();
                                    destinationClientContext.ExecuteQuery();
                                }
                                else
                                {
                                    // The same two-step load and clear is applied to a SharePoint
                                    // group principal.
                                    Microsoft.SharePoint.Client.Group destinationSpGroup = destinationClientContext.Web.SiteGroups.GetByName(destinationGroup.GroupName);
                                    destinationClientContext.Load(destinationSpGroup);
                                    destinationClientContext.Load(destinationClientContext.Web.RoleAssignments);
                                    destinationClientContext.ExecuteQuery();
                                    Microsoft.SharePoint.Client.RoleAssignment roleAssignments = destinationClientContext.Web.RoleAssignments.GetByPrincipal(destinationSpGroup);
                                    roleAssignments.RoleDefinitionBindings.RemoveAll();
                                    roleAssignments.Update();
                                    destinationClientContext.ExecuteQuery();
                                }
                            }
                            catch (Exception)
                            {

                            }
                        }
                    }

                    // Domain groups are bound to the source permissions by name through the client
                    // object model; other groups go through SetPermissionToPermissionLevels.
                    if (destinationGroup.IsDomain())
                    {
                        try
                        {
                            if (destinationWeb.GetIfRequestManagerIsRemoting().GetSPVersion() >= SPVersionFamily.MOSS2010)
                            {
                                ClientContext destinationClientContext =
                                    _destinationRequestManager.GetClientObject(
                                        destinationWeb.GetSiteTitle());
                                // The principal is loaded before the binding collection is built,
                                // so that it can be used in RoleAssignments.Add.
                                Microsoft.SharePoint.Client.User destinationUser = destinationClientContext.Web.EnsureUser(destinationGroup.GroupName);
                                destinationClientContext.Load(destinationUser);
                                destinationClientContext.ExecuteQuery();
                                RoleDefinitionBindingCollection bindingCollection = new RoleDefinitionBindingCollection(destinationClientContext);
                                foreach (Permission permission in sourceGroup.Permissions)
                                {
                                    // Permissions named "None", compared case-insensitively, are
                                    // not bound.
                                    if (!string.Equals("None", permission.PermissionName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        bindingCollection.Add(destinationClientContext.Web.RoleDefinitions.GetByName(permission.PermissionName));
                                    }
                                }

                                // Adds a single role assignment that holds all collected bindings,
                                // then sends it in one request.
                                destinationClientContext.Web.RoleAssignments.Add(destinationUser, bindingCollection).Update();
                                destinationClientContext.ExecuteQuery();
                            }
                        }
                        catch (Exception ex)
                        {
                            // A failure is logged with both group names; the method then goes on
                            // to synchronise members.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunner, Resources.ErrorUpdateAdGroupPermissions, destinationGroup.GroupName, sourceGroup.GroupName, ex.Message);
                        }
                    }
                    else
                    {
                        // Any text left in result marks the permission step as failed in the check
                        // below.
                        destinationWeb.SetPermissionToPermissionLevels(sourceGroup.Permissions, destinationGroup.GroupName, null, ref result);
                    }
                }
                // Same member mapping as CreateUserGroup. Here member details always come from
                // _sourceWeb with false as the last argument, and missing "AzureID" or "Email"
                // keys throw to the outer catch.
                foreach (SiteUser user in sourceGroup.SourceUsersDetails)
                {
                    string email = string.Empty;
                    string azureId = string.Empty;
                    string mappedUser = string.Empty;
                    string userStatus = string.Empty;
                    System.Collections.Generic.Dictionary<string, string> userinformations = _sourceWeb
                                                                        .GetAccountInfo(user.UserID.ToString(),
                                                                                        UserIDQueryType.UserID, false);
                    if (userinformations != null)
                    {
                        azureId = userinformations["AzureID"].ToString();
                        email = userinformations["Email"].ToString();
                    }

                    if (azureId != string.Empty || email != string.Empty)
                    {
                        if (QueryMappedUser(azureId, false,
                                            ref mappedUser,
                                            ref userStatus, ref email))
                        {
                            AddUserMappingRow(azureId, mappedUser);
                        }
                        else if (QueryMappedDomain(azureId,
                                                   ref mappedUser,
                                                   ref userStatus))
                        {
                            AddUserMappingRow(azureId, mappedUser);
                        }
                        else
                        {
                            QueryEmailMapping(email, azureId, ref mappedUser, ref userStatus);
                        }

                        if (userStatus != _COMPLETE && userStatus != _FAILED)
                        {
                            ownerMappingDetails.Add(new GroupOwnerMapping(azureId, mappedUser));
                            azureId = mappedUser;
                        }
                    }
                }
                // Adds all source members to the destination group, passing the mapped pairs.
                // Mapping problems are reported through mappingError.
                destinationWeb.SetUsersToUserGroup(sourceGroup.SourceUsersDetails, ownerMappingDetails, destinationGroup.GroupName, null, ref mappingError);

                // Either error text marks the update as failed. err receives only mappingError,
                // even when the failure came from the permission step.
                if (result != string.Empty || mappingError != string.Empty)
                {
                    if (isOverWritten)
                    {
                        _actionStatus = Resources.UserGroupOverwriteFailed;
                    }
                    else
                    {
                        _actionStatus = Resources.UserGroupUpdateFailed;
                    }
                    // Failure uses TaskStatus.Overwrite as its result code, with the mapping error
                    // in the remarks.
                    _actionResult = (int)TaskStatus.Overwrite;
                    _actionRemarks = mappingError;
                    TrackImportProcess();
                    err = mappingError;
                    isSuccess = false;
                }
                else
                {
                    _actionResult = (int)TaskStatus.Success;
                    // A successful merge without overwrite is reported as a partial success, and
                    // an overwrite is reported as an overwrite success.
                    if (!isOverWritten)
                    {
                        _actionStatus = Resources.UserGroupPartialSuccess;
                    }
                    else
                    {
                        _actionStatus = Resources.UserGroupOverwriteSuccess;
                    }
                    TrackImportProcess();
                }
            }
            catch (Exception ex)
            {
                // Logged with both group names. The method returns isSuccess as it stood, which is
                // true unless the failure branch had already run.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunner, Resources.ActionResultError, destinationGroup.GroupName, sourceGroup.GroupName, ex.Message);
            }
            return isSuccess;
        }
        #endregion

        #region "Permission Setting"
        /// <summary>
        /// Copies one source role definition to the destination web when role migration is on. A
        /// role missing by name is created. An existing role is updated unless the option for
        /// existing roles is Ignore.
        /// </summary>
        private void MigrateRole(Permission sourceRole)
        {
            try
            {
                // When role migration is off, nothing is done, including the cache flush.
                if (_taskSettings.PermissionSettings.migrateRoles == SPPermissionSettings.PermissionOption.yes)
                {
                    try
                    {
                        // Roles are matched by name alone.
                        Permission destinationRole = _destinationWeb.GetRoleTemplate().GetRoleDefinition(sourceRole.PermissionName);
                        if (destinationRole == null)
                        {
                            CreateRole(sourceRole);
                        }
                        else if (_taskSettings.PermissionSettings.migrateRolesIfAvailable != SPPermissionSettings.updateObjectsOption.Ignore)
                        {
                            // Reached only when the role exists and the option for existing roles
                            // is not Ignore.
                            UpdateRole(sourceRole, destinationRole);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunner, Resources.RoleMigrateFailed, ex.Message);
                    }
                    finally
                    {
                        // Runs in finally, so the destination web's cache is flushed even when the
                        // create or update step throws.
                        _destinationWeb.FlushCache();
                    }
                }
            }
            catch (Exception ex)
            {
                // The outer catch logs failures that occur outside the inner try, such as reading
                // the permission settings.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.TaskRunner, Resources.RoleMigrateFailed, ex.Message);
            }
        }
        #endregion
    }
}
