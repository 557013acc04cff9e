/*
 * Exports one list item's attachments to local folders as a staged task, updating shared result
 * fields and tallies as it goes. InitializeAsync records the item's title, log id, keys and source
 * address. CanExportAsync decides from folder options, folder metadata rules and an item rule
 * whether to skip the item. ExportItemAsync waits for throttling, inspects versions and calls
 * PrepareAsync, which derives the target folder and, only when the item has attachments, creates
 * it and calls ExecuteAsync to download each one. Failures in each stage are caught, recorded as
 * ResultNumber -1 with remarks and logged rather than rethrown, and counters change only through
 * Interlocked.
 */
namespace ExportTasks
{
    internal sealed partial class FileExporter : ExportTaskBase
    {
        /// <summary>
        /// Set by PrepareAsync and ends as the attachment subfolder, which ExecuteAsync reads for
        /// both the packaging folder and the downloads, so ExecuteAsync depends on PrepareAsync
        /// having run first.
        /// </summary>
        private string exportFolder;
        
        internal FileExporter
        (
            ExportApi.ExportFile connection,
            SharePointListExporter listExporter,
            string destinationPath, 
            ItemExporter6 itemExporter, 
            ExportApi.IListItem listItem
        ) : base(connection, listExporter, destinationPath, itemExporter, listItem)
        {
            // Stays empty until PrepareAsync computes a folder; PrepareAsync also resets it before
            // computing.
            this.exportFolder = string.Empty;
        }
        
        /// <summary>
        /// Fills in the item's identity and keys; any exception is caught, so callers learn of
        /// failure only through ResultNumber -1, ActionText and ResultRemarks.
        /// </summary>
        protected override async System.Threading.Tasks.Task InitializeAsync()
        {
            // When ListEngine.csg is false nothing is read, counted or recorded, and ResultNumber
            // keeps whatever value it already had.
            if(!this.ListEngine.csg)
            {
                return;
            }

            try
            {
                this.CurrentItemName = this.ExportedFile.ReadTitle();
                System.Guid folderWebId = await this.ExportedFile.GetUniqueIdAsync();
                // LogGuid is assigned before the warning below so the warning carries this item's
                // id; an exception thrown before this line is logged with the earlier LogGuid
                // value.
                this.LogGuid = folderWebId;
            
                if(string.IsNullOrEmpty(this.CurrentItemName))
                {
                    // A null title becomes empty, so later code can use CurrentItemName without a
                    // null check; the warning lists the item id and its server-relative path.
                    this.CurrentItemName = string.Empty;
                    Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteWarning
                    (
                        this.LogGuid, 
                        App.Resources.StringTable.ReadText312(), 
                        App.Resources.StringTable.ReadText332(), 
                        new string[] { App.Resources.StringTable.ReadText333(), this.ExportedFile.GetObjectId(), await this.ExportedFile.GetServerRelativePath() }
                    );
                }
                
                // 1 marks success so far; later stages overwrite it with -1 on errors or 0 on
                // skips.
                this.ResultInfo.ResultNumber = 1;
                this.Destination = this.SourceKey;
                string folderId = await this.ExportedFile.GetServerRelativePath();
                this.FileKey = Converters.TextConverter.BuildKey(folderId);
                // An empty key is recorded as a failure and counted in failedCount, but initialisation
                // continues and the remaining fields are still filled.
                if(string.IsNullOrEmpty(this.FileKey))
                {
                    this.ResultInfo.ResultNumber = -1;
                    this.RecordData.ResultNumber = -1;
                    System.Threading.Interlocked.Increment(ref this.ListEngine.TransferTally.ErrorCount);
                }
                
                // The Uri constructor throws on a relative or malformed web URL; the catch then
                // records -1, and the two item counters at the end are not incremented.
                System.Uri siteUri = new System.Uri(this.ExportedFile.GetList().GetWeb().GetObjectUrl());
                string folderUrl = await this.ExportedFile.GetServerRelativePath();
                this.SourceAddress = Converters.TextConverter.BuildKey(siteUri, folderUrl);
                // Author receives the text of the version parsed from the UI version string.
                this.Author = ExportApi.ExportFile.ParseVersionLabel(this.ExportedFile.GetUIVersionString()).ToString();
                // These counters are incremented only when the whole try block completes, which
                // includes the empty-FileKey case above.
                System.Threading.Interlocked.Increment(ref this.Settings.ActionRecordProperty.ItemCount);
                System.Threading.Interlocked.Increment(ref this.Settings.ItemDataRecord.ItemTotal);
            }
            catch(System.Exception exception)
            {
                this.ResultInfo.ResultNumber = -1;
                this.RecordData.ResultNumber = -1;
                this.ResultInfo.ActionText = App.Resources.StringTable.ReadText314();
                this.ResultInfo.ResultRemarks = exception.Message;
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(this.LogGuid, App.Resources.StringTable.ReadText312(), App.Resources.StringTable.ReadText332(), new string[] { exception.Message });
            }
        }
        
