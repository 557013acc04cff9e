/*
 * Turns one group element into a Group record plus its members and role assignments.
 * LoadGroupAsync copies five attributes from the element into fields, fills the passed Group and
 * adds it to the membership's GroupCollection. It then awaits LoadMembersAsync and LoadRolesAsync
 * in that order, both looked up by the group's name. Each loader fetches an XML node through
 * UserGroupsHelper, reparses it and builds one object per matching element; failures are logged
 * and give a partial or empty list instead of an exception.
 */
using System.Xml;
using System;
using Pelvera.SharePoint.Core.UserGroupManagement;
using System.Collections.Generic;
using Pelvera.SPListX.HyperExport.Permissions;
using System.Threading.Tasks;
using App.Resources;
using Diagnostics2;


namespace PermissionExport
{

 internal class GroupLoader
{
        /// <summary>
        /// These five fields are filled only by LoadGroupAsync and hold empty strings until then.
        /// </summary>
        internal string GroupId =string.Empty;
        internal string GroupName =string.Empty;
        internal string GroupTitle =string.Empty;
        internal string GroupType =string.Empty;
        internal string GroupOwner =string.Empty;

        /// <summary>
        /// Replaced wholesale by LoadGroupAsync; stays empty when the helper returns no node or
        /// fails before the first user is read.
        /// </summary>
        internal  List<GroupSyncContext> UserMembers=new List<GroupSyncContext>();
        internal List<RoleAssignment2> Roles=new List<RoleAssignment2>();

        internal async Task LoadGroupAsync(XmlElement element, UserGroup userGroup, Pelvera.SPListX.HyperExport.Permissions.MembershipInformation membership, Pelvera.SPListX.HyperExport.Permissions.Group group)
        {
            // All five attributes must exist: GetAttributeNode returns null for a missing one, so
            // .Value throws before the group is added to membership.
            GroupId =element.GetAttributeNode(StringTable.ReadText218()).Value;
            GroupName =element.GetAttributeNode(StringTable.DecodeAt566Len8()).Value;
            GroupTitle =element.GetAttributeNode(StringTable.DecodeAt2916Len22()).Value;
            GroupType =element.GetAttributeNode(StringTable.DecodeAt30698Len22()).Value;
            GroupOwner=element.GetAttributeNode(StringTable.DecodeAt30312Len14()).Value;

            group.Name=GroupName;
            group.ID=GroupId;
            // OwnerTitle receives GroupOwner; GroupTitle and GroupType are
            // read but only kept in fields.
            group.OwnerTitle=GroupOwner;

            // The group is added before its members load, so it stays in GroupCollection even when
            // member loading fails and is only logged.
            membership.GroupCollection.Add(group);

            UserMembers=await LoadMembersAsync(GroupName,userGroup, membership, group);

            Roles=await LoadRolesAsync(GroupName,userGroup);
        }


        private async Task<List<GroupSyncContext>> LoadMembersAsync(string groupName, UserGroup userGroup, Pelvera.SPListX.HyperExport.Permissions.MembershipInformation membership, Pelvera.SPListX.HyperExport.Permissions.Group group)
        {
            var members = new List<GroupSyncContext>();
            GroupSyncContext member;
            try
            {
                var userNode = await UserGroupsHelper.GetUserCollectionFromGroupFor2007(userGroup, groupName);
                if (userNode != null)
                {
                    XmlDocument document = new XmlDocument();
                    // Reparsing OuterXml gives a standalone document, so GetElementsByTagName
                    // matches every descendant of the returned node at any depth, the root
                    // included.
                    document.LoadXml(userNode.OuterXml);

                    foreach (XmlElement userElement in document.GetElementsByTagName(StringTable.ReadUserTagName()))
                    {
                        member = new GroupSyncContext();
                        await member.ReadMemberAsync(userElement, userGroup, false, group);
                        members.Add(member);
                    }

                }
            }
            catch (Exception ex)
            {
                // Any exception, including one from a single user's read, ends the loop; users
                // read so far are returned and the rest are skipped.
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.DecodeAt29926Len32(), StringTable.DecodeAt29240Len40(), ex.Message);
            }


            return members;
        }
        async Task<List<RoleAssignment2>> LoadRolesAsync(string groupName, UserGroup userGroup)
        {
            var roles = new List<RoleAssignment2>();

            try
            {
                XmlNode roleNode = await UserGroupsHelper.GetRoleCollectionFromGroupfor2007(userGroup, groupName);

                if (roleNode != null)
                {
                    XmlDocument document = new XmlDocument();
                    document.LoadXml(roleNode.OuterXml);
                    foreach (XmlElement roleElement in document.GetElementsByTagName(StringTable.DecodeAt12Len8()))
                    {
                        RoleAssignment2 role = new RoleAssignment2(roleElement);
                        roles.Add(role);
                    }
                }
            }
            catch (Exception ex)
            {
                // Handled like members: an exception while building one role stops the loop and
                // only the roles built before it are returned.
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.DecodeAt29926Len32(), StringTable.DecodeAt28278Len46(), ex.Message);
            }

            return roles;
        }
    }

}
