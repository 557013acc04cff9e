/*
 * Imports one outcome at a time: it applies column values to a file or folder target, sets and
 * checks the file's owner, and writes a status record through WriteMainEntry. It also finds the
 * metadata row for an item by trying the exact path and then a series of suffix and mapped-drive
 * fallbacks, and it rewrites wildcard rename rules and token templates into final names.
 * FindRecordFields and FindRecordRow choose a lookup strategy by TaskType and share
 * SearchMetadataRows, MatchCachedRow and SelectRecordsByPath. Path matching depends on
 * mappedDrives, which stays null and adds no fallback until LoadDriveMappings has run.
 * GetRecordAtPage keeps its read position in lastReadPage between calls.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using SharedControls;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.Usage;
using RemoteSiteModel;

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
    {
        /// <summary>
        /// Handles one import outcome. A FileItem is connected if needed, gets its owner, field
        /// values and account check, and has size and modified time copied into the record. A
        /// DocumentSource is created as a folder if it exists. Any exception not handled inside a
        /// branch gives status -15, and the record is then written once at the end, apart from the
        /// early returns below.
        /// </summary>
        private void ProcessImportItem(ImportOutcome outcome)
        {
            int statusCode = 0;
            int itemIndex = 0;
            string activityPrefix = string.Empty;
            string details = string.Empty;
            string statusText = string.Empty;
            string ownerName = string.Empty;
            string validationMessage = string.Empty;
            ImportOutcome currentOutcome = null;
            FileItem fileItem = null;
            DocumentSource folderSource = null;
            FieldSet fieldSet = null;
            ActivityRecord record = null;
            FieldEntry[] fields = null;
            try
            {
                currentOutcome = outcome;
                itemIndex = currentOutcome.Index;
                fields = currentOutcome.Fields;
                record = currentOutcome.Record;
                // The record's current status, text and details are the starting values, so a file
                // step that sets nothing leaves them as they were.
                statusCode = record.StatusCode;
                statusText = record.StatusText;
                details = record.Details;

                // The type check is exact, so a subclass of FileItem or DocumentSource matches
                // neither branch, and the record is written unchanged.
                if (typeof(FileItem).Equals(currentOutcome.Item.GetType()))
                {
                    fileItem = currentOutcome.Item as FileItem;
                    fieldSet = fileItem.GetFieldSet();
                    activityPrefix = Resources.Messages.FileItemPrefix();
                    // The owner is read from fields[7]. A shorter array throws here, and the outer
                    // catch then marks the record -15.
                    ownerName = fields[7].Value.ToString();

                    try
                    {
                        // Because && binds tighter than ||, this reads (connection required and
                        // not connected) or (an owner is given and not connected).
                        if (fieldSet.RequiresConnection() && !fileItem.IsConnected() || !string.IsNullOrEmpty(ownerName) && !fileItem.IsConnected())
                        {
                            CheckConnection(fileItem);
                        }
                        // Also connects when group assignment is on and the request manager mode
                        // is 1 or lower, even if no owner was given. A connection failure is only
                        // logged, and the import goes on without a connection.
                        if ((int)fieldSet.RequestManager.GetMode() <= 1 && AssignToGroup && !fileItem.IsConnected())
                        {
                            CheckConnection(fileItem);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.LogCategory(), Resources.Messages.ImportItemErrorFormat(), Resources.Messages.CheckConnectionStep(), fileItem.GetPath(), ex.Message);
                    }

                    try
                    {
                        // The first argument is true when assigning to a user and false when
                        // assigning to a group.
                        fileItem.SetOwner(!AssignToGroup, ownerName);
                        fileItem.ResetStatus();
                        if (fileItem.IsConnected())
                        {
                            if (AssignToGroup)
                            {
                                // Group validation comes first. A non-empty message means the name
                                // is not accepted as a group, so it is checked again as a user
                                // name, and that result replaces the message.
                                validationMessage = ValidateGroupName(fileItem, ownerName);
                                if (validationMessage != string.Empty)
                                {
                                    validationMessage = ValidateUserName(fileItem, ownerName);
                                }
                            }
                            else
                            {
                                validationMessage = ValidateUserName(fileItem, ownerName);
                            }
                        }
                        // Status 11 is set only after ApplyFieldValues returns. Any throw before
                        // this point gives -11 with the exception text as details.
                        ApplyFieldValues(fieldSet, fileItem, fields);
                        statusCode = 11;
                        statusText = Resources.Messages.Imported();
                        RecordItemWithSize(itemIndex, fieldSet.GetPath(), 0d);
                    }
                    catch (Exception ex)
                    {
                        statusCode = -11;
                        statusText = Resources.Messages.ImportFailed();
                        details = ex.Message;
                        RecordFileWithSize(itemIndex, fieldSet.GetPath(), 0d);
                    }

                    // The account check runs again after the field values are applied. Its result
                    // overwrites the first pass, so this second message is the one appended to
                    // details.
                    try
                    {
                        fileItem.ResetStatus();
                        if (AssignToGroup && fileItem.IsConnected())
                        {
                            validationMessage = ValidateGroupName(fileItem, ownerName);
                            if (validationMessage != string.Empty)
                            {
                                validationMessage = ValidateUserName(fileItem, ownerName);
                            }
                        }
                        else if (fileItem.IsConnected())
                        {
                            validationMessage = ValidateUserName(fileItem, ownerName);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.LogCategory(), Resources.Messages.ImportItemErrorFormat(), Resources.Messages.ValidateAccountStep(), fileItem.GetPath(), ex.Message);
                    }

                    details += validationMessage;
                    fileItem.ResetStatus();
                    // Sizes of zero or less record 0; otherwise bytes are divided by 1024, so 3072
                    // bytes become 3.0.
                    record.SizeInKb = BytesToKilobytes(Convert.ToInt64(fileItem.GetSize()));
                    record.Modified = fileItem.GetLastModified().ToString();
                    record.StatusText = statusText;
                    record.Details = details;
                    record.StatusCode = statusCode;
                }
                else if (typeof(DocumentSource).Equals(currentOutcome.Item.GetType()))
                {
                    folderSource = currentOutcome.Item as DocumentSource;
                    fieldSet = folderSource.GetFieldSet();
                    activityPrefix = Resources.Messages.FolderPrefix();

                    // A missing source location writes its own entry with -702, records the item
                    // through ScanFolderWithFilter, disposes the source, and returns before the
                    // shared WriteMainEntry at the end.
                    if (!folderSource.Exists())
                    {
                        record.StatusCode = -702;
                        record.Details = Resources.Messages.SourceLocationMissing();
                        record.StatusText = Resources.Messages.LocationNotFound();
                        UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryFailedLocation, fieldSet.GetPath(), InputPath);
                        WriteMainEntry(record);
                        ScanFolderWithFilter(itemIndex, fieldSet.GetPath(), "", folderSource.GetPath(), "");
                        folderSource.Dispose();
                        folderSource = null;
                        return;
                    }

                    try
                    {
                        // When both the relative URL and the path of the field set match the
                        // source (ignoring case), the method returns without writing any main
                        // entry for this item.
                        if (string.Equals(fieldSet.GetRelativeUrl(), folderSource.RelativeUrl, StringComparison.InvariantCultureIgnoreCase) && string.Equals(fieldSet.GetPath(), folderSource.GetPath(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            return;
                        }
                        // TryCreate fills validationMessage by ref. On failure that text becomes
                        // the details with status -7; on success the field values are applied and
                        // the status is 7.
                        if (folderSource.TryCreate(ref validationMessage))
                        {
                            ApplyFieldValues(fieldSet, folderSource, fields);
                            RecordMissingItem(itemIndex, fieldSet.GetPath(), false);
                            record.StatusCode = 7;
                            record.StatusText = Resources.Messages.Imported();
                        }
                        else
                        {
                            record.StatusCode = -7;
                            record.Details = validationMessage;
                            record.StatusText = Resources.Messages.FolderCreateFailed();
                            ScanFolderWithFilter(itemIndex, fieldSet.GetPath(), "", folderSource.GetPath(), "");
                        }
                    }
                    catch (Exception ex)
                    {
                        // An exception during creation or field application gives -23, kept apart
                        // from the -7 of a reported create failure.
                        record.StatusCode = -23;
                        record.StatusText = Resources.Messages.FolderCreateFailed();
                        record.Details = ex.Message;
                        ScanFolderWithFilter(itemIndex, fieldSet.GetPath(), "", folderSource.GetPath(), "");
                    }
                }
            }
            catch (Exception ex)
            {
                // activityPrefix is still empty if the failure came before the item type was
                // known.
                record.StatusCode = -15;
                record.StatusText = activityPrefix + Resources.Messages.ProcessingFailedSuffix();
                record.Details = ex.Message;
            }

            // Reached by every path except the two early returns, so each record is written once.
            WriteMainEntry(record);
        }

        /// <summary>
        /// Returns the first matching metadata row as a dictionary keyed by lower-cased column
        /// name, or an empty dictionary if nothing matches or the lookup throws. Columns whose
        /// names differ only by case collide on Add; the later one is logged and skipped, and the
        /// first value is kept.
        /// </summary>
        private Dictionary<string, object> FindRecordFields(string searchPath, string itemName, int itemIndex, bool includeWildcard)
        {
            Dictionary<string, object> columnValues = new Dictionary<string, object>();
            string path = searchPath;
            string name = itemName;
            DataRow firstRow = null;
            DataRow[] rows = null;
            bool useWildcard = includeWildcard;
            try
            {
                string taskType = TaskType;
                // File-system style tasks search the metadata table and also try the folder
                // suffix. Metadata tasks use either the single cached row or the table search
                // without that retry. Single-item tasks always take the first page row.
                if (taskType == Resources.Messages.FileSystemTask() || taskType == Resources.Messages.FolderTask() || taskType == Resources.Messages.NetworkShareTask() || taskType == Resources.Messages.MappedDriveTask())
                {
                    rows = SearchMetadataRows(path, name, useWildcard, true);
                }
                else if (taskType == Resources.Messages.MetadataTask() || taskType == Resources.Messages.MetadataSheetTask() || taskType == Resources.Messages.MetadataFolderTask() || taskType == Resources.Messages.MetadataDatabaseTask())
                {
                    if (UseCachedMetadata)
                        rows = MatchCachedRow(path, name, useWildcard, true);
                    else
                        rows = SearchMetadataRows(path, name, useWildcard, false);
                }
                else if (taskType == Resources.Messages.SingleFileTask() || taskType == Resources.Messages.SingleFolderTask())
                {
                    rows = new DataRow[] { ImportSettings.PageTable.Rows[0] };
                }

                if (rows != null && rows.Length > 0)
                {
                    firstRow = rows[0];
                    foreach (DataColumn column in firstRow.Table.Columns)
                    {
                        try
                        {
                            string columnName = column.ColumnName;
                            object columnValue = firstRow[columnName];
                            columnValues.Add(columnName.ToLower(), columnValue);
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.LogCategory(), Resources.Messages.ColumnReadError(), column.ColumnName, ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.LogCategory(), Resources.Messages.FindRecordError(), ex.Message);
            }
            return columnValues;
        }

        /// <summary>
        /// Lookup order: the exact path, then the same path with its trailing separator toggled,
        /// then name plus the file suffix. After that, name plus the wildcard suffix is tried when
        /// wildcards are allowed, with a further folder-suffix try when retryFolderSuffix is set
        /// and path equals name. Without wildcards the last try is name plus the folder suffix. A
        /// null result from SelectRecordsByPath stops the search at once.
        /// </summary>
        private DataRow[] SearchMetadataRows(string path, string name, bool useWildcard, bool retryFolderSuffix)
        {
            DataRow[] rows = null;
            if (MetadataTable == null)
                return rows;

            rows = SelectRecordsByPath(path);
            if (rows != null && rows.Length == 0)
            {
                // The retry trims a trailing backslash if the path ends with the separator, and
                // otherwise appends the separator, so both spellings of a folder path are tried.
                if (path.Trim().EndsWith(Resources.Messages.PathSeparator()))
                    rows = SelectRecordsByPath(path.Trim().TrimEnd(new char[] { '\\' }));
                else
                    rows = SelectRecordsByPath(path.Trim() + Resources.Messages.PathSeparator());
            }
            // Stops on a hit or on null. Only an empty array goes on to the name-based tries.
            if (rows == null || rows.Length != 0)
                return rows;

            rows = SelectRecordsByPath(name + Resources.Messages.FileSuffix());
            if (rows == null || rows.Length != 0)
                return rows;

            if (useWildcard)
            {
                rows = SelectRecordsByPath(name + Resources.Messages.WildcardSuffix());
                if (retryFolderSuffix && rows != null && rows.Length == 0 && string.Equals(path, name, StringComparison.InvariantCultureIgnoreCase))
                {
                    rows = SelectRecordsByPath(name + Resources.Messages.FolderSuffix());
                }
                return rows;
            }

            return SelectRecordsByPath(name + Resources.Messages.FolderSuffix());
        }

        /// <summary>
        /// Compares against the single row held in PageTable instead of querying the table. It
        /// returns a one-element array on a match and null otherwise. When name equals path the
        /// cached row is returned with no column check. In wildcard mode only the file and wildcard
        /// suffixes are tried, so the folder and alternate suffixes never match.
        /// </summary>
        private DataRow[] MatchCachedRow(string path, string name, bool useWildcard, bool checkAlternate)
        {
            DataRow cachedRow = ImportSettings.PageTable.Rows[0];
            if (string.Equals(name, path, StringComparison.InvariantCultureIgnoreCase))
                return new DataRow[] { cachedRow };

            string cachedPath = cachedRow[Resources.Messages.PathColumn()].ToString();
            if (string.Equals(cachedPath, name + Resources.Messages.FileSuffix(), StringComparison.InvariantCultureIgnoreCase))
                return new DataRow[] { cachedRow };

            if (useWildcard)
            {
                if (string.Equals(cachedPath, name + Resources.Messages.WildcardSuffix(), StringComparison.InvariantCultureIgnoreCase))
                    return new DataRow[] { cachedRow };
                return null;
            }

            if (string.Equals(cachedPath, name + Resources.Messages.FolderSuffix(), StringComparison.InvariantCultureIgnoreCase))
                return new DataRow[] { cachedRow };

            if (checkAlternate && string.Equals(cachedPath, name + Resources.Messages.AlternateSuffix(), StringComparison.InvariantCultureIgnoreCase))
                return new DataRow[] { cachedRow };

            return null;
        }

        /// <summary>
        /// Builds a new, unattached PageTable row from the entity's stored values. Extra values are
        /// dropped because DataRow.ItemArray rejects an array longer than the column count. If any
        /// step throws, the error is logged and the row is returned as far as it was built, or null
        /// if NewRow itself failed.
        /// </summary>
        private DataRow CreateRecordRow(string entityPath, string[] columns)
        {
            DataRow newRow = null;
            string[] values = null;
            string path = string.Empty;
            try
            {
                path = entityPath;
                newRow = ImportSettings.PageTable.NewRow();
                values = ImportSettings.GetEntityValues(path);
                if (values.Count() > ImportSettings.PageTable.Columns.Count)
                {
                    values = values.Take(ImportSettings.PageTable.Columns.Count).ToArray();
                }
                newRow.ItemArray = values;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.LogCategory(), Resources.Messages.CreateRowError(), ex.Message);
            }
            return newRow;
        }

        /// <summary>
        /// Reads one row per page. Sheet and database tasks go through RecordIndex: page is a
        /// 1-based position in it, and the entry's key is the real page to reach. Other tasks read
        /// the requested page directly. Returns null if the table is missing or empty, or on any
        /// error.
        /// </summary>
        private DataRow GetRecordAtPage(int page)
        {
            DataRow resultRow = null;
            try
            {
                if (TaskType != Resources.Messages.MetadataSheetTask() && TaskType != Resources.Messages.MetadataDatabaseTask())
                {
                    ImportSettings.ReadAsPage(page, 1);
                    if (ImportSettings.PageTable != null)
                        resultRow = ImportSettings.PageTable.Rows.Count > 0 ? ImportSettings.PageTable.Rows[0] : null;
                }
                else
                {
                    // Reading only moves forward: each loop step reads the next page after
                    // lastReadPage until it reaches the target. For example, with lastReadPage 4
                    // and a key of 7, pages 5, 6 and 7 are read. The target key must therefore be
                    // above lastReadPage.
                    int currentPage = lastReadPage;
                    KeyValuePair<int, string[]> entry = ImportSettings.RecordIndex.ElementAt(page - 1);
                    int targetPage = entry.Key;
                    do
                    {
                        currentPage++;
                        ImportSettings.ReadAsPage(currentPage, 1);
                    } while (targetPage != currentPage);
                    lastReadPage = targetPage;
                    if (ImportSettings.PageTable != null)
                        resultRow = ImportSettings.PageTable.Rows.Count > 0 ? ImportSettings.PageTable.Rows[0] : null;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.LogCategory(), Resources.Messages.ReadPageError(), ex.Message);
            }
            return resultRow;
        }

        /// <summary>
        /// Uses the same task-type dispatch as FindRecordFields but returns the first row itself,
        /// or null. For cached metadata it passes checkAlternate false, so the alternate suffix is
        /// not tried here.
        /// </summary>
        private DataRow FindRecordRow(string searchPath, string itemName, int itemIndex, bool includeWildcard)
        {
            DataRow resultRow = null;
            string path = searchPath;
            string name = itemName;
            DataRow[] rows = null;
            bool useWildcard = includeWildcard;
            try
            {
                string taskType = TaskType;
                if (taskType == Resources.Messages.FileSystemTask() || taskType == Resources.Messages.FolderTask() || taskType == Resources.Messages.NetworkShareTask() || taskType == Resources.Messages.MappedDriveTask())
                {
                    rows = SearchMetadataRows(path, name, useWildcard, true);
                }
                else if (taskType == Resources.Messages.MetadataTask() || taskType == Resources.Messages.MetadataFolderTask() || taskType == Resources.Messages.MetadataSheetTask() || taskType == Resources.Messages.MetadataDatabaseTask())
                {
                    if (UseCachedMetadata)
                        rows = MatchCachedRow(path, name, useWildcard, false);
                    else
                        rows = SearchMetadataRows(path, name, useWildcard, false);
                }
                else if (taskType == Resources.Messages.SingleFileTask() || taskType == Resources.Messages.SingleFolderTask())
                {
                    rows = new DataRow[] { ImportSettings.PageTable.Rows[0] };
                }

                if (rows != null && rows.Length != 0)
                {
                    resultRow = rows[0];
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.LogCategory(), Resources.Messages.FindRecordError(), ex.Message);
            }
            return resultRow;
        }

        /// <summary>
        /// File import is allowed only when the evaluation limit permits it, a retry is allowed,
        /// and no soft cancel has been signalled.
        /// </summary>
        private bool CanImportFiles
        {
            get
            {
                return EvalRestrictor.CanAllowFileImport && IsRetryAllowed && !IsTaskSoftCancelSignaled;
            }
        }

        private double BytesToKilobytes(long bytes)
        {
            double size = bytes;
            if (!(size > 0d))
                return 0d;
            return size / 1024d;
        }

        /// <summary>
        /// Joins two strings with the message separator and adds no second separator if the first
        /// already ends with one. An empty first string yields the second alone, so "" and "x" give
        /// "x". Used to collect token errors.
        /// </summary>
        private string CombinePath(string first, string second)
        {
            string combined = first;
            if (!string.IsNullOrEmpty(combined) && !combined.EndsWith(Resources.Messages.MessageSeparator()))
            {
                combined += Resources.Messages.MessageSeparator();
            }
            combined += second;
            return combined;
        }

        /// <summary>
        /// Returns true when the file has the System attribute, and also when reading its
        /// attributes throws, so unreadable paths are skipped as well. A null or blank path returns
        /// false and is not logged.
        /// </summary>
        private bool IsSystemFile(string filePath)
        {
            bool isSystem = false;
            if (filePath != null && filePath.Trim() != string.Empty)
            {
                try
                {
                    FileInfo fileInfo = new FileInfo(filePath);
                    isSystem = (fileInfo.Attributes & FileAttributes.System) == FileAttributes.System;
                }
                catch (Exception)
                {
                    isSystem = true;
                }
            }
            if (isSystem)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.LogCategory(), Resources.Messages.SystemFileSkipped(), filePath);
            }
            return isSystem;
        }

        /// <summary>
        /// Same rule as IsSystemFile, applied to a directory's attributes.
        /// </summary>
        private bool IsSystemDirectory(string folderPath)
        {
            bool isSystem = false;
            if (folderPath != null && folderPath.Trim() != string.Empty)
            {
                try
                {
                    DirectoryInfo directoryInfo = new DirectoryInfo(folderPath);
                    isSystem = (directoryInfo.Attributes & FileAttributes.System) == FileAttributes.System;
                }
                catch (Exception)
                {
                    isSystem = true;
                }
            }
            if (isSystem)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.LogCategory(), Resources.Messages.SystemFolderSkipped(), folderPath);
            }
            return isSystem;
        }

        /// <summary>
        /// Rebuilds the map from drive root name (such as "Z:\") to network path, keeping only the
        /// drives for which TryGetNetworkPath succeeds. An exception stops the scan and keeps the
        /// drives already added.
        /// </summary>
        private void LoadDriveMappings()
        {
            mappedDrives = new Dictionary<string, string>();
            try
            {
                foreach (DriveInfo drive in DriveInfo.GetDrives())
                {
                    string networkPath = string.Empty;
                    if (ExportContracts.AppPaths.TryGetNetworkPath(drive, ref networkPath))
                    {
                        mappedDrives.Add(drive.Name, networkPath);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.LogCategory(), Resources.Messages.DriveMappingError(), ex.Message);
            }
        }

        /// <summary>
        /// Turns a path on a mapped drive into the same path on its network share. The root must be
        /// three characters, such as "Z:\", and must be present in mappedDrives. A separator is
        /// added to the network path if missing, and the root is replaced with it. Returns an empty
        /// string if the drive is not mapped or anything throws.
        /// </summary>
        public string ResolveMappedPath(string path)
        {
            string rootPath = string.Empty;
            string resolvedPath = string.Empty;
            try
            {
                DirectoryInfo directoryInfo = new DirectoryInfo(path);
                rootPath = directoryInfo.Root.FullName;
                if (rootPath.Length == 3 && rootPath.EndsWith(Resources.Messages.DriveRootSuffix()) && mappedDrives != null && mappedDrives.ContainsKey(rootPath))
                {
                    resolvedPath = mappedDrives[rootPath];
                    if (!resolvedPath.EndsWith(Resources.Messages.PathSeparator()))
                    {
                        resolvedPath += Resources.Messages.PathSeparator();
                    }
                    resolvedPath = path.Replace(rootPath, resolvedPath);
                }
            }
            catch
            {
            }
            return resolvedPath;
        }

        /// <summary>
        /// The reverse of ResolveMappedPath: when the path's root matches a stored network path
        /// (ignoring case), each drive mapped to it gives a copy of the path with that root
        /// replaced by the drive letter and colon, the first two characters of the drive name.
        /// Returns an empty array on no match or on error.
        /// </summary>
        public string[] GetMappedPaths(string path)
        {
            List<string> mappedPaths = new List<string>();
            string rootPath = string.Empty;
            try
            {
                DirectoryInfo directoryInfo = new DirectoryInfo(path);
                rootPath = directoryInfo.Root.FullName;
                if (rootPath.StartsWith(Resources.Messages.UncPrefix()) && mappedDrives != null)
                {
                    foreach (string driveName in mappedDrives.Keys)
                    {
                        string networkPath = mappedDrives[driveName];
                        if (string.Equals(rootPath, networkPath, StringComparison.InvariantCultureIgnoreCase))
                        {
                            mappedPaths.Add(path.Replace(rootPath, driveName.Substring(0, 2)));
                        }
                    }
                }
            }
            catch
            {
            }
            return mappedPaths.ToArray();
        }

        /// <summary>
        /// Queries MetadataTable with the path filter. On no hits it retries with the network form
        /// of a mapped-drive path, then with each drive-letter form of a network path, and stops at
        /// the first hit. Returns null if the table is missing or a query throws, which callers
        /// treat as final.
        /// </summary>
        private DataRow[] SelectRecordsByPath(string path)
        {
            DataRow[] rows = null;
            try
            {
                if (MetadataTable != null)
                {
                    rows = MetadataTable.Select(string.Format(Resources.Messages.PathFilterFormat(), StringFormat.Quotes(path)));
                    if (rows != null && rows.Length == 0)
                    {
                        string mappedPath = ResolveMappedPath(path);
                        if (!string.IsNullOrEmpty(mappedPath))
                        {
                            rows = MetadataTable.Select(string.Format(Resources.Messages.PathFilterFormat(), StringFormat.Quotes(mappedPath)));
                        }
                        if (rows != null && rows.Length == 0)
                        {
                            foreach (string candidatePath in GetMappedPaths(path))
                            {
                                rows = MetadataTable.Select(string.Format(Resources.Messages.PathFilterFormat(), StringFormat.Quotes(candidatePath)));
                                if (rows != null && rows.Length > 0)
                                    break;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.LogCategory(), Resources.Messages.SelectRecordsError(), ex.Message);
            }
            return rows;
        }

        /// <summary>
        /// Turns a wildcard rename rule into a regex, matches it against input without regard to
        /// case, and on a match returns the replaced text as result. The outcome is Satisfied on a
        /// match, NotSatisfied with result equal to input on no match, and ErrorOccurred on an
        /// empty result or an exception. Both of those error cases reset result to input and set
        /// errorMessage.
        /// </summary>
        private RenamingRuleValidationResult ValidateRenamingRule(string input, string pattern, string replacement, out string result, out string errorMessage)
        {
            int wildcardCount = 0;
            string regexPattern = "";
            string remaining = "";
            RenamingRuleValidationResult validation;
            errorMessage = "";
            try
            {
                validation = RenamingRuleValidationResult.NotSatisfied;
                // The match-all and wildcard-suffix patterns are used as they are, with no
                // rewriting.
                if (pattern.Equals(Resources.Messages.MatchAllPattern()))
                {
                    regexPattern = pattern;
                }
                else if (pattern.Equals(Resources.Messages.WildcardSuffix()))
                {
                    regexPattern = pattern;
                }
                else
                {
                    // Each single-character wildcard is rewritten as a repeat count wrapped in the
                    // repeat prefix and suffix. The chain below then works from this rewritten
                    // pattern.
                    if (pattern.Contains(Resources.Messages.SingleCharWildcard()))
                    {
                        remaining = pattern;
                        while (remaining.Contains(Resources.Messages.SingleCharWildcard()))
                        {
                            wildcardCount++;
                            remaining = pattern.Substring(0, pattern.IndexOf('?'));
                        }
                        pattern = pattern.Replace(Resources.Messages.SingleCharWildcard(), Resources.Messages.RepeatPrefix() + wildcardCount + Resources.Messages.RepeatSuffix());
                        regexPattern = pattern;
                    }

                    // With the multi-character wildcard at both ends, one character is cut from
                    // each end. Patterns ending in the single-character wildcard skip this branch.
                    if (pattern.StartsWith(Resources.Messages.MultiCharWildcard()) && pattern.EndsWith(Resources.Messages.MultiCharWildcard()) && !pattern.EndsWith(Resources.Messages.SingleCharWildcard()))
                    {
                        regexPattern = pattern.Substring(1, pattern.Length - 2);
                    }
                    else if (pattern.StartsWith(Resources.Messages.MultiCharWildcard()) && !pattern.EndsWith(Resources.Messages.MultiCharWildcard()))
                    {
                        // A leading wildcard only: the end anchor is appended and the first
                        // character removed.
                        pattern = pattern.Insert(pattern.Length, Resources.Messages.PatternEnd());
                        regexPattern = pattern.Substring(1, pattern.Length - 1);
                    }
                    else if (!pattern.StartsWith(Resources.Messages.MultiCharWildcard()) && pattern.EndsWith(Resources.Messages.MultiCharWildcard()))
                    {
                        // A trailing wildcard only: the start anchor is prepended and the last
                        // character removed.
                        pattern = pattern.Insert(0, Resources.Messages.PatternStart());
                        regexPattern = pattern.Substring(0, pattern.Length - 1);
                    }
                    else if (pattern.Contains(Resources.Messages.MultiCharWildcard()))
                    {
                        // A wildcard in the middle: the end anchor is appended and the first
                        // occurrence of the wildcard removed.
                        pattern = pattern.Insert(pattern.Length, Resources.Messages.PatternEnd());
                        regexPattern = pattern.Remove(pattern.IndexOf(Resources.Messages.MultiCharWildcard()), 1);
                    }
                    else
                    {
                        regexPattern = pattern;
                    }
                }

                Regex patternRegex = new Regex(regexPattern, RegexOptions.IgnoreCase);
                if (patternRegex.IsMatch(input))
                {
                    result = Regex.Replace(input, regexPattern, replacement, RegexOptions.IgnoreCase);
                    validation = RenamingRuleValidationResult.Satisfied;
                }
                else
                {
                    result = input;
                    validation = RenamingRuleValidationResult.NotSatisfied;
                }

                // A rule that would replace the name with nothing is refused, so an empty new name
                // never comes out.
                if (string.IsNullOrEmpty(result))
                {
                    result = input;
                    validation = RenamingRuleValidationResult.ErrorOccurred;
                    errorMessage = Resources.Messages.RenameResultEmpty();
                }
            }
            catch (Exception ex)
            {
                result = input;
                validation = RenamingRuleValidationResult.ErrorOccurred;
                errorMessage = Resources.Messages.RenameErrorPrefix() + ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.LogCategory(), Resources.Messages.RenameRuleError(),
                    Resources.Messages.InputLabel() + input + Resources.Messages.PatternLabel() + pattern + Resources.Messages.ReplacementLabel() + replacement + Resources.Messages.ErrorLabel() + ex.Message);
            }
            return validation;
        }

        /// <summary>
        /// Exposes ResultTable under another name; both read and write the same table.
        /// </summary>
        public DataTable RecordTable
        {
            get
            {
                return ResultTable;
            }
            set
            {
                ResultTable = value;
            }
        }

        /// <summary>
        /// Expands every token in the template against values and returns the final text, which is
        /// also stored in ServerName. Token errors are joined through CombinePath into errors. If
        /// SuppressOutput is true the result is empty. Any exception gives an empty result with the
        /// exception text as errors.
        /// </summary>
        public string ApplyRenameRule(string template, Dictionary<string, object> values, string format, out string errors)
        {
            string currentFormat = string.Empty;
            string source = string.Empty;
            string text = string.Empty;
            string tokenError = string.Empty;
            string allErrors = string.Empty;
            Regex tokenRegex = null;
            try
            {
                tokenRegex = new Regex(Resources.Messages.TokenPattern(), RegexOptions.IgnoreCase);
                source = template;
                currentFormat = format;
                // Copies the password and connection string from the import options into this
                // task's fields before tokens are evaluated.
                if (ImportSettings.ImportOptions != null)
                {
                    PasswordText = ImportSettings.ImportOptions.Password;
                    ConnectionString = ImportSettings.ImportOptions.ConnectionString;
                }

                // The template is first flattened into plain text by joining the text of each
                // content segment.
                foreach (ContentSegment segment in ContentSplitter.Split(source))
                {
                    text += segment.GetText();
                }

                Match match = tokenRegex.Match(text);
                // The token, expression and result columns are added only when the table has no
                // columns, so repeat calls do not add them again.
                if (ResultTable.Columns.Count == 0)
                {
                    RecordTable.Columns.Add(Resources.Messages.TokenColumn());
                    RecordTable.Columns.Add(Resources.Messages.ExpressionColumn());
                    RecordTable.Columns.Add(Resources.Messages.ResultColumn());
                }

                // Each pass evaluates the first token found from group 1 and group 2, replaces
                // every copy of that token in the text, and scans again from the start. The loop
                // ends when no token is left.
                while (match.Success)
                {
                    string tokenValue = EvaluateColumnExpression(match.Groups[1].Value, match.Groups[2].Value, values, currentFormat, out tokenError);
                    if (!string.IsNullOrEmpty(tokenError))
                    {
                        allErrors = CombinePath(allErrors, tokenError);
                    }
                    // Parentheses in an evaluated value are swapped for placeholders while
                    // scanning continues, and are restored in ServerName after the loop.
                    if (tokenValue.Contains('('))
                    {
                        tokenValue = tokenValue.Replace(Resources.Messages.OpenParen(), Resources.Messages.OpenParenPlaceholder());
                    }
                    if (tokenValue.Contains(')'))
                    {
                        tokenValue = tokenValue.Replace(Resources.Messages.CloseParen(), Resources.Messages.CloseParenPlaceholder());
                    }
                    text = text.Replace(match.Value, tokenValue);
                    match = tokenRegex.Match(text);
                }

                errors = allErrors;
                // object.Equals is true only when SuppressOutput holds a boolean true, so a null
                // or false value keeps the expanded text.
                if (object.Equals(SuppressOutput, true))
                {
                    ServerName = string.Empty;
                }
                else
                {
                    ServerName = text;
                }

                if (ServerName.Contains(Resources.Messages.OpenParenPlaceholder()))
                {
                    ServerName = ServerName.Replace(Resources.Messages.OpenParenPlaceholder(), Resources.Messages.OpenParen());
                }
                if (ServerName.Contains(Resources.Messages.CloseParenPlaceholder()))
                {
                    ServerName = ServerName.Replace(Resources.Messages.CloseParenPlaceholder(), Resources.Messages.CloseParen());
                }
            }
            catch (Exception ex)
            {
                ServerName = "";
                errors = ex.Message;
            }
            return ServerName;
        }
    }
}