        /// <summary>
        /// Returns false to skip the item: skip branches set ResultNumber 0 and raise skip tallies,
        /// an exception sets -1, and true is returned when no condition excludes the item.
        /// </summary>
        protected override async System.Threading.Tasks.Task<bool> CanExportAsync()
        {
            if(!this.ListEngine.csg)
            {
                return false;
            }

            // An empty path marks failure but does not return; the checks below still run and can
            // still return true.
            if(string.IsNullOrEmpty(await this.ExportedFile.GetServerRelativePath()))
            {
                this.ResultInfo.ResultNumber = -1;
                this.RecordData.ResultNumber = -1;
            }
            
            bool canExport = true;

            try
            {
                if(this.Settings.CurrentItem.FolderExportOptions.ImportFolderStructureOnly)
                {
                    this.ResultInfo.ResultNumber = 0;
                    this.ResultInfo.ActionText = App.Resources.StringTable.ReadText329();
                    System.Threading.Interlocked.Increment(ref this.ListEngine.TransferTally.SkippedTally);
                    System.Threading.Interlocked.Increment(ref this.ExportSettings.ItemDataRecord.SkippedCount);
                    return false;
                }
                else if(this.Settings.CurrentItem.FolderExportOptions.ImportTopLevelOnly)
                {
                    // Removing the last segment (the item name) and any trailing '/' leaves the
                    // parent's path. Its comparison form depends on the item type below: folders
                    // compare a decoded absolute URL against ObjectUrl, other items compare against
                    // the parent's own path.
                    string relativeWebUrl = await this.ExportedFile.GetServerRelativePath();
                    relativeWebUrl = relativeWebUrl?.Substring(0, relativeWebUrl.LastIndexOf('/') + 1).TrimEnd(new char[] { '/' });
                    if (this.Settings.CurrentItem.TargetKind == ExportTasks.SharePointListExporter.ItemType.Folder)
                    {
                        // The relative path is resolved against the site URL and URL-decoded, so
                        // that escaped characters match the stored ObjectUrl value.
                        relativeWebUrl = System.Web.HttpUtility.UrlDecode(new System.Uri(new System.Uri(this.ExportedFile.GetList().GetWeb().GetObjectUrl()), relativeWebUrl).AbsoluteUri);
                        // When the relative path starts with '/', the Uri constructor keeps only
                        // the scheme and host of the site URL and replaces its path; the
                        // comparison with ObjectUrl is an exact, case-sensitive string match.
                        if (this.Settings.CurrentItem.ObjectUrl != relativeWebUrl)
                        {
                            this.ResultInfo.ResultNumber = 0;
                            this.ResultInfo.ActionText = App.Resources.StringTable.ReadText329();
                            System.Threading.Interlocked.Increment(ref this.ListEngine.TransferTally.SkippedTally);
                            
                            // Unlike the other skip branches, this one does not increment
                            // ItemDataRecord.SkippedCount.
                            return false;
                        }
                    }
                    else
                    {
                        // Example: "/sites/a/Lib/doc.txt" gives "/sites/a/Lib", which equals a
                        // list path of "/sites/a/Lib", so the item passes;
                        // "/sites/a/Lib/Sub/doc.txt" gives "/sites/a/Lib/Sub" and is skipped.
                        if((await this.ExportedFile.GetList().GetServerRelativePath()) != relativeWebUrl)
                        {
                            this.ResultInfo.ResultNumber = 0;
                            this.ResultInfo.ActionText = App.Resources.StringTable.ReadText329();
                            System.Threading.Interlocked.Increment(ref this.ListEngine.TransferTally.SkippedTally);
                            System.Threading.Interlocked.Increment(ref this.ExportSettings.ItemDataRecord.SkippedCount);
                            return false;
                        }
                    }
                }

                // Items whose parent path appears in ExtraColumnsList are excluded here without
                // setting a result number or action text and without raising any skip tally.
                if (ExportTasks.SharePointListExporter.TaskSettings.FolderMetadataRules.Count > 0)
                {
                    string relativeWebUrl = await this.ExportedFile.GetServerRelativePath();
                    relativeWebUrl = relativeWebUrl?.Substring(0, relativeWebUrl.LastIndexOf('/') + 1).TrimEnd(new char[] { '/' });
                    if (this.Settings.ExtraColumnsList.Contains(relativeWebUrl))
                    {
                        return false;
                    }
                }
                
                // The rule applies only when item rules exist and ApplyExportCondition is set; if
                // EvaluateRuleAsync returns false the rule does not apply and the item stays
                // exportable, otherwise ExportRuleAsync decides.
                if (ExportTasks.SharePointListExporter.TaskSettings.ItemMetadataRules.Count > 0 && ExportTasks.SharePointListExporter.TaskSettings.ItemRuleSettings.ApplyExportCondition)
                {
                    ItemMetadataRule itemRule = new ItemMetadataRule
                    (
                        this.ExportedFile, 
                        this.StatisticsData, 
                        this.ListEngine, 
                        this.Settings.RuleExporterProperty.ItemRuleText
                    );
                    
                    if (await itemRule.EvaluateRuleAsync())
                    {
                        if (await itemRule.ExportRuleAsync())
                        {
                            return true;
                        }
                        // A rule that matches but rejects export is a counted skip with its own
                        // action text, and RecordData.ResultNumber is also set to 0, which the
                        // folder-option skips leave unchanged.
                        this.ResultInfo.ResultNumber = 0;
                        this.ResultInfo.ActionText = App.Resources.StringTable.ReadText330();
                        this.RecordData.ResultNumber = 0;
                        
                        System.Threading.Interlocked.Increment(ref this.ListEngine.TransferTally.SkippedTally);
                        System.Threading.Interlocked.Increment(ref this.ExportSettings.ItemDataRecord.SkippedCount);
                        
                        return false;
                    }
                }
            }
            catch(System.Exception exception)
            {
                this.ResultInfo.ResultNumber = -1;
                this.RecordData.ResultNumber = -1;
                this.ResultInfo.ActionText = App.Resources.StringTable.ReadText314();
                this.ResultInfo.ResultRemarks = exception.Message;
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(this.LogGuid, App.Resources.StringTable.ReadText312(), App.Resources.StringTable.ReadText331(), new string[] { exception.Message });
                // The item is not exported after an error, and ResultNumber stays -1.
                canExport = false;
            }
            return canExport;
        }

