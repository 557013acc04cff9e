/*
 * Uploads one source file to a target list and then finishes the per-item bookkeeping for it.
 * ProcessImportItem2 reads the ImportOutcome, opens the source file and picks one of three upload
 * paths: a generated link file, a legacy-server upload, or a newer-server upload that first queues
 * date, author and approval properties. It stores success and an error number on the outcome's
 * ActivityRecord. ProcessExportItem then uses that outcome to adjust versions and metadata, update
 * path mapping and statistics, set Result, write the log entry, and optionally copy the file into
 * a second list through PublishToTargetList and CopyFileToLibrary. Both main methods read the same
 * ObjectCollection slots, so producers of an ImportOutcome must keep that slot order.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Text;
using Pelvera.DocKIT;
using Pelvera.DocKIT.Controls;
using Pelvera.Dockit.Importing.ProcessManagement;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using App.IO;
using App.Models;
using TaskModels;
using ExportContracts;
using RemoteSiteModel;
using Messages = Resources.Messages;

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, IColumnWriter, IAssignmentProvider
    {
        /// <summary>
        /// Returns the same outcome object it was given, with IsUploadSuccessful and Record set.
        /// ObjectCollection is read by position: slot 0 holds the ColumnDefinition, 1 the approval
        /// status, 2 the check-in comment, 3 and 4 the created and modified dates (Object1 and
        /// Object2), 5 and 6 the created-by and modified-by values, and 7 the file name template.
        /// Each stage has its own try block, so a failure is logged or recorded and later stages
        /// still run with whatever was assigned before the failure.
        /// </summary>
        private ImportOutcome ProcessImportItem2(ImportOutcome outcome)
        {
            bool uploadFile = false;
            string fileName = string.Empty;
            string file = string.Empty;
            FieldSet metadataSettingsForList = null;
            FileItem listWebService = null;
            ColumnDefinition metadata = null;
            ActivityRecord item = null;
            ImportSession spItem = null;
            ImportOutcome obj = null;
            // Replaced with an empty dictionary for each item, so mappings gathered for an earlier
            // file do not carry over into this one.
            ColumnMappings = new Dictionary<string, string>();
            try
            {
                try
                {
                    obj = outcome;
                    spItem = obj.SharePointItem;
                    item = obj.Record;
                    file = obj.sourceFilePath;
                    // A cast failure or a missing slot lands in the catch below, which only logs
                    // it. The later blocks then run with the values assigned so far, and their own
                    // catches absorb the resulting errors.
                    metadata = (ColumnDefinition)obj.ObjectCollection[0].Object1;
                    fileName = obj.ObjectCollection[7].Object1.ToString();
                    listWebService = spItem as FileItem;
                    metadataSettingsForList = listWebService.GetList();
                    // The name from slot 7 is a template; ExpandPlaceholders turns it into the
                    // name used for every upload call below.
                    fileName = ExpandPlaceholders(fileName, false);
                }
                catch (System.Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.cky(), Messages.ckz(), ex.Message);
                }
                try
                {
                    // The status reset and connection check happen only for lists that use the
                    // object model, and the check runs only when content can be uploaded and
                    // binary data is not selected.
                    if (metadataSettingsForList.UsesObjectModel())
                    {
                        listWebService.ResetStatus();
                        if (listWebService.CanUploadFileContent() && !listWebService.IsBinaryDataSelected())
                        {
                            CheckConnection(listWebService);
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.cky(), Messages.cla(), file, ex.Message);
                }
                try
                {
                    // The source is opened for reading, but other processes may keep reading and
                    // writing it. The file is opened even for the link-file path, which never
                    // reads it. A missing or locked source therefore ends in the outer catch with
                    // error -75.
                    using (FileStream oStream = LongPathNative.OpenFileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 0, FileOptions.None))
                    {
                        // Legacy means a version family at or below
                        // SPVersionFamily.SharePoint2007. This flag chooses between the two
                        // UploadFile overloads and between the error numbers recorded on failure.
                        bool isLegacyServer = listWebService.CreateService().RequestManager.GetVersionFamily() <= SPVersionFamily.SharePoint2007;
                        // A link file is made only when all four conditions hold: a
                        // ColumnDefinition is present, its name starts with the clb prefix
                        // (case-insensitive), TaskType is one of the four listed values, and the
                        // list has a non-empty target URL.
                        bool isLinkFile = metadata != null
                            && metadata.Name.StartsWith(Messages.clb(), StringComparison.InvariantCultureIgnoreCase)
                            && (TaskType == Messages.bke() || TaskType == Messages.bkf() || TaskType == Messages.bkg() || TaskType == Messages.bkh())
                            && !string.IsNullOrEmpty(listWebService.GetTargetUrl());
                        if (isLinkFile)
                        {
                            try
                            {
                                StringBuilder linkContent = new StringBuilder();
                                // The resource template is formatted with the target URL as
                                // argument 0 and the column's display name as argument 1. The
                                // formatted text becomes the whole content of the uploaded file.
                                linkContent.AppendFormat(Pelvera.Dockit.Importing.Properties.Resources.ResourceManager.GetString(Messages.и()), listWebService.GetTargetUrl(), metadata.DisplayName);
                                using (MemoryStream linkStream = new MemoryStream())
                                using (StreamWriter linkWriter = new StreamWriter(linkStream))
                                {
                                    linkWriter.Write(linkContent.ToString());
                                    // Flush pushes the writer's buffered text into the memory
                                    // stream, and rewinding to position 0 lets the upload read
                                    // from the start. Without these two steps the upload would
                                    // send an empty or truncated body.
                                    linkWriter.Flush();
                                    linkStream.Position = 0;
                                    if (isLegacyServer)
                                        uploadFile = listWebService.UploadFile(linkStream, fileName, false, true);
                                    else
                                        uploadFile = listWebService.UploadFile(linkStream, false, cExistingFileOptions == ImportOptions.ExistingFileSettingsOptions.Overwrite, fileName);
                                }
                            }
                            catch (System.Exception ex)
                            {
                                uploadFile = false;
                                // A failed link upload is recorded as -71 on a legacy server and
                                // -73 otherwise. ProcessExportItem later copies this number into
                                // the log entry.
                                item.ErrorNumber = isLegacyServer ? -71 : -73;
                                item.ExporterMessage = Messages.bpw();
                                item.ExporterDetailedMessage = Messages.clc() + ex.Message;
                            }
                        }
                        else if (isLegacyServer)
                        {
                            bool isModifiedByNeedsToBeUpdated = false;
                            try
                            {
                                bool blnTempBufferedSetting = false;
                                // Decides whether buffered access is used. When the task setting
                                // is NotConfigured, the global setting decides:
                                // NonBufferedDataAccess gives false, and BufferedDataAccess or any
                                // other value gives true. When the task setting is configured,
                                // buffering is on only if the file is larger than
                                // BufferingSizeLimit and the task setting is False. For example,
                                // with the setting False, a size of 10 and a limit of 5, buffering
                                // is on.
                                if (bufferedDataAccessSetting == ImportOptions.TaskBufferingOptions.NotConfigured)
                                {
                                    if (ProductGlobalSettingsManager.BufferingOption == ProductGlobalSettings.BufferingOptions.BufferedDataAccess)
                                    {
                                        blnTempBufferedSetting = true;
                                    }
                                    else if (ProductGlobalSettingsManager.BufferingOption == ProductGlobalSettings.BufferingOptions.NonBufferedDataAccess)
                                    {
                                        blnTempBufferedSetting = false;
                                    }
                                    else
                                    {
                                        blnTempBufferedSetting = true;
                                    }
                                }
                                else
                                {
                                    blnTempBufferedSetting = item.SourceFileSize > BufferingSizeLimit && bufferedDataAccessSetting == ImportOptions.TaskBufferingOptions.False;
                                }
                                // Modified-by is updated only when buffering is off. If the
                                // buffering decision throws, the flag keeps its false default and
                                // the upload below still runs.
                                isModifiedByNeedsToBeUpdated = !blnTempBufferedSetting;
                            }
                            catch (System.Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.cky(), Messages.cld(), file, ex.Message);
                            }
                            try
                            {
                                uploadFile = listWebService.UploadFile(oStream, fileName, true, isModifiedByNeedsToBeUpdated);
                            }
                            catch (System.Exception ex)
                            {
                                uploadFile = false;
                                item.ErrorNumber = -72;
                                item.ExporterMessage = Messages.bpw();
                                item.ExporterDetailedMessage = ex.Message;
                            }
                        }
                        else
                        {
                            try
                            {
                                // Newer servers read slots 1 through 6 here. A slot holding the
                                // wrong type throws InvalidCastException, which the catch below
                                // records as error -74.
                                Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType fileContentApprovalStatus = (Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType)obj.ObjectCollection[1].Object1;
                                string checkInComment = obj.ObjectCollection[2].Object1.ToString();
                                DateTime fileCreatedDate = (DateTime)obj.ObjectCollection[3].Object1;
                                DateTime fileCreated_NET_DateTime = (DateTime)obj.ObjectCollection[3].Object2;
                                DateTime fileModifiedDate = (DateTime)obj.ObjectCollection[4].Object1;
                                DateTime fileModified_NET_DateTime = (DateTime)obj.ObjectCollection[4].Object2;
                                string fileCreatedBy = obj.ObjectCollection[5].Object1.ToString();
                                string fileModifiedBy = obj.ObjectCollection[6].Object1.ToString();

                                bool fileModifiedByProcessed = false;
                                try
                                {
                                    // Approval status, check-in comment and modified-by are queued
                                    // only when MappingRules is absent or not set to overwrite. In
                                    // the overwrite case, ProcessExportItem applies them
                                    // afterwards through UpdateMetaDataForXLNTFSMapping.
                                    if (MappingRules == null || !MappingRules.Overwrite)
                                    {
                                        if (ImportSettings != null && ImportSettings.MetadataSettings.FileContentApprovalStatus != MetadataContentApprovalStatusOptions.Ignore && ResultStream.CanSetContentApprovalStatus())
                                        {
                                            listWebService.AddCommandProperty(Messages.bds(), fileContentApprovalStatus.ToString());
                                            listWebService.AddCommandProperty(Messages.cjb(), checkInComment);
                                        }
                                        // The doy value marks a modified-by entry that should not
                                        // be used. In that case, or when importing modified-by is
                                        // off, the current user's ID is looked up and queued
                                        // instead. Only the imported-value branch sets
                                        // fileModifiedByProcessed, which is later passed to
                                        // UploadFile.
                                        if (ImportSettings != null && ImportSettings.MetadataSettings.ImportFileModifiedBy && fileModifiedBy != Messages.doy())
                                        {
                                            listWebService.AddCommandProperty(Messages.bqd(), fileModifiedBy);
                                            fileModifiedByProcessed = true;
                                        }
                                        else
                                        {
                                            string errDescription = string.Empty;
                                            string retValue = metadataSettingsForList.CreateService().GetUserID(currentUserName, UserIDQueryType.UserName, ref errDescription);
                                            listWebService.AddCommandProperty(Messages.bqd(), retValue);
                                        }
                                    }
                                    // Object2 takes priority and is tagged as UTC. Only when
                                    // Object2 equals DateTime.MinValue is Object1 used, tagged as
                                    // local time, and only if it is later than MinValue. When both
                                    // are MinValue, no created-date property is queued. The
                                    // modified-date block below follows the same rule.
                                    if (ImportSettings != null && ImportSettings.MetadataSettings.ImportFileCreatedDate)
                                    {

                                        if (fileCreated_NET_DateTime.CompareTo(DateTime.MinValue) == 0)
                                        {
                                            if (fileCreatedDate.CompareTo(DateTime.MinValue) > 0)
                                            {
                                                listWebService.AddCommandProperty(Messages.bqa(), fileCreatedDate.ToString());
                                                listWebService.SetUTCMode(Messages.bqa(), DateTimeKind.Local);
                                            }
                                        }
                                        else
                                        {
                                            listWebService.AddCommandProperty(Messages.bqa(), fileCreated_NET_DateTime.ToString());
                                            listWebService.SetUTCMode(Messages.bqa(), DateTimeKind.Utc);
                                        }
                                    }
                                    if (ImportSettings != null && ImportSettings.MetadataSettings.ImportFileModifiedDate)
                                    {
                                        if (fileModified_NET_DateTime.CompareTo(DateTime.MinValue) == 0)
                                        {
                                            if (fileModifiedDate.CompareTo(DateTime.MinValue) > 0)
                                            {
                                                listWebService.AddCommandProperty(Messages.bqb(), fileModifiedDate.ToString());
                                                listWebService.SetUTCMode(Messages.bqb(), DateTimeKind.Local);
                                            }
                                        }
                                        else
                                        {
                                            listWebService.AddCommandProperty(Messages.bqb(), fileModified_NET_DateTime.ToString());
                                            listWebService.SetUTCMode(Messages.bqb(), DateTimeKind.Utc);
                                        }
                                    }
                                    // Unlike modified-by, created-by is queued whether or not
                                    // MappingRules is set to overwrite. It falls back to the
                                    // current user's ID when import is off or the value equals
                                    // doy.
                                    if (ImportSettings != null && ImportSettings.MetadataSettings.ImportFileCreatedBy && fileCreatedBy != Messages.doy())
                                    {
                                        listWebService.AddCommandProperty(Messages.bqc(), fileCreatedBy);
                                    }
                                    else
                                    {
                                        string errDescription = string.Empty;
                                        string retValue = metadataSettingsForList.CreateService().GetUserID(currentUserName, UserIDQueryType.UserName, ref errDescription);
                                        listWebService.AddCommandProperty(Messages.bqc(), retValue);
                                    }
                                }
                                catch (System.Exception ex)
                                {
                                    // A failure while queuing properties is only logged. The
                                    // upload below still runs with whatever properties were queued
                                    // before the failure.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.cky(), Messages.cle(), ex.Message);

                                }
                                // Columns whose name starts with cko upload content and queued
                                // metadata together. When the OData API is in use, a check-in step
                                // runs first. All other columns go through UploadFile, with the
                                // overwrite flag taken from the task's existing-file option.
                                if (metadata != null && metadata.Name.StartsWith(Messages.cko()))
                                {
                                    if (listWebService.UseODataAPI())
                                        CheckInFileIfRequired(listWebService);
                                    uploadFile = listWebService.UploadFileAndMetaData(oStream, false);

                                }
                                else
                                {
                                    uploadFile = listWebService.UploadFile(oStream, fileModifiedByProcessed, cExistingFileOptions == ImportOptions.ExistingFileSettingsOptions.Overwrite, fileName);

                                }
                            }
                            catch (System.Exception ex)
                            {
                                uploadFile = false;
                                item.ErrorNumber = -74;
                                item.ExporterMessage = Messages.bpw();
                                item.ExporterDetailedMessage = ex.Message;
                            }
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    // Reached when opening the source stream fails, or when a failure escapes the
                    // inner blocks, for example from the version lookup. It records -75 and also
                    // writes to the error log.
                    uploadFile = false;
                    item.ErrorNumber = -75;
                    item.ExporterDetailedMessage = ex.Message;
                    item.ExporterMessage = Messages.bpw();
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.cky(), Messages.clf(), file, ex.Message);
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.cky(), file, ex.Message);
            }

            // The outcome is updated in place and returned. uploadFile stays false on every path
            // that did not finish an upload.
            obj.IsUploadSuccessful = uploadFile;
            obj.Record = item;
            return obj;
        }

        /// <summary>
        /// Runs only when the list retains properties or exports multiple versions. The callback
        /// flag is cleared whenever multiple versions are exported. The item's last extension is
        /// removed before calling SetObjectContent: "report.final.docx" becomes "report.final", and
        /// a name without a dot is passed unchanged. Any failure is logged with the item's path and
        /// not rethrown.
        /// </summary>
        private void CheckInFileIfRequired(FileItem obj)
        {
            try
            {
                if (obj.GetList().RetainsProperties() || obj.GetList().ExportsMultipleVersions())
                {
                    bool isCallBackNeedToBeProcessed = true;
                    if (obj.GetList().ExportsMultipleVersions())
                    {
                        isCallBackNeedToBeProcessed = false;
                    }
                    string itemName = obj.GetName();
                    int extensionIndex = itemName.LastIndexOf('.');
                    string baseName = extensionIndex >= 0 ? itemName.Substring(0, extensionIndex) : itemName;
                    MappingRules.SetObjectContent(obj.GetList(), obj.GetList().GetSourcePath(), baseName, isCallBackNeedToBeProcessed, "");
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.bto(), Messages.bty(), obj.FindPath(), ex.Message);
            }
        }

        /// <summary>
        /// Completes one item after ProcessImportItem2. On success it adjusts the uploaded version
        /// and metadata, updates path mapping, records the item and statistics, and sets Result. On
        /// failure it sorts the error into a number and message. In both cases it writes the main
        /// log entry and reports progress, and after a successful upload it may also publish a copy
        /// to a second list.
        /// </summary>
        private void ProcessExportItem(ImportOutcome e)
        {
            bool uploadSuccessful = false;
            int itemNumber = 0;
            int errorNumber = 0;
            double fileSize = 0.0;
            double statisticsFileSize = 0.0;
            String status = String.Empty;
            String fileName = String.Empty;
            String file = String.Empty;
            String mappingpath = String.Empty;
            FileItem listWebService = null;
            FieldSet spstoreObject = null;
            ActivityRecord xitem = null;
            ImportSession session = null;
            ImportOutcome schemaTable = null;

            try
            {
                schemaTable = e;
                file = schemaTable.sourceFilePath;
                session = schemaTable.SharePointItem;
                fileSize = schemaTable.dblDocumentSize;
                listWebService = session as FileItem;
                spstoreObject = listWebService.GetList();
                xitem = schemaTable.Record;
                itemNumber = schemaTable.ItemNumber;
                // The status starts as the detailed message left by ProcessImportItem2. The
                // failure branch compares it against known prefixes and values to choose an error
                // number.
                status = xitem.ExporterDetailedMessage;
                errorNumber = xitem.ErrorNumber;
                uploadSuccessful = schemaTable.IsUploadSuccessful;
                fileName = ExpandPlaceholders(schemaTable.ObjectCollection[7].Object1.ToString(), false);
                ColumnDefinition metadata = (ColumnDefinition)schemaTable.ObjectCollection[0].Object1;
                if (uploadSuccessful)
                {
                    try
                    {
                        // On newer version families, an upload through the combined
                        // content-and-metadata path (cko prefix) has its current version deleted.
                        // On older families, every metadata value of the current version is queued
                        // again and saved with Update.
                        if (spstoreObject.CreateService().RequestManager.GetVersionFamily() >= SPVersionFamily.SharePoint2010)
                        {
                            if (metadata != null && metadata.Name.StartsWith(Messages.cko()))
                            {
                                listWebService.DeleteCurrentVersion();
                            }
                        }
                        else
                        {
                            NameValueCollection metaDataTable = listWebService.GetAllMetaDataForCurrentVersion();
                            try
                            {
                                listWebService.ResetStatus();
                                if (listWebService.CanUploadFileContent() && !listWebService.IsBinaryDataSelected())
                                {
                                    CheckConnection(listWebService);
                                }
                                foreach (string mkey in metaDataTable.AllKeys)
                                {
                                    listWebService.AddCommandProperty(mkey, metaDataTable[mkey]);
                                }
                                listWebService.Update();

                            }
                            catch (System.Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.ckp(), Messages.ckq(), file, ex.Message);
                                // A metadata failure is added to the record's detailed message,
                                // joined by bou when a message already exists, and counted as a
                                // warning instead of failing the item.
                                if (string.IsNullOrEmpty(xitem.ExporterDetailedMessage))
                                    xitem.ExporterDetailedMessage = ex.Message;
                                else
                                    xitem.ExporterDetailedMessage = xitem.ExporterDetailedMessage + Messages.bou() + ex.Message;
                                WarningCount++;
                            }
                        }
                        listWebService.ResetStatus();
                        // Name validation runs only for non-cko columns with binary data selected.
                        // Newer families validate the user name and discard the result.
                        // Object-model lists keep the user-name result in status, and other lists
                        // keep the group-name result.
                        if (metadata != null && !metadata.Name.StartsWith(Messages.cko()) && listWebService.IsBinaryDataSelected())
                        {
                            if (spstoreObject.CreateService().RequestManager.GetVersionFamily() >= SPVersionFamily.SharePoint2010)
                            {
                                ValidateUserName(listWebService, fileName);
                            }
                            else if (spstoreObject.UsesObjectModel())
                            {
                                status = ValidateUserName(listWebService, fileName);
                            }
                            else
                            {
                                status = ValidateGroupName(listWebService, fileName);
                            }
                        }

                        try
                        {
                            // Path mapping is extended only when mapping comes from assignments
                            // and the server is newer than SharePoint2007. Replace-based
                            // assignment adds the resolved path only if one is found. Otherwise
                            // the current user name, wrapped in the bqo and bqp values, is added.
                            if (NTFSMappingOption == NTFSMappingOptions.AssignFromMapping && listWebService.CreateService().GetVersion().GetFamily() > SPVersionFamily.SharePoint2007)
                            {
                                if (isAssignBasedonReplace)
                                {
                                    mappingpath = ResolveAssignments(listWebService, xitem.SourcePath, schemaTable.IsFolderItem);
                                    if (!string.IsNullOrEmpty(mappingpath))
                                    {

                                        xitem.SharePointPathMapping = CombinePath(xitem.SharePointPathMapping, mappingpath);
                                    }
                                }
                                else
                                {


                                    xitem.SharePointPathMapping = CombinePath(xitem.SharePointPathMapping, Messages.bqo() + currentUserName + Messages.bqp());
                                }
                            }
                        }
                        catch (System.Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.ckp(), Messages.ckr(), ex.Message);
                        }
                        // Metadata is applied after the upload when the family is exactly
                        // SharePoint2007, or when overwrite rules hold back modified-by or
                        // approval data during upload, or when assignment mapping or the object
                        // model is in use.
                        if (ResultStream.CreateService().GetVersion().GetFamily() == SPVersionFamily.SharePoint2007 || (MappingRules != null && MappingRules.Overwrite && ImportSettings != null && (ImportSettings.MetadataSettings.ImportFileModifiedBy || ImportSettings.MetadataSettings.FileContentApprovalStatus != MetadataContentApprovalStatusOptions.Ignore)) || (NTFSMappingOption == NTFSMappingOptions.AssignFromMapping || ResultStream.UsesObjectModel()))
                        {
                            UpdateMetaDataForXLNTFSMapping(spstoreObject, listWebService, schemaTable.ObjectCollection);
                        }
                    }
                    catch (System.Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.ckp(), Messages.cks(), ex.Message);
                    }
                    try
                    {
                        UpsertRecord(listWebService.FindPath(), file, xitem.LastModified, ExportFolder);
                        RecordItemWithSize(itemNumber, spstoreObject.FindPath(), fileSize);
                        ReportProgress(Messages.bpy(), 0L, UIUpdateState.Migration);

                        try
                        {
                            // The document size is multiplied by 1024 before it goes to the
                            // statistics counter, so 2.5 becomes 2560. The counter is saved right
                            // after each increment.
                            statisticsFileSize = fileSize * 1024;
                            ProductStatisticsManager.IncrementFileCount(ExportSubFolder, TaskType, statisticsFileSize, 1, UserName2);
                            ProductStatisticsManager.Save();
                        }
                        catch (System.Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.ckp(), Messages.ckt(), ex.Message);
                        }
                    }
                    catch (System.Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.ckp(), Messages.ckt(), ex.Message);
                    }

                    listWebService.ResetStatus();


                    xitem.SPMessage = listWebService.GetVersion().ToString();
                    xitem.SourceFileSize = fileSize;
                    xitem.SourceCompletePath = listWebService.FindPath();
                    // Result is set after every successful item, and later items overwrite it. Not
                    // completed gives CouldntContinue, a soft cancel gives
                    // InCompleteByCancellation, and otherwise Complete.
                    if (!IsCompleted)
                    {
                        Result = ExportResult.CouldntContinue;
                    }
                    else if (IsTaskSoftCancelSignaled)
                    {
                        Result = ExportResult.InCompleteByCancellation;
                    }
                    else
                    {
                        Result = ExportResult.Complete;
                    }
                }
                else
                {
                    xitem.SPMessage = Messages.щ();
                    xitem.SourceFileSize = 0;
                    xitem.SharePointPathMapping = "";
                    // A status starting with cku becomes error -7. A status equal to ckv becomes
                    // -6, with the list's request ID appended after bgg when one exists. Any other
                    // failure keeps the upload's error number, or -1 when that number is 0. For
                    // example, a -74 from the newer-server upload is kept as -74.
                    if (status.StartsWith(Messages.cku()))
                    {
                        xitem.ErrorNumber = -7;
                        xitem.ExporterDetailedMessage = status;
                        xitem.ExporterMessage = Messages.bpw();
                    }
                    else if (status.Equals(Messages.ckv()))
                    {
                        string requestId = spstoreObject.GetSharePointRequestId();
                        xitem.ErrorNumber = -6;
                        if (!string.IsNullOrEmpty(requestId))
                        {
                            xitem.ExporterDetailedMessage = status + Messages.bgg() + requestId;
                        }
                        else
                        {
                            xitem.ExporterDetailedMessage = status;
                        }
                    }
                    else
                    {
                        xitem.ExporterDetailedMessage = status;
                        if (errorNumber == 0)
                        {
                            xitem.ErrorNumber = -1;
                        }
                        else
                        {
                            xitem.ErrorNumber = errorNumber;
                        }
                        if (OverwriteExisting)
                        {
                            xitem.ExporterMessage = Messages.ckw();
                        }
                        else
                        {
                            xitem.ExporterMessage = Messages.bpw();
                        }
                    }
                    // Failed items are also recorded with their size, through a different recorder
                    // than the one used for successes.
                    RecordFileWithSize(itemNumber, spstoreObject.FindPath(), fileSize);
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.ckp(), listWebService.FindPath(), ex.Message);
            }

            // Runs even after an exception in the block above, so each call writes a log entry for
            // the item.
            WriteMainEntry(xitem);
            ReportProgress(Messages.bpy(), 0L, UIUpdateState.Migration);

            try
            {
                // The conditions short-circuit in order. PublishToTargetList, which copies the
                // file into a second list, is called only after a successful upload to a list that
                // sets DifferentiateFolderforSameName. The uploaded item is deleted only when that
                // call returns true.
                if (uploadSuccessful && (spstoreObject != null && spstoreObject.DifferentiateFolderforSameName()) && (listWebService != null && PublishToTargetList(listWebService, file)))
                {
                    listWebService.Delete();

                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.ckp(), Messages.ckx(), ex.Message);
            }
        }
        /// <summary>
        /// Finds a second list through MappingRules and the current item's path. There it creates a
        /// file with the same name and metadata, then copies the source content into it. If no list
        /// is found, it logs the fact and adds ckn to SheetName. It returns false whenever newList
        /// or collItemName is missing after the first stage.
        /// </summary>
        private bool PublishToTargetList(FileItem listWebService, String sourceFilePath)
        {

            bool ispropertyset = false;
            String collItemName = String.Empty;
            String onlyFileName = String.Empty;
            String UpDatedPath = String.Empty;
            String collectionName = string.Empty;
            FileItem newList = null;

            try
            {
                String fullPath = listWebService.FindPath();
                // Keeps the text after the last separator returned by Messages.Й(). If the
                // separator is absent, LastIndexOf gives -1 and the whole path is kept.
                onlyFileName = fullPath.Substring(fullPath.LastIndexOf(Messages.Й()) + 1);
                collItemName = MappingRules.FindCollectionItemName(ResultStream.CreateService().GetName(), listWebService.FindPath());
                if (!string.IsNullOrEmpty(collItemName))
                {
                    FieldSet langItemCollection = ResultStream.CreateService().FindList(collItemName);
                    if (langItemCollection != null)
                    {
                        collectionName = langItemCollection.GetRootPath();
                        UpDatedPath = collectionName + Messages.Й() + onlyFileName;
                        // The new file's path is the list root, the separator and the bare file
                        // name. The callback and organization options are set on the list after
                        // the file object is created, and before its metadata is copied from the
                        // current version of the uploaded item.
                        newList = langItemCollection.CreateFile(onlyFileName, UpDatedPath);
                        langItemCollection.SetCallBackOptions(PasswordText);
                        langItemCollection.SetOrganizationOption(ConnectionString);
                        newList.ApplyMetaData(listWebService.GetAllMetaDataForCurrentVersion());
                    }
                }
                else
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.ckl(), Messages.ckm(), listWebService.FindPath());
                    SheetName += Messages.ckn();
                }
            }
            catch (System.Exception ex)
            {
                ispropertyset = false;
                // Clearing the name here makes the second stage return false without copying.
                collItemName = string.Empty;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.ckl(), ex.Message);
            }
            try
            {
                if ((newList != null) && (!string.IsNullOrEmpty(collItemName)))
                {
                    CopyFileToLibrary(sourceFilePath, newList);
                }
                else
                {
                    return false;
                }
            }
            catch (System.Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.ckl(), Messages.ckm(), listWebService.FindPath(), ex.Message);
                return false;
            }
            return ispropertyset;
        }
        /// <summary>
        /// Uploads the source file into a file object created by PublishToTargetList and writes its
        /// own ActivityRecord to the main log. Success sets ErrorNumber to 1 with the cki message.
        /// The stream is opened read-only and other readers are allowed. The stream is disposed in
        /// the finally block on every path, including when the version lookup throws and -7 is
        /// recorded.
        /// </summary>
        private void CopyFileToLibrary(String sourcePath, FileItem listWebService)
        {
            bool uploadsuccessful = false;
            String warnings = string.Empty;
            String fileName = string.Empty;
            String tempfileName = sourcePath;
            FieldSet listSchema = null;
            FileItem listWebserviceObj = listWebService;
            SPVersionFamily MajorVersion = SPVersionFamily.SharePoint2013;
            ActivityRecord schemaTable = new ActivityRecord();
            schemaTable.SourcePath = tempfileName;
            schemaTable.SourceCompletePath = listWebService.FindPath();
            FileStream oStream = null;
            try
            {
                listSchema = listWebserviceObj.GetList();
                MajorVersion = listSchema.CreateService().RequestManager.GetVersionFamily();
                if (string.IsNullOrEmpty(warnings))
                {
                    oStream = File.Open(tempfileName, FileMode.Open, FileAccess.Read, FileShare.Read);

                    // Three upload paths by version family. At or below SharePoint2007, the
                    // buffering rule from ProcessImportItem2 decides the modified-by flag. Exactly
                    // SharePoint2010 and all later families use the overload that takes the
                    // overwrite option.
                    if (MajorVersion <= SPVersionFamily.SharePoint2007)
                    {
                        try
                        {
                            bool blnTempBufferedSetting = false;
                            if (bufferedDataAccessSetting == ImportOptions.TaskBufferingOptions.NotConfigured)
                            {
                                if (ProductGlobalSettingsManager.BufferingOption == ProductGlobalSettings.BufferingOptions.BufferedDataAccess)
                                {
                                    blnTempBufferedSetting = true;
                                }
                                else if (ProductGlobalSettingsManager.BufferingOption == ProductGlobalSettings.BufferingOptions.NonBufferedDataAccess)
                                {
                                    blnTempBufferedSetting = false;
                                }
                                else
                                {
                                    blnTempBufferedSetting = true;
                                }
                            }
                            else
                            {
                                // This record is new, so its SourceFileSize is whatever
                                // ActivityRecord starts with. The size test here therefore does
                                // not use the real source file's length.
                                blnTempBufferedSetting = schemaTable.SourceFileSize > BufferingSizeLimit && bufferedDataAccessSetting == ImportOptions.TaskBufferingOptions.False;
                            }
                            bool isModifiedByNeedsToBeUpdated = !blnTempBufferedSetting;
                            uploadsuccessful = listWebserviceObj.UploadFile(oStream, fileName, true, isModifiedByNeedsToBeUpdated);
                            if (uploadsuccessful)
                            {
                                schemaTable.ErrorNumber = 1;
                                schemaTable.ExporterMessage = Messages.cki();
                            }
                            else
                            {
                                schemaTable.ErrorNumber = -1;
                                schemaTable.ExporterMessage = Messages.bpw();
                            }
                        }
                        catch (System.Exception ex)
                        {
                            uploadsuccessful = false;
                            schemaTable.ErrorNumber = -70;
                            schemaTable.ExporterMessage = Messages.bpw();
                            schemaTable.ExporterDetailedMessage = ex.Message;
                        }
                    }
                    else if (MajorVersion == SPVersionFamily.SharePoint2010)
                    {
                        try
                        {
                            uploadsuccessful = listWebserviceObj.UploadFile(oStream, false, (cExistingFileOptions == ImportOptions.ExistingFileSettingsOptions.Overwrite), fileName);
                        }
                        catch (System.Exception ex)
                        {
                            uploadsuccessful = false;
                            schemaTable.ErrorNumber = -1;
                            schemaTable.ExporterDetailedMessage = ex.Message;
                            schemaTable.ExporterMessage = Messages.bpw();
                        }

                        // On this path a failed upload that returns false without throwing leaves
                        // ErrorNumber and the message unset. Only an exception records -1.
                        if (uploadsuccessful)
                        {
                            schemaTable.ErrorNumber = 1;
                            schemaTable.ExporterMessage = Messages.cki();
                        }
                    }
                    else
                    {
                        try
                        {
                            uploadsuccessful = listWebserviceObj.UploadFile(oStream, false, (cExistingFileOptions == ImportOptions.ExistingFileSettingsOptions.Overwrite), fileName);
                            if (!string.IsNullOrEmpty(warnings))
                            {
                                uploadsuccessful = false;
                                schemaTable.ErrorNumber = -1;
                                schemaTable.ExporterMessage = Messages.bpw();
                                schemaTable.ExporterDetailedMessage = warnings;
                                schemaTable.SharePointPathMapping = string.Empty;
                            }
                            else
                            {
                                uploadsuccessful = true;
                            }
                        }
                        catch (System.Exception ex)
                        {
                            uploadsuccessful = false;
                            schemaTable.ErrorNumber = -1;
                            schemaTable.ExporterMessage = Messages.bpw();
                            schemaTable.ExporterDetailedMessage = ex.Message;
                            schemaTable.SharePointPathMapping = string.Empty;
                        }
                    }
                }
                else
                {
                    schemaTable.ErrorNumber = -21;
                    schemaTable.ExporterMessage = Messages.ckj();
                    schemaTable.ExporterDetailedMessage = warnings;
                }
            }
            catch (System.Exception ex)
            {
                schemaTable.ErrorNumber = -7;
                schemaTable.ExporterDetailedMessage = ex.Message;
                schemaTable.ExporterMessage = Messages.bpw();
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ben(), Messages.ckk(), ex.Message);
            }
            finally
            {
                if (oStream != null)
                {
                    oStream.Dispose();
                }
            }
            WriteMainEntry(schemaTable);
        }
        /// <summary>
        /// Turns a task buffering option into its stored text. True gives ckf, False gives ckg, and
        /// NotConfigured or any other value gives ckh.
        /// </summary>
        private string BufferingOptionToText(ImportOptions.TaskBufferingOptions priorOption)
        {
            string status = string.Empty;
            if (priorOption == ImportOptions.TaskBufferingOptions.True)
            {
                status = Messages.ckf();
            }
            else if (priorOption == ImportOptions.TaskBufferingOptions.False)
            {
                status = Messages.ckg();
            }
            else
            {
                status = Messages.ckh();
            }
            return status;
        }
        /// <summary>
        /// The inverse of BufferingOptionToText. It compares case-insensitively against ckf and
        /// ckg, so "TRUE" and "true" would both match the same stored text. Null or any text
        /// matching neither gives NotConfigured.
        /// </summary>
        private ImportOptions.TaskBufferingOptions TextToBufferingOption(string priorOptionName)
        {
            ImportOptions.TaskBufferingOptions status = ImportOptions.TaskBufferingOptions.NotConfigured;
            if (string.Equals(priorOptionName, Messages.ckf(), StringComparison.InvariantCultureIgnoreCase))
            {
                status = ImportOptions.TaskBufferingOptions.True;
            }
            else if (string.Equals(priorOptionName, Messages.ckg(), StringComparison.InvariantCultureIgnoreCase))
            {
                status = ImportOptions.TaskBufferingOptions.False;
            }
            else
            {
                status = ImportOptions.TaskBufferingOptions.NotConfigured;
            }
            return status;
        }

    }
}
