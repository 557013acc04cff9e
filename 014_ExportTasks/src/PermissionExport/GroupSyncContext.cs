/*
 * Reads one member's attributes from an XML element into public fields and then, depending on
 * iscompleteInfo, either loads that member's role assignments or adds a Member entry to the given
 * group. ReadMemberAsync fills the string fields first. LoadRolesAsync asks UserGroupsHelper for
 * the role data under the Title value and turns each matching element into a RoleAssignment2.
 * Failures are logged, not thrown, so after an error the fields read up to that point stay set and
 * the rest keep their earlier values.
 */
using Pelvera.SPListX.HyperExport.Permissions;
using Pelvera.SharePoint.Core.UserGroupManagement;
using Pelvera.SharePoint.Core;
using System.Collections.Generic;
using System.Xml;
using System.Threading.Tasks;
using App.Resources;

namespace PermissionExport
{
    internal class GroupSyncContext
    {
        /// <summary>
        /// Stays null until ReadMemberAsync runs with iscompleteInfo true.
        /// </summary>
        internal List<RoleAssignment2> Members;
        internal string IdText = string.Empty;
        internal string Name = string.Empty;
        internal string Title = string.Empty;
        internal string Email = string.Empty;
        internal string Department = string.Empty;
        internal string Notes = string.Empty;
        internal string Owner = string.Empty;
        internal async Task ReadMemberAsync(XmlElement userElement, UserGroup identityProvider, bool iscompleteInfo, Group group = null)
        {
            try
            {
                // GetAttributeNode returns null for a missing attribute, so reading Value throws;
                // the catch logs it and stops reading.
                IdText = userElement.GetAttributeNode(StringTable.ReadText218()).Value;
                var roleID = 0;
                // roleID stays 0 when IdText is empty or not an integer, since TryParse sets 0 on
                // failure.
                if (!string.IsNullOrEmpty(IdText))
                    int.TryParse(IdText, out roleID);

                Name = userElement.GetAttributeNode(StringTable.DecodeAt566Len8()).Value;
                Title = userElement.GetAttributeNode(StringTable.DecodeAt1296Len18()).Value;
                Email = userElement.GetAttributeNode(StringTable.DecodeAt18514Len10()).Value;
                Department = userElement.GetAttributeNode(StringTable.DecodeAt6724Len22()).Value;
                Notes = userElement.GetAttributeNode(StringTable.DecodeAt17748Len26()).Value;
                Owner = userElement.GetAttributeNode(StringTable.DecodeAt488Len10()).Value;

                if (iscompleteInfo)
                {
                    // Title is passed as the login name for the role lookup.
                    this.Members = await LoadRolesAsync(Title, identityProvider);
                }
                else
                {
                    // Requires group; with the default null this throws and is only logged.
                    group.MemberCollection.Add(new Member { Name = this.Name, Id = roleID, Title = this.Title });
                }
            }
            catch (System.Exception ex)
            {
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(System.Guid.Empty, StringTable.DecodeAt17150Len30(), StringTable.DecodeAt27860Len40(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Returns an empty list when the lookup yields null or fails before the loop. If a
        /// RoleAssignment2 constructor throws, the roles already added are still returned.
        /// </summary>
        private async Task<List<RoleAssignment2>> LoadRolesAsync(string loginName, UserGroup identityProvider)
        {
            var roleCollection = new List<RoleAssignment2>();
            try
            {
                var XmlNode = await UserGroupsHelper.GetUserRoleCollection(identityProvider, loginName);
                if (XmlNode != null)
                {
                    var doc = new XmlDocument();
                    // The node is reloaded into a fresh document so the tag search covers only
                    // that node and its descendants.
                    doc.LoadXml(XmlNode.OuterXml);
                    foreach (XmlElement item in doc.GetElementsByTagName(StringTable.DecodeAt12Len8()))
                    {
                        var role = new RoleAssignment2(item);
                        roleCollection.Add(role);
                    }
                }
            }
            catch (System.Exception ex)
            {
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(System.Guid.Empty, StringTable.DecodeAt27166Len32(), StringTable.DecodeAt28278Len46(), new string[] { ex.Message });
            }
            return roleCollection;
        }
    }
}