        /// <summary>
        /// Exceptions inside PrepareAsync never reach this catch, because PrepareAsync handles its
        /// own.
        /// </summary>
        protected override async System.Threading.Tasks.Task ExportItemAsync()
        {
            try
            {
                // The throttling wait happens before any server request for versions.
                ExportApi.ExportHooks.AwaitThrottling();
                
                System.Collections.Generic.IList<ExportApi.ExportVersion> versions = await this.ExportedFile.SLiTX();
                // One or more versions gives Binary and none gives Ascii; HasChanges below is true
                // only in the Ascii case.
                this.ContentFileType = versions.Count > 0 ? SharePointListExporter.FileType.Binary : SharePointListExporter.FileType.Ascii;
                
                if(this.ShouldExportVersion())
                {
                    this.UpdateVersionCache();
                    this.HasChanges = (this.ContentFileType == SharePointListExporter.FileType.Ascii);
                    // Folders and attachments are handled only when the Content flag is set;
                    // without it the item is still counted as completed.
                    if (this.Settings.ExportType.HasFlag(ItemExporter6.ItemExportType.Content))
                    {
                        await PrepareAsync();
                    }
                    
                    // Because PrepareAsync catches its own exceptions, these tallies are
                    // incremented and ActionText is replaced even when PrepareAsync recorded
                    // ResultNumber -1.
                    System.Threading.Interlocked.Increment(ref this.ListEngine.TransferTally.CompletedTally);
                    System.Threading.Interlocked.Increment(ref this.ListEngine.TransferTally.ProcessedTally);
                    this.ResultInfo.ActionText = App.Resources.StringTable.ReadText279();
                }
                else
                {
                    // When the version is not exported, nothing is counted and only IsFirstExport
                    // is cleared.
                    this.IsFirstExport = false;
                }
            }
            catch(System.Exception exception)
            {
                this.ResultInfo.ResultNumber = -1;
                this.RecordData.ResultNumber = -1;
                this.ResultInfo.ActionText = App.Resources.StringTable.ReadText314();
                this.ResultInfo.ResultRemarks = exception.Message;
                
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(this.LogGuid, App.Resources.StringTable.ReadText312(), App.Resources.StringTable.ReadText328(), new string[] { exception.Message });
            }
        }
        
