/*
 * Downloads one list item attachment to a local path, or stages it for a per-item zip archive, and
 * then writes two log records about the result. DownloadAsync works out the target path and
 * whether a file with that name already exists. It applies the skip, overwrite or masking option
 * and calls WriteFileAsync only when a write is needed. It then calls UpdateTaskLogFile and
 * UpdateTaskLogRow. The outcome is carried in _HyperActionRow (Revision, Path, Owner), which every
 * step reads or writes, and byte totals are added with Interlocked to counters shared with the
 * subtask and session.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using System.Web;
using App.Resources;
using App.Sharepoint.Export;
using Diagnostics2;
using FileSystem;

namespace ExportTasks
{
    /// <summary>
    /// Represents a class that manages the download and processing of an attachment file.
    /// </summary>
    internal partial class AttachmentDownloader
    {
        /// <summary>
        /// Subtask that owns this download; it supplies the session counters, the settings, the
        /// shared zip writer and the log id.
        /// </summary>
        private readonly ExportTaskBase _SubTask;
        /// <summary>
        /// Starts as the library folder passed in; in packaging mode DownloadAsync points it at a
        /// session-id subfolder before any write.
        /// </summary>
        private string _DestinationFolder = string.Empty;
        /// <summary>
        /// Path the attachment is written to, set by DownloadAsync before WriteFileAsync runs;
        /// after the write it is replaced by the zip path when packaging is on.
        /// </summary>
        private string _LocalFilePath = string.Empty;
        /// <summary>
        /// Key built from the web URL and the attachment's server-relative path; it is used as the
        /// HTTP GET target and as the logged item name.
        /// </summary>
        private string _FilePath = string.Empty;
        /// <summary>
        /// Holds the server-reported size at first and is replaced by the size read from disk after
        /// a successful write.
        /// </summary>
        private long _FileSize;
        /// <summary>
        /// Outcome record filled step by step: Revision is -1 on every failure path and 0 when an
        /// existing file is skipped, and Path and Owner hold status and remark text for the logs.
        /// </summary>
        private readonly SiteStatistics _HyperActionRow = new SiteStatistics();
        /// <summary>
        /// Row written to the session's extended log by UpdateTaskLogRow.
        /// </summary>
        private readonly ExportStatistics _FileUpdateRow = new ExportStatistics();
        private ResolutionCaches _ResolutionCache;
        /// <summary>
        /// Copy of the server-reported size, added to the expected totals before the download and
        /// to ExportedSize when the file stream opens.
        /// </summary>
        private long _TotalFileSize;
        /// <summary>
        /// Stays empty unless attachment packaging is on, so a non-empty value is the signal that
        /// the logged destination should be the archive.
        /// </summary>
        private string _ZipFilePath = string.Empty;

        #region constructor
        /// <summary>
        /// Initializes a new instance of the <see cref="AttachmentDownloader"/> class.
        /// </summary>
        /// <param name="file">The file.</param>
        /// <param name="libraryItem">The library item.</param>
        /// <param name="subTask">The sub task.</param>
        /// <param name="localLibraryPath">The local destination folder.</param>
        internal AttachmentDownloader(ExportApi.ExportAttachment file, ExportApi.ExportFile libraryItem, ExportTaskBase subTask, string localLibraryPath)
        {
            _Attachment = file;
            _ParentItem = libraryItem;
            _DestinationFolder = localLibraryPath;
            _SubTask = subTask;
            // The hooks come from the parent item and carry the HTTP GET, the fallback download
            // and the version check used by WriteFileAsync.
            _Hooks = libraryItem.GetHooks();
        }
        #endregion

        #region Methods

        #region Internal Methods
        /// <summary>
        /// Downloads the file asynchronously.
        /// </summary>
        internal async Task DownloadAsync()
        {
            try
            {
                string serverRelativePath = _Attachment.GetObjectUrl();
                string fileName = _Attachment.GetItemName();
                string libraryPath = _ParentItem.GetList().GetWeb().GetObjectUrl();
                string localFilePath = Path.Combine(_DestinationFolder, fileName);
                bool isActionRequired = true;

                // Builds the key from the web URL of the parent list, not from the attachment URL
                // alone.
                _FilePath = Converters.TextConverter.BuildKey(new Uri(libraryPath), serverRelativePath);
                _FileSize = await _Attachment.GetObjectSize();

                _HyperActionRow.ByteCount = _FileSize;
                _TotalFileSize = _HyperActionRow.ByteCount;
                // Expected totals are increased before any write, so they include files that are
                // later skipped or fail.
                Interlocked.Add(ref _SubTask.Session.ExpectedStatistics.TotalByteCount, _TotalFileSize);
                Interlocked.Add(ref _SubTask.ExportSettings.ItemDataRecord.TotalSize, _TotalFileSize);

                bool fileExists = false;

                // Packaging needs both switches; with either one off, the existence check looks at
                // the plain local file.
                if (SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging && SharePointListExporter.TaskSettings.CompressionSettings.EnableAttachmentPackaging)
                {
                    // These three lines run in order: the local path and zip path are built from
                    // the original folder, and only then is _DestinationFolder moved to the
                    // subfolder. For folder D:\out, session S and file a.txt, the file goes to
                    // D:\out\S\a.txt and the archive to D:\out\ followed by the parent object id
                    // and the ReadText271 suffix.
                    localFilePath = Path.Combine(_DestinationFolder, _SubTask.SessionId.ToString(), fileName);
                    _ZipFilePath = Path.Combine(_DestinationFolder, string.Concat(_ParentItem.GetObjectId(), StringTable.ReadText271()));
                    _DestinationFolder = Path.Combine(_DestinationFolder, _SubTask.SessionId.ToString());

                    string zipFilePath = _ZipFilePath;
                    if (LongPathFile.FileExists(zipFilePath))
                    {
                        ZipArchiveEntry existingEntry;
                        // With no writer yet, the archive on disk is opened read-only and disposed
                        // after the lookup; once a writer exists, its open archive is searched
                        // instead.
                        if (_SubTask.ZipWriter == null)
                        {
                            using (ZipArchive archive = ZipFile.OpenRead(zipFilePath))
                            {
                                // Matches by the entry's file name, so only an entry with exactly
                                // this file name counts as existing.
                                existingEntry = archive.Entries.Where(entry => entry.Name == fileName).FirstOrDefault();
                            }
                        }
                        else
                        {
                            existingEntry = _SubTask.ZipWriter?.Archive?.Entries.Where(entry => entry.Name == fileName).FirstOrDefault();
                        }

                        fileExists = existingEntry != null;
                    }
                }
                else
                {
                    fileExists = LongPathFile.FileExists(localFilePath);
                }

                // The options are checked in order, so the do-not-overwrite option wins when
                // several are set; with none set, the file is written without changing Revision.
                if (SharePointListExporter.TaskSettings.FileOptions.FileDoNotOverWriteOption)
                {
                    //Check whether the local file exists. If so, stop overwriting this file. 
                    if (fileExists)
                    {
                        // Revision 0 with isActionRequired false skips the write, and
                        // UpdateTaskLogRow later leaves ExportedBytes unset for this file.
                        _HyperActionRow.Revision = 0;
                        isActionRequired = false;
                    }
                }
                else if (SharePointListExporter.TaskSettings.FileOptions.FileOverWriteOption)
                {
                    if (fileExists)
                    {
                        _HyperActionRow.Revision = 3;
                        _HyperActionRow.Path = StringTable.DecodeAt33536Len100();
                    }
                }
                else if (SharePointListExporter.TaskSettings.FileOptions.FileMaskingOption && fileExists)
                {
                    // Masking only applies when the name already exists; the author and editor
                    // titles become empty strings when their lookups return null.
                    var currentUserInfo = await _ParentItem.GetAuthorDetailsAsync();

                    string siteName = currentUserInfo?.Title ?? string.Empty;
                    var currentUserProperties = await _ParentItem.GetEditorDetailsAsync();

                    string libraryTitle = currentUserProperties?.Title ?? string.Empty;

                    string maskedFilePath = _SubTask.Context.MaskFileName(localFilePath, serverRelativePath, siteName, libraryTitle, _ParentItem.GetUIVersionString());
                    // The masked name is turned into a unique path inside _DestinationFolder,
                    // which in packaging mode is already the session subfolder.
                    localFilePath = _SubTask.Context.BuildUniqueFilePath(localFilePath, _DestinationFolder, maskedFilePath);

                    currentUserInfo = null;
                }

                // The destination is stored before the write because WriteFileAsync reads
                // _LocalFilePath.
                _SubTask.Destination = _LocalFilePath = localFilePath;

                //Check whether the file to be downloaded or not.
                if (isActionRequired)
                    await WriteFileAsync();

                // In packaging mode the logs record the archive path rather than the staged file.
                if (!string.IsNullOrEmpty(_ZipFilePath))
                {
                    _SubTask.Destination = _LocalFilePath = _ZipFilePath;
                }

                // Both log records are written even when the write was skipped or failed, because
                // they report the Revision, Path and Owner set above.
                UpdateTaskLogFile();
                UpdateTaskLogRow();
            }
            catch (Exception Exception)
            {
                // Any exception up to this point is only logged, and then neither log record is
                // written.
                DiagnosticLogger.GetActiveLogWriter().WriteError(_SubTask.LogId, StringTable.DecodeAt23516Len36(), StringTable.ReadText277(), new string[] { Exception.Message });
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Updates the task log file information.
        /// </summary>
        private void UpdateTaskLogFile()
        {
            try
            {
                // Copies the outcome fields of _HyperActionRow and the item details into one
                // action entry for the session log.
                ActionLogEntry logEntry = new ActionLogEntry();
                logEntry.SourceIndex = _HyperActionRow.DepthLevel;
                logEntry.ActionSourceAbsoluteURL = _SubTask.SourceUrl;
                logEntry.ActionSourceBaseURL = _SubTask.SourceUrl;
                // Takes the text after the last '/', so a key ending in /Attachments/5/a.txt gives
                // a.txt; a key with no '/' gives the whole key, since LastIndexOf returns -1 and
                // the start becomes 0.
                logEntry.ActionItemName = _FilePath.Substring(_FilePath.LastIndexOf('/') + 1);
                logEntry.ActionDestination = _LocalFilePath;
                logEntry.ActionFileVersion = _ParentItem.GetUIVersionString();
                logEntry.ActionFileSize = _FileSize.ToString();
                logEntry.ActionResult = _HyperActionRow.Revision;
                logEntry.ActionRemarks = _HyperActionRow.Owner;
                logEntry.ActionResolutionTip = _HyperActionRow.Title;
                logEntry.ActionStatus = _HyperActionRow.Path;
                logEntry.ActionItemType = _HyperActionRow.ItemCount;
                logEntry.ActionID = _ParentItem.GetObjectId();
                _SubTask.Session.LogItemRecord(logEntry);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(_SubTask.LogId, StringTable.DecodeAt23516Len36(), StringTable.ReadTextAt15320Length48(), new string[] { _ParentItem.GetObjectId(), _ParentItem.GetList().GetServerRelativePath().Result, ex.Message });
            }
        }
 
        /// <summary>
        /// Updates the task log row.
        /// </summary>
        private void UpdateTaskLogRow()
        {
            try
            {
                // The resolution cache is looked up by the target index of the current export
                // target and feeds the resolver below.
                _SubTask.Session.ResolutionCachesByPage.TryGetValue(_SubTask.ExportSettings.TargetItem.TargetIndex, out _ResolutionCache);
                ReferrerResolver resolver = new ReferrerResolver(_ResolutionCache.UrlNameMap, _ParentItem);
                string loginName = string.Empty;
                // ResolveFromQuery returns the value stored as ContentType and fills loginName
                // through the ref argument, which then becomes Tag.
                _FileUpdateRow.ContentType = resolver.ResolveFromQuery(ref loginName);
                _FileUpdateRow.Tag = loginName;
                _FileUpdateRow.SiteTitle = _LocalFilePath;
                _FileUpdateRow.OutputFolder = _FileSize.ToString();
                _FileUpdateRow.SiteUrl = _ParentItem.GetUIVersionString();
                _FileUpdateRow.Status = _ParentItem.GetObjectId();
                _FileUpdateRow.ListUrl = _SubTask.ItemName;
                _FileUpdateRow.ListDescription = _HyperActionRow.Path;
                _FileUpdateRow.Level = 0;
                _FileUpdateRow.Owner = "";
                _FileUpdateRow.Author = "";
                _FileUpdateRow.ListTitle = _FilePath;
                _FileUpdateRow.ExitCode = 0;
                _FileUpdateRow.Category = "";
                _FileUpdateRow.FolderPath = StringTable.Ε();
                _FileUpdateRow.Notes = string.Empty;
                _FileUpdateRow.Revision = _HyperActionRow.Revision;
                _FileUpdateRow.TotalBytes = _FileSize;

                // Only a positive Revision counts the bytes as exported; a skip (0) or a failure
                // (-1) leaves ExportedBytes unset here.
                if (_FileUpdateRow.Revision > 0)
                {
                    _FileUpdateRow.ExportedBytes = _FileSize;
                }

                _SubTask.Session.ExtendedLog.WriteEntry(_FileUpdateRow);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(_SubTask.LogId, StringTable.DecodeAt23516Len36(), StringTable.DecodeAt23390Len54(), new string[] { _ParentItem.GetObjectId(), ex.Message });
            }
        }

        /// <summary>
        /// Writes the file to the local destination.
        /// </summary>
        private async Task WriteFileAsync()
        {
            try
            {
                // Sets the default status text first; the failure and overwrite branches below
                // replace it.
                _HyperActionRow.Path = StringTable.DecodeAt30846Len38();

                // When the target already exists and masking is on, ReleasePath must return true,
                // or the item is marked failed and no stream is opened.
                if (LongPathFile.FileExists(_LocalFilePath))
                {
                    if (SharePointListExporter.TaskSettings.FileOptions.FileMaskingOption && !_SubTask.Context.ReleasePath(_LocalFilePath))
                    {
                        _HyperActionRow.Revision = -1;
                        _SubTask.ItemResult.Revision = -1;
                        _FileUpdateRow.Revision = -1;
                        _HyperActionRow.Path = StringTable.DecodeAt30184Len78();
                        _HyperActionRow.Owner = StringTable.DecodeAt28552Len88();
                        return;
                    }

                    // Overwriting an existing file sets Revision 3, replaces the status text and
                    // clears the remark.
                    if (SharePointListExporter.TaskSettings.FileOptions.FileOverWriteOption)
                    {
                        _HyperActionRow.Revision = 3;
                        _HyperActionRow.Path = StringTable.DecodeAt33536Len100();
                        _HyperActionRow.Owner = "";
                    }
                }

                using (FileStream fileStream = LongPathFile.CreateFileStream(_LocalFilePath))
                {
                    // Attempt and exported counters rise as soon as the stream opens, before any
                    // content arrives, so they also count downloads that fail.
                    Interlocked.Increment(ref _SubTask.Session.TransferTally.AttemptTally);
                    Interlocked.Increment(ref _SubTask.ExportSettings.ItemDataRecord.RowCount);
                    Interlocked.Add(ref _SubTask.Session.TransferTally.TotalByteCount, _FileSize);
                    Interlocked.Add(ref _SubTask.ExportSettings.ItemDataRecord.ExportedSize, _TotalFileSize);

                    try
                    {
                        // Three routes in order: the attachment's own copy when it supports the
                        // default feature value; the fallback when the legacy callback is
                        // preferred or the path matches an excluded suffix; otherwise an HTTP GET.
                        // A false copy result or a null or unsuccessful response also goes to the
                        // fallback.
                        if (_Attachment.SupportsFeature(default(ExportApi.ExportAttachment.FeatureSupported)))
                        {
                            if (!await _Attachment.CopyContentToAsync(fileStream))
                            {
                                DownloadUsingFallback(fileStream);
                            }
                        }
                        else if (SharePointListExporter.TaskSettings.PreferRpcLegacyCallback || _SubTask.MatchesExcludedSuffix(_LocalFilePath))
                        {
                            DownloadUsingFallback(fileStream);
                        }
                        else
                        {
                            // ResponseHeadersRead returns once the headers arrive, so the body
                            // streams into the file instead of being buffered in memory first.
                            using (HttpResponseMessage response = await _Hooks.SendGetAsync(_FilePath, HttpCompletionOption.ResponseHeadersRead, default(CancellationToken)))
                            {
                                if (response != null && response.IsSuccessStatusCode)
                                {
                                    await response.Content.CopyToAsync(fileStream);
                                }
                                else
                                {
                                    DownloadUsingFallback(fileStream);
                                }
                            }
                        }

                        fileStream.Close();
                    }
                    catch (Exception ex)
                    {
                        // A failure while copying is recorded here and not rethrown, so execution
                        // continues to the Revision check below.
                        MarkDownloadFailed();
                        DiagnosticLogger.GetActiveLogWriter().WriteError(_SubTask.LogId, StringTable.DecodeAt23516Len36(), StringTable.DecodeAt27106Len60(), new string[] { _LocalFilePath, ex.Message });
                    }
                }

                // Any failure marked as -1, from this method or from DownloadUsingFallback, stops
                // before the size re-read, the packaging setup and the metrics.
                if (_HyperActionRow.Revision == -1)
                {
                    return;
                }

                // The size on disk replaces the server-reported size, so the log records made
                // afterwards report the bytes actually written.
                _FileSize = LongPathFile.GetFileSize(_LocalFilePath);

                // When the hook's object version, cast to int, is 2 or less, the measured size is
                // also added to the expected, total and exported counters.
                if ((int)_Hooks.GetObjectVersion() <= 2)
                {
                    Interlocked.Add(ref _SubTask.Session.ExpectedStatistics.TotalByteCount, _FileSize);
                    Interlocked.Add(ref _SubTask.ExportSettings.ItemDataRecord.TotalSize, _FileSize);
                    Interlocked.Add(ref _SubTask.ExportSettings.ItemDataRecord.ExportedSize, _FileSize);
                    Interlocked.Add(ref _SubTask.Session.TransferTally.TotalByteCount, _FileSize);
                }

                // The first attachment written in packaging mode creates the subtask's zip writer
                // on this item's zip path; later attachments reuse it, and DownloadAsync then
                // checks for existing entries through it.
                if (SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging && SharePointListExporter.TaskSettings.CompressionSettings.EnableAttachmentPackaging && _SubTask.ZipWriter == null)
                {
                    #region assignDirectoryForAttachmentCompress
                    _SubTask.ZipPath = _DestinationFolder;
                    _SubTask.ZipWriter = await _SubTask.ExportSettings.GetZipWriterAsync(_ZipFilePath);
                    #endregion
                }

                // Runs only after a successful write; Begin, Record and End are called in that
                // order around one record for this file.
                Metrics.EvalLimitGuard.U8RgD(_FileSize);
                Metrics.UsageCounter.Begin();
                Metrics.UsageCounter.Record(_SubTask.Session.SiteUrl, _SubTask.Session.ListName, _FileSize, 1d, ((Pelvera.SPListX.TaskBase)SharePointListExporter.TaskSettings).GetTaskName());
                Metrics.UsageCounter.End();
            }
            catch (UnauthorizedAccessException ex)
            {
                // Access errors, I/O errors and other errors all set Revision to -1 and share the
                // status text; they differ only in the remark and in the logged arguments.
                _HyperActionRow.Revision = -1;
                _FileUpdateRow.Revision = -1;
                _HyperActionRow.Path = StringTable.ReadText272();
                _HyperActionRow.Owner = StringTable.ReadText273();
                DiagnosticLogger.GetActiveLogWriter().WriteError(_SubTask.LogId, StringTable.DecodeAt23516Len36(), StringTable.ReadText266(), new string[] { StringTable.DecodeAt988Len54(), _LocalFilePath, ex.Message });
            }
            catch (IOException ex)
            {
                _HyperActionRow.Revision = -1;
                _FileUpdateRow.Revision = -1;
                _HyperActionRow.Path = StringTable.ReadText272();
                _HyperActionRow.Owner = StringTable.DecodeAt1896Len76();
                DiagnosticLogger.GetActiveLogWriter().WriteError(_SubTask.LogId, StringTable.DecodeAt23516Len36(), StringTable.ReadText266(), new string[] { _LocalFilePath, ex.Message });
            }
            catch (Exception ex)
            {
                _HyperActionRow.Revision = -1;
                _FileUpdateRow.Revision = -1;
                _HyperActionRow.Path = StringTable.ReadText272();
                _HyperActionRow.Owner = "";
                DiagnosticLogger.GetActiveLogWriter().WriteError(_SubTask.LogId, StringTable.DecodeAt23516Len36(), StringTable.ReadText266(), new string[] { _LocalFilePath, ex.Message });
            }
        }

        /// <summary>
        /// Downloads the file through the fallback route and records a failure when it does not succeed.
        /// </summary>
        private void DownloadUsingFallback(FileStream fileStream)
        {
            // Success only writes a log line; failure marks the item with the same fields as a
            // failed copy.
            if (TryDownloadFile(fileStream))
            {
                DiagnosticLogger.GetActiveLogWriter().WriteLine(_SubTask.LogId, StringTable.DecodeAt23516Len36(), StringTable.DecodeAt27106Len60(), new string[] { StringTable.ReadText267(), _Attachment.GetObjectUrl() });
            }
            else
            {
                MarkDownloadFailed();
            }
        }

        /// <summary>
        /// Marks the current file as failed.
        /// </summary>
        private void MarkDownloadFailed()
        {
            // Sets -1 on the outcome row, the subtask's item result and the extended-log row,
            // which the later Revision checks and both log methods read.
            _HyperActionRow.Revision = -1;
            _SubTask.ItemResult.Revision = -1;
            _FileUpdateRow.Revision = -1;
            _HyperActionRow.Path = StringTable.DecodeAt30184Len78();
            _HyperActionRow.Owner = StringTable.ReadText268();
        }

        /// <summary>
        /// Tries to download the file into the given stream.
        /// </summary>
        private bool TryDownloadFile(FileStream fileStream)
        {
            bool isDownloaded = false;
            string fileUrl = string.Empty;
            string relativeUrl = string.Empty;

            try
            {
                // The method string passed to DownloadWebFile comes from the string table.
                string method = StringTable.н();
                string siteUrl = _ParentItem.GetList().GetWeb().GetObjectUrl();
                // Resolves the attachment URL against the site URL, unescapes it and removes the
                // site URL prefix and leading slashes. A site ending in /sites/a and an attachment
                // at /sites/a/Lists/L/Attachments/5/b%20c.txt give Lists/L/Attachments/5/b c.txt.
                fileUrl = new Uri(new Uri(siteUrl), _Attachment.GetObjectUrl()).OriginalString;
                fileUrl = Uri.UnescapeDataString(fileUrl);
                relativeUrl = fileUrl.Substring(siteUrl.Length).TrimStart('/');
                isDownloaded = _Hooks.DownloadWebFile(siteUrl, relativeUrl, true, method, fileStream);
            }
            catch (Exception ex)
            {
                isDownloaded = false;
                DiagnosticLogger.GetActiveLogWriter().WriteError(_SubTask.LogId, StringTable.DecodeAt23516Len36(), StringTable.ReadTextAt21682Length52(), new string[] { fileUrl, ex.Message });
            }

            return isDownloaded;
        }
        #endregion

        #endregion
    }
}
