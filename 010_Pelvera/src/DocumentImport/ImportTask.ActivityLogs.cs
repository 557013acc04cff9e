/*
 * Writes an import task's records to a set of Unicode delimited text files and sends progress
 * updates to ProgressNotifier. Each Create method makes its target directory if needed, opens a
 * StreamWriter that overwrites any earlier file, then writes and flushes a header row. The
 * matching Write methods add one formatted row per call and flush it, and the Close methods flush,
 * dispose and null each writer. Every Write method checks its writer for null before writing, so
 * rows sent before a Create call, after a failed Create, or after a Close are dropped without
 * error. The Create and Write methods, CloseProgressLog and CloseEventLog catch their exceptions
 * and log them through ErrorLog.ActiveErrorLogWriter instead of throwing. Retry counting and
 * completion percentages are kept here as small pieces of state on the same object.
 */
using System;
using Pelvera.Windows.Application.Logging;
using Pelvera.Dockit.Importing.ProcessManagement;
using App.IO;
using Resources;
using p = Pelvera.Windows.Application.Text.StringFormat;
namespace DocumentImport
{
    /// <summary>
    /// Class used to write the activity logs and progress of an import task
    /// </summary>
    public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
    {

        /// <summary>
        /// Creates the task activity directory with the activity file and the summary file when the task starts.
        /// </summary>
        /// <param name="activityLogPath">Specifies activity log path.</param>
        /// <returns>True if task directory created otherwise returns false</returns>
        public bool CreateTaskActivityPersistance(string activityLogPath)
        {
            // Stays false unless every step below finishes. A false result can still leave
            // mainWriter or summaryWriter open, if the failure came after they were created.
            bool isTaskActivityPersistanceCreated = false;
            try
            {
                // ExportFolder, ErrorLogPath and ExportBaseName are built by plain string
                // concatenation with no separator inserted, so any separator needed must come from
                // activityLogPath or from the Messages suffixes.
                this.ExportFolder = activityLogPath;
                ErrorLogPath = activityLogPath + Messages.bif();
                ExportBaseName = activityLogPath + Messages.big();
                string rowData;
                // The value from SystemInfo.GetListSeparator divides the header cells of both
                // files. When it comes back empty, Messages.bfy() is used instead so the cells are
                // never run together.
                string rowStart = SystemInfo.GetListSeparator();

                if (rowStart == System.String.Empty)
                {
                    rowStart = Messages.bfy();
                }

                // Creating the directory first lets the StreamWriter constructors below succeed;
                // CreateDirectory also creates any missing parent directories.
                if (!System.IO.Directory.Exists(ErrorLogPath))
                {
                    System.IO.Directory.CreateDirectory(ErrorLogPath);
                }

                // Append is false, so an earlier activity file at this path is truncated.
                // Encoding.Unicode writes UTF-16 with a byte order mark.
                mainWriter = new System.IO.StreamWriter(ErrorLogPath + Messages.bih(), false, System.Text.Encoding.Unicode);
                // Validation runs get a 14-column header that adds the bik, bil and bim cells
                // after э. These line up with the file count, folder count and file size values
                // that WriteMainEntry writes for validation runs.
                if (IsTaskValidationRun)
                {
                    mainWriter.WriteLine("" +
                                            p.DoubleQuotes(Messages.dow()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bii()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.ч()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.ц()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bij()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.э()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bik()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bil()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bim()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bib()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bic()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bid()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bin()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bio()));
                    // Each header is flushed at once, so the file holds its header even if the
                    // task stops before any row is written.
                    mainWriter.Flush();

                    // Even on validation runs the summary header uses the 11-column layout. This
                    // matches WriteSummaryEntry, which always writes with the bhg format.
                    rowData = "" +
                         p.DoubleQuotes(Messages.dow()) +
                         rowStart +
                         p.DoubleQuotes(Messages.bii()) +
                         rowStart +
                         p.DoubleQuotes(Messages.ч()) +
                         rowStart +
                         p.DoubleQuotes(Messages.ц()) +
                         rowStart +
                         p.DoubleQuotes(Messages.bij()) +
                         rowStart +
                         p.DoubleQuotes(Messages.э()) +
                         rowStart +
                         p.DoubleQuotes(Messages.bib()) +
                         rowStart +
                         p.DoubleQuotes(Messages.bic()) +
                         rowStart +
                         p.DoubleQuotes(Messages.bid()) +
                         rowStart +
                         p.DoubleQuotes(Messages.bin()) +
                         rowStart +
                         p.DoubleQuotes(Messages.bio());
                    // The summary file sits beside the main file under ErrorLogPath and is also
                    // opened for overwrite with UTF-16 encoding.
                    summaryWriter = new System.IO.StreamWriter(ErrorLogPath + Messages.bip(), false, System.Text.Encoding.Unicode);
                    summaryWriter.WriteLine(rowData);
                    summaryWriter.Flush();
                }
                else
                {
                    // The standard header has the same cells without the three per-item count and
                    // size columns, 11 in all, matching the Messages.bhg() row format used by
                    // WriteMainEntry.
                    mainWriter.WriteLine("" +
                                            p.DoubleQuotes(Messages.dow()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bii()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.ч()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.ц()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bij()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.э()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bib()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bic()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bid()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bin()) +
                                            rowStart +
                                            p.DoubleQuotes(Messages.bio()));
                    mainWriter.Flush();

                    rowData = "" +
                         p.DoubleQuotes(Messages.dow()) +
                         rowStart +
                         p.DoubleQuotes(Messages.bii()) +
                         rowStart +
                         p.DoubleQuotes(Messages.ч()) +
                         rowStart +
                         p.DoubleQuotes(Messages.ц()) +
                         rowStart +
                         p.DoubleQuotes(Messages.bij()) +
                         rowStart +
                         p.DoubleQuotes(Messages.э()) +
                         rowStart +
                         p.DoubleQuotes(Messages.bib()) +
                         rowStart +
                         p.DoubleQuotes(Messages.bic()) +
                         rowStart +
                         p.DoubleQuotes(Messages.bid()) +
                         rowStart +
                         p.DoubleQuotes(Messages.bin()) +
                         rowStart +
                         p.DoubleQuotes(Messages.bio());

                    // Both branches open the summary file the same way. It receives the rows that
                    // WriteMainEntry passes on for a negative StatusCode.
                    summaryWriter = new System.IO.StreamWriter(ErrorLogPath + Messages.bip(), false, System.Text.Encoding.Unicode);
                    summaryWriter.WriteLine(rowData);
                    summaryWriter.Flush();
                }
                // Reached only after both headers have been written and flushed.
                isTaskActivityPersistanceCreated = true;
            }
            catch (System.Exception error)
            {
                isTaskActivityPersistanceCreated = false;
                // This handler passes empty source and category strings, unlike the others in this
                // file, which pass Messages values.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("", "", error.Message);
            }
            return isTaskActivityPersistanceCreated;
        }

        /// <summary>
        /// Creates the export file with its header row.
        /// </summary>
        /// <param name="directoryPath">Specifies directory path</param>
        /// <returns>True if the export file was created otherwise returns false</returns>
        public bool CreateExportHeader(string directoryPath)
        {
            // Becomes true only once the header has been flushed. On any failure the error is
            // logged and false is returned.
            bool isTaskReportDetailCreated = false;
            try
            {
                if (!System.IO.Directory.Exists(directoryPath))
                {
                    System.IO.Directory.CreateDirectory(directoryPath);
                }

                // The file name from Messages.bia() is appended directly to directoryPath, and any
                // existing file there is overwritten.
                exportWriter = new System.IO.StreamWriter(directoryPath + Messages.bia(), false, System.Text.Encoding.Unicode);
                // The six header cells are joined by TargetTableName rather than the list
                // separator. WriteExportEntry passes the same TargetTableName first to its format
                // and writes six values, so the columns line up.
                exportWriter.WriteLine("" +
                                           p.DoubleQuotes(Messages.dow()) +
                                           TargetTableName +
                                           p.DoubleQuotes(Messages.ч()) +
                                           TargetTableName +
                                           p.DoubleQuotes(Messages.ц()) +
                                           TargetTableName +
                                           p.DoubleQuotes(Messages.bib()) +
                                           TargetTableName +
                                           p.DoubleQuotes(Messages.bic()) +
                                           TargetTableName +
                                           p.DoubleQuotes(Messages.bid()));

                exportWriter.Flush();

                isTaskReportDetailCreated = true;
            }
            catch (System.Exception error)
            {
                isTaskReportDetailCreated = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bie(), error.Message);
            }
            return isTaskReportDetailCreated;
        }

