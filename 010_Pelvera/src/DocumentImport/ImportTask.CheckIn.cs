/*
 * Classifies one imported file or folder before it is written, turning the task settings, the
 * target's current state and the result of field validation into an ActivityRecord and an
 * ImportOutcome for the caller. ProcessCheckIn reads the request, finds the list's SiteHandler in
 * TableDefinitions, builds and splits the field values, and then takes either the strict or the
 * lenient validation path. Each path branches on item kind, task type, ExistingFileSetting and
 * CheckedOutUserSetting. The instance fields it reads, and with ForceCheckIn rewrites, are shared
 * with the rest of ImportTask, so one call can change the settings that later items see. Entries
 * that are not successes are logged in the finally block, which also disposes the parent list when
 * one was found.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using App.Models;
using ExportContracts;
using SourceModels;
using TaskModels;
using Pelvera.Windows.Application.Logging;
using Messages = Resources.Messages;

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, IColumnWriter, IAssignmentProvider
    {
        /// <summary>
        /// Decides the outcome for one imported file or folder and fills an ActivityRecord with a
        /// status, a StatusCode, Details and Notes. Only failed or skipped items are written to the
        /// log, in the finally block. Codes used here: 1 is a new file or a file metadata update, 2
        /// is an overwrite or a folder metadata update, 3 is a new version, 20 is a skip, 8 is a
        /// skip when IsTaskValidationRun is set, -1 is a field failure, -2 is a missing folder, -4 is a
        /// bad check-in user or an unexpected error, and -5 is a refused checked-out overwrite. An
        /// ImportOutcome is always returned, even after an exception.
        /// </summary>
        private ImportOutcome ProcessCheckIn(ImportContext request)
        {
            #region Variables

            // isFolder becomes true only when the item's runtime type is exactly DocumentSource.
            // The finally block uses it to choose between scanning a folder and recording a file,
            // so an exception thrown before it is set makes the item count as a file there.
            bool isFolder = false;
            int itemId = 0;
            double fileSize = 0d;
            string itemLabel = string.Empty;
            // defaultText and versionText start as the not-applicable message. A folder never
            // changes versionText, so folder entries always show that message as their version,
            // and defaultText goes into Remarks unchanged for every item.
            string defaultText = Messages.NotApplicable();
            string versionText = Messages.NotApplicable();
            string missingFields = string.Empty;
            string fieldValueText = string.Empty;
            string targetUrl = string.Empty;
            string operationText = string.Empty;
            string sourcePath = string.Empty;
            string invalidFields = string.Empty;

            // succeeded starts true and is cleared only by branches that skip or fail the item.
            // The finally block logs the entry only when it is false, so a branch that assigns no
            // status at all still counts as a success and is not logged.
            bool succeeded = true;
            bool folderExists = false;
            // strictValidation is replaced from the request. When true, missing required fields
            // fail the item just like invalid ones. When false, missing fields only raise
            // WarningCount and a Details warning.
            bool strictValidation = true;

            FileItem fileItem = null;
            DocumentSource folderItem = null;
            DocumentSource parentFolder = null;
            FieldSet parentList = null;
            ImportSession item = null;
            ColumnDefinition columnDefinition = null;
            SiteHandler siteHandler = null;
            ActivityRecord activity = null;
            ImportContext context = null;
            Dictionary<string, object> metadata = null;
            Dictionary<ColumnMapping, StringCollection> columnValues = null;
            List<FieldValue> fieldValues = null;
            List<FieldValue> mappedValues = null;
            ImportOutcome outcome = null;

            #endregion

            // The outer try/finally makes the logging, outcome filling and disposal at the end run
            // on every path. The inner try/catch turns any exception in the classification into a
            // -4 entry instead of letting it escape.
            try
            {
                try
                {
                    // activity and outcome are created first so that the catch and finally blocks
                    // have objects to fill, whichever later step throws.
                    activity = new ActivityRecord();
                    outcome = new ImportOutcome();

                    context = request;
                    // All request values are copied into locals before any branching, so the
                    // finally block can report the item id and source path even when
                    // classification fails.
                    itemId = context.ItemId;
                    item = context.Item;
                    parentFolder = context.ParentFolder;
                    metadata = context.Metadata;
                    sourcePath = context.SourcePath;
                    strictValidation = context.StrictValidation;
                    activity.State = context.State;

                    // The type test compares runtime types for equality, so only an exact FileItem
                    // or DocumentSource is recognised. An instance of a derived type matches
                    // neither branch and leaves fileItem, folderItem and parentList null.
                    if (typeof(FileItem).Equals(item.GetType()))
                    {
                        fileItem = item as FileItem;
                        parentList = fileItem.GetParentList();
                        // GetVersion is read up to three times. A version whose text equals the
                        // empty-version message is shown as not applicable. Any other text is
                        // shown as it is, and a null version also gives not applicable.
                        versionText = fileItem.GetVersion() != null
                            ? (string.Equals(fileItem.GetVersion().ToString(), Messages.EmptyVersion(), StringComparison.InvariantCulture) ? Messages.NotApplicable() : fileItem.GetVersion().ToString())
                            : Messages.NotApplicable();
                        targetUrl = fileItem.GetUrl();

                        // A parent folder supplied in the request takes precedence. Only when it
                        // is null is the file's own parent folder looked up, and that folder is
                        // then passed to the mapping and validation calls below.
                        if (parentFolder == null)
                        {
                            parentFolder = fileItem.GetParentFolder();
                        }

                        itemLabel = Messages.FileLabel();
                        // Size and Sequence go into the outcome at once, so the caller gets them
                        // even when a later step fails. The same size is later handed to the
                        // record call in the finally block.
                        fileSize = context.FileSize;
                        outcome.Size = fileSize;
                        outcome.Sequence = context.Sequence;
                        // targetFileExists is a member field, not a local, so its value stays
                        // visible to other ImportTask members after this call returns. The
                        // branches below call Exists again instead of reading it.
                        targetFileExists = fileItem.Exists();

                        // With ForceCheckIn the member settings are rewritten for this item and
                        // for every later one. A list whose IsVersioningEnabled is true gets
                        // CreateNewVersion and any other list gets Overwrite, while a checked-out
                        // file is set to be checked in. Example: an existing checked-out file in a
                        // versioned list then reaches the CreateNewVersion case and its CheckIn
                        // sub-case. Only IsVersioningEnabled is tested here, while the
                        // CreateNewVersion case also accepts minor versioning.
                        if (ImportSettings.Current.ForceCheckIn)
                        {
                            ExistingFileSetting = fileItem.GetParentList().IsVersioningEnabled() ? ImportOptions.ExistingFileSettingsOptions.CreateNewVersion : ImportOptions.ExistingFileSettingsOptions.Overwrite;
                            CheckedOutUserSetting = ImportOptions.CheckedOutUserOptions.CheckIn;
                        }
                    }
                    else if (typeof(DocumentSource).Equals(item.GetType()))
                    {
                        // For a folder no size or sequence is put on the outcome. Instead the
                        // finally block scans the folder when the entry is not a success.
                        folderItem = item as DocumentSource;
                        parentList = folderItem.GetParentList();
                        targetUrl = folderItem.GetUrl();

                        if (parentFolder == null)
                        {
                            parentFolder = folderItem.GetParentFolder();
                        }

                        itemLabel = Messages.FolderLabel();
                        isFolder = true;
                        // folderExists is captured once here. Both validation paths use this
                        // snapshot for the already-exists case, while the update branches further
                        // down ask Exists again.
                        folderExists = folderItem.Exists();
                    }

                    #region Operation text

                    // operationText only completes the failure status. A null TaskType, or one
                    // that matches none of the listed messages, leaves it empty, and the failure
                    // status then ends right after the failed suffix. Example: an upload task
                    // gives the create-folder text for a folder and the upload text for a file,
                    // and every copy type gives the copy text.
                    if (TaskType != null)
                    {
                        if (TaskType == Messages.TaskTypeUpdate() || TaskType == Messages.TaskTypeUpdateFolder())
                        {
                            operationText = Messages.OperationUpdate();
                        }
                        else if (TaskType == Messages.TaskTypeUploadA() || TaskType == Messages.TaskTypeUploadB() || TaskType == Messages.TaskTypeUploadC() || TaskType == Messages.TaskTypeUploadD())
                        {
                            if (isFolder)
                            {
                                operationText = Messages.OperationCreateFolder();
                            }
                            else
                            {
                                operationText = Messages.OperationUpload();
                            }
                        }
                        else if (TaskType == Messages.TaskTypeCopyA() || TaskType == Messages.TaskTypeCopyB() || TaskType == Messages.TaskTypeCopyC() || TaskType == Messages.TaskTypeCopyD())
                        {
                            operationText = Messages.OperationCopy();
                        }
                    }

                    #endregion

                    activity.SourcePath = sourcePath;
                    activity.TargetUrl = targetUrl;
                    activity.ItemId = itemId;
                    // The timestamp comes from the local clock when classification starts, not
                    // when the entry is logged in the finally block.
                    activity.Timestamp = DateTime.Now;
                    activity.Remarks = defaultText;
                    activity.Version = versionText;

                    // The lookup relies on TableDefinitions holding a handler under this list's
                    // URL. Without one, siteHandler stays null and reading its ColumnValues
                    // throws, which the catch at the end records with code -4. A handler found
                    // here is shared by every item of the same list.
                    if (TableDefinitions.ContainsKey(parentList.GetUrl()))
                    {
                        siteHandler = TableDefinitions[parentList.GetUrl()];
                    }

                    // columnValues keeps the reference read before SplitColumnValues reassigns
                    // siteHandler.ColumnValues, and it is this earlier reference that the outcome
                    // returns.
                    columnValues = siteHandler.ColumnValues;
                    // Both lists start empty so that a failure inside the field-value block still
                    // leaves lists for the validation calls and for the outcome arrays.
                    fieldValues = new List<FieldValue>();
                    mappedValues = new List<FieldValue>();

                    #region Field values

                    // Failures in this block are logged with the source path and then absorbed.
                    // succeeded is not cleared, and processing goes on with whatever was assigned
                    // before the throw. Example: if CollectMappedValues throws, fieldValues and
                    // columnDefinition are kept, mappedValues stays empty and the handler's column
                    // values are not split.
                    try
                    {
                        fieldValues = BuildFieldValues(metadata, parentList, item, siteHandler, sourcePath);
                        // The first built entry carries the column definition, or a null value. An
                        // empty list makes this index throw into the catch below, with
                        // columnDefinition still null.
                        columnDefinition = fieldValues[0].Value == null ? null : (ColumnDefinition)fieldValues[0].Value;
                        mappedValues = CollectMappedValues(metadata, parentList, item, parentFolder, columnDefinition, siteHandler, sourcePath);
                        // The split result is written back into the handler. Because a handler
                        // held in TableDefinitions outlives this call, later items of the same
                        // list start from these updated column values.
                        siteHandler.ColumnValues = SplitColumnValues(mappedValues, siteHandler.ColumnValues);

                        // The unmapped-columns note is put into Details early. Most branches below
                        // assign Details again, so the note survives only in branches that leave
                        // Details alone.
                        if (siteHandler.UnmappedColumns.Count() > 0)
                        {
                            activity.Details = string.Format(Messages.UnmappedColumnsFormat(), string.Join(Messages.ListSeparator(), siteHandler.UnmappedColumns));
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogKey(), Messages.CheckInLogSource(), new object[] { Messages.FieldValueErrorText(), sourcePath, ex.Message });
                    }

                    // Both results are strings, and empty means nothing to report.
                    // BuildFieldClause also receives the handler's required and read-only fields,
                    // and the choice between the paths below depends only on whether each string
                    // is empty.
                    missingFields = JoinDistinctFieldNames(fieldValues, mappedValues);
                    invalidFields = BuildFieldClause(parentList, item, parentFolder, siteHandler.RequiredFields, columnDefinition, mappedValues, siteHandler.ReadOnlyFields);

                    #endregion

                    // The strict path fails on either invalid or missing fields. The lenient paths
                    // below fail only on invalid fields and turn missing fields into a warning.
                    if (strictValidation)
                    {
                        #region Strict validation

                        if (!string.IsNullOrEmpty(invalidFields) || !string.IsNullOrEmpty(missingFields))
                        {
                            // An existing folder with bad metadata is reported as skipped (20, or
                            // 8 when IsTaskValidationRun is set), not as failed. The folder is already
                            // there, so nothing is created. succeeded stays true here, so this
                            // entry is not written by the finally block.
                            if (isFolder && folderExists)
                            {
                                activity.Status = Messages.FolderAlreadyExists();
                                activity.StatusCode = 20;

                                if (IsTaskValidationRun)
                                {
                                    activity.Details = activity.Status;
                                    activity.StatusCode = 8;
                                }
                            }
                            else
                            {
                                // Only one label is applied, and invalid fields take precedence.
                                // Example: invalid field A and missing field B give Details built
                                // from the invalid-fields label and A, and B is not reported at
                                // all.
                                if (!string.IsNullOrEmpty(invalidFields))
                                {
                                    invalidFields = CombinePath(Messages.InvalidFieldsLabel(), invalidFields);
                                }
                                else if (!string.IsNullOrEmpty(missingFields))
                                {
                                    missingFields = CombinePath(Messages.MissingFieldsLabel(), missingFields);
                                }

                                // -1 marks every strict field failure of a file or a folder that
                                // does not yet exist. The failure status is built from the prefix,
                                // the item label, the failed suffix and the operation text.
                                activity.StatusCode = -1;

                                if (string.IsNullOrEmpty(invalidFields))
                                {
                                    activity.Details = missingFields;
                                }
                                else
                                {
                                    activity.Details = invalidFields;
                                }

                                if (IsTaskValidationRun)
                                {
                                    // When IsTaskValidationRun is set, the Simulated message variants
                                    // are used throughout this method. The same pattern repeats in
                                    // every status branch.
                                    activity.Status = string.Concat(Messages.StatusPrefix(), itemLabel, Messages.SimulatedFailedSuffix(), operationText);
                                }
                                else
                                {
                                    activity.Status = string.Concat(Messages.StatusPrefix(), itemLabel, Messages.FailedSuffix(), operationText);
                                }

                                // Notes is cleared so that a failed entry carries no field-value
                                // listing.
                                activity.Notes = string.Empty;
                                succeeded = false;
                            }
                        }
                        else
                        {
                            // Both validation strings are empty here. The joined field values,
                            // when there are any, become the Notes of the entry.
                            fieldValueText = JoinFieldValues(fieldValues);

                            if (!string.IsNullOrEmpty(fieldValueText))
                            {
                                activity.Notes = fieldValueText;
                            }

                            if (typeof(FileItem).Equals(item.GetType()))
                            {
                                // The mapping note is added only for AssignFromMapping, a web
                                // version level above 1, IsTaskValidationRun set and skipMappingNote
                                // clear. All four must hold.
                                if (IsTaskValidationRun && MappingOption == Pelvera.DocKIT.NTFSMappingOptions.AssignFromMapping && (int)fileItem.GetWeb().GetVersion().GetLevel() > 1 && !skipMappingNote)
                                {
                                    activity.Notes = CombinePath(activity.Notes, string.Concat(Messages.MappingNotePrefix(), MappingFileName, Messages.MappingNoteSuffix()));
                                }

                                // For files only TaskTypeUpdate counts as a metadata update. Every
                                // other task type, TaskTypeUpdateFolder included, goes through the
                                // new-file and existing-file handling.
                                if (TaskType != Messages.TaskTypeUpdate())
                                {
                                    // Exists is asked again rather than read from
                                    // targetFileExists. A file that does not exist is reported as
                                    // new with code 1, whatever ExistingFileSetting says.
                                    if (!fileItem.Exists())
                                    {
                                        activity.StatusCode = 1;

                                        if (IsTaskValidationRun)
                                        {
                                            activity.Status = Messages.SimulatedNewFile();
                                        }
                                        else
                                        {
                                            activity.Status = Messages.NewFile();
                                        }
                                    }
                                    else
                                    {
                                        // ExistingFileSetting, possibly rewritten by ForceCheckIn
                                        // above, decides how an existing file is handled. A value
                                        // matching none of the cases assigns no status and leaves
                                        // succeeded true.
                                        switch (ExistingFileSetting)
                                        {
                                            // DontOverwrite always skips an existing file. It is
                                            // the only reason here that leaves Details empty in a
                                            // real run and copies the status into it in a
                                            // validation run.
                                            case ImportOptions.ExistingFileSettingsOptions.DontOverwrite:
                                                activity.StatusCode = 20;
                                                activity.Status = Messages.FileSkipped();
                                                activity.Details = string.Empty;

                                                if (IsTaskValidationRun)
                                                {
                                                    activity.Details = activity.Status;
                                                    activity.StatusCode = 8;
                                                }

                                                activity.Notes = string.Empty;
                                                succeeded = false;
                                                break;

                                            case ImportOptions.ExistingFileSettingsOptions.Overwrite:
                                                {
                                                    string checkOutMessage = string.Empty;
                                                    string overwriteDetails = string.Empty;

                                                    if (IsTaskValidationRun)
                                                    {
                                                        activity.StatusCode = 2;
                                                        activity.Status = Messages.SimulatedOverwrite();
                                                        // With IsTaskValidationRun set, this stops before
                                                        // VerifyAccount, so no account check is made and
                                                        // Details is left unchanged.
                                                        break;
                                                    }

                                                    // VerifyAccount fills checkOutMessage through ref
                                                    // and is called only for a checked-out file, because
                                                    // of the short-circuit &&. A failed check does not
                                                    // stop the overwrite: the checked-out user is
                                                    // appended to the message and the code is still 2.
                                                    if (fileItem.IsCheckedOut() && !VerifyAccount(fileItem, ref checkOutMessage))
                                                    {
                                                        checkOutMessage += string.Format(Messages.CheckedOutByFormat(), fileItem.GetCheckedOutUser());
                                                    }

                                                    activity.StatusCode = 2;
                                                    activity.Status = Messages.Overwritten();

                                                    if (!string.IsNullOrEmpty(checkOutMessage))
                                                    {
                                                        // Details becomes the check-out message, a line
                                                        // break and overwriteDetails. Without a message
                                                        // Details becomes overwriteDetails alone, which
                                                        // replaces any unmapped-columns note set earlier.
                                                        activity.Details = string.Concat(checkOutMessage, Messages.LineBreak(), overwriteDetails);
                                                    }
                                                    else
                                                    {
                                                        activity.Details = overwriteDetails;
                                                    }

                                                    activity.Notes = string.Empty;
                                                    break;
                                                }

                                            case ImportOptions.ExistingFileSettingsOptions.CreateNewFile:
                                                // CreateNewFile needs a source file name or source
                                                // folder. Without either, the existing file is
                                                // skipped like DontOverwrite. In this branch, when
                                                // IsTaskValidationRun is set, StatusCode stays 20, not 8.
                                                if (!string.IsNullOrEmpty(SourceFileName) || !string.IsNullOrEmpty(SourceFolder))
                                                {
                                                    // Exists is queried again inside the existing-file
                                                    // branch. When it still reports true, this case
                                                    // assigns no status or code and the item counts as
                                                    // succeeded.
                                                    if (!fileItem.Exists())
                                                    {
                                                        activity.StatusCode = 1;

                                                        if (IsTaskValidationRun)
                                                        {
                                                            activity.Status = Messages.SimulatedNewFile();
                                                        }
                                                        else
                                                        {
                                                            activity.Status = Messages.NewFile();
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    activity.StatusCode = 20;
                                                    activity.Status = Messages.FileSkipped();
                                                    activity.Details = string.Empty;

                                                    if (IsTaskValidationRun)
                                                    {
                                                        activity.Details = activity.Status;
                                                    }

                                                    activity.Notes = string.Empty;
                                                    succeeded = false;
                                                }
                                                break;

                                            case ImportOptions.ExistingFileSettingsOptions.CreateNewVersion:
                                                // Either major or minor versioning on the list
                                                // allows a new version. With neither, the file is
                                                // skipped with code 20, and that code stays 20 in a
                                                // validation run.
                                                if (parentList.IsVersioningEnabled() || parentList.IsMinorVersioningEnabled())
                                                {
                                                    // A file that is not checked out gets code 3, and
                                                    // NeedsCheckIn on the outcome tells the caller that
                                                    // a check-in is still due. CheckConnection runs only
                                                    // in a real run on a list that requires check-out.
                                                    if (!fileItem.IsCheckedOut())
                                                    {
                                                        activity.StatusCode = 3;

                                                        if (IsTaskValidationRun)
                                                        {
                                                            activity.Status = Messages.SimulatedNewVersion();
                                                        }
                                                        else
                                                        {
                                                            activity.Status = Messages.NewVersion();
                                                        }

                                                        if (!IsTaskValidationRun && parentList.IsCheckOutRequired())
                                                        {
                                                            CheckConnection(fileItem);
                                                        }

                                                        outcome.NeedsCheckIn = true;
                                                    }
                                                    else
                                                    {
                                                        // A checked-out file in a versioned list is handled
                                                        // by CheckedOutUserSetting. LeaveAsIs skips it,
                                                        // Overwrite depends on VerifyAccount, and CheckIn
                                                        // depends on the user-name check. None of these
                                                        // three sets NeedsCheckIn.
                                                        switch (CheckedOutUserSetting)
                                                        {
                                                            case ImportOptions.CheckedOutUserOptions.LeaveAsIs:
                                                                activity.StatusCode = 20;
                                                                // When IsTaskValidationRun is set, Details copies the
                                                                // status but the code stays 20. The matching lenient
                                                                // branch uses 8.
                                                                activity.Status = Messages.CheckedOutSkipped();
                                                                activity.Details = string.Empty;

                                                                if (IsTaskValidationRun)
                                                                {
                                                                    activity.Details = activity.Status;
                                                                }

                                                                activity.Notes = string.Empty;
                                                                succeeded = false;
                                                                break;

                                                            case ImportOptions.CheckedOutUserOptions.Overwrite:
                                                                {
                                                                    string accountMessage = string.Empty;

                                                                    // In a validation run no account check is made here,
                                                                    // and the simulated overwrite is reported with code
                                                                    // 2. Only a real run can end in -5.
                                                                    if (IsTaskValidationRun)
                                                                    {
                                                                        activity.StatusCode = 2;
                                                                        activity.Status = Messages.SimulatedCheckedOutOverwrite();
                                                                    }
                                                                    else if (VerifyAccount(fileItem, ref accountMessage))
                                                                    {
                                                                        activity.StatusCode = 2;
                                                                        activity.Status = Messages.CheckedOutOverwritten();
                                                                    }
                                                                    else
                                                                    {
                                                                        activity.StatusCode = -5;
                                                                        activity.Status = Messages.CheckedOutOverwriteFailed();
                                                                        activity.Details = accountMessage;
                                                                        activity.Notes = string.Empty;
                                                                        succeeded = false;
                                                                    }
                                                                    break;
                                                                }

                                                            case ImportOptions.CheckedOutUserOptions.CheckIn:
                                                                if (IsTaskValidationRun)
                                                                {
                                                                    activity.StatusCode = 3;
                                                                    activity.Status = Messages.SimulatedNewVersion();
                                                                }
                                                                else
                                                                {
                                                                    // The check-in user is taken from the built field
                                                                    // value at index 7, after its placeholders are
                                                                    // expanded. ValidateUserName returns an error text,
                                                                    // and any non-empty text rejects the item with -4.
                                                                    // Reading index 7 needs at least eight entries in
                                                                    // fieldValues; with fewer, the access throws into
                                                                    // the outer catch. A validation run skips this
                                                                    // check.
                                                                    string userError = ValidateUserName(fileItem, ExpandPlaceholders(fieldValues[7].Value.ToString(), false));

                                                                    if (!string.IsNullOrEmpty(userError))
                                                                    {
                                                                        activity.StatusCode = -4;
                                                                        activity.Status = Messages.CheckInUserInvalid();
                                                                        activity.Details = userError;
                                                                        activity.Notes = string.Empty;
                                                                        succeeded = false;
                                                                    }
                                                                    else
                                                                    {
                                                                        activity.StatusCode = 3;
                                                                        activity.Status = Messages.NewVersion();
                                                                    }
                                                                }
                                                                break;
                                                        }
                                                    }
                                                }
                                                else
                                                {
                                                    activity.StatusCode = 20;
                                                    activity.Status = Messages.VersioningDisabled();
                                                    activity.Details = string.Empty;

                                                    if (IsTaskValidationRun)
                                                    {
                                                        activity.Details = activity.Status;
                                                    }

                                                    activity.Notes = string.Empty;
                                                    succeeded = false;
                                                }
                                                break;
                                        }
                                    }
                                }
                                else if (!fileItem.IsCheckedOut())
                                {
                                    // An update task on a file that is not checked out reports a
                                    // metadata update with code 1, the same code a new file gets.
                                    // Code 2 is reserved for overwrites.
                                    if (IsTaskValidationRun)
                                    {
                                        activity.Status = Messages.SimulatedMetadataUpdate();
                                    }
                                    else
                                    {
                                        activity.Status = Messages.MetadataUpdated();
                                    }

                                    activity.StatusCode = 1;
                                }
                                else
                                {
                                    // A checked-out file in an update task: LeaveAsIs skips it
                                    // with code 20 and a fixed Details text, and the code stays 20
                                    // in a validation run.
                                    switch (CheckedOutUserSetting)
                                    {
                                        case ImportOptions.CheckedOutUserOptions.LeaveAsIs:
                                            activity.StatusCode = 20;

                                            if (IsTaskValidationRun)
                                            {
                                                activity.Status = Messages.SimulatedCheckedOutLeft();
                                            }
                                            else
                                            {
                                                activity.Status = Messages.CheckedOutLeft();
                                            }

                                            activity.Details = Messages.CheckedOutDetails();
                                            activity.Notes = string.Empty;
                                            succeeded = false;
                                            break;

                                        case ImportOptions.CheckedOutUserOptions.Overwrite:
                                            {
                                                string accountMessage = string.Empty;

                                                // In the Update path, VerifyAccount runs even when
                                                // IsTaskValidationRun is set. A simulated run can
                                                // therefore still report -5.
                                                if (VerifyAccount(fileItem, ref accountMessage))
                                                {
                                                    activity.StatusCode = 2;

                                                    if (IsTaskValidationRun)
                                                    {
                                                        activity.Status = Messages.SimulatedCheckedOutOverwrite();
                                                    }
                                                    else
                                                    {
                                                        activity.Status = Messages.CheckedOutOverwritten();
                                                    }

                                                    succeeded = true;
                                                }
                                                else
                                                {
                                                    activity.StatusCode = -5;
                                                    activity.Status = Messages.CheckedOutOverwriteFailed();
                                                    activity.Details = accountMessage;
                                                    activity.Notes = string.Empty;
                                                    succeeded = false;
                                                }
                                                break;
                                            }

                                        case ImportOptions.CheckedOutUserOptions.CheckIn:
                                            {
                                                // Code 3 is set before the user check and kept on
                                                // success, so a successful check-in during an update
                                                // reports 3 with the metadata-updated status. Only a
                                                // rejected user replaces it with -4. Unlike the
                                                // upload path, a validation run still performs the
                                                // user check here.
                                                activity.StatusCode = 3;
                                                string userError = ValidateUserName(fileItem, ExpandPlaceholders(fieldValues[7].Value.ToString(), false));

                                                if (!string.IsNullOrEmpty(userError))
                                                {
                                                    activity.StatusCode = -4;
                                                    activity.Status = Messages.CheckInUserInvalid();
                                                    activity.Details = userError;
                                                    activity.Notes = string.Empty;
                                                    succeeded = false;
                                                }
                                                else
                                                {
                                                    if (IsTaskValidationRun)
                                                    {
                                                        activity.Status = Messages.SimulatedMetadataUpdate();
                                                    }
                                                    else
                                                    {
                                                        activity.Status = Messages.MetadataUpdated();
                                                    }

                                                    succeeded = true;
                                                }
                                                break;
                                            }
                                    }
                                }
                            }
                            else
                            {
                                // Folders use the same four-part condition for the mapping note as
                                // files, with the web taken from the folder item.
                                if (IsTaskValidationRun && MappingOption == Pelvera.DocKIT.NTFSMappingOptions.AssignFromMapping && (int)folderItem.GetWeb().GetVersion().GetLevel() > 1 && !skipMappingNote)
                                {
                                    activity.Notes = CombinePath(activity.Notes, string.Concat(Messages.MappingNotePrefix(), MappingFileName, Messages.MappingNoteSuffix()));
                                }

                                // A folder gets a status only for the two update task types. For
                                // upload or copy tasks this branch assigns no status or code and
                                // succeeded stays true, so nothing is logged for the folder here.
                                if (TaskType == Messages.TaskTypeUpdate() || TaskType == Messages.TaskTypeUpdateFolder())
                                {
                                    if (folderItem.Exists())
                                    {
                                        if (IsTaskValidationRun)
                                        {
                                            activity.Status = Messages.SimulatedMetadataUpdate();
                                        }
                                        else
                                        {
                                            activity.Status = Messages.MetadataUpdated();
                                        }

                                        // An updated existing folder reports code 2, while a file
                                        // metadata update reports 1.
                                        activity.StatusCode = 2;
                                    }
                                    else
                                    {
                                        if (IsTaskValidationRun)
                                        {
                                            activity.Status = Messages.SimulatedFolderMissing();
                                        }
                                        else
                                        {
                                            activity.Status = Messages.FolderMissing();
                                        }

                                        // A folder missing during an update fails with -2. The
                                        // finally block then scans the folder path with the
                                        // missing-field text.
                                        activity.Details = Messages.FolderNotFoundDetails();
                                        activity.Notes = string.Empty;
                                        activity.StatusCode = -2;
                                        succeeded = false;
                                    }
                                }
                            }
                        }

                        #endregion
                    }
                    else if (!string.IsNullOrEmpty(invalidFields))
                    {
                        // Lenient mode with invalid fields: an existing folder is reported as
                        // already existing with 20, or 8 in a validation run. Unlike the strict
                        // path, succeeded is also cleared here, so the finally block logs this
                        // folder and scans it.
                        if (isFolder && folderExists)
                        {
                            activity.Status = Messages.FolderAlreadyExists();
                            activity.StatusCode = 20;

                            if (IsTaskValidationRun)
                            {
                                activity.Details = activity.Status;
                                activity.StatusCode = 8;
                            }
                        }
                        else
                        {
                            // Only invalid fields are reported in this failure. Any missing fields
                            // computed above are not mentioned.
                            activity.Details = CombinePath(Messages.InvalidFieldsLabel(), invalidFields);
                            activity.StatusCode = -1;

                            if (IsTaskValidationRun)
                            {
                                activity.Status = string.Concat(Messages.StatusPrefix(), itemLabel, Messages.SimulatedFailedSuffix(), operationText);
                            }
                            else
                            {
                                activity.Status = string.Concat(Messages.StatusPrefix(), itemLabel, Messages.FailedSuffix(), operationText);
                            }
                        }

                        activity.Notes = string.Empty;
                        succeeded = false;
                    }
                    else
                    {
                        #region Lenient validation

                        // A missing-field warning increments WarningCount and sets Details, but
                        // the item carries on. Several success branches below copy the status into
                        // Details in a validation run, which replaces this warning.
                        if (!string.IsNullOrEmpty(missingFields))
                        {
                            WarningCount++;
                            activity.Details = CombinePath(Messages.MissingFieldsLabel(), missingFields);
                        }

                        fieldValueText = JoinFieldValues(fieldValues);

                        if (!string.IsNullOrEmpty(fieldValueText))
                        {
                            activity.Notes = fieldValueText;
                        }

                        if (typeof(FileItem).Equals(item.GetType()))
                        {
                            // The mapping note needs AssignFromMapping, a web version level above
                            // 1, a validation run and skipMappingNote clear, as on the strict
                            // path.
                            if (IsTaskValidationRun && MappingOption == Pelvera.DocKIT.NTFSMappingOptions.AssignFromMapping && (int)fileItem.GetWeb().GetVersion().GetLevel() > 1 && !skipMappingNote)
                            {
                                activity.Notes = CombinePath(activity.Notes, string.Concat(Messages.MappingNotePrefix(), MappingFileName, Messages.MappingNoteSuffix()));
                            }

                            if (TaskType != Messages.TaskTypeUpdate())
                            {
                                if (!fileItem.Exists())
                                {
                                    activity.StatusCode = 1;

                                    if (IsTaskValidationRun)
                                    {
                                        activity.Status = Messages.SimulatedNewFile();
                                    }
                                    else
                                    {
                                        activity.Status = Messages.NewFile();
                                    }
                                }
                                else
                                {
                                    // These existing-file cases mirror the strict path with three
                                    // differences. A simulated overwrite copies its status into
                                    // Details. A real overwrite without a check-out message keeps
                                    // the earlier Details after overwriteDetails. The
                                    // CreateNewFile skip uses 8 in a validation run.
                                    switch (ExistingFileSetting)
                                    {
                                        case ImportOptions.ExistingFileSettingsOptions.DontOverwrite:
                                            activity.StatusCode = 20;
                                            activity.Status = Messages.FileSkipped();
                                            activity.Details = string.Empty;

                                            if (IsTaskValidationRun)
                                            {
                                                activity.Details = activity.Status;
                                                activity.StatusCode = 8;
                                            }

                                            activity.Notes = string.Empty;
                                            succeeded = false;
                                            break;

                                        case ImportOptions.ExistingFileSettingsOptions.Overwrite:
                                            {
                                                string checkOutMessage = string.Empty;
                                                string overwriteDetails = string.Empty;

                                                if (IsTaskValidationRun)
                                                {
                                                    activity.StatusCode = 2;
                                                    activity.Status = Messages.SimulatedOverwrite();
                                                    activity.Details = activity.Status;
                                                    break;
                                                }

                                                if (fileItem.IsCheckedOut() && !VerifyAccount(fileItem, ref checkOutMessage))
                                                {
                                                    checkOutMessage += string.Format(Messages.CheckedOutByFormat(), fileItem.GetCheckedOutUser());
                                                }

                                                activity.StatusCode = 2;
                                                activity.Status = Messages.Overwritten();

                                                if (!string.IsNullOrEmpty(checkOutMessage))
                                                {
                                                    activity.Details = string.Concat(checkOutMessage, Messages.LineBreak(), overwriteDetails);
                                                }
                                                else
                                                {
                                                    // CombinePath places overwriteDetails before the
                                                    // earlier Details, so a missing-field warning set
                                                    // above is kept when there is no check-out message.
                                                    activity.Details = CombinePath(overwriteDetails, activity.Details);
                                                }

                                                activity.Notes = string.Empty;
                                                break;
                                            }

                                        case ImportOptions.ExistingFileSettingsOptions.CreateNewFile:
                                            if (!string.IsNullOrEmpty(SourceFileName) || !string.IsNullOrEmpty(SourceFolder))
                                            {
                                                if (!fileItem.Exists())
                                                {
                                                    activity.StatusCode = 1;

                                                    if (IsTaskValidationRun)
                                                    {
                                                        activity.Status = Messages.SimulatedNewFile();
                                                    }
                                                    else
                                                    {
                                                        activity.Status = Messages.NewFile();
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                activity.StatusCode = 20;
                                                activity.Status = Messages.FileSkipped();
                                                activity.Details = string.Empty;

                                                if (IsTaskValidationRun)
                                                {
                                                    activity.Details = activity.Status;
                                                    activity.StatusCode = 8;
                                                }

                                                activity.Notes = string.Empty;
                                                succeeded = false;
                                            }
                                            break;

                                        case ImportOptions.ExistingFileSettingsOptions.CreateNewVersion:
                                            if (parentList.IsVersioningEnabled() || parentList.IsMinorVersioningEnabled())
                                            {
                                                if (!fileItem.IsCheckedOut())
                                                {
                                                    // This check reads the task type through
                                                    // ImportSettings.GetTaskType rather than the
                                                    // TaskType member. When that returns the update
                                                    // type, no status or code is set, yet NeedsCheckIn
                                                    // is still raised below.
                                                    if (ImportSettings.GetTaskType() != Messages.TaskTypeUpdate())
                                                    {
                                                        activity.StatusCode = 3;

                                                        if (IsTaskValidationRun)
                                                        {
                                                            activity.Status = Messages.SimulatedNewVersion();
                                                        }
                                                        else
                                                        {
                                                            activity.Status = Messages.NewVersion();
                                                        }
                                                    }

                                                    outcome.NeedsCheckIn = true;

                                                    // CheckConnection is reached only in a real run on a
                                                    // list that requires check-out, after NeedsCheckIn
                                                    // has already been set.
                                                    if (!IsTaskValidationRun && parentList.IsCheckOutRequired())
                                                    {
                                                        CheckConnection(fileItem);
                                                    }
                                                }
                                                else
                                                {
                                                    switch (CheckedOutUserSetting)
                                                    {
                                                        case ImportOptions.CheckedOutUserOptions.LeaveAsIs:
                                                            activity.StatusCode = 20;
                                                            activity.Status = Messages.CheckedOutSkipped();
                                                            activity.Details = string.Empty;

                                                            if (IsTaskValidationRun)
                                                            {
                                                                activity.Details = activity.Status;
                                                                // The lenient path uses 8 for a checked-out skip
                                                                // when IsTaskValidationRun is set, while the strict path
                                                                // keeps 20.
                                                                activity.StatusCode = 8;
                                                            }

                                                            activity.Notes = string.Empty;
                                                            succeeded = false;
                                                            break;

                                                        case ImportOptions.CheckedOutUserOptions.Overwrite:
                                                            {
                                                                string accountMessage = string.Empty;

                                                                if (IsTaskValidationRun)
                                                                {
                                                                    activity.StatusCode = 2;
                                                                    activity.Status = Messages.SimulatedCheckedOutOverwrite();
                                                                }
                                                                else if (VerifyAccount(fileItem, ref accountMessage))
                                                                {
                                                                    activity.StatusCode = 2;
                                                                    activity.Status = Messages.CheckedOutOverwritten();
                                                                }
                                                                else
                                                                {
                                                                    activity.StatusCode = -5;
                                                                    activity.Status = Messages.CheckedOutOverwriteFailed();
                                                                    activity.Details = accountMessage;
                                                                    activity.Notes = string.Empty;
                                                                    succeeded = false;
                                                                }
                                                                break;
                                                            }

                                                        case ImportOptions.CheckedOutUserOptions.CheckIn:
                                                            if (IsTaskValidationRun)
                                                            {
                                                                activity.StatusCode = 3;
                                                                activity.Status = Messages.SimulatedNewVersion();
                                                            }
                                                            else
                                                            {
                                                                // This is the same check-in user check as on the
                                                                // strict path: index 7 of the built values,
                                                                // placeholders expanded, and any error text gives
                                                                // -4.
                                                                string userError = ValidateUserName(fileItem, ExpandPlaceholders(fieldValues[7].Value.ToString(), false));

                                                                if (!string.IsNullOrEmpty(userError))
                                                                {
                                                                    activity.StatusCode = -4;
                                                                    activity.Status = Messages.CheckInUserInvalid();
                                                                    activity.Details = userError;
                                                                    activity.Notes = string.Empty;
                                                                    succeeded = false;
                                                                }
                                                                else
                                                                {
                                                                    activity.StatusCode = 3;
                                                                    activity.Status = Messages.NewVersion();
                                                                }
                                                            }
                                                            break;
                                                    }
                                                }
                                            }
                                            else
                                            {
                                                // Versioning off on the list skips the file with 20,
                                                // and unlike DontOverwrite the code stays 20 in a
                                                // validation run.
                                                activity.StatusCode = 20;
                                                activity.Status = Messages.VersioningDisabled();
                                                activity.Details = string.Empty;

                                                if (IsTaskValidationRun)
                                                {
                                                    activity.Details = activity.Status;
                                                }

                                                activity.Notes = string.Empty;
                                                succeeded = false;
                                            }
                                            break;
                                    }
                                }
                            }
                            else if (!fileItem.IsCheckedOut())
                            {
                                // An update task on a file that is not checked out reports a
                                // metadata update with code 1.
                                if (IsTaskValidationRun)
                                {
                                    activity.Status = Messages.SimulatedMetadataUpdate();
                                }
                                else
                                {
                                    activity.Status = Messages.MetadataUpdated();
                                }

                                // When IsTaskValidationRun is set, lenient success branches copy the
                                // status into Details. Any missing-field warning set above is
                                // overwritten.
                                if (IsTaskValidationRun)
                                {
                                    activity.Details = activity.Status;
                                }

                                activity.StatusCode = 1;
                            }
                            else
                            {
                                // A checked-out file in a lenient update: LeaveAsIs uses code 20
                                // whether or not this is a validation run. Overwrite and CheckIn
                                // follow the strict path, except that on success a validation run
                                // copies the status into Details.
                                switch (CheckedOutUserSetting)
                                {
                                    case ImportOptions.CheckedOutUserOptions.LeaveAsIs:
                                        activity.StatusCode = 20;

                                        if (IsTaskValidationRun)
                                        {
                                            activity.Status = Messages.SimulatedCheckedOutLeft();
                                        }
                                        else
                                        {
                                            activity.Status = Messages.CheckedOutLeft();
                                        }

                                        activity.Details = Messages.CheckedOutDetails();
                                        activity.Notes = string.Empty;
                                        succeeded = false;
                                        break;

                                    case ImportOptions.CheckedOutUserOptions.Overwrite:
                                        {
                                            string accountMessage = string.Empty;

                                            // VerifyAccount runs here in validation runs too, as
                                            // on the strict update path, so a simulated run can
                                            // still report -5.
                                            if (VerifyAccount(fileItem, ref accountMessage))
                                            {
                                                activity.StatusCode = 2;

                                                if (IsTaskValidationRun)
                                                {
                                                    activity.Status = Messages.SimulatedCheckedOutOverwrite();
                                                }
                                                else
                                                {
                                                    activity.Status = Messages.CheckedOutOverwritten();
                                                }

                                                if (IsTaskValidationRun)
                                                {
                                                    activity.Details = activity.Status;
                                                }

                                                succeeded = true;
                                            }
                                            else
                                            {
                                                activity.StatusCode = -5;
                                                activity.Status = Messages.CheckedOutOverwriteFailed();
                                                activity.Details = accountMessage;
                                                activity.Notes = string.Empty;
                                                succeeded = false;
                                            }
                                            break;
                                        }

                                    case ImportOptions.CheckedOutUserOptions.CheckIn:
                                        {
                                            // Code 3 is set first and is kept with the
                                            // metadata-updated status when the user passes. A
                                            // rejected user gives -4, with the validation error as
                                            // Details.
                                            activity.StatusCode = 3;
                                            string userError = ValidateUserName(fileItem, ExpandPlaceholders(fieldValues[7].Value.ToString(), false));

                                            if (!string.IsNullOrEmpty(userError))
                                            {
                                                activity.StatusCode = -4;
                                                activity.Status = Messages.CheckInUserInvalid();
                                                activity.Details = userError;
                                                activity.Notes = string.Empty;
                                                succeeded = false;
                                            }
                                            else
                                            {
                                                if (IsTaskValidationRun)
                                                {
                                                    activity.Status = Messages.SimulatedMetadataUpdate();
                                                }
                                                else
                                                {
                                                    activity.Status = Messages.MetadataUpdated();
                                                }

                                                if (IsTaskValidationRun)
                                                {
                                                    activity.Details = activity.Status;
                                                }

                                                succeeded = true;
                                            }
                                            break;
                                        }
                                }
                            }
                        }
                        else
                        {
                            // Lenient folders get the mapping note under the same condition as
                            // files.
                            if (IsTaskValidationRun && MappingOption == Pelvera.DocKIT.NTFSMappingOptions.AssignFromMapping && (int)folderItem.GetWeb().GetVersion().GetLevel() > 1 && !skipMappingNote)
                            {
                                activity.Notes = CombinePath(activity.Notes, string.Concat(Messages.MappingNotePrefix(), MappingFileName, Messages.MappingNoteSuffix()));
                            }

                            // As on the strict path, only update task types give a folder a status
                            // here. Other task types leave the folder without a status, and it
                            // counts as succeeded.
                            if (TaskType == Messages.TaskTypeUpdate() || TaskType == Messages.TaskTypeUpdateFolder())
                            {
                                if (folderItem.Exists())
                                {
                                    if (IsTaskValidationRun)
                                    {
                                        activity.Status = Messages.SimulatedMetadataUpdate();
                                    }
                                    else
                                    {
                                        activity.Status = Messages.MetadataUpdated();
                                    }

                                    activity.StatusCode = 2;
                                }
                                else
                                {
                                    if (IsTaskValidationRun)
                                    {
                                        activity.Status = Messages.SimulatedFolderMissing();
                                    }
                                    else
                                    {
                                        activity.Status = Messages.FolderMissing();
                                    }

                                    activity.StatusCode = -2;
                                    // The lenient path uses FolderNotFoundText for a missing
                                    // folder, while the strict path uses FolderNotFoundDetails.
                                    activity.Details = Messages.FolderNotFoundText();
                                    activity.Notes = string.Empty;
                                    succeeded = false;
                                }
                            }
                        }

                        #endregion
                    }
                }
                catch (Exception ex)
                {
                    // Any exception from the classification ends here, including a failed handler
                    // lookup or an out-of-range field index. The message and stack trace are
                    // logged and the entry becomes -4. itemLabel is still empty when the exception
                    // came before the item type was examined, so the status then holds only the
                    // prefix and the error suffix.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ErrorLogKey(), Messages.CheckInLogSource(), new object[] { ex.Message, ex.StackTrace });

                    activity.StatusCode = -4;
                    activity.Status = string.Concat(Messages.StatusPrefix(), itemLabel, Messages.ErrorSuffix());
                    activity.Details = ex.Message;
                    activity.Notes = string.Empty;
                    succeeded = false;
                }
            }
            finally
            {
                // Only entries with succeeded false are logged, and the follow-up call depends on
                // the item. A folder is scanned with the missing-field text, a file with code 20
                // goes to RecordFolderWithSize, and any other file, 8 included, goes to
                // RecordFileWithSize. Example: DontOverwrite in a real run gives 20 and
                // RecordFolderWithSize, while in a validation run it gives 8 and
                // RecordFileWithSize.
                if (!succeeded)
                {
                    WriteMainEntry(activity);

                    if (isFolder)
                    {
                        // folderItem is non-null here, because isFolder is set only after
                        // folderItem has been assigned.
                        ScanFolderWithFilter(itemId, parentList.GetUrl(), sourcePath, folderItem.GetUrl(), missingFields);
                    }
                    else if (activity.StatusCode == 20)
                    {
                        RecordFolderWithSize(itemId, parentList.GetUrl(), fileSize);
                    }
                    else
                    {
                        RecordFileWithSize(itemId, parentList.GetUrl(), fileSize);
                    }
                }

                // State is copied again so that the activity carries it even when an exception
                // came before the earlier assignment.
                activity.State = context.State;

                outcome.ItemId = itemId;
                outcome.SourcePath = sourcePath;
                outcome.State = context.State;
                // The ?? guards give empty arrays should a list be null. ToArray takes copies, so
                // later changes to the lists do not reach the outcome.
                outcome.FieldValues = (fieldValues ?? new List<FieldValue>()).ToArray();
                outcome.MappedValues = (mappedValues ?? new List<FieldValue>()).ToArray();
                outcome.ColumnValues = columnValues;
                outcome.Activity = activity;
                outcome.Item = item;
                // Succeeded is false for skipped items as well as failed ones, matching the
                // entries the finally block logs.
                outcome.Succeeded = succeeded;

                // The list is disposed on every path after the outcome is built; a handler that
                // TableDefinitions holds stays for the later items of its list. The outcome holds
                // no reference to either.
                if (parentList != null)
                {
                    parentList.Dispose();
                    parentList = null;
                }

                if (siteHandler != null && !TableDefinitions.Values.Contains(siteHandler))
                {
                    siteHandler.Dispose();
                    siteHandler = null;
                }

                // Setting item to null clears only the local variable. The outcome keeps its own
                // reference to the item.
                if (item != null)
                {
                    item = null;
                }
            }

            // The outcome is returned only after the finally block has filled it, so the caller
            // receives the activity, the value arrays and the success flag together.
            return outcome;
        }
    }
}
