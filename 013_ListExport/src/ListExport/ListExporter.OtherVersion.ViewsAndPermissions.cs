/*
 * Keeps a per-item status table, picks which list views to export and turns SharePoint permission
 * and sharing data into delimited text for export. UpsertRecord and UpdateStatus write rows keyed
 * by item id, view id and category, and UpdateStatus later overwrites the status column of every
 * row for an item. ExportItem asks GetViewsToExport for the view configurations to use, then calls
 * a seven-argument ExportItem overload once per view, resetting the shared lastRowId and sw writer
 * between views. The permission helpers either list each member with its roles or invert that into
 * each role with its members. Most methods catch their own exceptions, log them and return what
 * they have built so far.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using Microsoft.SharePoint.Client;
using SPBasePermissions = Pelvera.SPListX.Exporting.ProcessManagement.SPBasePermissions;
using SP2003BasePermissions = Pelvera.SPListX.Exporting.ProcessManagement.SP2003BasePermissions;
using SPVersionFamily = Pelvera.SharePoint.Remoting.SPVersionFamily;

namespace ListExport
{
    public partial class ListExporter : ExporterBase, ExportContracts.IExportTask, IExportContext
    {
        /// <summary>
        /// Inserts or updates the ItemStatusTable row for one item, view and category; a new row
        /// gets 1 in the status column, while an existing row keeps its status and only has its
        /// other columns overwritten.
        /// </summary>
        public void UpsertRecord(string itemId, string category, string displayValue, Guid viewId, string filePath)
        {
            DataRow row = null;
            try
            {
                // On an empty table the lookup is skipped and the else branch adds a new row
                // directly.
                if (ItemStatusTable.Rows.Count > 0)
                {
                    // Rows.Find with three values relies on a three-column primary key in the
                    // order item id, view id, category; without a primary key
                    // DataRowCollection.Find throws, which the catch below only logs.
                    row = ItemStatusTable.Rows.Find(new object[] { itemId, viewId, category });
                    if (row == null)
                    {
                        newRow = ItemStatusTable.NewRow();
                        newRow[ExportStrings.bec()] = itemId;
                        newRow[ExportStrings.bed()] = category;
                        newRow[ExportStrings.bee()] = displayValue;
                        newRow[ExportStrings.bef()] = viewId;
                        newRow[ExportStrings.beg()] = filePath;
                        // Only newly added rows are stamped with status 1; UpdateStatus sets this
                        // column afterwards.
                        newRow[ExportStrings.bea()] = 1;
                        ItemStatusTable.Rows.Add(newRow);
                        // AcceptChanges after each write leaves every row in the Unchanged state,
                        // so the table never holds pending changes between calls.
                        ItemStatusTable.AcceptChanges();
                    }
                    else
                    {
                        // The found row is reused, so its item id and status values stay as they
                        // were.
                        newRow = row;
                        newRow[ExportStrings.bed()] = category;
                        newRow[ExportStrings.bee()] = displayValue;
                        newRow[ExportStrings.bef()] = viewId;
                        newRow[ExportStrings.beg()] = filePath;
                        ItemStatusTable.AcceptChanges();
                    }
                }
                else
                {
                    // Same insert as the not-found case above, taken when the table has no rows
                    // yet.
                    newRow = ItemStatusTable.NewRow();
                    newRow[ExportStrings.bec()] = itemId;
                    newRow[ExportStrings.bed()] = category;
                    newRow[ExportStrings.bee()] = displayValue;
                    newRow[ExportStrings.bef()] = viewId;
                    newRow[ExportStrings.beg()] = filePath;
                    newRow[ExportStrings.bea()] = 1;
                    ItemStatusTable.Rows.Add(newRow);
                    ItemStatusTable.AcceptChanges();
                }
            }
            catch (Exception exp)
            {
                // Any failure, such as a missing key or a column type mismatch, is logged and the
                // call returns with the table possibly unchanged.
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ν(), ExportStrings.beh(), exp.Message);
            }
        }

        /// <summary>
        /// Writes versionNumber into the status column of every row whose item id matches, across
        /// all views and categories; with no match or an empty table nothing changes.
        /// </summary>
        public void UpdateStatus(string itemId, int versionNumber)
        {
            DataRow row = null;
            try
            {
                // On an empty table there is nothing to match, so AcceptChanges is not called
                // either.
                if (ItemStatusTable.Rows.Count > 0)
                {
                    // Only the item id is known here, so every row of that item is matched on its
                    // id column, whatever its view and category.
                    foreach (DataRow match in ItemStatusTable.Rows.Cast<DataRow>().Where(r => Convert.ToString(r[ExportStrings.bec()]) == itemId).ToList())
                    {
                        newRow = match;
                        // Each matching row gets the same value: for an item with rows in views A
                        // and B, both rows are set to versionNumber.
                        newRow[ExportStrings.bea()] = versionNumber;
                    }
                    // Committed once after the loop rather than once per row.
                    ItemStatusTable.AcceptChanges();
                }
            }
            catch (Exception exp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ν(), ExportStrings.beb(), exp.Message);
            }
        }

        /// <summary>
        /// Decides whether to export the item once without a view or once per selected view, and
        /// returns the result of the last ExportItem overload call made; if no call is made it
        /// returns false.
        /// </summary>
        private bool ExportItem(string webURL, string listName,
          bool isSiteCollExport, double totalItemsCount, object listOrLibraryInstance,
          string listOrLibraryID, bool isAllVerExport)
        {
            bool isExported = false;
            List<ExportViewOptionConfig> ExportViewOptionConfigColl = new List<ExportViewOptionConfig>();
            try
            {
                // Outside view-only mode, views are used only when metadata comes from a view and
                // the entry is not a folder; every other case exports once with a null view.
                if (!ExportSettings.ViewOptions.IsViewOnly)
                {
                    #region NotViewOnly
                    // View-based metadata uses ViewColumnOptionType to choose views, whereas
                    // view-only mode below uses ViewOptionType.
                    if (ExportSettings.Metadata.MetadataType == Pelvera.SPListX.Exporting.Model.MetadataOptions.ExportMetadataType.View)
                    {
                        if (!_isFolderEntry)
                        {
                            ExportViewOptionConfigColl = GetViewsToExport(ExportSettings.ViewOptions.ViewColumnOptionType, listName);
                        }
                        else
                        {
                            // Folder entries are always exported once with no view, even under
                            // view-based metadata.
                            isExported = ExportItem(webURL, listName, isSiteCollExport, totalItemsCount, listOrLibraryInstance, null, new ExportState(listOrLibraryID));
                        }
                    }
                    else
                    {
                        isExported = ExportItem(webURL, listName, isSiteCollExport, totalItemsCount, listOrLibraryInstance, null, new ExportState(listOrLibraryID));
                    }
                    #endregion
                }
                else if (ExportSettings.ViewOptions.IsViewOnly && ExportSettings.ViewOptions.ViewOptionType != Pelvera.SPListX.Exporting.Model.ViewOptions.ExportViewOption.None)
                {
                    // View-only mode with a view option other than None collects the views here;
                    // if the list comes back empty, nothing is exported and false is returned.
                    ExportViewOptionConfigColl = GetViewsToExport(ExportSettings.ViewOptions.ViewOptionType, listName);
                }
                else
                {
                    // View-only mode with option None falls back to a single export with no view.
                    isExported = ExportItem(webURL, listName, isSiteCollExport, totalItemsCount, listOrLibraryInstance, null, new ExportState(listOrLibraryID));
                }
                // With exactly one view the shared writer and row counter are left as they are,
                // unlike the loop below.
                if (ExportViewOptionConfigColl.Count == 1)
                {
                    int viewCount = 0;
                    ExportViewOptionConfig viewItem = ExportViewOptionConfigColl[0];
                    // An all-versions export passes no view number; otherwise the view is
                    // numbered, and with one view that number is always 1.
                    if (isAllVerExport)
                    {
                        isExported = ExportItem(webURL, listName, isSiteCollExport, totalItemsCount, listOrLibraryInstance, viewItem, new ExportState(listOrLibraryID));
                    }
                    else
                    {
                        isExported = ExportItem(webURL, listName, isSiteCollExport, totalItemsCount, listOrLibraryInstance, viewItem, new ExportState(++viewCount, listOrLibraryID));
                    }
                }
                else if (ExportViewOptionConfigColl.Count > 1)
                {
                    // viewCount numbers the views from 1 in list order, so with three views the
                    // calls get 1, 2 and 3.
                    int viewCount = 0;
                    foreach (ExportViewOptionConfig viewItem in ExportViewOptionConfigColl)
                    {
                        //set the row count as zero for a view & close the opened file handler
                        //so that it can be incremented for a view & create a new file.
                        lastRowId = 0;
                        // Closes a writer left over from earlier work before the view starts its
                        // own file.
                        if (sw != null)
                        {
                            sw.Close();
                            sw = null;
                        }
                        if (isAllVerExport)
                        {
                            isExported = ExportItem(webURL, listName, isSiteCollExport, totalItemsCount, listOrLibraryInstance, viewItem, new ExportState(listOrLibraryID));
                        }
                        else
                        {
                            // ++viewCount runs before the call, so the first view is numbered 1,
                            // not 0.
                            isExported = ExportItem(webURL, listName, isSiteCollExport, totalItemsCount, listOrLibraryInstance, viewItem, new ExportState(++viewCount, listOrLibraryID));
                        }
                        // Closing after each view as well keeps one view's rows from going into
                        // the next view's file.
                        if (sw != null)
                        {
                            sw.Close();
                            sw = null;
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.ν(), ExportStrings.bdz(), exp.Message);
            }
            // In the multi-view loop this is only the result of the last view; earlier results are
            // overwritten.
            return isExported;
        }

        /// <summary>
        /// Builds the view configurations for the chosen option; options other than default, all or
        /// selected views return an empty list.
        /// </summary>
        private List<ExportViewOptionConfig> GetViewsToExport(Pelvera.SPListX.Exporting.Model.ViewOptions.ExportViewOption viewOption, string listOrLibraryID)
        {
            List<ExportViewOptionConfig> viewCollection = new List<ExportViewOptionConfig>();
            try
            {
                switch (viewOption)
                {
                    case Pelvera.SPListX.Exporting.Model.ViewOptions.ExportViewOption.ExportDefaultView:
                        // Adds whatever GetDefaultView returns, so the list has exactly one entry
                        // in this case.
                        viewCollection.Add(ExportConfig.GetViewConfigurations().GetDefaultView());
                        break;
                    // All non-hidden views are taken, in the order the configuration returns them.
                    case Pelvera.SPListX.Exporting.Model.ViewOptions.ExportViewOption.ExportAllViews:
                        foreach (ExportViewOptionConfig viewItem in ExportConfig.GetViewConfigurations())
                        {
                            if (!viewItem.IsHidden())
                                viewCollection.Add(viewItem);
                        }
                        break;
                    // Selected views are matched by display name, ignoring case; names given in
                    // the settings that match no visible view are reported as a status record
                    // instead of being exported.
                    case Pelvera.SPListX.Exporting.Model.ViewOptions.ExportViewOption.ExportSelectedViews:
                        string columnsToExport = string.Empty;
                        List<string> existingView = new List<string>();
                        foreach (ExportViewOptionConfig viewItem in ExportConfig.GetViewConfigurations())
                        {
                            if (!viewItem.IsHidden())
                            {
                                existingView.Add(viewItem.ViewDisplayName());
                                List<string> viewNames = ExportSettings.ViewOptions.ViewNames;
                                foreach (string viewName in viewNames)
                                {
                                    // Each match adds the view again, so a name listed twice in
                                    // ViewNames makes that view export twice.
                                    if (String.Equals(viewItem.ViewDisplayName(), viewName, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        viewCollection.Add(viewItem);
                                    }
                                }
                            }
                        }

                        // Only non-hidden view names are passed as existing, so a name that
                        // matches a hidden view also counts as missing.
                        List<string> invalidViewname = ExceptViewNames(existingView, ExportSettings.ViewOptions.ViewNames);

                        StringBuilder invalidviewstringBuilder = new System.Text.StringBuilder();

                        // Builds the summary message only when at least one requested name is
                        // missing; it ends up in FileSuffix.
                        if (invalidViewname.Count > 0)
                        {
                            columnsToExport = ExportStrings.bdv();
                            foreach (string item in invalidViewname)
                            {
                                invalidviewstringBuilder.Append(item + ExportStrings.aee());
                            }
                            // TrimEnd(',') removes any trailing commas left after the last missing
                            // name.
                            columnsToExport = columnsToExport + ExportStrings.ahe() + invalidviewstringBuilder.ToString().TrimEnd(',') + ExportStrings.ahe();
                            columnsToExport += ExportStrings.bdw();

                            this.FileSuffix = columnsToExport;
                        }

                        // The status-record steps below run whenever FileSuffix is non-empty at
                        // this point and clear it afterwards.
                        if (!string.IsNullOrEmpty(this.FileSuffix))
                        {
                            // The joined missing-name text, still with its trailing separator,
                            // becomes both the folder part and the table name of the record.
                            FolderTobeExported = Path.Combine(listOrLibraryID, invalidviewstringBuilder.ToString());
                            XmlTblName = invalidviewstringBuilder.ToString();
                            IsValidSiteReadAccess = 0;
                            CurrentListTitle = ExportConfig.GetTitle();
                            ListRootUrl = ExportConfig.GetTitle();
                            ItemStatusCode = 1;
                            StatusMessage = this.FileSuffix;
                            // These assignments set the shared state that WriteCompletedItem and
                            // AddOrUpdateItem read, so they must come before those two calls.
                            StatusDescription = ExportStrings.bdx() + ExportConfig.GetTitle() + ExportStrings.ahe();
                            WriteCompletedItem();
                            StatusMessage = this.FileSuffix;
                            // All four numeric arguments are zero because no item data is written
                            // for missing views.
                            AddOrUpdateItem(ListRootUrl, FolderTobeExported, 0d, 0d, 0d, 0d);
                            // Cleared so that later checks of FileSuffix start empty.
                            this.FileSuffix = string.Empty;
                        }
                        break;
                }
            }
            catch (Exception exp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bdy(), exp.Message);
            }
            // On an exception the views gathered up to that point are still returned.
            return viewCollection;
        }

        /// <summary>
        /// Another name for FileSuffix; reading or writing it touches the same value.
        /// </summary>
        public string ViewSummary { get => FileSuffix; set => FileSuffix = value; }

        /// <summary>
        /// Returns all the dont existing view in the site or library.so that dont export those.
        /// </summary>
        /// <param name="realViewName">View names in List</param>
        /// <param name="inputViewName">View names in Input file Selected.</param>
        private List<string> ExceptViewNames(List<string> realViewName, List<string> inputViewName)
        {
            // Collects input names with no case-insensitive, trimmed match in realViewName; the
            // list holds the missing names despite its variable name.
            List<string> validViewName = new List<string>();
            try
            {
                foreach (string item in inputViewName)
                {
                    bool isExported = false;
                    foreach (String viewname in realViewName)
                    {
                        // Both sides are trimmed, so " Sales " and "sales" count as the same view.
                        if (string.Equals(viewname.Trim(), item.Trim(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            isExported = true;
                        }
                    }

                    // An input name seen in neither list is kept; for real names [A, B] and input
                    // [b, C], the result is [C].
                    if (!isExported)
                    {
                        validViewName.Add(item);
                    }
                }
            }
            catch (Exception exp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bdu(), exp.Message);
            }
            return validViewName;
        }

        /// <summary>
        /// Removes every character that Path.GetInvalidFileNameChars reports for the current
        /// platform; on Windows "a:b?.txt" becomes "ab.txt".
        /// </summary>
        public static string SanitizeFileName3(string filename)
        {
            string newName = string.Empty;
            try
            {
                StringBuilder sb = new StringBuilder(filename);
                // Each invalid character is removed everywhere it occurs in the name, not just the
                // first time.
                foreach (var invalidchar in Path.GetInvalidFileNameChars())
                {
                    sb.Replace(invalidchar.ToString(), "");
                }
                newName = sb.ToString();
            }
            catch (Exception exp)
            {
                // On failure the method returns an empty string rather than the input name.
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bdt(), exp.Message);
            }
            return newName;
        }

        /// <summary>
        /// Inverts role assignments into one entry per permission level that lists every member
        /// holding it; for A with Read and Edit and B with Read, Read lists A and B while Edit
        /// lists only A.
        /// </summary>
        private string SummarizeRoleAssignments(RoleAssignmentCollection roleCollection)
        {
            Dictionary<string, List<string>> userRolesDictionary = new Dictionary<string, List<string>>();
            List<string> permissionNames = new List<string>();
            string roles = string.Empty;
            string finalPermission = string.Empty;
            try
            {
                // Loops over the collection as given, so its role assignments, members and role
                // definition bindings must already be loaded.
                foreach (RoleAssignment roleAssignment in roleCollection)
                {
                    List<string> roleNames = new List<string>();
                    foreach (RoleDefinition permLevel in roleAssignment.RoleDefinitionBindings)
                    {
                        if (!permissionNames.Contains(permLevel.Name))
                        {
                            permissionNames.Add(permLevel.Name);
                        }
                        roleNames.Add(permLevel.Name);
                    }
                    // Login names are dictionary keys, so a second assignment for the same login
                    // throws; the exception is caught below and the method returns an empty
                    // string.
                    userRolesDictionary.Add(roleAssignment.Member.LoginName, roleNames);
                }
                // permissionNames keeps the order in which levels were first met, and the output
                // follows that order.
                foreach (string permName in permissionNames)
                {
                    foreach (KeyValuePair<string, List<string>> roleSpace in userRolesDictionary)
                    {
                        if (roleSpace.Value.Contains(permName))
                        {
                            roles = string.Format(ExportStrings.bcw(), roles, roleSpace.Key);
                        }
                    }
                    // The member list for this level is added with its leading comma trimmed, then
                    // roles is reset so the next level starts empty.
                    finalPermission = string.Format(ExportStrings.bcx(), finalPermission, permName, roles.TrimStart(','));
                    roles = string.Empty;
                }
            }
            catch (Exception exp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bcy(), exp.Message);
            }
            finally
            {
                //Resetting the permissionNames variable
                userRolesDictionary.Clear();
                permissionNames.Clear();
            }
            // Only trailing semicolons are trimmed from the joined entries.
            return finalPermission.TrimEnd(';');
        }

        /// <summary>
        /// Lists each role assignment as its member name followed by the names of its permission
        /// levels, one entry per assignment.
        /// </summary>
        private string FormatRoleAssignments(RoleAssignmentCollection roleCollection)
        {
            StringBuilder permissionString = new StringBuilder();
            try
            {
                foreach (RoleAssignment roleAssignment in roleCollection)
                {
                    // The login name is formatted first and then cut after the first separator, so
                    // only the text after that separator is kept.
                    string userName = string.Format(ExportStrings.bcz(), roleAssignment.Member.LoginName);
                    if (userName.Contains(ExportStrings.bau()))
                    {
                        // Example: if the separator sits at index 5, the name kept starts at index
                        // 6.
                        userName = userName.Substring(userName.IndexOf(ExportStrings.bau()) + 1);
                    }
                    string roles = string.Empty;
                    foreach (RoleDefinition permLevel in roleAssignment.RoleDefinitionBindings)
                    {
                        // Levels are appended in binding order, and the trailing comma is trimmed
                        // when the entry is written.
                        roles = string.Format(ExportStrings.bda(), roles, permLevel.Name);
                    }
                    permissionString.AppendFormat(ExportStrings.bdb(), userName, roles.TrimEnd(','));
                }
            }
            catch (Exception exp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bcy(), exp.Message);
            }
            return permissionString.ToString().TrimEnd(';');
        }

        /// <summary>
        /// Splits a flag value into its member names and joins the DescriptionAttribute text of
        /// each one found on the chosen permission enum type.
        /// </summary>
        private string GetPermissionDescriptions(SPBasePermissions role, bool isSharepoint2003)
        {
            string typeName = string.Empty;
            // A combined flag value gives names separated by ", ", hence the Trim on each piece.
            foreach (string roleKey in role.ToString().Split(','))
            {
                try
                {
                    // This first lookup is always replaced by one of the branches below.
                    MemberInfo minfo = typeof(SPBasePermissions).GetMember(roleKey.Trim()).FirstOrDefault();

                    // In the SharePoint 2003 version family names are looked up on
                    // SPBasePermissions; otherwise they are looked up on SP2003BasePermissions.
                    if (ExportLicense.GetSPVersion().GetVersionFamily() == SPVersionFamily.SharePoint2003)
                    {
                        minfo = typeof(SPBasePermissions).GetMember(roleKey.Trim()).FirstOrDefault();
                    }
                    else
                    {
                        // When isSharepoint2003 is false, one name (compared lowercased) is
                        // skipped entirely by setting minfo to null.
                        if (!isSharepoint2003)
                        {
                            if (roleKey.Trim().ToLower() == ExportStrings.bdf())
                                minfo = null;
                            else
                                minfo = typeof(SP2003BasePermissions).GetMember(roleKey.Trim()).FirstOrDefault();
                        }
                        else
                        {
                            minfo = typeof(SP2003BasePermissions).GetMember(roleKey.Trim()).FirstOrDefault();
                        }
                    }

                    // Names not found on the chosen type give null and add nothing to the result.
                    if (minfo != null)
                    {
                        var permissionName = minfo.GetCustomAttributes(typeof(DescriptionAttribute), false);
                        if (String.IsNullOrEmpty(typeName))
                        {
                            // The first description starts the result, and later ones are joined
                            // to it by the bdg format.
                            typeName = ((DescriptionAttribute)permissionName[0]).Description;
                        }
                        else
                        {
                            typeName = string.Format(ExportStrings.bdg(), typeName, ((DescriptionAttribute)permissionName[0]).Description);
                        }
                    }

                }
                catch (Exception exp)
                {
                    // Each name has its own try, so a member without a DescriptionAttribute is
                    // logged and skipped while the other names are still processed.
                    Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bdh(), roleKey, exp.Message);
                }
            }
            // Returns an empty string when no name produced a description.
            return typeName;
        }

        /// <summary>
        /// Writes one entry per shared user with the user's permission description, skipping the
        /// user name that equals bde.
        /// </summary>
        private string FormatPermissionEntries(PermissionCollection permissions, bool isSharepoint2003)
        {
            StringBuilder permission = new StringBuilder();
            try
            {
                foreach (IGroupMember sharedUser in permissions)
                {
                    string userName = string.Format(ExportStrings.bcz(), sharedUser.GetName());
                    if (userName.Contains(ExportStrings.bau()))
                    {
                        userName = userName.Substring(userName.IndexOf(ExportStrings.bau()) + 1);
                    }
                    string roles = string.Empty;
                    string roleType = string.Empty;
                    // The check runs on the name after formatting and cutting at the separator.
                    if (userName != ExportStrings.bde())
                    {
                        // One permission value is written as its raw text instead of being parsed
                        // as flags.
                        if (sharedUser.GetPermissions().ToString() == ExportStrings.bdd())
                        {
                            roleType = sharedUser.GetPermissions().ToString();
                        }
                        else
                        {
                            // Enum.Parse with ignoreCase accepts a comma-separated flag string;
                            // text that does not parse throws, ending the loop, and the entries
                            // built so far are returned.
                            SPBasePermissions role = (SPBasePermissions)(Enum.Parse(typeof(SPBasePermissions), sharedUser.GetPermissions().ToString(), true));
                            roleType = GetPermissionDescriptions(role, isSharepoint2003);
                        }
                        // Each user has a single role text here, so roles holds one item before
                        // its trailing comma is trimmed.
                        roles = string.Format(ExportStrings.bda(), roles, roleType);
                        permission.AppendFormat(ExportStrings.bdb(), userName, roles.TrimEnd(','));
                    }
                }
            }
            catch (Exception exp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bcy(), exp.Message);
            }
            return permission.ToString().TrimEnd(';');
        }

        /// <summary>
        /// Builds one entry per member name containing that member's permission description,
        /// skipping the name equal to bdc.
        /// </summary>
        private string SummarizePermissions(PermissionCollection permissions, bool isSharepoint2003)
        {
            Dictionary<string, string> userRolesDictionary = new Dictionary<string, string>();
            List<string> permissionNames = new List<string>();
            string roles = string.Empty;
            string finalPermission = string.Empty;
            try
            {
                // The inner pass over the whole collection runs once for each member, but after
                // the first pass every name is already present, so the later passes add nothing.
                foreach (IGroupMember roleSpace in permissions)
                {
                    foreach (IGroupMember perms in permissions)
                    {
                        if (!permissionNames.Contains(perms.GetName()))
                        {
                            permissionNames.Add(perms.GetName());
                        }
                    }
                    // Member names are dictionary keys; a repeated name throws, so nothing is
                    // written and an empty string is returned.
                    userRolesDictionary.Add(roleSpace.GetName(), roleSpace.GetPermissions().ToString());
                }
                foreach (string permName in permissionNames)
                {
                    if (permName != ExportStrings.bdc())
                    {
                        foreach (KeyValuePair<string, string> roleSpace in userRolesDictionary)
                        {
                            string typeName = string.Empty;
                            // Names are compared whole, so each member picks up only its own
                            // permissions.
                            if (roleSpace.Key == permName)
                            {
                                // As in FormatPermissionEntries, this one value is kept as text
                                // rather than parsed.
                                if (roleSpace.Value == ExportStrings.bdd())
                                {
                                    typeName = roleSpace.Value;
                                }
                                else
                                {
                                    // A value that does not parse throws here, and entries for the
                                    // remaining names are lost.
                                    SPBasePermissions role = (SPBasePermissions)(Enum.Parse(typeof(SPBasePermissions), roleSpace.Value, true));
                                    typeName = GetPermissionDescriptions(role, isSharepoint2003);
                                }
                                roles = string.Format(ExportStrings.bcw(), roles, typeName);
                            }
                        }
                        // Unlike the other summaries, the roles text comes before the name in the
                        // format arguments.
                        finalPermission = string.Format(ExportStrings.bcx(), finalPermission, roles.TrimStart(','), permName);
                        roles = string.Empty;
                    }
                }
            }
            catch (Exception exp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bcy(), exp.Message);
            }
            finally
            {
                //Resetting the permissionNames variable
                userRolesDictionary.Clear();
                permissionNames.Clear();
            }
            return finalPermission.TrimEnd(';');
        }

        /// <summary>
        /// Writes one entry per role assignment and then one per group, each listing the names of
        /// its members.
        /// </summary>
        private string FormatPermissionLists(List<IRoleAssignment> roleAssignments, List<IGroupInfo> groups)
        {
            StringBuilder permission = new StringBuilder();
            try
            {
                // Role assignments come first, so their entries always come before any group entry
                // in the output.
                foreach (IRoleAssignment item in roleAssignments)
                {
                    string userName = string.Format(ExportStrings.bcz(), item.GetLoginName());
                    if (userName.Contains(ExportStrings.bau()))
                    {
                        userName = userName.Substring(userName.IndexOf(ExportStrings.bau()) + 1);
                    }
                    string roles = string.Empty;

                    foreach (IGroupMember items in item.GetMembers())
                    {
                        roles = string.Format(ExportStrings.bda(), roles, items.GetName());
                    }
                    permission.AppendFormat(ExportStrings.bdb(), userName, roles.TrimEnd(','));
                }
                // Group names are cut at the first separator the same way as login names.
                foreach (IGroupInfo group in groups)
                {
                    string groupName = string.Format(ExportStrings.bcz(), group.GetName());
                    if (groupName.Contains(ExportStrings.bau()))
                    {
                        groupName = groupName.Substring(groupName.IndexOf(ExportStrings.bau()) + 1);
                    }
                    string roles = string.Empty;

                    foreach (IGroupMember items in group.GetMembers())
                    {
                        roles = string.Format(ExportStrings.bda(), roles, items.GetName());
                    }
                    permission.AppendFormat(ExportStrings.bdb(), groupName, roles.TrimEnd(','));
                }
            }
            catch (Exception exp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bcy(), exp.Message);
            }
            return permission.ToString().TrimEnd(';');
        }

        /// <summary>
        /// Inverts role assignments and groups together into one entry per member name that lists
        /// every login or group containing it.
        /// </summary>
        private string SummarizeGroupedPermissions(List<IRoleAssignment> permissionCollection, List<IGroupInfo> groups)
        {
            Dictionary<string, List<string>> userRolesDictionary = new Dictionary<string, List<string>>();
            List<string> permissionNames = new List<string>();
            string roles = string.Empty;
            string finalPermission = string.Empty;
            try
            {
                foreach (IRoleAssignment roleAssignment in permissionCollection)
                {
                    List<string> roleNames = new List<string>();
                    foreach (IGroupMember permLevel in roleAssignment.GetMembers())
                    {
                        if (!permissionNames.Contains(permLevel.GetName()))
                        {
                            permissionNames.Add(permLevel.GetName());
                        }
                        roleNames.Add(permLevel.GetName());
                    }
                    // Login names and group names share one dictionary, so a group named the same
                    // as a login throws on Add and the method returns an empty string.
                    userRolesDictionary.Add(roleAssignment.GetLoginName(), roleNames);
                }
                // Group members add to the same permissionNames list, so a name found in both
                // sources appears once, listing owners from both.
                foreach (IGroupInfo group in groups)
                {
                    List<string> roleNames = new List<string>();
                    foreach (IGroupMember permLevel in group.GetMembers())
                    {
                        if (!permissionNames.Contains(permLevel.GetName()))
                        {
                            permissionNames.Add(permLevel.GetName());
                        }
                        roleNames.Add(permLevel.GetName());
                    }
                    userRolesDictionary.Add(group.GetName(), roleNames);
                }
                // Names are output in first-seen order: role assignment members first, then names
                // found only in groups.
                foreach (string permName in permissionNames)
                {
                    foreach (KeyValuePair<string, List<string>> roleSpace in userRolesDictionary)
                    {
                        if (roleSpace.Value.Contains(permName))
                        {
                            roles = string.Format(ExportStrings.bcw(), roles, roleSpace.Key);
                        }
                    }
                    finalPermission = string.Format(ExportStrings.bcx(), finalPermission, permName, roles.TrimStart(','));
                    roles = string.Empty;
                }
            }
            catch (Exception exp)
            {
                Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bcy(), exp.Message);
            }
            finally
            {
                //Resetting the permissionNames variable
                userRolesDictionary.Clear();
                permissionNames.Clear();
            }
            return finalPermission.TrimEnd(';');
        }

        /// <summary>
        /// Returns a map from sharing link kind to URL for one list item, or an empty map when link
        /// fetching is off or the query fails.
        /// </summary>
        private Dictionary<string, string> GetSharingLinks(DocumentEntry entry, int itemID)
        {
            Dictionary<string, string> shareUsersLink = new Dictionary<string, string>();
            if (ExportSettings.Metadata.FetchLinksInformation)
            {
                try
                {
                    // The client context is created for the entry's current site URL and disposed
                    // when the block ends.
                    using (ClientContext clientApp = entry.AccessSite().RequestManager.CreateClientContext(entry.AccessSite().GetCurrentSiteUrl()))
                    {
                        ListItem Item = clientApp.Web.Lists.GetById(entry.GetListId()).GetItemById(itemID);

                        clientApp.Load(Item);

                        // The first round trip loads the list item before its sharing information
                        // is requested.
                        clientApp.ExecuteQuery();

                        // The sharing information object is only a client-side proxy until the
                        // next ExecuteQuery fills it.
                        ObjectSharingInformation objSharingInformation = ObjectSharingInformation.GetObjectSharingInformation(clientApp, Item, false, true, false, true, true, true, true);

                        clientApp.Load(objSharingInformation);

                        // SharingLinks can be read only after this second round trip.
                        clientApp.ExecuteQuery();

                        IEnumerable<SharingLinkInfo> SharingLinks = objSharingInformation.SharingLinks;
                        // Logs how many links were returned before walking them.
                        Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bct(), SharingLinks.Count());
                        foreach (SharingLinkInfo item in SharingLinks)
                        {
                            Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bct(), item.LinkKind.ToString(), item.Url != null ? item.Url : ExportStrings.bcu());
                            // Keys are link kinds, so only the first link of each kind is kept
                            // and the rest of the links are still read. A missing URL is stored
                            // as an empty string.
                            if (!shareUsersLink.ContainsKey(item.LinkKind.ToString()))
                                shareUsersLink.Add(item.LinkKind.ToString(), item.Url == null ? "" : item.Url);
                        }
                    }
                }
                catch (Exception exp)
                {
                    // Failures are logged with the entry title and item id, and an empty or partly
                    // filled map is returned.
                    Logging.ExportLogger.GetLogger().WriteToLog(ExportStrings.bba(), ExportStrings.bcv(), entry.GetTitle(), itemID, exp.Message);
                }
            }
            // The map is empty whenever FetchLinksInformation is false, without contacting the
            // server.
            return shareUsersLink;
        }
    }
}
