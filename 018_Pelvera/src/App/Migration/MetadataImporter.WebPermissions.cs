/*
 * Replays source permissions on a target site through the SharePoint client object model and
 * records each outcome in status state shared across the importer. MigrateRoleAssignment takes one
 * source role assignment, maps its principal through MapPrincipal and finds the matching group or
 * user on the target web. Depending on the configured update option, it then clears, keeps or adds
 * role bindings on a target list, translating role names through the header's permission mapping
 * and TryMapRole. ProcessWebPermissions and ProcessListPermissions write one item or folder to the
 * target, and in their finally blocks set ErrorCode, ErrorText, message and additionalInfo before
 * calling NextStep.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Logging;
using Items;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        /// <summary>
        /// Control runs in a fixed order: classify the principal, map it, resolve a target ID, find
        /// the target group or user, apply the update option, then collect mapped roles and add
        /// them. With the Ignore option the method returns once the existing bindings load without
        /// error, so no roles are added. If that load throws, the error is logged and the code
        /// falls through to the add step. Errors in the add step are reported through ErrorCode and
        /// NextStep rather than rethrown.
        /// </summary>
        private void MigrateRoleAssignment(RoleAssignment objRoleAssign, ClientContext clientContext, Microsoft.SharePoint.Client.List list)
        {
            // permssionId and permissionType are filled by ref in the checks below; permissionType
            // stays NotResolved when none of them sets it.
            string permssionId = string.Empty;
            string permissionType = Strings.NotResolved();
            string strPermissionName = objRoleAssign.Member.LoginName;
            String strPermissionUserlogName = objRoleAssign.Member.LoginName;

            // The checks run in order: SharePoint group first, then AD group, then
            // ResolveOtherPrincipal. Only the first two record the result through SaveRuleRecord.
            if (IsSharePointGroup(strPermissionUserlogName, true, ref permssionId, ref permissionType, ref strPermissionName))
                SaveRuleRecord(strPermissionUserlogName, permssionId);//if sharepoint group , update id
            else if (CheckPermissionObjIsADGroup(strPermissionUserlogName, ref permssionId, ref permissionType)) // check user or adgroup
                SaveRuleRecord(strPermissionUserlogName, permssionId);
            else
                ResolveOtherPrincipal(strPermissionName, strPermissionUserlogName, ref permssionId, ref permissionType);

            // Only a resolved type replaces the login name with the resolved ID. From here on,
            // mapping, status text, the user lookup and every error message use that value.
            // Otherwise they keep the member's login name.
            if (permissionType != Strings.NotResolved() && permissionType != Strings.ResolveFailed())
                strPermissionUserlogName = permssionId;

            // MapPrincipal sets permissionText to empty before doing anything else. Its bool
            // result is not checked here, so a failed mapping does not stop the assignment.
            MapPrincipal(strPermissionUserlogName, ref permissionText);
            currentAction = Strings.LoginPrefix() + strPermissionUserlogName;
            UpdateStatus();
            string queryError = string.Empty;
            // The result is compared against the NotResolved and ResolveFailed values below. Any
            // other value is later parsed as a site group ID.
            string strResult = SiteSettings.GetSite().QueryUserId(strPermissionUserlogName, UserIDQueryType.LoginName, ref queryError);

            // Both lookup failures log the login, set ErrorCode 2 with a formatted ErrorText and
            // call NextStep. They return before the target list is touched.
            if (strResult == Strings.NotResolved())
            {
                ExportLogger.Instance().WriteToLog(Strings.ImportCategory(), Strings.AssignPermissionLookup(), new object[] { strPermissionUserlogName, Strings.UserNotFound() });
                ErrorCode = 2;
                ErrorText = string.Format(Strings.UserNotFoundFormat(), strPermissionUserlogName);
                NextStep();
                return;
            }

            if (strResult == Strings.ResolveFailed())
            {
                ExportLogger.Instance().WriteToLog(Strings.ImportCategory(), Strings.AssignPermissionLookup(), new object[] { strPermissionUserlogName, Strings.UserInvalid() });
                ErrorCode = 2;
                ErrorText = string.Format(Strings.UserInvalidFormat(), strPermissionUserlogName);
                NextStep();
                return;
            }

            Group objPrincipal = null;
            User user = null;

            // int.Parse throws on a non-numeric result, and GetById followed by ExecuteQuery
            // throws when no site group has that ID. Either way the catch leaves objPrincipal
            // null, which sends the principal down the user path. For example, a result of "15"
            // with no site group 15 ends up in EnsureUser.
            try
            {
                objPrincipal = clientContext.Web.SiteGroups.GetById(int.Parse(strResult));
                clientContext.ExecuteQuery();
            }
            catch (Exception)
            {
                objPrincipal = null;
            }

            // EnsureUser is only queued on the client context and runs at the next ExecuteQuery. A
            // login that cannot be ensured therefore fails inside one of the later try blocks.
            if (objPrincipal == null)
                user = clientContext.Web.EnsureUser(strPermissionUserlogName);

            // Overwrite strips every binding from the principal's current assignment on the list,
            // then falls through to re-add the mapped roles. RemoveAll and Update take effect only
            // at ExecuteQuery. Any failure is logged, and the add step still runs.
            if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
            {
                try
                {
                    //object is SPGroup
                    if (objPrincipal != null)
                    {
                        RoleAssignment groupAssignment = list.RoleAssignments.GetByPrincipal(objPrincipal);
                        groupAssignment.RoleDefinitionBindings.RemoveAll();
                        groupAssignment.Update();
                        clientContext.ExecuteQuery();
                    }
                    //object is a normal User
                    else if (user != null)
                    {
                        RoleAssignment userAssignment = list.RoleAssignments.GetByPrincipal(user);
                        userAssignment.RoleDefinitionBindings.RemoveAll();
                        userAssignment.Update();
                        clientContext.ExecuteQuery();
                    }
                }
                catch (Exception e)
                {
                    ExportLogger.Instance().WriteToLog(Strings.ImportCategory(), Strings.AssignPermissionUpdate(), e.Message);
                }
            }
            else if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Ignore)
            {
                RoleAssignment objRoleAssignment = null;
                try
                {
                    //object is SPGroup
                    if (objPrincipal != null)
                    {
                        objRoleAssignment = list.RoleAssignments.GetByPrincipal(objPrincipal);
                        clientContext.Load(objRoleAssignment, r => r.RoleDefinitionBindings);
                        clientContext.ExecuteQuery();
                    }
                    //object is a normal User
                    else if (user != null)
                    {
                        objRoleAssignment = list.RoleAssignments.GetByPrincipal(user);
                        clientContext.Load(objRoleAssignment, r => r.RoleDefinitionBindings);
                        clientContext.ExecuteQuery();
                    }
                    return;
                }
                catch (Exception e)
                {
                    objRoleAssignment = null;
                    ExportLogger.Instance().WriteToLog(Strings.ImportCategory(), Strings.AssignPermissionUpdate(), e.Message);
                }
            }

            //create update new permission here
            RoleDefinitionBindingCollection roleCollection = new RoleDefinitionBindingCollection(clientContext);

            // LocalPerFound records whether the mapping table produced a role for the current
            // source role. isExixstingRole stays true until any role is collected; if it is still
            // true after the loop, the assignment is skipped and logged.
            bool LocalPerFound;
            bool isExixstingRole = true;
            String localperStr;
            // Each source role is matched against every mapping row, whose Source and Destination
            // hold comma-separated names. For example, a row with Source "Contribute,Edit" and
            // Destination "Editors,Readers" matches the role "edit" case-insensitively, so both
            // "Editors" and "Readers" are tried. Split does not trim, so a space after a comma
            // becomes part of the name.
            foreach (RoleDefinition roleDef in objRoleAssign.RoleDefinitionBindings)
            {
                LocalPerFound = false;
                localperStr = roleDef.Name;
                // When headerDetails or its PermissionsMapping is null, an empty list is used, so
                // every source role goes straight to the direct-name check below.
                foreach (MappingPermissions mapper in (headerDetails != null && headerDetails.PermissionsMapping != null ? headerDetails.PermissionsMapping.PermissionsList : null) ?? new List<MappingPermissions>())
                {
                    string[] sourceValues = mapper.Source.Split(',');
                    foreach (string sValue in sourceValues)
                    {
                        if (string.Equals(sValue, localperStr, StringComparison.InvariantCultureIgnoreCase))
                        {
                            string[] destValues = mapper.Destination.Split(',');

                            foreach (string dValue in destValues)
                            {
                                // A non-null entry from ValidateReserverdRoleKeyExist is added
                                // only when ValidateRolePermissionExistOnList returns false. A
                                // null entry sends the name to TryMapRole instead.
                                var v = ItemLookup.ConstantRolesHelper().ValidateReserverdRoleKeyExist(dValue);
                                if (v != null)
                                {
                                    if (!v.ValidateRolePermissionExistOnList())
                                    {
                                        LocalPerFound = true;
                                        roleCollection.Add(clientContext.Web.RoleDefinitions.GetByName(dValue));
                                        isExixstingRole = false;
                                    }
                                }
                                else if (TryMapRole(dValue))
                                {
                                    // TryMapRole has just called ItemLookup.ResetRoles, so this
                                    // second lookup runs against the reset role set rather than
                                    // the one that returned null.
                                    var vx = ItemLookup.ConstantRolesHelper().ValidateReserverdRoleKeyExist(dValue);

                                    if (!vx.ValidateRolePermissionExistOnList())
                                    {
                                        LocalPerFound = true;
                                        roleCollection.Add(clientContext.Web.RoleDefinitions.GetByName(dValue));
                                        isExixstingRole = false;
                                    }
                                }
                            }
                        }
                    }
                }
                // No mapping row produced a role, so the source role's own name goes through the
                // same lookup-then-TryMapRole sequence.
                if (!LocalPerFound)
                {
                    var vxD = ItemLookup.ConstantRolesHelper().ValidateReserverdRoleKeyExist(localperStr);
                    if (vxD != null)
                    {
                        if (!vxD.ValidateRolePermissionExistOnList())
                        {
                            roleCollection.Add(clientContext.Web.RoleDefinitions.GetByName(localperStr));
                            LocalPerFound = false;
                            isExixstingRole = false;
                        }
                    }
                    else if (TryMapRole(localperStr))
                    {
                        var vv = ItemLookup.ConstantRolesHelper().ValidateReserverdRoleKeyExist(localperStr);
                        if (!vv.ValidateRolePermissionExistOnList())
                        {
                            roleCollection.Add(clientContext.Web.RoleDefinitions.GetByName(localperStr));
                            LocalPerFound = false;
                            isExixstingRole = false;
                        }
                    }
                }
            }

            // The add is sent only when at least one role was collected. Add and ExecuteQuery run
            // in one round trip, which also carries any queued EnsureUser and GetByName calls. A
            // failure logs the error, stores it in message, sets ErrorCode -5 and calls NextStep
            // without rethrowing.
            if (!isExixstingRole)
            {
                if (objPrincipal != null)
                {
                    try
                    {
                        list.RoleAssignments.Add(objPrincipal, roleCollection);
                        clientContext.ExecuteQuery();
                    }
                    catch (Exception e)
                    {
                        ExportLogger.Instance().WriteToLog(Strings.ImportCategory(), Strings.AssignPermissionGroupAdd(), e.Message);
                        message = e.Message;
                        ErrorCode = -5;
                        ErrorText = string.Format(Strings.InvalidPermissionFormat(), strPermissionUserlogName);
                        NextStep();
                    }
                }
                else
                {
                    try
                    {
                        list.RoleAssignments.Add(user, roleCollection);
                        clientContext.ExecuteQuery();
                    }
                    catch (Exception e)
                    {
                        ExportLogger.Instance().WriteToLog(Strings.ImportCategory(), Strings.AssignPermissionUserAdd(), e.Message);
                        message = e.Message;
                        ErrorCode = -5;
                        ErrorText = string.Format(Strings.InvalidPermissionFormat(), strPermissionUserlogName);
                        NextStep();
                    }
                }
            }
            else
            {
                // When no role was collected, only a skip entry is logged; ErrorCode is left
                // unchanged and NextStep is not called.
                ExportLogger.Instance().WriteToLog(Strings.ImportCategory(), Strings.AssignPermissionSkipped(), new object[] { strPermissionUserlogName, Strings.PermissionNotApplied() });
            }
        }

        /// <summary>
        /// The name is looked up in the source site (FieldMappingSource) and the target site
        /// (SiteSettings). If it is present only in the source, MigrateUser is called. If it is
        /// present in both, Merge calls ApplyGroupPermissions, Overwrite calls MigrateUserGroup,
        /// and any other option returns true. If it is absent from the source, nothing happens and
        /// true is returned. Exceptions are logged and the current retValue is returned.
        /// </summary>
        private bool MapPrincipal(string strPermissionName, ref string permissionText)
        {
            bool retValue = true;
            permissionText = string.Empty;

            try
            {
                // GroupMappings is replaced on every call, so entries from a previous principal
                // never carry over.
                GroupMappings = new Dictionary<PrincipalSource, string>();

                // SPGroupExists is false only when inheritance is broken and the setting is not
                // Inherit. It is passed to every migrate helper below.
                bool SPGroupExists = !isInheritanceBroken
                    || ExportConfig.PermissionSettings.migratePermissionsRegardLessOfInheritance == SPPermissionSettings.ListInheritanceOption.Inherit;

                if (FieldMappingSource.GetSite().FindPrincipal(strPermissionName) != null && SiteSettings.GetSite().FindPrincipal(strPermissionName) == null)
                {
                    retValue = MigrateUser(FieldMappingSource.GetSite().FindPrincipal(strPermissionName), SiteSettings.GetSite(), SPGroupExists, ref permissionText);
                }
                else if (FieldMappingSource.GetSite().FindPrincipal(strPermissionName) != null && SiteSettings.GetSite().FindPrincipal(strPermissionName) != null)
                {
                    PrincipalSource sourcePrincipal = FieldMappingSource.GetSite().FindPrincipal(strPermissionName);
                    PrincipalSource targetPrincipal = SiteSettings.GetSite().FindPrincipal(strPermissionName);

                    if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Merge)
                    {
                        retValue = ApplyGroupPermissions(sourcePrincipal, targetPrincipal, SiteSettings.GetSite(), SPGroupExists, false, ref permissionText);
                    }
                    else if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                    {
                        // For example, if migratedPrincipals["12"] is "Team Members" and source
                        // principal 12 is named "Team Members", the method returns true without
                        // migrating. The InvariantCulture comparison is case-sensitive, so a name
                        // of "team members" would be migrated again. The result of
                        // MigrateUserGroup is not returned.
                        if (migratedPrincipals.ContainsKey(sourcePrincipal.GetId().ToString())
                            && string.Equals(migratedPrincipals[sourcePrincipal.GetId().ToString()], sourcePrincipal.GetName(), StringComparison.InvariantCulture))
                        {
                            return true;
                        }
                        MigrateUserGroup(SPGroupExists, sourcePrincipal, targetPrincipal);
                    }
                    else
                    {
                        return true;
                    }
                }
            }
            catch (Exception e)
            {
                ExportLogger.Instance().WriteToLog(Strings.PermissionCategory(), Strings.MapPrincipalSource(), e.Message);
            }

            return retValue;
        }

        /// <summary>
        /// Works only when migrateRoles is Migrate; otherwise it returns false at once. The role
        /// entry comes from ConnectionSettings' helper and is handed to MigrateUnmatchedPermission,
        /// and success means that call did not throw. The finally block resets ItemLookup's roles
        /// whether or not the call worked.
        /// </summary>
        private bool TryMapRole(string roleName)
        {
            bool isMapped = false;
            if (ExportConfig.PermissionSettings.migrateRoles == SPPermissionSettings.RoleMigrationOption.Migrate)
            {
                try
                {
                    PermissionEntry sourceRole = ConnectionSettings.ConstantRolesHelper().ValidateReserverdRoleKeyExist(roleName);
                    MigrateUnmatchedPermission(sourceRole);
                    isMapped = true;
                }
                catch (Exception e)
                {
                    isMapped = false;
                    ExportLogger.Instance().WriteToLog(Strings.ExportCategory(), Strings.TryMapRoleSource(), e.Message);
                }
                finally
                {
                    ItemLookup.ResetRoles();
                }
            }
            return isMapped;
        }

        /// <summary>
        /// Collects every Destination name from all rows whose comma-separated Source contains the
        /// permission's name, compared case-insensitively. It returns the lookup of the last
        /// destination processed, which can be null. For example, rows "Read"→"Viewers" and
        /// "Read"→"Readers,Guests" give mappedRoles of Viewers, Readers and Guests and return the
        /// lookup of "Guests". No match gives an empty list and null.
        /// </summary>
        private PermissionEntry FindMappedRoles(PermissionEntry permission, out List<string> mappedRoles)
        {
            PermissionEntry mappedRole = null;
            mappedRoles = new List<string>();
            if (headerDetails != null && headerDetails.PermissionsMapping.PermissionsList.Count > 0)
            {
                List<MappingPermissions> permissionsList = headerDetails.PermissionsMapping.PermissionsList;
                foreach (MappingPermissions mapper in permissionsList)
                {
                    string[] sourceValues = mapper.Source.Split(',');
                    foreach (string sValue in sourceValues)
                    {
                        if (string.Equals(permission.GetName(), sValue, StringComparison.InvariantCultureIgnoreCase))
                        {
                            string[] destValues = mapper.Destination.Split(',');
                            foreach (string dValue in destValues)
                            {
                                mappedRoles.Add(dValue);
                                mappedRole = ItemLookup.ConstantRolesHelper().ValidateReserverdRoleKeyExist(dValue);
                            }
                        }
                    }
                }
            }
            return mappedRole;
        }

        /// <summary>
        /// skipped starts true and turns false only after both FinishItemTransfer and
        /// HandleExistingItem return true. The finally block reports nothing for a skipped item, so
        /// NextStep is not called. Only a failed FinishItemTransfer sets the isSkipped field; a
        /// false HandleExistingItem sets neither flag.
        /// </summary>
        private void ProcessWebPermissions(FileItem sourceItem, ExportItem exportItem, string targetUrl, bool isFolder, bool overwrite, ref FileItem targetItem)
        {
            bool success = false;
            string errorMessage = string.Empty;
            bool skipped = true;

            try
            {
                startTime = DateTime.Now;
                currentAction = Strings.WebPermissionsAction();
                targetItem = exportItem.ToFileItem();
                if (FinishItemTransfer(targetItem, targetUrl, 1d))
                {
                    if (HandleExistingItem(targetItem, 1d))
                    {
                        skipped = false;
                        string newItemId = string.Empty;
                        string newItemUrl = string.Empty;
                        // Folders receive the folder marker as an item property, while other items
                        // receive the item marker as a field.
                        if (isFolder)
                            SetItemProperty(targetItem, Strings.FolderMarker());
                        else
                            targetItem.SetField(Strings.ItemMarker());

                        // Target template type 108 additionally receives the web marker.
                        if (SiteSettings.GetTemplateType() == 108)
                            SetItemProperty(targetItem, Strings.WebMarker());

                        // success comes only from WriteFileToTarget, whose error text is kept for
                        // the failure report.
                        success = WriteFileToTarget(targetItem, sourceItem, targetUrl, overwrite, true, out newItemId, out newItemUrl, out errorMessage);
                    }
                }
                else
                {
                    isSkipped = true;
                }
            }
            catch (Exception e)
            {
                success = false;
                errorMessage = e.Message;
                ExportLogger.Instance().WriteToLog(Strings.ExportCategory(), Strings.ProcessPermissionsSource(), e.Message);
            }
            finally
            {
                if (!skipped)
                {
                    // Failure sets ErrorCode -800 with folder or item text and replaces message
                    // with the captured error before NextStep.
                    if (!success)
                    {
                        ErrorCode = -800;
                        if (isFolder)
                            ErrorText = Strings.FolderFailed();
                        else
                            ErrorText = Strings.ItemFailed();
                        message = errorMessage;
                        statusCategory = Strings.WebMarker();
                        NextStep();
                    }
                    else
                    {
                        // Success records the version, item URL and parent URL, sets ErrorCode 1
                        // and increments processedCount. Any exception from these getters would
                        // escape the finally block.
                        defaultApprovalState = targetItem.GetVersion().ToString();
                        itemUrl = targetItem.GetUrl();
                        parentUrl = targetItem.GetParent().GetUrl();
                        ErrorCode = 1;
                        processedCount++;
                        if (isFolder)
                            ErrorText = Strings.FolderSucceeded();
                        else
                            ErrorText = Strings.ItemSucceeded();
                        statusCategory = Strings.WebMarker();
                        sourceUrl = ResolveSourceUrl(targetItem);

                        try
                        {
                            // For source template type 1100, every version mapping whose SourceUrl
                            // equals this item's resolved source URL is marked processed. Errors
                            // are logged in their own catch so they cannot turn a success into a
                            // failure.
                            if (FieldMappingSource.GetTemplateType() == 1100)
                            {
                                IEnumerable<VersionMapping> matches = versionMappings.Cast<VersionMapping>().Where(hdlr => hdlr.SourceUrl == sourceUrl);
                                if (matches != null && matches.Count() > 0)
                                {
                                    foreach (VersionMapping mapping in matches)
                                        mapping.IsProcessed = true;
                                }
                            }
                        }
                        catch (Exception e)
                        {
                            ExportLogger.Instance().WriteToLog(Strings.VersionCategory(), Strings.VersionMappingSource(), e.Message);
                        }

                        // Each optional text is appended to message or to additionalInfo, chosen
                        // by its own flag. A Separator is inserted only when the target text is
                        // non-empty and does not already end with one. For example, message "A"
                        // with rawRuleText "B" and isCacheLoaded true becomes "A", Separator, "B";
                        // an empty message becomes just "B".
                        if (!string.IsNullOrEmpty(rawRuleText))
                        {
                            if (isCacheLoaded)
                            {
                                if (message != string.Empty && !message.EndsWith(Strings.Separator()))
                                    message += Strings.Separator();
                                message += rawRuleText;
                            }
                            else
                            {
                                if (additionalInfo != string.Empty && !additionalInfo.EndsWith(Strings.Separator()))
                                    additionalInfo += Strings.Separator();
                                additionalInfo += rawRuleText;
                            }
                        }

                        if (!string.IsNullOrEmpty(sourceLabel))
                        {
                            if (isLegacyMode)
                            {
                                if (message != string.Empty && !message.EndsWith(Strings.Separator()))
                                    message += Strings.Separator();
                                message += sourceLabel;
                            }
                            else
                            {
                                if (additionalInfo != string.Empty && !additionalInfo.EndsWith(Strings.Separator()))
                                    additionalInfo += Strings.Separator();
                                additionalInfo += sourceLabel;
                            }
                        }

                        if (!string.IsNullOrEmpty(draftComment))
                        {
                            if (isDraftMode)
                            {
                                if (message != string.Empty && !message.EndsWith(Strings.Separator()))
                                    message += Strings.Separator();
                                message += draftComment;
                            }
                            else
                            {
                                if (additionalInfo != string.Empty && !additionalInfo.EndsWith(Strings.Separator()))
                                    additionalInfo += Strings.Separator();
                                additionalInfo += draftComment;
                            }
                        }

                        if (!string.IsNullOrEmpty(approvalComment))
                        {
                            if (isPublishMode)
                            {
                                if (message != string.Empty && !message.EndsWith(Strings.Separator()))
                                    message += Strings.Separator();
                                message += approvalComment;
                            }
                            else
                            {
                                if (additionalInfo != string.Empty && !additionalInfo.EndsWith(Strings.Separator()))
                                    additionalInfo += Strings.Separator();
                                additionalInfo += approvalComment;
                            }
                        }

                        // In the message branch this block inserts LineSeparator, while the end
                        // check still tests for Separator. A message that already ends with
                        // Separator therefore gets no LineSeparator before the URL.
                        if (!string.IsNullOrEmpty(currentWebUrl))
                        {
                            if (isExtraRuleActive)
                            {
                                if (message != string.Empty && !message.EndsWith(Strings.Separator()))
                                    message += Strings.LineSeparator();
                                message += currentWebUrl;
                            }
                            else
                            {
                                if (additionalInfo != string.Empty && !additionalInfo.EndsWith(Strings.Separator()))
                                    additionalInfo += Strings.Separator();
                                additionalInfo += currentWebUrl;
                            }
                        }

                        // ErrorCode is 1 at this point, so the suffix depends only on message
                        // containing non-whitespace text.
                        if (ErrorCode > 0 && message.Trim() != string.Empty)
                            ErrorText += Strings.SeeDetailsSuffix();

                        NextStep();
                    }
                }
            }
        }

        /// <summary>
        /// Reports one list folder the same way ProcessWebPermissions reports an item. Work starts
        /// only when FinishItemTransfer and HandleExistingFolder both return true. After a
        /// successful save it copies list settings from the source site to the target and returns
        /// the target folder through the ref parameter. Batch mode may be switched on for the save
        /// and is always switched off in the inner finally.
        /// </summary>
        private void ProcessListPermissions(string targetUrl, ExportItem exportItem, ref FileItem targetItem, ref ExportItem targetFolder)
        {
            bool success = false;
            string errorMessage = string.Empty;
            bool skipped = true;
            bool batchModeEnabled = false;

            try
            {
                startTime = DateTime.Now;
                currentAction = Strings.ListPermissionsAction();
                targetItem = exportItem.ToFileItem();
                if (FinishItemTransfer(targetItem, targetUrl, 1d) && HandleExistingFolder(targetFolder, 1d))
                {
                    skipped = false;
                    SetItemProperty(targetItem, Strings.FolderMarker());

                    // Batch mode is turned on only for site versions newer than the on-premises
                    // family. It is switched off again in finally.
                    if (targetItem.GetSite().GetVersion().GetFamily() > SPVersionFamily.OnPremises)
                    {
                        targetItem.GetSite().RequestManager.SetBatchMode(true);
                        batchModeEnabled = true;
                    }

                    // Target template type 103 also takes its title from currentItemName.
                    if (SiteSettings.GetTemplateType() == 103)
                        targetItem.SetProperty(Strings.TitleField(), currentItemName);

                    // Metadata is written once before the save when the site has metadata enabled.
                    // It is written again after the save only when the save succeeded and
                    // updateMetadata is set; a false result from that second write turns the
                    // outcome into a failure.
                    if (targetItem.GetSite().IsMetadataEnabled())
                        UpdateFolderMetadata(targetItem, true);

                    // A read-only item is never saved, so success stays false and the failure is
                    // reported with an empty error text.
                    if (targetItem != null && !targetItem.IsReadOnly())
                        success = targetItem.Save();

                    if (success && updateMetadata)
                        success = UpdateFolderMetadata(targetItem, true);

                    // ResetStatus runs after the save whatever its outcome.
                    targetItem.ResetStatus();

                    // A non-null list title replaces message, and the texts appended later build
                    // on it.
                    if (currentListTitle != null)
                        message = currentListTitle;

                    // Only on-premises targets with updateMetadata set get the list marker. Views
                    // are updated for template types 108 and 103, or for any template when
                    // forceViewUpdate is set.
                    if (updateMetadata && SiteSettings.GetSite().GetVersion().GetFamily() == SPVersionFamily.OnPremises)
                    {
                        targetItem.SetField(Strings.ListMarker());
                        if (targetItem != null && (SiteSettings.GetTemplateType() == 108 || SiteSettings.GetTemplateType() == 103))
                            ViewUpdater.Update(targetItem, true);
                        else if (forceViewUpdate)
                            ViewUpdater.Update(targetItem, true);
                    }
                }
            }
            catch (Exception e)
            {
                success = false;
                errorMessage = e.Message;
                ExportLogger.Instance().WriteToLog(Strings.ExportCategory(), Strings.ProcessPermissionsSource(), e.Message);
            }
            finally
            {
              // The nested try/finally turns batch mode off even when the item failed or when the
              // success reporting throws, so the request manager is not left batching.
              try
              {
                if (!skipped)
                {
                    if (!success)
                    {
                        // Failure sets ErrorCode -800 with folder text and replaces message with
                        // the captured error; there is no item variant here.
                        ErrorCode = -800;
                        ErrorText = Strings.FolderFailed();
                        message = errorMessage;
                        NextStep();
                    }
                    else
                    {
                        defaultApprovalState = targetItem.GetVersion().ToString();
                        parentUrl = targetItem.GetParent().GetUrl();
                        ErrorCode = 1;
                        // targetFolder is returned through the ref parameter. It is built from the
                        // export item's server-relative URL, PathSeparator and the saved file
                        // name.
                        targetFolder = SiteSettings.GetFolder(exportItem.GetServerRelativeUrl() + Strings.PathSeparator() + targetItem.GetFileName());
                        CopyListSettings(FieldMappingSource.GetSite(), SiteSettings.GetSite(), targetUrl, targetItem.GetUrl());
                        sourceUrl = ResolveSourceUrl(targetItem);
                        itemUrl = targetItem.GetUrl();

                        if (!string.IsNullOrEmpty(rawRuleText))
                        {
                            if (isCacheLoaded)
                            {
                                if (message != string.Empty && !message.EndsWith(Strings.Separator()))
                                    message += Strings.Separator();
                                message += rawRuleText;
                            }
                            else
                            {
                                if (additionalInfo != string.Empty && !additionalInfo.EndsWith(Strings.Separator()))
                                    additionalInfo += Strings.Separator();
                                additionalInfo += rawRuleText;
                            }
                        }

                        if (!string.IsNullOrEmpty(sourceLabel))
                        {
                            if (isLegacyMode)
                            {
                                if (message != string.Empty && !message.EndsWith(Strings.Separator()))
                                    message += Strings.Separator();
                                message += sourceLabel;
                            }
                            else
                            {
                                if (additionalInfo != string.Empty && !additionalInfo.EndsWith(Strings.Separator()))
                                    additionalInfo += Strings.Separator();
                                additionalInfo += sourceLabel;
                            }
                        }

                        if (!string.IsNullOrEmpty(draftComment))
                        {
                            if (isDraftMode)
                            {
                                if (message != string.Empty && !message.EndsWith(Strings.Separator()))
                                    message += Strings.Separator();
                                message += draftComment;
                            }
                            else
                            {
                                if (additionalInfo != string.Empty && !additionalInfo.EndsWith(Strings.Separator()))
                                    additionalInfo += Strings.Separator();
                                additionalInfo += draftComment;
                            }
                        }

                        if (!string.IsNullOrEmpty(approvalComment))
                        {
                            if (isPublishMode)
                            {
                                if (message != string.Empty && !message.EndsWith(Strings.Separator()))
                                    message += Strings.Separator();
                                message += approvalComment;
                            }
                            else
                            {
                                if (additionalInfo != string.Empty && !additionalInfo.EndsWith(Strings.Separator()))
                                    additionalInfo += Strings.Separator();
                                additionalInfo += approvalComment;
                            }
                        }

                        if (!string.IsNullOrEmpty(currentWebUrl))
                        {
                            if (isExtraRuleActive)
                            {
                                if (message != string.Empty && !message.EndsWith(Strings.Separator()))
                                    message += Strings.LineSeparator();
                                message += currentWebUrl;
                            }
                            else
                            {
                                if (additionalInfo != string.Empty && !additionalInfo.EndsWith(Strings.Separator()))
                                    additionalInfo += Strings.Separator();
                                additionalInfo += currentWebUrl;
                            }
                        }

                        // On success, batch mode is switched off before NextStep and the flag is
                        // cleared, so the outer finally does not switch it off a second time.
                        if (batchModeEnabled)
                        {
                            targetItem.GetSite().RequestManager.SetBatchMode(false);
                            batchModeEnabled = false;
                        }

                        if (ErrorCode > 0 && message.Trim() != string.Empty)
                            ErrorText += Strings.SeeDetailsSuffix();

                        NextStep();
                    }
                }
              }
              finally
              {
                if (batchModeEnabled)
                    targetItem.GetSite().RequestManager.SetBatchMode(false);
              }
            }
        }
    }
}
