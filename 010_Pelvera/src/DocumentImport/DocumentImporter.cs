namespace DocumentImport
{
    using System;
    using System.Data;
    using System.Data.OleDb;
    using System.IO;
    using System.Text;
    using System.Xml;
    using Logging;
    using Resources;
    using Pelvera.DocKIT;
    using Pelvera.Dockit.Importing.ProcessManagement;

    public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    {
        /// <summary>
        /// Returns true unconditionally, so any caller that tests it never takes the disabled path.
        /// </summary>
        private bool IsEnabled()
        {
            return true;
        }

        /// <summary>
        /// Rejects a name in two cases. The first is when its base name (the last segment without
        /// its last extension) starts or ends with the FileNameBoundary string. The second is when
        /// the whole argument contains a reserved character. For example, "docs/report.txt" is
        /// reduced to "report" for the boundary tests, while the character test still scans
        /// "docs/report.txt" as a whole.
        /// </summary>
        private bool IsValidFileName(string A_0)
        {
            string input = A_0;
            // Reserved characters. Any one of them anywhere in the argument fails the check, even
            // inside a folder segment.
            char[] chArray = new char[] { '~', '#', '%', '&', '{', '}' };
            // A slash as the very last character counts as no segment at all, so "a/b/" is tested
            // as a whole instead of yielding an empty name.
            int index = A_0.LastIndexOf('/');
            if ((index != -1) && ((index + 1) != A_0.Length))
            {
                input = A_0.Substring(index + 1);
            }
            // Only the text after the last dot is removed: "a.tar.gz" becomes "a.tar", and a name
            // with no dot is kept whole.
            int length = input.LastIndexOf('.');
            if (length != -1)
            {
                input = input.Substring(0, length);
            }
            // The boundary tests run on the base name only, so an extension cannot hide a boundary
            // at the end of the name: "x<boundary>.txt" still fails.
            if (input.StartsWith(ResourceStrings.FileNameBoundary()))
            {
                return false;
            }
            if (input.EndsWith(ResourceStrings.FileNameBoundary()))
            {
                return false;
            }
            // This test uses the original argument, not the trimmed base name, so a reserved
            // character in a folder or in the extension also fails.
            if (A_0.IndexOfAny(chArray) >= 0)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Accepts a URL only if its last segment is at most 128 characters and the whole string is
        /// at most 256; both limits are inclusive. With no slash, or a slash as the last character,
        /// the segment stays empty and only the 256 limit applies. For example, a 20-character
        /// folder plus "/" plus a 129-character name fails on the segment even though its total of
        /// 150 is allowed.
        /// </summary>
        private bool IsFileNameWithinLimits(string A_0)
        {
            string input = A_0;
            string str2 = string.Empty;
            int index = A_0.LastIndexOf('/');
            if ((index != -1) && ((index + 1) != A_0.Length))
            {
                str2 = A_0.Substring(index + 1);
            }
            if (str2.Length > 128)
            {
                return false;
            }
            if (input.Length > 256)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Despite its name, this method runs the whole export. It records the task name, stores
        /// the definition as the ExportJob, prepares the log folder and the resolved locations,
        /// calls ExportLibraryFiles and turns exportResult into a RunTaskResult. Any exception,
        /// including a definition that is not an ExportJob, is logged and leaves the result at
        /// Incomplete, without setting isFinished or progressPercent.
        /// </summary>
        public RunTaskResult ValidateTaskSettings(Evaluation.ITaskDefinition taskBase)
        {
            // Set before the try block, so the name is kept even when the cast below fails.
            databaseName = taskBase.GetName();
            RunTaskResult result = RunTaskResult.Incomplete;
            try
            {
                // The cast throws for a definition of any other type; the outer catch logs it and
                // the method returns Incomplete.
                AppConfig2 = (ExportJob)taskBase;
                fileInspector = global::Evaluation.FileInspector.Create();
                // Failures while raising the start events or initialising the session are only
                // logged, and the task still goes on to validation and export.
                try
                {
                    TaskRunnerEventSource.TaskStart(true);
                    TaskRunnerEventSource.TaskExecuteStart(ResourceStrings.TaskStartEvent(), "", "", 0, 0);
                    TaskEnvironment.Session.Initialize();
                }
                catch (Exception exception)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ValidateTaskContext(), taskBase.GetName(), exception.Message);
                }
                TaskRunnerEventSource.TaskExecuteStart(ResourceStrings.TaskValidateEvent(), "", "", 0, 0);
                // SaveDataSet writes its XML file under logFolder, so the folder is created here
                // before any logging can need it.
                if (!Directory.Exists(logFolder))
                {
                    Directory.CreateDirectory(logFolder);
                }
                // A null result from Resolve marks a location that is not used as given: it is
                // passed through CsvFormatter, gets the site URL suffix appended and sets
                // usesRelativeLocation. A non-null result keeps the trimmed text exactly as
                // configured.
                valueResolver = new global::Evaluation.ValueResolver();
                resolvedCheckInLocation = valueResolver.Resolve(AppConfig2.CheckInSettings.Location);
                resolvedExportLocation = valueResolver.Resolve(AppConfig2.ExportFlags.Location);
                batchSize = AppConfig2.CheckInSettings.BatchSize;
                // A batch size or export limit of zero or less turns that feature off through the
                // has-flags; the raw values are still stored.
                hasBatchSize = batchSize > 0;
                exportLimit = AppConfig2.ExportFlags.Limit;
                hasExportLimit = exportLimit > 0;
                // A blank export location leaves exportLocation untouched; the check-in location
                // below follows the same rule, and either one can set usesRelativeLocation.
                if (AppConfig2.ExportFlags.Location.Trim() != string.Empty)
                {
                    if (resolvedExportLocation == null)
                    {
                        usesRelativeLocation = true;
                        exportLocation = ListValueSplitter.CsvFormatter.Format(AppConfig2.ExportFlags.Location.Trim()) + ResourceStrings.SiteUrlSuffix();
                    }
                    else
                    {
                        exportLocation = AppConfig2.ExportFlags.Location.Trim();
                    }
                }
                if (AppConfig2.CheckInSettings.Location.Trim() != string.Empty)
                {
                    if (resolvedCheckInLocation == null)
                    {
                        usesRelativeLocation = true;
                        checkInLocation = ListValueSplitter.CsvFormatter.Format(AppConfig2.CheckInSettings.Location.Trim()) + ResourceStrings.SiteUrlSuffix();
                    }
                    else
                    {
                        checkInLocation = AppConfig2.CheckInSettings.Location.Trim();
                    }
                }
                // ExportLibraryFiles performs the export and leaves its outcome in exportResult,
                // which is read straight after.
                ExportLibraryFiles();
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ValidateTaskContext(), exportResult.ToString());
                // Complete maps to Complete, CouldntContinue and Incomplete map to Incomplete, the
                // evaluation limit maps to Stopped, and cancellation maps to Terminated. Any other
                // ExportResult value keeps the initial Incomplete.
                if (exportResult == ExportResult.Complete)
                {
                    result = RunTaskResult.Complete;
                }
                else if ((exportResult == ExportResult.CouldntContinue) || (exportResult == ExportResult.Incomplete))
                {
                    result = RunTaskResult.Incomplete;
                }
                else if (exportResult == ExportResult.InCompleteByEvalLimit)
                {
                    result = RunTaskResult.Stopped;
                }
                else if (exportResult == ExportResult.InCompleteByCancellation)
                {
                    result = RunTaskResult.Terminated;
                }
                // Reached only when no exception escaped the export, so a failed run does not
                // report 100 percent.
                isFinished = true;
                progressPercent = 100;
                RecordElapsedTime();
            }
            catch (Exception exception2)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ValidateTaskContext(), taskBase.GetName(), exception2.Message);
            }
            // Logged on both the normal and the failure path, so the log always shows the value
            // returned.
            LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ValidateTaskContext(), result.ToString());
            return result;
        }

        /// <summary>
        /// Null until BuildDataSchema has run with logging enabled.
        /// </summary>
        public DataSet Data
        {
            get
            {
                return dsLogData;
            }
        }

        /// <summary>
        /// Creates the log DataSet only when logging is enabled; until then every table field stays
        /// null and the logging methods skip their work. Every column is a string mapped as an XML
        /// attribute. The child tables' library-name column is Hidden, so in the XML each child row
        /// appears nested inside its library element without repeating the name.
        /// </summary>
        private void BuildDataSchema()
        {
            if (isLoggingEnabled)
            {
                dsLogData = new DataSet(ResourceStrings.LogDataSetName());
                dt1_taskData = new DataTable(ResourceStrings.TaskDataTableName());
                dt1_taskData.Columns.Add(new DataColumn(ResourceStrings.BatchFileColumn(), typeof(string), "", MappingType.Attribute));
                dt1_taskData.Columns.Add(new DataColumn(ResourceStrings.MetadataFileColumn(), typeof(string), "", MappingType.Attribute));
                dt1_taskData.Columns.Add(new DataColumn(ResourceStrings.PathFieldCheckColumn(), typeof(string), "", MappingType.Attribute));
                dt1_taskData.Columns.Add(new DataColumn(ResourceStrings.PathFieldValidateColumn(), typeof(string), "", MappingType.Attribute));
                dt1_taskData.Columns.Add(new DataColumn(ResourceStrings.DestinationPathFieldCheckColumn(), typeof(string), "", MappingType.Attribute));
                dt1_taskData.Columns.Add(new DataColumn(ResourceStrings.DestinationPathFieldValidateColumn(), typeof(string), "", MappingType.Attribute));
                dt1_taskData.Columns.Add(new DataColumn(ResourceStrings.ReadMetadataFieldsColumn(), typeof(string), "", MappingType.Attribute));
                dt1_taskData.Columns.Add(new DataColumn(ResourceStrings.NamingRulesColumn(), typeof(string), "", MappingType.Attribute));
                dt2_libData = new DataTable(ResourceStrings.LibraryTableName());
                dt2_libData.Columns.Add(new DataColumn(ResourceStrings.LibraryNameColumn(), typeof(string), "", MappingType.Attribute));
                dt2_libData.Columns.Add(new DataColumn(ResourceStrings.LibraryAccessibilityColumn(), typeof(string), "", MappingType.Attribute));
                dt2_libData.Columns.Add(new DataColumn(ResourceStrings.LibrarySettingsReadColumn(), typeof(string), "", MappingType.Attribute));
                dt2_libData.Columns.Add(new DataColumn(ResourceStrings.LibraryColumnsReadColumn(), typeof(string), "", MappingType.Attribute));
                dt2_libData.Columns.Add(new DataColumn(ResourceStrings.LibraryContentTypeReadColumn(), typeof(string), "", MappingType.Attribute));
                dt2_libData.Columns.Add(new DataColumn(ResourceStrings.LibrarySystemDateColumn(), typeof(string), "", MappingType.Attribute));
                dt2_libData.Columns.Add(new DataColumn(ResourceStrings.LibrarySystemUserColumn(), typeof(string), "", MappingType.Attribute));
                dt2_libData.Columns.Add(new DataColumn(ResourceStrings.ColumnUnmatchStatusColumn(), typeof(string), "", MappingType.Attribute));
                dt2_libData.Columns.Add(new DataColumn(ResourceStrings.FailedLocationStatusColumn(), typeof(string), "", MappingType.Attribute));
                dt3_columsMissingData = new DataTable(ResourceStrings.ColumnsMissingTableName());
                dt3_columsMissingData.Columns.Add(new DataColumn(ResourceStrings.LibraryNameColumn(), typeof(string), "", MappingType.Hidden));
                dt3_columsMissingData.Columns.Add(new DataColumn(ResourceStrings.MissingColumnColumn(), typeof(string), "", MappingType.Attribute));
                dt4_failedLocData = new DataTable(ResourceStrings.FailedLocationTableName());
                dt4_failedLocData.Columns.Add(new DataColumn(ResourceStrings.LibraryNameColumn(), typeof(string), "", MappingType.Hidden));
                dt4_failedLocData.Columns.Add(new DataColumn(ResourceStrings.FailedLocationColumn(), typeof(string), "", MappingType.Attribute));
                dsLogData.Tables.Add(dt1_taskData);
                dsLogData.Tables.Add(dt2_libData);
                dsLogData.Tables.Add(dt3_columsMissingData);
                dsLogData.Tables.Add(dt4_failedLocData);
                // The library name is the primary key. LogLibraryActivity needs it for Rows.Find,
                // and it also makes each library name unique.
                dt2_libData.PrimaryKey = new DataColumn[] { dt2_libData.Columns[ResourceStrings.LibraryNameColumn()] };
                // Relations built with this constructor create constraints by default, so a child
                // row is accepted only if its library name already has a row in the library table.
                // Otherwise Rows.Add throws, and LogLibraryActivity logs the error.
                DataRelation relation = new DataRelation(ResourceStrings.ColumnsMissingRelationName(), dt2_libData.Columns[ResourceStrings.LibraryNameColumn()], dt3_columsMissingData.Columns[ResourceStrings.LibraryNameColumn()]);
                relation.Nested = true;
                DataRelation relation2 = new DataRelation(ResourceStrings.FailedLocationRelationName(), dt2_libData.Columns[ResourceStrings.LibraryNameColumn()], dt4_failedLocData.Columns[ResourceStrings.LibraryNameColumn()]);
                relation2.Nested = true;
                dsLogData.Relations.Add(relation);
                dsLogData.Relations.Add(relation2);
            }
        }

        /// <summary>
        /// Commits all pending row changes. The DataSet-level call also covers the columns-missing
        /// table, which has no call of its own here.
        /// </summary>
        private void AcceptAllChanges()
        {
            if (isLoggingEnabled)
            {
                dt1_taskData.AcceptChanges();
                dt2_libData.AcceptChanges();
                dt4_failedLocData.AcceptChanges();
                dsLogData.AcceptChanges();
            }
        }

        /// <summary>
        /// Writes the whole log DataSet as UTF-16 XML to logFolder joined directly with the file
        /// name, so logFolder must already end with a separator. Write errors are logged and not
        /// rethrown. The writer is flushed and closed in finally whenever it was created; if the
        /// constructor itself throws, there is nothing to close.
        /// </summary>
        private void SaveDataSet()
        {
            if (isLoggingEnabled)
            {
                XmlTextWriter writer = null;
                try
                {
                    writer = new XmlTextWriter(logFolder + ResourceStrings.LogDataFileName(), Encoding.Unicode);
                    dsLogData.WriteXml(writer);
                }
                catch (Exception exception)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.SaveDataSetContext(), exception.Message);
                }
                finally
                {
                    if (writer != null)
                    {
                        writer.Flush();
                        writer.Close();
                        writer = null;
                    }
                }
            }
        }

        /// <summary>
        /// The task table holds a single row: the first call creates it and later calls reuse row
        /// 0. Each activity type writes its own column, and a second call with the same type
        /// overwrites the earlier value. An unknown type is logged and changes nothing. Nothing is
        /// recorded before BuildDataSchema has created the table.
        /// </summary>
        public void LogActivity(TaskActivityType taskActivity, string path)
        {
            if (isLoggingEnabled && (dt1_taskData != null))
            {
                DataRow row = null;
                try
                {
                    if (dt1_taskData.Rows.Count == 0)
                    {
                        row = dt1_taskData.NewRow();
                        dt1_taskData.Rows.Add(row);
                    }
                    else
                    {
                        row = dt1_taskData.Rows[0];
                    }
                    if (row != null)
                    {
                        switch (taskActivity)
                        {
                            case TaskActivityType.DoesMetadataFileExist:
                                row[ResourceStrings.MetadataFileColumn()] = path;
                                break;

                            case TaskActivityType.DoesBatchFileExist:
                                row[ResourceStrings.BatchFileColumn()] = path;
                                break;

                            case TaskActivityType.PathFieldCheck:
                                row[ResourceStrings.PathFieldCheckColumn()] = path;
                                break;

                            case TaskActivityType.PathFieldValidate:
                                row[ResourceStrings.PathFieldValidateColumn()] = path;
                                break;

                            case TaskActivityType.DestinationPathFieldCheck:
                                row[ResourceStrings.DestinationPathFieldCheckColumn()] = path;
                                break;

                            case TaskActivityType.DestinationPathFieldValidate:
                                row[ResourceStrings.DestinationPathFieldValidateColumn()] = path;
                                break;

                            case TaskActivityType.ReadMetadataFields:
                                row[ResourceStrings.ReadMetadataFieldsColumn()] = path;
                                break;

                            case TaskActivityType.IsNamingRulesAssociated:
                                row[ResourceStrings.NamingRulesColumn()] = path;
                                break;

                            default:
                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.LogActivityContext(), ResourceStrings.UnknownActivityMessage());
                                break;
                        }
                        // Each update is committed at once, and finally commits the rest of the
                        // DataSet, even after an error.
                        row.AcceptChanges();
                        dt1_taskData.AcceptChanges();
                    }
                }
                catch (Exception exception)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.LogActivityContext(), exception.Message);
                }
                finally
                {
                    AcceptAllChanges();
                }
            }
        }

        /// <summary>
        /// Column mismatches and failed locations append a new child row (library name, value) on
        /// every call, so repeated calls give duplicate rows. Every other activity type finds the
        /// library's row by name, or creates it, and sets a single column. Every path commits its
        /// table, and the last line commits the whole DataSet.
        /// </summary>
        public void LogLibraryActivity(TaskLibraryActivityType taskActivity, string libraryName, string path)
        {
            if (isLoggingEnabled)
            {
                DataRow row = null;
                if (taskActivity == TaskLibraryActivityType.LibraryColumnUnMatch)
                {
                    try
                    {
                        if (dt3_columsMissingData != null)
                        {
                            // Values follow column order: library name first, then the missing
                            // column or the failed location.
                            dt3_columsMissingData.Rows.Add(new object[] { libraryName, path });
                        }
                    }
                    catch (Exception exception)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.LogLibraryActivityContext(), ResourceStrings.ColumnUnmatchErrorMessage(), exception.Message);
                    }
                    finally
                    {
                        if (dt3_columsMissingData != null)
                        {
                            dt3_columsMissingData.AcceptChanges();
                        }
                    }
                }
                else if (taskActivity == TaskLibraryActivityType.LibraryFailedLocation)
                {
                    try
                    {
                        if (dt4_failedLocData != null)
                        {
                            dt4_failedLocData.Rows.Add(new object[] { libraryName, path });
                        }
                    }
                    catch (Exception exception2)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.LogLibraryActivityContext(), ResourceStrings.FailedLocationErrorMessage(), exception2.Message);
                    }
                    finally
                    {
                        if (dt4_failedLocData != null)
                        {
                            dt4_failedLocData.AcceptChanges();
                        }
                    }
                }
                else if (dt2_libData != null)
                {
                    try
                    {
                        // Find looks up the primary key set in BuildDataSchema, so one row per
                        // library is shared by all the status columns.
                        row = dt2_libData.Rows.Find(libraryName);
                        if (row == null)
                        {
                            row = dt2_libData.NewRow();
                            row[ResourceStrings.LibraryNameColumn()] = libraryName;
                            dt2_libData.Rows.Add(row);
                        }
                        switch (taskActivity)
                        {
                            case TaskLibraryActivityType.LibraryAccessbility:
                                row[ResourceStrings.LibraryAccessibilityColumn()] = path;
                                break;

                            case TaskLibraryActivityType.LibrarySettingsRead:
                                row[ResourceStrings.LibrarySettingsReadColumn()] = path;
                                break;

                            case TaskLibraryActivityType.LibraryColumnsRead:
                                row[ResourceStrings.LibraryColumnsReadColumn()] = path;
                                break;

                            case TaskLibraryActivityType.LibraryContentTypeRead:
                                row[ResourceStrings.LibraryContentTypeReadColumn()] = path;
                                break;

                            case TaskLibraryActivityType.LibraryMetadataSystemDate:
                                row[ResourceStrings.LibrarySystemDateColumn()] = path;
                                break;

                            case TaskLibraryActivityType.LibraryMetadataSystemUser:
                                row[ResourceStrings.LibrarySystemUserColumn()] = path;
                                break;

                            case TaskLibraryActivityType.LibraryColumnUnMatchStatus:
                                row[ResourceStrings.ColumnUnmatchStatusColumn()] = path;
                                break;

                            case TaskLibraryActivityType.LibraryFailedLocationStatus:
                                row[ResourceStrings.FailedLocationStatusColumn()] = path;
                                break;

                            default:
                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.LogLibraryActivityContext(), ResourceStrings.UnknownActivityMessage());
                                break;
                        }
                    }
                    catch (Exception exception3)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.LogLibraryActivityContext(), ResourceStrings.LibraryActivityErrorMessage(), exception3.Message);
                    }
                    finally
                    {
                        dt2_libData.AcceptChanges();
                    }
                }
                // Runs for every activity type, after the table-specific commit above.
                AcceptAllChanges();
            }
        }

        /// <summary>
        /// Classifies one remote document and does nothing when logging is disabled. A missing
        /// document gets 1 if its URL passes IsFileNameWithinLimits, or -1 plus a too-long note
        /// otherwise. For an existing document, the existing-file and checked-out options decide
        /// the outcome: a code of 2 always comes with fileSkipCount, and a code of 3 comes with
        /// fileOverwriteCount except on the file-share check-out branch. Each branch returns at
        /// once, and the fields are not reset first.
        /// </summary>
        internal void DecideFileAction(BdcFields.RemoteDocument A_0)
        {
            if (isLoggingEnabled)
            {
                // A file-share source never changes the counters here. A missing file is checked
                // only for length, and an existing one is described according to the group type.
                if (isFileShareSource)
                {
                    if (!A_0.Exists)
                    {
                        if (IsFileNameWithinLimits(A_0.FullUrl))
                        {
                            fileExistResult = 1;
                            fileExistResultDescription = ResourceStrings.NewFileMessage();
                        }
                        else
                        {
                            fileExistResult = -1;
                            fileExistResultDescription = ResourceStrings.FileNameTooLongMessage();
                            libItemsIncompleteExportedLocationText = CombinePath(ResourceStrings.FileNameTooLongLocationText(), libItemsIncompleteExportedLocationText);
                        }
                    }
                    else
                    {
                        fileExistResult = 1;
                        fileExistResultDescription = (AppConfig2.GetSourceGroupType() != ResourceStrings.FileShareGroupType()) ? ResourceStrings.FileWillBeAddedMessage() : ResourceStrings.SkippedMessage();
                    }
                    return;
                }
                // Same missing-file handling as above, for sources that are not file shares.
                if (!A_0.Exists)
                {
                    if (IsFileNameWithinLimits(A_0.FullUrl))
                    {
                        fileExistResult = 1;
                        fileExistResultDescription = ResourceStrings.NewFileMessage();
                    }
                    else
                    {
                        fileExistResult = -1;
                        fileExistResultDescription = ResourceStrings.FileNameTooLongMessage();
                        libItemsIncompleteExportedLocationText = CombinePath(ResourceStrings.FileNameTooLongLocationText(), libItemsIncompleteExportedLocationText);
                    }
                    return;
                }
                // DontOverwrite and Overwrite finish here with their counters, and
                // CreateNewVersion goes on below. Any other option returns without touching the
                // fields, so they keep what the previous call set.
                switch (AppConfig2.CheckInSettings.ExistingFileOption)
                {
                    case ImportOptions.ExistingFileSettingsOptions.DontOverwrite:
                        fileExistResult = 2;
                        fileExistResultDescription = ResourceStrings.DontOverwriteMessage();
                        fileSkipCount++;
                        return;

                    case ImportOptions.ExistingFileSettingsOptions.Overwrite:
                        fileExistResult = 3;
                        fileExistResultDescription = ResourceStrings.OverwriteMessage();
                        fileOverwriteCount++;
                        return;

                    case ImportOptions.ExistingFileSettingsOptions.CreateNewVersion:
                        break;

                    default:
                        return;
                }
                // A document that is not checked out gets code 1. When the group type is the
                // file-share type, existingFileName decides whether it is skipped or renamed.
                if (!A_0.IsCheckedOut)
                {
                    if (AppConfig2.GetSourceGroupType() != ResourceStrings.FileShareGroupType())
                    {
                        fileExistResult = 1;
                        fileExistResultDescription = ResourceStrings.NewVersionMessage();
                        return;
                    }
                    fileExistResult = 1;
                    // existingFileName is treated as a new name in the same folder. It is skipped
                    // when it contains the URL separator, fails IsValidFileName, already exists
                    // there, or is empty. Only a valid name that is free yields the renamed
                    // message. In every one of these cases the code stays 1 and no counter
                    // changes.
                    if (!string.IsNullOrEmpty(existingFileName))
                    {
                        if (existingFileName.Contains(ResourceStrings.UrlSeparator()))
                        {
                            libItemsIncompleteExportedLocationText = CombinePath(ResourceStrings.InvalidNamePrefix() + ListValueSplitter.CsvFormatter.Format(existingFileName) + ResourceStrings.InvalidNameSuffix(), libItemsIncompleteExportedLocationText);
                            fileExistResultDescription = ResourceStrings.SkippedMessage();
                        }
                        else if (IsValidFileName(existingFileName))
                        {
                            if (FileExistsAtPath(A_0.Path, existingFileName))
                            {
                                libItemsIncompleteExportedLocationText = CombinePath(ResourceStrings.FileExistsPrefix() + ListValueSplitter.CsvFormatter.Format(existingFileName) + ResourceStrings.FileExistsSuffix(), libItemsIncompleteExportedLocationText);
                                fileExistResultDescription = ResourceStrings.SkippedMessage();
                            }
                            else
                            {
                                fileExistResultDescription = ResourceStrings.RenamedMessage();
                            }
                        }
                        else
                        {
                            libItemsIncompleteExportedLocationText = CombinePath(ResourceStrings.InvalidNamePrefix() + ListValueSplitter.CsvFormatter.Format(existingFileName) + ResourceStrings.InvalidNameSuffix(), libItemsIncompleteExportedLocationText);
                            fileExistResultDescription = ResourceStrings.SkippedMessage();
                        }
                    }
                    else
                    {
                        fileExistResultDescription = ResourceStrings.SkippedMessage();
                    }
                    return;
                }
                // For a checked-out document, LeaveAsIs skips it and counts the skip. Overwrite
                // gives code 3, but counts it only when the group type is not the file-share type.
                // CheckIn goes on below, and any other value returns unchanged.
                switch (AppConfig2.CheckInSettings.CheckedOutOption)
                {
                    case ImportOptions.CheckedOutUserOptions.LeaveAsIs:
                        fileExistResult = 2;
                        fileExistResultDescription = ResourceStrings.CheckedOutSkippedMessage();
                        fileSkipCount++;
                        return;

                    case ImportOptions.CheckedOutUserOptions.Overwrite:
                        if (AppConfig2.GetSourceGroupType() != ResourceStrings.FileShareGroupType())
                        {
                            fileExistResult = 3;
                            fileExistResultDescription = ResourceStrings.CheckedOutOverwriteMessage();
                            fileOverwriteCount++;
                        }
                        else
                        {
                            fileExistResult = 3;
                            fileExistResultDescription = ResourceStrings.SkippedMessage();
                        }
                        return;

                    case ImportOptions.CheckedOutUserOptions.CheckIn:
                        break;

                    default:
                        return;
                }
                // Check-in creates a new version and increments fileAlterCount, except for the
                // file-share group type, which is only described as skipped.
                if (AppConfig2.GetSourceGroupType() != ResourceStrings.FileShareGroupType())
                {
                    fileExistResult = 1;
                    fileExistResultDescription = ResourceStrings.NewVersionMessage();
                    fileAlterCount++;
                }
                else
                {
                    fileExistResult = 1;
                    fileExistResultDescription = ResourceStrings.SkippedMessage();
                }
            }
        }

        /// <summary>
        /// Reports whether a document or item named A_1 exists in the same folder as A_0. It first
        /// looks for a document, then for an item only if no document was found. A failed lookup is
        /// logged and counts as not found, and each object fetched is disposed in finally.
        /// </summary>
        private bool FileExistsAtPath(string A_0, string A_1)
        {
            BdcFields.RemoteDocument document = null;
            BdcFields.SharePointItem item = null;
            bool flag = false;
            string siteRelativeUrl = string.Empty;
            try
            {
                // Keeps A_0 up to and including its last URL separator, then appends A_1. If A_0
                // has no separator, LastIndexOf gives -1, the prefix length is 0, and A_1 alone is
                // used.
                siteRelativeUrl = A_0.Substring(0, A_0.LastIndexOf(ResourceStrings.UrlSeparator()) + 1) + A_1;
                document = AppConfig.UserResolver.GetDocument(siteRelativeUrl);
                flag = document.Exists;
            }
            catch (Exception exception)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.FileExistsLogSource(), ResourceStrings.FileExistsContext(), ResourceStrings.DocumentLookupError(), exception.Message);
            }
            finally
            {
                if (document != null)
                {
                    document.Dispose();
                    document = null;
                }
            }
            if (!flag)
            {
                try
                {
                    item = AppConfig.UserResolver.GetItem(siteRelativeUrl);
                    flag = item.Exists;
                }
                catch (Exception exception2)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.FileExistsLogSource(), ResourceStrings.FileExistsContext(), ResourceStrings.ItemLookupError(), exception2.Message);
                }
                finally
                {
                    if (item != null)
                    {
                        item.Dispose();
                        item = null;
                    }
                }
            }
            return flag;
        }

        /// <summary>
        /// Built from sourceDatabasePath, which MoveFiles(string) sets, so it has no meaningful
        /// value before that call.
        /// </summary>
        public string LogFilePath
        {
            get
            {
                return (sourceDatabasePath + ResourceStrings.LogFileExtension());
            }
        }

        /// <summary>
        /// Stores the database path that RunMoveQuery and LogFilePath use, then runs the move. The
        /// parameterless MoveFiles already catches its own errors, so this catch only guards
        /// anything it lets through.
        /// </summary>
        public MoveProcessResult MoveFiles(string A_0)
        {
            sourceDatabasePath = A_0;
            try
            {
                MoveFiles();
            }
            catch (Exception exception)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.MoveLogSource(), ResourceStrings.MoveContext(), exception.Message);
            }
            return processTerminationType;
        }

        /// <summary>
        /// Acts only when a move mode is set and the source group type is neither the none type nor
        /// the file-share type. Otherwise it goes straight to finally. In every case, finally
        /// closes the summary log and, when summaryTable exists, updates and saves the summary row
        /// using whatever processTerminationType holds.
        /// </summary>
        public MoveProcessResult MoveFiles()
        {
            try
            {
                string str = sourceDatabasePath;
                if ((AppConfig2.MoveSettings.Mode != MoveMode.None) && (sourceGroupType != ResourceStrings.NoneGroupType()) && (sourceGroupType != ResourceStrings.FileShareGroupType()))
                {
                    // Set as the provisional outcome, so an exception before the query finishes
                    // leaves Terminated.
                    processTerminationType = MoveProcessResult.Terminated;
                    summaryLogText = string.Empty;
                    CloseMainLog();
                    bool flag = StartSummaryLog(str);
                    if (flag)
                    {
                        try
                        {
                            // Resets the shared fields that WriteSummaryLogEntry reports, so
                            // values left by an earlier document do not appear in the folder-check
                            // entry.
                            opFinishTime = DateTime.Now;
                            processName = ResourceStrings.MoveProcessName();
                            fileExistResult = 0;
                            childItemExportedLocationText = "";
                            currentPath = AppConfig2.MoveSettings.TargetFolder;
                            libItemsIncompleteExportedLocationText = "";
                            fileExistResultDescription = "";
                            // A missing folder is created only when CreateIfMissing is set;
                            // otherwise the run is marked Incomplete with code -1.
                            if (!Directory.Exists(AppConfig2.MoveSettings.TargetFolder))
                            {
                                if (AppConfig2.MoveSettings.CreateIfMissing)
                                {
                                    Directory.CreateDirectory(AppConfig2.MoveSettings.TargetFolder);
                                    fileExistResult = 1;
                                    fileExistResultDescription = ResourceStrings.FolderCreatedMessage();
                                }
                                else
                                {
                                    processTerminationType = MoveProcessResult.Incomplete;
                                    fileExistResult = -1;
                                    fileExistResultDescription = ResourceStrings.FolderMissingMessage();
                                }
                            }
                            else
                            {
                                fileExistResult = 1;
                                fileExistResultDescription = ResourceStrings.FolderExistsMessage();
                            }
                        }
                        catch (Exception exception)
                        {
                            flag = false;
                            processTerminationType = MoveProcessResult.Incomplete;
                            fileExistResult = -1;
                            libItemsIncompleteExportedLocationText = exception.Message;
                            fileExistResultDescription = ResourceStrings.FolderErrorMessage();
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.MoveFilesContext(), exception.Message);
                        }
                        finally
                        {
                            // The folder-check entry is written whether the check succeeded or
                            // threw.
                            WriteSummaryLogEntry();
                        }
                        // The query runs only if the summary log started, no exception occurred,
                        // and the folder exists now. A missing folder therefore skips the query
                        // and keeps Incomplete.
                        if (flag && Directory.Exists(AppConfig2.MoveSettings.TargetFolder))
                        {
                            processTerminationType = RunMoveQuery();
                        }
                    }
                    else
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.MoveFilesContext(), ResourceStrings.SummaryLogFailedMessage());
                    }
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.MoveFilesContext(), processTerminationType.ToString());
                }
            }
            catch (Exception exception2)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.MoveFilesContext(), exception2.Message);
            }
            finally
            {
                CloseSummaryLog();
                if (summaryTable != null)
                {
                    // fileMoveCount goes up only when the outcome is None or Terminated; other
                    // outcomes leave it unchanged.
                    if ((processTerminationType == MoveProcessResult.None) || (processTerminationType == MoveProcessResult.Terminated))
                    {
                        fileMoveCount++;
                    }
                    UpsertSummaryRow();
                    SaveTableSet();
                }
            }
            return processTerminationType;
        }

        /// <summary>
        /// Builds the destination folder, opens an OLE DB connection to sourceDatabasePath, counts
        /// the rows with CountQuery and hands the SelectQuery reader to ProcessReader. It then adds
        /// the number returned by DeleteEmptyDirectories. The run is Complete only when
        /// expectedItemCount equals that sum: for example, 10 rows plus 2 deleted directories needs
        /// expectedItemCount to be 12. Anything else is Incomplete, and any exception gives
        /// Terminated.
        /// </summary>
        public MoveProcessResult RunMoveQuery()
        {
            CreateResultTable();
            string lastChar;
            int length;
            OleDbConnection connection = null;
            OleDbCommand command = null;
            OleDbCommand command2 = null;
            OleDbDataReader reader = null;
            int itemCount;
            string databasePath = "";
            string connectionSuffix = "";
            string connectionString = "";
            string dateFormat = ResourceStrings.FolderDateFormat();
            MoveProcessResult result;
            try
            {
                // An empty TargetFolder gives Substring(-1, 1), which throws and ends the run as
                // Terminated.
                length = AppConfig2.MoveSettings.TargetFolder.Length;
                lastChar = AppConfig2.MoveSettings.TargetFolder.Substring(length - 1, 1);
                // Only switches preserveFolders on; it is never cleared here, so a true value from
                // an earlier run remains.
                if (AppConfig2.MoveSettings.PreserveFolders)
                {
                    preserveFolders = true;
                }
                // Each branch leaves destinationFolderPath ending in exactly one PathSeparator.
                // The separator is added only when the target lacks it. With a date folder, the
                // path is target, separator if needed, the current date in FolderDateFormat, then
                // a final separator.
                if (AppConfig2.MoveSettings.CreateDateFolder)
                {
                    if (lastChar == ResourceStrings.PathSeparator())
                    {
                        destinationFolderPath = AppConfig2.MoveSettings.TargetFolder + DateTime.Now.ToString(dateFormat) + ResourceStrings.PathSeparator();
                    }
                    else
                    {
                        destinationFolderPath = AppConfig2.MoveSettings.TargetFolder + ResourceStrings.PathSeparator() + DateTime.Now.ToString(dateFormat) + ResourceStrings.PathSeparator();
                    }
                    if (!Directory.Exists(destinationFolderPath))
                    {
                        // If the dated folder cannot be created, the error is logged and the run
                        // still goes on with that path.
                        try
                        {
                            Directory.CreateDirectory(destinationFolderPath);
                        }
                        catch (Exception exception)
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.MoveLogSource(), ResourceStrings.RunMoveQueryContext(), exception.Message);
                        }
                    }
                }
                else if (lastChar == ResourceStrings.PathSeparator())
                {
                    destinationFolderPath = AppConfig2.MoveSettings.TargetFolder;
                }
                else
                {
                    destinationFolderPath = AppConfig2.MoveSettings.TargetFolder + ResourceStrings.PathSeparator();
                }
                connection = new OleDbConnection();
                command = new OleDbCommand();
                command2 = new OleDbCommand();
                databasePath = sourceDatabasePath;
                connectionSuffix = ResourceStrings.ConnectionStringSuffix();
                // The connection string is prefix, database path, separator and suffix, in that
                // order.
                connectionString = ResourceStrings.ConnectionStringPrefix() + databasePath + ResourceStrings.ConnectionStringSeparator() + connectionSuffix;
                connection = new OleDbConnection(connectionString);
                processName = ResourceStrings.MoveProcessName();
                childItemExportedLocationText = databasePath;
                currentPath = destinationFolderPath;
                // Progress restarts at 0 of 1 before the connection opens; TotalProgressUnits is
                // replaced by the row count once it is known.
                TotalProgressUnits = 1.0;
                CompletedProgressUnits = 0.0;
                progressBarPosition = 0L;
                progressBarIncrement = 1L;
                RecordElapsedTime();
                connection.Open();
                itemCount = 0;
                command.Connection = connection;
                command.CommandText = ResourceStrings.CountQuery();
                // Convert.ToInt32 turns a null scalar into 0, so an empty result gives a total of
                // 0.
                itemCount = Convert.ToInt32(command.ExecuteScalar());
                TotalProgressUnits = itemCount;
                command2 = new OleDbCommand(ResourceStrings.SelectQuery(), connection);
                reader = command2.ExecuteReader();
                ProcessReader(reader);
                itemCount += DeleteEmptyDirectories();
                CompletedProgressUnits = itemCount;
                RecordElapsedTime();
                if (expectedItemCount == itemCount)
                {
                    result = MoveProcessResult.Complete;
                }
                else
                {
                    result = MoveProcessResult.Incomplete;
                }
            }
            catch (Exception exception2)
            {
                result = MoveProcessResult.Terminated;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.RunMoveQueryContext(), exception2.Message);
            }
            finally
            {
                // The reader is closed before the connection, and both are closed on success or
                // failure.
                if (reader != null)
                {
                    reader.Close();
                }
                if (connection != null)
                {
                    connection.Close();
                }
                connection = null;
                command2 = null;
                command = null;
                reader = null;
            }
            return result;
        }

        /// <summary>
        /// Exposes isStopped unchanged.
        /// </summary>
        public bool IsStopped
        {
            get
            {
                return isStopped;
            }
        }
    }
}
