/*
 * Exports the permission entries of a SharePoint web as a single text block, plus an optional
 * membership file. It chooses one of three retrieval strategies from the server's version family.
 * The outer class picks a strategy once in its constructor and forwards each GetPermissionsAsync
 * call to it. Each strategy gathers principals with their role names and joins them into a role
 * string, either user-first or role-first depending on task settings. It also records users and
 * groups in a MembershipInformation object, which is written to disk only when the membership-file
 * option is set. Each strategy logs and swallows its own exceptions and returns a dictionary
 * holding at most one inner dictionary under the permissions key, so a failure shows up as an
 * empty or partial result rather than as a thrown error.
 */
using System.Threading.Tasks;
using System.Collections.Generic;
using App.Resources;
using Diagnostics2;
using ExportApi;
using ExportTasks;
using Microsoft.SharePoint.Client;
using Pelvera.SPListX.HyperExport.Permissions;
using Group = Pelvera.SPListX.HyperExport.Permissions.Group;
using Member = Pelvera.SPListX.HyperExport.Permissions.Member;
using ExportContext = ExportApi.ExportContext;

namespace PermissionExport
{
    internal partial class PermissionsExporter : SourceBase
    {
        /// <summary>
        /// Strategy chosen once by the constructor and never replaced; every export call is
        /// forwarded to it.
        /// </summary>
        private PermissionsExporter.PermissionExporterBase exporter;

        /// <summary>
        /// Chooses the strategy from the version family reported by the context's hooks. SP2007
        /// uses the user-group web service exporter, SP2010 uses the client object model exporter,
        /// and any other family falls through to the XPath document exporter.
        /// </summary>
        public PermissionsExporter(ExportContext context, string outputFolder)
            : base(outputFolder)
        {
            ExportHooks hooks = context.GetHooks();
            if (hooks.GetVersionFamily() == Pelvera.SharePoint.Core.SPVersionFamily.SP2007)
            {
                exporter = new PermissionsExporter.WebServiceExporter(context, outputFolder);
                return;
            }
            if (hooks.GetVersionFamily() == Pelvera.SharePoint.Core.SPVersionFamily.SP2010)
            {
                exporter = new PermissionsExporter.ClientObjectExporter(context, outputFolder);
                return;
            }
            // Reached for every family other than the two checked above.
            exporter = new PermissionsExporter.XPathExporter(context, outputFolder);
        }

        /// <summary>
        /// Delegates entirely to the chosen strategy. Errors the strategies catch are logged rather
        /// than surfaced, so an empty dictionary is how a failed export appears to the caller.
        /// </summary>
        internal override Task<Dictionary<string, Dictionary<string, string>>> GetPermissionsAsync()
        {
            return exporter.ExportPermissionsAsync();
        }

        internal abstract partial class PermissionExporterBase
        {
            /// <summary>
            /// Export source shared by all strategies; it supplies the web URL, the name used for
            /// the membership file, the log target and the unique-permissions query.
            /// </summary>
            protected readonly ExportContext context;

            /// <summary>
            /// Folder where the membership file is written; it is also reported back under the
            /// folder key of the result.
            /// </summary>
            protected readonly string outputFolder;

            /// <summary>
            /// Implementations return a dictionary with at most one entry, keyed by the permissions
            /// key. Its value maps the web URL, the user-roles text, the folder and, when the
            /// inherited-column option is on, the inheritance label.
            /// </summary>
            internal abstract Task<Dictionary<string, Dictionary<string, string>>> ExportPermissionsAsync();

            /// <summary>
            /// Stores the context and folder and takes versionInfo from the context's hooks. The
            /// subclasses use versionInfo to build the user-group service object, client contexts
            /// and XPath document requests.
            /// </summary>
            internal PermissionExporterBase(ExportContext context, string outputFolder)
            {
                this.context = context;
                this.outputFolder = outputFolder;
                versionInfo = context.GetHooks();
            }

            /// <summary>
            /// Reports whether the web has unique permissions. Any exception is logged and turned
            /// into false, so a failed check makes the inheritance column read as inherited instead
            /// of aborting the export.
            /// </summary>
            internal virtual async Task<bool> CheckAccessAsync()
            {
                try
                {
                    return await context.HasUniquePermissionsAsync();
                }
                catch (System.Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(context.GetLogTarget(), StringTable.AccessCheckSource(), StringTable.AccessCheckError(), ex.Message);
                }
                return false;
            }
        }

        /// <summary>
        /// Strategy for SP2007 servers. It reads all users and groups through the user-group web
        /// service and renders the role text from those two lists.
        /// </summary>
        private class WebServiceExporter : PermissionsExporter.PermissionExporterBase
        {
            internal WebServiceExporter(ExportContext context, string outputFolder)
                : base(context, outputFolder)
            {
            }

