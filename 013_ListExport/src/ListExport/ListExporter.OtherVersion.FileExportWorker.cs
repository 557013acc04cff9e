namespace ListExport
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Xml;

    using a;
    using ExportContracts;
    using ExportRequests;
    using Logging;
    using __na4e095aa78f13ad9dfa25156;
    using RemoteSiteModel;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.SharePoint.Remoting.sharepoint.soap;
    using Pelvera.SharePoint.Remoting.sharepoint;
    using Pelvera.SPListX.Exporting.Model.MetadataOptions;
    using Pelvera.SPListX.Exporting.ProcessManagement;

    ///<summary>
    ///Manages the process of taking processing actions for the download process. This is the primary module
    ///that is responsible for processing actions that would produce the desired result for the user. It is
    ///responsible for only processing the data, reporting the progress and result details.
    ///</summary>
    public partial class ListExporter : ExporterBase, IExportTask, IExportContext
    {
        internal partial class FileExportWorker : ExportTaskBase
        {
            /// <summary>
            /// Copies a single file into the target folder and records its metadata.
            /// </summary>
            /// <param name="sourceFile">Represents the source file path</param>
            /// <param name="targetFolder">Represents the target folder path</param>
            private void ExportFile(string sourceFile, string targetFolder)
            {
                // target file path
                string targetPath = string.Empty;

                // Every outcome ends in the finally block, so the item is recorded in the status
                // store and the progress window exactly once, whether it was copied, skipped or
                // failed.
                try
                {
                    // reset values
                    xe.hh = ExportStrings.я();
                    xe.hi = ExportStrings.ё();
                    // The per-item fields are reset for each file so that values from the previous
                    // item do not appear in this item's status row.
                    xe.ListRootUrl = sourceFile;
                    xe.hj = sourceFile;
                    xe.ObjectUrl = sourceFile;
                    xe.hv = Path.GetFileName(sourceFile);
                    xe.OOkLy = 0;
                    xe.hk = targetFolder;
                    xe.hs = ExportStrings.Ь();
                    xe.ht = ExportStrings.Ь();
                    xe.hl = ExportStrings.Э();
                    xe.ViewName = "";
                    xe.ResultNumber = 0;
                    xe.ResultRemarks = "";
                    xe.hm = "";
                    xe.hn = "";
                    xe.hq = DateTime.Now;
                    xe.handledItemCount++;
                    xe.ih++;
                    xe.ia = ExportStrings.ђ();

                    // initialise progress informations for the current processing actions
                    xe.ExportToFile();

                    // Both dates are read once before copying. They are reused for the masking
                    // tokens and for the metadata row.
                    DateTime createdDate = File.GetCreationTime(sourceFile);
                    DateTime modifiedDate = File.GetLastWriteTime(sourceFile);

                    // verify if document path has been found
                    if (xe.IsBufferingEnabled)
                    {
                        // check if the massive exporting actions has to process the physical document
                        if (xe.ExportSettings.FileOptions.ExportPhysicalFile)
                        {
                            // check if the folder path exists on the target
                            if (!DirectoryHelper.vq(targetFolder))
                            {
                                // create folder path
                                DirectoryHelper.EnsureDirectory(targetFolder);
                            }

                            // hk is set to the full target file path before any masking. If the
                            // name is masked below, hk still holds the unmasked path while
                            // targetPath holds the masked one.
                            targetPath = Path.Combine(targetFolder, Path.GetFileName(sourceFile));
                            xe.hk = targetPath;

                            // verify massive export action has enabled the masking file option for
                            // the file naming convention at export target location
                            if (FileHelper.vk(targetPath) && xe.ExportSettings.FileOptions.FileMaskingOption)
                            {
                                // generate an unique file name based on the active file masking option
                                // to rename the file name at export target location
                                string maskedName = BuildAlternateFileName(targetPath, createdDate, modifiedDate);
                                // The masked name has no extension, so the original extension is
                                // added back here. Only the file name changes; the target folder
                                // stays the same.
                                targetPath = Path.Combine(Path.GetDirectoryName(targetPath), maskedName + Path.GetExtension(targetPath));
                            }

                            // check if the file is already available at the target location
                            // and the user has opted not to overwrite the document
                            if (!FileHelper.vk(targetPath) || xe.ExportSettings.FileOptions.FileOverWriteOption)
                            {
                                // initialise source file stream to read the raw contents of the document
                                using (System.IO.FileStream sourceStream = new FileStream(sourceFile, FileMode.Open, FileAccess.Read))
                                {
                                    // initialise target file stream to write the contents of the local file
                                    // into the desired target location
                                    using (System.IO.FileStream targetStream = FileHelper.vb(targetPath, FileMode.Create, FileAccess.ReadWrite))
                                    {
                                        // read and write the source file contents in blocks of 4KB at a time
                                        // and into the target file stream
                                        byte[] buffer = new byte[4096];
                                        int bytesRead = 0;
                                        // Read returns 0 only at the end of the stream, and the
                                        // last block is usually partial, so only bytesRead bytes
                                        // are written. For example, a 10000-byte file is copied as
                                        // 4096, 4096 and then 1808 bytes.
                                        while ((bytesRead = sourceStream.Read(buffer, 0, 4096)) > 0)
                                        {
                                            targetStream.Write(buffer, 0, bytesRead);
                                        }
                                    }
                                }

                                // apply the source document dates if the user has opted
                                // to preserve the created date and modified date for the document being exported
                                if (xe.ExportSettings.FileOptions.RetainCreatedDate)
                                {
                                    // The dates are applied after both streams are disposed,
                                    // because writing to the target would otherwise move its
                                    // last-write time to the moment of the copy.
                                    FileHelper.vi(targetPath, File.GetCreationTime(sourceFile));
                                }
                                if (xe.ExportSettings.FileOptions.RetainModifiedDate)
                                {
                                    FileHelper.vj(targetPath, File.GetLastWriteTime(sourceFile));
                                }
                                xe.hs = xe.ToRoundedKilobytes(FileHelper.vd(sourceFile)).ToString();
                                xe.hn = ExportStrings.Ю();
                                xe.io++;
                                xe.ResultNumber = 1;

                                // update the progress informations for massive export process
                                xe.XTG6kZ++;
                                // The file length is a long and is cast unchecked to ulong. A
                                // non-negative length keeps its value, so the running byte total
                                // only grows.
                                xe.E0Sjd += unchecked((ulong)(FileHelper.vd(sourceFile)));
                                VzurA++;

                                // update the export progress information on performance monitor
                                UsageStatistics.U8RgD(FileHelper.vd(sourceFile));

                                // update export status in save operation status store
                                ExportAudit.__n7c6805c69d6f2747d1d935f8();

                                // update save action action for the current item with updated process informations
                                ExportAudit.__nf02b3a0fc59f4ae3d5e1dd83(xe.qr, xe.taskMode, FileHelper.vd(sourceFile), 1, xe.ExportSettings.__n48427b9fcbd9ec5c6fe2d22f());

                                // update save operation status from active operation cache store
                                ExportAudit.Persist();
                            }
                            else
                            {
                                // update the progress informations for massive export process
                                xe.iv++;
                                // A file that already exists and may not be overwritten is counted
                                // as skipped, not as an error. Its metadata row is still written
                                // below.
                                xe.ResultNumber = 2;
                                xe.hn = ExportStrings.ω();       // File skipped message
                            }
                        }

                        // check if the massive exporting actions include generation of metadata file for the file system target
                        if (xe.ExportSettings.Metadata.CreateMetadataFile)
                        {
                            // check if metadata file has been initialised
                            // otherwise initialise the support metadata file information
                            if (xe.MetadataFileWriter == null)
                            {
                                // check if the target path exists
                                if (!DirectoryHelper.vq(xe.ExportSettings.Metadata.MetadataFileExportPath))
                                {
                                    DirectoryHelper.EnsureDirectory(xe.ExportSettings.Metadata.MetadataFileExportPath);
                                }

                                // initialise support meta data file
                                InitializeMetadataFile();
                            }

                            // check if the support metadata file has been initialised
                            if (xe.MetadataFileWriter != null)
                            {
                                // targetPath is still empty when the physical file is not
                                // exported, so the metadata row then records no target location.
                                WriteMetadataEntry(sourceFile, targetPath, createdDate.ToString(), modifiedDate.ToString());
                            }
                        }
                    }
                    else
                    {
                        xe.hk = "";         // no target path available
                        xe.hn = ExportStrings.ѓ();   // document not found. skip message
                    }
                }
                catch (Exception ex)
                {
                    // Any failure marks the item with an error status, and the exception text is
                    // kept for the status row.
                    xe.ResultNumber = -7;
                    xe.hn = ExportStrings.ѓ();
                    xe.ResultRemarks = ex.Message;

                    ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.є(), ex.Message);
                }
                finally
                {
                    // update download progress status in active operation cache store
                    xe.WriteCompletedItem();

                    // update the progress informations on the progress status window
                    xe.AddOrUpdateItem(xe.ListRootUrl, targetPath, 1, 1, 0, 0);

                    // verify if the download process was completed properly
                    if (xe.RetryAllowed)
                    {
                        // verify if the download process was cancelled by user request
                        if (xe.IsRunning)
                        {
                            // update the export status informations to reflect the "in-complete" status
                            xe.ja = ExportResult.InCompleteByCancellation;
                        }
                        else if (!UsageStatistics.xc3OUZ())
                        {
                            xe.ja = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            // update the export status informations to reflect the "complete" status
                            xe.ja = ExportResult.Complete;
                        }
                    }
                    else
                    {
                        // export failed and process was not able to complete task
                        xe.ja = ExportResult.CouldntContinue;
                    }
                }
            }

            /// <summary>
            /// Exports a single file, or a folder together with its files and sub-folders.
            /// </summary>
            /// <param name="sourceEntry">Represents the file or folder path to be processed</param>
            private void ExportPath(string sourceEntry)
            {
                try
                {
                    if (Directory.Exists(sourceEntry))
                    {
                        // A folder keeps its own name under the target. For example, exporting
                        // C:\src\Docs into D:\out creates D:\out\Docs.
                        string targetFolder = Path.Combine(xe.hk, Path.GetFileName(sourceEntry));

                        // Only the files directly in this folder are handled here. Sub-folders are
                        // handled by ExportSubfolders, so no file is visited twice.
                        foreach (string filePath in Directory.GetFiles(sourceEntry, ExportStrings.ό(), SearchOption.TopDirectoryOnly))
                        {
                            // export the contents of a single document
                            ExportFile(filePath, targetFolder);
                        }
                        ExportSubfolders(sourceEntry, targetFolder);
                    }
                    else
                    {
                        // For a single file, the path root is removed and the remainder is
                        // appended to hk, which rebuilds the source folder tree under the target.
                        // For example, C:\data\a.txt with hk "D:\out\" gives the folder
                        // D:\out\data. hk is joined by plain concatenation, so it needs its own
                        // trailing separator.
                        string path = sourceEntry.Replace(Path.GetPathRoot(sourceEntry), "");
                        string sourcePath = xe.hk + path;
                        ExportFile(sourceEntry, Path.GetDirectoryName(sourcePath));
                    }
                }
                catch (Exception ex)
                {
                    // This catch only sees failures outside ExportFile, such as an unreadable
                    // folder, because ExportFile handles its own errors.
                    xe.ResultNumber = -7;
                    xe.OOkLy = 0;
                    xe.hn = ExportStrings.ϊ();   // File not available message

                    // update the process status informations of the latest file process
                    xe.WriteCompletedItem();

                    // update the process status informations of the latest file process on the progress status window
                    xe.AddOrUpdateItem(sourceEntry, xe.hk, 0, 0, 0, 0);
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.ю(), ex.Message);
                }
            }


            // This method is used to export the sub-directory and its contents..
            private void ExportSubfolders(string sourceFolderPath, string targetFolderPath)
            {
                try
                {
                    // get all the sub-directories
                    string[] SPfolderCollections = Directory.GetDirectories(sourceFolderPath);
                    // Sub-folders are exported depth-first: each folder's files are exported, then
                    // its own sub-folders, before the next sibling is started.
                    foreach (string SubDirPath in SPfolderCollections)
                    {
                        string subFolderTarget = Path.Combine(targetFolderPath, Path.GetFileName(SubDirPath));
                        // When SubDirPath is rooted, Path.Combine returns SubDirPath unchanged, so
                        // ListRootUrl then becomes the sub-folder's full path.
                        xe.ListRootUrl = Path.Combine(xe.ListRootUrl, SubDirPath);
                        xe.hg = 1;
                        // A folder that already exists is reused rather than recreated. Only the
                        // status message differs between the two cases.
                        if (!Directory.Exists(subFolderTarget))
                        {
                            Directory.CreateDirectory(subFolderTarget);
                            xe.hn = ExportStrings.ы();
                        }
                        else
                        {
                            xe.hn = ExportStrings.ь();
                        }
                        // check if the massive exporting actions include generation of metadata file for the file system target
                        if (xe.ExportSettings.Metadata.CreateMetadataFile)
                        {
                            // The folder dates come from the source folder, so the metadata row
                            // describes the source and not the newly created target folder.
                            WriteMetadataEntry(xe.ListRootUrl, subFolderTarget, Directory.GetCreationTime(xe.ListRootUrl).ToString(), Directory.GetLastWriteTime(xe.ListRootUrl).ToString());
                        }

                        // update the process status informations of the currently active folder path
                        xe.WriteCompletedItem();

                        // update the process status informations of the latest file process on the progress status window
                        xe.AddOrUpdateItem(xe.ListRootUrl, subFolderTarget, 1, 1, 0, 0);

                        // update the export status informations to reflect the "complete" status
                        xe.ja = ExportResult.Complete;

                        // The search here uses the default TopDirectoryOnly option, the same as in
                        // ExportPath.
                        foreach (string item in Directory.GetFiles(SubDirPath, ExportStrings.ό()))
                        {
                            // export the contents of a single document
                            ExportFile(item, subFolderTarget);
                        }
                        xe.GfrrfZ++;
                        ExportSubfolders(SubDirPath, subFolderTarget);
                    }
                }
                catch (Exception ex)
                {
                    // The catch is outside the loop, so one failing sub-folder stops the remaining
                    // siblings at this level. The error is only logged.
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.э(), ex.Message);
                }
            }


            /// <summary>
            /// Connects to the root of the given path, using the stored credentials of a mapped path
            /// when the current user cannot access it.
            /// </summary>
            /// <param name="path">Represents the path to be verified</param>
            /// <param name="connectionName">Receives the connection details of the logon</param>
            /// <returns>Returns true if the path root could be accessed, else returns false</returns>
            private bool ConnectToNetworkShare(string path, ref string connectionName)
            {
                // The current user's access is tried first, with null credentials. Stored
                // credentials are read only if that first logon fails.
                bool flag = false;

                DataColumn column = new DataColumn(ExportStrings.е(), Type.GetType(ExportStrings.ф()));
                DataColumn column1 = new DataColumn(ExportStrings.ч(), Type.GetType(ExportStrings.ф()));

                U9QmoZ = string.Empty;
                try
                {
                    // get active user domain
                    string CurrentUserDomain = Environment.UserDomainName;

                    DataTable mappedPathCollections = new DataTable(ExportStrings.ц());
                    mappedPathCollections.Columns.AddRange(new DataColumn[] { column, column1 });
                    // The path column is the primary key, so ReadXml merges saved rows by path
                    // instead of adding duplicate rows.
                    mappedPathCollections.PrimaryKey = new DataColumn[] { column };

                    // define target file to save mapped path credentials
                    string assemblyName = string.Format(ExportStrings.bxe(), ExportPaths.sgjZ0Z());
                    string filePath = Path.Combine(ExportPaths.GetSettingsFolder(), assemblyName);
                    DataSet pathEnumerator = new DataSet();

                    // U9QmoZ keeps the path root, which is shared with MatchesRootRow. It is
                    // cleared first so that a failure does not leave the previous root in place.
                    U9QmoZ = Path.GetPathRoot(path);
                    flag = NetworkLogon.LogonProvider.__n55a84a323be204bb26f1a2af(U9QmoZ, null, null, ref connectionName, false);
                    if (!flag)
                    {
                        if (File.Exists(filePath))
                        {
                            // The table is added only when the credentials file exists. This makes
                            // the Tables.Count check below a test for "file was read".
                            pathEnumerator.Tables.Add(mappedPathCollections);
                            pathEnumerator.ReadXml(filePath);
                        }

                        if (pathEnumerator.Tables.Count > 0)
                        {
                            // locate the existing path info
                            EnumerableRowCollection<DataRow> rowCollection = pathEnumerator.Tables[ExportStrings.ц()].AsEnumerable().Where(rows => rows.Field<string>(ExportStrings.е()).ToLower().Contains(U9QmoZ.ToLower()));

                            // locate the existing credentials
                            DataRow mappedCredentialInfo = null;
                            // Only the first matching row is used. Rows that match after it are
                            // ignored.
                            foreach (DataRow row in rowCollection)
                            {
                                mappedCredentialInfo = row;
                                break;
                            }

                            // check if the operation was successful in reading the credentials and
                            // active operation is processing cloud/network path
                            if (mappedCredentialInfo != null)
                            {
                                NetworkCredential remoteAccessCredentials = (NetworkCredential)CredentialResolver.GetProfileCredential(mappedCredentialInfo[ExportStrings.ч()].ToString());
                                // The account is passed as the domain and user name joined by a
                                // separator string, together with the stored password.
                                flag = NetworkLogon.LogonProvider.__n55a84a323be204bb26f1a2af(U9QmoZ, remoteAccessCredentials.Domain + ExportStrings.ι() + remoteAccessCredentials.UserName, remoteAccessCredentials.Password, ref connectionName, false);
                            }
                            else
                            {
                                // unable to load mapped credentials
                                xe.hn = ExportStrings.ш();
                                xe.ResultRemarks = ExportStrings.щ();
                            }
                        }
                        else
                        {
                            // unable to load mapped credentials
                            xe.hn = ExportStrings.ш();
                            xe.ResultRemarks = ExportStrings.щ();
                        }
                    }
                    else
                    {
                        // Returning here skips the credential lookup entirely when the current
                        // user can already reach the root.
                        return true;
                    }
                }
                catch (Exception ex)
                {
                    xe.hn = ex.Message;
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.ъ(), ex.Message);
                }
                // This returns false whenever the stored-credentials logon was not attempted or
                // failed, and also after an exception.
                return flag;
            }


            /// <summary>
            /// This method does the process of locating the valid unique
            /// file name to be used at the target file path.
            /// </summary>
            /// <param name="filePath">Represents the file path to generate the mask for</param>
            /// <param name="createdDate">Represents the file created date</param>
            /// <param name="modifiedDate">Represents the file modified date</param>
            /// <returns>Returns the matching file name that would be applied to the exported document</returns>
            private string BuildAlternateFileName(string filePath, DateTime createdDate, DateTime modifiedDate)
            {
                string alternateFileName = string.Empty;

                try
                {
                    // With no alternate name configured, the method returns an empty string.
                    if (!string.IsNullOrEmpty(xe.ExportSettings.FileOptions.AlternateFileName))
                    {
                        alternateFileName = xe.ExportSettings.FileOptions.AlternateFileName;

                        // Each placeholder token in the pattern is replaced with its value. The
                        // date values all use the same format string.
                        alternateFileName = alternateFileName.Replace(ExportStrings.Σ(), DateTime.Now.ToString(ExportStrings.Τ()));
                        alternateFileName = alternateFileName.Replace(ExportStrings.Υ(), xe.ExportSettings.GetTaskName());
                        alternateFileName = alternateFileName.Replace(ExportStrings.β(), System.Guid.NewGuid().ToString(ExportStrings.γ()));
                        alternateFileName = alternateFileName.Replace(ExportStrings.Φ(), createdDate.ToString(ExportStrings.Τ()));
                        alternateFileName = alternateFileName.Replace(ExportStrings.Ψ(), modifiedDate.ToString(ExportStrings.Τ()));
                        alternateFileName = alternateFileName.Replace(ExportStrings.Ω(), Path.GetFileNameWithoutExtension(filePath));
                        alternateFileName = alternateFileName.Replace(ExportStrings.Ϊ(), ExportStrings.т());

                        // A counter token makes the name unique: it starts at 1 and rises until no
                        // file with that name exists. For example, with report_1 and report_2
                        // already present, the result is report_3.
                        if (alternateFileName.Contains(ExportStrings.Ϋ()))
                        {
                            int fileMaskingCount = 1;
                            // The counter token is first swapped for an intermediate marker. That
                            // marker is then replaced by the number on each attempt, so the
                            // pattern itself stays reusable inside the loop.
                            alternateFileName = alternateFileName.Replace(ExportStrings.Ϋ(), ExportStrings.ά());

                            string maskingFileName = alternateFileName.Replace(ExportStrings.ά(), fileMaskingCount.ToString());
                            string maskingFilePath = string.Format(ExportStrings.Ќ(), Path.GetDirectoryName(filePath), maskingFileName, Path.GetExtension(filePath));

                            while (FileHelper.vk(maskingFilePath))
                            {
                                fileMaskingCount++;
                                maskingFileName = alternateFileName.Replace(ExportStrings.ά(), fileMaskingCount.ToString());
                                // Each retry keeps the same folder and extension; only the number
                                // changes.
                                maskingFilePath = string.Format(ExportStrings.Ќ(), Path.GetDirectoryName(maskingFilePath), maskingFileName, Path.GetExtension(filePath));
                            }
                            alternateFileName = maskingFileName;
                        }
                    }
                }
                catch (Exception ex)
                {
                    // On failure, whatever name was built so far is returned, which may be empty
                    // or only partly substituted.
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.у(), ex.Message);
                }

                // return the final alternate file mask
                return alternateFileName;
            }

            /// <summary>
            /// This method does the process of initialising the support files required
            /// for generating the metadata file.
            /// </summary>
            private void InitializeMetadataFile()
            {
                if (xe.ExportSettings.Metadata.CreateMetadataFile)
                {
                    try
                    {
                        // The writer class follows the chosen file format. An unrecognised format
                        // leaves MetadataFileWriter unset before Open is called.
                        switch (xe.ExportSettings.Metadata.MetadataFileFormat)
                        {
                            case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.CSV:
                                xe.MetadataFileWriter = new CsvMetadataWriter(xe);
                                break;
                            case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XLSX:
                                // The plain XLSX writer is used only for one specific taskMode value
                                // when search buffering is off. In every other case the buffered
                                // XLSX writer is used.
                                if (xe.taskMode == ExportStrings.й() && !xe.ExportSettings.SearchRuleSettings.EnableSearchBuffering)
                                {
                                    xe.MetadataFileWriter = new XlsxMetadataWriter(xe);
                                }
                                else
                                {
                                    xe.MetadataFileWriter = new BufferedXlsxMetadataWriter(xe);
                                }
                                break;
                            case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XML:
                                xe.MetadataFileWriter = new XmlMetadataWriter(xe);
                                break;
                            case Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XMLDTD:
                                xe.MetadataFileWriter = new XmlDtdMetadataWriter(xe);
                                break;
                        }

                        // generate file name
                        string recipientTaskFilterQuery = ExportStrings.к();
                        // This expected file name is used only to decide how to open the file; the
                        // writer builds the path itself from the folder and name.
                        string filePath = string.Format(ExportStrings.л(), xe.ExportSettings.Metadata.MetadataFileExportPath, recipientTaskFilterQuery, xe.ExportSettings.Metadata.MetadataFileFormat);

                        // If the file exists and appending is enabled, this first branch always
                        // applies. It opens with FileMode.Open and passes QjnIy instead of taskMode.
                        if (File.Exists(filePath) && xe.ExportSettings.Metadata.AppendMetadataFile)
                        {
                            xe.MetadataFileWriter.Open(xe.ExportSettings.Metadata.MetadataFileExportPath, recipientTaskFilterQuery, "", FileMode.Open, true, xe.QjnIy, false);
                        }
                        else if (File.Exists(filePath))
                        {
                            if (xe.ExportSettings.Metadata.AppendMetadataFile)
                            {
                                xe.MetadataFileWriter.Open(xe.ExportSettings.Metadata.MetadataFileExportPath, recipientTaskFilterQuery, "", FileMode.Append, true, xe.taskMode, false);
                            }
                            else if (xe.ExportSettings.Metadata.OverwriteMetadataFile)
                            {
                                xe.MetadataFileWriter.Open(xe.ExportSettings.Metadata.MetadataFileExportPath, recipientTaskFilterQuery, "", FileMode.CreateNew, true, xe.taskMode, false);
                            }
                        }
                        else
                        {
                            xe.MetadataFileWriter.Open(xe.ExportSettings.Metadata.MetadataFileExportPath, recipientTaskFilterQuery, "", FileMode.CreateNew, true, xe.taskMode, false);
                        }

                        // verify if Metadata file has been successfully initialised and insert the required columns
                        // in to the Metadata file header
                        if (xe.MetadataFileWriter != null)
                        {
                            // list of columns to be inserted
                            List<string> columnNames = new List<string>() { ExportStrings.м(), ExportStrings.н(), ExportStrings.о() };

                            // create an new metadata column for the 'source path'
                            xe.SourcePathColumn = xe.MetadataFileWriter.AddColumn(ExportStrings.м(), ExportStrings.п(), true);

                            // check if the exporting actions has configured to download physical file
                            if (xe.ExportSettings.FileOptions.ExportPhysicalFile)
                            {
                                // create a new metadata column for the 'target path'
                                columnNames.Insert(1, ExportStrings.р());
                                xe.TargetPathColumn = xe.MetadataFileWriter.AddColumn(ExportStrings.р(), ExportStrings.п(), true);
                            }

                            // The header column order set here must match the order in which
                            // WriteMetadataEntry writes its values.
                            xe.MetadataFileWriter.ColumnList = columnNames;
                            xe.MetadataFileWriter.AddColumnHeaders(null);
                        }
                    }
                    catch (Exception ex)
                    {
                        ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.с(), ex.Message);
                    }
                }
            }

            /// <summary>
            /// This method writes the Metadata row of a single exported file or folder.
            /// </summary>
            /// <param name="sourcePath">Represents the source path</param>
            /// <param name="targetPath">Represents the target path</param>
            /// <param name="createdDate">Represents the file created date</param>
            /// <param name="modifiedDate">Represents the file modified date</param>
            private void WriteMetadataEntry(string sourcePath, string targetPath, string createdDate, string modifiedDate)
            {
                try
                {
                    // Values are written in header order: source, target, one empty value, created
                    // date, modified date. Then the row is committed.
                    xe.MetadataFileWriter.SetValue(xe.SourcePathColumn, sourcePath);
                    xe.MetadataFileWriter.SetValue(xe.TargetPathColumn, targetPath);
                    xe.MetadataFileWriter.UpdateStartTag(null, false);
                    xe.MetadataFileWriter.ButXn(createdDate, false);
                    xe.MetadataFileWriter.ButXn(modifiedDate, false);

                    // commit Metadata for the active row
                    xe.MetadataFileWriter.SaveMetadata();

                    // One specific status message is replaced by another once the metadata row has
                    // been written. Any other message is kept.
                    if (xe.hn.Equals(ExportStrings.ж()))
                    {
                        xe.hn = ExportStrings.з();
                    }
                    // Writing the row marks the item as successful, even for a folder or a skipped
                    // file.
                    xe.ResultNumber = 1;

                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.и(), ex.Message);
                }
            }

            /// <summary>
            /// Checks if the mapped path row matches the active path root.
            /// </summary>
            /// <param name="rows"></param>
            /// <returns></returns>
            private bool MatchesRootRow(DataRow rows)
            {
                // This uses the same test as the lambda in ConnectToNetworkShare: a
                // case-insensitive substring match against the stored path root.
                return rows.Field<string>(ExportStrings.е()).ToLower().Contains(U9QmoZ.ToLower());
            }
        }


        internal partial class SearchResultExporter : ExportTaskBase
        {
            internal SearchResultExporter(ListExporter exporter)
            {
                xo = exporter;
            }

            /// <summary>
            /// Saves a single search result file into the export folder and updates the progress informations.
            /// </summary>
            /// <param name="fileUrl">Represents the url of the file to be saved</param>
            public void ExportSearchResult(string fileUrl)
            {
                try
                {
                    // The target is built from the export folder and the file name only, so two
                    // source files with the same name map to the same target.
                    xo.hk = Path.Combine(xo.eg, Path.GetFileName(fileUrl));
                    xo.ExportToFile();
                    xo.ia = "";
                    xo.TaskRunnerEventSource.ShowServerBusy(false);

                    // A URL whose file name has no extension is not saved and is not counted, but
                    // the finally block still writes the summary.
                    if (!string.IsNullOrEmpty(Path.GetExtension(xo.hk)))
                    {
                        // reset values
                        xo.hh = ExportStrings.Ъ();
                        xo.hi = ExportStrings.Ы();
                        xo.QHQfc = Path.GetDirectoryName(fileUrl);
                        xo.hj = fileUrl;
                        xo.ListRootUrl = fileUrl;
                        xo.hv = Path.GetFileName(fileUrl);
                        xo.OOkLy = 0;
                        xo.hs = ExportStrings.Ь();
                        xo.ht = ExportStrings.Ь();
                        xo.hl = ExportStrings.Э();
                        xo.ViewName = "";
                        xo.ResultNumber = 0;
                        xo.ResultRemarks = "";
                        xo.hm = "";
                        xo.hn = "";
                        xo.hq = DateTime.Now;
                        xo.handledItemCount++;
                        xo.ih++;

                        // save the file contents at the target location
                        using (BinaryWriter writer = new BinaryWriter(FileHelper.vb(xo.hk, FileMode.Create)))
                        {
                            xo.dx.__n994f8a1ecc3c21292511c4ff().XnRYTZ(fileUrl, writer);
                        }

                        xo.hn = ExportStrings.Ю();
                        xo.io++;
                        xo.ResultNumber = 1;

                        // update the process status informations of the saved file
                        xo.WriteCompletedItem();
                        xo.AddOrUpdateItem(xo.ListRootUrl, xo.hk, 1, 1, 0, 0);

                        // update the export progress information on performance monitor
                        UsageStatistics.U8RgD(FileHelper.vd(xo.hk));

                        // update export status in save operation status store
                        ExportAudit.__n7c6805c69d6f2747d1d935f8();
                        ExportAudit.__nf02b3a0fc59f4ae3d5e1dd83(xo.qr, xo.taskMode, FileHelper.vd(xo.hk), 1, xo.ExportSettings.__n48427b9fcbd9ec5c6fe2d22f());
                        ExportAudit.Persist();

                        // The result check order here differs from ExportFile: the retry check
                        // comes first, then cancellation, then the usage check.
                        if (!xo.RetryAllowed)
                        {
                            xo.ja = ExportResult.CouldntContinue;
                        }
                        else if (xo.IsRunning)
                        {
                            xo.ja = ExportResult.InCompleteByCancellation;
                        }
                        else if (!UsageStatistics.xc3OUZ())
                        {
                            xo.ja = ExportResult.InCompleteByEvalLimit;
                        }
                        else
                        {
                            xo.ja = ExportResult.Complete;
                        }
                    }
                }
                catch (Exception ex)
                {
                    xo.ResultNumber = -7;
                    xo.OOkLy = 0;
                    xo.hn = ExportStrings.ϊ();   // File not available message

                    xo.WriteCompletedItem();
                    xo.AddOrUpdateItem(fileUrl, xo.hk, 0, 0, 0, 0);
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.Я(), ExportStrings.а(), ex.Message);
                }
                finally
                {
                    // The finally block always runs, so the final status message, the summary row
                    // and the report are written even after an error.
                    if (xo.YPqf0Z != null)
                    {
                        xo.WriteFieldActivity();
                    }

                    // update the final status message of the export process
                    if (xo.ja == ExportResult.Complete || xo.ja == ExportResult.None)
                    {
                        if (xo.failedCount > 0)
                        {
                            xo.hn = ExportStrings.б();
                        }
                        else
                        {
                            xo.hn = ExportStrings.в();
                        }
                    }
                    else if (xo.ja == ExportResult.CouldntContinue)
                    {
                        xo.hn = ExportStrings.б();
                    }
                    else if (xo.ja == ExportResult.InCompleteByEvalLimit)
                    {
                        xo.hn = ExportStrings.г();
                    }
                    else if (xo.ja == ExportResult.InCompleteByCancellation)
                    {
                        xo.hn = ExportStrings.д();
                    }
                    // Progress is forced to 100 before the summary is written.
                    xo.currentStepPercent = 100;
                    xo.ExportToFile();
                    xo.WriteSummaryRow();
                    xo.SaveReport();
                }
            }
        }


        /// <summary>
        /// Private class to handle resources export functions
        /// </summary>
        private partial class FileItemExportHandler : ItemHandlerBase
        {
            public FileItemExportHandler()
            {
                parentEntryPath = string.Empty;
                viewGuid = System.Guid.Empty;
                bIbmf = string.Empty;
                xq = 0;
            }

            /// <summary>
            /// To Document XML Node
            /// </summary>
            /// <param name="itemContent"></param>
            /// <returns></returns>
            private XmlNode GetContentNode(string itemContent)
            {
                XmlNode itemNode = null;
                try
                {
                    if (!string.IsNullOrEmpty(itemContent))
                    {
                        XmlDocument source = new XmlDocument();
                        // The content is wrapped in a root element so that a fragment with several
                        // top-level nodes can still be parsed as one document.
                        source.LoadXml(ExportStrings.Λ() + itemContent + ExportStrings.Μ());

                        // Only child nodes whose prefix contains the given key are used. The first
                        // such node's own first child is returned.
                        var itemCol = from XmlNode item in source.FirstChild.ChildNodes where item.Prefix.IndexOf(SystemFolderEntryKeys.__o2fff9e782ce91366e1344986()) != -1 select item;
                        if (itemCol.Count() > 0)
                        {
                            XmlNode node = itemCol.FirstOrDefault();
                            if (node != null)
                            {
                                itemNode = node.FirstChild;
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.Ξ(), ExportStrings.Ο(), new object[] { itemContent, ex.Message });
                }
                // This returns null for empty content, for content with no matching node, and
                // after a parse error.
                return itemNode;
            }

            /// <summary>
            /// To get formatted XML Node
            /// </summary>
            /// <param name="itemContent"></param>
            /// <returns></returns>
            private string MergeXmlNodes(string itemContent, string ContentForFormat)
            {
                XmlNode item = null;
                XmlNode itemFormat = null;
                try
                {
                    item = GetContentNode(itemContent);
                    // The format content is parsed only when the item content gave a node.
                    // Otherwise the format content is returned unchanged.
                    if (item != null)
                    {
                        itemFormat = GetContentNode(ContentForFormat);
                    }

                    if (itemFormat != null)
                    {
                        XmlDocument doc = new XmlDocument();
                        XmlElement root = doc.CreateElement(ExportStrings.abk());
                        XmlElement content = doc.CreateElement(ExportStrings.Ι());
                        // Both nodes belong to other documents, so they must be imported before
                        // they can be appended to this document.
                        XmlNode target = doc.ImportNode(item, true);
                        XmlNode source = doc.ImportNode(itemFormat, true);
                        doc.AppendChild(root);
                        root.AppendChild(content);
                        content.AppendChild(target);
                        content.AppendChild(source);
                        // Both nodes are placed under a single content element, in order: the item
                        // node first, then the format node.
                        return root.OuterXml;
                    }
                    else
                    {
                        return ContentForFormat;
                    }
                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.abp(), ExportStrings.Κ(), ex.Message);
                }
                return ContentForFormat;
            }

            public ListItemExportHandlerType HandlerType
            {
                get { return ListItemExportHandlerType.File; }
            }


            public void Export(IItemResult itemResult)
            {
                // verify if it is the end-of-file marker. nothing needs to be done..
                if (itemResult.IsFolderResult())
                {
                    return;
                }

                bool succeeded = true;
                AttachmentItem exportItem = null;
                // The request type follows the traverser setting. It is what is used to throttle
                // the request manager when buffering is off.
                RequestType requestType = this.xp.ExportSettings.UseCacheBasedTraverser ? RequestType.CacheBasedItems : RequestType.AddPresetFields;
                ExportLogger.GetLogger().WriteToLog(ExportStrings.К(), ExportStrings.Л(), ExportStrings.М(), itemResult.GetResultListId());
                // A result flagged this way is recorded as an error item and gets no file export.
                // The run carries on unless buffering is off, in which case the requests are
                // throttled and the method returns.
                if (itemResult.__n83be6f4b1570971df1679649())
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.К(), ExportStrings.Л(), ExportStrings.Н(), itemResult.GetResultListId());
                    xp.ListRootUrl = itemResult.GetResultListId();
                    xp.hj = itemResult.GetResultListId();
                    xp.hv = string.Empty;
                    xp.yNelrZ = itemResult.zlo9I();
                    xp.hn = ExportStrings.Ί();       // metadata column mapped file error...
                    xp.ResultRemarks = ExportStrings.Ό();
                    xp.WriteItemSummary();
                    if (!xp.IsBufferingEnabled)
                    {
                        ExportLogger.GetLogger().WriteToLog(ExportStrings.К(), ExportStrings.Л(), ExportStrings.О(), itemResult.GetResultListId());
                        // already enough data got collected. delay the overall process to give sometime for printing already generated data
                        xp.currentWeb.RequestManager.ZYKeJ(requestType);
                        return;
                    }
                }
                else
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.К(), ExportStrings.Л(), ExportStrings.П(), itemResult.GetResultListId());
                    try
                    {
                        succeeded = true;
                        // This runs only for the first item. The postfix increment sets
                        // CompletedWeight to 0 and xq to 1, so the block never runs again.
                        if (xq == 0)
                        {
                            ExportLogger.GetLogger().WriteToLog(ExportStrings.К(), ExportStrings.Л(), ExportStrings.Р(), itemResult.GetResultListId());
                            // update progress value
                            xp.CompletedWeight = 0;

                            // update total item count
                            xp.TotalWeight = ((ItemResultWithIndex)itemResult).__nf39aa3e85a3b7f8f08a00fcd();

                            // update item processed count to one
                            xp.CompletedWeight = xq++;
                        }

                        // verify if enough data collection requirements has been achieved
                        if (!xp.IsBufferingEnabled)
                        {
                            ExportLogger.GetLogger().WriteToLog(ExportStrings.К(), ExportStrings.Л(), ExportStrings.О(), itemResult.GetResultListId());
                            // already enough data got collected
                            xp.currentWeb.RequestManager.ZYKeJ(requestType);
                            return;
                        }
                        else
                        {
                            // export raw item content data ..
                            try
                            {
                                xp.TaskRunnerEventSource.ShowServerBusy(false);
                                ExportLogger.GetLogger().WriteToLog(ExportStrings.К(), ExportStrings.Л(), ExportStrings.С(), itemResult.GetResultListId());
                                // Servers older than 2010 deliver the item as an XmlNode. Newer
                                // servers deliver separate fields and a property dictionary.
                                if ((int)ExportConfig.GetWeb().GetObjectVersion().GetServerFamily() < (int)ServerVersion.SPServerVersion2010)
                                {
                                    exportItem = ExportConfig.GetFile((XmlNode)itemResult.yOvfbZ());
                                }
                                else
                                {
                                    exportItem = ExportConfig.r0cFN(itemResult.GetResultPath(), itemResult.GetResultListId(), itemResult.GetResultItemId(), (Dictionary<string, object>)itemResult.GetResultFieldValues());
                                }


                                ExportLogger.GetLogger().WriteToLog(ExportStrings.К(), ExportStrings.Л(), ExportStrings.Т(), itemResult.GetResultListId());
                                // Only items that pass this check are exported; the others are
                                // just logged.
                                if (exportItem.ObjectExists())
                                {
                                    ExportLogger.GetLogger().WriteToLog(ExportStrings.К(), ExportStrings.Л(), ExportStrings.У(), itemResult.GetResultListId());

                                    // _isFileEntry is set from _isFolderEntry for this item.
                                    if (xp._isFolderEntry)
                                    {
                                        xp._isFileEntry = true;
                                    }
                                    else
                                    {
                                        xp._isFileEntry = false;
                                    }

                                    #region Retrieve Folder Path Defined by the User
                                    string UserDefinedFolderPath = string.Empty;
                                    // The user-defined folder is optional. It stays empty when the
                                    // field dictionary has no matching key.
                                    if (itemResult.GetResultItemId().ContainsKey(ExportStrings.Ф()))
                                    {
                                        UserDefinedFolderPath = itemResult.GetResultItemId()[ExportStrings.Ф()].ToString();
                                    }
                                    #endregion
                                    this._ItemID = itemResult.zlo9I();
                                    // process item data for export action
                                    xp.ExportDocument(G5yZ2, itemResult.GetResultPath(), itemResult.zlo9I(), UserDefinedFolderPath, 1, exportItem, viewGuid, parentEntryPath);
                                }
                                else
                                {
                                    // no data to export to file system
                                    ExportLogger.GetLogger().WriteToLog(ExportStrings.К(), ExportStrings.Л(), ExportStrings.Ч(), itemResult.GetResultListId());
                                }
                            }
                            catch (Exception ex)
                            {
                                succeeded = false;
                                xp.ResultNumber = -11;
                                xp.hn = ExportStrings.Ц();
                                xp.ResultRemarks = ex.Message;

                                ExportLogger.GetLogger().WriteToLog(ExportStrings.bxd(), ExportStrings.Л(), ex.Message, ex.StackTrace);
                            }
                            finally
                            {
                                // The export item is disposed here on every path, including
                                // failure.
                                if (exportItem != null)
                                {
                                    exportItem.Dispose();
                                    exportItem = null;
                                }
                                // Failed items are written to the status store here, because
                                // ExportDocument was not completed for them.
                                if (succeeded == false)
                                {
                                    //update progress status to the operation status cache
                                    xp.WriteCompletedItem();
                                }
                            }

                            // verify and print progress of exported item....
                            if (xp.handledItemCount != 0 && (xp.handledItemCount % 100) == 0)
                            {
                                ExportLogger.GetLogger().WriteToLog(ExportStrings.bxd(), ExportStrings.Л(), ExportStrings.Β() + xp.handledItemCount.ToString());
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ExportLogger.GetLogger().WriteToLog(ExportStrings.bxd(), ExportStrings.Ш(), ex.Message);
                    }
                }
                ExportLogger.GetLogger().WriteToLog(ExportStrings.К(), ExportStrings.Л(), ExportStrings.Щ(), itemResult.GetResultListId());
            }
        }
    }
}
