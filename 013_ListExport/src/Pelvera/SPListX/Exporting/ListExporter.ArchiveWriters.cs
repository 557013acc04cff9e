/*
 * Names and writes exported list documents and attachments, either as separate files on disk
 * (FileExportWriter) or as entries of a zip package (ad). Both pick a file name from a document or
 * one of its versions. That name can sit inside a version folder, be a versioned name, or, when
 * masking is on and the built name is already found, come from the AlternateFileName template.
 * Both then hand the content to a pf method (to.pf or owner.pf). ad keeps one ZipArchive open in
 * Update mode: OpenOrCreate runs first, each Prepare call sets entryName for the Write call after
 * it, and Dispose writes the package and applies the last item's dates. ZipExportedFiles instead
 * packs a whole folder into size-limited parts and then deletes that folder, and outcomes are
 * reported by setting fields on the owning ListExporter.
 */
namespace Pelvera.SPListX.Exporting {
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.IO.Compression;
    using __na963f81adc3205f5338c655e;
    using LogAccess;
    using RemoteSiteModel;

    public partial class ListExporter : u, C0mct, IMetadataTracker {
        internal partial class FileExportWriter : ac
        {
            /// <summary>
            /// Builds the full disk path for one document, or one of its versions. The directory is
            /// absoluteDestinationPath, extended by a to.wJ3qdZ folder when CreateVersionFolder is
            /// set. The name is the plain file name, or a to.pc name plus extension when
            /// VersionFileOption is set. It is replaced by a GetTagName name when FileMaskingOption
            /// is set and a.k.dm is true for the first path. Exceptions are logged under the
            /// "PrepareExport" label and not rethrown, so the caller only sees the returned string,
            /// which may then be empty or partly built.
            /// </summary>
            public string PrepareExport(string absoluteDestinationPath, RemoteSiteModel.DocumentRecord sourceFileInstance, RemoteSiteModel.ExportFileVersion version, bool CreateVersionFolder)
            {
                string result = string.Empty;
                try
                {
                    if (CreateVersionFolder)
                    {
                        string versionFolder = string.Empty;

                        // A null version means the current document is exported, so its
                        // GetObjectVersion value names the folder; with a version, that version's
                        // GetObjectId is used instead, giving one folder per exported version.
                        if (version == null)
                        {
                            versionFolder = to.wJ3qdZ(sourceFileInstance, sourceFileInstance.GetObjectVersion().ToString());
                        }
                        else
                        {
                            versionFolder = to.wJ3qdZ(sourceFileInstance, version.GetObjectId().ToString());
                        }

                        // absoluteDestinationPath is reassigned here, so the masking step further
                        // down also builds its path inside this version folder.
                        absoluteDestinationPath = Path.Combine(absoluteDestinationPath, versionFolder);

                        // The folder is handed to a.l.lDpGfZ only when a.l.dt is false for it, and
                        // this happens before any path inside it is returned.
                        if (!a.l.dt(absoluteDestinationPath))
                        {
                            a.l.lDpGfZ(absoluteDestinationPath);
                        }

                        string fileNameToUse = String.Empty;

                        // Name selection order used the same way throughout the file: when a
                        // version is given and its zer9I() properties hold a non-null bg.г()
                        // value, that value decides. If it equals bg.acr() the name comes from the
                        // bg.acs() property, otherwise from RpBinZ(). Without such a version
                        // value, the document's own properties decide in the same way, so a
                        // version whose bg.г() value is null falls through to the document.
                        if (version != null && version.zer9I().GetListItemProperties()[(object)bg.г()] != null)
                        {
                            if (version.zer9I().GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                            {
                                // Joining GetFileNameWithoutExtension and GetExtension keeps only
                                // the last segment of the property value; for example
                                // "Shared/report.v2.pdf" gives "report.v2" plus ".pdf", that is
                                // "report.v2.pdf".
                                fileNameToUse = Path.GetFileNameWithoutExtension(version.zer9I().GetListItemProperties()[(object)bg.acs()].ToString()) + Path.GetExtension(version.zer9I().GetListItemProperties()[(object)bg.acs()].ToString());
                            }
                            else
                            {
                                // Path.GetFileName drops everything up to the last directory
                                // separator, so only the leaf name of RpBinZ() is kept.
                                fileNameToUse = System.IO.Path.GetFileName(version.zer9I().RpBinZ());
                            }
                        }
                        else if (sourceFileInstance.GetListItemProperties()[(object)bg.г()] != null && sourceFileInstance.GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                        {
                            fileNameToUse = Path.GetFileNameWithoutExtension(sourceFileInstance.GetListItemProperties()[(object)bg.acs()].ToString()) + Path.GetExtension(sourceFileInstance.GetListItemProperties()[(object)bg.acs()].ToString());
                        }
                        else
                        {
                            fileNameToUse = System.IO.Path.GetFileName(sourceFileInstance.RpBinZ());
                        }

                        result = System.IO.Path.Combine(absoluteDestinationPath, fileNameToUse);
                    }
                    else
                    {
                        // Without a version folder, VersionFileOption puts the version into the
                        // name instead. to.pc supplies the base name from the document and
                        // version, and only the extension is taken from the selected source.
                        if (to.hw.FileOptions.VersionFileOption)
                        {
                            string fileDelimitedName = string.Empty;
                            string extension = string.Empty;

                            if (version != null && version.zer9I().GetListItemProperties()[(object)bg.г()] != null)
                            {
                                if (version.zer9I().GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                                {
                                    extension = Path.GetExtension(version.zer9I().GetListItemProperties()[(object)bg.acs()].ToString());
                                }
                                else
                                {
                                    extension = System.IO.Path.GetExtension(version.zer9I().RpBinZ());
                                }
                            }
                            else if (sourceFileInstance.GetListItemProperties()[(object)bg.г()] != null && sourceFileInstance.GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                            {
                                extension = Path.GetExtension(sourceFileInstance.GetListItemProperties()[(object)bg.acs()].ToString());
                            }
                            else
                            {
                                extension = System.IO.Path.GetExtension(sourceFileInstance.RpBinZ());
                            }

                            fileDelimitedName = to.pc(sourceFileInstance, version);
                            // The name is the to.pc text followed by the extension, which includes
                            // its dot; for example a base "Budget_3" with ".xlsx" gives
                            // "Budget_3.xlsx".
                            string fileNameToUyse33 = fileDelimitedName + extension; result = System.IO.Path.Combine(absoluteDestinationPath, fileNameToUyse33);
                        }
                        else
                        {
                            // Plain case: the name is chosen as above and placed directly in
                            // absoluteDestinationPath with no version information added.
                            string fileNameToUse = String.Empty;

                            if (version != null && version.zer9I().GetListItemProperties()[(object)bg.г()] != null)
                            {
                                if (version.zer9I().GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                                {
                                    fileNameToUse = Path.GetFileNameWithoutExtension(version.zer9I().GetListItemProperties()[(object)bg.acs()].ToString()) + Path.GetExtension(version.zer9I().GetListItemProperties()[(object)bg.acs()].ToString());
                                }
                                else
                                {
                                    fileNameToUse = System.IO.Path.GetFileName(version.zer9I().RpBinZ());
                                }
                            }
                            else if (sourceFileInstance.GetListItemProperties()[(object)bg.г()] != null && sourceFileInstance.GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                            {
                                fileNameToUse = Path.GetFileNameWithoutExtension(sourceFileInstance.GetListItemProperties()[(object)bg.acs()].ToString()) + Path.GetExtension(sourceFileInstance.GetListItemProperties()[(object)bg.acs()].ToString());
                            }
                            else
                            {
                                fileNameToUse = System.IO.Path.GetFileName(sourceFileInstance.RpBinZ());
                            }

                            string finalFileName = fileNameToUse; result = System.IO.Path.Combine(absoluteDestinationPath, finalFileName);
                        }
                    }

                    // check for file masking
                    if (a.k.dm(result) && to.hw.FileOptions.FileMaskingOption)
                    {
                        string tagName = ""; string extension = "";

                        if (version != null && version.zer9I().GetListItemProperties()[(object)bg.г()] != null)
                        {
                            if (version.zer9I().GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                            {
                                extension = System.IO.Path.GetExtension(version.zer9I().GetListItemProperties()[(object)bg.acs()].ToString());
                            }
                            else
                            {
                                extension = System.IO.Path.GetExtension(version.zer9I().RpBinZ());
                            }
                        }
                        else if (sourceFileInstance.GetListItemProperties()[(object)bg.г()] != null && sourceFileInstance.GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                        {
                            extension = System.IO.Path.GetExtension(sourceFileInstance.GetListItemProperties()[(object)bg.acs()].ToString());
                        }
                        else
                        {
                            extension = System.IO.Path.GetExtension(sourceFileInstance.RpBinZ());
                        }

                        // result is passed as fileName, so $FileReferenceName becomes its leaf
                        // name without extension and any $ExportedRevId numbering probes the
                        // directory of result.
                        tagName = GetTagName(sourceFileInstance, version, result, string.Empty);

                        string maskedFileName = tagName + extension;
                        result = System.IO.Path.Combine(absoluteDestinationPath, maskedFileName);
                    }

                    // to.ku receives the final path only when every step above succeeded; an
                    // exception jumps past this assignment and leaves to.ku as it was.
                    to.ku = result;
                }
                catch (Exception ex)
                {
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.adw(), "PrepareExport", ex.Message);
                }

                return result;
            }

            /// <summary>
            /// Writes one source object to filePath through to.pf and returns the same value it
            /// puts in the out parameter. When a.k.dm is true for filePath and FileOverWriteOption
            /// is off, nothing is written. Instead, result is false, to.mc is incremented, and a
            /// warning status with the text "File already exists" is recorded. Exceptions are
            /// logged and give false.
            /// </summary>
            public bool WriteStream(string filePath, object sourceFileObject, out bool result, DateTime createdDate, DateTime modifiedDate)
            {
                try
                {
                    if (!a.k.dm(filePath) || to.hw.FileOptions.FileOverWriteOption)
                    {
                        result = to.pf(filePath, sourceFileObject, createdDate, modifiedDate, null);
                    }
                    else
                    {
                        result = false;
                        to.mc++;
                        to.ResultNumber = F7qcWOmI.HasWarnings;
                        to.kx = "File already exists";
                    }

                    // After a failed write with to.exportFailed set, to.pg is called with the path
                    // and the flag is cleared, so a later failure triggers to.pg again only if the
                    // flag is set again.
                    if (!result && to.exportFailed)
                    {
                        to.pg(filePath);
                        to.exportFailed = false;
                    }
                }
                catch (Exception ex)
                {
                    result = false;
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.adw(), "Cannot Export File.", ex.Message);
                }

                return result;
            }

            /// <summary>
            /// Expands the AlternateFileName template into a base name without extension; a null or
            /// empty template gives an empty string. Tokens are replaced one after another over the
            /// growing text, so a value inserted earlier that itself contains a later token, such
            /// as a file name holding "$CurrentVersion", is replaced again. Tokens not listed stay
            /// as literal text. On an exception the text built up to that point is returned and the
            /// error is logged.
            /// </summary>
            public string GetTagName(RemoteSiteModel.DocumentRecord sourceFileInstance, RemoteSiteModel.ExportFileVersion fileVersion, string fileName, string versionFolderName)
            {
                string result = string.Empty;

                try
                {
                    if (!String.IsNullOrEmpty(to.hw.FileOptions.AlternateFileName))
                    {
                        result = to.hw.FileOptions.AlternateFileName;

                        // Dates use a two-digit day, two-digit month and four-digit year separated
                        // by hyphens. $ExportedDate takes the local time at the moment of the
                        // call, so two calls on either side of midnight give different text.
                        result = result.Replace("$ExportedDate", System.DateTime.Now.ToString("dd-MM-yyyy"));
                        result = result.Replace("$JobID", to.hw.GetTaskName());
                        // The "N" format gives 32 hex digits without hyphens, and a fresh Guid is
                        // made per call, so every expansion with $GUID differs even for the same
                        // document.
                        result = result.Replace("$GUID", Guid.NewGuid().ToString("N"));
                        result = result.Replace("$UniqueId", sourceFileInstance.GetList().BYp5WZ());
                        result = result.Replace("$CreatedDate", sourceFileInstance.GetTimeCreated().ToString("dd-MM-yyyy"));
                        result = result.Replace("$ModifiedDate", sourceFileInstance.GetTimeModified().ToString("dd-MM-yyyy"));
                        result = result.Replace("$FileName", to.DBT0IZ(sourceFileInstance.nQbPw()));
                        result = result.Replace("$Extension", to.DBT0IZ(sourceFileInstance.GetLastModifiedBy()));
                        result = result.Replace("$MajorVersion", sourceFileInstance.GetObjectId().ToString());
                        // fileName is the path built by PrepareExport, and only its leaf name
                        // minus extension is inserted; for example "C:\out\3.0\report.pdf" gives
                        // "report".
                        result = result.Replace("$FileReferenceName", Path.GetFileNameWithoutExtension(fileName));

                        // $CurrentVersion follows the same rule as the version folder: the
                        // document's GetObjectVersion without a version, the version's GetObjectId
                        // with one.
                        if (fileVersion == null)
                        {
                            result = result.Replace("$CurrentVersion", sourceFileInstance.GetObjectVersion().ToString());
                        }
                        else
                        {
                            result = result.Replace("$CurrentVersion", fileVersion.GetObjectId().ToString());
                        }

                        // The parent is looked up only when the token is present. The directory
                        // part of GetFullUrl() is cut after its last backslash; with no backslash,
                        // LastIndexOf returns -1 and the whole directory text is used. A null
                        // directory makes Substring throw, which the catch logs.
                        if (result.Contains("$ParentFolderName"))
                        {
                            string parent = System.IO.Path.GetDirectoryName(sourceFileInstance.GetFullUrl());
                            result = result.Replace("$ParentFolderName", parent.Substring(parent.LastIndexOf(@"\") + 1));
                        }

                        // $ExportedRevId becomes the lowest number from 1 upward for which a.k.dm
                        // is false on the directory of fileName plus the name plus the extension.
                        // For example, with template "rev$ExportedRevId", fileName "C:\out\a.pdf"
                        // and ".pdf", the candidates are "C:\out\rev1.pdf", then
                        // "C:\out\rev2.pdf", and so on. The extension is selected by the same rule
                        // as the file name.
                        if (result.Contains("$ExportedRevId"))
                        {
                            string extension = String.Empty;

                            if (fileVersion != null && fileVersion.zer9I().GetListItemProperties()[(object)bg.г()] != null)
                            {
                                if (fileVersion.zer9I().GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                                {
                                    extension = Path.GetExtension(fileVersion.zer9I().GetListItemProperties()[(object)bg.acs()].ToString());
                                }
                                else
                                {
                                    extension = System.IO.Path.GetExtension(fileVersion.zer9I().RpBinZ());
                                }
                            }
                            else if (sourceFileInstance.GetListItemProperties()[(object)bg.г()] != null && sourceFileInstance.GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                            {
                                extension = Path.GetExtension(sourceFileInstance.GetListItemProperties()[(object)bg.acs()].ToString());
                            }
                            else
                            {
                                extension = System.IO.Path.GetExtension(sourceFileInstance.RpBinZ());
                            }

                            int addNumber = 1;

                            // The token is first swapped for a placeholder so each candidate can
                            // be rebuilt from the same text by replacing only the placeholder; a
                            // literal "%addedVersion%" already in the template is numbered as
                            // well.
                            result = result.Replace("$ExportedRevId", "%addedVersion%");
                            string tempName = result.Replace("%addedVersion%", addNumber.ToString());

                            string candidatePath = string.Format(@"{0}\{1}{2}", Path.GetDirectoryName(fileName), tempName, extension);

                            while (a.k.dm(candidatePath))
                            {
                                addNumber++;

                                tempName = result.Replace("%addedVersion%", addNumber.ToString());

                                candidatePath = string.Format(@"{0}\{1}{2}", Path.GetDirectoryName(fileName), tempName, extension);
                            }

                            // The returned base name carries the chosen number but no extension;
                            // PrepareExport appends the extension itself.
                            result = tempName;
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.adu(), "Tagname", ex.Message);
                }

                return result;
            }
        }

        /// <summary>
        /// Writes exported items into a zip package through one ZipArchive. A caller opens the
        /// package with OpenOrCreate. For each item it then calls PrepareExport or
        /// PrepareAttachmentExport to set entryName, followed by WriteStream or
        /// WriteAttachmentStream to check and write that entry, and finally calls Dispose. Status
        /// and messages are reported by assigning fields of the owning ListExporter, and exceptions
        /// are caught and logged inside each member rather than passed on.
        /// </summary>
        internal class ad : ac
        {
            /// <summary>
            /// Both package dates start at the construction time, so Dispose has values to apply
            /// even when no item was written; the names start empty rather than null.
            /// </summary>
            internal ad(ListExporter owner)
            {
                this.packageCreatedDate = DateTime.Now;
                this.packageModifiedDate = DateTime.Now;
                this.packagePath = String.Empty;
                this.entryName = string.Empty;
                this.entryExtension = string.Empty;

                this.owner = owner;
            }

            /// <summary>
            /// ZipArchiveMode.Update opens an existing package and keeps its entries, or creates
            /// the file when absent. packagePath changes only after the open succeeds. On failure
            /// the owner gets an error status and messages, and the archive field keeps its earlier
            /// value.
            /// </summary>
            public void OpenOrCreate(string destinationPackagePath)
            {
                try
                {
                    this.archive = ZipFile.Open(destinationPackagePath, ZipArchiveMode.Update);
                    this.packagePath = destinationPackagePath;
                }
                catch (Exception ex)
                {
                    this.owner.ResultNumber = F7qcWOmI.Error;
                    this.owner.ResultRemarks = bg.adr();
                    this.owner.kx = bg.acy();
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.acg(), bg.ads(), ex.Message);
                }
            }

            /// <summary>
            /// The archive is disposed before the dates are set because disposing writes the
            /// package file, which would otherwise replace the modified time set below; it is set
            /// to null so a second call skips it. The dates are those of the last item written, and
            /// after ZipExportedFiles they go to the last part named in packagePath.
            /// </summary>
            public void Dispose()
            {
                try
                {
                    if (this.archive != null)
                    {
                        this.archive.Dispose();
                        this.archive = null;
                    }

                    if (this.owner.hw.FileOptions.RetainCreatedDate)
                    {
                        a.l.dv(this.packagePath, this.packageCreatedDate);
                    }

                    if (this.owner.hw.FileOptions.RetainModifiedDate)
                    {
                        a.k.dl(this.packagePath, this.packageModifiedDate);
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.acg(), bg.adq(), ex.Message);
                }
            }

            /// <summary>
            /// Unlike the disk writer, this sets this.entryName, the name inside the archive, and
            /// returns the package path rather than a file path. result holds the owner's wJ3qdZ
            /// folder text only when CreateVersionFolder is set and stays empty otherwise; it
            /// becomes the folder prefix of the entry and of any masked name. The entry name then
            /// stays in place for the next write call.
            /// </summary>
            public string PrepareExport(string absoluteDestinationPath, RemoteSiteModel.DocumentRecord sourceFileInstance, RemoteSiteModel.ExportFileVersion version, bool CreateVersionFolder)
            {
                string result = string.Empty;
                try
                {
                    if (CreateVersionFolder)
                    {
                        if (version == null)
                        {
                            result = this.owner.wJ3qdZ(sourceFileInstance, sourceFileInstance.GetObjectVersion().ToString());
                        }
                        else
                        {
                            result = this.owner.wJ3qdZ(sourceFileInstance, version.GetObjectId().ToString());
                        }

                        string fileNameToUse = String.Empty;

                        if (version != null && version.zer9I().GetListItemProperties()[(object)bg.г()] != null)
                        {
                            if (version.zer9I().GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                            {
                                fileNameToUse = Path.GetFileNameWithoutExtension(version.zer9I().GetListItemProperties()[(object)bg.acs()].ToString()) + Path.GetExtension(version.zer9I().GetListItemProperties()[(object)bg.acs()].ToString());
                            }
                            else
                            {
                                fileNameToUse = System.IO.Path.GetFileName(version.zer9I().RpBinZ());
                            }
                        }
                        else if (sourceFileInstance.GetListItemProperties()[(object)bg.г()] != null && sourceFileInstance.GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                        {
                            fileNameToUse = Path.GetFileNameWithoutExtension(sourceFileInstance.GetListItemProperties()[(object)bg.acs()].ToString()) + Path.GetExtension(sourceFileInstance.GetListItemProperties()[(object)bg.acs()].ToString());
                        }
                        else
                        {
                            fileNameToUse = System.IO.Path.GetFileName(sourceFileInstance.RpBinZ());
                        }

                        // Path.Combine joins with a backslash, so the entry is named like
                        // "3.0\report.pdf" and later lookups compare against exactly that text.
                        this.entryName = Path.Combine(result, fileNameToUse);
                    }
                    else
                    {
                        if (this.owner.hw.FileOptions.VersionFileOption)
                        {
                            string fileDelimitedName = string.Empty;
                            string extension = string.Empty;

                            if (version != null && version.zer9I().GetListItemProperties()[(object)bg.г()] != null)
                            {
                                if (version.zer9I().GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                                {
                                    extension = Path.GetExtension(version.zer9I().GetListItemProperties()[(object)bg.acs()].ToString());
                                }
                                else
                                {
                                    extension = System.IO.Path.GetExtension(version.zer9I().RpBinZ());
                                }
                            }
                            else if (sourceFileInstance.GetListItemProperties()[(object)bg.г()] != null && sourceFileInstance.GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                            {
                                extension = Path.GetExtension(sourceFileInstance.GetListItemProperties()[(object)bg.acs()].ToString());
                            }
                            else
                            {
                                extension = System.IO.Path.GetExtension(sourceFileInstance.RpBinZ());
                            }

                            this.entryExtension = extension;

                            // The entry name is owner.pc's text followed by the extension, placed
                            // at the package root with no folder.
                            fileDelimitedName = this.owner.pc(sourceFileInstance, version);

                            string fileNameToUyse33 = fileDelimitedName + extension; this.entryName = fileNameToUyse33;
                        }
                        else
                        {
                            if (version != null && version.zer9I().GetListItemProperties()[(object)bg.г()] != null)
                            {
                                if (version.zer9I().GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                                {
                                    this.entryName = Path.GetFileNameWithoutExtension(version.zer9I().GetListItemProperties()[(object)bg.acs()].ToString()) + Path.GetExtension(version.zer9I().GetListItemProperties()[(object)bg.acs()].ToString());
                                }
                                else
                                {
                                    this.entryName = System.IO.Path.GetFileName(version.zer9I().RpBinZ());
                                }
                            }
                            else if (sourceFileInstance.GetListItemProperties()[(object)bg.г()] != null && sourceFileInstance.GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                            {
                                this.entryName = Path.GetFileNameWithoutExtension(sourceFileInstance.GetListItemProperties()[(object)bg.acs()].ToString()) + Path.GetExtension(sourceFileInstance.GetListItemProperties()[(object)bg.acs()].ToString());
                            }
                            else
                            {
                                this.entryName = System.IO.Path.GetFileName(sourceFileInstance.RpBinZ());
                            }
                        }
                    }

                    // check for zip file masking
                    foreach (ZipArchiveEntry entry in this.archive.Entries)
                    {
                        if (String.Equals(entry.FullName, this.entryName, StringComparison.InvariantCulture))
                        {
                            if (this.owner.hw.FileOptions.FileMaskingOption)
                            {
                                string tagName = ""; string extension = "";
                                extension = "";

                                if (version != null && version.zer9I().GetListItemProperties()[(object)bg.г()] != null)
                                {
                                    if (version.zer9I().GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                                    {
                                        extension = System.IO.Path.GetExtension(version.zer9I().GetListItemProperties()[(object)bg.acs()].ToString());
                                    }
                                    else
                                    {
                                        extension = System.IO.Path.GetExtension(version.zer9I().RpBinZ());
                                    }
                                }
                                else if (sourceFileInstance.GetListItemProperties()[(object)bg.г()] != null && sourceFileInstance.GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                                {
                                    extension = System.IO.Path.GetExtension(sourceFileInstance.GetListItemProperties()[(object)bg.acs()].ToString());
                                }
                                else
                                {
                                    extension = System.IO.Path.GetExtension(sourceFileInstance.RpBinZ());
                                }

                                // result is passed as versionFolderName so $ExportedRevId
                                // numbering checks names inside the same folder; with an empty
                                // result, Path.Combine yields just the masked name.
                                tagName = GetTagName(sourceFileInstance, version, this.entryName, result);

                                string maskedFileName = tagName + extension;
                                this.entryName = Path.Combine(result, maskedFileName);
                            }

                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.acg(), bg.adp(), ex.Message);
                }

                // The package path is returned even when an exception cut the preparation short,
                // in which case entryName may hold the value from an earlier call or a partly
                // built one.
                return this.packagePath;
            }

            /// <summary>
            /// Sets entryName to the leaf name of filePath for one attachment, so it lands at the
            /// package root with no version folder. If an entry of that exact name exists and
            /// FileMaskingOption is on, the name becomes the attachment template expansion plus
            /// filePath's extension. Like PrepareExport, it returns the package path and leaves the
            /// entry name for the next write call.
            /// </summary>
            public string PrepareAttachmentExport(string absoluteDestinationPath, RemoteSiteModel.ExportItem sourceItemInstance, string filePath)
            {
                try
                {
                    this.entryName = Path.GetFileName(filePath);

                    // check for zip file masking
                    foreach (ZipArchiveEntry entry in this.archive.Entries)
                    {
                        if (String.Equals(entry.FullName, this.entryName, StringComparison.InvariantCulture))
                        {
                            if (this.owner.hw.FileOptions.FileMaskingOption)
                            {
                                string tagName = ""; string extension = "";
                                extension = "";

                                extension = System.IO.Path.GetExtension(filePath);

                                tagName = GetTagName(sourceItemInstance, this.entryName);

                                string maskedFileName = tagName + extension;
                                this.entryName = maskedFileName;
                            }

                            break;
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.acg(), bg.ado(), ex.Message);
                }

                return this.packagePath;
            }

            /// <summary>
            /// Moves every file under absoluteDestinationPath into the package, starting a new
            /// numbered part when the current one is full. The finally block deletes the folder, so
            /// it is removed even when adding failed partway. Files whose path ends with bg.adk()
            /// are skipped. Entry names are the paths relative to the folder: "C:\exp\sub\a.txt"
            /// under "C:\exp" becomes "sub\a.txt".
            /// </summary>
            public void ZipExportedFiles(string absoluteDestinationPath)
            {
                try
                {
                    try
                    {
                        string finalPathLenghtCheck = string.Empty;
                        long packageLength = 0;
                        // partNo is local, so part numbering starts again at 1 on each call, and
                        // packageLength counts from 0 even when the opened package already holds
                        // entries.
                        int partNo = 0;

                        // AllDirectories includes files in subfolders, such as version folders,
                        // and their relative paths keep those folders in the entry names.
                        IEnumerable<string> exportedFilesPaths = Directory.EnumerateFiles(absoluteDestinationPath, "*.*", SearchOption.AllDirectories);
                        foreach (string exportedFilePath in exportedFilesPaths)
                        {
                            if (!exportedFilePath.EndsWith(bg.adk()))
                            {
                                finalPathLenghtCheck = exportedFilePath.Replace(absoluteDestinationPath, "").TrimStart(new char[] { '\\' });
                                // The size check runs before a file is added, so a part can pass
                                // the limit by the size of its last file, and a single file larger
                                // than the limit still goes into one part.
                                if (this.NeedsNewPackage(packageLength))
                                {
                                    partNo++;
                                    // The part name is built from packagePath up to its last
                                    // bg.adk(), then bg.adl(), the part number and bg.adm().
                                    // packagePath keeps this name, so Dispose and later callers
                                    // see the newest part.
                                    this.packagePath = this.packagePath.Substring(0, this.packagePath.LastIndexOf(bg.adk())) + bg.adl() + partNo.ToString() + bg.adm();
                                    // The previous archive is disposed here so its entries are
                                    // written, and a new archive opened on the same part name in
                                    // Update mode adds to whatever that file already holds.
                                    this.archive.Dispose();
                                    this.archive = ZipFile.Open(this.packagePath, ZipArchiveMode.Update);
                                    packageLength = 0;
                                }

                                this.archive.CreateEntryFromFile(exportedFilePath, finalPathLenghtCheck, CompressionLevel.Optimal);
                                // The length is read from disk before a.k.JDuol is called on the
                                // file, and it is the uncompressed size, so part limits count
                                // bytes before compression.
                                long addedLength = new FileInfo(exportedFilePath).Length;
                                a.k.JDuol(exportedFilePath);

                                // The archive only writes to disk when disposed, so the part-size
                                // check uses the total length of the files added to this part.
                                packageLength += addedLength;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.acg(), bg.adn(), ex.Message);
                    }
                }
                finally
                {
                    // Runs after success or after a logged failure alike, so files that were not
                    // added are removed together with the folder.
                    this.DeleteFolder(absoluteDestinationPath);
                }
            }

            /// <summary>
            /// Writes the source object for the current entryName. The entry is looked up by exact
            /// FullName. When it is absent, or present with FileOverWriteOption on, any old entry
            /// is deleted and owner.pf is called with filePath joined to entryName. Otherwise the
            /// method returns false, sets owner.jg, increments owner.mc and records a warning. Any
            /// exception gives false with an error status, and owner.ku ends as the package path
            /// unless an exception comes first.
            /// </summary>
            public bool WriteStream(string filePath, object sourceFileObject, out bool result, DateTime createdDate, DateTime modifiedDate)
            {
                bool isEntryExists = false;
                ZipArchiveEntry entry = null;

                try
                {
                    foreach (ZipArchiveEntry item in this.archive.Entries)
                    {
                        if (String.Equals(item.FullName, this.entryName, StringComparison.InvariantCulture))
                        {
                            isEntryExists = true;
                            entry = item;
                            break;
                        }
                    }

                    if (isEntryExists == false || this.owner.hw.FileOptions.FileOverWriteOption)
                    {
                        if (isEntryExists && this.owner.hw.FileOptions.FileOverWriteOption && entry != null)
                        {
                            entry.Delete();
                        }

                        if (this.archive != null)
                        {
                            // filePath arrives as a folder and leaves joined with entryName; for
                            // example "C:\tmp" and "3.0\a.pdf" give "C:\tmp\3.0\a.pdf", whose
                            // parent "C:\tmp\3.0" is prepared next.
                            filePath = Path.Combine(filePath, this.entryName);

                            // The parent is cut at the last backslash, which Path.Combine put
                            // there, so a version folder inside entryName is included in it.
                            string parentFolder = filePath.Substring(0, filePath.LastIndexOf(@"\"));
                            if (!a.l.dt(parentFolder))
                            {
                                a.l.lDpGfZ(parentFolder);
                            }

                            // The dates for this item are passed here, and are stored as the
                            // package dates afterwards.
                            result = this.owner.pf(filePath, sourceFileObject, createdDate, modifiedDate, null);

                            if (result)
                            {
                                // A successful overwrite changes only kx; ResultNumber is set to
                                // Success only for a newly created entry, so an update keeps
                                // whatever status was set before.
                                if (isEntryExists && this.owner.hw.FileOptions.FileOverWriteOption)
                                {
                                    this.owner.kx = "File Updated";
                                }
                                else
                                {
                                    this.owner.kx = "File Created";
                                    this.owner.ResultNumber = F7qcWOmI.Success;
                                }
                            }

                            this.owner.ku = this.packagePath;

                            // As in the disk writer, a failed write with owner.exportFailed set
                            // calls owner.pg with the full path and clears the flag.
                            if (!result && this.owner.exportFailed)
                            {
                                this.owner.pg(filePath);
                                this.owner.exportFailed = false;
                            }

                            // These dates replace the package dates even when pf failed, so
                            // Dispose uses the dates of the last item that reached this point.
                            this.packageCreatedDate = createdDate;
                            this.packageModifiedDate = modifiedDate;
                        }
                        else
                        {
                            // With no archive nothing is written: the owner gets a no-action
                            // status and the bg messages, and result is false.
                            this.owner.ResultNumber = F7qcWOmI.NoActionTaken;
                            this.owner.ResultRemarks = bg.acx();
                            this.owner.kx = bg.acy();
                            this.owner.lj = bg.acz();
                            result = false;
                        }
                    }
                    // else, parameter option is set to not overwrite
                    else
                    {
                        // Reached only when the entry exists and FileOverWriteOption is off;
                        // owner.jg is set to true here.
                        result = false;
                        this.owner.jg = true;
                        this.owner.mc++;
                        this.owner.ResultNumber = F7qcWOmI.HasWarnings;
                        this.owner.kx = "File already exists";
                    }

                    this.owner.ku = this.packagePath;
                }
                catch (Exception ex)
                {
                    result = false;
                    this.owner.ResultNumber = F7qcWOmI.Error;
                    this.owner.kx = "File(s) Cannot Export";
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.acg(), bg.adi(), ex.Message);
                }

                return result;
            }

            /// <summary>
            /// Same flow as WriteStream for attachments, with these differences. No parent folder
            /// is prepared for the joined path. writeNew is set whenever pf was called, whatever pf
            /// returned. When the entry exists without overwrite, owner.jg is set to false and
            /// owner.mc is not incremented. result starts false, so the skipped and null-archive
            /// cases return false.
            /// </summary>
            public bool WriteAttachmentStream(string filePath, object sourceFileObject, out bool writeNew, DateTime createdDate, DateTime modifiedDate)
            {
                bool isEntryExists = false;
                bool result = false;
                writeNew = false;

                ZipArchiveEntry entry = null;

                try
                {
                    foreach (ZipArchiveEntry item in this.archive.Entries)
                    {
                        if (String.Equals(item.FullName, this.entryName, StringComparison.InvariantCulture))
                        {
                            isEntryExists = true;
                            entry = item;
                            break;
                        }
                    }

                    if (isEntryExists == false || this.owner.hw.FileOptions.FileOverWriteOption)
                    {
                        if (isEntryExists && this.owner.hw.FileOptions.FileOverWriteOption && entry != null)
                        {
                            entry.Delete();
                        }

                        if (this.archive != null)
                        {
                            filePath = Path.Combine(filePath, this.entryName);

                            result = this.owner.pf(filePath, sourceFileObject, createdDate, modifiedDate, null);

                            if (result)
                            {
                                if (isEntryExists && this.owner.hw.FileOptions.FileOverWriteOption)
                                {
                                    this.owner.kx = "Attachment Updated";
                                }
                                else
                                {
                                    this.owner.kx = "Attachment Created";
                                    this.owner.ResultNumber = F7qcWOmI.Success;
                                }
                            }

                            writeNew = true;

                            this.owner.ku = this.packagePath;

                            if (!result && this.owner.exportFailed)
                            {
                                this.owner.pg(filePath);
                                this.owner.exportFailed = false;
                            }

                            this.packageCreatedDate = createdDate;
                            this.packageModifiedDate = modifiedDate;
                        }
                        else
                        {
                            this.owner.ResultNumber = F7qcWOmI.NoActionTaken;
                            this.owner.ResultRemarks = bg.acx();
                            this.owner.kx = bg.acy();
                            this.owner.lj = bg.acz();
                        }
                    }
                    // else, parameter option is set to not overwrite
                    else
                    {
                        this.owner.jg = false;
                        this.owner.ResultNumber = F7qcWOmI.HasWarnings;
                        this.owner.kx = "Attachment(s) already exists";
                    }

                    this.owner.ku = this.packagePath;
                }
                catch (Exception ex)
                {
                    result = false;
                    this.owner.ResultNumber = F7qcWOmI.Error;
                    this.owner.kx = "Attachment(s) Cannot Export";
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.acg(), bg.adc(), ex.Message);
                }

                return result;
            }

            /// <summary>
            /// Archive counterpart of the disk GetTagName. It handles the same tokens plus
            /// $MinorVersion, and $UniqueId is replaced first here. Numbering for $ExportedRevId
            /// checks the entries of the open archive rather than the disk, with versionFolderName
            /// as the folder prefix of each candidate entry name. Replacement is sequential over
            /// the growing text, as in the disk version.
            /// </summary>
            public string GetTagName(RemoteSiteModel.DocumentRecord sourceFileInstance, RemoteSiteModel.ExportFileVersion fileVersion, string fileName, string versionFolderName)
            {
                string tagToReplace = string.Empty;

                try
                {
                    if (!String.IsNullOrEmpty(this.owner.hw.FileOptions.AlternateFileName))
                    {
                        tagToReplace = this.owner.hw.FileOptions.AlternateFileName;

                        tagToReplace = tagToReplace.Replace("$UniqueId", sourceFileInstance.GetList().BYp5WZ());

                        tagToReplace = tagToReplace.Replace("$ExportedDate", System.DateTime.Now.ToString("dd-MM-yyyy"));
                        tagToReplace = tagToReplace.Replace("$JobID", this.owner.hw.GetTaskName());
                        tagToReplace = tagToReplace.Replace("$CreatedDate", sourceFileInstance.GetTimeCreated().ToString("dd-MM-yyyy"));
                        tagToReplace = tagToReplace.Replace("$ModifiedDate", sourceFileInstance.GetTimeModified().ToString("dd-MM-yyyy"));
                        tagToReplace = tagToReplace.Replace("$GUID", Guid.NewGuid().ToString("N"));
                        tagToReplace = tagToReplace.Replace("$FileName", this.owner.DBT0IZ(sourceFileInstance.nQbPw()));
                        tagToReplace = tagToReplace.Replace("$Extension", this.owner.DBT0IZ(sourceFileInstance.GetLastModifiedBy()));
                        tagToReplace = tagToReplace.Replace("$MajorVersion", sourceFileInstance.GetObjectId().ToString());
                        tagToReplace = tagToReplace.Replace("$MinorVersion", sourceFileInstance.__n4c7869d08b6753c8fb8f4e0c().ToString());
                        tagToReplace = tagToReplace.Replace("$FileReferenceName", Path.GetFileNameWithoutExtension(fileName));

                        if (fileVersion == null)
                        {
                            tagToReplace = tagToReplace.Replace("$CurrentVersion", sourceFileInstance.GetObjectVersion().ToString());
                        }
                        else
                        {
                            tagToReplace = tagToReplace.Replace("$CurrentVersion", fileVersion.GetObjectId().ToString());
                        }

                        if (tagToReplace.Contains("$ParentFolderName"))
                        {
                            string parent = System.IO.Path.GetDirectoryName(sourceFileInstance.GetFullUrl());
                            tagToReplace = tagToReplace.Replace("$ParentFolderName", parent.Substring(parent.LastIndexOf(@"\") + 1));
                        }

                        string FinaleNameCheck = string.Empty;

                        if (tagToReplace.Contains("$ExportedRevId"))
                        {
                            bool isFileexists = false;
                            string extension = "";

                            if (fileVersion != null && fileVersion.zer9I().GetListItemProperties()[(object)bg.г()] != null)
                            {
                                if (fileVersion.zer9I().GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                                {
                                    extension = System.IO.Path.GetExtension(fileVersion.zer9I().GetListItemProperties()[(object)bg.acs()].ToString());
                                }
                                else
                                {
                                    extension = System.IO.Path.GetExtension(fileVersion.zer9I().RpBinZ());
                                }
                            }
                            else if (sourceFileInstance.GetListItemProperties()[(object)bg.г()] != null && sourceFileInstance.GetListItemProperties()[(object)bg.г()].ToString().Equals(bg.acr()))
                            {
                                extension = System.IO.Path.GetExtension(sourceFileInstance.GetListItemProperties()[(object)bg.acs()].ToString());
                            }
                            else
                            {
                                extension = System.IO.Path.GetExtension(sourceFileInstance.RpBinZ());
                            }

                            int addNumber = 1;

                            tagToReplace = tagToReplace.Replace("$ExportedRevId", "%addedVersion%");
                            string tempName = tagToReplace.Replace("%addedVersion%", addNumber.ToString());

                            // check file already exists
                            if (string.IsNullOrEmpty(versionFolderName))
                            {
                                FinaleNameCheck = tempName + extension;
                            }
                            else
                            {
                                FinaleNameCheck = Path.Combine(versionFolderName, tempName + extension);
                            }

                            foreach (var file in this.archive.Entries)
                            {
                                if (String.Equals(file.FullName, FinaleNameCheck, StringComparison.InvariantCulture))
                                {
                                    isFileexists = true;
                                    break;
                                }
                            }

                            // Each pass rebuilds the candidate with the next number and scans the
                            // entries. The flag ends false when a scan finishes without a match,
                            // which ends the loop. Path.Combine with an empty versionFolderName
                            // gives the bare name, matching the first check. For example, with
                            // entries "rev1.pdf" and "rev2.pdf" and template "rev$ExportedRevId",
                            // the result is "rev3".
                            while (isFileexists)
                            {
                                addNumber++;

                                tempName = tagToReplace.Replace("%addedVersion%", addNumber.ToString());

                                FinaleNameCheck = Path.Combine(versionFolderName, tempName + extension);

                                foreach (var file in this.archive.Entries)
                                {
                                    if (String.Equals(file.FullName, FinaleNameCheck, StringComparison.InvariantCulture))
                                    {
                                        isFileexists = true;
                                        break;
                                    }
                                    else
                                    {
                                        isFileexists = false;
                                    }
                                }
                            }

                            tagToReplace = tempName;
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.act(), bg.acu(), ex.Message);
                }

                return tagToReplace;
            }

            /// <summary>
            /// Returns true once the bytes counted for the current part reach 1800 MB. The division
            /// is done on long values, so it truncates before the conversion to double.
            /// 1,887,436,800 bytes (1800 × 1024 × 1024) gives 1800 and starts a new part, while one
            /// byte less gives 1799 and does not. Zero or negative lengths never start a new part.
            /// </summary>
            private bool NeedsNewPackage(long packageLength)
            {
                bool createNewPackage = false;

                try
                {
                    if (packageLength > 0)
                    {
                        double sizeInMegabytes = packageLength / 1024 / 1024;

                        if (sizeInMegabytes >= 1800)
                        {
                            createNewPackage = true;
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.acg(), bg.aci(), ex.Message);
                }

                return createNewPackage;
            }

            /// <summary>
            /// Passes the folder to a.l.JDuol with true when a.l.dt is true for it. It returns true
            /// also when that check is false, and only an exception, which is logged, gives false.
            /// </summary>
            private bool DeleteFolder(string absoluteDestinationPath)
            {
                bool returnValue = false;

                try
                {
                    if (a.l.dt(absoluteDestinationPath))
                    {
                        a.l.JDuol(absoluteDestinationPath, true);
                    }
                    returnValue = true;
                }
                catch (Exception ex)
                {
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.acg(), bg.ach(), ex.Message);
                }

                return returnValue;
            }

            /// <summary>
            /// Attachment template expansion, with these differences from the document overloads.
            /// $ParentItemId comes from GetWeb().BYp5WZ(), and dates are formatted with bg.aby()
            /// instead of the fixed day-month-year form. $FileName, $Extension, $MajorVersion,
            /// $MinorVersion and $ParentFolderName are not handled and stay as literal text. The
            /// $ExportedRevId extension comes from fileName, and numbering checks names at the
            /// package root only.
            /// </summary>
            private string GetTagName(RemoteSiteModel.ExportItem sourceAttachmentInstance, string fileName)
            {
                string tagToReplace = string.Empty;

                try
                {
                    if (!String.IsNullOrEmpty(this.owner.hw.FileOptions.AlternateFileName))
                    {
                        tagToReplace = this.owner.hw.FileOptions.AlternateFileName;

                        tagToReplace = tagToReplace.Replace("$UniqueId", sourceAttachmentInstance.GetList().BYp5WZ());
                        tagToReplace = tagToReplace.Replace("$ParentItemId", sourceAttachmentInstance.GetWeb().BYp5WZ());
                        tagToReplace = tagToReplace.Replace("$ExportedDate", System.DateTime.Now.ToString("dd-MM-yyyy"));
                        tagToReplace = tagToReplace.Replace("$JobID", this.owner.hw.GetTaskName());
                        tagToReplace = tagToReplace.Replace("$CreatedDate", sourceAttachmentInstance.GetTimeCreated().ToString(bg.aby()));
                        tagToReplace = tagToReplace.Replace("$ModifiedDate", sourceAttachmentInstance.GetTimeModified().ToString(bg.aby()));
                        tagToReplace = tagToReplace.Replace("$FileReferenceName", Path.GetFileNameWithoutExtension(fileName));
                        tagToReplace = tagToReplace.Replace("$CurrentVersion", sourceAttachmentInstance.GetObjectVersion().ToString());

                        string FinaleNameCheck = string.Empty;
                        if (tagToReplace.Contains("$ExportedRevId"))
                        {
                            bool isFileexists = false;
                            string tempCheckExtension = "";
                            // Path.GetExtension includes the dot, so "photo.jpg" gives ".jpg", and
                            // a name without an extension gives an empty string.
                            tempCheckExtension = Path.GetExtension(fileName);

                            int addNumber = 1;

                            tagToReplace = tagToReplace.Replace("$ExportedRevId", "%addedVersion%");
                            string tempName = tagToReplace.Replace("%addedVersion%", addNumber.ToString());

                            // check file already exists
                            FinaleNameCheck = tempName + tempCheckExtension;

                            foreach (var file in this.archive.Entries)
                            {
                                if (String.Equals(file.FullName, FinaleNameCheck, StringComparison.InvariantCulture))
                                {
                                    isFileexists = true;
                                    break;
                                }
                            }

                            // Same search as the document overload: numbers rise from 2 until no
                            // entry at the root matches the candidate name plus extension exactly.
                            while (isFileexists)
                            {
                                addNumber++;

                                tempName = tagToReplace.Replace("%addedVersion%", addNumber.ToString());

                                FinaleNameCheck = (tempName + tempCheckExtension);
                                foreach (var file in this.archive.Entries)
                                {
                                    if (String.Equals(file.FullName, FinaleNameCheck, StringComparison.InvariantCulture))
                                    {
                                        isFileexists = true;
                                        break;
                                    }
                                    else
                                    {
                                        isFileexists = false;
                                    }
                                }
                            }

                            tagToReplace = tempName;
                        }
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogAccess.GetErrorLogWriter().WriteToLog(bg.ace(), bg.acf(), ex.Message);
                }

                return tagToReplace;
            }

            /// <summary>
            /// Path of the package being written. It is set by OpenOrCreate, moved to each new part
            /// by ZipExportedFiles, and returned by both Prepare methods.
            /// </summary>
            private string packagePath;
            /// <summary>
            /// Open in Update mode from OpenOrCreate until Dispose. The Prepare, Write and archive
            /// GetTagName members enumerate its Entries, so they rely on OpenOrCreate having
            /// succeeded.
            /// </summary>
            private ZipArchive archive;
            /// <summary>
            /// Receives status values, messages and the package path, and supplies the options and
            /// the pf, pc, pg and wJ3qdZ helpers used here.
            /// </summary>
            private ListExporter owner;
            /// <summary>
            /// Dates of the last item written; Dispose applies them to the package file when the
            /// matching retain option is set.
            /// </summary>
            private DateTime packageModifiedDate;
            private DateTime packageCreatedDate;
            /// <summary>
            /// Entry name chosen by the last Prepare call and read by the next Write call, so each
            /// write must follow its own prepare.
            /// </summary>
            private string entryName;
            /// <summary>
            /// Holds the extension chosen in the VersionFileOption branch of PrepareExport.
            /// </summary>
            private string entryExtension;
        }

        private partial class ae : aa
        {
            /// <summary>
            /// Starts each instance with an empty bIbmf rather than null and with ty at zero.
            /// </summary>
            public ae()
            {
                this.bIbmf = String.Empty;
                this.ty = 0;
            }
        }
    }
}
