/*
 * Copies one exported item, and its chosen older versions, into a target list, and holds the
 * lookup and settings helpers that the copy relies on. ProcessItem drives the work: it resets and
 * fills the shared status fields (sStatus, sErrorMessage, sVersion and the rest), calls
 * init_migration_log and update_log_header, and asks checkwhethercanimport whether the item may be
 * imported. It then copies the selected versions and the current version through
 * ProceedCopyingItem, and finally records the item and releases sTargetItem. ImportItemContent
 * reads the content stream of a file or file version and hands it to ImportItem, while the Find*
 * and ResolveColumnValue helpers pick source columns, target columns and column values by
 * case-insensitive name matching. Most methods catch their own exceptions, log them through
 * ErrorLog and leave a shared field at a default instead of throwing, so callers must check fields
 * such as sTargetList, sSourceColumnName or sColumnValue after each call.
 */
namespace Pelvera.XPlica.Exporting.ProcessManagement {
    using r61hVZ = Pelvera.Office.SharePoint.Remoting;
    using System;
    using System.Data;
    using System.IO;
    using System.Security.Permissions;

    /// <summary>
    /// This class contains logic to do actual core migration.
    /// </summary>
    public partial class TaskRunnerCore : Pelvera.XPlica.Exporting.ProcessManagement.TaskRunnerBase, __neb8e40d572004dcfc5f37f2a.C0mct {
        /// <summary>
        /// Copies one exported item into s_root_dest. s_out_dest starts as s_root_dest and may be
        /// replaced through ref by checkwhethercanimport or ProceedCopyingItem. The three local
        /// flags steer the finally block: is_error makes it call errortraced, and
        /// is_folder_import_error decides whether the item is reported as failed or added to the
        /// imported items.
        /// </summary>
        void ProcessItem(r61hVZ.LibraryFolder s_source, r61hVZ.ExportItem s_list, r61hVZ.LibraryFolder s_root_dest, bool iscurrent, double total, out r61hVZ.LibraryFolder s_out_dest) {
            bool result = false;
            bool is_error = false;
            bool is_folder_import_error = false;
            // Default output folder; it stays s_root_dest unless a call below passes back another
            // folder through ref.
            s_out_dest = s_root_dest;
            try {
                // These two shared fields are set before iscurrent is tested, so they change even
                // when nothing is copied.
                sParentItem = s_source.__nb7c9d79620dbd86c3bd4a5e1();
                sFolderPath = s_source.BYp5WZ();
                InitializeItem(s_list);
                // When iscurrent is false the method only sets result to true; the finally block
                // still adds the item to the imported items, because is_folder_import_error is
                // false, and still updates the log header.
                if (iscurrent) {
                    // Every status field is reset before init_migration_log and update_log_header
                    // run, so no value left by the previously processed item remains in these
                    // shared fields when those calls run.
                    sItemType = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.yvCvqZ;
                    sSourcePath = s_source.GetFullUrl();
                    sFDL = s_source.__nd8854e557838932bfe799d76().GetFullUrl();
                    sSourceName = s_source.BYp5WZ();
                    sSLCL = s_out_dest.GetFullUrl();
                    sSLFDL = s_out_dest.__nd8854e557838932bfe799d76().GetFullUrl();
                    sSLFP = s_out_dest.BYp5WZ();
                    sStatus = 0;
                    sErrorMessage = "";
                    sDescription = "";
                    sStatusText = "";
                    sMigrationLogID = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyLdZ;
                    sVersion = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyLdZ;
                    sStartConversionTime = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyLdZ;
                    sLogTime = System.DateTime.Now;
                    init_migration_log();
                    update_log_header();
                    // checkwhethercanimport may replace s_out_dest. When it returns false nothing
                    // is copied, is_folder_import_error stays false, and the finally block still
                    // adds the item to the imported items.
                    if (checkwhethercanimport(s_source, s_root_dest, total, ref s_out_dest)) {
                        try {
                            // The item is marked as failing up front. Only a ProceedCopyingItem
                            // call that returns without throwing clears the flag, so an exception,
                            // a stop request or a filter that skips every version leaves the item
                            // flagged.
                            is_folder_import_error = true;
                            s_list.RpBinZ();
                            // Counted once per item, after the import check passed, whatever the
                            // number of versions copied.
                            totalitemscount++;
                            // From here the log context describes the item itself rather than its
                            // folder, with s_root_dest as the destination.
                            sItemType = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.yvCvqZ;
                            sSourcePath = s_list.GetFullUrl();
                            sFDL = s_list.__nd8854e557838932bfe799d76().GetFullUrl();
                            sSourceName = FindParentItem(s_list);
                            sSLCL = s_root_dest.GetFullUrl();
                            sSLFDL = s_root_dest.__nd8854e557838932bfe799d76().GetFullUrl();
                            sStatus = 0;
                            sErrorMessage = "";
                            sDescription = "";
                            sStatusText = "";
                            sMigrationLogID = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyLdZ;
                            sVersion = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyLdZ;
                            sStartConversionTime = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyLdZ;
                            sLogTime = System.DateTime.Now;
                            // Older versions are walked only when the settings ask for more than
                            // the latest version and the source web's server family is 1 or
                            // higher; otherwise only the current version below is copied.
                            if (sMigrationSettings.FileOptions.VersionType != Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LatestVersion && s_list.GetList().GetWeb().GetObjectVersion().GetServerFamily() >= 1) {
                                // The version collection is disposed when the loop ends, including
                                // when it stops early on break.
                                using (r61hVZ.pFFjOZ versions = s_list.SLiTX()) {
                                    // startindex drives the LastNVersions window. With 10 versions
                                    // and VersionNRange 3 it starts at 10 - 3 + 1 = 8 and is
                                    // decremented before each version is checked, so
                                    // haspreviousversion receives 7, 6, 5 and so on. For other
                                    // version types it stays at the version count.
                                    int startindex = versions.Count;
                                    if (sMigrationSettings.FileOptions.VersionType == Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LastNVersions) {
                                        startindex = startindex - sMigrationSettings.FileOptions.VersionNRange;
                                        startindex = startindex + 1;
                                    }
                                    foreach (r61hVZ.ExportItemVersion version in versions) {
                                        try {
                                            // A stop or suspend request ends the version loop; the
                                            // current-version step below applies the same two
                                            // checks again.
                                            if (!CanProceed) {
                                                break;
                                            }
                                            if (forcesuspendreqqueted) {
                                                break;
                                            }
                                            // The shared fields are reset for each version, so a
                                            // message or version number set for one version does
                                            // not carry over into the next iteration.
                                            sStatus = 0;
                                            sErrorMessage = "";
                                            sDescription = "";
                                            sStatusText = "";
                                            sMigrationLogID = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyLdZ;
                                            sVersion = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyLdZ;
                                            sStartConversionTime = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyLdZ;
                                            sLogTime = System.DateTime.Now;
                                            sIsMajorVersion = false;
                                            sIsCurrentVersion = false;
                                            is_error = false;
                                            if (sMigrationSettings.FileOptions.VersionType == Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LastNVersions) {
                                                startindex = startindex - 1;
                                            }
                                            // With PreviousVersions every version in the
                                            // collection is copied. For any other version type
                                            // haspreviousversion decides, given the current
                                            // startindex, the version number and the version's
                                            // creation time.
                                            if (sMigrationSettings.FileOptions.VersionType == Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.PreviousVersions || haspreviousversion(startindex, version.GetObjectId(), version.GetCreated())) {
                                                // The version number and the log id replace the
                                                // defaults set above just before the copy.
                                                sVersion = version.GetObjectId().ToString();
                                                sMigrationLogID = currentimportingitemid.ToString();
                                                totalprevversions++;
                                                // processedprogress grows by currentimportingitemid
                                                // for each version copied, not by one.
                                                processedprogress += currentimportingitemid;
                                                // The source list, the item's list properties and
                                                // this version's properties are passed to
                                                // AddToIgnoreList before the version is copied.
                                                AddToIgnoreList(sSourceList, s_list.GetListItemProperties(), version.GetItemProperties());
                                                // ProceedCopyingItem may replace sTargetItem and
                                                // s_out_dest. Its return clears
                                                // is_folder_import_error, and result keeps the
                                                // outcome of the latest copy only.
                                                result = ProceedCopyingItem(s_root_dest, version, ref sTargetItem, ref s_out_dest);
                                                is_folder_import_error = false;
                                            }
                                        } catch (Exception e) {
                                            is_error = true;
                                            ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyXdZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqzadZ, e.Message);
                                        }
                                        finally {
                                            if (is_error) {
                                                errortraced();
                                            }
                                        }
                                    }
                                }
                            }
                            // The fields are reset again after the version loop, so values from
                            // the last version copied do not reach the current-version step.
                            sStatus = 0;
                            sErrorMessage = "";
                            sDescription = "";
                            sStatusText = "";
                            sMigrationLogID = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyLdZ;
                            sVersion = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyLdZ;
                            sStartConversionTime = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyLdZ;
                            sLogTime = System.DateTime.Now;
                            sIsMajorVersion = false;
                            sIsCurrentVersion = false;
                            is_error = false;
                            // The current version number comes from the item itself and overrides
                            // the default set just above.
                            sVersion = s_list.GetObjectVersion().ToString();
                            // For LatestVersion, PreviousVersions and LastNVersions the current
                            // version is always a candidate. For any other version type
                            // haspreviousversion decides, called with -1 in place of a startindex
                            // and with the item's modification time.
                            if (sMigrationSettings.FileOptions.VersionType == Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LatestVersion || sMigrationSettings.FileOptions.VersionType == Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.PreviousVersions || sMigrationSettings.FileOptions.VersionType == Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LastNVersions || haspreviousversion(-1, s_list.GetObjectVersion(), s_list.GetTimeModified())) {
                                try {
                                    // Checked again because the version loop may have stopped on a
                                    // request; when either check blocks, nothing is copied and the
                                    // item stays flagged as a folder import error.
                                    if (CanProceed && !forcesuspendreqqueted) {
                                        // As in the loop, a copy adds currentimportingitemid to
                                        // processedprogress.
                                        processedprogress += currentimportingitemid;
                                        // sIsCurrentVersion is true only on this path; the resets
                                        // above always set it to false.
                                        sIsCurrentVersion = true;
                                        AddToIgnoreList(sSourceList, s_list.GetListItemProperties(), s_list.GetItemProperties());
                                        result = ProceedCopyingItem(s_root_dest, s_list, ref sTargetItem, ref s_out_dest);
                                        is_folder_import_error = false;
                                        // Attachments are handled only after a successful copy and
                                        // only when the target list's type value is not 1, the
                                        // value ImportItemContent tests before importing through
                                        // the document-library path.
                                        if (result && sTargetList.__n44743630dc4ac83e8f128480() != 1) {
                                            HandleAttachmentsIfAny(s_list);
                                        }
                                    }
                                } catch (Exception e) {
                                    is_error = true;
                                    ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyXdZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqycdZ, e.Message);
                                }
                            }
                        } catch (Exception e) {
                            result = false;
                            is_error = true;
                            sStatus = -7;
                            sErrorMessage = e.Message;
                            sStatusText = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqywdZ;
                            ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyXdZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwbdZ, e.Message);
                        }
                    }
                } else {
                    result = true;
                }
            } catch (Exception e) {
                result = false;
                is_error = true;
                sStatus = -7;
                sErrorMessage = e.Message;
                sStatusText = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyvdZ;
                ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyXdZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwbdZ, e.Message);
            }
            finally {
                // An item whose copy never completed counts as an error only while CanProceed is
                // true, so a stop request does not turn an unfinished item into an error.
                if (is_folder_import_error && CanProceed) {
                    is_error = true;
                    sStatusText = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyXdZ;
                }
                // Items whose copy completed, and items skipped because iscurrent was false or the
                // import check failed, are added to sImportedItemsList with their URL and
                // sLogTime.
                if (!is_folder_import_error) {
                    __neb8e40d572004dcfc5f37f2a.__nb572e6d50f507556cf64d7e2.__n7de03e01a18803236d03966f();
                    AddImportedItems(s_list.GetFullUrl(), sLogTime, sImportedItemsList);
                }
                if (is_error) {
                    errortraced();
                }
                // The log header is updated on every exit path, after errortraced has run for
                // failing items.
                update_log_header();
                // A suspend request is written to the log with the item's URL.
                if (forcesuspendreqqueted) {
                    ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyYdZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwcdZ, s_list.GetFullUrl(), __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.wt);
                }
                // sTargetItem is a shared field that ProceedCopyingItem fills through ref.
                // Disposing and clearing it here stops one item's target from reaching the next
                // call; HandleAttachmentsIfAny, which writes into it, has already run by this
                // point.
                if (sTargetItem != null) {
                    sTargetItem.Dispose();
                    sTargetItem = null;
                }
            }
        }
        /// <summary>
        /// Returns the first child of s_selectitem, as listed by X9dXm, whose BYp5WZ value equals
        /// that of s_settings, compared case-insensitively under the invariant culture. The result
        /// is null when nothing matches, and also when the enumeration throws, after the exception
        /// is logged.
        /// </summary>
        r61hVZ.__na657a6fa8c5435c9bef2a193 FindMatchingItem(r61hVZ.__na657a6fa8c5435c9bef2a193 s_settings, r61hVZ.__na657a6fa8c5435c9bef2a193 s_selectitem) {
            r61hVZ.__na657a6fa8c5435c9bef2a193 arg_settings = null;
            try {
                foreach (r61hVZ.__na657a6fa8c5435c9bef2a193 item in s_selectitem.X9dXm()) {
                    if (string.Equals(item.BYp5WZ(), s_settings.BYp5WZ(), StringComparison.InvariantCultureIgnoreCase)) {
                        arg_settings = item;
                        break;
                    }
                }
            } catch (Exception e) {
                ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqweaZ, e.Message);
            }
            return arg_settings;
        }
        /// <summary>
        /// Same lookup as FindMatchingItem, but compares with GetName. The first match wins, and the
        /// result is null on no match or on error.
        /// </summary>
        r61hVZ.FolderNode FindMatchingListItem(r61hVZ.FolderNode s_current_this_list_item, r61hVZ.FolderNode s_selected_list_item) {
            r61hVZ.FolderNode arg_settings = null;
            try {
                foreach (r61hVZ.FolderNode item in s_selected_list_item.GetSubFolderNodes()) {
                    // Only the direct sub-folder nodes of s_selected_list_item are compared;
                    // deeper levels are not searched.
                    if (string.Equals(item.GetName(), s_current_this_list_item.GetName(), StringComparison.InvariantCultureIgnoreCase)) {
                        arg_settings = item;
                        break;
                    }
                }
            } catch (Exception e) {
                ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwfaZ, e.Message);
            }
            return arg_settings;
        }
        /// <summary>
        /// Searches the lists of sTargetWeb for the first one whose BYp5WZ value matches that of
        /// s_selected_list_item, ignoring case, and stores it in the shared sTargetList field. On
        /// no match or on an exception, sTargetList keeps whatever value it had before, so the
        /// returned list may be one found by an earlier call.
        /// </summary>
        r61hVZ.SiteList FindTargetList(r61hVZ.__na657a6fa8c5435c9bef2a193 s_current_this_list_item, r61hVZ.SiteList s_selected_list_item) {
            try {
                foreach (r61hVZ.SiteList item in sTargetWeb.GetLists()) {
                    if (string.Equals(s_selected_list_item.BYp5WZ(), item.BYp5WZ(), StringComparison.InvariantCultureIgnoreCase)) {
                        sTargetList = item;
                        break;
                    }
                }
            } catch (Exception e) {
                ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwhaZ, e.Message);
            }
            return sTargetList;
        }
        /// <summary>
        /// Each folder-creation flag is overridden only when its string is non-empty.
        /// Convert.ToBoolean accepts "true" or "false" in any case and throws FormatException on
        /// other text; there is no handler here, so that exception reaches the caller.
        /// </summary>
        void ApplyFolderCreationOptions(string create_root_folder, string create_unavailable_folders) {
            if (!string.IsNullOrEmpty(create_root_folder)) {
                sMigrationSettings.FolderOptions.CreateRootFolder = Convert.ToBoolean(create_root_folder);
            }
            if (!string.IsNullOrEmpty(create_unavailable_folders)) {
                sMigrationSettings.FolderOptions.CreateUnavailableFolders = Convert.ToBoolean(create_unavailable_folders);
            }
        }
        /// <summary>
        /// Reads sec_addr as a folder option, optionally followed by a separator and a site option.
        /// The split uses the last separator, so for input A, separator, B, separator, C the folder
        /// part is A, separator, B and the site part is C. A null or empty sec_addr leaves every
        /// setting as it is.
        /// </summary>
        void ApplyFolderAndSiteOptions(string sec_addr) {
            string sSiteURL = string.Empty;
            if (!string.IsNullOrEmpty(sec_addr)) {
                string sFolderOption = sec_addr;
                if (sec_addr.Contains(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.inTaZ)) {
                    sFolderOption = sec_addr.Substring(0, sec_addr.LastIndexOf(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.inTaZ));
                    sSiteURL = sec_addr.Substring(sec_addr.LastIndexOf(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.inTaZ) + 1);
                }
                // The trimmed folder part is compared with three constants, and each case sets all
                // four folder flags. Any unrecognised value falls back to
                // ImportWithFolderStructure true with the other three false.
                switch (sFolderOption.Trim()) {
                    case __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxYdZ:
                    sMigrationSettings.FolderOptions.ImportTopLevelOnly = false;
                    sMigrationSettings.FolderOptions.ImportWithFolderStructure = false;
                    sMigrationSettings.FolderOptions.ImportFolderStructureOnly = false;
                    sMigrationSettings.FolderOptions.DoNotImportAnyContent = false;
                    break;
                    case __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxZdZ:
                    sMigrationSettings.FolderOptions.ImportTopLevelOnly = false;
                    sMigrationSettings.FolderOptions.ImportWithFolderStructure = true;
                    sMigrationSettings.FolderOptions.ImportFolderStructureOnly = true;
                    sMigrationSettings.FolderOptions.DoNotImportAnyContent = false;
                    break;
                    case __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxcdZ:
                    sMigrationSettings.FolderOptions.ImportTopLevelOnly = true;
                    sMigrationSettings.FolderOptions.ImportWithFolderStructure = false;
                    sMigrationSettings.FolderOptions.ImportFolderStructureOnly = false;
                    sMigrationSettings.FolderOptions.DoNotImportAnyContent = false;
                    break;
                    default:
                    sMigrationSettings.FolderOptions.ImportTopLevelOnly = false;
                    sMigrationSettings.FolderOptions.ImportWithFolderStructure = true;
                    sMigrationSettings.FolderOptions.ImportFolderStructureOnly = false;
                    sMigrationSettings.FolderOptions.DoNotImportAnyContent = false;
                    break;
                }
                // The site part changes the site options only for its two recognised values; any
                // other text leaves them as they are. The first case compares against the same
                // constant as the third folder case.
                if (!string.IsNullOrEmpty(sSiteURL)) {
                    switch (sSiteURL.Trim()) {
                        case __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxcdZ:
                        sMigrationSettings.SiteOptions.ImportAllSitesAndSites = true;
                        sMigrationSettings.SiteOptions.ImportTopLevelSiteOnly = false;
                        break;
                        case __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxfdZ:
                        sMigrationSettings.SiteOptions.ImportAllSitesAndSites = false;
                        sMigrationSettings.SiteOptions.ImportTopLevelSiteOnly = true;
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Handle attachments if any.
        /// </summary>
        void HandleAttachmentsIfAny(r61hVZ.ExportItem s_spitemad) {
            // Attachments are written into the shared sTargetItem, so this must run while that
            // field still holds the item just copied; ProcessItem calls it before its finally
            // block disposes the field.
            try {
                // With Both, MigrationOrder decides which source runs first; an order value other
                // than the two tested here copies no attachments. Any other AttachmentOption value
                // also does nothing.
                if (sMigrationSettings.AttachmentSettings.AttachmentOption == Pelvera.XPlica.Exporting.Model.MigrateAttachmentOptions.Both) {
                    if (sMigrationSettings.AttachmentSettings.MigrationOrder == Pelvera.XPlica.Exporting.Model.AttachmentSettings.AttachmentsMigrationOrder.AttachmentsBeforeMetadataFile) {
                        MigrateAttachmentsFromSharePoint(s_spitemad, sTargetItem);
                        MigrateAttachmentsFromReferenceFile(sTargetItem);
                    } else if (sMigrationSettings.AttachmentSettings.MigrationOrder == Pelvera.XPlica.Exporting.Model.AttachmentSettings.AttachmentsMigrationOrder.MetadataFile) {
                        MigrateAttachmentsFromReferenceFile(sTargetItem);
                        MigrateAttachmentsFromSharePoint(s_spitemad, sTargetItem);
                    }
                } else if (sMigrationSettings.AttachmentSettings.AttachmentOption == Pelvera.XPlica.Exporting.Model.MigrateAttachmentOptions.MigrateFromSharePoint) {
                    MigrateAttachmentsFromSharePoint(s_spitemad, sTargetItem);
                } else if (sMigrationSettings.AttachmentSettings.AttachmentOption == Pelvera.XPlica.Exporting.Model.MigrateAttachmentOptions.MigrateFromExternalReferenceFile) {
                    MigrateAttachmentsFromReferenceFile(sTargetItem);
                }
            } catch (Exception e) {
                ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqygbZ, e.Message);
            }
        }
        /// <summary>
        /// Loads the reference XML only for one task type. The first table is kept in sxRefTable,
        /// where FindReferenceColumnByPath queries it. A missing file sets sStatus to -100 and a
        /// status text instead of throwing, and a file with no tables leaves sxRefTable as it was.
        /// </summary>
        void LoadReferenceXml(string sxRefXMLPath) {
            try {
                if (sMigrationSettings.GetTaskType() == __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxjdZ) {
                    if (System.IO.File.Exists(sxRefXMLPath)) {
                        sxRefDataSet = new System.Data.DataSet();
                        sxRefDataSet.ReadXml(sxRefXMLPath);
                        if (sxRefDataSet.Tables.Count > 0) {
                            sxRefTable = sxRefDataSet.Tables[0];
                        }
                    } else {
                        sStatusText = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxkdZ;
                        sStatus = -100;
                    }
                }
            } catch (Exception e) {
                ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwjaZ, e.Message);
            }
        }
        /// <summary>
        /// Get source column
        /// </summary>
        bool LoadSourceColumn() {
            // Prepares one of three reference sources, depending on ReferenceColumnOption: a
            // single column name, template mapping rows in sReferenceRows, or the reference XML
            // table. Any other option value does nothing, and the method returns true even when a
            // step fails and is logged.
            try {
                switch (sMigrationSettings.ItemOptions.ReferenceColumnOption) {
                    case Pelvera.XPlica.Exporting.Model.ReferenceColumnOption.UseCommonReference:
                    sSourceColumnName = sMigrationSettings.ItemOptions.ReferenceColumn;
                    break;
                    case Pelvera.XPlica.Exporting.Model.ReferenceColumnOption.UseDefaultTemplate:
                    sTemplateManager = new __neb8e40d572004dcfc5f37f2a.__nfcef742321eb1bef4b3d6caf();
                    sReferenceRows = sTemplateManager.GetMappings(sMigrationSettings.ItemOptions.ReferenceTemplateName);
                    break;
                    case Pelvera.XPlica.Exporting.Model.ReferenceColumnOption.UseSpecificReference:
                    LoadReferenceXml(sMigrationSettings.__n315b2159367f9f04fd4e4ec3());
                    break;
                }
            } catch (Exception e) {
                ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyqdZ, e.Message);
            }
            return true;
        }
        /// <summary>
        /// Find reference column based on list template type
        /// </summary>
        void FindReferenceColumnByTemplate(int list_type) {
            // The column name starts empty and sLoadReferenceFromConfig starts true; both change
            // only when a template row matches.
            sSourceColumnName = string.Empty;
            sLoadReferenceFromConfig = true;
            // The integer is turned into the enum without a range check. A value with no named
            // member gives a string of digits from ToString, which can then only match a row that
            // holds those digits. This conversion sits outside the try block.
            Pelvera.Office.SharePoint.Remoting.SPListTemplateType template_type_to_find = (Pelvera.Office.SharePoint.Remoting.SPListTemplateType)Enum.ToObject(typeof(Pelvera.Office.SharePoint.Remoting.SPListTemplateType), list_type);
            string hList_Type_Dummy = "";
            try {
                if (sReferenceRows != null) {
                    if (sReferenceRows.Length > 0) {
                        foreach (System.Data.DataRow template in sReferenceRows) {
                            // A DBNull list-type cell is read as an empty string, and a fixed
                            // substring is removed before the comparison.
                            hList_Type_Dummy = System.DBNull.Value.Equals(template[__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwnbZ]) ? "" : template[__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwnbZ].ToString();
                            hList_Type_Dummy = hList_Type_Dummy.Replace(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxgdZ, "");
                            // Rows are checked in order and the first match wins. A row matches on
                            // an exact, case-insensitive enum name, on a prefix when list_type is
                            // 100, or on another constant when list_type is 106. Each kind of
                            // match takes the column name from the same column of the row.
                            if (string.Equals(hList_Type_Dummy, ((object)template_type_to_find).ToString(), StringComparison.InvariantCultureIgnoreCase)) {
                                sLoadReferenceFromConfig = false;
                                sSourceColumnName = template[__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwobZ].ToString();
                                break;
                            } else if (hList_Type_Dummy.StartsWith(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwpbZ, StringComparison.InvariantCultureIgnoreCase) && list_type == 100) {
                                sLoadReferenceFromConfig = false;
                                sSourceColumnName = template[__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwobZ].ToString();
                                break;
                            } else if (string.Equals(hList_Type_Dummy, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqzhdZ, StringComparison.InvariantCultureIgnoreCase) && list_type == 106) {
                                sLoadReferenceFromConfig = false;
                                sSourceColumnName = template[__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwobZ].ToString();
                                break;
                            }
                        }
                    }
                }
                // When no row supplies a name, a message built from the source list's template id
                // is stored in sReferenceMessage, a log entry is written, and sSourceColumnName
                // stays empty.
                if (string.IsNullOrEmpty(sSourceColumnName)) {
                    sReferenceMessage = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwlbZ + sSourceList.GetListTemplateId().ToString() + __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwqbZ;
                    ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwpaZ, sErrorMessage, sSourceList.__n44743630dc4ac83e8f128480().ToString());
                }
            } catch (Exception e) {
                ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwpaZ, e.Message);
            }
        }
        /// <summary>
        /// Chooses the reference column in one of two ways. With ThisSite it takes the name from
        /// the settings, when the source web is the configured site, or lies below it with
        /// ApplyToSubSites. Otherwise it looks up the source list's full URL in sxRefTable.
        /// sSourceColumnName is not cleared first, so a path that finds nothing keeps the earlier
        /// value; only an exception resets it to empty.
        /// </summary>
        void FindReferenceColumnByPath() {
            sLoadReferenceFromConfig = true;
            System.Data.DataRow[] drIPathMatch = null;
            System.Data.DataRow drIPath = null;
            string sQuery = string.Empty;
            try {
                if (sMigrationSettings.ItemOptions.SpecificReferenceOption == Pelvera.XPlica.Exporting.Model.SpecificReferenceOption.ThisSite) {
                    // The exact comparison is ordinal and case-sensitive, and the sub-site check
                    // is a plain string prefix test, so any web URL that begins with siteUrl
                    // counts.
                    if (string.Equals(sSourceList.GetWeb().GetObjectUrl(), sMigrationSettings.ItemOptions.siteUrl)) {
                        sSourceColumnName = sMigrationSettings.ItemOptions.ReferenceColumn;
                    } else if (sMigrationSettings.ItemOptions.ApplyToSubSites && sSourceList.GetWeb().GetObjectUrl().StartsWith(sMigrationSettings.ItemOptions.siteUrl)) {
                        sSourceColumnName = sMigrationSettings.ItemOptions.ReferenceColumn;
                    } else {
                        sReferenceMessage = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqweaZ;
                    }
                } else {
                    // Single quotes in the URL are doubled so the value stays one string literal
                    // inside the DataTable.Select filter expression; a null URL becomes an empty
                    // string.
                    sQuery = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwhbZ + (sSourceList.GetFullUrl() ?? string.Empty).Replace("'", "''") + __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwibZ;
                    if (sxRefTable != null) {
                        // Select returns every matching row, but only the first one is used; when
                        // sxRefTable is null no lookup happens.
                        drIPathMatch = sxRefTable.Select(sQuery);
                        if (drIPathMatch.Length > 0) {
                            drIPath = drIPathMatch[0];
                            sSourceColumnName = drIPath[__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqydZ].ToString();
                            sLoadReferenceFromConfig = false;
                        }
                    }
                    // When no column was found, the message includes the list URL, and the log
                    // entry records the URL and the list template id.
                    if (string.IsNullOrEmpty(sSourceColumnName)) {
                        sReferenceMessage = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwjbZ + sSourceList.GetFullUrl() + __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwibZ;
                        ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwmaZ, sSourceList.GetFullUrl(), sSourceList.GetListTemplateId().ToString());
                    }
                }
            } catch (Exception e) {
                sSourceColumnName = "";
                ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwkaZ, e.Message);
            }
        }
        /// <summary>
        /// Resolve the value of the given column.
        /// </summary>
        void ResolveColumnValue(r61hVZ.ExportItem s_spitemad, string sColumnName) {
            // The result goes to the shared sColumnValue, which is reset first, so an unknown
            // column, a null item or a caught failure all leave it empty.
            sColumnValue = "";
            string hResolvedUserLoginName = string.Empty;
            try {
                if (sSourceList.GetListFields() != null && s_spitemad != null) {
                    // Only the first source field whose display name equals the trimmed column
                    // name, ignoring case, is used; it is also stored in sTargetItemColumn.
                    foreach (r61hVZ.RemoteListField item in sSourceList.GetListFields()) {
                        if (string.Compare(item.GetDisplayName(), sColumnName.Trim(), StringComparison.InvariantCultureIgnoreCase) == 0) {
                            sTargetItemColumn = item;
                            // The raw value is read from the item's properties by the field's
                            // internal name; a null value makes ToString throw, and the handler
                            // turns that into an empty result.
                            sColumnValue = s_spitemad.GetListItemProperties()[item.GetInternalName()].ToString();
                            // For fields of one type, the text after the first separator is
                            // resolved to a login name on the target web; for example id,
                            // separator, name becomes name before the lookup. If resolution
                            // returns nothing, the stripped text is kept.
                            if (item.GetFieldTypeName() == __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.pbggFe) {
                                if (sColumnValue.Contains(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqdftF)) {
                                    sColumnValue = sColumnValue.Substring(sColumnValue.IndexOf(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqdftF) + 1);
                                }
                                hResolvedUserLoginName = sTargetList.GetWeb().ResolveUserName(sColumnValue, Pelvera.Office.SharePoint.Remoting.RequestManagement.UserNameQueryType.ByLogin);
                                if (string.IsNullOrEmpty(hResolvedUserLoginName)) {
                                    break;
                                }
                                sColumnValue = hResolvedUserLoginName;
                                break;
                            } else if (item.GetFieldTypeName() == __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqurhl) {
                                if (string.IsNullOrEmpty(sColumnValue)) {
                                    break;
                                }
                                if (sColumnValue.EndsWith(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxxbZ)) {
                                    sColumnValue = sColumnValue.Substring(0, sColumnValue.LastIndexOf(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxxbZ));
                                }
                                System.DateTime dTmp = System.Convert.ToDateTime(sColumnValue.Trim());
                                dTmp = dTmp.AddMinutes(-(sTargetList.b3xyB()));
                                sColumnValue = dTmp.ToString(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxbbZ);
                                break;
                            } else if (item.GetDisplayName() == __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqoPGz) {
                                sColumnValue = sColumnValue.Substring(0, sColumnValue.LastIndexOf(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.inTaZ));
                                break;
                            }
                            // Any other matching field keeps its raw text, and the search stops at
                            // the first matching field in every case.
                            break;
                        }
                    }
                }
            } catch (Exception e) {
                sColumnValue = "";
                ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwlaZ, e.Message);
            }
        }
        /// <summary>
        /// Same steps as the ExportItem overload above, reading the properties of a DocumentRecord
        /// instead.
        /// </summary>
        void ResolveColumnValue(r61hVZ.DocumentRecord s_spitemad, string sColumnName) {
            sColumnValue = "";
            string hResolvedUserLoginName = string.Empty;
            try {
                if (sSourceList.GetListFields() != null && s_spitemad != null) {
                    foreach (r61hVZ.RemoteListField item in sSourceList.GetListFields()) {
                        if (string.Compare(item.GetDisplayName(), sColumnName.Trim(), StringComparison.InvariantCultureIgnoreCase) == 0) {
                            sTargetItemColumn = item;
                            sColumnValue = s_spitemad.GetListItemProperties()[item.GetInternalName()].ToString();
                            if (item.GetFieldTypeName() == __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.pbggFe) {
                                if (sColumnValue.Contains(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqdftF)) {
                                    sColumnValue = sColumnValue.Substring(sColumnValue.IndexOf(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqdftF) + 1);
                                }
                                hResolvedUserLoginName = sTargetList.GetWeb().ResolveUserName(sColumnValue, Pelvera.Office.SharePoint.Remoting.RequestManagement.UserNameQueryType.ByLogin);
                                if (string.IsNullOrEmpty(hResolvedUserLoginName)) {
                                    break;
                                }
                                sColumnValue = hResolvedUserLoginName;
                                break;
                            } else if (item.GetFieldTypeName() == __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqurhl) {
                                if (string.IsNullOrEmpty(sColumnValue)) {
                                    break;
                                }
                                if (sColumnValue.EndsWith(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxxbZ)) {
                                    sColumnValue = sColumnValue.Substring(0, sColumnValue.LastIndexOf(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxxbZ));
                                }
                                System.DateTime dTmp = System.Convert.ToDateTime(sColumnValue.Trim());
                                dTmp = dTmp.AddMinutes(-(sTargetList.b3xyB()));
                                sColumnValue = dTmp.ToString(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxbbZ);
                                break;
                            } else if (item.GetDisplayName() == __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqoPGz) {
                                sColumnValue = sColumnValue.Substring(0, sColumnValue.LastIndexOf(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.inTaZ));
                                break;
                            }
                            break;
                        }
                    }
                }
            } catch (Exception e) {
                sColumnValue = "";
                ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwlaZ, e.Message);
            }
        }
        /// <summary>
        /// Finds the source-list field with this display name and stores it in sTargetItemColumn,
        /// then has FindTargetColumnItem find the target-list field with the same display name.
        /// Matching ignores case but, unlike ResolveColumnValue, does not trim the name. On no
        /// match both fields keep their earlier values, and an exception here clears only
        /// sTargetItemColumn.
        /// </summary>
        void FindTargetColumn(string sColumnName) {
            try {
                if (sSourceList.GetListFields() != null) {
                    foreach (r61hVZ.RemoteListField item in sSourceList.GetListFields()) {
                        if (string.Compare(item.GetDisplayName(), sColumnName, StringComparison.InvariantCultureIgnoreCase) == 0) {
                            sTargetItemColumn = item;
                            FindTargetColumnItem(item.GetDisplayName());
                            break;
                        }
                    }
                }
            } catch (Exception e) {
                sTargetItemColumn = null;
                ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwkbZ, e.Message);
            }
        }
        /// <summary>
        /// Stores the first target-list field whose display name matches, ignoring case, in
        /// sTargetItemColItem. An exception sets the field to null, and no match leaves it
        /// unchanged.
        /// </summary>
        void FindTargetColumnItem(string sColumnName) {
            try {
                if (sTargetList.GetListFields() != null) {
                    foreach (r61hVZ.RemoteListField item in sTargetList.GetListFields()) {
                        if (string.Compare(item.GetDisplayName(), sColumnName, StringComparison.InvariantCultureIgnoreCase) == 0) {
                            sTargetItemColItem = item;
                            break;
                        }
                    }
                }
            } catch (Exception e) {
                sTargetItemColItem = null;
                ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwwbZ, e.Message);
            }
        }
        /// <summary>
        /// Import item external method
        /// </summary>
        bool ImportItemContent(r61hVZ.LibraryFolder itemsettings, object spitemad) {
            // back starts true, so a null spitemad or an unsupported type returns true without
            // importing anything.
            bool back = true;
            System.IO.Stream item_contentdata = null;
            string item_Name = "";
            string item_Path = "";
            bool bskip_sharepoint_attachments = false;
            r61hVZ.DocumentRecord spfile = null;
            r61hVZ.ExportFileVersion spversion_f = null;
            try {
                if (spitemad != null) {
                    // Both version times are reset to MinValue on each call that gets an item.
                    sVersionCreatedTime = System.DateTime.MinValue;
                    sVersionModifiedTime = System.DateTime.MinValue;
                    // These are exact type checks, not is-tests: an instance of a subclass of
                    // DocumentRecord or ExportFileVersion falls into the else branch and gets no
                    // content.
                    if (typeof(r61hVZ.DocumentRecord).Equals(spitemad.GetType())) {
                        spfile = spitemad as r61hVZ.DocumentRecord;
                        item_Name = spfile.RpBinZ();
                        item_Path = spfile.GetFullUrl();
                        sItemType = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwxbZ;
                        sVersion = spfile.GetObjectVersion().ToString();
                        // A version counts as major when its minor number is 0, e.g. 3.0 but not
                        // 3.2.
                        sIsMajorVersion = spfile.GetObjectVersion().Minor == 0;
                        sVersionLevel = spfile.__n53024a1aa48d930a7d22293a();
                        sIsInSecondaryStorage = spfile.GetTimeCreated();
                        sModifiedTime = spfile.GetTimeModified();
                        sItemOwner = spfile.nQbPw();
                        sVersionComments = spfile.GetLastModifiedBy();
                        sVersionAuthor = spfile.__na9ab47c819acd40444456dc7();
                        sIsArchiveVersion = spfile.__n4c7869d08b6753c8fb8f4e0c();
                        sItemProperties = spfile.__n0d3891ea263c6e4fd46ec63c();
                        // The log header is updated with the file's details before its content is
                        // read.
                        update_log_header();
                        // A failure to open the content with the default call is not fatal: it
                        // sets bskip_sharepoint_attachments, so the content is requested again
                        // below over HttpSoap.
                        try {
                            item_contentdata = spfile.__n0f3305955420f1db4e7d83b2();
                        } catch (Exception e) {
                            bskip_sharepoint_attachments = true;
                            ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwybZ, e.Message);
                        }
                    } else if (typeof(r61hVZ.ExportFileVersion).Equals(spitemad.GetType())) {
                        // For a version, the name, URL, owner and creation time come from the
                        // parent file returned by zer9I, while the version number, modification
                        // time, comments and author come from the version itself.
                        spversion_f = spitemad as r61hVZ.ExportFileVersion;
                        item_Name = spversion_f.zer9I().RpBinZ();
                        item_Path = spversion_f.zer9I().GetFullUrl();
                        // The item type text wraps the version number between two constants.
                        sItemType = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwzbZ + spversion_f.GetObjectId().ToString() + __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxabZ;
                        sVersion = spversion_f.GetObjectId().ToString();
                        sIsMajorVersion = spversion_f.GetObjectId().Minor == 0;
                        sVersionLevel = spversion_f.__n53024a1aa48d930a7d22293a();
                        sIsInSecondaryStorage = spversion_f.zer9I().GetTimeCreated();
                        sModifiedTime = spversion_f.GetCreated();
                        sItemOwner = spversion_f.zer9I().nQbPw();
                        sVersionComments = spversion_f.__n0d26c979d233b36a5ede87a3();
                        sVersionAuthor = spversion_f.__na9ab47c819acd40444456dc7();
                        sIsArchiveVersion = spversion_f.__n4c7869d08b6753c8fb8f4e0c();
                        sItemProperties = spversion_f.__n0d3891ea263c6e4fd46ec63c();
                        update_log_header();
                        try {
                            item_contentdata = spversion_f.__n0f3305955420f1db4e7d83b2();
                        } catch (Exception e) {
                            bskip_sharepoint_attachments = true;
                            ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwzbZ, e.Message);
                        }
                    } else {
                        item_contentdata = null;
                    }
                    // Second attempt over the HttpSoap protocol; if it throws too, the outer
                    // handler marks the import failed.
                    if (bskip_sharepoint_attachments) {
                        if (spfile != null) {
                            item_contentdata = spfile.__n0f3305955420f1db4e7d83b2(Pelvera.Office.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType.HttpSoap);
                        } else if (spversion_f != null) {
                            item_contentdata = spversion_f.__n0f3305955420f1db4e7d83b2(Pelvera.Office.SharePoint.Remoting.RequestManagement.ApplicationProtocolLayerType.HttpSoap);
                        }
                    }
                    // Nothing is imported when no stream was obtained, which also covers
                    // unsupported types; the method still returns true then.
                    if (item_contentdata != null) {
                        bool is_import_ok = true;
                        AddPathValueToData(item_Path);
                        // The name is sanitized before the target record is looked up, by name and
                        // by the folder's relative URL joined to the name with a separator
                        // constant.
                        item_Name = sanitizeitemname_withversion(item_Name);
                        r61hVZ.DocumentRecord spftp_currentserveritem = sTargetList.r0cFN(item_Name, itemsettings.GetRelativeUrl() + __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqqwFz + item_Name);
                        // With the NewVersions option an existing target file is replaced only
                        // when the source is newer: a source modified at 10:05 against a target at
                        // 10:00 imports, and equal times do not.
                        if (spftp_currentserveritem.ObjectExists() && sMigrationSettings.FileOptions.Option == Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.NewVersions) {
                            is_import_ok = System.DateTime.Compare(sModifiedTime, spftp_currentserveritem.GetTimeModified()) > 0;
                        }
                        // List type 1 imports into the target file record and honours
                        // is_import_ok; any other list type imports into the folder and skips the
                        // NewVersions date check.
                        if (sTargetList.__n44743630dc4ac83e8f128480() == 1) //document libarary
                        {
                            if (is_import_ok) {
                                ImportItem(spftp_currentserveritem, item_Path, 1.0, item_contentdata);
                            }
                        } else {
                            ImportItem(itemsettings, spitemad, item_Name, 1.0, item_contentdata);
                        }
                    }
                }
            } catch (Exception e) {
                // Any failure returns false and sets status -1, a status text and the exception
                // message.
                back = false;
                ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyXdZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqwybZ, e.Message);
                sStatus = -1;
                sStatusText = __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqxpfZ;
                sErrorMessage = e.Message;
            }
            finally {
                // The stream is closed and disposed on every exit path, including after a failed
                // import.
                if (item_contentdata != null) {
                    item_contentdata.Close();
                    item_contentdata.Dispose();
                    item_contentdata = null;
                }
            }
            // A failed import sets forcesuspendreqqueted, the flag that ProcessItem checks before
            // each version and before the current-version copy, and then calls errortraced.
            if (!back) {
                forcesuspendreqqueted = true;
                errortraced();
            }
            return back;
        }
        /// <summary>
        /// Gets the destination path, following the routing rules of the target list when they apply.
        /// </summary>
        string GetRoutedDestinationPath(string s_designated_path, string nonascii_char_path) {
            // dest_path defaults to nonascii_char_path and is returned unchanged when the target
            // list does not route, when routing gives no folder, or when a call throws.
            r61hVZ.DocumentRecord spfilead = null;
            string dest_path = nonascii_char_path;
            string ssite_url = string.Empty;
            string srelative_url = string.Empty;
            try {
                spfilead = sTargetList.r0cFN(s_designated_path, nonascii_char_path);
                if (sTargetList.__n7fdda53cd8d6e63ad811fd09()) {
                    // The routing service is asked for the final destination folder URL of the
                    // candidate file on the target web.
                    ssite_url = sRoutingService.GetFinalRoutingDestinationFolderUrl(sTargetList.GetWeb().GetObjectUrl(), spfilead.GetFullUrl());
                    if (!string.IsNullOrEmpty(ssite_url)) {
                        // The web URL and the character after it are cut off to make the folder
                        // URL relative, and the designated name is then appended: for web URL W
                        // and folder URL W/Docs/Sub this gives Docs/Sub, a separator and the name.
                        // A folder URL no longer than the web URL makes Substring throw, which is
                        // logged, and the default path is kept.
                        srelative_url = ssite_url.Substring(sTargetList.GetWeb().GetObjectUrl().Length + 1);
                        dest_path = srelative_url + __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqqwFz + s_designated_path;
                    }
                }
            } catch (Exception e) {
                ErrorLog.GetInstance().WriteToLog(__neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyidZ, __neb8e40d572004dcfc5f37f2a.__nba7467d5afd9baa92144f67f.gqyObZ, e.Message);
            }
            return dest_path;
        }
    }
}
