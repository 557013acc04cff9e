/*
 * Builds one permissions row for an exported SharePoint list. It picks a provider by the site's
 * version family, and the outer class hands GetPermissionsAsync straight to that provider. A
 * legacy provider formats cached role entries. An XML provider queries role assignments,
 * principals and role bindings through the hooks' XML fetch, and can also write a membership file.
 * A client-object-model provider loads site groups. The legacy and XML providers return a
 * dictionary under the permissions table name, holding URL, permissions, folder and an optional
 * inheritance column. They log failures through DiagnosticLogger instead of throwing, so callers
 * may get an empty or partial dictionary.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Threading.Tasks;
using System.Web;
using System.Xml;
using System.Xml.XPath;
using App.Resources;
using Diagnostics2;
using ExportTasks;
using Pelvera.SharePoint.Core;
using Pelvera.SPListX.HyperExport.Permissions;
using SPBasePermissions = Pelvera.SPListX.Exporting.ProcessManagement.SPBasePermissions;

namespace PermissionExport
{
    internal partial class PermissionDataProvider : SourceBase
    {
        /// <summary>
        /// Chosen once in the constructor and never reassigned, so every permission request for
        /// this instance goes through the same provider.
        /// </summary>
        private readonly PermissionProviderBase provider;

        internal PermissionDataProvider(ExportApi.ExportOptions objClient, string FolderPath) : base(FolderPath)
        {
            // The hooks supply the version family that decides which provider is built; it is read
            // separately for each comparison below.
            ExportApi.ExportHooks objSPWebContext = objClient.GetHooks();

            // SP2007 sites use the legacy provider, which formats role entries cached on the
            // client rather than querying XML.
            if (objSPWebContext.GetVersionFamily() == SPVersionFamily.SP2007)
            {
                provider = new LegacyPermissionProvider(objClient, FolderPath);
            }
            else if (objSPWebContext.GetVersionFamily() == SPVersionFamily.SP2010)
            {
                provider = new ClientPermissionProvider(objClient, FolderPath);
            }
            else
            {
                // Any family other than SP2007 or SP2010 ends up here, so the XML query path is
                // the default.
                provider = new XmlPermissionProvider(objClient, FolderPath);
            }
        }

        /// <summary>
        /// Returns the provider's task without awaiting it, so completion and any faults belong to
        /// the chosen provider.
        /// </summary>
        internal override Task<Dictionary<string, Dictionary<string, string>>> GetPermissionsAsync()
        {
            return provider.BuildPermissionsAsync();
        }

        /// <summary>
        /// Holds the state all providers share: the export options, the target folder and the hooks
        /// taken from the options.
        /// </summary>
        private abstract class PermissionProviderBase
        {
            /// <summary>
            /// Source of list id, connection, role data and unique-permission checks for every
            /// subclass.
            /// </summary>
            protected readonly ExportApi.ExportOptions client;
            /// <summary>
            /// Written into each row's folder column and used as the directory for the membership
            /// file.
            /// </summary>
            protected readonly string folderPath;
            /// <summary>
            /// Taken once in the constructor, so subclasses issue XML queries and client contexts
            /// through this same hooks object.
            /// </summary>
            protected readonly ExportApi.ExportHooks hooks;

            /// <summary>
            /// Initializes a new instance of the class.
            /// </summary>
            /// <param name="objClient">The client which requests access to the SharePoint site.</param>
            /// <param name="FolderPath">Folder within the export path that stores the exported data.</param>
            protected PermissionProviderBase(ExportApi.ExportOptions objClient, string FolderPath)
            {
                client = objClient;
                folderPath = FolderPath;
                hooks = objClient.GetHooks();
            }

            /// <summary>
            /// Each provider builds the full row dictionary; callers reach it only through
            /// GetPermissionsAsync.
            /// </summary>
            internal abstract Task<Dictionary<string, Dictionary<string, string>>> BuildPermissionsAsync();

            /// <summary>
            /// Reports whether the list has unique permissions. If the check throws, the error is
            /// logged and false is returned, so a failed check reads as inherited in the row.
            /// </summary>
            internal virtual async Task<Boolean> CheckAvailabilityAsync()
            {
                bool hasUniquePermissions = false;
                try
                {
                    hasUniquePermissions = await client.HasUniquePermissionsAsync();
                }
                catch (Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(client.GetListId(),
                  StringTable.ProviderErrorSource(), StringTable
                  .CheckInheritanceOperation(), new string[] { ex.Message });
                }
                return hasUniquePermissions;
            }

        }

        /// <summary>
        /// Builds the permissions text from role entries the options already cache, for SP2007
        /// sites.
        /// </summary>
        private sealed class LegacyPermissionProvider : PermissionProviderBase
        {
            /// <summary>
            /// Initializes a new instance of the class with the specified client and folder path.
            /// </summary>
            /// <param name="objClient">The client which requests access to the SharePoint site.</param>
            /// <param name="FolderPath">Folder within the export path that stores the exported data.</param>
            internal LegacyPermissionProvider(ExportApi.ExportOptions objClient, string FolderPath) : base(objClient, FolderPath)
            {

            }

            /// <summary>
            /// Reads role entries and the unique-permission flag, formats the permissions text in
            /// one of two layouts, then fills a single row with URL, permissions, folder and an
            /// optional inheritance value. Any exception is logged and the dictionary is returned
            /// as it stands; it stays empty, because the row is added only at the end.
            /// </summary>
            internal override async Task<Dictionary<string, Dictionary<string, string>>> BuildPermissionsAsync()
            {
                Dictionary<string, Dictionary<string, string>> result = new Dictionary<string, Dictionary<string, string>>();
                try
                {
                    string permissions = string.Empty;
                    bool hasUniquePermissions = false;
                    Dictionary<string, string> row = new Dictionary<string, string>();
                    // Unlike the XML provider, this call is not wrapped by CheckAvailabilityAsync,
                    // so a failure here aborts the whole row.
                    List<SPRoleCache> roles = await client.GetRoleCacheAsync();
                    hasUniquePermissions = await client.HasUniquePermissionsAsync();
                    client.LoadRoleInformation();
                    string formattedPermissions = String.Empty;
                    // A server-relative path that starts with a slash replaces the site URL's path
                    // in the Uri constructor, so only the scheme and host of the site URL survive
                    // into itemUrl.
                    Uri siteUri = new Uri(client.GetConnection().GetSiteUrl());
                    string relativeUrl = await client.GetServerRelativeUrlAsync();
                    string itemUrl = (new Uri(siteUri, relativeUrl)).AbsoluteUri;
                    // UserRoleFormat true writes one segment per role entry with the member's
                    // permissions. Otherwise the entries are grouped by member name first.
                    if (SharePointListExporter.TaskSettings.PermissionOptions.UserRoleFormat == true)
                        permissions = FormatMembersWithRoles(roles);
                    else
                        permissions = FormatRolesByMember(roles);
                    formattedPermissions = permissions;
                    string inherited = String.Empty;
                    // Turns percent escapes such as %20 back into readable characters, so the URL
                    // column shows the plain path.
                    string decodedUrl = HttpUtility.UrlDecode(itemUrl);
                    row.Add(StringTable.UrlColumnName(), decodedUrl);
                    row.Add(StringTable.PermissionsColumnName(), formattedPermissions);
                    row.Add(StringTable.FolderColumnName(), folderPath);
                    // The inheritance column exists only when this option is on, so consumers must
                    // not expect it in every row.
                    if (SharePointListExporter.TaskSettings.PermissionOptions.CreateInheritedColumn == true)
                    {
                        // True means the list has its own role assignments, which is shown as
                        // broken inheritance.
                        if (hasUniquePermissions == true)
                        {

                            inherited = StringTable.BrokenInheritanceText();
                        }
                        else
                        {


                            inherited = StringTable.InheritedText();
                        }
                        row.Add(StringTable.InheritanceColumnName(), inherited);
                    }

                    // The table name is the only key, so Add cannot hit a duplicate here.
                    result.Add(StringTable.PermissionsTableName(), row);
                    row = null;
                    roles = null;
                }
                catch(Exception ex) { DiagnosticLogger.GetInstance().WriteError(client.GetListId(),
                     StringTable.LegacyErrorSource(), StringTable.BuildPermissionsOperation(), new string[] { ex.Message });
                }
                // On failure this is the empty dictionary, since the row is added as the last step
                // of the try block.
                return result;

            }
            /// <summary>
            /// Lists the permission levels held by each member.
            /// </summary>
            /// <param name="roles">Role entries of users and groups</param>
            /// <returns></returns>
            private string FormatRolesByMember(IList<SPRoleCache> roles)
            {
                // Works in two passes. The first collects distinct member names in first-seen
                // order and pairs every role entry with its mask text. The second joins, for each
                // name, the descriptions of all entries carrying that name into one segment.
                string result = String.Empty;
                List<KeyValuePair<string, string>> permissionsByMember = new List<KeyValuePair<string, string>>();
                List<string> memberNames = new List<string>();

                string permissionText = string.Empty;
                try
                {
                    foreach (SPRoleCache role in roles)
                    {
                        foreach (SPRoleCache other in roles)

                        {
                            // The Contains check keeps each name once, so the second pass visits
                            // every member a single time in first-seen order.
                            if (!memberNames.Contains(other.GetMemberName()))

                                memberNames.Add(other.GetMemberName());
                        }
                        // Keys are member names. Each role entry is kept as its own pair, so a
                        // member with several role entries keeps all of them.
                        permissionsByMember.Add(new KeyValuePair<string, string>(role.GetMemberName(), role.GetPermissionMask().ToString()));
                    }
                    foreach (string memberName in memberNames)
                    {
                        // One name from the string table is left out of the output entirely.
                        if (memberName != StringTable.DecodeAt10536Len10())
                        {
                            foreach (KeyValuePair<string, string> entry in permissionsByMember)
                            {
                                string description = string.Empty;
                                if (entry.Key == memberName)
                                {

                                    // A mask whose text equals this table string is copied as it
                                    // is, with no parsing; every other mask is parsed as an enum
                                    // value.
                                    if (entry.Value == StringTable.DecodeAt25770Len16())
                                    {
                                        description = entry.Value.ToString();

                                    }
                                    else
                                    {
                                        // Enum.Parse ignores case here and accepts the
                                        // comma-joined flag names that enum ToString produces. If
                                        // parsing throws, the outer catch ends the whole method
                                        // and returns only the members finished so far.
                                        SPBasePermissions permissions = (SPBasePermissions)Enum.Parse(typeof(SPBasePermissions), entry.Value.ToString(), true);
                                        description = DescribePermissions(permissions);

                                    }
                                    // Appends this entry's description to the member's running
                                    // text; the TrimStart below removes any leading commas this
                                    // leaves.
                                    permissionText = string.Format(StringTable.DecodeAt25406Len14()
                                                , permissionText, description);

                                }

                            }
                            // Adds the finished segment for this member to the result; trailing
                            // semicolons are trimmed once all members are done.
                            result = string.Format(StringTable.DecodeAt25178Len26(), result,
                                          permissionText.TrimStart(new char[] { ',' })
                                          , memberName);
                            // Reset so the next member's descriptions do not carry over.
                            permissionText = string.Empty;
                        }

                    }
                }
                catch (Exception ex)
                {
                    //// Audit/Error log file

                    DiagnosticLogger.GetInstance().WriteError(client.GetListId(), StringTable
                   .LegacyErrorSource(), StringTable.DecodeAt23262Len66(), new string[] { ex.Message });
                }
                // Removes trailing semicolons only; an empty role list gives an empty string.
                return result.TrimEnd(new char[] { ';' });
            }
            /// <summary>
            /// Lists each member with the permission levels it holds.
            /// </summary>
            /// <param name="roles">Role entries of users and groups</param>
            /// <returns></returns>
            private string FormatMembersWithRoles(IList<SPRoleCache> roles)
            {
                // Unlike the grouped layout, this writes one segment per role entry in list order,
                // so a member with two entries appears twice.
                StringBuilder builder = new StringBuilder();
                try
                {
                    foreach (SPRoleCache role in roles)
                    {
                        // The formatted name is what gets tested for a pipe and compared against
                        // the excluded name below.
                        string memberName =  string.Format(StringTable.DecodeAt22120Len8(), role
                         .GetMemberName());
                        // Keeps the text after the first MemberMarker. If the marker is absent,
                        // IndexOf gives -1, so Substring(0) keeps the whole name.
                        if (memberName.Contains('|'))
                            memberName = memberName.Substring(memberName.IndexOf(StringTable.MemberMarker())+1);
                        string permissionText = string.Empty;
                        string description = string.Empty;
                        // The excluded-name check runs after prefix stripping, so it matches the
                        // stripped form.
                        if (memberName == StringTable.DecodeAt10536Len12())
                        {
                            continue;
                        }

                        // Same rule as the grouped layout: this mask text is kept verbatim and
                        // never parsed.
                        if (role.GetPermissionMask().ToString() == StringTable.DecodeAt25770Len16())
                        {
                            description = role.GetPermissionMask().ToString();

                        }
                        else
                        {

                            SPBasePermissions permissions = (SPBasePermissions)Enum.Parse(typeof(SPBasePermissions), role
                                                           .GetPermissionMask().ToString(), true);


                            description = DescribePermissions(permissions);
                        }

                        // permissionText is fresh on each iteration, so this only formats the
                        // single description; TrimEnd below drops trailing commas.
                        permissionText = string.Format(StringTable.DecodeAt21384Len16(), permissionText, description);

                        builder.AppendFormat(StringTable.DecodeAt21074Len18(), memberName, permissionText.TrimEnd(new char[] { ',' }));
                    }
                }
                catch (Exception ex)
                {
                    //// Audit/Error log file
                    DiagnosticLogger.GetInstance().WriteError(client.GetListId(), StringTable.LegacyErrorSource(), StringTable.DecodeAt20860Len66(), new string[] { ex.Message });
                }
                // A parse failure stops the loop, but segments already appended are still
                // returned.
                return builder.ToString().TrimEnd(new char[] { ';' });

            }

            /// <summary>
            /// Joins the descriptions of the given permissions.
            /// </summary>
            /// <param name="permissions"></param>
            /// <returns></returns>
            private string DescribePermissions(SPBasePermissions permissions)
            {
                // Turns a flags value into readable text. For a combined value, enum ToString
                // yields names joined by commas. Each name is trimmed, looked up by reflection and
                // replaced by its DescriptionAttribute text, and the pieces are joined with a
                // table format.
                string descriptions = string.Empty;
                IEnumerable<string> names = permissions.ToString().Split(new char[] { ',' });
                foreach (string name in names)
                {
                    try
                    {
                        // GetMember returns an empty array for text that is not a member name,
                        // such as a bare number, so member is then null and that name is skipped.
                        MemberInfo member = (from m in typeof(SPBasePermissions).GetMember(name.Trim())
                                             select m).FirstOrDefault();
                        if (hooks.GetVersionFamily() == SPVersionFamily.SP2007)
                        {
                            member = (from m in typeof(SPBasePermissions).GetMember(name.Trim())
                                        select m).FirstOrDefault();

                        }
                        if (member != null)
                        {
                            // Only attributes declared directly on the enum member are read,
                            // because inherit is false.
                            object[] attributes = member.GetCustomAttributes(typeof(System.ComponentModel.DescriptionAttribute), false);
                            // The first description is taken as it is; later ones are combined
                            // through the format string, so no leading separator appears.
                            if (string.IsNullOrEmpty(descriptions))
                            {
                                descriptions = ((System.ComponentModel.DescriptionAttribute)attributes[0]).Description;
                            }
                            else
                            {
                                descriptions = string.Format(StringTable.DecodeAt20086Len16(), descriptions, ((System.ComponentModel.DescriptionAttribute)attributes[0]).Description);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        //// Audit/Error log file
                        DiagnosticLogger.GetInstance().WriteError(client.GetListId(), StringTable.LegacyErrorSource(), StringTable.DecodeAt8250Len48(), new string[] { ex.Message });
                    }
                }
                // Empty when no name resolved to a described member.
                return descriptions;
            }
        }
        /// <summary>
        /// Builds the permissions row from XML queries made through the hooks, for versions newer
        /// than SP2010.
        /// </summary>
        private sealed class XmlPermissionProvider : PermissionProviderBase
        {
            internal XmlPermissionProvider(ExportApi.ExportOptions objClient, string FolderPath) : base(objClient, FolderPath)
            {
            }
            /// <summary>
            /// Fetches the list's role assignments. For each principal it reads the principal's
            /// details and role bindings, appending one line per principal to RoleAssignment. It
            /// then adds the row and, when the option is on, writes the membership file. A failing
            /// entry is logged and skipped. If the assignments document is null, nothing is added
            /// and the dictionary comes back empty.
            /// </summary>
            internal override async Task<Dictionary<string, Dictionary<string, string>>> BuildPermissionsAsync()
            {
                Dictionary<string, Dictionary<string, string>> result = new Dictionary<string, Dictionary<string, string>>();
                IXmlNamespaceResolver namespaces = ExportApi.ExportHooks.DefaultNamespaces;
                try
                {
                    MembershipInformation membership = new MembershipInformation();

                    // Builds the metadata-based file name; the Path.Combine below puts the
                    // membership file under the export folder.
                    string fileName = FileNameBuilder.BuildMetadataFilePath(
                      client, null, folderPath, StringTable.MembershipFileTag());
                    membership.MemberFilePath = Path.Combine(folderPath,
                      string.Format(StringTable.MembershipFileNameFormat(), fileName));
                    Dictionary<string, string> row = new Dictionary<string, string>();
                    string RoleAssigmentType = String.Empty;
                    string RoleAssignment = String.Empty;
                    string BreakRoleInheritance = String.Empty;

                    // Read before any queries; a failed check yields false and the row then says
                    // inherited.
                    bool hasUniquePermissions = await CheckAvailabilityAsync();
                    // One query per list returns every role assignment; the principal of each is
                    // then queried separately.
                    XPathDocument assignments = await this.hooks.GetXmlAsync(string.Format(StringTable.RoleAssignmentsQueryFormat(), this.client.GetConnection().GetSiteUrl(),
                                                                                                  this.client.GetListId().ToString()));

                    if (assignments != null)
                    {
                        // Each selected entry is one role assignment, handled inside its own try
                        // so one bad entry does not stop the rest.
                        XPathNodeIterator entries = assignments.CreateNavigator().Select(StringTable.ReadText016(), namespaces);
                        foreach (XPathNavigator entry in entries)
                        {
                            try
                            {
                                // ValueAsInt throws if the node is missing or not an integer; the
                                // catch below then skips this assignment.
                                int principalId = entry.SelectSingleNode(StringTable.PrincipalIdPath(), namespaces).ValueAsInt;


                                XPathDocument memberDocument = await this.hooks.GetXmlAsync(string.Format(StringTable.RoleMemberQueryFormat(), this.client.GetConnection().GetSiteUrl(),
                                                           this.client.GetListId().ToString(), principalId));
                                XPathNavigator member = memberDocument?.CreateNavigator();
                                string title = member != null ? member.SelectSingleNode(StringTable.TitlePath(), namespaces).Value : null;
                                string loginName = member != null ? member.SelectSingleNode(StringTable.LoginNamePath(), namespaces).Value : null;
                                string ObjectType = member != null ? member.SelectSingleNode(StringTable.PrincipalTypePath(), namespaces).Value : null;
                                // Site groups are shown by login name and all other principals by
                                // title.
                                if (ObjectType == StringTable.SiteGroupPrincipalType())
                                {
                                    RoleAssigmentType = loginName;

                                }
                                else
                                {
                                    RoleAssigmentType = title;
                                }

                                // Keeps the text after the last separator, so a name shaped like
                                // a<sep>b<sep>c becomes c.
                                if (RoleAssigmentType.Contains(StringTable.ReadText020()))
                                {
                                    RoleAssigmentType = RoleAssigmentType.Substring(RoleAssigmentType.LastIndexOf(StringTable.ReadText020()) + 1);
                                }

                                #region Membership file entries
                                // Membership entries are gathered while looping but written to
                                // disk only after the row is built.
                                if (SharePointListExporter.TaskSettings.PermissionOptions.CreateMembersipFile == true)
                                {
                                    int id = 0;
                                    if (member != null)
                                    {
                                        id = member.SelectSingleNode(StringTable.IdPath(), namespaces).ValueAsInt;
                                    }

                                    string ObjectTypeName = member.SelectSingleNode(StringTable.PrincipalTypePath(), namespaces).Value;
                                    // A principal whose type equals MemberMarker becomes a Member,
                                    // and a site group becomes a Group with the site-group type
                                    // name. Any other type is expanded through LoadMembersAsync.
                                    if (ObjectTypeName == StringTable.MemberMarker())
                                    {
                                        string memberName = member.SelectSingleNode(StringTable.TitlePath(), namespaces).Value;
                                        if (memberName.Contains(StringTable.ReadText020()))
                                        {
                                            memberName = memberName.Substring(memberName.LastIndexOf(StringTable.ReadText020()) + 1);
                                        }
                                        string LoginName = member.SelectSingleNode(StringTable.LoginNamePath(), namespaces).Value;
                                        membership.MemberCollection.Add(new Member() { Name = memberName, Id = id, Title = LoginName });
                                    }
                                    else if (ObjectTypeName == StringTable.SiteGroupPrincipalType())
                                    {
                                        string groupName = member.SelectSingleNode(StringTable.TitlePath(), namespaces).Value;
                                        if (groupName.Contains(StringTable.ReadText020()))
                                        {
                                            groupName = groupName.Substring(groupName.LastIndexOf(StringTable.ReadText020()) + 1);
                                        }
                                        string LoginName = member.SelectSingleNode(StringTable.LoginNamePath(), namespaces).Value;
                                        membership.GroupCollection.Add(new Group() { Name = groupName, ID = id.ToString(), OwnerTitle = LoginName, Type = StringTable.SiteGroupTypeName() });
                                    }
                                    else
                                    {
                                        // Passes the principal id as the group id, so the group
                                        // query can also fill in the group's members.
                                        await LoadMembersAsync(id, ObjectTypeName, membership);
                                    }
                                }
                                #endregion

                                string roleNames = string.Empty;

                                try
                                {
                                    // Role bindings are fetched per principal; if this fails, the
                                    // assignment line is still written with the role names
                                    // gathered so far.
                                    XPathDocument roleDocument = await
                                            hooks.GetXmlAsync(string.Format(StringTable.RoleBindingsQueryFormat(), client
                                                            .GetConnection().GetSiteUrl(),
                                                           client.GetListId().ToString(), principalId));
                                    if (roleDocument != null)
                                    {
                                        XPathNodeIterator roleEntries = roleDocument.CreateNavigator().Select(StringTable.ReadText016(), namespaces);
                                        foreach (XPathNavigator role in roleEntries)
                                        {

                                            try
                                            {
                                                string roleName = string.Empty;
                                                // A binding without a role-name node adds an empty
                                                // name followed by a separator.
                                                if (role.SelectSingleNode(StringTable.RoleNamePath(), namespaces) !=
                                                    null)
                                                    roleName = role.SelectSingleNode(StringTable.RoleNamePath(), namespaces).Value;
                                                // Each name is followed by the list separator; the
                                                // trailing commas are trimmed once the loop ends.
                                                roleNames = roleNames + roleName + StringTable.ListSeparator();
                                            }
                                            catch (Exception ex)
                                            {
                                                DiagnosticLogger.GetInstance().WriteError(client.GetListId(), StringTable
                                                         .XmlErrorSource(), StringTable.BuildPermissionsOperation(), new string[] {
                                                           StringTable.RoleBindingDetail(), ex.Message });
                                            }
                                        }
                                        roleNames = roleNames.TrimEnd(new char[] { ',' });
                                    }
                                }
                                catch (Exception ex)
                                {
                                    DiagnosticLogger.GetInstance().WriteError(client.GetListId(), StringTable
                                             .XmlErrorSource(), StringTable
                                             .ReadRoleBindingsOperation(), new string[] {
                         StringTable
                         .RoleBindingsDetail(),
                         ex
                         .Message
                       });
                                }

                                // RoleUserFormat puts roles before the principal; otherwise the
                                // principal comes first. Each line starts with a newline, so the
                                // text opens with one. For example, principal P with roles R1 and
                                // R2 in the second layout gives a newline, then P, the separator,
                                // R1,R2 and the terminator.
                                if (SharePointListExporter.TaskSettings.PermissionOptions.RoleUserFormat == true)
                                {
                                    RoleAssignment = RoleAssignment + Environment.NewLine +
                                                           roleNames + StringTable.AssignmentSeparator() + RoleAssigmentType + StringTable.AssignmentTerminator();
                                }
                                else
                                {
                                    RoleAssignment = RoleAssignment + Environment.NewLine +
                                                          RoleAssigmentType + StringTable.AssignmentSeparator() + roleNames + StringTable.AssignmentTerminator();
                                }
                                roleNames = null;

                            }
                            catch (Exception ex)
                            {
                                //// Audit/Error log file
                                DiagnosticLogger.GetInstance().WriteError(client.GetListId(),
                                                               StringTable.XmlErrorSource(),
                                                               StringTable.BuildPermissionsOperation(), new string[] { StringTable.RoleAssignmentDetail(), ex.Message });
                            }

                        }

                        // The URL is built only after all assignments are read; it is resolved and
                        // decoded the same way as in the legacy provider.
                        Uri siteUri = new Uri(client.GetConnection().GetSiteUrl());
                        string relativeUrl = await client.GetServerRelativeUrlAsync();
                        string itemUrl = (new Uri(siteUri, relativeUrl)).AbsoluteUri;



                        string decodedUrl = HttpUtility.UrlDecode(itemUrl);
                        row.Add(StringTable.UrlColumnName(), decodedUrl);
                        row.Add(StringTable.PermissionsColumnName(), RoleAssignment);
                        row.Add(StringTable.FolderColumnName(), folderPath);
                        // Same inheritance rule as the legacy provider, but based on
                        // CheckAvailabilityAsync, so a failed check reads as inherited.
                        if (SharePointListExporter.TaskSettings.PermissionOptions.CreateInheritedColumn == true)
                        {
                            if (hasUniquePermissions == true)
                            {
                                BreakRoleInheritance = StringTable.BrokenInheritanceText();

                            }
                            else
                            {
                                BreakRoleInheritance = StringTable.InheritedText();
                            }


                            row.Add(StringTable.InheritanceColumnName(), BreakRoleInheritance);
                        }
                        result.Add(StringTable.PermissionsTableName(), row);

                        // The save happens after the row is added, so if saving throws, the outer
                        // catch logs it and the returned dictionary still holds the row.
                        if (SharePointListExporter.TaskSettings.PermissionOptions.CreateMembersipFile == true)
                        {
                            await membership.SaveToFileAsync(membership.MemberFilePath);
                        }
                    }
                    membership = null;
                    row = null;
                    RoleAssignment = null;
                    RoleAssigmentType = null;
                }
                catch (Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(client.GetListId(), StringTable
    .XmlErrorSource(), StringTable
    .BuildPermissionsOperation(), new string[] { ex.Message });
                }
                // Empty if the assignments document was null or something failed before the row
                // was added.
                return result;


            }

            /// <summary>
            /// Queries the group with the given id. Each returned entry becomes a Group with name,
            /// id and owner, its members are loaded, and it is added to the membership collection.
            /// A single try covers the loop, so one failing entry stops the rest.
            /// </summary>
            internal async Task LoadMembersAsync(int groupId, string principalType, MembershipInformation membership)
            {
                IXmlNamespaceResolver namespaces = ExportApi.ExportHooks.DefaultNamespaces;
                try
                {
                    XPathDocument groupDocument = await hooks.GetXmlAsync(
                                               string.Format(StringTable.ReadText025(),
                                             client.GetConnection().GetSiteUrl(), groupId));
                    if (groupDocument != null)
                    {
                        XPathNodeIterator entries = groupDocument.CreateNavigator().Select(StringTable.ReadText016(), namespaces);
                        foreach (XPathNavigator entry in entries)
                        {
                            Group group = new Group();

                            string name = entry.SelectSingleNode(StringTable.ReadText019(), namespaces).Value;
                            group.Name = name;
                            string id = entry.SelectSingleNode(StringTable.ReadText017(), namespaces).Value;
                            group.ID = id;
                            string ownerTitle = entry.SelectSingleNode(StringTable.ReadText026(), namespaces).Value;
                            group.OwnerTitle = ownerTitle;
                            // These two checks are independent; when principalType matches
                            // neither, Type keeps whatever default Group gives it.
                            if (principalType == StringTable.ReadText027())
                            {
                                group.Type = StringTable.ReadText028();
                            }
                            if (principalType == StringTable.SiteGroupPrincipalType())
                            {
                                group.Type = StringTable.SiteGroupTypeName();
                            }
                            // Members are filled in before the group is added.
                            // ReadGroupMembersAsync logs its own failures, so the group is still
                            // added, possibly with fewer members.
                            await ReadGroupMembersAsync(client.GetConnection().GetSiteUrl(), group);
                            membership.GroupCollection.Add(group);
                        }
                    }
                }
                catch (Exception ex)
                {
                    //// Audit/Error log file
                    DiagnosticLogger.GetInstance().WriteError(client.GetListId(), StringTable.XmlErrorSource(), StringTable.LoadMembersOperation(), new string[] { ex.Message });
                }
            }
            /// <summary>
            /// Queries the members of one group and adds each as a Member to that group. Every
            /// entry has its own try, so a bad entry is logged and skipped.
            /// </summary>
            internal async Task ReadGroupMembersAsync(string siteUrl, Group group)
            {
                IXmlNamespaceResolver namespaces = ExportApi.ExportHooks.DefaultNamespaces;
                try
                {
                    // Declared outside the loop but set on both branches, so no value leaks from
                    // one member to the next.
                    string memberName = string.Empty;
                    XPathDocument document = await hooks.GetXmlAsync(
                                          string.Format(StringTable.ReadText015(),
                                        siteUrl, group.ID));
                    if (document != null)
                    {
                        XPathNodeIterator entries = document.CreateNavigator().Select(StringTable.ReadText016(), namespaces);
                        foreach (XPathNavigator entry in entries)
                        {

                            try
                            {
                                // ValueAsInt throws when the id node is missing or not numeric,
                                // which sends this entry to the catch below.
                                int id = entry.SelectSingleNode(StringTable.ReadText017(), namespaces).ValueAsInt;
                                string title = entry.SelectSingleNode(StringTable.ReadText018(), namespaces).Value;
                                string loginName = entry.SelectSingleNode(StringTable.ReadText019(), namespaces).Value;
                                // Keeps the text after the last separator in the login name; a
                                // name without one is used whole.
                                if (loginName.Contains(StringTable.ReadText020()))
                                {
                                    memberName = loginName.Substring(loginName.LastIndexOf(StringTable.ReadText020()) + 1);
                                }
                                else
                                {
                                    memberName = loginName;
                                }
                                group.MemberCollection.Add(new Member()
                                {
                                    Name = memberName,
                                    Id = id,
                                    Title = title
                                });
                            }
                            catch (Exception ex)
                            {
                                DiagnosticLogger.GetInstance().WriteError(client.GetListId(),
                                                              StringTable.XmlErrorSource(),
                                                              StringTable.ReadMemberOperation(), new string[] { StringTable.ReadText023(), ex.Message });
                            }

                        }
                    }
                }
                catch (Exception ex)
                {
                    //// Audit/Error log file
                    DiagnosticLogger.GetInstance().WriteError(client.GetListId(),
                                                  StringTable.XmlErrorSource(),
                                                  StringTable.ReadGroupMembersOperation(), new string[] { ex.Message });
                }
            }
        }
        private sealed partial class ClientPermissionProvider : PermissionProviderBase
        {
            internal ClientPermissionProvider(ExportApi.ExportOptions objClient, string FolderPath) : base(objClient, FolderPath)
            {

            }

            /// <summary>
            /// Loads one site group through the SharePoint client object model. The using block
            /// disposes the ClientContext after the single ExecuteQueryAsync round trip.
            /// </summary>
            internal async Task LoadSiteGroupAsync(int groupId, string principalType, MembershipInformation membership)
            {
                try
                {
                    using (Microsoft.SharePoint.Client.ClientContext context = hooks.CreateClientContext(client.GetConnection().GetSiteUrl()))
                    {
                        Microsoft.SharePoint.Client.Group siteGroup = context.Web.SiteGroups.GetById(groupId);
                        // Only Id, LoginName and OwnerTitle are requested; reading any other
                        // property of siteGroup after the query would fail because it was not
                        // loaded.
                        context.Load(siteGroup, g => g.Id, g => g.LoginName, g => g.OwnerTitle);
                        await context.ExecuteQueryAsync();
                        if (siteGroup != null)
                        {
                            Group group = new Group();
                            group.OwnerTitle = siteGroup.OwnerTitle;
                            // The group's Name comes from LoginName here, whereas the XML path
                            // takes it from the group query's entry.
                            group.Name = siteGroup.LoginName;
                            group.ID = siteGroup.Id.ToString();
                            // Same type rule as the XML path: two independent checks, and no match
                            // leaves Type at its default.
                            if (principalType == StringTable.ReadText027())
                            {
                                group.Type = StringTable.ReadText028();
                            }
                            if (principalType == StringTable.SiteGroupPrincipalType())
                            {
                                group.Type = StringTable.SiteGroupTypeName();
                            }
                            // Awaited before the group is added to the membership collection; if
                            // it throws, the catch below logs the error and the group is not
                            // added.
                            await SaveGroupAsync(client.GetConnection().GetSiteUrl(), group);
                            membership.GroupCollection.Add(group);
                        }
                    }
                }
                catch (Exception ex)
                {
                    //// Audit/Error log file
                    DiagnosticLogger.GetInstance().WriteError(client.GetListId(), StringTable.ClientErrorSource(), StringTable.LoadSiteGroupOperation(), new string[] { ex.Message });
                }
            }
        }
    }
}
