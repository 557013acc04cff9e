/*
 * Works out, for one item queued for an import, copy, move, sync, metadata or check-in task, what
 * the task will do with it and whether it should go on. PrepareProcess reads the item's
 * destination object and builds its default and custom field values from the cached list details,
 * then validates them. It then walks the existing-file or existing-folder options to fill an
 * ActivityLogData entry with a status, result code, remarks and info. A validation run only
 * reports what would happen; a real run may also undo a checkout, check in or check out the
 * destination file. Rejected items are tracked and counted, and every item is returned as
 * DestinationItemDetails with a SUCCESS flag.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using Pelvera.DMS;
using static Pelvera.Dockit.Importing.Model.FileOptions;
using static Pelvera.Dockit.Importing.Model.FolderOptions;
using System.IO;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        #region TaskProcess Methods

        /// <summary>
        /// Prepare Thread
        /// </summary>
        private DestinationItemDetails PrepareProcess(ItemDetails item)
        {
            // All locals are declared before the try block because the finally block reads them:
            // output, isEntryFolder, index, size, listInfo, folderInfo and the field lists. It
            // reads them even when an exception stops the try block partway. Shared runner fields
            // are read and written here as well. _fileOption and _userCheckOutOption may be
            // overridden for incremental migration, and folder handling sets _isFolderOverWrite
            // and clears _isdocumentset and _isSubFolder, which later file items read. The order
            // in which items pass through this method therefore affects what is reported for them.
            bool isEntryFolder = false;
            int index = 0;
            double size = 0.0;
            string sourceName = string.Empty;
            string appVersion = ImportApplicationConstants.ConstantEmpty;
            string fileVersion = ImportApplicationConstants.ConstantEmpty;
            string errorMessage = string.Empty;
            string warningMsg = string.Empty;
            string folderPath = string.Empty;
            string validations = string.Empty;
            string sPath = string.Empty;
            string mandatoryFieldErrorMsg = string.Empty;
            // output holds the method's verdict. It starts true, and each branch that rejects or
            // skips the item sets it false. In the finally block a false value sends logData to
            // TrackProcess and increments an error or ignored counter. The value is also returned
            // to the caller as trackInfo.SUCCESS.
            bool output = true;
            bool isFolderExist = false;
            // Starts as true, the strict policy, and is then replaced by the item's own setting.
            // Under the strict policy any field error rejects the item. Under the other policy
            // only missing mandatory fields reject it, and invalid values go through with a
            // remark.
            bool doNotImportWithErrors = true;
            FileRemoteDAO sourceItemInfo = null;
            FolderRemoteDAO folderInfo = null;
            FolderRemoteDAO parentFolder = null;
            ListRemoteDAO listInfo = null;
            DocitFileInfo docIt = null;
            DocumentSetRemoteDAO contentInfo = null;
            ActivityLogData logData = null;
            ListDetailsCache itemDetails = null;
            ItemDetails itemToMigrate = null;
            Dictionary<string, object> propertyValue = null;
            Dictionary<ChoiceType, System.Collections.Specialized.StringCollection> choiceFields = null;
            // Both lists start empty rather than null, so the message builders and the ToArray
            // calls in the finally block always have a list to work on. This holds even when field
            // preparation never runs or throws.
            List<CustomFieldInformation> defaultFields = new List<CustomFieldInformation>();
            List<CustomFieldInformation> customFields = new List<CustomFieldInformation>();
            DestinationItemDetails trackInfo = null;
            
            try
            {
                ///Declare the variable for Activity log details
                logData = new ActivityLogData();
                // trackInfo is created first so that the finally block always has an object to
                // fill and return, whatever fails after this point.
                trackInfo = new DestinationItemDetails();
                itemToMigrate = item;
                index = itemToMigrate.EntryIndex;
                docIt = itemToMigrate.RemoteObject;
                parentFolder = itemToMigrate.ParentFolder;
                propertyValue = itemToMigrate.Values;
                sPath = itemToMigrate.SourcePath;
                // The per-item flag decides which of the two validation policies below applies to
                // this item; the task-wide options are taken from runner fields instead.
                doNotImportWithErrors = itemToMigrate.DoNotImportWithErrors;
                logData.IsEntry = itemToMigrate.IsEntry;

                // The exact runtime type chooses the path: a FileRemoteDAO goes through the file
                // branches and a FolderRemoteDAO through the folder ones. Because the test
                // compares types for equality, a subclass of either matches neither and listInfo
                // stays null. A null docIt makes GetType throw. In both cases the outer catch
                // records an unexpected error.
                if (typeof(FileRemoteDAO).Equals(docIt.GetType()))
                {
                    sourceItemInfo = docIt as FileRemoteDAO;
                    listInfo = sourceItemInfo.List;
                    // The version label becomes ConstantEmpty in two cases: when it is null and
                    // when its text equals EmptyVersionLabel. Any other label is kept as its
                    // string and is later stored in logData.FileVersion.
                    fileVersion = (sourceItemInfo.VersionLabel != null) ? (sourceItemInfo.VersionLabel.ToString() == ImportApplicationConstants.EmptyVersionLabel ? ImportApplicationConstants.ConstantEmpty : sourceItemInfo.VersionLabel.ToString()) : ImportApplicationConstants.ConstantEmpty;
                    folderPath = sourceItemInfo.Url;
                    // A parent folder supplied on the queued item takes precedence; the
                    // destination file's own ParentFolder is used only when none was given. The
                    // chosen folder is later passed to custom-field assignment and to the
                    // mandatory-field check.
                    if (parentFolder == null)
                    {
                        parentFolder = sourceItemInfo.ParentFolder;
                    }
                    sourceName = ImportApplicationConstants.SourceTypeFile;
                    size = itemToMigrate.Size;
                    // Size is recorded only for files. Folders keep 0.0, which is also the value
                    // passed to the file counters if the type test fails before this point.
                    trackInfo.SourceSize = size;
                    trackInfo.DocumentVersion = itemToMigrate.DocumentVersion;
                    // _isFileAlreadyExist is a runner field, so it holds the existence flag of the
                    // most recently prepared file and is overwritten by every file item.
                    _isFileAlreadyExist = sourceItemInfo.Exists;
                    // Incremental migration overrides the configured options on the shared runner
                    // fields, not just for this item. A list with versioning enabled gets
                    // CreateNewVersion and any other list gets Overwrite, and checked-out files
                    // are set to be checked in. Every later item in the run then reads these
                    // overridden values too.
                    if (_taskSettings.IncrementalMigrationDetails.PerformIncrementalMigration)
                    {
                        _fileOption = (sourceItemInfo.List.EnableVersioning) ? ExistingFileSettingsOptions.CreateNewVersion : ExistingFileSettingsOptions.Overwrite;
                        _userCheckOutOption = CheckedOutUserOptions.CheckIn;
                    }
                }
                else if (typeof(FolderRemoteDAO).Equals(docIt.GetType()))
                {
                    folderInfo = docIt as FolderRemoteDAO;
                    listInfo = folderInfo.List;
                    folderPath = folderInfo.Url;
                    if (parentFolder == null)
                    {
                        parentFolder = folderInfo.ParentFolder;
                    }
                    sourceName = ImportApplicationConstants.SourceTypeFolder;
                    // isEntryFolder marks the item as a folder for three uses: the folder-specific
                    // validation text, the skip rule for existing folders with errors, and the
                    // finally block, which counts folder errors separately from file errors.
                    isEntryFolder = true;
                    isFolderExist = folderInfo.Exists;
                }

                // validations is the suffix appended to the not-imported status text. It depends
                // only on the task type and, for file tasks, on whether the item is a folder. A
                // task type not listed here leaves it empty, so the status then ends right after
                // the not-imported phrase.
                switch (_taskType)
                {
                    case ImportApplicationConstants.TaskTypeCheckIn:
                    case ImportApplicationConstants.TaskTypeCheckInFolders:
                        validations = ImportApplicationConstants.CheckInValidations;
                        break;
                    case ImportApplicationConstants.TaskTypeFileImport:
                    case ImportApplicationConstants.TaskTypeFileCopy:
                    case ImportApplicationConstants.TaskTypeFileMove:
                    case ImportApplicationConstants.TaskTypeFileSync:
                        validations = (isEntryFolder) ? ValidationInfoConstants.FolderValidations : ValidationInfoConstants.FileValidations;
                        break;
                    case ImportApplicationConstants.TaskTypeMetadataImport:
                    case ImportApplicationConstants.TaskTypeMetadataUpdate:
                    case ImportApplicationConstants.TaskTypeMetadataCopy:
                    case ImportApplicationConstants.TaskTypeMetadataMove:
                        validations = ValidationInfoConstants.MetadataValidations;
                        break;
                }
                // The source path comes from the queued item and the destination path from the
                // destination object's Url. For an item that matches neither remote type,
                // DestinationPath stays empty.
                logData.SourcePath = sPath;
                logData.DestinationPath = folderPath;
                logData.EntryIndex = index;
                // The entry is stamped with local time when the item is prepared. appVersion is
                // never changed in this method, so Version is always ConstantEmpty here.
                logData.ActivtyDate = DateTime.Now;
                logData.Version = appVersion;
                logData.FileVersion = fileVersion;

                // List details are cached per list URL in _runnerListDetails. When the URL is not
                // a key, itemDetails stays null and the ChoiceFields read below throws. The outer
                // catch then records that as an unexpected error with result -4.
                if (_runnerListDetails.ContainsKey(listInfo.Url))
                {
                    itemDetails = _runnerListDetails[listInfo.Url];
                }

                // choiceFields keeps the reference that is read before UpdateChoiceFields runs
                // below. This captured reference is what the finally block hands over as
                // trackInfo.UpdateChoiceFields.
                choiceFields = itemDetails.ChoiceFields;
                // Both lists are recreated just before the inner try. If AssignDefaultFieldsValue
                // throws, both stay empty. If AssignCustomFieldsValue throws, defaultFields is
                // filled and customFields is empty.
                defaultFields = new List<CustomFieldInformation>();
                customFields = new List<CustomFieldInformation>();

                //Prepare Default Field Values
                try
                {
                    // The list is read by position: index 0 is taken just below as the document
                    // set, and index 7 later supplies the check-in comment. Both reads rely on the
                    // order in which AssignDefaultFieldsValue builds the list.
                    defaultFields = AssignDefaultFieldsValue(propertyValue, listInfo, docIt, itemDetails, sPath);
                    // A null value at index 0 means there is no document set. Any other value must
                    // be a DocumentSetRemoteDAO, and a different type makes the cast throw into
                    // the inner catch, which leaves customFields empty. contentInfo is also used
                    // later to recognise a document set when an existing folder would be
                    // overwritten.
                    contentInfo = (defaultFields[0].CustomFieldValue == null) ? null : (DocumentSetRemoteDAO)defaultFields[0].CustomFieldValue;
                    ///Prepare Custom Field Values 
                    customFields = AssignCustomFieldsValue(propertyValue, listInfo, docIt, parentFolder, contentInfo, itemDetails, sPath);
                    // The cached list details get back whatever UpdateChoiceFields returns for
                    // this item's custom fields. Because the cache is shared per list URL, later
                    // items of the same list read the result.
                    itemDetails.ChoiceFields = UpdateChoiceFields(customFields, itemDetails.ChoiceFields);
                    // The cache's unavailableColumns are joined with ColumnSeparator into a single
                    // remark; for example, two missing columns produce one remark naming both.
                    // Later branches that assign Remarks outright replace this text.
                    if (itemDetails.unavailableColumns.Count() > 0)
                    {
                        logData.Remarks = string.Format(ImportApplicationConstants.UnavailableColumnsMessage, string.Join(ImportApplicationConstants.ColumnSeparator, itemDetails.unavailableColumns));
                    }
                }
                catch (Exception ex)
                {
                    //Log Exception into Error Trap log           
                    Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstant.TraceLogEntryTitle, ImportConstants.InitializeTaskProcessException, ImportApplicationConstants.AssignFieldsValueFailed, sPath, ex.Message);
                }
                //Build the error message here
                errorMessage = SetErrorMessage(defaultFields, customFields);
                // A failure inside the inner try is only logged, so both messages are built from
                // whatever lists exist at this point. The branches below treat an empty string
                // from either builder as no problem of that kind. Like the ChoiceFields read
                // above, this line dereferences itemDetails.
                mandatoryFieldErrorMsg = SetMandatoryFieldErrorMessage(listInfo, docIt, parentFolder, itemDetails.UNMappedRequiredFields, contentInfo, customFields, itemDetails.TaxHTFields);

                // Two policies follow. When doNotImportWithErrors is set, any mandatory or
                // invalid-value message rejects the item. Otherwise only missing mandatory fields
                // reject it, and invalid values are recorded as a remark while the item goes
                // ahead. Both branches then repeat the same existence and overwrite decisions,
                // with small differences in remarks, result codes and output noted where they
                // occur.
                if (doNotImportWithErrors)
                {
                    //Check if there is errors occurred while validating the item if there is nothing do, if there is error Log the entry indicating the info
                    if (!string.IsNullOrEmpty(mandatoryFieldErrorMsg) || !string.IsNullOrEmpty(errorMessage))
                    {
                        // An existing folder with errors is marked as skipped rather than failed:
                        // result 20, or 8 with the status copied into the remark in a validation
                        // run. output is not set false in this branch, so the folder is returned
                        // with SUCCESS true and the finally block does not count it.
                        if (isEntryFolder && isFolderExist)
                        {
                            logData.Status = ImportConstants.FolderSkipped;
                            logData.Result = 20;
                            if (_isTaskValidationRun)
                            {
                                logData.Remarks = logData.Status;
                                logData.Result = 8;
                            }
                        }
                        else
                        {
                            //Log the error entry that is mandatory is missing
                            if (!string.IsNullOrEmpty(mandatoryFieldErrorMsg))
                            {
                                mandatoryFieldErrorMsg = AppendActionString(ImportApplicationConstants.MandatoryFieldsMissing, mandatoryFieldErrorMsg);
                            }
                            else if (!string.IsNullOrEmpty(errorMessage))
                            {
                                errorMessage = AppendActionString(ImportApplicationConstants.InvalidFieldValues, errorMessage);
                            }
                            // -1 is the result this method uses for field validation failures.
                            // Both policies set it for a rejected item that is not an existing
                            // folder.
                            logData.Result = -1;
                            //Build the log message here ...
                            if (string.IsNullOrEmpty(mandatoryFieldErrorMsg))
                            {
                                logData.Remarks = errorMessage;
                            }
                            else
                            {
                                logData.Remarks = mandatoryFieldErrorMsg;
                            }
                            if (_isTaskValidationRun)
                            {
                                // The status is built by concatenating StatusPrefix, the source
                                // type constant set earlier, the would-not-be-imported or
                                // not-imported phrase, and the validations suffix chosen by task
                                // type.
                                logData.Status = string.Concat(ImportApplicationConstants.StatusPrefix, sourceName, ImportApplicationConstants.WouldNotBeImported, validations);
                            }
                            else
                            {
                                logData.Status = string.Concat(ImportApplicationConstants.StatusPrefix, sourceName, ImportApplicationConstants.NotImported, validations);
                            }
                            logData.Info = ImportApplicationConstants.ConstantEmpty;
                            // Rejection here sends the entry through TrackProcess and, in the
                            // finally block, to IncrementFolderError for a folder or
                            // IncrementFileError for a file, since the result is -1 and not 20.
                            output = false;
                        }
                    }

                    else
                    {
                        // Warnings come only from the default fields and are placed in Info. Many
                        // later branches reset Info to ConstantEmpty, which drops them for those
                        // outcomes.
                        warningMsg = SetWarningMessage(defaultFields);

                        if (!string.IsNullOrEmpty(warningMsg))
                        {
                            logData.Info = warningMsg;
                        }
                        //NTFS not valid for import
                        if (typeof(FileRemoteDAO).Equals(docIt.GetType()))
                        {
                            // The permission note is added only when four conditions hold: this is
                            // a validation run, NTFS permissions are assigned from mapping, the
                            // site's product version cast to int is above 1, and
                            // _hasUserHavePermission is false. The note naming _userName is
                            // appended after any warning already in Info.
                            if (_isTaskValidationRun && _ntfsMappingOption == NTFSMappingOptions.AssignFromMapping && (int)sourceItemInfo.Site.Version.ProductVersion > 1 && !_hasUserHavePermission)
                            {
                                logData.Info = AppendActionString(logData.Info, string.Concat(ImportApplicationConstants.UserPermissionMessagePrefix, _userName, ImportApplicationConstants.UserPermissionMessageSuffix));
                            }
                            // Both check-in types are excluded here, as in the path used when
                            // errors are allowed.
                            if (_taskType != ImportApplicationConstants.TaskTypeCheckIn && _taskType != ImportApplicationConstants.TaskTypeCheckInFolders)
                            {
                                // A file that does not exist at the destination is always reported
                                // as a plain create with result 1. The existing-file option is
                                // consulted only when the file is already there.
                                if (!sourceItemInfo.Exists)
                                {
                                    logData.Result = 1;
                                    if (_isTaskValidationRun)
                                    {
                                        logData.Status = ImportConstants.NewFileWouldBeCreated;
                                    }
                                    else
                                    {
                                        logData.Status = ImportConstants.NewFileCreated;
                                    }
                                }
                                else
                                {
                                    // _fileOption chooses how an existing destination file is
                                    // treated; inside this switch sourceItemInfo.Exists is true.
                                    // Any option value not listed here leaves the status and
                                    // result as they were, with output true.
                                    switch (_fileOption)
                                    {
                                        // DontOverwrite skips the file with result 20. In a
                                        // validation run the result becomes 8, and if
                                        // _isFolderOverWrite is set and the item is a subfile, the
                                        // status changes to the new-file text. _isFolderOverWrite
                                        // is set by the folder Overwrite case of an earlier folder
                                        // item.
                                        case ExistingFileSettingsOptions.DontOverwrite:
                                            logData.Result = 20;
                                            logData.Status = ImportConstants.FileExistsSkipped;
                                            logData.Remarks = ImportConstants.ConstantEmpty;
                                            if (_isTaskValidationRun)
                                            {
                                                if (_isFolderOverWrite && _isSubfile)
                                                {
                                                    logData.Status = ImportConstants.NewFileWouldBeCreated;
                                                }
                                                logData.Remarks = logData.Status;
                                                logData.Result = 8;
                                            }
                                            logData.Info = ImportConstants.ConstantEmpty;
                                            output = false;
                                            break;
                                        // Overwrite never rejects the file. A validation run only
                                        // reports the outcome. A real run first undoes any
                                        // checkout on the destination file, and a failed undo adds
                                        // text to approveMsg instead of stopping the item.
                                        // logMessage is never filled in this case, so Remarks is
                                        // either approveMsg followed by the separator, or empty.
                                        case ExistingFileSettingsOptions.Overwrite:
                                            string approveMsg = ImportApplicationConstants.ConstantEmpty;
                                            string logMessage = ImportApplicationConstants.ConstantEmpty;
                                            if (_isTaskValidationRun)
                                            {
                                                if (_isFolderOverWrite && _isSubfile)
                                                {
                                                    logData.Result = 2;
                                                    logData.Status = ImportConstants.NewFileWouldBeCreated;
                                                    logData.Remarks = logData.Status;
                                                }
                                                else
                                                {
                                                    logData.Result = 2;
                                                    logData.Status = ImportConstants.WouldBeOverwriteExistingFile;
                                                    logData.Remarks = logData.Status;
                                                }
                                            }
                                            else
                                            {
                                                //older file id cehced out undo the zero kb document and upload teh file...
                                                if (sourceItemInfo.IsCheckedOut)
                                                {
                                                    // UndoCheckOut returns false on failure and writes
                                                    // its own text into approveMsg through the ref
                                                    // parameter. The format string then appends the
                                                    // CheckedOutBy value.
                                                    if (!UndoCheckOut(sourceItemInfo, ref approveMsg))
                                                    {
                                                        approveMsg += string.Format(ImportApplicationConstants.UndoCheckOutFailedMessage, sourceItemInfo.CheckedOutBy);
                                                    }
                                                }

                                                logData.Result = 2;
                                                logData.Status = ImportConstants.ExistingFileOverwritten;

                                                if (!string.IsNullOrEmpty(approveMsg))
                                                {
                                                    logData.Remarks = string.Concat(approveMsg, ImportConstants.MessageSeparator, logMessage);
                                                }
                                                else
                                                {
                                                    logData.Remarks = logMessage;
                                                }
                                                logData.Info = ImportApplicationConstants.ConstantEmpty;
                                            }
                                            break;
                                        // CreateNewFile goes ahead only when append or prepend
                                        // text is configured. This switch is reached only for
                                        // existing files, so the inner Exists test is false here
                                        // and the item passes on with output true and its status
                                        // and result unchanged. With no text configured, the file
                                        // is skipped with result 20.
                                        case ExistingFileSettingsOptions.CreateNewFile:
                                            if (!string.IsNullOrEmpty(_appendText) || !string.IsNullOrEmpty(_prepandText))
                                            {
                                                if (!sourceItemInfo.Exists)
                                                {
                                                    logData.Result = 1;
                                                    if (_isTaskValidationRun)
                                                    {
                                                        logData.Status = ImportConstants.NewFileWouldBeCreated;
                                                    }
                                                    else
                                                    {
                                                        logData.Status = ImportConstants.NewFileCreated;
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                logData.Result = 20;
                                                logData.Status = ImportConstants.FileExistsSkipped;
                                                logData.Remarks = ImportConstants.ConstantEmpty;
                                                if (_isTaskValidationRun)
                                                {
                                                    logData.Remarks = logData.Status;
                                                }
                                                logData.Info = ImportConstants.ConstantEmpty;
                                                output = false;
                                            }
                                            break;
                                        // CreateNewVersion requires major or minor versioning on
                                        // the destination list. Without either, the file is
                                        // skipped with the versioning-disabled status and result
                                        // 20.
                                        case ExistingFileSettingsOptions.CreateNewVersion:
                                            if (listInfo.EnableVersioning || listInfo.EnableMinorVersions)
                                            {
                                                // A file that is not checked out gets result 3, and
                                                // trackInfo.IsVersion is set and returned to the
                                                // caller. In a real run on a list that forces
                                                // checkout, on a site whose product version cast to
                                                // int is 2 or lower, the file is also checked out
                                                // here.
                                                if (!sourceItemInfo.IsCheckedOut)
                                                {
                                                    logData.Result = 3;
                                                    if (_isTaskValidationRun)
                                                    {
                                                        logData.Status = ImportConstants.NewVersionWouldBeCreated;
                                                    }
                                                    else
                                                    {
                                                        logData.Status = ImportConstants.NewVersionCreated;
                                                    }
                                                    if (!_isTaskValidationRun && listInfo.ForceCheckout && (int)listInfo.Site.Version.ProductVersion <= 2)
                                                    {
                                                        //Force checkout to earlier version...
                                                        CheckOut(sourceItemInfo);
                                                    }
                                                    trackInfo.IsVersion = true;
                                                }
                                                else
                                                {
                                                    // For a checked-out destination file,
                                                    // _userCheckOutOption decides. LeaveAsIs skips the
                                                    // file, Overwrite undoes the checkout, and CheckIn
                                                    // checks the file in with an import comment. Each
                                                    // remote action happens only in a real run.
                                                    switch (_userCheckOutOption)
                                                    {
                                                        case CheckedOutUserOptions.LeaveAsIs:
                                                            // In this strict branch a skipped checked-out file
                                                            // keeps result 20 even in a validation run, so the
                                                            // finally block counts it as ignored rather than as
                                                            // an error.
                                                            logData.Result = 20;
                                                            logData.Status = ImportConstants.CheckedOutFileSkipped;
                                                            logData.Remarks = ImportConstants.ConstantEmpty;

                                                            if (_isTaskValidationRun)
                                                            {
                                                                logData.Remarks = logData.Status;
                                                            }
                                                            logData.Info = ImportConstants.ConstantEmpty;
                                                            output = false;
                                                            break;
                                                        case CheckedOutUserOptions.Overwrite:
                                                            string logUndoCheckinMessage = ImportApplicationConstants.ConstantEmpty;
                                                            if (_isTaskValidationRun)
                                                            {
                                                                logData.Result = 2;
                                                                logData.Status = ImportConstants.CheckedOutFileWouldBeOverwritten;
                                                            }
                                                            else
                                                            {
                                                                // A failed undo rejects the file with result -5 and
                                                                // uses the text returned through the ref parameter
                                                                // as the remark. A successful undo reports the file
                                                                // as overwritten with result 2.
                                                                if (UndoCheckOut(sourceItemInfo, ref logUndoCheckinMessage))
                                                                {
                                                                    logData.Result = 2;
                                                                    logData.Status = ImportConstants.CheckedOutFileOverwritten;
                                                                }
                                                                else
                                                                {
                                                                    logData.Result = -5;
                                                                    logData.Status = ImportConstants.UndoCheckOutFailedFileOverwritten;
                                                                    logData.Remarks = logUndoCheckinMessage;
                                                                    logData.Info = ImportConstants.ConstantEmpty;
                                                                    output = false;
                                                                }
                                                            }
                                                            break;
                                                        case CheckedOutUserOptions.CheckIn:
                                                            if (_isTaskValidationRun)
                                                            {
                                                                // A validation run reports a new version without
                                                                // calling CheckIn, so it cannot reach the -4
                                                                // check-in failure.
                                                                logData.Result = 3;

                                                                logData.Status = ImportConstants.NewVersionWouldBeCreated;

                                                            }
                                                            else
                                                            {
                                                                //Check-in the content 
                                                                string logCheckinMessage = CheckIn(sourceItemInfo, GetImportComments(defaultFields[7].CustomFieldValue.ToString(), false));
                                                                // An empty string from CheckIn is treated as success
                                                                // and a non-empty one as the failure text. The
                                                                // comment passed to CheckIn comes from default field
                                                                // 7 through GetImportComments. A missing or null
                                                                // entry there throws into the outer catch.
                                                                if (!string.IsNullOrEmpty(logCheckinMessage))
                                                                {
                                                                    logData.Result = -4;
                                                                    logData.Status = ImportConstants.CheckInFailed;
                                                                    logData.Remarks = logCheckinMessage;
                                                                    logData.Info = ImportConstants.ConstantEmpty;
                                                                    output = false;
                                                                }
                                                                else
                                                                {
                                                                    logData.Result = 3;

                                                                    logData.Status = ImportConstants.NewVersionCreated;

                                                                }
                                                            }
                                                            break;
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                // Skips for disabled versioning keep result 20 in
                                                // both run types, and only the remark differs in a
                                                // validation run.
                                                logData.Result = 20;
                                                logData.Status = ImportConstants.VersioningDisabledSkipped;
                                                logData.Remarks = ImportConstants.ConstantEmpty;
                                                if (_isTaskValidationRun)
                                                {
                                                    logData.Remarks = logData.Status;
                                                }
                                                logData.Info = ImportConstants.ConstantEmpty;
                                                output = false;
                                            }
                                            break;
                                    }
                                }
                            }
                            else
                            {
                                // For file check-in tasks, a file that is not checked out is
                                // reported as moved with result 1. No remote action is taken for
                                // it here.
                                if (!sourceItemInfo.IsCheckedOut)
                                {
                                    if (_isTaskValidationRun)
                                    {
                                        logData.Status = ImportConstants.DocumentWouldBeMoved;
                                    }
                                    else
                                    {
                                        logData.Status = ImportConstants.DocumentMoved;
                                    }
                                    logData.Result = 1;
                                }
                                else
                                {
                                    switch (_userCheckOutOption)
                                    {
                                        case CheckedOutUserOptions.LeaveAsIs:
                                            // Result 20 sends the file to IncrementFileIgnored in
                                            // the finally block. The remark states that another
                                            // user holds the checkout, whatever the run type.
                                            logData.Result = 20;
                                            if (_isTaskValidationRun)
                                            {
                                                logData.Status = ImportConstants.CheckedOutFileWouldBeSkipped;
                                            }
                                            else
                                            {
                                                logData.Status = ImportConstants.Exists;
                                            }
                                            logData.Remarks = ImportConstants.FileCheckedOutByOtherUser;
                                            logData.Info = ImportConstants.ConstantEmpty;
                                            output = false;
                                            break;
                                        case CheckedOutUserOptions.Overwrite:
                                            string logMessage = ImportApplicationConstants.ConstantEmpty;
                                            // A validation run skips the undo, as in the import
                                            // path, so it does not change the checkout state.
                                            if (_isTaskValidationRun || UndoCheckOut(sourceItemInfo, ref logMessage))
                                            {
                                                logData.Result = 2;
                                                if (_isTaskValidationRun)
                                                {
                                                    logData.Status = ImportConstants.CheckedOutFileWouldBeOverwritten;
                                                }
                                                else
                                                {
                                                    logData.Status = ImportConstants.CheckedOutFileOverwritten;
                                                }
                                                output = true;
                                            }
                                            else
                                            {
                                                // This branch is reached only in a real run whose
                                                // undo failed; logMessage then holds the text that
                                                // UndoCheckOut wrote through the ref parameter.
                                                logData.Result = -5;
                                                logData.Status = ImportConstants.UndoCheckOutFailedFileOverwritten;
                                                logData.Remarks = logMessage;
                                                logData.Info = ImportConstants.ConstantEmpty;
                                                output = false;
                                            }
                                            break;
                                        case CheckedOutUserOptions.CheckIn:
                                            // Result is set to 3 before the attempt and is changed
                                            // to -4 only if CheckIn returns a message. A
                                            // validation run uses an empty message, so it always
                                            // reaches the moved status.
                                            logData.Result = 3;
                                            string logCheckinMessage = _isTaskValidationRun ? string.Empty : CheckIn(sourceItemInfo, GetImportComments(defaultFields[7].CustomFieldValue.ToString(), false));
                                            if (!string.IsNullOrEmpty(logCheckinMessage))
                                            {
                                                logData.Result = -4;
                                                logData.Status = ImportConstants.CheckInFailed;
                                                logData.Remarks = logCheckinMessage;
                                                logData.Info = ImportConstants.ConstantEmpty;
                                                output = false;
                                            }
                                            else
                                            {
                                                if (_isTaskValidationRun)
                                                {
                                                    logData.Status = ImportConstants.DocumentWouldBeMoved;
                                                }
                                                else
                                                {
                                                    logData.Status = ImportConstants.DocumentMoved;
                                                }
                                                output = true;
                                            }
                                            break;
                                    }
                                }
                            }
                        }
                        else
                        {
                            // The permission note uses the same four conditions as for files, but
                            // reads the product version from the folder's site.
                            if (_isTaskValidationRun && _ntfsMappingOption == NTFSMappingOptions.AssignFromMapping && (int)folderInfo.Site.Version.ProductVersion > 1 && !_hasUserHavePermission)

                            {
                                logData.Info = AppendActionString(logData.Info, string.Concat(ImportApplicationConstants.UserPermissionMessagePrefix, _userName, ImportApplicationConstants.UserPermissionMessageSuffix));
                            }
                            // For folders, both check-in types are handled here only; the import
                            // block below excludes them, so the status and result set here stay.
                            if (_taskType == ImportApplicationConstants.TaskTypeCheckIn || _taskType == ImportApplicationConstants.TaskTypeCheckInFolders)
                            {
                                // For check-in tasks, an existing folder is reported as moved with
                                // result 2. A missing folder cannot be checked in and is rejected
                                // with result -2.
                                if (folderInfo.Exists)
                                {
                                    if (_isTaskValidationRun)
                                    {
                                        logData.Status = ImportConstants.DocumentWouldBeMoved;
                                    }
                                    else
                                    {
                                        logData.Status = ImportConstants.DocumentMoved;
                                    }
                                    logData.Result = 2;
                                }
                                else
                                {
                                    if (_isTaskValidationRun)
                                    {
                                        logData.Status = ImportConstants.CheckInFileWouldFail;
                                    }
                                    else
                                    {
                                        logData.Status = ImportConstants.ErrorCheckInFile;
                                    }
                                    logData.Remarks = ImportConstants.NoCheckInVersion;
                                    logData.Info = ImportConstants.ConstantEmpty;
                                    logData.Result = -2;
                                    output = false;
                                }
                            }
                            //File Import/Move/Copy
                            //Check if the file already exists at the destination in destination folder location..

                            if (_taskType != ImportApplicationConstants.TaskTypeCheckIn && _taskType != ImportApplicationConstants.TaskTypeCheckInFolders)

                            {
                                // A folder that does not exist at the destination is created with
                                // result 1. Otherwise _folderOverwriteOption decides, and any
                                // value not listed leaves the item untouched with output true.
                                if (!folderInfo.Exists)
                                {
                                    logData.Result = 1;
                                    if (_isTaskValidationRun)
                                    {
                                        logData.Status = ImportConstants.FolderWouldBeCreated;
                                    }
                                    else
                                    {
                                        logData.Status = ImportConstants.StringFolderCreated;
                                    }

                                }
                                else
                                {
                                    switch (_folderOverwriteOption)
                                    {
                                        // DontOverwrite skips the folder with result 20, or 8 in a
                                        // validation run. In this strict branch output is set
                                        // false, so the finally block counts the folder through
                                        // IncrementFolderError.
                                        case ExistingFolderSettingsOption.DontOverwrite:

                                            logData.Result = 20;
                                            logData.Status = ImportConstants.FolderExistsSkipped;
                                            logData.Remarks = ImportConstants.ConstantEmpty;
                                            if (_isTaskValidationRun)
                                            {
                                                logData.Remarks = logData.Status;
                                                logData.Result = 8;
                                            }
                                            logData.Info = ImportConstants.ConstantEmpty;
                                            output = false;
                                            break;

                                        // Overwrite keeps the folder going, with output true. In a
                                        // validation run the status is refined in order:
                                        // overwritten by default, created when _isSubFolder is
                                        // set, and document set overwritten when _isdocumentset is
                                        // set, the item is not a subfolder and the content type id
                                        // starts with the document set id. A real run reports
                                        // result 20 with the already-exists status.
                                        case ExistingFolderSettingsOption.Overwrite:
                                            if (_isTaskValidationRun)
                                            {
                                                logData.Status = ImportConstants.FolderWouldBeOverwritten;
                                                if (_isSubFolder)
                                                {
                                                    logData.Status = ImportConstants.FolderWouldBeCreated;
                                                }
                                                if (_isdocumentset && !_isSubFolder && contentInfo != null && contentInfo.ContentTypeId.StartsWith(ImportConstants.DocumentSetContentTypeId))
                                                {
                                                    logData.Status = ImportConstants.DocumentSetWouldBeOverwritten;
                                                }
                                                logData.Result = 2;
                                                // _isSubFolder is cleared only in validation runs,
                                                // after it has shaped this folder's status.
                                                _isSubFolder = false;
                                            }
                                            else
                                            {
                                                logData.Result = 20;
                                                logData.Status = ImportConstants.FolderAlreadyExists;
                                            }
                                            // These runner fields carry over to later items. This
                                            // method never resets _isFolderOverWrite to false, so
                                            // subfiles checked afterwards in a validation run
                                            // report the new-file text. _isdocumentset is cleared
                                            // after every existing folder handled by this case.
                                            _isFolderOverWrite = true;
                                            _isdocumentset = false;
                                            break;
                                        // This switch runs only for existing folders, so the inner
                                        // Exists test is false. With append or prepend text
                                        // configured, the folder passes on with output true and
                                        // its status unchanged. Without such text, it is skipped
                                        // with result 20.
                                        case ExistingFolderSettingsOption.CreateNewFolder:
                                            if (!string.IsNullOrEmpty(this._folderAppendText) || !string.IsNullOrEmpty(this._folderPrependText))
                                            {
                                                if (!folderInfo.Exists)
                                                {
                                                    logData.Result = 1;
                                                    if (_isTaskValidationRun)
                                                    {
                                                        logData.Status = ImportConstants.FolderWouldBeCreated;
                                                    }
                                                    else
                                                    {
                                                        logData.Status = ImportConstants.StringFolderCreated;
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                logData.Result = 20;
                                                logData.Status = ImportConstants.FolderExistsSkipped;
                                                logData.Remarks = ImportConstants.ConstantEmpty;
                                                if (_isTaskValidationRun)
                                                {
                                                    logData.Remarks = logData.Status;
                                                }
                                                logData.Info = ImportConstants.ConstantEmpty;
                                                output = false;
                                            }
                                            break;
                                    }
                                }
                            }

                        }
                    }
                }
                else
                {

                    // In this branch only missing mandatory fields reject the item. An existing
                    // folder is marked as skipped (20, or 8 in a validation run), and anything
                    // else gets result -1 with the prefixed mandatory message. Unlike the strict
                    // branch, output is set false in both cases.
                    if (!string.IsNullOrEmpty(mandatoryFieldErrorMsg))
                    {
                        if (isEntryFolder && isFolderExist)
                        {
                            logData.Status = ImportConstants.FolderSkipped;
                            logData.Result = 20;
                            if (_isTaskValidationRun)
                            {
                                logData.Remarks = logData.Status;
                                logData.Result = 8;
                            }
                        }
                        else
                        {
                            //Log thge error entry that is mandatory is missing
                            logData.Remarks = AppendActionString(ImportApplicationConstants.MandatoryFieldsMissing, mandatoryFieldErrorMsg);
                            logData.Result = -1;

                            if (_isTaskValidationRun)
                            {
                                logData.Status = string.Concat(ImportApplicationConstants.StatusPrefix, sourceName, ImportApplicationConstants.WouldNotBeImported, validations);

                            }
                            else
                            {
                                logData.Status = string.Concat(ImportApplicationConstants.StatusPrefix, sourceName, ImportApplicationConstants.NotImported, validations);

                            }
                        }
                        logData.Info = ImportApplicationConstants.ConstantEmpty;
                        output = false;
                    }
                    else
                    {
                        //mandatory field is not empty but there are no other validaions applied... so continue with the value... 
                        //Build the log message here ...
                        if (!string.IsNullOrEmpty(errorMessage))
                        {
                            // Invalid values do not stop the item here. _overallErrors is
                            // incremented once per item that has them, and the prefixed message
                            // becomes the remark. Later cases may replace this remark or, for a
                            // real overwrite, append to it.
                            _overallErrors++;
                            logData.Remarks = AppendActionString(ImportApplicationConstants.InvalidFieldValues, errorMessage);
                        }

                        // Warnings are computed after the invalid-value remark and go into Info,
                        // so the two messages are kept in separate fields.
                        warningMsg = SetWarningMessage(defaultFields);

                        if (!string.IsNullOrEmpty(warningMsg))
                        {
                            logData.Info = warningMsg;
                        }
                        //NTFS not valid for import
                        if (typeof(FileRemoteDAO).Equals(docIt.GetType()))
                        {
                            // The same four-condition permission note as in the strict branch,
                            // appended to Info after any warning.
                            if (_isTaskValidationRun && _ntfsMappingOption == NTFSMappingOptions.AssignFromMapping && (int)sourceItemInfo.Site.Version.ProductVersion > 1 && !_hasUserHavePermission)
                            {
                                logData.Info = AppendActionString(logData.Info, string.Concat(ImportApplicationConstants.UserPermissionMessagePrefix, _userName, ImportApplicationConstants.UserPermissionMessageSuffix));
                            }
                            if (_taskType != ImportApplicationConstants.TaskTypeCheckIn && _taskType != ImportApplicationConstants.TaskTypeCheckInFolders)
                            {
                                // As in the strict branch, a file missing at the destination is a
                                // plain create with result 1.
                                if (!sourceItemInfo.Exists)
                                {
                                    logData.Result = 1;
                                    if (_isTaskValidationRun)

                                    {
                                        logData.Status = ImportConstants.NewFileWouldBeCreated;
                                    }
                                    else
                                    {
                                        logData.Status = ImportConstants.NewFileCreated;
                                    }

                                }
                                else
                                {
                                    switch (_fileOption)
                                    {
                                        case ExistingFileSettingsOptions.DontOverwrite:
                                            logData.Result = 20;

                                            logData.Status = ImportConstants.FileExistsSkipped;
                                            logData.Remarks = ImportConstants.ConstantEmpty;
                                            // A validation-run skip becomes result 8, and a
                                            // subfile under an earlier overwritten folder reports
                                            // the new-file text, as in the strict branch.
                                            if (_isTaskValidationRun)
                                            {
                                                if (_isFolderOverWrite && _isSubfile)

                                                {
                                                    logData.Status = ImportConstants.NewFileWouldBeCreated;
                                                }
                                                logData.Remarks = logData.Status;
                                                logData.Result = 8;
                                            }

                                            logData.Info = ImportConstants.ConstantEmpty;
                                            output = false;
                                            break;
                                        case ExistingFileSettingsOptions.Overwrite:
                                            string approveMsg = ImportApplicationConstants.ConstantEmpty;
                                            string logMessage = ImportApplicationConstants.ConstantEmpty;
                                            // Here the validation-run outcomes leave the switch
                                            // early through break, so the undo step below runs
                                            // only in a real run.
                                            if (_isTaskValidationRun)
                                            {
                                                if (_isFolderOverWrite && _isSubfile)
                                                {
                                                    logData.Result = 2;
                                                    logData.Status = ImportConstants.NewFileWouldBeCreated;
                                                    logData.Remarks = logData.Status;
                                                    break;
                                                }
                                                else
                                                {
                                                    logData.Result = 2;

                                                    logData.Status = ImportConstants.WouldBeOverwriteExistingFile;

                                                    logData.Remarks = logData.Status;
                                                    break;
                                                }
                                            }
                                            //older file id cehced out undo the zero kb document and upload teh file...
                                            if (sourceItemInfo.IsCheckedOut)
                                            {
                                                if (!UndoCheckOut(sourceItemInfo, ref approveMsg))
                                                {
                                                    approveMsg += string.Format(ImportApplicationConstants.UndoCheckOutFailedMessage, sourceItemInfo.CheckedOutBy);
                                                }
                                            }

                                            logData.Result = 2;
                                            logData.Status = ImportConstants.ExistingFileOverwritten;

                                            // Unlike the strict branch, a real overwrite without
                                            // an undo message keeps the earlier invalid-value
                                            // remark by appending it to the empty logMessage.
                                            if (!string.IsNullOrEmpty(approveMsg))
                                            {
                                                logData.Remarks = string.Concat(approveMsg, ImportConstants.MessageSeparator, logMessage);
                                            }
                                            else
                                            {
                                                logData.Remarks = AppendActionString(logMessage, logData.Remarks);
                                            }
                                            logData.Info = ImportConstants.ConstantEmpty;
                                            break;
                                        // CreateNewFile behaves as in the strict branch, except
                                        // that a skip in a validation run also changes the result
                                        // to 8.
                                        case ExistingFileSettingsOptions.CreateNewFile:
                                            if (!string.IsNullOrEmpty(_appendText) || !string.IsNullOrEmpty(_prepandText))
                                            {
                                                if (!sourceItemInfo.Exists)
                                                {
                                                    logData.Result = 1;
                                                    if (_isTaskValidationRun)
                                                    {
                                                        logData.Status = ImportConstants.NewFileWouldBeCreated;
                                                    }
                                                    else
                                                    {
                                                        logData.Status = ImportConstants.NewFileCreated;
                                                    }
                                                }

                                            }
                                            else
                                            {
                                                logData.Result = 20;

                                                logData.Status = ImportConstants.FileExistsSkipped;
                                                logData.Remarks = ImportConstants.ConstantEmpty;
                                                if (_isTaskValidationRun)
                                                {
                                                    logData.Remarks = logData.Status;
                                                    logData.Result = 8;
                                                }
                                                logData.Info = ImportConstants.ConstantEmpty;
                                                output = false;
                                            }
                                            break;
                                        case ExistingFileSettingsOptions.CreateNewVersion:
                                            if (listInfo.EnableVersioning || listInfo.EnableMinorVersions)
                                            {
                                                if (!sourceItemInfo.IsCheckedOut)
                                                {
                                                    // The new-version result and status are set only
                                                    // when _taskSettings.TaskType is not the check-in
                                                    // type. IsVersion and the forced checkout below do
                                                    // not depend on that test.
                                                    if (_taskSettings.TaskType != ImportApplicationConstants.TaskTypeCheckIn)
                                                    {
                                                        logData.Result = 3;

                                                        if (_isTaskValidationRun)
                                                        {
                                                            logData.Status = ImportConstants.NewVersionWouldBeCreated;

                                                        }
                                                        else
                                                        {
                                                            logData.Status = ImportConstants.NewVersionCreated;

                                                        }
                                                    }
                                                    trackInfo.IsVersion = true;
                                                    // The forced checkout has the same conditions as in
                                                    // the strict branch: a real run, a list that forces
                                                    // checkout, and a site product version cast to int
                                                    // of 2 or lower.
                                                    if (!_isTaskValidationRun && listInfo.ForceCheckout && (int)listInfo.Site.Version.ProductVersion <= 2)
                                                    {
                                                        CheckOut(sourceItemInfo);
                                                    }
                                                }
                                                else
                                                {
                                                    switch (_userCheckOutOption)
                                                    {
                                                        // Unlike the strict branch, a validation run here
                                                        // changes the skip result to 8, so the finally block
                                                        // counts the file as an error rather than as
                                                        // ignored.
                                                        case CheckedOutUserOptions.LeaveAsIs:
                                                            logData.Result = 20;
                                                            logData.Status = ImportConstants.CheckedOutFileSkipped;
                                                            logData.Remarks = ImportConstants.ConstantEmpty;
                                                            if (_isTaskValidationRun)
                                                            {
                                                                logData.Remarks = logData.Status;
                                                                logData.Result = 8;
                                                            }
                                                            logData.Info = ImportConstants.ConstantEmpty;
                                                            output = false;
                                                            break;
                                                        case CheckedOutUserOptions.Overwrite:
                                                            string logUndoCheckinMessage = ImportApplicationConstants.ConstantEmpty;
                                                            // The validation run leaves the switch right after
                                                            // reporting, so UndoCheckOut below is called only in
                                                            // a real run.
                                                            if (_isTaskValidationRun)
                                                            {
                                                                logData.Result = 2;
                                                                logData.Status = ImportConstants.CheckedOutFileWouldBeOverwritten;
                                                                break;
                                                            }

                                                            if (UndoCheckOut(sourceItemInfo, ref logUndoCheckinMessage))
                                                            {
                                                                logData.Result = 2;
                                                                logData.Status = ImportConstants.CheckedOutFileOverwritten;
                                                            }
                                                            else
                                                            {
                                                                logData.Result = -5;
                                                                logData.Status = ImportConstants.UndoCheckOutFailedFileOverwritten;
                                                                logData.Remarks = logUndoCheckinMessage;
                                                                logData.Info = ImportConstants.ConstantEmpty;
                                                                output = false;
                                                            }
                                                            break;
                                                        case CheckedOutUserOptions.CheckIn:
                                                            // The validation run again breaks out before
                                                            // CheckIn, so it always reports a new version with
                                                            // result 3.
                                                            if (_isTaskValidationRun)
                                                            {
                                                                logData.Result = 3;
                                                                logData.Status = ImportConstants.NewVersionWouldBeCreated;
                                                                break;
                                                            }
                                                            //Check-in the content 
                                                            string logCheckinMessage = CheckIn(sourceItemInfo, GetImportComments(defaultFields[7].CustomFieldValue.ToString(), false));
                                                            if (!string.IsNullOrEmpty(logCheckinMessage))
                                                            {
                                                                logData.Result = -4;
                                                                logData.Status = ImportConstants.CheckInFailed;
                                                                logData.Remarks = logCheckinMessage;
                                                                logData.Info = ImportConstants.ConstantEmpty;
                                                                output = false;
                                                            }
                                                            else
                                                            {
                                                                logData.Result = 3;
                                                                logData.Status = ImportConstants.NewVersionCreated;
                                                            }
                                                            break;
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                logData.Result = 20;
                                                logData.Status = ImportConstants.VersioningDisabledSkipped;
                                                logData.Remarks = ImportConstants.ConstantEmpty;
                                                if (_isTaskValidationRun)
                                                {
                                                    logData.Remarks = logData.Status;
                                                }
                                                logData.Info = ImportConstants.ConstantEmpty;
                                                output = false;
                                            }
                                            break;
                                    }
                                }
                            }
                            else
                            {
                                // For file check-in tasks, a file that is not checked out is
                                // reported as moved with result 1. A validation run also copies
                                // the status into the remark.
                                if (!sourceItemInfo.IsCheckedOut)
                                {
                                    if (_isTaskValidationRun)
                                    {
                                        logData.Status = ImportConstants.DocumentWouldBeMoved;
                                    }
                                    else
                                    {
                                        logData.Status = ImportConstants.DocumentMoved;
                                    }
                                    if (_isTaskValidationRun)
                                    {
                                        logData.Remarks = logData.Status;
                                    }
                                    logData.Result = 1;
                                }
                                else
                                {

                                    switch (_userCheckOutOption)
                                    {
                                        // LeaveAsIs skips the file with result 20. Its
                                        // validation-run status uses the would-be-left text, where
                                        // the strict branch uses the would-be-skipped text.
                                        case CheckedOutUserOptions.LeaveAsIs:
                                            logData.Result = 20;
                                            if (_isTaskValidationRun)
                                            {
                                                logData.Status = ImportConstants.CheckedOutFileWouldBeLeft;
                                            }
                                            else
                                            {
                                                logData.Status = ImportConstants.Exists;
                                            }
                                            logData.Remarks = ImportConstants.FileCheckedOutByOtherUser;
                                            logData.Info = ImportConstants.ConstantEmpty;
                                            output = false;
                                            break;
                                        case CheckedOutUserOptions.Overwrite:
                                            string logMessage = ImportApplicationConstants.ConstantEmpty;
                                            // A validation run short-circuits past UndoCheckOut
                                            // and reports a would-be overwrite with result 2. A
                                            // failed undo in a real run ends with result -5.
                                            if (_isTaskValidationRun || UndoCheckOut(sourceItemInfo, ref logMessage))
                                            {
                                                logData.Result = 2;
                                                if (_isTaskValidationRun)
                                                {
                                                    logData.Status = ImportConstants.CheckedOutFileWouldBeOverwritten;
                                                }
                                                else
                                                {
                                                    logData.Status = ImportConstants.CheckedOutFileOverwritten;
                                                }
                                                if (_isTaskValidationRun)
                                                {
                                                    logData.Remarks = logData.Status;
                                                }
                                                output = true;
                                            }
                                            else
                                            {
                                                logData.Result = -5;
                                                logData.Status = ImportConstants.UndoCheckOutFailedFileOverwritten;
                                                logData.Remarks = logMessage;
                                                logData.Info = ImportConstants.ConstantEmpty;
                                                output = false;
                                            }
                                            break;
                                        case CheckedOutUserOptions.CheckIn:
                                            // As in the strict branch, result 3 is replaced by -4
                                            // only when a real-run CheckIn returns text, and a
                                            // validation run always reaches the moved status.
                                            logData.Result = 3;
                                            string logCheckinMessage = _isTaskValidationRun ? string.Empty : CheckIn(sourceItemInfo, GetImportComments(defaultFields[7].CustomFieldValue.ToString(), false));
                                            if (!string.IsNullOrEmpty(logCheckinMessage))
                                            {
                                                logData.Result = -4;
                                                logData.Status = ImportConstants.CheckInFailed;
                                                logData.Remarks = logCheckinMessage;
                                                logData.Info = ImportConstants.ConstantEmpty;
                                                output = false;

                                            }
                                            else
                                            {
                                                if (_isTaskValidationRun)
                                                {
                                                    logData.Status = ImportConstants.DocumentWouldBeMoved;
                                                }
                                                else
                                                {
                                                    logData.Status = ImportConstants.DocumentMoved;
                                                }
                                                if (_isTaskValidationRun)
                                                {
                                                    logData.Remarks = logData.Status;
                                                }
                                                output = true;
                                            }
                                            break;
                                    }
                                }
                            }

                        }
                        else
                        {
                            // The folder permission note follows the same conditions as for files.
                            if (_isTaskValidationRun && _ntfsMappingOption == NTFSMappingOptions.AssignFromMapping && (int)folderInfo.Site.Version.ProductVersion > 1 && !_hasUserHavePermission)
                            {
                                logData.Info = AppendActionString(logData.Info, string.Concat(ImportApplicationConstants.UserPermissionMessagePrefix, _userName, ImportApplicationConstants.UserPermissionMessageSuffix));

                            }
                            if (_taskType == ImportApplicationConstants.TaskTypeCheckIn || _taskType == ImportApplicationConstants.TaskTypeCheckInFolders)
                            {
                                if (folderInfo.Exists)
                                {
                                    if (_isTaskValidationRun)
                                    {
                                        logData.Status = ImportConstants.DocumentWouldBeMoved;
                                        logData.Remarks = logData.Status;
                                    }
                                    else
                                    {
                                        logData.Status = ImportConstants.DocumentMoved;
                                    }
                                    logData.Result = 2;
                                }
                                else
                                {
                                    // A missing folder in a check-in task is rejected with result
                                    // -2. The validation-run status and the remark constant differ
                                    // from those in the strict branch.
                                    if (_isTaskValidationRun)
                                    {
                                        logData.Status = ImportConstants.ErrorCheckInFileOnWouldBeExecution;
                                    }
                                    else
                                    {
                                        logData.Status = ImportConstants.ErrorCheckInFile;
                                    }
                                    logData.Result = -2;
                                    logData.Remarks = ImportConstants.NoCheckInVersionAvailable;
                                    logData.Info = ImportConstants.ConstantEmpty;
                                    output = false;
                                }
                            }
                            //File Import/Move/Copy
                            //Check if the file already exists at the destination in destination folder location..
                            if (_taskType != ImportApplicationConstants.TaskTypeCheckIn && _taskType != ImportApplicationConstants.TaskTypeCheckInFolders)
                            {
                                // As in the strict branch, a folder missing at the destination is
                                // created with result 1.
                                if (!folderInfo.Exists)
                                {
                                    logData.Result = 1;

                                    if (_isTaskValidationRun)
                                    {
                                        logData.Status = ImportConstants.FolderWouldBeCreated;
                                    }
                                    else
                                    {
                                        logData.Status = ImportConstants.StringFolderCreated;
                                    }

                                }
                                else
                                {
                                    switch (_folderOverwriteOption)
                                    {
                                        case ExistingFolderSettingsOption.DontOverwrite:

                                            // In this branch DontOverwrite does not set output
                                            // false. The existing folder is reported as skipped
                                            // but is still returned with SUCCESS true and is not
                                            // counted in the finally block.
                                            logData.Result = 20;

                                            logData.Status = ImportConstants.FolderExistsSkipped;
                                            logData.Remarks = ImportConstants.ConstantEmpty;
                                            if (_isTaskValidationRun)
                                            {
                                                logData.Remarks = logData.Status;
                                                logData.Result = 8;
                                            }
                                            logData.Info = ImportConstants.ConstantEmpty;
                                            break;

                                        case ExistingFolderSettingsOption.Overwrite:

                                            if (_isTaskValidationRun)
                                            {
                                                logData.Status = ImportConstants.FolderWouldBeOverwritten;
                                                if (_isSubFolder)
                                                {
                                                    logData.Status = ImportConstants.FolderWouldBeCreated;
                                                }
                                                if (_isdocumentset && !_isSubFolder && contentInfo != null && contentInfo.ContentTypeId.StartsWith(ImportConstants.DocumentSetContentTypeId))
                                                {
                                                    logData.Status = ImportConstants.DocumentSetWouldBeOverwritten;
                                                }
                                                logData.Result = 2;
                                                _isSubFolder = false;
                                            }
                                            else
                                            {
                                                logData.Result = 20;
                                                logData.Status = ImportConstants.FolderAlreadyExists;
                                            }
                                            // The remark is cleared for both run types, which
                                            // drops any invalid-value remark set earlier for this
                                            // folder.
                                            logData.Remarks = ImportConstants.ConstantEmpty;
                                            _isFolderOverWrite = true;
                                            _isdocumentset = false;
                                            break;
                                        // CreateNewFolder matches the strict branch: with affix
                                        // text the existing folder passes on unchanged, and
                                        // without it the folder is skipped and output becomes
                                        // false.
                                        case ExistingFolderSettingsOption.CreateNewFolder:
                                            if (!string.IsNullOrEmpty(this._folderAppendText) || !string.IsNullOrEmpty(this._folderPrependText))
                                            {
                                                if (!folderInfo.Exists)
                                                {
                                                    logData.Result = 1;
                                                    if (_isTaskValidationRun)
                                                    {
                                                        logData.Status = ImportConstants.FolderWouldBeCreated;
                                                    }

                                                    else
                                                    {
                                                        logData.Status = ImportConstants.StringFolderCreated;

                                                    }
                                                }
                                            }
                                            else
                                            {
                                                logData.Result = 20;
                                                logData.Status = ImportConstants.FolderExistsSkipped;
                                                logData.Remarks = ImportConstants.ConstantEmpty;
                                                if (_isTaskValidationRun)
                                                {
                                                    logData.Remarks = logData.Status;
                                                }
                                                logData.Info = ImportConstants.ConstantEmpty;
                                                output = false;
                                            }
                                            break;
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                //Log Exception into Error Trap log                
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(ApplicationConstant.TraceLogEntryTitle, ImportConstants.InitializeTaskProcessException, ex.Message, ex.StackTrace);
                // Any exception not handled by the inner catch rejects the item with result -4,
                // the same code used for a failed check-in. The exception message becomes the
                // remark. If the failure came before the type test, sourceName is still empty.
                logData.Result = -4;
                logData.Status = string.Concat(ImportApplicationConstants.StatusPrefix, sourceName, ImportApplicationConstants.UnexpectedErrorSuffix);
                logData.Remarks = ex.Message;
                logData.Info = ImportConstants.ConstantEmpty;
                output = false;
            }
            finally
            {
                //Track the log entry 
                if (!output)
                {
                    // Only rejected or skipped items are written through TrackProcess here. Items
                    // with output true return their log entry solely in trackInfo.Tracker.
                    TrackProcess(logData);
                    if (isEntryFolder)
                    {
                        // Every rejected folder is counted as a folder error, whatever its result.
                        // folderInfo is non-null here because isEntryFolder is set only after
                        // folderInfo is assigned.
                        IncrementFolderError(index, listInfo != null ? listInfo.Url : null, sPath, folderInfo.Url, errorMessage);
                    }
                    else
                    {
                        // For files, result 20 counts as ignored and every other result counts as
                        // an error, including 8 from validation-run skips. The item's size is
                        // passed in both cases.
                        if (logData.Result == 20)
                        {
                            IncrementFileIgnored(index, listInfo != null ? listInfo.Url : null, size);
                        }
                        else
                        {
                            IncrementFileError(index, listInfo != null ? listInfo.Url : null, size);
                        }
                    }
                }
                // trackInfo is filled whether or not the item succeeded, so the caller always
                // receives the index, the path, the prepared fields, the log entry and the
                // destination object together with SUCCESS.
                logData.IsEntry = itemToMigrate.IsEntry;
                trackInfo.Index = index;
                trackInfo.SourcePath = sPath;
                trackInfo.IsEntry = itemToMigrate.IsEntry;
                // ToArray creates arrays that are separate from the local lists.
                trackInfo.DefaultFields = defaultFields.ToArray();
                trackInfo.CustomFields = customFields.ToArray();
                trackInfo.UpdateChoiceFields = choiceFields;
                trackInfo.Tracker = logData;
                trackInfo.remoteObject = docIt;
                trackInfo.SUCCESS = output;
                //Dispose Objects
                if (listInfo != null)
                {
                    ((IDisposable)listInfo).Dispose();
                    listInfo = null;
                }
                if (itemDetails != null)
                {
                    // itemDetails is the same instance stored in _runnerListDetails for this list
                    // URL, not a copy. Dispose is therefore called on that cached entry.
                    itemDetails.Dispose();
                    itemDetails = null;
                }
                if (docIt != null)
                {
                    // Clearing the local does not release the object, because
                    // trackInfo.remoteObject still refers to it.
                    docIt = null;
                }
            }
            // The outer catch handles exceptions from the try block, so the method returns
            // trackInfo unless the finally block itself throws.
            return trackInfo;
        }
        #endregion
    }
}
