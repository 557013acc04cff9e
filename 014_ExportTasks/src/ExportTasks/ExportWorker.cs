/*
 * Exports one SharePoint file version to disk and records the outcome in the task's counters,
 * SQLite database, action log and extended statistics. ExportItemAsync drives the flow. It adds
 * the version's size to the shared totals, builds the item URL, asks IsVersionSelected whether
 * this version passes the rule and version-type filters, and for document libraries with physical
 * export calls ResolveTargetPathAsync. That method builds the destination path, lets
 * ResolveOverwriteAsync decide skip, overwrite or rename, then hands off to DownloadToFileAsync.
 * The worker fields (targetPath, canWrite and the two statistics objects) carry state between
 * these steps. The later record-writing methods read what the download left there, so they run
 * last.
 */
using System;
using System.Collections.Generic;
using System.Data.SQLite;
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
using ExportApi;
using FileSystem;

namespace ExportTasks
{
    internal partial class ExportWorker
    {
        /// <summary>
        /// Owning task; it supplies settings, session counters, the zip writer, the log id and the
        /// per-item name used in every path built here.
        /// </summary>
        private readonly ExportTaskBase task;
        /// <summary>
        /// Per-file result carried from the download steps into LogActionEntry and
        /// UpdateStatistics. Revision -1 marks a failure, 0 a skip, and 1 or 3 an overwrite.
        /// </summary>
        private readonly FileStatistics fileStatistics = new FileStatistics();
        /// <summary>
        /// Row written to the session's extended log by UpdateStatistics. Some failure paths set
        /// its Revision to -1 early, but UpdateStatistics copies fileStatistics.Revision over it at
        /// the end.
        /// </summary>
        private readonly ExportStatistics exportStatistics = new ExportStatistics();
        /// <summary>
        /// Per-target URL-to-name cache, looked up afresh in UpdateStatistics on each call.
        /// </summary>
        private ResolutionCaches resolutionCaches;
        /// <summary>
        /// ExportItemAsync does its work only while this is true.
        /// </summary>
        private bool isPending = true;
        /// <summary>
        /// Local destination of the version. ResolveOverwriteAsync may replace it with a renamed
        /// path, and DownloadToFileAsync may switch it to the package path, so readers after the
        /// download see the final value.
        /// </summary>
        private string targetPath = string.Empty;
        /// <summary>
        /// Job folder plus subfolder, without the version folder or session id; used as the parent
        /// of the package file.
        /// </summary>
        private string targetFolder = string.Empty;
        /// <summary>
        /// Cleared by ResolveOverwriteAsync when the file already exists and the do-not-overwrite
        /// option is on; DownloadToFileAsync then writes nothing.
        /// </summary>
        private bool canWrite = true;
        /// <summary>
        /// Web-based key for the item, built in ExportItemAsync; AddMetadataEntries and
        /// fileStatistics.Path are derived from it.
        /// </summary>
        private string itemUrl = string.Empty;
        /// <summary>
        /// URL of this specific version; used as the action-log source and, decoded, as the cache
        /// key in UpdateStatistics.
        /// </summary>
        private string sourceUrl = string.Empty;
        /// <summary>
        /// Previously recorded item versions, taken from the task; IsVersionSelected searches it to
        /// skip versions already exported.
        /// </summary>
        private readonly ExportResultInfo statistics;

        /// <summary>
        /// Captures the version, its owning task, the file that contains the version and the task's
        /// statistics, so every later step works on the same objects.
        /// </summary>
        internal ExportWorker(ExportVersion item, ExportTaskBase exportTask)
        {
            currentVersion = item;
            task = exportTask;
            versionFile = currentVersion.GetContainingFile();
            statistics = task.Statistics;
        }