        /// <summary>
        /// Chooses the folder in order: a path derived from the URL, then the column fallback, then
        /// the folder-target override, then the item-target clear, and finally the safety check on
        /// a column value.
        /// </summary>
        protected override async System.Threading.Tasks.Task PrepareAsync()
        {
            if(!this.ListEngine.csg)
            {
                return;
            }
            
            try
            {
                Diagnostics2.DiagnosticLogger.Trace
                (
                    () => Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteLine
                    (
                        System.Guid.Empty, 
                        App.Resources.StringTable.ReadText312(), 
                        App.Resources.StringTable.ReadText002(), 
                        new string[] { App.Resources.StringTable.ReadText318() }
                    )
                );

                string rootWeb = await this.ExportedFile.GetServerRelativePath();
                string parentWeb = await this.ExportedFile.GetList().GetServerRelativePath();
                
                // Both paths are required because the relative folder is formed by cutting
                // parentWeb's length off rootWeb.
                if(string.IsNullOrWhiteSpace(rootWeb) || string.IsNullOrWhiteSpace(parentWeb))
                {
                    this.ResultInfo.ResultNumber = -1;
                    this.RecordData.ResultNumber = -1;
                    this.ResultInfo.ActionText = App.Resources.StringTable.ReadText314();
                    this.ResultInfo.ResultRemarks = App.Resources.StringTable.ReadText316();
                    
                    Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError
                    (
                        this.LogGuid, 
                        App.Resources.StringTable.ReadText312(), 
                        App.Resources.StringTable.ReadText002(), 
                        new string[] { App.Resources.StringTable.ReadText316() }
                    );
                    return;
                }
            
                Diagnostics2.DiagnosticLogger.Trace
                (
                    () => Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteLine
                    (
                        System.Guid.Empty, 
                        App.Resources.StringTable.ReadText312(), 
                        App.Resources.StringTable.ReadText002(), 
                        new string[] { App.Resources.StringTable.ReadText326(), rootWeb ?? App.Resources.StringTable.ReadText320(), parentWeb ?? App.Resources.StringTable.ReadText327() }
                    )
                );

                string webDirectory = string.Empty;
                string columnDirectory = null;
                this.exportFolder = string.Empty;
                string baseFolder = this.SourceKey;
                // Example: rootWeb "/sites/a/Lib/Sub/doc.txt" with parentWeb "/sites/a/Lib" gives
                // "Sub/doc.txt". Only the length of parentWeb is used, not a prefix match; a
                // rootWeb shorter than parentWeb throws ArgumentOutOfRangeException, which the
                // general catch handles.
                string relativeFolderUrl = rootWeb.Substring(parentWeb.Length).Trim(new char[] { '/' });
                
                Diagnostics2.DiagnosticLogger.Trace
                (
                    () => Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteLine
                    (
                        System.Guid.Empty, 
                        App.Resources.StringTable.ReadText312(), 
                        App.Resources.StringTable.ReadText002(), 
                        new string[] { App.Resources.StringTable.ReadText324(), rootWeb ?? App.Resources.StringTable.ReadText320(), relativeFolderUrl ?? App.Resources.StringTable.ReadText325() }
                    )
                );
                
                // Text before the last occurrence of ә() is kept, so the final segment is dropped,
                // and the remaining ә() occurrences become д(); without any ә(), webDirectory
                // stays empty.
                if(relativeFolderUrl != "")
                {
                    if(relativeFolderUrl.Contains(App.Resources.StringTable.ә()))
                    {
                        webDirectory = relativeFolderUrl.Substring(0, relativeFolderUrl.LastIndexOf(App.Resources.StringTable.ә()));
                        webDirectory = webDirectory.Replace(App.Resources.StringTable.ә(), App.Resources.StringTable.д());

                        // The URL-derived folder is kept only if at least one of the four folder
                        // options is set; with none set, the column fallback below may supply a
                        // folder instead.
                        if
                        (
                            !this.Settings.CurrentItem.FolderExportOptions.ImportTopLevelOnly && 
                            !this.Settings.CurrentItem.FolderExportOptions.ImportWithFolderStructure && 
                            !this.Settings.CurrentItem.FolderExportOptions.ImportFolderStructureOnly &&
                            !this.Settings.CurrentItem.FolderExportOptions.DoNotImportAnyContent
                        )
                        {
                            webDirectory = string.Empty;
                        }
                    }
                }
                
                // The folder path falls back to the value of the column named in DynamicFolderColumn, but only
                // when no folder path was derived from the URL. The name is trimmed before the
                // lookup.
                if (string.IsNullOrWhiteSpace(webDirectory) && !string.IsNullOrEmpty(this.Settings.CurrentItem.DynamicFolderColumn))
                {
                    // The object id must parse as Int64, otherwise Convert.ToInt64 throws and the
                    // general catch records it; columnDirectory keeps the column value so the
                    // safety check applies only to a folder taken from the column.
                    webDirectory = await this.ExportContext.GetItemValueAsync(this.Settings.CurrentItem.DynamicFolderColumn.Trim(), System.Convert.ToInt64(this.ExportedFile.GetObjectId()));
                    columnDirectory = webDirectory;
                }

                Diagnostics2.DiagnosticLogger.Trace
                (
                    () => Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteLine
                    (
                        System.Guid.Empty, 
                        App.Resources.StringTable.ReadText312(), 
                        App.Resources.StringTable.ReadText002(), 
                        new string[] { App.Resources.StringTable.ReadText322(), rootWeb ?? App.Resources.StringTable.ReadText320(), webDirectory ?? App.Resources.StringTable.ReadText323() }
                    )
                );
                
                if (this.Settings.CurrentItem.TargetKind == ExportTasks.SharePointListExporter.ItemType.Folder)
                {
                    if (!ExportTasks.SharePointListExporter.TaskSettings.FolderOptions.CreateRootFolder)
                    {
                        // Remove drops the last segment, so "/sites/a/Lib/Sub/doc.txt" gives
                        // "/sites/a/Lib/Sub"; the GetRelativeUrl result replaces any earlier
                        // webDirectory, including a column value. A rootWeb without '/' makes
                        // LastIndexOf return -1, and Remove throws.
                        string parentFolder = rootWeb.Remove(rootWeb.LastIndexOf('/'));
                        webDirectory = this.GetRelativeUrl(parentFolder);
                    }
                }
                
                if (this.Settings.CurrentItem.TargetKind == ExportTasks.SharePointListExporter.ItemType.Item)
                {
                    // Item targets are written straight into the base folder, whatever was derived
                    // above.
                    webDirectory = string.Empty;
                }
                
                // A column value that is still in use must stay inside the base folder.
                if (!string.IsNullOrEmpty(webDirectory) && webDirectory == columnDirectory && IsUnsafeRelativePath(webDirectory))
                {
                    // The exception has no message of its own, so the general catch records the
                    // default exception message as ResultRemarks.
                    throw new System.InvalidOperationException();
                }

                // Path.Combine returns webDirectory alone when it is rooted; the check above rules
                // that out for values taken from the column.
                this.exportFolder = string.IsNullOrEmpty(webDirectory)
                    ? baseFolder
                    : System.IO.Path.Combine(baseFolder, webDirectory);
                
                Diagnostics2.DiagnosticLogger.Trace
                (
                    () => Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteLine
                    (
                        System.Guid.Empty, 
                        App.Resources.StringTable.ReadText312(), 
                        App.Resources.StringTable.ReadText002(), 
                        new string[] { App.Resources.StringTable.ReadText319(), rootWeb ?? App.Resources.StringTable.ReadText320(), this.exportFolder ?? App.Resources.StringTable.ReadText321() }
                    )
                );

                // The folders are created only when HasAttachments() is true. The item folder must exist
                // before the attachment subfolder is created under it. Destination is cleared
                // otherwise so no stale path is reported.
                if (this.ExportedFile.HasAttachments())
                {
                    FileSystem.LongPathFile2.CreateDirectory(this.exportFolder);
                    // Pending work is flagged only once the item folder has been created.
                    this.Settings.HasPendingWork = true;
                    string folderName = this.ExportContext.GetAttachmentFolderName();
                    // Attachments go into a subfolder of the item folder whose name comes from the
                    // export context.
                    this.exportFolder = System.IO.Path.Combine(this.exportFolder, folderName);
                    FileSystem.LongPathFile2.CreateDirectory(this.exportFolder);
                    this.Destination = this.exportFolder;
                    // ExecuteAsync reads exportFolder, which by now is the attachment subfolder.
                    await this.ExecuteAsync();
                }
                else
                {
                    this.Destination = string.Empty;
                }
            }
            catch(System.UnauthorizedAccessException accessException)
            {
                // Access failures report a fixed remark text instead of the exception message; the
                // message itself is still written to the log.
                this.ResultInfo.ResultNumber = -1;
                this.RecordData.ResultNumber = -1;
                this.ResultInfo.ActionText = App.Resources.StringTable.ReadText314();
                this.ResultInfo.ResultRemarks = App.Resources.StringTable.ReadText273();
                
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(this.LogGuid, App.Resources.StringTable.ReadText312(), App.Resources.StringTable.ReadText317(), new string[] { accessException.Message });
            }
            catch(System.Exception exception)
            {
                this.ResultInfo.ResultNumber = -1;
                this.RecordData.ResultNumber = -1;
                this.ResultInfo.ActionText = App.Resources.StringTable.ReadText314();
                this.ResultInfo.ResultRemarks = exception.Message;
                
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(this.LogGuid, App.Resources.StringTable.ReadText312(), App.Resources.StringTable.ReadText002(), new string[] { exception.Message });
            }
        }
        
