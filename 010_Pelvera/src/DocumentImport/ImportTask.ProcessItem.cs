/*
 * Imports one source path into the remote list held by ResultStream, taking one of four routes: an
 * existing file, an existing directory, a blank path, or anything else. A file gets a target name,
 * optional intermediate folders built from NewFolder, and a length-shortened name, then goes into
 * an ImportContext handed to IndexFile and iatfD. A directory is created remotely through
 * ImportFile, then ProcessItem calls itself for each file, each pending path taken from
 * RecordCounts, and each subfolder, passing the target URL, traversal option and parent folder
 * down in a fresh FolderImportRequest. A blank path only creates the NewFolder segment chain, and
 * any other path is written as a rejected record. Instance state such as RecordCounts,
 * ResultStream, _docSetFolder, _folderCType, StartTime and ErrorMessage is shared by every
 * recursive call, and ClearProperties runs after each one. Most stages have their own try/catch
 * that logs the error and lets the later stages run.
 */
using App.IO;
using Resources;
using RemoteSiteModel;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
namespace DocumentImport
{


    //
    // Summary:
    //     Represents the task that performs document import process on the source and target
    //     you specified.
    public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
    {
        /// <summary>
        /// Handles one FolderImportRequest and recurses for directory contents. isAtLevel is passed
        /// to ProcessFolderEntry. When ImportSettings.dkw.dgc is false it is recomputed before that
        /// call, and for a non-entry folder it is cleared before recursing into subfolders.
        /// </summary>
        private void ProcessItem(FolderImportRequest item, bool isAtLevel)
        {
            // All working state is local, so each recursive call has its own copy. targetUrl and
            // parentSource are changed in place as NewFolder segments are created, and later steps
            // of the same call use the moved values.
            bool createFolder = false;
            bool isNewItem = true;
            bool isValidName = false;
            bool isRootItem = false;
            int jobIndex = 0;
            string sourceRoot = string.Empty;
            string itemPath = string.Empty;
            string targetName = string.Empty;
            string targetUrl = string.Empty;
            string renamePattern = string.Empty;
            string extraFolders = string.Empty;
            string nameArgument = string.Empty;
            string itemTag = string.Empty;
            string rejectReason = string.Empty;
            string statusMessage = string.Empty;
            string detailMessage = string.Empty;
            ImportContext context = null;
            FolderImportRequest request = null;
            ActivityRecord record = null;
            DocumentSource parentSource = null;
            FolderTraversalOption traversal = FolderTraversalOption.AllFilesAndFolders;
            Dictionary<string, object> fields = null;
            // Outer guard for anything the inner stage guards do not catch, such as a failure
            // while reading the request. It logs with itemPath and ends this item only, so a
            // caller's loop moves on to the next sibling.
            try
            {
                request = item;
                sourceRoot = request.EntryPath;
                itemPath = request.SourcePath;
                targetName = request.DestinationPath;
                createFolder = request.IsCreateTopLevelFolder;
                jobIndex = request.EntryIndex;
                targetUrl = request.RelativePath;
                traversal = request.FolderImportOption;
                isRootItem = request.IsEntry;
                parentSource = request.ParentFolder;
                renamePattern = request.NewName;
                extraFolders = request.NewFolder;
                nameArgument = request.LinkName;
                itemTag = request.DocumentVersion;
                // The record is filled in here and written through WriteMainEntry only on the
                // early-reject paths, or handed to the context as Tracker for the normal file
                // path. dmo is stamped with the current time, and dmu takes the request's IsEntry
                // flag.
                record = new ActivityRecord();
                record.dmo = DateTime.Now;
                record.SourcePath = itemPath;
                record.DestinationPath = targetName;
                record.EntryIndex = jobIndex;
                record.dmu = isRootItem;
                fields = new Dictionary<string, object>();
                // StartTime is an instance property, so every nested call overwrites it with its
                // own start time.
                StartTime = System.DateTime.Now;
                // Files are checked before directories. An empty or whitespace path matches
                // neither check and reaches the blank-path branch further down.
                if (FileHelper.FileExists(itemPath))
                {
                    // With OverwriteExisting on, a positive RecordCounts entry for this path makes
                    // the file be skipped with no event or record written. For example, a count of
                    // 3 returns here, while 0, -1 or a missing key carries on.
                    if (OverwriteExisting && RecordCounts != null && RecordCounts.ContainsKey(itemPath))
                    {
                        int count = RecordCounts[itemPath];
                        if (count > 0)
                        {
                            return;
                        }
                    }
                    // The event entry is written before the system-file, permission and name
                    // checks, so files rejected by those checks still have an event entry.
                    WriteEventEntry(jobIndex, itemPath, targetName, DateTime.Now);
                    string fileName = string.Empty;
                    string targetFileName = string.Empty;
                    string targetFilePath = string.Empty;
                    double fileSizeKb = 0;
                    FileItem fileItem = null;
                    try
                    {
                        // If reading the size or the system-file check throws, the catch below
                        // only logs it. Processing then continues with fileSizeKb still at 0.
                        fileSizeKb = BytesToKilobytes(FileHelper.GetFileSize(itemPath));
                        if (FileHelper.IsSystemFile(itemPath))
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), jobIndex, itemPath, Messages.btp());
                            return;
                        }
                    }
                    catch (System.Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.btq(), itemPath, ex.Message);
                    }
                    // When file import is not allowed, EvalLimitReached records whether
                    // EvalRestrictor refused it, the refusal is logged with jobIndex, and the item
                    // stops here.
                    if (!CanImportFiles)
                    {
                        EvalLimitReached = !EvalRestrictor.CanAllowFileImport;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.btr(), Messages.bpu(), jobIndex);
                        return;
                    }
                    try
                    {
                        context = new ImportContext();
                        LoadFileProperties(itemPath);
                        // Takes the text after the last occurrence of the Messages.bfd()
                        // separator. If the separator is absent, LastIndexOf gives -1, so the
                        // start index is 0 and the whole path is used.
                        fileName = itemPath.Substring(itemPath.LastIndexOf(Messages.bfd()) + 1);
                        // The false argument asks for the file form of the field lookup, while the
                        // directory branch passes true. The returned fields feed BuildFileName and
                        // later become context.Values.
                        fields = FindRecordFields(itemPath, sourceRoot, jobIndex, false);
                        // BuildFileName reports validity and a reason through the ref arguments.
                        // The same isValidName and rejectReason variables are reused by every
                        // later BuildFolderName call in this method.
                        targetFileName = BuildFileName(itemPath, fileName, renamePattern, nameArgument, fields, ref isValidName, ref rejectReason);
                        // An invalid name ends the item with Result -41. The status text depends
                        // on IsTaskValidationRun, and the reason from BuildFileName goes into
                        // Remarks, the size is recorded against the list URL and the record is
                        // written.
                        if (!isValidName)
                        {
                            record.Result = -41;
                            if (IsTaskValidationRun)
                            {
                                record.Status = Messages.bfq();
                            }
                            else
                            {
                                record.Status = Messages.bpw();
                            }
                            record.Remarks = rejectReason;
                            RecordFileWithSize(jobIndex, ResultStream.GetFullUrl(), fileSizeKb);
                            WriteMainEntry(record);
                            return;
                        }
                    }
                    catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.bts(), itemPath, ex.Message); }
                    try
                    {
                        // Intermediate folders are only built for the four TaskType values
                        // compared here. For any other task type, NewFolder is ignored.
                        if (TaskType == Messages.bke() || TaskType == Messages.bkf() || TaskType == Messages.bkh() || TaskType == Messages.bkg())
                        {
                            if (!string.IsNullOrEmpty(extraFolders))
                            {
                                int level = 1;
                                bool isLast = false;
                                // Empty entries are dropped by the split, so "a//b/" gives
                                // ["a","b"], a count of 2, and "b" is marked last. A
                                // whitespace-only entry survives the split and is skipped below,
                                // but it still counts toward segments.Count(). Because level only
                                // advances for non-blank entries, a trailing blank entry leaves no
                                // segment marked last.
                                string[] segments = extraFolders.Split(new char[] { '/' }, System.StringSplitOptions.RemoveEmptyEntries);
                                foreach (string segment in segments)
                                {
                                    if (!string.IsNullOrWhiteSpace(segment))
                                    {
                                        if (level == segments.Count())
                                        {
                                            isLast = true;
                                        }
                                        // Segment names go through BuildFolderName with no rename
                                        // pattern and no fields. The final true argument separates
                                        // this call from the plain folder-name call in the
                                        // directory branch.
                                        string segmentName = BuildFolderName(itemPath, segment, string.Empty, true, null, ref isValidName, ref rejectReason, true);
                                        // Each segment is placed under the current targetUrl,
                                        // which advances after every success. Segments "a" then
                                        // "b" under T therefore give T + sep + "a", then a's
                                        // RelativeUrl + sep + "b".
                                        string segmentPath = targetUrl + Messages.Й() + segmentName;
                                        DocumentSource segmentSource = ResultStream.GetItemAtUrl(segmentName, segmentPath);
                                        FileImportRequest segmentRequest = new FileImportRequest();
                                        segmentRequest.SourcePath = itemPath;
                                        segmentRequest.EntryPath = sourceRoot;
                                        segmentRequest.ParentFolder = parentSource;
                                        segmentRequest.ParentList = ResultStream;
                                        segmentRequest.Folder = segmentSource;
                                        segmentRequest.EntryIndex = jobIndex;
                                        // Only the final segment is requested as a document set.
                                        // Earlier segments are plain new folders with no metadata
                                        // update.
                                        segmentRequest.IsCreateAsDocumentSet = isLast;
                                        segmentRequest.IsNewFolder = true;
                                        segmentRequest.IsUpdateMetadata = false;
                                        // If any segment cannot be created, the file itself is not
                                        // imported. The record gets Result -31 and the
                                        // Messages.btt() remark, and the size is recorded before
                                        // the record is written and the call returns.
                                        if (!ImportFile(segmentRequest))
                                        {
                                            record.Result = -31;
                                            record.Remarks = Messages.btt();
                                            if (IsTaskValidationRun)
                                            {
                                                record.Status = Messages.bfq();
                                            }
                                            else
                                            {
                                                record.Status = Messages.bpw();
                                            }
                                            RecordFileWithSize(jobIndex, ResultStream.GetFullUrl(), fileSizeKb);
                                            WriteMainEntry(record);
                                            return;
                                        }
                                        // The created segment becomes the parent folder and base
                                        // URL for the next segment, and finally for the file
                                        // itself.
                                        parentSource = segmentSource;
                                        targetUrl = segmentSource.RelativeUrl;
                                        level++;
                                    }
                                }
                            }
                        }
                    }
                    catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.btu(), itemPath, ex.Message); }
                    try
                    {
                        targetFilePath = targetUrl + Messages.Й() + targetFileName;
                        try
                        {
                            // These absolute URLs, built from the web object URL, are used only
                            // for the length checks below. The upload path stays relative.
                            string fullPath = ResultStream.GetWeb().GetObjectUrl() + Messages.Й() + targetFilePath;
                            string parentFullPath = ResultStream.GetWeb().GetObjectUrl() + Messages.Й() + targetUrl;
                            string extension = string.Empty;
                            string baseName = targetFileName;
                            string shortName = targetFileName;
                            // The extension is split at the last Messages.bkq() occurrence.
                            // Without one, extension is empty and baseName is the whole name.
                            if (targetFileName.IndexOf(Messages.bkq()) >= 0)
                            {
                                extension = shortName.Substring(shortName.LastIndexOf(Messages.bkq()));
                                baseName = shortName.Substring(0, shortName.LastIndexOf(Messages.bkq()));
                            }
                            // On Office 365 sites the full URL is limited to 250 characters. For
                            // example, with a full URL of 270, a parent URL of 200 and a
                            // 5-character extension, baseName is cut to 250-5-200 = 45 characters
                            // and the extension is appended. If the parent URL alone leaves no
                            // room, the name is left as it is.
                            if (ResultStream.GetWeb().RequestManager.IsOffice365Site())
                            {
                                if (fullPath.Length > 250 && parentFullPath.Length < 250 - extension.Length)
                                {
                                    shortName = baseName.Substring(0, 250 - extension.Length - parentFullPath.Length) + extension;
                                }
                            }
                            else if (fullPath.Length > 260)
                            {
                                // Elsewhere the limit is 260. With a parent URL of 240 and a
                                // 4-character extension, baseName keeps 16 characters. If any
                                // Substring here throws, the catch logs it and targetFileName
                                // keeps its unshortened value, because the assignment below is
                                // skipped.
                                if (parentFullPath.Length < 260 - extension.Length)
                                {
                                    shortName = baseName.Substring(0, 260 - extension.Length - parentFullPath.Length) + extension;
                                }
                            }
                            else if (shortName.Length > 128)
                            {
                                // This check is reached only on non-Office 365 sites whose full
                                // URL is within 260. Names longer than 128 keep the first 128
                                // characters of baseName plus the extension.
                                shortName = baseName.Substring(0, 128) + extension;
                            }
                            targetFileName = shortName;
                        }
                        catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.btr(), Messages.btv(), ex.Message); }
                        // The path is rebuilt because targetFileName may have been shortened
                        // above.
                        targetFilePath = targetUrl + Messages.Й() + targetFileName;
                        // The remote item for the final name and path is looked up once and stored
                        // as context.RemoteObject for iatfD.
                        fileItem = ResultStream.r0cFN(targetFileName, targetFilePath);
                        // The context gathers everything the upload step needs from this call:
                        // source and target paths, the tracker record, size, fields, the
                        // ParentFolder as moved by any segments, and the request's
                        // DocumentVersion.
                        context.SourcePath = itemPath;
                        context.DestinationPath = targetName;
                        context.RelativePath = targetFilePath;
                        context.EntryPath = sourceRoot;
                        context.EntryIndex = jobIndex;
                        context.RemoteObject = fileItem;
                        context.Tracker = record;
                        context.FileSizeKb = fileSizeKb;
                        context.Values = fields;
                        context.DoNotImportWithErrors = _isDonotImportWithError;
                        context.ParentFolder = parentSource;
                        context.IsEntry = isRootItem;
                        context.DocumentVersion = itemTag;
                    }
                    catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.btw(), itemPath, ex.Message); }
                    try
                    {
                        // iatfD runs only when IndexFile accepts the remote item for this source
                        // path. Otherwise the context is built but never used.
                        if (IndexFile(fileItem, itemPath, sourceRoot, jobIndex))
                        {
                            iatfD(context);
                        }
                    }
                    catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.btx(), itemPath, ex.Message); }
                    try
                    {
                        // _docSetFolder is instance state set outside this method. When it is set
                        // and either list check is true, a document set version is captured after
                        // the file import. The fourth argument is false exactly when
                        // __n1c5b1d8e326d96069b1abf1a() is true, and ErrorMessage is set to the
                        // folder's relative URL.
                        if (_docSetFolder != null)
                        {
                            if (_docSetFolder.GetList().rlHaW() || _docSetFolder.GetList().__n1c5b1d8e326d96069b1abf1a())
                            {
                                bool keepPermissions = true;
                                if (_docSetFolder.GetList().__n1c5b1d8e326d96069b1abf1a())
                                {
                                    keepPermissions = false;
                                }
                                MetadataUpdater.CaptureDocumentSetVersion(_docSetFolder.GetList(), _docSetFolder.GetList().GetObjectId(), _docSetFolder.RelativeUrl, keepPermissions, "");
                                ErrorMessage = _docSetFolder.RelativeUrl;
                            }
                        }
                    }
                    catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.bty(), itemPath, ex.Message); }
                }
                else if (FileSystemHelper.DirectoryExists(itemPath))
                {
                    // For directories a positive RecordCounts entry does not skip the item. It
                    // marks it as not new, so the event entry, system-directory check, renaming
                    // and folder creation are skipped, but its children are still walked and each
                    // is checked on its own.
                    if (OverwriteExisting && OverwriteExisting && RecordCounts != null && RecordCounts.ContainsKey(itemPath))
                    {
                        int count = RecordCounts[itemPath];
                        if (count > 0)
                        {
                            isNewItem = false;
                        }
                    }
                    // Unlike the file branch, EvalLimitReached is not updated here. The refusal is
                    // only logged before returning.
                    if (!CanImportFiles)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.btz(), Messages.bpu(), jobIndex);
                        return;
                    }
                    if (isNewItem)
                    {
                        WriteEventEntry(jobIndex, itemPath, targetName, DateTime.Now);
                    }
                    string folderName = string.Empty;
                    string targetFolderName = string.Empty;
                    string targetFolderPath = string.Empty;
                    DocumentSource folderSource = null;
                    string[] pending = null;
                    try
                    {
                        // Existing folders skip the system-directory check, so an already recorded
                        // folder is traversed even if it would be rejected here.
                        if (isNewItem && FileSystemHelper.IsSystemDirectory(itemPath))
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), jobIndex, itemPath, Messages.bua());
                            return;
                        }
                    }
                    catch (System.Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.bub(), itemPath, ex.Message);
                    }
                    try
                    {
                        // Trailing backslashes are trimmed first, so "C:\data\docs\" yields "docs"
                        // instead of an empty name.
                        folderName = FileSystemHelper.GetFileName(itemPath.TrimEnd('\\'));
                        fields = FindRecordFields(itemPath, sourceRoot, jobIndex, true);
                        // New folders get the renamed target name from BuildFolderName using the
                        // rename pattern and fields. Existing folders keep their source name so
                        // they resolve to the folder already in the target.
                        if (isNewItem)
                        {
                            targetFolderName = BuildFolderName(itemPath, folderName, renamePattern, true, fields, ref isValidName, ref rejectReason, false);
                        }
                        else
                        {
                            targetFolderName = folderName;
                        }
                    }
                    catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.buc(), itemPath, ex.Message); }
                    try
                    {
                        // Same segment chain as in the file branch, except that no segment is
                        // created as a document set. The only segments that become the new parent
                        // are those that pass the content-type test below.
                        if (TaskType == Messages.bke() || TaskType == Messages.bkf() || TaskType == Messages.bkh() || TaskType == Messages.bkg())
                        {
                            if (!string.IsNullOrEmpty(extraFolders))
                            {
                                string[] segments = extraFolders.Split(new char[] { '/' }, System.StringSplitOptions.RemoveEmptyEntries);
                                foreach (string segment in segments)
                                {
                                    if (!string.IsNullOrWhiteSpace(segment))
                                    {
                                        string segmentName = BuildFolderName(itemPath, segment, string.Empty, true, null, ref isValidName, ref rejectReason, true);
                                        targetFolderPath = targetUrl + Messages.Й() + segmentName;
                                        DocumentSource segmentSource = ResultStream.GetItemAtUrl(segmentName, targetFolderPath);
                                        FileImportRequest segmentRequest = new FileImportRequest();
                                        segmentRequest.SourcePath = itemPath;
                                        segmentRequest.EntryPath = sourceRoot;
                                        segmentRequest.ParentFolder = parentSource;
                                        segmentRequest.ParentList = ResultStream;
                                        segmentRequest.Folder = segmentSource;
                                        segmentRequest.EntryIndex = jobIndex;
                                        segmentRequest.IsCreateAsDocumentSet = false;
                                        segmentRequest.IsNewFolder = true;
                                        segmentRequest.IsUpdateMetadata = false;
                                        // A failed segment ends the folder with Result -32.
                                        // Instead of recording a file size, the folder is scanned
                                        // through ScanFolderWithFilter against the failed
                                        // segment's URL before the record is written, and none of
                                        // its contents are imported.
                                        if (!ImportFile(segmentRequest))
                                        {
                                            record.Result = -32;
                                            record.Remarks = Messages.btt();
                                            if (IsTaskValidationRun)
                                            {
                                                record.Status = Messages.bfr();
                                            }
                                            else
                                            {
                                                record.Status = Messages.bud();
                                            }
                                            ScanFolderWithFilter(jobIndex, ResultStream.GetFullUrl(), itemPath, segmentSource.GetFullUrl(), "");
                                            WriteMainEntry(record);
                                            return;
                                        }
                                        // The segment becomes the new parent only when headers are
                                        // included, or when the segment has no such object, or
                                        // when its Id does not start with the bqf prefix.
                                        // Otherwise later segments and the folder are placed under
                                        // the previous target.
                                        if (IsTaskValidationRun || (object)segmentSource.GetContentType() == null || (object)segmentSource.GetContentType() != null && !segmentSource.GetContentType().Id.StartsWith(Messages.bqf(), System.StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            parentSource = segmentSource;
                                            targetUrl = segmentSource.RelativeUrl;
                                        }
                                    }
                                }
                            }
                        }
                    }
                    catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.btu(), itemPath, ex.Message); }
                    try
                    {
                        // The folder goes under whatever targetUrl the segment loop left, which is
                        // still the request's RelativePath when no segment moved it.
                        targetFolderPath = targetUrl + Messages.Й() + targetFolderName;
                        folderSource = ResultStream.GetItemAtUrl(targetFolderName, targetFolderPath);
                    }
                    catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.bue(), itemPath, ex.Message); }
                    try
                    {
                        if (!ImportSettings.dkw.dgc)
                        {
                            // When dgc is false, the isAtLevel argument is replaced by
                            // IsFolderAtLevel on the entry and source paths with dgd.
                            isAtLevel = IsFolderAtLevel(request.EntryPath, request.SourcePath, ImportSettings.dkw.dgd);
                        }
                        // Folder creation, child recursion and the final version capture all run
                        // only when ProcessFolderEntry returns true. Otherwise the folder and
                        // everything under it is left out.
                        if (ProcessFolderEntry(folderSource, itemPath, sourceRoot, jobIndex, isNewItem, request.IsEntry, isAtLevel))
                        {
                            try
                            {
                                if (isNewItem)
                                {
                                    // Only new folders with IsCreateTopLevelFolder set are
                                    // created. Creation updates metadata from the directory fields
                                    // passed in rDkQt. If it fails, the call returns before any
                                    // child is visited.
                                    if (createFolder)
                                    {
                                        FileImportRequest folderRequest = new FileImportRequest();
                                        folderRequest.SourcePath = itemPath;
                                        folderRequest.EntryPath = sourceRoot;
                                        folderRequest.ParentFolder = parentSource;
                                        folderRequest.ParentList = ResultStream;
                                        folderRequest.Folder = folderSource;
                                        folderRequest.EntryIndex = jobIndex;
                                        // When the value reported by this remote object is above
                                        // 2, the folder inherits IsCreateAsDocumentSet from the request. At 2 or
                                        // below, IsCreateAsDocumentSet is always set to true.
                                        if ((int)folderSource.GetWeb().GetObjectVersion().GetServerFamily() > 2)
                                        {
                                            folderRequest.IsCreateAsDocumentSet = request.CanAllowDocumentSet;
                                        }
                                        else
                                        {
                                            folderRequest.IsCreateAsDocumentSet = true;
                                        }
                                        folderRequest.IsNewFolder = false;
                                        folderRequest.IsUpdateMetadata = true;
                                        folderRequest.rDkQt = fields;
                                        folderRequest.IsEntry = isRootItem;
                                        if (!ImportFile(folderRequest))
                                        {
                                            return;
                                        }
                                    }
                                }
                            }
                            catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.buf(), itemPath, ex.Message); }
                            try
                            {
                                // Files are listed for FilesOnly, TopLevelFilesOnly and
                                // AllFilesAndFolders. Subfolders are handled further down for
                                // FoldersOnly, FilesOnly and AllFilesAndFolders, so
                                // TopLevelFilesOnly never descends and FoldersOnly never imports
                                // files.
                                if (traversal == FolderTraversalOption.FilesOnly || traversal == FolderTraversalOption.TopLevelFilesOnly || traversal == FolderTraversalOption.AllFilesAndFolders)
                                {
                                    string[] files = null;
                                    string childTargetUrl = string.Empty;
                                    try
                                    {
                                        // Long paths are listed through FileHelper.ListFiles with
                                        // TopDirectoryOnly, so only the files directly in this
                                        // directory are returned, matching Directory.GetFiles.
                                        if (!FileSystemHelper.IsLongPath(itemPath))
                                        {
                                            files = System.IO.Directory.GetFiles(itemPath);
                                        }
                                        else
                                        {
                                            long fileBytes = 0;
                                            files = FileHelper.ListFiles(itemPath, SearchOption.TopDirectoryOnly, true, out fileBytes).ToArray();
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        // For path-length, security and access errors the listing
                                        // is retried through FileHelper.ListFiles and the error is
                                        // logged. Other errors are only logged.
                                        if (ex is System.IO.PathTooLongException || ex is System.Security.SecurityException || ex is System.UnauthorizedAccessException)
                                        {
                                            long fileBytes = 0;
                                            files = FileHelper.ListFiles(itemPath, SearchOption.TopDirectoryOnly, true, out fileBytes).ToArray();
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.bug(), Messages.buh(), itemPath, ex.Message);
                                        }
                                        else
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.bug(), itemPath, ex.Message);
                                        }
                                    }
                                    // With a created folder, children go inside it. Without one,
                                    // they go to the current targetUrl, so the directory's
                                    // contents are flattened into its parent location.
                                    if (createFolder)
                                    {
                                        childTargetUrl = folderSource.RelativeUrl;
                                    }
                                    else
                                    {
                                        childTargetUrl = targetUrl;
                                    }
                                    // Each file is handled by a nested ProcessItem call that takes
                                    // the file branch. IsCreateTopLevelFolder is false only for
                                    // FilesOnly, so under that option every nested subfolder is
                                    // also flattened into the same target.
                                    foreach (string file in files)
                                    {
                                        FolderImportRequest childRequest = new FolderImportRequest();
                                        childRequest.SourcePath = file;
                                        childRequest.DestinationPath = targetName;
                                        childRequest.EntryPath = sourceRoot;
                                        childRequest.IsCreateTopLevelFolder = !(traversal == FolderTraversalOption.FilesOnly);
                                        childRequest.EntryIndex = jobIndex;
                                        childRequest.RelativePath = childTargetUrl;
                                        childRequest.FolderImportOption = traversal;
                                        childRequest.ParentFolder = parentSource;
                                        childRequest.IsEntry = false;
                                        ProcessItem(childRequest, isAtLevel);
                                        // ClearProperties runs after every nested call, so
                                        // whatever it resets is cleared before the next sibling.
                                        // It pairs with the LoadFileProperties call in the file
                                        // branch.
                                        ClearProperties();
                                    }
                                    // With OverwriteExisting on and not TopLevelFilesOnly,
                                    // RecordCounts entries valued -1 that are existing directories
                                    // whose parent equals itemPath, compared in lower case, are
                                    // processed here first. For example, itemPath C:\src with an
                                    // entry C:\src\old = -1 processes C:\src\old now, and the
                                    // subfolder loop later skips it.
                                    if (OverwriteExisting && traversal != FolderTraversalOption.TopLevelFilesOnly)
                                    {
                                        try
                                        {
                                            // The StartsWith test compares a key with its own
                                            // parent path plus a backslash, so the filtering that
                                            // matters comes from the -1 value, the existence check
                                            // and the parent comparison.
                                            pending = RecordCounts.Where(m => m.Value == -1 && m.Key.StartsWith((System.IO.Directory.GetParent(m.Key).FullName + "\\")) && System.IO.Directory.Exists(m.Key) && System.IO.Directory.GetParent(m.Key).FullName.ToLower() == itemPath.ToLower()).Select(m => m.Key).ToArray();
                                            foreach (string pendingPath in pending)
                                            {
                                                // Pending folders go to the same child URL as files.
                                                // CanAllowDocumentSet is not set for them, unlike
                                                // regular subfolders.
                                                FolderImportRequest pendingRequest = new FolderImportRequest();
                                                pendingRequest.SourcePath = pendingPath;
                                                pendingRequest.DestinationPath = targetName;
                                                pendingRequest.EntryPath = sourceRoot;
                                                pendingRequest.IsCreateTopLevelFolder = !(traversal == FolderTraversalOption.FilesOnly);
                                                pendingRequest.EntryIndex = jobIndex;
                                                pendingRequest.RelativePath = childTargetUrl;
                                                pendingRequest.FolderImportOption = traversal;
                                                pendingRequest.ParentFolder = parentSource;
                                                pendingRequest.IsEntry = false;
                                                ProcessItem(pendingRequest, isAtLevel);
                                                ClearProperties();
                                            }
                                        }
                                        catch (System.Exception ex)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.bui(), itemPath, ex.Message);
                                        }
                                    }
                                }
                            }
                            catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.buj(), itemPath, ex.Message); }
                            try
                            {
                                if (traversal == FolderTraversalOption.FoldersOnly || traversal == FolderTraversalOption.FilesOnly || traversal == FolderTraversalOption.AllFilesAndFolders)
                                {
                                    string[] subFolders = null;
                                    string subTargetUrl = string.Empty;
                                    bool inheritFlag = true;
                                    try
                                    {
                                        if (!FileSystemHelper.IsLongPath(itemPath))
                                        {
                                            subFolders = System.IO.Directory.GetDirectories(itemPath);
                                        }
                                        else
                                        {
                                            subFolders = FileSystemHelper.ListFiles(itemPath, SearchOption.TopDirectoryOnly, true).ToArray();
                                        }
                                    }
                                    catch (System.Exception ex)
                                    {
                                        if (ex is System.IO.PathTooLongException || ex is System.Security.SecurityException || ex is System.UnauthorizedAccessException)
                                        {
                                            subFolders = FileSystemHelper.ListFiles(itemPath, SearchOption.TopDirectoryOnly, true).ToArray();
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.buk(), Messages.buh(), itemPath, ex.Message);
                                        }
                                        else
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.buk(), itemPath, ex.Message);
                                        }
                                    }
                                    // In a validation run the subfolder target depends only on
                                    // createFolder. Content types are not consulted.
                                    if (IsTaskValidationRun)
                                    {
                                        if (createFolder)
                                        {
                                            subTargetUrl = folderSource.RelativeUrl;
                                        }
                                        else
                                        {
                                            subTargetUrl = targetUrl;
                                        }
                                    }
                                    else
                                    {
                                        if (createFolder)
                                        {
                                            // When the created folder has no content type,
                                            // _folderCType decides. If it is missing or its Id
                                            // lacks the bqf prefix, subfolders go inside the new
                                            // folder. If the prefix matches, they go beside it
                                            // under targetUrl.
                                            if ((object)folderSource.GetContentType() == null)
                                            {
                                                if ((object)_folderCType == null)
                                                {
                                                    subTargetUrl = folderSource.RelativeUrl;
                                                }
                                                else
                                                {
                                                    if (!_folderCType.Id.StartsWith(Messages.bqf(), System.StringComparison.InvariantCultureIgnoreCase))
                                                    {
                                                        subTargetUrl = folderSource.RelativeUrl;
                                                    }
                                                    else
                                                    {
                                                        subTargetUrl = targetUrl;
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                // A folder whose own content type lacks the bqf
                                                // prefix always takes its subfolders inside.
                                                if (!folderSource.GetContentType().Id.StartsWith(Messages.bqf(), System.StringComparison.InvariantCultureIgnoreCase))
                                                {
                                                    subTargetUrl = folderSource.RelativeUrl;
                                                }
                                                else
                                                {
                                                    // The same above-2 check decides whether folders
                                                    // under a bqf-prefixed target still go inside the
                                                    // new folder. In that case inheritFlag is cleared,
                                                    // so subfolders get CanAllowDocumentSet = false.
                                                    if (folderSource.GetContentType().Id.StartsWith(Messages.bqf(), System.StringComparison.InvariantCultureIgnoreCase) && (int)folderSource.GetWeb().GetObjectVersion().GetServerFamily() > 2)
                                                    {
                                                        subTargetUrl = folderSource.RelativeUrl;
                                                        inheritFlag = false;
                                                    }
                                                    else
                                                    {
                                                        subTargetUrl = targetUrl;
                                                    }
                                                }
                                            }
                                        }
                                        else
                                        {
                                            subTargetUrl = targetUrl;
                                        }
                                    }
                                    // A non-entry folder clears isAtLevel, so its subfolders
                                    // receive false. The entry folder passes its value down
                                    // unchanged. Where dgc is false, each call recomputes the
                                    // value anyway before ProcessFolderEntry.
                                    if (!request.IsEntry)
                                    {
                                        if (isAtLevel)
                                        {
                                            isAtLevel = false;
                                        }
                                    }
                                    foreach (string subFolder in subFolders)
                                    {
                                        // Folders already handled as pending are skipped, compared
                                        // without regard to case, so they are not imported twice.
                                        if (pending != null && pending.Contains(subFolder, StringComparer.OrdinalIgnoreCase))
                                        {
                                            continue;
                                        }
                                        // Subfolders follow the same request layout as files, but
                                        // they target subTargetUrl and carry CanAllowDocumentSet.
                                        FolderImportRequest subRequest = new FolderImportRequest();
                                        subRequest.SourcePath = subFolder;
                                        subRequest.DestinationPath = targetName;
                                        subRequest.EntryPath = sourceRoot;
                                        subRequest.IsCreateTopLevelFolder = !(traversal == FolderTraversalOption.FilesOnly);
                                        subRequest.EntryIndex = jobIndex;
                                        subRequest.RelativePath = subTargetUrl;
                                        // CanAllowDocumentSet only stays true down the tree while every ancestor
                                        // passed it on, and it is turned off permanently once
                                        // inheritFlag is cleared.
                                        subRequest.CanAllowDocumentSet = item.CanAllowDocumentSet && inheritFlag;
                                        subRequest.FolderImportOption = traversal;
                                        subRequest.ParentFolder = parentSource;
                                        subRequest.IsEntry = false;
                                        ProcessItem(subRequest, isAtLevel);
                                        ClearProperties();
                                    }
                                }
                            }
                            catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.bul(), itemPath, ex.Message); }
                            try
                            {
                                // After all children have been processed, a folder whose type Id
                                // in _folderCType starts with the bqf prefix gets a document set
                                // version captured when either list check is true. The fourth
                                // argument is the negation of __n1c5b1d8e326d96069b1abf1a(), as in
                                // the file branch, and ErrorMessage is set to the folder's URL.
                                if (_folderCType != null && _folderCType.Id.StartsWith(Messages.bqf(), System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    if (folderSource.GetList().rlHaW() || folderSource.GetList().__n1c5b1d8e326d96069b1abf1a())
                                    {
                                        MetadataUpdater.CaptureDocumentSetVersion(folderSource.GetList(), folderSource.GetList().GetObjectId(), folderSource.RelativeUrl, !folderSource.GetList().__n1c5b1d8e326d96069b1abf1a(), "");
                                        ErrorMessage = folderSource.RelativeUrl;
                                    }
                                }
                            }
                            catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.bty(), itemPath, ex.Message); }
                        }
                    }
                    catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.bum(), itemPath, ex.Message); }
                }
                else if (string.IsNullOrEmpty(itemPath.Trim()))
                {
                    try
                    {
                        // A blank source path creates only the NewFolder segment chain, for the
                        // same four task types. No file or folder content is imported.
                        if (TaskType == Messages.bke() || TaskType == Messages.bkf() || TaskType == Messages.bkh() || TaskType == Messages.bkg())
                        {
                            if (!string.IsNullOrEmpty(extraFolders))
                            {
                                // Unlike the other branches, empty entries are kept here. "a//b"
                                // gives ["a","","b"], three segments, and only "b" is requested as
                                // a document set. Every entry, including empty ones, goes through
                                // BuildFolderName.
                                string[] segments = extraFolders.Split('/');
                                bool isLast = false;
                                bool hasSegment = false;
                                int level = 1;
                                foreach (string segment in segments)
                                {
                                    isLast = false;
                                    // hasSegment is set to true on every pass before use, so each
                                    // segment request asks for a metadata update.
                                    hasSegment = true;
                                    if (level == segments.Count())
                                    {
                                        isLast = true;
                                    }
                                    string segmentName = BuildFolderName(itemPath, segment, string.Empty, true, null, ref isValidName, ref rejectReason, true);
                                    string segmentPath = targetUrl + Messages.Й() + segmentName;
                                    DocumentSource segmentSource = ResultStream.GetItemAtUrl(segmentName, segmentPath);
                                    // The directory-form fields are looked up again for each
                                    // segment and attached through rDkQt.
                                    fields = FindRecordFields(itemPath, sourceRoot, jobIndex, true);
                                    FileImportRequest segmentRequest = new FileImportRequest();
                                    segmentRequest.SourcePath = itemPath;
                                    segmentRequest.EntryPath = sourceRoot;
                                    segmentRequest.ParentFolder = parentSource;
                                    segmentRequest.ParentList = ResultStream;
                                    segmentRequest.Folder = segmentSource;
                                    segmentRequest.EntryIndex = jobIndex;
                                    segmentRequest.IsCreateAsDocumentSet = isLast;
                                    segmentRequest.IsNewFolder = true;
                                    segmentRequest.IsUpdateMetadata = hasSegment;
                                    segmentRequest.rDkQt = fields;
                                    // A failed segment returns silently, with no record written
                                    // and no later segments created.
                                    if (!ImportFile(segmentRequest))
                                    {
                                        return;
                                    }
                                    // Only targetUrl advances. parentSource stays as given, so
                                    // every segment request carries the original ParentFolder.
                                    targetUrl = segmentSource.RelativeUrl;
                                    level++;
                                }
                            }
                        }
                    }
                    catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.bun(), itemPath, ex.Message); }
                }
                else
                {
                    // A path that is neither an existing file, an existing directory nor blank is
                    // rejected with Result -100. It is counted in RejectedCount and written with a
                    // status that depends on IsTaskValidationRun, while the Remarks text is the
                    // same in both cases.
                    record.EntryIndex = jobIndex;
                    record.SourcePath = itemPath;
                    record.DestinationPath = targetName;
                    record.Result = -100;
                    if (IsTaskValidationRun)
                    {
                        statusMessage = Messages.buo();
                        detailMessage = Messages.bup();
                    }
                    else
                    {
                        statusMessage = Messages.buq();
                        detailMessage = Messages.bup();
                    }
                    record.Status = statusMessage;
                    record.Remarks = detailMessage;
                    // dmo is restamped so the rejected record carries the time it was written
                    // rather than the start of the call.
                    record.dmo = DateTime.Now;
                    RejectedCount++;
                    WriteMainEntry(record);
                }
            }
            catch (System.Exception ex) { ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), itemPath, ex.Message); }
        }
    }

}
