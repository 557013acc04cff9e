/*
 * Decides whether one source list item, or one historical version of it, should be written into a
 * destination folder, and then writes it. Both source shapes are reduced to the same shared runner
 * fields (name, path, version, dates, authors, approval), which later import calls and
 * TrackImportProcess read. Skip decisions draw on several inputs: reimport and redo log rows,
 * overwrite-since-last-update comparisons and the since-last-migration incremental check. After a
 * write, the code queues alert ID mappings, workflow instances, self-lookup entries and SharePoint
 * 2003 related-issue entries for later processing. AddAttachment uploads a stream as an attachment
 * through either the x64 updater or the item's own API, then updates counters and the action
 * fields that TrackImportProcess reports.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Windows.Forms;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Spreadsheet;
using DocumentFormat.OpenXml.Wordprocessing;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using Microsoft.SharePoint.Client.WorkflowServices;
using Pelvera.Common.Hashing;
using Pelvera.SharePoint.Libraries.Taxonomy;
using Pelvera.SharePoint.Remoting;
using Pelvera.SOM;
using Pelvera.SOM.SPMetadata;
using Pelvera.Windows.Application.FileAndFolderOperations;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Progress;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.SOM;
using LD = Pelvera.SharePoint.Libraries.Taxonomy;
using OpenXml = DocumentFormat.OpenXml;
using SPContent = Pelvera.XPlica.Exporting.Model.SPContentOptions;
using SPS = Pelvera.XPlica.Exporting.Model.SPStoreTypes;
using SPSRE = Pelvera.XPlica.Exporting.Model.SPStoreTypes.RemoteEndpointSettings;
using TVT = Pelvera.SharePoint.Remoting.SPTaxonomySql.TermValidationType;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
    {
        /// <summary>
        /// Returns true when the source was accepted and handed to an import routine, and false
        /// when it was skipped, unsupported, null or failed. destinationItem is passed by ref so
        /// the import call can replace it, and the alert, workflow and navigation steps then use
        /// the updated item.
        /// </summary>
        private bool WriteListItem(SOMFolder destinationFolder,
            object sourceItem, ref SOMListItem destinationItem)
        {
            // Reset is export of item    
            _isElligleForItemExport = true;
            // These flags are instance fields shared across calls, so they must be reset for every
            // item, or a skip or delete decision from the previous item would carry over.
            _isElligleForItemDelete = false;

            // Starts true and is cleared by each skip condition below, so a supported, non-null
            // source is written unless a check turns it off.
            bool isCreated = true;
            string sourceItemID = string.Empty;
            string sourceFilePath = string.Empty;

            SOMListItem sourceListItem = null;
            
            // XPL-000082 - Item count mismatch between XPlica and SharePoint Logs - Starts
            // Identifies correct count for ignoring empty and blank items in case of 'Export list items as file'.

            string id = string.Empty;
            // Stays false for SharePoint 2003 stores, because it is only read from the item when
            // the store's version family is newer.
            bool hasVersion = false;
            // XPL-000082 - Ends

            _isItemImportFailed = false;
            // These three fields are read after the main try block to queue self-lookup handlers,
            // so they are cleared here to keep values from an earlier item from producing handlers
            // for this one.
            _requiredTitle = string.Empty;
            _isRelatedFieldError = false;
            // Only filled in the since-last-migration incremental branch; an empty value there
            // means no earlier migration and leaves the item eligible.
            string lastMigratedVersion = string.Empty;
            try
            {
                if (sourceItem != null)
                {
                    // 6.6.8.1: Fixed data lost
                    _fileTimeCreatedUtc = DateTime.MinValue;
                    // Both UTC timestamps are set back to MinValue for every item, so a source
                    // that does not supply them cannot inherit the previous item's times.
                    _fileTimeLastModifiedUtc = DateTime.MinValue;
                    // This is an exact type match, not an "is" test, so an object of a derived
                    // type falls through to the final else and is treated as unsupported.
                    if (typeof(SOMListItem).Equals(sourceItem.GetType()))
                    {
                        sourceListItem = sourceItem as SOMListItem;
                        // XPL-000025 Log Textbased Migration error logs - Start
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Reporter.DebugLogModule,
                        Resources.TaskRunnerCore_WriteListItem_CurrentFileRead, sourceListItem.GetTitle(), sourceListItem.GetTimeLastModified().ToString());
                        // XPL-000025 Log Textbased Migration error logs - End

                        if (_isTaskReimport
                            || _isRedo
                            )
                        {
                            // 6.8.1.3: Support to migrate Folders
                            // 6.9.1.1: Fixed issues raised in Log Center support
                            DataRow[] rows = _taskSettings.GetReimportActivityRow(sourceListItem.GetPath(),
                                _sourceIndex.ToString(),
                                sourceListItem.GetVersion().ToString());

                            // Only the first returned row is checked, even if the log holds
                            // several rows for the same path, index and version.
                            if (rows != null && rows.Length > 0)
                            {
                                DataRow row = rows[0];

                                // A row counts only if its path equals the item's path and its
                                // level equals the data level remark. Reimport then turns export
                                // off, and redo marks the existing destination for deletion; both
                                // can apply in the same run.
                                if (row[ReLogDataColumns.Path].ToString()
                                        == sourceListItem.GetPath()
                                    && row[ReLogDataColumns.Level].ToString()
                                        == SRemarks.Datas()
                                    )
                                {
                                    // Remove existing documents
                                    if (_isTaskReimport)
                                    {
                                        _isElligleForItemExport = false;
                                    }

                                    if (_isRedo)
                                    {
                                        _isElligleForItemDelete = true;
                                    }
                                }
                            }
                        }

                        // Only reimport returns early and counts the item as ignored. A redo-only
                        // run goes on, so the destination can be reset further down and written
                        // again.
                        if (!_isElligleForItemExport
                            && _isTaskReimport
                            )
                        {
                            _entryItemIgnored++;
                            return false;
                        }

                        // XPL-000082 - Item count mismatch between XPlica and SharePoint Logs - Starts
                        // Identifies correct count for ignoring empty and blank items in case of 'Export list items as file'.
                        if (sourceListItem.GetStore()
                                .GetVersion()
                                .GetVersionFamily() > SPVersionFamily.SharePoint2003)
                        {
                            // The version history is only checked on stores newer than SharePoint
                            // 2003; it is later passed to ImportListItem.
                            hasVersion = sourceListItem.HasVersions();
                        }
                        // XPL-000082 - Ends

                        sourceItemID = sourceListItem.GetTitle();
                        _fileName = sourceListItem.GetName();
                        sourceFilePath = sourceListItem.GetPath();
                        _actionName = SRemarks.ReadList();
                        _actionSourceFileVersion = sourceListItem.GetVersion().ToString();
                        // A version is major when its minor part is zero, so 3.0 is major and 3.2
                        // is not.
                        _isMajorVersion = sourceListItem.GetVersion().Minor == 0;
                        _fileTimeCreated = sourceListItem.GetTimeCreated();
                        _fileTimeLastModified = sourceListItem.GetTimeLastModified();

                        _fileCreatedBy = sourceListItem.GetCreatedBy();
                        _fileModifiedBy = sourceListItem.GetModifiedBy();
                        _sourceFileCreatedById = sourceListItem.GetCreatedById();
                        _SourceFileModifiedById = sourceListItem.GetModifiedById();
                        _fileContentType = sourceListItem.GetContentType();
                        _fileApprovalStatus = sourceListItem.GetApprovalStatus();
                        _fileApproverComments = sourceListItem.GetApproverComments();

                        // Reports the read step to the runner UI with the current item index
                        // before any write is attempted.
                        UpdateRunnerUI(SRemarks.ReadList(), _index,
                            UIUpdateState.Migration);
                    }
                    else if (typeof(SOMListItemVersion).Equals(sourceItem.GetType()))
                    {
                        // Version branch: name, path, creation time and creator come from the
                        // parent item, but the modified time, modifier, content type and approval
                        // values come from this version.
                        SOMListItemVersion list = sourceItem
                            as SOMListItemVersion;

                        sourceListItem = list.GetItem();
                        // XPL-000025 Log Textbased Migration error logs - Start
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Reporter.DebugLogModule,
                        Resources.TaskRunnerCore_WriteListItem_CurrentFolderRead, sourceListItem.GetTitle(), list.GetTimeLastModified().ToString());
                        // XPL-000025 Log Textbased Migration error logs - End

                        if (_isTaskReimport)
                        {
                            // 6.8.1.3: Support to migrate Folders
                            // 6.9.1.1: Fixed issues raised in Log Center support
                            DataRow[] rows = _taskSettings.GetReimportActivityRow(
                                list.GetItem().GetPath(),
                                _sourceIndex.ToString(),
                                list.GetVersionLabel().ToString()
                                );
                            // Unlike the list item branch, a match here also needs the logged
                            // source version to equal this version's label, so each version of an
                            // item is skipped or kept on its own.
                            if (rows.Length > 0)
                            {
                                DataRow row = rows[0];

                                if (row[ReLogDataColumns.Path].ToString()
                                        == list.GetItem().GetPath()
                                    && row[ReLogDataColumns.Level].ToString()
                                        == SRemarks.Datas()
                                    && row[ReLogDataColumns.SourceVersion].ToString()
                                        == list.GetVersionLabel().ToString()
                                    )
                                {
                                    _isElligleForItemExport = false;
                                }
                            }
                        }

                        // A version skipped by reimport returns false without adding to
                        // _entryItemIgnored, unlike the list item branch.
                        if (!_isElligleForItemExport)
                        {
                            return false;
                        }

                        int itemId = list.GetItem().GetID();
                        // The numeric item ID is only captured in this branch; it backs the
                        // self-lookup handler ID when no list item is available.
                        id = itemId.ToString();
                        sourceItemID = list.GetItem().GetTitle();
                        _fileName = list.GetItem().GetName();
                        sourceFilePath = list.GetItem().GetPath();
                        // The action name is built from the version label, for example the folder
                        // version remark, then 2.0, then the data remark, so the log shows which
                        // version was read.
                        _actionName = SRemarks.GetFolderVersion()
                            + list.GetVersionLabel().ToString() + SRemarks.Datas_2();
                        _actionSourceFileVersion = list.GetVersionLabel().ToString();
                        _isMajorVersion = list.GetVersionLabel().Minor == 0;
                        _fileTimeCreated = list.GetItem().GetTimeCreated();
                        _fileTimeLastModified = list.GetTimeLastModified();
                        _fileCreatedBy = list.GetItem().GetCreatedBy();
                        _fileModifiedBy = list.GetModifiedBy();
                        _sourceFileCreatedById = list.GetItem().GetCreatedById();
                        // The version's creator ID is stored as the modifier ID for this version.
                        _SourceFileModifiedById = list.GetCreatedById();
                        _fileContentType = list.GetContentType();
                        _fileApprovalStatus = list.GetApprovalStatus();
                        _fileApproverComments = list.GetApproverComments();

                        UpdateRunnerUI(_actionName, _index,
                            UIUpdateState.Migration);
                    }
                    else
                    {
                        // Any other source type is not an error: it is simply not written, and no
                        // action fields are set.
                        isCreated = false;
                    }

                    // Two mutually exclusive checks follow, for an existing destination: overwrite
                    // only when the source is newer, or the incremental
                    // update-since-last-migration check.
                    if (isCreated)
                    {
                        // 6.6.7.3: Bug fixed, to update the folder only if older versions is larger than source if overwrite is enabled
                        if (destinationItem != null && destinationItem.Exists
                            && _isSinceLastUpdateUsed)
                        {
                            bool isSourceVersionLargeLocal = false;
                            // The destination's version label, compared against the source version
                            // when the export covers more than the latest version.
                            string vl = destinationItem.GetVersion().ToString();

                            // 6.6.8.2: Fixed COlumndcoversion for double values
                            // 7.0.0.5: Support for support all FileVersion Type
                            if (_taskSettings.FileOptions.VersionType
                                !=
                                Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LatestVersion)
                            {
                                // XPL-000025 Log Textbased Migration error logs - Start
                                try
                                {
                                    // Version labels are compared as versions, e.g. "1.10" > "1.9"
                                    // gives true. A label that does not parse throws here, is
                                    // logged and leaves the flag false, so only the timestamp then
                                    // decides.
                                    isSourceVersionLargeLocal = new Version(_actionSourceFileVersion) 
                                        > new Version(vl);
                                }
                                catch (Exception excepVersion)
                                {
                                    // A parse failure only logs and leaves the version flag false,
                                    // so the modified-time comparison alone decides.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Reporter.DebugLogModule, 
                                        Resources.TaskRunnerCore_WriteListItem_FileVersionException, excepVersion.Message);
                                }
                                // XPL-000025 Log Textbased Migration error logs - End
                            }

                            // Non-short-circuit OR: the item is written if the source was modified
                            // strictly later than the destination or has a larger version. For
                            // example, equal times and versions 2.0 versus 2.0 give false, and the
                            // item is ignored.
                            isCreated = DateTime.Compare(_fileTimeLastModified, destinationItem.GetTimeLastModified()) >
                                0 |
                                isSourceVersionLargeLocal;
                            if (!isCreated)
                            {
                                // Result code 2 with the Ignored status marks a deliberate skip,
                                // and TrackImportProcess records it right away, since no import
                                // call will follow.
                                _actionResult = 2;
                                _actionStatus = SRemarks.Ignored();
                                TrackImportProcess();
                            }
                        }
                        else if (
                            (destinationItem != null)
                            && (destinationItem.Exists)
                            && (_taskSettings.ItemOptions.ItemAction == ItemActionOptions.Update)
                            && (_taskSettings.IncrementalMode == IncrementalModes.SinceLastMigration)
                            )
                        {
                            // Incremental will work only on update
                            try
                            {
                                // Incremental mode compares the source version with the last
                                // migrated version for the same path. For example, 3.0 against 2.5
                                // gives true, and 2.5 against 2.5 gives false.
                                lastMigratedVersion = GetLastMigratedVersion(sourceFilePath);

                                Version version = new Version(_actionSourceFileVersion);

                                if (!string.IsNullOrEmpty(lastMigratedVersion))
                                {
                                    // If there is no recorded version, this comparison never runs
                                    // and isCreated stays true, so the item is treated as new.
                                    Version oldVersion = new Version(lastMigratedVersion);

                                    isCreated = version > oldVersion;
                                }
                            }
                            catch (Exception excepVersion)
                            {
                                // XPL-000025 Log Textbased Migration error logs - Start
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Reporter.DebugLogModule, 
                                    Resources.TaskRunnerCore_WriteListItem_FileVersionMatchException, excepVersion.Message);
                                // XPL-000025 Log Textbased Migration error logs - End
                            }
                        }
                    }
                }
                else
                {
                    // A null source is not written and sets no action status.
                    isCreated = false;
                }

                // 6.6.3.3: Start 
                // REdo Support
                if (_isElligleForItemDelete
                    && destinationItem != null
                    && destinationItem.Exists
                    )
                {
                    // Redo with an existing destination: library files only have their status
                    // reset here. Other destinations are logged as an invalid library model with
                    // result -1 and counted as errors, but isCreated is not changed by this
                    // branch.
                    if (destinationItem.IsLibraryFile())
                    {
                        ((SPObject)destinationItem).ResetStatus();
                    }
                    else
                    {
                        _actionStatusIndex = -5;
                        _actionResult = -1;
                        _actionStatus = SRemarks.Cancel();
                        _actionRemarks = Resources.TasRunnerCore_InvalidLibraryModel;
                        _actionDestination = destinationFolder.GetPath();
                        // XPL-000025 - Error position in Log Up & Down count - STARTS
                        _entryItemErrors++;
                        // XPL-000025 - Error position in Log Up & Down count - ENDS
                    }
                }

                if (isCreated)
                {
                    // The new file name is resolved from the source path before GetUploadFileName
                    // adjusts the title used as sourceItemID in later logging and handlers.
                    RetrieveNewNameForFile(sourceFilePath);
                    sourceItemID = GetUploadFileName(sourceItemID);

                    // The status is reset before the import so state left from an earlier
                    // operation on the same destination object is cleared. After this, a
                    // destination list in category 1 gets the item as a file through the
                    // attachment route, and any other category gets a direct list item import.
                    if (destinationItem != null)
                    {
                        // Always reset status
                        ((SPObject)destinationItem).ResetStatus();
                    }

                    // 6.9.10.2: Fixed File category not equal to 2
                    if (_destinationList.GetCategory() == 1)
                    {
                        // Attchment to file
                        ImportListItemAttachmentAsFile(sourceListItem, destinationFolder);
                    }
                    else
                    {
                        // Migrate directly form list items
                        ImportListItem(sourceListItem, destinationFolder,
                            hasVersion, ref destinationItem, sourceFilePath);
                    }

                    // 6.9.0.2: To send Alert persisting the SharePoint ID
                    // 7.0.0.9: Fixed erroneous/incomplete migration of alerts
                    if (_taskSettings.SharePointContentOptions.AlertOption ==
                            Pelvera.XPlica.Exporting.Model.SPContentOptions.AlertOptions.Migrate
                        && _itemIdTable != null && sourceListItem != null && destinationItem != null)
                    {
                        // Maps the source item ID to the destination ID for alert migration. When
                        // several versions of one item pass through here, only the first mapping
                        // is kept, and later ones do not throw a duplicate-key error.
                        if (!_itemIdTable.ContainsKey(sourceListItem.GetID()))
                        {
                            _itemIdTable.Add(sourceListItem.GetID(), destinationItem.GetID());
                        }
                    }

                    // 6.9.0.7: Adopted/Latest OOTB 2010 support for WF 2013
                    // 7.0.0.4: Fixed workflows not migrated if a Sharepoint site has both 2010 and 2013 versions
                    if (_taskSettings.SharePointContentOptions.WorkflowOption ==
                            Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowSettings.Migrate
                        && _taskSettings.SharePointContentOptions.WorkflowType != SPContentOptions.WorkflowTypes.None
                        && _workflowInstances != null && sourceListItem != null && destinationItem != null)
                    {
                        // Workflow instances are keyed by the destination item and only recorded
                        // when the source has at least one. They are copied into a new list so the
                        // dictionary holds its own list of the same instances.
                        if (!_workflowInstances.ContainsKey(destinationItem))
                        {
                            if (sourceListItem.GetWorkflowInstances().Count > 0)
                            {
                                List<SOMWorkflowInstance> workflowInstances = new List<SOMWorkflowInstance>();

                                foreach (SOMWorkflowInstance workflowInstance in sourceListItem.GetWorkflowInstances())
                                {
                                    workflowInstances.Add(workflowInstance);
                                }

                                _workflowInstances.Add(destinationItem, workflowInstances);
                            }
                        }
                    }

                    // SharePoint 2013 workflow associations are only collected in site-level
                    // migrations where both the source and destination stores are in the 2013
                    // family, and only once per destination item.
                    if (_isSiteLevelMigration
                        && _taskSettings.SharePointContentOptions.WorkflowOption ==
                            Pelvera.XPlica.Exporting.Model.SPContentOptions.WorkflowSettings.Migrate
                        && _taskSettings.SharePointContentOptions.WorkflowType != SPContentOptions.WorkflowTypes.None
                        && _workflowInstances2013 != null && sourceListItem != null && destinationItem != null
                        && sourceListItem.GetList().GetStore().GetVersion().GetVersionFamily() == SPVersionFamily.SharePoint2013 &&
                        destinationItem.GetList().GetStore().GetVersion().GetVersionFamily() == SPVersionFamily.SharePoint2013
                        && !_workflowInstances2013.ContainsKey(destinationItem))
                    {
                        List<string> associations = GetWorkflowInstances2013(sourceListItem);

                        // An empty association list adds nothing, so later lookups for this
                        // destination find no entry.
                        if (associations.Count > 0)
                        {
                            _workflowInstances2013.Add(destinationItem, associations);
                        }
                    }
                }
            }
            catch (Exception writeException)
            {
                // Any failure while reading, deciding or importing ends up here: the item counts
                // as not created, and the action fields get status index -5, result -1, the
                // cancelled status and the exception message.
                isCreated = false;
                // XPL-000025 Log Textbased Migration error logs - Start
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Reporter.ExceptionLogModule, 
                Resources.TaskRunnerCore_WriteListItem_FileMigrationException, writeException.Message);
                // XPL-000025 Log Textbased Migration error logs - End
                _actionStatusIndex = -5;
                _actionResult = -1;
                _actionStatus = SRemarks.Cancelled();
                _actionRemarks = writeException.Message;
            }

            try
            {
                // Self-lookup follow-up only runs when the import reported a related-field error
                // for a created item. _requiredTitle holds comma-separated titles, and each one
                // becomes a queued handler.
                if ((_isItemImportFailed && _isRelatedFieldError) && isCreated)
                {
                    string[] title = _requiredTitle.Split(',');
                    int i = 0;
                    // XPL-000025 Log Textbased Migration error logs - Start
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Reporter.DebugLogModule, 
                        Resources.TaskRunnerCore_WriteListItem_FileMigrationException, 
                        sourceFilePath, sourceItemID, _actionSourceFileVersion, _requiredTitle);
                    // XPL-000025 Log Textbased Migration error logs - End
                    foreach (string temp in title)
                    {
                        // For example, "A, B" gives two handlers with required titles "A" and "B";
                        // only the first has IsDuplicate false, and the rest are marked as
                        // duplicates of the same source item.
                        SelfLookupHandler handler = new SelfLookupHandler();
                        if (sourceListItem != null)
                        {
                            // The list item's own ID is preferred, and the captured version-branch
                            // ID is used only when no list item is available.
                            handler.ID = sourceListItem.GetID().ToString();
                        }
                        else
                        {
                            handler.ID = id;
                        }
                        handler.Title = sourceItemID;
                        handler.RequiredTitle = temp.Trim();
                        handler.SourceVersion = _actionSourceFileVersion;
                        handler.SourcePath = sourceFilePath;
                        handler.TargetPath = destinationFolder.GetPath();
                        handler.IsItemExists = false;
                        if (i > 0)
                        {
                            handler.IsDuplicate = true;
                        }
                        else
                        {
                            handler.IsDuplicate = false;
                        }
                        _selfLookupHandler.Add(handler);
                        i++;
                    }
                }

                // Navigation links are only rewritten for plain list item sources, not versions. A
                // failure here is logged and does not change the return value.
                if (isCreated && sourceItem != null && sourceItem.GetType() == typeof(SOMListItem)
                    && destinationItem != null)
                {
                    // MAnipulate Link url
                    SOMListItem sourceListDocItem = sourceItem as SOMListItem;

                    try
                    {
                        UpdateNavigationLink(_sourceList.GetStore(), _destinationList.GetStore(),
                            sourceListDocItem.GetPath(), destinationItem.GetPath());
                    }
                    catch (Exception navigationURLException)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Reporter.ErrorLogModule, 
                            Resources.TaskRunnerCore_WriteListItem_NavigationError, navigationURLException.Message);
                    }
                }

                try
                {
                    // Only SharePoint 2003 lists with base template 1100 take this path. Their
                    // issue ID, related issues and title field values are queued so links between
                    // issues can be rebuilt once target IDs exist.
                    if ((isCreated) && (_sourceList.GetStore().GetVersion().GetVersionFamily()
                        == SPVersionFamily.SharePoint2003)
                        && (_sourceList.GetBaseTemplate() == 1100)
                        && (sourceItem != null) && (sourceItem.GetType() == typeof(SOMListItem))
                        && (destinationItem != null))
                    {
                        // MOSS SP 2003 Document Issue Field
                        RelatedIssueHandler handler1 = new RelatedIssueHandler();
                        SOMListItem sourceListDocItem =
                            sourceItem as SOMListItem;
                        handler1.SourceItemID = id;
                        handler1.SourceIssueID =
                            sourceListDocItem.GetFieldValues()[XPlicaString.Issue_ID].ToString();
                        handler1.SourceRelatedID =
                            sourceListDocItem.GetFieldValues()[XPlicaString.Related_Issues].ToString();
                        handler1.TargetItemID = destinationItem.GetID().ToString();
                        handler1.TitleValue =
                            sourceListDocItem.GetFieldValues()[XPlicaString.ID_UpdateCheckIn].ToString();
                        _issueListHandler.Add(handler1);
                    }
                }
                catch (Exception linkException)
                {
                    // This failure is logged only; the item still counts as created.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Reporter.ErrorLogModule,
                        Resources.TaskRunnerCore_WriteListItem_IncrementalCheckError, linkException.Message);
                }
            }
            catch (Exception sharepointException)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Reporter.ErrorLogModule, 
                    Resources.TaskRunnerCore_WriteListItem_RelatedIssueCheckError, sharepointException.Message);
            }

            // The action fields set along the way stay as they are for the caller and
            // TrackImportProcess, whatever the return value.
            return isCreated;
        }

        /// <summary>
        /// Returns false for a null target and also when the attachment check throws; the exception
        /// is only written to the debug log.
        /// </summary>
        private bool CheckAttachmentAlreadyExists(SOMListItem targetItem, string fileName)
        {
            bool documentExist = false;
            try
            {
                if (targetItem != null)
                {
                    documentExist = targetItem.HasAttachment(fileName);
                }
            }
            catch (System.Exception attachmentException)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Reporter.DebugLogModule,
                    Resources.TaskRunnerCore_WriteListItem_DocumentCheckError, 
                    attachmentException.Message);
            }
            return documentExist;
        }

        /// <summary>
        /// The stream is read from its start and may be closed on the x64 path, so callers should
        /// not rely on it afterwards. An import is only tracked when an upload was attempted, that
        /// is, when no attachment with the final name already exists.
        /// </summary>
        private void AddAttachment(Stream stream, SOMListItem targetItem,
            string fileName)
        {
            byte[] temp = null;
            string result = string.Empty;
            bool incrementItemCount = false;
            bool documentExists = false;

            // Rewinds the stream so a stream that was already read is uploaded in full; this needs
            // a seekable stream.
            stream.Position = 0;
            try
            {
                // May return a different file name and sets documentExists through ref. When the
                // attachment is already there, nothing is uploaded and no tracking happens.
                fileName = DetectFileAttachmentExistenceAndGetAlternateFileName(targetItem, fileName,
                    ref documentExists);

                // Upload it only in target
                if (!documentExists)
                {
                    // Set before the upload so the finally block tracks the attempt even if the
                    // upload throws.
                    incrementItemCount = true;

                    // 6.9.8.2: Checked-in/Write message added for "Add Attachment" item
                    // 6.9.8.2: Added support to turn-off attachment-manangement-api option (only for 2013)
                    if ((2147483647L > stream.Length)
                        && (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                        && _destinationList.GetStore()
                            .GetVersion().GetVersionFamily() < SPVersionFamily.SharePoint2010)
                    {
                        // Older SharePoint versions wont support x64 API using managed API
                        using (BinaryReader reader = new BinaryReader(stream))
                        {
                            // The whole stream is read into memory. Disposing the reader at the
                            // end of the using block also closes the stream passed in.
                            temp = reader.ReadBytes((int)stream.Length);
                            result = _x64updater.AddAttachment(targetItem, fileName, temp);
                            // A non-empty result means the upload failed; the file name and an
                            // already-exists suffix are appended so the remark names the
                            // attachment.
                            if (!string.IsNullOrEmpty(result))
                            {
                                result = result + XPlicaString.UnderScore + fileName +
                                    XPlicaString.File_already_exists;
                            }

                            temp = null;
                        }
                    }
                    else
                    {
                        // When versioning is on, the attachment check works in published mode
                        // unless the task option allows attachments regardless of version.
                        bool isPublished = targetItem.GetList().IsVersioningEnabled()
                            && !_taskSettings.ItemOptions.AddAttachmentRegardlesOfVersion;

                        // When the item refuses the attachment, the result is set to the
                        // attachment API error text, so the failure branch below reports it.
                        if (targetItem.CanAddAttachment(isPublished))
                        {
                            result = targetItem.AddAttachment(fileName, stream);

                            if (!string.IsNullOrEmpty(result))
                            {
                                result = result + XPlicaString.UnderScore + fileName +
                                    XPlicaString.File_already_exists;
                            }
                        }
                        else
                        {
                            // 6.9.8.2: Error handling for Attachment API
                            result = Resources.Error_AddAttachmentAPI_SP2010;
                        }
                    }

                    // An empty result means success, and the counters and sizes are updated.
                    // _fileSize is in kilobytes, so 2 KB adds 2048 to the progress byte total, but
                    // only when the source list category is not 1.
                    if (string.IsNullOrEmpty(result))
                    {
                        _attachmentsCreated++;
                        _exportedSize += _fileSize;

                        // 6.9.0.3: While importing the list (empty) as file - zero sized table
                        if (_sourceList.GetCategory() != 1)
                        {
                            // Convert to bytes (it comes as KB)
                            double progressFileSize = _fileSize * 1024;
                            _currentFileSize += progressFileSize;
                        }

                        _actionStatus = SRemarks.Migrated();
                        // The overall size total is kept in the same kilobyte units as _fileSize.
                        _overallSize += (ulong)_fileSize;

                        // 6.5.0.1: Updated: Source & Target Version
                        _actionDestination = _destinationList.GetPath() + XPlicaString.Backword
                            + targetItem.GetID() + XPlicaString.AttachmentNameSeparator + fileName;

                        // The item is saved only after a successful attachment.
                        targetItem.Update();
                    }
                    else
                    {
                        // Result -4 marks an attachment failure, with the error text kept as the
                        // remark and the item path as the destination.
                        _actionResult = -4;
                        _actionRemarks = result;
                        _actionDestination = targetItem.GetPath();
                        _actionStatus = Resources.Error_AddAttachmentAPI_SP2010;
                    }
                }
            }
            catch (System.Exception attachmentException)
            {
                // An exception also gives result -4 and the attachment error status; the message
                // goes only to the debug log.
                _actionResult = -4;
                _actionStatus = Resources.Error_AddAttachmentAPI_SP2010;
                // Do Log
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Reporter.DebugLogModule,
                    Resources.BackUpFile_AttachmentCreationException, attachmentException.Message);
            }
            finally
            {
                // Runs on success, on failure and after exceptions, but only when an upload was
                // attempted, so an existing attachment never produces a tracked entry.
                if (incrementItemCount)
                {
                    TrackImportProcess();
                }
            }
        }
    }
}
