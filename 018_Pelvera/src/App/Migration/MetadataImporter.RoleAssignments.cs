/*
 * Recreates exported permission assignments on a SharePoint list or list item through the client
 * object model. Both methods follow the same path: resolve the source member to a target login or
 * name, look it up in the user information list, decide whether it is a site group or a user, then
 * apply the configured update option (Overwrite clears existing bindings, Ignore keeps an existing
 * assignment untouched). They then translate each source role name through the permission mapping
 * and add the collected bindings in one call. Results go to the export log and to the shared
 * statusCode, statusMessage and errorDetails fields, followed by ReportStatus.
 */
using System;
using System.Collections.Generic;
using Logging;
using Pelvera.SharePoint.Remoting.RequestManagement;
using System.Xml;
using Microsoft.SharePoint.Client;
using App.Migration;
using Contracts;
using Pelvera.XPlica.Model;
using Pelvera.XPlica.Exporting.Model;
using Permissions;

namespace App.Migration
{
    public partial class MetadataImporter : RemoteRequestBase, Contracts.IExportHost
    {
        /// <summary>
        /// Applies one exported list role assignment, whose roles arrive as an XML string rather
        /// than as loaded role definitions. Nothing is written when the resolved member is empty or
        /// the role XML is null or empty, and that case is not reported.
        /// </summary>
        private void ApplyListRoleAssignment(Pelvera.XPlica.Exporting.XPlicaListManagement12.RoleAssignment assignment, ClientContext context, List list)
        {
            string roleBindingsXml = assignment.RoleBindings;

            string member_name = string.Empty;

            string member_principal_type = Strings.NotFoundValue();
            string resolvedAccount = string.Empty;

            string member_id = assignment.MemberId;
            // The raw member id is first passed through the member id mapping, so every later
            // resolution step works on the mapped value.
            member_id = FieldMappingSource.Instance().MapMemberId(member_id);


            // Resolution tries three sources in order. A mapped principal and a site principal
            // each record a rule through SaveRuleRecord. Otherwise the unmapped fallback fills the
            // name and type, starting from resolvedAccount, which the first attempt may have set.
            if (TryResolveMappedPrincipal(member_id, false, ref member_name, ref member_principal_type, ref resolvedAccount))
            {
                SaveRuleRecord(member_id, member_name);
            }
            else if (TryResolveSitePrincipal(member_id, ref member_name, ref member_principal_type))
            {
                SaveRuleRecord(member_id, member_name);
            }
            else
            {
                ResolveUnmappedPrincipal(resolvedAccount, member_id, ref member_name, ref member_principal_type);
            }

            // The resolved name replaces the member id only when resolution produced a real
            // principal type. With the not-found or error marker, the mapped id is used as it
            // stands.
            if (member_principal_type != Strings.NotFoundValue() && member_principal_type != Strings.ErrorValue())
            {
                member_id = member_name;
            }

            // Applies any login-name mapping to the member and reports its outcome through the
            // status passed by reference.
            MapPrincipal(member_id, ref loginNameStatus);


            activityText = Strings.PermissionMemberPrefix() + member_id;

            ShowActivity();

            // From here on every step needs both a member and role XML.
            if (member_id != string.Empty && !string.IsNullOrEmpty(roleBindingsXml))
            {
                string resulttype = string.Empty;

                // The lookup returns the principal's id as a string, or the not-found or error
                // marker. Both markers end the method with statusCode 2, and no permission change
                // is sent.
                string memberid = SiteSettings.Instance().GetUserId(member_id, UserIDQueryType.UserMail, ref resulttype);

                // check user is found in user information list
                if (memberid == Strings.NotFoundValue())
                {
                    ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.ListMemberLookupLog(), new object[] { member_id , Strings.MemberNotFoundText() });

                    statusCode = 2;
                    statusMessage = string.Format(Strings.ListMemberNotFoundMessage(), member_id);
                    ReportStatus();
                    return;
                }
                else if (memberid == Strings.ErrorValue())
                {
                    ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.ListMemberLookupLog(), new object[] { member_id, Strings.MemberLookupErrorText() });

                    statusCode = 2;
                    statusMessage = string.Format(Strings.MemberLookupErrorMessage(), member_id);
                    ReportStatus();
                    return;
                }

