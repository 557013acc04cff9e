using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Threading.Tasks;
using System.Threading.Tasks.Dataflow;
using App.Resources;
using Diagnostics2;
using FileSystem;

namespace ExportTasks
{
    /// <summary>
    /// Writes exported temp folders into zip archives
    /// </summary>
    internal class ZipArchiveWriter : IDisposable
    {
        /// <summary>
        /// Archive
        /// </summary>
        internal ZipArchive Archive;

        /// <summary>
        /// Queue of temp folder paths
        /// </summary>
        private BufferBlock<string> folderBuffer;

        /// <summary>
        /// Processes the queued temp folders
        /// </summary>
        private ActionBlock<string> folderProcessor;

        /// <summary>
        /// Entries in the archive
        /// </summary>
        private List<string> entries;

        /// <summary>
        /// Whether an existing archive was opened
        /// </summary>
        private bool isUpdateMode;

        /// <summary>
        /// Current zip file with path
        /// </summary>
        private string zipFilePath = string.Empty;

        /// <summary>
        /// Zip file created date
        /// </summary>
        private DateTime createdDate = DateTime.Now;

        /// <summary>
        /// Zip file Last modified
        /// </summary>
        private DateTime modifiedDate = DateTime.Now;

        /// <summary>
        /// Size of files added in Update mode that are not yet written to disk
        /// </summary>
        private long pendingSize = 0;

        /// <summary>
        /// ZipArchiveWriter
        /// </summary>
        /// <param name="filePath">Current zip file path</param>
        internal ZipArchiveWriter(string filePath)
        {
            // The path is kept so the no-argument OpenArchive and Dispose work on it; when an
            // archive splits, it is replaced by the name of the newest part.
            zipFilePath = filePath;
            isUpdateMode = false;
            entries = new List<string>();
            folderBuffer = new BufferBlock<string>();
            // Every queued folder is first packed and then deleted, so a folder is only removed
            // after all its files have been tried.
            folderProcessor = new ActionBlock<string>((tempFolderPath) =>
            {
                AddFolderToArchive(tempFolderPath);
                DeleteTempFolder(tempFolderPath);
            }, new ExecutionDataflowBlockOptions { BoundedCapacity = 1, MaxDegreeOfParallelism = 1 }
            );
            // PropagateCompletion lets ProcessAsync complete only the buffer; the processor then
            // finishes once everything already queued has run.
            folderBuffer.LinkTo(folderProcessor, new DataflowLinkOptions { PropagateCompletion = true });
        }

        /// <summary>
        /// OpenArchive
        /// </summary>
        internal void OpenArchive()
        {
            // OpenArchive must be called before any folder is queued, or Archive is still null
            // when the first file is added.
            OpenArchive(zipFilePath);
        }

