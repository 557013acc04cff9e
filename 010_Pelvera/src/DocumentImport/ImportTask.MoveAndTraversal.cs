/*
 * Moves a folder tree or a single file from a source path to a destination and writes activity
 * records for the folders, files and folder deletions it handles through WriteExportEntry. It also
 * has helpers that turn traversal settings and date-range choices into values. MoveRecursive first
 * checks the previous run's log entries to decide, under the active ImportSettings.MoveSettings
 * option, whether to skip a path. It then creates destination folders, moves files with a
 * long-path fallback, and calls itself for child files and folders. Source folders that end up
 * empty are removed through DeleteSourceFolder. The records share result states: 1 for done, 20
 * for skipped or already present, 2 for a failed long-path fallback and -1 for failure; negative
 * states and unexpected errors raise the shared _vgintErrorFound counter.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using App.IO;
using App.Models;

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
    {
        #region Private Methods

        #region File Traversal_Recursion_Function
        /// <summary>
        /// Handles one path. A folder gets a destination folder and, depending on the traversal
        /// option, its child files and folders are handled by nested calls that pass
        /// traverseSubFolders as false. A file is moved to destPath. myResult holds earlier entries
        /// used only for the skip checks. Returns false only when the path is a folder that was
        /// skipped or whose destination could not be made; files, missing sources and unexpected
        /// errors all leave it true.
        /// </summary>
        private Boolean MoveRecursive(List<ActivityLogEntry> myResult, int siteDepth, String sourcePath, String destPath, FolderTraversalOption folderTraversalOption, Boolean _traverseSubFolders)
        {
            Boolean _sourceValidation = true;
            Boolean _moveDirStatus = true;
            // Only the outermost call can have this true, because every nested call passes false.
            // So the TopLevelFilesOnly file loop and the parent-folder placement of files run only
            // at that first level.
            Boolean _invokeRecursion = _traverseSubFolders;
            // 0 is only the starting value; every branch below replaces it with 1, 2, 20 or -1
            // before the record is written.
            int _moveResultState = 0;
            // The same depth goes to every nested call and to DeleteSourceFolder; it is not
            // increased per level.
            int _siteDepth = siteDepth;
            String _remarks = String.Empty;   
            String _resultValue = String.Empty;
            String _destFilePath = String.Empty;
            ActivityRecord _session = null;
            List<ActivityLogEntry> myRerunResult = myResult;
            FolderTraversalOption _folderTraversalOption = folderTraversalOption;
            

            try
            {
                _session = new ActivityRecord();
                _session.EventDate = DateTime.Now;
                _session.SourcePath = sourcePath;
                _session.DestinationPath = destPath;
                _session.SiteDepth = _siteDepth;

                // Matches on exact, case-sensitive SourcePath equality and uses only the first
                // hit. With no earlier entry, existingItem stays null and none of the skip rules
                // can fire.
                IEnumerable<ActivityLogEntry> searchResults = myRerunResult.Cast<ActivityLogEntry>().Where(t => t.SourcePath == sourcePath);
                ActivityLogEntry existingItem = null;
                if (searchResults.Count() > 0)
                {
                    existingItem = searchResults.First();
                }

                if (FileSystemHelper.DirectoryExists(sourcePath))
                {
                    #region MoveSettings
                    try
                    {
                        if (ImportSettings.MoveSettings.MoveOption == MoveSettings.MoveOptions.ExcludeErrorsAndWarning)
                        {
                            // Because && binds tighter than ||, this reads as: earlier state below
                            // 0, OR (state above 0 with a non-empty AffectedPath), OR (remarks
                            // starting with either moving-phase text AND state at least 20).
                            // Example: an earlier 1 with AffectedPath set is skipped; an earlier 2
                            // with phase remarks and no AffectedPath is not.
                            if (existingItem != null && (existingItem.ExistingResultState < 0 || (existingItem.ExistingResultState > 0 && !string.IsNullOrEmpty(existingItem.AffectedPath)) || (existingItem.Remarks.StartsWith(Resources.Messages.FolderMovingPhase(), StringComparison.InvariantCulture) || existingItem.Remarks.StartsWith(Resources.Messages.TeamWorkspaceMovingPhase(), StringComparison.InvariantCulture)) && existingItem.ExistingResultState >= 20))
                            {
                                _moveResultState = 20;
                                _resultValue = Resources.Messages.SkippedErrorWarnings();
                                _remarks = Resources.Messages.SkippedFolderPrefix() + sourcePath + Resources.Messages.SkippedExcludeErrorsSuffix();
                                _moveDirStatus = false;
                            }
                        }

                        else if (ImportSettings.MoveSettings.MoveOption == MoveSettings.MoveOptions.IncludeWarningsOnly)
                        {
                            // Narrower than the rule above: the AffectedPath clause is absent. So
                            // an earlier success that touched an AffectedPath is processed again
                            // here; earlier failures and phase-tagged states of 20 or more are
                            // still skipped.
                            if (existingItem != null && (existingItem.ExistingResultState < 0 || (existingItem.Remarks.StartsWith(Resources.Messages.FolderMovingPhase(), StringComparison.InvariantCulture) || existingItem.Remarks.StartsWith(Resources.Messages.TeamWorkspaceMovingPhase(), StringComparison.InvariantCulture)) && existingItem.ExistingResultState >= 20))
                            {
                                _moveResultState = 20;
                                _resultValue = Resources.Messages.SkippedErrorWarnings();
                                _remarks = Resources.Messages.SkippedFolderPrefix() + sourcePath + Resources.Messages.SkippedIncludeWarningsSuffix();
                                _moveDirStatus = false;
                            }
                        }


                        // An existing destination folder is reused rather than treated as an
                        // error. Its state is 20, but traversal below still continues into it, so
                        // a rerun can fill in a partly built tree.
                        if (_moveDirStatus == true)
                        {
                            if (System.IO.Directory.Exists(destPath) == false)
                            {
                                System.IO.Directory.CreateDirectory(destPath);
                                _moveResultState = 1;
                                _resultValue = Resources.Messages.FolderCreated();
                            }
                            else
                            {
                                _moveResultState = 20;
                                _resultValue = Resources.Messages.FolderAlreadyExists();
                            }
                        }
                    }
                    catch (System.UnauthorizedAccessException UnAuthException)
                    {
                        // Any failure to create the destination ends as -1, which turns
                        // _sourceValidation false and stops traversal of this folder's children.
                        _moveResultState = -1;
                        _resultValue = Resources.Messages.FolderMoveFailed();
                        _remarks = Resources.Messages.SkippedFolderPrefix() + sourcePath + Resources.Messages.AccessDeniedSuffix();

                        // The HRESULT is logged alongside the message to tell apart causes that
                        // share one exception type.
                        int _getHexResult = Marshal.GetHRForException(UnAuthException);
                        string _logDetail = string.Format(Resources.Messages.FolderAccessDeniedLogFormat(), destPath, _getHexResult, UnAuthException.Message);
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogSource(), Resources.Messages.MovingFilesCategory(), _logDetail);

                    }
                    catch (System.IO.IOException IOException)
                    {
                        _moveResultState = -1;
                        _resultValue = Resources.Messages.FolderMoveFailed();
                        _remarks = Resources.Messages.SkippedFolderPrefix() + sourcePath + Resources.Messages.FolderIoErrorSuffix();

                        int _getHexResult = Marshal.GetHRForException(IOException);
                        string _logDetail = string.Format(Resources.Messages.FolderIoErrorLogFormat(), destPath, _getHexResult, IOException.Message);
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogSource(), Resources.Messages.MovingFilesCategory(), _logDetail);
                    }

                    catch (System.Exception ExceptionDesc)
                    {
                        // Also catches a NullReferenceException from a null Remarks on the earlier
                        // entry in the skip checks above, turning it into a -1 for this folder.
                        _moveResultState = -1;
                        _resultValue = Resources.Messages.FolderMoveFailed();
                        _remarks = Resources.Messages.SkippedFolderPrefix() + sourcePath + Resources.Messages.ErrorDetailPrefix() + ExceptionDesc.Message + Resources.Messages.ErrorDetailSuffix();
                    }

                    // Worked cases: created gives 1 and true, already existing gives 20 and true,
                    // skipped gives 20 with _moveDirStatus false so false, and failure gives -1
                    // and false.
                    _sourceValidation = _moveResultState <= 0 ? false : _moveDirStatus;
                    
                    if (_sourceValidation == true)
                    {
                        Int64 _allVal = 0;
                        // Both lists cover the top level only; the first is walked as child
                        // folders and the second as child files. _allVal is filled by the call and
                        // not read again here.
                        List<string> _subDirectories = FileSystemHelper.ListFiles(sourcePath, SearchOption.TopDirectoryOnly, true);
                        List<string> _subFiles = FileHelper.ListFiles(sourcePath, SearchOption.TopDirectoryOnly, true, out _allVal);

                        // With None, the method returns here, before the record at the end is
                        // written, so no export entry is produced for this folder.
                        if (_folderTraversalOption == FolderTraversalOption.None)
                        {
                            return _sourceValidation;
                        }

                        // TopLevelFilesOnly moves files only on the outermost call, and its folder
                        // loop below never runs. It therefore moves just the starting folder's
                        // direct files.
                        if (_folderTraversalOption == FolderTraversalOption.AllFilesAndFolders || _folderTraversalOption == FolderTraversalOption.FilesOnly || (_invokeRecursion == true && _folderTraversalOption == FolderTraversalOption.TopLevelFilesOnly))
                        {
                            foreach (String _subFile in _subFiles)
                            {
                                String _destSubFilePath = System.IO.Path.Combine(destPath, FileHelper.GetFileNameOnly(_subFile, true));
                                // Each file goes through the file branch of this method and gets
                                // its own record. The returned value is ignored, so a failed file
                                // does not stop its siblings.
                                MoveRecursive(myRerunResult, _siteDepth, _subFile, _destSubFilePath, _folderTraversalOption, false);
                            }
                        }

                        // FilesOnly still walks subfolders so that files at every depth are
                        // reached; FoldersOnly walks them without the file loop above.
                        if (_folderTraversalOption == FolderTraversalOption.AllFilesAndFolders || _folderTraversalOption == FolderTraversalOption.FoldersOnly || _folderTraversalOption == FolderTraversalOption.FilesOnly)
                        {
                            foreach (String _subFolder in _subDirectories)
                            {
                                // The trailing backslash is trimmed first, so "C:\In\Docs\" and
                                // "C:\In\Docs" give the same child name under destPath.
                                String _destPath = System.IO.Path.Combine(destPath, FileSystemHelper.GetFileName(_subFolder.TrimEnd('\\')));

                                MoveRecursive(myRerunResult, _siteDepth, _subFolder, _destPath, _folderTraversalOption, false);

                                // The check runs after the child's own call, which already removed
                                // that child's emptied subfolders. Deletion therefore proceeds
                                // bottom-up and a parent is tested only after its children are
                                // handled.
                                if (FileSystemHelper.IsDirectoryTreeEmpty(_subFolder) == true)
                                {
                                    DeleteSourceFolder(_siteDepth, _subFolder, _destPath);
                                }
                            }
                        }
                    }
                    #endregion

                }
                else
                {
                    // A path that is neither an existing folder nor an existing file falls to the
                    // source-not-found branch at the end.
                    if (FileHelper.FileExists(sourcePath))
                    {

                        #region MoveSettings
                        try
                        {
                            if (ImportSettings.MoveSettings.MoveOption == MoveSettings.MoveOptions.ExcludeErrorsAndWarning)
                            {
                                // Same precedence as the folder rule, except the phase text
                                // checked is the folder or file moving phase instead of the
                                // team-workspace one.
                                if (existingItem != null && (existingItem.ExistingResultState < 0 || (existingItem.ExistingResultState > 0 && !string.IsNullOrEmpty(existingItem.AffectedPath)) || (existingItem.Remarks.StartsWith(Resources.Messages.FolderMovingPhase(), StringComparison.InvariantCulture) || existingItem.Remarks.StartsWith(Resources.Messages.FileMovingPhase(), StringComparison.InvariantCulture)) && existingItem.ExistingResultState >= 20))
                                {
                                    _moveResultState = 20;
                                    _resultValue = Resources.Messages.SkippedFileErrorWarnings();
                                    _remarks = Resources.Messages.SkippedFilePrefix() + sourcePath + Resources.Messages.SkippedFileExcludeErrorsSuffix();
                                    _moveDirStatus = false;
                                }
                            }
                            else if (ImportSettings.MoveSettings.MoveOption == MoveSettings.MoveOptions.IncludeWarningsOnly)
                            {
                                // Unlike the folder version, this checks the general moving phase
                                // and the file moving phase. AffectedPath plays no part here
                                // either.
                                if (existingItem != null && (existingItem.ExistingResultState < 0 || (existingItem.Remarks.StartsWith(Resources.Messages.MovingPhase(), StringComparison.InvariantCulture) || existingItem.Remarks.StartsWith(Resources.Messages.FileMovingPhase(), StringComparison.InvariantCulture)) && existingItem.ExistingResultState >= 20))
                                {
                                    _moveResultState = 20;
                                    _resultValue = Resources.Messages.SkippedFileErrorWarnings();
                                    _remarks = Resources.Messages.SkippedFilePrefix() + sourcePath + Resources.Messages.SkippedFileIncludeWarningsSuffix();
                                    _moveDirStatus = false;
                                }
                            }

                            if (_moveDirStatus == true)
                            {
                                _destFilePath = string.Empty;
                                _destFilePath = destPath;
                                
                                // On an outermost call for a file, the file is placed in a
                                // subfolder named after its source parent. For example, source
                                // "C:\In\Docs\a.txt" with destPath "D:\Out\a.txt" gives "D:\Out",
                                // then the SubFolderSeparator resource, then the sanitized name
                                // "Docs", then the separator again and "a.txt".
                                if (_invokeRecursion == true)
                                {
                                    string _subCommonFolder = FileHelper.GetParentPath(sourcePath);

                                    if (!string.IsNullOrEmpty(_subCommonFolder))
                                    {
                                        // If destPath has no backslash, LastIndexOf returns -1 and
                                        // Substring(0, -1) throws ArgumentOutOfRangeException,
                                        // which the general catch below records as -1.
                                        string _checkSubDir = destPath.Substring(0, destPath.LastIndexOf('\\')) + Resources.Messages.SubFolderSeparator() + SanitizeFileName(FileSystemHelper.GetFileName(_subCommonFolder.TrimEnd('\\')));

                                        if (FileSystemHelper.DirectoryExists(_checkSubDir) == false)
                                        {
                                            FileSystemHelper.EnsureDirectory(_checkSubDir);
                                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogSource(), Resources.Messages.FileMigrationCategory(), Resources.Messages.SubFolderCreatedMessage());
                                        }
                                        _destFilePath = _checkSubDir + Resources.Messages.SubFolderSeparator() + destPath.Substring(destPath.LastIndexOf('\\') + 1);
                                    }
                                }

                                // On success, DestinationPath is updated because it may now differ
                                // from destPath after the subfolder placement above.
                                if (FileHelper.FileExists(_destFilePath) == false)
                                {

                                    try
                                    {
                                        System.IO.File.Move(sourcePath, _destFilePath);
                                        _moveResultState = 1;
                                        _resultValue = Resources.Messages.FileMoved();
                                        _remarks = string.Empty;
                                        _session.DestinationPath = _destFilePath;
                                    }

                                    catch (PathTooLongException)
                                    {

                                        try
                                        {
                                            LongPathNative.EnsureSameFile(sourcePath, _destFilePath);
                                            _moveResultState = 1;
                                            _resultValue = Resources.Messages.FileMoved();
                                            _remarks = string.Empty;
                                            _session.DestinationPath = _destFilePath;
                                        }
                                        catch (Exception ExceptionDesc)
                                        {
                                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogSource(), Resources.Messages.FileMigrationCategory(), ExceptionDesc.Message);
                                            _moveResultState = 2;
                                            _resultValue = string.Empty;
                                            _remarks = Resources.Messages.SkippedFilePrefix() + sourcePath + Resources.Messages.ErrorDetailPrefix() + ExceptionDesc.Message + Resources.Messages.ErrorDetailSuffix();
                                        }
                                    }
                                }
                                else
                                {
                                    // The destination is tested again so that a file removed since
                                    // the first check can still be moved. If it is still present,
                                    // the source is left in place with state 20 rather than being
                                    // overwritten.
                                    try
                                    {
                                        try
                                        {
                                            if (FileHelper.FileExists(_destFilePath) == false)
                                            {
                                                System.IO.File.Move(sourcePath, _destFilePath);
                                                _session.DestinationPath = _destFilePath;
                                                _moveResultState = 1;
                                                _resultValue = Resources.Messages.FileMoved();
                                                _session.DestinationPath = _destFilePath;
                                            }
                                            else
                                            {
                                                _session.DestinationPath = _destFilePath;
                                                _moveResultState = 20;
                                                _resultValue = Resources.Messages.DestinationExists();
                                                _remarks = Resources.Messages.SkippedFilePrefix() + sourcePath + Resources.Messages.DestinationExistsSuffix();
                                            }
                                        }
                                        catch (Exception)
                                        {
                                            if (FileHelper.FileExists(_destFilePath) == false)
                                            {
                                                try
                                                {
                                                    LongPathNative.EnsureSameFile(sourcePath, _destFilePath);
                                                    _session.DestinationPath = _destFilePath;
                                                    _moveResultState = 1;
                                                    _resultValue = Resources.Messages.FileMoved();
                                                    _session.DestinationPath = _destFilePath;
                                                }
                                                catch (Exception ExceptionDesc)
                                                {
                                                    _session.DestinationPath = _destFilePath;
                                                    _moveResultState = 20;
                                                    _resultValue = Resources.Messages.DestinationExists();
                                                    _remarks = Resources.Messages.SkippedFilePrefix() + sourcePath + Resources.Messages.ErrorDetailPrefix() + ExceptionDesc.Message + Resources.Messages.ErrorDetailSuffix();
                                                }
                                            }
                                            else
                                            {
                                                _session.DestinationPath = _destFilePath;
                                                _moveResultState = 20;
                                                _resultValue = Resources.Messages.DestinationExists();
                                                _remarks = Resources.Messages.SkippedFilePrefix() + sourcePath + Resources.Messages.DestinationExistsSuffix();
                                            }
                                        }
                                    }
                                    catch (Exception ExceptionDesc)
                                    {
                                        // Anything escaping the inner handling is logged and still
                                        // recorded as 20, so it does not raise the error counter.
                                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogSource(), Resources.Messages.FileMigrationCategory(), new object[2] { Resources.Messages.DestinationLeafName(), ExceptionDesc.Message });
                                        _moveResultState = 20;
                                        _resultValue = Resources.Messages.DestinationExists();
                                        _remarks = Resources.Messages.SkippedFilePrefix() + sourcePath + Resources.Messages.ErrorDetailPrefix() + ExceptionDesc.Message + Resources.Messages.ErrorDetailSuffix();
                                        _session.DestinationPath = _destFilePath;
                                    }
                                }
                            }
                        }
                        catch (System.UnauthorizedAccessException UnAuthException)
                        {
                            // Unlike the folder catches, the logged detail also carries sourcePath
                            // and is copied into the remarks. This keeps the failing file visible
                            // in the export itself.
                            _moveResultState = -1;
                            _resultValue = Resources.Messages.FileMoveFailed();

                            int _getHexResult = Marshal.GetHRForException(UnAuthException);
                            string _logDetail = string.Format(Resources.Messages.FileAccessDeniedLogFormat(), destPath, _getHexResult, UnAuthException.Message, sourcePath);
                            _remarks = Resources.Messages.SkippedFilePrefix() + sourcePath + Resources.Messages.ErrorDetailPrefix() + _logDetail + Resources.Messages.ErrorDetailSuffix();
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogSource(), Resources.Messages.MovingFilesCategory(), _logDetail);
                        }
                        catch (System.IO.IOException IOException)
                        {
                            _moveResultState = -1;
                            _resultValue = Resources.Messages.FileMoveFailed();

                            int _getHexResult = Marshal.GetHRForException(IOException);
                            string _logDetail = string.Format(Resources.Messages.FileIoErrorLogFormat(), destPath, _getHexResult, IOException.Message, sourcePath);
                            _remarks = Resources.Messages.SkippedFilePrefix() + sourcePath + Resources.Messages.ErrorDetailPrefix() + _logDetail + Resources.Messages.ErrorDetailSuffix();
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ImportLogSource(), Resources.Messages.MovingFilesCategory(), _logDetail);
                        }
                        catch (System.Exception ExceptionDesc)
                        {
                            _moveResultState = -1;
                            _resultValue = Resources.Messages.FileMoveFailed();
                            _remarks = Resources.Messages.SkippedFilePrefix() + sourcePath + Resources.Messages.ErrorDetailPrefix() + ExceptionDesc.Message + Resources.Messages.ErrorDetailSuffix();
                        }

                        #endregion


                    }
                    else
                    {
                        // A missing source is a failure (-1) and counts toward the error counter.
                        _moveResultState = -1;
                        _resultValue = Resources.Messages.SourceNotFound();
                        _remarks = Resources.Messages.SkippedFilePrefix() + sourcePath + Resources.Messages.SourceNotFoundSuffix();
                    }


                }

                // Only negative states count; 2 and 20 are recorded without raising the counter.
                if (_moveResultState < 0)
                {
                    _vgintErrorFound += 1;
                }
                // Remarks carries the short result text and RemarksDesc the longer skip or error
                // description. A later run reads these back through its myResult entries for the
                // skip checks.
                _session.Remarks = _resultValue;
                _session.RemarksDesc = _remarks;
                _session.ExistingResultState = _moveResultState;

                WriteExportEntry(_session);
            }
            catch (Exception ExceptionDesc)
            {
             Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleLogSource(), Resources.Messages.MoveFolderCategory(), ExceptionDesc.Message); 
             _vgintErrorFound += 1;
            }

            return _sourceValidation;
        }

        // Check for Empty Folder...
        public Boolean IsDirectoryEmpty(String DirectoryPath)
        {
            // Only direct entries are looked at, so a folder holding just an empty subfolder
            // counts as not empty. A missing path throws, because nothing here catches it.
            return !Directory.EnumerateFileSystemEntries(DirectoryPath).Any();
        }

        // Deleting the emptied source folder after its contents are moved
        private void DeleteSourceFolder(int siteDepth, String sourceFolder, String destFolder)
        {
            // Records the deletion as its own activity entry: 1 when deleted, -1 when the folder
            // is missing or deletion fails.
            int _deleteStatus = 0;
            ActivityRecord _session = null;
            String _resultValue = String.Empty;
            String _remarks = String.Empty;

            try
            {
                _session = new ActivityRecord();
                _session.EventDate = DateTime.Now;
                _session.SourcePath = sourceFolder;
                _session.DestinationPath = destFolder;
                _session.SiteDepth = siteDepth;
                
                if (FileSystemHelper.DirectoryExists(sourceFolder) == true)
                {
                    try
                    {
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.FolderDeleteLogSource(), Resources.Messages.FolderDeleteCategory(), new object[] { sourceFolder, Resources.Messages.DeletingFolder() });
                        // Directory.Delete without the recursive flag throws IOException if
                        // anything is left in the folder; the outer catch records that as -1 with
                        // the exception message.
                        System.IO.Directory.Delete(sourceFolder);
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.FolderDeleteLogSource(), Resources.Messages.FolderDeleteCategory(), new object[] { sourceFolder, Resources.Messages.FolderDeleted() });
                    }
                    catch (PathTooLongException)
                    {
                        // Only path-length failures are retried through
                        // FileSystemHelper.DeleteDirectory with false; if that retry throws, the
                        // outer catch records the failure.
                        FileSystemHelper.DeleteDirectory(sourceFolder, false);
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleLogSource(), Resources.Messages.LongPathFolderDeleted(), sourceFolder);
                    }
                    // Reached after either the plain delete or the long-path retry returns without
                    // throwing.
                    _resultValue = Resources.Messages.FolderDeleteDone();
                    _deleteStatus = 1;
                }
                else
                {
                    // A folder that vanished before this call counts as a failure and raises the
                    // error counter.
                    _deleteStatus = -1;
                    _resultValue = Resources.Messages.FolderNotFound();
                }
            }
            catch (Exception ExceptionDesc)
            {
                _deleteStatus = -1;
                _remarks = ExceptionDesc.Message;
                _resultValue = Resources.Messages.FolderDeleteFailed();
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleLogSource(), Resources.Messages.DeleteFolderCategory(), new object[] { sourceFolder, ExceptionDesc.Message });
            }

            // The record is written on every path through this method, including failures, so each
            // deletion attempt appears in the export.
            if (_deleteStatus < 0)
            {
                _vgintErrorFound += 1;
            }
            _session.Remarks = _resultValue;
            _session.RemarksDesc = _remarks;
            _session.ExistingResultState = _deleteStatus;
            WriteExportEntry(_session);
        }

        // Reading the folder traversal option from its display text
        private FolderTraversalOption ParseTraversalOption(String traversalOption)
        {
            // Null or any unmatched text falls back to AllFilesAndFolders.
            FolderTraversalOption _option = FolderTraversalOption.AllFilesAndFolders;

            if (traversalOption != null)
            {
                // Plain == on strings is ordinal and case-sensitive, so the text must match the
                // resource exactly.
                if (traversalOption == Resources.Messages.TraversalAllFilesAndFolders())
                {
                    _option = FolderTraversalOption.AllFilesAndFolders;
                }
                else if (traversalOption == Resources.Messages.TraversalFilesOnly())
                {
                    _option = FolderTraversalOption.FilesOnly;
                }
                else if (traversalOption == Resources.Messages.TraversalFoldersOnly())
                {
                    _option = FolderTraversalOption.FoldersOnly;
                }
                else if (traversalOption == Resources.Messages.TraversalTopLevelFilesOnly())
                {
                    _option = FolderTraversalOption.TopLevelFilesOnly;
                }
                else if (traversalOption == Resources.Messages.TraversalNone())
                {
                    _option = FolderTraversalOption.None;
                }
            }
            return _option;
        }

        // Reading the folder traversal option from its index
        private FolderTraversalOption ToTraversalOption(int traversalIndex)
        {
            FolderTraversalOption _option = FolderTraversalOption.AllFilesAndFolders;

            // The index order differs from the text checks above: 2 is TopLevelFilesOnly and 3 is
            // FoldersOnly. Any index outside 0 to 4 falls back to AllFilesAndFolders.
            switch (traversalIndex)
            {
                case 0:
                    _option = FolderTraversalOption.AllFilesAndFolders;
                    break;
                case 1:
                    _option = FolderTraversalOption.FilesOnly;
                    break;
                case 2:
                    _option = FolderTraversalOption.TopLevelFilesOnly;
                    break;
                case 3:
                    _option = FolderTraversalOption.FoldersOnly;
                    break;
                case 4:
                    _option = FolderTraversalOption.None;
                    break;
            }
            return _option;
        }

        // Working out the start and end dates of a date range filter
        private void GetDateRange(DateRangeEnum dateRange, out DateTime fromDate, out DateTime toDate)
        {
            // Both ends start at DateTime.MinValue. They stay there for any range not handled
            // below, and the from end stays there for the today and yesterday ranges.
            DateTime _fromDate = DateTime.MinValue;
            DateTime _toDate = DateTime.MinValue;

            if (dateRange == DateRangeEnum.WithinThisWeek)
            {
                _toDate = DateTime.Today.Date;
                try
                {
                    // DayOfWeek counts Sunday as 0, so the week starts on Sunday. On a Wednesday
                    // (3), the range runs from the Sunday three days earlier up to today.
                    _fromDate = _toDate.AddDays(-(int)_toDate.DayOfWeek);
                }
                catch (Exception ExceptionDesc)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleLogSource(), Resources.Messages.ThisWeekCategory(), ExceptionDesc.Message);
                }
            }
            else if (dateRange == DateRangeEnum.WithinThisMonth)
            {
                try
                {
                    _toDate = DateTime.Today.Date;
                    // Subtracting Day - 1 lands on the 1st. For example, on the 17th, 16 days are
                    // taken off.
                    _fromDate = _toDate.AddDays(-(_toDate.Day - 1));
                }
                catch (Exception ExceptionDesc)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleLogSource(), Resources.Messages.ThisMonthCategory(), ExceptionDesc.Message);
                }
            }
            else if (dateRange == DateRangeEnum.WithinLastWeek)
            {
                DateTime _today = DateTime.Today.Date;
                try
                {
                    // Taking off DayOfWeek + 1 days gives the Saturday before this week, and 6
                    // more days back gives that week's Sunday. On a Wednesday, that is 4 days back
                    // for the end and 10 days back for the start; on a Sunday, yesterday becomes
                    // the end.
                    _toDate = _today.AddDays(-((int)_today.DayOfWeek + 1));
                    _fromDate = _toDate.AddDays(-6);
                }
                catch (Exception ExceptionDesc)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleLogSource(), Resources.Messages.LastWeekCategory(), ExceptionDesc.Message);
                }
            }
            else if (dateRange == DateRangeEnum.WithinLastMonth)
            {
                try
                {
                    DateTime _today = DateTime.Today.Date;
                    // Taking off today's Day gives the last day of the previous month. Going back
                    // that day's number minus 1 gives its 1st; for example, an end on the 30th
                    // goes back 29 days.
                    _toDate = _today.AddDays(-_today.Day);
                    _fromDate = _toDate.AddDays(-(_toDate.Day - 1));
                }
                catch (Exception ExceptionDesc)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleLogSource(), Resources.Messages.LastMonthCategory(), ExceptionDesc.Message);
                }
            }
            else if (dateRange == DateRangeEnum.ChangedOnToday)
            {
                try
                {
                    // Only the end date is set; the from date stays at MinValue, leaving the lower
                    // bound to the caller's handling.
                    _toDate = DateTime.Today.Date;
                }
                catch (Exception ExceptionDesc)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleLogSource(), Resources.Messages.TodayCategory(), ExceptionDesc.Message);
                }
            }
            else if (dateRange == DateRangeEnum.ChangedOnYesterday)
            {
                try
                {
                    // As with today, only the end date is set, here to one day before today.
                    _toDate = DateTime.Today.Date.AddDays(-1);
                }
                catch (Exception ExceptionDesc)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleLogSource(), Resources.Messages.YesterdayCategory(), ExceptionDesc.Message);
                }
            }
            else if (dateRange == DateRangeEnum.LastOneWeek)
            {
                try
                {
                    _toDate = DateTime.Today.Date;
                    // Six days back plus today makes seven calendar days in all.
                    _fromDate = _toDate.AddDays(-6);
                }
                catch (Exception ExceptionDesc)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleLogSource(), Resources.Messages.LastOneWeekCategory(), ExceptionDesc.Message);
                }
            }
            else if (dateRange == DateRangeEnum.LastTwoWeek)
            {
                try
                {
                    _toDate = DateTime.Today.Date;
                    // Thirteen days back plus today makes fourteen calendar days in all.
                    _fromDate = _toDate.AddDays(-13);
                }
                catch (Exception ExceptionDesc)
                {
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ModuleLogSource(), Resources.Messages.LastTwoWeekCategory(), ExceptionDesc.Message);
                }
            }

            // If an AddDays call above threw, the failure has already been logged, and whatever
            // values were set before it are returned unchanged.
            fromDate = _fromDate;
            toDate = _toDate;
        }
        #endregion
        
        #endregion
    }
}