                Microsoft.SharePoint.Client.Group group = null;
                Microsoft.SharePoint.Client.User user = null;

                // The id is first tried as a site group. If int.Parse fails, or the group does not
                // exist and ExecuteQuery throws, group is left null and the member is treated as a
                // user instead.
                try
                {
                    group = context.Web.SiteGroups.GetById(int.Parse(memberid));
                    context.Load(group);
                    context.ExecuteQuery();
                }
                catch (Exception)
                {
                    group = null;
                }

                // EnsureUser is only queued here; it is sent with the next ExecuteQuery, which is
                // the role definition load below.
                if (group == null)
                    user = context.Web.EnsureUser(member_id);

                // LoadXml throws on malformed role XML, and nothing here catches that.
                XmlDocument rolesXml = new XmlDocument();
                rolesXml.LoadXml(roleBindingsXml);

                // Loads the web's role definitions before the mapping loop, which queues GetByName
                // calls against them.
                RoleDefinitionCollection roleDefinitions = context.Web.RoleDefinitions;
                context.Load(roleDefinitions);
                context.ExecuteQuery();

                // remove break paermission
                // remove duplicate break permission
                if(ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
                {
                    // Overwrite empties the member's existing bindings on this list so that the
                    // roles added below replace them rather than add to them. If the member has no
                    // assignment yet, the failure is only logged and the add still runs.
                    try
                    {
                        if (group != null)
                        {
                            RoleAssignment ra = list.RoleAssignments.GetByPrincipal(group);
                            ra.RoleDefinitionBindings.RemoveAll();
                            ra.Update();
                            context.ExecuteQuery();
                        }
                        else if (user != null)
                        {
                            RoleAssignment ra1 = list.RoleAssignments.GetByPrincipal(user);
                            ra1.RoleDefinitionBindings.RemoveAll();
                            ra1.Update();
                            context.ExecuteQuery();
                        }
                    }
                    catch (Exception ex)
                    {
                        ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.RemoveRoleBindingsLog(), ex.Message);
                    }
                }
                else if(ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Ignore)
                {
                    // Ignore keeps any assignment the member already has. When loading it
                    // succeeds, the method returns without adding anything. Only when the lookup
                    // throws, typically because no assignment exists, does it log and fall through
                    // to create one.
                    RoleAssignment ra = null;

                    try
                    {
                        if (group != null)
                        {
                            ra = list.RoleAssignments.GetByPrincipal(group);
                            context.Load(ra, S => S.RoleDefinitionBindings);
                            context.ExecuteQuery();
                        }
                        else if (user != null)
                        {
                            ra = list.RoleAssignments.GetByPrincipal(user);
                            context.Load(ra, S => S.RoleDefinitionBindings);
                            context.ExecuteQuery();
                        }
                        // Reached only after a successful load, or when neither group nor user was
                        // set.
                        return;
                    }
                    catch (Exception ex)
                    {
                        ra = null;
                        ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.RemoveRoleBindingsLog(), ex.Message);
                    }
                }

                // Bindings are collected client-side and sent in a single RoleAssignments.Add.
                RoleDefinitionBindingCollection coll = new RoleDefinitionBindingCollection(context);
                bool isFoundPermission = false;

                // Stays true until at least one non-excluded role has been bound. This decides
                // between adding the assignment and logging that no roles mapped.
                bool noRolesAdded = true;