        /// <summary>
        /// Returns true for a rooted path or for any segment made only of dots and spaces that
        /// contains "..": "a/../b", "a/. ../b" and "a/.../b" are unsafe, while "a..b", "./b" and
        /// "a//b" are not, because trimming leaves letters, no ".." appears, or the empty segment
        /// has no dots. The path must not be null.
        /// </summary>
        internal static bool IsUnsafeRelativePath(string path)
        {
            // Rooted forms include paths beginning with a directory separator and, on Windows, a
            // drive letter.
            if (System.IO.Path.IsPathRooted(path))
            {
                return true;
            }
            foreach (string segment in path.Split('/', '\\'))
            {
                if (segment.Trim(' ', '.').Length == 0 && segment.Contains(".."))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Downloads the item's attachments one at a time into exportFolder, which PrepareAsync
        /// must have set first.
        /// </summary>
        protected override async System.Threading.Tasks.Task ExecuteAsync()
        {
            try
            {
                if(!this.ListEngine.csg)
                {
                    return;
                }
                
                if (ExportTasks.SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging && ExportTasks.SharePointListExporter.TaskSettings.CompressionSettings.EnableAttachmentPackaging)
                {
                    // When both packaging flags are set, a subfolder named after SessionGuid is
                    // created under the attachment folder before any download.
                    FileSystem.LongPathFile2.CreateDirectory(System.IO.Path.Combine(this.exportFolder, this.SessionGuid.ToString()));
                }
                
                System.Collections.Generic.IList<ExportApi.ExportAttachment> attachments = await this.ExportedFile.GetAttachmentList();

                // The queued tally grows by the full attachment count before any download starts,
                // so it includes attachments whose download later fails.
                System.Threading.Interlocked.Add(ref this.ListEngine.ExpectedStatistics.QueuedTally, attachments.Count);
                
                foreach(ExportApi.ExportAttachment attachment in attachments)
                {
                    // HasVersions becomes true once at least one attachment is processed; with no
                    // attachments it keeps its earlier value.
                    this.HasVersions = true;
                    AttachmentDownloader downloader = new AttachmentDownloader(attachment, this.ExportedFile, this, this.exportFolder);
                    // Downloads run in sequence; an exception from one leaves the loop, so later
                    // attachments are not fetched, and the catches below record the failure.
                    await downloader.DownloadAsync();
                }
            }
            catch (System.UnauthorizedAccessException accessException)
            {
                this.ResultInfo.ResultNumber = -1;
                this.RecordData.ResultNumber = -1;
                // Access failures here use a different action text from the one set by the other
                // catch blocks.
                this.ResultInfo.ActionText = App.Resources.StringTable.ReadText272();
                this.ResultInfo.ResultRemarks = App.Resources.StringTable.ReadText273();
                
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(this.LogGuid, App.Resources.StringTable.ReadText312(), App.Resources.StringTable.ReadText313(), new string[] { accessException.Message });
            }
            catch(System.Exception exception)
            {
                this.ResultInfo.ResultNumber = -1;
                this.RecordData.ResultNumber = -1;
                this.ResultInfo.ActionText = App.Resources.StringTable.ReadText314();
                this.ResultInfo.ResultRemarks = exception.Message;
                
                Diagnostics2.DiagnosticLogger.GetActiveLogWriter().WriteError(this.LogGuid, App.Resources.StringTable.ReadText312(), App.Resources.StringTable.ReadText315(), new string[] { exception.Message });
            }
        }
    }
}