        /// <summary>
        /// Top-level entry for one version. Every exception is caught and logged here, so a failing
        /// version never stops the caller's loop.
        /// </summary>
        internal async Task ExportItemAsync()
        {
            try
            {
                if (isPending)
                {
                    // The size is added to the totals before any filtering. Expected totals
                    // therefore include versions that are skipped later.
                    fileStatistics.ByteCount = currentVersion.GetObjectSize();
                    // These counters are shared by the task and the session, so they are changed
                    // only through Interlocked to keep concurrent additions from being lost.
                    Interlocked.Add(ref task.ExportSettings.ItemDataRecord.TotalSize, fileStatistics.ByteCount);
                    Interlocked.Increment(ref task.ExportSettings.ItemDataRecord.ItemTotal);
                    Interlocked.Add(ref task.Session.ExpectedStatistics.TotalByteCount, fileStatistics.ByteCount);
                    sourceUrl = currentVersion.GetVersionUrl();
                    string webUrl = versionFile.GetList().GetWeb().GetObjectUrl();
                    string itemPath = await versionFile.GetServerRelativePath();
                    // Without a server-relative path no URL or target can be built. The version is
                    // marked failed and logged, and no database, action-log or statistics record
                    // is written for it.
                    if (string.IsNullOrEmpty(itemPath))
                    {
                        fileStatistics.Revision = -1;
                        exportStatistics.Revision = -1;
                        DiagnosticLogger.GetActiveLogWriter().WriteError(task.LogId, StringTable.ReadText256(), StringTable.ReadText277(), new string[1] { StringTable.ReadText278() });
                        return;
                    }
                    itemUrl = Converters.TextConverter.BuildKey(new Uri(webUrl), itemPath);
                    fileStatistics.Path = itemUrl?.Substring(0, itemUrl.LastIndexOf('/')) ?? string.Empty;
                    // Versions that fail the filter still count toward the totals above, but they
                    // get no map entry, record or log row.
                    if (IsVersionSelected())
                    {
                        task.VersionMap.Add(currentVersion.GetObjectId().ToString(), currentVersion.GetVersionLabel());
                        if (SharePointListExporter.TaskSettings.FileOptions.ExportPhysicalFile)
                        {
                            // Only document libraries get a physical file. Other list types are
                            // just tagged and still marked as having versions.
                            if (versionFile.GetList().__n44743630dc4ac83e8f128480() == Pelvera.SharePoint.Core.SPBaseType.DocumentLibrary)
                            {
                                await ResolveTargetPathAsync();
                            }
                            else
                            {
                                fileStatistics.Tag = StringTable.ReadText279();
                                task.HasVersions = true;
                            }
                        }
                        else
                        {
                            if (versionFile.GetList().__n44743630dc4ac83e8f128480() == Pelvera.SharePoint.Core.SPBaseType.DocumentLibrary)
                            {
                                // For a document library without physical export, the attempt is
                                // still counted so the session tallies include this version.
                                Interlocked.Increment(ref task.Session.TransferTally.AttemptTally);
                            }
                            fileStatistics.Tag = StringTable.ReadText279();
                            task.HasVersions = true;
                        }
                        if (SharePointListExporter.TaskSettings.Metadata.CreateMetadataFile)
                        {
                            AddMetadataEntries();
                        }
                        // These three run after the download because they read targetPath and the
                        // fileStatistics outcome that the download steps just set.
                        await SaveSqliteRecordAsync();
                        LogActionEntry();
                        UpdateStatistics();
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(task.LogId, StringTable.ReadText256(), StringTable.ReadText277(), new string[1] { ex.Message });
            }
        }

        /// <summary>
        /// Returns true when this version should be exported. Any exception, and any version type
        /// not matched below, gives false.
        /// </summary>
        private bool IsVersionSelected()
        {
            try
            {
                // Incremental mode applies only when the item rule text contains one of two table
                // strings. Versions at or below the last recorded one for this source URL and item
                // id are then skipped.
                if (task.ExportSettings.RuleExporter.ItemRuleText.Contains(StringTable.ReadTextAt32220Length100()) || task.ExportSettings.RuleExporter.ItemRuleText.Contains(StringTable.ReadTextAt18902Length90()))
                {
                    string lastVersion = string.Empty;
                    lastVersion = statistics.Items.Where((ItemVersionRecord i) => i.SourceUrl == task.SourceUrl && i.ItemId == versionFile.GetObjectId()).Select((ItemVersionRecord i) => i.Version).FirstOrDefault();
                    if (!string.IsNullOrEmpty(lastVersion))
                    {
                        double result = 0.0;
                        // A stored version that does not parse is treated as 0. For example, last
                        // "3" with current ids 2 or 3 gives false, while id 4 goes on to the
                        // version-type checks.
                        if (!double.TryParse(lastVersion, out result))
                        {
                            result = 0.0;
                        }
                        if (currentVersion.GetObjectId() < result)
                        {
                            return false;
                        }
                        if (currentVersion.GetObjectId() == result)
                        {
                            return false;
                        }
                    }
                }

                // Latest-version mode accepts every version that got past the incremental check.
                if (SharePointListExporter.TaskSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.ExportLatestVersion)
                    return true;
                else if (SharePointListExporter.TaskSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.RangeBasedOnMajorVersion)
                {
                    double version = Convert.ToDouble(currentVersion.GetObjectId());
                    double startValue = 0.0;
                    double endValue = 0.0;
                    // Both range texts must be non-empty to be parsed. Otherwise both bounds stay
                    // 0, and only a version whose id is 0 falls inside the closed range.
                    if (!string.IsNullOrEmpty(SharePointListExporter.TaskSettings.FileOptions.VersionStartRange.Trim()) && !string.IsNullOrEmpty(SharePointListExporter.TaskSettings.FileOptions.VersionEndRange.Trim()))
                    {

                        startValue = ExportFile.ParseVersion(SharePointListExporter.TaskSettings.FileOptions.VersionStartRange.Trim());

                        endValue = ExportFile.ParseVersion(SharePointListExporter.TaskSettings.FileOptions.VersionEndRange.Trim());
                    }

                    // Closed range, so both ends are included. With start 1.0 and end 3.0, ids
                    // 1.0, 2.5 and 3.0 pass.
                    if (RangeExtensions.IsInRange<double>(version, startValue, endValue, SharePointListExporter.Range.Closed))
                    {
                        return true;
                    }
                    else
                    {
                        // A rejected version gets a reason text in fileStatistics.Name before
                        // falling through to the final false.
                        fileStatistics.Name = StringTable.ReadTextAt30110Length74();
                    }
                }
                else if (SharePointListExporter.TaskSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.RangeBasedOnModifiedDate)
                {
                    // The created date of the version is compared with the configured start and
                    // end dates through the task's own range check.
                    bool inRange = task.IsWithinDateRange(SharePointListExporter.TaskSettings.FileOptions.VersionStartDate, SharePointListExporter.TaskSettings.FileOptions.VersionEndDate, currentVersion.GetCreated());
                    if (!inRange)
                    {
                        fileStatistics.Name = StringTable.ReadTextAt33792Length84();
                    }
                    return inRange;
                }
                else if (SharePointListExporter.TaskSettings.FileOptions.VersionType == Pelvera.SPListX.Exporting.Model.FileOptions.ExportVersionType.RangeBasedOnMinorVersion)
                {
                    // Accepts only ids that are whole multiples of 512.0. For example, 1024 passes
                    // and 513 is rejected.
                    if (currentVersion.GetObjectId() % 512.0 == 0.0)
                    {
                        return true;
                    }
                    else
                    {
                        fileStatistics.Name = StringTable.ReadTextAt34188Length38();
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(task.LogId, StringTable.ReadText256(), StringTable.ReadTextAt574Length14(), new string[1] { ex.Message });
            }
            return false;
        }

        /// <summary>
        /// Builds the local destination for a document-library version, applies the overwrite
        /// policy and starts the download. Any exception, including the unsafe-path one below, is
        /// logged, and then no file is written for this version.
        /// </summary>
        private async Task ResolveTargetPathAsync()
        {
            try
            {
                string itemPath = await versionFile.GetServerRelativePath();
                // Folder name for this version label. It is left out of the path when a custom
                // version file name is used, because that name already tells versions apart.
                string versionFolder = task.Context.GetVersionFolderName(currentVersion.GetVersionLabel());
                bool useVersionFileName = false;
                string versionFileName = string.Empty;
                if (SharePointListExporter.TaskSettings.FileOptions.VersionFileOption)
                {
                    versionFileName = task.Context.GetCustomVersionFileName(task.ItemName, currentVersion.GetVersionLabel());
                    useVersionFileName = true;
                }
                string destinationFolder = string.Empty;
                // Strips the list's own server-relative path to get the path inside the list. For
                // example, list "/sites/a/Docs" and item "/sites/a/Docs/x/y/f.txt" give
                // "x/y/f.txt". This call blocks on the list path result.
                string relativePath = itemPath.Substring(versionFile.GetList().GetServerRelativePath().Result.Length).Trim(new char[1] { '/' });
                string subFolder = string.Empty;
                // Keeps the text before the last ә table string as the subfolder, then swaps each
                // ә for the д table string used to join local paths.
                if (relativePath != "" && relativePath.Contains(StringTable.ә()))
                {
                    subFolder = relativePath.Substring(0, relativePath.LastIndexOf(StringTable.ә()));
                }
                if (subFolder.Contains(StringTable.ә()))
                {
                    subFolder = subFolder.Replace(StringTable.ә(), StringTable.д());
                }
                // For a folder target, the subfolder is taken from the item path starting at the
                // last '/' of the start folder's path. Without a start folder it starts at index
                // 0.
                if (task.ExportSettings.TargetItem.TargetKind == SharePointListExporter.ItemType.Folder)
                {
                    int startIndex = 0;
                    if (task.ExportSettings.TargetItem.StartFolder != null)
                    {
                        startIndex = task.ExportSettings.TargetItem.StartFolder.GetServerRelativePath().LastIndexOf('/');
                    }
                    subFolder = itemPath.Substring(startIndex);
                    subFolder = subFolder.Substring(0, subFolder.LastIndexOf(StringTable.ә()));
                    subFolder = subFolder.Replace(StringTable.ә(), StringTable.д());
                    // Without a root folder, the subfolder is instead the task's relative URL of
                    // the item's parent, i.e. the item path up to its last '/'.
                    if (!SharePointListExporter.TaskSettings.FolderOptions.CreateRootFolder)
                    {
                        string parentUrl = itemPath.Remove(itemPath.LastIndexOf('/'));
                        subFolder = task.GetRelativeUrl(parentUrl);
                    }
                }
                // A single-item target always exports straight into the job folder.
                if (task.ExportSettings.TargetItem.TargetKind == SharePointListExporter.ItemType.Item)
                {
                    subFolder = string.Empty;
                }
                string filePath = string.Empty;
                string jobFolder = task.JobKey;
                // A dynamic folder column is used only when none of the four folder-structure
                // options is set. The subfolder then comes from that column's value for this item
                // id.
                if (!task.ExportSettings.TargetItem.FolderExportOptions.ImportTopLevelOnly && !task.ExportSettings.TargetItem.FolderExportOptions.ImportWithFolderStructure && !task.ExportSettings.TargetItem.FolderExportOptions.ImportFolderStructureOnly && !task.ExportSettings.TargetItem.FolderExportOptions.DoNotImportAnyContent && !string.IsNullOrEmpty(task.ExportSettings.TargetItem.DynamicFolderColumn))
                {
                    subFolder = await task.Context.GetItemValueAsync(task.ExportSettings.TargetItem.DynamicFolderColumn.Trim(), Convert.ToInt64(versionFile.GetObjectId()));
                    // A column value that is an unsafe relative path aborts this version through
                    // the catch below, so the value can never place a file outside the job folder.
                    if (FileExporter.IsUnsafeRelativePath(subFolder.TrimStart(new char[1] { '\\' })))
                    {
                        throw new InvalidOperationException();
                    }
                }
                if (subFolder != "")
                {
                    if (subFolder.StartsWith(StringTable.д()))
                    {
                        subFolder = subFolder.TrimStart(new char[1] { '\\' });
                    }
                    if (useVersionFileName)
                    {
                        // With a custom version file name all versions share one folder. Otherwise
                        // each version gets its own versionFolder under the subfolder.
                        destinationFolder = jobFolder + StringTable.д() + subFolder;
                    }
                    else
                    {
                        destinationFolder = jobFolder + StringTable.д() + subFolder + StringTable.д() + versionFolder;
                    }
                    targetFolder = jobFolder + StringTable.д() + subFolder;
                    // When packaging is on and a zip writer already exists, the session id is
                    // placed before the version folder, so packaged output is grouped per session.
                    if (SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging && task.ZipWriter != null)
                    {
                        if (useVersionFileName)
                        {
                            destinationFolder = jobFolder + StringTable.д() + subFolder + StringTable.д() + task.SessionId;
                        }
                        else
                        {
                            destinationFolder = jobFolder + StringTable.д() + subFolder + StringTable.д() + task.SessionId + StringTable.д() + versionFolder;
                        }
                    }
                }
                else
                {
                    // With no subfolder the same rules apply, with paths built directly under the
                    // job folder.
                    destinationFolder = ((!useVersionFileName) ? (jobFolder + StringTable.д() + versionFolder) : jobFolder);
                    targetFolder = jobFolder;
                    if (SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging && task.ZipWriter != null)
                    {
                        if (useVersionFileName)
                        {
                            destinationFolder = jobFolder + StringTable.д() + task.SessionId;
                        }
                        else
                        {
                            destinationFolder = jobFolder + StringTable.д() + task.SessionId + StringTable.д() + versionFolder;
                        }
                    }
                }
                filePath = ((!useVersionFileName) ? (destinationFolder + StringTable.д() + task.ItemName) : (destinationFolder + StringTable.д() + versionFileName));
                targetPath = filePath;
                // With file-version or document-set packaging, existence is checked inside the
                // package file in targetFolder rather than on disk.
                if (SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging && (SharePointListExporter.TaskSettings.CompressionSettings.EnableFileVersionPackaging || SharePointListExporter.TaskSettings.CompressionSettings.EnableDocumentSetPackaging))
                {
                    string zipPath = Path.Combine(targetFolder, task.ItemName + StringTable.ReadText271());
                    await ResolveOverwriteAsync(zipPath, destinationFolder, true);
                }
                else
                {
                    await ResolveOverwriteAsync(targetPath, destinationFolder, false);
                }
                // Read after ResolveOverwriteAsync, so it records any renamed path. IsVersioned
                // reports whether the overwrite policy allowed the write.
                fileStatistics.Title = targetPath;
                fileStatistics.IsVersioned = canWrite;
                await DownloadToFileAsync(destinationFolder);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(task.LogId, StringTable.ReadText256(), StringTable.ReadText276(), new string[1] { ex.Message });
            }
        }

        /// <summary>
        /// Writes the version's content to targetPath. It tries the direct copy first and falls
        /// back to WriteContentAsync. The outcome goes into fileStatistics, and exceptions are
        /// turned into failed statuses rather than rethrown.
        /// </summary>
        private async Task DownloadToFileAsync(string folder)
        {
            try
            {
                // When the session flag csg is false nothing happens, and fileStatistics keeps
                // whatever the earlier steps set.
                if (!task.Session.csg)
                {
                    return;
                }
                if (canWrite)
                {
                    LongPathFile2.CreateDirectory(folder);
                    // Waits on the export throttle after creating the folder and before touching
                    // the file.
                    ExportHooks.AwaitThrottling();
                    if (LongPathFile.FileExists(targetPath))
                    {
                        // An existing file under the masking option must be released by the
                        // context before it can be reused. If the release fails, the version is
                        // marked failed before any stream is opened.
                        if (SharePointListExporter.TaskSettings.FileOptions.FileMaskingOption && !task.Context.ReleaseReservedPath(targetPath))
                        {
                            fileStatistics.Revision = -1;
                            fileStatistics.Owner = StringTable.ReadText264();
                            fileStatistics.Label = StringTable.ReadText265();
                            return;
                        }
                        // An existing file that will be overwritten is recorded with revision 3.
                        if (SharePointListExporter.TaskSettings.FileOptions.FileOverWriteOption)
                        {
                            fileStatistics.Revision = 3;
                            fileStatistics.Tag = StringTable.ReadText260();
                            fileStatistics.Owner = "";
                            fileStatistics.Label = StringTable.ReadText265();
                        }
                    }
                    using (FileStream stream = LongPathFile.CreateFileStream(targetPath))
                    {
                        try
                        {
                            // Counters are updated once the file stream is open and before any
                            // content is copied. A failed copy is therefore still counted as
                            // attempted and exported.
                            Interlocked.Increment(ref task.Session.TransferTally.AttemptTally);
                            Interlocked.Increment(ref task.ExportSettings.ItemDataRecord.RowCount);
                            Interlocked.Add(ref task.ExportSettings.ItemDataRecord.ExportedSize, currentVersion.GetObjectSize());
                            Interlocked.Add(ref task.Session.TransferTally.TotalByteCount, currentVersion.GetObjectSize());
                            fileStatistics.Author = targetPath;
                            task.HasVersions = true;
                            // The flag is checked again here. Returning inside the using block
                            // disposes the stream, and the size, metrics and date steps below are
                            // skipped.
                            if (!task.Session.csg)
                            {
                                return;
                            }
                            // Versions that support the Set feature copy their content straight
                            // into the stream. Only when that copy returns false is the web
                            // download used.
                            if (currentVersion.SupportsFeature(ExportVersion.FeatureSupported.Set))
                            {
                                if (!await currentVersion.CopyContentToAsync(stream))
                                {
                                    if (await WriteContentAsync(stream))
                                    {
                                        DiagnosticLogger.GetActiveLogWriter().WriteLine(task.LogId, StringTable.ReadText256(), StringTable.ReadText266(), new string[2] { StringTable.ReadText267(), currentVersion.GetVersionUrl() });
                                    }
                                    else
                                    {
                                        fileStatistics.Revision = -1;
                                        fileStatistics.Owner = StringTable.ReadText268();
                                        fileStatistics.Label = StringTable.ReadText265();
                                    }
                                }
                            }
                            else if (SharePointListExporter.TaskSettings.PreferRpcLegacyCallback || task.MatchesExcludedSuffix(targetPath))
                            {
                                if (await WriteContentAsync(stream))
                                {
                                    DiagnosticLogger.GetActiveLogWriter().WriteLine(task.LogId, StringTable.ReadText256(), StringTable.ReadText266(), new string[2] { StringTable.ReadText267(), currentVersion.GetVersionUrl() });
                                }
                                else
                                {
                                    fileStatistics.Revision = -1;
                                    fileStatistics.Owner = StringTable.ReadText268();
                                    fileStatistics.Label = StringTable.ReadText265();
                                }
                            }
                            else
                            {
                                // ResponseHeadersRead lets the body be streamed into the file as
                                // it arrives rather than buffered first. A null or unsuccessful
                                // response falls back to the web download.
                                using (HttpResponseMessage httpResponseMessage = await versionFile.GetHooks().SendGetAsync(currentVersion.GetVersionUrl(), HttpCompletionOption.ResponseHeadersRead, default(CancellationToken)))
                                {
                                    if (httpResponseMessage == null)
                                    {
                                        if (await WriteContentAsync(stream))
                                        {
                                            DiagnosticLogger.GetActiveLogWriter().WriteLine(task.LogId, StringTable.ReadText256(), StringTable.ReadText266(), new string[2] { StringTable.ReadText267(), currentVersion.GetVersionUrl() });
                                        }
                                        else
                                        {
                                            fileStatistics.Revision = -1;
                                            fileStatistics.Owner = StringTable.ReadText268();
                                            fileStatistics.Label = StringTable.ReadText265();
                                        }
                                    }
                                    else if (httpResponseMessage.IsSuccessStatusCode)
                                    {
                                        await httpResponseMessage.Content.CopyToAsync(stream);
                                    }
                                    else if (await WriteContentAsync(stream))
                                    {
                                        DiagnosticLogger.GetActiveLogWriter().WriteLine(task.LogId, StringTable.ReadText256(), StringTable.ReadText266(), new string[2] { StringTable.ReadText267(), currentVersion.GetVersionUrl() });
                                    }
                                    else
                                    {
                                        fileStatistics.Revision = -1;
                                        fileStatistics.Owner = StringTable.ReadText268();
                                        fileStatistics.Label = StringTable.ReadText265();
                                    }
                                }
                            }
                            // Any exception while copying is logged with the version URL and marks
                            // the version failed. The using block still disposes the stream.
                            stream.Close();
                        }
                        catch (Exception ex)
                        {
                            DiagnosticLogger.GetActiveLogWriter().WriteError(task.LogId, StringTable.ReadText256(), StringTable.ReadText269(), new string[3]
                            {
                                currentVersion.GetVersionUrl(),
                                StringTable.ReadText270(),
                                ex.Message
                            });
                            fileStatistics.Revision = -1;
                            fileStatistics.Owner = StringTable.ReadText268();
                            fileStatistics.Label = StringTable.ReadText265();
                        }
                    }
                    // Only successful writes are measured, counted in usage metrics and given file
                    // dates. A failure from any earlier step also skips this.
                    if (fileStatistics.Revision != -1)
                    {
                        long fileSize = LongPathFile.GetFileSize(targetPath);
                        Metrics.EvalLimitGuard.U8RgD((double)fileSize);
                        Metrics.UsageCounter.Begin();
                        Metrics.UsageCounter.Record(task.Session.SiteUrl, task.Session.ListName, (double)fileSize, 1.0, SharePointListExporter.TaskSettings.GetTaskName());
                        Metrics.UsageCounter.End();
                        // With file-version packaging, targetPath is pointed at the package file.
                        // The first worker to get here with no zip writer creates one and sets the
                        // task's zip path.
                        if (SharePointListExporter.TaskSettings.CompressionSettings.EnablePackaging && SharePointListExporter.TaskSettings.CompressionSettings.EnableFileVersionPackaging)
                        {
                            targetPath = Path.Combine(targetFolder, task.ItemName + StringTable.ReadText271());
                            if (task.ZipWriter == null)
                            {
                                task.ZipPath = targetFolder + StringTable.д() + task.SessionId;
                                task.ZipWriter = await task.ExportSettings.GetZipWriterAsync(targetPath);
                            }
                        }
                        // Both date arguments use the version's created time.
                        ItemExporter3.RetainFileDates(targetPath, task.LocaleId, currentVersion.GetCreated(), currentVersion.GetCreated(), task.LogId);
                    }
                }
            }
            catch (UnauthorizedAccessException ex2)
            {
                fileStatistics.Revision = -1;
                exportStatistics.Revision = -1;
                fileStatistics.Tag = StringTable.ReadText272();
                fileStatistics.Owner = StringTable.ReadText273();
                DiagnosticLogger.GetActiveLogWriter().WriteError(task.LogId, StringTable.ReadText256(), StringTable.ReadText274(), new string[1] { ex2.Message });
            }
            catch (IOException ex3)
            {
                fileStatistics.Revision = -1;
                exportStatistics.Revision = -1;
                fileStatistics.Tag = StringTable.ReadText272();
                fileStatistics.Owner = StringTable.ReadText275();
                DiagnosticLogger.GetActiveLogWriter().WriteError(task.LogId, StringTable.ReadText256(), StringTable.ReadText274(), new string[1] { ex3.Message });
            }
            catch (Exception ex4)
            {
                fileStatistics.Revision = -1;
                exportStatistics.Revision = -1;
                fileStatistics.Tag = StringTable.ReadText272();
                fileStatistics.Owner = string.Empty;
                DiagnosticLogger.GetActiveLogWriter().WriteError(task.LogId, StringTable.ReadText256(), StringTable.ReadText266(), new string[2] { ex4.Message, ex4.StackTrace });
            }
        }

        /// <summary>
        /// Downloads the version through the file's web hooks by URL and version label. Returns
        /// false on failure and logs the item path with the error.
        /// </summary>
        private async Task<bool> WriteContentAsync(FileStream stream)
        {
            bool written = false;
            string webUrl = string.Empty;
            string itemPath = string.Empty;
            try
            {
                webUrl = versionFile.GetList().GetWeb().GetObjectUrl();
                itemPath = await versionFile.GetServerRelativePath();
                string version = currentVersion.GetVersionLabel();
                string relativeUrl = new Uri(new Uri(webUrl), itemPath).OriginalString.Substring(webUrl.Length).TrimStart(new char[1] { '/' });
                written = versionFile.GetHooks().DownloadWebFile(webUrl, relativeUrl, true, version, stream);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(task.LogId, StringTable.ReadText256(), StringTable.ReadText263(), new string[2] { ex.Message, itemPath });
            }
            return written;
        }

        /// <summary>
        /// Decides what happens when the destination already exists: skip it, overwrite it, or move
        /// targetPath to a unique alternate name. A path is checked on disk, or an entry name
        /// inside a package when isZipped is set.
        /// </summary>
        private async Task ResolveOverwriteAsync(string path, string folder, bool isZipped)
        {
            try
            {
                string entryName = string.Empty;
                bool exists = true;
                fileStatistics.Tag = StringTable.ReadText258();
                if (isZipped)
                {
                    // The entry name is the last segment of folder joined with the item name. For
                    // example, folder "Job\\Sub\\2.0" and item "f.txt" give "2.0\\f.txt".
                    entryName = Path.Combine(folder.Substring(folder.LastIndexOf('\\') + 1), task.ItemName);
                    ZipArchiveEntry entry = null;
                    // With no live zip writer, the existing package at path is opened read-only
                    // and searched for a case-insensitive match. Otherwise the writer's own entry
                    // list is asked.
                    if (task.ZipWriter == null)
                    {
                        using (ZipArchive archive = ZipFile.OpenRead(path))
                        {
                            // Matched by the whole entry name, as ContainsEntry does, so only an
                            // entry with exactly this name counts as existing.
                            entry = archive.Entries.FirstOrDefault((ZipArchiveEntry x) => string.Equals(x.FullName, ZipArchiveWriter.NormalizeEntryName(entryName), StringComparison.InvariantCultureIgnoreCase));
                        }
                        exists = entry != null;
                    }
                    else
                    {
                        exists = task.ZipWriter.ContainsEntry(entryName);
                    }
                }
                else
                {
                    exists = LongPathFile.FileExists(path);
                }
                // The three options are checked in order, and only the first one that is set
                // applies. Do-not-overwrite wins over overwrite, and overwrite wins over masking.
                if (SharePointListExporter.TaskSettings.FileOptions.FileDoNotOverWriteOption)
                {
                    if (exists)
                    {
                        // A skip marks revision 0, bumps both skipped counters and clears
                        // canWrite, so DownloadToFileAsync writes nothing.
                        canWrite = false;
                        task.HasVersions = true;
                        fileStatistics.Tag = StringTable.ReadText259();
                        fileStatistics.Revision = 0;
                        exportStatistics.ListDescription = StringTable.ReadText259();
                        Interlocked.Increment(ref task.ExportSettings.ItemDataRecord.SkippedCount);
                        Interlocked.Increment(ref task.Session.TransferTally.SkippedTally);
                    }
                }
                else if (SharePointListExporter.TaskSettings.FileOptions.FileOverWriteOption)
                {
                    // Overwrite changes nothing when there is no existing file.
                    if (!exists)
                    {
                        return;
                    }
                    if (isZipped)
                    {
                        fileStatistics.Tag = StringTable.ReadText260();
                        fileStatistics.Revision = 1;
                        exportStatistics.Revision = 1;
                    }
                    else if (task.ZipWriter.DeleteEntry(entryName))
                    {
                        fileStatistics.Tag = StringTable.ReadText260();
                        fileStatistics.Revision = 3;
                        exportStatistics.Revision = 3;
                    }
                    else
                    {
                        DiagnosticLogger.GetActiveLogWriter().WriteWarning(task.LogId, StringTable.ReadText256(), StringTable.ReadText261(), new string[3]
                        {
                            StringTable.ReadText262(),
                            entryName,
                            path
                        });
                    }
                }
                else if (SharePointListExporter.TaskSettings.FileOptions.FileMaskingOption && exists)
                {
                    // Masking builds a distinct name from the author and editor titles and the
                    // version label. A missing detail gives an empty title.
                    ItemDetails listDetails = await versionFile.GetAuthorDetailsAsync();
                    ItemDetails folderDetails = await versionFile.GetEditorDetailsAsync();
                    string fileName = string.Empty;
                    if (isZipped)
                    {
                        List<string> writtenEntries = task.ZipWriter.WrittenEntries;
                        string itemPath = await versionFile.GetServerRelativePath();
                        // Inside a package the name must be unique among the entries already
                        // written. The item's own extension is then added to form the new
                        // targetPath.
                        fileName = task.Context.BuildUniqueAlternateName(writtenEntries, itemPath, listDetails?.Title ?? string.Empty, folderDetails?.Title ?? string.Empty, currentVersion.GetVersionLabel(), ZipArchiveWriter.NormalizeEntryName(entryName));
                        fileName = fileName.Trim();
                        targetPath = Path.Combine(folder, fileName + Path.GetExtension(await versionFile.GetItemName()));
                    }
                    else
                    {
                        // On disk, the context builds an alternate name and then a unique path
                        // inside folder, replacing targetPath.
                        string alternateName = task.Context.BuildAlternateFileName(targetPath, await versionFile.GetServerRelativePath(), listDetails?.Title ?? string.Empty, folderDetails?.Title ?? string.Empty, currentVersion.GetVersionLabel());
                        targetPath = task.Context.GetUniqueFilePath(targetPath, folder, alternateName);
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(task.LogId, StringTable.ReadText256(), StringTable.ReadText261(), new string[1] { ex.Message });
            }
        }

        /// <summary>
        /// Records this version's export in the session database. It looks for an existing row for
        /// this item id and version URL, then submits and enqueues one of two commands with the
        /// same six parameters.
        /// </summary>
        private async Task SaveSqliteRecordAsync()
        {
            try
            {
                DateTime exportedOn = DateTime.UtcNow;
                // The item id and the escaped, wrapped version URL are built into the lookup text.
                // The write commands below bind their values as parameters.
                string query = string.Format(StringTable.ReadText247() + versionFile.GetObjectId() + StringTable.ReadText248(), Converters.TextConverter.EscapeQueryLiteral(StringTable.ReadText249() + currentVersion.GetVersionUrl() + StringTable.ReadText249()));
                int count = 0;
                int matches = await task.Session.Database.ReadEntities<ItemVersionRecord>(new SQLiteCommand(query), delegate
                {
                    count++;
                });
                // No match selects the first command text. Any match selects the second.
                if (matches == 0)
                {
                    string cmdText = string.Format(StringTable.ReadText250(), StringTable.з());
                    SQLiteCommand sQLiteCommand = new SQLiteCommand(cmdText);
                    sQLiteCommand.Parameters.AddWithValue(StringTable.Щ(), versionFile.GetObjectId());
                    sQLiteCommand.Parameters.AddWithValue(StringTable.Ъ(), currentVersion.GetVersionUrl());
                    sQLiteCommand.Parameters.AddWithValue(StringTable.ReadText251(), targetPath);
                    // The database folder, the UTC export time and the version id are stored along
                    // with the id, URL and targetPath.
                    sQLiteCommand.Parameters.AddWithValue(StringTable.ReadText252(), Path.GetDirectoryName(SharePointListExporter.DatabasePath));
                    sQLiteCommand.Parameters.AddWithValue(StringTable.ReadText253(), exportedOn);
                    sQLiteCommand.Parameters.AddWithValue(StringTable.ReadText254(), currentVersion.GetObjectId().ToString());
                    await task.Session.Database.SubmitCommandAsync(sQLiteCommand);
                    await task.Session.Database.EnqueueWriteAsync(sQLiteCommand);
                }
                else
                {
                    string cmdText = string.Format(StringTable.ReadText255());
                    SQLiteCommand sQLiteCommand = new SQLiteCommand(cmdText);
                    sQLiteCommand.Parameters.AddWithValue(StringTable.Щ(), versionFile.GetObjectId());
                    sQLiteCommand.Parameters.AddWithValue(StringTable.Ъ(), currentVersion.GetVersionUrl());
                    sQLiteCommand.Parameters.AddWithValue(StringTable.ReadText251(), targetPath);
                    sQLiteCommand.Parameters.AddWithValue(StringTable.ReadText252(), Path.GetDirectoryName(SharePointListExporter.DatabasePath));
                    sQLiteCommand.Parameters.AddWithValue(StringTable.ReadText253(), exportedOn);
                    sQLiteCommand.Parameters.AddWithValue(StringTable.ReadText254(), currentVersion.GetObjectId().ToString());
                    await task.Session.Database.SubmitCommandAsync(sQLiteCommand);
                    await task.Session.Database.EnqueueWriteAsync(sQLiteCommand);
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(task.LogId, StringTable.ReadText256(), StringTable.ReadText257(), new string[1] { ex.Message });
            }
        }

        /// <summary>
        /// Adds three metadata rows for this version, keyed by its label: the decoded item folder
        /// URL, the decoded item URL, and the local target path. The path row is left empty for
        /// lists that are not document libraries.
        /// </summary>
        private void AddMetadataEntries()
        {
            try
            {
                ExportedFileInfo folderEntry = new ExportedFileInfo
                {
                    LocalPath = currentVersion.GetVersionLabel(),
                    ServerUrl = StringTable.ReadText352(),
                    FolderName = HttpUtility.UrlDecode(itemUrl.Substring(0, itemUrl.LastIndexOf('/')))
                };
                task.ActionItems.Add(folderEntry);
                ExportedFileInfo urlEntry = new ExportedFileInfo
                {
                    LocalPath = currentVersion.GetVersionLabel(),
                    ServerUrl = StringTable.Π(),
                    FolderName = HttpUtility.UrlDecode(itemUrl)
                };
                task.ActionItems.Add(urlEntry);
                ExportedFileInfo pathEntry = new ExportedFileInfo
                {
                    LocalPath = currentVersion.GetVersionLabel(),
                    ServerUrl = StringTable.Σ(),
                    FolderName = ((versionFile.GetList().__n44743630dc4ac83e8f128480() == Pelvera.SharePoint.Core.SPBaseType.DocumentLibrary) ? targetPath : string.Empty)
                };
                task.ActionItems.Add(pathEntry);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(task.LogId, StringTable.ReadText256(), StringTable.ReadTextAt28848Length32(), new string[1] { ex.Message });
            }
        }

        /// <summary>
        /// Copies the final fileStatistics into one action-log row, so the row shows the skip,
        /// overwrite or failure chosen by the earlier steps.
        /// </summary>
        private void LogActionEntry()
        {
            try
            {
                ActionLogEntry entry = new ActionLogEntry
                {
                    SourceIndex = fileStatistics.VersionCount,
                    ActionSourceAbsoluteURL = sourceUrl,
                    ActionSourceBaseURL = fileStatistics.Path,
                    ActionItemName = task.ItemName,
                    ActionDestination = targetPath,
                    ActionFileVersion = currentVersion.GetVersionLabel(),
                    ActionFileSize = fileStatistics.ByteCount.ToString(),
                    ActionResult = fileStatistics.Revision,
                    ActionRemarks = fileStatistics.Owner,
                    ActionResolutionTip = fileStatistics.Label,
                    ActionStatus = fileStatistics.Tag,
                    ActionItemType = fileStatistics.ItemCount,
                    ActionID = versionFile.GetObjectId()
                };
                task.Session.LogItemRecord(entry);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(task.LogId, StringTable.ReadText256(), StringTable.ReadTextAt28236Length42(), new string[1] { ex.Message });
            }
        }

        /// <summary>
        /// Resolves this version's referrer value, caches it under the decoded URL path, and writes
        /// the extended statistics row.
        /// </summary>
        private void UpdateStatistics()
        {
            try
            {
                // The cache is looked up by target index. When none exists, a new one is used for
                // this call and is not added to the session map.
                task.Session.ResolutionCachesByPage.TryGetValue(task.ExportSettings.TargetItem.TargetIndex, out resolutionCaches);
                if (resolutionCaches == null)
                {
                    resolutionCaches = new ResolutionCaches();
                }
                ReferrerResolver resolver = new ReferrerResolver(resolutionCaches.UrlNameMap, versionFile);
                string id = string.Empty;
                string key = new Uri(sourceUrl).AbsolutePath;
                key = HttpUtility.UrlDecode(key);
                // The resolver fills id through the ref argument and returns the value. TryAdd
                // keeps the first value stored for a key, so later versions with the same path do
                // not replace it.
                string value = resolver.ResolveFromQuery(ref id);
                resolutionCaches.UrlNameMap.TryAdd(key, value);
                exportStatistics.ContentType = value;
                exportStatistics.Tag = id;
                exportStatistics.ListDescription = fileStatistics.Tag;
                exportStatistics.SiteTitle = targetPath;
                exportStatistics.OutputFolder = fileStatistics.ByteCount.ToString();
                exportStatistics.SiteUrl = currentVersion.GetVersionLabel();
                exportStatistics.Status = versionFile.GetObjectId();
                exportStatistics.ListUrl = task.ItemName;
                exportStatistics.Level = 0;
                exportStatistics.Owner = "";
                exportStatistics.Author = "";
                // The final revision comes from fileStatistics and replaces any value set on
                // exportStatistics earlier.
                exportStatistics.Revision = fileStatistics.Revision;
                exportStatistics.ListTitle = sourceUrl;
                exportStatistics.ExitCode = 0;
                exportStatistics.Category = "";
                exportStatistics.FolderPath = StringTable.Ε();
                exportStatistics.Notes = string.Empty;
                exportStatistics.TotalBytes = fileStatistics.ByteCount;
                // Exported bytes are recorded only for a positive revision, such as an overwrite.
                // Skips (0) and failures (-1) leave them unset.
                if (exportStatistics.Revision > 0)
                {
                    exportStatistics.ExportedBytes = fileStatistics.ByteCount;
                }
                task.Session.ExtendedLog.WriteEntry(exportStatistics);
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(task.LogId, StringTable.ReadText256(), StringTable.DecodeAt23390Len54(), new string[1] { ex.Message });
            }
        }
    }
}
