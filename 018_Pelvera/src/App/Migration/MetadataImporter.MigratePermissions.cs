/*
 * Copies the role assignments of one migrated file or list item onto the matching destination item
 * in SharePoint, picking one of three routes by server version and by which services exist. On
 * servers reporting version 2 or above, a CSOM ClientContext loads the destination item. It then
 * either passes a BreakInheritanceCallback to the exported object, or pages through source role
 * assignments from DAOService, maps each member to a destination user or group, resets or skips
 * existing assignments per settings, and adds bindings built from the assignment's role XML. On
 * lower versions the same paged source data is mapped and sent as arrays of role names to
 * PermissionsService.UpdateItemPermissions. Failures are reported through ErrorCode, ErrorMessage,
 * ErrorDetail and RaiseError rather than thrown, and forceCsom switches the request manager's CSOM
 * mode around the call.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica.Exporting.Model;
using AuthModels;
using ExportModels;
using Logging;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        #region Methods

        /// <summary>
        /// Returns highestLevel. It is true on every early return and on both paged routes; on the
        /// callback route it is whatever HghstLvl held after ApplyPermissions. isFile decides
        /// whether target is cast to DocumentFile or ExportItem. serverRelativeUrl locates the
        /// destination item for CSOM, sourceUrl keys the DAOService lookup, and destUrl is used
        /// only by PermissionsService.
        /// </summary>
        public bool MigratePermissions(PermissionTarget target, bool isFile, string serverRelativeUrl, string destUrl, string sourceUrl, bool overwrite)
        {
            // Only the callback route assigns this variable; the DAOService loop reads it to
            // decide whether to stop paging early.
            bool highestLevel = true;
            // Passed by reference to MapPrincipal for each assignment on the DAOService route, so
            // whatever it holds persists across assignments and pages of this call.
            string lastUserID = string.Empty;
            try
            {
                // Exceptions not handled further in, such as XML parse errors or a failed
                // int.Parse, land in the catch below, which abandons the item with code -500; the
                // outer finally still runs.
                try
                {
                    // Version 2 or above selects the CSOM route; anything lower takes the
                    // web-service route in the else branch.
                    if ((int)SiteSettings.GetInstance().GetServerInfo().GetVersion() >= 2)
                    {
                        // CSOM mode is switched on before the context is created, and only when
                        // forceCsom is set; the finally block switches it again afterwards.
                        if (forceCsom)
                        {
                            SiteSettings.RequestManager.SetUseCsom(true);
                        }

                        // The context is disposed when this block exits, including through the
                        // early return true statements inside it.
                        using (ClientContext context = ClientContextFactory2.CreateContext(SiteSettings.GetInstance().GetConnection()))
                        {
                            // The item is reached through the file at serverRelativeUrl via
                            // ListItemAllFields; both objects are lazy proxies until ExecuteQuery
                            // runs.
                            Microsoft.SharePoint.Client.File file = context.Web.GetFileByServerRelativeUrl(serverRelativeUrl);
                            ListItem item = file.ListItemAllFields;
                            // The first round trip loads the web and only the Name of each role
                            // definition.
                            context.Load(context.Web);
                            context.LoadQuery(context.Web.RoleDefinitions.Include(r => r.Name));
                            context.ExecuteQuery();
                            // The second round trip loads the site groups, the item and its
                            // current role assignments, which GetByPrincipal later searches.
                            context.Load(context.Web.SiteGroups);
                            context.Load(item);
                            context.Load(item.RoleAssignments);
                            context.ExecuteQuery();

                            // This check reads FieldMappingSource rather than SiteSettings. At 2
                            // or above the exported object applies its own permissions through a
                            // callback. Otherwise assignments are paged from DAOService if it is
                            // set, and if neither holds, nothing is migrated on the CSOM route.
                            if ((int)FieldMappingSource.GetInstance().GetServerInfo().GetVersion() >= 2)
                            {
                                // With migratePermissionsRegardLessOfInheritance at 0 and
                                // overwrite false, the item is left untouched and true is
                                // returned; the using block and the finally still run.
                                if (ExportConfig.PermissionSettings.migratePermissionsRegardLessOfInheritance == 0 && !overwrite)
                                    return true;

                                // The first false asks SharePoint not to copy the parent's role
                                // assignments, and the second not to clear unique permissions on
                                // child objects.
                                item.BreakRoleInheritance(false, false);
                                // The callback carries this importer, the open context and the
                                // item, so the target's ApplyPermissions writes through the same
                                // context.
                                BreakInheritanceCallback callback = new BreakInheritanceCallback(this, context, item);
                                // A target of the other type makes the cast throw
                                // InvalidCastException, which the catch below reports as -500.
                                if (isFile)
                                {
                                    ((DocumentFile)target).ApplyPermissions(callback);
                                }
                                else
                                {
                                    ((ExportItem)target).ApplyPermissions(callback);
                                }
                                // HghstLvl is shared state set during ApplyPermissions. Its value
                                // becomes the return value, and it is set back to true so the next
                                // call starts from true.
                                highestLevel = HghstLvl;
                                HghstLvl = true;
                            }
                            else if (DAOService != null)
                            {
                                // rowNumber is the paging cursor. This loop increments it once per
                                // returned entry, null entries included, so the next request
                                // continues after the last row seen.
                                int rowNumber = 0;
                                bool isHighestLevel = true;
                                do
                                {
                                    // GetRoleAssignments takes overwrite, rowNumber and
                                    // isHighestLevel by reference. It can therefore move the
                                    // cursor, change whether the skip rule applies, and decide
                                    // whether another page follows, since the do-while repeats
                                    // while isHighestLevel is false.
                                    Pelvera.XPlica.Exporting.XPlicaListManagement12.RoleAssignment[] RoleAssignments = DAOService.GetRoleAssignments(sourceUrl, ref overwrite, ref rowNumber, ref isHighestLevel);
                                    // Inside a do-while, continue jumps to the loop condition. A
                                    // null page therefore ends the loop if isHighestLevel is true,
                                    // and requests another page otherwise.
                                    if (RoleAssignments == null)
                                        continue;

                                    foreach (Pelvera.XPlica.Exporting.XPlicaListManagement12.RoleAssignment roleAssignment in RoleAssignments)
                                    {
                                        rowNumber++;
                                        if (roleAssignment == null)
                                            continue;

                                        // The skip rule is tested for every assignment because
                                        // GetRoleAssignments may have changed overwrite. On the
                                        // first match the method returns true and leaves any
                                        // assignments already added in place.
                                        if (ExportConfig.PermissionSettings.migratePermissionsRegardLessOfInheritance == 0 && !overwrite)
                                            return true;

                                        string assignmentDefinition = roleAssignment.RoleBindings;
                                        string userID = string.Empty;
                                        string userNewID = string.Empty;
                                        // defID starts as the unresolved marker; the mapping
                                        // helpers replace it when they resolve the member.
                                        string defID = Strings.UnresolvedId();
                                        string errMessage = string.Empty;

                                        // The source MemberId becomes a login name first. Mapping
                                        // is tried as a user, then as a group, and only if both
                                        // fail is HandleUnmappedPrincipal given the error text
                                        // TryMapUser left. Each successful mapping is stored by
                                        // SaveRuleRecord as a pair of old and new login.
                                        userID = FieldMappingSource.GetInstance().GetLoginName(roleAssignment.MemberId);
                                        if (TryMapUser(userID, false, ref userNewID, ref defID, ref errMessage))
                                        {
                                            SaveRuleRecord(userID, userNewID);
                                        }
                                        else if (TryMapGroup(userID, ref userNewID, ref defID))
                                        {
                                            SaveRuleRecord(userID, userNewID);
                                        }
                                        else
                                        {
                                            HandleUnmappedPrincipal(errMessage, userID, ref userNewID, ref defID);
                                        }

                                        // The mapped name replaces the source login only when
                                        // defID is neither the unresolved nor the no-access
                                        // marker; otherwise the source login is resolved as it
                                        // stands.
                                        if (defID != Strings.UnresolvedId() && defID != Strings.NoAccessId())
                                        {
                                            userID = userNewID;
                                        }

                                        MapPrincipal(userID, ref lastUserID);
                                        // Status is raised before any filtering, so members that
                                        // are later skipped or fail are still reported as being
                                        // processed.
                                        StatusMessage = Strings.ProcessingUserPrefix() + userID;
                                        RaiseStatus();

                                        // When highestLevel is false, the current page is
                                        // abandoned, and forcing isHighestLevel to true makes the
                                        // do-while end after it.
                                        if (!highestLevel)
                                        {
                                            isHighestLevel = true;
                                            break;
                                        }

                                        // Members with no login or no role XML are skipped without
                                        // an error.
                                        if (userID == string.Empty || string.IsNullOrEmpty(assignmentDefinition))
                                            continue;

                                        string lookupError = string.Empty;
                                        // This call is queued and sent with the next ExecuteQuery.
                                        // It is issued for each assignment reaching this point,
                                        // before the principal is resolved, so the item gets
                                        // unique permissions even if the principal turns out to be
                                        // unknown.
                                        item.BreakRoleInheritance(false, false);
                                        // GetUserId turns the login into the id used below. The
                                        // UnresolvedId and NoAccessId markers are reported with
                                        // error code 2, and the member is skipped.
                                        string principalId = SiteSettings.GetInstance().GetUserId(userID, UserIDQueryType.UserOrGroup, ref lookupError);

                                        if (principalId == Strings.UnresolvedId())
                                        {
                                            ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.UserPermissionLogFormat(), userID, Strings.UserNotFoundReason());
                                            ErrorCode = 2;
                                            ErrorMessage = string.Format(Strings.UserNotFoundFormat(), userID);
                                            RaiseError();
                                            continue;
                                        }
                                        if (principalId == Strings.NoAccessId())
                                        {
                                            ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.UserPermissionLogFormat(), userID, Strings.UserNoAccessReason());
                                            ErrorCode = 2;
                                            ErrorMessage = string.Format(Strings.UserNoAccessFormat(), userID);
                                            RaiseError();
                                            continue;
                                        }

                                        Group group = null;
                                        User user = null;
                                        try
                                        {
                                            // The id is first tried as a site group. A failed
                                            // int.Parse and a missing group both throw, and either
                                            // way the principal is then treated as a user.
                                            group = context.Web.SiteGroups.GetById(int.Parse(principalId));
                                            context.Load(group);
                                            context.ExecuteQuery();
                                        }
                                        catch (Exception)
                                        {
                                            group = null;
                                        }
                                        if (group == null)
                                        {
                                            // EnsureUser is only queued here; the user is resolved
                                            // by the next ExecuteQuery, so an unknown login
                                            // surfaces as an exception inside the try blocks
                                            // below.
                                            user = context.Web.EnsureUser(userID);
                                        }

                                        try
                                        {
                                            // migrateUserAndUserGroupsIfAvailable decides what
                                            // happens to an assignment the principal already has.
                                            // Overwrite strips its role bindings before new ones
                                            // are added, Ignore keeps it and skips the member, and
                                            // any other value adds bindings without checking.
                                            if (group != null)
                                            {
                                                if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                                                {
                                                    try
                                                    {
                                                        // GetByPrincipal fails at ExecuteQuery when the
                                                        // principal has no assignment on the item. That
                                                        // failure is only logged, so a principal seen for
                                                        // the first time goes on to the add step.
                                                        var existing = item.RoleAssignments.GetByPrincipal(group);
                                                        // Clearing and updating the old bindings leaves only
                                                        // the bindings built below for this principal.
                                                        existing.RoleDefinitionBindings.RemoveAll();
                                                        existing.Update();
                                                        context.ExecuteQuery();
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.ResetRoleBindingsLogFormat(), ex.Message);
                                                    }
                                                }
                                                else if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Ignore)
                                                {
                                                    try
                                                    {
                                                        var existing = item.RoleAssignments.GetByPrincipal(group);
                                                        context.Load(existing);
                                                        context.ExecuteQuery();
                                                        // Reaching continue means the group already has an
                                                        // assignment, so the member is skipped and its roles
                                                        // are kept. A throw means none exists, and the code
                                                        // falls through to adding one.
                                                        continue;
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.ResetRoleBindingsLogFormat(), ex.Message);
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                // The user branch mirrors the group branch; here a
                                                // failing ExecuteQuery can also come from the queued
                                                // EnsureUser.
                                                if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                                                {
                                                    try
                                                    {
                                                        var existing = item.RoleAssignments.GetByPrincipal(user);
                                                        existing.RoleDefinitionBindings.RemoveAll();
                                                        existing.Update();
                                                        context.ExecuteQuery();
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.ResetRoleBindingsLogFormat(), ex.Message);
                                                    }
                                                }
                                                else if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Ignore)
                                                {
                                                    try
                                                    {
                                                        var existing = item.RoleAssignments.GetByPrincipal(user);
                                                        context.Load(existing);
                                                        context.ExecuteQuery();
                                                        continue;
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.ResetRoleBindingsLogFormat(), ex.Message);
                                                    }
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            // Failures not caught by the inner handlers are
                                            // reported with code -1, but processing still goes on
                                            // to build and add bindings for this member.
                                            ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.UserPermissionLogFormat(), userID, ex.Message);
                                            ErrorDetail = ex.Message;
                                            ErrorCode = -1;
                                            ErrorMessage = string.Format(Strings.PermissionFailedFormat(), userID);
                                            RaiseError();
                                        }

                                        // assignmentDefinition must be well-formed XML; if LoadXml
                                        // throws, the exception escapes to the outer catch and the
                                        // whole item stops with code -500.
                                        XmlDocument bindingsXml = new XmlDocument();
                                        bindingsXml.LoadXml(assignmentDefinition);
                                        RoleDefinitionBindingCollection bindings = new RoleDefinitionBindingCollection(context);
                                        // roleAdded records, per role element, whether a mapping
                                        // supplied a binding. noRoles stays true until any binding
                                        // at all is added.
                                        bool roleAdded = false;
                                        bool noRoles = true;
                                        foreach (XmlNode roleNode in bindingsXml.GetElementsByTagName(Strings.RoleTagName()))
                                        {
                                            roleAdded = false;
                                            // Each role element must carry the name attribute; a
                                            // missing one throws NullReferenceException into the
                                            // outer catch.
                                            string roleName = roleNode.Attributes[Strings.NameAttribute()].Value;
                                            foreach (var mapping in MappingSettings.PermissionsMapping.PermissionsList)
                                            {
                                                // Source and Destination are comma-separated and
                                                // split without trimming, so names must match as
                                                // stored apart from case. A Source of
                                                // "Read,Contribute" matches a role named
                                                // "contribute", but "Read, Contribute" leaves a
                                                // leading space on its second name, so that name
                                                // does not match.
                                                foreach (string source in mapping.Source.Split(','))
                                                {
                                                    if (!string.Equals(source, roleName, StringComparison.InvariantCultureIgnoreCase))
                                                        continue;

                                                    foreach (string destination in mapping.Destination.Split(','))
                                                    {
                                                        // A destination ItemLookup already knows is bound
                                                        // unless hidden. An unknown one is passed to
                                                        // TryMapRole and, if that succeeds, looked up again
                                                        // and bound unless hidden. Every matching mapping
                                                        // adds its destinations, so one source role can
                                                        // yield several bindings.
                                                        PermissionEntry entry = ItemLookup.GetInstance().FindRoleDefinition(destination);
                                                        if (entry != null)
                                                        {
                                                            if (!entry.IsHidden())
                                                            {
                                                                roleAdded = true;
                                                                bindings.Add(context.Web.RoleDefinitions.GetByName(destination));
                                                                noRoles = false;
                                                            }
                                                        }
                                                        else if (TryMapRole(destination))
                                                        {
                                                            entry = ItemLookup.GetInstance().FindRoleDefinition(destination);
                                                            if (!entry.IsHidden())
                                                            {
                                                                roleAdded = true;
                                                                bindings.Add(context.Web.RoleDefinitions.GetByName(destination));
                                                                noRoles = false;
                                                            }
                                                        }
                                                    }
                                                }
                                            }

                                            // Without a mapped binding, the source role name
                                            // itself is tried the same way. A mapped destination
                                            // that was hidden also leaves roleAdded false, so this
                                            // fallback runs for it too.
                                            if (!roleAdded)
                                            {
                                                PermissionEntry entry = ItemLookup.GetInstance().FindRoleDefinition(roleName);
                                                if (entry != null)
                                                {
                                                    if (!entry.IsHidden())
                                                    {
                                                        bindings.Add(context.Web.RoleDefinitions.GetByName(roleName));
                                                        noRoles = false;
                                                    }
                                                }
                                                else if (TryMapRole(roleName))
                                                {
                                                    entry = ItemLookup.GetInstance().FindRoleDefinition(roleName);
                                                    if (!entry.IsHidden())
                                                    {
                                                        bindings.Add(context.Web.RoleDefinitions.GetByName(roleName));
                                                        noRoles = false;
                                                    }
                                                }
                                            }
                                        }

                                        // A member left with no visible roles is only logged and
                                        // gets no assignment, even though an Overwrite reset above
                                        // may already have removed its previous bindings.
                                        if (noRoles)
                                        {
                                            ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.NoRolesLogFormat(), userID, Strings.NoRolesReason());
                                        }
                                        else if (group != null)
                                        {
                                            // Group and user additions differ only in the
                                            // principal passed and the message; both report code
                                            // -5 and move on to the next member.
                                            try
                                            {
                                                item.RoleAssignments.Add(group, bindings);
                                                context.ExecuteQuery();
                                            }
                                            catch (Exception ex)
                                            {
                                                ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.AddGroupRoleLogFormat(), ex.Message);
                                                ErrorDetail = ex.Message;
                                                ErrorCode = -5;
                                                ErrorMessage = string.Format(Strings.GroupPermissionFailedFormat(), userID);
                                                RaiseError();
                                            }
                                        }
                                        else
                                        {
                                            try
                                            {
                                                item.RoleAssignments.Add(user, bindings);
                                                context.ExecuteQuery();
                                            }
                                            catch (Exception ex)
                                            {
                                                ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.AddUserRoleLogFormat(), ex.Message);
                                                ErrorDetail = ex.Message;
                                                ErrorCode = -5;
                                                ErrorMessage = string.Format(Strings.PermissionFailedFormat(), userID);
                                                RaiseError();
                                            }
                                        }
                                    }
                                } while (!isHighestLevel);
                            }
                        }
                    }
                    else
                    {
                        // Web-service route: the same paging and member mapping as above, but no
                        // ClientContext is used, and roles are sent by name to PermissionsService.
                        int rowNumber = 0;
                        bool isHighestLevel = true;
                        do
                        {
                            Pelvera.XPlica.Exporting.XPlicaListManagement12.RoleAssignment[] RoleAssignments = DAOService.GetRoleAssignments(sourceUrl, ref overwrite, ref rowNumber, ref isHighestLevel);
                            // As above, a null page goes straight to the loop condition.
                            if (RoleAssignments == null)
                                continue;
                            // Without PermissionsService, the page is counted into rowNumber so
                            // paging still advances, but nothing is applied.
                            if (PermissionsService == null)
                            {
                                rowNumber += RoleAssignments.Length;
                                continue;
                            }

                            // On this route the skip rule is tested once per page, after the page
                            // arrives, rather than per assignment.
                            if (ExportConfig.PermissionSettings.migratePermissionsRegardLessOfInheritance == 0 && !overwrite)
                                return true;

                            foreach (Pelvera.XPlica.Exporting.XPlicaListManagement12.RoleAssignment roleAssignment in RoleAssignments)
                            {
                                rowNumber++;
                                if (roleAssignment == null)
                                    continue;

                                string assignmentDefinition = roleAssignment.RoleBindings;
                                string userID = FieldMappingSource.GetInstance().GetLoginName(roleAssignment.MemberId);
                                string userNewID = string.Empty;
                                string defID = Strings.UnresolvedId();
                                string errMessage = string.Empty;

                                // The CSOM route passes false where this call passes true. This
                                // route does not call MapPrincipal and has no highestLevel check.
                                if (TryMapUser(userID, true, ref userNewID, ref defID, ref errMessage))
                                {
                                    SaveRuleRecord(userID, userNewID);
                                }
                                else if (TryMapGroup(userID, ref userNewID, ref defID))
                                {
                                    SaveRuleRecord(userID, userNewID);
                                }
                                else
                                {
                                    HandleUnmappedPrincipal(errMessage, userID, ref userNewID, ref defID);
                                }

                                if (defID != Strings.UnresolvedId() && defID != Strings.NoAccessId())
                                {
                                    userID = userNewID;
                                }

                                StatusMessage = Strings.ProcessingUserPrefix() + userID;
                                RaiseStatus();

                                if (userID == string.Empty || string.IsNullOrEmpty(assignmentDefinition))
                                    continue;

                                string lookupError = string.Empty;
                                string principalId = SiteSettings.GetInstance().GetUserId(userID, UserIDQueryType.UserOrGroup, ref lookupError);
                                // An empty id is also excluded from the update but matches neither
                                // branch below, so it is dropped without a log entry.
                                if (principalId != Strings.UnresolvedId() && principalId != Strings.NoAccessId() && principalId != string.Empty)
                                {
                                    XmlDocument bindingsXml = new XmlDocument();
                                    bindingsXml.LoadXml(assignmentDefinition);
                                    bool roleAdded = false;
                                    List<string> roles = new List<string>();
                                    // Unlike the CSOM route, a mapped destination counts whenever
                                    // ItemLookup knows it, hidden or not, and TryMapRole is never
                                    // tried.
                                    foreach (XmlNode roleNode in bindingsXml.GetElementsByTagName(Strings.RoleTagName()))
                                    {
                                        roleAdded = false;
                                        string roleName = roleNode.Attributes[Strings.NameAttribute()].Value;
                                        foreach (var mapping in MappingSettings.PermissionsMapping.PermissionsList)
                                        {
                                            foreach (string source in mapping.Source.Split(','))
                                            {
                                                if (!string.Equals(source, roleName, StringComparison.InvariantCultureIgnoreCase))
                                                    continue;

                                                foreach (string destination in mapping.Destination.Split(','))
                                                {
                                                    if (ItemLookup.GetInstance().FindRoleDefinition(destination) != null)
                                                    {
                                                        roleAdded = true;
                                                        roles.Add(destination);
                                                    }
                                                }
                                            }
                                        }

                                        // The fallback reads the element's hidden attribute
                                        // instead of asking ItemLookup. bool.Parse needs the
                                        // attribute present and holding true or false in any
                                        // letter case; otherwise the exception ends the item
                                        // through the outer catch.
                                        if (!roleAdded && !bool.Parse(roleNode.Attributes[Strings.HiddenAttribute()].Value))
                                        {
                                            roles.Add(roleName);
                                        }
                                    }
                                    // One call per member sends every collected name, possibly
                                    // none and possibly repeated. The update option is passed as
                                    // the enum member's name through ToString.
                                    PermissionsService.UpdateItemPermissions(destUrl, int.Parse(principalId), ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable.ToString(), roles.ToArray());
                                }
                                else if (principalId == Strings.UnresolvedId())
                                {
                                    ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.UserPermissionLogFormat(), userID, Strings.UserNotFoundReason());
                                    ErrorCode = 2;
                                    ErrorMessage = string.Format(Strings.UserNotFoundFormat(), userID);
                                    RaiseError();
                                }
                                else if (principalId == Strings.NoAccessId())
                                {
                                    ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.UserPermissionLogFormat(), userID, Strings.UserNoAccessReason());
                                    ErrorCode = 2;
                                    ErrorMessage = string.Format(Strings.UserNoAccessFormat(), userID);
                                    RaiseError();
                                }
                            }
                        } while (!isHighestLevel);
                    }
                }
                catch (Exception ex)
                {
                    // Reached by any uncaught exception on either route. The remaining assignments
                    // and pages for the item are abandoned, and the method still returns
                    // highestLevel.
                    ExportLogger.GetInstance().WriteToLog(Strings.LogSource(), Strings.UserPermissionLogFormat(), ex.Message);
                    ErrorCode = -500;
                    ErrorMessage = Strings.PermissionMigrationFailed();
                    ErrorDetail = ex.Message;
                    RaiseError();
                }
            }
            finally
            {
                if (forceCsom)
                {
                    // Inside this if, forceCsom is true, so !forceCsom makes the argument false
                    // and CSOM use is switched off whatever UseCsomApi holds.
                    SiteSettings.RequestManager.SetUseCsom(!forceCsom && ExportConfig.ItemOptions.UseCsomApi);
                }
            }
            return highestLevel;
        }
        #endregion
    }
}
