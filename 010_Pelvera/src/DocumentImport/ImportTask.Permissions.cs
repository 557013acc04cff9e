/*
 * Maps the access rights of an imported file or folder onto SharePoint users and permission
 * levels, then writes them as role assignments. ResolveAssignments picks one of two sources. For
 * files it uses the share permissions when AssignShare is set and a list path is found, and hands
 * them to NTFSCustomization. Otherwise it reads the explicit NTFS rules, skips items that carry
 * only inherited rules, fills ColumnTypes, and calls ApplySharePointPermissions. Both apply
 * methods turn source rights into level bindings per principal using listPermissions. They switch
 * list versioning off first, and ApplyRoleAssignmentsByLevel writes the assignments and switches
 * versioning back on. Messages for the caller are appended to one string passed by reference.
 */
#region Namespaces

using System;
using System.IO;
using System.Net;
using System.Linq;
using System.Globalization;
using System.Collections.Generic;
using System.Security.AccessControl;
using System.Security.Principal;
using Microsoft.SharePoint.Client;
using App.Models;
using ExportContracts;
using SharePointModel;
using TaskModels;
using Pelvera.DocKIT;
using Pelvera.DocKIT.Controls;

using M = Microsoft.SharePoint.Client;
using Log = Pelvera.Windows.Application.Logging;

