/*
 * Part of TaskRunnerCore with three jobs. First, it copies source system data (created and
 * modified dates, author, editor, approval status) onto an imported SharePoint folder's list item,
 * with versioning switched off for the change. Second, it creates, appends to and closes three
 * delimited activity log files. Third, it tracks the result of each action to decide whether
 * updating may go on, and publishes progress to the UI. The _action* fields are shared state:
 * other code fills them, TrackUpdateProcess writes them out, then clears status, remarks and info.
 * CreateTaskActivityPersistance must run before any Track* method can write, and
 * CloseTaskActivityPersistance releases the writers afterwards.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Security;
using System.Text;
using System.Web.Services;

using Microsoft.SharePoint.Client;

using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.ObjectModel;

using Pelvera.Dockit.AllList.Updating.ListManagement;
using Pelvera.Dockit.AllList.Updating.PersistentObject;
using Pelvera.Dockit.AllList.Updating.ProcessManagement;
using Pelvera.DocKIT.AllList.Updating.Schema;

using Pelvera.XPlica.Exporting;

using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.Usage;
using Pelvera.Windows.Application.Logging;
using TaskRunnerStatusUpdateEventSource = Pelvera.DocKIT.TaskRunnerStatusUpdateEventSource;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    // This section covers process related methods of TaskRunnerCore

    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Writes system data to the folder's list item only when mapping settings exist and some
        /// folder metadata option needs it. It works only when the destination list's settings
        /// compare equal to those of the list that actually holds the folder. Any exception is
        /// logged as a system error and swallowed, so the caller is not told of the failure.
        /// </summary>
        private void UpdateSystemData(Folder folder)
        {
            try
            {
                // With no mapping settings the method does nothing at all.
                if (_mappingSettings != null)
                {
                    // check for updation require
                    if (_taskSettings.Metadata.ImportFolderCreatedDate || _taskSettings.Metadata.ImportFolderModifiedDate
                        || _taskSettings.Metadata.ImportFolderCreatedBy || _taskSettings.Metadata.ImportFolderModifiedBy
                        || _taskSettings.Metadata.FolderContentApprovalStatus != MetadataContentApprovalStatusOptions.Fixed)
                    {
                        // load the currently imported folder
                        ClientContext context = folder.RemotingObject.RequestManager.GetClientContext(folder.RemotingObject.GetSiteUrl());
                        // The server-relative URL addresses the folder through the web, and
                        // ListItemAllFields gives the list item behind it, whose system fields are
                        // written below.
                        string folderUrl = folder.GetServerRelativeUrl();

                        Microsoft.SharePoint.Client.ListItem folderItem = context.Web.GetFolderByServerRelativeUrl(folderUrl).ListItemAllFields;
                        Microsoft.SharePoint.Client.List parentList = folderItem.ParentList;

                        // The current user's Id is loaded because the Author and Editor fallbacks
                        // below use it. The single ExecuteQuery fills the list and item so
                        // SPListSettings can read the parent list's properties.
                        context.Load(context.Web.CurrentUser, user => user.Id);
                        context.Load(parentList);
                        context.Load(folderItem);
                        context.ExecuteQuery();

                        SPListSettings destinationListSettings = new SPListSettings(_destinationList);
                        // This snapshot of the imported list is also the source the finally block
                        // uses to restore versioning, minor versions and moderation.
                        SPListSettings importedListSettings = new SPListSettings(parentList);

                        // check whether both are of same list settings
                        if (destinationListSettings.Compare(importedListSettings))
                        {
                            // Becomes true once the approval status has been handled inside the
                            // scope, so the separate write after the scope does not run again.
                            bool isResubmitted = false;

                            SPListSettings resultantListSettings;

                            // The scoped batch runs only when a date or user option is on. A setup
                            // where only the approval status option needs work skips straight to
                            // the check after the scope.
                            if (_taskSettings.Metadata.ImportFolderCreatedDate || _taskSettings.Metadata.ImportFolderModifiedDate
                                || _taskSettings.Metadata.ImportFolderCreatedBy || _taskSettings.Metadata.ImportFolderModifiedBy)
                            {
                                // used to avoid version increment
                                ExceptionHandlingScope scope = new ExceptionHandlingScope(context);

                                using (scope.StartScope())
                                {
                                    using (scope.StartTry())
                                    {
                                        // A moderated destination with a Fixed status gets the
                                        // status and comment written before the list settings
                                        // change.
                                        if (_destinationList.IsModerationEnabled() && _contentApprovalStatus == XPlicaListManagement12.SPContentApprovalStatusType.Fixed)
                                        {
                                            folderItem[PropertyNames.ContentApprovalStatus] = (int)_contentApprovalStatus;
                                            folderItem[PropertyNames.ContentApprovalStatusComment] = _contentApprovalStatusComment;
                                            folderItem.Update();
                                            isResubmitted = true;
                                        }
                                        else if (!_destinationList.IsModerationEnabled() && _destinationList.IsModerationRequired())
                                        {
                                            parentList.EnableModeration = true;
                                            parentList.Update();
                                        }

                                        // Versioning is off while Created, Modified, Author and
                                        // Editor are overwritten, so the Update below does not add
                                        // a version.
                                        parentList.EnableVersioning = false;
                                        parentList.Update();

                                        if (_taskSettings.Metadata.ImportFolderCreatedDate)
                                        {
                                            // A UTC value equal to DateTime.MinValue means no UTC
                                            // time was captured, so the local time is used. For
                                            // example, a default(DateTime) in
                                            // _folderTimeCreatedUtc makes CompareTo return 0 and
                                            // picks _folderTimeCreated.
                                            if (_folderTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                                            {
                                                folderItem[PropertyNames.Created] = _folderTimeCreated;
                                            }
                                            else
                                            {
                                                folderItem[PropertyNames.Created] = _folderTimeCreatedUtc;
                                            }
                                        }

                                        if (_taskSettings.Metadata.ImportFolderModifiedDate)
                                        {
                                            if (_folderTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                                            {
                                                folderItem[PropertyNames.Modified] = _folderTimeLastModified;
                                            }
                                            else
                                            {
                                                folderItem[PropertyNames.Modified] = _folderTimeLastModifiedUtc;
                                            }
                                        }

                                        // Overwrite created by when ImportFolderCreatedBy or folderCreatedById  doesn't exists.
                                        if (_taskSettings.Metadata.ImportFolderCreatedBy)
                                        {
                                            // DefaultUserId means no source user was resolved, so
                                            // the current user becomes the author. When the option
                                            // is off, the author is still set to the current user
                                            // in the else branch.
                                            if (_folderCreatedById == PropertyNames.DefaultUserId)
                                            {
                                                folderItem[PropertyNames.Author] = context.Web.CurrentUser.Id;
                                            }
                                            else
                                            {
                                                folderItem[PropertyNames.Author] = _folderCreatedById;
                                            }
                                        }
                                        else
                                        {
                                            folderItem[PropertyNames.Author] = context.Web.CurrentUser.Id;
                                        }

                                        // Overwrite modified by when ImportFolderModifiedBy or folderModifiedById doesn't exists.
                                        if (_taskSettings.Metadata.ImportFolderModifiedBy)
                                        {
                                            // Editor follows the same rule as Author: the source
                                            // id is used only when the option is on and an id
                                            // other than DefaultUserId is known.
                                            if (_folderModifiedById == PropertyNames.DefaultUserId)
                                            {
                                                folderItem[PropertyNames.Editor] = context.Web.CurrentUser.Id;
                                            }
                                            else
                                            {
                                                folderItem[PropertyNames.Editor] = _folderModifiedById;
                                            }
                                        }
                                        else
                                        {
                                            folderItem[PropertyNames.Editor] = context.Web.CurrentUser.Id;
                                        }

                                        // On a moderated destination, a Fixed status is written
                                        // with moderation switched off for the imported list. A
                                        // Submitted status is only flagged, so neither this block
                                        // nor the later one writes it.
                                        if (_destinationList.IsModerationEnabled())
                                        {
                                            if (_contentApprovalStatus == XPlicaListManagement12.SPContentApprovalStatusType.Fixed)
                                            {
                                                parentList.EnableModeration = false;
                                                parentList.Update();
                                                folderItem[PropertyNames.ContentApprovalStatus] = (int)_contentApprovalStatus;
                                                folderItem[PropertyNames.ContentApprovalStatusComment] = _contentApprovalStatusComment;
                                                isResubmitted = true;
                                            }
                                            else if (_contentApprovalStatus == XPlicaListManagement12.SPContentApprovalStatusType.Submitted)
                                            {
                                                isResubmitted = true;
                                            }
                                        }

                                        // One Update queues every field change made above. Nothing
                                        // reaches the server until the ExecuteQuery after the
                                        // scope.
                                        folderItem.Update();
                                    }
                                    // The empty catch lets a server-side error in the try part be
                                    // handled there, so execution reaches the finally part.
                                    using (scope.StartCatch())
                                    {

                                    }
                                    using (scope.StartFinally())
                                    {
                                        // Versioning, minor versioning and moderation are restored
                                        // from the snapshot, undoing the changes made at any point
                                        // above.
                                        parentList.EnableVersioning = importedListSettings.VersioningEnabled;
                                        parentList.EnableMinorVersions = importedListSettings.MinorVersioningEnabled;
                                        parentList.EnableModeration = importedListSettings.ModerationEnabled;
                                        parentList.Update();
                                    }
                                }

                                // Sends the whole scoped batch and reloads the item, so the
                                // approval write below works on its current state.
                                context.Load(folderItem);
                                context.ExecuteQuery();
                            }

                            // This runs for a moderated destination when the scope did not already
                            // handle the status and the folder approval option is not Fixed. It is
                            // also reached when no date or user option was set, and it writes the
                            // status in its own request.
                            if (_destinationList.IsModerationEnabled() == true && isResubmitted == false &&  _taskSettings.Metadata.FolderContentApprovalStatus != MetadataContentApprovalStatusOptions.Fixed)
                            {
                                folderItem[PropertyNames.ContentApprovalStatus] = (int)_contentApprovalStatus;
                                folderItem[PropertyNames.ContentApprovalStatusComment] = _contentApprovalStatusComment;
                                folderItem.Update();
                                context.ExecuteQuery();
                            }

                            // Built from parentList's current client-side properties, which after
                            // the finally block hold the restored values. A mismatch with the
                            // destination is only logged, not reverted.
                            resultantListSettings = new SPListSettings(parentList);

                            if (!destinationListSettings.Compare(resultantListSettings))
                            {
                                // Log the modified settings
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(PropertyNames.UserError, PropertyNames.ListSettingsAlterationError,
                                    PropertyNames.ImportedListSettingsMightAltered, PropertyNames.ExportedListHandleForSPObject);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The failure is logged with the exception message, and the method then returns
                // normally.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(PropertyNames.SystemError, PropertyNames.ListSettingsUpdationCanceled,
                    PropertyNames.DataInListSettingsMightMissing, ex.Message);
            }
        }
    }

    // This section covers persistence of result of TaskRunnerCore
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {

        /// <summary>
        /// The task runner status update event source
        /// </summary>
        public TaskRunnerStatusUpdateEventSource TaskRunnerEventSource
        {
            get
            {
                return _eventSource;
            }
        }

        /// <summary>
        /// To get activity process count table.
        /// </summary>
        public ExportProcessResult ListItemProcessCountSet
        {
            get
            {
                // Becomes null after CloseTaskActivityPersistance disposes the result.
                return _exportProcessResult;
            }
        }

        /// <summary>
        /// Creates the task activity persistance.
        /// </summary>
        /// <param name="activityLogPath">The activity log path.</param>
        public bool CreateTaskActivityPersistance(string activityLogPath)
        {
            // Returns false and logs a system error on any exception, so callers must check the
            // result before relying on the writers.
            bool isSuccess = false;
            try
            {
                // The activity path is used as a prefix; the folder names joined to it carry their
                // separators.
                _activityLogPath = activityLogPath + PropertyNames.ActivityLogFolder;
                // Only the activity log folder is created here; the task-run updation path is just
                // stored.
                _taskRunUpdationPath = activityLogPath + PropertyNames.TaskRunUpdationFolder;
                if (!Directory.Exists(_activityLogPath))
                {
                    Directory.CreateDirectory(_activityLogPath);
                }

                // The product delimiter is used when set. An empty one falls back to the
                // PropertyNames default, and every tracker repeats this rule so all files share
                // one delimiter.
                string delimiter = Product.JetTextDelimiter;

                if (delimiter == string.Empty)
                {
                    delimiter = PropertyNames.JetTextDelimiter;
                }

                // The false argument overwrites any earlier file, and the file is written as
                // UTF-16. The nine quoted header names match the order of the values
                // TrackUpdateProcess writes.
                _activityLogWriter = new StreamWriter(_activityLogPath + PropertyNames.ActivityLogTable, false, Encoding.Unicode);
                _activityLogWriter.WriteLine(StringFormat.DoubleQuotes(PropertyNames.ActionTime) + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionDestination)
                    + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionDestinationFileVersion) + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionResult)
                    + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionRemarks) + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionStatus)
                    + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionBaseUrl) + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionReferenceValue)
                    + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionInfo));
                // Flushing puts the header on disk at once, so even a run that stops early leaves
                // a readable file.
                _activityLogWriter.Flush();

                // The error log gets the same nine-column header, because TrackErrorActivityLog
                // writes the same fields in the same order.
                _errorActivityLogWriter = new StreamWriter(_activityLogPath + PropertyNames.ErrorActivityLogTable, false, Encoding.Unicode);
                _errorActivityLogWriter.WriteLine(StringFormat.DoubleQuotes(PropertyNames.ActionTime) + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionDestination)
                    + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionDestinationFileVersion) + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionResult)
                    + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionRemarks) + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionStatus)
                    + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionBaseUrl) + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionReferenceValue)
                    + delimiter + StringFormat.DoubleQuotes(PropertyNames.ActionInfo));
                _errorActivityLogWriter.Flush();


                // The metadata error file starts empty. Its header depends on the columns of the
                // first DataRow logged, so it is written later by TrackMetadataErrorActivityLog.
                _metadataErrorActivityLogWriter = new StreamWriter(_activityLogPath + PropertyNames.MetadataErrorActivityLogTable, false, Encoding.Unicode);

                // Resetting the flag makes the next metadata error write the header line first.
                _isFirstMetadataErrorEntry = true;
                _metadataErrorActivityLogWriter.Flush();

                isSuccess = true;
            }
            catch (Exception ex)
            {
                isSuccess = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(PropertyNames.SystemError, PropertyNames.ActivityLoggingFailure, ex.Message);
            }
            return isSuccess;
        }

        /// <summary>
        /// Closes the task activity persistance.
        /// </summary>
        public bool CloseTaskActivityPersistance()
        {
            // There are no null checks, so this must follow a successful
            // CreateTaskActivityPersistance and run only once; otherwise the first Flush throws.
            // Exceptions propagate, and the method returns true whenever it completes.
            _activityLogWriter.Flush();
            _activityLogWriter.Close();
            _activityLogWriter.Dispose();
            _activityLogWriter = null;

            _errorActivityLogWriter.Flush();
            _errorActivityLogWriter.Close();
            _errorActivityLogWriter.Dispose();
            _errorActivityLogWriter = null;

            _metadataErrorActivityLogWriter.Flush();
            _metadataErrorActivityLogWriter.Close();
            _metadataErrorActivityLogWriter.Dispose();
            _metadataErrorActivityLogWriter = null;

            // The count table and export result are disposed and nulled too, so
            // ListItemProcessCountSet returns null afterwards.
            _listItemProcessCountRow = null;
            _listItemProcessCountTable.Dispose();
            _listItemProcessCountTable = null;

            _exportProcessResult.Dispose();
            _exportProcessResult = null;

            return true;
        }
    }

    // This section covers the tracking mechanism of TaskRunnerCore
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Determines whether this instance [can continue update].
        /// </summary>
        /// <returns>
        ///     <c>true</c> if this instance [can continue update]; otherwise, <c>false</c>.
        /// </returns>
        public bool CanContinueUpdate
        {
            // Returns false only when the current result equals the previous one and the repeat
            // count has reached 1000. Because CalculateContinueExportCount starts the count at 0
            // on a new error code, the 1001st consecutive identical error gives 1000 and stops the
            // update.
            get
            {
                // If the current action result is same as the previous one and the count of consecutive
                // same results has reached the limit, return false; otherwise return true.
                if (_previousActionResult == _actionResult)
                {
                    if (_samePreviousActionResultCount >= 1000)
                    {
                        return false;
                    }
                    else
                    {
                        return true;
                    }
                }
                else
                {
                    return true;
                }
            }
        }

        /// <summary>
        /// Calculates the continue export count.
        /// </summary>
        public void CalculateContinueExportCount()
        {
            try
            {
                // Only result codes listed in the task's ErrorNumbers can build up a repeat count.
                // Any other result resets it.
                if (_taskSettings.ErrorNumbers.Contains(_actionResult))
                {
                    /// If current error code and previous error code are same, then calculate the count of rows having the 
                    /// same error consequetively else reset the count of same previous action result.
                    if ((_previousActionResult == _actionResult) && (_taskSettings.Metadata.CountAsError))
                    {
                        _samePreviousActionResultCount = _samePreviousActionResultCount + 1;
                    }
                    else
                    {
                        _samePreviousActionResultCount = 0;
                        _previousActionResult = _actionResult;
                    }

                }
                else
                {
                    /// If the current action result is not an error , reset the count of same previous action result and set the
                    /// previous action result to latest value.
                    _samePreviousActionResultCount = 0;
                    _previousActionResult = _actionResult;
                }
            }
            catch (Exception ex)
            {
                // On an exception the counter and previous result keep their old values.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(PropertyNames.SystemError, PropertyNames.ContinueExportCalculationError, ex.Message);
            }
        }


        /// <summary>
        /// Determines whether [is task cancelled].
        /// </summary>
        /// <returns>
        ///     <c>true</c> if the task is cancelled; otherwise, <c>false</c>.
        /// </returns>
        public bool IsTaskCancelled
        {
            get
            {
                return _isTaskCancelled;
            }
        }

        /// <summary>
        /// Appends a line containing the last operation details to the activity log file in specified path.
        /// </summary>
        private void TrackUpdateProcess()
        {
            // Nothing is written or counted while the activity writer is null, that is, before
            // CreateTaskActivityPersistance or after CloseTaskActivityPersistance.
            try
            {
                string delimiter = Product.JetTextDelimiter;

                if (delimiter == string.Empty)
                {
                    delimiter = PropertyNames.JetTextDelimiter;
                }

                if (_activityLogWriter != null)
                {
                    // PropertyNames.WriteLine is used as a composite format string. The delimiter
                    // is format argument 0, and the nine quoted action fields follow it.
                    _activityLogWriter.WriteLine(PropertyNames.WriteLine, delimiter, StringFormat.DoubleQuotes(_actionTime), StringFormat.DoubleQuotes(_actionDestination),
                        StringFormat.DoubleQuotes(_actionDestinationFileVersion), StringFormat.DoubleQuotes(_actionResult), StringFormat.DoubleQuotes(_actionRemarks),
                        StringFormat.DoubleQuotes(_actionStatus), StringFormat.DoubleQuotes(_actionBaseUrl), StringFormat.DoubleQuotes(_actionReferenceValue),
                        StringFormat.DoubleQuotes(_actionInfo));

                    _activityLogWriter.Flush();

                    // A negative result or any remarks marks the action as an error. For example,
                    // result 0 with remarks set still counts, and it increments both error totals,
                    // writes the error log line and updates the repeat count.
                    if (_actionResult < 0 || _actionRemarks != string.Empty)
                    {
                        _totalErrors = _totalErrors + 1;
                        _overallErrors = _overallErrors + 1;

                        TrackErrorActivityLog();
                        CalculateContinueExportCount();
                    }

                    // Each tracked action leaves the update result as Incomplete.
                    _updateResult = UpdateResult.Incomplete;

                    // TaskFinished is the status only while the list item count is recorded.
                    // Status, remarks and info are then cleared so the next action starts empty,
                    // while result, time, destination and URLs keep their values.
                    _actionStatus = PropertyNames.TaskFinished;

                    // Track the count after each process.
                    TrackListItemProcessCount();

                    _actionStatus = string.Empty;
                    _actionRemarks = string.Empty;
                    _actionInfo = string.Empty;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(PropertyNames.SystemError, PropertyNames.ActivityLoggingFailure, ex.Message);
            }
        }

        /// <summary>
        /// Appends a line containing the errors encoutered during the update process to the error activity log file in specified path.
        /// </summary>
        private void TrackErrorActivityLog()
        {
            // Writes the same format and fields as the main log. It is called from
            // TrackUpdateProcess before the remarks are cleared, so the error text is included.
            try
            {
                string delimiter = Product.JetTextDelimiter;

                if (delimiter == string.Empty)
                {
                    delimiter = PropertyNames.JetTextDelimiter;
                }

                if (_errorActivityLogWriter != null)
                {
                    _errorActivityLogWriter.WriteLine(PropertyNames.WriteLine, delimiter, StringFormat.DoubleQuotes(_actionTime), StringFormat.DoubleQuotes(_actionDestination),
                        StringFormat.DoubleQuotes(_actionDestinationFileVersion), StringFormat.DoubleQuotes(_actionResult), StringFormat.DoubleQuotes(_actionRemarks),
                        StringFormat.DoubleQuotes(_actionStatus), StringFormat.DoubleQuotes(_actionBaseUrl), StringFormat.DoubleQuotes(_actionReferenceValue),
                        StringFormat.DoubleQuotes(_actionInfo));
                    _errorActivityLogWriter.Flush();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(PropertyNames.SystemError, PropertyNames.ErrorLoggingFailure, ex.Message);
            }
        }

        /// <summary>
        /// Logs one metadata row with its error description as the last column. A null row or a
        /// closed writer is skipped silently, and exceptions are logged as system errors.
        /// </summary>
        private void TrackMetadataErrorActivityLog(DataRow metadataRow, string metadataErrorDescription)
        {
            try
            {
                string delimiter = Product.JetTextDelimiter;

                if (delimiter == string.Empty)
                {
                    delimiter = PropertyNames.JetTextDelimiter;
                }

                if (_metadataErrorActivityLogWriter != null)
                {
                    if ((metadataRow != null))
                    {
                        if (_isFirstMetadataErrorEntry)
                        {
                            // Each column name is quoted and followed by the delimiter, so the
                            // remarks heading comes last. For example, columns A and B give "A",
                            // delimiter, "B", delimiter, then the quoted remarks name.
                            foreach (DataColumn cs in metadataRow.Table.Columns)
                            {
                                _metadataErrorActivityLogWriter.Write(StringFormat.DoubleQuotes(cs.ColumnName) + delimiter);
                            }
                            _metadataErrorActivityLogWriter.WriteLine(StringFormat.DoubleQuotes(PropertyNames.ActionRemarks));
                            _isFirstMetadataErrorEntry = false;
                        }
                        foreach (DataColumn dc in metadataRow.Table.Columns)
                        {
                            // Values are written in the table's column order, so they line up with
                            // the header built from the first row's table.
                            _metadataErrorActivityLogWriter.Write(StringFormat.DoubleQuotes(metadataRow[dc]) + delimiter);
                        }
                        _metadataErrorActivityLogWriter.WriteLine(StringFormat.DoubleQuotes(metadataErrorDescription));
                        _metadataErrorActivityLogWriter.Flush();
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(PropertyNames.SystemError, PropertyNames.ErrorLoggingFailure, ex.Message);
            }
        }



        /// <summary>
        /// Clears all track entries of TaskRunnerCore used to store the status of import operation
        /// </summary>
        private void ClearTrackEntries()
        {
            // Resets the run counters and action text before an import, and stamps the action time
            // with the local current time.
            _totalSize = 0;
            _exportedSize = 0;
            _totalFiles = 0;
            _filesUpdated = 0;
            _totalFileVersions = 0;
            _fileVersionsCreated = 0;
            _totalFolders = 0;
            _filesIgnored = 0;
            _filesOverwritten = 0;
            _overallErrors = 0;
            _itemsCreated = 0;
            _itemsDeleted = 0;
            _folderDeleted = 0;
            _totalErrors = 0;
            _updateResult = UpdateResult.Incomplete;
            _actionRemarks = string.Empty;
            _actionInfo = string.Empty;
            _actionStatus = string.Empty;
            _actionTime = DateTime.Now;
        }

        /// <summary>
        /// Updates the export process UI. Based on the value that is publised, the user interface get's updated.
        /// </summary>
        private void UpdateImportProcessUI()
        {
            // UI publishing never throws; any failure is logged as a system error.
            try
            {
                // Check whether progress of individual source can be included in overall progress.
                if (_canIncludeInOverallProgress)
                {
                    // Overall percentage calculation should be based on import source count. 
                    _overallPercentageCompleted = _overallProgressIndex * _importSourceIndex
                        + (_percentageCompleted / (double)_importSourceCount);
                }

                string overallTotalItemCount = _importSourceCount.ToString();
                // The source index is shown 1-based, so index 1 of 4 sources is formatted with 2
                // and 4.
                string overallItemCount = string.Format(PropertyNames.OverallItemCount, (_importSourceIndex + 1).ToString(), _importSourceCount.ToString());
                // One ItemCount format is used for the total, ignored and error pairs, each as a
                // file count followed by a folder count.
                string itemCount = string.Format(PropertyNames.ItemCount, _totalFiles.ToString(), _totalFolders.ToString());
                string itemIgnoredCount = string.Format(PropertyNames.ItemCount, _filesIgnored.ToString(), _folderIgnored.ToString());
                string errorCount = string.Format(PropertyNames.ItemCount, _fileErrors.ToString(), _folderErrors.ToString());

                // Update the current progress details in the UI.
                _eventSource.OnTaskRunnerStatusUpdate(
                    _actionName,
                    (int)_overallPercentageCompleted,
                    overallTotalItemCount,
                    itemCount,
                    errorCount,
                    itemIgnoredCount,
                    overallItemCount,
                    2);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(PropertyNames.SystemError, PropertyNames.UIUpdationError, ex.Message);
            }
        }

        /// <summary>
        /// Fetch Base Url and Reference value based Remote Object type.
        /// </summary>
        /// <param name="remoteObject">The remote object.</param>
        private void FetchBaseUrlAndReferenceValue(RemoteObject remoteObject)
        {
            // A null object logs a user error and leaves both values empty. Otherwise both are
            // cleared first, so a type other than exactly SPFolder or SPFile also ends up with
            // empty values.
            if (remoteObject != null)
            {
                try
                {
                    _actionBaseUrl = string.Empty;
                    _actionReferenceValue = string.Empty;

                    // The type check compares exact runtime types, so a subclass of SPFolder or
                    // SPFile matches neither branch.
                    if (typeof(SPFolder).Equals(remoteObject.GetType()))
                    {
                        SPFolder folderObject = remoteObject as SPFolder;
                        // Check whether it is destination library.

                        if (folderObject.Equals(_destinationList.RootFolder))
                        {
                            _actionBaseUrl = _destinationList.RemotingObject.GetSiteUrl();
                            _actionReferenceValue = _destinationList.ListRelativeUrl;
                            _actionDestinationFileVersion = _destinationList.GetVersion().ToString();
                        }
                        else
                        {
                            // Fetch the base URL from SPSite Object.
                            _actionBaseUrl = folderObject.GetSite().GetUrl();

                            // A configured reference column supplies the reference value from the
                            // item's version fields. An empty result falls back to the folder's
                            // relative URL.
                            if (!(string.IsNullOrEmpty(_referenceColumnInternalName.Trim())))
                            {
                                _actionReferenceValue = folderObject.ListItemVersionFields != null ? folderObject.ListItemVersionFields[_referenceColumnInternalName].ToString() : string.Empty;
                            }

                            if (string.IsNullOrEmpty(_actionReferenceValue))
                            {
                                _actionReferenceValue = folderObject.RelativeUrl;
                            }
                        }
                    }
                    else if (typeof(SPFile).Equals(remoteObject.GetType()))
                    {
                        SPFile fileObject = remoteObject as SPFile;

                        // Fetch the base URL from SPSite Object.
                        _actionBaseUrl = fileObject.GetSite().GetUrl();

                        if (!(string.IsNullOrEmpty(_referenceColumnInternalName.Trim())))
                        {
                            // A missing field key or a null field value can throw here. The catch
                            // then logs the column name, and the values already set in this call
                            // are kept.
                            _actionReferenceValue = fileObject.ListItemVersionFields != null ? fileObject.ListItemVersionFields[_referenceColumnInternalName].ToString() : string.Empty;
                        }

                        if (string.IsNullOrEmpty(_actionReferenceValue))
                        {
                            // Use the reference value of the source if there is one, else the relative URL of the object.
                            _actionReferenceValue = string.IsNullOrEmpty(_referenceValue) ? fileObject.RelativeUrl : _referenceValue;
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(PropertyNames.UserError, PropertyNames.ActivityReferenceValueError,
                        ex.Message, _referenceColumnInternalName);
                }
            }
            else
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(PropertyNames.UserError, PropertyNames.ActivityReferenceValueError,
                    PropertyNames.NoObjectFound);

                // Assigning the empty to the below properties will invoke logging an Entry to the tracking platform where BaseUrl and reference value will not be stored.
                _actionBaseUrl = string.Empty;
                _actionReferenceValue = string.Empty;
            }
        }

        /// <summary>
        /// Sets the error or warning message.
        /// </summary>
        /// <param name="message">The message.</param>
        /// <param name="isError">if set to <c>true</c> [is error].</param>
        private void SetErrorOrWarningMessage(string message, bool isError)
        {
            // A null or empty message changes nothing.
            if (!(string.IsNullOrEmpty(message)))
            {
                if (isError)
                {
                    // Error messages are joined into the remarks with the commaAndSpace separator.
                    // It is not doubled when the remarks already end with it, so "A" plus "B"
                    // becomes "A", separator, "B". Non-empty remarks make TrackUpdateProcess count
                    // the action as an error.
                    if (_actionRemarks != string.Empty && !(_actionRemarks.EndsWith(PropertyNames.commaAndSpace)))
                    {
                        _actionRemarks = _actionRemarks + PropertyNames.commaAndSpace;
                    }

                    _actionRemarks = _actionRemarks + message;
                }
                else
                {
                    // Warnings go to the info text, not the remarks, so they never mark the action
                    // as an error.
                    if (!(string.IsNullOrEmpty(_actionInfo)))
                    {
                        _actionInfo = _actionInfo + PropertyNames.commaAndSpace;
                    }

                    // The Warning prefix and ColonAndSpace are added only when the message does
                    // not already start with Warning, so a warning is never prefixed twice.
                    if (!(message.StartsWith(PropertyNames.Warning)))
                    {
                        message = PropertyNames.Warning + PropertyNames.ColonAndSpace + message;
                    }

                    _actionInfo = _actionInfo + message;
                }
            }
        }

        /// <summary>
        /// To get the export library settings
        /// </summary>
        public LibrarySettings LibrarySettingsSet
        {
            get
            {
                return _librarySettingsSet;
            }
        }

        /// <summary>
        /// Initializes the library settings.
        /// </summary>
        private void InitializeLibrarySettings()
        {
            // Creates a new LibrarySettings and caches its tables in fields. This must run before
            // code uses those table fields, and calling it again replaces the set that
            // LibrarySettingsSet returns.
            _librarySettingsSet = new LibrarySettings();

            _libraryPairTable = _librarySettingsSet.ExportLibraryPair;
            _libraryTable = _librarySettingsSet.Library;
            _associatedFieldTable = _librarySettingsSet.AssociatedField;
            _contentTypeTable = _librarySettingsSet.ContentType;
            _libraryColumnTable = _librarySettingsSet.LibraryColumn;
            _externalContentTypeTable = _librarySettingsSet.ExternalContentType;
        }

    }
}