            /// <summary>
            /// Loads all users first, then all groups, then formats them by user or by role. The
            /// formatter adds every user to the membership object, and the group loaders receive
            /// the same object, so the membership data is only complete after formatting. Any
            /// exception logs an error and returns the result as built so far, which is empty
            /// unless the failure came from saving the file.
            /// </summary>
            internal override async Task<Dictionary<string, Dictionary<string, string>>> ExportPermissionsAsync()
            {
                Dictionary<string, Dictionary<string, string>> result = new Dictionary<string, Dictionary<string, string>>();
                try
                {
                    Dictionary<string, string> dictionary = new Dictionary<string, string>();
                    MembershipInformation membershipInformation = new MembershipInformation();
                    // The file name is the sanitized context name inserted into the file-name
                    // format, combined with the output folder. The path is set even when the file
                    // is never written.
                    membershipInformation.MemberFilePath = System.IO.Path.Combine(outputFolder, string.Format(StringTable.MembershipFileNameFormat(), SharePointListExporter.SanitizeFileName(context.GetName())));
                    // Queried directly rather than through CheckAccessAsync, so an error here
                    // fails the whole export instead of defaulting to false.
                    bool hasRoleAssignments = await context.HasUniquePermissionsAsync();
                    string userRoleForCSV = string.Empty;
                    List<GroupSyncContext> userRoleAssignments = await LoadUsersAsync();
                    List<GroupLoader> groupRoleAssignments = await LoadGroupsAsync(membershipInformation);
                    string userRoles = string.Empty;
                    // The Uri constructor turns the web URL into an absolute form, which is
                    // URL-decoded before storage; a URL it cannot parse throws and ends the export
                    // through the outer catch. The other strategies decode the raw URL without
                    // this step.
                    string sitepath = new System.Uri(context.GetWebUrl()).AbsoluteUri;
                    // Only one formatter runs per export, so each loaded user entry is added to
                    // the membership collection once.
                    if (SharePointListExporter.TaskSettings.PermissionOptions.UserRoleFormat)
                    {
                        userRoleForCSV = FormatByUser(userRoleAssignments, groupRoleAssignments, membershipInformation);
                    }
                    else
                    {
                        userRoleForCSV = FormatByRole(userRoleAssignments, groupRoleAssignments, membershipInformation);
                    }
                    userRoles = userRoleForCSV;
                    string inheritanceType = string.Empty;
                    string decodedWebURL = System.Web.HttpUtility.UrlDecode(sitepath);
                    dictionary.Add(StringTable.WebUrlKey(), decodedWebURL);
                    dictionary.Add(StringTable.UserRolesKey(), userRoles);
                    // Stored as given here, whereas the other two strategies URL-decode the folder
                    // first.
                    dictionary.Add(StringTable.FolderKey(), outputFolder);
                    // A true unique-permissions result gives the unique label and false gives the
                    // inherited label. When the option is off, the inheritance key is absent from
                    // the inner dictionary.
                    if (SharePointListExporter.TaskSettings.PermissionOptions.CreateInheritedColumn)
                    {
                        if (hasRoleAssignments)
                        {
                            inheritanceType = StringTable.UniquePermissionText();
                        }
                        else
                        {
                            inheritanceType = StringTable.InheritedPermissionText();
                        }
                        dictionary.Add(StringTable.InheritanceKey(), inheritanceType);
                    }
                    result.Add(StringTable.PermissionsKey(), dictionary);
                    // The file is saved after result.Add, so a save failure is logged but the
                    // permissions entry is still returned.
                    if (SharePointListExporter.TaskSettings.PermissionOptions.CreateMembersipFile)
                    {
                        await membershipInformation.SaveToFileAsync(membershipInformation.MemberFilePath);
                    }
                    membershipInformation = null;
                    dictionary = null;
                    userRoleAssignments = null;
                }
                catch (System.Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(context.GetLogTarget(), StringTable.ReadText021(), StringTable.ExportPermissionsError(), ex.Message);
                }
                return result;
            }

            /// <summary>
            /// Builds role-first text in three passes. It collects the distinct role names across
            /// users and groups in first-seen order, maps each principal to its own roles, then for
            /// each role lists every principal holding it. Example: user A holds Read and Edit and
            /// group G holds Read. The distinct list is Read, Edit; Read gathers A and G, Edit
            /// gathers only A, and one formatted segment per role is appended to text2.
            /// </summary>
            private string FormatByRole(List<GroupSyncContext> userRoleAssignments, List<GroupLoader> groupRoleAssignments, MembershipInformation memberInfo)
            {
                Dictionary<string, List<string>> dictionary = new Dictionary<string, List<string>>();
                List<string> list = new List<string>();
                string text = string.Empty;
                string text2 = string.Empty;
                try
                {
                    foreach (GroupSyncContext userRoleAssignment in userRoleAssignments)
                    {
                        // Empty, missing or non-numeric ids leave result at 0, so such users are
                        // recorded with Id 0.
                        int result = 0;
                        if (!string.IsNullOrEmpty(userRoleAssignment.IdText))
                        {
                            int.TryParse(userRoleAssignment.IdText, out result);
                        }
                        // Adds the user to the membership data as a side effect of formatting; the
                        // group loop below adds nothing to it.
                        memberInfo.MemberCollection.Add(new Member
                        {
                            Name = userRoleAssignment.Title,
                            Id = result,
                            Title = userRoleAssignment.Name
                        });
                        List<string> list2 = new List<string>();
                        foreach (RoleAssignment2 member in userRoleAssignment.Members)
                        {
                            // The distinct-role list is checked with a linear Contains, and its
                            // order of first appearance decides the order of roles in the output.
                            if (!list.Contains(member.Name))
                            {
                                list.Add(member.Name);
                            }
                            list2.Add(member.Name);
                        }
                        // Dictionary.Add throws on a repeated key, for example two users with the
                        // same title or a group named like a user. The catch then logs, and
                        // because text2 is only built in the last loop, the method returns an
                        // empty string.
                        dictionary.Add(userRoleAssignment.Title, list2);
                    }
                    foreach (GroupLoader groupRoleAssignment in groupRoleAssignments)
                    {
                        List<string> list3 = new List<string>();
                        foreach (RoleAssignment2 role in groupRoleAssignment.Roles)
                        {
                            if (!list.Contains(role.Name))
                            {
                                list.Add(role.Name);
                            }
                            list3.Add(role.Name);
                        }
                        // Groups share the principal dictionary with users, so group names and
                        // user titles must not collide.
                        dictionary.Add(groupRoleAssignment.GroupName, list3);
                    }
                    // Roles are the outer loop so each role appears once; the dictionary's
                    // enumeration order decides the order of principals within a role.
                    foreach (string item in list)
                    {
                        foreach (KeyValuePair<string, List<string>> item2 in dictionary)
                        {
                            if (item2.Value.Contains(item))
                            {
                                // text accumulates the principal names for the current role and is
                                // reset after each role is written.
                                text = string.Format(StringTable.DecodeAt25406Len14(), text, item2.Key);
                            }
                        }
                        // TrimStart removes leading commas from the accumulated principal list
                        // before it is placed next to the role name.
                        text2 = string.Format(StringTable.DecodeAt25178Len26(), text2, item, text.TrimStart(','));
                        text = string.Empty;
                    }
                }
                catch (System.Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(context.GetLogTarget(), StringTable.ReadText021(), StringTable.DecodeAt23262Len66(), ex.Message);
                }
                finally
                {
                    // Clears the working collections on both success and failure; the returned
                    // string does not depend on them.
                    dictionary.Clear();
                    list.Clear();
                }
                // Trailing semicolons are trimmed from the joined role segments.
                return text2.TrimEnd(';');
            }