#endregion

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, IColumnWriter, IAssignmentProvider
    {
        /// <summary>
        /// Maps the source permissions of a file or folder to destination users and applies them in SharePoint.
        /// </summary>
        /// <param name="sPFileSystemInfo">Imported SharePoint file or folder.</param>
        /// <param name="filePath">File path in the source system</param>
        /// <param name="ignoreInheritance">When true, items that only carry inherited permissions are processed as well.</param>
        /// <returns>Errors that occurred while mapping permissions.</returns>
        private string ResolveAssignments(ImportSession sPFileSystemInfo, string filePath, Boolean ignoreInheritance = false)
        {
            // Collects the messages that the apply methods append through their ref parameter. It
            // stays empty when the mapping option is not AssignFromMapping or when an item is
            // skipped.
            string result = string.Empty;
            try
            {
                // Only AssignFromMapping does any work; every other option falls through and
                // returns the empty result.
                if (this.NtfsMappingOption == NTFSMappingOptions.AssignFromMapping)
                {
                    bool isFile = false;
                    string site = string.Empty;
                    List<MappingUsers> existingUsers = null;
                    List<MappingUsers> mappingusers = null;
                    List<MappingDomains> lstDomains = null;

                    DocumentSource isp = null;
                    FileItem ispf = null;
                    existingUsers = new List<MappingUsers>();
                    lstDomains = new List<MappingDomains>();
                    mappingusers = new List<MappingUsers>();
                    // ColumnTypes is replaced on every call. The NTFS branch below fills it, and
                    // ApplySharePointPermissions reads it to find each source account's SID
                    // string, so it must be filled before that call and is never filled on the
                    // share branch.
                    this.ColumnTypes = new Dictionary<string, string>();
                    // The checks compare exact runtime types, so a subclass matches neither. Only
                    // DocumentSource sets isFile; FileItem leaves it false. A type matching
                    // neither leaves both isp and ispf null.
                    if (typeof(FileItem).Equals(sPFileSystemInfo.GetType()))
                    {
                        ispf = sPFileSystemInfo as FileItem;
                    }
                    else if (typeof(DocumentSource).Equals(sPFileSystemInfo.GetType()))
                    {
                        isp = sPFileSystemInfo as DocumentSource;
                        isFile = true;
                    }
                    // Without configured user or domain mappings the empty lists stay in place, so
                    // the mapping loops below simply run zero times.
                    if (this.listuser != null && this.listuser.Count > 0)
                    {
                        existingUsers = this.listuser;
                    }
                    if (this.listDomains != null && this.listDomains.Count > 0)
                    {
                        lstDomains = this.listDomains;
                    }
                    // The same site value is used for the list path lookup, the share permission
                    // query and the SID to account resolution below.
                    site = this.ExportDb.GetSite(filePath);
                    string listpath = string.Empty;
                    string clientID = string.Empty;
                    string returnValue = string.Empty;
                    System.Net.NetworkCredential domainCredentials = null;
                    Dictionary<string, string> accessTokens = null;

                    clientID = ImportSettings.Current.ClientId;
                    // When the client id is not in the credential store, domainCredentials stays
                    // null and is passed on as null.
                    if (CredentialStore.Contains(clientID))
                    {
                        domainCredentials = (NetworkCredential)CredentialStore.Get(clientID);
                    }

                    // All three conditions must hold for the share branch, and GetListPath fills
                    // listpath by reference only after the first two pass. When it returns false,
                    // a file falls through to the NTFS branch instead.
                    if (isFile && ImportSettings.Current.SharePermissionOption == SharePermissionsOptions.AssignShare && this.ExportDb.GetListPath(filePath, site, domainCredentials, ref listpath))
                    {
                        // accessTokens maps each user key to the name of its share permission. A
                        // non-empty returnValue marks a failure, which is only logged, and then
                        // nothing is applied for this item.
                        accessTokens = this.ExportDb.GetFileExplicitUniquePermissions(site, listpath, domainCredentials, ref returnValue);
                        if (String.IsNullOrEmpty(returnValue))
                        {
                            foreach (var user in accessTokens)
                            {
                                try
                                {
                                    bool wasInDestinationMapping = false;
                                    bool isModified = false;
                                    MappingUsers mg = null;
                                    mg = new MappingUsers();
                                    // Source and Destination both start as the trimmed key, so a
                                    // user matched by no rule keeps its own name in SharePoint.
                                    mg.Source = user.Key.Trim();
                                    mg.Destination = user.Key.Trim();
                                    // The first user rule whose Source equals the key, ignoring
                                    // case, decides the destination. A user rule takes precedence
                                    // over any domain rule.
                                    foreach (MappingUsers rule in existingUsers)
                                    {
                                        if (String.Equals(rule.Source, user.Key.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            mg.Destination = rule.Destination;
                                            wasInDestinationMapping = true;
                                            break;
                                        }
                                    }
                                    if (!wasInDestinationMapping)
                                    {
                                        // Domain mapping is tried only when no user rule matched;
                                        // domain and user name are split out of the source account
                                        // by ExportDb.
                                        string domain = this.ExportDb.GetDomain(mg.Source);
                                        string usr = this.ExportDb.GetUser(mg.Source);
                                        // One domain rule's Source may list several
                                        // comma-separated names. The outer loop does not stop at a
                                        // match, so later rules are compared against the already
                                        // replaced domain, and the last matching rule in list
                                        // order decides.
                                        foreach (MappingDomains mapdoms in lstDomains)
                                        {
                                            string[] otheDidChangedName = mapdoms.Source.Split(',');
                                            foreach (string val in otheDidChangedName)
                                            {
                                                if (string.Equals(val.Trim(), domain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    domain = mapdoms.Destination;
                                                    isModified = true;
                                                    break;
                                                }
                                            }
                                        }
                                        // The account name is rebuilt only when a domain rule
                                        // matched with a non-empty destination. A destination
                                        // containing a dot is appended after the user name; one
                                        // without a dot is put in front of it.
                                        if (isModified && !String.IsNullOrEmpty(domain))
                                        {
                                            if (domain.Contains('.'))
                                            {
                                                usr = usr + Resources.Messages.DotDelimiter() + domain;
                                            }
                                            else
                                            {
                                                usr = domain + Resources.Messages.BackwardDelimiter() + usr;
                                            }
                                            mg.Destination = usr;
                                        }
                                    }
                                    // A user that throws while being mapped is logged and left
                                    // out, and the remaining users are still mapped.
                                    mappingusers.Add(mg);
                                }
                                catch (Exception ex)
                                {
                                    Log.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.PermissionsClass(), Resources.Messages.ApplyPermissions(), Resources.Messages.UsermappingError(), ex.Message);
                                }
                            }
                            // isFile is true on this branch, so isp is the DocumentSource and ispf
                            // is unused.
                            NTFSCustomization(isp, filePath, mappingusers, accessTokens, ref result);
                        }
                        else
                        {
                            Log.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.PermissionsClass(), Resources.Messages.ApplyPermissions(), Resources.Messages.FailedToBreakPermissions(), returnValue);
                        }
                    }
                    else
                    {
                        try
                        {
                            bool isChunkedPermissions = false;
                            bool isEmptyFileAccessRules = false;

                            // AreAccessRulesProtected is true when the item does not inherit rules
                            // from its parent; such an item always has its rules processed.
                            if (isFile)
                            {
                                FileSecurity fileAccessControl = System.IO.File.GetAccessControl(filePath, AccessControlSections.Access);
                                isEmptyFileAccessRules = fileAccessControl.AreAccessRulesProtected;
                            }
                            else
                            {
                                DirectorySecurity directoryAccessControl = Directory.GetAccessControl(filePath, AccessControlSections.Access);
                                isEmptyFileAccessRules = directoryAccessControl.AreAccessRulesProtected;
                            }
                            if (isEmptyFileAccessRules)
                            {
                                isChunkedPermissions = false;
                            }
                            else
                            {
                                // An unprotected item counts as inherited-only unless at least one
                                // rule returned by GetFileExplicitPermissions is not inherited. An
                                // empty rule set also counts as inherited-only. ignoreInheritance
                                // bypasses this test entirely.
                                if (!ignoreInheritance)
                                {
                                    isChunkedPermissions = true;
                                    foreach (FileSystemAccessRule rule in this.ExportDb.GetFileExplicitPermissions(filePath))
                                    {
                                        if (!rule.IsInherited)
                                        {
                                            isChunkedPermissions = false;
                                            break;
                                        }
                                    }
                                }
                            }

                            // Inherited-only items are logged and left without any SharePoint
                            // change; an empty string is returned.
                            if (isChunkedPermissions)
                            {
                                Log.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.PermissionsClass(), Resources.Messages.ApplyPermissions(), Resources.Messages.InheritedPermissionSet(), filePath);
                                return string.Empty;
                            }
                        }
                        catch (Exception ex)
                        {
                            // If the ACL cannot be read, the failure is logged and the item is
                            // processed as though it had its own rules.
                            Log.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.PermissionsClass(), Resources.Messages.ApplyPermissions(), Resources.Messages.AccessControlReadFailed(), filePath, ex.Message);
                        }

                        // Each rule is handled on its own; a failing rule is logged with its text
                        // and the loop moves on to the next.
                        foreach (FileSystemAccessRule rule in this.ExportDb.GetFileExplicitPermissions(filePath))
                        {
                            try
                            {
                                bool wasInDestinationMapping = false;
                                bool isModified = false;
                                string userNewName = string.Empty;
                                string name = string.Empty;
                                string identityReference = string.Empty;
                                string userName = string.Empty;
                                string userActualName = string.Empty;
                                MappingUsers mg = null;
                                mg = new MappingUsers();
                                // The cast throws for any identity reference that is not a
                                // SecurityIdentifier, and the catch below handles it. The resolved
                                // account name serves as both source and default destination.
                                identityReference = this.ExportDb.GetIdentityReferenceOWSUser(site, (SecurityIdentifier)rule.IdentityReference);
                                mg.Source = identityReference;
                                mg.Destination = identityReference;
                                if (identityReference != null)
                                {
                                    userNewName = identityReference.ToLower(CultureInfo.CurrentCulture);
                                    if (identityReference.Contains('\\'))
                                    {
                                        name = identityReference.Substring(identityReference.IndexOf('\\'));
                                    }
                                }
                                userName = this.ExportDb.GetActualUserName(name);
                                userActualName = this.ExportDb.GetActualValueForUser(name);

                                // Up to three keys per rule (lowercased account, user name, actual
                                // name) point to the rule's SID string. The first rule that adds a
                                // key keeps it; later rules for the same key are ignored.
                                if (!this.ColumnTypes.ContainsKey(userNewName))
                                {
                                    this.ColumnTypes.Add(userNewName, rule.IdentityReference.Value.ToString());
                                }

                                if (!string.IsNullOrEmpty(userName) && !this.ColumnTypes.ContainsKey(userName))
                                {
                                    this.ColumnTypes.Add(userName, rule.IdentityReference.Value.ToString());
                                }

                                if (!string.IsNullOrEmpty(userActualName) && !this.ColumnTypes.ContainsKey(userActualName))
                                {
                                    this.ColumnTypes.Add(userActualName, rule.IdentityReference.Value.ToString());
                                }

                                // This is the same user-then-domain mapping as the share branch,
                                // but it compares the resolved account name without trimming.
                                foreach (MappingUsers rule1 in existingUsers)
                                {
                                    if (String.Equals(rule1.Source, identityReference, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        mg.Destination = rule1.Destination;
                                        wasInDestinationMapping = true;
                                        break;
                                    }
                                }

                                if (!wasInDestinationMapping)
                                {
                                    string domain = this.ExportDb.GetDomain(mg.Source);
                                    string usr = this.ExportDb.GetUser(mg.Source);
                                    foreach (MappingDomains mapdoms in lstDomains)
                                    {
                                        string[] otheDidChangedName = mapdoms.Source.Split(',');
                                        foreach (string val in otheDidChangedName)
                                        {
                                            if (string.Equals(val.Trim(), domain.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                domain = mapdoms.Destination;
                                                isModified = true;
                                                break;
                                            }
                                        }
                                    }
                                    if (isModified && !String.IsNullOrEmpty(domain))
                                    {
                                        if (domain.Contains('.'))
                                        {
                                            usr = usr + Resources.Messages.DotDelimiter() + domain;
                                        }
                                        else
                                        {
                                            usr = domain + Resources.Messages.BackwardDelimiter() + usr;
                                        }
                                        mg.Destination = usr;
                                    }
                                }

                                mappingusers.Add(mg);
                            }
                            catch (Exception ex)
                            {
                                Log.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.PermissionsClass(), Resources.Messages.ApplyPermissions(), rule.ToString(), ex.Message);
                            }
                        }
                        // A new DocumentSource item always gets permissions. An existing one gets
                        // them only when ExistingPermissionMode is set to a non-default value, so
                        // the default leaves its current permissions untouched.
                        if (isFile)
                        {
                            if (!this.IsNewItem)
                            {
                                if (ImportSettings.Current.ExistingPermissionMode != default(PermissionsExistingOptions))
                                {
                                    ApplySharePointPermissions(isp, filePath, mappingusers, ref result);
                                }
                            }
                            else
                            {
                                ApplySharePointPermissions(isp, filePath, mappingusers, ref result);
                            }
                        }
                        else
                        {
                            // Outside the file case, a split file re-imported as a new version is
                            // treated like an existing item and applies only with a non-default
                            // ExistingPermissionMode. Every other case always applies.
                            if (this.isSplittedFile && this.existingFileSettings == ImportOptions.ExistingFileSettingsOptions.CreateNewVersion)
                            {
                                if (ImportSettings.Current.ExistingPermissionMode != default(PermissionsExistingOptions))
                                {
                                    ApplySharePointPermissions(ispf, filePath, mappingusers, ref result);
                                }
                            }
                            else
                            {
                                ApplySharePointPermissions(ispf, filePath, mappingusers, ref result);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any unexpected failure is logged, and whatever messages were collected before it
                // are still returned.
                Log.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.PermissionsClass(), Resources.Messages.ApplyPermissions(), ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Applies the permissions for file in SharePoint library.
        /// </summary>
        /// <param name="isp">SharePoint file or folder object.</param>
        /// <param name="filePath">File path in the source system</param>
        /// <param name="users">List of users mapping settings</param>
        /// <param name="returnValue">Collects errors that occurred while mapping permissions</param>
        private void ApplySharePointPermissions(ImportSession isp, string filePath, List<MappingUsers> users, ref string returnValue)
        {
            try
            {
                bool isFile = false;
                FileItem ispf = null;
                DocumentSource file = null;
                ISiteContextProvider siteContext = null;
                Microsoft.SharePoint.Client.Web web = null;
                string filename = string.Empty;
                M.List list = null;
                M.File itm = null;
                ClientContext context = null;
                List<MappingPermissions> existingPermissions = null;
                Dictionary<Principal, RoleDefinitionBindingCollection> rDbcollection = null;
                M.ListItem listItem = null;
                existingPermissions = new List<MappingPermissions>();
                rDbcollection = new Dictionary<Principal, RoleDefinitionBindingCollection>();
                // A FileItem takes its address from GetUrl and a DocumentSource from RelativeUrl.
                // isFile is passed on as the isVersioning flag of ApplyRoleAssignmentsByLevel.
                if (typeof(FileItem).Equals(isp.GetType()))
                {
                    ispf = isp as FileItem;
                    filename = ispf.GetUrl();
                    context = ispf.GetSiteContext().RequestManager.GetClientContext(ispf.GetSiteContext().GetUrl());
                    siteContext = ispf.GetSiteContext();
                }
                else if (typeof(DocumentSource).Equals(isp.GetType()))
                {
                    file = isp as DocumentSource;
                    filename = file.RelativeUrl;
                    context = file.GetSiteContext().RequestManager.GetClientContext(file.GetSiteContext().GetUrl());
                    isFile = true;
                    siteContext = file.GetSiteContext();
                }
                // The item is reached through its file and then its parent list. Versioning is
                // switched off for the whole list and committed before any permission work. It is
                // restored either in ApplyRoleAssignmentsByLevel or in the else branch at the end.
                web = context.Web;
                itm = web.GetFileByServerRelativeUrl(filename);
                listItem = (M.ListItem)itm.ListItemAllFields;
                list = (M.List)listItem.ParentList;  // to get the List from the file
                context.Load(listItem);
                list.EnableVersioning = false;
                list.Update();
                context.ExecuteQuery();
                // listPermissions pairs an NTFS rights name with comma-separated SharePoint level
                // names. Without it no user gets a level, and no role assignments are written.
                if (this.listPermissions != null && this.listPermissions.Count > 0)
                {
                    existingPermissions = this.listPermissions;
                }

                foreach (var usr in users)
                {
                    try
                    {
                        string pspath = string.Empty;
                        string domainName = string.Empty;
                        string destination = string.Empty;
                        List<string> fileSystemRightsFinal = null;
                        Principal principal;
                        fileSystemRightsFinal = new List<string>();
                        // Lowercasing Source with the current culture reproduces the key format
                        // used when ResolveAssignments filled ColumnTypes.
                        domainName = usr.Source.ToLower(CultureInfo.CurrentCulture);
                        destination = usr.Destination.Trim();
                        RoleDefinitionBindingCollection collection = new RoleDefinitionBindingCollection(context);
                        // The user must both validate and resolve to a principal. Otherwise a
                        // message naming the destination is appended to returnValue, and the user
                        // gets nothing.
                        if ((this.ValidateUser(siteContext, destination)) && (this.GetPrincipal(siteContext, destination, out principal)))
                        {
                            // When ColumnTypes holds a SID string for the account, rights are
                            // queried with it and the flag true. Otherwise they are queried by the
                            // lowercased name with the flag false.
                            this.ColumnTypes.TryGetValue(domainName, out pspath);
                            FileSystemRights permission;
                            if (String.IsNullOrEmpty(pspath))
                            {
                                permission = this.ExportDb.GetUserRights(domainName, filePath, false);
                            }
                            else
                            {
                                permission = this.ExportDb.GetUserRights(pspath, filePath, true);
                            }

                            // This loop is to filter the destination permissions based on mapping settings
                            foreach (var existingPermission in existingPermissions)
                            {
                                string sP = string.Empty;
                                try
                                {
                                    // Each mapping source is parsed case-insensitively as a
                                    // FileSystemRights name, and a Write entry is parsed under the
                                    // Modify name. A source that fails to parse is logged and only
                                    // that entry is skipped.
                                    sP = existingPermission.Source.Trim();
                                    if (String.Equals(sP, Resources.Messages.Write(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        sP = Resources.Messages.Modify();
                                    }
                                    System.Security.AccessControl.FileSystemRights p = (System.Security.AccessControl.FileSystemRights)Enum.Parse(typeof(System.Security.AccessControl.FileSystemRights), sP, true);
                                    if (this.IsActive)
                                    {
                                        // When IsActive is set, the comparison is bitwise and
                                        // cumulative. FullControl (0x1F01FF) meets Modify
                                        // (0x301BF), so a full-control user also receives the
                                        // levels mapped to Modify. When IsActive is not set, only
                                        // an exact mask matches.
                                        if ((permission & p) == p)
                                        {
                                            fileSystemRightsFinal.AddRange(existingPermission.Destination.Split(new[] { ',' }));
                                        }
                                    }
                                    else
                                    {
                                        // In exact mode a mask of ReadAndExecute (0x200A9) matches
                                        // a ReadAndExecute entry but not a Read entry (0x20089).
                                        // In cumulative mode 0x200A9 & 0x20089 = 0x20089, so it
                                        // also meets Read.
                                        if (permission == p)
                                        {
                                            fileSystemRightsFinal.AddRange(existingPermission.Destination.Split(new[] { ',' }));
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    Log.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.PermissionsClass(), Resources.Messages.PermissionAssignmentFailedForUser(), destination, existingPermission, ex.Message);
                                }
                            }
                            if (fileSystemRightsFinal.Count > 0)
                            {
                                // Level names gathered from several entries are trimmed and then
                                // de-duplicated, so "Contribute, Read" plus "Read" binds Read
                                // once. A name that is not defined on the site adds a message to
                                // returnValue, and the other names are still bound.
                                foreach (var fsRight in fileSystemRightsFinal.Select(r => r.Trim()).Distinct().ToList())
                                {
                                    RoleDefinition roleDefinition = null;
                                    if (siteContext.TryGetRoleDefinition(fsRight, ref roleDefinition))
                                    {
                                        collection.Add(roleDefinition);
                                    }
                                    else
                                    {
                                        returnValue += Resources.Messages.PermissionNotAvailable() + fsRight + Resources.Messages.MappingUser() + destination + Resources.Messages.PermissionNotSet();
                                    }
                                }
                                // A principal is added once any mapping entry matched, even when
                                // none of its level names resolved. Dictionary.Add throws for a
                                // key already present; the per-user catch logs that, and the
                                // earlier binding stays.
                                rDbcollection.Add(principal, collection);
                            }
                        }
                        else
                        {
                            returnValue += Resources.Messages.UserNotFound() + destination + Resources.Messages.ToAssociatePermission();
                        }
                    }
                    catch (Exception ex)
                    {
                        // A user that fails anywhere above is logged, and the loop carries on with
                        // the next user.
                        Log.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.PermissionsClass(), Resources.Messages.NTFSCustomization(), Resources.Messages.UserPermissionAssignmentFailed(), usr, ex.Message);
                    }
                }
                // Role assignments are only written when at least one user received a level.
                // Otherwise versioning is restored directly here.
                if (rDbcollection.Count > 0)
                {
                    // isFile becomes isVersioning, so a DocumentSource can take the merge or
                    // replace path for existing items. A FileItem takes it only as a split file
                    // re-imported as a new version.
                    ApplyRoleAssignmentsByLevel(siteContext, listItem, rDbcollection, isFile, ref returnValue);
                }
                else
                {
                    // With no bindings to write, versioning is switched back on here from the
                    // ResultStream settings, because ApplyRoleAssignmentsByLevel is not called.
                    list.EnableVersioning = this.ResultStream.IsVersioning();
                    list.EnableMinorVersions = this.ResultStream.IsMinorVersioning();
                    list.Update();
                    context.ExecuteQuery();
                }
            }
            catch (Exception ex)
            {
                Log.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.PermissionsClass(), Resources.Messages.NTFSCustomization(), ex.Message);
            }
        }

        /// <summary>
        /// Applies the permissions for a file from the unique permissions read at the source share.
        /// </summary>
        /// <param name="file">SharePoint file object.</param>
        /// <param name="filePath">File path in the source system</param>
        /// <param name="users">List of users mapping settings</param>
        /// <param name="accessTokens">Source permission level per user.</param>
        /// <param name="returnValue">Collects errors that occurred while mapping permissions</param>
        private void NTFSCustomization(DocumentSource file, string filePath, List<MappingUsers> users, Dictionary<string, string> accessTokens, ref string returnValue)
        {
            try
            {
                ISiteContextProvider siteContext = null;
                Microsoft.SharePoint.Client.Web web = null;
                string filepath = string.Empty;
                M.List list = null;
                M.File spFile = null;
                ClientContext context = null;
                List<MappingPermissions> existingPermissions = null;
                Dictionary<Principal, RoleDefinitionBindingCollection> rDbcollection = null;
                M.ListItem listItem = null;
                existingPermissions = new List<MappingPermissions>();
                rDbcollection = new Dictionary<Principal, RoleDefinitionBindingCollection>();
                // The setup matches ApplySharePointPermissions, but this method handles only a
                // DocumentSource and reads its RelativeUrl.
                filepath = file.RelativeUrl;
                context = file.GetSiteContext().RequestManager.GetClientContext(file.GetSiteContext().GetUrl());
                siteContext = file.GetSiteContext();
                web = context.Web;
                spFile = web.GetFileByServerRelativeUrl(filepath);
                listItem = (M.ListItem)spFile.ListItemAllFields;
                list = (M.List)listItem.ParentList;  // to get the List from the file
                context.Load(listItem);
                list.EnableVersioning = false;
                list.Update();
                context.ExecuteQuery();
                if (this.listPermissions != null && this.listPermissions.Count > 0)
                {
                    existingPermissions = this.listPermissions;
                }

                foreach (var user in users)
                {
                    try
                    {
                        Principal principal;
                        List<string> fileSystemRightsFinal = null;
                        fileSystemRightsFinal = new List<string>();

                        string domainName = user.Source.ToLower(CultureInfo.CurrentCulture);
                        string destination = user.Destination.Trim();
                        RoleDefinitionBindingCollection collection = new RoleDefinitionBindingCollection(context);
                        if ((this.ValidateUser(siteContext, destination)) && (this.GetPrincipal(siteContext, destination, out principal)))
                        {
                            // The lookup uses the lowercased source. It finds an entry only when
                            // the stored key equals that lowercase form or the dictionary's
                            // comparer ignores case. A user without an entry gets no level.
                            if (accessTokens.ContainsKey(domainName.ToLower()))
                            {
                                string topFilePermission = string.Empty;
                                accessTokens.TryGetValue(domainName.ToLower(), out topFilePermission);
                                // The share permission of the user decides which mapping entries
                                // apply, checked once per entry. The selection is made by name
                                // rather than by bit masks.
                                foreach (var existingPermission in existingPermissions)
                                {
                                    // For Write, exact mode takes the Modify and Write entries.
                                    // Cumulative mode also takes the CustomRead and WebReadOnly
                                    // entries.
                                    if (String.Equals(topFilePermission, Resources.Messages.Write(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (!this.IsActive)
                                        {
                                            if ((String.Equals(existingPermission.Source, Resources.Messages.Modify(), StringComparison.InvariantCultureIgnoreCase)) || (String.Equals(existingPermission.Source, Resources.Messages.Write(), StringComparison.InvariantCultureIgnoreCase)))
                                            {
                                                fileSystemRightsFinal.AddRange(existingPermission.Destination.Split(new[] { ',' }));
                                            }
                                        }
                                        else
                                        {
                                            if ((String.Equals(existingPermission.Source, Resources.Messages.Modify(), StringComparison.InvariantCultureIgnoreCase)) || (String.Equals(existingPermission.Source, Resources.Messages.Write(), StringComparison.InvariantCultureIgnoreCase)) || (String.Equals(existingPermission.Source, Resources.Messages.CustomRead(), StringComparison.InvariantCultureIgnoreCase)) || (String.Equals(existingPermission.Source, Resources.Messages.WebReadOnly(), StringComparison.InvariantCultureIgnoreCase)))
                                            {
                                                fileSystemRightsFinal.AddRange(existingPermission.Destination.Split(new[] { ',' }));
                                            }
                                        }
                                    }
                                    else if (String.Equals(topFilePermission, Resources.Messages.CustomRead(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (!this.IsActive)
                                        {
                                            if (String.Equals(existingPermission.Source, Resources.Messages.CustomRead(), StringComparison.InvariantCultureIgnoreCase))
                                            {
                                                fileSystemRightsFinal.AddRange(existingPermission.Destination.Split(new[] { ',' }));
                                            }
                                        }
                                        else
                                        {
                                            if ((String.Equals(existingPermission.Source, Resources.Messages.CustomRead(), StringComparison.InvariantCultureIgnoreCase)) || (String.Equals(existingPermission.Source, Resources.Messages.WebReadOnly(), StringComparison.InvariantCultureIgnoreCase)))
                                            {
                                                fileSystemRightsFinal.AddRange(existingPermission.Destination.Split(new[] { ',' }));
                                            }
                                        }
                                    }
                                    else if (String.Equals(topFilePermission, Resources.Messages.WebReadOnly(), StringComparison.InvariantCultureIgnoreCase) && (String.Equals(existingPermission.Source, Resources.Messages.WebReadOnly(), StringComparison.InvariantCultureIgnoreCase)))
                                    {
                                        fileSystemRightsFinal.AddRange(existingPermission.Destination.Split(new[] { ',' }));
                                    }
                                }
                            }
                            if (fileSystemRightsFinal.Count > 0)
                            {
                                // Unlike ApplySharePointPermissions, no message is added to
                                // returnValue for a level name the site lacks. Anything
                                // GetRoleDefinition throws is caught per user.
                                foreach (var fsRight in fileSystemRightsFinal.Distinct().ToList())
                                {
                                    RoleDefinition roleDefinition = siteContext.GetRoleDefinition(fsRight.Trim());
                                    collection.Add(roleDefinition);
                                }
                                rDbcollection.Add(principal, collection);
                            }
                        }
                        else
                        {
                            // A user who fails validation is only logged here; unlike
                            // ApplySharePointPermissions, nothing is appended to returnValue.
                            Log.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.PermissionsClass(), Resources.Messages.NTFSCustomizationWithFile(), Resources.Messages.UserPermissionAssignmentFailed(), destination);
                        }
                    }
                    catch (Exception ex)
                    {
                        Log.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.PermissionsClass(), Resources.Messages.NTFSCustomizationWithFile(), Resources.Messages.PermissionAssignmentFailed(), ex.Message);
                    }
                }
                if (rDbcollection.Count > 0)
                {
                    // isVersioning is always true from here, so an existing item goes through the
                    // Merge or Replace handling.
                    ApplyRoleAssignmentsByLevel(siteContext, listItem, rDbcollection, true, ref returnValue);
                }
                else
                {
                    list.EnableVersioning = this.ResultStream.IsVersioning();
                    list.EnableMinorVersions = this.ResultStream.IsMinorVersioning();
                    list.Update();
                    context.ExecuteQuery();
                }
            }
            catch (Exception ex)
            {
                Log.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.PermissionsClass(), Resources.Messages.NTFSCustomizationWithFile(), ex.Message);
            }
        }

        /// <summary>
        /// Assigns the permissions for list item in SharePoint library.
        /// </summary>
        /// <param name="siteContext">SharePoint site context.</param>
        /// <param name="listItem">SharePoint list Item object.</param>
        /// <param name="rDbcollection">Role definition binding collection.</param>
        /// <param name="isVersioning">Whether the existing permissions of the item are merged or replaced.</param>
        /// <param name="returnValue">Collects errors that occurred while mapping permissions</param>
        private void ApplyRoleAssignmentsByLevel(ISiteContextProvider siteContext, M.ListItem listItem, Dictionary<Principal, RoleDefinitionBindingCollection> rDbcollection, Boolean isVersioning, ref string returnValue)
        {
            try
            {
                // brol turns on the existing-permission handling at item level, together with
                // IsNewItem being false.
                Boolean brol = isVersioning;
                M.List target = listItem.ParentList;
                ClientContext context = (ClientContext)listItem.Context;

                // This writes to the shared ImportSettings.Current. The default option forces Item
                // and Consolidate forces Folder, while other options keep the level already set.
                // The change persists for every later call.
                if (ImportSettings.Current.AssignmentOption == default(AssignmentOption))
                {
                    ImportSettings.Current.AssignmentLevel = LevelofAssignment.Item;
                }
                else if (ImportSettings.Current.AssignmentOption == AssignmentOption.Consolidate)
                {
                    ImportSettings.Current.AssignmentLevel = LevelofAssignment.Folder;
                }

                switch (ImportSettings.Current.AssignmentLevel)
                {
                    case LevelofAssignment.Site:
                        // Passing false, false copies no parent assignments and leaves child
                        // scopes with their own unique permissions. The web then carries only the
                        // bindings added here.
                        listItem.ParentList.ParentWeb.BreakRoleInheritance(false, false);
                        foreach (var item in rDbcollection)
                        {
                            listItem.ParentList.ParentWeb.RoleAssignments.Add(item.Key, item.Value);
                        }
                        listItem.ParentList.ParentWeb.Update();
                        break;
                    case LevelofAssignment.List:
                        // The same break-and-add as the site level, applied to the item's parent
                        // list.
                        listItem.ParentList.BreakRoleInheritance(false, false);
                        foreach (var item in rDbcollection)
                        {
                            listItem.ParentList.RoleAssignments.Add(item.Key, item.Value);
                        }
                        listItem.ParentList.Update();
                        break;
                    case LevelofAssignment.Folder:
                        // Folder level does not use listItem. It breaks inheritance on the item
                        // whose server-relative URL is held in LogFilePath.
                        Microsoft.SharePoint.Client.File itm = context.Web.GetFileByServerRelativeUrl(this.LogFilePath);
                        ListItem listIte = (ListItem)itm.ListItemAllFields;
                        listIte.BreakRoleInheritance(false, false);
                        foreach (var item in rDbcollection)
                        {
                            listIte.RoleAssignments.Add(item.Key, item.Value);
                        }
                        listIte.Update();
                        break;
                    case LevelofAssignment.Item:
                        // The existing-item path is taken for an existing item when brol is set,
                        // or for a split file re-imported as a new version.
                        if ((brol && !this.IsNewItem) || (this.isSplittedFile && this.existingFileSettings == ImportOptions.ExistingFileSettingsOptions.CreateNewVersion))
                        {
                            if (ImportSettings.Current.ExistingPermissionMode == PermissionsExistingOptions.Merge)
                            {
                                // Merge copies the current assignments when breaking inheritance,
                                // so earlier grants stay and the new bindings are added to them.
                                listItem.BreakRoleInheritance(true, false);
                                foreach (var item in rDbcollection)
                                {
                                    listItem.RoleAssignments.Add(item.Key, item.Value);
                                }
                                listItem.Update();
                            }
                            else if (ImportSettings.Current.ExistingPermissionMode == PermissionsExistingOptions.Replace)
                            {
                                // Replace first resets the item to inherit and then breaks without
                                // copying, so only the new bindings remain. Any other mode assigns
                                // nothing, though versioning is still restored below.
                                listItem.ResetRoleInheritance();
                                listItem.BreakRoleInheritance(false, false);
                                foreach (var item in rDbcollection)
                                {
                                    listItem.RoleAssignments.Add(item.Key, item.Value);
                                }
                                listItem.Update();
                            }
                        }
                        else
                        {
                            // A new item breaks inheritance without copying, so it ends with
                            // exactly the bindings built by the caller.
                            listItem.BreakRoleInheritance(false, false);
                            foreach (var item in rDbcollection)
                            {
                                listItem.RoleAssignments.Add(item.Key, item.Value);
                            }
                            listItem.Update();
                        }
                        break;
                    default:
                        break;
                }
                // Versioning is restored on the item's parent list whatever the level. The single
                // ExecuteQuery sends the queued role changes and the versioning update together;
                // if it fails, both are only logged.
                target.EnableVersioning = this.ResultStream.IsVersioning();
                target.EnableMinorVersions = this.ResultStream.IsMinorVersioning();
                target.Update();

                context.ExecuteQuery();
            }
            catch (Exception ex)
            {
                Log.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.PermissionsClass(), Resources.Messages.PermissionsRefresher(), ex.Message);
            }
        }
    }
}
