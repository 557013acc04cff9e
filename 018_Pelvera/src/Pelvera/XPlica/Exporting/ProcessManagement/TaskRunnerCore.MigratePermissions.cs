/*
 * Migrates SharePoint permission settings from a source list or web to its destination. It breaks
 * role inheritance on the destination when the source has unique role assignments, copies group
 * owners, and passes list-level work to MigrateListPermissions. Each step is gated by
 * `_taskSettings.PermissionSettings` (option, optionType, migrateUserAndUserGroups). Group owner
 * pairs are read from `_groupIds` after `_sourceWeb.LoadWithGroups` runs with a
 * `PermissionsRequestHandler` registered. The owner is set through the client object model when
 * both farms report a version family of 2 or higher, and through MigrateGroupOwner otherwise.
 * Every method catches its own exceptions and logs only the message.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Web.Services.Protocols;
using Microsoft.SharePoint.Client;
using Pelvera.Common.CSOM.Utilities;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.GUI.Controls;

using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.SOM;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        /// <summary>
        /// Column mapping used by EnsureViewDeletion; when null, or when the task's
        /// ColumnMappingTemplate is empty, fields are compared by title and display name only.
        /// </summary>
        private MappingSettings _columnMappingSettings = null;
        /// <summary>
        /// Decides site-level behaviour in MigratePermissions; it overwrites whatever the caller
        /// passes as isSiteLevelMigration.
        /// </summary>
        private bool _isWebLevelPermission = false;
        /// <summary>
        /// Set by MigratePermissions from whichever version-family branch matches; if none matches,
        /// it keeps its earlier value.
        /// </summary>
        private bool _listHasUniqueRole = false;
        private Exporting.Model.TaskSettings _taskSettings;
        /// <summary>
        /// Only null-checked here: MigratePermissions does nothing while it is null.
        /// </summary>
        private WebDetailsCache _webDetailsCache = null;
        /// <summary>
        /// Once-only guard: after the first site-level owner pass in MigratePermissions, later
        /// calls on this instance skip group owner work.
        /// </summary>
        private bool _hasSiteUserGroupMigrated = false;
        /// <summary>
        /// Remote updater used to read unique role assignments when the source web application's
        /// version family is X64.
        /// </summary>
        private SPMetadataRemoteUpdater _x64updaterSource = null;
        /// <summary>
        /// Returns true only when every field of sourceView is found in _destinationList. Example:
        /// a view with 3 fields of which 2 match gives count 2, so the result is false. A view with
        /// no fields gives 0 == 0, so the result is true.
        /// </summary>
        private bool EnsureViewDeletion(SPView sourceView, SPView destinationView)
        {
            bool isViewDeleted = false;
            int count = 0;
            // count grows by at most one for a single source field, even when its display name and
            // several mapped destination names all exist in the destination list.
            foreach (SPField field in sourceView.ViewFields)
            {
                // Iterate the loop until source field found in destination view field section or existing field of destination view is exhausted
                bool fieldNotFound = true;
                foreach (SPField destField in _destinationList.Fields)
                {
                    // Defaults to the destination field's own title; a mapping entry can replace
                    // it below.
                    string destFieldName = destField.Title;
                    if (_columnMappingSettings != null && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                    {
                        IEnumerable<MappingColumns> mappedDestColName = null;
                        // Mapping by Source against the source field's Title applies only when
                        // UseInternalNameForMapping is set; the fallback below handles the
                        // opposite setting.
                        if (_taskSettings.Lookup.UseInternalNameForMapping)
                        {
                            mappedDestColName = _columnMappingSettings.ColumnMapping.columns.Where(targetColumn => targetColumn.type == SMConstants.LIST && string.Equals(targetColumn.Source, field.Title, StringComparison.InvariantCultureIgnoreCase));
                            if (mappedDestColName != null && mappedDestColName.Count() > 0)
                            {
                                foreach (MappingColumns _match in mappedDestColName)
                                {
                                    if (string.Compare(destField.Title, _match.Destination, StringComparison.InvariantCultureIgnoreCase) == 0)
                                    {
                                        // Keeps the mapping's Destination spelling, which matches
                                        // destField.Title ignoring case, so the check below can
                                        // compare it with the exact casing from the mapping.
                                        destFieldName = _match.Destination;
                                    }
                                }
                            }
                        }
                    }

                    // Ordinal, case-sensitive comparison of the source field's Title against the
                    // chosen destination name.
                    if (string.Equals(field.Title, destFieldName))
                    {
                        // Increment the count variable when source field found in destination list
                        count++;
                        fieldNotFound = false;
                        // Stops at the first match so one source field never adds more than one to
                        // count.
                        break;
                    }
                }

                if (fieldNotFound)
                {
                    // Candidate names for the fallback lookup: the source display name first, then
                    // any mapped destinations not already listed.
                    List<string> destFieldNames = new List<string>();
                    destFieldNames.Add(field.DisplayName);
                    if (_columnMappingSettings != null && _taskSettings.Lookup.ColumnMappingTemplate != string.Empty)
                    {
                        IEnumerable<MappingColumns> mappedDestColName = null;
                        // This branch matches mapping Source against DisplayName, so it runs only
                        // when UseInternalNameForMapping is false. The two passes never both use
                        // the mapping for the same task.
                        if (!_taskSettings.Lookup.UseInternalNameForMapping)
                        {
                            mappedDestColName = _columnMappingSettings.ColumnMapping.columns.Where(targetColumn => targetColumn.type == SMConstants.LIST && string.Equals(targetColumn.Source, field.DisplayName, StringComparison.InvariantCultureIgnoreCase));
                            if (mappedDestColName != null && mappedDestColName.Count() > 0)
                            {
                                foreach (MappingColumns _match in mappedDestColName)
                                {
                                    if (!destFieldNames.Contains(_match.Destination))
                                    {
                                        destFieldNames.Add(_match.Destination);
                                    }
                                }
                            }
                        }
                    }

                    foreach (string destFieldName in destFieldNames)
                    {
                        // Looks up each candidate title in turn; the first one that returns a
                        // field counts once and ends the search.
                        if (_destinationList.Fields.GetByTitle(destFieldName) != null)
                        {
                            count++;
                            break;
                        }
                    }
                }
            }

            // Compares against the view's field total, so a field matched by neither pass makes
            // the result false.
            if (count == sourceView.ViewFields.Count)
            {
                isViewDeleted = true;
            }
            return isViewDeleted;
        }
        // IsRomWSAccessible: TaskRunnerCore.ListsAndMetadataFiles holds the fuller copy (the destination server-service client's answer),
        // which MigratePermissions below reads.

        private void MigratePermissions(bool isSiteLevelMigration, bool isItemLevel)
        {
            try
            {
                // The parameter is replaced at once, so the caller's isSiteLevelMigration argument
                // has no effect on what follows.
                isSiteLevelMigration = _isWebLevelPermission;

                if (_taskSettings.PermissionSettings.option != Exporting.Model.SPPermissionSettings.PermissionOption.DoNotMigrate)
                {
                    if (_webDetailsCache != null)
                    {
                        // Nothing is migrated when source and destination share a web URL. The
                        // string comparison is ordinal and case-sensitive.
                        if (!_sourceList.WebDetails.Url.Equals(_destinationList.WebDetails.Url))
                        {
                            if ((int)(_destinationList.WebDetails.WebApplication.VersionFamily) >= 2)
                            {
                                // Switched on for the duration of the work and reset at the end of
                                // this block from IsRomWSAccessible and UseCsomApi.
                                _destinationList.RequestManager.ServerSideRequestMode = true;
                            }

                            // The branches are tried in order, so an X64 source with an updater
                            // uses the updater even if the later numeric check would also match.
                            if (_sourceList.WebDetails.WebApplication.VersionFamily ==
                                SPVersionFamily.X64 && _x64updaterSource != null)
                            {
                                _listHasUniqueRole = _x64updaterSource.HasUniqueRoleAssignments(_sourceList.ListGuid);
                            }
                            else if ((int)_sourceList.WebDetails.WebApplication.VersionFamily >= 2)
                            {
                                _listHasUniqueRole = _sourceList.HasUniqueRoleAssignments();
                            }
                            else if (_sourceList.WebDetails.WebApplication.VersionFamily ==
                                SPVersionFamily.X86)
                            {
                                // X86 sources are loaded under the system account before asking
                                // for unique role assignments.
                                _sourceList.LoadWithSystemAccount();
                                _listHasUniqueRole = _sourceList.HasUniqueRoleAssignments();
                            }

                            if (isSiteLevelMigration)
                            {
                                if (_taskSettings.PermissionSettings.optionType ==
                                    Exporting.Model.SPPermissionSettings.PermissionOptionType.Site ||
                                    _taskSettings.PermissionSettings.optionType ==
                                    Exporting.Model.SPPermissionSettings.PermissionOptionType.Both)
                                {
                                    if (_sourceWeb.HasUniqueRoleAssignments())
                                    {
                                        // Breaks inheritance on the destination list's web only
                                        // when the source web has its own role assignments.
                                        _destinationList.WebDetails.SetupUniqueRoleAssignments();
                                    }

                                }
                            }



                            // Needs user/group migration enabled, site-level mode, and no earlier
                            // pass on this instance.
                            if (!(_taskSettings.PermissionSettings.migrateUserAndUserGroups == Exporting.Model.SPPermissionSettings.PermissionOption.DoNotMigrate) && (isSiteLevelMigration) && (!_hasSiteUserGroupMigrated))
                            {
                                if (_taskSettings.PermissionSettings.optionType ==
                                    Exporting.Model.SPPermissionSettings.PermissionOptionType.Site ||
                                    _taskSettings.PermissionSettings.optionType ==
                                    Exporting.Model.SPPermissionSettings.PermissionOptionType.Both)
                                {

                                    // Set before any group is processed, so a failure partway
                                    // through still stops a retry on a later call.
                                    _hasSiteUserGroupMigrated = true;
                                    RequestHandler requestHandler = new PermissionsRequestHandler(this, null, true);
                                    _sourceWeb.AddRequest(requestHandler);
                                    // Loads the source web's groups with the handler registered;
                                    // `_groupIds` is read right after this call.
                                    _sourceWeb.LoadWithGroups(requestHandler);
                                    if (_groupIds.Count > 0)
                                    {
                                        // Each entry pairs a source group (Key) with the name of
                                        // the group that should own it (Value).
                                        foreach (KeyValuePair<SPGroup, string> sGroupID in _groupIds)
                                        {
                                            if ((int)_sourceWeb.WebApplication.VersionFamily >= 2 && (int)_destinationWeb.WebApplication.VersionFamily >= 2)
                                            {
                                                // A new destination context per group means one
                                                // ExecuteQuery round trip per group.
                                                var destinationContext = _destinationRequestManager.CreateNewClientContext(_destinationList.WebDetails.Url);
                                                var sourceGroup = destinationContext.Web.SiteGroups.GetByName(sGroupID.Key.Title);
                                                var destPrincipal = destinationContext.Web.SiteGroups.GetByName(sGroupID.Value);
                                                // Both the group and its new owner are looked up by
                                                // name on the destination site, using the source
                                                // group's title.
                                                sourceGroup.Owner = destPrincipal;
                                                sourceGroup.Update();
                                                destinationContext.ExecuteQuery();
                                            }
                                            else
                                            {
                                                string statusMessage = string.Empty;
                                                // Older farms use the web-service path; a false
                                                // result is logged, and the loop goes on to the next
                                                // group.
                                                bool status = _destinationList.WebDetails.MigrateGroupOwner(sGroupID.Key.Title, sGroupID.Value, SMConstants.OWNER, sGroupID.Key.NewGroupId, ref statusMessage);
                                                if (!status)
                                                {
                                                    _actionStatus = ("Could not set the owner for group " + sGroupID.Key.Title + " as " + sGroupID.Value + Environment.NewLine);
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SMConstants.SITE_USERS_GROUP, SMConstants.GROUP_PERMISSION, _actionStatus);
                                                }
                                            }
                                        }
                                    }

                                    // Unregisters the handler added above, so later loads on
                                    // `_sourceWeb` don't use it.
                                    _sourceWeb.RemoveRequest(requestHandler);
                                }
                            }
                            // Item-level calls skip list permissions; only List or Both option
                            // types reach MigrateListPermissions.
                            if (!isItemLevel)
                            {
                                if (_taskSettings.PermissionSettings.optionType ==
                                    Exporting.Model.SPPermissionSettings.PermissionOptionType.List ||
                                    _taskSettings.PermissionSettings.optionType ==
                                    Exporting.Model.SPPermissionSettings.PermissionOptionType.Both)
                                {
                                    MigrateListPermissions();
                                }
                            }
                            // Reset happens only when no exception was thrown; otherwise the mode
                            // set above stays in place.
                            _destinationList.RequestManager.ServerSideRequestMode = !IsRomWSAccessible &&
                                    _taskSettings.ItemOptions.UseCsomApi;
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                // Any failure in the block ends the whole migration for this call, and only the
                // exception message is logged.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SMConstants.SITE_USERS_GROUP, SMConstants.MIGRATE_ERROR,
                    exception.Message);
            }
        }



        /// <summary>
        /// Web-level counterpart of the site branch in MigratePermissions. It works on
        /// `_destinationWeb`, does not check `_webDetailsCache`, and does not read or set
        /// `_hasSiteUserGroupMigrated`, so it repeats owner work on every call.
        /// </summary>
        private void MigrateSitePermissions()
        {
            try
            {
                if (_taskSettings.PermissionSettings.option != Exporting.Model.SPPermissionSettings.PermissionOption.DoNotMigrate)
                {
                    // Returns unless optionType is Site or Both.
                    if (_taskSettings.PermissionSettings.optionType !=
                        Exporting.Model.SPPermissionSettings.PermissionOptionType.Site &&
                        _taskSettings.PermissionSettings.optionType !=
                        Exporting.Model.SPPermissionSettings.PermissionOptionType.Both) return;
                    if (_sourceWeb.Url.Equals(_destinationWeb.Url))
                    {
                        return;
                    }

                    // Inheritance is broken on the destination web before the user/group check, so
                    // this happens even when user and group migration is off.
                    if (_sourceWeb.HasUniqueRoleAssignments())
                    {
                        _destinationWeb.SetupUniqueRoleAssignments();
                    }
                    if (_taskSettings.PermissionSettings.migrateUserAndUserGroups ==
                        Exporting.Model.SPPermissionSettings.PermissionOption.DoNotMigrate) return;
                    RequestHandler requestHandler = new PermissionsRequestHandler(this, null, true);
                    _sourceWeb.AddRequest(requestHandler);

                    _sourceWeb.LoadWithGroups(requestHandler);

                    if (_groupIds.Count > 0)
                    {
                        foreach (KeyValuePair<SPGroup, string> sGroupID in _groupIds)
                        {
                            // Same owner-copy choice as in MigratePermissions: the client object
                            // model when both farms are version family 2 or higher, otherwise
                            // MigrateGroupOwner.
                            if ((int)_sourceWeb.WebApplication.VersionFamily >= 2 && (int)_destinationWeb.WebApplication.VersionFamily >= 2)
                            {
                                
                                var destinationContext = _destinationRequestManager.CreateNewClientContext(_destinationWeb.Url);
                                var sourceGroup = destinationContext.Web.SiteGroups.GetByName(sGroupID.Key.Title);
                                var destPrincipal = destinationContext.Web.SiteGroups.GetByName(sGroupID.Value);
                                sourceGroup.Owner = destPrincipal;
                                sourceGroup.Update();
                                destinationContext.ExecuteQuery();
                            }
                            else
                            {
                                string statusMessage = string.Empty;
                                bool status = _destinationWeb.MigrateGroupOwner(sGroupID.Key.Title, sGroupID.Value,
                                    SMConstants.OWNER, sGroupID.Key.NewGroupId, ref statusMessage);
                                if (!status)
                                {
                                    _actionStatus = ("Could not set the owner for group " + sGroupID.Key.Title +
                                                     " as " + sGroupID.Value + Environment.NewLine);
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(SMConstants.SITE_USERS_GROUP,
                                        SMConstants.SITE_PERMISSION_ERROR, _actionStatus);
                                }
                            }
                        }
                    }

                    // Reached only when no exception occurs; the catch below logs only the
                    // message.
                    _sourceWeb.RemoveRequest(requestHandler);
                }
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SMConstants.SITE_USERS_GROUP, SMConstants.SITE_PERMISSION_ERROR,
                    exception.Message);
            }
        }


        /// <summary>
        /// Records a user-mapping row for the group when a mapped user or mapped domain is found;
        /// otherwise it tries email mapping without recording a row. It then updates or creates the
        /// destination group.
        /// </summary>
        private void MigrateGroup(bool isRoleAssociationRequired, SPGroup sourceGroup)
        {
            try
            {
                string queryUserMatch = string.Empty, destinationGroupName = SM15Constants.EMPTYSTRING, loginName = string.Empty;

                // The lookups run in order and stop at the first success: mapped user, then mapped
                // domain, then email mapping.
                if (QueryMappedUser(sourceGroup.Title, false, ref queryUserMatch, ref destinationGroupName, ref loginName))
                {
                    AddUserMappingRow(sourceGroup.Title, queryUserMatch);
                }
                else if (QueryMappedDomain(sourceGroup.Title, ref queryUserMatch, ref destinationGroupName))
                {
                    AddUserMappingRow(sourceGroup.Title, queryUserMatch);
                }
                else
                {
                    QueryEmailMapping(sourceGroup.Title, sourceGroup.Title, ref queryUserMatch, ref destinationGroupName);
                }

                // The destination group is looked up by the source group's title, not by
                // destinationGroupName from the mapping calls.
                var destinationGroup = _destinationWeb.FindUserGroupByName(sourceGroup.Title, true);

                // An existing group whose owner is a user goes to UpdateGroup. A missing group is
                // created. Any other existing group goes to UpdateUserGroups.
                if (destinationGroup != null && destinationGroup.OwnerPrincipalIsUser)
                {
                    var ownrStatus = string.Empty;
                    // The owner status returned through ownrStatus is not read afterwards.
                    UpdateGroup(sourceGroup, destinationGroup, _destinationWeb, isRoleAssociationRequired, true, ref ownrStatus);
                }
                else
                    if (destinationGroup == null)
                    {
                        CreateGroups(isRoleAssociationRequired, sourceGroup);
                    }
                    else UpdateUserGroups(isRoleAssociationRequired, sourceGroup, destinationGroup);


            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SMConstants.SITE_USERS_GROUP,
                    SMConstants.GROUP_CHECKOUT_ERROR, exception.Message);
            }
        }
        /// <summary>
        /// Sets the public _action* fields to the destination URL and group title, then calls
        /// CreateUserGroup. Failures are logged under GROUP_PERMISSION.
        /// </summary>
        private void CreateGroups(bool isRoleAssociationRequired, SPGroup sourceGroup)
        {
            try
            {
                string err = string.Empty;
                _actionDestination = _destinationWeb.Url;
                _actionDestinationItemName = sourceGroup.Title;
                _actionSourceItemName = sourceGroup.Title;

                // The error text returned through err is not read here.
                CreateUserGroup(sourceGroup, _destinationWeb, isRoleAssociationRequired, ref err);
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(SMConstants.SITE_USERS_GROUP,
                    SMConstants.GROUP_PERMISSION, exception.Message);
            }
        }


        #region Variables

        /// <summary>
        /// Public status fields: CreateGroups sets the source name, destination and destination
        /// name, and the owner-copy loops set `_actionStatus` to the last failure message before
        /// logging it.
        /// </summary>
        public string _actionSourceItemName = null;
        public string _actionDestination = null;
        public string _actionDestinationItemName = null;
        public string _actionStatus = null;


        #endregion
    }
    
}