                // check Role definition type and Add
                foreach (XmlNode item in rolesXml.GetElementsByTagName(Strings.RoleElementName()))
                {
                    isFoundPermission = false;
                    // Each Role element's name attribute is one source permission level.
                    string perm = item.Attributes[Strings.NameAttribute()].Value;
                    foreach (Pelvera.XPlica.MappingPermissions mp in mappingOptions.PermissionsMapping.PermissionsList)
                    {
                        // Source and Destination hold comma-separated names, compared untrimmed
                        // and case-insensitively. For example, Source "Contribute,Edit" with
                        // Destination "Edit" maps a source role "contribute" to the target role
                        // "Edit".
                        string[] sourceSplit = mp.Source.Split(',');
                        foreach (string sourceName in sourceSplit)
                        {
                            if (string.Equals(sourceName, perm, StringComparison.InvariantCultureIgnoreCase))
                            {
                                string[] destSplit = mp.Destination.Split(',');

                                foreach (string item2 in destSplit)
                                {
                                    // A destination is bound only if it is a known permission
                                    // entry that is not excluded. An unknown name gets one chance
                                    // through TryMapRole before being looked up again.
                                    PermissionEntry roleEntry = ItemLookup.Instance().FindPermission(item2);
                                    if (roleEntry != null)
                                    {
                                        if (!roleEntry.IsExcluded())
                                        {
                                            coll.Add(context.Web.RoleDefinitions.GetByName(item2));
                                            noRolesAdded = false;
                                            isFoundPermission = true;
                                        }
                                    }
                                    else
                                    {
                                        if (TryMapRole(item2))
                                        {
                                            PermissionEntry mappedEntry = ItemLookup.Instance().FindPermission(item2);
                                            if (!mappedEntry.IsExcluded())
                                            {
                                                coll.Add(context.Web.RoleDefinitions.GetByName(item2));
                                                noRolesAdded = false;
                                                isFoundPermission = true;
                                            }

                                        }
                                    }

                                }

                            }
                        }
                    }


                    
                    // When no mapping produced a binding for this role, the source role name
                    // itself is tried. It follows the same known-or-TryMapRole rule and the same
                    // exclusion check.
                    if (!isFoundPermission)
                    {

                        PermissionEntry permEntry = ItemLookup.Instance().FindPermission(perm);
                        if (permEntry != null)
                        {
                            if (!permEntry.IsExcluded())
                            {
                                coll.Add(context.Web.RoleDefinitions.GetByName(perm));
                                noRolesAdded = false;
                            }
                        }
                        else
                        {
                            if (TryMapRole(perm))
                            {
                                PermissionEntry mappedPermEntry = ItemLookup.Instance().FindPermission(perm);
                                if (!mappedPermEntry.IsExcluded())
                                {
                                    coll.Add(context.Web.RoleDefinitions.GetByName(perm));
                                    noRolesAdded = false;
                                }
                            }
                        }
                    }
                }