        /// <summary>
        /// OpenArchive
        /// </summary>
        /// <param name="filePath">Current zip file path</param>
        private void OpenArchive(string filePath)
        {
            // An empty path is only logged, so Archive stays as it was, and may still be null.
            if (string.IsNullOrWhiteSpace(filePath))
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.ReadZipWriterSource(), StringTable.DecodeAt12010Len24(), StringTable.DecodeAt11228Len42());
                return;
            }
            try
            {
                // The current archive is disposed before a new one is opened, because ZipArchive
                // only writes out its data when it is disposed. It is also set to null so that if
                // Open fails, nothing goes on writing to the old, disposed archive.
                if (Archive != null)
                {
                    Archive.Dispose();
                    Archive = null;
                }
                pendingSize = 0;
                // An existing file is opened in Update mode so its entries are kept, and their
                // names are loaded into entries so ContainsEntry and DeleteEntry can see them. A
                // new file holds nothing, so the list is only cleared.
                if (LongPathFile.FileExists(filePath))
                {
                    DiagnosticLogger.GetInstance().WriteLine(Guid.Empty, StringTable.ReadZipWriterSource(), StringTable.DecodeAt12010Len24(), StringTable.DecodeAt30516Len36(), filePath);
                    Archive = ZipFile.Open(filePath, ZipArchiveMode.Update);
                    isUpdateMode = true;
                    entries.Clear();
                    entries.AddRange(from entry in Archive.Entries select entry.FullName);
                }
                else
                {
                    Archive = ZipFile.Open(filePath, ZipArchiveMode.Create);
                    isUpdateMode = false;
                    entries.Clear();
                }
            }
            catch (Exception ex)
            {
                // If the open fails, the error is logged and passed on to the caller, and Archive
                // stays null.
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.ReadZipWriterSource(), StringTable.DecodeAt12010Len24(), filePath, ex.Message);
                throw;
            }
        }

        /// <summary>
        /// QueueAsync
        /// </summary>
        /// <param name="tempFolderPath">Temp folder path</param>
        /// <returns>Whether the path was accepted</returns>
        internal Task<bool> QueueAsync(string tempFolderPath)
        {
            // The result is false if the buffer has already been completed, that is, if
            // ProcessAsync has already run.
            return folderBuffer.SendAsync(tempFolderPath);
        }

        /// <summary>
        /// ProcessAsync
        /// </summary>
        /// <returns>Task</returns>
        internal async Task ProcessAsync()
        {
            try
            {
                // This is called once, after the last folder is queued. Afterwards QueueAsync no
                // longer accepts paths.
                folderBuffer.Complete();
                // Errors from the action are caught inside AddFolderToArchive, so a fault seen
                // here comes from the dataflow blocks themselves.
                await Task.WhenAll(new Task[] { folderBuffer.Completion, folderProcessor.Completion });
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.ReadZipWriterSource(), StringTable.ReadProcessMethodName(), ex.Message);
            }
        }

        /// <summary>
        /// WrittenEntries
        /// </summary>
        internal List<string> WrittenEntries { get { return entries; } }

        /// <summary>
        /// AddFolderToArchive
        /// Temp folder path
        /// </summary>
        private void AddFolderToArchive(string tempFolderPath)
        {
            try
            {
                // The size starts at zero for each folder, so no split happens before the first
                // file of a folder, even if the archive is already over the limit.
                long currentFileSize = 0;
                int index = 0;
                // Loop all file in temp folder
                foreach (string filePath in Directory.EnumerateFiles(tempFolderPath, StringTable.ReadSearchPattern(), SearchOption.AllDirectories))
                {
                    try
                    {
                        // Get it's sub folder path
                        string fileSubFolderPath = filePath.Replace(tempFolderPath, "").TrimStart('\\');
                        //// Larger that 1.8GB will be create a new Zip file
                        if (IsSizeLimitReached(currentFileSize))
                        {
                            // index starts again at zero for each folder, so the part numbers are
                            // counted within a single folder.
                            index++;
                            // The new name keeps everything before the last match of the
                            // separator, then adds a marker, the part number and a suffix. Any
                            // text after that match is dropped from the name.
                            zipFilePath = zipFilePath.Substring(0, zipFilePath.LastIndexOf(StringTable.ReadText271())) + StringTable.DecodeAt1810Len2() + index.ToString() + StringTable.DecodeAt9892Len10();
                            // This also clears entries, so names from earlier parts are no longer
                            // found by ContainsEntry.
                            OpenArchive(zipFilePath);
                        }
                        // Zip support only / not \
                        string decompressedItemPath = NormalizeEntryName(fileSubFolderPath);
                        // Add file into zip through sub folder path
                        Archive.CreateEntryFromFile(filePath, decompressedItemPath, CompressionLevel.Optimal);
                        if (isUpdateMode)
                        {
                            pendingSize += new FileInfo(filePath).Length;
                        }
                        // Add into list the value
                        entries.Add(decompressedItemPath);
                        string cwi = string.Empty;
                        // The source file is deleted as soon as it has been added, so temp space
                        // is freed file by file. If adding fails, the delete is skipped and the
                        // file stays until DeleteTempFolder runs.
                        LongPathFile.DeleteFile(filePath, out cwi);
                        // The size is read from the file on disk. Data ZipArchive has not yet
                        // flushed is not counted, so the split can come later than the limit. In
                        // Update mode nothing is written until dispose, so the added file sizes
                        // are counted as well.
                        FileInfo fileInfo = new FileInfo(zipFilePath);
                        currentFileSize = fileInfo.Length + pendingSize;
                    }
                    catch (Exception ex)
                    {
                        DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.ReadZipWriterSource(), StringTable.DecodeAt1758Len32(), filePath, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.ReadZipWriterSource(), StringTable.DecodeAt1758Len32(), ex.Message);
            }
        }

        /// <summary>
        /// IsUpdateMode
        /// </summary>
        internal bool IsUpdateMode { get { return isUpdateMode; } }

        /// <summary>
        /// NormalizeEntryName
        /// Decompresses item's full path into decompressed path
        /// </summary>
        /// <param name="filePath">zip item's full path</param>
        /// <returns>full path with decompressed name</returns>
        internal static string NormalizeEntryName(string filePath)
        {
            // Only the separator changes: "x\y.doc" becomes "x/y.doc". Letter case is kept.
            return filePath.Replace('\\', '/');
        }

        /// <summary>
        /// ContainsEntry
        /// </summary>
        /// <param name="filePath">File path</param>
        /// <returns>true or fasle list contain item</returns>
        internal bool ContainsEntry(string filePath)
        {
            string searchPath = NormalizeEntryName(filePath);
            // The match ignores case, so "A/b.txt" and "a/B.txt" count as the same entry. The list
            // is searched in a straight line, one name at a time.
            return entries.FirstOrDefault(storagePath => string.Equals(storagePath, searchPath, StringComparison.InvariantCultureIgnoreCase)) != null;
        }

        /// <summary>
        /// DeleteEntry
        /// </summary>
        /// <param name="filePath">File path</param>
        /// <returns>true or false if have the file in zip</returns>
        internal bool DeleteEntry(string filePath)
        {
            bool isRemove = false;
            try
            {
                // Entries can only be deleted in Update mode. In Create mode this always returns
                // false.
                if (isUpdateMode)
                {
                    string searchPath = NormalizeEntryName(filePath);
                    // GetEntry matches the exact name, while ContainsEntry ignores case, so an
                    // entry one method finds may not be found by the other.
                    ZipArchiveEntry entry = Archive.GetEntry(searchPath);
                    // Deleting from the archive does not remove the name from entries.
                    if (entry != null)
                    {
                        entry.Delete();
                        isRemove = true;
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.ReadZipWriterSource(), StringTable.DecodeAt8880Len22(), filePath, zipFilePath, ex.Message);
            }
            return isRemove;
        }

        /// <summary>
        /// IsSizeLimitReached
        /// </summary>
        /// <param name="currentFileSize">Current zip file</param>
        /// <returns>Zip file size</returns>
        private bool IsSizeLimitReached(long currentFileSize)
        {
            bool result = false;
            try
            {
                // Zero or a negative size never counts as full.
                if (currentFileSize > 0)
                {
                    // Whole megabytes are compared: 1800 MiB is 1,887,436,800 bytes, and anything
                    // below that rounds down below the limit.
                    if (currentFileSize / 1024 / 1024 >= 1800)
                    {
                        result = true;
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.ReadZipWriterSource(), StringTable.DecodeAt8544Len32(), ex.Message);
            }
            return result;
        }

        /// <summary>
        /// DeleteTempFolder
        /// </summary>
        /// <param name="tempFolderPath">Temp folder path</param>
        private void DeleteTempFolder(string tempFolderPath)
        {
            // The folder and everything still inside it, including files that failed to pack, are
            // removed.
            LongPathFile2.DirectoryDelete(tempFolderPath, true);
        }

        /// <summary>
        /// Disposes the object resources
        /// </summary>
        public void Dispose()
        {
            // The archive is disposed first, so its last data is written to disk before the file
            // dates are set; otherwise the final write would overwrite the last-write time.
            if (Archive != null)
            {
                Archive.Dispose();
                Archive = null;
            }
            // Keep the selected Create Date
            if (SharePointListExporter.TaskSettings.FileOptions.RetainCreatedDate)
            {
                LongPathFile2.SetCreationTime(zipFilePath, createdDate);
            }
            // Keep the selected Last Modified Date
            if (SharePointListExporter.TaskSettings.FileOptions.RetainModifiedDate)
            {
                LongPathFile.SetLastWriteTime(zipFilePath, modifiedDate);
            }
        }
    }
}
