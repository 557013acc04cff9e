// The other half of the list permission provider for the 2010 family (PermissionExport.PermissionDataProvider.
// ClientPermissionProvider, missing from the first commit, which holds only its LoadSiteGroupAsync): the row of the
// list's permissions and the membership file, read over the client object model. It follows the provider's XML twin
// (XmlPermissionProvider: row keys, membership file name, inheritance column) and the site exporter's client object
// model path (PermissionsExporter.ClientObjectExporter: role assignments, groups and their members).
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;
using System.Web;
using App.Resources;
using Diagnostics2;
using ExportTasks;
using Pelvera.SPListX.HyperExport.Permissions;

namespace PermissionExport
{
    internal partial class PermissionDataProvider
    {
        private sealed partial class ClientPermissionProvider
        {
            internal override async Task<Dictionary<string, Dictionary<string, string>>> BuildPermissionsAsync()
            {
                Dictionary<string, Dictionary<string, string>> result = new Dictionary<string, Dictionary<string, string>>();
                try
                {
                    MembershipInformation membership = new MembershipInformation();
                    string fileName = FileNameBuilder.BuildMetadataFilePath(client, null, folderPath, StringTable.MembershipFileTag());
                    membership.MemberFilePath = Path.Combine(folderPath, string.Format(StringTable.MembershipFileNameFormat(), fileName));
                    Dictionary<string, string> row = new Dictionary<string, string>();
                    bool hasUniquePermissions = await CheckAvailabilityAsync();
                    string roleAssignments = string.Empty;
                    using (Microsoft.SharePoint.Client.ClientContext context = hooks.CreateClientContext(client.GetConnection().GetSiteUrl()))
                    {
                        Microsoft.SharePoint.Client.List list = context.Web.Lists.GetById(client.GetListId());
                        IEnumerable<Microsoft.SharePoint.Client.RoleAssignment> assignments = context.LoadQuery(list.RoleAssignments.Include(a => a.PrincipalId, a => a.Member, a => a.RoleDefinitionBindings));
                        await context.ExecuteQueryAsync();
                        foreach (Microsoft.SharePoint.Client.RoleAssignment assignment in assignments)
                        {
                            string name = assignment.Member.PrincipalType == Microsoft.SharePoint.Client.Utilities.PrincipalType.SharePointGroup
                                ? assignment.Member.LoginName : assignment.Member.Title;
                            if (name.Contains(StringTable.ReadText020()))
                            {
                                name = name.Substring(name.LastIndexOf(StringTable.ReadText020()) + 1);
                            }
                            string roles = string.Empty;
                            foreach (Microsoft.SharePoint.Client.RoleDefinition role in assignment.RoleDefinitionBindings)
                            {
                                roles = roles + role.Name + StringTable.RoleSeparator();
                            }
                            roles = roles.TrimEnd(',');
                            if (SharePointListExporter.TaskSettings.PermissionOptions.UserRoleFormat)
                            {
                                roleAssignments = roleAssignments + Environment.NewLine + name + StringTable.RoleEntryDelimiter() + roles + StringTable.RoleEntryTerminator();
                            }
                            else
                            {
                                roleAssignments = roleAssignments + Environment.NewLine + roles + StringTable.RoleEntryDelimiter() + name + StringTable.RoleEntryTerminator();
                            }
                            if (SharePointListExporter.TaskSettings.PermissionOptions.CreateMembersipFile)
                            {
                                if (assignment.Member.PrincipalType == Microsoft.SharePoint.Client.Utilities.PrincipalType.User)
                                {
                                    membership.MemberCollection.Add(new Member { Name = name, Id = assignment.Member.Id, Title = assignment.Member.LoginName });
                                }
                                else if (assignment.PrincipalId != 0)
                                {
                                    await LoadSiteGroupAsync(assignment.PrincipalId, assignment.Member.PrincipalType.ToString(), membership);
                                }
                            }
                        }
                    }
                    Uri siteUri = new Uri(client.GetConnection().GetSiteUrl());
                    string itemUrl = new Uri(siteUri, await client.GetServerRelativeUrlAsync()).AbsoluteUri;
                    row.Add(StringTable.UrlColumnName(), HttpUtility.UrlDecode(itemUrl));
                    row.Add(StringTable.PermissionsColumnName(), roleAssignments);
                    row.Add(StringTable.FolderColumnName(), folderPath);
                    if (SharePointListExporter.TaskSettings.PermissionOptions.CreateInheritedColumn)
                    {
                        row.Add(StringTable.InheritanceColumnName(), hasUniquePermissions ? StringTable.BrokenInheritanceText() : StringTable.InheritedText());
                    }
                    result.Add(StringTable.PermissionsTableName(), row);
                    if (SharePointListExporter.TaskSettings.PermissionOptions.CreateMembersipFile)
                    {
                        await membership.SaveToFileAsync(membership.MemberFilePath);
                    }
                }
                catch (Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(client.GetListId(), StringTable.ClientErrorSource(), StringTable.BuildPermissionsOperation(), new string[] { ex.Message });
                }
                return result;
            }

            /// <summary>Adds the members of a site group to the group's record.</summary>
            internal async Task SaveGroupAsync(string siteUrl, Group group)
            {
                try
                {
                    using (Microsoft.SharePoint.Client.ClientContext context = hooks.CreateClientContext(siteUrl))
                    {
                        Microsoft.SharePoint.Client.UserCollection users = context.Web.SiteGroups.GetById(int.Parse(group.ID)).Users;
                        context.Load(users, u => u.Include(d => d.Id, d => d.Title, d => d.LoginName));
                        await context.ExecuteQueryAsync();
                        foreach (Microsoft.SharePoint.Client.User user in users)
                        {
                            string name = user.LoginName;
                            if (name.Contains(StringTable.ReadText020()))
                            {
                                name = name.Substring(name.LastIndexOf(StringTable.ReadText020()) + 1);
                            }
                            group.MemberCollection.Add(new Member { Name = name, Id = user.Id, Title = user.Title });
                        }
                    }
                }
                catch (Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(client.GetListId(), StringTable.ClientErrorSource(), StringTable.ReadGroupMembersOperation(), new string[] { ex.Message });
                }
            }
        }
    }
}
