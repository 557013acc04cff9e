/*
 * Imports a local folder tree into a remote library, one folder and its contents at a time.
 * CopyFolder works out a folder's target name from the metadata settings or imported rows, creates
 * or checks the matching remote folder, fills the shared per-record fields (ResultNumber, fb,
 * ResultRemarks, fc and others) and writes one log entry for the folder. It then hands each file
 * to ImportFile and calls itself for each subdirectory, dividing its progress share among the
 * folder's entries. A false return tells the caller to count that share as done. The smaller
 * helpers each wrap one remote operation (rename, check out, undo, check in, version read) and
 * turn any exception into a false result plus message text instead of rethrowing. The template
 * helpers fill placeholder tokens from instance fields, including the fc timestamp that CopyFolder
 * sets for each record.
 */
namespace DocumentImport {
	/// <summary>
	/// Class that performs the import operation from Local Drives to your SharePoint environment
	/// </summary>
	public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation {
		/// <summary>
		/// This method performs the import operation. This import operation includes importing the folders, documents within it. NTFS and Metadatas can be mapped as per the specified export settings. This method will get called recurse for each sub directory. To perform the operations incrementaly, the steps that used to perform single folder import is used inside this method.
		/// </summary>
		/// <param name="sourcePath">specifies the full path of the file or folder.</param>
		/// <param name="targetPath">specifies the location path where the file or folder has to imported.</param>
		/// <param name="createSubFolder">specifies whether to create the subfolder in the destination folder or not.</param>
		private bool CopyFolder(string sourcePath, string targetPath, bool createSubFolder, double progressShare)
        {
            // Starts as true so that when createSubFolder is false the folder step is skipped and
            // the later checks see no failure.
            bool result = true;
            string errorText;
            BdcFields.SharePointItem folderItem;
            string itemName;
            string targetFolderPath;
            string[] files = null;
            string[] directories = null;
            bool isRemote = false;
            // A failed listing is only logged and leaves files null, so the file loop below is
            // skipped for this folder. The same holds for directories and the subfolder loop.
            try
            {
                files = global::System.IO.Directory.GetFiles(sourcePath);
            }
            catch (global::System.Exception ex)
            {
                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.cok(), ex.Message);
            }
            try
            {
                directories = global::System.IO.Directory.GetDirectories(sourcePath);
            }
            catch (global::System.Exception ex)
            {
                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.col(), ex.Message);
            }
            // When the full path ends with the ο() string, GetDirectoryName drops that trailing
            // part so the text after the last ο() is a real name. For a root path GetDirectoryName
            // returns null, and the null check then yields an empty name.
            string fullPath = global::System.IO.Path.GetFullPath(sourcePath);
            if (fullPath.EndsWith(Resources.ResourceStrings.ο()))
            {
                fullPath = global::System.IO.Path.GetDirectoryName(fullPath);
            }
            itemName = (fullPath == null || fullPath.Length <= 0) ? "" : fullPath.Substring(fullPath.LastIndexOf(Resources.ResourceStrings.ο())+1);
            string mappedName = string.Empty;
            global::System.Data.DataRow metadataRow = null;
            string formulaError = string.Empty;
            bool isUpdated;
            bool isLocked;
            // metadataRows is a field, not a local. If ZLQ3L is null or matches none of the three
            // values below, it keeps whatever the previous call left in it.
            string batchMode = ZLQ3L;
            if (batchMode != null)
            {
                // In the first two modes rows are looked up by ObjectUrl, the import root, not by
                // this folder's own path. The second mode takes only the first table row while
                // IsBatchFileCurrent is set.
                if (batchMode == Resources.ResourceStrings.ayu())
                {
                    if (ImportedMetadataTable != null)
                    {
                        metadataRows = FindMetadataRows(ObjectUrl);
                    }
                }
                else if (batchMode == Resources.ResourceStrings.azn())
                {
                    if (ImportedMetadataTable != null)
                    {
                        if (IsBatchFileCurrent)
                        {
                            metadataRows = new global::System.Data.DataRow[] {ImportedMetadataTable.Rows[0]};
                        }
                        else
                        {
                            metadataRows = FindMetadataRows(ObjectUrl);
                        }
                    }
                }
                else if (batchMode == Resources.ResourceStrings.ª())
                {
                    // Unlike the other modes, this one does not test ImportedMetadataTable for null first, so it
                    // needs a loaded table with at least one row.
                    metadataRows = new global::System.Data.DataRow[] {ImportedMetadataTable.Rows[0]};
                }
            }
            // Only the first matching row is used for naming. When no table or no rows are
            // available, metadataRow stays null, and the Formula option passes that null to
            // ProcessTable.
            if (ImportedMetadataTable != null && metadataRows != null && metadataRows.Length > 0)
            {
                metadataRow = metadataRows[0];
            }
            // Without gb the folder keeps its own name from the path. With gb, the chosen option
            // replaces it. Any option not listed leaves mappedName empty.
            if (gb != null)
            {
                switch (gb.MetadataSettings.FolderNameOption)
                {
                    case Pelvera.DocKIT.Controls.NameOptions.Static:
                        mappedName = gb.MetadataSettings.FolderName;
                        break;
                    case Pelvera.DocKIT.Controls.NameOptions.MetaData:
                        // When no row is available the name stays empty. ubryP is set, which later
                        // makes the folder's record write a CSV row and a validation remark.
                        if (metadataRows != null && metadataRows.Length > 0)
                        {
                            mappedName = metadataRow[gb.MetadataSettings.FolderName].ToString();
                            ct = true;
                        }
                        else
                        {
                            ct = false;
                            ubryP = true;
                        }
                        break;
                    case Pelvera.DocKIT.Controls.NameOptions.Formula:
                        mappedName = ProcessTable(Resources.ResourceStrings.com(), metadataRow, ObjectUrl, false, out formulaError);
                        break;
                    case Pelvera.DocKIT.Controls.NameOptions.OriginalName:
                        mappedName = itemName;
                        break;
                }
                itemName = mappedName;
            }
            // RLMqM is cleared before each recursive call below, so only the value it held on
            // entry to this call affects this folder's name.
            itemName = BuildAlternateName(itemName, RLMqM);
            targetFolderPath = targetPath;
            // An empty name, for example from MetaData naming with no rows, puts no segment on the
            // path, so this folder's files land directly in targetPath.
            if (createSubFolder && itemName.Length > 0)
            {
                targetFolderPath = string.Concat(targetFolderPath, Resources.ResourceStrings.Ρ(), itemName);
            }
            // Resets the per-record fields that SaveRecord and WriteMainLogEntry read.
            // ResultNumber 0 and empty remarks mean no outcome yet, and fc stamps the record time.
            // fk counts folders attempted, and fl counts the successful ones.
            folderItem = AppConfig.UserResolver.Ifpm9(targetFolderPath);
            folderItem.DateFormat = string.Concat(AppConfig2.DateFormats.dbh, Resources.ResourceStrings.Ө(), AppConfig2.DateFormats.TimeFormat);
            folderItem.UserIdQueryType = AppConfig2.DateFormats.NR9L9Z;
            ey = Resources.ResourceStrings.con();
            ez = Resources.ResourceStrings.coo();
            XPmaEZ = sourcePath;
            fa = folderItem.DisplayUrl;
            ResultNumber = 0;
            ResultRemarks = "";
            fb = "";
            fd = Resources.ResourceStrings.ati();
            fe = Resources.ResourceStrings.ati();
            fc = global::System.DateTime.Now;
            fk++;
            // Because of short-circuit evaluation, ProcessDocument runs only when createSubFolder
            // is true. If it returns false, no folder is created and no log entry is written.
            // Whether the contents are still processed then depends on cp below.
            if (createSubFolder && ProcessDocument(folderItem, sourcePath, targetPath, progressShare))
            {
                isUpdated = false;
                isLocked = false;
                errorText = string.Empty;
                try
                {
                    if (!folderItem.Exists)
                    {
                        // Remote creation through gl.aab is used only when gr.Id has the bxf()
                        // prefix and gl.dbn is set. On success, later files go under the folder's
                        // ServerUrl. On failure the parent targetPath is kept and ResultNumber -1
                        // with fb bxi() stays on the record, because the failure branch in the
                        // finally block only rewrites non-remote failures.
                        if (gr != null && gr.Id.StartsWith(Resources.ResourceStrings.bxf(), global::System.StringComparison.InvariantCultureIgnoreCase) && gl != null && gl.dbn)
                        {
                            ey = Resources.ResourceStrings.bxg();
                            ez = Resources.ResourceStrings.bxh();
                            RecordElapsedTime();
                            isRemote = true;
                            result = gl.aab(targetPath, gr.Id, itemName, true);
                            if (result)
                            {
                                isLocked = true;
                                targetFolderPath = folderItem.ServerUrl;
                            }
                            else
                            {
                                targetFolderPath = targetPath;
                                ResultNumber = -1;
                                fb = Resources.ResourceStrings.bxi();
                            }
                            SaveRecord(folderItem.DisplayUrl, ObjectUrl, fc, ei);
                        }
                        else
                        {
                            // isRemote is decided here without creating anything remotely; it only
                            // makes a successful ExistsOnServer call also mark the folder as
                            // locked.
                            if (gr != null && gr.Id.StartsWith(Resources.ResourceStrings.bxf(), global::System.StringComparison.InvariantCultureIgnoreCase) && gl != null && gl.dbo)
                            {
                                isRemote = true;
                            }
                            else
                            {
                                isRemote = false;
                            }
                            try
                            {
                                result = folderItem.ExistsOnServer();
                                if (isRemote)
                                {
                                    isLocked = true;
                                }
                            }
                            catch (global::System.Exception ex)
                            {
                                result = false;
                                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.cop(), ex.Message);
                                try
                                {
                                    var locatedItem = ItemLocator.Ifpm9(folderItem.DisplayUrl);
                                    string relativeUrl = string.Empty;
                                    if (locatedItem != null)
                                    {
                                        relativeUrl = locatedItem.__nd8854e557838932bfe799d76().RelativeUrl;
                                    }
                                    result = folderItem.UpdateItem(libraryIdentity, relativeUrl);
                                }
                                catch (global::System.Exception updateEx)
                                {
                                    result = false;
                                    errorText = updateEx.Message;
                                    Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.coq(), updateEx.Message);
                                }
                            }
                            if (result)
                            {
                                isUpdated = true;
                            }
                            // _isNewFolderCreated is set when the folder was either updated or locked, and is
                            // used outside this method.
                            _isNewFolderCreated = (isUpdated || isLocked);
                            SaveRecord(folderItem.DisplayUrl, ObjectUrl, fc, ei);
                        }
                    }
                    else
                    {
                        // The folder already exists, so isUpdated and isLocked stay false and
                        // result stays true. The finally block then records cor() for a remote
                        // library or cos() otherwise.
                        isLocked = false;
                        if (gr != null && gr.Id.StartsWith(Resources.ResourceStrings.bxf(), global::System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            isRemote = true;
                        }
                    }
                }
                catch (global::System.Exception ex)
                {
                    result = false;
                    errorText = ex.Message;
                    Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.ckx(), Resources.ResourceStrings.btc(), errorText);
                }
                finally
                {
                    // The finally block runs whether or not the try block threw, so every
                    // attempted folder gets exactly one WriteMainLogEntry call. The status in fb
                    // reflects remote versus local and locked versus updated.
                    if (result)
                    {
                        ResultNumber = 1;
                        if (isRemote)
                        {
                            if (isLocked)
                            {
                                fb = Resources.ResourceStrings.cmz();
                            }
                            else
                            {
                                fb = Resources.ResourceStrings.cor();
                            }
                        }
                        else if (isUpdated)
                        {
                            fb = Resources.ResourceStrings.cnb();
                        }
                        else
                        {
                            fb = Resources.ResourceStrings.cos();
                        }
                        fl++;
                        // The content-type step runs only when the folder option is not
                        // DoNotChange and neither cq nor cw is set.
                        if (gb!=null && gb.MetadataSettings.FolderContentTypeOption != Pelvera.DocKIT.Controls.ContentTypeOptions.DoNotChange)
                        {
                            if (result && !cq && !cw)
                            {
                                try
                                {
                                    if (gr!=null && gr.Id.StartsWith(Resources.ResourceStrings.bxf(), global::System.StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (isRemote && gl!=null && gl.dbo)
                                        {
                                            folderItem.anfto();
                                        }
                                    }
                                    // LoadProperties overwrites result. A false value here marks
                                    // the folder as failed, and the method then returns false
                                    // before importing any of its files.
                                    result = folderItem.LoadProperties();
                                    if (gr!=null && gr.Id.StartsWith(Resources.ResourceStrings.bxf(), global::System.StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (isLocked && isRemote && gl!=null && gl.dbo)
                                        {
                                            ey = Resources.ResourceStrings.bxl();
                                            ez = Resources.ResourceStrings.bxm();
                                            RecordElapsedTime();
                                            var lockedItem = ItemLocator.Ifpm9(folderItem.DisplayUrl);
                                            lockedItem.__n079de98cf001b6659e518dbe();
                                        }
                                    }
                                }
                                catch (global::System.Exception ex)
                                {
                                    result = false;
                                    errorText = ex.Message;
                                    Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.ckx(), Resources.ResourceStrings.btc(), errorText);
                                }
                                finally
                                {
                                    // On success fb is replaced with cnh() only where no more
                                    // specific status was already set. On failure cni() is
                                    // combined with the earlier updated or locked status, so the
                                    // record keeps both.
                                    if (result)
                                    {
                                        if (isRemote)
                                        {
                                            if (!isLocked)
                                            {
                                                fb = Resources.ResourceStrings.cnh();
                                            }
                                        }
                                        else if (!isUpdated)
                                        {
                                            fb = Resources.ResourceStrings.cnh();
                                        }
                                    }
                                    else
                                    {
                                        fb = Resources.ResourceStrings.cni();
                                        if (isUpdated)
                                        {
                                            fb = CombinePath(fb, Resources.ResourceStrings.cnb());
                                        }
                                        else if (isLocked)
                                        {
                                            fb = CombinePath(fb, Resources.ResourceStrings.cmz());
                                        }
                                        if (errorText != string.Empty)
                                        {
                                            ResultRemarks = CombinePath(errorText, ResultRemarks);
                                        }
                                    }
                                }
                            }
                        }
                        // When the NTFS option is AssignFromMapping, permissions are mapped only
                        // if the job's user is in the site group or jq accepts the user. Otherwise
                        // a remark naming the user is added and no mapping is done.
                        global::System.Net.NetworkCredential credential = (global::System.Net.NetworkCredential)bo;
                        if (AppConfig2.NtfsOptions.qyTM0 == Pelvera.DocKIT.NTFSMappingOptions.AssignFromMapping)
                        {
                            if (IsUserInSiteGroup(credential.UserName) || jq(null, folderItem, credential.UserName, true))
                            {
                                fx = false;
                                ApplyPermissionsMapping(null, folderItem, sourcePath, true);
                            }
                            else
                            {
                                ResultRemarks = CombinePath(ResultRemarks, string.Concat(Resources.ResourceStrings.cot(), credential.UserName, Resources.ResourceStrings.cou()));
                            }
                        }
                        // Folder metadata is applied to every folder that succeeded, whatever the
                        // NTFS option.
                        ApplyFolderMetadata(folderItem);
                    }
                    else if (!isRemote)
                    {
                        ResultNumber = -1;
                        fb = Resources.ResourceStrings.cov();
                        if (errorText != string.Empty)
                        {
                            ResultRemarks = CombinePath(errorText, ResultRemarks);
                        }
                    }
                    // The summary row is upserted only while gn is unset and ct is true, and gn is
                    // then set so it is not repeated. The CSV row and remark are written every
                    // time ubryP is set.
                    if (ubryP)
                    {
                        if (!gn && ct)
                        {
                            gn = true;
                            UpsertSummaryRow();
                        }
                        WriteRowToCsv(dt, MetadataValidationMessage);
                        ResultRemarks = CombinePath(ResultRemarks, string.Concat(Resources.ResourceStrings.cnd(), MetadataValidationMessage));
                    }
                    // Adds bxn() before the cw text unless the remarks are empty or already end
                    // with ϋ(), so the pieces do not run together.
                    if (cw)
                    {
                        if (ResultRemarks != string.Empty && !ResultRemarks.EndsWith(Resources.ResourceStrings.ϋ()))
                        {
                            ResultRemarks += Resources.ResourceStrings.bxn();
                        }
                        ResultRemarks = string.Concat(ResultRemarks, Resources.ResourceStrings.cne(), dq);
                    }
                    if (approvalStatusError != "")
                    {
                        ResultRemarks = CombinePath(ResultRemarks, string.Concat(Resources.ResourceStrings.cow(), approvalStatusError));
                    }
                    if (dr != "")
                    {
                        ResultRemarks = CombinePath(ResultRemarks, string.Concat(Resources.ResourceStrings.cnf(), dr));
                    }
                    if (ds != "")
                    {
                        ResultRemarks = CombinePath(ResultRemarks, string.Concat(Resources.ResourceStrings.cng(), ds));
                    }
                    // Written after every remark piece has been added, so the log entry carries
                    // the final ResultNumber, fb and ResultRemarks for this folder.
                    WriteMainLogEntry();
                }
                // folderItem is disposed and nulled here, so the second disposal below only takes
                // effect when the folder step was skipped.
                if (folderItem != null)
                {
                    folderItem.Dispose();
                    folderItem = null;
                }
                // A failed folder stops here, before its files and subfolders. The calling loop
                // then adds this call's whole progress share to CompletedProgressUnits.
                if (!result)
                {
                    return false;
                }
            }
            if (folderItem != null)
            {
                folderItem.Dispose();
                folderItem = null;
            }
            // Each of these early false returns also makes the caller credit the full progress
            // share, because none of this folder's entries will report progress.
            if (createSubFolder && !cp)
            {
                return false;
            }
            if (AppConfig2.ExportFlags.wlNm4Z)
            {
                return false;
            }
            // The import root keeps its whole share. Any other folder splits its share evenly over
            // its files and subdirectories, counting system entries that are skipped later. For
            // example, a share of 0.5 with 3 files and 2 subfolders gives 0.1 per entry. An empty
            // or unreadable folder returns false.
            if (sourcePath != ObjectUrl)
            {
                long itemCount = 0L;
                itemCount += ((files != null) ? global::System.Linq.Enumerable.LongCount<string>(files) : 0L);
                itemCount += ((directories != null) ? global::System.Linq.Enumerable.LongCount<string>(directories) : 0L);
                if (itemCount > 0L)
                {
                    progressShare *= 1.0 / itemCount;
                }
                else
                {
                    return false;
                }
            }
            BdcFields.RemoteDocument remoteFile = null;
            string extension = null;
            // When ExportFlags.Qoere is set, files are skipped and only subfolders are walked.
            if (!AppConfig2.ExportFlags.Qoere && files != null)
            {
                try
                {
                    foreach (string filePath in files)
                    {
                        // result is reset for each file so that one failure does not mark the
                        // following files as failed or trigger extra log entries.
                        result = true;
                        if (!IsReady)
                        {
                            break;
                        }
                        if (!IsSystemFile(filePath))
                        {
                            // Splits at the last bej(). Characters before it form the base name,
                            // and the rest, starting with bej(), is kept as the extension. A name
                            // without bej() keeps its whole name and gets an empty extension.
                            string fileName = filePath.Substring(filePath.LastIndexOf(Resources.ResourceStrings.ο())+1);
                            // A file name with no dot keeps its whole name and gets an empty
                            // extension.
                            int dotIndex = fileName.LastIndexOf(Resources.ResourceStrings.bej());
                            extension = (dotIndex >= 0) ? fileName.Substring(dotIndex) : string.Empty;
                            fileName = (dotIndex >= 0) ? fileName.Substring(0, dotIndex) : fileName;
                            // File naming uses the same first metadata row as the folder. The
                            // Formula option passes the file path to ProcessTable instead of
                            // ObjectUrl.
                            if (ImportedMetadataTable!=null && metadataRows!=null && metadataRows.Length > 0)
                            {
                                metadataRow = metadataRows[0];
                            }
                            if (gb!=null)
                            {
                                switch (gb.MetadataSettings.FileNameOption)
                                {
                                    case Pelvera.DocKIT.Controls.NameOptions.Static:
                                        mappedName = gb.MetadataSettings.FileName;
                                        break;
                                    case Pelvera.DocKIT.Controls.NameOptions.MetaData:
                                        if (metadataRows!=null && metadataRows.Length > 0)
                                        {
                                            mappedName = metadataRow[gb.MetadataSettings.FileName].ToString();
                                            ct = true;
                                        }
                                        else
                                        {
                                            ct = false;
                                            ubryP = true;
                                        }
                                        break;
                                    case Pelvera.DocKIT.Controls.NameOptions.Formula:
                                        mappedName = ProcessTable(Resources.ResourceStrings.avu(), metadataRow, filePath, false, out formulaError);
                                        break;
                                    case Pelvera.DocKIT.Controls.NameOptions.OriginalName:
                                        mappedName = fileName;
                                        break;
                                }
                                fileName = mappedName;
                            }
                            // The extension is put back after mapping, so no naming option can
                            // change it. BuildTargetName then works on the full name.
                            fileName += extension;
                            fileName = BuildTargetName(fileName, false);
                            string targetFilePath = string.Concat(targetFolderPath, Resources.ResourceStrings.Ρ(), fileName);
                            try
                            {
                                remoteFile = AppConfig.UserResolver.GetFile(targetFilePath);
                                // Only when the target file exists and the setting is
                                // CreateNewFile is a free name searched for. Otherwise the
                                // existing target item is passed to ImportFile as it is.
                                if (remoteFile.Exists && AppConfig2.CheckInSettings.czp == Resources.ImportOptions.ExistingFileSettingsOptions.CreateNewFile)
                                {
                                    string baseName = fileName;
                                    // In this branch the bww() token in the prefix czv or suffix
                                    // czw is replaced by the counter. fileName is restored to
                                    // baseName after each taken candidate, so every attempt
                                    // decorates the original name. If aiq() returns zero or less,
                                    // no candidate is tried and the existing target is used.
                                    if (AppConfig2.CheckInSettings.czv.Contains(Resources.ResourceStrings.bww()) || AppConfig2.CheckInSettings.czw.Contains(Resources.ResourceStrings.bww()))
                                    {
                                        long maxCount = AppConfig2.LibraryQuery.aiq();
                                        for (int counter = 1; counter <= maxCount; counter++)
                                        {
                                            // A name with no '.' makes LastIndexOf return -1 and
                                            // Substring throw. The catch below then records the
                                            // file as failed with ResultNumber -11.
                                            extension = fileName.Substring(fileName.LastIndexOf('.'));
                                            fileName = string.Format(Resources.ResourceStrings.cek(), AppConfig2.CheckInSettings.czv.Replace(Resources.ResourceStrings.bww(), counter.ToString()), fileName.Substring(0, fileName.LastIndexOf('.')), AppConfig2.CheckInSettings.czw.Replace(Resources.ResourceStrings.bww(), counter.ToString()));
                                            fileName += extension;
                                            targetFilePath = string.Concat(targetFolderPath, Resources.ResourceStrings.Ρ(), fileName);
                                            remoteFile = AppConfig.UserResolver.GetFile(targetFilePath);
                                            // Each taken candidate raises maxCount by one, so the
                                            // loop keeps counting up until a free name is found.
                                            // For base "a.txt", counter 1 builds cek() from the
                                            // prefix with 1, "a" and the suffix with 1, then adds
                                            // ".txt". If that exists, counter 2 is tried on
                                            // "a.txt" again.
                                            if (remoteFile.Exists)
                                            {
                                                fileName = baseName;
                                                maxCount += 1L;
                                            }
                                            else if (!remoteFile.Exists)
                                            {
                                                break;
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // Without the bww() token the prefix and suffix are fixed.
                                        // baseName follows the new candidate, so each taken
                                        // attempt wraps the previous candidate's stem again
                                        // instead of starting from the original name.
                                        long maxCount = AppConfig2.LibraryQuery.aiq();
                                        for (int counter = 1; counter <= maxCount; counter++)
                                        {
                                            extension = fileName.Substring(fileName.LastIndexOf('.'));
                                            fileName = string.Format(Resources.ResourceStrings.cek(), AppConfig2.CheckInSettings.czv, fileName.Substring(0, fileName.LastIndexOf('.')), AppConfig2.CheckInSettings.czw);
                                            fileName += extension;
                                            baseName = fileName;
                                            targetFilePath = string.Concat(targetFolderPath, Resources.ResourceStrings.Ρ(), fileName);
                                            remoteFile = AppConfig.UserResolver.GetFile(targetFilePath);
                                            if (remoteFile.Exists)
                                            {
                                                fileName = baseName;
                                                maxCount += 1L;
                                            }
                                            else if (!remoteFile.Exists)
                                            {
                                                break;
                                            }
                                        }
                                    }
                                }
                                // Applies the same date format and user query to the file that the
                                // folder item received above.
                                remoteFile.DateFormat = string.Concat(AppConfig2.DateFormats.dbh, Resources.ResourceStrings.Ө(), AppConfig2.DateFormats.TimeFormat);
                                remoteFile.UserIdQuery = AppConfig2.DateFormats.NR9L9Z;
                                fy = true;
                                ImportFile(remoteFile, filePath, progressShare);
                                // DtaXyZ is incremented only when ImportFile returns without
                                // throwing.
                                DtaXyZ++;
                            }
                            catch (global::System.Exception ex)
                            {
                                // A file failure replaces ResultRemarks with the exception message
                                // rather than adding to it. The finally block writes the log
                                // entry, so only failed files get one here.
                                result = false;
                                ResultNumber = -11;
                                fb = Resources.ResourceStrings.cox();
                                ResultRemarks = ex.Message;
                                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.coy(), ex.Message);
                            }
                            finally
                            {
                                // The remote file is disposed on every path, including after a
                                // naming or import exception.
                                if (remoteFile != null)
                                {
                                    remoteFile.Dispose();
                                    remoteFile = null;
                                }
                                if (!result)
                                {
                                    WriteMainLogEntry();
                                }
                            }
                            // Writes a progress line once every 100 items, and also when handledItemCount is
                            // 0.
                            if (handledItemCount % 100 == 0)
                            {
                                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.btc(), string.Concat(Resources.ResourceStrings.btb(), handledItemCount.ToString()));
                            }
                            // Logs each time fh has grown by at least 51200 since the last logged
                            // value. For example, with lastLoggedSize 0 and fh 60000 a line is
                            // written and the next one needs fh of at least 111200.
                            if (fh >= lastLoggedSize + 51200.0)
                            {
                                lastLoggedSize = fh;
                                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.btc(), string.Concat(Resources.ResourceStrings.btd(), fh.ToString()));
                            }
                        }
                    }
                }
                catch (global::System.Exception ex)
                {
                    Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.coz(), ex.Message);
                }
                finally
                {
                    files = null;
                }
            }
            // When ExportFlags.fARw7 is set, subfolders are not walked, and the false return makes
            // the caller credit this folder's remaining share.
            if (AppConfig2.ExportFlags.fARw7)
            {
                return false;
            }
            // For a remote library with ExportFlags.dab set, subfolders go under dw instead of
            // this folder's target path.
            if (isRemote && AppConfig2.ExportFlags.dab)
            {
                targetFolderPath = dw;
            }
            if (directories != null)
            {
                try
                {
                    foreach (string directoryPath in directories)
                    {
                        result = true;
                        if (!IsReady)
                        {
                            break;
                        }
                        if (!IsSystemDirectory(directoryPath))
                        {
                            try
                            {
                                RLMqM = false;
                                fy = true;
                                // dab is passed as createSubFolder, so when it is false each
                                // subfolder's files are placed directly in the current target
                                // folder. A false return means the child did not report its own
                                // progress, so its share is added here.
                                if (!CopyFolder(directoryPath, targetFolderPath, AppConfig2.ExportFlags.dab, progressShare))
                                {
                                    CompletedProgressUnits += progressShare;
                                    RecordElapsedTime();
                                }
                            }
                            catch (global::System.Exception ex)
                            {
                                // A subfolder that throws gets ResultNumber -12 and its own log
                                // entry, and the loop continues with the next directory.
                                result = false;
                                ResultNumber = -12;
                                if (isRemote)
                                {
                                    fb = Resources.ResourceStrings.cpa();
                                }
                                else
                                {
                                    fb = Resources.ResourceStrings.cov();
                                }
                                ResultRemarks = ex.Message;
                                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.bsu(), ex.Message);
                            }
                            finally
                            {
                                if (!result)
                                {
                                    WriteMainLogEntry();
                                }
                            }
                        }
                    }
                }
                catch (global::System.Exception ex)
                {
                    Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.blr(), Resources.ResourceStrings.btc(), ex.Message);
                }
                finally
                {
                    directories = null;
                }
            }
            // Returns true even when single files or subfolders failed, since those failures are
            // reported through their own log entries.
            return true;
        }
		/// <summary>
		/// This method creates folder for the specific path.
		/// </summary>
		/// <param name="document">specifies the document through which the folder is created.</param>
		/// <param name="folderName">specifies the name of the folder that has to get created.</param>
		private bool EnsureFolderExists(BdcFields.RemoteDocument document, string folderName)
        {
            bool result = true;
            string errorText = string.Empty;
            try
            {
                // A null or empty name does nothing and returns true.
                if (!string.IsNullOrEmpty(folderName))
                {
                    // A name containing Ρ() is refused with a remark instead of a rename, and
                    // result stays true.
                    if (folderName.Contains(Resources.ResourceStrings.Ρ()))
                    {
                        ResultRemarks = CombinePath(string.Concat(Resources.ResourceStrings.cog(), ListValueSplitter.CsvFormatter.Quotes(folderName), Resources.ResourceStrings.coh()), ResultRemarks);
                    }
                    else
                    {
                        result = document.Rename(folderName);
                        if (result)
                        {
                            fb = string.Concat(Resources.ResourceStrings.coi(), ListValueSplitter.CsvFormatter.Quotes(folderName));
                        }
                    }
                }
            }
            catch (global::System.Web.Services.Protocols.SoapException ex)
            {
                // For SOAP faults the detail element's inner text is reported instead of the
                // exception message.
                errorText = ex.Detail.InnerText;
                result = false;
            }
            catch (global::System.Exception ex2)
            {
                errorText = ex2.Message;
                result = false;
            }
            finally
            {
                // On failure fb is set to coj() with the quoted name, and any error text is added
                // to the existing remarks instead of replacing them.
                if (!result)
                {
                    fb = string.Concat(Resources.ResourceStrings.coj(), ListValueSplitter.CsvFormatter.Quotes(folderName));
                    if (errorText != string.Empty)
                    {
                        ResultRemarks = CombinePath(ResultRemarks, errorText);
                    }
                }
            }
            return result;
        }
		/// <summary>
		/// This method creates folder for the specific path.
		/// </summary>
		/// <param name="item">specifies the item through which the folder is created.</param>
		/// <param name="folderName">specifies the name of the folder that has to get created.</param>
		private bool EnsureFileExists(BdcFields.SharePointItem item, string folderName)
        {
            bool result = true;
            string errorText = string.Empty;
            try
            {
                // Same as the method above, but for a SharePointItem and with the coc()/cod(),
                // coe() and cof() texts. An empty name or one containing Ρ() again leaves result
                // true.
                if (!string.IsNullOrEmpty(folderName))
                {
                    if (folderName.Contains(Resources.ResourceStrings.Ρ()))
                    {
                        ResultRemarks = CombinePath(string.Concat(Resources.ResourceStrings.coc(), ListValueSplitter.CsvFormatter.Quotes(folderName), Resources.ResourceStrings.cod()), ResultRemarks);
                    }
                    else
                    {
                        result = item.Rename(folderName);
                        if (result)
                        {
                            fb = string.Concat(Resources.ResourceStrings.coe(), ListValueSplitter.CsvFormatter.Quotes(folderName));
                        }
                    }
                }
            }
            catch (global::System.Web.Services.Protocols.SoapException ex)
            {
                errorText = ex.Detail.InnerText;
                result = false;
            }
            catch (global::System.Exception ex2)
            {
                errorText = ex2.Message;
                result = false;
            }
            finally
            {
                if (!result)
                {
                    fb = string.Concat(Resources.ResourceStrings.cof(), ListValueSplitter.CsvFormatter.Quotes(folderName));
                    if (errorText != string.Empty)
                    {
                        ResultRemarks = CombinePath(ResultRemarks, errorText);
                    }
                }
            }
            return result;
        }
		/// <summary>
		/// Checks the document out. Failure sets the message field and returns false, and
		/// nothing is thrown.
		/// </summary>
		private bool TryPrepareFolder(BdcFields.RemoteDocument document)
        {
            bool result = true;
            string errorText = string.Empty;
            try
            {
                result = document.CheckOut();
            }
            catch (global::System.Web.Services.Protocols.SoapException ex)
            {
                errorText = ex.Detail.InnerText;
                result = false;
            }
            catch (global::System.Exception ex2)
            {
                errorText = ex2.Message;
                result = false;
            }
            finally
            {
                // Unlike the rename helpers, a failure here replaces ResultRemarks entirely with
                // cob(), plus cno() and the error text when there is any.
                if (!result)
                {
                    ResultRemarks = Resources.ResourceStrings.cob();
                    if (errorText != string.Empty)
                    {
                        ResultRemarks = string.Concat(ResultRemarks, Resources.ResourceStrings.cno(), errorText);
                    }
                }
            }
            return result;
        }
		/// <summary>
		/// Undoes a checkout through UndoCheckOut. A failure replaces ResultRemarks with coa() and
		/// any error text, and false is returned without throwing.
		/// </summary>
		private bool TryRollbackFolder(BdcFields.RemoteDocument document)
        {
            bool result = true;
            string errorText = string.Empty;
            try
            {
                result = document.UndoCheckOut();
            }
            catch (global::System.Web.Services.Protocols.SoapException ex)
            {
                errorText = ex.Detail.InnerText;
                result = false;
            }
            catch (global::System.Exception ex2)
            {
                errorText = ex2.Message;
                result = false;
            }
            finally
            {
                if (!result)
                {
                    ResultRemarks = Resources.ResourceStrings.coa();
                    if (errorText != string.Empty)
                    {
                        ResultRemarks = string.Concat(ResultRemarks, Resources.ResourceStrings.cno(), errorText);
                    }
                }
            }
            return result;
        }
        /// <summary>
        /// Checks the document in with the check-in comment template expanded, passing true as the
        /// second argument. A SOAP fault fails at once, while any other exception leads to one
        /// retry with false.
        /// </summary>
        private bool TrySetFolderPermissions(BdcFields.RemoteDocument document)
        {
            bool result = true;
            string comment = string.Empty;
            string errorText = string.Empty;
            try
            {
                comment = ExpandPathTemplate(AppConfig2.CheckInSettings.CheckInComment, false);
                document.CheckIn(comment, true);
            }
            catch (global::System.Web.Services.Protocols.SoapException ex)
            {
                errorText = ex.Detail.InnerText;
                result = false;
            }
            catch (global::System.Exception ex2)
            {
                errorText = ex2.Message;
                result = false;
                try
                {
                    comment = ExpandPathTemplate(AppConfig2.CheckInSettings.CheckInComment, false);
                    // string.Format with no arguments throws on a comment that contains format
                    // braces, which the inner catch turns into false. If the retry succeeds,
                    // result is true and no remark is written even though errorText was filled.
                    document.CheckIn(string.Format(comment, new object[0]), false);
                    result = true;
                }
                catch (global::System.Exception)
                {
                    result = false;
                }
            }
            finally
            {
                if (!result)
                {
                    ResultRemarks = Resources.ResourceStrings.cnz();
                    if (errorText != string.Empty)
                    {
                        ResultRemarks = string.Concat(ResultRemarks, Resources.ResourceStrings.cno(), errorText);
                    }
                }
            }
            return result;
        }
        /// <summary>
        /// Checks the document in through CheckInOverwrite, and on failure lets TryResolveConflict
        /// try. Remarks are written only when both fail.
        /// </summary>
        private bool TrySetItemPermissions(BdcFields.RemoteDocument document)
        {
            bool result = true;
            string errorText = string.Empty;
            string comment = string.Empty;
            try
            {
                comment = ExpandPathTemplate(AppConfig2.CheckInSettings.CheckInComment, false);
                document.CheckInOverwrite(comment);
            }
            catch (global::System.Web.Services.Protocols.SoapException ex)
            {
                errorText = ex.Detail.InnerText;
                result = false;
            }
            catch (global::System.Exception ex2)
            {
                errorText = ex2.Message;
                result = false;
            }
            finally
            {
                if (!result)
                {
                    // A copy of the error goes to TryResolveConflict by ref, so the original text
                    // is replaced only if the fallback also fails. When gl.aah is not called, the
                    // text stays the same.
                    string resolveError = errorText;
                    result = TryResolveConflict(document, comment, ref resolveError);
                    if (!result)
                    {
                        errorText = resolveError;
                    }
                }
                if (!result)
                {
                    ResultRemarks = Resources.ResourceStrings.cny();
                    if (errorText != string.Empty)
                    {
                        ResultRemarks = string.Concat(ResultRemarks, Resources.ResourceStrings.cno(), errorText);
                    }
                }
            }
            return result;
        }
        /// <summary>
        /// Returns false without calling gl.aah when gl is null or gl.dbn is not set. An exception
        /// from aah is logged but not written into errorText.
        /// </summary>
        private bool TryResolveConflict(BdcFields.RemoteDocument document, string comment, ref string errorText)
        {
            bool result = false;
            if (gl!=null && gl.dbn)
            {
                try
                {
                    result = gl.aah(document.FullUrl, comment, ref errorText);
                }
                catch (global::System.Exception ex)
                {
                    result = false;
                    Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.ckx(), Resources.ResourceStrings.cnx(), ex.Message);
                }
            }
            return result;
        }
        /// <summary>
        /// Replaces the cns() token with bl, cnt() with bn, and both cnw() and cnv() with fc as
        /// text. With useUrlSeparators, the template's own ο() strings are first turned into π().
        /// Any exception yields an empty string.
        /// </summary>
        private string ExpandPathTemplate(string template, bool useUrlSeparators)
        {
            string result = string.Empty;
            try
            {
                result = template;
                if (useUrlSeparators)
                {
                    // The separator replacement runs before the substitutions, so it converts only
                    // the template text. bl is inserted as it is, and bn gets its own conversion
                    // below unless it already contains π().
                    result = result.Replace(Resources.ResourceStrings.ο(), Resources.ResourceStrings.π());
                    result = result.Replace(Resources.ResourceStrings.cns(), bl);
                    result = result.Replace(Resources.ResourceStrings.cnw(), fc.ToString());
                    result = result.Replace(Resources.ResourceStrings.cnv(), fc.ToString());
					if (bn.Contains(Resources.ResourceStrings.π()))
					{
						result = result.Replace(Resources.ResourceStrings.cnt(), bn);
					}
					else
					{
						result = result.Replace(Resources.ResourceStrings.cnt(), bn.Replace(Resources.ResourceStrings.ο(), Resources.ResourceStrings.π()));
					}
                }
                else
                {
                    result = result.Replace(Resources.ResourceStrings.cns(), bl);
                    result = result.Replace(Resources.ResourceStrings.cnt(), bn);
                    result = result.Replace(Resources.ResourceStrings.cnw(), fc.ToString());
                    result = result.Replace(Resources.ResourceStrings.cnv(), fc.ToString());
                }
            }
            catch (global::System.Exception ex)
            {
                result = "";
                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.ckx(), Resources.ResourceStrings.cnq(), ex.Message);
            }
            return result;
        }
        /// <summary>
        /// Like ExpandPathTemplate without separator handling, but it also replaces cnr() with du,
        /// and it uses cnu() instead of cnw() for the fc time.
        /// </summary>
        private string ExpandNameTemplate(string template, bool useUrlSeparators)
        {
            string result = string.Empty;
            try
            {
                result = template;
                result = result.Replace(Resources.ResourceStrings.cnr(), du.ToString());
                result = result.Replace(Resources.ResourceStrings.cns(), bl);
                result = result.Replace(Resources.ResourceStrings.cnt(), bn);
                result = result.Replace(Resources.ResourceStrings.cnu(), fc.ToString());
                result = result.Replace(Resources.ResourceStrings.cnv(), fc.ToString());
            }
            catch (global::System.Exception ex)
            {
                result = "";
                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.ckx(), Resources.ResourceStrings.cnq(), ex.Message);
            }
            return result;
        }
        /// <summary>
        /// With isItemName true it returns the last ο() segment, minus the part from its last bej()
        /// when the path is an existing file. Otherwise it returns the name of the parent segment.
        /// For a path A, ο(), B, ο(), c it returns c or B.
        /// </summary>
        private string GetNameFromPath(bool isItemName, string path)
        {
            string result = string.Empty;
            string parentName = string.Empty;
            string parentPath = string.Empty;
            string nameWithoutExtension = string.Empty;
            string lastSegment = string.Empty;
            try
            {
                if (isItemName)
                {
                    lastSegment = path.Substring(path.LastIndexOf(Resources.ResourceStrings.ο())+1);
                    if (global::System.IO.File.Exists(path))
                    {
                        // An existing file whose name has no bej() makes Substring get a length of
                        // -1 and throw, so the catch returns an empty string. A path without any
                        // ο() in the parent case fails the same way.
                        nameWithoutExtension = lastSegment.Substring(0, lastSegment.LastIndexOf(Resources.ResourceStrings.bej()));
                        result = nameWithoutExtension;
                    }
                    else
                    {
                        result = lastSegment;
                    }
                }
                else
                {
                    parentPath = path.Substring(0, path.LastIndexOf(Resources.ResourceStrings.ο()));
                    parentName = parentPath.Substring(parentPath.LastIndexOf(Resources.ResourceStrings.ο())+1);
                    result = parentName;
                }
            }
            catch (global::System.Exception ex)
            {
                result = "";
                Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.ckx(), Resources.ResourceStrings.cnq(), ex.Message);
            }
            return result;
        }
        /// <summary>
        /// Checks in a major version with the given comment. Every exception is reported by its
        /// message, without separate SOAP detail handling, and a failure replaces ResultRemarks
        /// with cnp() plus the error.
        /// </summary>
        private bool TryCreateFolderItem(BdcFields.RemoteDocument document, string comment)
        {
            bool result = true;
            string errorText = string.Empty;
            try
            {
                result = document.CheckInMajor(comment);
            }
            catch (global::System.Exception ex)
            {
                errorText = ex.Message;
                result = false;
            }
            finally
            {
                if (!result)
                {
                    ResultRemarks = Resources.ResourceStrings.cnp();
                    if (errorText != string.Empty)
                    {
                        ResultRemarks = string.Concat(ResultRemarks, Resources.ResourceStrings.cno(), errorText);
                    }
                }
            }
            return result;
        }
        /// <summary>
        /// Calls JDuol on the document, and on false or an exception replaces ResultRemarks with
        /// cnn() plus any error text.
        /// </summary>
        private bool TryUndoFolder(BdcFields.RemoteDocument document)
        {
            bool result = true;
            string errorText = string.Empty;
            try
            {
                result = document.JDuol();
            }
            catch (global::System.Exception ex)
            {
                errorText = ex.Message;
                result = false;
            }
            finally
            {
                if (!result)
                {
                    ResultRemarks = Resources.ResourceStrings.cnn();
                    if (errorText != string.Empty)
                    {
                        ResultRemarks = string.Concat(ResultRemarks, Resources.ResourceStrings.cno(), errorText);
                    }
                }
            }
            return result;
        }
        private bool TryUploadItem(BdcFields.RemoteDocument document, out string versionLabel, out string versionId)
        {
            bool result = true;
            string errorText = string.Empty;
            bool prepared = false;
            // Both outputs start as Щ() so that callers still receive a value when GetVersionInfo
            // throws before assigning them.
            versionLabel = Resources.ResourceStrings.Щ();
            versionId = Resources.ResourceStrings.Щ();
            try
            {
                try
                {
                    // When libraryIdentity.Fs2nrZ is set, the document's status is reset and it is
                    // checked out unless it already is. prepared is true only for a checkout made
                    // by this call, so only that checkout is undone or checked in later.
                    if (libraryIdentity.Fs2nrZ)
                    {
                        document.ResetStatus();
                        if (!document.IsCheckedOut)
                        {
                            prepared = TryPrepareFolder(document);
                        }
                    }
                }
                catch (global::System.Exception ex)
                {
                    // Problems during preparation are only logged; the version read below still
                    // runs.
                    Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.ckx(), Resources.ResourceStrings.cmy(), new object[] { Resources.ResourceStrings.cnk(), ex.Message });
                }
                // The version read decides the result. When it returns false without throwing,
                // errorText stays empty, so the failure record below carries empty remarks.
                result = document.GetVersionInfo(out versionLabel, out versionId);
            }
            catch (global::System.Exception ex2)
            {
                errorText = ex2.Message;
                result = false;
            }
            finally
            {
                // On failure a checkout made here is undone first. The record then gets
                // ResultNumber -800, fb cni() and the error text, which replaces any remark the
                // undo helper wrote.
                if (!result)
                {
                    try
                    {
                        if (prepared)
                        {
                            TryRollbackFolder(document);
                        }
                    }
                    catch (global::System.Exception ex3)
                    {
                        Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.ckx(), Resources.ResourceStrings.cmy(), new object[] { Resources.ResourceStrings.bfj(), ex3.Message });
                    }
                    ResultNumber = -800;
                    fb = Resources.ResourceStrings.cni();
                    ResultRemarks = errorText;
                }
                else
                {
                    // On success a checkout made here is checked in again. ResultRemarks is then
                    // cleared, so a check-in failure remark from that helper does not stay on the
                    // record.
                    try
                    {
                        if (prepared)
                        {
                            TrySetFolderPermissions(document);
                        }
                    }
                    catch (global::System.Exception ex4)
                    {
                        Logging.LogManager.GetLogWriter().WriteToLog(Resources.ResourceStrings.ckx(), Resources.ResourceStrings.cmy(), new object[] { Resources.ResourceStrings.cnl(), ex4.Message });
                    }
                    ResultRemarks = "";
                    fb = Resources.ResourceStrings.cnm();
                }
            }
            return result;
        }
    }
}
