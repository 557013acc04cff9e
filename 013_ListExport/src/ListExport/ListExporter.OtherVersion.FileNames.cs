/*
 * Builds output names and folder names from configured token patterns, writes one downloaded item
 * or attachment to disk, and reads version, date, user and ID values out of item property tables.
 * The name builders take patterns from ExportSettings.FileOptions, replace each token with a value
 * from the item, and pass attachment folder names through SanitizeFileName2. SaveFileContent is
 * the write path: it sets the fields this class shares (_exportResult, _strErrorMessage,
 * _statusMessage, lastResponse, searchStatus, ItemNumber) and then, in its outer finally, uses
 * _exportResult to apply file times and update the export counters. ResolveExportColumns registers
 * the extra spreadsheet columns on _excelWriter and keeps their handles in _header fields. The
 * methods catch exceptions, log them through ExportLogger and return the value built so far
 * instead of throwing.
 */
using System;
using System.Text;
using System.Linq;
using System.Collections;
using System.IO;

using a;
using ExportContracts;
using Logging;
using MhtmlExport;
using MhtmlPatterns;
using WebContent;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SPListX.Exporting.Utilities;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace ListExport
{
    public partial class ListExporter : ExporterBase, IExportTask, IExportContext
    {
        /// <summary>
        /// Generate the file name based on the specified file name pattern.
        /// </summary>
        private string GenerateAlternateFileName(ExportBatch queryResult, string fileName)
        {
            // Stays empty when no pattern is configured. That gives callers an empty name to check
            // for.
            string strFileName = string.Empty;

            try
            {
                // Tokens are replaced one at a time in a fixed order. If a value substituted
                // early, such as the library title, contains the text of a later token, a later
                // Replace rewrites it too.
                if (!string.IsNullOrEmpty(ExportSettings.FileOptions.AlternateFileName))
                {
                    strFileName = ExportSettings.FileOptions.AlternateFileName;
                    strFileName = strFileName.Replace(Constants.VAL_locationname, queryResult.Library.TitleX);
                    // The current local time is used, so two calls made at different moments can
                    // produce different names from the same pattern.
                    strFileName = strFileName.Replace(Constants.VAL_dt, System.DateTime.Now.ToString(Constants.VAL_dt11));
                    strFileName = strFileName.Replace(Constants.VAL_un, ExportSettings.GetUserName());
                    // Created and modified use the same date format as the current-time token.
                    strFileName = strFileName.Replace(Constants.VAL_cd, queryResult.Created.ToString(Constants.VAL_dt11));
                    strFileName = strFileName.Replace(Constants.VAL_md, queryResult.Modified.ToString(Constants.VAL_dt11));
                    // A new GUID is made on every call, so a pattern with this token never repeats
                    // a name. The index probe below is then rarely needed.
                    strFileName = strFileName.Replace(Constants.VAL_guid, System.Guid.NewGuid().ToString(Constants.VAL_guidpt));
                    // Author and editor values are passed through ConvertEmailToLogin before
                    // substitution.
                    strFileName = strFileName.Replace(Constants.VAL_cb, this.ConvertEmailToLogin(queryResult.CreatedBy));
                    strFileName = strFileName.Replace(Constants.VAL_mb, this.ConvertEmailToLogin(queryResult.ModifiedBy));
                    // Indexing Fields throws if the key is absent or the value is null. The outer
                    // catch then turns that into an empty name, so the field is read only when the
                    // pattern uses this token.
                    if (strFileName.Contains(Constants.VAL_id))
                        strFileName = strFileName.Replace(Constants.VAL_id, queryResult.Fields[Constants.NME_PKID].ToString());
                    strFileName = strFileName.Replace(Constants.VAL_ctype, queryResult.ContentTypeId.ToString());
                    // The file token takes the target path's file name without its extension. For
                    // example, a fileName of C:\out\report.docx gives report.
                    strFileName = strFileName.Replace(Constants.VAL_file, Path.GetFileNameWithoutExtension(fileName));
                    // The same holds for the document ID field. When the pattern uses this token,
                    // an item without it makes the whole method return the empty string.
                    if (strFileName.Contains(Constants.VAL_DocIDtype))
                        strFileName = strFileName.Replace(Constants.VAL_DocIDtype, queryResult.Fields[Constants.PROP_DocID].ToString());

                    // The directory token takes the part of the item URL's parent path after the
                    // last NME_Slash. If no slash is found, LastIndexOf returns -1 and
                    // Substring(0) keeps the whole parent path. A null parent path throws, and the
                    // catch below handles it.
                    if (strFileName.Contains(Constants.VAL_dir))
                    {
                        string url = Path.GetDirectoryName(queryResult.Url);
                        strFileName = strFileName.Replace(Constants.VAL_dir, url.Substring(url.LastIndexOf(Constants.NME_Slash) + 1));
                    }

                    // The index token is first turned into the VAL_IndexVal placeholder. Numbers
                    // are then tried from 1 upward until the probed path is free. For example, if
                    // the names with 1 and 2 already exist beside fileName, the result uses 3. The
                    // loop has no upper bound.
                    if (strFileName.Contains(Constants.VAL_index))
                    {
                        int index = 1;
                        strFileName = strFileName.Replace(Constants.VAL_index, Constants.VAL_IndexVal);
                        string exportFileName = strFileName.Replace(Constants.VAL_IndexVal, index.ToString());
                        // The probed path uses fileName's directory and extension around the
                        // candidate name, so uniqueness is checked against the real target folder.
                        string exportFilePath = string.Format(Constants.VAL_m2, Path.GetDirectoryName(fileName), exportFileName, Path.GetExtension(fileName));

                        while (FileHelper.IsFileExists(exportFilePath))
                        {
                            index++;
                            exportFileName = strFileName.Replace(Constants.VAL_IndexVal, index.ToString());
                            exportFilePath = string.Format(Constants.VAL_m2, Path.GetDirectoryName(fileName), exportFileName, Path.GetExtension(fileName));
                        }

                        // Only the bare name is returned, not the probed path. The caller has to
                        // combine it with the directory and extension again.
                        strFileName = exportFileName;
                    }

                }
            }
            catch (System.Exception e)
            {
                // strFileName keeps whatever substitutions finished before the throw, so the
                // returned name can still contain tokens that were never replaced.
                ExportLogger.GetLogger().WriteToLog(Constants.HDR_error, Constants.MSG_ERR_gfn, e.Message);
            }

            return strFileName;
        }

        /// <summary>
        /// Builds the attachment folder name from FileOptions.AttachmentFolderName, and only for
        /// items that have attachments. Otherwise it returns an empty string. VAL_filecount is
        /// replaced with the site title and VAL_dn with the document name. The result is passed
        /// through SanitizeFileName2. On failure it sets _exportResult to -700 and
        /// _strErrorMessage, so unlike the other name builders the error shows in the shared export
        /// state. It returns the unsanitized text built so far.
        /// </summary>
        private string BuildAttachmentFolderPath(ExportJob queryResult)
        {
            string strVersionlabel = string.Empty;
            try
            {
                // Only null is rejected here. An empty pattern goes through every Replace and
                // comes back as an empty name.
                if (ExportSettings.FileOptions.AttachmentFolderName != null)
                {
                    if (queryResult.HasAttachments())
                    {
                        strVersionlabel = ExportSettings.FileOptions.AttachmentFolderName;
                        strVersionlabel = strVersionlabel.Replace(Constants.VAL_locationname, queryResult.Library.TitleX);
                        strVersionlabel = strVersionlabel.Replace(Constants.VAL_filecount, queryResult.Library.Site.TitleX);

                        strVersionlabel = strVersionlabel.Replace(Constants.VAL_un, ExportSettings.GetUserName());

                        strVersionlabel = strVersionlabel.Replace(Constants.VAL_dt, System.DateTime.Now.ToString(Constants.VAL_dt11));

                        strVersionlabel = strVersionlabel.Replace(Constants.VAL_dn, queryResult.DocumentName.ToString());
                        // Prefers the document ID field and falls back to the field keyed by
                        // VAL_id. If the chosen value is null, ToString throws and the catch below
                        // records -700.
                        if (queryResult.Fields.Contains(Constants.PROP_DocID) != false)
                        {
                            strVersionlabel = strVersionlabel.Replace(Constants.VAL_DocID, queryResult.Fields[Constants.PROP_DocID].ToString());
                        }
                        else
                        {
                            strVersionlabel = strVersionlabel.Replace(Constants.VAL_DocID, queryResult.Fields[Constants.VAL_id].ToString());
                        }
                        // Sanitizing happens last, so restricted characters brought in by titles,
                        // the user name or the document name are also replaced.
                        strVersionlabel = SanitizeFileName2(strVersionlabel);
                    }
                }
            }
            catch (System.Exception e)
            {
                _exportResult = -700;
                _strErrorMessage = e.Message;
                ExportLogger.GetLogger().WriteToLog(Constants.HDR_error, Constants.MSG_ERR_gSaf, e.Message);
            }
            return strVersionlabel;
        }

        /// <summary>
        /// Replace the folder name restricted characters.
        /// </summary>
        private string SanitizeFileName2(string folderName)
        {
            StringBuilder sb = new StringBuilder(folderName);
            try
            {
                char[] restrictedChars = { '\\', '/', ':', '*', '?', '"', '<', '>', '|' };
                foreach (char c in restrictedChars)
                {
                    sb.Replace(c, '_');
                }

                // Checks the original input, not the builder, because the builder no longer
                // contains any of these characters after the loop above.
                foreach (char rc in restrictedChars)
                {
                    if (folderName.Contains(rc))
                    {
                        string restrictedCharMessage = Constants.VAL_restrictedCharMessage;
                        // _strErrorMessageEmal is set when a character was replaced but is not
                        // cleared in this method, so a message from an earlier call stays.
                        _strErrorMessageEmal = restrictedCharMessage;
                        break;
                    }
                }

                // Characters past index 254 are removed. A 300-character name keeps its first 255
                // characters.
                if (sb.Length > 255)
                {
                    sb.Remove(255, sb.Length - 255);
                }
            }
            catch (System.Exception e)
            {
                ExportLogger.GetLogger().WriteToLog(Constants.HDR_error, Constants.MSG_ERR_gSaf, e.Message);
            }
            return sb.ToString().Trim();
        }

        /// <summary>
        /// Picks LatestVersionFolderName when only the latest version is exported, and
        /// VersionFolderName otherwise. In this method the VAL_DocIDtype token receives the version
        /// label, not a document ID. The result is not sanitized. If the chosen pattern is null,
        /// the first Replace throws, the catch logs it, and null is returned.
        /// </summary>
        private string BuildVersionFolderPath(AttachmentItem queryResult, string versionLabel)
        {
            string strVersionlabel = string.Empty;

            try
            {
                if (ExportSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.LatestVersion)
                {
                    strVersionlabel = ExportSettings.FileOptions.LatestVersionFolderName;
                }
                else
                {
                    strVersionlabel = ExportSettings.FileOptions.VersionFolderName;
                }
                strVersionlabel = strVersionlabel.Replace(Constants.VAL_locationname, queryResult.Library.TitleX);
                strVersionlabel = strVersionlabel.Replace(Constants.VAL_dt, System.DateTime.Now.ToString(Constants.VAL_dt11));
                strVersionlabel = strVersionlabel.Replace(Constants.VAL_DocIDtype, versionLabel);
            }
            catch (System.Exception e)
            {
                ExportLogger.GetLogger().WriteToLog(Constants.HDR_error, Constants.MSG_ERR_gvfn, e.Message);
            }
            return strVersionlabel;
        }

        /// <summary>
        /// Writes the content of an AttachmentItem or IFileVersion to fileName, or to ioStream when
        /// one is given, and returns true when the write finished. _exportResult ends as 1 for a
        /// new file, 3 for an overwritten file, or -1, -2 or -3 for failures. The outer finally
        /// sets file times and adds to the size and count totals only on success. Any other object
        /// type writes nothing and returns false.
        /// </summary>
        private bool SaveFileContent(string fileName, object docQueryResult, DateTime creDate, DateTime modDate, System.IO.Stream ioStream)
        {
            bool isFileSaved = false;
            Stream outStream = null;
            BinaryWriter reader = null;
            FileMode mode = FileMode.CreateNew;
            Stream contentStream = null;
            bool isAttachment = false;
            DateTime fileCreateDate = System.DateTime.Now;
            DateTime fileModifyDate = System.DateTime.Now;

            string callStack = string.Empty;
            AttachmentItem dcResult = null;
            IFileVersion attachment = null;

            // Reset at the start so the flag describes this call only.
            isExceptionWhileFileSave = false;
            try
            {
                if (docQueryResult != null)
                {
                    // This is an exact type comparison. A subclass of AttachmentItem doesn't match
                    // here and is tested against IFileVersion instead.
                    if (typeof(AttachmentItem).Equals(docQueryResult.GetType()))
                    {
                        dcResult = (AttachmentItem)docQueryResult;
                        callStack = dcResult.FileUrl;
                        _selectedItemHash = fileName;
                        _selectedItemName = (string)dcResult.Properties[Constants.NME_SelectedItemName];
                        // The size comes from the item's vti_filesize property, rounded to
                        // kilobytes. A missing value converts to 0.
                        ItemNumber = ToRoundedKilobytes(Convert.ToInt64(dcResult.Properties[Constants.MOSSConstants.vti_filesize]));
                        _sizeInMB = ItemNumber.ToString();

                        // Get item created and modified date
                        if (ExportConfig.BaseType == 1)
                        {
                            fileCreateDate = dcResult.Created;
                            fileModifyDate = dcResult.Modified;
                        }

                        try
                        {
                            searchStatus = Constants.HDR_DownloadingFile;
                            // The empty MemoryStream is never written or read here. It is non-null
                            // only when ExportToFile did not throw, and it gates the write step
                            // below.
                            ExportToFile();
                            contentStream = new System.IO.MemoryStream();
                        }
                        catch (Exception ex)
                        {
                            _exportResult = -1;
                            _strErrorMessage = Constants.MSG_ERR_DownloadingFile;
                            _statusMessage = Constants.HDR_ERR_DownloadingFile;
                            isFileSaved = false;
                            ExportLogger.GetLogger().WriteToLog(Constants.HDR_info, Constants.VAL_error, new object[] { ex.Message, callStack });
                        }
                    }
                    else if (docQueryResult is IFileVersion)
                    {
                        attachment = (IFileVersion)docQueryResult;
                        isAttachment = true;
                        callStack = attachment.FileUrl;
                        _selectedItemHash = fileName;
                        _selectedItemName = attachment.DocumentName.ToString();
                        ItemNumber = ToRoundedKilobytes(attachment.Size);
                        _sizeInMB = ItemNumber.ToString();
                        // An attachment takes its created date from its parent item but its
                        // modified date from itself.
                        fileCreateDate = attachment.ParentItem.Created;
                        fileModifyDate = attachment.Modified;

                        try
                        {
                            searchStatus = Constants.HDR_DownloadingAttachment + attachment.DocumentName.ToString() + Constants.VAL_DotThree;
                            ExportToFile();
                            contentStream = new System.IO.MemoryStream();
                        }
                        catch (Exception ex)
                        {
                            _exportResult = -1;
                            _strErrorMessage = Constants.MSG_ERR_DownloadingFile;
                            _statusMessage = Constants.HDR_ERR_DownloadingFile;
                            isFileSaved = false;
                            ExportLogger.GetLogger().WriteToLog(Constants.HDR_info, Constants.VAL_error, new object[] { Constants.MSG_ERR_DownloadingAttachment, ex.Message, callStack });
                        }

                    }
                    else
                    {
                        contentStream = null;
                    }
                }
                if (contentStream != null)
                {
                    // Check whether file already exists
                    if (FileHelper.IsFileExists(fileName) != true)
                    {
                        mode = FileMode.CreateNew;
                        _exportResult = 1;

                        if (ExportConfig.BaseType == 1)
                        {
                            lastResponse = Constants.HDR_SavingMetadataFile;
                        }
                        else
                        {
                            lastResponse = Constants.HDR_SavingFile;
                        }
                    }
                    else
                    {
                        // Truncate empties the existing file and keeps it, so its content is
                        // replaced by what is written next.
                        mode = FileMode.Truncate;
                        _exportResult = 3;
                    }

                    try
                    {
                        // Save the file
                        try
                        {
                            // A caller-supplied stream takes the place of fileName, so the open
                            // mode is not used. This stream is disposed by this method's finally
                            // blocks. fileName is still used for the existence check and for
                            // setting file times.
                            if (ioStream != null)
                            {
                                outStream = ioStream;
                                reader = new System.IO.BinaryWriter(outStream);
                            }
                            else
                            {
                                outStream = FileHelper.OpenFile(fileName, mode);
                                reader = new BinaryWriter(outStream);
                            }

                            try
                            {
                                if (dcResult != null)
                                {
                                    // For files ending in the MHT extension, when SaveAsMHT is on,
                                    // the page is fetched as a complete MHTML archive and written
                                    // as one byte array. Every other file is streamed with the
                                    // file-transfer protocol.
                                    if (dcResult.FileLeafRef.EndsWith(Constants.MSG_FileFormatMHT, StringComparison.InvariantCultureIgnoreCase) && ExportSettings.FileOptions.SaveAsMHT)
                                    {
                                        IArchiver archiver = new MhtmlArchiver(new HttpContentProvider());
                                        byte[] fileData = archiver.GetMHTML(dcResult.FileUrl, dcResult.Site.RequestManager);

                                        reader.Write(fileData, 0, fileData.Length);
                                    }
                                    else
                                    {
                                        dcResult.WriteToStream(reader, ApplicationProtocolLayerType.FileTransferApplicationProtocol);
                                    }
                                }
                                else if (attachment != null)
                                {
                                    if (attachment.ParentItem.FileLeafRef.EndsWith(Constants.MSG_FileFormatMHT, StringComparison.InvariantCultureIgnoreCase) && ExportSettings.FileOptions.SaveAsMHT)
                                    {
                                        IArchiver archiver = new MhtmlArchiver(new HttpContentProvider());
                                        byte[] fileData = archiver.GetMHTML(attachment.FileUrl, attachment.ParentItem.Site.RequestManager);

                                        reader.Write(fileData, 0, fileData.Length);
                                    }
                                    else
                                    {
                                        attachment.WriteToStream(reader, ApplicationProtocolLayerType.FileTransferApplicationProtocol);
                                    }
                                }

                                // For base types other than 1, on clients newer than the classic
                                // stack, the size is taken again from the bytes actually in the
                                // stream. It is stored on the item under NME_SelectedItemSize,
                                // replacing any earlier value.
                                if (ExportConfig.BaseType != 1 && ExportConfig.Site.Connection.ClientType > DownloadManagementSoapClientType.ClassicalStack)
                                {
                                    ItemNumber = ToRoundedKilobytes(reader.BaseStream.Length);

                                    if (dcResult != null)
                                    {
                                        if (dcResult.Properties.ContainsKey(Constants.NME_SelectedItemSize))
                                        {
                                            dcResult.Properties[Constants.NME_SelectedItemSize] = ItemNumber;
                                        }
                                        else
                                        {
                                            dcResult.Properties.Add(Constants.NME_SelectedItemSize, ItemNumber);
                                        }
                                    }
                                }
                                // Clears the flag again so a successful write also clears a state
                                // left by earlier code.
                                isExceptionWhileFileSave = false;

                                isFileSaved = true;
                            }
                            catch (Exception ex)
                            {
                                isFileSaved = false;
                                isExceptionWhileFileSave = true;
                                ExportLogger.GetLogger().WriteToLog(Constants.HDR_info, Constants.VAL_error, new object[] { Constants.MSG_ERR_sw1, ex.Message, callStack });
                                try
                                {
                                    if ((outStream.Position == 0))
                                    {
                                        if (dcResult != null)
                                        {
                                            dcResult.WriteToStream(reader, ApplicationProtocolLayerType.BackupApplicationProtocol);
                                        }
                                        else if (attachment != null)
                                        {
                                            attachment.WriteToStream(reader, ApplicationProtocolLayerType.BackupApplicationProtocol);
                                        }

                                        isExceptionWhileFileSave = false;

                                        isFileSaved = true;
                                    }
                                    else
                                    {
                                        _exportResult = -1;
                                        lastResponse = Constants.MSG_ERR_sw2;
                                        _strErrorMessage = Constants.MSG_ERR_DownloadingFile;
                                        _statusMessage = Constants.HDR_ERR_DownloadingFile;
                                    }
                                }
                                catch (Exception e)
                                {
                                    _exportResult = -1;
                                    lastResponse = Constants.MSG_ERR_sw2;
                                    _strErrorMessage = Constants.MSG_ERR_DownloadingFile;
                                    _statusMessage = Constants.HDR_ERR_DownloadingFile;
                                    isFileSaved = false;
                                    isExceptionWhileFileSave = true;
                                    ExportLogger.GetLogger().WriteToLog(Constants.HDR_info, Constants.VAL_error, new object[] { Constants.MSG_ERR_sw3, e.Message, callStack });
                                }
                            }
                        }
                        catch (ArgumentException ex)
                        {
                            _exportResult = -1;
                            lastResponse = Constants.MSG_ERR_sw2;
                            _strErrorMessage = Constants.MSG_ERR_sw4;
                            _statusMessage = Constants.HDR_ERR_DownloadingFile;
                            isFileSaved = false;
                            string message = string.Format(Constants.MSG_ERR_sw5, fileName, ex.Message);
                            ExportLogger.GetLogger().WriteToLog(Constants.HDR_warning, Constants.HDR_warning1, message);
                        }
                        catch (PathTooLongException ex)
                        {
                            _exportResult = -1;
                            lastResponse = Constants.MSG_ERR_sw2;
                            _strErrorMessage = Constants.MSG_ERR_sw6;
                            isFileSaved = false;
                            _statusMessage = Constants.HDR_ERR_DownloadingFile;
                            string message = string.Format(Constants.MSG_ERR_sw7, fileName, ex.Message);
                            ExportLogger.GetLogger().WriteToLog(Constants.HDR_info, Constants.VAL_error, message);
                        }
                        catch (System.UnauthorizedAccessException ex)
                        {
                            // Access denied gives -2 when a new file was being created (result 1)
                            // and -1 when an existing file was being overwritten. The HRESULT is
                            // logged with the path.
                            if (_exportResult == 1)
                            {
                                _exportResult = -2;
                            }
                            else
                            {
                                _exportResult = -1;
                            }
                            lastResponse = Constants.MSG_ERR_sw2;
                            _strErrorMessage = Constants.MSG_ERR_sw8;
                            int hr = System.Runtime.InteropServices.Marshal.GetHRForException(ex);
                            isFileSaved = false;
                            _statusMessage = Constants.HDR_ERR_DownloadingFile;
                            string message = string.Format(Constants.MSG_ERR_sw9, fileName, hr, ex.Message);
                            ExportLogger.GetLogger().WriteToLog(Constants.HDR_info, Constants.VAL_error, message);
                        }
                        catch (IOException ex)
                        {
                            // Other I/O errors, such as a file locked by another process, give -3.
                            _exportResult = -3;
                            lastResponse = Constants.MSG_ERR_sw2;
                            _strErrorMessage = Constants.MSG_ERR_sw10;
                            int hr = System.Runtime.InteropServices.Marshal.GetHRForException(ex);
                            isFileSaved = false;
                            _statusMessage = Constants.HDR_ERR_DownloadingFile;
                            string message = string.Format(Constants.MSG_ERR_sw11, fileName, hr, ex.Message);
                            ExportLogger.GetLogger().WriteToLog(Constants.HDR_info, Constants.VAL_error, message);
                        }
                        catch (OutOfMemoryException ex)
                        {
                            _exportResult = -1;
                            _strErrorMessage = Constants.MSG_ERR_sw12;
                            isFileSaved = false;
                            string message = string.Format(Constants.MSG_ERR_sw13, fileName, ex.Message);
                            ExportLogger.GetLogger().WriteToLog(Constants.HDR_info, Constants.VAL_error, message);
                            _statusMessage = Constants.HDR_ERR_DownloadingFile;
                        }
                        catch (Exception ex)
                        {
                            _exportResult = -1;
                            _strErrorMessage = Constants.MSG_ERR_sw14;
                            string message = string.Format(Constants.MSG_ERR_sw15, fileName, ex.Message);
                            _statusMessage = Constants.HDR_ERR_DownloadingFile;
                            isFileSaved = false;
                            ExportLogger.GetLogger().WriteToLog(Constants.HDR_info, Constants.VAL_error, message);
                        }
                    }
                    finally
                    {
                        // For an overwrite, the status shows saved or failed depending on whether
                        // _strErrorMessage is empty at this point.
                        if (_exportResult == 3)
                        {
                            if (string.IsNullOrEmpty(_strErrorMessage))
                            {
                                if (ExportConfig.BaseType == 1)
                                {
                                    lastResponse = Constants.HDR_SavedMetadataFile;
                                }
                                else
                                {
                                    lastResponse = Constants.HDR_Saved;
                                }
                            }
                            else
                            {
                                lastResponse = Constants.MSG_ERR_FailedToExport;
                            }
                        }
                        // The writer and streams are closed and cleared before the outer finally
                        // changes the file's timestamps.
                        reader?.Flush();
                        reader?.Close();
                        reader = null;
                        outStream?.Dispose();
                        outStream = null;
                        FileHelper.CurrentStream?.Close();
                        FileHelper.CurrentStream = null;
                    }
                }
            }
            catch (Exception ex)
            {
                _exportResult = -1;
                _strErrorMessage = Constants.MSG_ERR_sw14;
                _statusMessage = Constants.HDR_ERR_DownloadingFile;
                isFileSaved = false;
                ExportLogger.GetLogger().WriteToLog(Constants.HDR_info, Constants.VAL_error, new object[] { ex.Message, callStack });
            }
            finally
            {
                // Closed on every path, including failures, because it was created before the
                // write was attempted.
                if (contentStream != null)
                {
                    contentStream.Close();
                    contentStream.Dispose();
                    contentStream = null;
                }
                // File times and counters are applied only when the write finished.
                if (isFileSaved != false)
                {
                    // When packaging is enabled, BaseType 1 items keep the times of the write
                    // instead of the item's dates.
                    if (ExportConfig.BaseType == 1 && !ExportSettings.CompressionSettings.EnablePackaging)
                    {
                        if (ExportSettings.FileOptions.RetainCreatedDate)
                        {
                            FileHelper.SetCreationTime(fileName, fileCreateDate);
                        }
                        if (ExportSettings.FileOptions.RetainModifiedDate)
                        {
                            FileHelper.SetLastWriteTime(fileName, fileModifyDate);
                        }
                    }
                    else if (ExportConfig.BaseType != 1)
                    {
                        if (ExportSettings.FileOptions.RetainCreatedDate)
                        {
                            FileHelper.SetCreationTime(fileName, creDate);
                        }
                        if (ExportSettings.FileOptions.RetainModifiedDate)
                        {
                            FileHelper.SetLastWriteTime(fileName, modDate);
                        }
                    }
                    reader?.Flush();
                    reader?.Close();

                    outStream?.Dispose();
                    outStream = null;
                    FileHelper.CurrentStream?.Dispose();
                    FileHelper.CurrentStream?.Close();
                    FileHelper.CurrentStream = null;

                    // Only results 1 and 3 add to the totals. Failure codes add nothing here.
                    switch (_exportResult)
                    {
                        case 1:
                            _iExporedFileSize += ItemNumber;
                            _totalFileSize += ItemNumber;
                            // A new file is counted as an attachment, as a BaseType 1 file, or as
                            // a regular exported file, in that order of checks.
                            if (isAttachment)
                            {
                                _iexportedAttCount++;
                            }
                            else
                            {
                                if (ExportConfig.BaseType == 1)
                                {
                                    _iExportedExpFilesNames++;
                                }
                                else
                                {
                                    // For non-BaseType-1 new files, the item name set at the start
                                    // of this method is cleared after counting.
                                    _selectedItemName = string.Empty;
                                    _iExportedFilesCount++;
                                }
                            }
                            break;
                        case 3:
                            // An overwrite adds its size like a new file does but is counted
                            // separately as a replacement.
                            _iExporedFileSize += ItemNumber;
                            _totalFileSize += ItemNumber;
                            _iExportedReplaceFilesCount++;
                            break;
                    }
                }
            }
            return isFileSaved;
        }

        /// <summary>
        /// Deletes the file if it exists. A failure is logged as a warning and not rethrown, so the
        /// caller continues and the file may still be there.
        /// </summary>
        private void DeleteExistingFile(string filename)
        {
            try
            {
                if (FileHelper.IsFileExists(filename))
                {
                    FileHelper.Delete(filename);
                }
            }
            catch (System.Exception e)
            {
                ExportLogger.GetLogger().WriteToLog(Constants.HDR_warning, Constants.MSG_ERR_delfile, new object[] { filename, e.Message });
            }
        }

        /// <summary>
        /// Adds the extra columns to _excelWriter and keeps their handles in the _header fields. It
        /// does nothing when the writer is null or closed. The size, full path and link columns are
        /// always added. Item count, server-16 URL columns, attachment path and permission columns
        /// depend on the settings and on the item's base type. Headers are written only when
        /// success is true.
        /// </summary>
        private void ResolveExportColumns(DocumentEntry currentEvent, bool success = true)
        {
            if (_excelWriter != null && _excelWriter.IsOpen)
            {
                try
                {
                    _excelWriter.AlternateHeaders = ExportSettings.AlternateHeaders;

                    _headerFieldSize = _excelWriter.AddColumn(Constants.MOSSConstants.VAL_MaxSizeHeader, Constants.MOSSConstants.NME_KB, true);

                    if (ExportSettings.FileOptions.ExportPhysicalFile && currentEvent.BaseType == 1)
                    {
                        _headerItemCount = _excelWriter.AddColumn(Constants.MOSSConstants.VAL_ItemCount, Constants.MOSSConstants.NME_KB, true);
                    }
                    _headerFullFilePath = _excelWriter.AddColumn(Constants.MOSSConstants.VAL_FullFilePath, Constants.MOSSConstants.NME_KB, false);
                    _headerFileLink = _excelWriter.AddColumn(Constants.MOSSConstants.VAL_DocLink, Constants.MOSSConstants.NME_KB, false);

                    // The five URL columns are added only when the server reports version 16 or
                    // higher.
                    if (currentEvent.Site.RequestManager.ServerInfo.ServerVersion >= 16)
                    {
                        _headerSPListWebUrl = _excelWriter.AddColumn(Constants.MSSConstants.SPListWebUrl, Constants.MOSSConstants.NME_KB, true);
                        _headerSPListUrl = _excelWriter.AddColumn(Constants.MSSConstants.SPListUrl, Constants.MOSSConstants.NME_KB, true);
                        _headerSPListItemUrl = _excelWriter.AddColumn(Constants.MSSConstants.SPListItemUrl, Constants.MOSSConstants.NME_KB, true);
                        _headerSPFullUrl = _excelWriter.AddColumn(Constants.MSSConstants.SPFullUrl, Constants.MOSSConstants.NME_KB, true);
                        _headerAttachmentUrl = _excelWriter.AddColumn(Constants.MSSConstants.AttachmentUrl, Constants.MOSSConstants.NME_KB, true);
                    }

                    // Both packaging branches add the same attachment path column, so packaging
                    // settings don't change the column set.
                    if (ExportSettings.FileOptions.ExportPhysicalFile && currentEvent.BaseType != 1)
                    {
                        if (ExportSettings.CompressionSettings.EnablePackaging && ExportSettings.CompressionSettings.EnableAttachmentPackaging)
                        {
                            _headerAttachmentFilePath = _excelWriter.AddColumn(Constants.VAL_AttachmentFilePath, Constants.MOSSConstants.NME_KB, true);
                        }
                        else
                        {
                            _headerAttachmentFilePath = _excelWriter.AddColumn(Constants.VAL_AttachmentFilePath, Constants.MOSSConstants.NME_KB, true);
                        }
                    }
                    if (ExportSettings.PermissionOptions.ExportPermission)
                    {
                        _headerPermissiopn = _excelWriter.AddColumn(Constants.VAL_Permissions, Constants.MOSSConstants.NME_KB, false);
                        if (ExportSettings.PermissionOptions.CreateInheritedColumn)
                        {
                            _headerInherited = _excelWriter.AddColumn(Constants.VAL_Inherited, Constants.MOSSConstants.NME_KB, false);

                        }
                    }
                    // With success false the columns are still registered, but no header row is
                    // written.
                    if (success)
                        _excelWriter.WriteHeaders(_listOfFields.FieldNames.GetEnumerator());
                }
                catch (System.ApplicationException e)
                {
                    // Both handlers store the exception message in TargetPath and log it.
                    TargetPath = e.Message;
                    ExportLogger.GetLogger().WriteToLog(Constants.HDR_error, Constants.MSG_ERR_WExcel, e.Message);
                }
                catch (System.Exception e)
                {
                    TargetPath = e.Message;
                    ExportLogger.GetLogger().WriteToLog(Constants.HDR_error, Constants.MSG_ERR_WExcel, e.Message);
                }
            }
        }

        /// <summary>
        /// Returns a version label from an attribute table. NME_LatestVersion is checked first. If
        /// it is missing, the UI version string is used with every VAL_DotZero replaced by
        /// VAL_SingleSlash. A null value becomes VAL_nullValue. A null table or neither key gives
        /// an empty string.
        /// </summary>
        private string ExtractFileNameFromTable(Hashtable attributes)
        {
            string VersionLabel = string.Empty;
            try
            {
                if (attributes != null)
                {
                    if (attributes.ContainsKey(Constants.MOSSConstants.NME_LatestVersion))
                    {
                        VersionLabel = attributes[Constants.MOSSConstants.NME_LatestVersion] != null ? attributes[Constants.MOSSConstants.NME_LatestVersion].ToString() : Constants.VAL_nullValue;
                    }
                    else if (attributes.Contains(Constants.MOSSConstants.VAL_x005f_UIVersionString))
                    {
                        VersionLabel = attributes[Constants.MOSSConstants.VAL_x005f_UIVersionString] != null ? attributes[Constants.MOSSConstants.VAL_x005f_UIVersionString].ToString() : Constants.VAL_nullValue;
                        if (!string.IsNullOrEmpty(VersionLabel))
                        {
                            VersionLabel = VersionLabel.Replace(Constants.MOSSConstants.VAL_DotZero, Constants.VAL_SingleSlash);
                        }
                    }
                    else
                    {
                        VersionLabel = string.Empty;
                    }
                }
                return VersionLabel;
            }
            catch (System.Exception e)
            {
                ExportLogger.GetLogger().WriteToLog(Constants.HDR_error, Constants.MSG_ERR_gcaf, e.Message);
                return VersionLabel;
            }
            finally
            {
                // Clearing the parameter only affects this method's copy of the reference. The
                // caller's table is unchanged.
                attributes = null;
            }
        }

        /// <summary>
        /// Reads a start date (EventStartDate preferred, else StartDate) into modifiedStart and
        /// EventEndDate into createstart. Each non-empty value is parsed with the item's locale and
        /// rewritten with DateTime.ToString in the current culture. If a key is missing, the
        /// caller's value stays. A value that can't be parsed is kept as read.
        /// </summary>
        private void ParseDateProperties(Hashtable attributes, DocumentEntry currentEvent, ref string createstart, ref string modifiedStart)
        {
            try
            {
                // An unknown LocaleId makes this constructor throw. The catch then logs it, and
                // both ref values stay as the caller passed them.
                System.Globalization.CultureInfo ci = new System.Globalization.CultureInfo(currentEvent.LocaleId, false);
                if (attributes != null)
                {
                    if (attributes.ContainsKey(Constants.MOSSConstants.VAL_EventStartDate))
                    {
                        modifiedStart = attributes[Constants.MOSSConstants.VAL_EventStartDate] != null ? attributes[Constants.MOSSConstants.VAL_EventStartDate].ToString() : Constants.VAL_nullValue;
                    }
                    else if (attributes.Contains(Constants.MOSSConstants.NME_StartDate))
                    {
                        modifiedStart = attributes[Constants.MOSSConstants.NME_StartDate] != null ? attributes[Constants.MOSSConstants.NME_StartDate].ToString() : Constants.VAL_nullValue;
                    }
                    if (attributes.ContainsKey(Constants.MOSSConstants.VAL_EventEndDate))
                    {
                        createstart = attributes[Constants.MOSSConstants.VAL_EventEndDate] != null ? attributes[Constants.MOSSConstants.VAL_EventEndDate].ToString() : Constants.VAL_nullValue;
                    }
                    if (modifiedStart != string.Empty)
                    {
                        System.DateTime dt = System.DateTime.Now;
                        // AssumeUniversal reads a value with no offset as UTC, and the parsed
                        // result is in local time, so the rewritten text can differ from the
                        // stored one by the local offset.
                        if (DateTime.TryParse(modifiedStart, ci, System.Globalization.DateTimeStyles.AssumeUniversal, out dt))
                        {
                            try
                            {

                            }
                            finally
                            {
                                // The empty try with this finally runs the assignment only when
                                // TryParse succeeded.
                                modifiedStart = dt.ToString();
                            }
                        }
                    }
                    if (createstart != string.Empty)
                    {
                        System.DateTime dt = System.DateTime.Now;
                        if (DateTime.TryParse(createstart, ci, System.Globalization.DateTimeStyles.AssumeUniversal, out dt))
                        {
                            try
                            {

                            }
                            finally
                            {
                                createstart = dt.ToString();
                            }
                        }
                    }
                }
                return;
            }
            catch (System.Exception xsd)
            {
                ExportLogger.GetLogger().WriteToLog(Constants.HDR_error, Constants.MSG_ERR_gst, xsd.Message);
                return;
            }
            finally
            {
                attributes = null;
            }
        }

        /// <summary>
        /// Fills _person with the creator's name and _date with the modifier's name. The Event keys
        /// are preferred and used as read. The fallback keys are resolved through the site when
        /// their value contains VAL_DecodeString. A missing key leaves the caller's value, and a
        /// null value becomes VAL_nullValue.
        /// </summary>
        private void ExtractUserNames(Hashtable attributes, ref string _date, ref string _person)
        {
            try
            {
                if (attributes != null)
                {
                    if (attributes.ContainsKey(Constants.MOSSConstants.VAL_EventCreatorName))
                    {
                        _person = attributes[Constants.MOSSConstants.VAL_EventCreatorName] != null ? attributes[Constants.MOSSConstants.VAL_EventCreatorName].ToString() : Constants.VAL_nullValue;
                    }
                    else if (attributes.Contains(Constants.MOSSConstants.NME_CreatorName))
                    {
                        _person = attributes[Constants.MOSSConstants.NME_CreatorName] != null ? attributes[Constants.MOSSConstants.NME_CreatorName].ToString() : Constants.VAL_nullValue;
                        if (_person.Contains(Constants.MOSSConstants.VAL_DecodeString))
                        {
                            // The lookup id is cut out of the encoded value by
                            // AttachmentItem.GetLookupId and sent to the site to get the display
                            // name. A failed lookup is logged by the catch below.
                            string lid = AttachmentItem.GetLookupId(_person);
                            _person = ExportConfig.Site.ResolveUserName(lid, UserNameQueryType.UserIdentifier);
                        }
                    }
                    if (attributes.ContainsKey(Constants.MOSSConstants.VAL_EventModifiedName))
                    {
                        _date = attributes[Constants.MOSSConstants.VAL_EventModifiedName] != null ? attributes[Constants.MOSSConstants.VAL_EventModifiedName].ToString() : Constants.VAL_nullValue;
                    }
                    else if (attributes.Contains(Constants.MOSSConstants.NME_ModifiedName))
                    {
                        _date = attributes[Constants.MOSSConstants.NME_ModifiedName] != null ? attributes[Constants.MOSSConstants.NME_ModifiedName].ToString() : Constants.VAL_nullValue;
                        if (_date.Contains(Constants.MOSSConstants.VAL_DecodeString))
                        {
                            string lid = AttachmentItem.GetLookupId(_date);
                            _date = ExportConfig.Site.ResolveUserName(lid, UserNameQueryType.UserIdentifier);
                        }
                    }
                }
                return;
            }
            catch (System.Exception e)
            {
                ExportLogger.GetLogger().WriteToLog(Constants.HDR_error, Constants.MSG_ERR_gc, e.Message);
                return;
            }
            finally
            {
                attributes = null;
            }
        }

        /// <summary>
        /// Returns a version label from the item's Properties. It checks the UI version string
        /// first and NME_LatestVersion second, the reverse of ExtractFileNameFromTable. No dot
        /// replacement is done. A stored null comes back as null, and a value that isn't a string
        /// fails the cast, is logged, and gives an empty string.
        /// </summary>
        private string ExtractFileNameFromItem(ExportJob currentData)
        {
            string documentVersion = string.Empty;
            try
            {
                if ((currentData != null) && currentData.Properties != null)
                {
                    if (currentData.Properties.Contains(Constants.MOSSConstants.VAL_x005f_UIVersionString))
                    {
                        documentVersion = (string)currentData.Properties[Constants.MOSSConstants.VAL_x005f_UIVersionString];
                    }
                    else if (currentData.Properties.ContainsKey(Constants.MOSSConstants.NME_LatestVersion))
                    {
                        documentVersion = (string)currentData.Properties[Constants.MOSSConstants.NME_LatestVersion];
                    }
                    else
                    {
                        documentVersion = string.Empty;
                    }
                }

                return documentVersion;
            }
            catch (System.Exception e)
            {
                ExportLogger.GetLogger().WriteToLog(Constants.HDR_error, Constants.MSG_ERR_gccl, e.Message);
                return documentVersion;
            }
            finally
            {
                currentData = null;
            }
        }

        /// <summary>
        /// Returns an identifier for the item: the document ID field, else the VAL_id field, else
        /// the FileRef property, else an empty string. A null item or a null value throws inside
        /// the try, is logged, and gives an empty string.
        /// </summary>
        private string GetSourceUrl(ExportJob currentData)
        {
            string CurrentPath = string.Empty;
            try
            {
                if (currentData.Fields.Contains(Constants.PROP_DocID))
                {
                    CurrentPath = currentData.Fields[Constants.PROP_DocID].ToString();
                }
                else if (currentData.Fields.Contains(Constants.VAL_id))
                {
                    CurrentPath = currentData.Fields[Constants.VAL_id].ToString();
                }
                else if (currentData.Properties.Contains(Constants.MOSSConstants.NME_FileRef))
                {
                    CurrentPath = currentData.Properties[Constants.MOSSConstants.NME_FileRef].ToString();
                }
            }
            catch (System.Exception e)
            {
                ExportLogger.GetLogger().WriteToLog(Constants.HDR_error, Constants.MSG_ERR_geU, e.Message);
            }
            finally
            {
                currentData = null;
            }
            return CurrentPath;
        }
    }
}
