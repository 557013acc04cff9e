using Microsoft.SharePoint.Client;
using System;
using System.IO;
using System.Linq;
using System.Text;
using Pelvera.Dockit.Importing.Model.IO;
using Pelvera.DMS;
using SPUserProfilePropertyManagerPelvera;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.EnvironmentManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Security;
using Pelvera.Windows.Application.SystemManagement;
using Pelvera.Windows.Application.Text;
using Directory = Pelvera.Dockit.Importing.Model.IO.Directory;
using MetadataType = Pelvera.DMS.MetadataType;
using File = Pelvera.Dockit.Importing.Model.IO.File;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    #region TaskRunner

    /// <summary>
    /// Represents a taskrunner object that contains methods to process individual task of migration specific tasks.
    /// </summary>
    /// <seealso cref="Pelvera.Windows.Application.SystemManagement.TaskRunnerBase" />
    /// <seealso cref="Pelvera.DMS.IMoveFile" />
    /// <seealso cref="Pelvera.DMS.ITaskRunner" />
    /// <seealso cref="Pelvera.DMS.ICheckSumUpdater" />
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        /// <summary>
        /// Creates the move task activity persistance.
        /// </summary>
        /// <param name="moveActivityLogPath">The move activity log path.</param>
        /// <returns>Returns bool value indicating whether the move task activity logging store is created.</returns>
        public bool CreateMoveTaskActivityPersistance(string moveActivityLogPath)
        {
            bool success = false;
            try
            {
                if (!System.IO.Directory.Exists(moveActivityLogPath))
                {
                    System.IO.Directory.CreateDirectory(moveActivityLogPath);
                }
                // The false argument overwrites any existing MoveActivity.jet file instead of
                // appending to it. Unicode encoding writes UTF-16 with a byte order mark.
                _moveActivityLogWriter = new StreamWriter(moveActivityLogPath + @"\MoveActivity.jet", false,
                                                          Encoding.Unicode);
                _moveActivityLogWriter.WriteLine(
                    StringFormat.DoubleQuotes("SN") + _textDelimiter +
                    StringFormat.DoubleQuotes("SourcePath") + _textDelimiter +
                    StringFormat.DoubleQuotes("DestinationPath") + _textDelimiter +
                    StringFormat.DoubleQuotes("Result") + _textDelimiter +
                    StringFormat.DoubleQuotes("Remarks") + _textDelimiter +
                    StringFormat.DoubleQuotes("Status")
                    );
                // The header row is flushed right away, so the file is valid even if no move rows
                // are written after it.
                _moveActivityLogWriter.Flush();
                success = true;
            }
            catch (Exception ex)
            {
                // If directory or file creation fails, the writer field may stay null. The Track
                // methods check for null and then skip logging silently.
                success = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.CreateMoveTaskActivityPersistance", "Failed to create Activity Log." + "\r\n" + "", ex.Message);
            }
            return success;
        }

        /// <summary>
        /// Creates the items taken activity writer stream.
        /// </summary>
        /// <param name="activityLogPath">The activity log path.</param>
        private void CreateItemsTakenActivityWriter(string activityLogPath)
        {
            string activityReportPath = string.Empty;
            try
            {
                activityReportPath = activityLogPath;
                if (!System.IO.Directory.Exists(activityReportPath))
                {
                    System.IO.Directory.CreateDirectory(activityReportPath);
                }
                // The false argument overwrites any TaskEntrySummary.jet file left from an earlier
                // run.
                _itemsTakenActivityLogWriter = new StreamWriter(activityReportPath + @"\TaskEntrySummary.jet", false,
                                                            Encoding.Unicode);
                _itemsTakenActivityLogWriter.WriteLine(
                    StringFormat.DoubleQuotes("SN") + _textDelimiter +
                    StringFormat.DoubleQuotes("LoggingTime") + _textDelimiter +
                    StringFormat.DoubleQuotes("SourcePath") + _textDelimiter +
                    StringFormat.DoubleQuotes("DestinationPath")
                    );
                _itemsTakenActivityLogWriter.Flush();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.CreateItemsTakenActivityLogWriter", "Failed to create TaskEntrySummary." + "\r\n" + "", ex.Message);
            }
        }

        /// <summary>
        /// Creates the items trace logger stream.
        /// </summary>
        /// <param name="trackerLocation">The tracker location.</param>
        private void CreateItemsTraceLogger(string trackerLocation)
        {
            string itemsTrackerPath = string.Empty;
            try
            {
                itemsTrackerPath = trackerLocation;
                if (!System.IO.Directory.Exists(itemsTrackerPath))
                {
                    System.IO.Directory.CreateDirectory(itemsTrackerPath);
                }
                // The false argument overwrites any ProcessTracker.jet file left from an earlier
                // run.
                _itemsTracker = new StreamWriter(itemsTrackerPath + @"\ProcessTracker.jet", false,
                                                            Encoding.Unicode);
                _itemsTracker.WriteLine(
                    StringFormat.DoubleQuotes("LoggingTime") + _textDelimiter +
                    StringFormat.DoubleQuotes("SourcePath") + _textDelimiter +
                    StringFormat.DoubleQuotes("DestinationPath") + _textDelimiter +
                    StringFormat.DoubleQuotes("FilesCount") + _textDelimiter +
                    StringFormat.DoubleQuotes("FoldersCount") + _textDelimiter +
                    StringFormat.DoubleQuotes("ActionResult")
                    );
                _itemsTracker.Flush();
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.CreateItemsTraceLogger", "Failed to create ProcessTracker." + "\r\n" + "", ex.Message);
            }
        }

        /// <summary>
        /// Closes the tasks activity persistance logging stream .
        /// </summary>
        /// <returns>Returns bool value indicating whether task activity persistenace has been closed.</returns>
        public bool CloseTaskActivityPersistance()
        {
            // Closes current activity log writer in the stream
            if (_activityLogWriter != null)
            {
                // Each writer is flushed before it is closed, and the field is set to null so a
                // second call does nothing. This method throws an exception if a close fails; it
                // does not catch it.
                _activityLogWriter.Flush();
                _activityLogWriter.Close();
                _activityLogWriter.Dispose();
                _activityLogWriter = null;
            }
            // Closes current error log writer in the stream
            if (_errorActivityLogWriter != null)
            {
                _errorActivityLogWriter.Flush();
                _errorActivityLogWriter.Close();
                _errorActivityLogWriter.Dispose();
                _errorActivityLogWriter = null;
            }
            // Closes current tracker writer in the stream
            if (_itemsTracker != null)
            {
                // This closes the same tracker that CloseItemsTraceLogger closes. Whichever runs
                // second finds the field null and skips it.
                _itemsTracker.Flush();
                _itemsTracker.Close();
                _itemsTracker.Dispose();
                _itemsTracker = null;
            }
            return true;
        }

        /// <summary>
        /// Closes only the activity log and leaves the error and tracker writers open.
        /// </summary>
        public bool CloseActivityLogWriter()
        {
            // Closes current activity log writer in the stream
            if (_activityLogWriter != null)
            {
                _activityLogWriter.Flush();
                _activityLogWriter.Close();
                _activityLogWriter.Dispose();
                _activityLogWriter = null;
            }
            return true;
        }

        /// <summary>
        /// Closes the move task activity persistance logging stream.
        /// </summary>
        /// <returns>Returns bool value identifying whether move task activity presistence has been closed.</returns>
        public bool CloseMoveTaskActivityPersistance()
        {
            if (_moveActivityLogWriter != null)
            {
                _moveActivityLogWriter.Flush();
                _moveActivityLogWriter.Close();
                _moveActivityLogWriter.Dispose();
                _moveActivityLogWriter = null;
            }
            return true;
        }

        /// <summary>
        /// Closes the items tracer stream.
        /// </summary>
        private void CloseItemsTraceLogger()
        {
            try
            {
                // Closes the current tracker stream writer
                if (_itemsTracker != null)
                {
                    // Unlike the public close methods, a failure here is written to the error log
                    // and not rethrown.
                    _itemsTracker.Flush();
                    _itemsTracker.Close();
                    _itemsTracker.Dispose();
                    _itemsTracker = null;
                }
            }
            catch (Exception e1)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.CloseItemsTraceLogger", "Failed to close ProcessTracker." + "\r\n" + "", e1.Message);
            }
        }

        /// <summary>
        /// Closes the items taken activity logging stream writer.
        /// </summary>
        private void CloseItemsTakenActivityWriter()
        {
            try
            {
                // Close the current tracker stream writer
                if (_itemsTakenActivityLogWriter != null)
                {
                    _itemsTakenActivityLogWriter.Flush();
                    _itemsTakenActivityLogWriter.Close();
                    _itemsTakenActivityLogWriter.Dispose();
                    _itemsTakenActivityLogWriter = null;
                }
            }
            catch (Exception e1)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.CloseItemsTakenActivityLogWriter", "Failed to close ProcessTracker." + "\r\n" + "", e1.Message);
            }
        }

        /// <summary>
        /// Gets a value indicating whether proceed to continue task the export; meaning task has not processed same failures continuously more than 1000 times.
        /// </summary>
        /// <value>
        ///   <c>true</c> if this instance can continue export; otherwise, <c>false</c>.
        /// </value>
        public bool CanContinueExport
        {
            get
            {
                // Stopping needs both a current result equal to the previous one and a streak of
                // at least 1000 repeats as counted by CalculateContinueExportCount. If the codes
                // differ, the export always continues, whatever the stored count is.
                if (_previousActionResult == _actionResult)
                {
                    if (_samePreviousActionResultCount >= 1000)
                    {
                        return false;
                    }
                    return true;
                }
                return true;
            }
        }

        /// <summary>
        /// Calculates the continue export count to stop the migration when the engine is consecutively failing same errors..
        /// </summary>
        public void CalculateContinueExportCount()
        {
            // Only the result codes -700, -702, -703 and -704 are counted as repeated failures.
            // Any other code resets the streak to zero, so a single different outcome between two
            // failures starts the count again.
            switch (_actionResult)
            {
                case -704:
                case -703:
                case -702:
                case -700:
                    // The streak grows only while the same failure code repeats. A different
                    // failure code restarts it at zero, so mixed failures never reach the limit
                    // checked by CanContinueExport.
                    if (_previousActionResult == _actionResult)
                    {
                        _samePreviousActionResultCount++;
                    }
                    else
                    {
                        _samePreviousActionResultCount = 0;
                    }
                    break;
                default:
                    _samePreviousActionResultCount = 0;
                    break;
            }
        }

        /// <summary>
        /// Gets a value indicating whether soft task cancel has been indicated.
        /// </summary>
        /// <value>
        ///   <c>true</c> if this instance is task soft cancel signaled; otherwise, <c>false</c>.
        /// </value>
        public bool IsTaskSoftCancelSignaled
        {
            get
            {
                return _isTaskCancelled;
            }
        }

        /// <summary>
        /// Gets or sets the index during  the process of max indicating percentage and progress.
        /// </summary>
        /// <value>
        /// The index during process of maximum percentage .
        /// </value>
        public double ProcessIndexMax
        {
            get { return _processIndexMax; }
            set { _processIndexMax = value; }
        }

        /// <summary>
        /// Gets or sets the process index value indicating the current progress.
        /// </summary>
        /// <value>
        /// The process index value indicating the current progress.
        /// </value>
        public double ProcessIndex
        {
            get { return _processIndex; }
            set
            {
                // The field is stored first, so the getter used in the range check below already
                // returns the new value.
                _processIndex = value;
                try
                {
                    // When the index is negative, exceeds the maximum, or the maximum is zero or
                    // less, the percentage is pinned to 100. This keeps the ratio from dividing by
                    // zero and keeps it from going above 100.
                    if (ProcessIndex >= 0 && ProcessIndex <= ProcessIndexMax && ProcessIndexMax > 0)
                    {
                        // Rounds the ratio to two places before scaling, so the percentage moves
                        // in whole steps, e.g. 1/3 gives 0.33 and then 33. The truncating cast to
                        // int then makes 0.29 come out as 28, because 0.29 * 100 is held as
                        // 28.999... in a double.
                        _percentageCompleted = (int)((Math.Round(ProcessIndex / ProcessIndexMax, 2)) * 100);
                    }
                    else
                    {
                        _percentageCompleted = 100;
                    }
                }
                catch (Exception)
                {
                    _percentageCompleted = 0;
                }
            }
        }

        private void TrackItemsTakenActivityDetails(int index, string sourcePath, string destinationPath, DateTime activityDate)
        {
            try
            {
                if (_itemsTakenActivityLogWriter != null)
                {
                    _itemsTakenActivityLogWriter.WriteLine(
                        "{2}{0}{1}{0}{3}{0}{4}",
                        _textDelimiter,
                        StringFormat.DoubleQuotes(activityDate),
                        StringFormat.DoubleQuotes(index),
                        StringFormat.DoubleQuotes(sourcePath),
                        StringFormat.DoubleQuotes(destinationPath)
                        );
                    // Every row is flushed immediately, so the file on disk stays complete even if
                    // the process stops suddenly.
                    _itemsTakenActivityLogWriter.Flush();
                }
            }
            catch (Exception ex1)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.TrackItemsTracker", "Failed to track and log information in ProcessTracker." + "\r\n" + "", ex1.Message);
            }
        }

        private void TrackItemsTraceLoggerDetails(int index, string sourcePath, string destinationPath, double filesCount, double foldersCount,double size)
        {
            try
            {
                if (_itemsTracker != null)
                {
                    _itemsTracker.WriteLine(
                        "{1}{0}{2}{0}{3}{0}{4}{0}{5}{0}{6}",
                        _textDelimiter,
                        StringFormat.DoubleQuotes(index),
                        StringFormat.DoubleQuotes(sourcePath),
                        StringFormat.DoubleQuotes(destinationPath),
                        StringFormat.DoubleQuotes(filesCount),
                        StringFormat.DoubleQuotes(foldersCount),
                        StringFormat.DoubleQuotes(size)
                        );
                    _itemsTracker.Flush();
                }
            }
            catch (Exception ex1)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.TrackItemsTracker", "Failed to track and log information in ProcessTracker." + "\r\n" + "", ex1.Message);
            }
        }

        /// <summary>
        /// Migration process will be trackerd locally in the task activity log.
        /// </summary>
        private void TrackImportProcess()
        {
            try
            {
                string jetTextDelimiter = _productSettings.JetTextDelimiter; // Get the jet text delimiter from the settings

                // An empty setting falls back to a single double-quote character as the delimiter.
                // A null setting does not match this check and is passed through unchanged.
                if (jetTextDelimiter == string.Empty)
                {
                    jetTextDelimiter = @"""";
                }

                // If the activity log writer exists and the activity writer is in open state then write the activity log in text delimited format with the jet text delimited set in the settings

                if (_activityLogWriter != null)
                {
                    _activityLogWriter.WriteLine(
                            "{1}{0}{2}{0}{3}{0}{4}{0}{5}{0}{6}{0}{7}{0}{8}{0}{9}{0}{10}",
                            jetTextDelimiter,
                            StringFormat.DoubleQuotes(_actionTime),
                            StringFormat.DoubleQuotes(_sourceIndex), // Current process index in task processing
                            StringFormat.DoubleQuotes(_actionSource), // Source path which is being processed
                            StringFormat.DoubleQuotes(_actionDestination), // Destination path to which the source path has been processed
                            StringFormat.DoubleQuotes(_actionFileVersion.Replace("Version ", "")), // The current source version 
                            StringFormat.DoubleQuotes(_actionFileSize), // The current source size
                            StringFormat.DoubleQuotes(_actionResult), // The code indicating the result of the process
                            StringFormat.DoubleQuotes(_actionRemarks), // Remarks
                            StringFormat.DoubleQuotes(_actionStatus), // Current process status
                            StringFormat.DoubleQuotes(_actionInfo)
                        ); // Information on the current process                        
                    _activityLogWriter.Flush(); // Commits the log into the activity log

                    // Updates more information in validation log into serialized object
                    SerializeTaskValidationActivity();

                    // Remarks are cleared only after a successful write, so a failed write keeps
                    // them for the next entry.
                    _actionRemarks = string.Empty; // Clear Information on migration remarks                    
                }
            }
            catch (Exception e1)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.TrackImportProcess", "Failed to track and log information about entry import in ActivityLog." + "\r\n" + "", e1.Message);
            }
        }

        #region CalculationProcess

        private void RetriveContainsInformation(ActivityLogData tracker)
        {
            // When the source path is null or empty, the tracker's counts and size are left
            // unchanged.
            if (!string.IsNullOrEmpty(tracker.SourcePath))
            {
                try
                {
                    tracker.FilesCount = 0;
                    tracker.FoldersCount = 0;
                    tracker.SourceSize = 0;
                    long length = 0;
                    // A file counts as 1 file with its own length as the size. A folder counts as
                    // 1 folder with a size of 0; its contents are not counted. If the path is
                    // neither, or the check throws an exception, all three values stay at 0.
                    if (File.Exists(tracker.SourcePath))
                    {
                        length = File.GetFileLength(tracker.SourcePath);
                        tracker.FilesCount = 1;
                        tracker.FoldersCount = 0;
                        tracker.SourceSize = length;
                    }
                    else if (Directory.Exists(tracker.SourcePath))
                    {
                        tracker.FilesCount = 0;
                        tracker.FoldersCount = 1;
                        tracker.SourceSize = 0;
                    }
                }
                catch (Exception)
                {
                    tracker.FilesCount = 0;
                    tracker.FoldersCount = 0;
                    tracker.SourceSize = 0;
                }
            }
        }

        #endregion

        /// <summary>
        /// Tracks the process.
        /// </summary>
        /// <param name="tracker">The tracker.</param>
        private void TrackProcess(ActivityLogData tracker)
        {
            try
            {
                if (_activityLogWriter != null)
                {
                    // In a validation run, any positive result other than MetadataImportSkipped
                    // has its status overwritten.
                    if (_isTaskValidationRun == true)
                    {
                        if (tracker.Result > 0)
                        {
                            if (tracker.Result != (int)ActionResult.MetadataImportSkipped)
                            {
                                tracker.Status = Constant1.text198;
                            }
                        }
                    }
                    if (_fileRenamingRuleApplied == true)
                    {
                        tracker.Remarks = AppendActionString(tracker.Remarks, Constant1.text199 + _fileNamingRuleDetails + Constant1.text200);
                    }
                    if (_folderRenamingRuleApplied == true)
                    {
                        tracker.Remarks = AppendActionString(tracker.Remarks, Constant1.text201 + _folderNamingRuleDetails + Constant1.text200);
                    }
                    if (_isFileNameTruncated == true)
                    {
                        if (_isTaskValidationRun == true)
                        {
                            tracker.Remarks = AppendActionString(tracker.Remarks, Constant1.text202);
                        }
                        else
                        {
                            tracker.Remarks = AppendActionString(tracker.Remarks, Constant1.text203);
                        }
                    }
                    if (_isFolderNameTruncated == true)
                    {
                        if (_isTaskValidationRun == true)
                        {
                            tracker.Remarks = AppendActionString(tracker.Remarks, Constant1.text204);
                        }
                        else
                        {
                            tracker.Remarks = AppendActionString(tracker.Remarks, Constant1.text205);
                        }
                    }
                    // Sizes below 1 keep one decimal place, so 0.46 becomes 0.5 instead of
                    // rounding down to 0. Sizes of 1 or more are rounded to whole numbers, so 2.6
                    // becomes 3. Math.Round on a decimal uses banker's rounding, so 2.5 becomes 2.
                    double fileSize = tracker.Size == 0 ? 0 : tracker.Size < 1 ? (double)Math.Round(Convert.ToDecimal(tracker.Size), 1) : (double)Math.Round(Convert.ToDecimal(tracker.Size), 0);

                    // Validation run logs the additional contained files, folders and size details
                    if (_isTaskValidationRun == true)
                    {
                        // Only the validation run fills in the contained-item columns. This gives
                        // its rows three more fields than a normal run writes, so the two layouts
                        // must not be mixed in one file.
                        tracker.FolderImportOption = _folderOption;                       
                        RetriveContainsInformation(tracker);

                        _activityLogWriter.WriteLine(
                         "{1}{0}{2}{0}{3}{0}{4}{0}{5}{0}{6}{0}{7}{0}{8}{0}{9}{0}{10}{0}{11}{0}{12}{0}{13}{0}{14}",
                         _textDelimiter,
                         StringFormat.DoubleQuotes(tracker.ActivtyDate),
                         StringFormat.DoubleQuotes(tracker.EntryIndex), // Current process index in task processing
                         StringFormat.DoubleQuotes(tracker.SourcePath), // Source path which is being processed
                         StringFormat.DoubleQuotes(tracker.DestinationPath), // Destination path to which the source path has been processed
                         StringFormat.DoubleQuotes(tracker.Version.Replace("Version ", "")), // The current source version 
                         StringFormat.DoubleQuotes(fileSize), // The current source size
                         StringFormat.DoubleQuotes(tracker.FilesCount), // The number of files being contained in the source
                         StringFormat.DoubleQuotes(tracker.FoldersCount), // The number of folders being contained in the source
                         StringFormat.DoubleQuotes(tracker.SourceSize), // The combined size of the files and folders being contained in the source
                         StringFormat.DoubleQuotes(tracker.Result), // The code indicating the result of the process
                         StringFormat.DoubleQuotes(tracker.Remarks), // Remarks
                         StringFormat.DoubleQuotes(tracker.Status), // Current process status
                         StringFormat.DoubleQuotes(tracker.Info), // Information on the current process
                         StringFormat.DoubleQuotes(tracker.FileVersion.Replace("Version ", ""))); // The current source version 
                    }
                    else
                    {
                        _activityLogWriter.WriteLine(
                           "{1}{0}{2}{0}{3}{0}{4}{0}{5}{0}{6}{0}{7}{0}{8}{0}{9}{0}{10}{0}{11}",
                           _textDelimiter,
                           StringFormat.DoubleQuotes(tracker.ActivtyDate),
                           StringFormat.DoubleQuotes(tracker.EntryIndex), // Current process index in task processing
                           StringFormat.DoubleQuotes(tracker.SourcePath), // Source path which is being processed
                           StringFormat.DoubleQuotes(tracker.DestinationPath), // Destination path to which the source path has been processed
                           StringFormat.DoubleQuotes(tracker.Version.Replace("Version ", "")), // The current source version 
                           StringFormat.DoubleQuotes(fileSize), // The current source size
                           StringFormat.DoubleQuotes(tracker.Result), // The code indicating the result of the process
                           StringFormat.DoubleQuotes(tracker.Remarks), // Remarks
                           StringFormat.DoubleQuotes(tracker.Status), // Current process status
                           StringFormat.DoubleQuotes(tracker.Info), // Information on the current process
                           StringFormat.DoubleQuotes(tracker.FileVersion.Replace("Version ", ""))); // The current source version 
                    }
                    _activityLogWriter.Flush();// Commits the log into the activity log
                    // Negative results are also copied to the error log after the row is written
                    // to the activity log.
                    if (tracker.Result < 0)
                    {
                        TrackErrorActivityLog(tracker);
                    }
                }
            }
            catch (Exception e1)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.TrackProcess", "Failed to log information in ActivityLog." + "\r\n" + "", e1.Message);
            }
            finally
            {
                // The rename and truncation flags apply to one entry only. They are cleared here
                // even when writing fails, so they cannot leak into the remarks of the next entry.
                _fileRenamingRuleApplied = false;
                _folderRenamingRuleApplied = false;
                _isFileNameTruncated = false;
                _isFolderNameTruncated = false;
            }
        }

        private void TrackMoveProcess(ActivityLogData tracker)
        {
            try
            {
                if (_moveActivityLogWriter != null)
                {
                    _moveActivityLogWriter.WriteLine(
                            "{1}{0}{2}{0}{3}{0}{4}{0}{5}{0}{6}",
                            _textDelimiter,
                            StringFormat.DoubleQuotes(tracker.ActivtyDate),
                            StringFormat.DoubleQuotes(tracker.SourcePath), // Source path which is being processed
                            StringFormat.DoubleQuotes(tracker.DestinationPath), // Destination path to which the source path has been processed
                            StringFormat.DoubleQuotes(tracker.Result), // The code indicating the result of the process
                            StringFormat.DoubleQuotes(tracker.Remarks), // Remarks
                            StringFormat.DoubleQuotes(tracker.Status)); // Current process status

                    _moveActivityLogWriter.Flush(); // Commits the log into the activity log
                }
            }
            catch (Exception e1)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.TrackMoveProcess", "Failed to log information in ActivityLog." + "\r\n" + "", e1.Message);
            }
        }

        /// <summary>
        /// Tracks the error activity log.
        /// </summary>
        /// <param name="tracker">The tracker.</param>
        private void TrackErrorActivityLog(ActivityLogData tracker)
        {
            try
            {
                // Parses the file size
                double fileSize = tracker.Size == 0 ? 0 : tracker.Size < 1 ? (double)Math.Round(Convert.ToDecimal(tracker.Size), 1) : (double)Math.Round(Convert.ToDecimal(tracker.Size), 0);

                // If the error activity log writer exists and the activity writer is in open state then write the activity log in text delimited format with the jet text delimited set in the settings
                if (_errorActivityLogWriter != null)
                {
                    _errorActivityLogWriter.WriteLine(
                        "{1}{0}{2}{0}{3}{0}{4}{0}{5}{0}{6}{0}{7}{0}{8}{0}{9}{0}{10}{0}{11}",
                        _textDelimiter,
                        StringFormat.DoubleQuotes(tracker.ActivtyDate),
                        StringFormat.DoubleQuotes(tracker.EntryIndex), // Current process index in task processing
                        StringFormat.DoubleQuotes(tracker.SourcePath), // Source path which is being processed
                        StringFormat.DoubleQuotes(tracker.DestinationPath), // Destination path to which the source path has been processed
                        StringFormat.DoubleQuotes(tracker.Version.Replace("Version ", "")), // The current source version 
                        StringFormat.DoubleQuotes(fileSize), // The current source size
                        StringFormat.DoubleQuotes(tracker.Result), // The code indicating the result of the process
                        StringFormat.DoubleQuotes(tracker.Remarks), // Remarks
                        StringFormat.DoubleQuotes(tracker.Status), // Current process status
                        StringFormat.DoubleQuotes(tracker.Info), // Information on the current process
                        StringFormat.DoubleQuotes(tracker.FileVersion.Replace("Version ", ""))); // The current source version 
                    _errorActivityLogWriter.Flush(); // Commits the log into the activity log
                }
            }
            catch (Exception e1)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.TrackErrorActivityLog", "Failed to log information in ErrorActivityLog." + "\r\n" + "", e1.Message);
            }
        }

        /// <summary>
        /// Updates the runner UI.
        /// </summary>
        /// <param name="status">The status.</param>
        /// <param name="state">The state.</param>
        private void UpdateRunnerUI(string status, UIUpdateState state)
        {
            // Sends only the status and the state, with a percentage of zero and empty strings for
            // every statistic field.
            _eventSource.OnTaskRunnerStatusUpdate(status, 0, "", "", "", "", "", (int)state);
        }

        /// <summary>
        /// Updates the runner UI.
        /// </summary>
        /// <param name="status">The status.</param>
        /// <param name="entryIndex">Index of the entry.</param>
        /// <param name="state">The state.</param>
        private void UpdateRunnerUI(string status, long entryIndex, UIUpdateState state)
        {
            double overallProgressPercentage = 0;
            UIUpdateState updateState = state;

            // When CanProceed is false, no UI update is sent, and the entry index at which updates
            // stopped is written to the error log.
            if (CanProceed == false)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.UpdateRunnerUI", "Error occured while updating UI" + "\r\n" + "", "The ui update stopped @", entryIndex.ToString());
                return;
            }

            switch (updateState)
            {
                case UIUpdateState.Calculation:
                    try
                    {
                        if (_importSourceCount > 0)
                        {
                            overallProgressPercentage = (entryIndex / (double)_importSourceCount) * 100;
                        }
                        // Sizes are kept in kilobytes and multiplied by 1024 to get bytes before
                        // formatting. For example, 1.5 means 1536 bytes.
                        string filesSize = _totalSourceSize == 0 ? "0 KB" : File.StrFormatByteSize(Convert.ToInt64(_totalSourceSize * 1024));
                        string source = string.Format(Constant1.text206, _totalSourceFiles.ToString(Constant1.text208), filesSize, _totalSourceFolders.ToString(Constant1.text208));

                        string destination = string.Format(Constant1.text206, Constant1.text209, "0 KB", Constant1.text209);

                        string success = string.Format(Constant1.text211, Constant1.text209, "0 KB", Constant1.text209);
                        string errors = string.Format(Constant1.text211, Constant1.text209, "0 KB", Constant1.text209);
                        // The calculation phase has not imported anything yet, so the whole source
                        // is shown as ignored and the other counts are zero.
                        string ignored = string.Format(Constant1.text211, _totalSourceFiles.ToString(Constant1.text208), filesSize, _totalSourceFolders.ToString(Constant1.text208));

                        string totalSitesInSourceAsStr = _totalUsers.ToString(Constant1.text208);
                        string totalSitesProcessedAsStr = _processedUsers.ToString(Constant1.text208);

                        // Analysis runs also pass the total and processed user counts. Other runs
                        // use the overload that does not take them.
                        if (_taskType == Constant1.text212) // Analysis task run has been triggered
                        {
                            _eventSource.OnTaskRunnerStatusUpdate(status, (int)overallProgressPercentage, source, destination, success, errors, ignored, totalSitesInSourceAsStr, totalSitesProcessedAsStr, (int)state);
                        }
                        else
                        {
                            _eventSource.OnTaskRunnerStatusUpdate(status, (int)overallProgressPercentage, source, destination, success, errors, ignored, (int)state);
                        }
                    }
                    catch (Exception e1)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.UpdateRunnerUI", "Error occured while updating UI" + "\r\n" + "", e1.Message);
                    }
                    break;
                case UIUpdateState.Migration:
                    try
                    {
                        // calculating percentage for migration 
                        // parsing source, result, ignored and errrors section to update in result page
                        string sourceSizeAsStr = _totalSourceSize == 0 ? "0 KB" : File.StrFormatByteSize(Convert.ToInt64(_totalSourceSize * 1024));
                        string ignoredSizeAsStr = _ignoredSize == 0 ? "0 KB" : File.StrFormatByteSize(Convert.ToInt64(_ignoredSize * 1024));
                        string errorSizeAsStr = _errorSize == 0 ? "0 KB" : File.StrFormatByteSize(Convert.ToInt64(_errorSize * 1024));
                        string totalSizeAsStr = _totalSize == 0 ? "0 KB" : File.StrFormatByteSize(Convert.ToInt64(_totalSize * 1024));
                        if ((_totalSourceFiles + _totalSourceFolders) > 0)
                        {
                            // All counters in this division are doubles, so the ratio is not cut
                            // off by integer division. For example, 30 processed items out of 120
                            // source items gives 0.25, which is 25 percent.
                            overallProgressPercentage = ((_totalFiles + _totalFolders + _filesIgnored + _fileImportErrors + _foldersIgnored + _folderImportErrors) / (_totalSourceFiles + _totalSourceFolders)) * 100;
                        }
                        else
                        {
                            // There are no files or folders in the source. Hence, showing progress as 100 percentage 
                            overallProgressPercentage = 100;
                        }
                        string source = string.Format(Constant1.text206, _totalSourceFiles.ToString(Constant1.text208), sourceSizeAsStr, _totalSourceFolders.ToString(Constant1.text208));

                        string destination = string.Format(Constant1.text211, _totalFiles.ToString(Constant1.text208), totalSizeAsStr, _totalFolders.ToString(Constant1.text208));

                        string ignored = string.Format(Constant1.text211, _filesIgnored.ToString(Constant1.text208), ignoredSizeAsStr, _foldersIgnored.ToString(Constant1.text208));

                        string errors = string.Format(Constant1.text211, _fileImportErrors.ToString(Constant1.text208), errorSizeAsStr, _folderImportErrors.ToString(Constant1.text208));

                        // A not-processed count can go below zero when processed items outnumber
                        // the counted source. The clamps below replace such values with zero
                        // before they are displayed.
                        double totalNotProcessedFilesCount = _totalSourceFiles - (_totalFiles + _fileImportErrors + _filesIgnored);
                        double totalNotProcessedFoldersCount = _totalSourceFolders - (_totalFolders + _folderImportErrors + _foldersIgnored);
                        double totalNotProcessedSize = _totalSourceSize - (_totalSize + _errorSize + _ignoredSize);

                        totalNotProcessedFilesCount = totalNotProcessedFilesCount < 0 ? 0 : totalNotProcessedFilesCount;
                        totalNotProcessedFoldersCount = totalNotProcessedFoldersCount < 0 ? 0 : totalNotProcessedFoldersCount;
                        totalNotProcessedSize = totalNotProcessedSize < 0 ? 0 : totalNotProcessedSize;

                        string notProcessedSourceSize = totalNotProcessedSize == 0 ? "0 KB" : File.StrFormatByteSize(Convert.ToInt64(totalNotProcessedSize * 1024));
                        string packageWarningString = string.Format(Constant1.text211, totalNotProcessedFilesCount.ToString(Constant1.text208), notProcessedSourceSize, totalNotProcessedFoldersCount.ToString(Constant1.text208));

                        string totalSitesInSourceAsStr = _totalUsers.ToString(Constant1.text208);
                        string totalSitesProcessedAsStr = _processedUsers.ToString(Constant1.text208);

                        if (_taskType == Constant1.text212) // Analysis task run has been triggered
                        {
                            _eventSource.OnTaskRunnerStatusUpdate(status, (int)overallProgressPercentage, source, destination, errors, ignored, packageWarningString, totalSitesInSourceAsStr, totalSitesProcessedAsStr, (int)state);
                        }
                        else
                        {
                            _eventSource.OnTaskRunnerStatusUpdate(status, (int)overallProgressPercentage, source, destination, errors, ignored, packageWarningString, (int)state);
                        }
                    }
                    catch (Exception e1)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.UpdateRunnerUI", "Error occured while updating UI" + "\r\n" + "", e1.Message);
                    }
                    break;
                case UIUpdateState.Updating:
                    try
                    {
                        // Unlike the other cases, this divides by the source count without
                        // checking for zero. With a double divisor, a count of zero gives infinity
                        // or NaN instead of an exception, and the cast to int then produces a
                        // value that is not defined.
                        overallProgressPercentage = (_overallProgressIndex * entryIndex) + ((_percentageCompleted) / (double)_importSourceCount);

                        string totalEntriesAsStr = _importSourceCount.ToString();
                        string total = string.Format(Constant1.text213, _totalFiles.ToString(), _totalFolders.ToString());
                        string content = string.Format(Constant1.text214, entryIndex.ToString(), _importSourceCount.ToString());
                        string ignored = string.Format(Constant1.text213, _filesIgnored.ToString(), _foldersIgnored.ToString());
                        string errors = string.Format(Constant1.text213, _fileImportErrors.ToString(), _folderImportErrors.ToString());
                        _eventSource.OnTaskRunnerStatusUpdate(status, (int)overallProgressPercentage, totalEntriesAsStr, total, errors, ignored, content, (int)state);
                    }
                    catch (Exception e1)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner.UpdateRunnerUI", "Error occured while updating UI" + "\r\n" + "", e1.Message);
                    }
                    break;
            }
        }

        /// <summary>
        /// Computes the size of the file specific to migration.
        /// </summary>
        /// <param name="ItemSize">Size of the item.</param>
        /// <returns>Returns string value indicating the size of the specific file in readiable format</returns>
        private string ComputeSize(double ItemSize)
        {
            // The input is in bytes. Each unit step divides by 1024 and keeps one decimal place,
            // so 1536 gives 1.5 with the KB-range suffix, and 5242880 gives 5.0 with the MB-range
            // suffix.
            double fetchedSize = Convert.ToDouble(ItemSize);
            string sizeValue = string.Empty;

            // Formats the file size in KB, MB, GB with 1 decimal and adds the values to the respective migration specific variable

            if (fetchedSize < 1024d)
            {
                sizeValue = Math.Round(Convert.ToDecimal(fetchedSize), 1).ToString(Constant1.text216) + Constant1.text217;
            }
            else if (fetchedSize < 1048576d)
            {
                sizeValue = Math.Round(Convert.ToDecimal(fetchedSize / 1024d), 1).ToString(Constant1.text216) + Constant1.text219;
            }
            else if (fetchedSize < 1073741824d)
            {
                sizeValue = Math.Round(Convert.ToDecimal(fetchedSize / 1048576d), 1).ToString(Constant1.text216) + Constant1.text221;
            }
            else
            {
                sizeValue = Math.Round(Convert.ToDecimal(fetchedSize / 1073741824d), 1).ToString(Constant1.text216) + Constant1.text222;
            }

            return sizeValue;
        }
    }

    #endregion
}