        /// <summary>
        /// Create event log file.
        /// </summary>
        /// <param name="activityFilePath">Event Log Folder Path</param>
        private void CreateEventLog(string activityFilePath)
        {
            // Nothing is returned, so callers cannot tell whether the file was made. If the writer
            // was never created, WriteEventEntry skips every later row.
            string activityFilePathValue = string.Empty;
            try
            {
                activityFilePathValue = activityFilePath;

                if (!System.IO.Directory.Exists(activityFilePathValue))
                {
                    System.IO.Directory.CreateDirectory(activityFilePathValue);
                }

                // The file name comes from Messages.bhy() appended to the folder path; an existing
                // file is overwritten.
                eventWriter = new System.IO.StreamWriter(activityFilePathValue + Messages.bhy(), false, System.Text.Encoding.Unicode);
                // The four header cells match the four values WriteEventEntry writes: completion
                // time, request id, state and details.
                eventWriter.WriteLine("" +
                                         p.DoubleQuotes(Messages.dow()) +
                                         TargetTableName +
                                         p.DoubleQuotes(Messages.ф()) +
                                         TargetTableName +
                                         p.DoubleQuotes(Messages.ч()) +
                                         TargetTableName +
                                         p.DoubleQuotes(Messages.ц()));

                eventWriter.Flush();
            }
            catch (System.Exception error)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bhz(), error.Message);
            }
        }

        /// <summary>
        /// Create progress log file.
        /// </summary>
        /// <param name="failureFilePath">Progress Log Folder Path</param>
        private void CreateProgressLog(string failureFilePath)
        {
            // Like CreateEventLog, this returns nothing and only logs a failure, leaving
            // WriteProgressEntry to skip rows when progressWriter was never created.
            string failureFilePathValue = string.Empty;
            try
            {
                failureFilePathValue = failureFilePath;

                if (!System.IO.Directory.Exists(failureFilePathValue))
                {
                    System.IO.Directory.CreateDirectory(failureFilePathValue);
                }

                progressWriter = new System.IO.StreamWriter(failureFilePathValue + Messages.bhu(), false, System.Text.Encoding.Unicode);
                // The six header cells match the six values of WriteProgressEntry: request id,
                // state, details, progress size, disk space and failed upload size.
                progressWriter.WriteLine("" +
                                      p.DoubleQuotes(Messages.ф()) +
                                      TargetTableName +
                                      p.DoubleQuotes(Messages.ч()) +
                                      TargetTableName +
                                      p.DoubleQuotes(Messages.ц()) +
                                      TargetTableName +
                                      p.DoubleQuotes(Messages.bhv()) +
                                      TargetTableName +
                                      p.DoubleQuotes(Messages.bhw()) +
                                      TargetTableName +
                                      p.DoubleQuotes(Messages.ұ()));
                progressWriter.Flush();
            }
            catch (System.Exception error)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bhx(), error.Message);
            }
        }

        /// <summary>
        /// Close task activity persistance.
        /// </summary>
        /// <returns>Always true</returns>
        public bool CloseTaskActivityPersistance()
        {
            // Closes only the main, summary and progress writers; eventWriter and exportWriter are
            // closed by CloseEventLog and CloseExportWriter. There is no try block, so an IO error
            // from Flush or Close reaches the caller.
            if (mainWriter != null)
            {
                mainWriter.Flush();
                mainWriter.Close();
                mainWriter.Dispose();
                // Nulling each field makes a second call a no-op, and makes the Write methods drop
                // later rows instead of writing to a closed stream.
                mainWriter = null;
            }
            if (summaryWriter != null)
            {
                summaryWriter.Flush();
                summaryWriter.Close();
                summaryWriter.Dispose();
                summaryWriter = null;
            }
            if (progressWriter != null)
            {
                progressWriter.Flush();
                progressWriter.Close();
                progressWriter.Dispose();
                progressWriter = null;
            }
            return true;
        }

        /// <summary>
        /// Close the main activity file.
        /// </summary>
        /// <returns>Always true</returns>
        public bool CloseMainWriter()
        {
            // Closes mainWriter alone, so the summary and progress files stay open for more rows.
            // It does nothing when the writer is already null.
            if (mainWriter != null)
            {
                mainWriter.Flush();
                mainWriter.Close();
                mainWriter.Dispose();
                mainWriter = null;
            }
            return true;
        }

        /// <summary>
        /// Close the export file.
        /// </summary>
        /// <returns>Always true</returns>
        public bool CloseExportWriter()
        {
            // Closes exportWriter alone, with the same null guard and reset as the other Close
            // methods, and no exception handling.
            if (exportWriter != null)
            {
                exportWriter.Flush();
                exportWriter.Close();
                exportWriter.Dispose();
                exportWriter = null;
            }
            return true;
        }

        /// <summary>
        /// Close progress log file.
        /// </summary>
        private void CloseProgressLog()
        {
            // Errors while closing are caught and logged, so the caller never sees them. If Flush
            // or Close throws, the field is not reset to null, so a later call will try again.
            try
            {
                if (progressWriter != null)
                {
                    progressWriter.Flush();
                    progressWriter.Close();
                    progressWriter.Dispose();
                    progressWriter = null;
                }
            }
            catch (System.Exception closeFileError)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bht(), closeFileError.Message);
            }
        }

        /// <summary>
        /// Close event log file.
        /// </summary>
        private void CloseEventLog()
        {
            // Follows the same pattern as CloseProgressLog for eventWriter, logging under the same
            // Messages.bht() entry.
            try
            {
                if (eventWriter != null)
                {
                    eventWriter.Flush();
                    eventWriter.Close();
                    eventWriter.Dispose();
                    eventWriter = null;
                }
            }
            catch (System.Exception closeFileError)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bht(), closeFileError.Message);
            }
        }

        /// <summary>
        /// Checks if the current status may be retried.
        /// False only when the same status has been repeated 1000 times or more.
        /// </summary>
        public bool IsRetryAllowed
        {
            get
            {
                bool canBegin;
                // Returns false only while statusCode equals previousStatusCode and repeatCount
                // has reached 1000. A change in either code gives true again at once, even before
                // repeatCount is reset.
                if ((previousStatusCode == statusCode) && (repeatCount >= 1000))
                {
                    canBegin = false;
                }
                else
                {
                    canBegin = true;
                }
                return canBegin;
            }
        }

         
        /// <summary>
        /// Counts consecutive repeats only for status codes -704, -703, -702 and -700; any other
        /// code resets repeatCount to 0. It compares statusCode with previousStatusCode but assigns
        /// neither, so both must already hold the current and previous codes when it is called.
        /// Example: with both at -702 and repeatCount at 5, one call makes it 6; with statusCode
        /// -702 and previousStatusCode -700 it drops to 0.
        /// </summary>
        public void UpdateRetryCount()
        {
            switch (statusCode)
            {
                case -704:
                case -703:
                case -702:
                case -700:
                    if (previousStatusCode == statusCode)
                    {
                        repeatCount += 1;
                    }
                    else
                    {
                        repeatCount = 0;
                    }
                    break;
                default:
                    repeatCount = 0;
                    break;
            }
        }
        
        public bool IsTaskSoftCancelSignaled
        {
            // A read-only view of softCancelFlag; this property gives no way to set it.
            get { return softCancelFlag; }
        }

        /// <summary>
        /// Gets or sets the total size.
        /// </summary>
        public double TotalSize
        {
            // Setting TotalSize does not recompute percentComplete; only the CompletedSize setter
            // does, so assign TotalSize first.
            get { return totalSize; }
            set { totalSize = value; }
        }
        
        public double CompletedSize
        {
            get { return completedSize; }
            set
            {
                completedSize = value;
                try
                {
                    // percentComplete is the completed share rounded to two decimals and then
                    // scaled. Example: 50 of 200 gives Round(0.25, 2) * 100 = 25. Negative
                    // completion, completion above the total, or a total of 0 or less all report
                    // 100 rather than 0.
                    if ((CompletedSize >= 0) && (CompletedSize <= TotalSize) && (TotalSize > 0))
                    {
                        percentComplete = (int)(System.Math.Round(CompletedSize / TotalSize, 2) * 100);
                    }
                    else
                    {
                        percentComplete = 100;
                    }
                }
                catch (System.Exception)
                {
                    percentComplete = 0;
                }
            }
        }

        /// <summary>
        /// Write activity in event log.
        /// </summary>
        /// <param name="importRequestId">Import request id.</param>
        /// <param name="state">State</param>
        /// <param name="details">Details</param>
        /// <param name="processCompletionTime">Process Completion Time</param>
        private void WriteEventEntry(int importRequestId, string state, string details, System.DateTime processCompletionTime)
        {
            // The row layout comes from the Messages.bhs() format string, with TargetTableName as
            // argument 0 and the four quoted values as arguments 1 to 4.
            try
            {
                if (eventWriter != null)
                {
                    eventWriter.WriteLine(Messages.bhs(),
                                               TargetTableName,
                                               p.DoubleQuotes(processCompletionTime),
                                               p.DoubleQuotes(importRequestId),
                                               p.DoubleQuotes(state),
                                               p.DoubleQuotes(details));
                    eventWriter.Flush();
                }
            }
            catch (System.Exception error)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bhr(), error.Message);
            }
        }

        /// <summary>
        /// Write activity in progress log.
        /// </summary>
        /// <param name="importRequestId">Import Request Id.</param>
        /// <param name="state">State</param>
        /// <param name="details">Details</param>
        /// <param name="progressSize">Progress Size</param>
        /// <param name="diskSpace">Disk Space</param>
        /// <param name="failedUploadSize">Failed Upload Size</param>
        private void WriteProgressEntry(int importRequestId, string state, string details, double progressSize, double diskSpace, double failedUploadSize)
        {
            // Messages.bhk() is also the format WriteExportEntry uses. Both pass TargetTableName
            // as argument 0, followed by six quoted values.
            try
            {
                if (progressWriter != null)
                {
                    progressWriter.WriteLine(Messages.bhk(),
                                          TargetTableName,
                                          p.DoubleQuotes(importRequestId),
                                          p.DoubleQuotes(state),
                                          p.DoubleQuotes(details),
                                          p.DoubleQuotes(progressSize),
                                          p.DoubleQuotes(diskSpace),
                                          p.DoubleQuotes(failedUploadSize));
                    progressWriter.Flush();
                }
            }
            catch (System.Exception error)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bhr(), error.Message);
            }
        }

        /// <summary>
        /// Write task summary in the main activity file.
        /// </summary>
        private void WriteSummary()
        {
            try
            {
                // The separator is looked up again on each call, with the same Messages.bfy()
                // fallback as CreateTaskActivityPersistance. It is passed as argument 0 of the
                // Messages.bhp() format in place of TargetTableName.
                string rowStart = SystemInfo.GetListSeparator();

                if (rowStart == System.String.Empty)
                {
                    rowStart = Messages.bfy();
                }

                if (mainWriter != null)
                {
                    // The row holds ten task-level values, and TempFolder has every occurrence of
                    // Messages.bhh() removed before it is written. A null TempFolder throws here,
                    // so the row is skipped and the error is logged.
                    mainWriter.WriteLine(Messages.bhp(),
                                            rowStart,
                                            p.DoubleQuotes(StartTime),
                                            p.DoubleQuotes(sourceName),
                                            p.DoubleQuotes(HeaderRow),
                                            p.DoubleQuotes(DelimiterText),
                                            p.DoubleQuotes(TempFolder.Replace(Messages.bhh(), "")),
                                            p.DoubleQuotes(CommentText),
                                            p.DoubleQuotes(statusCode),
                                            p.DoubleQuotes(FilterExpression),
                                            p.DoubleQuotes(SheetName),
                                            p.DoubleQuotes(CultureName));
                    mainWriter.Flush();
                    // SaveXml runs while FilterExpression still holds the value just written. The
                    // reset below happens only after a successful write, so when mainWriter is
                    // null or an exception is thrown, the filter is kept.
                    SaveXml();
                    FilterExpression = string.Empty;
                }
            }
            catch (System.Exception error)
            {
                // This is logged under Messages.bhi(), the same source WriteSummaryEntry uses,
                // rather than Messages.ben().
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.bhi(), Messages.bhq(), error.Message);
            }
        }

        /// <summary>
        /// Fills FileCount, FolderCount and FileSize from what SourcePath points to on disk. An
        /// existing file gives 1, 0 and its size, a directory gives 0, 1 and 0, and anything else,
        /// including a lookup that throws, gives all zeros. A null or empty SourcePath skips the
        /// method and leaves the three fields untouched. The file test runs first, so a path that
        /// is a file is never counted as a folder.
        /// </summary>
        private void ClassifyItemKind(ActivityRecord activityData)
        {
            if (!string.IsNullOrEmpty(activityData.SourcePath))
            {
                try
                {
                    // The fields are reset first so values from an earlier use of the same record
                    // do not survive when the path no longer exists.
                    activityData.FileCount = 0;
                    activityData.FolderCount = 0;
                    activityData.FileSize = 0;

                    long fileSize = 0;

                    if (FileHelper.FileExists(activityData.SourcePath))
                    {
                        fileSize = FileHelper.GetFileSize(activityData.SourcePath);
                        activityData.FileCount = 1;
                        activityData.FolderCount = 0;
                        activityData.FileSize = fileSize;
                    }
                    else if (FileSystemHelper.DirectoryExists(activityData.SourcePath))
                    {
                        activityData.FileCount = 0;
                        activityData.FolderCount = 1;
                        activityData.FileSize = 0;
                    }
                }
                catch (System.Exception)
                {
                    activityData.FileCount = 0;
                    activityData.FolderCount = 0;
                    activityData.FileSize = 0;
                }
            }
        }

        
        /// <summary>
        /// Writes one activity row to mainWriter and, for a negative StatusCode, also copies it to
        /// the summary file through WriteSummaryEntry. It changes the record it is given: on
        /// validation runs Message may be replaced, Activity is set to defaultActivity, and the
        /// count and size fields are refilled by ClassifyItemKind.
        /// </summary>
        private void WriteMainEntry(ActivityRecord activityData)
        {
            try
            {
                if (mainWriter != null)
                {
                    // On validation runs, any positive code except 20 has its message replaced by
                    // Messages.bhm(). Zero, 20 and negative codes keep their own message.
                    if (IsTaskValidationRun && activityData.StatusCode > 0 && activityData.StatusCode != 20)
                    {
                        activityData.Message = Messages.bhm();
                    }
                    double taskCompletePercent;
                    // Percent is shown with one decimal below 1 and as a whole number from 1 up,
                    // using decimal rounding to even: 0.46 becomes 0.5, 37.6 becomes 38 and 2.5
                    // becomes 2. Negative values also fall into the one-decimal branch.
                    if (activityData.PercentComplete == 0)
                    {
                        taskCompletePercent = 0;
                    }
                    else if (activityData.PercentComplete < 1)
                    {
                        taskCompletePercent = System.Convert.ToDouble(System.Math.Round(System.Convert.ToDecimal(activityData.PercentComplete), 1));
                    }
                    else
                    {
                        taskCompletePercent = System.Convert.ToDouble(System.Math.Round(System.Convert.ToDecimal(activityData.PercentComplete), 0));
                    }
                    if (IsTaskValidationRun)
                    {
                        activityData.Activity = defaultActivity;
                        this.ClassifyItemKind(activityData);
                        // The validation layout, Messages.bhn(), has 14 values after
                        // TargetTableName. Description and Details have every Messages.bhh()
                        // stripped; a null in either throws, so the row is not written and the
                        // error is logged.
                        mainWriter.WriteLine(Messages.bhn(),
                                                     TargetTableName,
                                                     p.DoubleQuotes(activityData.Time),
                                                     p.DoubleQuotes(activityData.ItemName),
                                                     p.DoubleQuotes(activityData.SourcePath),
                                                     p.DoubleQuotes(activityData.TargetPath),
                                                     p.DoubleQuotes(activityData.Description.Replace(Messages.bhh(), "")),
                                                     p.DoubleQuotes(taskCompletePercent),
                                                     p.DoubleQuotes(activityData.FileCount),
                                                     p.DoubleQuotes(activityData.FolderCount),
                                                     p.DoubleQuotes(activityData.FileSize),
                                                     p.DoubleQuotes(activityData.StatusCode),
                                                     p.DoubleQuotes(activityData.Status),
                                                     p.DoubleQuotes(activityData.Message),
                                                     p.DoubleQuotes(activityData.Operation),
                                                     p.DoubleQuotes(activityData.Details.Replace(Messages.bhh(), "")));
                    }
                    else
                    {
                        // The standard layout, Messages.bhg(), has the same values without file
                        // count, folder count and file size, 11 in all.
                        mainWriter.WriteLine(Messages.bhg(),
                                                     TargetTableName,
                                                     p.DoubleQuotes(activityData.Time),
                                                     p.DoubleQuotes(activityData.ItemName),
                                                     p.DoubleQuotes(activityData.SourcePath),
                                                     p.DoubleQuotes(activityData.TargetPath),
                                                     p.DoubleQuotes(activityData.Description.Replace(Messages.bhh(), "")),
                                                     p.DoubleQuotes(taskCompletePercent),
                                                     p.DoubleQuotes(activityData.StatusCode),
                                                     p.DoubleQuotes(activityData.Status),
                                                     p.DoubleQuotes(activityData.Message),
                                                     p.DoubleQuotes(activityData.Operation),
                                                     p.DoubleQuotes(activityData.Details.Replace(Messages.bhh(), "")));
                    }
                    mainWriter.Flush();
                    // The summary copy is written after the main row is flushed, so a summary
                    // failure never costs the main row; WriteSummaryEntry catches its own errors.
                    if (activityData.StatusCode < 0)
                    {
                        WriteSummaryEntry(activityData);
                    }
                }
            }
            catch (System.Exception error)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bho(), error.Message);
            }
        }

        /// <summary>
        /// Adds one row of time, source path, target path, status code, status and message,
        /// matching the six header cells from CreateExportHeader. Rows are dropped before that
        /// method runs or after CloseExportWriter.
        /// </summary>
        private void WriteExportEntry(ActivityRecord activityData)
        {
            try
            {
                if (exportWriter != null)
                {
                    exportWriter.WriteLine(Messages.bhk(),
                                               TargetTableName,
                                               p.DoubleQuotes(activityData.Time),
                                               p.DoubleQuotes(activityData.SourcePath),
                                               p.DoubleQuotes(activityData.TargetPath),
                                               p.DoubleQuotes(activityData.StatusCode),
                                               p.DoubleQuotes(activityData.Status),
                                               p.DoubleQuotes(activityData.Message));
                    exportWriter.Flush();
                }
            }
            catch (System.Exception error)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bhl(), error.Message);
            }
        }

        /// <summary>
        /// Rounds the percent the same way as WriteMainEntry and always writes the 11-value
        /// Messages.bhg() layout, even on validation runs. That matches the summary header written
        /// by both branches of CreateTaskActivityPersistance.
        /// </summary>
        private void WriteSummaryEntry(ActivityRecord activityData)
        {
            try
            {
                double taskCompletePercent;
                if (activityData.PercentComplete == 0)
                {
                    taskCompletePercent = 0;
                }
                else if (activityData.PercentComplete < 1)
                {
                    taskCompletePercent = System.Convert.ToDouble(System.Math.Round(System.Convert.ToDecimal(activityData.PercentComplete), 1));
                }
                else
                {
                    taskCompletePercent = System.Convert.ToDouble(System.Math.Round(System.Convert.ToDecimal(activityData.PercentComplete), 0));
                }
                if (summaryWriter != null)
                {
                    summaryWriter.WriteLine(Messages.bhg(),
                                                  TargetTableName,
                                                  p.DoubleQuotes(activityData.Time),
                                                  p.DoubleQuotes(activityData.ItemName),
                                                  p.DoubleQuotes(activityData.SourcePath),
                                                  p.DoubleQuotes(activityData.TargetPath),
                                                  p.DoubleQuotes(activityData.Description.Replace(Messages.bhh(), "")),
                                                  p.DoubleQuotes(taskCompletePercent),
                                                  p.DoubleQuotes(activityData.StatusCode),
                                                  p.DoubleQuotes(activityData.Status),
                                                  p.DoubleQuotes(activityData.Message),
                                                  p.DoubleQuotes(activityData.Operation),
                                                  p.DoubleQuotes(activityData.Details.Replace(Messages.bhh(), "")));
                    summaryWriter.Flush();
                }
            }
            catch (System.Exception error)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.bhi(), Messages.bhj(), error.Message);
            }
        }

        /// <summary>
        /// The short form for status-only updates sends progress 0 and empty strings for every
        /// detail field, and it does not check CanImportFiles.
        /// </summary>
        private void ReportProgress(string systemMessage, UIUpdateState status)
        {
            ProgressNotifier.UpdateProgress(systemMessage, 0, "", "", "", "", "", (int)status);
        }

        
        /// <summary>
        /// Builds the detail strings and the percentage for one progress update and passes them to
        /// ProgressNotifier.UpdateProgress, with the layout chosen by status. When CanImportFiles
        /// is false it only logs activityTypeValue and returns. Byte counters are multiplied by
        /// 1024 before FileHelper.FormatByteSize, and a zero counter shows Messages.bgz() instead.
        /// </summary>
        private void ReportProgress(string systemMessage, long activityTypeValue, UIUpdateState status)
        {
            double progressValue = 0;
            var subTaskType = status;

            if (!CanImportFiles)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bgx(), Messages.bgy(), activityTypeValue.ToString());
                return;
            }

           
            switch (subTaskType)
            {
                case UIUpdateState.Calculation:

                    try
                    {
                        // progressValue is activityTypeValue as a share of TotalRecords. Example:
                        // 25 of 200 gives 12.5, sent as 12 after the int cast. With no records it
                        // stays 0.
                        if (TotalRecords > 0)
                        {
                            progressValue = ((System.Convert.ToDouble(activityTypeValue) / TotalRecords) * 100);
                        }

                        // A zero total shows Messages.bgz(). Otherwise totalBytes is scaled by
                        // 1024, so 2048 becomes 2,097,152 before formatting.
                        string totalDataMigrated =
                            totalBytes == 0 ? Messages.bgz() : FileHelper.FormatByteSize(System.Convert.ToInt64(totalBytes * 1024));

                        string convertionOperations =
                            string.Format(Messages.bha(), sourceTotal.ToString(Messages.bhb()), totalDataMigrated,
                                       targetTotal.ToString(Messages.bhb()));

                        // These three strings take fixed Messages values rather than counters, so
                        // they show the same text on every Calculation update.
                        string conversionForSPAPIRequest = string.Format(Messages.bha(), Messages.щ(), Messages.bgz(), Messages.щ());

                        string conversionForRemote = string.Format(Messages.bhc(), Messages.щ(), Messages.bgz(), Messages.щ());

                        string conversionForDSRemote = string.Format(Messages.bhc(), Messages.щ(), Messages.bgz(), Messages.щ());
                        string conversionForDS = string.Format(Messages.bhc(), sourceTotal.ToString(Messages.bhb()), totalDataMigrated, targetTotal.ToString(Messages.bhb()));

                        string dcs = throughputRate.ToString(Messages.bhb());

                        string ds = skippedTotal.ToString(Messages.bhb());

                        // When TaskType equals Messages.bhd(), the overload with two extra
                        // arguments, the throughput rate and skipped total strings, is used.
                        // Otherwise those two are left out.
                        if (TaskType == Messages.bhd())
                        {
                            ProgressNotifier.UpdateProgress(systemMessage,
                                         (int)progressValue, convertionOperations, conversionForSPAPIRequest, conversionForDSRemote, conversionForRemote, conversionForDS, dcs, ds, (int)subTaskType);

                        }
                        else
                        {
                            ProgressNotifier.UpdateProgress(systemMessage,
                                       (int)progressValue, convertionOperations, conversionForSPAPIRequest, conversionForDSRemote, conversionForRemote, conversionForDS, (int)subTaskType);
                        }
                    }
                    catch (System.Exception error)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bgx(), error.Message);
                    }
                    break;
                case UIUpdateState.Migration:

                    try
                    {
                        string totalDataMigrated = totalBytes == 0 ? Messages.bgz() : FileHelper.FormatByteSize(System.Convert.ToInt64(totalBytes * 1024));

                        string migratedData = migratedBytes == 0 ? Messages.bgz() : FileHelper.FormatByteSize(System.Convert.ToInt64(migratedBytes * 1024));

                        string skippedData = skippedBytes == 0 ? Messages.bgz() : FileHelper.FormatByteSize(System.Convert.ToInt64(skippedBytes * 1024));

                        string duplicateData = duplicateBytes == 0 ? Messages.bgz() : FileHelper.FormatByteSize(System.Convert.ToInt64(duplicateBytes * 1024));

                        // Progress counts every finished, failed, errored and skipped item on both
                        // sides against the sum of both totals. When both totals are zero it shows
                        // 100.
                        if ((sourceTotal + targetTotal) > 0)
                        {
                            progressValue = (((sourceDone + targetDone + sourceFailed + ErrorCount + targetFailed + SkippedCount) / (sourceTotal + targetTotal))) * 100;
                        }
                        else
                        {
                            progressValue = 100;
                        }

                        string uploadOperation = string.Format(Messages.bha(), sourceTotal.ToString(Messages.bhb()), totalDataMigrated, targetTotal.ToString(Messages.bhb()));

                        string uploadDone = string.Format(Messages.bhc(),
                            sourceDone.ToString(Messages.bhb()), duplicateData,
                            targetDone.ToString(Messages.bhb()));

                        string uploadFailure =
                            string.Format(Messages.bhc(), sourceFailed.ToString(Messages.bhb()), migratedData,
                                targetFailed.ToString(Messages.bhb()));

                        string uploadSkipped = string.Format(Messages.bhc(),
                            ErrorCount.ToString(Messages.bhb()), skippedData, SkippedCount.ToString(Messages.bhb()));

                        // Remaining counts are clamped at zero so counters that pass their totals
                        // never show a negative figure. Example: sourceTotal 10 with 6 done, 2
                        // errors and 3 failed gives -1, shown as 0.
                        var sourceLeftToProcess = sourceTotal - (sourceDone + ErrorCount + sourceFailed);
                        var targetLeftToProcess = targetTotal - (targetDone + SkippedCount + targetFailed);
                        var bytesLeftToProcess = totalBytes - (duplicateBytes + skippedBytes + migratedBytes);
                        sourceLeftToProcess = sourceLeftToProcess < 0 ? 0 : sourceLeftToProcess;
                        targetLeftToProcess = targetLeftToProcess < 0 ? 0 : targetLeftToProcess;
                        bytesLeftToProcess = bytesLeftToProcess < 0 ? 0 : bytesLeftToProcess;

                        // A remaining byte count of zero, including one clamped to zero, shows
                        // Messages.bgz().
                        string fileDataRead = bytesLeftToProcess == 0 ? Messages.bgz() : FileHelper.FormatByteSize(System.Convert.ToInt64(bytesLeftToProcess * 1024));

                        string message = string.Format(Messages.bhc(), sourceLeftToProcess.ToString(Messages.bhb()),
                                                   fileDataRead,
                                                   targetLeftToProcess.ToString(Messages.bhb()));

                        string dcs = throughputRate.ToString(Messages.bhb());

                        string ds = skippedTotal.ToString(Messages.bhb());

                        // The overload is chosen by TaskType as in the Calculation case.
                        if (TaskType == Messages.bhd())
                        {
                            ProgressNotifier.UpdateProgress(systemMessage,
                                        (int)progressValue, uploadOperation, uploadDone, uploadSkipped, uploadFailure, message, dcs, ds, (int)subTaskType);
                        }
                        else
                        {
                            ProgressNotifier.UpdateProgress(systemMessage,
                                        (int)progressValue, uploadOperation, uploadDone, uploadSkipped, uploadFailure, message, (int)subTaskType);
                        }
                    }
                    catch (System.Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bgx(), ex.Message);
                    }
                    break;
                case UIUpdateState.Updating:

                    try
                    {
                        // Progress is ProgressStep per completed step plus percentComplete spread
                        // over TotalRecords. Example: ProgressStep 10, activityTypeValue 3,
                        // percentComplete 50 and TotalRecords 5 give 30 + 10 = 40.
                        progressValue = (ProgressStep * activityTypeValue) + ((System.Convert.ToDouble(percentComplete) / TotalRecords));
                        
                        string conversionValues = TotalRecords.ToString();
                        string progessValues =
                            string.Format(Messages.bhe(), sourceDone.ToString(), targetDone.ToString());

                        // errorValue pairs activityTypeValue with TotalRecords through the
                        // Messages.bhf() format.
                        string errorValue =
                            string.Format(Messages.bhf(), activityTypeValue.ToString(), TotalRecords.ToString());
                        string converValues = string.Format(Messages.bhe(), sourceFailed.ToString(), targetFailed.ToString());

                        string failedValues = string.Format(Messages.bhe(), ErrorCount.ToString(), SkippedCount.ToString());

                        // This state always uses the shorter overload, whatever TaskType is.
                        ProgressNotifier.UpdateProgress(systemMessage,
                                        (int)progressValue, conversionValues, progessValues, failedValues, converValues, errorValue, (int)subTaskType);
                    }
                    catch (System.Exception errorScr)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bgx(), errorScr.Message);
                    }
                    break;
                // Any other state sends no update.
                default:
                    return;
            }
        }

        
        /// <summary>
        /// Picks a unit by 1024-based thresholds, rounds to one decimal and formats with
        /// Messages.bgs(), then appends the unit suffix bgt, bgu, bgv or bgw. Example: 1536 falls
        /// in the second band and gives 1.5 with the bgu suffix; 5,242,880 falls in the third and
        /// gives 5. Values below 1024, negatives included, stay unscaled.
        /// </summary>
        private string FormatByteSize(double byteData)
        {
            double fileSize = System.Convert.ToDouble(byteData);
            string value = string.Empty;

            if (fileSize < 1024)
            {
                decimal fSize = System.Math.Round(System.Convert.ToDecimal(fileSize), 1);
                value = fSize.ToString(Messages.bgs()) + Messages.bgt();
            }
            else if (fileSize < 1048576)
            {
                decimal kbSize = System.Math.Round(System.Convert.ToDecimal(fileSize / 1024), 1);
                value = kbSize.ToString(Messages.bgs()) + Messages.bgu();
            }
            else if (fileSize < 1073741824)
            {
                decimal mbSize = System.Math.Round(System.Convert.ToDecimal(fileSize / 1048576), 1);
                value = mbSize.ToString(Messages.bgs()) + Messages.bgv();
            }
            else
            {
                decimal gbSize = System.Math.Round(System.Convert.ToDecimal(fileSize / 1073741824), 1);
                value = gbSize.ToString(Messages.bgs()) + Messages.bgw();
            }

            return value;
        }

    }
}
