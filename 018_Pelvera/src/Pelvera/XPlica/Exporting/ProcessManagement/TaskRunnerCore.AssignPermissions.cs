/*
 * Copies one source permission assignment onto a SharePoint destination through the client object
 * model, in two variants: one for a list, where the source assignment arrives as an XML
 * role-binding string with a member id, and one for a list item, where it is a client
 * RoleAssignment. Both follow the same path. They resolve the source login and swap in a mapped
 * login when user, domain or e-mail mapping applies. They then find the destination principal as a
 * site group or else ensure it as a user, apply the Overwrite or Ignore option to any existing
 * assignment, build role bindings from the permission mapping settings with a fallback to the
 * source role name, and add them. Both share the runner fields _actionName, _actionResult,
 * _actionStatus and _actionRemarks, which TrackImportProcess reports on failure, and the role
 * cache on _destinationWeb that decides whether a role exists or is hidden.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security;
using System.Security.Permissions;
using System.Text.RegularExpressions;
using System.Web;
using System.Windows.Forms;
using System.Xml;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.ProcessManagement;
using Pelvera.XPlica.Exporting.RemotingManagement;
using PelveraSP = Pelvera.SharePoint.Remoting.RequestManagement;
using Microsoft.SharePoint.Client;
using Permission = Pelvera.SharePoint.Remoting.SPRoleDefinition;
using CSOM = Pelvera.XPlica.Exporting.XPlicaListManagement12;
using CSOM15 = Pelvera.XPlica.Exporting.XPlicaListManagement15;


namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    #region TaskRunnerCore 
    public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
    {

        #region Assign List permisions using WS

        /// <summary>
        /// Grants one source list assignment to the matching principal on the destination list.
        /// RoleBindings holds the source roles as XML and MemberId is resolved to a login on the
        /// source web. The method returns early after reporting failure when the destination
        /// principal cannot be found, and returns without changes in Ignore mode when the principal
        /// already holds an assignment on the list.
        /// </summary>
        private void Assign2007ListPermissionWS(CSOM.RoleAssignment roleAssignment, ClientContext context, Microsoft.SharePoint.Client.List list)
        {
            // XML text listing the source roles; it is parsed further down only when it is
            // non-empty.
            string permissionType = roleAssignment.RoleBindings;

            //to Check user from destination/user mapping
            string destinationLoginName = string.Empty;
            // Starts at the aka() value; if the mapping calls leave it there or set it to the
            // bbd() value, the source login is kept, and any other final status makes the mapped
            // destination login be used.
            string MigratedStatus = CSOM15.br.aka();
            string ActionRemarks = string.Empty;

            string sourceLoginName = string.Empty;

            // Turns the numeric member id from the source assignment into the login name used for
            // every later lookup and mapping.
            sourceLoginName = _sourceList.GetWeb().ResolveUserName(roleAssignment.MemberId);

            // Mapping is tried in a fixed order: explicit user mapping first, then domain mapping,
            // then e-mail mapping. The first that succeeds fills destinationLoginName, and only
            // the first two record a row through AddUserMappingRow.
            if (QueryMappedUser(sourceLoginName, false, ref destinationLoginName, ref MigratedStatus, ref ActionRemarks))
            {
                AddUserMappingRow(sourceLoginName, destinationLoginName);

            }
            else if (QueryMappedDomain(sourceLoginName, ref destinationLoginName, ref MigratedStatus))
            {
                AddUserMappingRow(sourceLoginName, destinationLoginName);
            }
            else
            {
                // ActionRemarks is passed by value, so remarks written by QueryMappedUser reach
                // this call but nothing it changes comes back here.
                QueryEmailMapping(ActionRemarks, sourceLoginName, ref destinationLoginName, ref MigratedStatus);
            }

            // When the final status differs from both values, the mapped login replaces the source
            // login, and every step below works with the replaced name.
            if (MigratedStatus != CSOM15.br.aka() && MigratedStatus != CSOM15.br.bbd())

            {
                sourceLoginName = destinationLoginName;
            }

            // Runs before the destination lookup below so anything it sets up is in place when
            // FindUserId runs; it writes into the shared _remarksBehindReverting field by
            // reference.
            TryCreateUnAvailableGroup(sourceLoginName, ref _remarksBehindReverting);
            // The UI label is a fixed prefix followed by the login about to be looked up, so it
            // shows the mapped name when a mapping applied.
            _actionName = CSOM15.br.brr() + sourceLoginName;
            UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

            // An empty login or empty role XML means nothing is done, and the method ends without
            // reporting any result.
            if (sourceLoginName != string.Empty && !string.IsNullOrEmpty(permissionType))
            {

                string userId = string.Empty;
                // result holds either one of the two status values tested next or the principal id
                // as text; the id used below is read from result, not from userId.
                string result = _destinationList.GetWeb().FindUserId(sourceLoginName, PelveraSP.UserIDQueryType.UserOrGroup, ref userId); //getting usrId
                // Either status value ends this assignment as Unsuccessful, with a log entry and a
                // status text naming the login, recorded through TrackImportProcess before
                // returning.
                if (result == CSOM15.br.aka())
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(CSOM15.br.ayp(), CSOM15.br.brs(), sourceLoginName, CSOM15.br.brt());
                    _actionResult = (int)ClientActionResult.Unsuccessful;
                    _actionStatus = string.Format(CSOM15.br.bsg(), sourceLoginName);
                    TrackImportProcess();
                    return;
                }
                if (result == CSOM15.br.bbd())
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(CSOM15.br.ayp(), CSOM15.br.brs(), sourceLoginName, CSOM15.br.brv());
                    _actionResult = (int)ClientActionResult.Unsuccessful;
                    _actionStatus = string.Format(CSOM15.br.brw(), sourceLoginName);
                    TrackImportProcess();
                    return;
                }

                // When the lookups succeed, one of these is set: the group if the id resolves to a
                // site group, otherwise the ensured user.
                Microsoft.SharePoint.Client.Group siteGroup = null;
                Microsoft.SharePoint.Client.User siteUser = null;

                try
                {
                    // Int32.Parse throws for non-numeric text, and GetById fails at ExecuteQuery
                    // when the id is not a site group; both land in the catch. For example, a
                    // result of "15" that names a user rather than a group makes ExecuteQuery
                    // throw, and siteGroup stays null.
                    siteGroup = context.Web.SiteGroups.GetById(Int32.Parse(result));
                    context.Load(siteGroup);
                    context.ExecuteQuery();

                }
                catch (Exception)
                {
                    siteGroup = null;
                }



                if (siteGroup == null)
                {

                    // EnsureUser is only queued here and runs on the server with the next
                    // ExecuteQuery, which is the role definition load below; that load has no
                    // catch, so a failure there propagates to the caller.
                    siteUser = context.Web.EnsureUser(sourceLoginName);
                }



                XmlDocument roleDocument = new XmlDocument();
                // Throws XmlException if RoleBindings is not well-formed XML, and nothing in this
                // method catches it.
                roleDocument.LoadXml(permissionType);

                // Loads the destination web's role definitions. The bindings built later are
                // fetched by name from context.Web.RoleDefinitions, while existence and Hidden
                // checks go through _destinationWeb.CacheUpdater.
                RoleDefinitionCollection roleDefinitionCollection = context.Web.RoleDefinitions;
                context.Load(roleDefinitionCollection);
                context.ExecuteQuery();


                //Setting permissions
                RoleDefinitionBindingCollection roleBindings;
                bool anyPermissionToApply, allPermissionAvailable;


                // Overwrite strips every binding the principal already holds on the list, so only
                // the bindings built below remain after the add. A principal with no assignment on
                // the list makes ExecuteQuery throw; that is logged, and the method goes on to add
                // the new bindings.
                if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                {
                    try
                    {
                        if (siteGroup != null)
                        {
                            Microsoft.SharePoint.Client.RoleAssignment roleAssignments = list.RoleAssignments.GetByPrincipal(siteGroup);
                            roleAssignments.RoleDefinitionBindings.RemoveAll();
                            roleAssignments.Update();
                            context.ExecuteQuery();
                        }
                        else if (siteUser != null)
                        {
                            Microsoft.SharePoint.Client.RoleAssignment roleAssignments = list.RoleAssignments.GetByPrincipal(siteUser);
                            roleAssignments.RoleDefinitionBindings.RemoveAll();
                            roleAssignments.Update();
                            context.ExecuteQuery();
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CSOM15.br.ayp(), CSOM15.br.brx(), ex.Message);
                    }

                }
                else if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Ignore)
                {
                    Microsoft.SharePoint.Client.RoleAssignment roleAssignments = null;
                    try
                    {
                        if (siteGroup != null)
                        {
                            roleAssignments = list.RoleAssignments.GetByPrincipal(siteGroup);
                            context.Load(roleAssignments, assignment => assignment.RoleDefinitionBindings);
                            context.ExecuteQuery();
                        }
                        else if (siteUser != null)
                        {
                            roleAssignments = list.RoleAssignments.GetByPrincipal(siteUser);
                            context.Load(roleAssignments, assignment => assignment.RoleDefinitionBindings);
                            context.ExecuteQuery();

                        }
                        // Reached when the load did not throw, or when neither principal was set;
                        // the existing assignment stays as it is.
                        return;
                    }
                    catch (Exception ex)
                    {
                        roleAssignments = null;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CSOM15.br.ayp(), CSOM15.br.brx(), ex.Message);
                    }





                }




                // Collects the destination roles for a single add call; roles from every source
                // binding go into this one collection.
                roleBindings = new RoleDefinitionBindingCollection(context);

                // allPermissionAvailable starts true and turns false as soon as any role is added,
                // so after the loop it is true only when nothing was collected.
                anyPermissionToApply = false; allPermissionAvailable = true;

                #region loop through permission bindings
                // Each element with the bsh() tag is one source role, and the attribute read
                // through pg() gives the role name that is compared against the mappings.
                foreach (XmlNode permissionListNode in roleDocument.GetElementsByTagName(CSOM15.br.bsh()))
                {
                    #region loop through source permission bindings
                    // Reset per source role, so a mapping hit for one role does not suppress the
                    // fallback for the next role.
                    anyPermissionToApply = false;
                    // Throws NullReferenceException if an element lacks that attribute, because
                    // the indexer then returns null.
                    string sourcePermissionName = permissionListNode.Attributes[CSOM15.br.pg()].Value;

                    //if permission mapping is set
                    if (_permissionMappingSettings.PermissionsMapping.PermissionsList.Count > 0)
                    {
                        //if ignore is all to be migrated
                        MappingPermissions mappingPermission = _permissionMappingSettings.PermissionsMapping.PermissionsList[0];
                        // When the first mapping entry's Source equals the brj() value, compared
                        // ignoring case, that entry's Destination list is applied to every source
                        // role and the other entries are not consulted.
                        if (string.Equals(mappingPermission.Source, CSOM15.br.brj(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            // Split on commas without trimming, so "Read, Contribute" yields
                            // "Read" and " Contribute" with a leading space, and that exact text
                            // is looked up.
                            foreach (string option in mappingPermission.Destination.Split(','))
                            {
                                // A role found in the cache is bound only if it is not Hidden;
                                // hidden roles are skipped without an error.
                                if (_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(option) != null)
                                {
                                    if (!_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(option).Hidden)
                                    {
                                        anyPermissionToApply = true;
                                        roleBindings.Add(context.Web.RoleDefinitions.GetByName(option));
                                        allPermissionAvailable = false;
                                    }
                                }
                                else
                                {
                                    // A role missing from the cache goes through
                                    // TryCreateUnAvailableRole. Only when that returns true is the
                                    // cache queried again for the Hidden flag and the role bound.
                                    if (TryCreateUnAvailableRole(option))
                                    {
                                        if (!_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(option).Hidden)
                                        {
                                            anyPermissionToApply = true;
                                            roleBindings.Add(context.Web.RoleDefinitions.GetByName(option));
                                            allPermissionAvailable = false;
                                        }
                                    }
                                }
                            }

                        }
                        else
                        {

                            // Otherwise every entry is checked: it matches when any
                            // comma-separated part of its Source equals the role name, ignoring
                            // case, and all of its destinations are then bound. For example,
                            // Source "Design,Contribute" with Destination "Edit" turns a source
                            // role named contribute into Edit, and several matching entries each
                            // add their roles.
                            foreach (MappingPermissions permissionMapping in _permissionMappingSettings.PermissionsMapping.PermissionsList)
                            {
                                foreach (string option in permissionMapping.Source.Split(','))
                                {
                                    if (string.Equals(option, sourcePermissionName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        foreach (string destination in permissionMapping.Destination.Split(','))
                                        {
                                            if (_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(destination) != null)
                                            {
                                                if (!_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(destination).Hidden)
                                                {
                                                    anyPermissionToApply = true;
                                                    roleBindings.Add(context.Web.RoleDefinitions.GetByName(destination));
                                                    allPermissionAvailable = false;
                                                }

                                            }
                                            else
                                            {
                                                if (TryCreateUnAvailableRole(destination))
                                                {
                                                    if (!_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(destination).Hidden)
                                                    {
                                                        anyPermissionToApply = true;
                                                        roleBindings.Add(context.Web.RoleDefinitions.GetByName(destination));
                                                        allPermissionAvailable = false;
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                    //if no Permission mapping is set
                    if (!anyPermissionToApply)
                    {
                        // Fallback when no mapping produced a role, including when the mapping
                        // list is empty: the source role name itself gets the same cache, Hidden
                        // and creation checks. For example, an unmapped Read binds the destination
                        // Read if it exists and is not hidden.
                        if (_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(sourcePermissionName) != null)
                        {
                            if (!_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(sourcePermissionName).Hidden)
                            {
                                roleBindings.Add(context.Web.RoleDefinitions.GetByName(sourcePermissionName));
                                allPermissionAvailable = false;
                            }
                        }
                        else
                        {
                            if (TryCreateUnAvailableRole(sourcePermissionName))
                            {
                                if (!_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(sourcePermissionName).Hidden)
                                {
                                    roleBindings.Add(context.Web.RoleDefinitions.GetByName(sourcePermissionName));
                                    allPermissionAvailable = false;
                                }
                            }

                        }
                    }

                    #endregion
                }
                #endregion

                // True here only if no role was collected; in that case nothing is added and only
                // a log entry is written.
                if (!allPermissionAvailable)
                {
                    // The add is queued and sent in its own ExecuteQuery. A failure does not stop
                    // the run but records SuccessLargeListError, with the exception message as
                    // remarks.
                    if (siteGroup != null)
                    {

                        try
                        {
                            list.RoleAssignments.Add(siteGroup, roleBindings);
                            context.ExecuteQuery();

                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(CSOM15.br.ayp(), CSOM15.br.bsi(), ex.Message);
                            _actionRemarks = ex.Message;
                            _actionResult = (int)ClientActionResult.SuccessLargeListError;
                            _actionStatus = string.Format(CSOM15.br.bsj(), sourceLoginName);
                            TrackImportProcess();
                        }
                    }
                    else
                    {
                        // With no site group, the user queued by EnsureUser is the principal, and
                        // a login that could not be ensured fails at this ExecuteQuery and is
                        // reported the same way.
                        try
                        {
                            list.RoleAssignments.Add(siteUser, roleBindings);
                            context.ExecuteQuery();
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(CSOM15.br.ayp(), CSOM15.br.bsk(), ex.Message);
                            _actionRemarks = ex.Message;
                            _actionResult = (int)ClientActionResult.SuccessLargeListError;
                            _actionStatus = string.Format(CSOM15.br.bsa(), sourceLoginName);
                            TrackImportProcess();
                        }
                    }
                }
                else
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog( CSOM15.br.ayp(), CSOM15.br.bsl(), sourceLoginName, "no permission set/available");
                }
            }
        }


        #endregion


        /// <summary>
        /// Item counterpart of the list variant. The caller must already have loaded the source
        /// assignment's Member and RoleDefinitionBindings, because CSOM throws when unloaded
        /// properties are read. It has no empty-login guard, and it sends the final add and handles
        /// its errors in one try block.
        /// </summary>
        private void Assign2010ItemPermissionCSOM(Microsoft.SharePoint.Client.RoleAssignment roleAssignment, ClientContext context, Microsoft.SharePoint.Client.ListItem item)
        {

            // This local hides the field of the same name, so remarks from
            // TryCreateUnAvailableGroup stay inside this call instead of reaching the shared field
            // used by the list variant.
            string _remarksBehindReverting = string.Empty;
            // Gives the item its own permissions without copying the parent's role assignments and
            // without clearing child scopes. The call is queued and reaches the server with the
            // next ExecuteQuery on this context.
            item.BreakRoleInheritance(false, false);
            // The login comes straight from the loaded member here, rather than from a member id
            // resolved on the source web.
            string sourceLoginName = roleAssignment.Member.LoginName;
            string destinationLoginName = string.Empty;

            string ActionRemarks = string.Empty;

            string MigratedStatus = CSOM15.br.aka();


            // Same mapping order and status rule as the list variant: user, then domain, then
            // e-mail mapping, with the mapped login used only when the final status is neither
            // aka() nor bbd().
            if (QueryMappedUser(sourceLoginName, false, ref destinationLoginName, ref MigratedStatus, ref ActionRemarks))
            {
                AddUserMappingRow(sourceLoginName, destinationLoginName);

            }
            else if (QueryMappedDomain(sourceLoginName, ref destinationLoginName, ref MigratedStatus))
            {
                AddUserMappingRow(sourceLoginName, destinationLoginName);
            }
            else
            {
                QueryEmailMapping(ActionRemarks, sourceLoginName, ref destinationLoginName, ref MigratedStatus);
            }

            if (MigratedStatus != CSOM15.br.aka() && MigratedStatus != CSOM15.br.bbd())

            {
                sourceLoginName = destinationLoginName;
            }

            // Here the UI label is updated before TryCreateUnAvailableGroup runs, the reverse of
            // the list variant's order.
            _actionName = CSOM15.br.brr() + sourceLoginName;
            UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

            TryCreateUnAvailableGroup(sourceLoginName, ref _remarksBehindReverting);

            string userId = string.Empty;
            // The lookup uses the destination list's web with the possibly mapped login; the two
            // status checks below end the method as Unsuccessful, each with its own log and status
            // text.
            string result = _destinationList.GetWeb().FindUserId(sourceLoginName, PelveraSP.UserIDQueryType.UserOrGroup, ref userId); //getting usrId
            if (result == CSOM15.br.aka())
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CSOM15.br.ayp(), CSOM15.br.bse(), sourceLoginName, CSOM15.br.brt());
                _actionResult = (int)ClientActionResult.Unsuccessful;
                _actionStatus = string.Format(CSOM15.br.bru(), sourceLoginName);
                TrackImportProcess();
                return;
            }
            if (result == CSOM15.br.bbd())
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog( CSOM15.br.ayp(), CSOM15.br.bse(), sourceLoginName, CSOM15.br.brv());
                _actionResult = (int)ClientActionResult.Unsuccessful;
                _actionStatus = string.Format(CSOM15.br.brw(), sourceLoginName);
                TrackImportProcess();
                return;
            }

            Microsoft.SharePoint.Client.Group siteGroup = null;
            Microsoft.SharePoint.Client.User siteUser = null;

            // Same group-then-user resolution as the list variant: a non-numeric result, or an id
            // that is not a site group, leaves siteGroup null, and EnsureUser is queued instead.
            try
            {
                siteGroup = context.Web.SiteGroups.GetById(Int32.Parse(result));
                context.Load(siteGroup);
                context.ExecuteQuery();

            }
            catch (Exception)
            {
                siteGroup = null;
            }



            if (siteGroup == null)
            {

                // Only queued; it runs with the next ExecuteQuery, which is inside the Overwrite
                // or Ignore try when either option is set, or otherwise the final add.
                siteUser = context.Web.EnsureUser(sourceLoginName);
            }


            // Overwrite and Ignore behave as in the list variant but on the item's assignments. A
            // principal with no assignment on the item makes the load or update throw; that is
            // logged, and execution falls through to the add.
            if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
            {
                try
                {
                    if (siteGroup != null)
                    {
                        Microsoft.SharePoint.Client.RoleAssignment roleAssignments = item.RoleAssignments.GetByPrincipal(siteGroup);
                        roleAssignments.RoleDefinitionBindings.RemoveAll();
                        roleAssignments.Update();
                        context.ExecuteQuery();
                    }
                    else if (siteUser != null)
                    {
                        Microsoft.SharePoint.Client.RoleAssignment roleAssignments = item.RoleAssignments.GetByPrincipal(siteUser);
                        roleAssignments.RoleDefinitionBindings.RemoveAll();
                        roleAssignments.Update();
                        context.ExecuteQuery();
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(CSOM15.br.ayp(), CSOM15.br.brx(), ex.Message);
                }
            }
            else if (_taskSettings.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Ignore)
            {
                Microsoft.SharePoint.Client.RoleAssignment roleAssignments = null;
                try
                {
                    if (siteGroup != null)
                    {

                        roleAssignments = item.RoleAssignments.GetByPrincipal(siteGroup);
                        context.Load(roleAssignments, assignment => assignment.RoleDefinitionBindings);
                        context.ExecuteQuery();
                    }
                    else if (siteUser != null)
                    {
                        roleAssignments = item.RoleAssignments.GetByPrincipal(siteUser);
                        context.Load(roleAssignments, assignment => assignment.RoleDefinitionBindings);
                        context.ExecuteQuery();

                    }
                    // Return point for Ignore when the principal's existing item assignment
                    // loaded; the item keeps that assignment unchanged.
                    return;
                }
                catch (Exception ex)
                {
                    roleAssignments = null;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(CSOM15.br.ayp(), CSOM15.br.brx(), ex.Message);
                }



            }






            // Same binding rules as the list variant, except that source role names come from the
            // loaded RoleDefinitionBindings instead of XML.
            RoleDefinitionBindingCollection roleBindings = new RoleDefinitionBindingCollection(context);
            bool anyPermissionToApply = false, allPermissionAvailable = true;
            foreach (Microsoft.SharePoint.Client.RoleDefinition roleDefinition in roleAssignment.RoleDefinitionBindings)
            {
                anyPermissionToApply = false;
                string sourcePermissionName = roleDefinition.Name;

                // Mapping is consulted only when the settings hold at least one entry; with none,
                // every source role goes straight to the fallback below.
                if (_permissionMappingSettings.PermissionsMapping.PermissionsList.Count > 0)
                {
                    //if ignore is all to be migrated
                    MappingPermissions mappingPermission = _permissionMappingSettings.PermissionsMapping.PermissionsList[0];
                    // A first entry whose Source matches the brj() value applies its destinations
                    // to every source role and ignores the rest of the list.
                    if (string.Equals(mappingPermission.Source, CSOM15.br.brj(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        foreach (string option in mappingPermission.Destination.Split(','))
                        {
                            if (_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(option) != null)
                            {
                                if (!_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(option).Hidden)
                                {
                                    anyPermissionToApply = true;
                                    roleBindings.Add(context.Web.RoleDefinitions.GetByName(option));
                                    allPermissionAvailable = false;
                                }
                            }
                            else
                            {
                                if (TryCreateUnAvailableRole(option))
                                {
                                    if (!_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(option).Hidden)
                                    {
                                        anyPermissionToApply = true;
                                        roleBindings.Add(context.Web.RoleDefinitions.GetByName(option));
                                        allPermissionAvailable = false;
                                    }
                                }
                            }
                        }

                    }
                    else
                    {
                        // Each entry whose comma-split Source contains the role name, ignoring
                        // case, adds all of its comma-split Destination roles, with the parts left
                        // untrimmed.
                        foreach (MappingPermissions permissionMapping in _permissionMappingSettings.PermissionsMapping.PermissionsList)
                        {
                            foreach (string option in permissionMapping.Source.Split(','))
                            {
                                if (string.Equals(option, sourcePermissionName, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    foreach (string destination in permissionMapping.Destination.Split(','))
                                    {
                                        if (_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(destination) != null)
                                        {
                                            if (!_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(destination).Hidden)
                                            {
                                                anyPermissionToApply = true;
                                                roleBindings.Add(context.Web.RoleDefinitions.GetByName(destination));
                                                allPermissionAvailable = false;
                                            }
                                        }
                                        else
                                        {
                                            if (TryCreateUnAvailableRole(destination))
                                            {
                                                if (!_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(destination).Hidden)
                                                {
                                                    anyPermissionToApply = true;
                                                    roleBindings.Add(context.Web.RoleDefinitions.GetByName(destination));
                                                    allPermissionAvailable = false;
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                //if no Permission mapping is set
                if (!anyPermissionToApply)
                {
                    // Fallback to the unmapped source role name, bound only if it exists or can be
                    // created, and is not Hidden.
                    if (_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(sourcePermissionName) != null)
                    {
                        if (!_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(sourcePermissionName).Hidden)
                        {
                            roleBindings.Add(context.Web.RoleDefinitions.GetByName(sourcePermissionName));
                            allPermissionAvailable = false;
                        }
                    }
                    else
                    {
                        if (TryCreateUnAvailableRole(sourcePermissionName))
                        {
                            if (!_destinationWeb.CacheUpdater.QueryRoleDefinitionByName(sourcePermissionName).Hidden)
                            {
                                roleBindings.Add(context.Web.RoleDefinitions.GetByName(sourcePermissionName));
                                allPermissionAvailable = false;
                            }
                        }

                    }
                }
            }

            // One ExecuteQuery sends the queued add together with the queued GetByName lookups for
            // the bindings, so a failure in any of them is reported here as SuccessLargeListError,
            // with the message in _actionRemarks.
            try
            {
                if (!allPermissionAvailable)
                {
                    if (siteGroup != null)
                    {
                        item.RoleAssignments.Add(siteGroup, roleBindings);
                    }
                    else
                    {
                        item.RoleAssignments.Add(siteUser, roleBindings);
                    }

                    context.ExecuteQuery();
                }
                else
                {
                    // Nothing was collected, so the case is only logged and the action result is
                    // left unchanged.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(CSOM15.br.ayp(), CSOM15.br.bsf(), sourceLoginName, "no permission set/available");
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(CSOM15.br.ayp(), CSOM15.br.bsf(), sourceLoginName, ex.Message);
                _actionRemarks = ex.Message;
                _actionResult = (int)ClientActionResult.SuccessLargeListError;
                _actionStatus = string.Format(CSOM15.br.bsa(), sourceLoginName);
                TrackImportProcess();
            }
        }



    }
    #endregion

}
