/*
 * Two helpers nested in ListExporter. ZipExportWriter picks the name each file or attachment will
 * have inside the current zip archive, writes its content through the export context while filling
 * in status fields, and at the end packs a staging folder into the archive, starting numbered part
 * archives as the data added grows. The prepare methods set EntryName and the write methods read
 * it, so a prepare call has to come before the matching write. ListItemExporter builds the list
 * query from an optional view and a stored filter string. It then turns each item result into an
 * item object, hands it to the runner's ExportItem and reports failures on the runner.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Xml;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SPListX.Exporting.ProcessManagement;
using ExportContracts;
using ExportRequests;
using Helpers;
using Logging;
using SharePointModel;

namespace ListExport
{
    public partial class ListExporter : ExporterBase, IExportTask, IExportContext
    {
        /// <summary>
        /// Writer that targets a ZipArchive held in Archive at ArchivePath. EntryName is the state
        /// shared between naming and writing: PrepareExport or PrepareAttachmentExport sets it, and
        /// WriteStream or WriteAttachmentStream looks it up in the archive and combines it with the
        /// target path.
        /// </summary>
        internal class ZipExportWriter : ExportWriterBase
        {
            /// <summary>
            /// Sets EntryName in one of three modes. With CreateVersionFolder it is a version
            /// folder plus the file name. With the version-file option it is a generated version
            /// name plus the source extension. Otherwise it is the plain file name. If masking is
            /// on and an archive entry already has that exact name, the name is replaced with the
            /// alternate pattern from GetTagName. The return value is ArchivePath, not the entry
            /// name.
            /// </summary>
            public string PrepareExport(string absoluteDestinationPath, AttachmentItem sourceFileInstance, IFileVersion version, bool CreateVersionFolder, bool doesMHTNeeded)
            {
                // Stays empty unless CreateVersionFolder is set. It is still passed to
                // Path.Combine on a clash, and combining with an empty first part yields just the
                // second part.
                string versionFolderName = string.Empty;

                try
                {
                    if (CreateVersionFolder)
                    {
                        // With no explicit version, the item's current version labels the folder.
                        // Otherwise the version's own id does.
                        if (version == null)
                        {
                            versionFolderName = ExportContext.BuildVersionFolderPath(sourceFileInstance, sourceFileInstance.GetVersion().ToString());
                        }
                        else
                        {
                            versionFolderName = ExportContext.BuildVersionFolderPath(sourceFileInstance, version.GetId().ToString());
                        }
                        string fileName = string.Empty;
                        // A version's file is used only if its properties contain the file-type
                        // key. When the type matches FileTypeValue, the name comes from the
                        // file-name property; any other type takes the last segment of the
                        // server-relative URL.
                        if (version != null && version.GetFile().GetProperties()[ExportStrings.FileTypeKey()] != null)
                        {
                            if (version.GetFile().GetProperties()[ExportStrings.FileTypeKey()].ToString().Equals(ExportStrings.FileTypeValue()))
                            {
                                // Joining the name without extension to the extension rebuilds
                                // only the last path segment of the property value. For example,
                                // "docs/report.docx" becomes "report" + ".docx" = "report.docx".
                                fileName = Path.GetFileNameWithoutExtension(version.GetFile().GetProperties()[ExportStrings.FileNameKey()].ToString()) + Path.GetExtension(version.GetFile().GetProperties()[ExportStrings.FileNameKey()].ToString());
                            }
                            else
                            {
                                fileName = Path.GetFileName(version.GetFile().GetServerRelativeUrl());
                            }
                        }
                        else if (sourceFileInstance.GetProperties()[ExportStrings.FileTypeKey()] != null && sourceFileInstance.GetProperties()[ExportStrings.FileTypeKey()].ToString().Equals(ExportStrings.FileTypeValue()))
                        {
                            fileName = Path.GetFileNameWithoutExtension(sourceFileInstance.GetProperties()[ExportStrings.FileNameKey()].ToString()) + Path.GetExtension(sourceFileInstance.GetProperties()[ExportStrings.FileNameKey()].ToString());
                        }
                        else
                        {
                            fileName = Path.GetFileName(sourceFileInstance.GetServerRelativeUrl());
                        }
                        // Example: a folder name F and a file "report.docx" give an entry named F,
                        // then the platform separator, then "report.docx".
                        EntryName = Path.Combine(versionFolderName, fileName);
                    }
                    else if (ExportContext.ExportSettings.FileOptions.VersionFileOption)
                    {
                        // In the version-file mode only the extension comes from the source. The
                        // base name comes from BuildVersionFileName, which receives the possibly
                        // null version.
                        string documentName = string.Empty;
                        string ext = "";
                        if (version != null && version.GetFile().GetProperties()[ExportStrings.FileTypeKey()] != null)
                        {
                            if (version.GetFile().GetProperties()[ExportStrings.FileTypeKey()].ToString().Equals(ExportStrings.FileTypeValue()))
                            {
                                ext = Path.GetExtension(version.GetFile().GetProperties()[ExportStrings.FileNameKey()].ToString());
                            }
                            else
                            {
                                ext = Path.GetExtension(version.GetFile().GetServerRelativeUrl());
                            }
                        }
                        else if (sourceFileInstance.GetProperties()[ExportStrings.FileTypeKey()] != null && sourceFileInstance.GetProperties()[ExportStrings.FileTypeKey()].ToString().Equals(ExportStrings.FileTypeValue()))
                        {
                            ext = Path.GetExtension(sourceFileInstance.GetProperties()[ExportStrings.FileNameKey()].ToString());
                        }
                        else
                        {
                            ext = Path.GetExtension(sourceFileInstance.GetServerRelativeUrl());
                        }
                        // ExtensionString is recorded on the writer in this mode only; the other
                        // two modes leave it unchanged.
                        this.ExtensionString = ext;
                        documentName = ExportContext.BuildVersionFileName(sourceFileInstance, version);
                        EntryName = documentName + ext;
                    }
                    else
                    {
                        // Plain mode uses the same name sources as the version-folder mode, but
                        // the entry goes at the archive root.
                        if (version != null && version.GetFile().GetProperties()[ExportStrings.FileTypeKey()] != null)
                        {
                            if (version.GetFile().GetProperties()[ExportStrings.FileTypeKey()].ToString().Equals(ExportStrings.FileTypeValue()))
                            {
                                EntryName = Path.GetFileNameWithoutExtension(version.GetFile().GetProperties()[ExportStrings.FileNameKey()].ToString()) + Path.GetExtension(version.GetFile().GetProperties()[ExportStrings.FileNameKey()].ToString());
                            }
                            else
                            {
                                EntryName = Path.GetFileName(version.GetFile().GetServerRelativeUrl());
                            }
                        }
                        else if (sourceFileInstance.GetProperties()[ExportStrings.FileTypeKey()] != null && sourceFileInstance.GetProperties()[ExportStrings.FileTypeKey()].ToString().Equals(ExportStrings.FileTypeValue()))
                        {
                            EntryName = Path.GetFileNameWithoutExtension(sourceFileInstance.GetProperties()[ExportStrings.FileNameKey()].ToString()) + Path.GetExtension(sourceFileInstance.GetProperties()[ExportStrings.FileNameKey()].ToString());
                        }
                        else
                        {
                            EntryName = Path.GetFileName(sourceFileInstance.GetServerRelativeUrl());
                        }
                    }

                    // The comparison is exact and case-sensitive, so "Report.docx" and
                    // "report.docx" do not clash. With masking off, a clashing name is kept, and
                    // WriteStream then overwrites it or skips it.
                    foreach (ZipArchiveEntry entry in Archive.Entries)
                    {
                        if (string.Equals(entry.FullName, EntryName, StringComparison.InvariantCulture) && ExportContext.ExportSettings.FileOptions.FileMaskingOption)
                        {
                            string newFileName = "";
                            string ext = "";
                            // The extension is resolved again from the same sources as above,
                            // because GetTagName returns a base name without one.
                            if (version != null && version.GetFile().GetProperties()[ExportStrings.FileTypeKey()] != null)
                            {
                                if (version.GetFile().GetProperties()[ExportStrings.FileTypeKey()].ToString().Equals(ExportStrings.FileTypeValue()))
                                {
                                    ext = Path.GetExtension(version.GetFile().GetProperties()[ExportStrings.FileNameKey()].ToString());
                                }
                                else
                                {
                                    ext = Path.GetExtension(version.GetFile().GetServerRelativeUrl());
                                }
                            }
                            else if (sourceFileInstance.GetProperties()[ExportStrings.FileTypeKey()] != null && sourceFileInstance.GetProperties()[ExportStrings.FileTypeKey()].ToString().Equals(ExportStrings.FileTypeValue()))
                            {
                                ext = Path.GetExtension(sourceFileInstance.GetProperties()[ExportStrings.FileNameKey()].ToString());
                            }
                            else
                            {
                                ext = Path.GetExtension(sourceFileInstance.GetServerRelativeUrl());
                            }
                            // GetTagName returns an empty string when no alternate file name
                            // pattern is set. Whatever it returns is joined with the extension and
                            // the version folder, which is empty outside the version-folder mode.
                            newFileName = GetTagName(sourceFileInstance, version, EntryName, versionFolderName);
                            EntryName = Path.Combine(versionFolderName, newFileName + ext);
                            // Only the first matching entry matters. After renaming, the loop
                            // stops and the new name is not checked against the archive again
                            // here; any increment tag in the pattern has already been resolved
                            // against the entries.
                            break;
                        }
                    }
                }
                catch (Exception e)
                {
                    // Errors are only logged. EntryName keeps whatever value it had reached before
                    // the failure, possibly one left from an earlier call.
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.ZipWriterLogSource(), ExportStrings.PrepareExportMethod(), e.Message);
                }

                return ArchivePath;
            }

            /// <summary>
            /// Sets EntryName for an attachment to the bare file name of filePath, with no folder.
            /// For example, a path ending in "photo.png" gives "photo.png". If masking is on and
            /// that name exists, the entry becomes the pattern built by BuildAttachmentFileName
            /// plus ".png".
            /// </summary>
            public string PrepareAttachmentExport(string absoluteDestinationPath, ExportJob sourceItemInstance, string filePath)
            {
                try
                {
                    // Any directories in filePath are dropped, so attachments from different items
                    // share one flat namespace in the archive and can clash.
                    EntryName = Path.GetFileName(filePath);
                    foreach (ZipArchiveEntry entry in Archive.Entries)
                    {
                        if (string.Equals(entry.FullName, EntryName, StringComparison.InvariantCulture) && ExportContext.ExportSettings.FileOptions.FileMaskingOption)
                        {
                            string newFileName = "";
                            string ext = "";
                            ext = Path.GetExtension(filePath);
                            newFileName = BuildAttachmentFileName(sourceItemInstance, EntryName);
                            EntryName = newFileName + ext;
                            break;
                        }
                    }
                }
                catch (System.Exception e)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.ZipWriterLogSource(), ExportStrings.PrepareAttachmentExportMethod(), e.Message);
                }
                // As in PrepareExport, callers get ArchivePath back and read the chosen name from
                // EntryName.
                return ArchivePath;
            }

            /// <summary>
            /// Moves every file under the staging folder, searched recursively, into the archive
            /// except those ending with the archive extension. Each file is deleted after it is
            /// added, and the folder itself is removed in the finally block.
            /// </summary>
            public void ZipExportedFiles(string absoluteDestinationPath)
            {
                try
                {
                    string relativePath = string.Empty;
                    // szFileSize counts source bytes added to the current part, and i numbers the
                    // parts. Both start at zero, so the first rollover produces part 1.
                    long szFileSize = 0;
                    int i = 0;
                    foreach (string file in Directory.EnumerateFiles(absoluteDestinationPath, ExportStrings.AllFilesPattern(), SearchOption.AllDirectories))
                    {
                        // Files ending with the archive extension are skipped, which keeps archive
                        // files already lying in the folder from being packed into the archive.
                        if (!file.EndsWith(ExportStrings.ArchiveExtension()))
                        {
                            // Example: folder "C:\out" and file "C:\out\sub\a.txt" give
                            // "\sub\a.txt", trimmed to "sub\a.txt". Replace removes every
                            // occurrence of the folder string, not only the leading one.
                            relativePath = file.Replace(absoluteDestinationPath, "").TrimStart('\\');
                            // The check uses the total counted before this file is added, so a new
                            // part starts only between files.
                            if (IsLargeArchive(szFileSize))
                            {
                                i++;
                                // The new path is ArchivePath cut at the last occurrence of the
                                // archive extension, followed by the part separator, the counter
                                // and the part extension. Later parts are cut from the path of the
                                // previous part.
                                ArchivePath = ArchivePath.Substring(0, ArchivePath.LastIndexOf(ExportStrings.ArchiveExtension())) + ExportStrings.ArchivePartSeparator() + i.ToString() + ExportStrings.ArchivePartExtension();
                                // The previous part is disposed so its entries are written.
                                Archive.Dispose();
                                szFileSize = 0;
                                // An existing part file is opened in Update mode, so its entries
                                // are kept and added to instead of being replaced.
                                if (FileHelper.Exists(ArchivePath))
                                {
                                    ExportLogger.GetLogger().WriteToLog(ExportStrings.ZipWriterInfoSource(), ExportStrings.ZipExportedFilesMethod(), ExportStrings.ArchiveExistsMessage(), ArchivePath);
                                    // Mode Update is required for the entry deletion done in
                                    // WriteStream and WriteAttachmentStream to work on this
                                    // archive.
                                    Archive = ZipFile.Open(ArchivePath, ZipArchiveMode.Update);
                                }
                                else
                                {
                                    Archive = ZipFile.Open(ArchivePath, ZipArchiveMode.Create);
                                }
                            }
                            // The entry keeps the relative path, so the folder layout of the
                            // staging folder is reproduced inside the archive.
                            Archive.CreateEntryFromFile(file, relativePath, CompressionLevel.Optimal);
                            // An archive opened in Update mode only writes to disk when disposed,
                            // so the size counted is the total length of the files added to this
                            // part; the cap check runs on the next file, so one file can push a
                            // part past the cap before a new part is started.
                            szFileSize += new FileInfo(file).Length;
                            // The source is deleted right after it is added. If a later file
                            // fails, the files already processed exist only inside the archive.
                            FileHelper.Delete(file);
                        }
                    }
                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.ZipWriterLogSource(), ExportStrings.ZipExportedFilesMethod(), ex.Message);
                }
                finally
                {
                    // Runs even after an exception. Files the loop had not reached yet are then
                    // removed together with the folder.
                    CleanupFolder(absoluteDestinationPath);
                }
            }

            /// <summary>
            /// Looks up EntryName in the archive. If the name is absent, or overwrite is enabled,
            /// any old entry is deleted and the content is saved through SaveFileContent under
            /// filePath joined with EntryName; otherwise the file is skipped. Status codes set: 1
            /// for newly exported, 2 for skipped, -1 for no archive, -7 for an exception. An
            /// overwrite leaves StatusCode as it was. The out parameter and the return value carry
            /// the same result.
            /// </summary>
            public bool WriteStream(string filePath, object sourceFileObject, out bool result, DateTime createdDate, DateTime modifiedDate)
            {
                bool fileExists = false;
                ZipArchiveEntry fileObject = null;
                try
                {
                    // The name lookup is exact and case-sensitive, as in PrepareExport, so a name
                    // changed by masking there is not found here.
                    foreach (ZipArchiveEntry entry in Archive.Entries)
                    {
                        if (string.Equals(entry.FullName, EntryName, StringComparison.InvariantCulture))
                        {
                            fileExists = true;
                            fileObject = entry;
                            break;
                        }                       
                    }
                    // Writing goes ahead for a new name, or for an existing name when overwrite is
                    // on. An existing name with overwrite off falls to the skip branch.
                    if (!fileExists || ExportContext.ExportSettings.FileOptions.FileOverWriteOption)
                    {
                        if (fileExists && ExportContext.ExportSettings.FileOptions.FileOverWriteOption && fileObject != null )
                        {
                            // Removing the entry before saving keeps the archive from holding two
                            // entries with the same name.
                            fileObject.Delete();
                        }
                        if (Archive != null)
                        {
                            // Example: filePath "C:\out" with EntryName "v1\a.docx" gives
                            // "C:\out\v1\a.docx". fileDestination is the part before the last
                            // PathSeparator string, that is, the folder that has to exist before
                            // saving.
                            filePath = Path.Combine(filePath, EntryName);
                            string fileDestination = filePath.Substring(0, filePath.LastIndexOf(ExportStrings.PathSeparator()));
                            if (!DirectoryHelper.Exists(fileDestination))
                            {
                                DirectoryHelper.Create(fileDestination);
                            }
                            // The dates passed here are the ones given to this call; they are
                            // also stored on the writer at the end of this branch.
                            result = ExportContext.SaveFileContent(filePath, sourceFileObject, createdDate, modifiedDate, null);
                            // Status text is changed only on success. A failed save keeps whatever
                            // status SaveFileContent or earlier steps left.
                            if (result)
                            {
                                // The overwrite case sets only the text, so StatusCode keeps its
                                // previous value.
                                if (fileExists && ExportContext.ExportSettings.FileOptions.FileOverWriteOption)
                                {
                                    ExportContext.StatusText = ExportStrings.FileOverwrittenStatus();
                                }
                                else
                                {
                                    ExportContext.StatusText = ExportStrings.FileExportedStatus();
                                    ExportContext.StatusCode = 1;
                                }
                            }
                            ExportContext.ArchiveFilePath = this.ArchivePath;
                            // A failed save that had already created a file removes that file and
                            // clears the flag, so the next write does not see a stale created
                            // file.
                            if (!result && ExportContext.IsFileCreated)
                            {
                                ExportContext.DeleteExistingFile(filePath);
                                ExportContext.IsFileCreated = false;
                            }
                            this.CreatedDate = createdDate;
                            this.ModifiedDate = modifiedDate;
                        }
                        else
                        {
                            ExportContext.StatusCode = -1;
                            ExportContext.MessageText = ExportStrings.ArchiveNotOpenMessage();
                            ExportContext.StatusText = ExportStrings.ExportFailedStatus();
                            ExportContext.ActionText = ExportStrings.ArchiveNotOpenAction();
                            result = false;
                        }
                    }
                    else
                    {
                        // Skipping counts toward SkippedCount and marks the context as skipped,
                        // with status code 2.
                        result = false;
                        ExportContext.IsSkipped = true;
                        ExportContext.SkippedCount++;
                        ExportContext.StatusCode = 2;
                        ExportContext.StatusText = ExportStrings.FileSkippedStatus();
                    }
                    // ArchiveFilePath is set on every path that does not throw, skipped files
                    // included.
                    ExportContext.ArchiveFilePath = ArchivePath;
                }
                catch (Exception ex)
                {
                    // Any exception, including from the entry lookup or SaveFileContent, turns
                    // into status -7 and a false result. The entry may already have been deleted
                    // by then.
                    result = false;
                    ExportContext.StatusCode = -7;
                    ExportContext.StatusText = ExportStrings.FileWriteFailedStatus();
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.ZipWriterLogSource(), ExportStrings.WriteStreamMethod(), ex.Message);
                }
                return result;
            }

            /// <summary>
            /// Same flow as WriteStream for attachments, with three differences: the target folder
            /// is not created, writeNew is set to true whenever a save is attempted even if it
            /// fails, and a skip sets status 2 without changing SkippedCount. The return value is
            /// the save result and is false on every other path.
            /// </summary>
            public bool WriteAttachmentStream(string filePath, object sourceFileObject, out bool writeNew, DateTime createdDate, DateTime modifiedDate)
            {
                bool fileExists = false;
                bool result = false;
                // writeNew is cleared up front, so a skip, a missing archive or an exception
                // before the save all report false.
                writeNew = false;
                ZipArchiveEntry fileObject = null;
                try
                {
                    foreach (ZipArchiveEntry entry in Archive.Entries)
                    {
                        if (string.Equals(entry.FullName, EntryName, StringComparison.InvariantCulture))
                        {
                            fileExists = true;
                            fileObject = entry;
                            break;
                        }                      
                    }
                    if (!fileExists || ExportContext.ExportSettings.FileOptions.FileOverWriteOption)
                    {
                        if (fileExists && ExportContext.ExportSettings.FileOptions.FileOverWriteOption && fileObject != null)
                        {
                            fileObject.Delete();
                        }
                        if (Archive != null)
                        {
                            filePath = Path.Combine(filePath, EntryName);
                            // filePath is joined with the flat attachment name. The call assumes
                            // the destination folder already exists, since this method never
                            // creates it.
                            result = ExportContext.SaveFileContent(filePath, sourceFileObject, createdDate, modifiedDate, null);
                            if (result)
                            {
                                if (fileExists && ExportContext.ExportSettings.FileOptions.FileOverWriteOption)
                                {
                                    ExportContext.StatusText = ExportStrings.AttachmentOverwrittenStatus();
                                }
                                else
                                {
                                    ExportContext.StatusText = ExportStrings.AttachmentExportedStatus();
                                    ExportContext.StatusCode = 1;
                                }
                            }
                            // Set after the save regardless of its result. Callers learn whether
                            // the save succeeded from the return value.
                            writeNew = true;
                            ExportContext.ArchiveFilePath = this.ArchivePath;
                            // As in WriteStream, a partly created file from a failed save is
                            // deleted and the created flag is reset.
                            if (!result && ExportContext.IsFileCreated)
                            {
                                ExportContext.DeleteExistingFile(filePath);
                                ExportContext.IsFileCreated = false;
                            }
                            this.CreatedDate = createdDate;
                            this.ModifiedDate = modifiedDate;
                        }
                        else
                        {
                            ExportContext.StatusCode = -1;
                            ExportContext.MessageText = ExportStrings.ArchiveNotOpenMessage();
                            ExportContext.StatusText = ExportStrings.ExportFailedStatus();
                            ExportContext.ActionText = ExportStrings.ArchiveNotOpenAction();
                        }
                    }
                    else
                    {
                        // The skip branch sets only the skip flag, the status code and the text.
                        // result is still false here from its initial value.
                        ExportContext.IsSkipped = false;
                        ExportContext.StatusCode = 2;
                        ExportContext.StatusText = ExportStrings.AttachmentSkippedStatus();
                    }
                    ExportContext.ArchiveFilePath = this.ArchivePath;
                }
                catch (Exception ex)
                {
                    result = false;
                    ExportContext.StatusCode = -7;
                    ExportContext.StatusText = ExportStrings.AttachmentWriteFailedStatus();
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.ZipWriterLogSource(), ExportStrings.WriteAttachmentStreamMethod(), ex.Message);
                }
                return result;
            }

            /// <summary>
            /// Builds a base name, without extension, from the configured alternate file name
            /// pattern by replacing each tag with a value from the file or the export settings. It
            /// returns an empty string when no pattern is set or when an exception occurs after
            /// logging. If the pattern has an increment tag, numbers are tried from 1 upward until
            /// the candidate is not an archive entry name.
            /// </summary>
            public string GetTagName(AttachmentItem sourceFileInstance, IFileVersion fileVersion, string fileName, string versionFolderName)
            {
                string tagName = string.Empty;

                try
                {
                    if (!string.IsNullOrEmpty(ExportContext.ExportSettings.FileOptions.AlternateFileName))
                    {
                        tagName = ExportContext.ExportSettings.FileOptions.AlternateFileName;

                        // Replacements run one after another on the growing string. A value
                        // inserted here that happens to contain a later tag's text is replaced by
                        // that later step too.
                        tagName = tagName.Replace(ExportStrings.ListTitleTag(), sourceFileInstance.GetList().GetTitle());
                        // The current time comes from DateTime.Now, and the GUID tag is new on
                        // every call, so two calls with the same inputs can give different names.
                        tagName = tagName.Replace(ExportStrings.CurrentDateTag(), DateTime.Now.ToString(ExportStrings.TagDateFormat()));
                        tagName = tagName.Replace(ExportStrings.ProfileNameTag(), ExportContext.ExportSettings.GetProfileName());
                        tagName = tagName.Replace(ExportStrings.CreatedDateTag(), sourceFileInstance.GetCreated().ToString(ExportStrings.TagDateFormat()));
                        tagName = tagName.Replace(ExportStrings.ModifiedDateTag(), sourceFileInstance.GetModified().ToString(ExportStrings.TagDateFormat()));
                        tagName = tagName.Replace(ExportStrings.GuidTag(), Guid.NewGuid().ToString(ExportStrings.GuidFormat()));
                        // Author and editor values go through ConvertEmailToLogin before being
                        // inserted.
                        tagName = tagName.Replace(ExportStrings.CreatedByTag(), ExportContext.ConvertEmailToLogin(sourceFileInstance.GetAuthor()));
                        tagName = tagName.Replace(ExportStrings.ModifiedByTag(), ExportContext.ConvertEmailToLogin(sourceFileInstance.GetEditor()));
                        tagName = tagName.Replace(ExportStrings.UniqueIdTag(), sourceFileInstance.GetId().ToString());
                        tagName = tagName.Replace(ExportStrings.ItemIdTag(), sourceFileInstance.GetItemId().ToString());
                        // fileName is the clashing entry name, which can include a version folder.
                        // Only its last segment, without extension, is used.
                        tagName = tagName.Replace(ExportStrings.FileNameTag(), Path.GetFileNameWithoutExtension(fileName));
                        // The version tag follows the same rule as the folder name in
                        // PrepareExport: the item's current version when fileVersion is null,
                        // otherwise the version id.
                        if (fileVersion == null)
                        {
                            tagName = tagName.Replace(ExportStrings.VersionTag(), sourceFileInstance.GetVersion().ToString());
                        }
                        else
                        {
                            tagName = tagName.Replace(ExportStrings.VersionTag(), fileVersion.GetId().ToString());
                        }
                        // The folder name is the last segment of the item URL's directory, taken
                        // after the last PathSeparator string. The lookup runs only when the tag
                        // is present.
                        if (tagName.Contains(ExportStrings.FolderNameTag()))
                        {
                            string folderPath = Path.GetDirectoryName(sourceFileInstance.GetUrl());
                            tagName = tagName.Replace(ExportStrings.FolderNameTag(), folderPath.Substring(folderPath.LastIndexOf(ExportStrings.PathSeparator()) + 1));
                        }

                        string finalFileName = string.Empty;
                        // The increment tag is first replaced by a fixed placeholder, and each
                        // candidate number is then put in its place. Example: with "X1.docx" and
                        // "X2.docx" already in the archive, the candidates 1 and 2 are found and 3
                        // is returned.
                        if (tagName.Contains(ExportStrings.IncrementTag()))
                        {
                            bool fileFound = false;
                            string actualExt = "";
                            // The extension is resolved from the same sources as in PrepareExport,
                            // because archive entries are compared by full name including the
                            // extension.
                            if (fileVersion != null && fileVersion.GetFile().GetProperties()[ExportStrings.FileTypeKey()] != null)
                            {
                                if (fileVersion.GetFile().GetProperties()[ExportStrings.FileTypeKey()].ToString().Equals(ExportStrings.FileTypeValue()))
                                {
                                    actualExt = Path.GetExtension(fileVersion.GetFile().GetProperties()[ExportStrings.FileNameKey()].ToString());
                                }
                                else
                                {
                                    actualExt = Path.GetExtension(fileVersion.GetFile().GetServerRelativeUrl());
                                }
                            }
                            else if (sourceFileInstance.GetProperties()[ExportStrings.FileTypeKey()] != null && sourceFileInstance.GetProperties()[ExportStrings.FileTypeKey()].ToString().Equals(ExportStrings.FileTypeValue()))
                            {
                                actualExt = Path.GetExtension(sourceFileInstance.GetProperties()[ExportStrings.FileNameKey()].ToString());
                            }
                            else
                            {
                                actualExt = Path.GetExtension(sourceFileInstance.GetServerRelativeUrl());
                            }

                            int incCount = 1;
                            tagName = tagName.Replace(ExportStrings.IncrementTag(), ExportStrings.IncrementPlaceholder());
                            string actualName = "";
                            actualName = tagName.Replace(ExportStrings.IncrementPlaceholder(), incCount.ToString());
                            fileName = actualName + actualExt;
                            // An empty version folder means the candidate is compared at the
                            // archive root. The loop below uses Path.Combine directly, which gives
                            // the same result for an empty folder.
                            if (string.IsNullOrEmpty(versionFolderName))
                            {
                                finalFileName = fileName;
                            }
                            else
                            {
                                finalFileName = Path.Combine(versionFolderName, fileName);
                            }
                            foreach (ZipArchiveEntry entry in Archive.Entries)
                            {
                                if (string.Equals(entry.FullName, finalFileName, StringComparison.InvariantCulture))
                                {
                                    fileFound = true;
                                    break;
                                }                        
                            }
                            // Ends because the archive has finitely many entries. Each round
                            // rescans every entry, so the cost grows with the number of taken
                            // candidates times the archive size.
                            while (fileFound)
                            {
                                incCount++;
                                actualName = tagName.Replace(ExportStrings.IncrementPlaceholder(), incCount.ToString());
                                finalFileName = Path.Combine(versionFolderName, actualName + actualExt);
                                fileFound = false;
                                foreach (ZipArchiveEntry entry in Archive.Entries)
                                {
                                    if (string.Equals(entry.FullName, finalFileName, StringComparison.InvariantCulture))
                                    {
                                        fileFound = true;
                                        break;
                                    }
                                }
                            }
                            // The result is the numbered name without extension. The caller adds
                            // the extension and the version folder again.
                            tagName = actualName;
                        }
                    }
                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.FileNamingLogSource(), ExportStrings.GetTagNameMethod(), ex.Message);
                }

                return tagName;
            }

            /// <summary>
            /// Reports whether the byte count has reached 1800 MiB. The two integer divisions
            /// truncate, so 1,887,436,800 bytes (1800 × 1024 × 1024) is large, while 1,887,436,799
            /// gives 1799 and is not. Zero and negative counts are never large.
            /// </summary>
            private bool IsLargeArchive(long lngFilesize)
            {
                bool result = false;

                try
                {
                   
                    if ((lngFilesize > 0) &&
                              ((lngFilesize / 1024 / 1024) >= 1800))
                    {
                        result = true;
                    }
                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.ZipWriterLogSource(), ExportStrings.IsLargeArchiveMethod(), ex.Message);
                }

                return result;

            }

            /// <summary>
            /// Deletes the folder and everything in it. It returns true also when the folder did
            /// not exist, and false only after a logged exception.
            /// </summary>
            private bool CleanupFolder(string folderPath)
            {
                bool result = false;

                try
                {
                    if (DirectoryHelper.Exists(folderPath))
                    {
                        DirectoryHelper.Delete(folderPath, true);
                    }
                    result = true;
                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.ZipWriterLogSource(), ExportStrings.CleanupFolderMethod(), ex.Message);
                }

                return result;
            }

            /// <summary>
            /// Attachment version of GetTagName. It supports the site title tag but not the folder,
            /// author, editor, id or GUID tags, and formats created and modified dates with
            /// ItemDateFormat instead of TagDateFormat. Increment candidates are checked as plain
            /// names at the archive root, matching the flat names set by PrepareAttachmentExport.
            /// </summary>
            private string BuildAttachmentFileName(ExportJob sourceItemInstance, string fileName)
            {
                string tagName = string.Empty;

                try
                {
                    if (!string.IsNullOrEmpty(ExportContext.ExportSettings.FileOptions.AlternateFileName))
                    {
                        tagName = ExportContext.ExportSettings.FileOptions.AlternateFileName;

                        tagName = tagName.Replace(ExportStrings.ListTitleTag(), sourceItemInstance.GetList().GetTitle());
                        tagName = tagName.Replace(ExportStrings.SiteTitleTag(), sourceItemInstance.GetWeb().GetTitle());
                        tagName = tagName.Replace(ExportStrings.CurrentDateTag(), DateTime.Now.ToString(ExportStrings.TagDateFormat()));
                        tagName = tagName.Replace(ExportStrings.ProfileNameTag(), ExportContext.ExportSettings.GetProfileName());
                        tagName = tagName.Replace(ExportStrings.CreatedDateTag(), sourceItemInstance.GetCreated().ToString(ExportStrings.ItemDateFormat()));
                        tagName = tagName.Replace(ExportStrings.ModifiedDateTag(), sourceItemInstance.GetModified().ToString(ExportStrings.ItemDateFormat()));
                        tagName = tagName.Replace(ExportStrings.FileNameTag(), Path.GetFileNameWithoutExtension(fileName));
                        // The version tag takes the item's version, since attachments have no
                        // separate file version here.
                        tagName = tagName.Replace(ExportStrings.VersionTag(), sourceItemInstance.GetVersion().ToString());
                        string finalFileName = string.Empty;
                        if (tagName.Contains(ExportStrings.IncrementTag()))
                        {
                            bool fileFound = false;
                            string actualExt = "";
                            // The extension comes from the clashing entry name itself, so a
                            // candidate such as "Name1.png" is compared with the same extension
                            // the entry will get.
                            actualExt = Path.GetExtension(fileName);
                            int incCount = 1;
                            tagName = tagName.Replace(ExportStrings.IncrementTag(), ExportStrings.IncrementPlaceholder());
                            string actualName = "";
                            actualName = tagName.Replace(ExportStrings.IncrementPlaceholder(), incCount.ToString());
                            finalFileName = actualName + actualExt;
                            foreach (ZipArchiveEntry entry in Archive.Entries)
                            {
                                if (string.Equals(entry.FullName, finalFileName, StringComparison.InvariantCulture))
                                {
                                    fileFound = true;
                                    break;
                                }
                            }
                            // Same search as in GetTagName: the number rises until no entry has
                            // the candidate's full name.
                            while (fileFound)
                            {
                                incCount++;
                                actualName = tagName.Replace(ExportStrings.IncrementPlaceholder(), incCount.ToString());
                                finalFileName = actualName + actualExt;
                                fileFound = false;
                                foreach (ZipArchiveEntry entry in Archive.Entries)
                                {
                                    if (string.Equals(entry.FullName, finalFileName, StringComparison.InvariantCulture))
                                    {
                                        fileFound = true;
                                        break;
                                    }
                                }
                            }
                            tagName = actualName;
                        }
                    }
                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.AttachmentNamingLogSource(), ExportStrings.BuildAttachmentFileNameMethod(), ex.Message);
                }

                return tagName;
            }
        }

        /// <summary>
        /// Per-list item handler. Prepare stores the list, web, view and filter; GetQueryString
        /// turns them into the query; Export is called for each item result and forwards the item
        /// to the runner.
        /// </summary>
        private class ListItemExporter : ItemExporterBase
        {
            /// <summary>
            /// Compared with the server version cast to int. Versions at or above it get the
            /// recursive query prefix and have items built from field values; lower ones get items
            /// from the result's XML node.
            /// </summary>
            private const int ModernServerVersion = 2;

            public ListItemExporter()
            {
                // Starts with no filter and a zero counter, so the first Export call sets up the
                // progress totals.
                _viewXML = string.Empty;
                _counter = 0;
            }

            /// <summary>
            /// Parses a fragment by wrapping it in a fixed outer element, so several top-level
            /// nodes are accepted. Children whose outer XML starts with the ignored prefix are
            /// dropped. The first remaining child's first child is returned, which is the condition
            /// under the fragment's top element. Empty input, malformed XML or a fragment with no
            /// usable node gives null; a parse error is also logged.
            /// </summary>
            private XmlNode GetViewRoot(string viewXML)
            {
                XmlNode viewRootNode = null;
                try
                {
                    if (!string.IsNullOrEmpty(viewXML))
                    {
                        XmlDocument tmpXmlDocument = new XmlDocument();
                        tmpXmlDocument.LoadXml(ExportStrings.ViewXmlWrapperStart() + viewXML + ExportStrings.ViewXmlWrapperEnd());
                        var viewRootNodes = tmpXmlDocument.FirstChild.ChildNodes.Cast<XmlNode>().Where(ignoreNode => !ignoreNode.OuterXml.StartsWith(ExportStrings.IgnoredNodePrefix()));
                        if (viewRootNodes.Count() > 0)
                        {
                            XmlNode viewXmlNode = viewRootNodes.FirstOrDefault();
                            if (viewXmlNode != null)
                            {
                                viewRootNode = viewXmlNode.FirstChild;
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.ViewParserLogSource(), ExportStrings.GetViewRootMethod(), viewXML, ex.Message);
                }
                return viewRootNode;
            }

            /// <summary>
            /// Joins two query fragments. The inner conditions of both are copied into a new
            /// document as children of an And element under a query element, and the outer XML is
            /// returned. If either fragment has no usable condition, or an error occurs, the second
            /// argument is returned unchanged, and the first argument is then dropped.
            /// </summary>
            private string MergeXmlNodes(string queryXML, string viewFiledXML)
            {
                XmlNode queryRootNode = null;
                XmlNode viewRootNode = null;
                try
                {
                    queryRootNode = GetViewRoot(queryXML);
                    if (queryRootNode != null)
                    {
                        // The second fragment is parsed only when the first produced a condition.
                        viewRootNode = GetViewRoot(viewFiledXML);
                    }
                    else
                    {
                        return viewFiledXML;
                    }
                    if (viewRootNode != null)
                    {
                        XmlDocument completeQueryXmlDocument = new XmlDocument();
                        XmlElement outerNode = completeQueryXmlDocument.CreateElement(ExportStrings.QueryElementName());
                        XmlElement andNode = completeQueryXmlDocument.CreateElement(ExportStrings.AndElementName());
                        // ImportNode with deep copy is needed because nodes from the temporary
                        // documents cannot be appended to another XmlDocument directly.
                        XmlNode queryNodeCopy = completeQueryXmlDocument.ImportNode(queryRootNode, true);
                        XmlNode viewRootNodeCopy = completeQueryXmlDocument.ImportNode(viewRootNode, true);
                        completeQueryXmlDocument.AppendChild(outerNode);
                        outerNode.AppendChild(andNode);
                        andNode.AppendChild(queryNodeCopy);
                        andNode.AppendChild(viewRootNodeCopy);
                        return outerNode.OuterXml;
                    }
                    return viewFiledXML;
                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.ItemExporterLogSource(), ExportStrings.MergeXmlNodesMethod(), ex.Message);
                }
                return viewFiledXML;
            }

            public ListItemExportHandlerType HandlerType
            {
                get
                {
                    return ListItemExportHandlerType.Item;
                }
            }

            /// <summary>
            /// Must run before GetQueryString or Export, which read the fields set here. A null
            /// view leaves ViewId and defaultView as they were. The filter string is taken from
            /// Runner.ListUrl.
            /// </summary>
            public void Prepare(ListExporter runnerCore, DocumentEntry sourceList,
                ListViewInfo view, string destinationUrl, string parentENodePath)
            {
                Runner = runnerCore;
                ExportConfig = sourceList;
                ExportLicense = ExportConfig.GetWeb();
                DestinationUrl = destinationUrl;
                SourceListId = sourceList.GetId();
                if (view != null)
                {
                    defaultView = view;
                    ViewId = view.GetId();
                }
                _viewXML = Runner.ListUrl;
            }

            /// <summary>
            /// Fills the given query object and returns the same object. Without a view, it uses
            /// the recursive prefix plus the filter on modern servers, and the filter alone, or a
            /// field-based default, on older ones. With a view, it uses the view's query, or that
            /// query merged with the filter, together with the view's fields. On modern servers the
            /// prefix is added only when a filter is present.
            /// </summary>
            public IQueryString GetQueryString(ref IQueryString query)
            {
                if ((int)ExportLicense.GetVersion().GetServerVersion() >= ModernServerVersion)
                {
                    // An empty ViewId means no view was given to Prepare, so defaultView is not
                    // read in this branch.
                    if (ViewId.Equals(Guid.Empty))
                    {
                        if (string.IsNullOrEmpty(_viewXML))
                        {
                            query.SetQuery(ExportStrings.RecursiveQueryPrefix());
                        }
                        else
                        {
                            query.SetQuery(ExportStrings.RecursiveQueryPrefix() + _viewXML);
                        }

                    }
                    else
                    {
                        if (string.IsNullOrEmpty(_viewXML))
                        {
                            query.SetQuery(defaultView.GetQuery().GetQuery());
                            query.SetViewFields(defaultView.GetViewFields());
                        }
                        else
                        {
                            // The view query goes first and the stored filter second. If the view
                            // query has no usable condition, MergeXmlNodes returns only the
                            // filter.
                            query.SetQuery(ExportStrings.RecursiveQueryPrefix() + MergeXmlNodes(defaultView.GetQuery().GetQuery(), _viewXML));
                            query.SetViewFields(defaultView.GetViewFields());
                        }
                    }
                }
                else
                {
                    if (ViewId.Equals(Guid.Empty))
                    {
                        if (string.IsNullOrEmpty(_viewXML))
                        {
                            // The first order field is checked first; the second is used only when
                            // the first is missing. A list with neither gets an empty query.
                            if (ExportConfig.GetFields().GetFieldByInternalName(ExportStrings.FirstOrderFieldName()) != null)
                            {
                                query.SetQuery(ExportStrings.FirstOrderQuery());
                            }
                            else if (ExportConfig.GetFields().GetFieldByInternalName(ExportStrings.SecondOrderFieldName()) != null)
                            {
                                query.SetQuery(ExportStrings.SecondOrderQuery());
                            }
                            else
                            {
                                query.SetQuery(string.Empty);
                            }
                        }
                        else
                        {
                            query.SetQuery(_viewXML);
                        }
                    }
                    else
                    {
                        if (string.IsNullOrEmpty(_viewXML))
                        {
                            query.SetQuery(defaultView.GetQuery().GetQuery());
                            query.SetViewFields(defaultView.GetViewFields());
                        }
                        else
                        {
                            query.SetQuery(MergeXmlNodes(defaultView.GetQuery().GetQuery(), _viewXML));
                            query.SetViewFields(defaultView.GetViewFields());
                        }
                    }
                }

                return query;
            }

            /// <summary>
            /// Handles one item result. Cancelled results are ignored. A failed result writes a
            /// failure summary, and with buffering off it cancels the pending requests. Otherwise
            /// the item is built, passed to Runner.ExportItem and disposed, and a failure while
            /// doing this sets status -11 on the runner and writes a completed-item record.
            /// </summary>
            public void Export(IItemResult itemResult)
            {
                if (itemResult.IsCancelled())
                {
                    return;
                }
                bool exportStatus = true;
                // The request type matches the traverser in use, so CancelRequests targets the
                // queue this export actually fills.
                RequestType requestType = Runner.ExportSettings.UseCacheBasedTraverser ? RequestType.Export_GetData : RequestType.Export;
                if (itemResult.HasFailed())
                {
                    // The failure summary uses the result's URL for both the list root and the
                    // item source, and an empty target.
                    Runner.ListRootUrl = itemResult.GetUrl();
                    Runner.ItemSourceUrl = itemResult.GetUrl();
                    Runner.TargetUrl = "";
                    Runner.CurrentItemId = itemResult.GetItemId();
                    Runner.StatusText = ExportStrings.ItemFailedStatus();
                    Runner.MessageText = ExportStrings.ItemFailedMessage();
                    Runner.WriteItemSummary();
                    if (!Runner.IsBufferingEnabled)
                    {
                        Runner.ExportLicense.RequestManager.CancelRequests(requestType);
                        return;
                    }
                    return;
                }
                try
                {
                    exportStatus = true;
                    // Runs once per exporter. The cast needs an ItemResultWithIndex and throws
                    // otherwise, which reaches the outer catch and skips this item. The
                    // post-increment stores 0 in CompletedWeight and leaves _counter at 1.
                    if (_counter == 0)
                    {
                        Runner.CompletedWeight = 0;
                        Runner.TotalWeight = ((ItemResultWithIndex)itemResult).GetTotalCount();
                        Runner.CompletedWeight = _counter++;
                    }
                    // With buffering off, pending requests are cancelled and the item is not
                    // exported, even when it succeeded.
                    if (!Runner.IsBufferingEnabled)
                    {
                        Runner.ExportLicense.RequestManager.CancelRequests(requestType);
                        return;
                    }
                    if (itemResult.IsCancelled())
                    {
                        return;
                    }
                    string destinationPath = Path.Combine(DestinationUrl, itemResult.GetFolderPath());
                    ExportJob sourceItemInstance = null;
                    try
                    {
                        // Older servers give the item through its XML node. Newer ones build it
                        // from the folder, URL, file name and field values. The field values must
                        // be a Dictionary, and the item id must parse as an invariant-culture
                        // integer, or the inner catch sets status -11.
                        if ((int)ExportConfig.GetWeb().GetVersion().GetServerVersion() < ModernServerVersion)
                        {
                            sourceItemInstance = ExportConfig.GetItem(itemResult.GetItemNode());
                        }
                        else
                        {
                            sourceItemInstance = Runner.ExportConfig.CreateItem(itemResult.GetFolderPath(),
                                itemResult.GetUrl(), itemResult.GetFileName(),
                                (Dictionary<string, object>)itemResult.GetFieldValues(), int.Parse(itemResult.GetItemId(), CultureInfo.InvariantCulture));
                        }
                        if (sourceItemInstance != null)
                        {
                            // The fixed arguments 1 and false are passed with the view id. Export
                            // adds no other handling for a successful item.
                            Runner.ExportItem(DestinationUrl, itemResult.GetFolderPath(), itemResult.GetDisplayName(),
                                itemResult.GetItemId(), 1, sourceItemInstance, false, ViewId);
                        }
                        else
                        {
                            ExportLogger.GetLogger().WriteToLog(ExportStrings.ItemExporterWarningSource(), ExportStrings.ExportMethod(), ExportStrings.ItemNotFoundMessage());
                        }
                    }
                    catch (Exception ex)
                    {
                        exportStatus = false;
                        Runner.StatusCode = -11;
                        Runner.StatusText = ExportStrings.ItemExportFailedStatus();
                        Runner.MessageText = ex.Message;
                        ExportLogger.GetLogger().WriteToLog(ExportStrings.ItemExporterLogSource(), ExportStrings.ExportMethod(), ex.Message);
                    }
                    finally
                    {
                        // The item is disposed even if ExportItem threw, and the reference is
                        // cleared before the completed-item record is written.
                        if (sourceItemInstance != null)
                        {
                            sourceItemInstance.Dispose();
                            sourceItemInstance = null;
                        }
                        if (!exportStatus)
                        {
                            Runner.WriteCompletedItem();
                        }
                    }
                    // Logs progress when the processed count is a multiple of 100. A count of 0
                    // also matches, so a log line can appear before any item is counted.
                    if (Runner.ProcessedCount % 100 == 0)
                    {
                        ExportLogger.GetLogger().WriteToLog(ExportStrings.ItemExporterLogSource(), ExportStrings.ExportMethod(), ExportStrings.ProcessedItemsMessage() + Runner.ProcessedCount.ToString());
                    }
                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.ItemExporterLogSource(), ExportStrings.ExportOuterMethod(), ex.Message);
                }
            }
        }
    }
}