				// GetByName resolves on the server. A binding name the target web lacks surfaces
				// as a failure of the ExecuteQuery below and is handled by its catch.
				if (!noRolesAdded)
				{
					if (group != null)
					{
						try
						{
							// A failed add is logged and reported with statusCode -5 and the
							// exception text in errorDetails. The method then ends normally, so
							// the caller keeps going.
							list.RoleAssignments.Add(group, coll);
							context.ExecuteQuery();
						}
						catch (Exception ex)
						{
                            ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.AddListGroupLog(), ex.Message);

                            errorDetails = ex.Message;
							statusCode = -5;
							statusMessage = string.Format(Strings.AddGroupFailedMessage(), member_id);
							ReportStatus();
						}
					}
					else
					{
						try
						{
							list.RoleAssignments.Add(user, coll);
							context.ExecuteQuery();
						}
						catch (Exception ex)
						{
                            ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.AddListUserLog(), ex.Message);

                            errorDetails = ex.Message;
							statusCode = -5;
							statusMessage = string.Format(Strings.AddUserFailedMessage(), member_id);
							ReportStatus();
						}
					}
				}
				else
				{
                    ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.ListNoRolesLog(), new object[] { member_id, Strings.NoRolesMappedText() });
				}

            }
        }

        /// <summary>
        /// Applies one source item role assignment, given as a loaded client RoleAssignment, to a
        /// target list item. Unlike the list version, it works straight from the member's login
        /// name and the assignment's role definitions.
        /// </summary>
        private void ApplyItemRoleAssignment(RoleAssignment assignment, ClientContext context, ListItem listItem)
        {
            string login_name_change_status = string.Empty;

            // Stops the item inheriting permissions without copying the parent's assignments or
            // clearing child scopes, so the item holds only what is added here. The request is
            // queued and goes out with the next ExecuteQuery on this context.
            listItem.BreakRoleInheritance(false, false);

            // The item path uses the source login name directly; it does not pass it through the
            // member id mapping that the list path applies.
            string member_id = assignment.Member.LoginName;

            string member_name1 = string.Empty;

            string member_principal_type = Strings.NotFoundValue();
            string resolvedAccount = string.Empty;

            if (TryResolveMappedPrincipal(member_id, false, ref member_name1, ref member_principal_type, ref resolvedAccount))
            {
                SaveRuleRecord(member_id, member_name1);
            }
            else if (TryResolveSitePrincipal(member_id, ref member_name1, ref member_principal_type))
            {
                SaveRuleRecord(member_id, member_name1);
            }
            else
            {
                ResolveUnmappedPrincipal(resolvedAccount, member_id, ref member_name1, ref member_principal_type);
            }

            // As in the list path, the resolved name is used only when resolution did not end in
            // the not-found or error marker.
            if (member_principal_type != Strings.NotFoundValue() && member_principal_type != Strings.ErrorValue())
            {
                member_id = member_name1;
            }

            activityText = Strings.PermissionMemberPrefix() + member_id;

            ShowActivity();


            MapPrincipal(member_id, ref login_name_change_status);

            string resulttype = string.Empty;

            // A not-found or error result ends the method with statusCode 2, after inheritance has
            // already been broken on the item.
            string user_id = SiteSettings.Instance().GetUserId(member_id, UserIDQueryType.UserMail, ref resulttype);

            // check user is found in user information list
            if (user_id == Strings.NotFoundValue())
            {
                ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.ItemMemberLookupLog(), new object[] { member_id, Strings.MemberNotFoundText() });

                statusCode = 2;
                statusMessage = string.Format(Strings.ItemMemberNotFoundMessage(), member_id);
                ReportStatus();

                return;
            }
            else if (user_id == Strings.ErrorValue())
            {
                ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.ItemMemberLookupLog(), new object[] { member_id, Strings.MemberLookupErrorText() });

                statusCode = 2;
                statusMessage = string.Format(Strings.MemberLookupErrorMessage(), member_id);
                ReportStatus();

                return;
            }

            Microsoft.SharePoint.Client.Group group = null;
            Microsoft.SharePoint.Client.User user = null;

            try
            {
                // The same group-first test as the list path: a non-numeric id or a missing group
                // falls through to EnsureUser.
                group = context.Web.SiteGroups.GetById(int.Parse(user_id));
                context.Load(group);
                context.ExecuteQuery();
            }
            catch (Exception)
            {
                group = null;
            }

            if (group == null)
                user = context.Web.EnsureUser(member_id);


            // remove all breaks configured earlier
            if(ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Overwrite)
            {
                // Overwrite clears the member's current bindings on the item. A member with no
                // existing assignment only produces a log entry.
                try
                {
                    if (group != null)
                    {
                        RoleAssignment ra = listItem.RoleAssignments.GetByPrincipal(group);
                        ra.RoleDefinitionBindings.RemoveAll();
                        ra.Update();
                        context.ExecuteQuery();
                    }
                    else if (user != null)
                    {
                        RoleAssignment ra1 = listItem.RoleAssignments.GetByPrincipal(user);
                        ra1.RoleDefinitionBindings.RemoveAll();
                        ra1.Update();
                        context.ExecuteQuery();
                    }
                }
                catch (Exception ex)
                {
                    ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.RemoveRoleBindingsLog(), ex.Message);
                }
            }
            else if (ExportConfig.PermissionSettings.migrateUserAndUserGroupsIfAvailable == SPPermissionSettings.updateObjectsOption.Ignore)
            {
                // Ignore returns as soon as an existing assignment loads. A new one is added only
                // after the lookup throws.
                RoleAssignment ra = null;
                try
                {
                    if (group != null)
                    {
                        ra = listItem.RoleAssignments.GetByPrincipal(group);
                        context.Load(ra, S => S.RoleDefinitionBindings);
                        context.ExecuteQuery();
                    }
                    else if (user != null)
                    {
                        ra = listItem.RoleAssignments.GetByPrincipal(user);
                        context.Load(ra, S => S.RoleDefinitionBindings);
                        context.ExecuteQuery();
                    }
                    return;
                }
                catch (Exception ex)
                {
                    ra = null;
                    ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.RemoveRoleBindingsLog(), ex.Message);
                }
            }


            // create new permission
            RoleDefinitionBindingCollection coll = new RoleDefinitionBindingCollection(context);
            bool isFoundPermission = false;
            // Nullable only in form: it starts true and is only ever set to false, and it is read
            // through .Value below.
            bool? noRolesAdded = true;
            // check Role definition type and Add

            foreach (RoleDefinition roleName in assignment.RoleDefinitionBindings)
            {
                // Each role definition on the source assignment supplies one source permission
                // name. It is matched against the mapping exactly as in the list path.
                isFoundPermission = false;
                string perm = roleName.Name;
                foreach (Pelvera.XPlica.MappingPermissions mp in mappingOptions.PermissionsMapping.PermissionsList)
                {
                    string[] sourceSplit = mp.Source.Split(',');
                    foreach (string sourceName in sourceSplit)
                    {
                        if (string.Equals(sourceName, perm, StringComparison.InvariantCultureIgnoreCase))
                        {
                            string[] destSplit = mp.Destination.Split(',');

                            foreach (string item2 in destSplit)
                            {
                                PermissionEntry roleEntry = ItemLookup.Instance().FindPermission(item2);
                                if (roleEntry != null)
                                {
                                    if (!roleEntry.IsExcluded())
                                    {
                                        coll.Add(context.Web.RoleDefinitions.GetByName(item2));
                                        isFoundPermission = true;
                                        noRolesAdded = false;
                                    }
                                }
                                else
                                {
                                    if (TryMapRole(item2))
                                    {
                                        PermissionEntry mappedEntry = ItemLookup.Instance().FindPermission(item2);
                                        if (!mappedEntry.IsExcluded())
                                        {
                                            coll.Add(context.Web.RoleDefinitions.GetByName(item2));
                                            isFoundPermission = true;
                                            noRolesAdded = false;
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                // The fallback to the unmapped source name runs only when no mapped destination
                // was bound for this role.
                if (!isFoundPermission)
                {
                    PermissionEntry permEntry = ItemLookup.Instance().FindPermission(perm);
                    if (permEntry != null)
                    {
                        if (!permEntry.IsExcluded())
                        {
                            coll.Add(context.Web.RoleDefinitions.GetByName(perm));
                            noRolesAdded = false;
                            isFoundPermission = false;
                        }
                    }
                    else
                    {
                        if (TryMapRole(perm))
                        {
                            PermissionEntry mappedPermEntry = ItemLookup.Instance().FindPermission(perm);
                            if (!mappedPermEntry.IsExcluded())
                            {
                                coll.Add(context.Web.RoleDefinitions.GetByName(perm));
                                noRolesAdded = false;
                                isFoundPermission = false;
                            }
                        }
                    }
                }


            }

            // One try covers both the add and the ExecuteQuery. A failure is logged with the
            // member and message, then reported with statusCode -5.
            try
            {
                // When nothing mapped, no assignment is created. The item keeps its broken
                // inheritance with no assignment for this member.
                if (!noRolesAdded.Value)
                {
                    if (group != null)
                    {
                        listItem.RoleAssignments.Add(group, coll);
                    }
                    else
                    {
                        listItem.RoleAssignments.Add(user, coll);
                    }
                    context.ExecuteQuery();
                }
                else
                {
                    ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.ItemRoleAssignmentLog(), new object[] { member_id, Strings.NoRolesMappedText() });
                }
            }
            catch (Exception ex)
            {
                ExportLogger.Instance().WriteToLog(Strings.LogSource(), Strings.ItemRoleAssignmentLog(), new object[] { member_id, ex.Message });

                errorDetails = ex.Message;
                statusCode = -5;
                statusMessage = string.Format(Strings.AddUserFailedMessage(), member_id);
                ReportStatus();
            }
        }
    }
}
