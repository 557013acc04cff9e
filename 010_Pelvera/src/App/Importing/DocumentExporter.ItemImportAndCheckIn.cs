/*
 * Uploads one item's file to its destination document and then finishes the item's record.
 * ProcessImportItem reads the destination folder, upload name and document from the SyncRequest
 * and checks the document out when needed. It then uploads either the source file or a metadata
 * text built from a resource template, storing the result in ShowProgress and IsEnabled and any
 * failure code in the request's ItemInfo. RunItemImport reads those fields back and takes one of
 * two paths: it finishes a successful item with metadata, statistics and permission labels, or
 * maps a failed one to error codes. Both paths write the report line, and an item may end with an
 * archive copy through TryCheckInDocument. The remaining helpers wrap single remote calls and turn
 * failures into messages or codes; they share fields such as termStore, taskId, Address and Path.
 */
using System;
using System.Collections.Specialized;
using System.IO;
using System.Text;
using System.Web.Services.Protocols;
using App.Importing.CallbackContracts;
using ContentModel;
using Export.Data;
using Pelvera.DocKIT;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.Usage;

namespace App.Importing {
    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter {
        /// <summary>
        /// Fills in the item's upload status on the request it was given and returns that same
        /// object. There are three phases, each with its own catch: reading the item's parts,
        /// checking the document out, and uploading. A failure in one phase is logged or written to
        /// Result as Priority, Tag and Category, and the later phases still run. RunItemImport
        /// reads the resulting ShowProgress as the success flag.
        /// </summary>
        private SyncRequest ProcessImportItem(SyncRequest importResult) {
            #region --  Variable Initialization --
            bool importIstStatus = false;
            string uploadFileName = string.Empty;
            string sourceFilePath = string.Empty;
            FileIdentity fileIdentity = null;
            ContentFile document = null;
            ContentTypeId destinationFolderResult = null;
            ItemInfo destinationResult = null;
            DocumentItem documentItem = null;
            SyncRequest retImportResult = null;
            FileStream fileStream = null;
            #endregion
            try {
                try {
                    retImportResult = importResult;
                    documentItem = retImportResult.Envelope;
                    destinationResult = retImportResult.Result;
                    sourceFilePath = retImportResult.Title;
                    // Sources is read by position: entry 0 holds the destination folder as a
                    // ContentTypeId, and entry 7 holds the upload file name, which may carry
                    // tokens that are expanded below.
                    destinationFolderResult = (ContentTypeId)retImportResult.Sources[0].Value;
                    uploadFileName = retImportResult.Sources[7].Value.ToString();
                    document = documentItem as ContentFile;
                    fileIdentity = document.GetIdentity();
                    // Passing false keeps backslashes and only replaces the address, path and task
                    // tokens.
                    uploadFileName = ExpandPathTokens(uploadFileName, false);
                }
                catch (Exception readItemException) {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.UploadOperations(), ImportMessages.ErrorWhileReadingImportItem(), readItemException.Message);
                }
                try {
                    // A check-out is only tried when the file is present. The message that
                    // CheckOutDocument returns is not used here, and a thrown exception is only
                    // logged, so the upload step runs whatever the check-out outcome.
                    if (fileIdentity.IsFilePresent()) {
                        document.ResetStatus();
                        if (document.RequiresCheckOut() && !document.IsCheckedOut()) {
                            CheckOutDocument(document);
                        }
                    }
                }
                catch (Exception checkOutException) {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.UploadOperations(), ImportMessages.ErrorWhileCheckingOut(), sourceFilePath, checkOutException.Message);
                }
                try {
                    // The source is opened read-only with FileShare.ReadWrite, so another process
                    // that holds the file open for writing does not block this read. The using
                    // block disposes the stream after whichever upload branch runs.
                    using (fileStream = File.Open(sourceFilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)) {
                        // Servers at SPVersionFamily.SharePoint2007 or lower take the
                        // four-argument UploadFile with OLE and versioning flags; later servers
                        // use the two-argument overload.
                        bool isLegacyVersion = document.GetWeb().RequestManager.GetVersion() <= SPVersionFamily.SharePoint2007;
                        bool isArchiveCopy = false;
                        // The archive-copy branch is taken only when all three hold: the container
                        // name starts with the local temp folder prefix (compared
                        // case-insensitively), Method equals one of the two expiry method names,
                        // and the document has a non-empty archive expiration date.
                        if (destinationFolderResult != null && destinationFolderResult.ContainerName.StartsWith(ImportMessages.LocalTempFolder(), StringComparison.InvariantCultureIgnoreCase)) {
                            if (Method == ImportMessages.Expired() || Method == ImportMessages.Expires()) {
                                isArchiveCopy = !string.IsNullOrEmpty(document.GetArchiveExpirationDate());
                            }
                        }
                        if (isArchiveCopy) {
                            #region -- Add Metadata to Temporary File for Versioning --
                            StringBuilder xmlDocumentBuilder = null;
                            try {
                                xmlDocumentBuilder = new StringBuilder();
                                // Instead of the file bytes, the upload carries a resource
                                // template filled by AppendFormat, with the archive expiration
                                // date as argument 0 and the destination folder's full path as
                                // argument 1.
                                xmlDocumentBuilder.AppendFormat(Pelvera.Dockit.Importing.Properties.Resources.ResourceManager.GetString(ImportMessages.DocumentTemplate()), document.GetArchiveExpirationDate(), destinationFolderResult.FullPath);
                                using (MemoryStream destinationStream = new MemoryStream()) {
                                    using (StreamWriter streamWriter = new StreamWriter(destinationStream)) {
                                        streamWriter.Write(xmlDocumentBuilder.ToString());
                                        streamWriter.Flush();
                                        // The stream is rewound after writing; otherwise
                                        // UploadFile would start reading at the end of the stream
                                        // and find nothing.
                                        destinationStream.Position = 0;
                                        if (isLegacyVersion) {
                                            // On legacy servers the metadata text is uploaded with
                                            // the OLE flag false and the versioning flag true.
                                            importIstStatus = document.UploadFile(destinationStream, uploadFileName, false, true);
                                        }
                                        else {
                                            importIstStatus = document.UploadFile(destinationStream, uploadFileName);
                                        }
                                    }
                                }
                            }
                            catch (Exception metaInfoException) {
                                importIstStatus = false;
                                // The Priority codes show where an upload failed: -71 or -73 for
                                // this metadata branch on legacy and later servers, -72 for the
                                // legacy file upload, -74 for the later-server file upload, and
                                // -75 for a failure caught outside these branches.
                                destinationResult.Priority = isLegacyVersion ? -71 : -73;
                                destinationResult.Tag = ImportMessages.FailedWhileMigrating();
                                destinationResult.Category = ImportMessages.ErrorWhileArchivingMetadata() + metaInfoException.Message;
                            }
                            #endregion
                        }
                        else if (isLegacyVersion) {
                            #region ---- isOLEFile ----
                            bool isDocumentOLE = false, isVersioningEnable = false;
                            try {
                                bool allowToUploadAsAcc = false;
                                // The OLE result is stored in IsEnabled so that RunItemImport can
                                // later let OLE files skip the presence check when it rewrites
                                // their properties.
                                isDocumentOLE = IsOleDocument(sourceFilePath);
                                retImportResult.IsEnabled = isDocumentOLE;
                                // Decides whether to upload without versioning. With no task
                                // setting, the product setting decides: NeverAllow gives false,
                                // while AlwaysAllow or any other value gives true. With a task
                                // setting, the result is true only when Weight exceeds
                                // SoftenLimitBytes and the task option is False, so the task
                                // option True always gives false.
                                if (taskBufferingOption == BufferingSettings.TaskBufferingOptions.NotConfigured) {
                                    if (productSettings.BufferingOption == ProductGlobalSettings.BufferingOptions.AlwaysAllow) {
                                        allowToUploadAsAcc = true;
                                    }
                                    else if (productSettings.BufferingOption == ProductGlobalSettings.BufferingOptions.NeverAllow) {
                                        allowToUploadAsAcc = false;
                                    }
                                    else {
                                        allowToUploadAsAcc = true;
                                    }
                                }
                                else {
                                    allowToUploadAsAcc = destinationResult.Weight > SoftenLimitBytes && taskBufferingOption == BufferingSettings.TaskBufferingOptions.False;
                                }
                                // Versioning is asked for exactly when the step above did not
                                // allow the upload. For example, a NotConfigured task option with
                                // the NeverAllow product option gives false there and true here.
                                isVersioningEnable = !allowToUploadAsAcc;
                            }
                            catch (Exception softFileOLEException) {
                                // A throw leaves each flag at the value it had reached, which is
                                // false by default, and the upload below still runs with those
                                // values.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.UploadOperations(), ImportMessages.OleFileVersionCountNotCalculated(), sourceFilePath, softFileOLEException.Message);
                            }
                            #endregion
                            try {
                                importIstStatus = document.UploadFile(fileStream, uploadFileName, isDocumentOLE, isVersioningEnable);
                            }
                            catch (Exception uploadIstException) {
                                importIstStatus = false;
                                destinationResult.Priority = -72;
                                destinationResult.Tag = ImportMessages.FailedWhileMigrating();
                                destinationResult.Category = uploadIstException.Message;
                            }
                        }
                        else {
                            try {
                                importIstStatus = document.UploadFile(fileStream, uploadFileName);
                            }
                            catch (Exception uploadIstException) {
                                importIstStatus = false;
                                destinationResult.Priority = -74;
                                destinationResult.Tag = ImportMessages.FailedWhileMigrating();
                                destinationResult.Category = uploadIstException.Message;
                            }
                        }
                    }
                }
                catch (Exception uploadIstException) {
                    importIstStatus = false;
                    destinationResult.Priority = -75;
                    destinationResult.Category = uploadIstException.Message;
                    destinationResult.Tag = ImportMessages.FailedWhileMigrating();
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.UploadOperations(), ImportMessages.ErrorWhileUploadingFile(), sourceFilePath, uploadIstException.Message);
                }
            }
            catch (Exception ex) {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.UploadOperations(), sourceFilePath, ex.Message);
            }
            // ShowProgress carries the upload outcome to RunItemImport. Because retImportResult is
            // the same object that came in, the caller's request is updated in place.
            retImportResult.ShowProgress = importIstStatus;
            retImportResult.Result = destinationResult;
            return retImportResult;
        }

        /// <summary>
        /// Finishes an item after ProcessImportItem has run. On success it applies metadata by a
        /// method chosen by server version, copies source columns, records the migration and
        /// statistics, applies the NTFS mapping label and sets exportResult. On failure it maps the
        /// recorded message and priority to the report fields. In both cases it writes the report
        /// line and refreshes progress. A successful item whose folder has archiving enabled is
        /// then copied to the archive, and the document is deleted once that copy is uploaded.
        /// </summary>
        private void RunItemImport(SyncRequest importResult) {
            #region -- Variables Initialization --
            bool isMigrationSucceeded = false;
            bool isOLEFile = false;
            int itemIndex = 0;
            int processStatus = 0;
            double sourceSize = 0;
            double sizeInBytes = 0;
            string errorMessage = string.Empty;
            string destinationFileName = string.Empty;
            string sourcePath = string.Empty;
            string NTFSAppliedStatus = string.Empty;
            ContentFile importedSource = null;
            FileIdentity fileIdentity = null;
            ItemInfo itemInfo = null;
            DocumentItem documentItem = null;
            SyncRequest cmdResult = null;
            #endregion
            try {
                cmdResult = importResult;
                sourcePath = cmdResult.Title;
                documentItem = cmdResult.Envelope;
                // Ratio holds the source size in units that are multiplied by 1024 below to give
                // bytes, so it is treated as kilobytes.
                sourceSize = cmdResult.Ratio;
                importedSource = documentItem as ContentFile;
                fileIdentity = importedSource.GetIdentity();
                itemInfo = cmdResult.Result;
                // Retries is used here as the item's index for the migrated and failed counters.
                itemIndex = cmdResult.Retries;
                // The Category and Priority that ProcessImportItem set are captured now, before
                // the success path may overwrite Category.
                errorMessage = itemInfo.Category;
                processStatus = itemInfo.Priority;
                isMigrationSucceeded = cmdResult.ShowProgress;
                isOLEFile = cmdResult.IsEnabled;
                destinationFileName = ExpandPathTokens(cmdResult.Sources[7].Value.ToString(), false);
                if (isMigrationSucceeded) {
                    try {
                        // Servers at SharePoint2010 or later use ApplyMetadata. Older servers
                        // instead read every property, check the document out if needed, write
                        // each value back under its key and call Update.
                        if (fileIdentity.GetWeb().RequestManager.GetVersion() >= SPVersionFamily.SharePoint2010) {
                            try {
                                importedSource.ApplyMetadata(false, destinationFileName);
                            }
                            catch (Exception metadataEx) {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.MetadataOperations(), ImportMessages.ErrorWhileUpdatingMetadata(), sourcePath, metadataEx.Message);
                                // On this path the metadata error replaces Category, whereas the
                                // legacy path below appends to it. Both paths increment the shared
                                // errorCount.
                                itemInfo.Category = metadataEx.Message;
                                errorCount++;
                            }
                        }
                        else {
                            NameValueCollection properties = importedSource.GetProperties();
                            try {
                                // isOLEFile is the flag that ProcessImportItem stored in
                                // IsEnabled. An OLE file goes ahead even when IsFilePresent
                                // returns false.
                                if (isOLEFile || fileIdentity.IsFilePresent()) {
                                    importedSource.ResetStatus();
                                    if (importedSource.RequiresCheckOut() && !importedSource.IsCheckedOut()) {
                                        CheckOutDocument(importedSource);
                                    }
                                    foreach (string propertyName in properties.AllKeys) {
                                        importedSource.SetProperty(propertyName, properties[propertyName]);
                                    }
                                    importedSource.Update();
                                }
                            }
                            catch (Exception metadataEx) {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.MetadataOperations(), ImportMessages.ErrorWhileUpdatingMetadata(), sourcePath, metadataEx.Message);
                                if (string.IsNullOrEmpty(itemInfo.Category)) {
                                    itemInfo.Category = metadataEx.Message;
                                }
                                else {
                                    // The new message is appended after the existing one with the
                                    // message separator, so a Category of A followed by an error B
                                    // becomes A, then the separator, then B.
                                    itemInfo.Category = itemInfo.Category + ImportMessages.MessageSeparator() + metadataEx.Message;
                                }
                                errorCount++;
                            }
                        }
                        // If the document is still checked out, it gets one more metadata pass.
                        // SharePoint2010 and later servers call SetDocumentMetadata and ignore its
                        // message. Legacy servers keep the returned message in errorMessage and
                        // use ApplyDocumentFields instead when the file is not present.
                        importedSource.ResetStatus();
                        if (importedSource.IsCheckedOut()) {
                            if (fileIdentity.GetWeb().RequestManager.GetVersion() >= SPVersionFamily.SharePoint2010) {
                                SetDocumentMetadata(importedSource, destinationFileName);
                            }
                            else if (fileIdentity.IsFilePresent()) {
                                errorMessage = SetDocumentMetadata(importedSource, destinationFileName);
                            }
                            else {
                                errorMessage = ApplyDocumentFields(importedSource, destinationFileName);
                            }
                        }
                        // Source columns are applied for every server version and receive the
                        // request's whole Sources array.
                        ApplySourceColumns(fileIdentity, importedSource, cmdResult.Sources);
                    }
                    catch (Exception applyMetadataEx) {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.MetadataOperations(), ImportMessages.ErrorWhileApplyingMetadata(), applyMetadataEx.Message);
                    }
                    try {
                        // If RecordMigration or CountMigratedItem throws, the outer catch skips
                        // the statistics update. A throw in the statistics calls alone is caught
                        // by the inner handler after the migration has already been counted.
                        RecordMigration(importedSource.GetUrl(), sourcePath, itemInfo.Modified, migrationLog);
                        CountMigratedItem(itemIndex, fileIdentity.GetUrl(), sourceSize);
                        ReportProgress(ImportMessages.Migrating(), 0L, UIUpdateState.Migration);
                        try {
                            // The statistics take bytes, so a Ratio of 2.5 is recorded as 2560
                            // bytes for one file.
                            sizeInBytes = sourceSize * 1024d;
                            ProductStatisticsManager.IncrementFileCount(Address, Method, sizeInBytes, 1d, productModule);
                            ProductStatisticsManager.Save();
                        }
                        catch (Exception statisticsEx) {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.MetadataOperations(), ImportMessages.ErrorWhileUpdatingStatistics(), statisticsEx.Message);
                        }
                    }
                    catch (Exception reportEx) {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.MetadataOperations(), ImportMessages.ErrorWhileUpdatingStatistics(), reportEx.Message);
                    }
                    try {
                        #region ---- NTFS Provision ----
                        // Labels are added only under AssignFromMapping. When the mapping list is
                        // missing, the label instead gets a message naming Path. CombinePath joins
                        // each addition onto the existing Label.
                        if (ntfsMappingOption == NTFSMappingOptions.AssignFromMapping) {
                            if (isNtfsMappingListAvailable) {
                                NTFSAppliedStatus = ApplyNtfsPermissions(importedSource, itemInfo.Name);
                                if (!string.IsNullOrEmpty(NTFSAppliedStatus)) {
                                    itemInfo.Label = CombinePath(itemInfo.Label, NTFSAppliedStatus);
                                }
                            }
                            else {
                                itemInfo.Label = CombinePath(itemInfo.Label, ImportMessages.NTFSMigratedListMissing() + Path + ImportMessages.DocumentLibrary());
                            }
                        }
                        #endregion
                    }
                    catch (Exception ntfsAssignEx) {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.MetadataOperations(), ImportMessages.ErrorWhileMappingNTFS(), ntfsAssignEx.Message);
                    }
                    importedSource.ResetStatus();
                    // Status, Weight and Description are read after ResetStatus, taking the
                    // document type, the source size and the document URL.
                    itemInfo.Status = importedSource.GetDocumentType().ToString();
                    itemInfo.Weight = sourceSize;
                    itemInfo.Description = importedSource.GetUrl();
                    #region ---- set ProcessReport Status Field ----
                    // The checks are ordered: CanContinue being false wins over a soft cancel,
                    // which wins over the evaluation limit, and Complete applies only when none of
                    // them holds. exportResult is a shared field, so it keeps the value set by the
                    // most recent successful item.
                    if (!CanContinue) {
                        exportResult = ExportResult.CouldntContinue;
                    }
                    else if (IsTaskSoftCancelSignaled) {
                        exportResult = ExportResult.InCompleteByCancellation;
                    }
                    else if (!EvalRestrictor.CanAllowFileImport) {
                        exportResult = ExportResult.InCompleteByEvalLimit;
                    }
                    else {
                        exportResult = ExportResult.Complete;
                    }
                    #endregion ---- set ProcessReport Status Field ----
                }
                else {
                    // A failed item gets zero weight and an empty label and is then handled by one
                    // of three mappings. A message starting with the fatal prefix gets -7. An
                    // exact match of the server-error message gets -6, with the identity's last
                    // error appended when there is one. Any other message keeps its recorded
                    // priority.
                    itemInfo.Status = ImportMessages.Failed();
                    itemInfo.Weight = 0d;
                    itemInfo.Label = "";
                    if (errorMessage.StartsWith(ImportMessages.FatalErrorPrefix())) {
                        itemInfo.Priority = -7;
                        itemInfo.Category = errorMessage;
                        itemInfo.Tag = ImportMessages.FailedWhileMigrating();
                    }
                    else if (errorMessage.Equals(ImportMessages.ServerErrorMessage())) {
                        // This branch leaves Tag as ProcessImportItem set it, and adds the
                        // server's last error only when that error is non-empty.
                        string serverError = fileIdentity.GetLastError();
                        itemInfo.Priority = -6;
                        if (!string.IsNullOrEmpty(serverError)) {
                            itemInfo.Category = errorMessage + ImportMessages.DetailSeparator() + serverError;
                        }
                        else {
                            itemInfo.Category = errorMessage;
                        }
                    }
                    else {
                        itemInfo.Category = errorMessage;
                        // A recorded priority of 0 is turned into -1 so that the failed item
                        // always carries a negative code; a recorded -72 stays -72.
                        if (processStatus == 0) {
                            itemInfo.Priority = -1;
                        }
                        else {
                            itemInfo.Priority = processStatus;
                        }
                        // The shared isItemSkipped flag chooses between the skipped tag and the
                        // failed tag.
                        if (isItemSkipped) {
                            itemInfo.Tag = ImportMessages.SkippedWhileMigrating();
                        }
                        else {
                            itemInfo.Tag = ImportMessages.FailedWhileMigrating();
                        }
                    }
                    // Failed items are counted through CountFileItem, while successful ones go
                    // through CountMigratedItem above.
                    CountFileItem(itemIndex, fileIdentity.GetUrl(), sourceSize);
                }
            }
            catch (Exception ex) {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.MetadataOperations(), importedSource.GetUrl(), ex.Message);
            }
            // These two calls come after the try, so they run for both outcomes and also after an
            // unexpected exception.
            WriteEntryLine(itemInfo);
            ReportProgress(ImportMessages.Migrating(), 0L, UIUpdateState.Migration);
            try {
                // The && chain stops at the first false test, so TryCheckInDocument runs only for
                // a successful item whose identity has archiving enabled. The document is deleted
                // only when that archive upload returns true.
                if (isMigrationSucceeded && fileIdentity != null && fileIdentity.IsArchivingEnabled() && importedSource != null && TryCheckInDocument(importedSource, sourcePath)) {
                    importedSource.Delete();
                }
            }
            catch (Exception archiveEx) {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.MetadataOperations(), ImportMessages.ErrorWhileArchivingDocument(), archiveEx.Message);
            }
        }

        /// <summary>
        /// Creates a file of the same name in the archive location resolved through termStore,
        /// copies the document's properties to it, and uploads the source bytes into it. Returns
        /// false when no location or folder is found, or when the upload fails.
        /// </summary>
        private bool TryCheckInDocument(ContentFile document, string sourceFilePath) {
            bool isCheckedIn = false;
            string archiveLocation = string.Empty;
            string fileName = string.Empty;
            string archiveFileUrl = string.Empty;
            string archiveFolderUrl = string.Empty;
            ContentFile archiveFile = null;
            try {
                string documentUrl = document.GetUrl();
                // fileName is the text after the last URL separator; when there is no separator,
                // LastIndexOf gives -1 and the whole URL is kept.
                fileName = documentUrl.Substring(documentUrl.LastIndexOf(ImportMessages.UrlSeparator()) + 1);
                archiveLocation = termStore.GetArchiveLocation(importer.GetWeb().GetUrl(), document.GetUrl());
                if (!string.IsNullOrEmpty(archiveLocation)) {
                    FileIdentity archiveFolder = importer.GetWeb().GetFolder(archiveLocation);
                    if (archiveFolder != null) {
                        archiveFolderUrl = archiveFolder.GetServerRelativeUrl();
                        archiveFileUrl = archiveFolderUrl + ImportMessages.UrlSeparator() + fileName;
                        archiveFile = archiveFolder.CreateFile(fileName, archiveFileUrl);
                        // The date and time formats are set on the archive folder after the file
                        // has been created, and the document's properties are then copied onto the
                        // new file.
                        archiveFolder.SetDateFormat(dateFormat);
                        archiveFolder.SetTimeFormat(timeFormat);
                        archiveFile.SetProperties(document.GetProperties());
                    }
                }
                else {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.ArchiveOperations(), ImportMessages.ArchiveLocationNotFound(), document.GetUrl());
                    // fullDescription builds up the missing-location text across items.
                    // archiveFile stays null here, so the check below returns false.
                    fullDescription += ImportMessages.ArchiveLocationMissingDescription();
                }
            }
            catch (Exception ex) {
                // Clearing archiveLocation makes the check below return false, even if archiveFile
                // had already been created before the exception.
                isCheckedIn = false;
                archiveLocation = string.Empty;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.ArchiveOperations(), ex.Message);
            }
            try {
                if (archiveFile != null && !string.IsNullOrEmpty(archiveLocation)) {
                    isCheckedIn = UploadFileToDocument(sourceFilePath, archiveFile);
                }
                else {
                    return false;
                }
            }
            catch (Exception uploadEx) {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.ArchiveOperations(), ImportMessages.ArchiveLocationNotFound(), document.GetUrl(), uploadEx.Message);
                return false;
            }
            // isCheckedIn is set to true only when the archive upload succeeds.
            return isCheckedIn;
        }

        /// <summary>
        /// Uploads a local file into an existing destination file and writes a report line for it.
        /// Errors are reported in the line rather than thrown; returns whether the upload succeeded.
        /// </summary>
        private bool UploadFileToDocument(string filePath, ContentFile destinationResult) {
            #region --- Variables Initialization ---
            bool isUploadSucceeded = false;
            string uploadFileName = string.Empty;
            string softenedFilePath = filePath;
            FileIdentity destinationIdentity = null;
            ContentFile uploadResult = destinationResult;
            SPVersionFamily spWebVer;
            // A new ItemInfo is built for this upload's own report line, named by the local path,
            // with the destination URL as its Description.
            ItemInfo retImportResult = new ItemInfo();
            retImportResult.Name = softenedFilePath;
            retImportResult.Description = destinationResult.GetUrl();
            FileStream fileStream = null;
            #endregion
            try {
                destinationIdentity = uploadResult.GetIdentity();
                spWebVer = destinationIdentity.GetWeb().RequestManager.GetVersion();
                // Unlike ProcessImportItem, this open lets other processes only read the file
                // while the stream is open.
                fileStream = File.Open(softenedFilePath, FileMode.Open, FileAccess.Read, FileShare.Read);
                #region --- Uploading down-leveled file ---
                // The upload method depends on the server version: SharePoint2007 or lower,
                // exactly SharePoint2010, or anything later.
                if (spWebVer <= SPVersionFamily.SharePoint2007) {
                    try {
                        bool allowToUploadAsAcc = false;
                        if (taskBufferingOption == BufferingSettings.TaskBufferingOptions.NotConfigured) {
                            if (productSettings.BufferingOption == ProductGlobalSettings.BufferingOptions.AlwaysAllow) {
                                allowToUploadAsAcc = true;
                            }
                            else if (productSettings.BufferingOption == ProductGlobalSettings.BufferingOptions.NeverAllow) {
                                allowToUploadAsAcc = false;
                            }
                            else {
                                allowToUploadAsAcc = true;
                            }
                        }
                        else {
                            // This is the same buffering decision as in ProcessImportItem, but
                            // this legacy upload is always sent with the OLE flag set to true.
                            allowToUploadAsAcc = retImportResult.Weight > SoftenLimitBytes && taskBufferingOption == BufferingSettings.TaskBufferingOptions.False;
                        }
                        bool isVersioningEnable = !allowToUploadAsAcc;
                        isUploadSucceeded = uploadResult.UploadFile(fileStream, uploadFileName, true, isVersioningEnable);
                        if (isUploadSucceeded) {
                            retImportResult.Priority = 1;
                            retImportResult.Tag = ImportMessages.BigFileUploadedAsMinorVersion();
                        }
                        else {
                            retImportResult.Priority = -1;
                            retImportResult.Tag = ImportMessages.FailedWhileMigrating();
                        }
                    }
                    catch (Exception uploadIstException) {
                        isUploadSucceeded = false;
                        // -70 marks a legacy upload that threw, as distinct from -1, which marks a
                        // legacy upload that returned false.
                        retImportResult.Priority = -70;
                        retImportResult.Tag = ImportMessages.FailedWhileMigrating();
                        retImportResult.Category = uploadIstException.Message;
                    }
                }
                #endregion
                #region --- Uploading up-leveled file to SharePoint 2010 ---
                else if (spWebVer == SPVersionFamily.SharePoint2010) {
                    try {
                        isUploadSucceeded = uploadResult.UploadFile(fileStream, uploadFileName);
                    }
                    catch (Exception uploadIstException) {
                        isUploadSucceeded = false;
                        retImportResult.Priority = -1;
                        retImportResult.Category = uploadIstException.Message;
                        retImportResult.Tag = ImportMessages.FailedWhileMigrating();
                    }
                    // On SharePoint 2010 a false return without an exception is reported as a
                    // failure, as a thrown one is.
                    if (isUploadSucceeded) {
                        retImportResult.Priority = 1;
                        retImportResult.Tag = ImportMessages.BigFileUploadedAsMinorVersion();
                    }
                    else {
                        retImportResult.Priority = -1;
                        retImportResult.Tag = ImportMessages.FailedWhileMigrating();
                    }
                }
                #endregion
                #region --- Uploading up-leveled file to later versions ---
                else {
                    // On later servers a successful upload leaves Priority and Tag unset; only a
                    // failure writes them.
                    try {
                        isUploadSucceeded = uploadResult.UploadFile(fileStream, uploadFileName);
                        if (!isUploadSucceeded) {
                            retImportResult.Priority = -1;
                            retImportResult.Tag = ImportMessages.FailedWhileMigrating();
                        }
                    }
                    catch (Exception uploadIstEx) {
                        isUploadSucceeded = false;
                        retImportResult.Priority = -1;
                        retImportResult.Tag = ImportMessages.FailedWhileMigrating();
                        retImportResult.Category = uploadIstEx.Message;
                        retImportResult.Label = string.Empty;
                    }
                }
                #endregion
            }
            catch (Exception ex) {
                // -7 marks a failure before any upload was attempted: reading the identity,
                // querying the version, or opening the file.
                retImportResult.Priority = -7;
                retImportResult.Category = ex.Message;
                retImportResult.Tag = ImportMessages.FailedWhileMigrating();
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.InitiateTempFileUpload(), ex.Message);
            }
            // The stream is not in a using block, so it is disposed here; this line is reached on
            // every path because no catch rethrows.
            if (fileStream != null) {
                fileStream.Dispose();
            }
            // A report line is written for both success and failure before the result is returned.
            WriteEntryLine(retImportResult);
            return isUploadSucceeded;
        }

        #region ---- GetBufferingOptionText ----
        /// <summary>
        /// Returns String Associate with enum TaskBufferingOptions
        /// </summary>
        /// <param name="taskBufferingOption">Variable of TaskBufferingOptions</param>
        /// <returns></returns>
        private string GetBufferingOptionText(BufferingSettings.TaskBufferingOptions taskBufferingOption) {
            string enumString = string.Empty;
            // Any value other than True or False, including NotConfigured, maps to the default
            // text.
            if (taskBufferingOption == BufferingSettings.TaskBufferingOptions.True) {
                enumString = ImportMessages.BufferTrue();
            }
            else if (taskBufferingOption == BufferingSettings.TaskBufferingOptions.False) {
                enumString = ImportMessages.BufferFalse();
            }
            else {
                enumString = ImportMessages.Default();
            }
            return enumString;
        }

        /// <summary>
        /// Returns Enum Associate with Suitable type of String
        /// </summary>
        /// <param name="taskBufferingStringOption">Variable of String</param>
        /// <returns></returns>
        private BufferingSettings.TaskBufferingOptions ParseBufferingOption(string taskBufferingStringOption) {
            // Matching is culture-invariant and ignores case. Null, empty or unrecognised text
            // gives NotConfigured, so True and False round-trip through GetBufferingOptionText.
            BufferingSettings.TaskBufferingOptions enumString = BufferingSettings.TaskBufferingOptions.NotConfigured;
            if (string.Equals(taskBufferingStringOption, ImportMessages.BufferTrue(), StringComparison.InvariantCultureIgnoreCase)) {
                enumString = BufferingSettings.TaskBufferingOptions.True;
            }
            else if (string.Equals(taskBufferingStringOption, ImportMessages.BufferFalse(), StringComparison.InvariantCultureIgnoreCase)) {
                enumString = BufferingSettings.TaskBufferingOptions.False;
            }
            else {
                enumString = BufferingSettings.TaskBufferingOptions.NotConfigured;
            }
            return enumString;
        }
        #endregion

        /// <summary>
        /// Renames the document when destinationFilePath is a bare name, and refuses a name that
        /// contains the URL separator. An empty or null path does nothing and returns an empty
        /// string. Any message, whether from a refusal or a thrown error, is replaced at the end by
        /// the invalid-destination text quoting the path, so the detailed error is kept only in the
        /// log.
        /// </summary>
        private string SetDocumentName(ref ContentFile document, string destinationFilePath) {
            string validationMessage = string.Empty;
            try {
                if (!string.IsNullOrEmpty(destinationFilePath)) {
                    if (destinationFilePath.Contains(ImportMessages.UrlSeparator())) {
                        validationMessage = ImportMessages.DestinationPathInvalid() + StringFormat.Quotes(destinationFilePath) + ImportMessages.InvalidCharacterExplanation();
                    }
                    else {
                        document.Rename(destinationFilePath);
                    }
                }
            }
            catch (SoapException spSoapEx) {
                // For a SOAP fault, the detail's inner text is used in preference to the
                // exception's Message.
                validationMessage = spSoapEx.Detail.InnerText;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.ValidationOperations(), ImportMessages.DestNotValid(), document.GetUrl(), validationMessage);
            }
            catch (Exception spEx) {
                validationMessage = spEx.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.ValidationOperations(), ImportMessages.DestinationValidationError(), document.GetUrl(), validationMessage);
            }
            if (!string.IsNullOrEmpty(validationMessage)) {
                validationMessage = ImportMessages.InvalidDestination() + StringFormat.Quotes(destinationFilePath);
            }
            return validationMessage;
        }

        /// <summary>
        /// Returns an empty string when CheckOut returns true. Otherwise it returns the
        /// check-out-failed prefix followed by the SOAP detail or exception text, or a generic
        /// message when CheckOut returned false without throwing.
        /// </summary>
        private string CheckOutDocument(ContentFile document) {
            bool isCheckedOut = false;
            string msgString = string.Empty;
            try {
                isCheckedOut = document.CheckOut();
            }
            catch (SoapException ex) {
                msgString = ex.Detail.InnerText;
            }
            catch (Exception ex) {
                msgString = ex.Message;
            }
            if (!isCheckedOut) {
                if (!string.IsNullOrEmpty(msgString)) {
                    msgString = ImportMessages.CheckOutFailed() + msgString;
                }
                else { msgString = ImportMessages.ErrorWhileCheckingOutFile(); }
            }
            return msgString;
        }

        /// <summary>
        /// isPublished starts as true and becomes false when Publish returns false or throws.
        /// message is written only on failure: the publish-failed text, followed by the delimiter
        /// and the error text when an exception supplied one. On success message is left as the
        /// caller passed it.
        /// </summary>
        private bool TryPublishDocument(ContentFile document, ref string message) {
            bool isPublished = true;
            string errorText = string.Empty;
            try {
                try {
                    isPublished = document.Publish();
                }
                catch (SoapException e) {
                    errorText = e.Detail.InnerText;
                    isPublished = false;
                }
                catch (Exception ex) {
                    errorText = ex.Message;
                    isPublished = false;
                }
            }
            finally {
                if (!isPublished) {
                    message = ImportMessages.PublishFailed();
                    if (errorText != string.Empty) {
                        message = message + ImportMessages.MessageDelimiter() + errorText;
                    }
                }
            }
            return isPublished;
        }

        /// <summary>
        /// The destination path, empty by default, is token-expanded and passed to UpdateMetadata.
        /// The method returns an empty string on success, or else the metadata-not-set prefix with
        /// the SOAP detail or exception text, or a generic message when the call returned false
        /// without throwing.
        /// </summary>
        private string SetDocumentMetadata(ContentFile document, string destinationPath = "") {
            bool isMetadataSet = false;
            string msgStr = string.Empty;
            string validationMessage = string.Empty;
            try {
                validationMessage = ExpandPathTokens(destinationPath, false);
                isMetadataSet = document.UpdateMetadata(validationMessage);
            }
            catch (SoapException e) {
                msgStr = e.Detail.InnerText;
            }
            catch (Exception ex) {
                msgStr = ex.Message;
            }
            if (!isMetadataSet) {
                if (!string.IsNullOrEmpty(msgStr)) {
                    msgStr = ImportMessages.MetadataNotSet() + msgStr;
                }
                else {
                    msgStr = ImportMessages.ErrorWhileSettingMetadata();
                }
            }
            return msgStr;
        }

        /// <summary>
        /// Follows the same pattern as SetDocumentMetadata, using ApplyFields. The difference is
        /// that a non-SOAP exception triggers TryFallbackUpload, and a successful fallback makes
        /// the method return an empty string.
        /// </summary>
        private string ApplyDocumentFields(ContentFile document, string destinationPath) {
            bool isApplied = false;
            string msgStr = string.Empty;
            string validationMessage = string.Empty;
            try {
                validationMessage = ExpandPathTokens(destinationPath, false);
                isApplied = document.ApplyFields(validationMessage);
            }
            catch (SoapException e) {
                msgStr = e.Detail.InnerText;
            }
            catch (Exception ex) {
                // SOAP faults do not reach the fallback. fallbackMessage starts as the exception
                // text, and the termStore upload may replace it through the ref parameter before
                // it becomes the reported error.
                if (!isApplied) {
                    string fallbackMessage = ex.Message;
                    isApplied = TryFallbackUpload(document, validationMessage, ref fallbackMessage);
                    if (!isApplied) {
                        msgStr = fallbackMessage;
                    }
                }
            }
            if (!isApplied) {
                if (!string.IsNullOrEmpty(msgStr)) {
                    msgStr = ImportMessages.FieldsNotApplied() + msgStr;
                }
                else {
                    msgStr = ImportMessages.ErrorWhileApplyingFields();
                }
            }
            return msgStr;
        }

        /// <summary>
        /// Returns false without any remote call when termStore is null or fallback is disabled. A
        /// thrown exception is logged and reported as false, and message keeps whatever value it
        /// held when the exception was thrown.
        /// </summary>
        private bool TryFallbackUpload(ContentFile document, string destinationPath, ref string message) {
            bool isUploaded = false;
            if (termStore != null && termStore.IsFallbackEnabled) {
                try {
                    isUploaded = termStore.UploadDocument(document.GetUrl(), destinationPath, ref message);
                }
                catch (Exception ex) {
                    isUploaded = false;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ExporterUtilities(), ImportMessages.FallbackUploadOperations(), ex.Message);
                }
            }
            return isUploaded;
        }

        /// <summary>
        /// Replaces the address, path, task id and task number tokens; both id tokens receive
        /// taskId. With useForwardSlash, backslashes in the input are converted before any token is
        /// replaced, so backslashes inside the inserted Address or taskId values stay as they are.
        /// A null path throws on Replace and is returned as an empty string.
        /// </summary>
        private string ExpandPathTokens(string path, bool useForwardSlash) {
            string expandedPath = string.Empty;
            try {
                expandedPath = path;
                if (useForwardSlash) {
                    expandedPath = expandedPath.Replace(ImportMessages.BackwardSlash(), ImportMessages.ForwardSlash());
                    expandedPath = expandedPath.Replace(ImportMessages.AddressToken(), Address);
                    expandedPath = expandedPath.Replace(ImportMessages.TaskIdToken(), taskId.ToString());
                    expandedPath = expandedPath.Replace(ImportMessages.TaskNumberToken(), taskId.ToString());
                    // A Path that already contains a forward slash is inserted unchanged;
                    // otherwise its backward slashes are converted to forward slashes before
                    // insertion.
                    if (Path.Contains(ImportMessages.ForwardSlash())) {
                        expandedPath = expandedPath.Replace(ImportMessages.PathToken(), Path);
                    }
                    else {
                        expandedPath = expandedPath.Replace(ImportMessages.PathToken(), Path.Replace(ImportMessages.BackwardSlash(), ImportMessages.ForwardSlash()));
                    }
                }
                else {
                    expandedPath = expandedPath.Replace(ImportMessages.AddressToken(), Address);
                    expandedPath = expandedPath.Replace(ImportMessages.PathToken(), Path);
                    expandedPath = expandedPath.Replace(ImportMessages.TaskIdToken(), taskId.ToString());
                    expandedPath = expandedPath.Replace(ImportMessages.TaskNumberToken(), taskId.ToString());
                }
            }
            catch (Exception ex) {
                expandedPath = "";
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ExporterUtilities(), ImportMessages.TokenExpansion(), ex.Message);
            }
            return expandedPath;
        }

        /// <summary>
        /// Works like the backslash branch of ExpandPathTokens, but also replaces the name token
        /// with name, and the job id token as well as both task tokens with taskId. A null template
        /// throws and is returned as an empty string.
        /// </summary>
        private string ExpandTemplateTokens(string template, string name, bool useForwardSlash) {
            string expandedText = string.Empty;
            try {
                expandedText = template;
                expandedText = expandedText.Replace(ImportMessages.NameToken(), name);
                expandedText = expandedText.Replace(ImportMessages.AddressToken(), Address);
                expandedText = expandedText.Replace(ImportMessages.PathToken(), Path);
                expandedText = expandedText.Replace(ImportMessages.JobIdToken(), taskId.ToString());
                expandedText = expandedText.Replace(ImportMessages.TaskIdToken(), taskId.ToString());
                expandedText = expandedText.Replace(ImportMessages.TaskNumberToken(), taskId.ToString());
            }
            catch (Exception ex) {
                expandedText = string.Empty;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ExporterUtilities(), ImportMessages.TokenExpansion(), ex.Message);
            }
            return expandedText;
        }

        #region -- Check for OLE file --
        /// <summary>
        /// Opens the file's document properties, reads IsOleFile and closes them. Any failure,
        /// including a file that cannot be opened, is logged and reported as not OLE.
        /// </summary>
        private bool IsOleDocument(string filePath) {
            string spSourceFilePath = string.Empty;
            bool isFileOLE = false;
            DSOFile._OleDocumentProperties _olepp = null;
            try {
                spSourceFilePath = filePath;
                _olepp = OpenDocumentProperties(spSourceFilePath);
                isFileOLE = _olepp.IsOleFile;
                CloseDocumentProperties2(_olepp);
            }
            catch (Exception ex) {
                isFileOLE = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LocalMigrationProcessUtil(), ImportMessages.OleFileDetection(), spSourceFilePath, ex.Message);
            }
            return isFileOLE;
        }
        #endregion

        /// <summary>
        /// For an OLE document, returns the file name after the last backslash: without its
        /// extension when the file exists, and whole otherwise. For other documents, returns the
        /// name of the parent folder. For example, C:\Data\Reports\q1.doc gives Reports when not
        /// OLE and q1 when OLE and present. A name with no extension separator makes Substring
        /// throw, and the method returns an empty string.
        /// </summary>
        private string GetPathSegment(bool isDocOLE, string src) {
            string oleFileNameWithoutExt = string.Empty;
            string onlyFileNamefromPath = string.Empty;
            string unformedFilePath = string.Empty;
            string sourceFilePath = string.Empty;
            string OLEFileNameWithExtension = string.Empty;
            try {
                if (isDocOLE) {
                    OLEFileNameWithExtension = src.Substring(src.LastIndexOf(ImportMessages.BackwardSlash()) + 1);
                    if (File.Exists(src)) {
                        sourceFilePath = OLEFileNameWithExtension.Substring(0, OLEFileNameWithExtension.LastIndexOf(ImportMessages.ExtensionSeparator()));
                        oleFileNameWithoutExt = sourceFilePath;
                    }
                    else {
                        oleFileNameWithoutExt = OLEFileNameWithExtension;
                    }
                }
                else {
                    unformedFilePath = src.Substring(0, src.LastIndexOf(ImportMessages.BackwardSlash()));
                    onlyFileNamefromPath = unformedFilePath.Substring(unformedFilePath.LastIndexOf(ImportMessages.BackwardSlash()) + 1);
                    oleFileNameWithoutExt = onlyFileNamefromPath;
                }
            }
            catch (Exception ex) {
                oleFileNameWithoutExt = "";
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.ExporterUtilities(), ImportMessages.TokenExpansion(), ex.Message);
            }
            return oleFileNameWithoutExt;
        }
    }
}
