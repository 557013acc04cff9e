/*
 * Keeps the delimited text logs of an export task and the progress and stop signals that go with
 * them. CreateTaskActivityPersistance must run first: it opens the writers, picks a column layout
 * for bulk or non-bulk tasks, and writes one header row per file. TrackImportProcess then turns
 * the current action fields into one row per action and sends errors to the error log, the input
 * activity log, the item counters and the repeat counter. It also clears status and remarks for
 * the next action. CloseTaskActivityPersistance flushes and releases the writers and tables. The
 * ProcessIndex setter keeps the completion percentage up to date.
 */
#region System Namespace Reference
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Security.Principal;



#endregion System Namespace Reference

#region Product Namespace Reference
using Pelvera.DMS;
using Pelvera.DMS.ListStore;
using Pelvera.Windows.Application;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.Usage;
using Pelvera.Windows.Application.Configuration;
using Pelvera.Windows.Application.Collections.Mapping;
using Pelvera.Windows.Application.Collections.ObjectModel;
using Pelvera.Windows.Application.Collections;
using Pelvera.Windows.Application.Localization;
using Pelvera.Windows.Application.Taskflow;
using Microsoft.SharePoint.Client;
using Pelvera.XPlica.Exporting.Infrastructure;

#endregion Product Namespace Reference

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
    {
        #region Activity Log Persitance

        //It is used to create Task Activity persitance file
        public bool CreateTaskActivityPersistance(string activityLogPath)
        {
            // Starts false and becomes true only after every writer for the chosen layout has been
            // opened; any exception is logged and returns false.
            bool success = false;

            try
            {

                // Paths are built by plain concatenation, so activityLogPath must end with a
                // backslash: "C:\Runs\T1\" gives "C:\Runs\T1\Log\" and
                // "C:\Runs\T1\TaskRunUpdation\".
                _taskHistoryPath = activityLogPath;
                _activityLogPath = activityLogPath + "Log\\";
                _taskRunUpdationPath = activityLogPath + "TaskRunUpdation\\";

                // Directory.CreateDirectory also creates any missing parent folders, so only the
                // Log folder needs checking here.
                if (!Directory.Exists(_activityLogPath))
                {
                    Directory.CreateDirectory(_activityLogPath);
                }
                //To get the jet delimiter of product specific
                string delimiter = Product.JetTextDelimiter;
                // An empty product delimiter falls back to a semicolon. Every row writer in this
                // class repeats this rule, so header and data rows always use the same separator.
                if (delimiter == string.Empty)
                {
                    delimiter = Constants.Semicolon;
                }
                // A task type that contains the BulkExport text, even as a substring, selects the
                // bulk column layout. Any other task gets the 15-column item layout and an input
                // activity log.
                if (!_taskType.Contains(Constants.BulkExport))
                {
                    // Passing false for append truncates any log left by an earlier run.
                    // Encoding.Unicode writes UTF-16.
                    _activityLogWriter = new StreamWriter(_activityLogPath + Constants.ActivityLog, false, Encoding.Unicode);
                    _activityLogWriter.WriteLine(StringFormat.DoubleQuotes(Constants.Time) + delimiter +
                    StringFormat.DoubleQuotes(Constants.SourceIndex) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Source) + delimiter +
                    StringFormat.DoubleQuotes(Constants.SourceBaseURL) + delimiter +
                    StringFormat.DoubleQuotes(Constants.SourceItemName) + delimiter +
                    StringFormat.DoubleQuotes(Constants.SourceFileVersion) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Destination) + delimiter +
                    StringFormat.DoubleQuotes(Constants.DestinationBaseURL) + delimiter +
                    StringFormat.DoubleQuotes(Constants.DestinationItemName) + delimiter +
                    StringFormat.DoubleQuotes(Constants.DestinationFileVersion) + delimiter +
                    StringFormat.DoubleQuotes(Constants.FileSize) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Result) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Remarks) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Status) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Info));
                    // The header is flushed at once, so it is on disk even if the run stops before
                    // the first data row.
                    _activityLogWriter.Flush();

                    // Five columns. TrackActivity writes its rows into this file in the same field
                    // order.
                    _activityWriter = new StreamWriter(_activityLogPath + Constants.InputActivityLog, false, Encoding.Unicode);
                    _activityWriter.WriteLine(StringFormat.DoubleQuotes(Constants.Source) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Destination) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Status) + delimiter +
                    StringFormat.DoubleQuotes("Destination_ID") + delimiter +
                    StringFormat.DoubleQuotes(Constants.SourceFileVersion));
                    _activityWriter.Flush();

                    // Uses the same 15 headers as the activity log, because TrackErrorActivityLog
                    // writes the same 15 fields for each failed action.
                    _errorActivityLogWriter = new StreamWriter(_activityLogPath + Constants.ErrorActivityLog, false, Encoding.Unicode);
                    _errorActivityLogWriter.WriteLine(StringFormat.DoubleQuotes(Constants.Time) + delimiter +
                    StringFormat.DoubleQuotes(Constants.SourceIndex) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Source) + delimiter +
                    StringFormat.DoubleQuotes(Constants.SourceBaseURL) + delimiter +
                    StringFormat.DoubleQuotes(Constants.SourceItemName) + delimiter +
                    StringFormat.DoubleQuotes(Constants.SourceFileVersion) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Destination) + delimiter +
                    StringFormat.DoubleQuotes(Constants.DestinationBaseURL) + delimiter +
                    StringFormat.DoubleQuotes(Constants.DestinationItemName) + delimiter +
                    StringFormat.DoubleQuotes(Constants.DestinationFileVersion) + delimiter +
                    StringFormat.DoubleQuotes(Constants.FileSize) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Result) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Remarks) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Status) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Info));
                    _errorActivityLogWriter.Flush();
                }
                else
                {
                    // Ten columns, matching the bulk branch of TrackImportProcess field for field:
                    // source, destination, two ports, storage path, two log files, time, remarks,
                    // status.
                    _activityLogWriter = new StreamWriter(_activityLogPath + Constants.ActivityLog, false, Encoding.Unicode);
                    _activityLogWriter.WriteLine(StringFormat.DoubleQuotes(Constants.Source) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Destination) + delimiter +
                    StringFormat.DoubleQuotes(Constants.SourcePort) + delimiter +
                    StringFormat.DoubleQuotes(Constants.DestinationPort) + delimiter +
                    StringFormat.DoubleQuotes(Constants.StoragePath) + delimiter +
                    StringFormat.DoubleQuotes(Constants.LogFile) + delimiter +
                    StringFormat.DoubleQuotes(Constants.DestinationLogFile) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Time) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Remarks) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Status));
                    _activityLogWriter.Flush();

                    // Nine columns. In this class, TrackErrorActivityLog is called only from the
                    // non-bulk branch.
                    _errorActivityLogWriter = new StreamWriter(_activityLogPath + Constants.ErrorActivityLog, false, Encoding.Unicode);
                    _errorActivityLogWriter.WriteLine(StringFormat.DoubleQuotes(Constants.Source) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Destination) + delimiter +
                    StringFormat.DoubleQuotes(Constants.StoragePath) + delimiter +
                    StringFormat.DoubleQuotes(Constants.LogFile) + delimiter +
                    StringFormat.DoubleQuotes(Constants.DestinationLogFile) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Time) + delimiter +
                    StringFormat.DoubleQuotes(Constants.ErrorDetails) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Status) + delimiter +
                    StringFormat.DoubleQuotes(Constants.Remarks));
                    _errorActivityLogWriter.Flush();

                    // The TaskRunUpdation folder is created only for bulk tasks, because only they
                    // open the retry and items-to-migrate files.
                    if (!Directory.Exists(_taskRunUpdationPath))
                    {
                        Directory.CreateDirectory(_taskRunUpdationPath);
                    }

                    // The header has six columns: site URLs, list names, item count and retry
                    // status.
                    _retryEntryWriter = new StreamWriter(_taskRunUpdationPath + Constants.BulkTaskRetryEntriesFile, false, Encoding.Unicode);
                    _retryEntryWriter.WriteLine(StringFormat.DoubleQuotes(Constants.SourceSiteURL) + delimiter +
                    StringFormat.DoubleQuotes(Constants.DestinationSiteURL) + delimiter +
                    StringFormat.DoubleQuotes(Constants.SourceListName) + delimiter +
                    StringFormat.DoubleQuotes(Constants.DestinationListName) + delimiter +
                    StringFormat.DoubleQuotes(Constants.ItemCount) + delimiter +
                    StringFormat.DoubleQuotes(Constants.RetryStatus));
                    _retryEntryWriter.Flush();

                    // The same first five columns as the retry file, without the retry status.
                    _ItemsTomigrateTrackerBulk = new StreamWriter(_taskRunUpdationPath + Constants.BulkItemsToMigrateFile, false, Encoding.Unicode);
                    _ItemsTomigrateTrackerBulk.WriteLine(StringFormat.DoubleQuotes(Constants.SourceSiteURL) + delimiter +
                    StringFormat.DoubleQuotes(Constants.DestinationSiteURL) + delimiter +
                    StringFormat.DoubleQuotes(Constants.SourceListName) + delimiter +
                    StringFormat.DoubleQuotes(Constants.DestinationListName) + delimiter +
                    StringFormat.DoubleQuotes(Constants.ItemCount));
                    _ItemsTomigrateTrackerBulk.Flush();
                }

                // Opened for both layouts with no header. TrackMetadataErrorActivityLog writes the
                // header from the first failing row's columns, so the flag is set to true for the
                // new file.
                _metadataErrorActivityLogWriter = new StreamWriter(_activityLogPath + Constants.MetadataErrorActivityLog, false, Encoding.Unicode);
                _isFirstMetadataErrorEntry = true;
                _metadataErrorActivityLogWriter.Flush();
                success = true;
            }
            catch (Exception exception)
            {
                // A writer opened before the failure stays assigned, so
                // CloseTaskActivityPersistance can still release it.
                success = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                Constants.TaskRunner, Constants.SkipProcess, exception.Message);
            }
            return success;
        }


        //It is used to dispose all the persitance objects
        public bool CloseTaskActivityPersistance()
        {
            // Each writer is flushed, closed, disposed and then set to null. The null checks mean
            // a second call, or a call after a failed create, does nothing for writers that are
            // already gone.
            try
            {
                if (_activityLogWriter != null)
                {
                    _activityLogWriter.Flush(); _activityLogWriter.Close(); _activityLogWriter.Dispose(); _activityLogWriter = null;
                }
                if (_errorActivityLogWriter != null)
                {
                    _errorActivityLogWriter.Flush(); _errorActivityLogWriter.Close(); _errorActivityLogWriter.Dispose(); _errorActivityLogWriter = null;
                }
                if (_activityWriter != null)
                {
                    _activityWriter.Flush(); _activityWriter.Close(); _activityWriter.Dispose(); _activityWriter = null;
                }
                if (_metadataErrorActivityLogWriter != null)
                {
                    _metadataErrorActivityLogWriter.Flush(); _metadataErrorActivityLogWriter.Close(); _metadataErrorActivityLogWriter.Dispose(); _metadataErrorActivityLogWriter = null;
                }
                // The row is only dropped. Its table is disposed next.
                if (_listItemProcessCountRow != null)
                {
                    _listItemProcessCountRow = null;
                }

                if (_listItemProcessCountTable != null)
                {
                    _listItemProcessCountTable.Dispose(); _listItemProcessCountTable = null;
                }

                if (_exportProcessResult != null)
                {
                    _exportProcessResult.Dispose();
                    _exportProcessResult = null;
                }
            }
            catch (Exception exception)
            {
                // An exception here stops the remaining releases and is written to the error log.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                Constants.TaskRunner, Constants.ClearSharePointPersistance, exception.Message);
            }

            // The result is true even when an exception was logged.
            return true;
        }

        /// <summary>
        /// False only when the current result code equals the previous one and the repeat counter
        /// kept by CalculateContinueExportCount has reached 1000.
        /// </summary>
        public bool CanContinueExport
        {
            get
            {
                // A change of result code always allows the export to continue, whatever the
                // counter holds.
                if (_previousActionResult == _actionResult)
                {
                    if (_samePreviousActionResultCount < 1000)
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    return true;
                }

            }
        }

        /// <summary>
        /// For codes -700, -702, -703 and -704, the counter grows while the same code repeats, and
        /// the first occurrence records the code with the counter at 0. Any other code resets both.
        /// Example: -702 on 1001 calls in a row gives counters 0, 1, …, 1000, and then
        /// CanContinueExport returns false.
        /// </summary>
        public void CalculateContinueExportCount()
        {
            switch (_actionResult)
            {
                case -700:
                case -702:
                case -703:
                case -704:
                    if (_previousActionResult == _actionResult)
                    {
                        _samePreviousActionResultCount = _samePreviousActionResultCount + 1;
                    }
                    else
                    {
                        _samePreviousActionResultCount = 0;
                        _previousActionResult = _actionResult;
                    }
                    break;
                default:
                    _samePreviousActionResultCount = 0;
                    _previousActionResult = _actionResult;
                    break;
            }
        }

        /// <summary>
        /// Read-only. This class only reads the flag.
        /// </summary>
        public bool IsTaskCancelled
        {
            get { return _isTaskCancelled; }
        }
        #endregion

        #region To Set the ProcessIndexMax and ProcessIndex for track percentage
        /// <summary>
        /// Setting the maximum does not recompute the percentage, so set ProcessIndexMax before
        /// ProcessIndex.
        /// </summary>
        public double ProcessIndexMax
        {
            get { return _processIndexMax; }
            set
            {
                _processIndexMax = value;
            }
        }

        public double ProcessIndex
        {
            get { return _processIndex; }
            set
            {
                _processIndex = value;

                try
                {
                    // The percentage is computed only for an index from 0 to the maximum with a
                    // positive maximum. The ratio is rounded to two places and then multiplied by
                    // 100. Example: 30 of 120 gives 0.25, which becomes 25. A negative index, an
                    // index above the maximum, or a zero maximum gives 100.
                    if (ProcessIndex >= 0 && ProcessIndex <= ProcessIndexMax && ProcessIndexMax > 0)
                    {
                        _percentageCompleted = (int)(Math.Round((ProcessIndex / ProcessIndexMax), 2) * 100);
                    }
                    else
                    {
                        _percentageCompleted = 100;
                    }
                }
                catch (Exception)
                {
                    // If the computation throws, the percentage falls back to 0.
                    _percentageCompleted = 0;
                }
            }
        }

        #endregion

        #region Track Import Process

        //It is used to trasfer all the crawl track entries of destination list into persitance objects
        public void TrackImportProcess()
        {
            // Logs the action held in the action fields and updates the counters for it. Before
            // CreateTaskActivityPersistance or after CloseTaskActivityPersistance the writer is
            // null and nothing is written.
            try
            {
                //To get the jet delimiter of product specific
                string delimiter = Product.JetTextDelimiter;
                if (delimiter == string.Empty)
                {
                    delimiter = Constants.Semicolon;
                }
                string destination = string.Empty;

                if (_activityLogWriter != null)
                {
                    if (!_taskType.Contains(Constants.BulkExport))
                    {
                        // The format string places {0}, the delimiter, between the fields, so
                        // every data row lines up with the header row written by
                        // CreateTaskActivityPersistance.
                        _activityLogWriter.WriteLine("{1}{0}{2}{0}{3}{0}{4}{0}{5}{0}{6}{0}{7}{0}{8}{0}{9}{0}{10}{0}{11}{0}{12}{0}{13}{0}{14}{0}{15}",
                    delimiter, StringFormat.DoubleQuotes(_actionTime), StringFormat.DoubleQuotes(_sourceIndex), StringFormat.DoubleQuotes(_actionSource), StringFormat.DoubleQuotes(_actionSourceBaseURL), StringFormat.DoubleQuotes(_actionSourceItemName), StringFormat.DoubleQuotes(_actionSourceFileVersion), StringFormat.DoubleQuotes(_actionDestination), StringFormat.DoubleQuotes(_actionDestinationBaseURL), StringFormat.DoubleQuotes(_actionDestinationItemName), StringFormat.DoubleQuotes(_actionDestinationFileVersion), StringFormat.DoubleQuotes(_actionFileSize), StringFormat.DoubleQuotes(_actionResult), StringFormat.DoubleQuotes(_actionRemarks), StringFormat.DoubleQuotes(_actionStatus), StringFormat.DoubleQuotes(_actionInfo));
                        // The row is flushed at once, so the log stays complete even if the
                        // process ends without closing the writer.
                        _activityLogWriter.Flush();

                        // An action counts as an error when its result code is negative or it has
                        // any remark. Both the per-run and the overall counters grow, then the
                        // error row, the process details and the repeat counter are updated in
                        // that order.
                        if (_actionResult < 0 || _actionRemarks != string.Empty)
                        {
                            _totalErrors = _totalErrors + 1;
                            _overallErrors = _overallErrors + 1;
                            TrackErrorActivityLog();
                            TrackTaskProcessDetails();
                            CalculateContinueExportCount();
                        }

                        // A status index of 0, as ClearTrackEntries leaves it, skips the input
                        // activity log row.
                        if (_actionStatusIndex != 0)
                        {
                            TrackActivity();
                        }

                        // The destination is captured only when the site collection name is
                        // non-empty and differs from the one seen on the previous action. That
                        // change is what allows entries to be cleared below.
                        if (_destinationList != null && !string.IsNullOrEmpty(_destinationList.SiteCollectionName) && _previousActionDestination != _destinationList.SiteCollectionName)
                        {
                            destination = _destinationList.SiteCollectionName;
                            _previousActionDestination = destination;
                        }

                        _exportResult = ExportResult.Incomplete;
                        // Pending is the status while the item count and processed-item updates
                        // run. It is replaced by an empty string at the end of this method.
                        _actionStatus = Constants.Pending;

                        TrackListItemProcessCount();
                        // The source index is passed as the hierarchy position.
                        // TrackProcessedItems ignores negative values.
                        TrackProcessedItems(_sourceIndex);

                        // Entries are cleared only when destination was set, that is when the
                        // site collection changed since the previous action.
                        if (!string.IsNullOrEmpty(destination))
                        {
                            _canClearEntries = true;
                        }
                        else
                        {
                            _canClearEntries = false;
                        }
                    }
                    else
                    {
                        // The bulk row uses the ten-field order of the bulk header. The error
                        // counters are not changed in this branch.
                        _activityLogWriter.WriteLine("{1}{0}{2}{0}{3}{0}{4}{0}{5}{0}{6}{0}{7}{0}{8}{0}{9}{0}{10}",
                        delimiter, StringFormat.DoubleQuotes(_actionSource), StringFormat.DoubleQuotes(_actionDestination), StringFormat.DoubleQuotes(_bulkSourcePort), StringFormat.DoubleQuotes(_bulkDestinationPort), StringFormat.DoubleQuotes(_bulkStoragePath), StringFormat.DoubleQuotes(_bulkExportLog), StringFormat.DoubleQuotes(_bulkImportLog), StringFormat.DoubleQuotes(_actionTime), StringFormat.DoubleQuotes(_actionRemarks), StringFormat.DoubleQuotes(_actionStatus));
                        _activityLogWriter.Flush();

                        // Errors with a non-negative nonfatal count give Incomplete. No errors
                        // with nonfatal errors give CompleteWithNonfatalErrors. No errors of
                        // either kind give Complete. A negative nonfatal count leaves the previous
                        // result in place.
                        if (_totalErrors > 0 && _overAllNonfatalError >= 0)
                        {
                            _exportResult = ExportResult.Incomplete;
                        }

                        else if (_totalErrors == 0 && _overAllNonfatalError > 0)
                        {
                            _exportResult = ExportResult.CompleteWithNonfatalErrors;
                        }
                        else if (_totalErrors == 0 && _overAllNonfatalError == 0)
                        {
                            _exportResult = ExportResult.Complete;
                        }

                        // Records both counts in the error log after each bulk row.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.Engine,
                                Constants.TrackCrawlLog, "Error - " + _totalErrors + "Output Errors - " + _overAllNonfatalError);
                    }

                    // Status and remarks are cleared so that a remark from this action cannot mark
                    // the next action as an error at the check above.
                    _actionStatus = string.Empty;
                    _actionRemarks = string.Empty;
                }


            }
            catch (Exception exception)
            {
                // Any failure is logged and swallowed, so one bad row does not stop the task.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                       Constants.TaskRunnerCore, Constants.TrackCrawlLog, exception.Message);
            }
        }


        //It is used to processed items count and size
        public void TrackProcessedItems(int index)
        {
            try
            {
                if (index >= 0)
                {
                    // Counts for files, items, folders and document sets are summed into one
                    // figure each. Example: 3 files, 2 items, 1 folder and 0 document sets
                    // completed give 6.
                    ulong _entryMigratedCompleted = _entryFileCompleted + _entryItemCompleted + _entryFolderCompleted + _entryDocumentSetCompleted;
                    ulong _entryMigratedErrors = _entryFileErrors + _entryItemErrors + _entryFolderErrors + _entryDocumentSetErrors;
                    ulong _entryMigratedIgnored = _entryFileIgnored + _entryItemIgnored + _entryFolderIgnored + _entryDocumentSetIgnored;
                    double _entryMigratedSize = _entryProcessedSize;

                    // The file path is built from the task history folder and the source mapping
                    // name. Web, list and summed counters are each passed in errors, ignored,
                    // completed order, with the processed size last.
                    XMLWriter.UpdateXML(string.Format(Constants.HierarchyInformationFile, _taskHistoryPath, Constants.SourceMapping)
                        , index
                   , "", "", 0, (_entryWebErrors)
                   , (_entryWebIgnored)
                   , (_entryWebCompleted)
                   , 0, (_entryListErrors)
                   , (_entryListIgnored)
                   , (_entryListCompleted)
                   , 0, (_entryMigratedErrors)
                   , (_entryMigratedIgnored)
                   , (_entryMigratedCompleted), 0, _entryMigratedSize);
                }

            }
            catch (Exception exception)
            {
                // The index is logged with the message, so the failed hierarchy entry can be
                // found.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                       Constants.TaskRunnerProgress, Constants.UpdateCrawlDifferential, index, exception.Message);
            }

        }

        //It is used to track all the error track entries of destination list into error persitance objects
        private void TrackErrorActivityLog()
        {
            try
            {
                //To get the jet delimiter of product specific
                string delimiter = Product.JetTextDelimiter;
                if (delimiter == string.Empty)
                {
                    delimiter = Constants.Semicolon;
                }
                // Writes the same 15 fields as the non-bulk activity row, so the error log can be
                // read with the activity log header. Nothing is written when the writer is null.
                if (_errorActivityLogWriter != null)
                {
                    _errorActivityLogWriter.WriteLine("{1}{0}{2}{0}{3}{0}{4}{0}{5}{0}{6}{0}{7}{0}{8}{0}{9}{0}{10}{0}{11}{0}{12}{0}{13}{0}{14}{0}{15}",
                    delimiter, StringFormat.DoubleQuotes(_actionTime), StringFormat.DoubleQuotes(_sourceIndex), StringFormat.DoubleQuotes(_actionSource), StringFormat.DoubleQuotes(_actionSourceBaseURL), StringFormat.DoubleQuotes(_actionSourceItemName), StringFormat.DoubleQuotes(_actionSourceFileVersion), StringFormat.DoubleQuotes(_actionDestination), StringFormat.DoubleQuotes(_actionDestinationBaseURL), StringFormat.DoubleQuotes(_actionDestinationItemName), StringFormat.DoubleQuotes(_actionDestinationFileVersion), StringFormat.DoubleQuotes(_actionFileSize), StringFormat.DoubleQuotes(_actionResult), StringFormat.DoubleQuotes(_actionRemarks), StringFormat.DoubleQuotes(_actionStatus), StringFormat.DoubleQuotes(_actionInfo));
                    _errorActivityLogWriter.Flush();
                }
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                         Constants.TaskRunnerCore, Constants.TrackCrawlErrorLog, exception.Message);
            }

        }
        #endregion

        #region Track Activity Log Persitance

        private void TrackActivity()
        {
            try
            {
                //To get the jet delimiter of product specific
                string delimiter = Product.JetTextDelimiter;
                if (delimiter == string.Empty)
                {
                    delimiter = Constants.Semicolon;
                }

                if (_activityWriter != null)
                {
                    // The fields go in header order: status index under Status and source index
                    // under the Destination_ID header.
                    _activityWriter.WriteLine("{1}{0}{2}{0}{3}{0}{4}{0}{5}",
                    delimiter, StringFormat.DoubleQuotes(_actionSource), StringFormat.DoubleQuotes(_actionDestination), StringFormat.DoubleQuotes(_actionStatusIndex), StringFormat.DoubleQuotes(_sourceIndex), StringFormat.DoubleQuotes(_actionSourceFileVersion));
                    _activityWriter.Flush();
                }
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                         Constants.TaskRunnerCore, Constants.TrackCrawlErrorLog, exception.Message);
            }


        }

        //It is used to track the metadata error entries into metadata error persitance objects
        private void TrackMetadataErrorActivityLog(DataRow metadataRow, string metadataErrorDescription)
        {

            try
            {
                //To get the jet delimiter of product specific
                string delimiter = Product.JetTextDelimiter;
                if (delimiter == string.Empty)
                {
                    delimiter = Constants.Semicolon;
                }

                // Writes nothing when either the writer or the row is null.
                if (_metadataErrorActivityLogWriter != null && metadataRow != null)
                {
                    // The header is taken from the first failing row's table columns, followed by
                    // Remarks. For columns Title and Author this gives Title, Author, Remarks.
                    // Later rows are assumed to have the same columns.
                    if (_isFirstMetadataErrorEntry)
                    {
                        foreach (DataColumn metadataColumn in metadataRow.Table.Columns)
                        {
                            _metadataErrorActivityLogWriter.Write(StringFormat.DoubleQuotes(metadataColumn.ColumnName) + delimiter);
                        }
                        _metadataErrorActivityLogWriter.WriteLine(StringFormat.DoubleQuotes(Constants.Remarks));
                        _isFirstMetadataErrorEntry = false;
                    }

                    foreach (DataColumn metadataColumn in metadataRow.Table.Columns)
                    {
                        // Each value is followed by a delimiter, so the error description always
                        // ends up as the last field and lines up under Remarks.
                        _metadataErrorActivityLogWriter.Write(StringFormat.DoubleQuotes(metadataRow[metadataColumn]) + delimiter);
                    }
                    _metadataErrorActivityLogWriter.WriteLine(StringFormat.DoubleQuotes(metadataErrorDescription));
                    _metadataErrorActivityLogWriter.Flush();
                }
            }
            catch (Exception exception)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                        Constants.TaskRunnerCore, Constants.TrackErrorLog, exception.Message);
            }

        }

        //It is used to clear all the track entry variable for next iteration
        private void ClearTrackEntries()
        {
            // Resets the per-iteration counters. _overallErrors is not reset here, so it keeps
            // counting across iterations while _totalErrors starts again at 0.
            _totalSize = 0;
            _exportedSize = 0;
            _totalFiles = 0;
            _filesExported = 0;
            _totalFileVersions = 0;
            _fileVersionsExported = 0;
            _totalFolders = 0;
            _foldersCreated = 0;
            _filesIgnored = 0;
            _filesOverwritten = 0;
            _totalErrors = 0;
            _attachmentsCreated = 0;

            _exportResult = ExportResult.Incomplete;
            _actionRemarks = "";
            _actionStatus = "";
            // The action time is reset to the current local time.
            _actionTime = DateTime.Now;
            // With index 0, TrackImportProcess skips the input activity log row until a new status
            // index is set.
            _actionStatusIndex = 0;
        }


        public void UpdateRunnerUI(string status, UIUpdateState state)
        {
            // Passes only the status text and the state, cast to int. The numeric argument is 0
            // and every other text argument is empty.
            this._eventSource.OnTaskRunnerStatusUpdate(status, 0, "", "", "", "", "", (int)state);
        }
        #endregion
    }
}
