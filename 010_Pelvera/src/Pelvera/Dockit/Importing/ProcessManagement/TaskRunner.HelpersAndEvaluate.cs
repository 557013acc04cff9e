/*
 * Looks up the data rows a task works on, tests and maps file paths, renames names by rule, and
 * expands %%field%% tokens in expressions. Row lookups read through _taskSettings viewed as
 * IReadPage, whose ContentTable holds the page last read. RetrieveBatchdataRow loads a row there
 * that RetrieveMetadataRow can reuse when the batch serves as metadata. Other metadata lookups go
 * through GetMetadataRows, which also tries UNC and mapped-drive forms of a path using the drive
 * map that RetrieveUncForAllNetworkDrives builds. Most methods catch exceptions, write them to the
 * active error log and return null, empty or fallback values instead of throwing.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.IO;
using System.Text.RegularExpressions;

using Pelvera.DMS;
using Pelvera.DMS.Settings;
using Pelvera.DMS.Model;
using Pelvera.Windows.Application.Configuration;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using Pelvera.Windows.Application.Customization;
using Pelvera.Windows.Application.Security;
using Pelvera.Windows.Application.Text;
using StringFormat = Pelvera.Windows.Application.Text.StringFormat;
using Pelvera.Windows.FileSystem;

using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.Conversion;
using Pelvera.Dockit.Importing.i18n;
using System.Linq;
using System.Drawing;

using Pelvera.DMS.Controls;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>
    /// Handler for task creation
    /// </summary>
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        #region Abstract method implementations.

        #region Retrieving source item rows

        /// <summary>
        /// Retrieves the row which is to be imported into DMS repository
        /// based on the given line.
        /// </summary>
        /// <param name="line"></param>
        /// <param name="delimiters"></param>
        /// <returns></returns>
        DataRow RetrieveInventoryRow(string line, string[] delimiters)
        {
            // Builds a row shaped like ContentTable from one text line: GetEntityValues splits the
            // line and the values fill the row in column order. The row is created with NewRow and
            // not added to the table. On failure the error is logged and the row is returned as it
            // stands, which is null if NewRow failed or an unfilled row if a later step failed.
            DataRow row = null;
            string[] rowItems = null;
            string fileLine = string.Empty;
            try
            {
                fileLine = line;
                row = ((IReadPage)_taskSettings).ContentTable.NewRow();
                rowItems = _taskSettings.GetEntityValues(fileLine);

                // ItemArray rejects an array longer than the column count, so surplus values are
                // dropped; for example 7 values against 5 columns keep only the first 5.
                if (rowItems.Count() > ((IReadPage)_taskSettings).ContentTable.Columns.Count)
                {
                    rowItems = rowItems.Take<string>(((IReadPage)_taskSettings).ContentTable.Columns.Count).ToArray();
                }

                row.ItemArray = rowItems;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    Resource.ProcessManagement_ErrorLog_Module,
                    Resource.ProcessManagement_ErrorLog_Category_RetrieveRow,
                    ex.Message);
            }
            return row;
        }

        /// <summary>
        /// Retrieves the row which is to be imported into DMS repository
        /// based on the given index.
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        DataRow RetrieveBatchdataRow(int index)
        {
            // Loads one row by reading a one-row page into ContentTable and returning its first
            // row, or null when the table is missing or empty or an error was logged.
            DataRow row = null;
            try
            {
                // For ordinary tasks index goes straight to ReadAsPage as the page start.
                if (_taskType != TaskType.ReimportData && _taskType != TaskType.ExportThumbnails)
                {
                    _taskSettings.ReadAsPage(index, 1);

                    if (((IReadPage)_taskSettings).ContentTable != null)
                    {
                        row = ((IReadPage)_taskSettings).ContentTable.Rows.Count > 0 ? ((IReadPage)_taskSettings).ContentTable.Rows[0] : null;
                    }
                }
                else
                {
                    // Reimport and thumbnail export work from ReimportCollection: index is 1-based
                    // into that collection, and the entry's Key is the source position to load.
                    int previousIndex = _previousIndex;

                    KeyValuePair<int, string[]> taskColumnItem = _taskSettings.ReimportCollection.ElementAt(index - 1);

                    int newIndex = taskColumnItem.Key;

                    // Pages are read one at a time from the position after the last one loaded up
                    // to the key, and the loop only stops on equality, so the key must be above
                    // _previousIndex. For example with _previousIndex at 2 and a key of 5,
                    // positions 3, 4 and 5 are read and row 5 is left in ContentTable.
                    do
                    {
                        previousIndex = previousIndex + 1;
                        _taskSettings.ReadAsPage(previousIndex, 1);

                    }
                    while (newIndex != previousIndex);

                    // The position is remembered so the next call continues from here, which means
                    // entries have to be processed in ascending key order.
                    _previousIndex = newIndex;

                    if (((IReadPage)_taskSettings).ContentTable != null)
                    {
                        row = ((IReadPage)_taskSettings).ContentTable.Rows.Count > 0 ? ((IReadPage)_taskSettings).ContentTable.Rows[0] : null;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    Resource.ProcessManagement_ErrorLog_Module,
                    Resource.ProcessManagement_ErrorLog_Category_RetrieveRow_ForBatchdata,
                    ex.Message);
            }
            return row;
        }

        /// <summary>
        /// Retrieve metadata row for the specified file.
        /// </summary>
        /// <param name="sourceFilePath"></param>
        /// <returns></returns>
        DataRow RetrieveMetadataRow(string sourceFilePath, string entryPath, int entryIndex, bool isFolder)
        {
            // Finds the metadata row for one entry by trying several spellings of its path in
            // turn, each attempt made only while the previous one returned an empty array; a null
            // from GetMetadataRows ends the search. The first found row is returned, or null.
            DataRow foundRow = null;
            string absoluteSourcePath = sourceFilePath;
            string relativeButFullSourcePath = entryPath;
            try
            {
                DataRow[] foundRows = null;
                // Task types not listed in this switch leave foundRows null, so the method returns
                // null for them.
                switch (_taskType)
                {
                    case TaskType.ExportInventory:
                    case TaskType.ExportText:
                    case TaskType.ExportCSV:
                    case TaskType.ExportHTML:
                        if (_metadataTable != null)
                        {
                            foundRows = GetMetadataRows(absoluteSourcePath);
                            // Retries with the trailing backslash toggled, so "C:\Docs\" is also
                            // looked for as "C:\Docs", and the reverse.
                            if (foundRows != null && foundRows.Length == 0)
                            {
                                if (absoluteSourcePath.Trim().EndsWith("\\"))
                                {
                                    foundRows = GetMetadataRows(absoluteSourcePath.Trim().TrimEnd('\\'));
                                }
                                else
                                {
                                    foundRows = GetMetadataRows(absoluteSourcePath.Trim() + "\\");
                                }
                            }

                            //If no metadata rows were found for entry that is nested deep inside a folder
                            //search using the relative but full path
                            if (foundRows != null && foundRows.Length == 0)
                            {
                                // The entry path with "." appended is tried next; for example
                                // "Docs\a.txt" is looked for as "Docs\a.txt.".
                                string transformedRelativePath = relativeButFullSourcePath + ".";
                                foundRows = GetMetadataRows(transformedRelativePath);
                            }

                            if (foundRows != null && foundRows.Length == 0)
                            {
                                // Folders are tried with "\." appended and, only when the absolute
                                // and entry paths are equal ignoring case, with "\.." appended as
                                // well.
                                if (isFolder)
                                {
                                    string transformedRelativePath = relativeButFullSourcePath + "\\.";
                                    foundRows = GetMetadataRows(transformedRelativePath);

                                    if (foundRows != null && foundRows.Length == 0 && string.Equals(absoluteSourcePath, relativeButFullSourcePath, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        string transformedAbsolutePath = relativeButFullSourcePath + "\\..";
                                        foundRows = GetMetadataRows(transformedAbsolutePath);
                                    }
                                }
                                else if (string.Equals(relativeButFullSourcePath, absoluteSourcePath, StringComparison.InvariantCultureIgnoreCase) || !isFolder)
                                {
                                    // In this branch isFolder is false, so the condition always
                                    // holds and every file gets a further attempt with "\.."
                                    // appended to the entry path.
                                    string transformedRelativePath = relativeButFullSourcePath + "\\..";
                                    foundRows = GetMetadataRows(transformedRelativePath);
                                }
                            }
                        }
                        break;
                    case TaskType.ExportThumbnails:
                    case TaskType.ReimportData:
                    case TaskType.ExportImages:
                    case TaskType.ExportPDF:
                        // When the batch serves as metadata no table lookup is done: the candidate
                        // is row 0 of ContentTable, the row left there by the last page read, and
                        // it is accepted when its path matches.
                        if (_isBatchUsedAsMetadata)
                        {
                            // Equal absolute and entry paths accept the current batch row without
                            // checking its RelativedPath value.
                            if (string.Equals(relativeButFullSourcePath, absoluteSourcePath, StringComparison.InvariantCultureIgnoreCase))
                                foundRows = new DataRow[] { ((IReadPage)_taskSettings).ContentTable.Rows[0] };
                            else
                            {
                                // The row's RelativedPath is compared ignoring case with the entry
                                // path plus ".", then plus "\." for folders or "\.." for files;
                                // when none match, foundRows stays null.
                                string temp = ((IReadPage)_taskSettings).ContentTable.Rows[0][FileEntityAttributes.RelativedPath].ToString();
                                if (string.Equals(temp, relativeButFullSourcePath + ".", StringComparison.InvariantCultureIgnoreCase))
                                    foundRows = new DataRow[] { ((IReadPage)_taskSettings).ContentTable.Rows[0] };

                                else if (isFolder)
                                {
                                    if (string.Equals(temp, relativeButFullSourcePath + "\\.", StringComparison.InvariantCultureIgnoreCase))
                                        foundRows = new DataRow[] { ((IReadPage)_taskSettings).ContentTable.Rows[0] };

                                    if (foundRows != null && foundRows.Length == 0 && string.Equals(sourceFilePath, relativeButFullSourcePath, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        foundRows = new DataRow[] { ((IReadPage)_taskSettings).ContentTable.Rows[0] };
                                    }
                                }

                                else if (string.Equals(temp, relativeButFullSourcePath + "\\..", StringComparison.InvariantCultureIgnoreCase))
                                    foundRows = new DataRow[] { ((IReadPage)_taskSettings).ContentTable.Rows[0] };
                            }
                        }
                        else if (_metadataTable != null)
                        {
                            // Without batch metadata the lookup follows the same chain as the
                            // export branch above, except that folders get only the "\." attempt.
                            foundRows = GetMetadataRows(absoluteSourcePath);
                            if (foundRows != null && foundRows.Length == 0)
                            {
                                if (absoluteSourcePath.Trim().EndsWith("\\"))
                                {
                                    foundRows = GetMetadataRows(absoluteSourcePath.Trim().TrimEnd('\\'));
                                }
                                else
                                {
                                    foundRows = GetMetadataRows(absoluteSourcePath.Trim() + "\\");
                                }
                            }

                            if (foundRows != null && foundRows.Length == 0)
                            {
                                string transformedRelativePath = relativeButFullSourcePath + ".";
                                foundRows = GetMetadataRows(transformedRelativePath);
                            }
                            if (foundRows != null && foundRows.Length == 0)
                            {
                                if (isFolder)
                                {
                                    string transformedRelativePath = relativeButFullSourcePath + "\\.";
                                    foundRows = GetMetadataRows(transformedRelativePath);
                                }
                                else if (string.Equals(relativeButFullSourcePath, absoluteSourcePath, StringComparison.InvariantCultureIgnoreCase) || !isFolder)
                                {
                                    string transformedRelativePath = relativeButFullSourcePath + "\\..";
                                    foundRows = GetMetadataRows(transformedRelativePath);
                                }
                            }
                        }
                        break;
                    case TaskType.ExportWordDocument:
                    case TaskType.ExportCustom:
                        // These task types always use the first row of the current page whatever
                        // the paths; an empty table throws here, and the method logs it and
                        // returns null.
                        foundRows = new DataRow[] { ((IReadPage)_taskSettings).ContentTable.Rows[0] };
                        break;
                }
                if (foundRows != null && foundRows.Length > 0)
                    foundRow = foundRows[0];
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.ProcessManagement_ErrorLog_Module, Resource.ProcessManagement_ErrorLog_Category_RetrieveMetadataRow, ex.Message);
            }
            return foundRow;
        }
        #endregion

        #region Task controllers/Temporary binding with abstract methods

        /// <summary>
        /// True only while the evaluation restrictor allows importing, export may continue and no
        /// soft cancel has been signaled; it turns false as soon as any one of these fails.
        /// </summary>
        bool CanProceed
        {
            get
            {
                return EvalRestrictor.CanAllowFileImport && CanContinueExport && !IsTaskSoftCancelSignaled;
            }
        }
        #endregion

        #endregion

        #region Helper methods for exporting items

        /// <summary>
        /// Converts bytes to kilobytes as a fraction, so 1536 bytes gives 1.5; zero or negative
        /// sizes give 0.
        /// </summary>
        double GetSizeFromBytesToKB(long sizeInBytes)
        {
            double sizeInKiloBytes = sizeInBytes;
            if (sizeInKiloBytes > 0)
            {
                sizeInKiloBytes /= 1024;
                return sizeInKiloBytes;
            }
            return 0;
        }

        #region Related to error log tracking

        /// <summary>
        /// Joins remarks with the newline resource string, adding it only when the existing text is
        /// non-empty and does not already end with it. For example "A" and "B" give A, the
        /// separator, then B, while an empty or null source returns newRemarks alone.
        /// </summary>
        string AppendActionString(string sourceRemarks, string newRemarks)
        {
            string result = sourceRemarks;
            if (!string.IsNullOrEmpty(result))
            {
                if (!result.EndsWith(Resource.Common_NewLineString))
                    result += Resource.Common_NewLineString;
            }
            result += newRemarks;
            return result;
        }
        #endregion

        #region Related to system files

        /// <summary>
        /// Check the file is system file or not.
        /// </summary>
        /// <param name="fileName">File name</param>
        /// <returns>Returns TRUE if System dir</returns>
        bool IsSystemFile(string absoluteFilePath)
        {
            // Null, empty or whitespace paths are never treated as system files and are not
            // logged.
            bool isSystem = false;
            if (absoluteFilePath != null && absoluteFilePath.Trim() != string.Empty)
            {
                try
                {
                    System.IO.FileInfo file = new System.IO.FileInfo(absoluteFilePath);
                    // Only the System attribute bit decides the result; other flags such as Hidden
                    // do not count.
                    isSystem = (file.Attributes & System.IO.FileAttributes.System) == System.IO.FileAttributes.System;
                }
                catch (Exception)
                {
                    isSystem = true;
                    //filePath is not accessible. So mark this file as System.
                    //Thus this file will be ignored in the import process.
                }
            }
            // Every path reported as system, unreadable ones included, is written to the error log
            // with the path as the message.
            if (isSystem)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.ProcessManagement_ErrorLog_Module, Resource.ProcessManagement_ErrorLog_Category_SystemFile, absoluteFilePath);

            return isSystem;
        }

        bool IsSystemFolder(string absoluteFolderPath)
        {
            // Same test as IsSystemFile, applied to a directory and logged under the folder
            // category.
            bool isSystem = false;
            if (absoluteFolderPath != null && absoluteFolderPath.Trim() != string.Empty)
            {
                try
                {
                    System.IO.DirectoryInfo folder = new System.IO.DirectoryInfo(absoluteFolderPath);
                    isSystem = (folder.Attributes & System.IO.FileAttributes.System) == System.IO.FileAttributes.System;
                }
                catch (Exception)
                {
                    isSystem = true;
                    //folderPath is not accessible. So mark this folder as System.
                    //Thus this folder will be ignored in the import process.
                }
            }
            if (isSystem)
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.ProcessManagement_ErrorLog_Module, Resource.ProcessManagement_ErrorLog_Category_SystemFolder, absoluteFolderPath);

            return isSystem;
        }
        #endregion

        #region The following methods are needed to support UNC path mapping

        void RetrieveUncForAllNetworkDrives()
        {
            // The map is rebuilt from scratch on each call; if drive enumeration fails part way,
            // the drives already added stay in the map and the error is logged.
            _driveToUncList = new Dictionary<string, string>();

            try
            {
                foreach (DriveInfo currentDrive in DriveInfo.GetDrives())
                {
                    string uncPath = string.Empty;
                    // Only drives for which TaskManager.GetUncRemotePath reports success are
                    // stored, keyed by the drive name with its trailing backslash, such as "Z:\".
                    if (TaskManager.GetUncRemotePath(currentDrive.Name, out uncPath))
                    {
                        _driveToUncList.Add(currentDrive.Name, uncPath);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.ProcessManagement_ErrorLog_Module, Resource.ProcessManagement_ErrorLog_Category_UncForAllNetworkDrives, ex.Message);
            }
        }

        public string GetUncRemotePathForDrive(string absoluteMappedPath)
        {
            // Rewrites a path on a mapped drive into UNC form by swapping its root for the stored
            // share path: with "Z:\" mapped to "\\host\share", "Z:\Docs\a.txt" becomes
            // "\\host\share\Docs\a.txt". An empty string comes back when the root is not a drive
            // letter, the drive is not in the map, the map is not built, or any exception occurs.
            string result = string.Empty;
            string uncPath = string.Empty;

            try
            {
                DirectoryInfo folder = new DirectoryInfo(absoluteMappedPath);
                result = folder.Root.FullName;
                // Only roots of the form "X:\" are looked up, so UNC and relative inputs give an
                // empty result.
                if (result.Length == 3 && result.EndsWith(":\\"))
                {
                    if (_driveToUncList != null && _driveToUncList.ContainsKey(result))
                    {
                        uncPath = _driveToUncList[result];
                        // A backslash is ensured on the share path because the replaced root "Z:\"
                        // contains one; without it the share name and the first folder would run
                        // together.
                        if (!uncPath.EndsWith("\\")) uncPath = uncPath + "\\";
                        uncPath = absoluteMappedPath.Replace(result, uncPath);
                    }
                }
            }
            catch
            {
            }
            return uncPath;
        }

        public string[] GetMappedDrivePathsForUncRemotePath(string uncPath)
        {
            // Does the reverse of GetUncRemotePathForDrive: every drive whose stored share equals
            // the path's root, ignoring case, yields one drive-letter path, so several drives
            // mapped to one share give several results. With "Z:\" mapped to "\\host\share",
            // "\\host\share\Docs\a.txt" gives "Z:\Docs\a.txt". Errors are swallowed and give an
            // empty array.
            List<string> result = new List<string>();
            string driveName = string.Empty;

            try
            {
                DirectoryInfo folder = new DirectoryInfo(uncPath);
                driveName = folder.Root.FullName;
                if (driveName.StartsWith("\\\\") && _driveToUncList != null)
                {
                    foreach (string key in _driveToUncList.Keys)
                    {
                        string data = _driveToUncList[key];
                        if(string.Equals(driveName,data,StringComparison.InvariantCultureIgnoreCase))
                        {
                            // Only the drive letter and colon of the key replace the root, since
                            // the rest of the path already starts with a backslash.
                            data = uncPath.Replace(driveName, key.Substring(0, 2));
                            result.Add(data);
                        }
                    }
                }
            }
            catch
            {
            }

            return result.ToArray();
        }

        DataRow[] GetMetadataRows(string absoluteSourcePath)
        {
            // Looks up rows whose SourcePath equals the path, then its UNC form, then each
            // mapped-drive form, stopping at the first lookup that returns rows. Returns null when
            // there is no metadata table or an error was logged and an empty array when nothing
            // matches; RetrieveMetadataRow only retries on an empty array, so that difference
            // matters.
            DataRow[] result = null;
            try
            {
                if (_metadataTable != null)
                {
                    // StringFormat.Quotes forms the literal in the DataTable filter expression;
                    // string comparison in Select follows the table's CaseSensitive setting.
                    result = _metadataTable.Select(string.Format(@"[SourcePath] = {0}", StringFormat.Quotes(absoluteSourcePath)));
                    if (result != null && result.Length == 0)
                    {
                        // UNC and mapped-drive forms are only tried after the exact path fails,
                        // and both depend on the map built by RetrieveUncForAllNetworkDrives.
                        string uncPath = GetUncRemotePathForDrive(absoluteSourcePath);
                        if (!string.IsNullOrEmpty(uncPath))
                        {
                            result = _metadataTable.Select(string.Format(@"[SourcePath] = {0}", StringFormat.Quotes(uncPath)));
                        }

                        if (result != null && result.Length == 0)
                        {
                            string[] mappedPaths = GetMappedDrivePathsForUncRemotePath(absoluteSourcePath);
                            foreach (string mappedPath in mappedPaths)
                            {
                                result = _metadataTable.Select(string.Format(@"[SourcePath] = {0}", StringFormat.Quotes(mappedPath)));
                                if (result != null && result.Length > 0)
                                    break;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.ProcessManagement_ErrorLog_Module, Resource.ProcessManagement_ErrorLog_Category_MetadataRows, ex.Message);
            }
            return result;
        }
        #endregion

        #endregion

        #region Helper methods for creating tasks

        RenamingRuleValidationResult RenameFileOrFolderNames(string fileName, string findCharacters, string replaceString, out string resultFileName, out string renamingValidationError)
        {

            // Applies a find and replace rule to a name: findCharacters is turned into a regular
            // expression matched ignoring case, and every match is replaced with replaceString.
            // Returns Satisfied with the new name on a match, NotSatisfied with the name unchanged
            // otherwise, and ErrorOccurred with the original name and a message when the result
            // would be empty or anything throws.
            int numberOfqueryStrings = 0;
            String LocalfindCharacters = "";
            String tempString = "";
            int index = 0;
            renamingValidationError = "";
            RenamingRuleValidationResult validationResult = RenamingRuleValidationResult.NotSatisfied;
            try
            {
                validationResult = RenamingRuleValidationResult.NotSatisfied;
                // A lone backslash or a lone "$" skips the pattern adjustments below and is used
                // as the regular expression exactly as given.
                if (findCharacters.Equals(@"\"))
                {
                    LocalfindCharacters = findCharacters;
                }
                else if (findCharacters.Equals("$"))
                {
                    // A lone "$" matches at the end of the name, so the replacement is appended:
                    // "a.txt" with replacement "_v2" becomes "a.txt_v2".
                    LocalfindCharacters = findCharacters;
                }
                else
                {

                    #region AdjustingFilefindCharacterstring

                    // resending modification in existing rule
                    if (findCharacters.Contains(@"?0"))
                    {
                        // Each "?0" becomes a single negated character class repeated
                        // numberOfqueryStrings times. The loop runs once, because the text before
                        // the first "?" cannot contain "?0", so the count is always 1.
                        tempString = findCharacters;
                        while (tempString.Contains(@"?0"))
                        {
                            numberOfqueryStrings = numberOfqueryStrings + 1;
                            tempString = findCharacters.Substring(0, findCharacters.IndexOf('?'));
                        }
                        findCharacters = findCharacters.Replace(@"?0", "[^" + @"\" + "x5d" + "]" + "{" + numberOfqueryStrings + "}");
                        LocalfindCharacters = findCharacters;
                    }

                    // A "$" at both ends marks the whole text as a literal-style pattern, and both
                    // markers are removed. A leading "$" alone anchors the rest at the end of the
                    // name and a trailing one at its start, and a "$" in the middle has its first
                    // occurrence dropped.
                    if (findCharacters.StartsWith("$") && findCharacters.EndsWith("$") && !findCharacters.EndsWith(@"?0"))
                    {
                        // For example "$abc$" gives the pattern "abc".
                        LocalfindCharacters = findCharacters.Substring(1, findCharacters.Length - 2);
                    }
                    else if (findCharacters.StartsWith("$") && !findCharacters.EndsWith("$"))
                    {
                        // For example "$abc" gives "abc$", which matches only at the end of the
                        // name.
                        index = findCharacters.Length;
                        findCharacters = findCharacters.Insert(index, "$");
                        LocalfindCharacters = findCharacters.Substring(1, findCharacters.Length - 1);
                    }
                    else if (!findCharacters.StartsWith("$") && findCharacters.EndsWith("$"))
                    {
                        index = findCharacters.Length;
                        findCharacters = findCharacters.Insert(0, "^");
                        // For example "abc$" gives "^abc", which matches only at the start of the
                        // name.
                        LocalfindCharacters = findCharacters.Substring(0, findCharacters.Length - 1);
                    }
                    else if (findCharacters.Contains("$"))
                    {
                        index = findCharacters.Length;
                        findCharacters = findCharacters.Insert(index, "$");
                        // For example "a$b" gives "ab$", so besides losing the middle marker the
                        // pattern is anchored at the end.
                        LocalfindCharacters = findCharacters.Remove(findCharacters.IndexOf("$"), 1);



                    }
                    else
                    {
                        LocalfindCharacters = findCharacters;
                    }
                    #endregion
                }
                // An invalid pattern throws here and ends in the catch block, which reports
                // ErrorOccurred.
                Regex FileNameExpression = new Regex(LocalfindCharacters, RegexOptions.IgnoreCase);



                if (FileNameExpression.IsMatch(fileName))
                {
                    // Regex.Replace rewrites every match, not only the first, and replaceString
                    // may use substitutions such as $1 for captured groups. For example "$.txt"
                    // becomes ".txt$", so "Report.txt" with replacement ".pdf" gives "Report.pdf".
                    resultFileName = Regex.Replace(fileName, LocalfindCharacters, replaceString, RegexOptions.IgnoreCase);
                    validationResult = RenamingRuleValidationResult.Satisfied;
                }
                else
                {
                    resultFileName = fileName;
                    validationResult = RenamingRuleValidationResult.NotSatisfied;
                }
                // A rule that removes the whole name, such as a pattern matching all of it with an
                // empty replacement, is turned into an error and the original name is kept.
                if (string.IsNullOrEmpty(resultFileName))
                {
                    resultFileName = fileName;
                    validationResult = RenamingRuleValidationResult.ErrorOccurred;
                    renamingValidationError = "Resulting file name could not be empty";
                }
            }
            catch (Exception ex)
            {
                // As an out parameter resultFileName must be set on every path, so failures hand
                // back the original name; the log entry records the name, the pattern as adjusted
                // so far and the replacement.
                resultFileName = fileName;
                validationResult = RenamingRuleValidationResult.ErrorOccurred;
                renamingValidationError = "Error occurred during renaming process due to the following reason. Reason: " + ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resource.ProcessManagement_ErrorLog_Module, Resource.ProcessManagement_ErrorLog_RenameFileName_Category_Renaming, Resource.ProcessManagement_ErrorLog_RenameFileName_FileName + fileName + Resource.ProcessManagement_ErrorLog_RenameFileName_FindCharacters + findCharacters + Resource.ProcessManagement_ErrorLog_RenameFileName_ReplaceCharacters + replaceString + Resource.Common_NewLineString + ex.Message);
            }
            return validationResult;
        }
        #endregion

        #region Expression Evaluator

        /// <summary>
        /// Gets the error list of batchdata.
        /// </summary>
        public DataTable ErrorList
        {
            // Both accessors use _errorList directly; Evaluate gives that table Field, Position
            // and Remarks columns when it has none.
            get
            {
                return _errorList;
            }
            set
            {
                _errorList = value;
            }
        }

        /// <summary>
        /// Expands every %%field%% token in an expression: each match goes to SolveFormula with its
        /// format suffix and field text, and the returned text takes the place of the whole match.
        /// Remarks returned for tokens are collected into errorMessage, one per line. The result is
        /// also kept in _result, and it is empty when an exception occurs or the isFormulaError
        /// field holds true.
        /// </summary>
        public string Evaluate(string oexpression, Dictionary<string, object> metadata, string ofilePath, out string errorMessage)
        {
            string fileName = string.Empty;
            string expression = string.Empty, oldExpression = string.Empty;
            string sourcepath = string.Empty, remarks = string.Empty;

            Regex r = null;
            try
            {
                // Group 1 holds the optional ", name" format suffixes before a token; group 3
                // holds the field text between the %% markers.
                r = new Regex(@"(,\s*(frac:)?[a-z]+_?[a-z]+\s*)*\%%(.*?)\%%", RegexOptions.IgnoreCase);

                oldExpression = oexpression;
                fileName = ofilePath;

                // The date and time formats are copied from the mapping metadata before any token
                // is solved; without mapping metadata the values already in the fields stay.
                if (_taskSettings.MappingMetadata != null)
                {
                    _dateFormat = _taskSettings.MappingMetadata.DateFormat;
                    _timeFormat = _taskSettings.MappingMetadata.TimeFormat;
                }

                // Matching runs on the expression rebuilt from the texts of the tokens
                // TextTokenizer returns, not on the input string itself.
                foreach (TextToken token in TextTokenizer.Tokenize(oldExpression))
                {
                    expression += token.Text;
                }

                Match m = r.Match(expression);

                // The column check reads _errorList directly, so a null table throws and the
                // method returns an empty string with the exception message.
                if (_errorList.Columns.Count == 0)
                {
                    ErrorList.Columns.Add(Resource.Common_Field);
                    ErrorList.Columns.Add(Resource.Common_Position);
                    ErrorList.Columns.Add(Resource.Common_Remarks);
                }

                while (m.Success)
                {
                    // Only the last repetition of group 1 is in its Value, so with several
                    // suffixes before one token only the one nearest the token is passed. For
                    // example in "Title: , upper%%Name%%" the match is ", upper%%Name%%", with
                    // group 1 ", upper" and group 3 "Name".
                    string innerText = SolveFormula(m.Groups[1].Value, m.Groups[3].Value, metadata, fileName, out remarks);

                    if (!string.IsNullOrEmpty(remarks))
                        sourcepath = AppendActionString(sourcepath, remarks);

                    // Escape strings for parentheses in the solved value are turned back into the
                    // parse start and end characters, but only when the value already contains an
                    // opening or closing parenthesis respectively.
                    if (innerText.Contains('('))
                        innerText = innerText.Replace(Resource.TaskRunner_TokenParseStartIsEscapeString, Resource.Common_TokenParseStart);

                    if (innerText.Contains(')'))
                        innerText = innerText.Replace(Resource.TaskRunner_TokenParseEndIsEscapeString, Resource.Common_TokenParseEnd);

                    // string.Replace swaps every occurrence of the matched text, so repeats of the
                    // same token with the same suffix are solved once, and the suffix is removed
                    // with it since it is part of the match. Matching then restarts from the
                    // beginning of the updated expression, and the loop ends once no %%...%% pair
                    // remains.
                    expression = expression.Replace(m.Value, innerText);

                    innerText = string.Empty;
                    m = r.Match(expression);
                }

                errorMessage = string.Empty;
                // errorMessage receives the joined remarks and is empty when no token produced
                // any.
                errorMessage = sourcepath;
               

                // object.Equals is true only when isFormulaError holds a boolean true, and then
                // the whole expanded text is discarded.
                if (object.Equals(isFormulaError, true))
                {
                    _result = string.Empty;
                }

                else
                {
                    _result = expression;
                }

                // Parse start and end characters in the final text are turned into their escape
                // strings, the reverse of the step inside the loop.
                if (_result.Contains(Resource.Common_TokenParseStart))
                {
                    _result = _result.Replace(Resource.Common_TokenParseStart, Resource.TaskRunner_TokenParseStartIsEscapeString);
                }
                if (_result.Contains(Resource.Common_TokenParseEnd))
                {
                    _result = _result.Replace(Resource.Common_TokenParseEnd, Resource.TaskRunner_TokenParseEndIsEscapeString);
                }
            }
            catch (Exception ex)
            {
                // Any exception gives an empty result with its message as errorMessage; unlike the
                // other methods in this class, nothing is written to the error log here.
                _result = "";
                errorMessage = ex.Message;
            }
            return _result;
        }
        #endregion
    }
}
