/*
 * Moves the folders and files listed in a task's activity log to a configured target location,
 * filters each item by the outcome recorded for it earlier, and records every step through
 * TrackMoveProcess. MoveProcess reads the XML activity log entry by entry. For each entry,
 * GetActivityDetails pulls the matching rows from an OleDb reader that InitializeAcitvityReader
 * opened on an index file. MoveFileAndFolders then recursively creates target folders and moves
 * files, and DeleteEntry removes source folders left empty. The reader only reads forward and is
 * shared across calls; one row is carried over in _previousMoveIndex and
 * _previousMoveActivityDetails, so rows for an entry are found only if they come after those of
 * every entry requested before it. Negative results are counted in _moveErrors, and that count
 * decides whether the run ends Complete or Incomplete.
 */
using System;
using System.Collections.Generic;
using System.Data.OleDb;
using System.Linq;
using System.Text;
using System.Xml;
using Pelvera.DMS;
using IO = Pelvera.Dockit.Importing.Model.IO;
using SMI = Pelvera.Dockit.Importing.Model.SourceMoveItem;
using Logger = Pelvera.Windows.Application.Logging.ErrorLog;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        #region Process Move

        /// <summary>
        /// Processes the move content of documents.
        /// </summary>
        public MoveProcessResult MoveProcess()
        {
            // Declared outside the try so they exist for the whole method; both are filled at the
            // start of the try.
            string activityDir = string.Empty;
            string targetDir = string.Empty;

            try
            {
                // The same activity log folder is used as the location for the move activity log
                // created below.
                activityDir = _activityLogPath;
                targetDir = _taskSettings.SourceMoveItem.TargetLocation;

                // Moving runs only when a move option other than None is set and the task type is
                // not VersionHistoryTheater; otherwise the else branch just writes one log entry
                // and the method falls through to closing the move persistence.
                if (_taskSettings.SourceMoveItem.MoveOption != SMI.MoveOptions.None && _taskType != TaskType.VersionHistoryTheater)
                {
                    // A failure while closing the writer or creating the move activity log is only
                    // logged, and the move goes on regardless.
                    try
                    {
                        //To Minimize sharing violations
                        this.CloseActivityLogWriter();

                        //Create Activity Log For Move
                        CreateMoveTaskActivityPersistance(activityDir);
                    }
                    catch (Exception ex)
                    {
                        Logger.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationModule, Constants.FolderCreationOperation, new object[] { Constants.MoveActivityLogCreationError, ex.Message });
                    }

                    // The first tracked row describes the target root folder itself: newly
                    // created, already present, or missing.
                    ActivityLogData activityLog = new ActivityLogData();
                    try
                    {
                        activityLog.ActivtyDate = DateTime.Now;
                        activityLog.DestinationPath = _taskSettings.SourceMoveItem.TargetLocation;

                        //Create a Folder for destination
                        if (!System.IO.Directory.Exists(_taskSettings.SourceMoveItem.TargetLocation))
                        {
                            // A missing target is created only when the settings allow it.
                            // Otherwise the run is marked Incomplete, and because the folder still
                            // does not exist, the existence check below skips every move.
                            if (_taskSettings.SourceMoveItem.CreateUnavailableFolders)
                            {
                                System.IO.Directory.CreateDirectory(_taskSettings.SourceMoveItem.TargetLocation);
                                activityLog.Result = (int)ActivityResult.Success;
                                activityLog.Status = Constants.ResultMessage_New;
                            }
                            else
                            {
                                _moveProcessResults = MoveProcessResult.Incomplete;
                                activityLog.Result = (int)ActivityResult.Error;
                                activityLog.Status = Constants.UnavailableTargetDirectoryError;
                            }

                        }
                        else
                        {
                            // An existing target counts as a success; the Status text
                            // ExistingFolder tells it apart from a new folder.
                            activityLog.Result = (int)ActivityResult.Success;
                            activityLog.Status = Constants.ExistingFolder;
                        }
                    }

                    catch (Exception ex)
                    {
                        // An exception while checking or creating the target, such as a malformed
                        // path or denied access, marks the run Incomplete and stores the exception
                        // message in the row's remarks.
                        _moveProcessResults = MoveProcessResult.Incomplete;
                        activityLog.Result = (int)ActivityResult.Error;
                        activityLog.Remarks = ex.Message;
                        activityLog.Status = Constants.ResultMessage_Error;
                    }
                    // The root folder row is tracked on every path, whether the target was
                    // created, found or failed.
                    this.TrackMoveProcess(activityLog);

                    //If still the directory does not exist skip the process
                    if (System.IO.Directory.Exists(_taskSettings.SourceMoveItem.TargetLocation))
                    {
                        // destinationPath becomes the prefix for every entry's target path: the
                        // trimmed target, then a trailing separator, then an optional timestamp
                        // folder.
                        string destinationPath = string.Empty;
                        string folderFormat = Constants.MoveTimeStampFormat;

                        try
                        {

                            //If the target directory for move does not end with a slash. Append a backslash.
                            destinationPath = _taskSettings.SourceMoveItem.TargetLocation.Trim().EndsWith(IO.Path.SeparatorChar) ? _taskSettings.SourceMoveItem.TargetLocation.Trim() : _taskSettings.SourceMoveItem.TargetLocation.Trim() + IO.Path.SeparatorChar;


                            try
                            {
                                // With CreateTimeStampFolder set, each run gets its own subfolder
                                // named after the current time in MoveTimeStampFormat. If creating
                                // it fails, the path still keeps the timestamp segment;
                                // Directory.CreateDirectory in MoveFileAndFolders creates missing
                                // parent folders, so later steps can still build it.
                                if (_taskSettings.SourceMoveItem.CreateTimeStampFolder)
                                {
                                    //add time stamp 
                                    destinationPath = destinationPath + DateTime.Now.ToString(folderFormat) + IO.Path.SeparatorChar;

                                    //Create a time stamp folder.
                                    if (!System.IO.Directory.Exists(destinationPath))
                                    {

                                        System.IO.Directory.CreateDirectory(destinationPath);
                                    }
                                }
                            }

                            catch (Exception ex)
                            {
                                Logger.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationModule, Constants.DirectoryCreationSection, new object[] { Constants.TimestampFolderCreationError, ex.Message });
                            }
                            // Tells the UI that move details are being worked out before any entry
                            // is read.
                            this.UpdateRunnerUI(Constants.ProcessingMoveDetailsMessage, UIUpdateState.Calculation);

                            //Process the activity log 
                            try
                            {

                                // Whitespace-only nodes are dropped, so Read() stops only on
                                // markup that matters to the entry check below.
                                XmlReaderSettings xmlSettings = new XmlReaderSettings();
                                xmlSettings.IgnoreWhitespace = true;

                                // The index reader has to be opened before the loop because
                                // GetActivityDetails reads from it. If opening fails, the field
                                // keeps its earlier value; when that is null, GetActivityDetails
                                // logs the exception and returns an empty list, so no entry is
                                // moved.
                                this.InitializeAcitvityReader(_activityLogPath + Constants.MoveActivityLogIndexFileName);

                                // Two files drive the move: the XML activity log lists one element
                                // per imported root with its index, source path and traversal
                                // option, and the index file holds one row per processed item.
                                using (XmlReader xmlReader = XmlReader.Create(_activityLogPath + Constants.ActivityLogFileName, xmlSettings))
                                {
                                    while (xmlReader.Read())
                                    {
                                        if (xmlReader.NodeType == XmlNodeType.Element)
                                        {
                                            // Only elements named ActivityRoothElement that carry
                                            // attributes are treated as entries; any other element
                                            // in the log is passed over.
                                            if (string.Equals(xmlReader.Name, Constants.ActivityRoothElement, StringComparison.InvariantCultureIgnoreCase) && xmlReader.HasAttributes)
                                            {
                                                // The defaults below stay in force when reading the
                                                // attributes fails: index 0, an empty source path
                                                // and AllFilesAndFolders.
                                                int entryIndex = 0;
                                                string folderName = string.Empty;
                                                string sourcePath = string.Empty;
                                                string finalPath = string.Empty;
                                                List<ItemActivityDetails> detailsCollection = null;
                                                FolderTraversalOption option = FolderTraversalOption.AllFilesAndFolders;


                                                // int.Parse throws on a missing or non-numeric index
                                                // attribute. The error is logged and the entry is
                                                // still processed with whatever values were read
                                                // before the failure.
                                                try
                                                {
                                                    entryIndex = int.Parse(xmlReader.GetAttribute(Constants.ActivityAttributeIndex));
                                                    sourcePath = xmlReader.GetAttribute(Constants.ActivityAttributeSourcePath);
                                                    // The string overload maps the attribute text to a
                                                    // traversal option; a missing or unknown value
                                                    // becomes AllFilesAndFolders.
                                                    option = GetFolderTraversalValue(xmlReader.GetAttribute(Constants.ActivityAttributeOptions));
                                                }
                                                catch (Exception ex)
                                                {
                                                    Logger.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationModule, Constants.FolderCreationOperation, new object[] { Constants.ActivityFileAccessError, ex.Message });
                                                }

                                                //Calculate a target path for particular entry.                                                    
                                                try
                                                {
                                                    //remove the last backslash if available.
                                                    sourcePath = sourcePath.Trim().EndsWith(IO.Path.SeparatorChar) ? sourcePath.Trim().TrimEnd('\\') : sourcePath.Trim();

                                                    //Get the last folder
                                                    folderName = sourcePath.Substring(sourcePath.LastIndexOf('\\') + 1);
                                                    // The last path segment of the source, cleaned by
                                                    // InvalidatefolderName, becomes the entry's folder
                                                    // name under the destination.
                                                    folderName = InvalidatefolderName(folderName);

                                                    // Example: a source of C:\Data\Reports\ is trimmed
                                                    // to C:\Data\Reports, the segment after the last
                                                    // backslash is Reports, and finalPath becomes
                                                    // destinationPath followed by Reports.
                                                    finalPath = destinationPath + folderName;

                                                    // Refreshes the UI for each entry so progress stays
                                                    // visible during long runs.
                                                    this.UpdateRunnerUI(Constants.ProcessingMoveDetailsMessage, UIUpdateState.Calculation);

                                                    // Collects the index file rows belonging to this
                                                    // entry. This advances the shared reader, so entries
                                                    // must be handled in the order the XML lists them.
                                                    detailsCollection = GetActivityDetails(entryIndex);
                                                }
                                                catch (Exception ex)
                                                {
                                                    Logger.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationModule, Constants.FolderCreationOperation, new object[] { Constants.ActivityParsingError, ex.Message });
                                                }

                                                // An entry with no rows in the index file is not
                                                // moved at all, and nothing is tracked for it here.
                                                if (detailsCollection != null && detailsCollection.Count() > 0)
                                                {
                                                    // The top-level call passes true so that the
                                                    // TopLevelFilesOnly option and the container logic
                                                    // for single files apply only to the entry's own
                                                    // root. It returns true when the root folder passed
                                                    // the filters and got a positive result.
                                                    if (MoveFileAndFolders(detailsCollection, entryIndex, sourcePath, finalPath, option, true))
                                                    {
                                                        try
                                                        {
                                                            //delete the source folder only when there are no children.
                                                            if (System.IO.Directory.Exists(sourcePath))
                                                            {
                                                                // The source root is removed only when the move left
                                                                // it empty; files or folders held back by the
                                                                // filters keep it in place.
                                                                if (IsDirectoryEmpty(sourcePath))
                                                                {
                                                                    // DeleteEntry records its own success or failure row
                                                                    // and adds to _moveErrors on failure.
                                                                    this.DeleteEntry(entryIndex, sourcePath, finalPath);
                                                                }
                                                            }
                                                        }
                                                        catch (Exception ex)
                                                        {
                                                            Logger.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationModule, Constants.DirectoryCreationSection, new object[] { Constants.FolderDeletionError, sourcePath, ex.Message });

                                                        }
                                                    }
                                                }
                                            }
                                        }

                                    }

                                }

                                // Closes the index reader; because it was opened with
                                // CommandBehavior.CloseConnection, its OleDb connection closes
                                // with it.
                                this.CloseAcitivtyReader();
                            }

                            catch (Exception ex)
                            {
                                // A failure while reading the XML or opening the reader ends entry
                                // processing early but is only logged; the outcome is still
                                // decided from _moveErrors below.
                                Logger.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationModule, Constants.VhtMovingOperation, new object[] { Constants.ActivityLogReadError, ex.Message });
                            }
                            // The outcome depends only on negative results counted by
                            // MoveFileAndFolders and DeleteEntry. Items skipped by the filters are
                            // recorded with ActivityResult.Warning, and that value is never
                            // counted.
                            if (_moveErrors == 0)
                            {
                                _moveProcessResults = MoveProcessResult.Complete;
                            }
                            else
                            {
                                _moveProcessResults = MoveProcessResult.Incomplete;
                            }
                        }
                        catch (Exception ex)
                        {
                            // Any exception that reaches this level, for example while building
                            // the destination path, marks the whole run Terminated.
                            _moveProcessResults = MoveProcessResult.Terminated;
                            Logger.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationModule, Constants.FolderCreationOperation, ex.Message);
                        }
                    }
                }
                else
                {
                    Logger.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationModule, Constants.FolderCreationOperation, Constants.ConnectionClosed);
                }
            }

            catch (Exception ex)
            {
                // Errors outside the inner handlers, such as a null SourceMoveItem in the
                // settings, end the run as Incomplete.
                _moveProcessResults = MoveProcessResult.Incomplete;
                Logger.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationModule, Constants.FolderCreationOperation, ex.Message);
            }

            // The move activity persistence is closed on every path, including runs where the move
            // was skipped, before the stored result is returned.
            this.CloseMoveTaskActivityPersistance();
            return _moveProcessResults;
        }

        /// <summary>
        /// Reads the index reader forward and collects rows whose index equals the requested one.
        /// It stops at the first row with a higher index and keeps that row for the next call,
        /// because the reader cannot go back. Rows with a lower index are read and dropped.
        /// Example: rows with indexes 1, 1, 2, 3. A call for 1 collects two rows, reads the row for
        /// 2, stores it and stops. A call for 2 starts with the stored row, reads the row for 3,
        /// stores it and stops.
        /// </summary>
        private List<ItemActivityDetails> GetActivityDetails(int index)
        {
            List<ItemActivityDetails> collection = null;

            try
            {
                // The list is created before any read, so callers always get a list, which is
                // empty when nothing matched or the reader failed.
                collection = new List<ItemActivityDetails>();

                // Reuses the row that ended the previous call when it belongs to this entry.
                if (index == _previousMoveIndex)
                {
                    collection.Add(_previousMoveActivityDetails);
                }

                // When the reader reaches the end of the file, the loop ends without storing a
                // carry-over row.
                while (this._moveActivityReader.Read())
                {
                    int tempIndex = 0;
                    int result = 0;
                    string sourcePath = string.Empty;
                    string remarks = string.Empty;
                    string status = string.Empty;
                    string infoMessage = string.Empty;

                    try
                    {
                        // TryParse leaves 0 for unreadable values, so a row with a bad index
                        // matches only a request for entry 0.
                        int.TryParse(this._moveActivityReader[Constants.ActivityIndex].ToString(), out tempIndex);
                        sourcePath = this._moveActivityReader[Constants.ActivityPath].ToString();
                        int.TryParse(this._moveActivityReader[Constants.ActivityResult].ToString(), out result);
                        // Remarks that start with any of the four error or warning markers are
                        // blanked, and other remarks are kept. The ExcludeErrorsAndWarning filter
                        // later skips items that have a positive result and a non-empty remark, so
                        // only remarks kept here can trigger that case.
                        remarks = this._moveActivityReader[Constants.ActivityRemarks].ToString().StartsWith(Constants.MoveActivityError, StringComparison.InvariantCultureIgnoreCase) ||
                                  this._moveActivityReader[Constants.ActivityRemarks].ToString().StartsWith(Constants.MoveActivityWarning, StringComparison.InvariantCultureIgnoreCase) ||
                                  this._moveActivityReader[Constants.ActivityRemarks].ToString().StartsWith(Constants.MoveActivityServerSideError, StringComparison.InvariantCultureIgnoreCase) ||
                                  this._moveActivityReader[Constants.ActivityRemarks].ToString().StartsWith(Constants.MoveActivityServerSideWarning, StringComparison.InvariantCultureIgnoreCase) ? "" : this._moveActivityReader[Constants.ActivityRemarks].ToString();
                        status = this._moveActivityReader[Constants.ActivityResultMessage].ToString();
                        infoMessage = this._moveActivityReader[Constants.ActivityResultInfoMessage].ToString();

                        if (tempIndex == index)
                        {
                            // Source paths are compared exactly, case-sensitively. When the same
                            // path appears twice for one index, including in the carried-over row,
                            // the later row replaces the earlier one, so the last row wins.
                            var temp = from activity in collection.Cast<ItemActivityDetails>() where string.Equals(activity.SourcePath, sourcePath) select activity;
                            if (temp != null && temp.Count() > 0)
                            {
                                collection.Remove(temp.First());
                            }
                            ItemActivityDetails details = null;
                            details = new ItemActivityDetails();
                            details.EntryIndex = tempIndex;
                            details.SourcePath = sourcePath;
                            details.Result = result;
                            details.Remarks = remarks;
                            details.Status = status;
                            details.Info = infoMessage;
                            collection.Add(details);
                        }
                        else if (tempIndex > index)
                        {
                            // The first row past the requested index is stored rather than
                            // dropped; it is the only copy, since the next Read() would move past
                            // it.
                            this._previousMoveActivityDetails = new ItemActivityDetails();
                            this._previousMoveActivityDetails.EntryIndex = tempIndex;
                            this._previousMoveActivityDetails.SourcePath = sourcePath;
                            this._previousMoveActivityDetails.Result = result;
                            this._previousMoveActivityDetails.Remarks = remarks;
                            this._previousMoveActivityDetails.Status = status;
                            this._previousMoveActivityDetails.Info = infoMessage;
                            this._previousMoveIndex = tempIndex;
                            break;
                        }
                    }
                    catch (Exception ex)
                    {
                        // An unreadable row, for example a missing column, is logged and skipped,
                        // and reading continues with the next row.
                        Logger.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationModule, Constants.VhtMovingOperation, new object[] { Constants.ActivityLogReadError, ex.Message });
                    }
                }
            }
            catch (Exception ex)
            {
                // Reached when the reader itself is unusable, for example null because opening
                // failed; whatever was collected so far is returned.
                Logger.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationModule, Constants.VhtMovingOperation, new object[] { Constants.NoMatchFound, ex.Message });
            }
            return collection;
        }

        /// <summary>
        /// Closes and disposes the shared index reader; MoveProcess calls it once after every entry
        /// has been read.
        /// </summary>
        private void CloseAcitivtyReader()
        {
            try
            {
                // The reader is null when InitializeAcitvityReader failed before any earlier run
                // set it, and then there is nothing to close.
                if (this._moveActivityReader != null)
                {
                    this._moveActivityReader.Close();
                    this._moveActivityReader.Dispose();
                }
            }
            catch (Exception ex)
            {
                Logger.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationModule, Constants.ActivityReadTermination, ex.Message);
            }
        }

        /// <summary>
        /// Opens the shared forward-only reader over the index file. FileInfoFetcher builds the
        /// connection string from the file name, starting from the text file format passed by ref,
        /// and ReadAcitvityDetailsQuery selects the rows GetActivityDetails consumes.
        /// </summary>
        private void InitializeAcitvityReader(string fileName)
        {
            try
            {
                // A missing index file is logged and the method returns without touching
                // _moveActivityReader.
                if (!System.IO.File.Exists(fileName))
                {
                    Logger.ActiveErrorLogWriter.WriteToLog(Constants.SynchronizationSection, Constants.ActivityLogReadToEOF, new object[] { Constants.FileLoggingError, string.Format(Constants.ActivityLogNotExists, fileName) });
                    return;
                }
                else if (fileName != null)
                {
                    OleDbConnection connection = null;
                    OleDbCommand command = null;

                    string fileFormat = Constants.ConnectionStringFormatTextFile;
                    string optionalSettings = string.Empty;

                    StringBuilder connectionString = new StringBuilder(FileInfoFetcher.GenerateConnectionString(fileName, ref fileFormat));
                    connection = new OleDbConnection(connectionString.ToString());
                    connection.Open();

                    command = new OleDbCommand(Constants.ReadAcitvityDetailsQuery, connection);
                    // CommandBehavior.CloseConnection ties the connection's lifetime to the
                    // reader, so closing the reader in CloseAcitivtyReader also closes the
                    // connection opened here.
                    this._moveActivityReader = command.ExecuteReader(System.Data.CommandBehavior.CloseConnection);
                }

            }
            catch (Exception ex)
            {
                // Any failure to build the connection, open it or run the query is only logged;
                // the caller goes on and finds the reader missing or stale.
                Logger.ActiveErrorLogWriter.WriteToLog(Constants.SynchronizationSection, Constants.ActivityLogReadToEOF, ex.Message);
            }
        }

        /// <summary>
        /// Handles one path, either a folder or a file, and calls itself for everything inside a
        /// folder. A folder is filtered, its target folder is created, and its top-level files and
        /// subfolders are processed recursively, with emptied subfolders deleted afterwards. A file
        /// is filtered, then moved with File.Move or the long path fallback. Each call tracks one
        /// activity row and adds negative results to _moveErrors. The return value changes only in
        /// the folder branch; for a file path it stays true.
        /// </summary>
        private bool MoveFileAndFolders(List<ItemActivityDetails> detailsCollection, int entryIndex, string sourcePath, string destinationPath, FolderTraversalOption option, bool isFolderaddedForImport)
        {
            bool status = true;
            bool operationPerformed = true;
            bool isTopLevelFolder = true;
            int result = 0;
            int index = entryIndex;
            string source = sourcePath;
            string activityStatus = string.Empty;
            string activityRemarks = string.Empty;
            ActivityLogData activityLog = null;
            ItemActivityDetails currentEntry = null;
            List<ItemActivityDetails> activityCollection = null;
            FolderTraversalOption traversalOption = option;

            try
            {
                isTopLevelFolder = isFolderaddedForImport;
                activityCollection = detailsCollection;

                activityLog = new ActivityLogData();
                activityLog.ActivtyDate = DateTime.Now;
                activityLog.SourcePath = sourcePath;
                activityLog.DestinationPath = destinationPath;
                activityLog.EntryIndex = index;

                // The row for this exact path, if any, drives the filters below. Paths with no row
                // in the index file pass every filter and are moved.
                var temp = from item in activityCollection.Cast<ItemActivityDetails>() where string.Equals(item.SourcePath, source) select item;
                if (temp.Count() > 0)
                {
                    currentEntry = temp.First();
                }

                //process the current entry.
                if (IO.Directory.Exists(sourcePath))
                {
                    try
                    {

                        // ExcludeErrorsAndWarning skips a folder whose recorded result is
                        // negative, whose result is positive with a remark kept by
                        // GetActivityDetails, or whose status starts with an error marker at a
                        // result of Warning or higher. A skipped folder is recorded as a Warning,
                        // not an error.
                        if (_taskSettings.SourceMoveItem.MoveOption == SMI.MoveOptions.ExcludeErrorsAndWarning)
                        {
                            //This option allows moving only files which does not have even a warning with resulted activity.
                            if (currentEntry != null)
                            {
                                if (currentEntry.Result < 0 || (currentEntry.Result > 0 && !string.IsNullOrEmpty(currentEntry.Remarks) ||
                                    ((currentEntry.Status.StartsWith(Constants.MoveActivityError, StringComparison.InvariantCulture) || currentEntry.Status.StartsWith(Constants.MoveActivityServerSideError, StringComparison.InvariantCulture)) && currentEntry.Result >= (int)ActivityResult.Warning)))
                                {
                                    result = (int)ActivityResult.Warning;
                                    activityStatus = Constants.MoveFileSkippedWarning;
                                    activityRemarks = Constants.MoveDirectorySkipped + sourcePath + Constants.ActivityHasNoContentError;
                                    status = false;
                                }
                            }
                        }
                        else if (_taskSettings.SourceMoveItem.MoveOption == SMI.MoveOptions.IncludeWarningsOnly)
                        {
                            //This option allows moving only files which does not have any ERROR with resulted activity. Warnings are eligible to move.
                            if (currentEntry != null)
                            {
                                if (currentEntry.Result < 0 || (
                                    (currentEntry.Status.StartsWith(Constants.MoveActivityError, StringComparison.InvariantCulture) || currentEntry.Status.StartsWith(Constants.MoveActivityServerSideError, StringComparison.InvariantCulture))
                                    && currentEntry.Result >= (int)ActivityResult.Warning))
                                {
                                    result = (int)ActivityResult.Warning;
                                    activityStatus = Constants.MoveFileSkippedWarning;
                                    activityRemarks = Constants.MoveDirectorySkipped + sourcePath + Constants.MoveErrorOccured;
                                    status = false;
                                }
                            }
                        }
                        else if (_taskSettings.SourceMoveItem.MoveOption == SMI.MoveOptions.ExcludeErrorsAndWarning)
                        {
                            //Both these cases fall into this option.
                            if (currentEntry != null)
                            {
                                if (currentEntry.Status.StartsWith(Constants.MoveActivityError, StringComparison.InvariantCulture) || currentEntry.Status.StartsWith(Constants.MoveActivityServerSideError, StringComparison.InvariantCulture))
                                {
                                    //This option allows moving only files which does not have even a warning with resulted activity.                               
                                    if (currentEntry.Result >= (int)ActivityResult.Warning)
                                    {
                                        result = (int)ActivityResult.Warning;
                                        activityStatus = Constants.MoveFileSkippedWarning;
                                        activityRemarks = Constants.MoveDirectorySkipped + sourcePath + Constants.MoveErrorOccured;
                                        status = false;
                                    }
                                }
                            }
                        }

                        //Create a folder for current directory.
                        if (status)
                        {
                            // A folder that passed the filters is created at the target. An
                            // existing folder is reused and recorded as a Warning with
                            // ExistingFolder, so its contents are merged into it.
                            if (!System.IO.Directory.Exists(destinationPath))
                            {
                                System.IO.Directory.CreateDirectory(destinationPath);
                                result = (int)ActivityResult.Success;
                                activityStatus = Constants.ResultMessage_New;
                            }
                            else
                            {
                                result = (int)ActivityResult.Warning;
                                activityStatus = Constants.ExistingFolder;
                            }
                        }

                    }
                    catch (UnauthorizedAccessException ex)
                    {
                        // Access errors, IO errors and any other exception while creating the
                        // folder are all recorded as errors. The first two also log the HRESULT
                        // and the target path, and the IO case uses the HasForbiddenCharacters
                        // remark.
                        result = (int)ActivityResult.Error;
                        activityStatus = Constants.ResultMessage_Error;
                        activityRemarks = Constants.MoveDirectorySkipped + sourcePath + Constants.ErrorSeparator;
                        int hresult = System.Runtime.InteropServices.Marshal.GetHRForException(ex);
                        string internalMessage = string.Format(Constants.FolderCreationErrorMessage, destinationPath, hresult, ex.Message);
                        Logger.ActiveErrorLogWriter.WriteToLog(Constants.MigrationSection, Constants.DirectoryCreationSection, internalMessage);
                    }
                    catch (System.IO.IOException ex)
                    {
                        result = (int)ActivityResult.Error;
                        activityStatus = Constants.ResultMessage_Error;
                        activityRemarks = Constants.MoveDirectorySkipped + sourcePath + Constants.HasForbiddenCharacters;
                        int hresult = System.Runtime.InteropServices.Marshal.GetHRForException(ex);
                        string internalMessage = string.Format(Constants.FolderCreationErrorMessage, destinationPath, hresult, ex.Message);
                        Logger.ActiveErrorLogWriter.WriteToLog(Constants.MigrationSection, Constants.DirectoryCreationSection, internalMessage);
                    }
                    catch (Exception ex)
                    {
                        result = (int)ActivityResult.Error;
                        activityStatus = Constants.ResultMessage_Error;
                        activityRemarks = Constants.MoveDirectorySkipped + sourcePath + Constants.ErrorSeparator + ex.Message + Constants.ErrorCloser;
                    }

                    // The folder's contents are processed only when it passed the filters and
                    // ended with a positive result code; an error or a skip leaves the whole
                    // subtree in place.
                    operationPerformed = result > 0 & status;

                    //select all files and folders
                    if (operationPerformed)
                    {
                        long folderLength = 0;

                        // Only the immediate children are listed; deeper levels are reached
                        // through the recursive calls below.
                        List<string> folders = IO.Directory.GetFolders(sourcePath, System.IO.SearchOption.TopDirectoryOnly, true);
                        List<string> files = IO.File.GetFiles(sourcePath, System.IO.SearchOption.TopDirectoryOnly, true, out folderLength);

                        //if no move is chosen then abort.
                        if (traversalOption == FolderTraversalOption.None)
                        {
                            // With option None, nothing inside the folder is moved, and the method
                            // returns before tracking this folder's row.
                            return operationPerformed;
                        }

                        // Files are moved for AllFilesAndFolders and FilesOnly at every level. For
                        // TopLevelFilesOnly they are moved only in the top-level call, because
                        // recursive calls pass false. FoldersOnly never moves files.
                        if (traversalOption == FolderTraversalOption.AllFilesAndFolders ||
                            traversalOption == FolderTraversalOption.FilesOnly ||
                             (isTopLevelFolder && traversalOption == FolderTraversalOption.TopLevelFilesOnly))
                        {
                            //process files.
                            foreach (string fileName in files)
                            {
                                // Example: for destination D:\T\Reports and a file
                                // C:\Data\Reports\a.txt, with IO.File.Name giving a.txt, the
                                // target is D:\T\Reports\a.txt.
                                string finalFilePath = System.IO.Path.Combine(destinationPath, IO.File.Name(fileName, true));

                                //move files/folders to the current directory.
                                MoveFileAndFolders(activityCollection, index, fileName, finalFilePath, traversalOption, false);
                            }
                        }

                        // Subfolders are recreated and entered for AllFilesAndFolders, FoldersOnly
                        // and FilesOnly; FilesOnly needs this so files deeper down are moved too.
                        // TopLevelFilesOnly and None do not descend.
                        if (traversalOption == FolderTraversalOption.AllFilesAndFolders || traversalOption == FolderTraversalOption.FoldersOnly ||
                                     traversalOption == FolderTraversalOption.FilesOnly)
                        {
                            //Process folders in source
                            foreach (string currentFolder in folders)
                            {
                                // The subfolder keeps its own name under the current destination;
                                // the trailing backslash is trimmed first so the name is not
                                // empty.
                                string finalFolderPath = System.IO.Path.Combine(destinationPath, IO.Directory.GetDirectoryName(currentFolder.TrimEnd('\\')));

                                //move files/folders to the current directory.
                                MoveFileAndFolders(activityCollection, index, currentFolder, finalFolderPath, traversalOption, false);
                                // A subfolder is deleted only after its own recursive move left it
                                // empty; held-back items keep it, and DeleteEntry tracks the
                                // deletion.
                                if (IO.Directory.IsDirectoryContentsEmpty(currentFolder))
                                {
                                    //delete the current folder
                                    this.DeleteEntry(index, currentFolder, finalFolderPath);
                                }
                            }
                        }
                    }
                }

                else if (IO.File.Exists(sourcePath))
                {
                    try
                    {
                        // For files, ExcludeErrorsAndWarning skips a negative result, a positive
                        // result with a kept remark, or a status starting with the error marker or
                        // the server-side warning marker at a result of Warning or higher.
                        if (_taskSettings.SourceMoveItem.MoveOption == SMI.MoveOptions.ExcludeErrorsAndWarning)
                        {
                            //This option allows moving only files which does not have even a warning with resulted activity.
                            if (currentEntry != null)
                            {
                                if (currentEntry.Result < 0 || (currentEntry.Result > 0 && !string.IsNullOrEmpty(currentEntry.Remarks) ||
                                    ((currentEntry.Status.StartsWith(Constants.MoveActivityError, StringComparison.InvariantCulture) || currentEntry.Status.StartsWith(Constants.MoveActivityServerSideWarning, StringComparison.InvariantCulture)) && currentEntry.Result >= (int)ActivityResult.Warning)))
                                {
                                    result = (int)ActivityResult.Warning;
                                    activityStatus = Constants.MoveFileSkippedWarning;
                                    activityRemarks = Constants.MoveFileSkipped + sourcePath + Constants.ActivityHasNoContentError;
                                    status = false;
                                }
                            }
                        }
                        else if (_taskSettings.SourceMoveItem.MoveOption == SMI.MoveOptions.IncludeWarningsOnly)
                        {
                            //This option allows moving only files which does not have any ERROR with resulted activity. Warnings are eligible to move.
                            if (currentEntry != null)
                            {
                                // For files, IncludeWarningsOnly uses the same test as for
                                // folders: only a negative result or an error-marker status at
                                // Warning or higher blocks the move.
                                if (currentEntry.Result < 0 || (
                                    (currentEntry.Status.StartsWith(Constants.MoveActivityError, StringComparison.InvariantCulture) || currentEntry.Status.StartsWith(Constants.MoveActivityServerSideError, StringComparison.InvariantCulture))
                                    && currentEntry.Result >= (int)ActivityResult.Warning))
                                {
                                    result = (int)ActivityResult.Warning;
                                    activityStatus = Constants.MoveFileSkippedWarning;
                                    activityRemarks = Constants.MoveFileSkipped + sourcePath + Constants.MoveErrorOccured;
                                    status = false;
                                }
                            }
                        }
                        else if (_taskSettings.SourceMoveItem.MoveOption == SMI.MoveOptions.ExcludeErrorsAndWarning)
                        {
                            //Both these cases fall into this option.
                            if (currentEntry != null)
                            {

                                if (currentEntry.Status.StartsWith(Constants.MoveActivityWarning, StringComparison.InvariantCulture) || currentEntry.Status.StartsWith(Constants.MoveActivityServerSideWarning, StringComparison.InvariantCulture))
                                {

                                    //This option allows moving only files which does not have even a warning with resulted activity.                               
                                    if (currentEntry.Result >= (int)ActivityResult.Warning)
                                    {
                                        result = (int)ActivityResult.Warning;
                                        activityStatus = Constants.MoveFileSkippedWarning;
                                        activityRemarks = Constants.MoveFileSkipped + sourcePath + Constants.MoveErrorOccured;
                                        status = false;
                                    }
                                }
                            }
                        }

                        //move if no errors or warning conditions have not been met
                        if (status)
                        {
                            // The target path may be redirected below; the tracked DestinationPath
                            // is updated to the path actually used.
                            string tempDestinationPath = string.Empty;
                            tempDestinationPath = destinationPath;

                            //Adding directory level structure for top level folders.
                            if (isTopLevelFolder)
                            {
                                // A file reaches this call as a top-level item only when an XML
                                // entry's source path is itself a file. It is then placed inside a
                                // folder named after its parent, rebuilt next to the computed
                                // destination.
                                string parentDirectory = IO.File.GetDirectoryName(sourcePath);
                                if (!string.IsNullOrEmpty(parentDirectory))
                                {
                                    //Container is the new location of the folder
                                    string container = destinationPath.Substring(0, destinationPath.LastIndexOf('\\')) + IO.Path.SeparatorChar + this.InvalidatefolderName(IO.Directory.GetDirectoryName(parentDirectory.TrimEnd('\\')));

                                    if (!IO.Directory.Exists(container))
                                    {
                                        IO.Directory.CreateDirectory(container);
                                        // The container is created only once; later files from the
                                        // same parent reuse it.
                                        Logger.ActiveErrorLogWriter.WriteToLog(Constants.MigrationSection, Constants.TargetModule, Constants.CreatedTopLevelDirectory);
                                    }

                                    tempDestinationPath = container + IO.Path.SeparatorChar + destinationPath.Substring(destinationPath.LastIndexOf('\\') + 1);
                                }
                            }

                            //move the file if the destination path does not exist
                            if (!IO.File.Exists(tempDestinationPath))
                            {
                                try
                                {
                                    System.IO.File.Move(sourcePath, tempDestinationPath);
                                    result = (int)ActivityResult.Success;
                                    activityStatus = Constants.ResultMessage_New;
                                    activityRemarks = Constants.EmptyString;
                                    activityLog.DestinationPath = tempDestinationPath;


                                }
                                catch (System.IO.PathTooLongException)
                                {
                                    // File.Move throws PathTooLongException for overlong paths, so
                                    // the move is retried through IO.LongPathReader. If that also
                                    // fails, the file stays at the source and is recorded with
                                    // ActivityResult.Information and the exception message in its
                                    // remarks.
                                    try
                                    {
                                        //Try moving with an alternative Long path class.
                                        IO.LongPathReader.Move(sourcePath, tempDestinationPath);
                                        result = (int)ActivityResult.Success;
                                        activityStatus = Constants.ResultMessage_New;
                                        activityRemarks = Constants.EmptyString;
                                        activityLog.DestinationPath = tempDestinationPath;
                                    }
                                    catch (Exception ex)
                                    {
                                        Logger.ActiveErrorLogWriter.WriteToLog(Constants.MigrationSection, Constants.TargetModule, ex.Message);
                                        result = (int)ActivityResult.Information;
                                        activityStatus = Constants.EmptyString;
                                        activityRemarks = Constants.MoveFileSkipped + sourcePath + Constants.ErrorSeparator + ex.Message + Constants.ErrorCloser;
                                    }
                                }
                            }

                            else
                            {
                                // When a file already exists at the target, the source file stays
                                // where it is and is recorded as a Warning with
                                // ExistsWithinDestination. The move attempts inside run only if
                                // the target file disappears between the two existence checks.
                                try
                                {
                                    try
                                    {
                                        if (!IO.File.Exists(tempDestinationPath))
                                        {
                                            System.IO.File.Move(sourcePath, tempDestinationPath);
                                            activityLog.DestinationPath = tempDestinationPath;
                                            result = (int)ActivityResult.Success;
                                            activityStatus = Constants.ResultMessage_New;
                                            activityLog.DestinationPath = tempDestinationPath;

                                        }
                                        else
                                        {
                                            activityLog.DestinationPath = tempDestinationPath;
                                            result = (int)ActivityResult.Warning;
                                            activityStatus = Constants.ResultMessage_FileError;
                                            activityRemarks = Constants.MoveFileSkipped + sourcePath + Constants.ExistsWithinDestination;
                                        }
                                    }
                                    catch (Exception)
                                    {
                                        // Any failure of that move is retried through
                                        // LongPathReader, but only while the target still does not
                                        // exist; a failed retry is recorded as a Warning with the
                                        // exception message.
                                        if (!IO.File.Exists(tempDestinationPath))
                                        {
                                            try
                                            {
                                                //Try moving with an alternative Long path class.
                                                IO.LongPathReader.Move(sourcePath, tempDestinationPath);
                                                activityLog.DestinationPath = tempDestinationPath;
                                                result = (int)ActivityResult.Success;
                                                activityStatus = Constants.ResultMessage_New;
                                                activityLog.DestinationPath = tempDestinationPath;
                                            }
                                            catch (Exception ex)
                                            {
                                                activityLog.DestinationPath = tempDestinationPath;
                                                result = (int)ActivityResult.Warning;
                                                activityStatus = Constants.ResultMessage_FileError;
                                                activityRemarks = Constants.MoveFileSkipped + sourcePath + Constants.ErrorSeparator + ex.Message + Constants.ErrorCloser;
                                            }
                                        }
                                        else
                                        {
                                            activityLog.DestinationPath = tempDestinationPath;
                                            result = (int)ActivityResult.Warning;
                                            activityStatus = Constants.ResultMessage_FileError;
                                            activityRemarks = Constants.MoveFileSkipped + sourcePath + Constants.ExistsWithinDestination;
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Any exception outside the inner handlers leaves the file
                                    // unmoved and is recorded as a Warning; it is not counted in
                                    // _moveErrors by the check below.
                                    Logger.ActiveErrorLogWriter.WriteToLog(Constants.MigrationSection, Constants.TargetModule, new object[] { Constants.FileCreationOperation, ex.Message });
                                    result = (int)ActivityResult.Warning;
                                    activityStatus = Constants.ResultMessage_FileError;
                                    activityRemarks = Constants.MoveFileSkipped + sourcePath + Constants.ErrorSeparator + ex.Message + Constants.ErrorCloser;
                                    activityLog.DestinationPath = tempDestinationPath;
                                }
                            }
                        }

                    }
                    catch (UnauthorizedAccessException ex)
                    {
                        // Access and IO errors, such as a locked or read-only file, are recorded
                        // as errors with a message holding the HRESULT and both paths, and that
                        // message is written to the error log as well.
                        result = (int)ActivityResult.Error;
                        activityStatus = Constants.ResultMessage_FileErrorNoMessage;
                        int hresult = System.Runtime.InteropServices.Marshal.GetHRForException(ex);
                        string internalMessage = string.Format(Constants.MoveFileErrorMessage, destinationPath, hresult, ex.Message, sourcePath);
                        activityRemarks = Constants.MoveFileSkipped + sourcePath + Constants.ErrorSeparator + internalMessage + Constants.ErrorCloser;
                        Logger.ActiveErrorLogWriter.WriteToLog(Constants.MigrationSection, Constants.DirectoryCreationSection, internalMessage);
                    }
                    catch (System.IO.IOException ex)
                    {
                        result = (int)ActivityResult.Error;
                        activityStatus = Constants.ResultMessage_FileErrorNoMessage;
                        int hresult = System.Runtime.InteropServices.Marshal.GetHRForException(ex);
                        string internalMessage = string.Format(Constants.MoveFileErrorMessage2, destinationPath, hresult, ex.Message, sourcePath);
                        activityRemarks = Constants.MoveFileSkipped + sourcePath + Constants.ErrorSeparator + internalMessage + Constants.ErrorCloser;
                        Logger.ActiveErrorLogWriter.WriteToLog(Constants.MigrationSection, Constants.DirectoryCreationSection, internalMessage);
                    }
                    catch (Exception ex)
                    {
                        // Any other exception is recorded as an error with only its message in the
                        // remarks, without a separate log entry.
                        result = (int)ActivityResult.Error;
                        activityStatus = Constants.ResultMessage_FileErrorNoMessage;
                        activityRemarks = Constants.MoveFileSkipped + sourcePath + Constants.ErrorSeparator + ex.Message + Constants.ErrorCloser;
                    }
                }
                else
                {
                    // A path that is neither a folder nor a file, for example one removed since
                    // the import, is recorded as an error and counted.
                    result = (int)ActivityResult.Error;
                    activityStatus = Constants.ResultMessage_Error;
                    activityRemarks = Constants.MoveFileSkipped + sourcePath + Constants.ActivityHasNoContentError;
                }

                // Only negative result codes count toward _moveErrors; skipped items, existing
                // folders and existing files do not.
                if (result < 0)
                {
                    this._moveErrors++;
                }

                activityLog.Status = activityStatus;
                activityLog.Remarks = activityRemarks;
                activityLog.Result = result;
                // Exactly one row is tracked per call in the normal path; the option None return
                // and an exception escaping to the outer catch track none.
                this.TrackMoveProcess(activityLog);
            }
            catch (Exception ex)
            {
                // An unexpected failure, for example a null activity collection, is counted as an
                // error without any tracked row, and the method returns its current
                // operationPerformed value.
                Logger.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationModule, Constants.TargetModule, ex.Message);
                this._moveErrors++;
            }
            return operationPerformed;
        }

        /// <summary>
        /// Returns true when the folder has no files and no subfolders. EnumerateFileSystemEntries
        /// yields entries lazily and Any stops at the first one, so large folders are not listed in
        /// full. It throws for a missing path, so callers check existence first.
        /// </summary>
        public bool IsDirectoryEmpty(string path)
        {
            return !System.IO.Directory.EnumerateFileSystemEntries(path).Any();
        }

        /// <summary>
        /// Deletes an emptied source folder and tracks the outcome as its own activity row; a
        /// failure adds one to _moveErrors.
        /// </summary>
        private void DeleteEntry(int index, string sourcePath, string destinationPath)
        {
            int result = 0;
            ActivityLogData activityLog = null;
            string activityStatus = string.Empty;
            string activityRemarks = string.Empty;

            try
            {
                activityLog = new ActivityLogData();
                activityLog.ActivtyDate = DateTime.Now;
                activityLog.SourcePath = sourcePath;
                activityLog.DestinationPath = destinationPath;
                activityLog.EntryIndex = index;
                // A folder that no longer exists is recorded as DeleteFailed with an error result.
                if (IO.Directory.Exists(sourcePath))
                {
                    try
                    {
                        Logger.ActiveErrorLogWriter.WriteToLog("TaskRunner.MoveProcess", "Path.={0}.Call={1}", new object[] { sourcePath, "Directory.System.Directory.Delete" });
                        // Directory.Delete with no recursive flag throws when the folder still has
                        // content, and that case ends in the catch below as DeleteError.
                        System.IO.Directory.Delete(sourcePath);
                        Logger.ActiveErrorLogWriter.WriteToLog("TaskRunner.MoveProcess", "Path.={0}.Call={1}", new object[] { sourcePath, "Directory.System.Directory.Delete.Success" });
                    }
                    catch (System.IO.PathTooLongException)
                    {
                        // Overlong paths are deleted through the IO helper, again without
                        // recursion, and the long path case is logged.
                        IO.Directory.Delete(sourcePath, false);
                        Logger.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationModule, Constants.LongPathDeleteError, sourcePath);
                    }
                    activityStatus = Constants.ResultMessage_DeleteSuccess;
                    result = (int)ActivityResult.Success;
                }
                else
                {
                    result = (int)ActivityResult.Error;
                    activityStatus = Constants.ResultMessage_DeleteFailed;
                }
            }
            catch (Exception ex)
            {
                result = (int)ActivityResult.Error;
                activityRemarks = ex.Message;
                activityStatus = Constants.ResultMessage_DeleteError;
                Logger.ActiveErrorLogWriter.WriteToLog(Constants.ApplicationModule, Constants.FolderDeletionMessage, new object[] { sourcePath, ex.Message });
            }

            // Only negative results are counted, matching the rule in MoveFileAndFolders.
            if (result < 0)
            {
                this._moveErrors++;
            }

            //track
            activityLog.Status = activityStatus;
            // The row is tracked for success, a missing folder or an exception alike.
            activityLog.Remarks = activityRemarks;
            activityLog.Result = result;
            this.TrackMoveProcess(activityLog);
        }

        /// <summary>
        /// Maps the option text from an XML entry attribute to a traversal option. A null or
        /// unmatched string falls through the switch without error and yields AllFilesAndFolders,
        /// the widest option.
        /// </summary>
        private FolderTraversalOption GetFolderTraversalValue(string option)
        {
            switch (option)
            {
                case Constants.FolderTraversalAllFilesAndFolders:
                    return FolderTraversalOption.AllFilesAndFolders;
                case Constants.FolderTraversalFilesOnly:
                    return FolderTraversalOption.FilesOnly;
                case Constants.FolderTraversalFoldersOnly:
                    return FolderTraversalOption.FoldersOnly;
                case Constants.FolderTravarsalTopLevelFilesOnly:
                    return FolderTraversalOption.TopLevelFilesOnly;
                case Constants.FolderTraversalNone:
                    return FolderTraversalOption.None;

            }
            return FolderTraversalOption.AllFilesAndFolders;
        }

        /// <summary>
        /// Maps a numeric option code to a traversal option in the order 0 all files and folders, 1
        /// files only, 2 top-level files only, 3 folders only, 4 none. Any other number yields
        /// AllFilesAndFolders.
        /// </summary>
        private FolderTraversalOption GetFolderTraversalValue(int option)
        {
            switch (option)
            {
                case 0:
                    return FolderTraversalOption.AllFilesAndFolders;
                case 1:
                    return FolderTraversalOption.FilesOnly;
                case 2:
                    return FolderTraversalOption.TopLevelFilesOnly;
                case 3:
                    return FolderTraversalOption.FoldersOnly;
                case 4:
                    return FolderTraversalOption.None;

            }
            return FolderTraversalOption.AllFilesAndFolders;
        }

        #endregion
    }
}//namespace ends
