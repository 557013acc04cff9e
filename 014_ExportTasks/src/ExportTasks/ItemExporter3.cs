/*
 * Exports one source file from a list either to a folder on disk or into a zip package, as the
 * steps of an export task. InitializeAsync records the file's size, keys and name and adds it to
 * the shared counters. CanExportAsync applies the run state, the folder options and the folder and
 * item rules to decide whether to go on. ExportItemAsync looks at versions and, when content
 * export is selected, calls PrepareAsync. PrepareAsync works out the target directory and file
 * name, settles clashes with existing files through ResolveTargetAsync, then calls ExecuteAsync,
 * which downloads the content with fallbacks and updates statistics and file dates. The four
 * private fields carry PrepareAsync's results into ExecuteAsync and DownloadContent, so
 * PrepareAsync must run before either of them.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net.Http;
using System.Threading;
using System.Threading.Tasks;
using System.Web;
using App.Resources;
using Converters;
using Diagnostics2;
using ExportApi;
using FileSystem;
using Metrics;
using Pelvera.SPListX;

namespace ExportTasks
{
    internal sealed partial class ItemExporter3 : ExportTaskBase
    {
        /// <summary>
        /// URL of the source file as returned by GetUrlAsync. PrepareAsync stores it, and
        /// DownloadContent later resolves it against the web URL; it stays empty until PrepareAsync
        /// runs.
        /// </summary>
        private string fileServerUrl;
        /// <summary>
        /// Whether ExecuteAsync may write the file. It is false until PrepareAsync sets it and then
        /// takes ResolveTargetAsync's verdict, so ExecuteAsync called on its own writes nothing.
        /// </summary>
        private bool canWrite;
        /// <summary>
        /// Full local path of the file to write. PrepareAsync builds it, ResolveTargetAsync may
        /// rename it, and ExecuteAsync resets it to Destination after writing.
        /// </summary>
        private string targetFilePath;
        /// <summary>
        /// Directory that ExecuteAsync creates before it opens the target file stream.
        /// </summary>
        private string targetDirectory;

        /// <summary>
        /// Passes everything to the base task and sets the three path fields to empty strings, so
        /// string operations on them before PrepareAsync do not meet null.
        /// </summary>
        internal ItemExporter3(ISourceFile sourceFile, SharePointListExporter exporter, string name, ItemExporter6 settings, IListItem listItem) : base(sourceFile, exporter, name, settings, listItem)
        {
            fileServerUrl = string.Empty;
            targetFilePath = string.Empty;
            targetDirectory = string.Empty;
        }

        #region Methods

        /// <summary>
        /// Converts a byte count to whole kilobytes. Anything at or below zero gives 0, and
        /// anything up to and including 1024 gives 1. Larger values are divided by 1024 and rounded
        /// with Math.Round's default to-even rule: 1536 gives 1.5, which rounds to 2, and 2560
        /// gives 2.5, which also rounds to 2.
        /// </summary>
        internal static double ToKilobytes(double size)
        {
            if (size <= 0)
                return 0;

            if (size > 1024)
                return Math.Round(size / 1024);

            return 1;
        }

        protected override async Task InitializeAsync()
        {
            try
            {
                // With no source file, nothing is recorded and no counter changes, so the task
                // keeps its base defaults.
                if (SourceFile != null)
                {
                    // The status starts as successful, and later steps overwrite it when the file
                    // is skipped or fails.
                    ResultInfo.Revision = ItemExportStatus.Successful;
                    RecordData.Level = 0;

                    ResultInfo.Size = await SourceFile.GetSizeAsync();
                    // Destination starts as the source key. GetPackageDirectory and ExecuteAsync
                    // may replace it later with the package or file path.
                    Destination = SourceKey;

                    FileKey = UrlConverter.Normalize(await SourceFile.GetUrlAsync());
                    CurrentItemName = await SourceFile.GetNameAsync();
                    LogGuid = await SourceFile.GetIdAsync();

                    // An empty normalized key marks the item as an error and counts it, but there
                    // is no return: SourceAddress is still built and the item is still added to
                    // the totals below.
                    if (string.IsNullOrEmpty(FileKey))
                    {
                        ResultInfo.Revision = ItemExportStatus.Error;
                        RecordData.Revision = ItemExportStatus.Error;

                        Interlocked.Increment(ref ListExporter.Statistics.ErrorCount);
                    }

                    // SourceAddress is the file URL resolved against the web's URL. ExecuteAsync
                    // uses it for the HTTP download and in log entries.
                    Uri webUri = new Uri(SourceFile.GetList().GetWeb().GetUrl());
                    SourceAddress = UrlConverter.Normalize(webUri, await SourceFile.GetUrlAsync());
                    Author = SourceFile.GetAuthor();

                    // The counters are updated with Interlocked because other tasks may update the
                    // same fields at the same time. TotalSize grows by the byte size read above.
                    Interlocked.Increment(ref Settings.ActionRecordProperty.ItemCount);
                    Interlocked.Increment(ref Settings.ItemDataRecord.ItemTotal);
                    Interlocked.Add(ref Settings.ItemDataRecord.TotalSize, ResultInfo.Size);
                }
            }
            catch (Exception ex)
            {
                // Any exception marks both the result and the record as an error, fills in the
                // action and message, and logs it without rethrowing. Counters incremented before
                // the failure stay incremented.
                ResultInfo.Revision = ItemExportStatus.Error;
                RecordData.Revision = ItemExportStatus.Error;

                ResultInfo.Action = StringTable.ReadText272();
                ResultInfo.Message = ex.Message;

                DiagnosticLogger.GetWriter().WriteError(LogGuid, StringTable.ReadText001(), StringTable.ReadText332(), new string[] { ex.Message });
            }
        }

        protected override async Task<bool> CanExportAsync()
        {
            // A stopped exporter skips the file without changing its status or any counter.
            if (!ListExporter.IsRunning)
                return false;

            string fileUrl = await SourceFile.GetUrlAsync();
            // An empty URL marks the item as an error but does not return; the option and rule
            // checks below still run and may still return true.
            if (string.IsNullOrEmpty(fileUrl))
            {
                ResultInfo.Revision = ItemExportStatus.Error;
                RecordData.Revision = ItemExportStatus.Error;
            }

            try
            {
                // Folder-structure-only mode skips every file, marking it deactivated and adding
                // one to both skip counters.
                if (Settings.CurrentItem.Options.ImportFolderStructureOnly)
                {
                    ResultInfo.Revision = ItemExportStatus.Deactivated;
                    ResultInfo.Action = StringTable.ReadText329();

                    Interlocked.Increment(ref ListExporter.Statistics.SkippedTally);
                    Interlocked.Increment(ref ExportSettings.ItemDataRecord.SkippedCount);
                    return false;
                }
                else if (Settings.CurrentItem.Options.ImportTopLevelOnly)
                {
                    // Top-level-only mode takes the file's parent folder: it keeps the text up to
                    // and including the last '/', then trims the trailing slash. For
                    // "/sites/a/Docs/Sub/x.docx" this gives "/sites/a/Docs/Sub". A URL with no '/'
                    // gives an empty string.
                    string topLevelDocPathToCompare = await SourceFile.GetUrlAsync();

                    topLevelDocPathToCompare = topLevelDocPathToCompare.Substring(0, topLevelDocPathToCompare.LastIndexOf('/') + 1);
                    topLevelDocPathToCompare = topLevelDocPathToCompare.TrimEnd(new char[] { '/' });

                    // For a folder item, the parent URL is made absolute against the web URL and
                    // URL-decoded before it is compared with the folder's AbsoluteUrl. Only files
                    // lying directly in that folder pass; files in deeper subfolders are skipped.
                    if (Settings.CurrentItem.Type == SharePointListExporter.ItemType.Folder)
                    {
                        topLevelDocPathToCompare = HttpUtility.UrlDecode(new Uri(new Uri(SourceFile.GetList().GetWeb().GetUrl()), topLevelDocPathToCompare).AbsoluteUri);

                        if (Settings.CurrentItem.AbsoluteUrl != topLevelDocPathToCompare)
                        {
                            ResultInfo.Revision = ItemExportStatus.Deactivated;
                            ResultInfo.Action = StringTable.ReadText329();

                            Interlocked.Increment(ref ListExporter.Statistics.SkippedTally);
                            Interlocked.Increment(ref ExportSettings.ItemDataRecord.SkippedCount);
                            return false;
                        }
                    }
                    else if ((await SourceFile.GetList().GetUrlAsync()) != topLevelDocPathToCompare)
                    {
                        // For any other item type, the parent folder must equal the list URL
                        // exactly, so only files at the list's root pass.
                        ResultInfo.Revision = ItemExportStatus.Deactivated;
                        ResultInfo.Action = StringTable.ReadText329();

                        Interlocked.Increment(ref ListExporter.Statistics.SkippedTally);
                        Interlocked.Increment(ref ExportSettings.ItemDataRecord.SkippedCount);
                        return false;
                    }
                }

                string fileToCompare;

                // When folder metadata rules exist, a file whose parent folder URL is in
                // ExtraColumnsList returns false with no status or counter change. The parent
                // folder is worked out the same way as in the top-level check.
                if (SharePointListExporter.TaskSettings.FolderMetadataRules.Count > 0)
                {
                    fileToCompare = SourceFile.GetUrlAsync().Result;
                    fileToCompare = fileToCompare.Substring(0, fileToCompare.LastIndexOf('/') + 1);
                    fileToCompare = fileToCompare.TrimEnd(new char[] { '/' });

                    if (Settings.ExtraColumnsList.Contains(fileToCompare))
                    {
                        return false;
                    }
                }

                // Item rules apply only when rules exist and ApplyExportCondition is set. If
                // EvaluateRuleAsync returns false, the code falls through to return true. If it
                // returns true, ExportRuleAsync decides between exporting and skipping the file
                // with the ReadText330 action.
                if ((SharePointListExporter.TaskSettings.ItemMetadataRules.Count > 0) && SharePointListExporter.TaskSettings.ItemRuleSettings.ApplyExportCondition)
                {
                    ItemMetadataRule filter = new ItemMetadataRule(SourceFile, StatisticsData, ListExporter, Settings.RuleExporterProperty.ItemRules);

                    if (await filter.EvaluateRuleAsync())
                    {
                        if (await filter.ExportRuleAsync())
                        {
                            return true;
                        }
                        else
                        {
                            ResultInfo.Revision = ItemExportStatus.Deactivated;
                            RecordData.Revision = ItemExportStatus.Deactivated;

                            ResultInfo.Action = StringTable.ReadText330();
                            Interlocked.Increment(ref ListExporter.Statistics.SkippedTally);
                            Interlocked.Increment(ref ExportSettings.ItemDataRecord.SkippedCount);
                            return false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // An exception here marks the item as an error, logs it and refuses the export.
                ResultInfo.Revision = ItemExportStatus.Error;
                RecordData.Revision = ItemExportStatus.Error;

                ResultInfo.Action = StringTable.ReadText272();
                ResultInfo.Message = ex.Message;

                DiagnosticLogger.GetWriter().WriteError(LogGuid, StringTable.ReadText001(), StringTable.ReadText331(), new string[] { ex.Message });
                return false;
            }

            // Reached when no option or rule excluded the file, including the case where the URL
            // was empty and an error status was set above.
            return true;
        }

        protected override async Task ExportItemAsync()
        {
            try
            {
                // ExportHooks.Check runs before any version or file work.
                ExportHooks.Check();

                IList<IFileVersion> versions = await SourceFile.GetVersionsAsync();
                // Any listed version makes the file MajorMinor; an empty version list makes it
                // Single.
                VersionType = versions.Count > 0 ? SharePointListExporter.FileType.MajorMinor : SharePointListExporter.FileType.Single;

                if (ShouldExportVersion())
                {
                    // UpdateVersionCache runs only for files that ShouldExportVersion accepts.
                    UpdateVersionCache();

                    // HasChanges is true only for single-version files.
                    HasChanges = VersionType == SharePointListExporter.FileType.Single;

                    // Content is downloaded only when the export type includes the Content flag.
                    // Otherwise the file is counted as completed and processed, with the
                    // ReadText279 action and nothing written.
                    if (Settings.ExportType.HasFlag(ItemExporter6.ItemExportType.Content))
                    {
                        await PrepareAsync();
                    }
                    else
                    {
                        Interlocked.Increment(ref ListExporter.Statistics.CompletedTally);
                        Interlocked.Increment(ref ListExporter.Statistics.ProcessedTally);
                        ResultInfo.Action = StringTable.ReadText279();
                    }
                }
                else
                {
                    // A file that ShouldExportVersion rejects only clears IsFirstExport; no status
                    // or counter changes.
                    IsFirstExport = false;
                }
            }
            catch (Exception ex)
            {
                // Errors from version lookup or preparation that escape PrepareAsync are marked
                // and logged here.
                ResultInfo.Revision = ItemExportStatus.Error;
                RecordData.Revision = ItemExportStatus.Error;

                ResultInfo.Action = StringTable.ReadText272();
                ResultInfo.Message = ex.Message;

                DiagnosticLogger.GetWriter().WriteError(LogGuid, StringTable.ReadText001(), StringTable.ReadText328(), new string[] { ex.Message });
            }
            finally
            {
                // Runs after every item, success or failure, and the first matching condition
                // wins. A stop from CanProceed outranks cancellation, cancellation outranks the
                // evaluation size limit, and only when none apply is the result set to Complete.
                if (!ListExporter.CanProceed)
                {
                    ListExporter.Result = SharePointListExporter.ExportResult.CouldntContinue;
                }
                else if (ListExporter.IsCancelled)
                {
                    ListExporter.Result = SharePointListExporter.ExportResult.InCompleteByCancellation;
                }
                else if (!EvalLimitGuard.IsWithinLimit())
                {
                    ListExporter.Result = SharePointListExporter.ExportResult.InCompleteByEvalLimit;
                }
                else
                {
                    ListExporter.Result = SharePointListExporter.ExportResult.Complete;
                }
            }
        }

        protected override async Task PrepareAsync()
        {
            try
            {
                // The file URL is kept in the field because DownloadContent needs it later.
                fileServerUrl = await SourceFile.GetUrlAsync();
                string listUrl = await SourceFile.GetList().GetUrlAsync();

                // A blank file or list URL ends preparation with an error before any path is
                // built. ExecuteAsync is not called, and canWrite keeps its earlier value.
                if (string.IsNullOrWhiteSpace(fileServerUrl) || string.IsNullOrWhiteSpace(listUrl))
                {
                    ResultInfo.Revision = ItemExportStatus.Error;
                    RecordData.Revision = ItemExportStatus.Error;

                    ResultInfo.Action = StringTable.ReadText272();
                    ResultInfo.Message = StringTable.DecodeAt10148Len70();

                    DiagnosticLogger.GetWriter().WriteError(LogGuid, StringTable.ReadText001(), StringTable.ReadText002(), new string[] { StringTable.DecodeAt10148Len70() });
                    return;
                }

                // This is the file's path below the list URL, with slashes trimmed from both ends.
                // For list "/sites/a/Docs" and file "/sites/a/Docs/Sub/x.docx" it is "Sub/x.docx".
                // A file URL shorter than the list URL makes Substring throw, and the outer catch
                // handles it.
                string relativePath = fileServerUrl.Substring(listUrl.Length).Trim(new char[] { '/' });
                string folderPath = string.Empty;

                // folderPath is the part of relativePath before its last URL separator, rewritten
                // with path separators. A file at the list root has no separator, so folderPath
                // stays empty.
                if (relativePath != "" && relativePath.Contains(StringTable.ReadUrlSeparator()))
                {
                    folderPath = relativePath.Substring(0, relativePath.LastIndexOf(StringTable.ReadUrlSeparator()));
                    folderPath = folderPath.Replace(StringTable.ReadUrlSeparator(), StringTable.ReadPathSeparator());
                }

                // For a folder item, folderPath is rebuilt from fileServerUrl. It starts at the
                // index of the last '/' in the folder's own URL, or at 0 when the folder is null.
                // The file name after the last URL separator is then dropped and the separators
                // are converted.
                if (Settings.CurrentItem.Type == SharePointListExporter.ItemType.Folder)
                {
                    try
                    {
                        int startIndex = 0;
                        if (Settings.CurrentItem.Folder != null)
                        {
                            startIndex = Settings.CurrentItem.Folder.GetUrl().LastIndexOf('/');
                        }

                        folderPath = fileServerUrl.Substring(startIndex);
                        folderPath = folderPath.Substring(0, folderPath.LastIndexOf(StringTable.ReadUrlSeparator()));
                        folderPath = folderPath.Replace(StringTable.ReadUrlSeparator(), StringTable.ReadPathSeparator());

                        // When no root folder is to be created, folderPath is replaced by
                        // GetRelativeUrl of the file's parent URL, which is fileServerUrl cut at
                        // its last '/'.
                        if (!SharePointListExporter.TaskSettings.FolderOptions.CreateRootFolder)
                        {
                            string parentUrl = fileServerUrl.Remove(fileServerUrl.LastIndexOf('/'));
                            folderPath = GetRelativeUrl(parentUrl);
                        }
                    }
                    catch (Exception ex)
                    {
                        // A failure in folder-path handling is marked and logged, but preparation
                        // goes on with whatever folderPath holds at that point.
                        ResultInfo.Revision = ItemExportStatus.Error;
                        RecordData.Revision = ItemExportStatus.Error;

                        ResultInfo.Action = StringTable.ReadText272();
                        ResultInfo.Message = ex.Message;

                        DiagnosticLogger.GetWriter().WriteError(LogGuid, StringTable.ReadText001(), StringTable.DecodeAt8372Len42(), new string[] { ex.Message });
                    }
                }

                if (Settings.CurrentItem.Type == SharePointListExporter.ItemType.Item)
                {
                    // Plain items go straight under the root, with no folder path.
                    folderPath = string.Empty;
                }

                // dmsQVersion is the version folder name from ExportContext for this file name. It
                // is appended to target directories below unless files are kept in the root
                // folder.
                string dmsQVersion = ExportContext.GetVersionFolder(SourceFile.GetFileName());
                bool hasVersionFile = false;
                string versionString = string.Empty;

                // With the version-file option, the written file takes a name from
                // GetVersionFileName instead of CurrentItemName. That choice alone also sets
                // keepInRootFolder.
                if (SharePointListExporter.TaskSettings.FileOptions.VersionFileOption)
                {
                    versionString = ExportContext.GetVersionFileName(CurrentItemName, SourceFile.GetFileName());
                    hasVersionFile = true;
                }

                string absoluteFile = string.Empty;
                string currentFileContentTypeName = string.Empty;

                try
                {
                    string itemRootFolder = SourceKey;
                    string docSetInnerExportPath = string.Empty;

                    // Any of these three settings keeps the file directly in its folder, with no
                    // dmsQVersion subfolder.
                    bool keepInRootFolder = hasVersionFile ||
                        Settings.VersionOptionsRecord.AllVersionsWithLatestVersioninRootFolder ||
                        Settings.VersionOptionsRecord.LatestVersionToBeDownloadedinRootFolder;

                    // Any of these four options selects the folder-aware layout. Without them the
                    // file goes into the root or into a resolved dynamic folder.
                    if (Settings.CurrentItem.Options.ImportTopLevelOnly ||
                       Settings.CurrentItem.Options.ImportWithFolderStructure ||
                       Settings.CurrentItem.Options.ImportFolderStructureOnly ||
                       Settings.CurrentItem.Options.DoNotImportAnyContent)
                    {
                        if (folderPath != "")
                        {
                            // A leading separator, detected with ReadPathSeparator, is removed by
                            // trimming backslashes, so the concatenations below do not double it.
                            if (folderPath.StartsWith(StringTable.ReadPathSeparator()))
                            {
                                folderPath = folderPath.TrimStart(new char[] { '\\' });
                            }

                            // With root R and folder F, keeping files in the root gives R, sep, F.
                            // Otherwise the result is R, sep, F, sep, dmsQVersion.
                            if (keepInRootFolder)
                            {
                                targetDirectory = itemRootFolder + StringTable.ReadPathSeparator() + folderPath;
                            }
                            else
                            {
                                targetDirectory = itemRootFolder + StringTable.ReadPathSeparator() + folderPath + StringTable.ReadPathSeparator() + dmsQVersion;
                            }

                            // With document-set packaging on, the parent folder's own item is
                            // fetched to read its content type. Its URL is the file URL up to and
                            // including the last '/', made absolute against the web URL and
                            // URL-decoded.
                            if (SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging && SharePointListExporter.TaskSettings.CompressionSettings.EnableDocumentSetPackaging)
                            {
                                var reqFileAbsoluteUrl = fileServerUrl.Substring(0, fileServerUrl.LastIndexOf('/') + 1);
                                reqFileAbsoluteUrl =
                                    new Uri(new Uri(SourceFile.GetList().GetWeb().GetUrl()), reqFileAbsoluteUrl).AbsoluteUri;
                                reqFileAbsoluteUrl = HttpUtility.UrlDecode(reqFileAbsoluteUrl);

                                ISourceFile currentListItem = await SourceFile.GetList().GetFileAsync(new Uri(reqFileAbsoluteUrl));
                                currentFileContentTypeName = currentListItem.GetContentTypeName();

                                // When the parent's content type starts with this StringTable
                                // prefix, the target moves under a SessionGuid subfolder.
                                // docSetInnerExportPath is set to the root, then folderPath twice.
                                if (currentFileContentTypeName.StartsWith(StringTable.DecodeAt7644Len20(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    targetDirectory = itemRootFolder + StringTable.ReadPathSeparator() + folderPath + StringTable.ReadPathSeparator() + SessionGuid;
                                    docSetInnerExportPath = itemRootFolder + StringTable.ReadPathSeparator() + folderPath + StringTable.ReadPathSeparator() + folderPath;
                                }
                                else if (SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging && SharePointListExporter.TaskSettings.CompressionSettings.EnableFileVersionPackaging)
                                {
                                    // Otherwise, with version packaging on, the target also moves
                                    // under SessionGuid, and docSetInnerExportPath is root plus
                                    // folderPath.
                                    targetDirectory = itemRootFolder + StringTable.ReadPathSeparator() + folderPath + StringTable.ReadPathSeparator() + SessionGuid;
                                    docSetInnerExportPath = itemRootFolder + StringTable.ReadPathSeparator() + folderPath;
                                }

                                if (!keepInRootFolder)
                                {
                                    // When files are not kept in the root folder, dmsQVersion is
                                    // appended to whichever targetDirectory the branches above
                                    // left.
                                    targetDirectory = targetDirectory + StringTable.ReadPathSeparator() + dmsQVersion;
                                }
                            }
                            else if (SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging && SharePointListExporter.TaskSettings.CompressionSettings.EnableFileVersionPackaging)
                            {
                                // Version packaging without document-set packaging always puts
                                // dmsQVersion under the SessionGuid folder, whatever
                                // keepInRootFolder says.
                                targetDirectory = itemRootFolder + StringTable.ReadPathSeparator() + folderPath + StringTable.ReadPathSeparator() + SessionGuid + StringTable.ReadPathSeparator() + dmsQVersion;
                                docSetInnerExportPath = itemRootFolder + StringTable.ReadPathSeparator() + folderPath;
                            }
                        }
                        else
                        {
                            if (keepInRootFolder)
                            {
                                // With no folder path, the file goes into the root itself, or into
                                // root plus dmsQVersion.
                                targetDirectory = itemRootFolder;
                            }
                            else
                            {
                                targetDirectory = itemRootFolder + StringTable.ReadPathSeparator() + dmsQVersion;
                            }

                            // Version packaging inserts SessionGuid between the root and the
                            // optional dmsQVersion folder, and records the root as the package
                            // base.
                            if (SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging && SharePointListExporter.TaskSettings.CompressionSettings.EnableFileVersionPackaging)
                            {
                                if (keepInRootFolder)
                                {
                                    targetDirectory = itemRootFolder + StringTable.ReadPathSeparator() + SessionGuid;
                                }
                                else
                                {
                                    targetDirectory = itemRootFolder + StringTable.ReadPathSeparator() + SessionGuid + StringTable.ReadPathSeparator() + dmsQVersion;
                                }

                                docSetInnerExportPath = itemRootFolder;
                            }
                        }
                    }
                    else
                    {
                        // A dynamic folder is resolved per file, using its item id, and placed
                        // under the root.
                        if (!string.IsNullOrEmpty(Settings.CurrentItem.DynamicFolder))
                        {
                            // The dynamic folder expression is resolved with the item id converted
                            // to Int64. A result that IsUnsafeRelativePath rejects throws, and the
                            // inner catch below turns that into an item error.
                            string dynamicFolder = await ExportContext.ResolveDynamicFolderAsync(Settings.CurrentItem.DynamicFolder.Trim(), Convert.ToInt64(SourceFile.GetItemId()));
                            if (FileExporter.IsUnsafeRelativePath(dynamicFolder))
                            {
                                throw new InvalidOperationException();
                            }
                            targetDirectory = absoluteFile = itemRootFolder + StringTable.ReadPathSeparator() + dynamicFolder;
                        }
                        else
                        {
                            targetDirectory = absoluteFile = itemRootFolder;
                        }
                    }

                    // The file name is appended to the directory: the version file name when the
                    // version-file option is on, otherwise CurrentItemName.
                    absoluteFile = hasVersionFile
                        ? targetDirectory + StringTable.ReadPathSeparator() + versionString
                        : targetDirectory + StringTable.ReadPathSeparator() + CurrentItemName;

                    targetFilePath = absoluteFile;
                    // Writing is allowed for now; ResolveTargetAsync may withdraw it.
                    canWrite = true;

                    EntryInfo output = null;

                    // GetPackageDirectory must run first, because it sets Destination to the
                    // package path, and ResolveTargetAsync then checks that path for an existing
                    // package.
                    if (SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging)
                    {
                        string packageDirectory = GetPackageDirectory(currentFileContentTypeName, docSetInnerExportPath, fileServerUrl, targetDirectory);

                        output = await ResolveTargetAsync(Destination, fileServerUrl, targetDirectory, targetFilePath, currentFileContentTypeName, true);

                        targetFilePath = Destination;

                        // The package directory is created and the zip writer for Destination is
                        // loaded when document-set packaging applies to this content type, or
                        // whenever version packaging is on.
                        if (canWrite &&
                            ((SharePointListExporter.TaskSettings.CompressionSettings.EnableDocumentSetPackaging &&
                              currentFileContentTypeName.StartsWith(StringTable.DecodeAt7644Len18(), StringComparison.InvariantCultureIgnoreCase)) ||
                             SharePointListExporter.TaskSettings.CompressionSettings.EnableFileVersionPackaging))
                        {
                            LongPathFile2.CreateDirectory(packageDirectory);
                            ZipPath = packageDirectory;

                            ZipWriter = await Settings.GetOrLoadSite(Destination);
                        }
                    }
                    else
                    {
                        // Without packaging, the planned file path itself is checked for clashes.
                        output = await ResolveTargetAsync(targetFilePath, fileServerUrl, targetDirectory, targetFilePath, currentFileContentTypeName, false);
                    }

                    // ResolveTargetAsync's verdict replaces canWrite, and its label becomes the
                    // path to write. The label is either the planned path or a masked new name.
                    canWrite = output.IsEnabled;
                    targetFilePath = output.Label;

                    // These two log entries, each with a timestamp in the ReadText341 format,
                    // bracket the write.
                    DiagnosticLogger.GetWriter().WriteError(Guid.Empty, StringTable.DecodeAt5732Len24(), StringTable.ReadText002(),
                        new string[] { StringTable.DecodeAt774Len10(), targetFilePath, DateTime.Now.ToString(StringTable.ReadText341()) });

                    // ExecuteAsync reads canWrite, targetDirectory and targetFilePath as set just
                    // above.
                    await ExecuteAsync();

                    DiagnosticLogger.GetWriter().WriteError(Guid.Empty, StringTable.DecodeAt5732Len24(), StringTable.ReadText002(),
                        new string[] { StringTable.DecodeAt6414Len6(), targetFilePath, DateTime.Now.ToString(StringTable.ReadText341()) });
                }
                catch (Exception ex)
                {
                    // Failures while building paths, resolving clashes or writing are marked as
                    // item errors and logged with their own message.
                    ResultInfo.Revision = ItemExportStatus.Error;
                    RecordData.Revision = ItemExportStatus.Error;

                    ResultInfo.Action = StringTable.ReadText272();
                    ResultInfo.Message = ex.Message;

                    DiagnosticLogger.GetWriter().WriteError(LogGuid, StringTable.ReadText001(), StringTable.DecodeAt6252Len46(), new string[] { ex.Message });
                }
            }
            catch (Exception ex)
            {
                // This catch takes failures from before the inner try, such as URL lookups or the
                // Substring on relativePath.
                ResultInfo.Revision = ItemExportStatus.Error;
                RecordData.Revision = ItemExportStatus.Error;

                ResultInfo.Action = StringTable.ReadText272();
                ResultInfo.Message = ex.Message;

                DiagnosticLogger.GetWriter().WriteError(LogGuid, StringTable.ReadText001(), StringTable.ReadText002(), new string[] { ex.Message });
            }
        }

        protected override async Task ExecuteAsync()
        {
            try
            {
                // A stopped exporter makes this a no-op, leaving the status and the fields
                // unchanged.
                if (!ListExporter.IsRunning)
                    return;

                // Without packaging, Destination becomes the file path. With packaging, it keeps
                // the package path set by GetPackageDirectory.
                if (!SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging)
                {
                    Destination = targetFilePath;
                }

                // When canWrite is false nothing is written, but targetFilePath is still reset to
                // Destination below.
                if (canWrite)
                {
                    // The directory is created before the stream is opened, so the file's folders
                    // exist.
                    LongPathFile2.CreateDirectory(targetDirectory);
                    ExportHooks.Check();

                    // If the file already exists and masking is on but the path fails the mask
                    // check, the method stops with an error before opening any stream. If
                    // overwrite is on, the item is marked as overwritten and writing goes ahead.
                    if (LongPathFile.FileExists(targetFilePath))
                    {
                        if (SharePointListExporter.TaskSettings.FileOptions.FileMaskingOption && !ExportContext.MatchesFileMask(targetFilePath))
                        {
                            ResultInfo.Revision = ItemExportStatus.Error;
                            RecordData.Revision = ItemExportStatus.Error;

                            ResultInfo.Action = StringTable.ReadText272();
                            ResultInfo.Message = StringTable.ReadText264();
                            ResultInfo.Detail = StringTable.ReadText265();
                            return;
                        }

                        if (SharePointListExporter.TaskSettings.FileOptions.FileOverWriteOption)
                        {
                            ResultInfo.Revision = ItemExportStatus.Overwrited;
                            RecordData.Revision = ItemExportStatus.Overwrited;

                            ResultInfo.Action = StringTable.ReadText260();
                            ResultInfo.Message = "";
                            ResultInfo.Detail = StringTable.ReadText265();
                        }
                    }

                    // Both the processed and completed counters are incremented as soon as the
                    // stream opens, before the download result is known.
                    using (FileStream stream = LongPathFile.CreateFileStream(targetFilePath))
                    {
                        ResultInfo.Action = StringTable.ReadText258();

                        Interlocked.Increment(ref ListExporter.Statistics.ProcessedTally);
                        Interlocked.Increment(ref ListExporter.Statistics.CompletedTally);

                        // The expected byte total grows only for source items of type Item.
                        if (Settings.SourceItem.Type == SharePointListExporter.ItemType.Item)
                        {
                            Interlocked.Add(ref ListExporter.ExpectedStatistics.TotalByteCount, ResultInfo.Size);
                        }

                        try
                        {
                            // Downloads are tried in order. First comes the source's own stream
                            // download when supported, with DownloadContent as the fallback when
                            // it returns false. The legacy setting or an excluded suffix goes
                            // straight to DownloadContent. Otherwise an HTTP GET is sent to
                            // SourceAddress.
                            if (SourceFile.Supports(ISourceFile.FeatureSupported.DownloadStream))
                            {
                                if (!await SourceFile.DownloadToAsync(stream))
                                {
                                    if (DownloadContent(stream))
                                    {
                                        // This line is logged when a fallback through
                                        // DownloadContent succeeded.
                                        DiagnosticLogger.GetWriter().WriteLine(LogGuid, StringTable.ReadText001(), StringTable.DecodeAt402Len50(), new string[] { SourceFile.GetDisplayName(), StringTable.ReadText267(), SourceAddress });
                                    }
                                    else
                                    {
                                        // When the fallback fails too, the item is marked as an
                                        // error with the ReadText268 message; no exception is
                                        // raised.
                                        ResultInfo.Revision = ItemExportStatus.Error;
                                        RecordData.Revision = ItemExportStatus.Error;

                                        ResultInfo.Action = StringTable.ReadText272();
                                        ResultInfo.Message = StringTable.ReadText268();
                                        ResultInfo.Detail = StringTable.ReadText265();
                                    }
                                }
                            }
                            else if (SharePointListExporter.TaskSettings.PreferRpcLegacyCallback || MatchesExcludedSuffix(targetFilePath))
                            {
                                if (DownloadContent(stream))
                                {
                                    DiagnosticLogger.GetWriter().WriteLine(LogGuid, StringTable.ReadText001(), StringTable.DecodeAt402Len50(), new string[] { SourceFile.GetDisplayName(), StringTable.ReadText267(), SourceAddress });
                                }
                                else
                                {
                                    ResultInfo.Revision = ItemExportStatus.Error;
                                    RecordData.Revision = ItemExportStatus.Error;

                                    ResultInfo.Action = StringTable.ReadText272();
                                    ResultInfo.Message = StringTable.ReadText268();
                                    ResultInfo.Detail = StringTable.ReadText265();
                                }
                            }
                            else
                            {
                                // ResponseHeadersRead lets the body stream into the file instead
                                // of being buffered first. The using block disposes of the
                                // response.
                                using (HttpResponseMessage response =
                                       await
                                           ContentDownloader.GetAsync(SourceAddress, HttpCompletionOption.ResponseHeadersRead, default(CancellationToken)))
                                {
                                    // A null response or a failure status code falls back to
                                    // DownloadContent, with the same logging and error marking as
                                    // above.
                                    if (response == null)
                                    {
                                        if (DownloadContent(stream))
                                        {
                                            DiagnosticLogger.GetWriter().WriteLine(LogGuid, StringTable.ReadText001(), StringTable.DecodeAt402Len50(), new string[] { SourceFile.GetDisplayName(), StringTable.ReadText267(), SourceAddress });
                                        }
                                        else
                                        {
                                            ResultInfo.Revision = ItemExportStatus.Error;
                                            RecordData.Revision = ItemExportStatus.Error;

                                            ResultInfo.Action = StringTable.ReadText272();
                                            ResultInfo.Message = StringTable.ReadText268();
                                            ResultInfo.Detail = StringTable.ReadText265();
                                        }
                                    }
                                    else if (response.IsSuccessStatusCode)
                                    {
                                        // On success the response body is copied straight into the
                                        // open file stream.
                                        await response.Content.CopyToAsync(stream);
                                    }
                                    else
                                    {
                                        if (DownloadContent(stream))
                                        {
                                            DiagnosticLogger.GetWriter().WriteLine(LogGuid, StringTable.ReadText001(), StringTable.DecodeAt402Len50(), new string[] { SourceFile.GetDisplayName(), StringTable.ReadText267(), SourceAddress });
                                        }
                                        else
                                        {
                                            ResultInfo.Revision = ItemExportStatus.Error;
                                            RecordData.Revision = ItemExportStatus.Error;

                                            ResultInfo.Action = StringTable.ReadText272();
                                            ResultInfo.Message = StringTable.ReadText268();
                                            ResultInfo.Detail = StringTable.ReadText265();
                                        }
                                    }
                                }
                            }

                            // The stream is closed before the using block ends; disposing of it
                            // afterwards has no further effect.
                            stream.Close();
                        }
                        catch (Exception ex)
                        {
                            // Exceptions during download are marked and logged here with the stack
                            // trace, so the outer catches do not see them.
                            ResultInfo.Revision = ItemExportStatus.Error;
                            RecordData.Revision = ItemExportStatus.Error;

                            ResultInfo.Action = StringTable.ReadText272();
                            ResultInfo.Message = ex.Message;

                            DiagnosticLogger.GetWriter().WriteError(LogGuid, StringTable.ReadText001(), StringTable.DecodeAt402Len50(), new string[] { SourceFile.GetDisplayName(), ex.Message, ex.StackTrace });
                        }
                    }

                    // Post-processing runs only when the status is not an error. An error status
                    // set by any earlier step, not only by this download, also skips it.
                    if (ResultInfo.Revision != ItemExportStatus.Error)
                    {
                        // The size read from disk feeds the evaluation limit, the usage record and
                        // TotalByteCount, while ExportedSize adds the source-reported
                        // ResultInfo.Size.
                        long fileSize = LongPathFile.GetFileSize(targetFilePath);
                        EvalLimitGuard.AddSize((double)fileSize);

                        // One usage record is written per file: its size on disk and a count of 1,
                        // tagged with the site, the list and the task name.
                        UsageTracker.Begin();
                        UsageTracker.Record(ListExporter.SiteUrl, ListExporter.ListName, (double)fileSize, 1d, ((TaskBase)SharePointListExporter.TaskSettings).GetTaskName());
                        UsageTracker.End();

                        Interlocked.Increment(ref Settings.ItemDataRecord.RowCount);
                        Interlocked.Add(ref Settings.ItemDataRecord.ExportedSize, ResultInfo.Size);
                        Interlocked.Add(ref ListExporter.Statistics.TotalByteCount, fileSize);

                        // The file gets the source's modified and created dates when the options
                        // allow it, parsed using LocaleId.
                        RetainFileDates(targetFilePath, LocaleId, SourceFile.GetModified(), SourceFile.GetCreated(), LogGuid);
                    }
                }

                // After packaging, targetFilePath ends up pointing at the package path instead of
                // the individual file.
                targetFilePath = Destination;
            }
            catch (UnauthorizedAccessException ex)
            {
                // Access-denied and I/O failures get their own result messages, ReadText273 and
                // ReadText275, and share the same log layout.
                ResultInfo.Revision = ItemExportStatus.Error;
                RecordData.Revision = ItemExportStatus.Error;

                ResultInfo.Action = StringTable.ReadText272();
                ResultInfo.Message = StringTable.ReadText273();

                DiagnosticLogger.GetWriter().WriteError(LogGuid, StringTable.ReadText001(), StringTable.ReadText315(), new string[] { StringTable.DecodeAt988Len54(), SourceAddress, targetFilePath, ex.Message });
            }
            catch (IOException ex)
            {
                ResultInfo.Revision = ItemExportStatus.Error;
                RecordData.Revision = ItemExportStatus.Error;

                ResultInfo.Action = StringTable.ReadText272();
                ResultInfo.Message = StringTable.ReadText275();

                DiagnosticLogger.GetWriter().WriteError(LogGuid, StringTable.ReadText001(), StringTable.ReadText315(), new string[] { StringTable.DecodeAt988Len54(), SourceAddress, targetFilePath, ex.Message });
            }
            catch (Exception ex)
            {
                // Any other exception logs the file's display name in place of the fixed
                // StringTable label.
                ResultInfo.Revision = ItemExportStatus.Error;
                RecordData.Revision = ItemExportStatus.Error;

                ResultInfo.Action = StringTable.ReadText272();
                ResultInfo.Message = ex.Message;

                DiagnosticLogger.GetWriter().WriteError(LogGuid, StringTable.ReadText001(), StringTable.ReadText315(), new string[] { SourceFile.GetDisplayName(), SourceAddress, targetFilePath, ex.Message });
            }
        }

        /// <summary>
        /// This fallback download returns true only when ContentDownloader.DownloadFile reports
        /// success. Any exception is logged and yields false.
        /// </summary>
        private bool DownloadContent(FileStream stream)
        {
            bool isContentExport = false;
            string absoluteUrl = string.Empty;

            try
            {
                int version = -1;

                string webUrl = SourceFile.GetList().GetWeb().GetUrl();
                absoluteUrl = new Uri(new Uri(webUrl), fileServerUrl).OriginalString;
                string fileRelativeUrl = absoluteUrl.Substring(webUrl.Length).TrimStart(new char[] { '/' });

                // The version is passed as the string "-1".
                isContentExport = ContentDownloader.DownloadFile(webUrl, fileRelativeUrl, true, version.ToString(), stream);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetWriter().WriteError(LogGuid, StringTable.ReadText001(), StringTable.ReadTextAt21682Length52(), new string[] { SourceFile.GetDisplayName(), absoluteUrl, ex.Message });
            }

            return isContentExport;
        }

        /// <summary>
        /// Decides whether the target may be written and under which name. The result starts
        /// enabled, with defaultPath as its label. The three file options are checked in priority
        /// order: do-not-overwrite, overwrite, then masking.
        /// </summary>
        private async Task<EntryInfo> ResolveTargetAsync(string targetPath, string sourceUrl, string directoryPath, string defaultPath, string contentTypeName, bool isPackage)
        {
            var result = new EntryInfo { IsEnabled = true, Label = defaultPath };
            ResultInfo.Action = StringTable.ReadText258();

            try
            {
                // Do-not-overwrite: an existing target is skipped, with the result deactivated but
                // the record marked successful and both skip counters incremented.
                if (SharePointListExporter.TaskSettings.FileOptions.FileDoNotOverWriteOption)
                {
                    if (LongPathFile.FileExists(targetPath))
                    {
                        // A document-set package is the exception: it is skipped only when its
                        // archive already holds an entry named ItemName. Otherwise the new entry
                        // may still be added to the existing zip.
                        if (SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging &&
                            SharePointListExporter.TaskSettings.CompressionSettings.EnableDocumentSetPackaging &&
                            contentTypeName.StartsWith(StringTable.DecodeAt7644Len18(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            if (Settings.GetOrLoadSite(targetPath).Result.Archive.Entries
                                    .Where(MatchesItemName)
                                    .FirstOrDefault() != null)
                            {
                                result.IsEnabled = false;

                                ResultInfo.Action = StringTable.ReadText259();
                                ResultInfo.Revision = ItemExportStatus.Deactivated;
                                RecordData.Revision = ItemExportStatus.Successful;

                                Interlocked.Increment(ref Settings.ItemDataRecord.SkippedCount);
                                Interlocked.Increment(ref ListExporter.Statistics.SkippedTally);
                            }
                        }
                        else
                        {
                            result.IsEnabled = false;

                            ResultInfo.Action = StringTable.ReadText259();
                            ResultInfo.Revision = ItemExportStatus.Deactivated;
                            RecordData.Revision = ItemExportStatus.Successful;

                            Interlocked.Increment(ref Settings.ItemDataRecord.SkippedCount);
                            Interlocked.Increment(ref ListExporter.Statistics.SkippedTally);
                        }
                    }
                }
                else if (SharePointListExporter.TaskSettings.FileOptions.FileOverWriteOption)
                {
                    // Overwrite with packaging: an existing entry named ItemName is deleted first.
                    // If deletion fails in update mode, the item becomes a disabled error;
                    // otherwise a failed deletion is a disabled skip. If no such entry exists,
                    // nothing changes.
                    if (LongPathFile.FileExists(targetPath))
                    {
                        if (isPackage)
                        {
                            ZipArchiveWriter val = Settings.GetOrLoadSite(targetPath).Result;
                            if (val.ContainsEntry(ItemName))
                            {
                                if (val.DeleteEntry(ItemName))
                                {
                                    ResultInfo.Action = StringTable.ReadText260();

                                    ResultInfo.Revision = ItemExportStatus.Successful;
                                    RecordData.Revision = ItemExportStatus.Successful;
                                }
                                else if (val.IsUpdateMode)
                                {
                                    result.IsEnabled = false;
                                    ResultInfo.Action = StringTable.DecodeAt31048Len128();

                                    ResultInfo.Revision = ItemExportStatus.Error;
                                    RecordData.Revision = ItemExportStatus.Error;

                                    Interlocked.Increment(ref Settings.ItemDataRecord.SkippedCount);
                                    Interlocked.Increment(ref ListExporter.Statistics.SkippedTally);
                                }
                                else
                                {
                                    result.IsEnabled = false;
                                    ResultInfo.Action = StringTable.DecodeAt28770Len78();

                                    ResultInfo.Revision = ItemExportStatus.Deactivated;
                                    RecordData.Revision = ItemExportStatus.Successful;

                                    Interlocked.Increment(ref Settings.ItemDataRecord.SkippedCount);
                                    Interlocked.Increment(ref ListExporter.Statistics.SkippedTally);
                                }
                            }
                        }
                        else
                        {
                            // Overwrite without packaging only marks the item as overwritten and
                            // leaves writing enabled, so ExecuteAsync writes over the existing
                            // file.
                            ResultInfo.Action = StringTable.ReadText260();

                            ResultInfo.Revision = ItemExportStatus.Overwrited;
                            RecordData.Revision = ItemExportStatus.Overwrited;
                        }
                    }
                }
                else if (SharePointListExporter.TaskSettings.FileOptions.FileMaskingOption && LongPathFile.FileExists(targetPath))
                {
                    // Masking applies when the target exists. The file and extension titles come
                    // from the source's details, and a null detail gives an empty string.
                    var details = await SourceFile.GetFileDetailsAsync();
                    var fileName = details?.Title ?? string.Empty;
                    var extDetails = await SourceFile.GetExtensionDetailsAsync();
                    var ext = extDetails?.Title ?? string.Empty;
                    var newName = string.Empty;

                    if (SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging)
                    {
                        ZipArchiveWriter val = Settings.GetOrLoadSite(targetPath).Result;
                        // In a package, a masked name is produced only when an entry named
                        // ItemName already exists; otherwise the label stays defaultPath.
                        if (val.ContainsEntry(ItemName))
                        {
                            newName = ExportContext.GetMaskedEntryName(val.WrittenEntries, sourceUrl, fileName, ext, SourceFile.GetFileName(),
                                ZipArchiveWriter.NormalizeEntryName(CurrentItemName));

                            // The extension comes from CurrentItemName and is appended to the
                            // trimmed masked name. For "report.docx" it is ".docx".
                            var fileExt = Path.GetExtension(CurrentItemName);
                            newName = newName.Trim();
                            result.Label = Path.Combine(directoryPath, newName + fileExt);
                        }
                    }
                    else
                    {
                        // Outside packages, ExportContext produces both the masked file name and
                        // the full masked path.
                        newName = ExportContext.GetMaskedFileName(targetPath, sourceUrl, fileName, ext, SourceFile.GetFileName());
                        result.Label = ExportContext.GetMaskedFilePath(targetPath, directoryPath, newName);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception is logged and the result is returned as it stood, so writing stays
                // enabled unless a branch had already turned it off.
                DiagnosticLogger.GetWriter().WriteError(LogGuid, StringTable.ReadText001(), StringTable.DecodeAt27476Len44(), new string[] { ex.Message });
            }

            return result;
        }

        /// <summary>
        /// Returns the directory used for package work and, as a side effect, sets Destination to
        /// the package file path. With neither packaging flag set, it returns an empty string and
        /// Destination is unchanged.
        /// </summary>
        private string GetPackageDirectory(string contentTypeName, string docSetPath, string sourceUrl, string defaultDirectory)
        {
            string directoryPath = string.Empty;

            try
            {
                if (SharePointListExporter.TaskSettings.CompressionSettings.EnableDocumentSetPackaging)
                {
                    if (contentTypeName.StartsWith(StringTable.DecodeAt7644Len18(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        // For a document set, the working directory is the parent of docSetPath
                        // plus SessionGuid. With backslash separators, docSetPath "R\F\F" gives
                        // "R\F" followed by SessionGuid. Destination is docSetPath with the
                        // ReadText271 suffix appended.
                        directoryPath = Path.GetDirectoryName(docSetPath) + StringTable.ReadPathSeparator() + SessionGuid;
                        Destination = docSetPath + StringTable.ReadText271();
                    }
                    else if (SharePointListExporter.TaskSettings.CompressionSettings.EnableFileVersionPackaging)
                    {
                        directoryPath = docSetPath + StringTable.ReadPathSeparator() + SessionGuid;
                        // Version packaging names the package after the item: docSetPath combined
                        // with CurrentItemName and the suffix.
                        Destination = Path.Combine(docSetPath, CurrentItemName + StringTable.ReadText271());
                    }
                    else
                    {
                        // Any other content type keeps the default directory and points
                        // Destination at the plain file inside it.
                        directoryPath = defaultDirectory;
                        Destination = Path.Combine(directoryPath, CurrentItemName);
                    }
                }
                else if (SharePointListExporter.TaskSettings.CompressionSettings.EnableFileVersionPackaging)
                {
                    directoryPath = docSetPath + StringTable.ReadPathSeparator() + SessionGuid;
                    Destination = Path.Combine(docSetPath, CurrentItemName + StringTable.ReadText271());
                }
            }
            catch (Exception ex)
            {
                // Errors are logged, and whatever directoryPath held is returned, which is empty
                // if it had not been assigned yet.
                DiagnosticLogger.GetWriter().WriteError(LogGuid, StringTable.ReadText001(), StringTable.ReadTextAt20116Length38(), new string[] { ex.Message });
            }

            return directoryPath;
        }

        /// <summary>
        /// Copies the source's modified and created dates onto a file that exists. Each date is
        /// applied only when its option is set and TryParseDate succeeds for the given locale.
        /// Errors are logged under the given log id and not rethrown.
        /// </summary>
        internal static void RetainFileDates(string path, int localeId,
            string modified, string created, Guid logGuid)
        {
            try
            {
                if (LongPathFile.FileExists(path))
                {
                    // MinValue is only a starting value; a date is applied only after a successful
                    // parse.
                    DateTime dt = DateTime.MinValue;
                    DateTime dt1 = DateTime.MinValue;

                    if (SharePointListExporter.TaskSettings.FileOptions.RetainModifiedDate &&
                        TryParseDate(modified, localeId, out dt, logGuid))
                    {
                        LongPathFile.SetLastWriteTime(path, dt);
                    }

                    if (SharePointListExporter.TaskSettings.FileOptions.RetainCreatedDate &&
                        TryParseDate(created, localeId, out dt1, logGuid))
                    {
                        LongPathFile.SetCreationTime(path, dt1);
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetWriter().WriteError(logGuid, StringTable.ReadText001(), StringTable.ReadTextAt13802Length32(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Used as the Where predicate when looking up an existing archive entry. It compares the
        /// entry's file-name part, without its folder path, with ItemName by ordinal string
        /// equality.
        /// </summary>
        private bool MatchesItemName(ZipArchiveEntry entry)
        {
            return entry.Name == ItemName;
        }

        #endregion
    }
}
