/*
 * Copies the item-level permissions of one list item onto the matching list item of the site that
 * SiteSettings points to. The version of that site picks the route. SharePoint 2010 or later is
 * written through a CSOM ClientContext, and older servers through destXPlicaListManagement12.
 * Where the FieldMappingSource site is 2010 or later, the source permission scope is handed to a
 * BreakInheritanceCallback. Otherwise, assignments are read page by page from
 * myXplicaListManagement12, and each principal is translated through the user and group mapping
 * helpers and resolved on the destination. Its roles are then mapped through
 * dataSettings.PermissionsMapping before binding. Outcomes go out through the shared msgType,
 * message and errorDetails fields and ProcessPermissionMessages.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using Items;
using Logging;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;
using XPlicaListManagement12 = Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        /// <summary>
        /// Returns false only when the callback route reads false from scopePermissionsResult;
        /// every other path, including the early inheritance exits, returns true. Exceptions are
        /// logged and reported as a Failed message rather than thrown. itemIdentifier supplies the
        /// destination item id and listName the source list for paged reads. The flag is passed by
        /// ref into those reads, so they may change it. sourceItemIdentifier may be null, in which
        /// case no callback is registered.
        /// </summary>
        public bool MigrateItemPermissions(FileItem itemIdentifier, string listName, bool migratePermissionsEvenIfListParentIsInherited, FileItem sourceItemIdentifier)
        {
            // Starts as success; in this method it is only reassigned from scopePermissionsResult
            // on the callback route.
            bool result = true;
            // Passed by ref to MapPrincipal for every paged entry, so it carries a value from one
            // source assignment to the next within this call.
            string lastRoleAssignment = string.Empty;
            // The outer try/finally restores the request-manager mode on every exit, including the
            // early "return true" statements inside the loops.
            try
            {
                // Any exception escaping the work below, such as a missing item id or malformed
                // RoleBindings XML, is caught here. It ends the whole item's migration with a
                // Failed message.
                try
                {
                    // The version of the SiteSettings site, which is the one the ClientContext is
                    // opened on, decides between the CSOM route and the web-service route.
                    if (SiteSettings.GetSite().GetServerInfo().GetVersion() >= ServerVersion.SharePoint2010)
                    {
                        // CSOM is forced only on this route; the finally block switches it back
                        // afterwards.
                        if (forceCsom)
                        {
                            SiteSettings.RequestManager.UseCsom(true);
                        }
                        // The using block disposes the context on every exit from this route,
                        // including early returns.
                        using (ClientContext destContext = ClientContextFactory2.Create(SiteSettings.GetSite().GetUrl()))
                        {
                            // Nothing is sent yet: the item is addressed by the id from
                            // itemIdentifier in the list titled SiteSettings.GetListTitle(), and
                            // CSOM only contacts the server at ExecuteQuery.
                            ListItem itemObject = destContext.Web.Lists.GetByTitle(SiteSettings.GetListTitle()).GetItemById(itemIdentifier.GetId());
                            destContext.Load(destContext.Web);
                            destContext.LoadQuery(destContext.Web.RoleDefinitions.Include(t => t.Name));
                            // First round trip: loads the web and the names of its role
                            // definitions, which later GetByName lookups work against.
                            destContext.ExecuteQuery();
                            destContext.Load(destContext.Web.SiteGroups);
                            destContext.Load(itemObject);
                            destContext.Load(itemObject.RoleAssignments);
                            // Second round trip: loads site groups, the item and its existing role
                            // assignments. An unknown item id makes this call throw into the outer
                            // catch.
                            destContext.ExecuteQuery();
                            // Decides where the source assignments come from. 2010 or later uses
                            // the permission-scope callback; older uses paged calls to
                            // myXplicaListManagement12.
                            if (FieldMappingSource.GetSite().GetServerInfo().GetVersion() >= ServerVersion.SharePoint2010)
                            {
                                // With option None and a false caller flag, the item keeps
                                // inheriting. The method returns before any inheritance is broken.
                                if (ExportConfig.PermissionSettings.migratePermissionsRegardLessOfInheritance == SPPermissionSettings.ListInheritanceOption.None && !migratePermissionsEvenIfListParentIsInherited)
                                {
                                    return true;
                                }
                                // Gives the item unique permissions without copying the parent's
                                // assignments and without clearing child scopes. The call is
                                // queued on destContext and takes effect with its next
                                // ExecuteQuery.
                                itemObject.BreakRoleInheritance(false, false);
                                if (sourceItemIdentifier != null)
                                {
                                    // The callback carries this importer, the destination context
                                    // and the destination item, so the source item's permission
                                    // scope can be applied against them.
                                    BreakInheritanceCallback callback = new BreakInheritanceCallback(this, destContext, itemObject);
                                    sourceItemIdentifier.AddPermissionScope(callback);
                                    // The shared field is read as this call's result, then reset
                                    // to true so a false value does not leak into the next item's
                                    // migration.
                                    result = scopePermissionsResult;
                                    scopePermissionsResult = true;
                                }
                            }
                            else if (FieldMappingSource.GetSite().GetServerInfo().GetVersion() < ServerVersion.SharePoint2010 && myXplicaListManagement12 != null)
                            {
                                // Paging position handed to the service by ref. It is also
                                // advanced once for every returned entry, null entries included,
                                // so the next request starts after them.
                                int rowIndex = 0;

                                bool hasMore = true;
                                // The loop repeats while the service leaves hasMore false and ends
                                // as soon as a call or the code below sets it to true. For
                                // example, a first call that sets hasMore to true processes one
                                // page and stops.
                                do
                                {
                                    // The caller's flag is passed by ref, so the service can
                                    // update it for each page before the inheritance check below
                                    // reads it.
                                    XPlicaListManagement12.RoleAssignment[] roleAssignments = myXplicaListManagement12.GetListItemPermissions(listName, ref migratePermissionsEvenIfListParentIsInherited, ref rowIndex, ref hasMore);
                                    if (roleAssignments != null)
                                    {
                                        foreach (XPlicaListManagement12.RoleAssignment item in roleAssignments)
                                        {
                                            rowIndex++;
                                            if (item != null)
                                            {
                                                // Checked per entry because the flag can change with
                                                // every page. Option None with a false flag leaves
                                                // the item untouched and returns true.
                                                if (ExportConfig.PermissionSettings.migratePermissionsRegardLessOfInheritance == SPPermissionSettings.ListInheritanceOption.None && !migratePermissionsEvenIfListParentIsInherited)
                                                {
                                                    return true;
                                                }
                                                string xml = item.RoleBindings;
                                                string spUserOrGroup = string.Empty;
                                                string tempSPUserOrGroup = string.Empty;
                                                string tempSPGroupName = string.Empty;

                                                // Defaults to unresolved, so unless a mapping helper
                                                // changes principalType, the untranslated source
                                                // name is used further down.
                                                string principalType = Strings.UnresolvedPrincipal;

                                                // The member id from the service is turned into a
                                                // login or group name on the FieldMappingSource
                                                // site.
                                                spUserOrGroup = FieldMappingSource.GetSite().GetUserOrGroup(item.MemberId);
                                                //Translate user
                                                bool isWildCardUserMatched = TranslateAndMapUser(spUserOrGroup, true, ref tempSPUserOrGroup, ref principalType, ref tempSPGroupName);
                                                // Mapping order: a wildcard user rule first, then an
                                                // exact user mapping, and finally group mapping
                                                // using the group name the wildcard call returned.
                                                // Successful user matches are recorded through
                                                // SaveRuleRecord.
                                                if (isWildCardUserMatched)
                                                {
                                                    SaveRuleRecord(spUserOrGroup, tempSPUserOrGroup);
                                                }
                                                else
                                                {
                                                    bool Isvaliduser = TranslateAndMapUser(spUserOrGroup, ref tempSPUserOrGroup, ref principalType);
                                                    if (Isvaliduser)
                                                    {
                                                        SaveRuleRecord(spUserOrGroup, tempSPUserOrGroup);
                                                    }
                                                    else
                                                    {
                                                        TranslateAndMapGroup(tempSPGroupName, spUserOrGroup, ref tempSPUserOrGroup, ref principalType);
                                                    }
                                                }
                                                // The translated name is adopted only for a
                                                // resolved, active principal. For example, a
                                                // principalType left at UnresolvedPrincipal keeps
                                                // the source name, which GetSiteUserId then checks
                                                // on the destination as is.
                                                if (principalType != Strings.UnresolvedPrincipal && principalType != Strings.InactivePrincipal)
                                                    spUserOrGroup = tempSPUserOrGroup;
                                                // Records the principal, with lastRoleAssignment
                                                // carried between entries by ref.
                                                MapPrincipal(spUserOrGroup, ref lastRoleAssignment);
                                                // Setting hasMore to true before breaking leaves
                                                // both the foreach and the do-while loop, so no
                                                // further pages are requested.
                                                if (!result)
                                                {
                                                    hasMore = true;
                                                    break;
                                                }
                                                progressMessage = "List Item Permission - " + spUserOrGroup;
                                                ReportProgress();
                                                //Check valid and break permission inheritance.
                                                if (spUserOrGroup != string.Empty && !String.IsNullOrEmpty(xml))
                                                {
                                                    // Queued again for each usable entry. It is sent
                                                    // with the next ExecuteQuery on destContext, such as
                                                    // the group lookup just below.
                                                    itemObject.BreakRoleInheritance(false, false);

                                                    string userInfoId = string.Empty;
                                                    // Returns one of the two sentinel strings for
                                                    // unknown or inactive principals; otherwise the
                                                    // result is parsed as a numeric id further down.
                                                    string valid = SiteSettings.GetSite().GetSiteUserId(spUserOrGroup, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserOrGroup, ref userInfoId);
                                                    // An unknown principal is logged and reported as
                                                    // UserNotAvailable, and the entry is skipped.
                                                    if (valid == Strings.UnresolvedPrincipal)
                                                    {
                                                        ExportLogger.GetInstance().WriteToLog(Strings.LogSource, Strings.PermissionLogFormat, spUserOrGroup, Strings.UserUnavailableReason);
                                                        msgType = MessageType.UserNotAvailable;
                                                        message = String.Format(Strings.userNotAvilableListItemPermssionNoteMigrated, spUserOrGroup);
                                                        ProcessPermissionMessages();
                                                    }
                                                    else if (valid == Strings.InactivePrincipal)
                                                    {

                                                        // An inactive principal is handled the same way,
                                                        // with its own reason text and message.
                                                        ExportLogger.GetInstance().WriteToLog(Strings.LogSource, Strings.PermissionLogFormat, spUserOrGroup, Strings.UserActivatedReason);
                                                        msgType = MessageType.UserNotAvailable;
                                                        message = String.Format(Strings.userOrGroupActivatedListItemPermssionNoteMigrated, spUserOrGroup);
                                                        ProcessPermissionMessages();
                                                    }
                                                    else
                                                    {
                                                        Group destGroup = null;
                                                        User destUser = null;
                                                        try
                                                        {
                                                            // Tries to treat the id as a site group. A
                                                            // non-numeric value or an id with no group throws
                                                            // here as well, and the catch turns both into "not a
                                                            // group".
                                                            destGroup = destContext.Web.SiteGroups.GetById(int.Parse(valid));
                                                            destContext.ExecuteQuery();
                                                        }
                                                        catch(Exception)
                                                        {
                                                            destGroup = null;
                                                        }
                                                        // With no group found, the name is taken as a user.
                                                        // EnsureUser is only queued and is sent with the
                                                        // next ExecuteQuery on this context.
                                                        if (destGroup == null)
                                                        {
                                                            destUser = destContext.Web.EnsureUser(spUserOrGroup);
                                                        }
                                                        try
                                                        {
                                                            // migrateUserAndUserGroupsIfAvailable decides what
                                                            // happens to an assignment the principal already has
                                                            // on the item; other option values leave it as it
                                                            // is.
                                                            if (destGroup != null)
                                                            {
                                                                // Overwrite strips every role binding from the
                                                                // existing assignment so the Add below defines the
                                                                // principal's roles anew. If there is no existing
                                                                // assignment, ExecuteQuery throws and the error is
                                                                // only logged.
                                                                if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                                                                {
                                                                    try
                                                                    {
                                                                        RoleAssignment roleAssignmentToDest = itemObject.RoleAssignments.GetByPrincipal(destGroup);
                                                                        destContext.Load(roleAssignmentToDest, t => t.RoleDefinitionBindings);
                                                                        roleAssignmentToDest.RoleDefinitionBindings.RemoveAll();
                                                                        roleAssignmentToDest.Update();
                                                                        destContext.ExecuteQuery();
                                                                    }
                                                                    catch (Exception ex)
                                                                    {
                                                                        ExportLogger.GetInstance().WriteToLog(Strings.LogSource, Strings.RoleAssignmentLogFormat, ex.Message);
                                                                    }
                                                                }
                                                                else if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Ignore)
                                                                {
                                                                    RoleAssignment roleAssignmentToDest = null;
                                                                    try
                                                                    {
                                                                        roleAssignmentToDest = itemObject.RoleAssignments.GetByPrincipal(destGroup);
                                                                        destContext.Load(roleAssignmentToDest, t => t.RoleDefinitionBindings);
                                                                        destContext.ExecuteQuery();
                                                                        // Moves to the next source entry, skipping the XML
                                                                        // role mapping and the Add for this principal.
                                                                        continue;
                                                                    }
                                                                    catch (Exception ex)
                                                                    {
                                                                        roleAssignmentToDest = null;
                                                                        ExportLogger.GetInstance().WriteToLog(Strings.LogSource, Strings.RoleAssignmentLogFormat, ex.Message);
                                                                    }
                                                                }
                                                            }
                                                            else//No group found with this name then it must be an user.
                                                            {
                                                                // Same Overwrite handling as for groups, applied to
                                                                // the user queued by EnsureUser; its ExecuteQuery
                                                                // also sends that EnsureUser call.
                                                                if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                                                                {
                                                                    try
                                                                    {
                                                                        RoleAssignment roleAssignmentToDest = itemObject.RoleAssignments.GetByPrincipal(destUser);
                                                                        destContext.Load(roleAssignmentToDest, t => t.RoleDefinitionBindings);
                                                                        roleAssignmentToDest.RoleDefinitionBindings.RemoveAll();
                                                                        roleAssignmentToDest.Update();
                                                                        destContext.ExecuteQuery();
                                                                    }
                                                                    catch (Exception ex)
                                                                    {
                                                                        ExportLogger.GetInstance().WriteToLog(Strings.LogSource, Strings.RoleAssignmentLogFormat, ex.Message);
                                                                    }
                                                                }
                                                                else if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Ignore)
                                                                {
                                                                    RoleAssignment roleAssignmentToDest = null;
                                                                    try
                                                                    {
                                                                        roleAssignmentToDest = itemObject.RoleAssignments.GetByPrincipal(destUser);
                                                                        destContext.Load(roleAssignmentToDest, t => t.RoleDefinitionBindings);
                                                                        destContext.ExecuteQuery();
                                                                        continue;
                                                                    }
                                                                    catch (Exception ex)
                                                                    {
                                                                        roleAssignmentToDest = null;
                                                                        ExportLogger.GetInstance().WriteToLog(Strings.LogSource, Strings.RoleAssignmentLogFormat, ex.Message);
                                                                    }
                                                                }
                                                            }
                                                        }
                                                        catch (Exception ex)
                                                        {
                                                            ExportLogger.GetInstance().WriteToLog(Strings.LogSource, Strings.PermissionLogFormat, spUserOrGroup, ex.Message);
                                                            errorDetails = ex.Message;
                                                            msgType = MessageType.Error;
                                                            message = String.Format(Strings.unableToMigrateUserOrGroup, spUserOrGroup);
                                                            ProcessPermissionMessages();
                                                        }

                                                        // RoleBindings holds XML whose RoleDefinition
                                                        // elements each carry a Name attribute. A missing
                                                        // Name attribute throws and ends the whole method in
                                                        // the outer catch.
                                                        XmlDocument xdoc = new XmlDocument();
                                                        xdoc.LoadXml(xml);
                                                        bool bRoleExists = false;
                                                        // Stays true until at least one visible role is
                                                        // bound. If still true after mapping, no assignment
                                                        // is added and a log line is written instead.
                                                        bool isAdmin = true;
                                                        // The bindings are collected for destContext so they
                                                        // can be passed to RoleAssignments.Add in one
                                                        // request.
                                                        RoleDefinitionBindingCollection roleDefinitionBindingCollection = new RoleDefinitionBindingCollection(destContext);
                                                        foreach (XmlNode xnode in xdoc.GetElementsByTagName("RoleDefinition"))
                                                        {
                                                            bRoleExists = false;
                                                            string roleName = xnode.Attributes["Name"].Value;

                                                            // Mappings hold comma-separated Source and
                                                            // Destination role lists. The parts are not trimmed,
                                                            // so a space after a comma becomes part of the role
                                                            // name.
                                                            foreach (MappingPermissions mapping in dataSettings.PermissionsMapping.PermissionsList)
                                                            {
                                                                string[] sourceRoles = mapping.Source.Split(',');
                                                                foreach (string sourceRole in sourceRoles)
                                                                {
                                                                    // Matching ignores case. For example, Source
                                                                    // "Design,Approve" with Destination "Edit" maps a
                                                                    // source role named "design" to the destination role
                                                                    // "Edit".
                                                                    if (string.Equals(sourceRole, roleName, StringComparison.InvariantCultureIgnoreCase))
                                                                    {
                                                                        string[] destinationPermissions = mapping.Destination.Split(',');
                                                                        foreach (string roleNameTemp in destinationPermissions)
                                                                        {
                                                                            // A mapped role is bound only if it exists on the
                                                                            // destination site and is not hidden; hidden roles
                                                                            // are skipped silently.
                                                                            PermissionEntry spSourceRoleDef = ItemLookup.GetDestinationPermissions().GetRoleDefinitionBindingAtSite(roleNameTemp);
                                                                            if (spSourceRoleDef != null)
                                                                            {
                                                                                if (!spSourceRoleDef.IsHidden())
                                                                                {
                                                                                    bRoleExists = true;
                                                                                    roleDefinitionBindingCollection.Add(destContext.Web.RoleDefinitions.GetByName(roleNameTemp));
                                                                                    isAdmin = false;
                                                                                }
                                                                            }
                                                                            else if (TryMapRole(roleNameTemp))
                                                                            {
                                                                                PermissionEntry definitionItemTemp = ItemLookup.GetDestinationPermissions().GetRoleDefinitionBindingAtSite(roleNameTemp);
                                                                                if (!definitionItemTemp.IsHidden())
                                                                                {
                                                                                    bRoleExists = true;
                                                                                    roleDefinitionBindingCollection.Add(destContext.Web.RoleDefinitions.GetByName(roleNameTemp));
                                                                                    isAdmin = false;
                                                                                }
                                                                            }

                                                                        }
                                                                    }
                                                                }
                                                            }

                                                            // With no mapping producing a binding, the source
                                                            // role name itself is tried on the destination,
                                                            // using the same existence, TryMapRole and hidden
                                                            // checks.
                                                            if (!bRoleExists)
                                                            {
                                                                PermissionEntry definitionItem = ItemLookup.GetDestinationPermissions().GetRoleDefinitionBindingAtSite(roleName);
                                                                if (definitionItem != null)
                                                                {
                                                                    if (!definitionItem.IsHidden())
                                                                    {
                                                                        roleDefinitionBindingCollection.Add(destContext.Web.RoleDefinitions.GetByName(roleName));
                                                                        bRoleExists = false;
                                                                        isAdmin = false;
                                                                    }
                                                                }
                                                                else if (TryMapRole(roleName))
                                                                {
                                                                    PermissionEntry definitionItemTemp = ItemLookup.GetDestinationPermissions().GetRoleDefinitionBindingAtSite(roleName);
                                                                    if (!definitionItemTemp.IsHidden())
                                                                    {
                                                                        roleDefinitionBindingCollection.Add(destContext.Web.RoleDefinitions.GetByName(roleName));
                                                                        bRoleExists = false;
                                                                        isAdmin = false;
                                                                    }
                                                                }
                                                            }
                                                        }

                                                        // At least one role was bound, so the assignment is
                                                        // added for the group if one was found, and
                                                        // otherwise for the ensured user.
                                                        if (!isAdmin)
                                                        {
                                                            if (destGroup != null)
                                                            {
                                                                try
                                                                {
                                                                    itemObject.RoleAssignments.Add(destGroup, roleDefinitionBindingCollection);
                                                                    // Sends the Add. A failure is logged and reported as
                                                                    // an Error for this principal only, and the loop
                                                                    // moves on.
                                                                    destContext.ExecuteQuery();
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ExportLogger.GetInstance().WriteToLog(Strings.LogSource, "ExporterSPPermission Line:300 {0}", ex.Message);
                                                                    errorDetails = ex.Message;
                                                                    msgType = MessageType.Error;
                                                                    message = String.Format(Strings.unableToAddUserOrGroup, spUserOrGroup);
                                                                    ProcessPermissionMessages();
                                                                    continue;
                                                                }
                                                            }
                                                            else
                                                            {
                                                                try
                                                                {
                                                                    itemObject.RoleAssignments.Add(destUser, roleDefinitionBindingCollection);
                                                                    // Sends the Add for the user, together with any
                                                                    // still-queued EnsureUser. Failures are reported per
                                                                    // principal, as for groups.
                                                                    destContext.ExecuteQuery();
                                                                }
                                                                catch (Exception ex)
                                                                {
                                                                    ExportLogger.GetInstance().WriteToLog(Strings.LogSource, "ExporterSPPermission Line:316 {0}", ex.Message);
                                                                    errorDetails = ex.Message;
                                                                    msgType = MessageType.Error;
                                                                    message = String.Format(Strings.unableToMigrateUserOrGroup, spUserOrGroup);
                                                                    ProcessPermissionMessages();
                                                                    continue;
                                                                }
                                                            }
                                                        }
                                                        else
                                                        {
                                                            // Every role was hidden or could not be mapped, so
                                                            // the principal gets no assignment on this item.
                                                            ExportLogger.GetInstance().WriteToLog(Strings.LogSource, "List item permission not migrated as user or group '{0}' does not have any permissions in destination site.", spUserOrGroup, Strings.NoPermissionReason);
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                } while (!hasMore);
                            }
                        }
                    }
                    else
                    {
                        // Web-service route for older destination servers. It uses the same paging
                        // convention as above: the loop repeats while bHasMore stays false.
                        int intIndex = 0;
                        bool bHasMore = true;

                        do
                        {
                            // Pages are read from myXplicaListManagement12 with the caller's flag
                            // by ref, as in the other paged route.
                            XPlicaListManagement12.RoleAssignment[] RoleAssignment = myXplicaListManagement12.GetListItemPermissions(listName, ref migratePermissionsEvenIfListParentIsInherited, ref intIndex, ref bHasMore);

                            // A page is used only if both services exist and the option is not
                            // Inherit. Otherwise the page is ignored, but the loop condition still
                            // decides whether another is requested.
                            if (RoleAssignment != null && destXPlicaListManagement12 != null && ExportConfig.PermissionSettings.migratePermissionsRegardLessOfInheritance != SPPermissionSettings.ListInheritanceOption.Inherit)
                            {
                                // Checked once per page, before its entries. Option None with a
                                // false flag returns true without writing anything.
                                if (ExportConfig.PermissionSettings.migratePermissionsRegardLessOfInheritance == SPPermissionSettings.ListInheritanceOption.None && !migratePermissionsEvenIfListParentIsInherited)
                                {
                                    return true;
                                }
                                foreach (XPlicaListManagement12.RoleAssignment item in RoleAssignment)
                                {
                                    // Advances the paging position for every entry, null or not.
                                    intIndex++;
                                    if (item != null)
                                    {
                                        string xml = item.RoleBindings;
                                        // The source name is looked up from the member id before
                                        // translation.
                                        string spUserOrGroup = FieldMappingSource.GetSite().GetUserOrGroup(item.MemberId);
                                        string tempSPUserOrGroup = string.Empty;
                                        string tempSPGroupName = string.Empty;
                                        string principalType = Strings.UnresolvedPrincipal;
                                        // Same mapping order as the CSOM route: wildcard user
                                        // rule, then exact user mapping, then group mapping.
                                        bool isWildCardUserMatched = TranslateAndMapUser(spUserOrGroup, true, ref tempSPUserOrGroup, ref principalType, ref tempSPGroupName);

                                        if (isWildCardUserMatched)
                                        {
                                            SaveRuleRecord(spUserOrGroup, tempSPUserOrGroup);
                                        }
                                        else
                                        {
                                            bool Isvaliduser = TranslateAndMapUser(spUserOrGroup, ref tempSPUserOrGroup, ref principalType);
                                            if (Isvaliduser)
                                            {
                                                SaveRuleRecord(spUserOrGroup, tempSPUserOrGroup);
                                            }
                                            else
                                            {
                                                TranslateAndMapGroup(tempSPGroupName, spUserOrGroup, ref tempSPUserOrGroup, ref principalType);
                                            }
                                        }

                                        // The translated name is used only for a resolved, active
                                        // principal; otherwise the source name is kept.
                                        if (principalType != Strings.UnresolvedPrincipal && principalType != Strings.InactivePrincipal)
                                            spUserOrGroup = tempSPUserOrGroup; 

                                        progressMessage = "List Item Permission - " + spUserOrGroup;
                                        ReportProgress();
                                        // Entries without a name or without role XML are skipped.
                                        if (spUserOrGroup != string.Empty && !String.IsNullOrEmpty(xml))
                                        {
                                            string userInfoID = string.Empty;
                                            // Resolves the name on the destination site into a
                                            // sentinel or a numeric id, which is sent to the
                                            // service below.
                                            string valid = SiteSettings.GetSite().GetSiteUserId(spUserOrGroup, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserOrGroup, ref userInfoID);
                                            if (valid == Strings.UnresolvedPrincipal)
                                            {
                                                // Unknown principals are logged and reported as
                                                // UserNotAvailable, and the entry is skipped.
                                                ExportLogger.GetInstance().WriteToLog(Strings.LogSource, Strings.PermissionLogFormat, spUserOrGroup, Strings.UserUnavailableReason);
                                                msgType = MessageType.UserNotAvailable;
                                                message = String.Format(Strings.userNotAvailableItemPermissionNotMigrated, spUserOrGroup);
                                                ProcessPermissionMessages();
                                            }
                                            else if (valid == Strings.InactivePrincipal)
                                            {
                                                
                                                // Inactive principals are reported the same way,
                                                // with their own reason text.
                                                ExportLogger.GetInstance().WriteToLog(Strings.LogSource, Strings.PermissionLogFormat, spUserOrGroup, Strings.UserActivatedReason);
                                                msgType = MessageType.UserNotAvailable;
                                                message = String.Format(Strings.userOrGroupActivatedListItemPermssionNoteMigrated, spUserOrGroup);
                                                ProcessPermissionMessages(); ;
                                            }
                                            else if (valid != string.Empty)
                                            {

                                                // Reached only for a non-empty id. The same
                                                // RoleBindings XML is parsed here, but roles are
                                                // collected by name for the service call.
                                                XmlDocument xdoc = new XmlDocument();
                                                xdoc.LoadXml(xml);
                                                bool bRoleExists = false;
                                                // Plain role names are gathered, since the web
                                                // service receives strings rather than CSOM binding
                                                // objects. The same name can be added more than
                                                // once.
                                                List<string> roleBindingCollection = new List<string>();
                                                foreach (XmlNode xnode in xdoc.GetElementsByTagName("RoleDefinition"))
                                                {
                                                    bRoleExists = false;
                                                    string roleName = xnode.Attributes["Name"].Value;

                                                    foreach (MappingPermissions mapping in dataSettings.PermissionsMapping.PermissionsList)
                                                    {
                                                        string[] sourceRoles = mapping.Source.Split(',');
                                                        foreach (string sourceRole in sourceRoles)
                                                        {
                                                            if (string.Equals(sourceRole, roleName, StringComparison.InvariantCultureIgnoreCase))
                                                            {
                                                                string[] destinationPermissions = mapping.Destination.Split(',');
                                                                foreach (string roleNameTemp in destinationPermissions)
                                                                {
                                                                    // Unlike the CSOM route, a mapped role only has to
                                                                    // exist on the destination site. Its hidden flag is
                                                                    // not checked and TryMapRole is not used.
                                                                    if (ItemLookup.GetDestinationPermissions().GetRoleDefinitionBindingAtSite(roleNameTemp) != null)
                                                                    {
                                                                        bRoleExists = true;
                                                                        roleBindingCollection.Add(roleNameTemp);
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }

                                                    // Fallback to the source role name when no mapping
                                                    // applied, skipped when the source marks the role
                                                    // Hidden. bool.Parse accepts "True" or "False" in
                                                    // any case. Other text throws into the outer catch.
                                                    // The name is sent without checking that it exists
                                                    // on the destination.
                                                    if (!bRoleExists && !bool.Parse(xnode.Attributes["Hidden"].Value))
                                                    {
                                                        roleBindingCollection.Add(roleName);
                                                        bRoleExists = false;
                                                    }
                                                }
                                                // One call per principal with the site URL, the
                                                // numeric id and the option's member name, such as
                                                // "Overwrite" or "Ignore". The role list may be
                                                // empty if every role was skipped.
                                                destXPlicaListManagement12.AddListItemPermission(destinationSite.GetUrl(), int.Parse(valid), ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable.ToString(), roleBindingCollection.ToArray());
                                            }
                                        }
                                    }
                                }
                            }
                        }
                        while (!bHasMore);
                    }
                }
                catch (Exception ex)
                {
                    // The failure is logged and reported as Failed for the whole item. result is
                    // left unchanged, so the method still returns its current value.
                    ExportLogger.GetInstance().WriteToLog(Strings.LogSource, Strings.PermissionLogFormat, ex.Message);
                    msgType = MessageType.Failed;
                    message = Strings.itemPermissionMigrationFailed;
                    errorDetails = ex.Message;
                    ProcessPermissionMessages();
                }
            }
            finally
            {
                // Runs on every exit from either route.
                if (forceCsom)
                {
                    // Inside this branch forceCsom is true, so the argument evaluates to false,
                    // and the request manager is left with CSOM switched off after the call.
                    SiteSettings.RequestManager.UseCsom(!forceCsom && ExportConfig.ItemOptions.UseCsomApi);
                }
            }
            // Reached after either route completes or after a caught exception; early exits have
            // already returned true.
            return result;
        }
    }
}
