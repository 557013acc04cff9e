/*
 * Imports folders and files from a source location into a remote list, handling one request per
 * call. ImportFile creates a target folder or checks an existing one, copies created and modified
 * dates and authors onto it, assigns a content type or template, and writes an activity record.
 * ImportSingleFile, when existing files must be kept, picks a free file name before checking in
 * and importing the file. ImportFolder resolves a destination path in ResultStream and passes the
 * existing file or the new folder to ImportFolderItems, which checks the item in, imports it,
 * queues subfolders by FolderOption and sets Result. Each path calls ProcessCheckIn first, because
 * later steps read its Tracker record and DefaultFields, and the class-wide fields _docSetFolder,
 * _folderCType, _isNewFolderCreated, ErrorMessage and Result carry state from one call to the
 * next.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using TaskModels;
using ExportContracts;
namespace DocumentImport
{
    public partial class ImportTask :    AssignerBase,    IColumnWriter,    IAssignmentProvider,    IImportHandler
    {
     
        /// <summary>
        /// Returns whether the folder request succeeded. A validation run returns true as soon as
        /// the target has been checked. A failed check-in returns false without writing any record.
        /// </summary>
        bool ImportFile(FileImportRequest e) {
            bool success = false;
              bool isRetry = false;
              bool folderCreated = false;
              bool assigned = false;
              bool useTemplate = false;
              bool forceCreate = false;
              string assignmentResult = string.Empty;
              Pelvera.Dockit.Importing.ProcessManagement.UIUpdateState updateState = Pelvera.Dockit.Importing.ProcessManagement.UIUpdateState.Migration;
              string errorText = string.Empty;
              string contentTypeId = string.Empty;
              string sourcePath = string.Empty;
              string targetName = string.Empty;
              ImportOutcome outcome = null;
              FieldSet parentSet = null;
              DocumentSource parentSource = null;
              DocumentSource targetSource = null;
              ActivityRecord record = null;
              ImportContext context = null;
              Dictionary<string, object> properties = null;
              bool isTopLevel = false;
              int itemId = 0;
              try {
                 
                  context = new ImportContext();
                  // ColumnMappings is replaced with an empty dictionary on each call, so mappings
                  // from the previous item never carry over.
                  ColumnMappings = new Dictionary<string, string>();
                  sourcePath = e.SourcePath;
                targetName = e.EntryPath;
                  properties = e.rDkQt;
                itemId = e.EntryIndex;
                  parentSet = e.ParentList;
                parentSource = e.ParentFolder;
                targetSource = e.Folder;
                  // The local names differ from the request fields they copy: isRetry holds
                  // IsNewFolder, useTemplate holds IsCreateAsDocumentSet and forceCreate holds
                  // IsUpdateMetadata. Read every later condition with that in mind.
                  isRetry = e.IsNewFolder;
                  useTemplate = e.IsCreateAsDocumentSet;
                  forceCreate = e.IsUpdateMetadata;
                isTopLevel = e.IsEntry;
                context.SourcePath = sourcePath;
                context.EntryPath = targetName;
                context.Values = properties;
                context.EntryIndex = itemId;
                context.RemoteObject = targetSource;
                context.ParentFolder = parentSource;
                // The class-wide _isDonotImportWithError setting travels in the context, so
                // ProcessCheckIn can decide SUCCESS from it.
                context.DoNotImportWithErrors = _isDonotImportWithError;
                context.IsEntry = isTopLevel;
                // Everything below depends on this check-in outcome; when SUCCESS is false nothing
                // is written and success stays false.
                outcome = ProcessCheckIn(context);
                // Tracker is the activity record that the rest of the method fills in and finally
                // writes with WriteMainEntry.
                record = outcome.Tracker;
                // _docSetFolder is cleared per item so it only holds a target set during this call.
                _docSetFolder = null;
                if (outcome.SUCCESS) {
                    // A validation run makes no remote changes. It only checks whether the target
                    // exists, records the result and returns true in both cases.
                    if (IsTaskValidationRun) {
                        if (targetSource.ObjectExists()) {
                            // An existing target is scanned and written only when isRetry is
                            // false. With isRetry set, an existing folder produces no record in a
                            // validation run.
                            if (!isRetry) {
                                ScanFolderWithDepth(itemId,parentSet.GetFullUrl(),"","","");
                                record.Status = Resources.Messages.bpz();
                                // The status is set to 20 and then overwritten with 8 because
                                // IsTaskValidationRun is already known to be true here.
                                record.Result = 20;
                                if (IsTaskValidationRun)
                                {
                                    record.Remarks = record.Status;
                                    record.Result = 8;
                                }
                                WriteMainEntry(record);
                            }
                        }
                        else {
                            // A missing target is recorded with Result 1 and counted as a missing
                            // item, but it still counts as a successful validation.
                            record.Result = 1;
                            RecordMissingItem(itemId, parentSet.GetFullUrl(), isRetry);
                            WriteMainEntry(record);
                        }
                        ReportProgress(Resources.Messages.bpx(), itemId, Pelvera.Dockit.Importing.ProcessManagement.UIUpdateState.Migration);
                        return true;
                    }
                    // DefaultFields is read by position: 0 content type, 1 approval status, 3
                    // created, 4 modified, 5 created by, 6 modified by. A null value or a
                    // different type at any index throws, and the outer catch turns that into a
                    // failed import.
                    ColumnDefinition contentType = null;
                    try
                    {
                        contentType = (ColumnDefinition)outcome.DefaultFields[0].FieldValue;
                        Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType approvalStatus = (Pelvera.Dockit.Importing.DocKITListManagement12.SPContentApprovalStatusType)outcome.DefaultFields[1].FieldValue;
                        outcome.DefaultFields[2].FieldValue.ToString();
                        DateTime createdLocal = (DateTime)outcome.DefaultFields[3].FieldValue;
                        DateTime createdUtc = (DateTime)outcome.DefaultFields[3].DestinationDateLocal;
                        DateTime modifiedLocal = (DateTime)outcome.DefaultFields[4].FieldValue;
                        DateTime modifiedUtc = (DateTime)outcome.DefaultFields[4].DestinationDateLocal;
                        string createdBy = outcome.DefaultFields[5].FieldValue.ToString();
                        string modifiedBy = outcome.DefaultFields[6].FieldValue.ToString();
                        // Failures while copying dates and authors are only logged. Folder
                        // creation below still runs.
                        try
                        {
                            // The destination UTC value wins. If it is DateTime.MinValue, the
                            // local value is used only when it is later than MinValue. For
                            // example, an unset UTC value plus a real local time writes the local
                            // string marked Local, and when both are MinValue the field is left
                            // untouched. The modified date follows the same rule.
                            if (_mappingSettings != null && _mappingSettings.MetadataSettings.ImportFileCreatedDate) {
                                if (createdUtc.CompareTo(DateTime.MinValue) == 0) {
                                    if (createdLocal.CompareTo(DateTime.MinValue) > 0)
                                    {
                                        targetSource.SetPropertyValue(Resources.Messages.bqa(), createdLocal.ToString());
                                        targetSource.SetSpecialFieldValue(Resources.Messages.bqa(), DateTimeKind.Local);
                                    }
                                }
                                else {
                                    targetSource.SetPropertyValue(Resources.Messages.bqa(), createdUtc.ToString());
                                    targetSource.SetSpecialFieldValue(Resources.Messages.bqa(), DateTimeKind.Utc);
                                }
                            }
                            if (_mappingSettings != null && _mappingSettings.MetadataSettings.ImportFileModifiedDate) {
                                if (modifiedUtc.CompareTo(DateTime.MinValue) == 0) {
                                    if(modifiedLocal.CompareTo(DateTime.MinValue)>0)
                                    {
                                        targetSource.SetPropertyValue(Resources.Messages.bqb(), modifiedLocal.ToString());
                                        targetSource.SetSpecialFieldValue(Resources.Messages.bqb(), DateTimeKind.Local);
                                    }
                                }
                                else {
                                    targetSource.SetPropertyValue(Resources.Messages.bqb(),modifiedUtc.ToString());
                                    targetSource.SetSpecialFieldValue(Resources.Messages.bqb(),DateTimeKind.Utc);
                                }
                            }
                            // When the author option is off or the author equals the doy
                            // placeholder, the user resolved from _userName is written instead, so the
                            // field is always set.
                            if (_mappingSettings != null && _mappingSettings.MetadataSettings.ImportFileCreatedBy && createdBy != Resources.Messages.doy()) {
                                targetSource.SetPropertyValue(Resources.Messages.bqc(), createdBy);
                            }
                            else {
                                string createdUserId = string.Empty;
                                // FindUserId resolves _userName through the parent list's web. Its
                                // returned name, not the id passed by ref, is what gets written as
                                // the author.
                                string createdUserName = parentSet.GetWeb().FindUserId(_userName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName, ref createdUserId);
                                targetSource.SetPropertyValue(Resources.Messages.bqc(), createdUserName);
                            }
                            if (_mappingSettings != null && _mappingSettings.MetadataSettings.ImportFileModifiedBy && modifiedBy != Resources.Messages.doy()) {
                                targetSource.SetPropertyValue(Resources.Messages.bqd(),modifiedBy);
                            }
                            else {
                                string modifiedUserId = string.Empty;
                                string modifiedUserName = parentSet.GetWeb().FindUserId(_userName, Pelvera.SharePoint.Remoting.RequestManagement.UserIDQueryType.UserName, ref modifiedUserId);
                                targetSource.SetPropertyValue(Resources.Messages.bqd(), modifiedUserName);
                            }
                        }
                        catch (Exception metadataEx)
                        {
                            // Only the exception message is logged. Metadata already set on
                            // targetSource stays in place for the creation calls below.
                            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bqe(), metadataEx.Message);
                        }
                        // _folderCType keeps the content type of the last folder handled, for use elsewhere
                        // in the class.
                        _folderCType = contentType;
                        // A missing target is created, either as a template-based set or as a
                        // plain folder. An existing target takes the else branch and is never
                        // created again.
                        if (!targetSource.ObjectExists()) {
                            // Template path: the content type starts with the bqf prefix, _x64updater
                            // allows templates (CanUpdateSystemMetadataByCsom), and the request asks for one.
                            if (contentType != null && contentType.Id.StartsWith(Resources.Messages.bqf(), StringComparison.InvariantCultureIgnoreCase) && _x64updater != null && _x64updater.CanUpdateSystemMetadataByCsom && useTemplate != false) {
                                try {
                                    // On SP2010 with CanUpdateSystemMetadata set, the content type is applied through
                                    // _x64updater and the folder is then updated; success reflects only the
                                    // final SaveMetadata call.
                                    if (_x64updater != null && _x64updater.CanUpdateSystemMetadata && QuotaController.GetObjectVersion().GetServerFamily()==Pelvera.SharePoint.Remoting.SPVersionFamily.SP2010) {
                                        success = _x64updater.CreateDocumentSet(targetSource.__nd8854e557838932bfe799d76().RelativeUrl,contentType.Id,targetSource.RpBinZ(),true);
                                        success = targetSource.SaveMetadata();
                                    }
                                    else {
                                        // Outside the SP2010 path, the set is created in one call
                                        // from the content type id. Its return value alone decides
                                        // success.
                                        success = targetSource.CreateRemoteDocumentSet(contentType.Id);
                                    }
                                }
                                catch (Exception assignEx) {
                                    // The exception text is stored in Remarks so that the failure
                                    // record written later shows why creation failed.
                                    success = false;
                                    record.Remarks = assignEx.Message;
                                }
                                if (success)
                                {
                                    // assigned marks that a template-based set was created. It
                                    // later selects the bql status and feeds _isNewFolderCreated.
                                    assigned = true;
                                    // _docSetFolder is set only when the parent has the rlHaW or
                                    // content-approval flag, so later approval handling runs only
                                    // on lists that need it.
                                    if (targetSource.GetList().rlHaW()||targetSource.GetList().__n1c5b1d8e326d96069b1abf1a())
                                    {
                                        if (contentType != null && contentType.Id.StartsWith(Resources.Messages.bqf(), StringComparison.InvariantCultureIgnoreCase) && _x64updater != null && _x64updater.CanUpdateSystemMetadataByCsom && useTemplate != false) {
                                            _docSetFolder = targetSource;
                                        }
                                    }
                                }
                            }
                            else {
                                try {
                                    // This chooses the content type id for a plain folder. An id
                                    // with the bqg prefix is kept unless it also has the bqf
                                    // prefix, in which case it is kept only when useTemplate is
                                    // set and otherwise replaced by the bqg value. A null content
                                    // type or any other id also becomes the bqg value.
                                    if (contentType!=null&&contentType.Id.StartsWith(Resources.Messages.bqg(),StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if ((contentType.Id.StartsWith(Resources.Messages.bqf(), StringComparison.InvariantCultureIgnoreCase))) {
                                            if (useTemplate) {
                                                contentTypeId=contentType.Id;
                                            }
                                            else {
                                                contentTypeId = Resources.Messages.bqg();
                                            }
                                        }
                                        else {
                                            contentTypeId = contentType.Id;
                                        }
                                    } 
                                    else {
                                        contentTypeId = Resources.Messages.bqg();
                                    }
                                    // With forceCreate set, the folder is created directly from
                                    // the chosen id. AddDefaultProperties is skipped, and fpE and
                                    // Remarks are left as they were.
                                    if (forceCreate) {
                                        try {
                                        success = targetSource.CreateRemoteFolder(contentTypeId);
                                        }
                                        catch(Exception createEx)
                                        {
                                            success = false;
                                            record.Remarks = createEx.Message;
                                        }
                                    }
                                    else {
                                        // Default properties are added only when xFLKoZ, cast to
                                        // int, is 2 or more.
                                        if ((int)parentSet.GetWeb().RequestManager.xFLKoZ()>=2) {
                                            targetSource.AddDefaultProperties();
                                        }
                                        // A null content type or one with the bqf prefix is
                                        // created with the plain bqg value here, not with
                                        // contentTypeId.
                                        if (contentType!=null&&!contentType.Id.StartsWith(Resources.Messages.bqf(), StringComparison.InvariantCultureIgnoreCase))
                                        { 
                                            try
                                            {
                                                success = targetSource.CreateRemoteFolder(contentTypeId);
                                                // fpE and Remarks are cleared whenever
                                                // CreateRemoteFolder returns without throwing, even
                                                // if it returned false.
                                                record.fpE = string.Empty;
                                                record.Remarks = string.Empty;
                                            }
                                            catch (Exception createEx)
                                            {
                                                success = false;
                                                record.Remarks = createEx.Message;
                                            }
                                        }
                                        else
                                        {
                                            try
                                            {
                                                success = targetSource.CreateRemoteFolder(Resources.Messages.bqg());
                                                record.fpE = string.Empty;
                                                record.Remarks = string.Empty;
                                            }
                                            catch (Exception createEx)
                                            {
                                                success = false;
                                                record.Remarks = createEx.Message;
                                            
                                            }
                                        }
                                    }
                                      
                                    // folderCreated is set whenever this block finishes without an
                                    // uncaught exception, including when an inner catch has
                                    // already set success to false.
                                    folderCreated = true;
                                }
                                catch (Exception folderEx) {
                                    // An outer creation failure is only logged here. The record
                                    // later gets the failure status because success is false.
                                    success = false;
                                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bqh(), new object[] { Resources.Messages.bqi(), folderEx.Message });
                                }
                            }
                            // Only a successful creation is recorded as a missing item and counted
                            // in the usage statistics. A failure to save the statistics is logged
                            // and does not change success.
                            if (success) {
                                RecordMissingItem(itemId, parentSet.GetFullUrl(), isRetry);
                                folderCreated = true;
                                try
                                {
                                    Pelvera.Windows.Application.Usage.ProductStatisticsManager.IncrementFolderCount(ExportSubFolder, TaskType, UserName2);
                                    Pelvera.Windows.Application.Usage.ProductStatisticsManager.Save();
                                }
                                catch (Exception statisticsEx)
                                {
                                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bqh(), new object[] { Resources.Messages.bqj(), statisticsEx.Message });
                                }
                            }
                            // _isNewFolderCreated is true when the folder was created or a content type was
                            // assigned.
                            _isNewFolderCreated = folderCreated == true ? true : assigned;
                            // The tracking upsert and the progress report run whether creation
                            // succeeded or not.
                            UpsertRecord(targetSource.GetFullUrl(), sourcePath,StartTime, ExportFolder);
                            ReportProgress(Resources.Messages.bpy(),0,updateState);
                        }
                        else {
                               
                            // An existing target counts as success without any creation call. Only
                            // the optional update below touches it.
                            success = true;
                            try {
                                // An existing target whose own content type has the bqf prefix
                                // becomes _docSetFolder, whatever the list flags say.
                                if (targetSource.GetContentType()!= null && targetSource.GetContentType().Id.StartsWith(Resources.Messages.bqf(), StringComparison.InvariantCultureIgnoreCase)) {
                                    _docSetFolder = targetSource;
                                }
                                // The existing-set update runs only when all of these hold: the
                                // list has one of the two flags, the mapped content type has the
                                // bqf prefix, CSOM updates are allowed, and both useTemplate and
                                // forceCreate are set.
                                if ((targetSource.GetList().rlHaW()||targetSource.GetList().__n1c5b1d8e326d96069b1abf1a())
                                    && contentType!=null&&contentType.Id.StartsWith(Resources.Messages.bqf(), StringComparison.InvariantCultureIgnoreCase)&&_x64updater!=null&&_x64updater.CanUpdateSystemMetadataByCsom
                                    && useTemplate && forceCreate) {
                                    bool approveItem = true;
                                    // approveItem is false only when the list has the
                                    // __n1c5b1d8e326d96069b1abf1a flag and the approval status is
                                    // not 0. For example, a flagged list with status 0 gives true,
                                    // a non-zero status gives false, and an unflagged list always
                                    // gives true.
                                    if (targetSource.GetList().__n1c5b1d8e326d96069b1abf1a()) {
                                        if ((int)approvalStatus == 0)
                                        {
                                            approveItem = true;
                                        }
                                        else
                                        {
                                            approveItem = false;
                                        }
                                    }
                                    // CaptureDocumentSetVersion is called before the update only while ErrorMessage is
                                    // empty. It is always called again after SaveMetadata, and
                                    // ErrorMessage then holds the URL, so the earlier call is
                                    // skipped for later items.
                                    if (string.IsNullOrEmpty(ErrorMessage)) {
                                        _x64updater.CaptureDocumentSetVersion(targetSource.GetList(),targetSource.GetList().GetObjectId(),targetSource.RelativeUrl,approveItem,"");
                                    }
                                    targetSource.SaveMetadata();
                                    _x64updater.CaptureDocumentSetVersion(targetSource.GetList(),targetSource.GetList().GetObjectId(),targetSource.RelativeUrl,approveItem,"");
                                    ErrorMessage=targetSource.RelativeUrl;
                                    RecordMissingItem(itemId, parentSet.GetFullUrl(), isRetry);
                                    UpsertRecord(targetSource.GetFullUrl(),sourcePath, StartTime, ExportFolder);
                                }
                                else if (!isRetry) {
                                    ScanFolderWithDepth(itemId, parentSet.GetFullUrl(), "", "", "");
                                }
                            }
                            catch (Exception existingEx) {
                                // Errors on an existing target are logged with the source path,
                                // and success stays true.
                                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bqh(), new object[] { Resources.Messages.bqk(),sourcePath, existingEx.Message });
                            }
                            ReportProgress(Resources.Messages.bpy(),0,updateState);
                        }
                    }
                    catch (Exception importEx) {
                        // A failure reading DefaultFields, or any error not caught inside, marks
                        // the item failed. errorText is kept for the record's Remarks and for the
                        // scan below.
                        success = false;
                        errorText = importEx.Message;
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bqh(), errorText);
                    }
                    if (success) {
                        // The status encodes the outcome. A template-based set gives Result 1 if
                        // it was created and 20 if it already existed. Otherwise a created folder
                        // gives 1 and an existing one gives 20, with Remarks and fpE cleared for
                        // 20.
                        if (contentType != null && contentType.Id.StartsWith(Resources.Messages.bqf(), StringComparison.InvariantCultureIgnoreCase) && useTemplate != false) {
                              if (assigned) {
                                  record.Status = Resources.Messages.bql();
                                record.Result = 1;
                            }
                            else {
                                record.Status = Resources.Messages.bqm();
                                record.Remarks = string.Empty;
                                record.fpE = string.Empty;
                                record.Result = 20;
                            }
                        }
                        else if (folderCreated) {
                            record.Status = Resources.Messages.bqn();
                              record.Result = 1;
                        }
                        else {
                            record.Status = Resources.Messages.bpz();
                            record.Remarks = string.Empty;
                            record.fpE = string.Empty;
                            record.Result = 20;
                        }
                        // Assignments apply only with the AssignFromMapping option on a server
                        // family whose int value is above 1. With wa set and no retry,
                        // ResolveAssignments output is appended to fpE. With wa unset, a message
                        // built around _userName is appended instead.
                        if (DEYUb==Pelvera.DocKIT.NTFSMappingOptions.AssignFromMapping && (int)targetSource.GetWeb().GetObjectVersion().GetServerFamily() > 1) {
                            if (wa) {
                                if (!isRetry) {
                                    if(e.IsEntry){
                                        // For a top-level entry, LogFilePath is set to the
                                        // target's relative URL before the assignments are
                                        // resolved.
                                        LogFilePath=targetSource.RelativeUrl;
                                    }
                                    assignmentResult = ResolveAssignments(targetSource,sourcePath,e.IsEntry);
                                    if (!string.IsNullOrEmpty (assignmentResult)) {
                                        record.fpE = CombinePath(record.fpE, assignmentResult);
                                    }
                                }
                            }
                            else {
                                record.fpE = CombinePath(record.fpE, string.Concat(Resources.Messages.bqo(),_userName,Resources.Messages.bqp()));
                            }
                        }
                        // adc is called when any one of these holds: TaskType equals bfo or bfw,
                        // ResultStream is on SPOnline, or the folder approval setting is anything
                        // but DoNotChange.
                        if (TaskType == Resources.Messages.bfo() || TaskType == Resources.Messages.bfw() || ResultStream.GetWeb().GetObjectVersion().GetServerFamily()== Pelvera.SharePoint.Remoting.SPVersionFamily.SPOnline || (_mappingSettings!=null&&_mappingSettings.MetadataSettings.FolderContentApprovalStatus!= Pelvera.DocKIT.Controls.MetadataContentApprovalStatusOptions.DoNotChange)) {
                            adc(parentSet, targetSource, outcome.DefaultFields);
                        }
                    }
                    else {
                        // On failure, Result is -1. Remarks combines errorText with
                        // FilterExpression only when errorText was set by the catch above. Source,
                        // target and error details go to the scan only when isRetry is false.
                        record.Result = -1;
                        record.Status = Resources.Messages.bqq();
                        if (errorText!=string.Empty) {
                            record.Remarks = CombinePath(errorText, FilterExpression);
                        }
                        if (isRetry) {
                            ScanFolderWithFilter(itemId, ResultStream.GetFullUrl(),"","","");
                        }
                        else {
                            ScanFolderWithFilter(itemId, ResultStream.GetFullUrl(),sourcePath, targetSource.GetFullUrl(), errorText);
                        }
                    }
                    // A retried request writes a successful record only if something was created
                    // or assigned. A failed request, or any non-retry request, is always written.
                    if (isRetry) {
                        if (success) {
                            if (folderCreated == true || assigned == true) {
                                WriteMainEntry(record);
                            }
                        }else {
                            WriteMainEntry(record);
                        }
                    }
                    else {
                        WriteMainEntry(record);
                    }
                }
            }
            catch (Exception ex) {
                // Exceptions from context setup, ProcessCheckIn or the validation branch end here.
                // They are logged and return false, and no activity record is written for them.
                success = false;
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bqh(), ex.Message);
            }
            return success;
        }

        /// <summary>
        /// Imports one file described by the context. RemoteObject is used as a FileItem, and its
        /// list supplies parentSet for counting. fileItem and parentSet are disposed after the
        /// try/catch completes.
        /// </summary>
        void ImportSingleFile(ImportContext e)
        {
            int itemId = 0;
            double fileSize = 0;
            string filePath = string.Empty;
            string itemName = string.Empty;
            FileItem fileItem = null;
            FieldSet parentSet = null;
            ImportContext context = null;
            ActivityRecord record = null;
            ImportOutcome outcome = null;
            ImportSession session = null;
            try
            {
                context = e;
                itemId = context.EntryIndex;
                session = context.RemoteObject;
                fileSize = context.FileSizeKb;
                itemName = context.SourcePath;
                filePath = context.RelativePath;
                fileItem = session as FileItem;
                parentSet = fileItem.GetList();
                // When file import is not allowed, EvalLimitReached is set from EvalRestrictor,
                // the item is logged and the method returns with no record and no progress report.
                if (!CanImportFiles)
                {
                    EvalLimitReached = !Pelvera.Windows.Application.Usage.EvalRestrictor.CanAllowFileImport;
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bpt(), new object[] { itemName, itemId.ToString(), Resources.Messages.bpu() });
                    return;
                }
                // With the CreateNewFile option, an existing target is not overwritten. A free
                // name is searched for in the same folder instead.
                if (xv == App.Models.ImportOptions.ExistingFileSettingsOptions.CreateNewFile)
                {
                    string extension = string.Empty;
                    string newPath = string.Empty;
                    string fileName = string.Empty;
                    string folderPath = string.Empty;
                    // The relative path is split at its last Й separator into a folder part and a
                    // file name. A path without the separator makes Substring throw, and the catch
                    // then writes a failure record.
                    fileName = filePath.Substring(filePath.LastIndexOf(Resources.Messages.Й()) + 1);
                    folderPath = filePath.Substring(0, filePath.LastIndexOf(Resources.Messages.Й()));
                    if (fileItem.ObjectExists())
                    {
                        string baseName = fileName;
                        int counter = 0;
                        // The extension starts at the last dot. For example, "report.v2.docx"
                        // gives extension ".docx" and base "report.v2".
                        if (fileName.IndexOf('.') >= 0)
                        {
                            extension = fileName.Substring(fileName.LastIndexOf('.'));
                            fileName = fileName.Substring(0, fileName.LastIndexOf('.'));
                            baseName = fileName;
                        }
                        do
                        {
                            fileName = baseName;
                            counter++;
                            // When SourceFolder or SourceFileName contains the bfi token, the
                            // token is replaced by the counter on each pass and the base name
                            // stays fixed. Otherwise baseName takes the formatted result, so each
                            // pass wraps the previous name again. The loop ends at the first name
                            // for which r0cFN returns an item that does not exist.
                            if (SourceFolder.Contains(Resources.Messages.bfi()) || SourceFileName.Contains(Resources.Messages.bfi()))
                            {
                                fileName = string.Format(Resources.Messages.bpv(), SourceFolder.Replace(Resources.Messages.bfi(), counter.ToString()), fileName, SourceFileName.Replace(Resources.Messages.bfi(), counter.ToString()));
                            }
                            else
                            {
                                fileName = string.Format(Resources.Messages.bpv(), SourceFolder, fileName, SourceFileName);
                                baseName = fileName;
                            }
                            fileName = fileName.Trim() + extension;
                            newPath = folderPath + Resources.Messages.Й() + fileName;
                            fileItem = parentSet.r0cFN(fileName, newPath);
                        } while (fileItem.ObjectExists());
                    }
                }
                // The context is pointed at the chosen item, which may be renamed, so that
                // check-in and import use the new name.
                context.RemoteObject = fileItem;
                outcome = ProcessCheckIn(context); 
                if (outcome.SUCCESS)
                {
                    if (!IsTaskValidationRun)
                    {
                        // ProcessImportItem2 returns a new outcome, and that outcome, not the
                        // check-in one, is passed to ProcessExportItem.
                        outcome = ProcessImportItem2(outcome);
                        ProcessExportItem(outcome);
                    }
                    else
                    {
                        // A validation run only writes the check-in record and counts the file
                        // with its size in KB.
                        WriteMainEntry(outcome.Tracker);
                        RecordItemWithSize(itemId, parentSet.GetFullUrl(),e.FileSizeKb); 
                    }
                }
            }
            catch (Exception ex) {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bpt(), ex.Message);
                // Any failure produces a record with Result -10. Its status depends on whether
                // this is a validation run, and the file is counted with the size taken from the
                // context.
                record = new ActivityRecord();
                record.dmo = DateTime.Now;
                record.SourcePath = e.SourcePath;
                record.DestinationPath= e.DestinationPath;
                record.Result = -10;
                if(IsTaskValidationRun)
                {
                    record.Status = Resources.Messages.bfq();
                }
                else
                {
                    record.Status = Resources.Messages.bpw();
                }
                record.Remarks = ex.Message;
                WriteMainEntry(record);
                RecordFileWithSize(itemId, parentSet.GetFullUrl(),fileSize);
            }
            // Validation runs report the item index with bpx. Imports report 0 with bpy.
            if(IsTaskValidationRun)
            {
                ReportProgress(Resources.Messages.bpx(), context.EntryIndex, Pelvera.Dockit.Importing.ProcessManagement.UIUpdateState.Migration);

            }
            else
            {
                ReportProgress(Resources.Messages.bpy(), 0, Pelvera.Dockit.Importing.ProcessManagement.UIUpdateState.Migration);
            }
            if (fileItem != null)
            {
                fileItem.Dispose();
                fileItem = null;
            }
            if (parentSet != null)
            {
                parentSet.Dispose();
                parentSet = null;
            }
        }
     
        /// <summary>
        /// Resolves the request's destination inside ResultStream and loads its record fields. An
        /// existing file at that path goes to ImportFolderItems as the item. Otherwise a folder is
        /// obtained through Ifpm9 and passed on. Both are disposed in finally, so ImportFolderItems
        /// must not keep them.
        /// </summary>
        void ImportFolder(FolderImportRequest e) {
            string quoteValue = string.Empty;
              string folderPath = string.Empty;
              string relativePath = string.Empty;
              FileItem existingItem = null;
              DocumentSource folderSource = null;
              FieldSet resultSet = null;
              FolderImportRequest request = null;
              Dictionary<string, object> properties = null;
            try {
                request = e;
                quoteValue = request.NewName;
                resultSet = ResultStream;
                folderPath = request.DestinationPath;
                relativePath = GetRelativeFolderPath(resultSet,folderPath);
                properties = FindRecordFields(folderPath,folderPath,request.EntryIndex,true);
                existingItem = resultSet.GetFile(relativePath);
                if (!existingItem.ObjectExists()) {
                    try {
                        folderSource = resultSet.Ifpm9(relativePath);
                        // When the destination resolves to the list's root folder (compared
                        // case-insensitively) and the option is UpdateTopFolderOnly, the item is
                        // rejected. It is written with Result -200, the library is marked as a
                        // failed location, a scan is recorded, and the method returns before
                        // ImportFolderItems runs.
                        if (string.Equals(resultSet.GetRootFolder(), relativePath, StringComparison.InvariantCultureIgnoreCase) && request.dob == ImportTask.FolderOption.UpdateTopFolderOnly)
                        {
                            ActivityRecord record = new ActivityRecord();
                            record.dmo = DateTime.Now;
                            record.DestinationPath = request.DestinationPath;
                            record.EntryIndex = request.EntryIndex;
                            record.Remarks = "";
                            record.Result = -200;
                            record.Status = Resources.Messages.bpp();
                            if (IsTaskValidationRun)
                            {
                                record.Status = Resources.Messages.bpp();
                                record.Remarks = Resources.Messages.bpp(); 
                            }
                            else
                            {
                                record.Status = Resources.Messages.bpp();
                            }
                            UpdateTaskLibraryActivity(Pelvera.Dockit.Importing.ProcessManagement.TaskLibraryActivityType.LibraryFailedLocation, resultSet.GetFullUrl(), InputPath);
                            WriteMainEntry(record);
                            ScanFolderWithFilter(e.EntryIndex, resultSet.GetFullUrl(), "", folderSource.GetFullUrl(), "");
                            return;
                        }
                        ImportFolderItems(folderSource, request.EntryIndex, properties, quoteValue, request.dob);  
                    } 
                    catch (Exception createEx) {
                        // Failures while creating or importing the folder are logged with the
                        // folder path. No activity record is written here.
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bpq(), new object[] { folderPath, createEx.Message });
                    }
                }
                else {
                    try {
                       ImportFolderItems(existingItem, request.EntryIndex, properties, quoteValue,request.dob);
                    }
                    catch (Exception existingEx) {
                        Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bpr(), new object[] { folderPath, existingEx.Message });
                    }
                }
            }
            catch (Exception ex) {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bps(), ex.Message);
            }
            finally {
                if (existingItem != null)
                {
                    existingItem.Dispose();
                    existingItem = null;
                }
                if (folderSource != null)
                {
                    folderSource.Dispose();
                    folderSource = null;
                }
            }
              
        }
     
        /// <summary>
        /// Checks in one file or folder and imports it, then sets Result. It always returns true
        /// and does nothing when CanImportFiles is false. ImportFolder disposes the session it
        /// passes in, so nothing is disposed here.
        /// </summary>
        bool ImportFolderItems(ImportSession session, int itemId, Dictionary<string,object> fields, string quoteValue, ImportTask.FolderOption option) {
            FileItem fileItem = null;
            DocumentSource folderSource = null;
            Dictionary<string,object> properties = null;
            try {
                properties = fields;
                if (CanImportFiles) {
                    ImportContext context = new ImportContext();
                    context.EntryIndex = itemId;
                    context.RemoteObject = session;
                    context.Values = properties;
                    context.DoNotImportWithErrors = _isDonotImportWithError;
                    ImportOutcome outcome = ProcessCheckIn(context);
                    // Dispatch compares exact runtime types. An object of a class derived from
                    // FileItem or DocumentSource matches neither branch and only gets the check-in
                    // and the Result update.
                    if (typeof(FileItem).Equals(session.GetType())) {
                        fileItem = session as FileItem;
                        // The file branch needs both a successful check-in and IndexFile. A
                        // validation run writes the tracker and counts size 0. Otherwise
                        // ApplyQuotedValue may replace fileItem by ref, and that item is stored in
                        // outcome.SPnr1 before import.
                        if (outcome.SUCCESS == true && IndexFile(fileItem,string.Empty, "", itemId)) {
                            if (IsTaskValidationRun) {
                                WriteMainEntry(outcome.Tracker);
                                RecordItemWithSize(itemId, fileItem.GetList().GetFullUrl(), 0);
                            }
                            else {
                                ApplyQuotedValue(ref fileItem,quoteValue);
                                outcome.SPnr1 = fileItem;
                                ProcessImportItem(outcome);
                            }
                        }
                    }
                    else if (typeof(DocumentSource).Equals(session.GetType())) {
                        folderSource = session as DocumentSource;
                        // The folder branch is imported only when the check-in succeeded and
                        // ProcessFolderEntry accepted the folder with bgg and outcome.dmz.
                        if (outcome.SUCCESS == true && ProcessFolderEntry(folderSource, Resources.Messages.bgg(), "", itemId,true,outcome.dmz,true)) {
                            if (IsTaskValidationRun) {
                                WriteMainEntry(outcome.Tracker);
                                RecordMissingItem(itemId, folderSource.GetList().GetFullUrl(), false);
                            }
                            else {
                                ProcessImportItem(outcome);
                            }
                        }
                        // Subfolders are queued whatever the check-in result was.
                        // UpdateAllFilesAndFolders queues both an upload and a download,
                        // UpdateAllSubFoldersOnly queues only the download, and any other option
                        // queues nothing.
                        if (option == ImportTask.FolderOption.UpdateAllFilesAndFolders)
                        {
                            QueueFolderUpload(folderSource, itemId, properties, option);
                            QueueFolderDownload(folderSource, itemId, properties, option);
                        }
                        else if(option== ImportTask.FolderOption.UpdateAllSubFoldersOnly)
                        {
                            QueueFolderDownload(folderSource, itemId, properties, option); 
                        }
                    }
                    // The checks run in order, and the first match sets Result. For example, a
                    // soft cancel while the evaluation limit is also reached gives
                    // InCompleteByCancellation. Result is overwritten on each call, so it reflects
                    // the last item processed.
                    if (!IsRetryAllowed) {
                        Result = ExportResult.CouldntContinue;
                    }
                    else if (IsTaskSoftCancelSignaled) {
                        Result = ExportResult.InCompleteByCancellation;
                    }
                    else if (!Pelvera.Windows.Application.Usage.EvalRestrictor.CanAllowFileImport) {
                        Result = ExportResult.InCompleteByEvalLimit;
                    }
                    else {
                        Result = ExportResult.Complete;
                    }
                }
            }
            catch (Exception ex) {
                // Errors are only logged, and the method still returns true.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Messages.ben(), Resources.Messages.bpf(), ex.Message);
            }
            return true;
        }
     
    }
}
