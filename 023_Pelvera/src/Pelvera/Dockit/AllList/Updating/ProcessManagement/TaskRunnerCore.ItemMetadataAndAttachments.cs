/*
 * Prepares one destination list item for an import or update and attaches files to it.
 * PrepareListItem drives a fixed sequence: it sets up the item, and AssignMetadata picks the
 * metadata row for the source file and applies content type, metadata, system dates and users,
 * content approval, specific values and functions. CheckMandatoryColumnState then reports empty
 * required columns, and the import or delete rule is evaluated. Instance fields such as
 * _metadataErrorDescription, _actionRemarks, _actionStatus and the file counters are built up
 * across these calls, so their order matters. UploadAttachment, AddAttachmentFolder and
 * AddAttachment send files and folders to the item inside a transaction, and Rename sets the
 * item's file name field.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Web.Services.Protocols;

using Pelvera.Dockit.AllList.Updating.ListManagement;
using Pelvera.Dockit.AllList.Updating.ServiceManagement;

using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.SharePoint.Remoting;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.Usage;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Loads the metadata row for absolutePath and applies values to the item. Errors from each
        /// step are added to _metadataErrorDescription, and _isMetadataError is only ever switched
        /// on here, never cleared.
        /// </summary>
        private void AssignMetadata(AllListManager.ListItem item, String absolutePath)
        {
            DataRow[] foundRows = null;
            String dynamicFunctionErrorDescription = String.Empty;
            String dynamicSpecificValueErrorDescription = String.Empty;
            String dynamicMetadataErrorDescription = String.Empty;
            // When several rows match the file, only the first one is used below.
            foundRows = GetMetadataRowForFile(absolutePath);
            // Any unique permissions on the item are reset to inherited ones before anything else,
            // for every task type and action.
            if (item.HasUniqueRoleAssignments())
                item.ResetRoleInheritance();

            if (_taskType == TaskKnowing.HTML)
            {
                // This method only sets _isMetatdataEntryAvailable to true; it never clears it.
                if (foundRows != null && foundRows.Length != 0)
                {
                    _isMetatdataEntryAvailable = true;
                    _metadataRow = foundRows[0];
                    // Only HTML tasks copy the found row into the metadata rule row; the CSV and
                    // XLS branch below skips this step.
                    CopyMetadataRowIntoMetadataRuleRow(_metadataRow);
                }
                // Default file values are copied whether or not a row was found, so the metadata
                // rule has file times, size, name and creators to test for every file.
                CopyDefaultValueIntoMetadataRuleRow(_fileTimeCreated, _fileTimeLastModified, _fileSize,
                        _fileName, _fileContentTypeName, _fileApprovalStatus, _fileType,
                        _itemCreatedBy, _itemModifiedBy, _listType, _baseType, false);
                CopyCustomListItemColumnsIntoMetadataRuleRow(item);
            }
            else if (_taskType == TaskKnowing.CSV || _taskType == TaskKnowing.XLS )
            {
                // Identical to the HTML branch except that the found row is not copied into the
                // rule row.
                if (foundRows != null && foundRows.Length != 0)
                {
                    _isMetatdataEntryAvailable = true;
                    _metadataRow = foundRows[0];
                }
                CopyDefaultValueIntoMetadataRuleRow(_fileTimeCreated, _fileTimeLastModified, _fileSize,
                        _fileName, _fileContentTypeName, _fileApprovalStatus, _fileType,
                        _itemCreatedBy, _itemModifiedBy, _listType, _baseType, false);
                CopyCustomListItemColumnsIntoMetadataRuleRow(item);
            }

            // Delete and DeleteAll skip every assignment below, so for them only the rule-row
            // preparation above takes effect.
            if (_action != ItemActionOptions.Delete && _action != ItemActionOptions.DeleteAll)
            {
                // HTML tasks always assign the content type, while other task types do so only
                // when mapping settings exist.
                if (_taskSettings.TaskType == TaskKnowing.HTML)
                    AssignContentType(item, false);
                else if (_mappingSettings != null)
                {
                    AssignContentType(item, false);
                }

                if (_isMetatdataEntryAvailable && _metadataRow != null)
                {
                    // SetMetadataValues runs only when a row was found. Its out parameter sets
                    // _isMandatoryMetadataError, and the later SetSpecificValues and
                    // SetFunctionValues calls replace that value, so the flag holds the result of
                    // the last of these calls that runs.
                    dynamicMetadataErrorDescription = SetMetadataValues(item,
                                _metadataRow, out _isMandatoryMetadataError, false);
                    _metadataErrorDescription = AppendActionString(_metadataErrorDescription,
                                                    dynamicMetadataErrorDescription);
                    // The flag is OR-ed, so an error from an earlier step keeps it true even if
                    // this step added nothing.
                    _isMetadataError = (_isMetadataError || (_metadataErrorDescription != String.Empty));
                }

                if (_taskType == TaskKnowing.HTML)
                    SetSystemDates(item);
                else if (_mappingSettings != null)
                {
                    // For mapped tasks, the mapping's created-date choices overwrite those in
                    // _taskSettings.Metadata before SetSystemDates runs, so from here on the task
                    // settings carry the mapping's values.
                    _taskSettings.Metadata.ImportFileCreatedDate = _mappingSettings.MetadataSettings.ImportFileCreatedDate;
                    _taskSettings.Metadata.FileCreatedDateOptions = _mappingSettings.MetadataSettings.FileCreatedDateOptions.ToTaskOption();
                    _taskSettings.Metadata.FileCreatedDate = _mappingSettings.MetadataSettings.FileCreatedDate;
                    _taskSettings.Metadata.ImportFileModifiedDate = _mappingSettings.MetadataSettings.ImportFileModifiedDate;
                    _taskSettings.Metadata.FileModifiedDateOptions = _mappingSettings.MetadataSettings.FileModifiedDateOptions.ToTaskOption();
                    _taskSettings.Metadata.FileModifiedDate = _mappingSettings.MetadataSettings.FileModifiedDate;
                    SetSystemDates(item);
                }

                if (_taskType == TaskKnowing.HTML)
                    SetSystemUsers(item);
                else if (_mappingSettings != null)
                {
                    // Same copy as for dates, this time for the created-by and modified-by
                    // settings, before SetSystemUsers runs.
                    _taskSettings.Metadata.ImportFileCreatedBy = _mappingSettings.MetadataSettings.ImportFileCreatedBy;
                    _taskSettings.Metadata.FileCreatedByOptions = _mappingSettings.MetadataSettings.FileCreatedByOptions.ToTaskOption();
                    _taskSettings.Metadata.FileCreatedBy = _mappingSettings.MetadataSettings.FileCreatedBy;
                    _taskSettings.Metadata.ImportFileModifiedBy = _mappingSettings.MetadataSettings.ImportFileModifiedBy;
                    _taskSettings.Metadata.FileModifiedByOptions = _mappingSettings.MetadataSettings.FileModifiedByOptions.ToTaskOption();
                    _taskSettings.Metadata.FileModifiedBy = _mappingSettings.MetadataSettings.FileModifiedBy;
                    SetSystemUsers(item);
                }

                // Approval state is reset for every item so that a warning or error from the
                // previous file does not carry over.
                _contentApprovalStatusErrorDescription = "";
                _haswarning = false;
                _isContentApprovalError = false;
                            
                if (_taskType == TaskKnowing.HTML)
                    _contentApprovalStatusErrorDescription = CheckServiceStatusForContentApproval(true, _destinationList);
                else if (_mappingSettings != null)
                {
                    // The mapping's approval status, column name, comment option and comment text
                    // replace the task settings before the service check.
                    _taskSettings.Metadata.FileContentApprovalStatus = _mappingSettings.MetadataSettings.FileContentApprovalStatus.ToTaskOption();
                    _taskSettings.Metadata.FileContentApprovalStatusColumnName = _mappingSettings.MetadataSettings.FileContentApprovalStatusColumnName;
                    _taskSettings.Metadata.FileApproverCommentsOption = _mappingSettings.MetadataSettings.FileApproverCommentsOption.ToTaskOption();
                    _taskSettings.Metadata.FileContentApprovalStatusComment = _mappingSettings.MetadataSettings.FileContentApprovalStatusComment;
                    _contentApprovalStatusErrorDescription = CheckServiceStatusForContentApproval(true, _destinationList);
                }
                // The status switch runs when the service check returned no error. It also runs
                // despite an error when content approval is enabled on the item, the item's data
                // model is the SharePoint2013 family and mapping settings exist. Otherwise the
                // else branch marks the item as a content approval error.
                if (_contentApprovalStatusErrorDescription == "" ||
                    (item.IsContentApprovalEnabled() && item.GetDataModelInterfaceVersionFamily() == SPVersionFamily.SharePoint2013 && _mappingSettings != null) )
                {
                    switch (_taskSettings.Metadata.FileContentApprovalStatus)
                    {
                        // UseMetadataFromFile sets the status to Approved and clears the comment.
                        // Later steps treat this option as "do not write moderation fields".
                        case MetadataContentApprovalStatusOptions.UseMetadataFromFile:
                            _contentApprovalStatusErrorDescription = String.Empty;
                            _contentApprovalStatus = SPContentApprovalStatusType.Approved;
                            _contentApprovalStatusComment = "";
                            break;
                        case MetadataContentApprovalStatusOptions.UseDefaultStatus:
                            // With no found row, this case leaves _contentApprovalStatus and the
                            // error text as they were. A row without the configured column becomes
                            // an error that is handled further down.
                            if (foundRows != null && foundRows.Length != 0)
                            {
                                if (foundRows[0].Table.Columns.Contains(_taskSettings.Metadata.FileContentApprovalStatusColumnName))
                                {
                                    _contentApprovalStatusErrorDescription =
                                            SetContentApprovalStatus(foundRows[0][
                                                _taskSettings.Metadata.FileContentApprovalStatusColumnName].ToString(), false);
                                }
                                else
                                {
                                    _contentApprovalStatusErrorDescription = ("The column '" +
                                        _taskSettings.Metadata.FileContentApprovalStatusColumnName +
                                                                    "' could not be found.");
                                }
                                _contentApprovalStatusComment = "";
                            }
                            break;
                        default:
                            _contentApprovalStatusErrorDescription = String.Empty;
                            // Every other option maps straight to a service status through
                            // ToServiceStatus.
                            _contentApprovalStatus = _taskSettings.Metadata.FileContentApprovalStatus.ToServiceStatus();
                            _contentApprovalStatusComment = "";
                            break;
                    }
                    if (_taskSettings.Metadata.FileContentApprovalStatus !=
                            MetadataContentApprovalStatusOptions.UseMetadataFromFile)
                    {
                        switch (_taskSettings.Metadata.FileApproverCommentsOption)
                        {
                            case MetadataApproverCommentOptions.None:
                                _contentApprovalStatusComment = "";
                                break;
                            case MetadataApproverCommentOptions.UseMetadata:
                                // The comment is read from the row column whose name is stored in
                                // FileContentApprovalStatusComment. If there is no row or no such
                                // column, the comment stays empty.
                                if ((foundRows != null) && (foundRows.Length > 0) && (foundRows[0].Table.Columns.Contains(
                                    _taskSettings.Metadata.FileContentApprovalStatusComment)))
                                {
                                    _contentApprovalStatusComment =
                                            foundRows[0][_taskSettings.Metadata.FileContentApprovalStatusComment].ToString();
                                }
                                break;
                            default:
                                // For the remaining options, the configured comment text is passed
                                // to GetApproverComments.
                                _contentApprovalStatusComment =
                                        GetApproverComments(_taskSettings.Metadata.FileContentApprovalStatusComment, true);
                                break;
                        }
                    }
                    if (!String.IsNullOrEmpty(_contentApprovalStatusErrorDescription))
                    {

                        // Recovery path. With mapping settings and an alternate status other than
                        // "None" (compared ignoring case), the alternate is tried, and success
                        // turns the error into a warning. If the alternate also fails, its own
                        // error text replaces the original and stays an error.
                        if (
                                _mappingSettings != null && ! (String.Equals(_mappingSettings.MetadataSettings.AlternateFileContentApprovalStatus, ContentApprovalStatus.None.ToString(), StringComparison.InvariantCultureIgnoreCase))) 
                        {
                            _contentApprovalStatusErrorDescription =
                                        SetContentApprovalStatus(_mappingSettings.MetadataSettings.AlternateFileContentApprovalStatus, false);

                            if (String.IsNullOrEmpty(_contentApprovalStatusErrorDescription))
                            {
                                _haswarning = true;
                                _contentApprovalStatusErrorDescription = "Content Approval status of the file has been set to "
                                    + _mappingSettings.MetadataSettings.AlternateFileContentApprovalStatus +
                                    " due to non-availability of the chosen content approval status, failure of metadata or issue with service";
                            }
                        }
                        else
                        {
                            // Without a usable alternate, the failure is always downgraded to a
                            // warning. Its text depends on whether the destination list has
                            // content approval enabled.
                            _haswarning = true;
                            if (_destinationList.IsContentApprovalEnabled)
                            {
                                _contentApprovalStatusErrorDescription = "The '" + _taskSettings.Metadata.FileContentApprovalStatus +
                                   "' value specified for setting content approval status could not be used. The file was imported successfully " +
                                   "anyway, with content approval status as Pending as content approval is enabled.";
                            }
                            else
                            {
                                _contentApprovalStatusErrorDescription = "The '" + _taskSettings.Metadata.FileContentApprovalStatus +
                                   "' value specified for setting content approval status could not be used. The file was imported successfully " +
                                   "anyway, with content approval status as Approved as content approval is disabled.";
                            }
                        }
                    }
                    // Only errors that were not downgraded to warnings get the NotImported prefix
                    // and set _isContentApprovalError.
                    if (!String.IsNullOrEmpty(_contentApprovalStatusErrorDescription) && !_haswarning)
                    {
                        _contentApprovalStatusErrorDescription = AppendActionString(Uphold.NotImported,
                                        _contentApprovalStatusErrorDescription);
                        _isContentApprovalError = true;
                    }
                    // Moderation status and comments are written only when the item supports
                    // content approval and the status does not come from the file.
                    if (item.IsContentApprovalEnabled() && _taskSettings.Metadata.FileContentApprovalStatus !=
                                MetadataContentApprovalStatusOptions.UseMetadataFromFile)
                    {
                        item.SetValue(SharePointStaticFields.ModerationStatus, _contentApprovalStatus.ToString());
                        item.SetValue(SharePointStaticFields.ModerationComments, _contentApprovalStatusComment);
                    }
                }
                else
                {
                    // Reached when the service check failed and the SharePoint2013 exception above
                    // does not apply.
                    _isContentApprovalError = true;
                    _contentApprovalStatusErrorDescription = AppendActionString(Uphold.NotImported,
                                                                    _contentApprovalStatusErrorDescription);
                }

                bool HasMetadataMapping = false;
                if (_mappingSettings != null)
                {
                    // One mapping column of type SpecificValue (compared ignoring case) is enough
                    // to run SetSpecificValues for the whole item.
                    foreach (MappingColumns columns in _mappingSettings.ColumnMapping.Columns)
                    {
                        if (String.Equals(columns.type, MappingTypes.SpecificValue, System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            HasMetadataMapping = true;
                            break;
                        }
                    }
                }
                if (HasMetadataMapping)
                {
                    // Unlike metadata and function values, specific values are applied even when
                    // no row was found for this file, and _metadataRow is passed as it stands.
                    dynamicSpecificValueErrorDescription = SetSpecificValues(item,
                                _metadataRow, out _isMandatoryMetadataError, false);
                    _metadataErrorDescription = AppendActionString(_metadataErrorDescription,
                                                    dynamicSpecificValueErrorDescription);
                    _isMetadataError = (_isMetadataError || (_metadataErrorDescription != String.Empty));
                }

                bool HasFunction = false;
                if (_mappingSettings != null)
                {
                    // Same scan as above, looking for a Function-type mapping column.
                    foreach (MappingColumns columns in _mappingSettings.ColumnMapping.Columns)
                    {
                        if (String.Equals(columns.type, MappingTypes.Function, System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            HasFunction = true;
                            break;
                        }
                    }
                }
                if (HasFunction)
                {
                    // Function values need a found row, just like SetMetadataValues.
                    if (_isMetatdataEntryAvailable && _metadataRow != null)
                    {
                        dynamicFunctionErrorDescription = SetFunctionValues(item,
                                    _metadataRow, out _isMandatoryMetadataError, false);
                        _metadataErrorDescription = AppendActionString(_metadataErrorDescription,
                                                        dynamicFunctionErrorDescription);
                        _isMetadataError = (_isMetadataError || (_metadataErrorDescription != String.Empty));
                    }
                }
            }
            foundRows = null;
        }


        /// <summary>
        /// Checks every required field of the destination list that belongs to the destination
        /// content type, has an empty DefaultValue and is not among the _listCache.AllFields
        /// values. Each such field left empty on the item sets _isMandatoryMetadataError. Nothing
        /// is checked when _destinationContentType is null.
        /// </summary>
        private void CheckMandatoryColumnState(AllListManager.ListItem item)
        {
            // Closes any earlier text first. For example, "X" becomes "X.\r\n", and two empty
            // required columns then add "The column 'A' is mandatory.\r\nThe column 'B' is
            // mandatory.".
            if (_metadataErrorDescription != String.Empty && !_metadataErrorDescription.EndsWith("\r\n"))
                _metadataErrorDescription += ".\r\n";
            if (_destinationContentType != null)
            {
                try
                {
                    foreach (AllListManager.Field columns in _destinationList.GetFields())
                    {
                        if (columns != null)
                        {
                            if (columns.Required)
                            {
                                if (_destinationContentType.AvailableFields.Contains(columns.InternalName)
                                    && (columns.DefaultValue == string.Empty))
                                {
                                    if (!_listCache.AllFields.ContainsValue(columns))
                                    {
                                        if (item != null && HasEmptyValue(item, columns.InternalName))
                                        {
                                            _isMandatoryMetadataError = true;
                                            if (_metadataErrorDescription != string.Empty && !_metadataErrorDescription.EndsWith("\r\n"))
                                                _metadataErrorDescription += "\r\n";
                                            _metadataErrorDescription = _metadataErrorDescription + "The column '" + columns.Title + "' is mandatory.";
                                            _isMetadataError = ((_isMetadataError) || (_metadataErrorDescription != String.Empty));
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // An exception is logged and swallowed, so any flags and messages already set
                    // for earlier fields remain.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Exceptional.InvalidRuleMetadata, "An error occurred while checking mandatory columns.", new object[] { InformationText.Exception, ex.Message });
                }
            }
        }

        /// <summary>
        /// Returns true when the value is null or its text is empty. A read that throws also counts
        /// as empty, so an unreadable required field is reported as missing.
        /// </summary>
        private bool HasEmptyValue(AllListManager.ListItem item, string internalName)
        {
            bool returnValue = true;
            try
            {
                returnValue = (item.GetValue(internalName) == null || string.IsNullOrEmpty(item.GetValue(internalName).ToString()));
            }
            catch (Exception ex)
            {
                returnValue = true;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Exceptional.AssignmentFailure, "Unable set the value to column", ex.Message);
            }
            return returnValue;
        }

        /// <summary>
        /// Returns true only when the rule allows the action, CanAllowToUpdate is false and no
        /// mandatory-column error was found. On the false paths it records status, remarks and
        /// counters, then calls TrackUpdateProcess and UpdateImportProcessUI. The preparation calls
        /// run in a fixed order, and AssignMetadata must come before CheckMandatoryColumnState
        /// because the check reads values it sets.
        /// </summary>
        private bool PrepareListItem(AllListManager.ListItem item, string absoluteSourceFilePath)
        {
            InitializeItem();
            FetchBaseUrlAndReferenceValue(item);
            GatherDestinationListItemInformation(item);
            PrepareMetadataRule();
            AssignMetadata(item, absoluteSourceFilePath);
            PrepareImportConditionQueryForLastImportOption();
            CheckMandatoryColumnState(item);

            // Starts as ErrorOccurred, so when validation is not allowed to run, the failure path
            // below treats the item as a rule error and not as "condition not met".
            MetadataRuleValidationResult validationResult = MetadataRuleValidationResult.ErrorOccurred;
            string invalidityReason = "";

            // With no import or delete condition configured, the item is always allowed.
            if (_applyImportCondition || _applyDeleteCondition)
            {
                if (_doesRuleAllowToValidate)
                {
                    validationResult = ValidateMetadataRule(out invalidityReason);
                    if (validationResult == MetadataRuleValidationResult.Satisfied)
                    {
                        // A satisfied rule allows the action only when the matching update or
                        // delete setting says "act if satisfied".
                        if ((_taskType == TaskKnowing.HTML && _action == ItemActionOptions.Delete) ?
                                _taskSettings.DeleteRuleSettings.ImportIfRuleSatisfied :
                                _taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied)
                        {
                            // When the setting does not match, _doesRuleAllowToImport is left at
                            // the value it already had.
                            _doesRuleAllowToImport = true;
                        }
                    }
                    else if (validationResult == MetadataRuleValidationResult.Unsatisfied)
                    {
                        // An unsatisfied rule allows the action when the relevant setting says
                        // "act only if satisfied" is off. Delete settings are used only for HTML
                        // tasks with the Delete action; DeleteAll and other task types use the
                        // update settings.
                        if (_taskType == TaskKnowing.HTML)
                        {
                            if (_action == ItemActionOptions.Delete)
                            {
                                if (!_taskSettings.DeleteRuleSettings.ImportIfRuleSatisfied)
                                    _doesRuleAllowToImport = true;
                            }
                            else
                            {
                                if (!_taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied)
                                    _doesRuleAllowToImport = true;
                            }
                        }
                        else
                        {
                            if (!_taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied)
                                _doesRuleAllowToImport = true;
                        }
                    }
                    else if (validationResult == MetadataRuleValidationResult.ErrorOccurred)
                    {
                        _doesRuleAllowToImport = false;
                    }
                }
                else
                {
                    _doesRuleAllowToImport = false;
                }
            }
            else
            {
                _doesRuleAllowToImport = true;
            }

            // A blocked item takes one of two outcomes. A rule error adds to _fileErrors and sets
            // NotImported or NotDeleted. A rule that is simply not met adds to _filesIgnored and
            // sets Ignored or NotDeleted.
            if (!_doesRuleAllowToImport)
            {
                if (validationResult == MetadataRuleValidationResult.ErrorOccurred)
                {
                    _actionResult = ResultCode.PrepareImportRuleFailure;
                    _fileErrors = (_fileErrors + 1);
                    if (_action == ItemActionOptions.Delete || _action == ItemActionOptions.DeleteAll)
                    {
                        _actionStatus = ActionStatus.NotDeleted;
                    }
                    else
                    {
                        _actionStatus = ActionStatus.NotImported;
                    }
                    if (_doesRuleAllowToValidate)
                    {
                        // Remarks carry the validator's reason when validation ran, and otherwise
                        // _prepareInternalRuleError.
                        _actionRemarks = invalidityReason;
                    }
                    else
                    {
                        _actionRemarks = _prepareInternalRuleError;
                    }
                }
                else
                {
                    // Records the item's base object text as the destination file version for the
                    // ignored entry.
                    _actionDestinationFileVersion = item.GetBaseObject().ToString();
                    _actionResult = ResultCode.MetadataConditionNotSatisfied;
                    if (_action == ItemActionOptions.Delete || _action == ItemActionOptions.DeleteAll)
                    {
                        _actionStatus = ActionStatus.NotDeleted;
                    }
                    else
                    {
                        _actionStatus = ActionStatus.Ignored;
                    }
                    _filesIgnored = (_filesIgnored + 1);
                }
            }

            // Each collected description is passed with its error flag, which presumably decides
            // whether it is reported as an error or a warning.
            SetErrorOrWarningMessage(_contentTypeErrorDescription, _isContentTypeError);
            SetErrorOrWarningMessage(_contentApprovalStatusErrorDescription, _isContentApprovalError);
            SetErrorOrWarningMessage(_createdDateErrorDescription, _isCreatedDateError);
            SetErrorOrWarningMessage(_modifiedDateErrorDescription, _isModifiedDateError);
            SetErrorOrWarningMessage(_createdByErrorDescription, _isCreatedByError);
            SetErrorOrWarningMessage(_modifiedByErrorDescription, _isModifiedByError);

            // Applies when a metadata table exists but held no row for this file. The prefix is
            // NotImported when the item is blocked or has a mandatory or system-users error, and
            // ImportButFailedMetadata otherwise.
            if (_isMetadataError && !_isMetatdataEntryAvailable && _metadataTable != null)
            {
                if (!_doesRuleAllowToImport || _isMandatoryMetadataError || _isSystemUsersError)
                {
                    _metadataErrorDescription = AppendActionString(Uphold.NotImported, _metadataErrorDescription);
                }
                else
                {
                    _metadataErrorDescription = AppendActionString(Uphold.ImportButFailedMetadata, _metadataErrorDescription);
                }
            }

            if (_isMetadataError && (_metadataErrorDescription != string.Empty))
            {
                // The extraction-error flag is set only when a row was actually available for this
                // file.
                if (!_doesContainMetadataExtractionError && _isMetatdataEntryAvailable)
                {
                    _doesContainMetadataExtractionError = true;
                }
                // Appends ".\r\n" to close any existing remarks before the metadata failure text
                // is added.
                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith("\r\n"))
                {
                    _actionRemarks += ".\r\n";
                }
                _actionRemarks = _actionRemarks + "Metadata extraction failed, " + _metadataErrorDescription;
                TrackMetadataErrorActivityLog(_metadataRow, _metadataErrorDescription);
            }

            // Blocked items and items for which CanAllowToUpdate is true both stop here with
            // false, after tracking and a UI update.
            if (!_doesRuleAllowToImport || CanAllowToUpdate)
            {
                TrackUpdateProcess();
                UpdateImportProcessUI();
                return false;
            }
            if (_isMandatoryMetadataError)
            {
                _fileErrors++;
                _actionResult = ResultCode.MetadataMandatoryColumnError;
                _actionStatus = ActionStatus.NotImported;
                // A mandatory-column error replaces all remarks collected so far with a fixed
                // message and counts as a file error.
                _actionRemarks = "Metadata extraction failed, Mandatory metadata not assigned.";
                _actionInfo = string.Empty;
                TrackUpdateProcess();
                UpdateImportProcessUI();
                return false;
            }
            return true;
        }

        /// <summary>
        /// Attaches every path in the semicolon-separated _attachmentValue to the item inside one
        /// transaction, which the finally block commits only when it was started, even after an
        /// exception. Byte totals grow in _totalSize for everything attempted and in _exportedSize
        /// only for what succeeded.
        /// </summary>
        private void UploadAttachment(AllListManager.ListItem item)
        {
            FileInfo fileInfo = null;
            DirectoryInfo directoryInfo = null;
            StringBuilder mainErrorString = new StringBuilder();
            String subErrorString = "";
            string returnErrorMessage = string.Empty;
            bool isTransactionStarted = false;
            try
            {
                if (!string.IsNullOrEmpty(_attachmentValue))
                {
                    // The transaction is kept only when the item's service family is not
                    // SharePoint2013 and AddAttachmentRegardlessOfVersions is off.
                    bool keepTransaction = ((item.GetServiceVersionFamily() != SPVersionFamily.SharePoint2013)) &&
                                            (!_taskSettings.FileOptions.AddAttachmentRegardlessOfVersions);
                    isTransactionStarted = item.StartTransaction(keepTransaction);
                    if (isTransactionStarted)
                    {
                        // Empty segments are skipped. For example, "C:\docs;C:\a.txt;" gives one
                        // folder, one file and an ignored empty segment.
                        foreach (string fileOrFolderPath in _attachmentValue.Split(new[] { ';' }))
                        {
                            if (!string.IsNullOrEmpty(fileOrFolderPath))
                            {
                                directoryInfo = new DirectoryInfo(fileOrFolderPath);
                                if (directoryInfo != null && directoryInfo.Exists)
                                {
                                    // Folder size is the recursive sum of files without the System
                                    // attribute. The same sum is added to _exportedSize only when
                                    // the whole folder succeeded, so a single failed file means
                                    // none of that folder's bytes count as exported.
                                    _totalSize = _totalSize + new DirectoryInfo(fileOrFolderPath)
                                        .EnumerateFiles("*", SearchOption.AllDirectories).Where(file => (
                                            (file.Attributes & FileAttributes.System) != FileAttributes.System &&
                                                file.Directory != null)).Sum(file => file.Length);
                                    AddAttachmentFolder(item, directoryInfo.FullName, out subErrorString);

                                    if (string.IsNullOrEmpty(subErrorString))
                                    {
                                        _exportedSize = _exportedSize + new DirectoryInfo(fileOrFolderPath)
                                            .EnumerateFiles("*", SearchOption.AllDirectories).Where(file => (
                                                (file.Attributes & FileAttributes.System) != FileAttributes.System &&
                                                    file.Directory != null)).Sum(file => file.Length);
                                    }

                                    if (!string.IsNullOrEmpty(subErrorString))
                                        mainErrorString.AppendLine(subErrorString);
                                }
                                else
                                {
                                    // Any path that is not an existing folder is treated as a
                                    // file. A missing file adds no size and is reported by
                                    // AddAttachment.
                                    fileInfo = new FileInfo(fileOrFolderPath);
                                    // A missing file adds nothing to the total, and AddAttachment
                                    // returns the "not found" message for it.
                                    _totalSize = _totalSize + (fileInfo.Exists ? fileInfo.Length : 0);
                                    returnErrorMessage = AddAttachment(item, fileInfo);
                                    if (string.IsNullOrEmpty(returnErrorMessage))
                                    {
                                        // Reached only on success, which requires the file to
                                        // exist, so Length is read from an existing file.
                                        _exportedSize = _exportedSize + fileInfo.Length;
                                    }

                                    if (!string.IsNullOrEmpty(returnErrorMessage))
                                        mainErrorString.AppendLine(returnErrorMessage);
                                }
                            }
                        }
                    }
                    else
                    {
                        // If no transaction could be started, no path is attached and only this
                        // remark is added.
                        _actionRemarks = AppendActionString(_actionRemarks, Uphold.UnableToCheckInFile);
                    }
                    if (mainErrorString.Length > 0)
                    {
                        _actionRemarks = AppendActionString(_actionRemarks,
                            "File(s) could not be attached to the item.");
                        // Each collected error line is appended below the generic message, and the
                        // whole text is closed with a period and logged.
                        _actionRemarks = _actionRemarks + "\r\n" + mainErrorString.ToString() + ".";
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Exceptional.FileUploadFailure,
                            "Uploading attachment to " + _actionItemType + " failed.", _actionRemarks);
                    }
                }
            }
            catch (Exception ex)
            {
                // An unexpected exception is only logged, so _actionRemarks does not mention it.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Exceptional.CheckInFailure, "Unable to add file.", ex.Message);
            }
            finally
            {
                fileInfo = null;
                directoryInfo = null;
                if (isTransactionStarted)
                    item.CommitChanges();
            }
        }

        /// <summary>
        /// Attaches the files inside folderPath and its subfolders. errorMessage is empty on full
        /// success, or holds one line per failed file.
        /// </summary>
        private void AddAttachmentFolder(AllListManager.ListItem item, string folderPath, out string errorMessage)
        {
            // Attaches each file returned by a recursive Directory.GetFiles. One failing file does
            // not stop the rest; each failure adds a line to errorMessage.
            string[] filePaths = null;
            string message = string.Empty;
            FileInfo fileInfo = null;
            StringBuilder errorString = new StringBuilder();
            try
            {
                filePaths = System.IO.Directory.GetFiles(folderPath, "*", SearchOption.AllDirectories);
                // Set before the loop so the out parameter has a value on every normal path; the
                // catch block assigns it on exceptions.
                errorMessage = string.Empty;
                if (filePaths != null && filePaths.Length != 0)
                {

                    foreach (string fPath in filePaths)
                    {
                        fileInfo = new FileInfo(fPath);
                        message = AddAttachment(item, fileInfo);
                        if (!string.IsNullOrEmpty(message))
                        {
                            errorString.AppendLine(message);
                        }
                    }
                    // AppendLine ends every collected message with a newline, so a non-empty
                    // result always ends in one.
                    errorMessage = errorString.ToString();
                }
                else
                {
                    // An empty folder counts as a failure, so UploadAttachment reports it and adds
                    // none of its bytes to _exportedSize.
                    errorMessage = "There are no files / subfolders in the specified folder path.";
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Exceptional.CheckInFailure, 
                                                             "There are no files.", 
                                                             "There are no files / subfolders in the specified folder path.", 
                                                             folderPath, 
                                                             item.GetListItemIdentity());                
                }
            }
            catch (Exception ex)
            {
                // Any exception, such as a missing or inaccessible folder, becomes the whole error
                // message.
                errorMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Exceptional.FileUploadFailure, "Uploading attachment to folder " + folderPath + " failed.", ex.Message);
            }
        }

        /// <summary>
        /// Returns an empty string on success and a message otherwise. Only successful uploads are
        /// counted in product usage statistics, with the file size in bytes and a count of one.
        /// </summary>
        private string AddAttachment(AllListManager.ListItem item, FileInfo fileInfo)
        {
            FileStream fs = null;
            string returnMessage = string.Empty;
            byte[] bytes = null;
            double size = 0;

            try
            {
                if (fileInfo != null && fileInfo.Exists)
                {
                    // FileShare.ReadWrite lets the file be read even while another process has it
                    // open for writing.
                    using (fs = File.Open(fileInfo.FullName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                    {
                        size = fs.Length;
                        // 2147483647 is int.MaxValue, the largest count ReadBytes accepts after
                        // the cast below. Files below that size go through _x64updater when
                        // IsRomWSAccessible is true, and all other files are streamed with
                        // item.CheckIn.
                        if (2147483647 > fs.Length && IsRomWSAccessible)
                        {
                            using (BinaryReader br = new BinaryReader(fs))
                            {
                                // The whole file is read into memory before the upload call.
                                bytes = br.ReadBytes((int)fs.Length);
                                returnMessage = _x64updater.AddAttachment(item, fileInfo.Name, bytes);

                                if (!string.IsNullOrEmpty(returnMessage))
                                {
                                    returnMessage = returnMessage + " File " + fileInfo.Name + " might not have been uploaded successfully.";
                                }
                                // Releases the reference to the buffer as soon as the call
                                // returns.
                                bytes = null;
                            }
                        }
                        else
                        {
                            returnMessage = item.CheckIn(fileInfo.Name, fs);

                            if (!string.IsNullOrEmpty(returnMessage))
                            {
                                returnMessage = returnMessage + " File " + fileInfo.Name + " might not have been uploaded successfully.";
                            }
                        }
                    }

                    if (!string.IsNullOrEmpty(returnMessage))
                    {
                        // Logs with the full path and the item identity so each failed file can be
                        // traced.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Exceptional.FileUploadFailure, "Uploading attachment to " + _actionItemType + " failed.", returnMessage, fileInfo.FullName, item.GetListItemIdentity());
                    }
                    else
                    {
                        //Product usage statistics: Updating files information in task properties
                        ProductStatisticsManager.CreateInstance();
                        ProductStatisticsManager.IncrementFileCount(_taskName, _taskType, size, 1, _taskSettings.CreatedOn);
                        ProductStatisticsManager.Save();
                    }
                }
                else
                {
                    // A file that does not exist is reported as a message, not as an exception.
                    returnMessage = "File " + StringFormat.Quotes(fileInfo.FullName) + " was not found.";
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Exceptional.FileUploadFailure,
                        "Uploading attachment to " + _actionItemType + " failed.", new object[]{"File not found."
                        , fileInfo.FullName, item.GetListItemIdentity()});
                }
            }
            catch (Exception ex)
            {
                // Exceptions are turned into a returned message, so callers only have to check for
                // a non-empty string.
                returnMessage = "Unable to upload file " + StringFormat.Quotes(fileInfo.FullName) + ". " + ex.Message + ".";
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Exceptional.FileUploadFailure,
                    "Uploading attachment to " + _actionItemType + " failed.", new object[]{ex.Message
                    , fileInfo.FullName, item.GetListItemIdentity()});
            }
            finally
            {
                if (fs != null)
                {
                    // The using block has already disposed the stream on normal paths; this
                    // handles the case where an exception struck before or during File.Open's
                    // using block.
                    fs.Dispose();
                    fs.Close();
                    fs = null;
                }
                fileInfo = null;
            }
            return returnMessage;
        }

        /// <summary>
        /// Sets the item's file name field to newName. An empty name does nothing and returns true.
        /// A name containing a backslash is refused with a remark but still returns true. A false
        /// result from SetValue or any exception sets NameConflict.
        /// </summary>
        private bool Rename(AllListManager.ListItem item, string newName)
        {
            bool result = true;
            string message = string.Empty;
            try
            {
                if (!string.IsNullOrEmpty(newName))
                {
                    if (newName.Contains("\\"))
                    {
                        // Here the new text is the first argument and _actionRemarks the second,
                        // the reverse of the other AppendActionString calls in this file.
                        _actionRemarks = AppendActionString("File name " + StringFormat.Quotes(newName) + "cannot contain backslash (\\) character.",
                                                                _actionRemarks);
                    }
                    else
                    {
                        result = item.SetValue(SharePointStaticFields.FieldName, newName);
                        if (result)
                            _actionStatus = "Imported, file name " + StringFormat.Quotes(newName);
                    }
                }
            }
            catch (SoapException ex)
            {
                // For SOAP faults, the detail text is preferred because it usually holds the
                // server's own message; the exception message is used when there is no detail.
                message = ex.Detail != null ? ex.Detail.InnerText : ex.Message;
                result = false;
            }
            catch (Exception ex)
            {
                message = ex.Message;
                result = false;
            }
            finally
            {
                // Runs for both a false return from SetValue and a caught exception. Remarks are
                // extended only when an exception supplied a message.
                if (result == false)
                {
                    _actionResult = ResultCode.NameConflict;
                    _actionStatus = "File could not be renamed " + StringFormat.Quotes(newName);
                    if (message != string.Empty)
                    {
                        _actionRemarks = AppendActionString(_actionRemarks, message);
                    }
                }
            }
            return result;
        }
    }
}
