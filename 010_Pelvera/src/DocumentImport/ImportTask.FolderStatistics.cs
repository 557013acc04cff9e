/*
 * Counts, for each import row, the files and folders under its source path and their total size,
 * then writes the figures to the metadata writer and adds them to running totals. Rows come from
 * one of two places. When the target documents path ends with the Excel extension, rows are read
 * page by page through an OpenXmlManager; otherwise each file from GetFilesByRecursive becomes a
 * row through CreateRecordRow. Both loops take the same steps: when overwriting, read the stored
 * totals and skip rows with broken inheritance; read the source, destination and permission
 * columns; measure the source with DirectoryInfo or the FileHelper and FileSystemHelper listings;
 * subtract the stored totals; then write and accumulate. Most errors are caught and logged per row
 * so later rows still run, but a false CanImportFiles returns from the method at once.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.IO;
using System.Security;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Data;
using Pelvera.Dockit.Importing.ProcessManagement;
using App.IO;
using Resources;

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
    {
        /// <summary>
        /// Takes no parameters and returns nothing. Results leave through MetadataWriter.WriteRow,
        /// WriteProgressEntry, ReportProgress, AccumulateTotals and the class fields sourceTotal,
        /// targetTotal, totalBytes, groupCounts and throughputRate. The locals declared before the
        /// try are shared by every row of whichever loop runs. A value set for one row therefore
        /// stays in place for the next row whenever that later row skips the step that would set
        /// it.
        /// </summary>
        private void ImportFolderStatistics()
        {
            // The source permission text and its inheritance flag are reassigned only for certain
            // task types. For the other types they keep the value set before the loop or by an
            // earlier row.
            string permissionString_Source = string.Empty;
            // counter is the 1-based row number passed to logs, progress reports and WriteRow. In
            // the online and team-site branches it can be overwritten with the key of the
            // validated data entry, so it may jump rather than step by one.
            bool IsInheritsPermission_Source = false; int counter = 1;
            // This one-element filter, built from TargetTableName, is handed to CreateRecordRow
            // for each file in the non-Excel loop.
            string[] fileFilter = new string[] { TargetTableName };
            IEnumerable<string> fileEntries = null;
            string permission = string.Empty;
            // Starts as AllFilesAndFolders and is reassigned only by the ParseTraversalOption
            // calls. A row for which neither call runs is counted with the option left by the
            // previous row, or with this default.
            FolderTraversalOption traversal = FolderTraversalOption.AllFilesAndFolders;
            // Holds the distinct group names met during this call. Its count becomes
            // throughputRate after each counted row of the non-Excel loop, and it starts empty on
            // every call.
            List<string> ParentFolder = new List<string>();
            try
            {
                // For these four task types the inheritance flag is taken once from the import
                // options for the whole run. The per-row permission read further down covers a
                // different set of task types, so it never changes the flag for these.
                if (TaskType == Messages.TaskTermStore() || TaskType == Messages.TaskOnline() || TaskType == Messages.TaskManagedMetadata() || TaskType == Messages.TaskTeamSite())
                {
                    IsInheritsPermission_Source = ImportSettings.Options.IsInheritsDestinationItemPermission;
                }
                // An Excel path selects the page-by-page loop over TotalRecords rows. Any other
                // path is handled by the else branch further down, which walks the files found
                // under it.
                if (ImportSettings.TargetOpenXmlDocumentsPath.EndsWith(Messages.ExcelExtension(), StringComparison.InvariantCultureIgnoreCase))
                {
                    // The manager is flagged for preparation before Initialize opens the given
                    // workbook and sheet. It is also stored on ImportSettings.ExcelManagerModule,
                    // so code holding the settings reaches this same open instance until it is
                    // closed after the loop.
                    excelConnectionModule = new OpenXmlManager();
                    excelConnectionModule.IsPreparation = true;
                    excelConnectionModule.Initialize(ImportSettings.TargetOpenXmlDocumentsPath, ImportSettings.ExcelDataSheetName);
                    ImportSettings.ExcelManagerModule = excelConnectionModule;
                    totalfilesize = 0;
                    // rowcount runs from 1 through TotalRecords inclusive. When TotalRecords is 0
                    // the body never runs, and only Close is called.
                    for (int rowcount = 1; rowcount <= TotalRecords; rowcount++)
                    {
                        string sourcepath = string.Empty;
                        string destpath = string.Empty;
                        string folderTraversal = string.Empty;
                        string superUserPermission = string.Empty;
                        string superReaderPermission = string.Empty;
                        // The lower-case totals are measured from disk. The capitalised ones hold
                        // the totals already stored for the row and are subtracted later when
                        // overwriting. All of them start at zero for every row, so a row whose
                        // stored values cannot be read subtracts nothing.
                        double totalFiles = 0;
                        double totalFolders = 0;
                        double totalFilesLength = 0;
                        bool IsInheritPermissions = false;
                        int TotalFiles = 0;
                        int TotalFolders = 0;
                        double TotalFilesLength = 0;

                        DataRow dr = null;
                        try
                        {
                            // GetRecordAtPage returns the DataRow at the 1-based position. Every
                            // column below is read by name, so a column missing from the sheet
                            // makes the DataRow indexer throw, and the row-level catch logs it.
                            dr = GetRecordAtPage(rowcount);
                            // The totals already recorded for a row are loaded only when
                            // overwriting existing content. They are used both to subtract later
                            // and to drop rows whose permission inheritance is broken.
                            if (OverwriteExisting)
                            {
                                if (TaskType == Messages.TaskOffice365() || TaskType == Messages.TaskOnline() || TaskType == Messages.TaskOneDrive() || TaskType == Messages.TaskTeamSite())
                                {
                                    try
                                    {
                                        if (TaskType == Messages.TaskOffice365() || TaskType == Messages.TaskOneDrive())
                                        {
                                            // An empty inherit cell counts as inheriting;
                                            // otherwise bool.Parse must accept the text. If any
                                            // Parse here throws, the catch below logs the error
                                            // and the row goes on with the values parsed before
                                            // the failure, the rest staying false or zero, so the
                                            // row is still counted rather than skipped.
                                            IsInheritPermissions = string.IsNullOrEmpty(dr[Messages.ColumnIsInherit()].ToString()) || bool.Parse(dr[Messages.ColumnIsInherit()].ToString());
                                            TotalFiles = int.Parse(dr[Messages.ColumnTotalFiles()].ToString());
                                            TotalFolders = int.Parse(dr[Messages.ColumnTotalFolders()].ToString());
                                            TotalFilesLength = double.Parse(dr[Messages.ColumnTotalFileLength()].ToString());
                                        }
                                        else if (TaskType == Messages.TaskOnline() || TaskType == Messages.TaskTeamSite())
                                        {
                                            // The row is matched to the validated online data by
                                            // position in the dictionary's enumeration order:
                                            // rowcount 3 takes the entry at index 3 - 1 = 2. A
                                            // position past the end throws ElementAt into the
                                            // catch below, and the row then proceeds with zero
                                            // stored totals.
                                            KeyValuePair<int, string[]> data = ImportSettings.ValidatedImportOnlineData.ElementAt(rowcount - 1);
                                            KeyValuePair<int, string[]> onlinefile = ImportSettings.ValidatedImportOnlineData.ElementAt(rowcount - 1);
                                            string[] jsonData = onlinefile.Value;
                                            // Exactly four values are expected, in the order
                                            // inherit flag, file count, folder count and total
                                            // length. If the array is null or has another length,
                                            // IsInheritPermissions stays false and the row is
                                            // treated as broken inheritance below. A value that
                                            // TryParse rejects is left at false or zero.
                                            if (jsonData != null && jsonData.Count() == 4)
                                            {
                                                bool.TryParse(jsonData[0], out IsInheritPermissions);
                                                int.TryParse(jsonData[1], out TotalFiles);
                                                int.TryParse(jsonData[2], out TotalFolders);
                                                double.TryParse(jsonData[3], out TotalFilesLength);
                                                // counter takes the entry's key, so logs, progress
                                                // and WriteRow use that key as the row number from
                                                // here on. Later rows keep counting up from it.
                                                counter = data.Key;
                                            }
                                        }
                                        // Rows that do not inherit permissions are logged and
                                        // skipped. Progress is reported and counter advanced here
                                        // because continue bypasses the same steps at the end of
                                        // the loop. No metadata row or totals are written for
                                        // these rows.
                                        if (!IsInheritPermissions)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.InheritanceBrokenPrefix() + rowcount + Messages.InheritanceBrokenSuffix());
                                            ReportProgress(Messages.CalculatingStatus(), counter, UIUpdateState.Calculation);
                                            counter++;
                                            continue;
                                        }
                                    }
                                    catch (Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.InheritanceReadError(), rowcount, ex.Message); }
                                }
                            }
                            // A false CanImportFiles logs the row number and returns from the
                            // whole method at the first row that reaches this check. Rows written
                            // before that point stay written. The test comes after the overwrite
                            // check, so rows already skipped for broken inheritance never reach
                            // it.
                            if (!CanImportFiles){ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.ImportNotAllowed(), rowcount); return;}
                            sourcepath = dr[Messages.ColumnSource()].ToString();
                            string targetPath = dr[Messages.ColumnDestination()].ToString().Trim();
                            // The destination is trimmed of surrounding whitespace and then of
                            // trailing slashes before DecodeUriValue runs. For example,
                            // "lib/folder/ " becomes "lib/folder/" and then "lib/folder", the same
                            // as a cell holding "lib/folder".
                            destpath = DecodeUriValue(targetPath.TrimEnd('/'));
                            if (TaskType == Messages.TaskTermStore() || TaskType == Messages.TaskOnline() || TaskType == Messages.TaskManagedMetadata() || TaskType == Messages.TaskTeamSite())
                            {
                                string parsedSource = string.Empty;
                                // For these task types ParseTraversalOption derives the traversal
                                // option from the source cell. It returns, through parsedSource,
                                // the path that then replaces sourcepath.
                                traversal = ParseTraversalOption(sourcepath, ref parsedSource);
                                sourcepath = parsedSource;
                            }
                            // A row whose source or destination is empty after these steps writes
                            // no metadata and adds no totals; it only takes the progress step at
                            // the end of the loop.
                            if (!string.IsNullOrEmpty(sourcepath) && !string.IsNullOrEmpty(destpath))
                            {
                                if (TaskType == Messages.TaskTemplateToSite() || TaskType == Messages.TaskOffice365() || TaskType == Messages.TaskUserProfile() || TaskType == Messages.TaskOneDrive())
                                {
                                    // For these task types the permission column decides two
                                    // things: the text written to the metadata, and whether the
                                    // folder itself counts as a folder. DBNull gives the none text
                                    // and false; a case-insensitive match with the inherit text
                                    // gives true.
                                    permissionString_Source = System.DBNull.Value.Equals(dr[Messages.ColumnPermission()]) ? Messages.PermissionNone() : dr[Messages.ColumnPermission()].ToString();
                                    IsInheritsPermission_Source = System.DBNull.Value.Equals(dr[Messages.ColumnPermission()]) ? false : string.Equals(dr[Messages.ColumnPermission()].ToString(), Messages.PermissionInherit(), StringComparison.InvariantCultureIgnoreCase);
                                    permission = System.DBNull.Value.Equals(dr[Messages.ColumnMappedPermission()]) ? "" : dr[Messages.ColumnMappedPermission()].ToString();
                                    // Here the traversal option comes from the mapped permission
                                    // column. A DBNull cell is read as an empty string before it
                                    // is parsed, and the result overrides any option carried over
                                    // from an earlier row.
                                    traversal = ParseTraversalOption(permission);
                                }
                                else if (TaskType == Messages.TaskTermStore() || TaskType == Messages.TaskOnline() || TaskType == Messages.TaskManagedMetadata() || TaskType == Messages.TaskTeamSite())
                                {
                                    // These optional columns are read only when the table has
                                    // them; IndexOf returns -1 otherwise. Sheets without these
                                    // columns leave the values empty instead of throwing, and a
                                    // DBNull cell also becomes empty.
                                    if (dr.Table.Columns.IndexOf(Messages.ColumnFolderTraversal()) != -1)
                                    {folderTraversal = System.DBNull.Value.Equals(dr[Messages.ColumnFolderTraversal()]) ? "" : dr[Messages.ColumnFolderTraversal()].ToString();}
                                    if (dr.Table.Columns.IndexOf(Messages.ColumnSuperUserPermission()) != -1)
                                    {superUserPermission = System.DBNull.Value.Equals(dr[Messages.ColumnSuperUserPermission()]) ? "" : dr[Messages.ColumnSuperUserPermission()].ToString();}
                                    if (dr.Table.Columns.IndexOf(Messages.ColumnSuperReaderPermission()) != -1)
                                    {superReaderPermission = System.DBNull.Value.Equals(dr[Messages.ColumnSuperReaderPermission()]) ? "" : dr[Messages.ColumnSuperReaderPermission()].ToString();}
                                }

                                // A source that is an existing file counts as one file with its
                                // own size. Folders are measured by the traversal branches below.
                                // A source that is neither leaves every count at zero, yet a
                                // metadata row is still written for it.
                                if (FileHelper.FileExists(sourcepath))  //is file
                                {
                                    // System files are skipped with continue. This leaves the
                                    // metadata sheet and the totals untouched; progress is reported
                                    // and the counter advanced here, as continue bypasses the
                                    // progress step at the bottom of the loop.
                                    if (FileHelper.IsSystemFile(sourcepath)){ReportProgress(Messages.CalculatingStatus(), counter, UIUpdateState.Calculation); counter++; continue;}
                                    // totalFiles becomes 1, and totalFilesLength is the file's
                                    // size passed through BytesToKilobytes.
                                    totalFiles++;
                                    totalFilesLength = BytesToKilobytes(FileHelper.GetFileSize(sourcepath));
                                    // Unlike the folder case, which checks for the FileSystem task
                                    // type, this progress entry is written for every task type.
                                    WriteProgressEntry(counter, sourcepath, destpath, totalFiles, totalFolders, totalFilesLength);
                                }
                                else if (FileSystemHelper.DirectoryExists(sourcepath)) //is Folder
                                {
                                    DirectoryInfo dirinfo = null;
                                    try
                                    {
                                        // Long paths get no DirectoryInfo. dirinfo then stays
                                        // null, and each traversal branch falls back to the
                                        // FileHelper and FileSystemHelper listings, which report
                                        // the total length through an out parameter.
                                        if (!FileSystemHelper.IsLongPath(sourcepath)) { dirinfo = new DirectoryInfo(sourcepath); }
                                    }
                                    catch (Exception exdir)
                                    {
                                        // Construction errors are logged by exception type, with
                                        // counter as the row number. dirinfo stays null, so the
                                        // folder is still measured through the fallback listings
                                        // rather than dropped.
                                        if (exdir is UnauthorizedAccessException) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.SourceAccessDenied(), counter, exdir.Message); }
                                        else if (exdir is SecurityException) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.SourceSecurityError(), counter, exdir.Message); }
                                        else if (exdir is PathTooLongException) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.SourcePathTooLong(), counter, exdir.Message); }
                                        else { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.SourceReadError(), counter, exdir.Message); }
                                    }
                                    // System folders are skipped like system files, with no
                                    // metadata row.
                                    if (FileSystemHelper.IsSystemDirectory(sourcepath)){ReportProgress(Messages.CalculatingStatus(), counter, UIUpdateState.Calculation); counter++; continue;}
                                    // When the source inherits permissions, the source folder
                                    // itself counts as one folder before its subfolders are added.
                                    // The progress entry below takes that one back off, while the
                                    // metadata row keeps it.
                                    if (IsInheritsPermission_Source){totalFolders++;}
                                    // Each traversal option pairs a DirectoryInfo query with a
                                    // helper fallback. This option counts files and subfolders at
                                    // every depth and filters out items with the System attribute.
                                    // For example, a folder holding 4 files spread over 2
                                    // subfolders, none of them system items, gives totalFiles 4
                                    // and adds 2 to totalFolders.
                                    if (traversal == FolderTraversalOption.AllFilesAndFolders)
                                    {
                                        if (dirinfo != null)
                                        {
                                            try
                                            {
                                                // The file count uses Messages.AllFilesPattern(),
                                                // while the size sum below uses
                                                // Messages.FileSearchPattern() over a new
                                                // DirectoryInfo. Count and size therefore come from
                                                // separate scans with separate patterns.
                                                FileInfo[] Files = dirinfo.GetFiles(Messages.AllFilesPattern(), SearchOption.AllDirectories).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).ToArray();
                                                DirectoryInfo[] directories = dirinfo.GetDirectories(Messages.AllFilesPattern(), SearchOption.AllDirectories).Where(directory => (directory.Attributes & FileAttributes.System) != FileAttributes.System && directory.Parent != null).ToArray();
                                                // totalFiles is replaced rather than added to, while
                                                // totalFolders is added to the 1 that may already
                                                // have been set for an inheriting source.
                                                totalFiles = Files.Length;
                                                totalFolders = totalFolders + directories.Length;
                                                totalFilesLength = BytesToKilobytes((new DirectoryInfo(sourcepath).EnumerateFiles(Messages.FileSearchPattern(), SearchOption.AllDirectories).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System).Sum(file => file.Length)));
                                            }
                                            catch (Exception ex)
                                            {
                                                // Access, security and path-length errors switch to
                                                // the helper listings. Any other error is only
                                                // logged, and whatever was assigned before the
                                                // failing query stays as the row's figures.
                                                if (ex is UnauthorizedAccessException || ex is SecurityException || ex is PathTooLongException)
                                                {
                                                    // FileHelper.ListFiles returns the file list and
                                                    // writes the files' combined size to folderLength.
                                                    // FileSystemHelper.ListFiles supplies the folders to
                                                    // count.
                                                    long folderLength = 0; List<string> files = FileHelper.ListFiles(sourcepath, SearchOption.AllDirectories, out folderLength); List<string> folders = FileSystemHelper.ListFiles(sourcepath, SearchOption.AllDirectories);
                                                    totalFolders = totalFolders + folders.Count();
                                                    totalFiles = files.Count();
                                                    totalFilesLength = BytesToKilobytes(folderLength);
                                                }
                                                else { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.AllItemsCountError(), counter, ex.Message);}
                                            }
                                        }
                                        else
                                        {
                                            // With no DirectoryInfo, because the path is long or
                                            // construction failed, the helper listings measure the
                                            // folder directly.
                                            long TotalLength = 0; List<string> files = FileHelper.ListFiles(sourcepath, SearchOption.AllDirectories, out TotalLength); List<string> Folders = FileSystemHelper.ListFiles(sourcepath, SearchOption.AllDirectories);
                                            totalFolders = totalFolders + Folders.Count();
                                            totalFiles = files.Count();
                                            totalFilesLength = BytesToKilobytes(TotalLength);
                                        }
                                    }
                                    else if (traversal == FolderTraversalOption.FilesOnly)
                                    {
                                        if (dirinfo != null)
                                        {
                                            try
                                            {
                                                FileInfo[] Files = dirinfo.GetFiles(Messages.AllFilesPattern(), SearchOption.AllDirectories).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).ToArray();
                                                totalFiles = Files.Length;
                                                totalFilesLength = BytesToKilobytes((new DirectoryInfo(sourcepath).EnumerateFiles(Messages.FileSearchPattern(), SearchOption.AllDirectories).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).Sum(file => file.Length)));
                                            }
                                            catch (Exception ex)
                                            {
                                                if (ex is UnauthorizedAccessException || ex is SecurityException || ex is PathTooLongException)
                                                {
                                                    long folderLength = 0; List<string> files = FileHelper.ListFiles(sourcepath, SearchOption.AllDirectories, out folderLength);
                                                    totalFiles = files.Count();
                                                    totalFilesLength = BytesToKilobytes(folderLength);
                                                }
                                                else { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.FilesCountError(), counter, ex.Message);}
                                            }
                                        }
                                        else
                                        {
                                            long folderLength = 0; List<string> files = FileHelper.ListFiles(sourcepath, SearchOption.AllDirectories, out folderLength);
                                            totalFiles = files.Count();
                                            totalFilesLength = BytesToKilobytes(folderLength);
                                        }
                                    }
                                    else if (traversal == FolderTraversalOption.FoldersOnly)
                                    {
                                        if (dirinfo != null)
                                        {
                                            try { DirectoryInfo[] directories = dirinfo.GetDirectories(Messages.AllFilesPattern(), SearchOption.AllDirectories).Where(directory => (directory.Attributes & FileAttributes.System) != FileAttributes.System && directory.Parent != null).ToArray(); totalFolders = totalFolders + directories.Length; }
                                            catch (Exception ex) { if (ex is UnauthorizedAccessException || ex is SecurityException || ex is PathTooLongException) { List<string> Folders = FileSystemHelper.ListFiles(sourcepath, SearchOption.AllDirectories); totalFolders = totalFolders + Folders.Count; } else {ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.FoldersCountError(), counter, ex.Message); } }
                                        }
                                        else
                                        {
                                            List<string> Folders = FileSystemHelper.ListFiles(sourcepath, SearchOption.AllDirectories);
                                            totalFolders = totalFolders + Folders.Count;
                                        }
                                    }
                                    else if (traversal == FolderTraversalOption.TopLevelFilesOnly)
                                    {
                                        if (dirinfo != null)
                                        {
                                            try
                                            {
                                                FileInfo[] files = dirinfo.GetFiles(Messages.AllFilesPattern(), SearchOption.TopDirectoryOnly).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).ToArray();
                                                totalFiles = files.Length;
                                                totalFilesLength = BytesToKilobytes((new DirectoryInfo(sourcepath).EnumerateFiles(Messages.FileSearchPattern(), SearchOption.TopDirectoryOnly).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).Sum(file => file.Length)));
                                            }
                                            catch (Exception ex)
                                            {
                                                if (ex is UnauthorizedAccessException || ex is SecurityException || ex is PathTooLongException)
                                                {
                                                    long folderLength = 0; List<string> Files = FileHelper.ListFiles(sourcepath, SearchOption.TopDirectoryOnly, out folderLength);
                                                    totalFiles = Files.Count();
                                                    totalFilesLength = BytesToKilobytes(folderLength);
                                                }
                                                else { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.TopLevelFilesCountError(), counter, ex.Message);}
                                            }
                                        }
                                        else
                                        {
                                            long folderLength = 0; List<string> files = FileHelper.ListFiles(sourcepath, SearchOption.TopDirectoryOnly, out folderLength);
                                            totalFiles = files.Count();
                                            totalFilesLength = BytesToKilobytes(folderLength);
                                        }
                                    }

                                    // The FileSystem task type writes no progress entry for
                                    // folders. For an inheriting source the entry gets
                                    // totalFolders - 1: with 3 subfolders, totalFolders is 1 + 3 =
                                    // 4, the entry shows 3, and the metadata row below keeps 4.
                                    if (TaskType != Messages.TaskFileSystem())
                                    {
                                        if (IsInheritsPermission_Source)
                                        {WriteProgressEntry(counter, sourcepath, destpath, totalFiles, totalFolders - 1, totalFilesLength);}
                                        else
                                        {WriteProgressEntry(counter, sourcepath, destpath, totalFiles, totalFolders, totalFilesLength);}
                                    }
                                }
                                // When overwriting, the stored totals are subtracted so that only
                                // the difference is written and accumulated: 10 files now against
                                // 7 stored gives 3. The result can be negative, and the stored
                                // figures are zero when they could not be read.
                                if (OverwriteExisting)
                                {
                                    totalFiles = totalFiles - TotalFiles;
                                    totalFolders = totalFolders - TotalFolders;
                                    totalFilesLength = totalFilesLength - TotalFilesLength;
                                }

                                // Writes one metadata row per counted row, numbered with counter.
                                // The running fields and AccumulateTotals receive exactly the same
                                // figures, and AccumulateTotals also gets the destination path.
                                MetadataWriter.WriteRow(counter, sourcepath, destpath, totalFiles, totalFolders, permissionString_Source, permission, totalFilesLength, superUserPermission, folderTraversal, superReaderPermission);
                                sourceTotal += totalFiles;
                                targetTotal += totalFolders;
                                totalBytes += totalFilesLength;
                                AccumulateTotals(destpath, totalFiles, totalFolders, totalFilesLength);
                            }
                        }
                        catch (Exception sourceException) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.RowCalculationError(), counter, sourceException.Message); }
                        // Normal end of a row: progress is reported for counter and counter moves
                        // on. This also happens for rows that wrote nothing.
                        ReportProgress(Messages.CalculatingStatus(), counter, UIUpdateState.Calculation);
                        counter++;
                    }
                    // The workbook opened before the loop is closed once every row has been
                    // handled.
                    if (excelConnectionModule !=null){excelConnectionModule.Close();}
                }
                else
                {
                    // counterlocal is the 1-based position of the current entry among the files
                    // found. It moves independently of counter and is the key used for the
                    // validated online data.
                    int counterlocal = 1;
                    // The target path is walked with GetFilesByRecursive, and every file it
                    // returns becomes one row.
                    fileEntries = ImportSettings.GetFilesByRecursive(ImportSettings.TargetOpenXmlDocumentsPath);
                    foreach (string entry in fileEntries)
                    {
                        DataRow row = null;
                        string sourcepath = string.Empty;
                        string destpath = string.Empty;
                        string folderTraversal = string.Empty;
                        string superUserPermission = string.Empty;
                        string superReaderPermission = string.Empty;
                        double totalFiles = 0;
                        double totalFolders = 0;
                        double totalFilesLength = 0;
                        bool IsInheritPermissions = false;
                        int TotalFiles = 0;
                        int TotalFolders = 0;
                        double TotalFilesLength = 0;

                        try
                        {
                            try
                            {
                                if (TaskType == Messages.TaskOnline() || TaskType == Messages.TaskTeamSite())
                                {
                                    // For these task types, only entries whose position is a key
                                    // of the validated online data are processed. Other entries
                                    // are skipped, which advances counterlocal but not counter, so
                                    // counter keeps numbering only the processed rows.
                                    if (ImportSettings.ValidatedImportOnlineData.ContainsKey(counterlocal))
                                    {
                                        // CreateRecordRow builds the DataRow from the file, using
                                        // the filter built from TargetTableName.
                                        row = CreateRecordRow(entry, fileFilter);
                                    }
                                    else
                                    {
                                        counterlocal++;
                                        continue;
                                    }
                                }
                                else
                                {
                                    row = CreateRecordRow(entry, fileFilter);
                                }
                                // Overwrite handling matches the Excel loop, except that the
                                // validated online data is looked up by counterlocal as a key
                                // rather than by position. That lookup was already confirmed to
                                // exist above.
                                if (OverwriteExisting)
                                {
                                    if (TaskType == Messages.TaskOffice365() || TaskType == Messages.TaskOnline() || TaskType == Messages.TaskOneDrive() || TaskType == Messages.TaskTeamSite())
                                    {
                                        try
                                        {
                                            if (TaskType == Messages.TaskOffice365() || TaskType == Messages.TaskOneDrive())
                                            {
                                                IsInheritPermissions = string.IsNullOrEmpty(row[Messages.ColumnIsInherit()].ToString()) || bool.Parse(row[Messages.ColumnIsInherit()].ToString());
                                                TotalFiles = int.Parse(row[Messages.ColumnTotalFiles()].ToString());
                                                TotalFolders = int.Parse(row[Messages.ColumnTotalFolders()].ToString());
                                                TotalFilesLength = double.Parse(row[Messages.ColumnTotalFileLength()].ToString());
                                            }
                                            else if (TaskType == Messages.TaskOnline() || TaskType == Messages.TaskTeamSite())
                                            {
                                                string[] jsonData = ImportSettings.ValidatedImportOnlineData[counterlocal];
                                                if (jsonData != null && jsonData.Count() == 4)
                                                {
                                                    bool.TryParse(jsonData[0], out IsInheritPermissions);
                                                    int.TryParse(jsonData[1], out TotalFiles);
                                                    int.TryParse(jsonData[2], out TotalFolders);
                                                    double.TryParse(jsonData[3], out TotalFilesLength);
                                                    // counter is set to counterlocal, so after skipped
                                                    // entries the row number written to the metadata
                                                    // matches the file's position again.
                                                    counter = counterlocal;
                                                }
                                            }
                                            // Broken inheritance skips the row. Both counters
                                            // advance here because continue leaves the loop body,
                                            // and the finally block only clears row.
                                            if (!IsInheritPermissions)
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.InheritanceBrokenPrefix() + counter + Messages.InheritanceBrokenSuffix());
                                                ReportProgress(Messages.CalculatingStatus(), counter, UIUpdateState.Calculation);
                                                counter++;
                                                counterlocal++;
                                                continue;
                                            }
                                        }
                                        catch (Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.InheritanceReadError(), counterlocal, ex.Message); }
                                    }
                                }
                                // The same stop as in the Excel loop: it logs counter and returns
                                // from the whole method.
                                if (!CanImportFiles)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.ImportNotAllowed(), counter);
                                    return;
                                }
                                sourcepath = row[Messages.ColumnSource()].ToString();
                                string targetPath = row[Messages.ColumnDestination()].ToString().Trim();
                                destpath = DecodeUriValue(targetPath.TrimEnd('/'));
                                if (TaskType == Messages.TaskTermStore() || TaskType == Messages.TaskOnline() || TaskType == Messages.TaskManagedMetadata() || TaskType == Messages.TaskTeamSite())
                                {
                                    string parsedSource = string.Empty;
                                    traversal = ParseTraversalOption(sourcepath, ref parsedSource);
                                    sourcepath = parsedSource;
                                }
                                if (!string.IsNullOrEmpty(sourcepath) && !string.IsNullOrEmpty(destpath))
                                {
                                    // In this loop the permission columns are read inside their
                                    // own try. A failure is logged with PermissionReadError, and
                                    // the row is still counted with whatever permission values
                                    // were already in place.
                                    try
                                    {
                                        if (TaskType == Messages.TaskTemplateToSite() || TaskType == Messages.TaskOffice365() || TaskType == Messages.TaskUserProfile() || TaskType == Messages.TaskOneDrive())
                                        {
                                            permissionString_Source = System.DBNull.Value.Equals(row[Messages.ColumnPermission()]) ? Messages.PermissionNone() : row[Messages.ColumnPermission()].ToString();
                                            IsInheritsPermission_Source = System.DBNull.Value.Equals(row[Messages.ColumnPermission()]) ? false : string.Equals(row[Messages.ColumnPermission()].ToString(), Messages.PermissionInherit(), StringComparison.InvariantCultureIgnoreCase);
                                            permission = System.DBNull.Value.Equals(row[Messages.ColumnMappedPermission()]) ? "" : row[Messages.ColumnMappedPermission()].ToString();
                                            traversal = ParseTraversalOption(permission);
                                        }
                                        else if (TaskType == Messages.TaskTermStore() || TaskType == Messages.TaskOnline() || TaskType == Messages.TaskManagedMetadata() || TaskType == Messages.TaskTeamSite())
                                        {
                                            if (row.Table.Columns.IndexOf(Messages.ColumnFolderTraversal()) != -1)
                                            {folderTraversal = System.DBNull.Value.Equals(row[Messages.ColumnFolderTraversal()]) ? "" : row[Messages.ColumnFolderTraversal()].ToString();}
                                            if (row.Table.Columns.IndexOf(Messages.ColumnSuperUserPermission()) != -1)
                                            { superUserPermission = System.DBNull.Value.Equals(row[Messages.ColumnSuperUserPermission()]) ? "" : row[Messages.ColumnSuperUserPermission()].ToString(); }
                                            if (row.Table.Columns.IndexOf(Messages.ColumnSuperReaderPermission()) != -1)
                                            { superReaderPermission = System.DBNull.Value.Equals(row[Messages.ColumnSuperReaderPermission()]) ? "" : row[Messages.ColumnSuperReaderPermission()].ToString(); }
                                        }
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.PermissionReadError(), counter, ex.Message);
                                    }

                                    // Errors while measuring the source are caught here and
                                    // logged. The metadata row below is then still written with
                                    // the counts reached so far, whereas in the Excel loop such an
                                    // error drops the row.
                                    try
                                    {
                                        #region File Execution
                                        // A source that is an existing file counts as one file
                                        // with its own size. A source that is neither a file nor a
                                        // folder still reaches WriteRow with zero counts.
                                        if (FileHelper.FileExists(sourcepath))
                                        {
                                            // A system file is skipped with continue. The finally
                                            // block still runs; progress is reported and both
                                            // counters are advanced here, so the next file is
                                            // checked with its own position.
                                            if (FileHelper.IsSystemFile(sourcepath)) { ReportProgress(Messages.CalculatingStatus(), counter, UIUpdateState.Calculation); counter++; counterlocal++; continue; }
                                            totalFiles++;
                                            totalFilesLength = BytesToKilobytes(FileHelper.GetFileSize(sourcepath));
                                            // In this loop the FileSystem task type gets no
                                            // progress entry for files either.
                                            if (TaskType != Messages.TaskFileSystem())
                                            {
                                                WriteProgressEntry(counter, sourcepath, destpath, totalFiles, totalFolders, totalFilesLength);
                                            }
                                        }
                                        #endregion
                                        #region Folder Execution
                                        else if (FileSystemHelper.DirectoryExists(sourcepath))
                                        {
                                            DirectoryInfo dirinfo = null;

                                            try
                                            {
                                                if (!FileSystemHelper.IsLongPath(sourcepath)) { dirinfo = new DirectoryInfo(sourcepath); }
                                            }
                                            catch (Exception exdir)
                                            {
                                                // Construction errors are logged by kind, with the
                                                // row's counter. dirinfo stays null, and the
                                                // fallback listings below measure the folder.
                                                if (exdir is PathTooLongException)
                                                {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.PathTooLong(), counter, exdir.Message);
                                                }
                                                else if (exdir is SecurityException || exdir is UnauthorizedAccessException)
                                                { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.SourcePath(), Messages.NoAccess(), counter, exdir.Message); }
                                                else
                                                {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.SourcePath(), counter, exdir.Message);
                                                }
                                            }
                                            if (FileSystemHelper.IsSystemDirectory(sourcepath)) { ReportProgress(Messages.CalculatingStatus(), counter, UIUpdateState.Calculation); counter++; counterlocal++; continue; }
                                            // As in the Excel loop, an inheriting source starts
                                            // totalFolders at 1 for the folder itself.
                                            if (IsInheritsPermission_Source) { totalFolders++; }
                                            // The traversal branches mirror those of the Excel
                                            // loop: a DirectoryInfo query that filters out
                                            // System-attributed items, with helper listings for
                                            // long paths and for access, security or path-length
                                            // errors.
                                            if (traversal == FolderTraversalOption.AllFilesAndFolders)
                                            {
                                                if (dirinfo != null)
                                                {
                                                    try
                                                    {
                                                        FileInfo[] Files = dirinfo.GetFiles(Messages.AllFilesPattern(), SearchOption.AllDirectories).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).ToArray();
                                                        DirectoryInfo[] directories = dirinfo.GetDirectories(Messages.AllFilesPattern(), SearchOption.AllDirectories).Where(directory => (directory.Attributes & FileAttributes.System) != FileAttributes.System && directory.Parent != null).ToArray();
                                                        totalFiles = Files.Length;
                                                        totalFolders = totalFolders + directories.Length;
                                                        // Here the size scan also drops files with no
                                                        // Directory, matching the filter used for the count.
                                                        totalFilesLength = BytesToKilobytes((new DirectoryInfo(sourcepath).EnumerateFiles(Messages.FileSearchPattern(), SearchOption.AllDirectories).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).Sum(file => file.Length)));
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        if (ex is UnauthorizedAccessException || ex is SecurityException || ex is PathTooLongException)
                                                        {
                                                            long folderLength = 0; List<string> files = FileHelper.ListFiles(sourcepath, SearchOption.AllDirectories, out folderLength); List<string> folders = FileSystemHelper.ListFiles(sourcepath, SearchOption.AllDirectories);
                                                            totalFolders = totalFolders + folders.Count();
                                                            totalFiles = files.Count();
                                                            totalFilesLength = BytesToKilobytes(folderLength);
                                                        }
                                                        else
                                                        {
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.AllItemsLengthError(), counter, ex.Message);
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    long TotalLength = 0; List<string> files = FileHelper.ListFiles(sourcepath, SearchOption.AllDirectories, out TotalLength); List<string> Folders = FileSystemHelper.ListFiles(sourcepath, SearchOption.AllDirectories);
                                                    totalFolders = totalFolders + Folders.Count();
                                                    totalFiles = files.Count();
                                                    totalFilesLength = BytesToKilobytes(TotalLength);
                                                }
                                            }
                                            else if (traversal == FolderTraversalOption.FilesOnly)
                                            {
                                                if (dirinfo != null)
                                                {
                                                    try
                                                    {
                                                        FileInfo[] Files = dirinfo.GetFiles(Messages.AllFilesPattern(), SearchOption.AllDirectories)
                                                            .Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null)
                                                            .ToArray();
                                                        totalFiles = Files.Length;
                                                        totalFilesLength = BytesToKilobytes((new DirectoryInfo(sourcepath).EnumerateFiles(Messages.FileSearchPattern(), SearchOption.AllDirectories).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).Sum(file => file.Length)));
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        if (ex is UnauthorizedAccessException || ex is SecurityException || ex is PathTooLongException)
                                                        {
                                                            long folderLength = 0; List<string> files = FileHelper.ListFiles(sourcepath, SearchOption.AllDirectories, out folderLength);
                                                            totalFiles = files.Count();
                                                            totalFilesLength = BytesToKilobytes(folderLength);
                                                        }
                                                        else
                                                        {
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.FilesLengthError(), counter, ex.Message);
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    long folderLength = 0; List<string> files = FileHelper.ListFiles(sourcepath, SearchOption.AllDirectories, out folderLength);
                                                    totalFiles = files.Count();
                                                    totalFilesLength = BytesToKilobytes(folderLength);
                                                }
                                            }
                                            else if (traversal == FolderTraversalOption.FoldersOnly)
                                            {
                                                if (dirinfo != null)
                                                {
                                                    try
                                                    {
                                                        DirectoryInfo[] directories = dirinfo.GetDirectories(Messages.AllFilesPattern(), SearchOption.AllDirectories)
                                                            .Where(directory => (directory.Attributes & FileAttributes.System) != FileAttributes.System && directory.Parent != null)
                                                            .ToArray();
                                                        totalFolders = totalFolders + directories.Length;
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        if (ex is UnauthorizedAccessException || ex is SecurityException || ex is PathTooLongException)
                                                        {
                                                            List<string> Folders = FileSystemHelper.ListFiles(sourcepath, SearchOption.AllDirectories);
                                                            totalFolders = totalFolders + Folders.Count;
                                                        }
                                                        else
                                                        {
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.FoldersLengthError(), counter, ex.Message);
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    List<string> Folders = FileSystemHelper.ListFiles(sourcepath, SearchOption.AllDirectories);
                                                    totalFolders = totalFolders + Folders.Count;
                                                }
                                            }
                                            else if (traversal == FolderTraversalOption.TopLevelFilesOnly)
                                            {
                                                if (dirinfo != null)
                                                {
                                                    try
                                                    {
                                                        FileInfo[] files = dirinfo.GetFiles(Messages.AllFilesPattern(), SearchOption.TopDirectoryOnly)
                                                            .Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null)
                                                            .ToArray();
                                                        totalFiles = files.Length;
                                                        totalFilesLength = BytesToKilobytes((new DirectoryInfo(sourcepath).EnumerateFiles(Messages.FileSearchPattern(), SearchOption.TopDirectoryOnly).Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).Sum(file => file.Length)));
                                                    }
                                                    catch (Exception ex)
                                                    {
                                                        if (ex is UnauthorizedAccessException || ex is SecurityException || ex is PathTooLongException)
                                                        {
                                                            long folderLength = 0; List<string> Files = FileHelper.ListFiles(sourcepath, SearchOption.TopDirectoryOnly, out folderLength);
                                                            totalFiles = Files.Count();
                                                            totalFilesLength = BytesToKilobytes(folderLength);
                                                        }
                                                        else
                                                        {
                                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.TopLevelFilesLengthError(), counter, ex.Message);
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    long folderLength = 0; List<string> files = FileHelper.ListFiles(sourcepath, SearchOption.TopDirectoryOnly, out folderLength);
                                                    totalFiles = files.Count();
                                                    totalFilesLength = BytesToKilobytes(folderLength);
                                                }
                                            }

                                            // Same progress rule as in the Excel loop: an
                                            // inheriting source reports one folder fewer in the
                                            // progress entry than in the metadata row.
                                            if (TaskType != Messages.TaskFileSystem())
                                            {
                                                if (IsInheritsPermission_Source)
                                                {WriteProgressEntry(counter, sourcepath, destpath, totalFiles, totalFolders - 1, totalFilesLength);}
                                                else
                                                {WriteProgressEntry(counter, sourcepath, destpath, totalFiles, totalFolders, totalFilesLength);}
                                            }
                                        }
                                        #endregion
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.StatisticsError(), counter, ex.Message);
                                    }
                                    // The stored totals are subtracted only when overwriting; they
                                    // are zero when nothing was read.
                                    if (OverwriteExisting)
                                    {
                                        totalFiles = totalFiles - TotalFiles;
                                        totalFolders = totalFolders - TotalFolders;
                                        totalFilesLength = totalFilesLength - TotalFilesLength;
                                    }

                                    MetadataWriter.WriteRow(counter, sourcepath, destpath, totalFiles, totalFolders, permissionString_Source, permission, totalFilesLength, superUserPermission, folderTraversal, superReaderPermission);
                                    sourceTotal += totalFiles;
                                    targetTotal += totalFolders;
                                    totalBytes += totalFilesLength;
                                    // For the UserProfile task type, each counted row with a
                                    // non-empty group column adds one to that group's entry in
                                    // groupCounts, which is created on first use. With groups A, A
                                    // and B, the dictionary ends as A=2 and B=1, and ParentFolder
                                    // holds A and B.
                                    if (TaskType == Messages.TaskUserProfile() && !System.DBNull.Value.Equals(row[Messages.ColumnGroup()]))
                                    {
                                        if (groupCounts == null)
                                        {
                                            groupCounts = new Dictionary<string, int>();
                                        }
                                        if (!string.IsNullOrEmpty(row[Messages.ColumnGroup()].ToString()))
                                        {
                                            // The group name has the characters from
                                            // GroupNameTrimChars trimmed off its end, so names
                                            // that differ only by those trailing characters share
                                            // one count.
                                            string groupName = row[Messages.ColumnGroup()].ToString().TrimEnd(Messages.GroupNameTrimChars().ToCharArray());
                                            int groupCount = 0;
                                            if (groupCounts.TryGetValue(groupName, out groupCount))
                                            {
                                                groupCounts[groupName] = groupCount + 1;
                                            }
                                            else
                                            {
                                                groupCounts.Add(groupName, groupCount + 1);
                                            }
                                            // ParentFolder gains each trimmed group name once; the
                                            // Where check scans the list for an equal name first.
                                            if (ParentFolder.Where(name => name == row[Messages.ColumnGroup()].ToString().TrimEnd(Messages.GroupNameTrimChars().ToCharArray())).Count() == 0)
                                            {
                                                ParentFolder.Add(row[Messages.ColumnGroup()].ToString().TrimEnd(Messages.GroupNameTrimChars().ToCharArray()));
                                            }
                                        }
                                    }
                                    // throughputRate is reset to the number of distinct group
                                    // names after each counted row, for every task type. It is 0
                                    // when no group has been recorded.
                                    throughputRate = ParentFolder.Count();
                                    // AccumulateTotals receives the same figures that were written
                                    // in the metadata row.
                                    AccumulateTotals(destpath, totalFiles, totalFolders, totalFilesLength);
                                }
                            }
                            catch (Exception xlsEx)
                            {
                                // Errors not caught by the inner blocks, such as a failing
                                // CreateRecordRow or a missing column, are logged here, and the
                                // row writes no metadata. The finally block and the progress step
                                // below still run.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), Messages.RowCalculationError(), counter, xlsEx.Message);
                            }
                        }
                        finally
                        {
                            // The finally block runs on every exit from the try, including each
                            // continue, and clears row before the next entry is read.
                            row = null;
                        }
                        // Progress is reported and both counters advance here for files that reach
                        // this point. Files skipped for system attributes or broken inheritance
                        // advance them before they leave the loop body; files skipped for missing
                        // keys advance only counterlocal.
                        ReportProgress(Messages.CalculatingStatus(), counter, UIUpdateState.Calculation);
                        counter++;
                        counterlocal++;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.LogCategory(), Messages.LogErrorName(), ex.Message);
            }
        }
    }
}
