/*
 * Applies mapped user permissions to imported files and folders through the SharePoint client
 * object model, and holds the user and administrator checks those assignments depend on.
 * ApplyItemPermissions and ApplyMappedUserPermissions each turn versioning off on the target list
 * and walk a list of user mappings. They resolve each destination name through IsKnownUser and
 * then ResolvePrincipal, turn the source permission into role definition names using the
 * predefined permission mappings, and collect one binding collection per principal.
 * ApplyRoleAssignments writes those bindings at the level the options choose and then restores the
 * library's versioning settings. Lookup results are cached in instance hash sets that persist
 * across calls. HasManagePermissions and IsSiteAdmin are separate checks against the destination
 * library.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Xml;
using Microsoft.SharePoint.Client;
using System.Linq.Expressions;
using System.Security.AccessControl;
using System.Linq;
using Pelvera.Dockit.Importing.UserGroupManagement;
using Pelvera.DocKIT.Controls;
using Pelvera.Windows.Application.Logging;
using Export.Data;
using RemoteObjects;
namespace App.Importing
{
    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
    {
        /// <summary>
        /// Takes the source permission as file-system rights and writes per-user problems into
        /// _error as text, while exceptions only go to the error log, so the caller never sees an
        /// exception from here. The source must be exactly a ContentFile or a ContentItem. Any
        /// other runtime type leaves spContext null, so the first use of it throws and the outer
        /// catch logs the message before anything on the server has changed.
        /// </summary>
        private void ApplyItemPermissions(CallbackContracts.DocumentItem SourceDetails, string strPermissionString, List<MappingUsers> MappingUsers, ref string _error)
        {
            try
            {
                bool isGetFileByURL = false;
                ContentFile SharePointFile = null;
                ContentItem SharePointFolder = null;
                ListTarget SharePointWeb = null;
                Web oWeb = null;
                string rURL = string.Empty;
                List oList = null;
                File oFile = null;
                ClientContext spContext = null;
                List<MappingPermissions> MappingPermissions = null;
                MappingPermissions = new List<MappingPermissions>();
                Dictionary<Principal, RoleDefinitionBindingCollection> CollectionUserRoles = null;
                CollectionUserRoles = new Dictionary<Principal, RoleDefinitionBindingCollection>();
                // Exact type comparison: an instance of a type derived from ContentFile or
                // ContentItem matches neither branch.
                if (typeof(ContentFile) == SourceDetails.GetType())
                {
                    SharePointFile = SourceDetails as ContentFile;
                    rURL = SharePointFile.GetUrl();
                    // The client context comes from the site's request manager for the site URL,
                    // and every change below is queued on this context.
                    spContext = SharePointFile.SharePointSite().RequestManager.GetRequestClientContext(SharePointFile.SharePointSite().GetUrl());
                    SharePointWeb = SharePointFile.SharePointSite();
                }
                else if (typeof(ContentItem) == SourceDetails.GetType())
                {
                    SharePointFolder = SourceDetails as ContentItem;
                    rURL = SharePointFolder.RelativeUrl;
                    spContext = SharePointFolder.SharePointSite().RequestManager.GetRequestClientContext(SharePointFolder.SharePointSite().GetUrl());
                    // Only the ContentItem path sets this flag. ApplyRoleAssignments receives it
                    // as its merge flag, so only folder items can reach its Merge or Replace
                    // handling at item level.
                    isGetFileByURL = true;
                    SharePointWeb = SharePointFolder.SharePointSite();
                }
                oWeb = spContext.Web;
                // These are client-side proxies and nothing is fetched yet. The ExecuteQuery below
                // sends the item load together with the versioning change in one round trip.
                oFile = oWeb.GetFileByServerRelativeUrl(rURL);
                ListItem oListItem = oFile.ListItemAllFields;
                oList = oListItem.ParentList;
                spContext.Load(oListItem);
                // Versioning is turned off so that permission changes do not create new versions.
                // ApplyRoleAssignments restores it when at least one user gets bindings.
                // Otherwise it is restored after the mapping loop.
                oList.EnableVersioning = false;
                oList.Update();
                spContext.ExecuteQuery();
                // The predefined mappings are used only when the list is non-empty. Otherwise
                // MappingPermissions stays empty, no user can gain a role name,
                // CollectionUserRoles stays empty, and only the versioning restore in the else
                // branch runs.
                if (predefinedMappingPermissions != null && predefinedMappingPermissions.Count > 0)
                {
                    MappingPermissions = predefinedMappingPermissions;
                }
                foreach (MappingUsers oMapping in MappingUsers)
                {
                    try
                    {

                        string sKey = string.Empty;
                        string sValue = string.Empty;
                        string sitem = string.Empty;
                        List<string> MappedRoleBindingTypes = null;
                        MappedRoleBindingTypes = new List<string>();
                        // The lowered source name is the key for m_hashWindowsUsers and the
                        // fallback input for the rights lookup.
                        sValue = oMapping.Source.ToLower(System.Globalization.CultureInfo.CurrentCulture);
                        // The trimmed destination name is used for every user lookup and in every
                        // message appended to _error.
                        sitem = oMapping.Destination.Trim();
                        // A fresh binding collection is created for each mapping, so bindings
                        // never leak from one user to the next.
                        RoleDefinitionBindingCollection UserRoleBindingCollection = new RoleDefinitionBindingCollection(spContext);
                        if (IsKnownUser(SharePointWeb, sitem))
                        {
                            Principal mUser;
                            // ResolvePrincipal can still reject a known user when the
                            // administrator check is enabled in the options.
                            bool isValidUser = ResolvePrincipal(SharePointWeb, sitem, out mUser);
                            if (isValidUser)
                            {
                                // When the source name is in the map, the mapped key is passed
                                // with the flag set to true. Otherwise the lowered name itself is
                                // passed with false. A miss leaves sKey null, which IsNullOrEmpty
                                // covers.
                                m_hashWindowsUsers.TryGetValue(sValue, out sKey);
                                FileSystemRights source;
                                if (string.IsNullOrEmpty(sKey))
                                    source = PermissionsMapper.GetFileSystemRights(sValue, strPermissionString, false);
                                else
                                    source = PermissionsMapper.GetFileSystemRights(sKey, strPermissionString, true);
                                foreach (MappingPermissions permissions in MappingPermissions)
                                {
                                    string str3 = string.Empty;
                                    try
                                    {
                                        str3 = permissions.Source.Trim();
                                        // A mapping whose source is the user role is parsed as the
                                        // reader role, because the user role name is not a
                                        // FileSystemRights name.
                                        if (string.Equals(str3, ImportMessages.UserRole(), StringComparison.InvariantCultureIgnoreCase))
                                            str3 = ImportMessages.ReaderRole();
                                        // Parsing ignores case. A source that FileSystemRights
                                        // does not define throws, and the catch below skips only
                                        // that one mapping.
                                        FileSystemRights rights2 = (FileSystemRights)Enum.Parse(typeof(FileSystemRights), str3, true);
                                        if (m_predefinedMappingExistingPermission)
                                        {
                                            // With existing-permission mapping on, every mapping
                                            // whose rights flags are all held by the source rights
                                            // applies. For example, a source of FullControl also
                                            // collects the Read and Modify mappings. Otherwise
                                            // only an exact match counts. The comparison is
                                            // on the flags, not on their numeric values.
                                            if ((source & rights2) == rights2)
                                                MappedRoleBindingTypes.AddRange(permissions.Destination.Split(','));
                                        }
                                        else if (source == rights2)
                                            MappedRoleBindingTypes.AddRange(permissions.Destination.Split(','));
                                    }
                                    catch (Exception exc1)
                                    {
                                        // Logs the user and the failing mapping, then carries on
                                        // with the next mapping for the same user.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                                            ImportMessages.SetPermissionsMappingSource()
                                            , new object[] { sitem, permissions, exc1.Message });
                                    }
                                }
                                // A user who gained no role names is left out entirely and no text
                                // is added to _error. A user whose names all fail to resolve is
                                // still added, with an empty binding collection.
                                if (MappedRoleBindingTypes.Count > 0)
                                {
                                    // Distinct stops a role that comes from several mappings from
                                    // being bound twice. Names are trimmed because Split(',') keeps
                                    // spaces.
                                    foreach (string item in MappedRoleBindingTypes.Select(r => r.Trim()).Distinct().ToList())
                                    {
                                        RoleDefinition oRoleDefinition = null;
                                        // Unknown role names are reported in _error and skipped,
                                        // while the other names for the same user are still bound.
                                        if (SharePointWeb.TryGetRoleDefinition(item, ref oRoleDefinition))
                                        {
                                            UserRoleBindingCollection.Add(oRoleDefinition);
                                        }
                                        else
                                        {
                                            _error += ImportMessages.RoleDefinitionMissingPrefix() + item + ImportMessages.RoleDefinitionMissingMiddle() + sitem + ImportMessages.RoleDefinitionMissingSuffix();
                                        }
                                    }

                                    // Dictionary.Add throws if this principal key is already
                                    // present. The per-mapping catch then logs it and that
                                    // mapping's bindings are dropped.
                                    CollectionUserRoles.Add(mUser, UserRoleBindingCollection);
                                }
                            }
                            else
                            {
                                // This message is the same one used for a user who is not known at
                                // all, so _error does not tell the two cases apart.
                                _error += ImportMessages.UserNotFoundPrefix() + sitem + ImportMessages.UserNotFoundSuffix();
                            }


                        }
                        else
                        {
                            _error += ImportMessages.UserNotFoundPrefix() + sitem + ImportMessages.UserNotFoundSuffix();
                        }
                    }
                    catch (Exception exc)
                    {
                        // A failure for one mapping is logged with that mapping, and the loop
                        // continues with the rest.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                                            ImportMessages.SetPermissionsSource()
                                            , new object[] { ImportMessages.PermissionMappingFailed(), oMapping, exc.Message });
                    }
                }
                if (CollectionUserRoles.Count > 0)
                {
                    // ApplyRoleAssignments restores versioning itself and runs the final
                    // ExecuteQuery.
                    ApplyRoleAssignments(SharePointWeb, oListItem, CollectionUserRoles, isGetFileByURL, ref _error);
                }
                else
                {
                    // Versioning and minor versions are set from the destination library's
                    // settings, not from whatever the list had before this method turned them off.
                    oList.EnableVersioning = objDestinationLibrary.IsVersioningEnabled();
                    oList.EnableMinorVersions = objDestinationLibrary.IsMinorVersionsEnabled();
                    oList.Update();
                    spContext.ExecuteQuery();
                }

            }
            catch (Exception exc)
            {
                // Exceptions are logged and not rethrown. _error keeps whatever was appended
                // before the failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                                            ImportMessages.SetPermissionsSource(), exc.Message);
            }

        }

        /// <summary>
        /// A folder variant of ApplyItemPermissions. The source permission here is a role type name
        /// looked up in MSPUsers by lowered source name, not a file-system rights value. Unknown
        /// users go only to the error log. The error parameter is used only to pass on to
        /// ApplyRoleAssignments, which is always called with the merge flag set.
        /// </summary>
        private void ApplyMappedUserPermissions(ContentItem sourceFile, string strPermissionString, List<MappingUsers> MSPmapping, Dictionary<string, string> MSPUsers, ref string error)
        {
            try
            {
                ListTarget SharePointWeb = null;
                Web oWeb = null;
                string rURL = string.Empty;
                List oList = null;
                File oFile = null;
                ClientContext spContext = null;
                List<MappingPermissions> MappingPermissions = null;
                MappingPermissions = new List<MappingPermissions>();
                Dictionary<Principal, RoleDefinitionBindingCollection> CollectionUserRoles = null;
                CollectionUserRoles = new Dictionary<Principal, RoleDefinitionBindingCollection>();
                rURL = sourceFile.RelativeUrl;
                // Uses the same request-manager context and server-relative URL lookup as
                // ApplyItemPermissions, so the folder is treated as a file URL.
                spContext = sourceFile.SharePointSite().RequestManager.GetRequestClientContext(sourceFile.SharePointSite().GetUrl());
                SharePointWeb = sourceFile.SharePointSite();
                oWeb = spContext.Web;
                oFile = oWeb.GetFileByServerRelativeUrl(rURL);
                ListItem oListItem = oFile.ListItemAllFields;
                oList = oListItem.ParentList;
                spContext.Load(oListItem);
                // Versioning is turned off before any permission change. Both outcomes of the
                // mapping loop below restore it from the destination library.
                oList.EnableVersioning = false;
                oList.Update();
                spContext.ExecuteQuery();
                if (predefinedMappingPermissions != null && predefinedMappingPermissions.Count > 0)
                {
                    MappingPermissions = predefinedMappingPermissions;
                }

                foreach (MappingUsers oMapping in MSPmapping)
                {

                    try
                    {


                        string sValue = string.Empty;
                        string sitem = string.Empty;
                        List<string> MappedRoleBindingTypes = null;
                        MappedRoleBindingTypes = new List<string>();
                        sValue = oMapping.Source.ToLower(System.Globalization.CultureInfo.CurrentCulture);
                        sitem = oMapping.Destination.Trim();
                        RoleDefinitionBindingCollection UserRoleBindingCollection = new RoleDefinitionBindingCollection(spContext);
                        Principal mUser;
                        // The && short-circuits, so ResolvePrincipal (and with it the
                        // administrator check) runs only for names IsKnownUser accepts. mUser is
                        // used only when both calls succeed.
                        if (IsKnownUser(SharePointWeb, sitem) && ResolvePrincipal(SharePointWeb, sitem, out mUser))
                        {
                            // MSPUsers keys must be lowercase to match. A source name missing from
                            // MSPUsers gains no role names, so that user is skipped without any
                            // message.
                            if (MSPUsers.ContainsKey(sValue.ToLower()))
                            {
                                string mappingType = string.Empty;
                                MSPUsers.TryGetValue(sValue.ToLower(), out mappingType);
                                foreach (MappingPermissions permissions in MappingPermissions)
                                {

                                    // User type: without existing-permission mapping, only reader
                                    // and user mappings apply. With it, contributor and
                                    // administrator mappings apply as well. For example, with
                                    // mappings Reader to "Read" and Contributor to "Edit" and the
                                    // flag on, a user-type source collects both "Read" and "Edit".
                                    if (string.Equals(mappingType, ImportMessages.UserRole(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (!m_predefinedMappingExistingPermission)
                                        {
                                            if (string.Equals(permissions.Source, ImportMessages.ReaderRole(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(permissions.Source, ImportMessages.UserRole(), StringComparison.InvariantCultureIgnoreCase))
                                                MappedRoleBindingTypes.AddRange(permissions.Destination.Split(','));
                                        }
                                        else if (string.Equals(permissions.Source, ImportMessages.ReaderRole(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(permissions.Source, ImportMessages.UserRole(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(permissions.Source, ImportMessages.ContributorRole(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(permissions.Source, ImportMessages.AdministratorRole(), StringComparison.InvariantCultureIgnoreCase))
                                            MappedRoleBindingTypes.AddRange(permissions.Destination.Split(','));
                                    }
                                    else if (string.Equals(mappingType, ImportMessages.ContributorRole(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // Contributor type: only contributor mappings apply when
                                        // the flag is off, and administrator mappings are added
                                        // when it is on.
                                        if (!m_predefinedMappingExistingPermission)
                                        {
                                            if (string.Equals(permissions.Source, ImportMessages.ContributorRole(), StringComparison.InvariantCultureIgnoreCase))
                                                MappedRoleBindingTypes.AddRange(permissions.Destination.Split(','));
                                        }
                                        else if (string.Equals(permissions.Source, ImportMessages.ContributorRole(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(permissions.Source, ImportMessages.AdministratorRole(), StringComparison.InvariantCultureIgnoreCase))
                                            MappedRoleBindingTypes.AddRange(permissions.Destination.Split(','));
                                    }
                                    else if (string.Equals(mappingType, ImportMessages.AdministratorRole(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        // Administrator type takes only administrator mappings
                                        // whatever the flag is. Any other type gains nothing.
                                        if (string.Equals(permissions.Source, ImportMessages.AdministratorRole(), StringComparison.InvariantCultureIgnoreCase))
                                            MappedRoleBindingTypes.AddRange(permissions.Destination.Split(','));
                                    }


                                }
                            }
                            if (MappedRoleBindingTypes.Count > 0)
                            {
                                // Distinct compares the untrimmed names, and trimming happens only
                                // in the lookup. So " Edit" and "Edit" both pass Distinct and
                                // resolve to the same role.
                                foreach (string item in MappedRoleBindingTypes.Distinct().ToList())
                                {
                                    RoleDefinition oRoleDefinition = null;
                                    // Unlike ApplyItemPermissions, nothing checks the lookup here.
                                    // An exception from it or from Add goes to the per-mapping
                                    // catch, and that user gets no bindings.
                                    oRoleDefinition = SharePointWeb.GetRoleDefinition(item.Trim());
                                    UserRoleBindingCollection.Add(oRoleDefinition);
                                }
                                CollectionUserRoles.Add(mUser, UserRoleBindingCollection);
                            }

                        }
                        else
                        {
                            // A user that cannot be resolved is only logged, and nothing is added
                            // to the error text.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                                ImportMessages.SetFolderPermissionsSource()
                                , new object[] { ImportMessages.PermissionMappingFailed(), sitem });
                        }
                    }
                    catch (Exception exc)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                                            ImportMessages.SetFolderPermissionsSource()
                                            , new object[] { ImportMessages.FolderPermissionMappingFailed(), exc.Message });
                    }
                }
                if (CollectionUserRoles.Count > 0)
                {
                    // The merge flag is always true on this path, so item-level Merge or Replace
                    // applies whenever the item is not new.
                    ApplyRoleAssignments(SharePointWeb, oListItem, CollectionUserRoles, true, ref error);
                }
                else
                {
                    oList.EnableVersioning = objDestinationLibrary.IsVersioningEnabled();
                    oList.EnableMinorVersions = objDestinationLibrary.IsMinorVersionsEnabled();
                    oList.Update();
                    spContext.ExecuteQuery();
                }

            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                                            ImportMessages.SetFolderPermissionsSource(), exc.Message);
            }


        }
        /// <summary>
        /// Each level breaks inheritance on its object (web, list, folder item or item) and adds the
        /// assignments to that object.
        /// </summary>
        private void ApplyRoleAssignments(ListTarget SharepointSite, ListItem objListItem, Dictionary<Principal, RoleDefinitionBindingCollection> CollectionUserRoles, bool isGetFileByURl, ref string _error)
        {

            // Every change is queued on the item's context and sent in the single ExecuteQuery at
            // the end. A server failure therefore drops the whole batch, including the versioning
            // restore, and is only logged. _error is never written in this method.
            try
            {
                // True for folder items from ApplyItemPermissions and for every call from
                // ApplyMappedUserPermissions.
                bool MergeWithExisting = isGetFileByURl;
                List ItemParentList = objListItem.ParentList;
                ClientContext spContext = (ClientContext)objListItem.Context;
                // The assignment option overrides the level on the shared options object:
                // InitialSetting forces item level and Consolidate forces folder level. The value
                // written back stays for later calls and for other readers of the options, while
                // any other assignment option keeps the configured level.
                if (FormatSource.Options.PermissionAssignmentOption == Pelvera.DocKIT.AssignmentOption.InitialSetting)
                {
                    FormatSource.Options.PermissionExtractOptions = Pelvera.DocKIT.LevelofAssignment.Item;
                }
                else if (FormatSource.Options.PermissionAssignmentOption == Pelvera.DocKIT.AssignmentOption.Consolidate)
                {
                    FormatSource.Options.PermissionExtractOptions = Pelvera.DocKIT.LevelofAssignment.Folder;
                }
                switch (FormatSource.Options.PermissionExtractOptions)
                {
                    // BreakRoleInheritance(false, false) does not copy the inherited assignments
                    // and leaves uniquely secured children as they are, so the web keeps only the
                    // assignments added here.
                    case Pelvera.DocKIT.LevelofAssignment.Site:
                        //Site level permissions.
                        objListItem.ParentList.ParentWeb.BreakRoleInheritance(false, false);
                        foreach (var item in CollectionUserRoles)
                        {
                            objListItem.ParentList.ParentWeb.RoleAssignments.Add(item.Key, item.Value);
                        }
                        objListItem.ParentList.ParentWeb.Update();
                        break;
                    // Same handling as site level, but on the item's parent list.
                    case Pelvera.DocKIT.LevelofAssignment.List:
                        //List level permissions.
                        objListItem.ParentList.BreakRoleInheritance(false, false);
                        foreach (var item in CollectionUserRoles)
                        {
                            objListItem.ParentList.RoleAssignments.Add(item.Key, item.Value);
                        }
                        objListItem.ParentList.Update();
                        break;
                    // The target is resolved from the class's RelativeUrl member, not from the
                    // item that was passed in. The assignments land on whatever RelativeUrl names,
                    // while versioning is still restored on the passed item's list.
                    case Pelvera.DocKIT.LevelofAssignment.Folder:
                        File oFile = spContext.Web.GetFileByServerRelativeUrl(RelativeUrl);
                        ListItem oListItem = oFile.ListItemAllFields;
                        oListItem.BreakRoleInheritance(false, false);
                        foreach (var item in CollectionUserRoles)
                        {
                            oListItem.RoleAssignments.Add(item.Key, item.Value);
                        }
                        oListItem.Update();
                        break;
                    case Pelvera.DocKIT.LevelofAssignment.Item:
                        // Merge or Replace applies to a folder item that is not new, or when the
                        // destination folder exists and existing files get a new version. In every
                        // other case the item gets fresh unique permissions with only the mapped
                        // assignments.
                        if ((MergeWithExisting && !m_isNewItem) || (DestinationFolderExist && m_existingFileSetting == BufferingSettings.ExistingFileSettingsOptions.CreateNewVersion))
                        {
                            // Merge copies the current assignments when breaking inheritance (the
                            // first argument is true) and then adds the mapped ones. For example,
                            // an item inherited by a group keeps that group and gains the mapped
                            // users.
                            if (FormatSource.Options.AssignmentOptions == Pelvera.DocKIT.PermissionsExistingOptions.Merge)
                            {
                                objListItem.BreakRoleInheritance(true, false);
                                foreach (var item in CollectionUserRoles)
                                {
                                    objListItem.RoleAssignments.Add(item.Key, item.Value);
                                }
                                objListItem.Update();

                            }
                            else if (FormatSource.Options.AssignmentOptions == Pelvera.DocKIT.PermissionsExistingOptions.Replace)
                            {
                                // Replace first resets to inherited permissions, then breaks
                                // without copying, so only the mapped assignments remain. If the
                                // assignment option is neither Merge nor Replace, the item is left
                                // unchanged.
                                objListItem.ResetRoleInheritance();
                                objListItem.BreakRoleInheritance(false, false);
                                foreach (var item in CollectionUserRoles)
                                {
                                    objListItem.RoleAssignments.Add(item.Key, item.Value);
                                }
                                objListItem.Update();
                            }


                        }
                        else
                        {
                            objListItem.BreakRoleInheritance(false, false);
                            foreach (var item in CollectionUserRoles)
                            {
                                objListItem.RoleAssignments.Add(item.Key, item.Value);
                            }
                            objListItem.Update();
                        }
                        break;
                    // Any other level assigns nothing, but the versioning restore below still
                    // runs.
                    default:
                        break;
                }
                // Versioning is restored from the destination library's settings on every level
                // path, including the default one, whenever this point is reached.
                ItemParentList.EnableVersioning = objDestinationLibrary.IsVersioningEnabled();
                ItemParentList.EnableMinorVersions = objDestinationLibrary.IsMinorVersionsEnabled();
                ItemParentList.Update();
                spContext.ExecuteQuery();
            }
            catch (Exception _exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                    ImportMessages.SetItemPermissionsSource(), _exception.Message);
            }

        }

        /// <summary>
        /// Returns true whenever the site returns a user record, even if its id string does not
        /// parse. In that case groupID stays -1. Exceptions are logged and give false with -1.
        /// ResolvePrincipal uses the id as a site group id.
        /// </summary>
        private bool TryResolveUserId(string userIDUserName, ListTarget site, out int groupID)
        {
            bool isValid = false;
            int _objid = -1;
            try
            {
                UserRecord RoleAssignmentUserInfo = site.GetWebUser(userIDUserName);
                if (RoleAssignmentUserInfo != null)
                {
                    int.TryParse(RoleAssignmentUserInfo.GetId(), out _objid);
                    isValid = true;
                }
            }
            catch (Exception _exception)
            {

                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                    ImportMessages.ResolveUserIdSource(), _exception.Message);
                isValid = false;
            }


            groupID = _objid;
            return isValid;
        }


        /// <summary>
        /// Valid and invalid names are cached in two instance hash sets, and the valid set is
        /// checked first. A name is logged only once, when it first joins the invalid set. A lookup
        /// that throws is logged but not cached, so that name is queried again on the next call.
        /// </summary>
        private bool IsKnownUser(ListTarget site, string userName)
        {
            bool isValid = false;
            try
            {
                string userID = ImportMessages.EmptyUserId();
                string _displayname = string.Empty;
                if (m_hashValidUsersPermissions.Contains(userName))
                {
                    return true;
                }
                if (m_hashInvalidUsersPermissions.Contains(userName))
                {
                    return false;
                }
                // The lookup is by user name. Both the empty and the unassigned sentinel ids count
                // as not found.
                userID = site.GetUserID(userName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.USER_NAME, ref _displayname);
                if (userID != ImportMessages.EmptyUserId() && userID != ImportMessages.UnassignedUserId())
                {
                    if (!m_hashValidUsersPermissions.Contains(userName))
                    {
                        m_hashValidUsersPermissions.Add(userName);
                    }
                    isValid = true;
                }
                else
                {
                    if (!m_hashInvalidUsersPermissions.Contains(userName))
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                            ImportMessages.IsValidUserSource(), new object[] { ImportMessages.UserNotFoundOrInactive(), userName });
                        m_hashInvalidUsersPermissions.Add(userName);
                    }
                    isValid = false;
                }
            }
            catch (Exception _Excp)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                            ImportMessages.IsValidUserSource(), _Excp.Message);
                isValid = false;
            }


            return isValid;
        }

        /// <summary>
        /// Finds a principal for the name: a site group by the id TryResolveUserId returned, or
        /// otherwise the user through EnsureUser. The principal is only queued for loading here.
        /// When the administrator check is None, the method returns true without running a query,
        /// so every name that reaches it counts as valid.
        /// </summary>
        private bool ResolvePrincipal(ListTarget SharepointSite, string userName, out Principal oPrinciple)
        {

            bool isValid = true;

            int groupID = -1;
            ClientContext spSiteContext = SharepointSite.GetClientContext();
            if (TryResolveUserId(userName, SharepointSite, out groupID))
            {
                oPrinciple = spSiteContext.Web.SiteGroups.GetById(groupID);

            }
            else
            {
                oPrinciple = spSiteContext.Web.EnsureUser(userName);
            }
            spSiteContext.Load(oPrinciple);
            // The administrator check is cached per name in its own pair of hash sets, separate
            // from the IsKnownUser sets. It tests the principal's own role assignment on the root
            // web first and falls back to the groups it belongs to.
            if (FormatSource.Options.AdministratorCheck != Pelvera.DocKIT.AdministratorCheckOption.None)
            {
                if (m_hashValidUsersIsAdministrator.Contains(userName))
                {
                    return true;
                }
                if (m_hashInvalidUsersIsAdmistrator.Contains(userName))
                {
                    return false;
                }
                RoleDefinitionBindingCollection RoleDefinitionBindingCollection = null;
                Site ParentSite = spSiteContext.Site;
                try
                {
                    // Any failure of this query sets isValid to false and leads on to the group
                    // search below.
                    RoleAssignment oRoleAssigment = ParentSite.RootWeb.RoleAssignments.GetByPrincipal(oPrinciple);
                    RoleDefinitionBindingCollection = oRoleAssigment.RoleDefinitionBindings;
                    spSiteContext.Load(RoleDefinitionBindingCollection);
                    spSiteContext.ExecuteQuery();
                    if (RoleDefinitionBindingCollection != null)
                        isValid = IsLimitedAccessOnly(RoleDefinitionBindingCollection, oPrinciple.LoginName);
                    else
                        isValid = false;
                }
                catch (Exception _exception)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                        ImportMessages.IsAdministratorSource(),
                        new object[] { ImportMessages.IsAdministratorCheck()
                        ,ImportMessages.IsAdministratorError() ,_exception.Message });
                    isValid = false;
                }

                if (!isValid)
                {
                    //Find the user in Group of the given web.
                    try
                    {
                        // Loads every site group of the root web. oPrinciple is loaded again in
                        // the same query so its Id is available for the membership lookups.
                        GroupCollection GroupCollection = ParentSite.RootWeb.SiteGroups;
                        spSiteContext.Load(oPrinciple);
                        spSiteContext.Load(GroupCollection);
                        spSiteContext.ExecuteQuery();
                        foreach (Group item in GroupCollection)
                        {
                            try
                            {
                                // A membership lookup and the group's root-web role assignment are
                                // queued for each group. Any exception while querying a group is
                                // swallowed and the next group is tried. The search stops at the
                                // first group whose bindings pass IsLimitedAccessOnly.
                                item.Users.GetById(oPrinciple.Id);
                                Principal oPrinciple1 = ParentSite.RootWeb.SiteGroups.GetById(item.Id);
                                RoleAssignment oRoleAssigment = ParentSite.RootWeb.RoleAssignments.GetByPrincipal(oPrinciple1);
                                RoleDefinitionBindingCollection = oRoleAssigment.RoleDefinitionBindings;
                                spSiteContext.Load(RoleDefinitionBindingCollection);
                                spSiteContext.ExecuteQuery();
                                if (RoleDefinitionBindingCollection != null)
                                    isValid = IsLimitedAccessOnly(RoleDefinitionBindingCollection, item.Title);
                                else
                                    isValid = false;
                                if (isValid) break;

                            }
                            catch { }
                        }
                    }
                    catch (Exception _exception)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                       ImportMessages.IsAdministratorSource(), _exception.Message);
                        isValid = false;
                    }
                }
                // The outcome is cached for the name, and a rejected name is logged only the first
                // time it is rejected.
                if (isValid)
                {
                    if (!m_hashValidUsersIsAdministrator.Contains(userName))
                    {
                        m_hashValidUsersIsAdministrator.Add(userName);
                    }
                }
                else
                {
                    if (!m_hashInvalidUsersIsAdmistrator.Contains(userName))
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                            ImportMessages.IsAdministratorSource(), new object[] { ImportMessages.UserNotFoundOrInactive(), userName });
                        m_hashInvalidUsersIsAdmistrator.Add(userName);
                    }
                }
            }
            return isValid;
        }
        /// <summary>
        /// Decides from the binding count and ids alone, and userName is not used. More than one
        /// binding gives true whatever the bindings are, and none gives false. A single binding
        /// gives false only when its Id equals LimitedAccessRoleDefinitionId. For example, [that
        /// id, another] gives true, [that id] gives false, and [another] gives true. Exceptions are
        /// logged and give false.
        /// </summary>
        private bool IsLimitedAccessOnly(RoleDefinitionBindingCollection RoleDefinitionBindingCollection, string userName)
        {
            const int LimitedAccessRoleDefinitionId = 1073741825;

            bool isValid = true;
            try
            {
                if (RoleDefinitionBindingCollection.Count > 1)
                {
                    isValid = true;
                    return isValid;
                }
                else if (RoleDefinitionBindingCollection.Count == 0)
                {
                    isValid = false;
                    return isValid;
                }
                // This loop runs only with exactly one binding, so the last assignment is the
                // result.
                foreach (RoleDefinition binding in RoleDefinitionBindingCollection)
                {
                    if (binding.Id == LimitedAccessRoleDefinitionId)
                    {
                        isValid = false;
                    }
                    else
                    {
                        isValid = true;
                    }
                }
            }
            catch (Exception _exception)
            {

                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                    ImportMessages.AdministratorGroupSource(), _exception.Message);
                isValid = false;
            }
            return isValid;
        }

        /// <summary>
        /// Checks whether the current identity of the request context holds ManageLists on the
        /// destination list. Servers below BUILD_VERSION_2010 are only logged and give false, as do
        /// exceptions.
        /// </summary>
        private bool HasManagePermissions()
        {
            bool isValid = false;
            ClientContext objSiteContext;
            List objDestinationActiveList;
            try
            {
                if (objDestinationLibrary.SharePointSite().RequestManager.GetVersion() >= VersionManagement.BUILD_VERSION_2010)
                {
                    objSiteContext = objDestinationLibrary.SharePointSite().RequestManager.GetRequestClientContext(objDestinationLibrary.SharePointSite().GetUrl());
                    objDestinationActiveList = objSiteContext.Web.Lists.GetById(objDestinationLibrary.GetId());
                    // The lambda limits the load to EffectiveBasePermissions, so only that
                    // property is fetched.
                    objSiteContext.Load(objDestinationActiveList, (list) => list.EffectiveBasePermissions);
                    objSiteContext.ExecuteQuery();
                    if (objDestinationActiveList.EffectiveBasePermissions.Has(PermissionKind.ManageLists))
                    {
                        isValid = true;
                    }
                    else
                    {
                        isValid = false;
                    }
                }
                else
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                        ImportMessages.ManagePermissionsSource(),
                        ImportMessages.ManagePermissionsUnavailable());
                }
            }
            catch (Exception _excp)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                    ImportMessages.ManagePermissionsSource(),
                    _excp.Message);
                isValid = false;
            }
            return isValid;
        }

        /// <summary>
        /// Asks the user-group web service at the site URL plus the service path for the site's
        /// users. It returns true as soon as a user node whose email or login name matches UsrName
        /// (ignoring case) has a group attribute equal to the tool group name. A null
        /// objDestinationLibrary, an empty response or no match gives false.
        /// </summary>
        private bool IsSiteAdmin(string UsrName)
        {
            UserGroup objUserGroup;
            System.Xml.XmlNode GroupCollectionNode;
            System.Xml.XmlElement GroupCollectionElement;
            bool isValid;
            try
            {
                objUserGroup = null;
                GroupCollectionNode = null;
                GroupCollectionElement = null;
                if (objDestinationLibrary != null)
                {
                    objUserGroup = new Pelvera.Dockit.Importing.UserGroupManagement.UserGroup();
                    objUserGroup.Url = objDestinationLibrary.SharePointSite().GetUrl()
                       + ImportMessages.UserGroupServicePath();
                    // The proxy uses the site's network credentials, and the request manager
                    // prepares it for the site URL before the call.
                    objUserGroup.Credentials = objDestinationLibrary.SharePointSite().RequestManager.GetNetworkCredentials();
                    objDestinationLibrary.SharePointSite().RequestManager.ReplayRequestIdentityHeader(objUserGroup, objDestinationLibrary.SharePointSite().GetUrl());
                    GroupCollectionNode = objUserGroup.GetUserCollectionFromSite();
                    if (GroupCollectionNode != null && GroupCollectionNode.HasChildNodes)
                    {
                        GroupCollectionElement =
                            GroupCollectionNode
                            [ImportMessages.UsersElement()];
                        if (GroupCollectionElement != null)
                        {
                            foreach (XmlNode _node
                            in GroupCollectionElement)
                            {
                                try
                                {
                                    // The attribute indexer yields null for a missing attribute,
                                    // so reading Value throws. The inner catch logs that and moves
                                    // on to the next node.
                                    if (String.Equals(_node.Attributes[ImportMessages.EmailAttribute()].Value,
                                       UsrName,
                                       StringComparison.InvariantCultureIgnoreCase)
                                       || String.Equals(_node.Attributes[ImportMessages.LoginNameAttribute()].Value,
                                       UsrName,
                                       StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (String.Equals
                                            (_node.Attributes[ImportMessages.GroupAttribute()].Value,
                                            ImportMessages.ToolGroupName(),
                                            StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            return true;
                                        }
                                    }
                                }
                                catch (Exception Excpreading
                                    )
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                                        ImportMessages.IsUserInGroupSource(), Excpreading.Message);
                                }
                            }
                        }
                    }
                }
                isValid = false;
            }
            catch (Exception Excp)
            {
                // Failure of the service call or of the response parsing is logged and gives
                // false.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.BulkImportOperations(),
                    ImportMessages.IsUserInGroupSource(), Excp.Message);
                isValid = false;
            }
            return isValid;
        }
    }
}
