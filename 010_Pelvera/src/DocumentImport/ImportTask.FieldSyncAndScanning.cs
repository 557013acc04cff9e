/*
 * Keeps the running statistics of an import job and sends collected field values back to the
 * destination list. SyncFieldValues turns a handler's stack of column values into one batched XML
 * command, sends it through the Lists proxy's UpdateList, then disposes the proxy and the handler.
 * The Record and ScanFolder methods each bump shared counters (ErrorCount, SkippedCount, the byte
 * totals and the source and target tallies), add ResultReader entries one per counted item, and
 * write a status row through MetadataWriter. The folder variants call CollectFolderStats, which
 * walks a directory according to defaultActivity and returns file count, folder count and size in
 * one ListInfo. Most methods catch exceptions, log them through ErrorLog and return normally;
 * FormatElapsedTime returns an empty string instead, and BuildServerRelativeUrl lets exceptions
 * propagate.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Net;
using System.Security;
using System.Text;
using System.Web;
using System.Web.Services.Protocols;
using System.Xml;

using App.IO;
using Pelvera.Dockit.Importing.ListManagement;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;

using Messages = Resources.Messages;

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
    {
        /// <summary>
        /// Sends only when the handler has at least one column in FillInFildStack. The early return
        /// still runs the finally block, so a non-null handler is disposed even when nothing is
        /// sent, and the caller must not reuse it after this call.
        /// </summary>
        private void SyncFieldValues(SiteHandler handler, ICredentials credentials)
        {
            Lists listWebSvr = null;

            XmlDocument msgXML = null;
            XmlNode cmdNode = null;

            try
            {
                if (handler == null || handler.FillInFildStack.Keys.Count <= 0)
                {
                    return;
                }

                // The proxy URL is the destination site's URL with the service path from Messages
                // appended, and the proxy authenticates with the credentials passed in.
                listWebSvr = new Lists { Url = string.Concat(handler.Destination.GetSite().GetUrl(), Messages.ListsServicePath()), Credentials = credentials };

                // Attaches the site's cookie container to the freshly built proxy before
                // UpdateList is called further down.
                handler.Destination.GetSite().RequestManager.AttachCookieContainer(listWebSvr, handler.Destination.GetSite().GetUrl());

                msgXML = new XmlDocument();
                // Only the element is created here. Its content is set from queryString after the
                // loop, and it is never appended to msgXML.
                cmdNode = msgXML.CreateNode(XmlNodeType.Element, Messages.MethodElementName(), string.Empty);

                var queryString = new StringBuilder();

                // Numbers the method blocks in the batch: the first block emitted gets 1 and the
                // next gets 2, while columns that are skipped do not consume a number.
                var setDefaultCount = 1;

                foreach (ColumnMapping doc in handler.FillInFildStack.Keys)
                {
                    // && binds tighter than ||, so a column qualifies when the append type is
                    // AlwaysAddNewValues, or when it is UseSharePointDefault and the column itself
                    // uses a default value; any other append type skips every column.
                    if (ImportSettings.ImportOptions.FillInAppendType == FillInFieldAppendType.AlwaysAddNewValues
                        || ImportSettings.ImportOptions.FillInAppendType == FillInFieldAppendType.UseSharePointDefault && doc.UsesDefaultValue())
                    {
                        StringCollection defaultvalues = handler.FillInFildStack[doc];

                        // A block is written only when the number of collected values differs from
                        // the number of elements named by DefaultValueTagName in the column's
                        // details node. For example, 3 values against 3 elements skips the column,
                        // while 4 against 3 writes it.
                        if (defaultvalues.Count != doc.GetDocumentDetailsNode().GetElementsByTagName(Messages.DefaultValueTagName()).Count)
                        {
                            queryString.Append(
                                string.Concat(Messages.MethodStartPrefix(), setDefaultCount++, Messages.MethodStartSuffix()));

                            XmlElement currNode = doc.GetDocumentDetailsNode();
                            queryString.Append(Messages.SetListStart());

                            // Every attribute of the existing details node is copied as name,
                            // separator and quoted value, so the rewritten definition carries the
                            // column's current attributes.
                            foreach (XmlAttribute attr in currNode.Attributes)
                            {
                                queryString.Append(
                                    string.Concat(
                                        attr.Name,
                                        Messages.AttributeSeparator(),
                                        StringFormat.Quotes(attr.Value),
                                        Messages.AttributeSuffix()));
                            }

                            queryString.Append(Messages.BatchStart());

                            queryString.Append(Messages.MethodOpen());

                            // Each value is HTML-encoded, so characters such as < and & cannot
                            // break the markup that later becomes the command's InnerXml.
                            foreach (string defaultvalue in defaultvalues)
                            {
                                queryString.Append(string.Concat(Messages.FieldPrefix(), HttpUtility.HtmlEncode(defaultvalue), Messages.FieldSuffix()));
                            }

                            queryString.Append(Messages.BatchEnd());

                            // The row element is optional; when the details node has no child of
                            // that name, the block simply omits it.
                            XmlElement slNode = currNode[Messages.RowElementName()];

                            if (slNode != null)
                            {
                                queryString.Append(string.Concat(Messages.RowPrefix(), HttpUtility.HtmlEncode(slNode.InnerText), Messages.RowSuffix()));
                            }

                            queryString.Append(Messages.SetListEnd());
                            queryString.Append(Messages.MethodEnd());
                        }
                    }
                }

                // An empty builder means no column qualified, and no web request is made.
                if (queryString.Length > 0)
                {
                    // Setting InnerXml parses the accumulated text; malformed markup throws
                    // XmlException here, and the general catch logs it.
                    cmdNode.InnerXml = queryString.ToString();

                    // The destination's parent list, as text, names the list; the command goes in
                    // the fourth argument and every other argument is null.
                    listWebSvr.UpdateList(handler.Destination.GetParentList().ToString(), null, null, cmdNode, null, null);
                }
            }
            catch (SoapException se)
            {
                // SOAP faults are logged with their message and swallowed, like all other
                // exceptions below, so the caller cannot tell whether the update was applied.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.SyncFieldValuesError(), se.Message);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.SyncFieldValuesError(), ex.Message);
            }
            finally
            {
                // Cleanup runs on success, failure and the early return alike: the proxy is
                // disposed and nulled, and the handler passed in is disposed.
                if (listWebSvr != null)
                {
                    listWebSvr.Dispose();
                    listWebSvr = null;
                }
                if (handler != null)
                {
                    handler.Dispose();
                }
                msgXML = null;
                cmdNode = null;
            }
        }

        /// <summary>
        /// Gets the current logged on user
        /// </summary>
        private void InitializeTitle()
        {
            // TargetTableName takes the license's current login name when a License exists. The
            // check below then replaces a null or empty value, which includes the case of no
            // License, with the default title.
            try
            {
                if (License != null)
                {
                    TargetTableName = License.GetCurrentUserLoginName();
                }

                if (string.IsNullOrEmpty(TargetTableName))
                {
                    TargetTableName = Messages.DefaultTitle();
                }
            }
            catch (Exception ex)
            {
                // If the license lookup throws, the error is logged, TargetTableName keeps what it
                // held before, and the default-title fallback is skipped.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.InitializeTitleError(), ex.Message);
            }
        }

        /// <summary>
        /// Updates the file count based on the condition in which the count should be updated
        /// </summary>
        /// <param name="jobId">The job id.</param>
        /// <param name="fileName">Name of the file.</param>
        /// <param name="fullPathOfDocInFlatAPI">The full path of doc in flat API.</param>
        /// <param name="dfsFullURL">The DFS full URL.</param>
        private void RecordFileEntry(int jobId, string fileName, string fullPathOfDocInFlatAPI, string dfsFullURL)
        {
            // Classifies the path in order. A basic or alternate task type counts it as a file of
            // size 0 without touching the disk. Otherwise an existing file is counted with its
            // size, and an existing directory is counted as a folder and walked for its contents.
            int tempDocId = jobId;
            string strFileName = fileName;
            try
            {
                if (TaskType == Messages.BasicTaskType() || TaskType == Messages.AlternateTaskType())
                {
                    ErrorCount++;
                    MetadataWriter.RecordStatus(tempDocId, Messages.SourceCategory(), 1, true, 0);
                    ResultReader.AddEntry(fullPathOfDocInFlatAPI, Messages.FileCountKey(), 0, 0);
                }
                else if (FileHelper.FileExists(strFileName))
                {
                    ErrorCount++;
                    // The size from FileHelper passes through BytesToKilobytes before it reaches
                    // skippedBytes, the status row and the size entry.
                    double dblFileSize = BytesToKilobytes(FileHelper.GetFileSize(strFileName));

                    skippedBytes += dblFileSize;
                    MetadataWriter.RecordStatus(tempDocId, Messages.SourceCategory(), 1, true, dblFileSize);

                    ResultReader.AddEntry(fullPathOfDocInFlatAPI, Messages.FileSizeKey(), dblFileSize, 0);
                    ResultReader.AddEntry(fullPathOfDocInFlatAPI, Messages.FileCountKey(), 0, 0);
                }
                else if (FileSystemHelper.DirectoryExists(strFileName))
                {
                    ListInfo docInformation = null;
                    SkippedCount++;
                    ResultReader.AddEntry(fullPathOfDocInFlatAPI, Messages.FolderCountKey(), 0, 0);
                    if (TaskType != Messages.BasicTaskType())
                    {
                        // Passes depth -1 and empty destination arguments, with the file path as
                        // the directory to walk; the counts returned depend on the current
                        // defaultActivity.
                        docInformation = CollectFolderStats(
                            fullPathOfDocInFlatAPI,
                            strFileName,
                            -1,
                            string.Empty,
                            string.Empty, string.Empty);

                        // ResultReader receives counts as repeated entries, one per item. With
                        // folderCount 3 and fileCount 5, this adds 3 more folder entries (4 with
                        // the one above) and 5 file entries.
                        for (int i = 0; i < docInformation.folderCount; i++)
                        {
                            ResultReader.AddEntry(fullPathOfDocInFlatAPI, Messages.FolderCountKey(), 0, 0);
                        }

                        for (int j = 0; j < docInformation.fileCount; j++)
                        {
                            ResultReader.AddEntry(fullPathOfDocInFlatAPI, Messages.FileCountKey(), 0, 0);
                        }

                        // The folder's whole size goes in as a single size entry.
                        ResultReader.AddEntry(fullPathOfDocInFlatAPI, Messages.FileSizeKey(), docInformation.size, 0);

                        skippedBytes += docInformation.size;
                        // The double counts are truncated to int before they are added to the
                        // shared counters.
                        SkippedCount += (int)docInformation.folderCount;
                        ErrorCount += (int)docInformation.fileCount;

                        // The folder figure is 1 + folderCount so that it includes the top folder
                        // itself: 3 subfolders are recorded as 4.
                        MetadataWriter.RecordStatus(tempDocId, Messages.SourceCategory(), docInformation.fileCount, Messages.SourceSubCategory(), 1 + docInformation.folderCount, docInformation.size);
                    }
                }

                // Reached by every call that does not throw, including a path that is neither a
                // file nor a directory, which adds nothing else.
                RejectedCount++;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.RecordFileEntryError(), ex.Message);
            }
        }

        /// <summary>
        /// Updates the file count and size.
        /// </summary>
        /// <param name="jobId">The job id.</param>
        /// <param name="fileName">Name of the file.</param>
        /// <param name="fileSize">Size of the file.</param>
        private void RecordFileWithSize(int jobId, string fileName, double fileSize)
        {
            string strFilePath = fileName;
            double dblFileSize = fileSize;
            int tempDocId = jobId;
            try
            {
                // Counts one file with a size supplied by the caller. Unlike RecordFileEntry, no
                // conversion happens here, so fileSize must already be in the unit the other
                // totals use.
                ErrorCount++;
                skippedBytes += dblFileSize;
                ResultReader.AddEntry(strFilePath, Messages.FileCountKey(), 0, 0);
                ResultReader.AddEntry(strFilePath, Messages.FileSizeKey(), dblFileSize, 0);
                MetadataWriter.RecordStatus(tempDocId, Messages.SourceCategory(), 1, true, fileSize);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.RecordFileWithSizeError(), ex.Message);
            }
        }

        /// <summary>
        /// Updates the destination site statistics for files.
        /// </summary>
        /// <param name="jobId">The job id.</param>
        /// <param name="fileName">Name of the file.</param>
        /// <param name="fileSize">Size of the file.</param>
        private void RecordFolderWithSize(int jobId, string fileName, double fileSize)
        {
            string strFilePath = fileName;
            double dblFileSize = fileSize;
            int tempDocId = jobId;
            try
            {
                // Counts one file on the target side: it bumps sourceFailed and migratedBytes,
                // adds target file count and size entries, and records under TargetCategory with
                // the size as given.
                sourceFailed++;
                migratedBytes += dblFileSize;
                ResultReader.AddEntry(strFilePath, Messages.TargetFileCountKey(), 0, 0);
                ResultReader.AddEntry(strFilePath, Messages.TargetFileSizeKey(), dblFileSize, 0);

                MetadataWriter.RecordStatus(tempDocId, Messages.TargetCategory(), 1, true, fileSize);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.RecordFolderWithSizeError(), ex.Message);
            }
        }

        /// <summary>
        /// Updates the item count and size.
        /// </summary>
        /// <param name="jobId">The job id.</param>
        /// <param name="fileName">Name of the file.</param>
        /// <param name="fileSize">Size of the file.</param>
        private void RecordItemWithSize(int jobId, string fileName, double fileSize)
        {
            string strFilePath = fileName;
            double dblFileSize = fileSize;
            int tempDocId = jobId;
            try
            {
                // Same pattern as RecordFolderWithSize, but counted in sourceDone and
                // duplicateBytes and reported under the item count and item size keys.
                sourceDone++;
                duplicateBytes += dblFileSize;
                ResultReader.AddEntry(strFilePath, Messages.ItemCountKey(), 0, 0);
                ResultReader.AddEntry(strFilePath, Messages.ItemSizeKey(), dblFileSize, 0);

                MetadataWriter.RecordStatus(tempDocId, Messages.TargetCategory(), 1, true, fileSize);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.RecordItemWithSizeError(), ex.Message);
            }
        }

        /// <summary>
        /// Updates the source folder count and statistics.
        /// </summary>
        /// <param name="jobId">The job id.</param>
        /// <param name="filePath">The file path.</param>
        /// <param name="sourceFilePath">The source file path.</param>
        /// <param name="destinationFilePath">The destination file path.</param>
        /// <param name="destinationDocumentPath">The destination document path.</param>
        private void ScanFolderWithFilter(int jobId, string filePath, string sourceFilePath, string destinationFilePath, string destinationDocumentPath)
        {
            int tempJobId = jobId;
            string strTempSourceDocLocation = string.Empty;
            string strFilePath = filePath;
            string strSourceFilepath = sourceFilePath;
            string strDestinationFilepath = destinationFilePath;
            string strDestinationDocumentPath = destinationDocumentPath;
            string strTempDestDocLoc1 = Messages.FilterDocumentPath1();
            string strTempDestDocLoc2 = Messages.FilterDocumentPath2();
            ListInfo docInformation = null;
            try
            {
                // Counting happens only when a destination file path is given; otherwise the path
                // is reported once under the missing-source key and no counter changes.
                if (!string.IsNullOrEmpty(strDestinationFilepath))
                {
                    SkippedCount++;
                    ResultReader.AddEntry(strFilePath, Messages.FolderCountKey(), 0, 0);
                    if (TaskType != Messages.BasicTaskType())
                    {
                        // The location handed to CollectFolderStats is filePath when no source
                        // path is given and the destination path otherwise; the directory actually
                        // walked is always the source path argument.
                        if (string.IsNullOrEmpty(strSourceFilepath))
                        {
                            strTempSourceDocLocation = strFilePath;
                        }
                        else
                        {
                            strTempSourceDocLocation = strDestinationFilepath;
                        }

                        docInformation = CollectFolderStats(
                            strTempSourceDocLocation,
                            strSourceFilepath,
                            -1,
                            strDestinationDocumentPath,
                            strTempDestDocLoc1,
                            strTempDestDocLoc2);

                        for (int i = 0; i < docInformation.folderCount; i++)
                        {
                            ResultReader.AddEntry(strFilePath, Messages.FolderCountKey(), 0, 0);
                        }

                        for (int j = 0; j < docInformation.fileCount; j++)
                        {
                            ResultReader.AddEntry(strFilePath, Messages.FileCountKey(), 0, 0);
                        }

                        // The size entry is added with 0 here; the measured size goes only to
                        // skippedBytes and to the status row.
                        ResultReader.AddEntry(strFilePath, Messages.FileSizeKey(), 0, 0);

                        skippedBytes += docInformation.size;
                        SkippedCount += (int)docInformation.folderCount;
                        ErrorCount += (int)docInformation.fileCount;

                        // As in RecordFileEntry, the folder figure includes the top folder: 1 +
                        // folderCount.
                        MetadataWriter.RecordStatus(tempJobId, Messages.SourceCategory(), docInformation.fileCount, Messages.SourceSubCategory(), 1 + docInformation.folderCount, docInformation.size);
                    }
                }
                else
                {
                    ResultReader.AddEntry(strFilePath, Messages.MissingSourceKey(), 0, 0);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.ScanFolderWithFilterError(), ex.Message);
            }
        }

        /// <summary>
        /// Updates the combined count.
        /// </summary>
        /// <param name="jobId">The job id.</param>
        /// <param name="filePath">The file path.</param>
        /// <param name="sourceFilePath">The source file path.</param>
        /// <param name="destinationFilePath">The destination file path.</param>
        /// <param name="destinationDocumentPath">The destination document path.</param>
        private void ScanFolderWithDepth(int jobId, string filePath, string sourceFilePath, string destinationFilePath, string destinationDocumentPath)
        {
            int tempJobId = jobId;
            string strFilePath = filePath;
            string strSourceFilepath = sourceFilePath;
            string strDestinationFilepath = destinationFilePath;
            string strDestinationDocumentPath = destinationDocumentPath;
            string strTempSourceDocLocation = string.Empty;
            string strTempDestDocLoc = Messages.DepthDocumentPath();
            try
            {
                ListInfo docInformation = null;
                // The target folder is counted before any check, so every call bumps targetFailed
                // and adds one target folder entry, even when no source path is given.
                targetFailed++;
                ResultReader.AddEntry(strFilePath, Messages.TargetFolderCountKey(), 0, 0);
                if (!string.IsNullOrEmpty(strSourceFilepath))
                {
                    if (TaskType != Messages.BasicTaskType())
                    {
                        // The enclosing check already requires a non-empty source path, so the
                        // location used is the destination file path.
                        if (string.IsNullOrEmpty(strSourceFilepath))
                        {
                            strTempSourceDocLocation = strFilePath;
                        }
                        else
                        {
                            strTempSourceDocLocation = strDestinationFilepath;
                        }

                        // Passes 20 where the other callers pass -1, and uses the depth document
                        // path from Messages for both destination path arguments.
                        docInformation = CollectFolderStats(
                            strTempSourceDocLocation,
                            strSourceFilepath,
                            20,
                            strDestinationDocumentPath,
                            strTempDestDocLoc,
                            strTempDestDocLoc);

                        for (int i = 0; i < docInformation.fileCount; i++)
                        {
                            ResultReader.AddEntry(strFilePath, Messages.TargetFileCountKey(), 0, 0);
                        }

                        for (int j = 0; j < docInformation.folderCount; j++)
                        {
                            ResultReader.AddEntry(strFilePath, Messages.TargetFolderCountKey(), 0, 0);
                        }

                        // The folder size is recorded under the target file-size key in this method.
                        ResultReader.AddEntry(strFilePath, Messages.TargetFileSizeKey(), docInformation.size, 0);

                        migratedBytes += docInformation.size;
                        // The counts cross over here: the file count goes into sourceFailed and
                        // the folder count into targetFailed, and the size is added to
                        // migratedBytes.
                        sourceFailed += (int)docInformation.fileCount;
                        targetFailed += (int)docInformation.folderCount;

                        MetadataWriter.RecordStatus(tempJobId, Messages.TargetCategory(), docInformation.fileCount, Messages.TargetSubCategory(), 1 + docInformation.folderCount, docInformation.size);
                    }
                }
                else
                {
                    // Without a source path, only a failed status row (false, size 0) is written
                    // under the target sub-category.
                    MetadataWriter.RecordStatus(tempJobId, Messages.TargetSubCategory(), 1, false, 0);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.ScanFolderWithDepthError(), ex.Message);
            }
        }

        /// <summary>
        /// Updates the failed count.
        /// </summary>
        /// <param name="currDestinationRowIndex">Index of the curr destination row.</param>
        /// <param name="tempSSconstring">The temp Sconstring.</param>
        /// <param name="madefailed">if set to <c>true</c> [madefailed].</param>
        private void RecordMissingItem(int currDestinationRowIndex, string tempSSconstring, bool madefailed = false)
        {
            int destinationRowIndex = currDestinationRowIndex;
            string destinationFilePath = tempSSconstring;
            bool tempMadeFailed = madefailed;
            try
            {
                // With madefailed true, the item is only logged under the missing-item key, with
                // no counter change and no status row. The default false path counts it in
                // targetDone, adds a failed-item entry and writes a failed status row keyed by the
                // destination row index.
                if (tempMadeFailed)
                {
                    ResultReader.AddEntry(destinationFilePath, Messages.MissingItemKey(), 0, 0);
                }
                else
                {
                    targetDone++;
                    ResultReader.AddEntry(destinationFilePath, Messages.FailedItemKey(), 0, 0);
                    MetadataWriter.RecordStatus(destinationRowIndex, Messages.TargetSubCategory(), 1, false, 0);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.RecordMissingItemError(), ex.Message);
            }
        }

        /// <summary>
        /// Collects the folder and file statistics to calculate the file sizes, file count and folder count.
        /// </summary>
        /// <param name="thesourcePath">The source path.</param>
        /// <param name="directoryName">Name of the directory.</param>
        /// <param name="isDestStats">The is dest stats.</param>
        /// <param name="destFileName">Name of the destination file.</param>
        /// <param name="destDocumentPath1">The destination document path1.</param>
        /// <param name="destDocumentPath2">The destination document path2.</param>
        /// <returns></returns>
        private ListInfo CollectFolderStats(
            string thesourcePath, 
            string directoryName, 
            int isDestStats, 
            string destFileName,
            string destDocumentPath1, 
            string destDocumentPath2)
        {
            // Walks directoryName and accumulates file count, folder count and size according to
            // defaultActivity. IncludeSubfolders counts all three recursively, FilesOnly counts
            // files and size recursively, FoldersOnly counts subfolders only, and
            // TopLevelFilesOnly counts files and size in the top directory only; any other value
            // leaves all three at 0.
            string sourcePath = directoryName;
            double folderCount = 0;
            double thisdocsize = 0;
            double fileSize = 0;

            ListInfo docInformation = null;

            try
            {
                DirectoryInfo dirInfo = null;
                try
                {
                    // A path that cannot form a DirectoryInfo is logged and leaves dirInfo null,
                    // which sends each mode to its FileHelper or FileSystemHelper branch instead.
                    dirInfo = new DirectoryInfo(directoryName);
                }
                catch (PathTooLongException pe)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.FolderStatsError(), new object[] { Messages.PathTooLongText(), pe.Message });
                }
                catch (Exception e)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.FolderStatsError(), new object[] { Messages.FolderAccessText(), e.Message });
                }

                if (defaultActivity == FolderTraversalOption.IncludeSubfolders)
                {
                    if (dirInfo != null)
                    {
                        try
                        {
                            // Count and size come from separate enumerations. The count uses the
                            // all-files pattern on dirInfo, the size uses FileSearchPattern on a
                            // fresh DirectoryInfo of the same path, and both drop System-flagged
                            // entries.
                            FileInfo[] fileInformation = dirInfo.GetFiles(Messages.AllFilesPattern(), SearchOption.AllDirectories).
                                Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).
                                ToArray();

                            DirectoryInfo[] directoryInformation = dirInfo.GetDirectories(Messages.AllFilesPattern(), SearchOption.AllDirectories).
                                Where(directory => (directory.Attributes & FileAttributes.System) != FileAttributes.System && directory.Parent != null).
                                ToArray();

                            // Nothing is added to the totals until every enumeration in this try
                            // has finished, so the fallback in the catch never adds on top of a
                            // partial result.
                            fileSize += (BytesToKilobytes(new DirectoryInfo(sourcePath)
                                .EnumerateFiles(Messages.FileSearchPattern(), SearchOption.AllDirectories)
                                .Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).Sum(file => file.Length)));

                            thisdocsize += fileInformation.Length;
                            folderCount += directoryInformation.Length;
                        }
                        catch (Exception ex)
                        {
                            // Access, security and path-length failures fall back to the helpers,
                            // which return the file list and, through the out parameter, the total
                            // size. Any other exception is logged and leaves this mode's totals at
                            // 0.
                            if (ex is UnauthorizedAccessException || ex is SecurityException || ex is PathTooLongException)
                            {
                                long directorySize1 = 0;

                                List<string> files1 = FileHelper.ListFiles(directoryName, SearchOption.AllDirectories, out directorySize1);

                                List<string> directories1 = FileSystemHelper.ListFiles(directoryName, SearchOption.AllDirectories);

                                fileSize += BytesToKilobytes(directorySize1);

                                thisdocsize += files1.Count();
                                folderCount += directories1.Count();
                            }
                            else
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.FileStatsError(), ex.Message);
                            }
                        }
                    }
                    else
                    {
                        // With no DirectoryInfo, the helpers are used directly; anything they
                        // throw is caught and logged by the outer handler.
                        long directorySize = 0;

                        List<string> files = FileHelper.ListFiles(directoryName, SearchOption.AllDirectories, out directorySize);

                        List<string> directories = FileSystemHelper.ListFiles(directoryName, SearchOption.AllDirectories);

                        fileSize += BytesToKilobytes(directorySize);

                        folderCount += directories.Count();
                        thisdocsize += files.Count();
                    }
                }
                else if (defaultActivity == FolderTraversalOption.FilesOnly)
                {
                    if (dirInfo != null)
                    {
                        try
                        {
                            FileInfo[] fileInformation = dirInfo.GetFiles(Messages.AllFilesPattern(), SearchOption.AllDirectories).
                                Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).
                                ToArray();

                            fileSize += (BytesToKilobytes(new DirectoryInfo(sourcePath)
                                .EnumerateFiles(Messages.FileSearchPattern(), SearchOption.AllDirectories)
                                .Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).Sum(file => file.Length)));

                            thisdocsize += fileInformation.Length;
                        }
                        catch (Exception ex)
                        {
                            if (ex is UnauthorizedAccessException || ex is SecurityException || ex is PathTooLongException)
                            {
                                long directorySize1 = 0;

                                List<string> files1 = FileHelper.ListFiles(directoryName, SearchOption.AllDirectories, out directorySize1);

                                fileSize += BytesToKilobytes(directorySize1);

                                thisdocsize += files1.Count();
                            }
                            else
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.FileStatsError(), ex.Message);
                            }
                        }
                    }
                    else
                    {
                        long directorySize = 0;

                        List<string> files = FileHelper.ListFiles(directoryName, SearchOption.AllDirectories, out directorySize);

                        fileSize += BytesToKilobytes(directorySize);

                        thisdocsize += files.Count();
                    }
                }
                else if (defaultActivity == FolderTraversalOption.FoldersOnly)
                {
                    // Counts folders only, so fileCount and size stay 0 in this mode.
                    if (dirInfo != null)
                    {
                        try
                        {
                            DirectoryInfo[] directoryInformation = dirInfo.GetDirectories(Messages.AllFilesPattern(), SearchOption.AllDirectories).
                                Where(directory => (directory.Attributes & FileAttributes.System) != FileAttributes.System && directory.Parent != null).
                                ToArray();

                            folderCount += directoryInformation.Length;
                        }
                        catch (Exception ex)
                        {
                            if (ex is UnauthorizedAccessException || ex is SecurityException || ex is PathTooLongException)
                            {
                                List<string> directories1 = FileSystemHelper.ListFiles(directoryName, SearchOption.AllDirectories);

                                folderCount += directories1.Count();
                            }
                            else
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.FolderCountError(), ex.Message);
                            }
                        }
                    }
                    else
                    {
                        List<string> directories = FileSystemHelper.ListFiles(directoryName, SearchOption.AllDirectories);

                        folderCount += directories.Count();
                    }
                }
                else if (defaultActivity == FolderTraversalOption.TopLevelFilesOnly)
                {
                    // TopDirectoryOnly is used throughout, so files in subfolders are neither
                    // counted nor sized, and folderCount stays 0.
                    if (dirInfo != null)
                    {
                        try
                        {
                            FileInfo[] fileInformation = dirInfo.GetFiles(Messages.AllFilesPattern(), SearchOption.TopDirectoryOnly).
                                Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).
                                ToArray();

                            fileSize += (BytesToKilobytes(new DirectoryInfo(sourcePath)
                                .EnumerateFiles(Messages.FileSearchPattern(), SearchOption.TopDirectoryOnly)
                                .Where(file => (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null).Sum(file => file.Length)));

                            thisdocsize += fileInformation.Length;
                        }
                        catch (Exception ex)
                        {
                            if (ex is UnauthorizedAccessException || ex is SecurityException || ex is PathTooLongException)
                            {
                                long directorySize1 = 0;

                                List<string> files1 = FileHelper.ListFiles(directoryName, SearchOption.TopDirectoryOnly, out directorySize1);

                                fileSize += BytesToKilobytes(directorySize1);

                                thisdocsize += files1.Count();
                            }
                            else
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.TopLevelStatsError(), ex.Message);
                            }
                        }
                    }
                    else
                    {
                        long directorySize = 0;

                        List<string> files = FileHelper.ListFiles(directoryName, SearchOption.TopDirectoryOnly, out directorySize);

                        fileSize += BytesToKilobytes(directorySize);

                        thisdocsize += files.Count();
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure outside the inner handlers is logged, and whatever was accumulated
                // so far is still returned.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogSource(), Messages.FolderStatsError(), ex.Message);
            }

            // A new ListInfo is returned on every path, never null. For example, under
            // IncludeSubfolders a folder with two non-System files and one subfolder yields
            // fileCount 2, folderCount 1, and a size of BytesToKilobytes applied to the lengths
            // matched by FileSearchPattern.
            docInformation = new ListInfo();
            docInformation.fileCount = thisdocsize;
            docInformation.folderCount = folderCount;
            docInformation.size = fileSize;
            return docInformation;
        }

        /// <summary>
        /// Converts the input URL to the site root URL.
        /// </summary>
        /// <param name="destinationRootURL">The destination root URL.</param>
        /// <param name="destinationSiteUrl">The destination site URL.</param>
        /// <param name="destinationDocumentLocation">The destination document location.</param>
        /// <returns></returns>
        private string BuildServerRelativeUrl(
            string destinationRootURL,
            string destinationSiteUrl,
            string destinationDocumentLocation)
        {
            // Removes the site URL from the document location, strips leading '/' characters,
            // swaps the token from Messages and appends the rest to the root URL. For example,
            // site S and location S/Docs/a leave /Docs/a, which becomes Docs/a before the token
            // swap when it starts with the separator.
            string resultSite = string.Empty;
            string tempDestinationSiteURL = destinationSiteUrl;
            string tmpDestinationDocLocation = destinationDocumentLocation;
            string tempDestinationURL = destinationRootURL;

            // Replace removes the site URL wherever it occurs, not only as a prefix. A null site
            // URL throws ArgumentNullException and an empty one throws ArgumentException, and
            // neither is caught here.
            tmpDestinationDocLocation = tmpDestinationDocLocation.Replace(tempDestinationSiteURL, "");

            if (tmpDestinationDocLocation.StartsWith(Messages.PathSeparator()))
            {
                // TrimStart removes every leading '/', so a location starting with // loses both
                // slashes.
                tmpDestinationDocLocation = tmpDestinationDocLocation.TrimStart('/');
            }

            tmpDestinationDocLocation = tmpDestinationDocLocation.Replace(Messages.UrlTokenToReplace(), Messages.UrlTokenReplacement());
            resultSite = string.Concat(tempDestinationURL, tmpDestinationDocLocation);
            return resultSite;
        }

        /// <summary>
        /// Converts the time elapsed to a meaningful format.
        /// </summary>
        /// <param name="jDate1">The j date1.</param>
        /// <param name="jdate2">The Jdate2.</param>
        /// <returns></returns>
        private string FormatElapsedTime(DateTime jDate1, DateTime jdate2)
        {
            // Picks the largest unit whose total strictly exceeds 1 and prints from there down to
            // seconds, using the components of the span. For example, 1 day 2 h 3 min 4 s prints
            // all four parts, and 90 s has TotalMinutes 1.5, so it prints 1 minute and 30 seconds.
            string timeString = string.Empty;
            try
            {
                // jdate2 is taken as the later time; if it precedes jDate1 the span is negative,
                // no total exceeds 1, and the seconds branch prints a negative count.
                TimeSpan ts = jdate2 - jDate1;
                if (ts.TotalDays > 1)
                {
                    timeString = Messages.TimePrefix() + ts.Days.ToString() + Messages.DaysSuffix() + ts.Hours.ToString() + Messages.HoursSuffix() + ts.Minutes.ToString() + Messages.MinutesSuffix() + ts.Seconds.ToString() + Messages.SecondsSuffix();
                }
                else if (ts.TotalHours > 1)
                {
                    timeString = Messages.TimePrefix() + ts.Hours.ToString() + Messages.HoursSuffix() + ts.Minutes.ToString() + Messages.MinutesSuffix() + ts.Seconds.ToString() + Messages.SecondsSuffix();
                }
                else if (ts.TotalMinutes > 1)
                {
                    timeString = Messages.TimePrefix() + ts.Minutes.ToString() + Messages.MinutesSuffix() + ts.Seconds.ToString() + Messages.SecondsSuffix();
                }
                else
                {
                    timeString = Messages.TimePrefix() + ts.Seconds.ToString() + Messages.SecondsSuffix();
                }
            }
            catch
            {
                // Any exception yields an empty string rather than a log entry.
                timeString = string.Empty;
            }
            return timeString;
        }
    }
}
