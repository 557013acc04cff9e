/*
 * Moves the files and folders listed by an OLE DB reader into a destination tree, then removes
 * source folders left empty. ProcessReader reads each row, maps its source path onto idxBotSPath
 * by swapping out the parent prefix that GetParentPath computes, and calls MoveCurrentItem as the
 * configured move option allows. MoveCurrentItem moves files but only recreates folders, and it
 * records each handled source folder through AddPathRow. That table must exist first
 * (CreateResultTable), and DeleteEmptyDirectories later walks it. The ShouldMoveItem overloads
 * decide inclusion from a filter list and a database count, and leave the matched row in drFilter
 * for RowId and RowSize.
 */
using System;
using System.Collections.Specialized;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Runtime.InteropServices;
using Logging;
using DocKITListManagement = Pelvera.Dockit.Importing.DocKITListManagement12;
using ImportTaskParam = Resources.ImportTaskParam;
using ResourceStrings = Resources.ResourceStrings;
namespace DocumentImport
{
    public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    {
        /// <summary>
        /// Reads columns by position: 1 is the parent id, 2 the source path, 6 an integer count
        /// kept in idxPC, and 7 a text value kept in idxPerm. A row that fails to parse or process
        /// is logged and skipped, and the loop goes on with the next row. The reader is disposed in
        /// the finally block, so callers must not use it after this returns.
        /// </summary>
        private void ProcessReader(OleDbDataReader dataReader)
        {
            int parentId = 0;
            int prevParentId = 0;
            try
            {
                // IsStopped is checked before each Read, so a stop request takes effect between
                // rows and the current row always finishes.
                while (!IsStopped && dataReader.Read())
                {
                    try
                    {
                        idxCSV = dataReader.GetValue(2).ToString();
                        // int.Parse throws on empty or non-numeric text; the inner catch then
                        // skips the row before idxCount is incremented.
                        idxPC = int.Parse(dataReader.GetValue(6).ToString());
                        idxPerm = dataReader.GetValue(7).ToString();
                        parentId = int.Parse(dataReader.GetValue(1).ToString());
                        idxCount++;
                        // The first row needs its own check because parentId may equal the
                        // starting prevParentId of 0, in which case the change test below would
                        // not fire.
                        if (idxCount == 1)
                        {
                            idxRPath = GetParentPath(idxCSV);
                        }
                        // The parent prefix is recomputed from the first row of each new parent id
                        // and reused for the rest of that group, so rows of one parent must arrive
                        // together for the mapping to hold.
                        if (prevParentId != parentId)
                        {
                            prevParentId = parentId;
                            idxRPath = GetParentPath(idxCSV);
                        }
                        // string.Replace throws on an empty old value, so the mapping runs only
                        // when a prefix was found.
                        if (!string.IsNullOrEmpty(idxRPath))
                        {
                            // Example: with idxRPath "C:\Src\" and idxBotSPath "D:\Dst\", the
                            // source "C:\Src\A\b.txt" maps to "D:\Dst\A\b.txt".
                            idxTPath = idxCSV.Replace(idxRPath, idxBotSPath);
                        }

                        endTime = DateTime.Now;
                        curSourcePath = idxCSV;
                        currentPath = idxTPath;
                        // Under this option a row is moved only when idxPC is positive and idxPerm
                        // is empty; any other row is counted and logged as not moved, with no file
                        // system change.
                        if (AppConfig2.TaskParam.MoveOption == ImportTaskParam.MoveOptions.MoveFilesNoWarnings)
                        {
                            if (idxPC > 0 && idxPerm == "")
                            {
                                MoveCurrentItem();
                                continue;
                            }
                            else
                            {
                                idxProcessed++;
                                curFPerm = "";
                                curFResult = ResourceStrings.NotMovedResult();
                                RecordElapsedTime();
                                WriteSummaryLogEntry();
                                continue;
                            }
                        }
                        else if (AppConfig2.TaskParam.MoveOption == ImportTaskParam.MoveOptions.MoveFilesIncludeWarnings)
                        {
                            // Under this option any row with a positive idxPC is moved whatever
                            // idxPerm holds; the rest fall through to the not-moved entry below.
                            if (idxPC > 0)
                            {
                                if (idxPerm == "" || idxPerm != "")
                                {
                                    MoveCurrentItem();
                                    continue;
                                }
                            }

                            idxProcessed++;
                            curFPerm = "";
                            curFResult = ResourceStrings.NotMovedResult();
                            RecordElapsedTime();
                            WriteSummaryLogEntry();
                            continue;
                        }
                        else if (AppConfig2.TaskParam.MoveOption == ImportTaskParam.MoveOptions.MoveAllFiles)
                        {
                            // This option moves every row without looking at idxPC or idxPerm. A
                            // MoveOption that matches none of the three branches leaves the row
                            // unmoved and writes no summary entry for it.
                            MoveCurrentItem();
                            continue;
                        }
                    }
                    catch (Exception ex)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ProcessReaderContext(),
                            ex.Message);
                    }
                }
            }
            catch (Exception KJ8ymZ)
            {
                // Reached only for errors outside the per-row handler, such as a failing Read; the
                // loop then ends and the reader is still disposed.
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ProcessReaderContext(),
                    KJ8ymZ.Message);
            }
            finally
            {
                dataReader.Dispose();
            }
        }
        /// <summary>
        /// Returns the path with its last segment removed, keeping the trailing separator. Example:
        /// "C:\Data\Reports\q1.xlsx" has Name "q1.xlsx" of length 7, so Substring(0, 23 - 7) gives
        /// "C:\Data\Reports\". On any exception, such as a null path, it logs and returns "", which
        /// makes ProcessReader skip the prefix swap.
        /// </summary>
        private string GetParentPath(string fPath)
        {
            string dSlash = string.Empty;
            int fPathLen;
            DirectoryInfo dirInfo = null;
            System.IO.FileInfo fileInfo = null;
            try
            {
                fPathLen = fPath.Length;
                dSlash = string.Empty;
                // A path that exists as a folder is cut by its folder name, the same way a file is
                // cut by its file name below.
                if (Directory.Exists(fPath))
                {
                    dirInfo = new DirectoryInfo(fPath);
                    string folderName = dirInfo.Name.ToString();
                    int folderLen = folderName.Length;
                    dSlash = fPath.Substring(0, fPathLen - folderLen);
                }
                else if (File.Exists(fPath))
                {
                    fileInfo = new System.IO.FileInfo(fPath);
                    string fileName = fileInfo.Name.ToString();
                    int fileLen = fileName.Length;
                    dSlash = fPath.Substring(0, fPathLen - fileLen);
                }
                else if (!Directory.Exists(fPath))
                {
                    dirInfo = new DirectoryInfo(fPath);
                    string folderName = dirInfo.Name.ToString();
                    int folderLen = folderName.Length;
                    dSlash = fPath.Substring(0, fPathLen - folderLen);
                }
                else if (!File.Exists(fPath))
                {
                    fileInfo = new System.IO.FileInfo(fPath);
                    string fileName = fileInfo.Name.ToString();
                    int fileLen = fileName.Length;
                    dSlash = fPath.Substring(0, fPathLen - fileLen);
                }
                return dSlash;
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.GetParentPathContext(),
                    ex.Message);
                return "";
            }
        }
        /// <summary>
        /// Decides what to do from what idxCSV is on disk. A folder gets a matching destination
        /// folder created, but its contents are not moved, and its source path is added to the path
        /// table. A file is moved with FileInfo.MoveTo. A missing item is reported as not found.
        /// idxFRes ends as 1 when done, 2 when the destination already existed and -1 on failure.
        /// The finally block writes exactly one summary entry per call.
        /// </summary>
        private void MoveCurrentItem()
        {
            try
            {
                // The destination is derived from idxRPath and idxBotSPath, which ProcessReader
                // must have set for this row.
                idxToPath = idxCSV;
                if (Directory.Exists(idxCSV))
                {
                    idxDestPath = idxToPath.Replace(idxRPath, idxBotSPath);
                    curPStatus = ResourceStrings.MovingStatus();
                    endTime = DateTime.Now;
                    idxFRes = 0;
                    curSourcePath = idxCSV;
                    currentPath = idxDestPath;
                    curFPerm = string.Empty;
                    curFResult = string.Empty;
                    // Elapsed time is recorded here, before the attempt, and again in the finally
                    // block once the outcome is known.
                    RecordElapsedTime();
                    try
                    {
                        // An existing destination folder still counts as processed, and the source
                        // folder is still added to the path table so it remains a candidate for
                        // DeleteEmptyDirectories.
                        if (Directory.Exists(idxDestPath))
                        {
                            idxProcessed++;
                            idxFRes = 2;
                            curFResult = ResourceStrings.FolderExistsResult();
                            AddPathRow(idxCSV);
                            CompletedProgressUnits = idxProcessed;

                        }
                        else
                        {
                            // The count and result are set before CreateDirectory, so if creation
                            // throws, the catch replaces the result with a failure but
                            // idxProcessed stays incremented.
                            idxProcessed++;
                            idxFRes = 1;
                            curFResult = ResourceStrings.FolderCreatedResult();
                            Directory.CreateDirectory(idxDestPath);
                            AddPathRow(idxCSV);
                            CompletedProgressUnits = idxProcessed;
                        }
                    }
                    catch (UnauthorizedAccessException ex)
                    {
                        // These failures leave CompletedProgressUnits unchanged and keep the
                        // exception text out of curFPerm, which gets a fixed resource message
                        // instead.
                        isImplyWarning = false;
                        idxFRes = -1;
                        curFResult = ResourceStrings.FailedResult();
                        curFPerm = ResourceStrings.AccessDeniedFolderMessage();
                        // The HRESULT from Marshal.GetHRForException goes into the log message
                        // next to the destination path and the exception text.
                        int hResult = Marshal.GetHRForException(ex);
                        string errorMessage = string.Format(ResourceStrings.AccessDeniedFolderFormat(), idxDestPath, hResult, ex.Message);
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.MoveLogSource(), ResourceStrings.MoveContext(), errorMessage);
                    }
                    catch (IOException ex)
                    {
                        isImplyWarning = false;
                        idxFRes = -1;
                        curFResult = ResourceStrings.FailedResult();
                        curFPerm = ResourceStrings.IOErrorFolderMessage();
                        int hResult = Marshal.GetHRForException(ex);
                        string errorMessage = string.Format(ResourceStrings.IOErrorFolderFormat(), idxDestPath, hResult, ex.Message);
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.MoveLogSource(), ResourceStrings.MoveContext(), errorMessage);
                    }
                    catch (Exception ex)
                    {
                        idxFRes = -1;
                        curFResult = ResourceStrings.FailedResult();
                        curFPerm = ex.Message;
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.MoveLogSource(), ResourceStrings.MoveContext(),
                            ex.Message);
                    }
                }
                else if (File.Exists(idxCSV))
                {
                    idxFileDestPath = idxToPath.Replace(idxRPath, idxBotSPath);
                    curPStatus = ResourceStrings.MovingStatus();
                    endTime = DateTime.Now;
                    curSourcePath = idxCSV;
                    currentPath = idxFileDestPath;
                    curFPerm = string.Empty;
                    curFResult = string.Empty;
                    RecordElapsedTime();
                    System.IO.FileInfo curFile;
                    try
                    {
                        curFile = new System.IO.FileInfo(idxCSV);
                        // When isBotSPOver is set, an existing destination file is deleted first
                        // so the move can proceed. If the delete fails it is only logged, and the
                        // check below then reports the file as already existing instead of moving
                        // it.
                        if (isBotSPOver && File.Exists(idxFileDestPath))
                        {
                            try
                            {
                                File.Delete(idxFileDestPath);
                            }
                            catch (Exception ex)
                            {
                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.MoveLogSource(), ResourceStrings.MoveContext(), ex.Message);
                            }
                        }
                        // Without that overwrite flag, an existing destination leaves the source
                        // in place with result 2.
                        if (File.Exists(idxFileDestPath))
                        {
                            idxProcessed++;
                            idxFRes = 2;
                            curFResult = ResourceStrings.FileExistsResult();
                            CompletedProgressUnits = idxProcessed;
                        }
                        else
                        {
                            // As with folders, the count is incremented before MoveTo, so a
                            // throwing move still counts as processed while its result becomes a
                            // failure.
                            idxProcessed++;
                            idxFRes = 1;
                            curFResult = ResourceStrings.FileMovedResult();
                            curFile.MoveTo(idxFileDestPath);
                            CompletedProgressUnits = idxProcessed;
                        }
                    }
                    catch (UnauthorizedAccessException ex)
                    {
                        isImplyWarning = false;
                        idxFRes = -1;
                        curFPerm = ex.Message;
                        curFResult = ResourceStrings.FileFailedResult();
                        int hResult = Marshal.GetHRForException(ex);
                        // Unlike the folder messages, the file messages also carry the source path
                        // as a fourth format argument.
                        string errorMessage = string.Format(ResourceStrings.AccessDeniedFileFormat(), idxFileDestPath, hResult, ex.Message, idxCSV);
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.MoveLogSource(), ResourceStrings.MoveContext(), errorMessage);
                    }
                    catch (IOException ex)
                    {
                        isImplyWarning = false;
                        idxFRes = -1;
                        curFPerm = ex.Message;
                        curFResult = ResourceStrings.FileFailedResult();
                        int hResult = Marshal.GetHRForException(ex);
                        string errorMessage = string.Format(ResourceStrings.IOErrorFileFormat(), idxFileDestPath, hResult, ex.Message, idxCSV);
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.MoveLogSource(), ResourceStrings.MoveContext(), errorMessage);
                    }
                    catch (Exception ex)
                    {
                        idxFRes = -1;
                        curFPerm = ex.Message;
                        curFResult = ResourceStrings.FileFailedResult();
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(),
                            ResourceStrings.MoveFileContext(), ex.Message);
                    }
                }
                else
                {
                    // Neither a file nor a folder exists at idxCSV: the item counts as processed
                    // with result -1 and a not-found message, and nothing is touched on disk.
                    idxDestPath = idxToPath.Replace(idxRPath, idxBotSPath);
                    idxProcessed++;
                    endTime = DateTime.Now;
                    curSourcePath = idxCSV;
                    currentPath = idxDestPath;
                    idxFRes = -1;
                    curFPerm = string.Empty;
                    curFResult = ResourceStrings.NotFoundResult();
                    CompletedProgressUnits = idxProcessed;
                }
            }
            catch (Exception ex)
            {
                // Handles errors raised outside the inner try blocks, for example by the Exists
                // checks, and records a generic move failure.
                endTime = DateTime.Now;
                curSourcePath = idxCSV;
                currentPath = idxToPath.Replace(idxRPath, idxBotSPath);
                idxFRes = -1;
                curFPerm = ex.Message;
                curFResult = ResourceStrings.MoveFailedResult();
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.MoveItemContext(),
                    ex.Message);
            }
            finally
            {
                // Runs on every path through the method, so each row handed to MoveCurrentItem
                // produces a summary entry.
                RecordElapsedTime();
                WriteSummaryLogEntry();
            }
        }
        /// <summary>
        /// Builds a one-column table for the folder paths and registers it in importDBRecords under
        /// the resource name that DeleteEmptyDirectories looks up. It must run before AddPathRow,
        /// which writes into idx__dt. The column type is resolved by name through Type.GetType. Any
        /// failure is only logged.
        /// </summary>
        public void CreateResultTable()
        {
            try
            {
                idx__dt = new DataTable(ResourceStrings.PathTableName());
                DataColumn col = new DataColumn(ResourceStrings.PathColumnName());
                col.DataType = System.Type.GetType(ResourceStrings.PathColumnTypeName());
                idx__dt.Columns.Add(col);
                // A second call adds another table under the same name, which the DataSet rejects.
                // idx__dt then refers to the new table, which is not attached to importDBRecords.
                importDBRecords.Tables.Add(idx__dt);
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.CreateTableContext(),
                    ex.Message);
            }
        }
        /// <summary>
        /// Appends one path to idx__dt. If the table was never created, the resulting exception is
        /// logged and the path is not recorded.
        /// </summary>
        public void AddPathRow(string str)
        {
            try
            {
                idxNewRow = idx__dt.NewRow();
                idxNewRow[ResourceStrings.PathColumnName()] = str;
                idx__dt.Rows.Add(idxNewRow);
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.AddRowContext(),
                    ex.Message);
            }
        }
        /// <summary>
        /// Walks the recorded folder paths from last to first. When folders were added parent
        /// before child, each child is handled before its parent, so a parent emptied in the same
        /// pass can also go: with rows [C:\S\A, C:\S\A\B], B is deleted first and A then has no
        /// subfolders. The return value counts folders that held only system files when checked,
        /// not folders actually deleted; idxProcessed counts the deletions.
        /// </summary>
        public int DeleteEmptyDirectories()
        {
            DataRowCollection drCol = null;
            int folderCou = 0;
            try
            {
                drCol = importDBRecords.Tables[ResourceStrings.PathTableName()].Rows;
                if (drCol.Count > 0)
                {
                    row_Cou = drCol.Count - 1;
                    while (row_Cou >= 0)
                    {
                        object[] rowItems = drCol[row_Cou].ItemArray;
                        // HasNonSystemFiles reads ftemp_curDir, so this assignment has to come
                        // before that call.
                        ftemp_curDir = new DirectoryInfo(rowItems[0].ToString());
                        // This check sits outside the inner try. An exception here, such as a
                        // folder that no longer exists, is caught by the outer handler and ends
                        // the walk for all remaining rows.
                        if (HasNonSystemFiles() == false)
                        {
                            try
                            {
                                folderCou++;
                                endTime = DateTime.Now;
                                idxFRes = 0;
                                curPStatus = ResourceStrings.DeletingStatus();
                                curSourcePath = ftemp_curDir.FullName;
                                currentPath = "";
                                curFPerm = string.Empty;
                                curFResult = string.Empty;
                                RecordElapsedTime();
                                // Only system-attributed files can remain at this point, and they
                                // are removed so the folder can become empty.
                                foreach (System.IO.FileInfo fi in ftemp_curDir.GetFiles())
                                {
                                    if ((fi.Attributes & FileAttributes.System) == FileAttributes.System)
                                    {
                                        fi.Delete();
                                    }
                                }
                                // A folder that still has subfolders is left in place with idxFRes
                                // 0, so no summary entry is written for it.
                                if (ftemp_curDir.GetDirectories().Length == 0 && ftemp_curDir.GetFiles().Length == 0)
                                {
                                    idxFRes = 1;
                                    curFResult = ResourceStrings.FolderDeletedResult();
                                    ftemp_curDir.Delete();
                                    idxProcessed++;
                                }
                            }
                            catch (Exception ex)
                            {
                                idxFRes = -1;
                                curFPerm = ex.Message;
                                curFResult = ResourceStrings.DeleteFailedResult();
                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(),
                                    ResourceStrings.DeleteFoldersContext(), ex.Message);
                            }
                            finally
                            {
                                if (idxFRes != 0) //0 will not log, so it's not displayed
                                {
                                    WriteSummaryLogEntry();
                                }
                            }
                        }
                        row_Cou--;
                    }
                }

            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.DeleteFoldersContext(),
                    ex.Message);
            }
            return folderCou;
        }
        /// <summary>
        /// Looks only at files directly inside ftemp_curDir, not in subfolders, and returns true at
        /// the first file without the System attribute. An empty folder returns false.
        /// </summary>
        private bool HasNonSystemFiles()
        {
            foreach (System.IO.FileInfo fi in ftemp_curDir.GetFiles())
            {
                if ((fi.Attributes & FileAttributes.System) != FileAttributes.System)
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Reads the row id from the filter row left by the last ShouldMoveItem call. It yields 0
        /// when there is no such row or the value does not parse.
        /// </summary>
        private int RowId
        {
            get
            {
                int rowId = 0;
                if (drFilter != null)
                {
                    int.TryParse(drFilter[ResourceStrings.RowIdColumn()].ToString(), out rowId);
                }
                return rowId;
            }
        }
        /// <summary>
        /// Works like RowId, for the size column, with 0 as the fallback.
        /// </summary>
        private double RowSize
        {
            get
            {
                double size = 0;
                if (drFilter != null)
                {
                    double.TryParse(drFilter[ResourceStrings.SizeColumn()].ToString(), out size);
                }
                return size;
            }
        }
        /// <summary>
        /// drFilter is cleared first so a stale row from an earlier item never leaks through. When
        /// ignoreFilter is set the method returns true and drFilter stays null. For the primary and
        /// secondary source location types the filter row is keyed by permURL alone; otherwise by
        /// the pair (foundURL, permURL), so FilterList's primary key must have the matching number
        /// of columns for Find.
        /// </summary>
        private bool ShouldMoveItem(BdcFields.RemoteDocument document, string foundURL, string permURL, string fileSize)
        {
            drFilter = null;
            if (ignoreFilter)
            {
                return true;
            }
            if (AppConfig2.GetSourceLocation() == ResourceStrings.PrimaryLocationType() || AppConfig2.GetSourceLocation() == ResourceStrings.SecondaryLocationType())
            {
                // An item unknown to the database passes only when IsExploreFolder is on.
                if (ExistsInDatabase(permURL))
                {
                    DataRowCollection dRC = AppConfig2.ImportRecords.FilterList.Rows;
                    drFilter = dRC.Find(new object[] { permURL });
                    // A row whose include column is false rejects the item. bool.Parse throws on
                    // text other than true or false, and that exception is not caught here.
                    if (drFilter != null && !bool.Parse(drFilter[ResourceStrings.IncludeColumn()].ToString()))
                    {
                        return false;
                    }
                }
                else
                {
                    if (AppConfig2.FilterOptions.IsExploreFolder)
                    {
                        return true;
                    }
                    return false;
                }
            }
            else
            {
                if (ExistsInDatabase(foundURL))
                {
                    DataRowCollection tilRC = AppConfig2.ImportRecords.FilterList.Rows;
                    drFilter = tilRC.Find(new object[] { foundURL, permURL });
                    if (drFilter != null && !bool.Parse(drFilter[ResourceStrings.IncludeColumn()].ToString()))
                    {
                        return false;
                    }
                }
                else
                {
                    if (AppConfig2.FilterOptions.IsExploreFolder)
                    {
                        return true;
                    }
                    return false;
                }
            }
            // drFilter can still be null here when the database count found the item but Find
            // located no row; that case returns false below.
            if (drFilter != null)
            {
                if (AppConfig2.FilterOptions.MatchFileSize)
                {
                    double actSize = 0, toFileSize = 0;
                    double.TryParse(drFilter[ResourceStrings.SizeColumn()].ToString(), out actSize);
                    // The unit suffix is stripped before parsing. Text that still fails to parse
                    // leaves toFileSize at 0, which then fails the comparisons when the recorded
                    // size is positive.
                    double.TryParse(fileSize.Replace(ResourceStrings.SizeUnitSuffix(), ""), out toFileSize);
                    // The size rule applies only when the remote document exists and the recorded
                    // size is positive; otherwise the item is accepted.
                    if (document.Exists && actSize > 0)
                    {
                        // In version mode 0 a checked-out document also passes when its size is
                        // 0.1 or 1 above the recorded one: a recorded 20 accepts 20, 20.1 or 21. A
                        // document that is not checked out needs an exact match.
                        if ((int)AppConfig2.CheckInSettings.VersionMode == 0)
                        {
                            if (document.IsCheckedOut)
                            {
                                if (toFileSize == actSize || toFileSize == actSize + 0.1 || toFileSize == actSize + 1)
                                {
                                    return true;
                                }
                            }
                            if (!document.IsCheckedOut && toFileSize == actSize)
                            {
                                return true;
                            }
                            return false;
                        }
                        // Any other version mode requires the sizes to be exactly equal.
                        return (toFileSize == actSize);
                    }
                    return true;
                }
                return true;
            }

            return false;
        }
        /// <summary>
        /// Uses the same lookup as the overload above but has no size rule: once the item is found
        /// and not excluded, it passes only if a filter row was actually located.
        /// </summary>
        private bool ShouldMoveItem(BdcFields.SharePointItem item, string foundURL, string permURL)
        {
            drFilter = null;
            if (ignoreFilter)
            {
                return true;
            }
            if (AppConfig2.GetSourceLocation() == ResourceStrings.PrimaryLocationType() || AppConfig2.GetSourceLocation() == ResourceStrings.SecondaryLocationType())
            {
                if (ExistsInDatabase(permURL))
                {
                    DataRowCollection dataRow = AppConfig2.ImportRecords.FilterList.Rows;
                    drFilter = dataRow.Find(new object[] { permURL });
                    if (drFilter != null && !bool.Parse(drFilter[ResourceStrings.IncludeColumn()].ToString()))
                    {
                        return false;
                    }
                }
                else
                {
                    if (AppConfig2.FilterOptions.IsExploreFolder)
                    {
                        return true;
                    }
                    return false;
                }
            }
            else
            {
                if (ExistsInDatabase(foundURL))
                {
                    DataRowCollection tilRC = AppConfig2.ImportRecords.FilterList.Rows;
                    drFilter = tilRC.Find(new object[] { foundURL, permURL });
                    if (drFilter != null && !bool.Parse(drFilter[ResourceStrings.IncludeColumn()].ToString()))
                    {
                        return false;
                    }
                }
                else
                {
                    if (AppConfig2.FilterOptions.IsExploreFolder)
                    {
                        return true;
                    }
                    return false;
                }
            }

            if (null != drFilter)
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Counts matching database records for a URL and returns true when the count is above
        /// zero. The connection is opened when closed and left open for later calls. The query is
        /// chosen by curInBotSPLoc rather than by the source location that ShouldMoveItem checks. A
        /// missing connection or command, or any error, gives false; errors are also logged.
        /// </summary>
        private bool ExistsInDatabase(string fileURL)
        {
            int filterCou = 0;
            bool isFilterStatus = false;
            try
            {
                if (dbConnection != null && dbConnection.State == ConnectionState.Closed)
                {
                    dbConnection.Open();
                }
                if (dbConnection != null && dbCommand != null)
                {
                    // Doubles each single quote, the SQL escape for a quote inside a quoted string
                    // literal, before the URL is placed between the resource prefix and
                    // terminator.
                    string safeURL = fileURL == null ? null : fileURL.Replace("'", "''");
                    if (curInBotSPLoc == ResourceStrings.PrimaryLocationType() ||
                        curInBotSPLoc == ResourceStrings.SecondaryLocationType())
                    {
                        dbCommand.CommandText = ResourceStrings.CountByPathQuery() + safeURL + ResourceStrings.QueryTerminator();
                    }
                    else
                    {
                        dbCommand.CommandText = ResourceStrings.CountBySourceQuery() + safeURL + ResourceStrings.QueryTerminator();
                    }
                    filterCou = System.Convert.ToInt32(dbCommand.ExecuteScalar());
                    isFilterStatus = filterCou > 0;
                }
            }
            catch (Exception ex)
            {
                isFilterStatus = false;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.ExistsInDatabaseContext(), ex.Message);
            }
            return isFilterStatus;
        }
        /// <summary>
        /// Puts the per-item fields back to their defaults before the next item is handled. The
        /// approval status becomes Draft when SaveAsDraft is set, else Pending. Dates default to
        /// the current time, and a new NameValueCollection keeps one item's document-set properties
        /// from carrying over to the next.
        /// </summary>
        private void ResetState()
        {
            idxRColumn = false;
            idxRIColumn = false;
            idxRDocColumn = false;
            idxRISColumn = false;
            idxRTColumn = false;
            hasWarning = false;

            idxRWColumn = false;
            isSuccessfulL = false;
            idxRListColumn = false;
            curStatus = false;
            curFileExtension = "";
            curFileName = "";
            curCSize = 0;
            curCDate = DateTime.Now;
            curMDate = DateTime.Now;
            curADate = DateTime.Now;
            curTAssoDate = ResourceStrings.DefaultDateText();
            curTAssoDateBy = string.Empty;
            curTModDate = ResourceStrings.DefaultDateText();
            curTModDateBy = string.Empty;
            curISAD = false;
            hasPermissions = false;
            curDSource = "";
            curDSAccessCou = "";
            curUP = null;
            curCAStatus = DocKITListManagement.SPContentApprovalStatusType.Pending;
            if (AppConfig.SaveAsDraft)
            {
                curCAStatus = DocKITListManagement.SPContentApprovalStatusType.Draft;
            }
            curCAVersion = "";
            curDocSetId = "";
            curDocSetProps = new System.Collections.Specialized.NameValueCollection();
        }
        /// <summary>
        /// Resets the file fields, then fills them from the local file unless the path is empty or
        /// curInBotSPLoc is the primary location type. For a missing file, FileInfo.Length throws,
        /// so every field keeps its reset value and the error is logged with the full exception.
        /// </summary>
        private void LoadFileInfo(string sourcePath)
        {
            curFileExtension = "";
            curFileName = "";
            curCSize = 0;
            curCDate = DateTime.Now;
            curMDate = DateTime.Now;
            curADate = DateTime.Now;
            curDSCreatedDate = DateTime.MinValue;
            curDSProcessedDate = DateTime.MinValue;
            if (sourcePath != string.Empty && curInBotSPLoc != ResourceStrings.PrimaryLocationType())
            {
                System.IO.FileInfo code;
                try
                {
                    code = new System.IO.FileInfo(sourcePath);
                    curCSize = ToKilobytes(code.Length);
                    curCDate = code.CreationTime;
                    curMDate = code.LastWriteTime;
                    curADate = code.LastAccessTime;
                    curFileExtension = code.Extension;
                    curFileName = code.Name;
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.LogSource(), ResourceStrings.LoadFileInfoContext(), ex);
                }
                finally
                {
                    // Runs whether or not the read succeeded, so the processed-size text reflects
                    // either the loaded size or the reset size of 0.
                    curDSsizeProcessed = curCSize.ToString();
                    code = null;
                }
            }
        }


    }
}
