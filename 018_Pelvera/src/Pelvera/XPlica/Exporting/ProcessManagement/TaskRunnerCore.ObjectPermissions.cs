/*
 * Copies the permission entries of one migrated file or folder onto its counterpart in the
 * destination SharePoint list, choosing one of three routes from the source and destination site
 * versions. When both sides are SP2010 or later, the destination item's inheritance is broken and
 * a PermissionsRequestHandler is subscribed to the source object's FormPermissionBindingsRetrieved
 * event. When only the destination is, and _x64updaterSource is set, role assignments are pulled
 * in batches through _x64updaterSource and applied with the client object model; older
 * destinations are updated through _x64updater. Outcomes are reported through the _action fields
 * and TrackImportProcess, and the finally block resets WaitServiceResponse on the destination
 * request manager.
 */
using System;
using System.Collections.Generic;
using Microsoft.SharePoint.Client;
using Pelvera.Windows.Application.Logging;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.Authentication;
using Pelvera.XPlica.Exporting.SOM;
using System.Xml;
using Pelvera.XPlica.Exporting.Model;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
    {
        /// <summary>
        /// Migrates permission of given item.
        /// </summary>
        /// <param name="remoteObject">Item in source list that is being migrated</param>
        /// <param name="isFile">Whether the item is File of Folder</param>
        /// <param name="url">Item's url</param>
        public bool BreakRoleInheritance(IRemoteObject remoteObject, bool isFile, string url, string absoluteUrl, string sourceUrl, bool itemHasUniquerole)
        {
            // Stays true unless the SP2010-to-SP2010 route copies _canProceedItemMigration into
            // it. No catch below sets it to false, so an exception that ends in the -500 outcome
            // still returns true.
            bool result = true;
            // Passed by reference to TryCreateUnAvailableGroup on the pre-SP2010 source route. It
            // is declared once for the whole call and is not reset between rows.
            string groupName = string.Empty;

            // An exception not handled closer in lands in the catch at the end and abandons the
            // remaining rows. Examples are a malformed role binding XML string or int.Parse on a
            // non-numeric login on the web-service route.
            try
            {
                // The version checks compare the enum values as integers, so they rely on
                // SPVersionFamily values rising with the product version. A destination of SP2010
                // or later takes the client object model route; an older one takes the web-service
                // route in the else block.
                if ((int)_destinationList.SharepointSiteVersion >= (int)SPVersionFamily.SP2010)
                {
                    // When the task keeps inheritance as in the source and the source item does
                    // not have unique permissions, the destination item is left untouched. For
                    // pre-SP2010 sources the same test is made later, because there
                    // itemHasUniquerole is passed by reference to GetAssociatedPermissionBindings
                    // and read after that call.
                    if (_taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance ==
                        SPPermissionSettings.ListInheritanceOption.MaintainAsInSource &&
                        (int)_sourceList.SharepointSiteVersion >= (int)SPVersionFamily.SP2010 &&
                        !itemHasUniquerole)
                    {
                        // Returning here still runs the finally block below.
                        return true;
                    }

                    // WaitServiceResponse is switched on while this method works against the
                    // destination. The finally block switches it off again under the same
                    // IsRomWSAccessible condition.
                    if (IsRomWSAccessible)
                    {
                        _destinationList.RequestManager.WaitServiceResponse = true;
                    }

                    // The context is opened on the destination list's absolute URL and is disposed
                    // when this block ends. Both client object model routes run inside it.
                    using (ClientContext _destinationContext = _destinationRequestManager.GetClientContext(_destinationList.AbsoluteUrl))
                    {
                        // url is used as a server-relative file URL. ListItemAllFields gives the
                        // list item behind it, and that item receives the role assignments on both
                        // client object model routes.
                        ListItem destinationItem =
                            _destinationContext.Web.GetFileByServerRelativeUrl(url).ListItemAllFields;
                        // Two round trips follow. The first fetches the web and the names of its
                        // role definitions. The second fetches the site groups, the destination
                        // item and its existing role assignments.
                        _destinationContext.Load(_destinationContext.Web);
                        var roles = _destinationContext.Web.RoleDefinitions;
                        _destinationContext.LoadQuery(
                            roles.Include(role => role.Name));
                        _destinationContext.ExecuteQuery();
                        _destinationContext.Load(_destinationContext.Web.SiteGroups);
                        _destinationContext.Load(destinationItem);
                        _destinationContext.Load(destinationItem.RoleAssignments);
                        // Nothing is changed on the server up to this point. Each later change is
                        // sent by its own ExecuteQuery call on this context.
                        _destinationContext.ExecuteQuery();

                        // With an SP2010-or-later source, permissions are not read in this method.
                        // They are applied by PermissionsRequestHandler.MigratePermissions when
                        // the source object raises FormPermissionBindingsRetrieved.
                        // BreakRoleInheritance(false, false) passes copyRoleAssignments false, so
                        // no inherited entries are copied, and clearSubscopes false, so child
                        // objects keep their own settings. The call is only queued on the context;
                        // this route issues no ExecuteQuery after it.
                        if (
                            (int)_sourceList.SharepointSiteVersion >= (int)SPVersionFamily.SP2010)
                        {
                            //break inheritance
                            destinationItem.BreakRoleInheritance(false, false);

                            // The handler keeps this runner, the open context and the destination
                            // item, so it works on the same item that was loaded above.
                            PermissionsRequestHandler permissionHandler =
                                new PermissionsRequestHandler(this, _destinationContext, destinationItem);

                            // isFile must match the real type of remoteObject. The double cast
                            // through object throws InvalidCastException otherwise, and the outer
                            // catch reports that as -500.
                            if (isFile)
                            {
                                ((IFile)(object)remoteObject).FormPermissionBindingsRetrieved +=
                                    new FormPermissionBindingsEventHandler(
                                        permissionHandler.MigratePermissions);
                            }
                            else
                            {
                                ((IFolder)(object)remoteObject).FormPermissionBindingsRetrieved +=
                                    new FormPermissionBindingsEventHandler(
                                        permissionHandler.MigratePermissions);
                            }
                            // _canProceedItemMigration works as a one-shot flag. Its current value
                            // becomes the return value, and it is set back to true so the next
                            // item starts from true.
                            result = _canProceedItemMigration;
                            _canProceedItemMigration = true;
                        }
                        else if (
                           (int)_sourceList.SharepointSiteVersion < (int)SPVersionFamily.SP2010 && _x64updaterSource != null)
                        {
                            // indexCount counts the rows handled so far. It is passed back by
                            // reference on every fetch, so each call receives the running total.
                            int indexCount = 0;
                            bool canRetry = true;
                            // The do-while fetches again as long as canRetry is false when a batch
                            // has been processed. GetAssociatedPermissionBindings sets canRetry
                            // through its ref parameter.
                            do
                            {
                                // The same ref variables carry state into and out of each call.
                                // itemHasUniquerole, as left by this call, is what the inheritance
                                // check inside the row loop reads.
                                XPlicaListManagement12.RoleAssignment[] allRoleAssignments =
                            _x64updaterSource.GetAssociatedPermissionBindings(sourceUrl, ref itemHasUniquerole, ref indexCount, ref canRetry);

                                // A null result processes no rows. Whether another fetch follows
                                // then depends only on canRetry.
                                if (allRoleAssignments != null)
                                {
                                    foreach (XPlicaListManagement12.RoleAssignment row in allRoleAssignments)
                                    {
                                        // indexCount is raised before the null check, so null rows
                                        // still count toward the value passed to the next fetch.
                                        indexCount++;
                                        if (row != null)
                                        {
                                            // Checked per row here, after the fetch has updated
                                            // itemHasUniquerole. The first non-null row of an item
                                            // without unique permissions returns true before
                                            // anything is applied.
                                            if ((_taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance ==
                                             SPPermissionSettings.ListInheritanceOption.MaintainAsInSource) &&
                                             !itemHasUniquerole)
                                                return true;

                                            // roleType holds the member's role bindings as an XML
                                            // string, which is parsed further down.
                                            string roleType = row.RoleBindings;
                                            string sourceUser = string.Empty;
                                            string mappedUser = string.Empty;
                                            // groupUsersEmailcolumn starts as
                                            // MessageResource.Users and may be changed by the
                                            // mapping calls below. If it ends as any value other
                                            // than Users or SharePointGroup, a mapping applied and
                                            // sourceUser is replaced by mappedUser.
                                            string groupUsersEmailcolumn = MessageResource.Users;
                                            string emailColumn = string.Empty;
                                            // GetUserNameFromRomID turns the row's member ID into
                                            // the source account name that every later lookup
                                            // uses.
                                            sourceUser = _sourceList.GetUserNameFromRomID(row.MemberId);
                                            // Mappings are tried in order: an explicit user
                                            // mapping, then a domain mapping, then an email
                                            // mapping. Only the first two are recorded with
                                            // AddUserMappingRow.
                                            if (QueryMappedUser(sourceUser, false, ref mappedUser,
                                                ref groupUsersEmailcolumn, ref emailColumn))
                                            {
                                                AddUserMappingRow(sourceUser, mappedUser);
                                            }
                                            else if (QueryMappedDomain(sourceUser, ref mappedUser, ref groupUsersEmailcolumn))
                                            {
                                                AddUserMappingRow(sourceUser, mappedUser);
                                            }
                                            else
                                            {
                                                // emailColumn may already have been filled by
                                                // QueryMappedUser through its ref parameter before
                                                // it is passed here.
                                                QueryEmailMapping(emailColumn, sourceUser, ref mappedUser, ref groupUsersEmailcolumn);
                                            }

                                            // Example: if no mapping touched
                                            // groupUsersEmailcolumn, it still equals Users and
                                            // sourceUser keeps the source account name.
                                            if (groupUsersEmailcolumn != MessageResource.Users && groupUsersEmailcolumn != MessageResource.SharePointGroup)
                                            {
                                                sourceUser = mappedUser;
                                            }

                                            // This runs for every non-null row before the
                                            // empty-name check below, so it also runs for rows
                                            // that are skipped afterwards.
                                            TryCreateUnAvailableGroup(sourceUser, ref groupName);

                                            // The UI status shows the account name after mapping,
                                            // once per row.
                                            _actionName = ExportResource.CoreMigratingPermission + sourceUser;
                                            UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

                                            if (!result)
                                            {
                                                canRetry = true;
                                                break;
                                            }

                                            // Rows with an empty account name or no role binding
                                            // XML are skipped without any log entry.
                                            if (sourceUser != String.Empty &&
                                                !String.IsNullOrEmpty(roleType))
                                            {
                                                string isSameSource = string.Empty;
                                                // Inheritance is broken again for every applicable
                                                // row, without copying inherited entries. The queued
                                                // call goes to the server with whichever
                                                // ExecuteQuery on this context runs next.
                                                destinationItem.BreakRoleInheritance(false, false);
                                                // GetLogin can return two marker values,
                                                // MessageResource.Users and
                                                // MessageResource.SharePointGroup. Either marker
                                                // ends the row with a warning, _actionResult 2 and
                                                // no assignment. Any other value is tried below as a
                                                // destination site group ID.
                                                string migrateKey = _destinationList.GetLogin(
                                                    sourceUser, UserIDQueryType.PermissionMigration, ref isSameSource);

                                                if (migrateKey == MessageResource.Users)
                                                {
									                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverity.Warning, MessageResource.userGroup,
										                sourceUser, MessageResource.SourceUserMappingMessage);
									                // _actionResult 2 is used for both marker cases.
									                // Failures in this method use the negative codes -1,
									                // -5 and -500.
									                _actionResult = 2;
									                _actionStatus =
										                String.Format(MessageResource.MessageActivityPermissionMigration_RoleAssignmentAdding,
										                sourceUser);

									                //Update to Migration Statistics
									                TrackImportProcess();
                                                }
                                                else if (migrateKey == MessageResource.SharePointGroup)
                                                {
                                                    // Same outcome as the Users marker, but with the
                                                    // SharePoint group message.
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverity.Warning, MessageResource.userGroup,
										                sourceUser, MessageResource.SourceUserMappingSPGroupMessage);
									                _actionResult = 2;
									                _actionStatus =
										                String.Format(MessageResource.MessageActivityPermissionMigration_RoleAssignmentAddingSP,
										                sourceUser);

									                //Update to Migration Statistics
									                TrackImportProcess();
                                                }
                                                else
                                                {
                                                    // Exactly one of these ends up set. groupResult is
                                                    // set when migrateKey parses as an integer and names
                                                    // an existing site group; otherwise userResult comes
                                                    // from EnsureUser.
                                                    Principal groupResult = null;
                                                    User userResult = null;

                                                    // A non-numeric migrateKey makes int.Parse throw,
                                                    // and an unknown group ID makes ExecuteQuery throw.
                                                    // Both are swallowed so the row falls back to the
                                                    // user path. Example: migrateKey "7" loads site
                                                    // group 7, while a login name such as a domain
                                                    // account goes to EnsureUser.
                                                    try
                                                    {
                                                        groupResult =
                                                            _destinationContext.Web.SiteGroups.GetById(
                                                                int.Parse(migrateKey));
                                                        _destinationContext.Load(groupResult);
                                                        _destinationContext.ExecuteQuery();
                                                    }
                                                    catch (Exception)
                                                    {
                                                        groupResult = null;
                                                    }

                                                    if (groupResult == null)
                                                    {
                                                        // EnsureUser receives sourceUser, not migrateKey,
                                                        // and is only queued. The user is resolved by the
                                                        // next ExecuteQuery on the context.
                                                        userResult = _destinationContext.Web.EnsureUser(sourceUser);
                                                    }

                                                    // This try covers the Overwrite and Ignore handling
                                                    // for whichever principal was resolved. An exception
                                                    // that escapes the inner handlers is logged with
                                                    // _actionResult -1, and the row still goes on to the
                                                    // role bindings below.
                                                    try
                                                    {
                                                        if (groupResult != null)
                                                        {
                                                            // Overwrite clears the principal's existing role
                                                            // bindings on the item before the new ones are
                                                            // added. If that query fails, only a warning is
                                                            // logged and the row carries on.
                                                            if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                                                            {
                                                                try
                                                                {
                                                                    RoleAssignment ra = destinationItem.RoleAssignments.GetByPrincipal(groupResult);
                                                                    ra.RoleDefinitionBindings.RemoveAll();
                                                                    ra.Update();
                                                                    _destinationContext.ExecuteQuery();
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverity.Warning, ExportResource.FailedToRemoveRoleAssignment, ex.Message);
                                                                }
                                                            }

                                                            // Ignore keeps an existing assignment for the
                                                            // principal: when one loads, the rest of the row is
                                                            // skipped. A failed load is treated as no
                                                            // assignment, and the row continues.
                                                            if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Ignore)
                                                            {
                                                                RoleAssignment ra = null;
                                                                try
                                                                {
                                                                    ra = destinationItem.RoleAssignments.GetByPrincipal(groupResult);
                                                                    _destinationContext.Load(ra);
                                                                    _destinationContext.ExecuteQuery();
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ra = null;
                                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverity.Warning, ExportResource.FailedToRemoveRoleAssignment, ex.Message);
                                                                }

                                                                if (ra != null)
                                                                {
                                                                    // continue moves to the next row of
                                                                    // allRoleAssignments and skips the role binding step
                                                                    // for this principal.
                                                                    continue;
                                                                }
                                                            }
                                                        }
                                                        else
                                                        {
                                                            // Same Overwrite and Ignore handling as for a group,
                                                            // applied to the user returned by EnsureUser.
                                                            if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                                                            {
                                                                try
                                                                {
                                                                    RoleAssignment ra = destinationItem.RoleAssignments.GetByPrincipal(userResult);
                                                                    ra.RoleDefinitionBindings.RemoveAll();
                                                                    ra.Update();
                                                                    _destinationContext.ExecuteQuery();
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverity.Warning, ExportResource.FailedToRemoveRoleAssignment, ex.Message);
                                                                }
                                                            }

                                                            if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Ignore)
                                                            {
                                                                RoleAssignment ra = null;
                                                                try
                                                                {
                                                                    ra = destinationItem.RoleAssignments.GetByPrincipal(userResult);
                                                                    _destinationContext.Load(ra);
                                                                    _destinationContext.ExecuteQuery();
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ra = null;
                                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverity.Warning, ExportResource.FailedToRemoveRoleAssignment, ex.Message);
                                                                }

                                                                if (ra != null)
                                                                {
                                                                    continue;
                                                                }
                                                            }
                                                        }
                                                    }// this is for getting the role assignment by principal
                                                    catch (Exception ex)
                                                    {
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverity.Warning, MessageResource.userGroup,
                                                            sourceUser, ex.Message);
                                                        // _actionRemarks receives the exception text here.
                                                        // The marker cases above do not set it.
                                                        _actionRemarks = ex.Message;
                                                        _actionResult = -1;
                                                        _actionStatus =
                                                            String.Format(MessageResource.ImportUser_FailedToAddRole,
                                                            sourceUser);

                                                        //Update to Migration Statistics
                                                        TrackImportProcess();
                                                    } //catch

                                                    // The role binding XML is parsed outside the inner
                                                    // try blocks, so malformed XML in roleType goes to
                                                    // the outer catch and stops the remaining rows.
                                                    XmlDocument roleDefDoc = new XmlDocument();
                                                    roleDefDoc.LoadXml(roleType);

                                                    // roleBindings collects the destination role
                                                    // definitions for one principal.
                                                    // isGroupHasNoPermission stays true until a binding
                                                    // is added, and then decides whether an assignment
                                                    // is created at all.
                                                    RoleDefinitionBindingCollection roleBindings =
                                                        new RoleDefinitionBindingCollection(_destinationContext);
                                                    bool isRoleExists = false;
                                                    bool isGroupHasNoPermission = true;

                                                    // Each element named by
                                                    // MessageResource.PermissionNode carries one source
                                                    // role name in its MessageResource.name attribute.
                                                    // An element can add zero, one or several bindings.
                                                    foreach (XmlNode roleNode in roleDefDoc.GetElementsByTagName(MessageResource.PermissionNode))
                                                    {
                                                        // isRoleExists is reset for each element and only
                                                        // records whether a mapping produced a binding. The
                                                        // source-name fallback further down leaves it false.
                                                        isRoleExists = false;
                                                        string sourceRoleBinding =
                                                            roleNode.Attributes[MessageResource.name].Value;

                                                        // Source and Destination are comma-separated lists.
                                                        // Each entry is trimmed before it is compared,
                                                        // ignoring case, or looked up.
                                                        foreach (MappingPermissions roleMapping in _permissionMappingSettings.PermissionsMapping.PermissionsList)
                                                        {
                                                            // Example: a mapping with Source "Contribute,
                                                            // Design" and Destination "Edit" splits into
                                                            // "Contribute" and " Design". A source role named
                                                            // "design" matches the trimmed second entry, and
                                                            // "Edit" is then looked up on the destination.
                                                            foreach (string source in roleMapping.Source.Split(','))
                                                            {
                                                                if (String.Equals(source.Trim(), sourceRoleBinding, StringComparison.InvariantCultureIgnoreCase))
                                                                {
                                                                    foreach (string destination in Array.ConvertAll(roleMapping.Destination.Split(','), d => d.Trim()))
                                                                    {
                                                                        // _destinationWeb.Roles is used to check that a role
                                                                        // exists and is not hidden. The binding itself is
                                                                        // taken by the same name from the context's
                                                                        // RoleDefinitions. Every add on this route requires
                                                                        // a role that is not hidden.
                                                                        if (_destinationWeb.Roles.GetByName(
                                                                            destination) != null)
                                                                        {
                                                                            if (!_destinationWeb.Roles.GetByName(
                                                                                destination).Hidden)
                                                                            {
                                                                                isRoleExists = true;

                                                                                roleBindings.Add(
                                                                                    _destinationContext.Web.RoleDefinitions
                                                                                        .GetByName(destination));
                                                                                isGroupHasNoPermission = false;
                                                                            }
                                                                        }
                                                                        else
                                                                        {
                                                                            // A missing destination role is created through
                                                                            // TryCreateUnAvailableRole. Only when that reports
                                                                            // success is the role looked up again and bound, and
                                                                            // only if it is visible.
                                                                            if (TryCreateUnAvailableRole(destination))
                                                                            {
                                                                                if (!_destinationWeb.Roles.GetByName(
                                                                                destination).Hidden)
                                                                                {
                                                                                    isRoleExists = true;

                                                                                    roleBindings.Add(
                                                                                        _destinationContext.Web
                                                                                            .RoleDefinitions
                                                                                            .GetByName(destination));
                                                                                    isGroupHasNoPermission = false;
                                                                                }
                                                                            }
                                                                        }
                                                                    }
                                                                }
                                                            }
                                                        }


                                                        // Without a mapping hit, the source role name itself
                                                        // is used on the destination, under the same
                                                        // existence, creation and Hidden rules. Example: a
                                                        // source role "Read" with no mapping entry binds the
                                                        // destination's "Read" if it exists and is not
                                                        // hidden.
                                                        if (!isRoleExists)
                                                        {
                                                            if (_destinationWeb.Roles.GetByName(
                                                                sourceRoleBinding) != null)
                                                            {
                                                                if (!_destinationWeb.Roles.GetByName(
                                                                    sourceRoleBinding).Hidden)
                                                                {
                                                                    roleBindings.Add(
                                                                        _destinationContext.Web.RoleDefinitions
                                                                            .GetByName(sourceRoleBinding));
                                                                    isRoleExists = false;
                                                                    isGroupHasNoPermission = false;
                                                                }
                                                            }
                                                            else
                                                            {
                                                                if (TryCreateUnAvailableRole(sourceRoleBinding))
                                                                {
                                                                    if (!_destinationWeb.Roles.GetByName(
                                                                sourceRoleBinding).Hidden)
                                                                    {
                                                                        roleBindings.Add(
                                                                            _destinationContext.Web.RoleDefinitions
                                                                                .GetByName(sourceRoleBinding));
                                                                        isRoleExists = false;
                                                                        isGroupHasNoPermission = false;
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }

                                                    // An assignment is only added when at least one
                                                    // binding was collected. Otherwise the row is logged
                                                    // as skipped.
                                                    if (!isGroupHasNoPermission)
                                                    {
                                                        // The assignment goes to the group when the ID
                                                        // lookup succeeded, and otherwise to the ensured
                                                        // user. Each add is sent at once, so a failure is
                                                        // reported against its own row.
                                                        if (groupResult != null)
                                                        {
                                                            try
                                                            {
                                                                destinationItem.RoleAssignments.Add(groupResult, roleBindings);
                                                                _destinationContext.ExecuteQuery();
                                                                // Nothing follows this block inside the row, so
                                                                // continue has the same effect as reaching the end
                                                                // of the loop body.
                                                                continue;
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                // -5 marks a failure to add the assignment: for a
                                                                // group here, and for a user in the branch below.
                                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverity.Warning, ExportResource.FailedToApplyPermissionOnGroup, ex.Message);
                                                                _actionRemarks = ex.Message;
                                                                _actionResult = -5;
                                                                _actionStatus = string.Format(MessageResource.MessageActivityPermissionMigration_FailedGroup, sourceUser);

                                                                //Update to Migration Statistics
                                                                TrackImportProcess();
                                                            }
                                                        }
                                                        else
                                                        {
                                                            try
                                                            {
                                                                destinationItem.RoleAssignments.Add(userResult, roleBindings);
                                                                _destinationContext.ExecuteQuery();
                                                                continue;
                                                            }
                                                            catch (Exception ex)
                                                            {
                                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverity.Warning, ExportResource.FailedToApplyPermissionOnUser, ex.Message);
                                                                _actionRemarks = ex.Message;
                                                                _actionResult = -5;
                                                                _actionStatus = string.Format(MessageResource.ImportUser_FailedToAddRole, sourceUser);

                                                                //Update to Migration Statistics
                                                                TrackImportProcess();
                                                            }
                                                        }
                                                    }
                                                    else
                                                    {
                                                        // Reached when no permission element produced a
                                                        // visible role that existed or could be created.
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverity.Warning, ExportResource.FailedToApplyPermissionAsMapping,
                                                            sourceUser, MessageResource.skipped);
                                                    }
                                                }// if migrateKey != user, i.e if user is present on destination
                                            } //if
                                        } //if row != null

                                    } //foreach
                                } //if allRoleAssignments != null
                            } while (!canRetry);
                        }
                    }
                }
                else
                {
                    // Destinations older than SP2010 are updated through _x64updater instead of
                    // the client object model. Batches are fetched through _x64updaterSource in
                    // the same way as above, repeating while canRetry is false.
                    int indexCount = 0;
                    bool canRetry = true;

                    do
                    {
                        XPlicaListManagement12.RoleAssignment[] allRoleAssignments =
                            _x64updaterSource.GetAssociatedPermissionBindings(sourceUrl, ref itemHasUniquerole, ref indexCount, ref canRetry);

                        // Both the batch and _x64updater must be present. Otherwise the batch is
                        // dropped, and only canRetry decides whether another fetch follows.
                        if (allRoleAssignments != null && _x64updater != null)
                        {
                            // Unlike the route above, the inheritance check runs once per batch,
                            // before any row. An item without unique permissions therefore returns
                            // true even when the batch is empty.
                            if ((_taskSettings.PermissionSettings.migratePermissionsRegardLessOfInheritance ==
                                 SPPermissionSettings.ListInheritanceOption.MaintainAsInSource) &&
                                !itemHasUniquerole)
                                return true;


                            foreach (XPlicaListManagement12.RoleAssignment row in allRoleAssignments)
                            {
                                // As on the other route, null rows still count in indexCount.
                                indexCount++;
                                if (row != null)
                                {
                                    string roleType = row.RoleBindings;
                                    string sourceUser = _sourceList.GetUserNameFromRomID(row.MemberId);
                                    string mappedUser = string.Empty;
                                    string groupUsersEmailcolumn = MessageResource.Users;
                                    string emailColumn = string.Empty;

                                    // The mapping sequence matches the route above, except that
                                    // QueryMappedUser receives true as its second argument. This
                                    // route does not call TryCreateUnAvailableGroup.
                                    if (QueryMappedUser(sourceUser, true, ref mappedUser,
                                        ref groupUsersEmailcolumn, ref emailColumn))
                                    {
                                        AddUserMappingRow(sourceUser, mappedUser);
                                    }
                                    else if (QueryMappedDomain(sourceUser, ref mappedUser, ref groupUsersEmailcolumn))
                                    {
                                        AddUserMappingRow(sourceUser, mappedUser);
                                    }
                                    else
                                    {
                                        QueryEmailMapping(emailColumn, sourceUser, ref mappedUser, ref groupUsersEmailcolumn);
                                    }

                                    if (groupUsersEmailcolumn != MessageResource.Users && groupUsersEmailcolumn != MessageResource.SharePointGroup)
                                    {
                                        sourceUser = mappedUser;
                                    }

                                    _actionName = ExportResource.CoreMigratingPermission + sourceUser;
                                    UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

                                    if (sourceUser != String.Empty &&
                                        !String.IsNullOrEmpty(roleType))
                                    {
                                        string isSameSource = string.Empty;
                                        // destinationUser is later passed to the web service as a
                                        // numeric principal ID. An empty login also ends the row,
                                        // with no log entry, in addition to the two marker values.
                                        string destinationUser =
                                            _destinationList.GetLogin(sourceUser,
                                            UserIDQueryType.PermissionMigration, ref isSameSource);
                                        if (destinationUser == MessageResource.Users ||
                                            destinationUser == MessageResource.SharePointGroup ||
                                            destinationUser == string.Empty)
                                        {
                                            if (destinationUser == MessageResource.Users)
                                            {
									            ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverity.Warning, MessageResource.userGroup,
										            sourceUser, MessageResource.SourceUserMappingMessage);
									            _actionResult = 2;
									            _actionStatus =
										            String.Format(MessageResource.MessageActivityPermissionMigration_RoleAssignmentAdding,
										            sourceUser);

									            //Update to Migration Statistics
									            TrackImportProcess();
                                            }
                                            else if (destinationUser == MessageResource.SharePointGroup)
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverity.Warning, MessageResource.userGroup,
									            sourceUser, MessageResource.SourceUserMappingSPGroupMessage);
									            _actionResult = 2;
									            _actionStatus =
										            String.Format(MessageResource.MessageActivityPermissionMigration_RoleAssignmentAddingSP,
										            sourceUser);

									            //Update to Migration Statistics
									            TrackImportProcess();
                                            }
                                        }
                                        else
                                        {
                                            // Role names are collected as plain strings for the
                                            // web service, not as role definition objects.
                                            XmlDocument roleDefDoc = new XmlDocument();
                                            roleDefDoc.LoadXml(roleType);

                                            bool isRoleExists = false;
                                            List<string> roleBindings = new List<string>();

                                            foreach (XmlNode roleNode in roleDefDoc.GetElementsByTagName(MessageResource.PermissionNode))
                                            {
                                                isRoleExists = false;
                                                string sourceRoleBinding =
                                                    roleNode.Attributes[MessageResource.name].Value;

                                                // On this route, mapping entries are split on commas
                                                // but not trimmed. With Source "Contribute, Design",
                                                // a source role "Design" does not match the entry "
                                                // Design".
                                                foreach (MappingPermissions roleMapping in _permissionMappingSettings.PermissionsMapping.PermissionsList)
                                                {
                                                    foreach (string source in roleMapping.Source.Split(','))
                                                    {
                                                        if (String.Equals(source, sourceRoleBinding, StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            foreach (string destination in roleMapping.Destination.Split(','))
                                                            {
                                                                // Destinations are added if they exist, with no
                                                                // Hidden check. A missing destination is skipped
                                                                // without calling TryCreateUnAvailableRole.
                                                                if (_destinationWeb.Roles.GetByName(
                                                                    destination) != null)
                                                                {
                                                                    isRoleExists = true;

                                                                    roleBindings.Add(
                                                                            destination);
                                                                }
                                                            }
                                                        }
                                                    }
                                                }

                                                // When no mapped destination was found, the source
                                                // element's own Hidden attribute decides. A hidden
                                                // source role is marked as handled and not sent;
                                                // otherwise its name is sent unchanged.
                                                if (!isRoleExists)
                                                {
                                                    if (Convert.ToBoolean(roleNode.Attributes["Hidden"].Value))
                                                    {
                                                        isRoleExists = true;
                                                    }
                                                }

                                                if (!isRoleExists)
                                                {
                                                    roleBindings.Add(
                                                            sourceRoleBinding);
                                                    isRoleExists = false;
                                                }

                                            }

                                            // int.Parse requires destinationUser to be numeric; a
                                            // FormatException goes to the outer catch and ends the
                                            // remaining rows. The Overwrite or Ignore setting is
                                            // sent as its enum name string. An empty roleBindings
                                            // array is still sent.
                                            _x64updater.AssignPermissionsToListItem(absoluteUrl, int.Parse(destinationUser), _taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable.ToString(), roleBindings.ToArray());
                                        }

                                    } //if
                                } //if row != null

                            } //foreach
                        } //if allRoleAssignments != null
                    } while (!canRetry);

                }
            }
            catch (Exception ex)
            {
                // Any exception that escapes the inner handlers ends the work on this item with
                // _actionResult -500. result is left as it was.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ErrorSeverity.Warning, MessageResource.userGroup,
                        ex.Message);
                _actionResult = -500;
                _actionStatus = ExportResource.FailedToMigratePermissions;
                _actionRemarks = ex.Message;

                //Update to Migration Statistics
                TrackImportProcess();
            }
            finally
            {
                // While IsRomWSAccessible keeps reading true, the assigned expression evaluates to
                // false. So in that case WaitServiceResponse ends up off after every call, early
                // returns included.
                if (IsRomWSAccessible)
                {
                    _destinationList.RequestManager.WaitServiceResponse = !IsRomWSAccessible &&
                        _taskSettings.ItemOptions.UseCsomApi;
                }
            }
            // The value is true on every path except the SP2010-to-SP2010 route, where it carries
            // the value of _canProceedItemMigration.
            return result;
        }
    }


}
