/*
 * Copies content from a source to a target one record at a time: sites and site nodes are walked
 * recursively, and each file or list item is written with its selected versions first and its
 * current version last. Before each record, PrepareExport resets a large set of shared instance
 * fields (result code, status, size, version label, timestamps). Later steps fill these fields in,
 * and WriteResultLog turns them into one result row. Each record follows the order PrepareExport,
 * PrepareListExport with the file or item preparation, CheckTargetFile or CheckTargetListItem, the
 * write, and then a finally block that writes any pending status, records the item through
 * AddImportedItems and updates progress. WriteImportedItems later dumps the rows gathered in
 * ExportedItems to a tracking text file. Almost every failure is caught and logged through
 * LogManager rather than rethrown.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data;
using System.IO;
using System.Text;
using System.Web;

using Pelvera.XPlica.Constants;
using Pelvera.XPlica.Logger;
using Pelvera.XPlica.Exporting.Constants;
using Pelvera.XPlica.Exporting.ExportHelper;
using Pelvera.XPlica.Exporting.SharepointContext;

using ExistingFileSettingsOptions = Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions;
using CheckedOutUserOptions = Pelvera.XPlica.Exporting.Model.FileOptions.CheckedOutUserOptions;
using ExportVersionType = Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType;
using ExistingItemSettingsOptions = Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions;
using ItemActionOptions = Pelvera.XPlica.Exporting.Model.ItemActionOptions;
using SPContentApprovalStatusType = Pelvera.XPlica.Exporting.XPlicaListManagement12.SPContentApprovalStatusType;
using RemoteObjectType = Pelvera.Office.SharePoint.Remoting.RequestManagement.RemoteObjectType;
using SPViewScope = Pelvera.Office.SharePoint.Remoting.SPViewScope;


namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// Class for core implementation of export process.
    /// </summary>
    public class TaskRunnerCore : TaskRunnerBase, ITaskRunnerCore
    {
        #region ITaskRunnerCore Members

        /// <summary>
        /// Writes the ExportedItems rows to filePath as text: a header line built from the three
        /// column names, then one line per row holding path, date and site, joined by the output
        /// track symbol. It runs only for the all-items or imported-items track modes. Any failure,
        /// such as a locked file, is logged and swallowed, so callers get no signal that the file
        /// was not written.
        /// </summary>
        public void WriteImportedItems(string trackFolderPath, string filePath)
        {
            ExportTrackSettings trackSettings = null;
            try
            {
                // Any other track mode means no tracking file is wanted, so the method returns
                // before it touches the disk.
                if (this.TrackMode != ConstantsForXPlica.TrackAllItems && this.TrackMode != ConstantsForXPlica.TrackImportedItems)
                    return;
                // CreateDirectory also creates any missing parent folders. The file itself is
                // opened from the separate filePath argument, not built from trackFolderPath.
                if (!Directory.Exists(trackFolderPath))
                    Directory.CreateDirectory(trackFolderPath);

                trackSettings = new ExportTrackSettings();
                string outTrackSymbol = trackSettings.GetOutputTrackSymbol();

                // An empty symbol from the settings falls back to the default constant, so values
                // on each line are still separated.
                if (outTrackSymbol == string.Empty)
                    outTrackSymbol = XPlicaConstants.SCOutputTrackSymbol;

                // FileMode.Create truncates an existing file, so each call replaces the previous
                // tracking file instead of appending to it.
                using (FileStream fstream = new FileStream(filePath, FileMode.Create))
                {
                    // Encoding.Unicode writes UTF-16 little-endian with a byte order mark, so
                    // readers of the tracking file must decode it that way.
                    using (StreamWriter writer = new StreamWriter(fstream, Encoding.Unicode))
                    {
                        // The header uses the same ExportedItemLink format as the data rows, with
                        // the column names in the value slots, so headers and values line up
                        // column for column.
                        writer.WriteLine(string.Format(ConstantsForXPlicaManager.ExportedItemLink, ConstantsForXPlicaManager.ImportedItemPathColumn, outTrackSymbol, ConstantsForXPlicaManager.ImportedItemDateColumn, outTrackSymbol, ConstantsForXPlicaManager.ImportedItemSiteColumn));
                        foreach (DataRow row in ExportedItems.Rows)
                        {
                            // Values fill the format in the order path, symbol, date, symbol,
                            // site. A DBNull cell turns into an empty string through ToString, so
                            // a missing date still produces a line with an empty slot.
                            writer.WriteLine(string.Format(ConstantsForXPlicaManager.ExportedItemLink, row[ConstantsForXPlicaManager.ImportedItemPathColumn].ToString(), outTrackSymbol, row[ConstantsForXPlicaManager.ImportedItemDateColumn].ToString(), outTrackSymbol, row[ConstantsForXPlicaManager.ImportedItemSiteColumn].ToString()));
                        }
                        writer.Flush();
                        writer.Close();
                    }
                    fstream.Close();
                }
            }
            catch (Exception ex)
            {
                // Only the exception message is logged. A partly written file may stay on disk,
                // because FileMode.Create already truncated it.
                LogManager.GetInstance().WriteToLog(ConstantsForXPlica.Process, ConstantsForXPlica.WriteImporteddataFail, ex.Message);
            }
        }

        #endregion

        /// <summary>
        /// reset the variables before export the given file.
        /// </summary>
        /// <param name="source">Source object.</param>
        private void PrepareExport(SPFile source)
        {
            // Clears every per-record field read by WriteResultLog, plus the status flags, so
            // values from the previously exported record do not leak into this file's log row.
            try
            {
                this.canceling = false;
                this.exportStatus = false;
                this.itemExportStatus = false;
                this.versionExportStatus = false;
                this.errorOccured = false;
                this.warningOccured = false;
                this.itemExported = false;
                this.folderExported = false;
                this.messageLog = ConstantsForXPlicaManager.DefaultString;
                this.versionLog = ConstantsForXPlicaManager.DefaultString;
                this.exportDetailedMessageLog = string.Empty;
                this.exportMessageLog = string.Empty;
                this.exportDetails = null;
                // The approval status used for the export starts as Pending and becomes Draft only
                // when the target context includes draft items.
                this.contentTypeExport = SPContentApprovalStatusType.Pending;
                if (this.targetContext.IncludeDraftItems())
                    this.contentTypeExport = SPContentApprovalStatusType.Draft;
                this.exportDetailedMessageSummary = string.Empty;
                this.statusLog = string.Empty;
                // A result code of 0 means no problem. Other methods in this class set 2 for a
                // skipped existing file, -4 for a preparation error, -7 for an exception, -700 for
                // key field problems and -800 for a missing target site.
                this.resultCode = 0;
                this.descriptionLog = string.Empty;
                this.detailedInfoMessage = string.Empty;
                this.operationStatus = string.Empty;
                this.sizeLog = ConstantsForXPlicaManager.NotApplicable;
                this.versionLabelLog = ConstantsForXPlicaManager.NotApplicable;
                this.remarksLog = ConstantsForXPlicaManager.NotApplicable;
                // This timestamp also becomes the date passed to AddImportedItems when the record
                // finishes.
                this.operationStatusTime = DateTime.Now;
                this.viewName = String.Empty;

                // With a null source, sourceName, sourceUrl and sourceLocation keep whatever the
                // previous record left in them; only the fields reset above change.
                if (source != null)
                {
                    this.sourceName = source.ComponentName();
                    this.sourceUrl = source.ComponentPath();
                    this.sourceLocation = source.ParentFolder().ComponentName();
                    // The raw size goes through ConvertSize before it is stored as text. The list
                    // item overload has no such step, so sizeLog stays NotApplicable there.
                    this.sizeLog = this.ConvertSize(source.Size()).ToString();
                    this.versionLabelLog = source.Version().ToString();
                }
            }
            catch (Exception ex)
            {
                // If reading the source fails, for example on the parent folder, the fields
                // already reset stay reset and only a general log entry is written.
                LogManager.GetInstance().WriteToLog(ConstantsForXPlica.SiteRecordStatus, ConstantsForXPlicaExportWrapper.REFAIL, ex.Message);
            }
        }

        /// <summary>
        /// reset the variables before export the given list item.
        /// </summary>
        /// <param name="source">Source object.</param>
        private void PrepareExport(SPListItem source)
        {
            // Performs the same reset as the file overload, except that no size is read for a list
            // item.
            try
            {
                this.canceling = false;
                this.exportStatus = false;
                this.itemExportStatus = false;
                this.versionExportStatus = false;
                this.errorOccured = false;
                this.warningOccured = false;
                this.itemExported = false;
                this.folderExported = false;
                this.messageLog = ConstantsForXPlicaManager.DefaultString;
                this.versionLog = ConstantsForXPlicaManager.DefaultString;
                this.exportDetailedMessageLog = string.Empty;
                this.exportMessageLog = string.Empty;
                this.exportDetails = null;
                this.contentTypeExport = SPContentApprovalStatusType.Pending;
                if (this.targetContext.IncludeDraftItems())
                    this.contentTypeExport = SPContentApprovalStatusType.Draft;
                this.exportDetailedMessageSummary = string.Empty;
                this.statusLog = string.Empty;
                this.resultCode = 0;
                this.descriptionLog = string.Empty;
                this.detailedInfoMessage = string.Empty;
                this.operationStatus = string.Empty;
                this.sizeLog = ConstantsForXPlicaManager.NotApplicable;
                this.versionLabelLog = ConstantsForXPlicaManager.NotApplicable;
                this.remarksLog = ConstantsForXPlicaManager.NotApplicable;
                this.operationStatusTime = DateTime.Now;
                this.viewName = String.Empty;

                if (source != null)
                {
                    this.sourceName = source.ComponentName();
                    this.sourceUrl = source.ComponentPath();
                    this.sourceLocation = source.ParentFolder().ComponentName();
                    this.versionLabelLog = source.Version().ToString();
                }
            }
            catch (Exception ex)
            {
                LogManager.GetInstance().WriteToLog(ConstantsForXPlica.SiteRecordStatus, ConstantsForXPlicaExportWrapper.REFAIL, ex.Message);
            }
        }

        /// <summary>
        /// Checks whether the source file may be written to the target folder,
        /// according to the existing file settings.
        /// </summary>
        /// <param name="source">Source file.</param>
        /// <param name="destination">Target folder.</param>
        /// <param name="numberOfRowsAffected">Number of items affected with this operation.</param>
        private bool CheckTargetFile(SPFile source, SPFolder destination, double numberOfRowsAffected)
        {
            // Returns false when the file must be skipped: either a target file exists and the
            // option is DontOverwrite, or the option is CreateNewVersion and the target is checked
            // out with the LeaveAsIs action. In both cases the skip has already been logged and
            // counted. It also returns false on an exception. A missing target, any other option,
            // or a checked-out file with any other action returns true.
            SPFile targetFile = null;
            bool status = true;
            try
            {
                // Cleared before the target name for this file is computed, so a value from the
                // previous file is not reused.
                this.targetRenamed = false;
                string fileName = this.GetTargetFileName(source.ComponentPath());
                // The target URL is the destination URL, the separator and the target name; for a
                // destination "/a/Docs" and name "r.docx" this gives "/a/Docs" + separator +
                // "r.docx".
                targetFile = this.targetContext.GetFile(fileName, string.Concat(destination.Url(), ConstantsForXPlicaManager.UrlSeparator, fileName));
                if (targetFile.Exists())
                {
                    switch (this.settings.FileOptions.Option)
                    {
                        case ExistingFileSettingsOptions.DontOverwrite:
                            // Result code 2 marks the skip. ProcessIndex advances by
                            // numberOfRowsAffected, so the skipped file still counts towards
                            // progress: with 1 row affected the index moves from 10 to 11.
                            this.resultCode = 2;
                            this.operationStatus = ConstantsForXPlica.DontOverwrittenMessage;
                            this.targetLocation = targetFile.ComponentName();
                            this.targetUrl = targetFile.ComponentPath();
                            this.skippedItemCount++;
                            // The result row is written here, with the existing target's name and
                            // path, because the caller writes no row for this case.
                            this.WriteResultLog();
                            this.ProcessIndex = this.ProcessIndex + numberOfRowsAffected;
                            this.UpdateProgress();
                            return false;
                        case ExistingFileSettingsOptions.CreateNewVersion:
                            // Checkout state matters only for CreateNewVersion; a target that is
                            // not checked out reaches the break and export goes on.
                            if (targetFile.IsCheckedOut())
                            {
                                CheckedOutUserOptions userCheckedOutMode = this.settings.FileOptions.UserCheckedOutAction;
                                // LeaveAsIs is handled exactly like DontOverwrite. Any other
                                // checked-out action lets the new version be written.
                                if (userCheckedOutMode == CheckedOutUserOptions.LeaveAsIs)
                                {
                                    this.resultCode = 2;
                                    this.operationStatus = ConstantsForXPlica.DontOverwrittenMessage;
                                    this.targetLocation = targetFile.ComponentName();
                                    this.targetUrl = targetFile.ComponentPath();
                                    this.skippedItemCount++;
                                    this.WriteResultLog();
                                    this.ProcessIndex = this.ProcessIndex + numberOfRowsAffected;
                                    this.UpdateProgress();
                                    return false;
                                }
                            }
                            // Leaving the switch keeps status true.
                            break;
                    }
                }
            }
            catch (Exception ex)
            {
                status = false;
                // An exception gives false, but no result row is written for it, only the general
                // log entry.
                LogManager.GetInstance().WriteToLog(ConstantsForXPlica.SiteRecordStatus, ConstantsForXPlicaExportWrapper.RSEV, ex.Message);
            }
            finally
            {
                // The finally disposes the target file handle on every path, including the early
                // returns inside the switch.
                if (targetFile != null)
                {
                    targetFile.Dispose();
                    targetFile = null;
                }
            }
            return status;
        }

        /// <summary>
        /// Checks whether the source list item may be written to the target folder,
        /// looking up an existing target item by its key fields.
        /// </summary>
        /// <param name="source">Source list item.</param>
        /// <param name="destination">Target folder.</param>
        /// <param name="numberOfRowsAffected">Number of items affected with this operation.</param>
        private bool CheckTargetListItem(SPListItem source, SPFolder destination, double numberOfRowsAffected)
        {
            // Reset for each item. It becomes true only when an existing target item is found by
            // its key fields and the option is Overwrite.
            this.overwriteExistingItem = false;
            RemoteObjectType objectType = default(RemoteObjectType);
            object targetObject = null;
            bool status = true;
            // Maps each resolved key field to its HTML-encoded text; BuildKeyQuery turns this map
            // into the lookup query.
            Dictionary<SPField, string> keyValues = new Dictionary<SPField, string>();
            try
            {
                // When ServerVersion returns 1, none of the checks below run and the method
                // returns true.
                if (this.targetContext.ServerVersion() != 1)
                {
                    this.targetRenamed = false;
                    this.GetTargetFileName(source.ComponentPath());
                    // Insert mode looks up no existing item and always allows the write.
                    if (this.settings.ItemOptions.ItemAction == ItemActionOptions.Insert)
                        return true;
                    // Only Update mode reaches the key lookup. Any other action value falls
                    // through with status true.
                    if (this.settings.ItemOptions.ItemAction == ItemActionOptions.Update)
                    {
                        if (!string.IsNullOrEmpty(this.keyFieldNames))
                        {
                            // A fresh collection for every item, so key values gathered for the
                            // previous item are not kept.
                            this.keyFieldValues = new NameValueCollection();
                            // Key field names come as a comma-separated list. Each one is trimmed
                            // when it is added and when it is resolved, but the untrimmed name is
                            // used in the log message.
                            string[] fieldNames = this.keyFieldNames.Split(new char[] { ',' });
                            foreach (string fieldName in fieldNames)
                            {
                                // For keyFieldNames "Title, Code", the second pass adds and
                                // resolves "Code".
                                this.AddKeyField(fieldName.Trim());
                                // The lines after this call read keyField, keyFieldValue and
                                // keyFieldText, so this call is where they are filled for the
                                // current name.
                                this.ResolveKeyField(source, fieldName.Trim());
                                // An unknown field fails the item with -700, writes a row, records
                                // the failure and ends the loop, so the remaining names are not
                                // checked.
                                if (this.keyField == null)
                                {
                                    this.resultCode = -700;
                                    this.descriptionLog = string.Empty;
                                    this.operationStatus = string.Concat(ConstantsForXPlicaExportWrapper.KeyFieldPrefix, fieldName, ConstantsForXPlicaExportWrapper.KeyFieldNotFound);
                                    this.WriteResultLog();
                                    this.RecordFailure();
                                    this.ClearKeyFieldValues();
                                    status = false;
                                    break;
                                }
                                // The field exists but has no value on the source item. This takes
                                // the same -700 path with a different message.
                                if (this.keyFieldValue == null)
                                {
                                    this.resultCode = -700;
                                    this.descriptionLog = string.Empty;
                                    this.operationStatus = string.Concat(ConstantsForXPlicaExportWrapper.KeyFieldPrefix, fieldName, ConstantsForXPlicaExportWrapper.KeyFieldValueNotFound);
                                    this.WriteResultLog();
                                    this.RecordFailure();
                                    this.ClearKeyFieldValues();
                                    status = false;
                                    break;
                                }
                                // Dictionary.Add throws ArgumentException if the same field
                                // resolves twice, for example with "Title,Title". The outer catch
                                // then logs it and returns false.
                                keyValues.Add(this.keyField, HttpUtility.HtmlEncode(this.keyFieldText));
                                // Both are cleared after each name, so the next pass's null checks
                                // test only what that pass resolved.
                                this.keyField = null;
                                this.keyFieldValue = null;
                            }
                            // Builds keyQuery from keyValues; the lookup below reads keyQuery.
                            this.BuildKeyQuery(keyValues);
                            if (status)
                            {
                                // GetObject reports the kind of object it found through
                                // objectType. Only a ListItem result is kept as the target item.
                                targetObject = destination.GetObject(this.keyQuery, ref objectType, default(SPViewScope));
                                if (objectType == RemoteObjectType.ListItem)
                                {
                                    // targetListItem is an instance field. ExportListItem hands it
                                    // to WriteListItem and disposes it in its finally.
                                    this.targetListItem = targetObject as SPListItem;
                                }
                                // If a matching item exists, Overwrite sets the flag and
                                // CreateNewVersion returns without it. Any other option falls
                                // through to the final return with status true.
                                if (this.targetListItem != null && this.targetListItem.Exists())
                                {
                                    switch (this.settings.ItemOptions.Option)
                                    {
                                        case ExistingItemSettingsOptions.Overwrite:
                                            this.overwriteExistingItem = true;
                                            return true;
                                        case ExistingItemSettingsOptions.CreateNewVersion:
                                            return true;
                                    }
                                }
                            }
                        }
                        else if (this.keyFieldsRequired)
                        {
                            status = false;
                            this.resultCode = -700;
                            this.operationStatus = ConstantsForXPlicaExportWrapper.KeyFieldsNotDefined;
                            this.descriptionLog = this.keyFieldsMessage;
                            this.WriteResultLog();
                            this.RecordFailure();
                            this.ClearKeyFieldValues();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                status = false;
                // Any exception, including one from the lookup query, makes the item fail with
                // only a general log entry.
                LogManager.GetInstance().WriteToLog(ConstantsForXPlica.SiteRecordStatus, ConstantsForXPlicaExportWrapper.CheckItemFail, ex.Message);
            }
            return status;
        }

        /// <summary>
        /// Resolves the target folder for the given source folder and checks
        /// whether it may be updated.
        /// </summary>
        private bool CheckTargetFolder(SPFolder source, SPFolder destination, double numberOfRowsAffected, ref SPFolder targetFolder)
        {
            // targetFolder is set to destination first, so the caller still has a folder if an
            // exception occurs before GetFolder returns. status becomes false only in the catch.
            // Every other path returns true, including the one where CanUpdateFolder returns
            // false.
            bool status = true;
            targetFolder = destination;
            try
            {
                // The source folder's name is set before the target folder name is derived from
                // the source path.
                this.SetFolderName(source.ComponentName());
                string folderName = this.GetTargetFolderName(source.ComponentPath());
                // The target folder URL is built the same way as the file URL: destination URL,
                // separator, folder name.
                string folderUrl = string.Concat(destination.Url(), ConstantsForXPlicaManager.UrlSeparator, folderName);
                targetFolder = this.targetContext.GetFolder(folderName, folderUrl);
                // ResetFolderCheck runs before every CanUpdateFolder call on the newly resolved
                // folder.
                this.ResetFolderCheck();
                if (this.CanUpdateFolder(targetFolder, source))
                {
                    targetFolder.ResetStatus();
                    // In Insert mode, an existing folder item is kept as targetListItem; the
                    // method returns true whether or not the item exists.
                    if (this.settings.ItemOptions.ItemAction == ItemActionOptions.Insert)
                    {
                        if (targetFolder.Item() != null && targetFolder.Item().Exists())
                        {
                            this.targetListItem = targetFolder.Item();
                        }
                        return true;
                    }
                    // In Update mode, with an existing folder item, Overwrite returns true without
                    // storing the item, while CreateNewVersion stores it first.
                    if (this.settings.ItemOptions.ItemAction == ItemActionOptions.Update && targetFolder.Item() != null && targetFolder.Item().Exists())
                    {
                        switch (this.settings.ItemOptions.Option)
                        {
                            case ExistingItemSettingsOptions.Overwrite:
                                return true;
                            case ExistingItemSettingsOptions.CreateNewVersion:
                                if (targetFolder.Item() != null && targetFolder.Item().Exists())
                                {
                                    this.targetListItem = targetFolder.Item();
                                }
                                return true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                status = false;
                // After a failure, targetFolder holds either destination or the folder from
                // GetFolder, depending on where the exception was thrown.
                LogManager.GetInstance().WriteToLog(ConstantsForXPlica.SiteRecordStatus, ConstantsForXPlicaExportWrapper.FolderCheckFail, ex.Message);
            }
            return status;
        }

        /// <summary>
        /// Exports the given site and, when selected, its sub sites.
        /// </summary>
        private void ExportSites(SPWeb source, SPWeb destination, ref string sourceInfo, ref string targetInfo, ref string statusInfo, ref string messageInfo)
        {
            // Exports one site through ProcessSite. When ImportAllSitesAndSites is set, it then
            // recurses into every sub site that has a match in the target. The four ref strings
            // pass unchanged through ProcessSite and every recursive call, so all levels share
            // them. Each sub site has its own try block, so a failure stops only that branch.
            try
            {
                // A Break from ProcessSite skips this site's sub sites as well.
                if (this.ProcessSite(source, destination, ref sourceInfo, ref targetInfo, ref statusInfo, ref messageInfo) == ProcessState.Break)
                    return;
                if (this.settings.SiteOptions.ImportAllSitesAndSites)
                {
                    SPWeb targetSubSite;
                    foreach (SPWeb subSite in source.SubSites())
                    {
                        try
                        {
                            // The match is looked up under the targetSite instance field, not
                            // under the destination parameter of this call.
                            targetSubSite = this.FindTargetSite(subSite, this.targetSite);
                            if (targetSubSite != null)
                            {
                                // The recursion goes as deep as the source sub sites are nested.
                                this.ExportSites(subSite, targetSubSite, ref sourceInfo, ref targetInfo, ref statusInfo, ref messageInfo);
                            }
                            else
                            {
                                // A sub site with no match gets a -800 result row, and its whole
                                // branch is left out.
                                this.sourceName = subSite.Title();
                                this.targetName = string.Empty;
                                this.sourceLocation = subSite.Title();
                                this.targetLocation = string.Empty;
                                this.resultCode = -800;
                                this.sourceUrl = subSite.Url();
                                this.targetUrl = string.Empty;
                                this.operationStatus = string.Concat(ConstantsForXPlicaExportWrapper.SiteNotFoundPrefix, subSite.Url(), ConstantsForXPlicaExportWrapper.SiteNotFoundSuffix);
                                this.WriteResultLog();
                            }
                        }
                        catch (Exception ex)
                        {
                            // Logged per sub site, so the loop moves on to the next sibling.
                            LogManager.GetInstance().WriteToLog(ConstantsForXPlica.SiteRecordStatus, ConstantsForXPlicaExportWrapper.SiteExportFail, ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogManager.GetInstance().WriteToLog(ConstantsForXPlica.SiteRecordStatus, ConstantsForXPlicaExportWrapper.SiteExportFail, ex.Message);
            }
        }

        /// <summary>
        /// Exports the given site node and, when selected, its child nodes.
        /// </summary>
        private void ExportSiteNodes(SPSiteNode source, SPSiteNode destination, ref string sourceInfo, ref string targetInfo, ref string statusInfo, ref string messageInfo)
        {
            // Does the same walk as ExportSites, but over site nodes. Each node's site goes to
            // ProcessSite, and the child nodes are matched under the destination node passed in.
            try
            {
                if (this.ProcessSite(source.Site(), destination.Site(), ref sourceInfo, ref targetInfo, ref statusInfo, ref messageInfo) == ProcessState.Break)
                    return;
                if (this.settings.SiteOptions.ImportAllSitesAndSites)
                {
                    SPSiteNode targetNode;
                    foreach (SPSiteNode childNode in source.ChildNodes())
                    {
                        try
                        {
                            // A null result means no counterpart exists under destination, which
                            // leads to the -800 row below.
                            targetNode = this.FindTargetSiteNode(childNode, destination);
                            if (targetNode != null)
                            {
                                this.ExportSiteNodes(childNode, targetNode, ref sourceInfo, ref targetInfo, ref statusInfo, ref messageInfo);
                            }
                            else
                            {
                                this.sourceName = childNode.Title();
                                this.targetName = string.Empty;
                                this.sourceLocation = childNode.Title();
                                this.targetLocation = string.Empty;
                                this.resultCode = -800;
                                this.sourceUrl = childNode.Url();
                                this.targetUrl = string.Empty;
                                this.operationStatus = string.Concat(ConstantsForXPlicaExportWrapper.SiteNotFoundPrefix, childNode.Url(), ConstantsForXPlicaExportWrapper.SiteNotFoundSuffix);
                                this.WriteResultLog();
                            }
                        }
                        catch (Exception ex)
                        {
                            // A per-child failure is logged with the site node message and the
                            // loop continues with the next child.
                            LogManager.GetInstance().WriteToLog(ConstantsForXPlica.SiteRecordStatus, ConstantsForXPlicaExportWrapper.SiteNodeExportFail, ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The outer catch uses a different message constant from the per-child catch
                // above.
                LogManager.GetInstance().WriteToLog(ConstantsForXPlica.SiteRecordStatus, ConstantsForXPlicaExportWrapper.SiteNodesExportFail, ex.Message);
            }
        }

        /// <summary>
        /// Export the given file.
        /// If versions are selected, export the matching file versions first,
        /// then export the current file item.
        /// </summary>
        /// <param name="source">Source object for export.</param>
        /// <param name="destination">Target folder.</param>
        /// <param name="numberOfRowsAffected">Number of items affected with this operation.</param>
        private void ExportFile(SPFile source, SPFolder destination, double numberOfRowsAffected)
        {
            // writeLog says whether the finally must write a result row. pending is true from the
            // moment the checks pass until the first version or the current file has been written.
            bool writeLog = false;
            bool pending = false;
            try
            {
                this.PrepareExport(source);
                // The && short-circuits, so PrepareFileExport runs only when PrepareListExport
                // succeeds; a false from either goes to the skip branch.
                if (this.PrepareListExport(source.ParentList()) && this.PrepareFileExport(source, 1d))
                {
                    // When this returns false, pending stays false, so the finally still passes
                    // the file to AddImportedItems.
                    if (this.CheckTargetFile(source, destination, numberOfRowsAffected))
                    {
                        try
                        {
                            pending = true;
                            // The result is discarded. An exception thrown by this call lands in
                            // the -7 catch below.
                            source.ComponentPath();
                            // The file counts once as processed, however many versions are
                            // written.
                            this.processedItemCount++;
                            this.objectType = ConstantsForXPlica.FileObjectType;
                            this.sourceName = source.ComponentName();
                            this.sourceLocation = source.ParentList().ComponentName();
                            this.targetName = destination.ComponentName();
                            this.targetLocation = destination.ParentList().ComponentName();
                            this.resultCode = 0;
                            this.descriptionLog = string.Empty;
                            this.detailedInfoMessage = string.Empty;
                            this.operationStatus = string.Empty;
                            this.sizeLog = ConstantsForXPlicaManager.NotApplicable;
                            this.versionLabelLog = ConstantsForXPlicaManager.NotApplicable;
                            this.remarksLog = ConstantsForXPlicaManager.NotApplicable;
                            this.operationStatusTime = DateTime.Now;

                            if (this.settings.FileOptions.VersionType != ExportVersionType.LatestVersion)
                            {
                                using (SPFileVersionCollection versions = source.Versions())
                                {
                                    // With 10 versions and VersionNRange 3, the index starts at 10
                                    // - 3 + 1 = 8. The decrement at the top of each pass gives 7
                                    // for the first version and -2 for the tenth, and
                                    // CanImportVersion receives these values. For other version
                                    // types the index stays at the count.
                                    int versionIndex = versions.Count;
                                    if (this.settings.FileOptions.VersionType == ExportVersionType.LastNVersions)
                                    {
                                        versionIndex = versionIndex - this.settings.FileOptions.VersionNRange;
                                        versionIndex = versionIndex + 1;
                                    }
                                    foreach (SPFileVersion version in versions)
                                    {
                                        try
                                        {
                                            // Checked before each version. A break stops the
                                            // remaining versions, and the current-file step below
                                            // checks both conditions again.
                                            if (!this.CanProceed)
                                                break;
                                            if (this.canceling)
                                                break;

                                            // Reset for each version, so a failed version's row
                                            // carries only that version's values.
                                            this.resultCode = 0;
                                            this.descriptionLog = string.Empty;
                                            this.detailedInfoMessage = string.Empty;
                                            this.operationStatus = string.Empty;
                                            this.sizeLog = ConstantsForXPlicaManager.NotApplicable;
                                            this.versionLabelLog = ConstantsForXPlicaManager.NotApplicable;
                                            this.remarksLog = ConstantsForXPlicaManager.NotApplicable;
                                            this.operationStatusTime = DateTime.Now;
                                            this.versionLogged = false;
                                            this.isLatestVersion = false;
                                            writeLog = false;
                                            if (this.settings.FileOptions.VersionType == ExportVersionType.LastNVersions)
                                            {
                                                versionIndex = versionIndex - 1;
                                            }
                                            // All bypasses CanImportVersion, so every version in
                                            // the collection is written.
                                            if (this.settings.FileOptions.VersionType == ExportVersionType.All || this.CanImportVersion(versionIndex, version.VersionLabel(), version.Created()))
                                            {
                                                this.versionLabelLog = version.VersionLabel().ToString();
                                                // currentSize holds this version's converted size
                                                // and is added to the running total.
                                                this.currentSize = this.ConvertSize(version.Size());
                                                this.sizeLog = this.currentSize.ToString();
                                                this.exportedVersionCount++;
                                                this.totalExportedSize += this.currentSize;
                                                // History keys pair the file's unique id with the
                                                // version id, so each version is tracked apart from
                                                // the others.
                                                this.SetHistoryKeys(this.history, source.UniqueId(), version.Id());
                                                this.WriteFile(destination, version);
                                                // The first successful write clears pending, so the
                                                // finally will not report the file as not exported.
                                                pending = false;
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            // Only a failed version writes a row from this loop;
                                            // successful versions write none here.
                                            writeLog = true;
                                            LogManager.GetInstance().WriteToLog(ConstantsForXPlica.Process, ConstantsForXPlicaExportWrapper.FileVersionExportFail, ex.Message);
                                        }
                                        finally
                                        {
                                            if (writeLog)
                                            {
                                                this.WriteResultLog();
                                            }
                                        }
                                    }
                                }
                            }

                            // Reset again before the current version, so values from the last
                            // version processed do not carry over.
                            this.resultCode = 0;
                            this.descriptionLog = string.Empty;
                            this.detailedInfoMessage = string.Empty;
                            this.operationStatus = string.Empty;
                            this.sizeLog = ConstantsForXPlicaManager.NotApplicable;
                            this.versionLabelLog = ConstantsForXPlicaManager.NotApplicable;
                            this.remarksLog = ConstantsForXPlicaManager.NotApplicable;
                            this.operationStatusTime = DateTime.Now;
                            this.versionLogged = false;
                            this.isLatestVersion = false;
                            writeLog = false;
                            this.versionLabelLog = source.Version().ToString();
                            // currentSize is overwritten with the current file's converted size.
                            this.currentSize = this.ConvertSize(source.Size());
                            this.sizeLog = this.currentSize.ToString();

                            // For LatestVersion, All and LastNVersions the current file is written
                            // unconditionally. Any other type asks CanImportVersion, with index -1
                            // and the modified date.
                            if (this.settings.FileOptions.VersionType == ExportVersionType.LatestVersion
                            || this.settings.FileOptions.VersionType == ExportVersionType.All
                            || this.settings.FileOptions.VersionType == ExportVersionType.LastNVersions
                            || this.CanImportVersion(-1, source.Version(), source.Modified()))
                            {
                                try
                                {
                                    // Checked again because the version loop may have stopped on a
                                    // cancel or on CanProceed.
                                    if (this.CanProceed && !this.canceling)
                                    {
                                        // The current file adds to the total size, but
                                        // exportedVersionCount is not incremented for it.
                                        this.totalExportedSize += this.currentSize;
                                        this.isLatestVersion = true;
                                        this.SetHistoryKeys(this.history, source.UniqueId(), source.Id());
                                        this.WriteFile(destination, source);
                                        pending = false;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A failed current-file write sets writeLog, and pending stays
                                    // true unless a version was already written.
                                    writeLog = true;
                                    LogManager.GetInstance().WriteToLog(ConstantsForXPlica.Process, ConstantsForXPlicaExportWrapper.LatestFileExportFail, ex.Message);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            writeLog = true;
                            // -7 marks an exception during export, and its message becomes the
                            // row's description.
                            this.resultCode = -7;
                            this.descriptionLog = ex.Message;
                            this.operationStatus = ConstantsForXPlica.EXCEPTION;
                            LogManager.GetInstance().WriteToLog(ConstantsForXPlica.Process, ConstantsForXPlicaExportWrapper.FileExportFail, ex.Message);
                        }
                    }
                }
                else
                {
                    // List or file preparation failed. The file counts as skipped; with an
                    // errorDescription the row gets -4 ERROR, otherwise WARNING if no status was
                    // set yet. A status set by the preparation methods is kept.
                    writeLog = true;
                    this.skippedItemCount++;
                    if (!string.IsNullOrEmpty(this.errorDescription))
                    {
                        pending = false;
                        this.resultCode = -4;
                        this.operationStatus = ConstantsForXPlica.ERROR;
                        this.descriptionLog = this.errorDescription;
                    }
                    else if (string.IsNullOrEmpty(this.operationStatus))
                    {
                        pending = false;
                        this.operationStatus = ConstantsForXPlica.WARNING;
                    }
                }
            }
            catch (Exception ex)
            {
                writeLog = true;
                this.resultCode = -7;
                this.descriptionLog = ex.Message;
                this.operationStatus = ConstantsForXPlica.EXCEPTION;
                LogManager.GetInstance().WriteToLog(ConstantsForXPlica.Process, ConstantsForXPlicaExportWrapper.FileExportFail, ex.Message);
            }
            finally
            {
                // Nothing was written while the run may still go on, so the row reports
                // ItemNotExportedTracked when history says it was written, or ItemNotExported
                // otherwise.
                if (pending && this.CanProceed)
                {
                    writeLog = true;
                    if (this.history.Written())
                    {
                        this.operationStatus = ConstantsForXPlica.ItemNotExportedTracked;
                    }
                    else
                    {
                        this.operationStatus = ConstantsForXPlica.ItemNotExported;
                    }
                }
                // Runs for every non-pending outcome, including skips and preparation errors, and
                // uses the operationStatusTime of the last reset.
                if (!pending)
                {
                    this.AddImportedItems(source.ComponentName(), this.operationStatusTime, this.site);
                    ExportErrorTracker.Reset();
                }
                if (writeLog)
                    this.WriteResultLog();

                // Runs for every file. A file skipped in CheckTargetFile has already updated
                // progress there and updates it again here.
                this.UpdateProgress();

                // On cancel, an extra entry names the file with the RIGNORED marker.
                if (this.canceling)
                {
                    ILogWriter logger = LogManager.GetInstance();
                    logger.WriteToLog(ConstantsForXPlica.SiteRecordStatus, ConstantsForXPlicaExportWrapper.FileExportFail, source.ComponentName(), ConstantsForXPlicaExportWrapper.RIGNORED);
                }
            }
        }

        /// <summary>
        /// Export the given list item.
        /// If versions are selected and the list keeps versions, export the matching
        /// item versions first, then export the current item.
        /// </summary>
        /// <param name="source">Source object for export.</param>
        /// <param name="destination">Target folder.</param>
        /// <param name="numberOfRowsAffected">Number of items affected with this operation.</param>
        private void ExportListItem(SPListItem source, SPFolder destination, double numberOfRowsAffected)
        {
            // exported holds the result of the most recent WriteListItem call. The flow matches
            // ExportFile, except that versions are read only when the list keeps at least major
            // versions, the finally also counts pending items as skipped, and the target item is
            // disposed at the end.
            bool exported = false;
            bool writeLog = false;
            bool pending = false;
            try
            {
                this.PrepareExport(source);
                if (this.PrepareListExport(source.ParentList()) && this.PrepareListItemExport(source, 1d))
                {
                    // CheckTargetListItem may also set targetListItem and overwriteExistingItem
                    // for the writes below.
                    if (this.CheckTargetListItem(source, destination, numberOfRowsAffected))
                    {
                        try
                        {
                            pending = true;
                            source.ComponentPath();
                            this.processedItemCount++;
                            this.objectType = ConstantsForXPlica.ListItemObjectType;
                            this.sourceName = source.ComponentName();
                            this.sourceLocation = source.ParentFolder().ComponentName();
                            // The item URL comes from GetListItemUrl, replacing the path set in
                            // PrepareExport.
                            this.sourceUrl = this.GetListItemUrl(source);
                            this.targetName = destination.ComponentName();
                            this.targetLocation = destination.ParentFolder().ComponentName();
                            this.resultCode = 0;
                            this.descriptionLog = string.Empty;
                            this.detailedInfoMessage = string.Empty;
                            this.operationStatus = string.Empty;
                            this.sizeLog = ConstantsForXPlicaManager.NotApplicable;
                            this.versionLabelLog = ConstantsForXPlicaManager.NotApplicable;
                            this.remarksLog = ConstantsForXPlicaManager.NotApplicable;
                            this.operationStatusTime = DateTime.Now;

                            // Versions are read only when a history type is selected and the
                            // list's versioning mode compares at or above MajorVersions.
                            if (this.settings.FileOptions.VersionType != ExportVersionType.LatestVersion && source.ParentList().Properties().Version().Mode() >= SPVersioningMode.MajorVersions)
                            {
                                using (SPListItemVersionCollection versions = source.Versions())
                                {
                                    // Same index trace as for files: 10 versions with
                                    // VersionNRange 3 start at 8, and the first pass passes 7.
                                    int versionIndex = versions.Count;
                                    if (this.settings.FileOptions.VersionType == ExportVersionType.LastNVersions)
                                    {
                                        versionIndex = versionIndex - this.settings.FileOptions.VersionNRange;
                                        versionIndex = versionIndex + 1;
                                    }
                                    foreach (SPListItemVersion version in versions)
                                    {
                                        try
                                        {
                                            if (!this.CanProceed)
                                                break;
                                            if (this.canceling)
                                                break;

                                            this.resultCode = 0;
                                            this.descriptionLog = string.Empty;
                                            this.detailedInfoMessage = string.Empty;
                                            this.operationStatus = string.Empty;
                                            this.sizeLog = ConstantsForXPlicaManager.NotApplicable;
                                            this.versionLabelLog = ConstantsForXPlicaManager.NotApplicable;
                                            this.remarksLog = ConstantsForXPlicaManager.NotApplicable;
                                            this.operationStatusTime = DateTime.Now;
                                            this.versionLogged = false;
                                            this.isLatestVersion = false;
                                            writeLog = false;
                                            if (this.settings.FileOptions.VersionType == ExportVersionType.LastNVersions)
                                            {
                                                versionIndex = versionIndex - 1;
                                            }
                                            // All bypasses CanImportVersion for each item version.
                                            if (this.settings.FileOptions.VersionType == ExportVersionType.All || this.CanImportVersion(versionIndex, version.VersionLabel(), version.Created()))
                                            {
                                                this.versionLabelLog = version.VersionLabel().ToString();
                                                this.sizeLog = this.currentSize.ToString();
                                                this.exportedVersionCount++;
                                                this.totalExportedSize += this.currentSize;
                                                this.SetHistoryKeys(this.history, source.UniqueId(), version.Id());
                                                // targetListItem is passed by ref, so WriteListItem
                                                // can replace the field that the finally later
                                                // disposes.
                                                exported = this.WriteListItem(destination, version, ref this.targetListItem);
                                                // Cleared after the first write attempt that
                                                // returns, whether exported is true or false.
                                                pending = false;
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            writeLog = true;
                                            LogManager.GetInstance().WriteToLog(ConstantsForXPlica.Process, ConstantsForXPlicaExportWrapper.ListItemVersionExportFail, ex.Message);
                                        }
                                        finally
                                        {
                                            if (writeLog)
                                            {
                                                this.WriteResultLog();
                                            }
                                        }
                                    }
                                }
                            }

                            this.resultCode = 0;
                            this.descriptionLog = string.Empty;
                            this.detailedInfoMessage = string.Empty;
                            this.operationStatus = string.Empty;
                            this.sizeLog = ConstantsForXPlicaManager.NotApplicable;
                            this.versionLabelLog = ConstantsForXPlicaManager.NotApplicable;
                            this.remarksLog = ConstantsForXPlicaManager.NotApplicable;
                            this.operationStatusTime = DateTime.Now;
                            this.versionLogged = false;
                            this.isLatestVersion = false;
                            writeLog = false;
                            // The row's version label comes from the current item.
                            this.versionLabelLog = source.Version().ToString();

                            // Uses the same rule as for files: three version types write the
                            // current item unconditionally, and any other asks CanImportVersion
                            // with index -1.
                            if (this.settings.FileOptions.VersionType == ExportVersionType.LatestVersion
                            || this.settings.FileOptions.VersionType == ExportVersionType.All
                            || this.settings.FileOptions.VersionType == ExportVersionType.LastNVersions
                            || this.CanImportVersion(-1, source.Version(), source.Modified()))
                            {
                                try
                                {
                                    if (this.CanProceed && !this.canceling)
                                    {
                                        this.totalExportedSize += this.currentSize;
                                        this.isLatestVersion = true;
                                        this.SetHistoryKeys(this.history, source.UniqueId(), source.Id());
                                        exported = this.WriteListItem(destination, source, ref this.targetListItem);
                                        pending = false;
                                        // UpdateTargetListItem runs only after a successful write,
                                        // and only when ServerVersion is not 1, the same condition
                                        // that gates the key lookup in CheckTargetListItem.
                                        if (exported && this.targetContext.ServerVersion() != 1)
                                        {
                                            this.UpdateTargetListItem(source);
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    writeLog = true;
                                    LogManager.GetInstance().WriteToLog(ConstantsForXPlica.Process, ConstantsForXPlicaExportWrapper.LatestListItemExportFail, ex.Message);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // A failure before or during the writes resets exported and logs -7
                            // with EXCEPTION.
                            exported = false;
                            writeLog = true;
                            this.resultCode = -7;
                            this.descriptionLog = ex.Message;
                            this.operationStatus = ConstantsForXPlica.EXCEPTION;
                            LogManager.GetInstance().WriteToLog(ConstantsForXPlica.Process, ConstantsForXPlicaExportWrapper.ListItemExportFail, ex.Message);
                        }
                    }
                }
                else
                {
                    // Skip handling matches ExportFile: -4 ERROR when an errorDescription exists,
                    // otherwise WARNING if no status was set.
                    writeLog = true;
                    this.skippedItemCount++;
                    if (!string.IsNullOrEmpty(this.errorDescription))
                    {
                        pending = false;
                        this.resultCode = -4;
                        this.operationStatus = ConstantsForXPlica.ERROR;
                        this.descriptionLog = this.errorDescription;
                    }
                    else if (string.IsNullOrEmpty(this.operationStatus))
                    {
                        pending = false;
                        this.operationStatus = ConstantsForXPlica.WARNING;
                    }
                }
            }
            catch (Exception ex)
            {
                exported = false;
                writeLog = true;
                this.resultCode = -7;
                this.descriptionLog = ex.Message;
                // Unlike the inner catch, this outer catch marks the row FAILED instead of
                // EXCEPTION.
                this.operationStatus = ConstantsForXPlica.FAILED;
                LogManager.GetInstance().WriteToLog(ConstantsForXPlica.Process, ConstantsForXPlicaExportWrapper.ListItemExportFail, ex.Message);
            }
            finally
            {
                if (pending && this.CanProceed)
                {
                    writeLog = true;
                    // Unlike ExportFile, a still-pending item is also counted as skipped here.
                    this.skippedItemCount++;
                    if (this.history.Written())
                    {
                        this.operationStatus = ConstantsForXPlica.ItemNotExportedTracked;
                    }
                    else
                    {
                        this.operationStatus = ConstantsForXPlica.ItemNotExported;
                    }
                }
                if (!pending)
                {
                    // The error tracker is reset and the item recorded for every non-pending
                    // outcome.
                    ExportErrorTracker.Reset();
                    this.AddImportedItems(source.ComponentName(), this.operationStatusTime, this.site);
                }
                if (writeLog)
                    this.WriteResultLog();

                // Progress is updated once per list item, whatever the outcome.
                this.UpdateProgress();

                if (this.canceling)
                {
                    ILogWriter logger = LogManager.GetInstance();
                    logger.WriteToLog(ConstantsForXPlica.SiteRecordStatus, ConstantsForXPlicaExportWrapper.ListItemExportFail, source.ComponentName(), ConstantsForXPlicaExportWrapper.RIGNORED);
                }
                // The target item is disposed and cleared after every item, so CheckTargetListItem
                // and CheckTargetFolder start the next item without it.
                if (this.targetListItem != null)
                {
                    this.targetListItem.Dispose();
                    this.targetListItem = null;
                }
            }
        }
    }
}