            /// <summary>
            /// Fetches every user of the web through the user-group web service and wraps each XML
            /// user element in a GroupSyncContext. A failure at any point is logged and the users
            /// read before it are still returned, so the list can be partial.
            /// </summary>
            private async Task<List<GroupSyncContext>> LoadUsersAsync()
            {
                List<GroupSyncContext> users = new List<GroupSyncContext>();
                try
                {
                    using (Pelvera.SharePoint.Core.UserGroupManagement.UserGroup userGroup = new Pelvera.SharePoint.Core.UserGroupManagement.UserGroup(versionInfo))
                    {
                        // Trailing slashes are trimmed first so the appended service path does not
                        // follow a doubled slash.
                        userGroup.Url = context.GetWebUrl().TrimEnd('/') + StringTable.UserGroupServicePath();
                        System.Xml.XmlNode userCollectionFromWebFor = await Pelvera.SharePoint.Core.UserGroupManagement.UserGroupsHelper.GetUserCollectionFromWebFor2007(userGroup);
                        System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                        // Reloads the node's outer XML into its own document so
                        // GetElementsByTagName searches only the returned collection.
                        xmlDocument.LoadXml(userCollectionFromWebFor.OuterXml);
                        System.Xml.XmlNodeList xmlNodeList = xmlDocument.GetElementsByTagName(StringTable.UserElementName());
                        System.Collections.IEnumerator enumerator = xmlNodeList.GetEnumerator();
                        try
                        {
                            while (enumerator.MoveNext())
                            {
                                System.Xml.XmlElement e = (System.Xml.XmlElement)enumerator.Current;
                                GroupSyncContext user = new GroupSyncContext();
                                // Elements are read one at a time in document order, and the list
                                // keeps that order.
                                await user.ReadMemberAsync(e, userGroup, true, null);
                                users.Add(user);
                            }
                        }
                        finally
                        {
                            // Disposes the enumerator when it supports disposal, even if reading
                            // an element throws.
                            if (enumerator is System.IDisposable disposable)
                            {
                                disposable.Dispose();
                            }
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(context.GetLogTarget(), StringTable.ReadText021(), StringTable.LoadUsersError(), ex.Message);
                }
                return users;
            }

            /// <summary>
            /// Follows the same web service pattern as LoadUsersAsync but for group elements. Each
            /// element gets a fresh Group and GroupLoader, and the shared membership object is
            /// passed to every loader. A failure logs and returns the groups loaded so far.
            /// </summary>
            private async Task<List<GroupLoader>> LoadGroupsAsync(MembershipInformation memberInfo)
            {
                List<GroupLoader> groups = new List<GroupLoader>();
                try
                {
                    using (Pelvera.SharePoint.Core.UserGroupManagement.UserGroup userGroup = new Pelvera.SharePoint.Core.UserGroupManagement.UserGroup(versionInfo))
                    {
                        userGroup.Url = context.GetWebUrl().TrimEnd('/') + StringTable.UserGroupServicePath();
                        System.Xml.XmlNode groupCollectionFromWebFor = await Pelvera.SharePoint.Core.UserGroupManagement.UserGroupsHelper.GetGroupCollectionFromWebFor2007(userGroup);
                        System.Xml.XmlDocument xmlDocument = new System.Xml.XmlDocument();
                        xmlDocument.LoadXml(groupCollectionFromWebFor.OuterXml);
                        System.Xml.XmlNodeList xmlNodeList = xmlDocument.GetElementsByTagName(StringTable.GroupElementName());
                        System.Collections.IEnumerator enumerator = xmlNodeList.GetEnumerator();
                        try
                        {
                            while (enumerator.MoveNext())
                            {
                                System.Xml.XmlElement e = (System.Xml.XmlElement)enumerator.Current;
                                Group group = new Group();
                                GroupLoader groupLoader = new GroupLoader();
                                // Only the loader is kept in the returned list; this method does
                                // not store the Group passed to it.
                                await groupLoader.LoadGroupAsync(e, userGroup, memberInfo, group);
                                groups.Add(groupLoader);
                            }
                        }
                        finally
                        {
                            if (enumerator is System.IDisposable disposable)
                            {
                                disposable.Dispose();
                            }
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(context.GetLogTarget(), StringTable.ReadText021(), StringTable.LoadGroupsError(), ex.Message);
                }
                return groups;
            }

            /// <summary>
            /// Builds user-first text: one segment per user, then one per group, each pairing the
            /// principal's display text with its comma-joined roles. As in FormatByRole, users are
            /// added to the membership data here too.
            /// </summary>
            private string FormatByUser(List<GroupSyncContext> userRoleAssignments, List<GroupLoader> groupRoleAssignments, MembershipInformation memberInfo)
            {
                System.Text.StringBuilder stringBuilder = new System.Text.StringBuilder();
                try
                {
                    foreach (GroupSyncContext userRoleAssignment in userRoleAssignments)
                    {
                        int num = 0;
                        // TryParse leaves num at 0 for null, empty or non-numeric ids.
                        int.TryParse(userRoleAssignment.IdText, out num);
                        memberInfo.MemberCollection.Add(new Member
                        {
                            Name = userRoleAssignment.Title,
                            Id = num,
                            Title = userRoleAssignment.Name
                        });
                        // Cuts at the first occurrence of the separator, whereas the other
                        // strategies cut at the last. With two separators, everything after the
                        // first one is kept, including the second.
                        string text = string.Format(StringTable.DecodeAt22120Len8(), userRoleAssignment.Title);
                        if (text.Contains(StringTable.ReadText020()))
                        {
                            text = text.Substring(text.IndexOf(StringTable.ReadText020()) + 1);
                        }
                        string text2 = string.Empty;
                        foreach (RoleAssignment2 member in userRoleAssignment.Members)
                        {
                            // Each role is appended through the format, and trailing commas are
                            // trimmed when the segment is written.
                            text2 = string.Format(StringTable.DecodeAt21384Len16(), text2, member.Name);
                        }
                        // Segments build up in the StringBuilder; an exception part-way through
                        // logs and returns the segments built before it.
                        stringBuilder.AppendFormat(StringTable.DecodeAt21074Len18(), text, text2.TrimEnd(','));
                    }
                    foreach (GroupLoader groupRoleAssignment in groupRoleAssignments)
                    {
                        // Groups use the same format and separator cut as users, keyed by group
                        // name.
                        string text3 = string.Format(StringTable.DecodeAt22120Len8(), groupRoleAssignment.GroupName);
                        if (text3.Contains(StringTable.ReadText020()))
                        {
                            text3 = text3.Substring(text3.IndexOf(StringTable.ReadText020()) + 1);
                        }
                        string text4 = string.Empty;
                        foreach (RoleAssignment2 role in groupRoleAssignment.Roles)
                        {
                            text4 = string.Format(StringTable.DecodeAt21384Len16(), text4, role.Name);
                        }
                        stringBuilder.AppendFormat(StringTable.DecodeAt21074Len18(), text3, text4.TrimEnd(','));
                    }
                }
                catch (System.Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(context.GetLogTarget(), StringTable.ReadText021(), StringTable.DecodeAt20860Len66(), ex.Message);
                }
                return stringBuilder.ToString().TrimEnd(';');
            }
        }

        /// <summary>
        /// Strategy for SP2010 servers using the client object model. One query loads every role
        /// assignment of the web, and a separate lookup for each principal loads group details and
        /// members for the membership data.
        /// </summary>
        private class ClientObjectExporter : PermissionsExporter.PermissionExporterBase
        {
            public ClientObjectExporter(ExportContext context, string outputFolder)
                : base(context, outputFolder)
            {
            }

            /// <summary>
            /// Role lines come from the role assignments directly. Membership data comes only from
            /// LoadGroupAsync, so users assigned directly are never added to the member collection
            /// here. Errors are logged, and the result holds whatever was added before the failure.
            /// </summary>
            internal override async Task<Dictionary<string, Dictionary<string, string>>> ExportPermissionsAsync()
            {
                Dictionary<string, Dictionary<string, string>> result = new Dictionary<string, Dictionary<string, string>>();
                try
                {
                    Dictionary<string, string> dictionary = new Dictionary<string, string>();
                    MembershipInformation membershipInformation = new MembershipInformation();
                    membershipInformation.MemberFilePath = System.IO.Path.Combine(outputFolder, string.Format(StringTable.MembershipFileNameFormat(), SharePointListExporter.SanitizeFileName(context.GetName())));
                    // Queried directly rather than through CheckAccessAsync, so an error here ends
                    // the export through the outer catch.
                    bool hasRoleAssignments = await context.HasUniquePermissionsAsync();
                    string userRoleForCSV = string.Empty;
                    // This context is disposed once the result is built. LoadGroupAsync and
                    // EnsureGroupAsync open their own contexts for each assignment.
                    using (Microsoft.SharePoint.Client.ClientContext clientContext = versionInfo.CreateClientContext(context.GetWebUrl()))
                    {
                        // Include limits the load to PrincipalId, Member and the role bindings, so
                        // one round trip fetches all assignments with their role names.
                        IEnumerable<Microsoft.SharePoint.Client.RoleAssignment> roleAssignments = clientContext.LoadQuery(clientContext.Web.RoleAssignments.Include((Microsoft.SharePoint.Client.RoleAssignment d) => d.PrincipalId, (Microsoft.SharePoint.Client.RoleAssignment d) => d.Member, (Microsoft.SharePoint.Client.RoleAssignment d) => d.RoleDefinitionBindings));
                        await clientContext.ExecuteQueryAsync();
                        // The enumerable from LoadQuery is only filled by ExecuteQueryAsync, so
                        // the loop must come after that call.
                        if (roleAssignments != null)
                        {
                            foreach (Microsoft.SharePoint.Client.RoleAssignment userRoleAssignment in roleAssignments)
                            {
                                // Entries with principal id 0 are skipped entirely, producing
                                // neither a role line nor a group lookup.
                                if (userRoleAssignment.PrincipalId != 0)
                                {
                                    // Awaited once per assignment before formatting.
                                    // LoadGroupAsync catches its own errors, so a principal that
                                    // cannot be loaded as a site group only logs an error and its
                                    // role line is still written.
                                    await LoadGroupAsync(userRoleAssignment.PrincipalId, userRoleAssignment.Member.PrincipalType.ToString(), membershipInformation);
                                    // SharePoint groups are listed by title instead of login name,
                                    // as in the XPath exporter.
                                    string loginName = userRoleAssignment.Member.PrincipalType == Microsoft.SharePoint.Client.Utilities.PrincipalType.SharePointGroup ? userRoleAssignment.Member.Title : userRoleAssignment.Member.LoginName;
                                    // Keeps only the text after the last occurrence of the
                                    // separator; names without it are used unchanged.
                                    if (loginName.Contains(StringTable.ReadText020()))
                                    {
                                        loginName = loginName.Substring(loginName.LastIndexOf(StringTable.ReadText020()) + 1);
                                    }
                                    string roles = string.Empty;
                                    foreach (Microsoft.SharePoint.Client.RoleDefinition role in userRoleAssignment.RoleDefinitionBindings)
                                    {
                                        // The separator follows every role name, including the
                                        // last; TrimEnd below strips only trailing commas.
                                        roles = roles + role.Name + StringTable.RoleSeparator();
                                    }
                                    roles = roles.TrimEnd(',');
                                    // Every entry starts with a newline, so a non-empty result
                                    // begins with one and entries follow the order in which the
                                    // assignments were returned.
                                    if (SharePointListExporter.TaskSettings.PermissionOptions.UserRoleFormat)
                                    {
                                        userRoleForCSV = userRoleForCSV + System.Environment.NewLine + loginName + StringTable.RoleEntryDelimiter() + roles + StringTable.RoleEntryTerminator();
                                    }
                                    else
                                    {
                                        userRoleForCSV = userRoleForCSV + System.Environment.NewLine + roles + StringTable.RoleEntryDelimiter() + loginName + StringTable.RoleEntryTerminator();
                                    }
                                }
                            }
                        }
                        // The raw web URL is URL-decoded without the Uri normalization the SP2007
                        // strategy applies.
                        string sitepath = System.Web.HttpUtility.UrlDecode(context.GetWebUrl());
                        dictionary.Add(StringTable.WebUrlKey(), sitepath);
                        dictionary.Add(StringTable.UserRolesKey(), userRoleForCSV);
                        // The output folder is URL-decoded before storage; the variable is reused
                        // for the inheritance label below.
                        string inheritanceType = System.Web.HttpUtility.UrlDecode(outputFolder);
                        dictionary.Add(StringTable.FolderKey(), inheritanceType);
                        bool data = hasRoleAssignments;
                        inheritanceType = string.Empty;
                        // Same labelling rule as the other strategies: unique when the
                        // unique-permissions query returned true, otherwise inherited.
                        if (SharePointListExporter.TaskSettings.PermissionOptions.CreateInheritedColumn)
                        {
                            if (data)
                            {
                                inheritanceType = StringTable.UniquePermissionText();
                            }
                            else
                            {
                                inheritanceType = StringTable.InheritedPermissionText();
                            }
                            dictionary.Add(StringTable.InheritanceKey(), inheritanceType);
                        }
                        result.Add(StringTable.PermissionsKey(), dictionary);
                    }
                    // Written after the client context is disposed; the result already holds its
                    // entry, so a save failure is only logged.
                    if (SharePointListExporter.TaskSettings.PermissionOptions.CreateMembersipFile)
                    {
                        await membershipInformation.SaveToFileAsync(membershipInformation.MemberFilePath);
                    }
                    membershipInformation = null;
                    dictionary = null;
                }
                catch (System.Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(context.GetLogTarget(), StringTable.ReadText021(), StringTable.ClientExportError(), ex.Message);
                }
                return result;
            }

            /// <summary>
            /// Loads a site group by principal id, requesting only its id, login name and owner
            /// title, and builds the membership Group. It fills the members through
            /// EnsureGroupAsync, then adds the group. groupType is the principal type name from the
            /// assignment and sets Type only when it matches one of two known values; otherwise
            /// Type is left unset. Errors are logged and nothing is added.
            /// </summary>
            internal async Task LoadGroupAsync(int groupId, string groupType, MembershipInformation membership)
            {
                try
                {
                    using (Microsoft.SharePoint.Client.ClientContext clientContext = versionInfo.CreateClientContext(context.GetWebUrl()))
                    {
                        Microsoft.SharePoint.Client.Group gr = clientContext.Web.SiteGroups.GetById(groupId);
                        clientContext.Load(gr, (Microsoft.SharePoint.Client.Group d) => d.Id, (Microsoft.SharePoint.Client.Group d) => d.LoginName, (Microsoft.SharePoint.Client.Group d) => d.OwnerTitle);
                        await clientContext.ExecuteQueryAsync();
                        if (gr != null)
                        {
                            Pelvera.SPListX.HyperExport.Permissions.Group @group = new Pelvera.SPListX.HyperExport.Permissions.Group();
                            @group.OwnerTitle = gr.OwnerTitle;
                            @group.Name = gr.LoginName;
                            @group.ID = gr.Id.ToString();
                            if (groupType == StringTable.ReadText027())
                            {
                                @group.Type = StringTable.ReadText028();
                            }
                            if (groupType == StringTable.SharePointGroupType())
                            {
                                @group.Type = StringTable.SharePointGroupLabel();
                            }
                            // EnsureGroupAsync catches its own errors, so the group is still
                            // added, possibly with no members, when loading them fails.
                            await EnsureGroupAsync(context.GetWebUrl(), @group);
                            membership.GroupCollection.Add(@group);
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(context.GetLogTarget(), StringTable.ReadText021(), StringTable.ClientExportError(), ex.Message);
                }
            }

            /// <summary>
            /// Loads the users of the site group whose id is group.ID, requesting id, title and
            /// login name in one query. Each user is appended as a member, with the login name cut
            /// after the last separator. group.ID must parse as an integer; if it does not,
            /// int.Parse throws, the error is logged and no members are added.
            /// </summary>
            internal async Task EnsureGroupAsync(string webURL, Group group)
            {
                try
                {
                    using (Microsoft.SharePoint.Client.ClientContext clientContext = versionInfo.CreateClientContext(webURL))
                    {
                        Microsoft.SharePoint.Client.UserCollection users = clientContext.Web.SiteGroups.GetById(int.Parse(group.ID)).Users;
                        clientContext.Load(users, (Microsoft.SharePoint.Client.UserCollection u) => u.Include((Microsoft.SharePoint.Client.User d) => d.Id, (Microsoft.SharePoint.Client.User d) => d.Title, (Microsoft.SharePoint.Client.User d) => d.LoginName));
                        await clientContext.ExecuteQueryAsync();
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
                catch (System.Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(context.GetLogTarget(), StringTable.ReadText021(), StringTable.ClientExportError(), ex.Message);
                }
            }
        }

        /// <summary>
        /// Strategy for all other version families, working from XPath documents. It fetches the
        /// web's role assignments, then for each assignment fetches the member and its role
        /// bindings as separate requests.
        /// </summary>
        internal class XPathExporter : PermissionsExporter.PermissionExporterBase
        {
            public XPathExporter(ExportContext context, string outputFolder)
                : base(context, outputFolder)
            {
            }

            /// <summary>
            /// Each role assignment runs in its own try, so one bad assignment is logged and
            /// skipped without losing the others. If the role assignments document is null, nothing
            /// is added and the returned dictionary is empty.
            /// </summary>
            internal override async Task<Dictionary<string, Dictionary<string, string>>> ExportPermissionsAsync()
            {
                Dictionary<string, Dictionary<string, string>> result = new Dictionary<string, Dictionary<string, string>>();
                try
                {
                    Dictionary<string, string> dictionary = new Dictionary<string, string>();
                    MembershipInformation membershipInformation = new MembershipInformation();
                    membershipInformation.MemberFilePath = System.IO.Path.Combine(outputFolder, string.Format(StringTable.MembershipFileNameFormat(), SharePointListExporter.SanitizeFileName(context.GetName())));
                    // A default token can never be cancelled, so these requests run to completion
                    // or failure.
                    System.Threading.CancellationToken cancellationToken = default(System.Threading.CancellationToken);
                    string userRoles = string.Empty;
                    System.Xml.XPath.XPathDocument roleAssignmentsXml = await versionInfo.GetXPathDocumentAsync(context.GetWebUrl() + StringTable.RoleAssignmentsPath(), cancellationToken);
                    // Uses CheckAccessAsync, so a failed check becomes false and the inheritance
                    // label reads as inherited.
                    bool hasRoleAssignments = await CheckAccessAsync();
                    if (roleAssignmentsXml != null)
                    {
                        // Each node selected by this shared expression is one role assignment; the
                        // same expression selects rows in the bindings and group documents below.
                        System.Xml.XPath.XPathNodeIterator roleAssignment = roleAssignmentsXml.CreateNavigator().Select(StringTable.ReadText016(), ExportHooks.DefaultNamespaces);
                        System.Collections.IEnumerator enumerator = roleAssignment.GetEnumerator();
                        try
                        {
                            while (enumerator.MoveNext())
                            {
                                System.Xml.XPath.XPathNavigator roleAssignmentNav = (System.Xml.XPath.XPathNavigator)enumerator.Current;
                                try
                                {
                                    // A missing or non-integer principal id throws here, and the
                                    // assignment-level catch logs it and moves to the next
                                    // assignment.
                                    int principalId = roleAssignmentNav.SelectSingleNode(StringTable.PrincipalIdXPath(), ExportHooks.DefaultNamespaces).ValueAsInt;
                                    System.Xml.XPath.XPathDocument roleAssignmentMemberXml = await versionInfo.GetXPathDocumentAsync(string.Format(StringTable.RoleMemberUrlFormat(), context.GetWebUrl(), principalId), default(System.Threading.CancellationToken));
                                    System.Xml.XPath.XPathNavigator roleAssignmentMemberXmlNavigator = roleAssignmentMemberXml?.CreateNavigator();
                                    // Login name, title and principal type all come from the one
                                    // member document fetched for this principal.
                                    string loginName = roleAssignmentMemberXmlNavigator?.SelectSingleNode(StringTable.LoginNameXPath(), ExportHooks.DefaultNamespaces).Value;
                                    string title = roleAssignmentMemberXmlNavigator?.SelectSingleNode(StringTable.TitleXPath(), ExportHooks.DefaultNamespaces).Value;
                                    string principalType = roleAssignmentMemberXmlNavigator?.SelectSingleNode(StringTable.PrincipalTypeXPath(), ExportHooks.DefaultNamespaces).Value;
                                    // SharePoint groups are shown by their title in place of the
                                    // login name.
                                    if (principalType == StringTable.SharePointGroupType())
                                    {
                                        loginName = title;
                                    }
                                    // If no member document was returned, this check fails and the
                                    // assignment-level catch logs it and skips the assignment.
                                    // Otherwise only the text after the last separator is kept.
                                    if (loginName.Contains(StringTable.ReadText020()))
                                    {
                                        loginName = loginName.Substring(loginName.LastIndexOf(StringTable.ReadText020()) + 1);
                                    }
                                    // Membership data is gathered here only when the file is
                                    // requested, unlike the other two strategies.
                                    if (SharePointListExporter.TaskSettings.PermissionOptions.CreateMembersipFile)
                                    {
                                        // ID stays 0 when no member document was returned.
                                        int ID = 0;
                                        if (roleAssignmentMemberXmlNavigator != null)
                                        {
                                            ID = roleAssignmentMemberXmlNavigator.SelectSingleNode(StringTable.MemberIdXPath(), ExportHooks.DefaultNamespaces).ValueAsInt;
                                        }
                                        if (principalType == StringTable.UserPrincipalType())
                                        {
                                            if (loginName.Contains(StringTable.ReadText020()))
                                            {
                                                loginName = loginName.Substring(loginName.LastIndexOf(StringTable.ReadText020()) + 1);
                                            }
                                            membershipInformation.MemberCollection.Add(new Member
                                            {
                                                Name = loginName,
                                                Id = ID,
                                                Title = title
                                            });
                                        }
                                        else if (principalType == StringTable.SharePointGroupType())
                                        {
                                            if (loginName.Contains(StringTable.ReadText020()))
                                            {
                                                loginName = loginName.Substring(loginName.LastIndexOf(StringTable.ReadText020()) + 1);
                                            }
                                            // The group entry holds the title in both Name and
                                            // OwnerTitle, since loginName was replaced by the
                                            // title above. No members are loaded for these groups.
                                            membershipInformation.GroupCollection.Add(new Pelvera.SPListX.HyperExport.Permissions.Group
                                            {
                                                Name = loginName,
                                                ID = ID.ToString(),
                                                OwnerTitle = title,
                                                Type = StringTable.SharePointGroupLabel()
                                            });
                                        }
                                        else
                                        {
                                            // Other principal types are resolved through
                                            // LoadRoleGroupsAsync, which records each returned
                                            // group with its members.
                                            await LoadRoleGroupsAsync(ID, principalType, membershipInformation);
                                        }
                                    }
                                    string roles = string.Empty;
                                    // Bindings are fetched in their own try, so a failure leaves
                                    // roles empty while the assignment's line is still written.
                                    try
                                    {
                                        System.Xml.XPath.XPathDocument roleBindingsXml = await versionInfo.GetXPathDocumentAsync(string.Format(StringTable.RoleBindingsUrlFormat(), context.GetWebUrl(), principalId), default(System.Threading.CancellationToken));
                                        if (roleBindingsXml != null)
                                        {
                                            System.Collections.IEnumerator bindingEnumerator = roleBindingsXml.CreateNavigator().Select(StringTable.ReadText016(), ExportHooks.DefaultNamespaces).GetEnumerator();
                                            try
                                            {
                                                while (bindingEnumerator.MoveNext())
                                                {
                                                    string roleName = ((System.Xml.XPath.XPathNavigator)bindingEnumerator.Current).SelectSingleNode(StringTable.RoleNameXPath(), ExportHooks.DefaultNamespaces).Value;
                                                    roles = roles + roleName + StringTable.RoleSeparator();
                                                }
                                            }
                                            finally
                                            {
                                                if (bindingEnumerator is System.IDisposable bindingDisposable)
                                                {
                                                    bindingDisposable.Dispose();
                                                }
                                            }
                                            // Only trailing commas are stripped after the last
                                            // role.
                                            roles = roles.TrimEnd(',');
                                        }
                                    }
                                    catch (System.Exception ex3)
                                    {
                                        DiagnosticLogger.GetInstance().WriteError(context.GetLogTarget(), StringTable.ReadText021(), StringTable.LoadRoleBindingsError(), StringTable.LoadRoleBindingsMessage(), ex3.Message);
                                    }
                                    // User-first puts the login name before the delimiter;
                                    // otherwise the roles come first. Each entry starts with a
                                    // newline.
                                    if (SharePointListExporter.TaskSettings.PermissionOptions.UserRoleFormat)
                                    {
                                        userRoles = userRoles + System.Environment.NewLine + loginName + StringTable.RoleEntryDelimiter() + roles + StringTable.RoleEntryTerminator();
                                    }
                                    else
                                    {
                                        userRoles = userRoles + System.Environment.NewLine + roles + StringTable.RoleEntryDelimiter() + loginName + StringTable.RoleEntryTerminator();
                                    }
                                }
                                catch (System.Exception ex2)
                                {
                                    // Lines appended before the failure stay in userRoles.
                                    DiagnosticLogger.GetInstance().WriteError(context.GetLogTarget(), StringTable.ReadText021(), StringTable.XPathExportError(), StringTable.XPathExportMessage(), ex2.Message);
                                }
                            }
                        }
                        finally
                        {
                            if (enumerator is System.IDisposable disposable)
                            {
                                disposable.Dispose();
                            }
                        }
                        string inheritanceType = string.Empty;
                        string sitepath = System.Web.HttpUtility.UrlDecode(context.GetWebUrl());
                        dictionary.Add(StringTable.WebUrlKey(), sitepath);
                        dictionary.Add(StringTable.UserRolesKey(), userRoles);
                        // The output folder is URL-decoded before storage, as in the client object
                        // strategy.
                        string inheritedFrom = System.Web.HttpUtility.UrlDecode(outputFolder);
                        dictionary.Add(StringTable.FolderKey(), inheritedFrom);
                        if (SharePointListExporter.TaskSettings.PermissionOptions.CreateInheritedColumn)
                        {
                            if (hasRoleAssignments)
                            {
                                inheritanceType = StringTable.UniquePermissionText();
                            }
                            else
                            {
                                inheritanceType = StringTable.InheritedPermissionText();
                            }
                            dictionary.Add(StringTable.InheritanceKey(), inheritanceType);
                        }
                        result.Add(StringTable.PermissionsKey(), dictionary);
                        // This runs inside the null check, so no file is written when the role
                        // assignments document is missing.
                        if (SharePointListExporter.TaskSettings.PermissionOptions.CreateMembersipFile)
                        {
                            await membershipInformation.SaveToFileAsync(membershipInformation.MemberFilePath);
                        }
                    }
                    membershipInformation = null;
                    dictionary = null;
                    roleAssignmentsXml = null;
                }
                catch (System.Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(context.GetLogTarget(), StringTable.ReadText021(), StringTable.XPathExportError(), ex.Message);
                }
                return result;
            }

            /// <summary>
            /// Fetches a document built from the web URL and the given id and turns each selected
            /// node into a Group with name, ID and owner title. Type is set from groupType as in
            /// LoadGroupAsync, the members are loaded, and the group is added. There is no per-node
            /// catch: a failing node ends the loop, groups added before it are kept, and the outer
            /// catch logs the error.
            /// </summary>
            internal async Task LoadRoleGroupsAsync(int groupId, string groupType, MembershipInformation membership)
            {
                try
                {
                    System.Xml.XPath.XPathDocument memberXml = await versionInfo.GetXPathDocumentAsync(string.Format(StringTable.ReadText025(), context.GetWebUrl(), groupId), default(System.Threading.CancellationToken));
                    if (memberXml != null)
                    {
                        System.Xml.XPath.XPathNodeIterator roleAssignment = memberXml.CreateNavigator().Select(StringTable.ReadText016(), ExportHooks.DefaultNamespaces);
                        System.Collections.IEnumerator enumerator = roleAssignment.GetEnumerator();
                        try
                        {
                            while (enumerator.MoveNext())
                            {
                                System.Xml.XPath.XPathNavigator roleAssignmentNav = (System.Xml.XPath.XPathNavigator)enumerator.Current;
                                Group group = new Group();
                                string name = roleAssignmentNav.SelectSingleNode(StringTable.ReadText019(), ExportHooks.DefaultNamespaces).Value;
                                group.Name = name;
                                string iD = roleAssignmentNav.SelectSingleNode(StringTable.ReadText017(), ExportHooks.DefaultNamespaces).Value;
                                group.ID = iD;
                                string ownerTitle = roleAssignmentNav.SelectSingleNode(StringTable.ReadText026(), ExportHooks.DefaultNamespaces).Value;
                                group.OwnerTitle = ownerTitle;
                                if (groupType == StringTable.ReadText027())
                                {
                                    group.Type = StringTable.ReadText028();
                                }
                                if (groupType == StringTable.SharePointGroupType())
                                {
                                    group.Type = StringTable.SharePointGroupLabel();
                                }
                                // The web URL is the first argument, which LoadGroupMembersAsync
                                // places into its URL format together with the group ID.
                                await LoadGroupMembersAsync(context.GetWebUrl(), group);
                                membership.GroupCollection.Add(group);
                            }
                        }
                        finally
                        {
                            if (enumerator is System.IDisposable disposable)
                            {
                                disposable.Dispose();
                            }
                        }
                        memberXml = null;
                    }
                }
                catch (System.Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(context.GetLogTarget(), StringTable.ReadText021(), StringTable.LoadRoleGroupsError(), ex.Message);
                }
            }

            /// <summary>
            /// Fetches the members document for one group and appends each row as a member. The
            /// first parameter is the first argument of the URL format, and group.ID is the second.
            /// A failed fetch logs and leaves the members unchanged.
            /// </summary>
            internal async Task LoadGroupMembersAsync(string groupTitle, Group group)
            {
                try
                {
                    System.Xml.XPath.XPathDocument memberXml = await versionInfo.GetXPathDocumentAsync(string.Format(StringTable.ReadText015(), groupTitle, group.ID), default(System.Threading.CancellationToken));
                    if (memberXml != null)
                    {
                        System.Collections.IEnumerator enumerator = memberXml.CreateNavigator().Select(StringTable.ReadText016(), ExportHooks.DefaultNamespaces).GetEnumerator();
                        try
                        {
                            while (enumerator.MoveNext())
                            {
                                System.Xml.XPath.XPathNavigator roleAssignmentNav = (System.Xml.XPath.XPathNavigator)enumerator.Current;
                                try
                                {
                                    // A missing or non-numeric id throws here, and the row-level
                                    // catch logs the error and skips just this row.
                                    int ID = roleAssignmentNav.SelectSingleNode(StringTable.ReadText017(), ExportHooks.DefaultNamespaces).ValueAsInt;
                                    string title = roleAssignmentNav.SelectSingleNode(StringTable.ReadText018(), ExportHooks.DefaultNamespaces).Value;
                                    string name = roleAssignmentNav.SelectSingleNode(StringTable.ReadText019(), ExportHooks.DefaultNamespaces).Value;
                                    // Keeps only the text after the last separator, matching how
                                    // the other strategies trim member names.
                                    if (name.Contains(StringTable.ReadText020()))
                                    {
                                        name = name.Substring(name.LastIndexOf(StringTable.ReadText020()) + 1);
                                    }
                                    group.MemberCollection.Add(new Member
                                    {
                                        Name = name,
                                        Id = ID,
                                        Title = title
                                    });
                                }
                                catch (System.Exception ex2)
                                {
                                    DiagnosticLogger.GetInstance().WriteError(context.GetLogTarget(), StringTable.ReadText021(), StringTable.ReadText022(), StringTable.ReadText023(), ex2.Message);
                                }
                            }
                        }
                        finally
                        {
                            if (enumerator is System.IDisposable disposable)
                            {
                                disposable.Dispose();
                            }
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    DiagnosticLogger.GetInstance().WriteError(context.GetLogTarget(), StringTable.ReadText021(), StringTable.ReadText024(), ex.Message);
                }
            }
        }
    }
}
