/*
 * Prepares one destination folder for import, update or delete in a task run. PrepareFolder sets
 * the order: it reads the folder's own properties, finds the folder's metadata row, and applies
 * content type, dates, users, approval status and mapped values. It then checks required columns,
 * evaluates the import or delete rule, and decides whether the folder goes on. Nearly all state is
 * carried in instance fields shared with the rest of the partial class, so later steps read flags
 * and error text that earlier steps set. Most failures are logged and folded into error or warning
 * text rather than thrown, and the boolean from PrepareFolder tells the caller whether to
 * continue.
 */
namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    using System;
    using System.Data;
    using System.Runtime.CompilerServices;
    using Pelvera.DMS;
    using Pelvera.DMS.Controls;
    using Pelvera.DMS.DocumentTransfer;
    using Pelvera.DMS.ExcelManagement;
    using Pelvera.DMS.MetadataMapping;
    using Pelvera.DMS.TaskSchedule;
    using Pelvera.Dockit.AllList.Updating.ListManagement;
    using Pelvera.Dockit.AllList.Updating.Model;
    using Pelvera.Dockit.AllList.Updating.ProcessManagement.Outlook;
    using Pelvera.Dockit.AllList.Updating.ProcessManagement.RemoteManagement;
    using Pelvera.Dockit.AllList.Updating.ProcessManagement.SecuredRemoteManagement;
    using Pelvera.Dockit.AllList.Updating.TaskReport;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.Windows.Application.Logging;
    using Pelvera.Windows.Application.Text;
    using Pelvera.XPlica.Exporting.XPlicaListManagement12;

    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Methods(Private)

        #region Folder

        private void GatherDestinationFolderInformation(Folder folder)
        {
            // Defaults used when the folder does not exist or reading it fails: created time is
            // now, modified time is DateTime.MinValue, and every text value is empty.
            // AssignMetadata later passes these fields as the folder's default values.
            this._folderCreatedTime = DateTime.Now;
            this._folderModifiedTime = DateTime.MinValue;

            this._folderCreatedUser = string.Empty;
            this._folderModifiedUser = string.Empty;
            this._folderName = string.Empty;
            this._folderContentTypeName = string.Empty;
            this._folderApprovalStatus = string.Empty;

            // An exception partway through the block leaves the fields read so far set from the
            // folder and the rest at the defaults above. The exception is only logged.
            try
            {
                //Gathering destination folder information.
                if (folder.Exists)
                {
                    this._folderCreatedTime = folder.CreatedTime;
                    this._folderModifiedTime = folder.ModifiedTime;
                    this._folderName = folder.Name;
                    this._folderContentTypeName = folder.ContentTypeName;
                    this._folderApprovalStatus = folder.ApprovalStatus;
                    // User fields come from the CreatedBy and ModifiedBy values through
                    // TaskManagerBase.GetUserName, not from the raw property values.
                    this._folderCreatedUser = TaskManagerBase.GetUserName(folder.CreatedBy);
                    this._folderModifiedUser = TaskManagerBase.GetUserName(folder.ModifiedBy);

                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(i.lz(), i.pf(), ex.Message);
            }
        }

        #endregion

        #region Metadata

        /// <summary>
        /// gets the metadata row associated with the folder.
        /// </summary>
        /// <param name="absoluteSourceFolderPath"></param>
        private System.Data.DataRow[] GetMetadataRowForFolder(string absoluteSourceFolderPath)
        {
            // Stays null when nothing matches or an exception is caught, so callers must handle
            // both null and an empty array.
            System.Data.DataRow[] foundRows = null;
            try
            {
                if ((this._metadataTable != null))
                {
                    // With a batch file used as the lookup file, the lookup's first content row is
                    // returned for every folder whatever its path. An empty lookup table throws
                    // here, the exception is logged, and the result is null.
                    if ((this._taskSettings.IsBatchFileUsedAsLookupFile))
                    {

                        foundRows = new DataRow[] { this._taskSettings.Lookup.ContentTable.Rows[0] };
                    }
                    else
                    {

                        // Filters the metadata table with the expression format from i.pd(), with
                        // the source path wrapped by StringFormat.Quotes. Select returns an empty
                        // array when no row matches.
                        foundRows = this._metadataTable.Select(string.Format(i.pd(), StringFormat.Quotes(absoluteSourceFolderPath)));
                    }
                }
                else if ((this._taskType == i.к() && this._folderMetadataTable != null && this._folderMetadataTable.Rows.Count > 0))
                {

                    foundRows = new global::System.Data.DataRow[] { this._folderMetadataTable.Rows[0] };
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(i.bx(), i.pe(), ex.Message, absoluteSourceFolderPath);
            }

            return foundRows;
        }

        /// <summary>
        /// Fills the metadata rule row and writes metadata onto the target folder. It relies on
        /// GatherDestinationFolderInformation having already filled the _folder* fields, and it
        /// adds to _metadataErrorDescription and the error flags rather than clearing them.
        /// </summary>
        private void AssignMetadata(Folder targetFolder)
        {
            DataRow[] dataRows = null;
            dataRows = this.GetMetadataRowForFolder(targetFolder.SourcePath);
            // The two branches differ only in that task type i.қ() also copies the found row into
            // the metadata rule row. Both branches flag a missing row as an error only when a
            // metadata table exists, so a task without one raises no error.
            if ((this._taskType == i.қ()))
            {
                //Check Learning Metadata
                if (((dataRows == null) || (dataRows.Length == 0)))
                {
                    if ((this._metadataTable != null))
                    {
                        this._isMetatdataEntryAvailable = false;
                        this._isMetadataError = true;
                    }
                }
                else
                {

                    this._isMetatdataEntryAvailable = true;
                    this._metadataRow = dataRows[0];
                    this.CopyMetadataRowIntoMetadataRuleRow(this._metadataRow);
                }

                // Passes the folder values gathered earlier together with the fixed arguments 0,
                // string.Empty and true.
                this.CopyDefaultValueIntoMetadataRuleRow(this._folderCreatedTime, this._folderModifiedTime, 0, this._folderName,
                    this._folderContentTypeName, this._folderApprovalStatus, string.Empty, this._folderCreatedUser, this._folderModifiedUser, this._listType, this._baseType, true);
            }
            else
            {

                //Check Metadata
                if (((dataRows == null) || (dataRows.Length == 0)))
                {
                    if ((this._metadataTable != null))
                    {

                        this._isMetatdataEntryAvailable = false;
                        this._isMetadataError = true;
                    }
                }
                else
                {

                    this._isMetatdataEntryAvailable = true;
                    this._metadataRow = dataRows[0];
                }

                this.CopyDefaultValueIntoMetadataRuleRow(this._folderCreatedTime, this._folderModifiedTime, 0, this._folderName,
                    this._folderContentTypeName, this._folderApprovalStatus, string.Empty, this._folderCreatedUser, this._folderModifiedUser, this._listType, this._baseType, true);
            }

            // Custom columns are copied for every action. Everything after this, including content
            // type, dates, users, approval and mapped values, is skipped for a Delete action.
            this.CopyCustomColumnsIntoMetadataRuleRow(targetFolder);

            if (this._action != ItemActionOptions.Delete)
            {
                if (this._taskSettings.TaskType == i.к())
                {
                    this.AssignContentType(targetFolder);
                }
                else if (!((this._mappingSettings == null)))
                {
                    //If it is not a new learning task, the batch file settings will be available and 
                    //by using that create a content type in a batch to batch scenario
                    this.AssignContentType(targetFolder);
                }

                // Values from the metadata row are written only when a row was found for this
                // folder. Any error text is appended to what earlier steps produced and sets
                // _isMetadataError.
                if ((this._isMetatdataEntryAvailable && (this._metadataRow != null)))
                {
                    string setMetadataErrorDescription = string.Empty;
                    setMetadataErrorDescription = this.SetMetadataValues(targetFolder, this._metadataRow, out this._isMandatoryMetadataError);
                    this._metadataErrorDescription = this.AppendActionString(this._metadataErrorDescription, setMetadataErrorDescription);
                    this._isMetadataError = (this._isMetadataError || (this._metadataErrorDescription != string.Empty));
                }
                // this one is created date and modified date
                
                if ((this._taskType == i.к()))
                {
                    // Task type i.к() uses the date settings already in _taskSettings. The other
                    // branch first overwrites those settings with the mapping settings' folder
                    // date options, and the overwritten values stay in _taskSettings after this
                    // call.
                    this.SetSystemDates(targetFolder);
                }
                else if (!((this._mappingSettings == null)))
                {

                    // If it is not a new learning task, One can not import the created date and modified deletesystem column using metadata, user wants to import created date and modified date columns from batch to batch the below techinque is used.

                    // But user has option, they can map metadata from embedded column to internal column then bydefault it will take values from embedded column in batch to batch scenario.


                    // Here what we have done is, assigned the import created date and modified date created in the task settings.
                    this._taskSettings.Metadata.ImportFolderCreatedDate = this._mappingSettings.MetadataSettings.ImportFolderCreatedDate;
                    this._taskSettings.Metadata.FolderCreatedDateOptions = this._mappingSettings.MetadataSettings.FolderCreatedDateOptions.ToTaskOption();
                    this._taskSettings.Metadata.FolderCreatedDate = this._mappingSettings.MetadataSettings.FolderCreatedDate;

                    this._taskSettings.Metadata.ImportFolderModifiedDate = this._mappingSettings.MetadataSettings.ImportFolderModifiedDate;
                    this._taskSettings.Metadata.FolderModifiedDateOptions = this._mappingSettings.MetadataSettings.FolderModifiedDateOptions.ToTaskOption();
                    this._taskSettings.Metadata.FolderModifiedDate = this._mappingSettings.MetadataSettings.FolderModifiedDate;
                    this.SetSystemDates(targetFolder);
                }

                // Follows the same pattern as the dates: task type i.к() keeps its own user
                // settings, and with mapping settings the folder created-by and modified-by
                // options are copied into _taskSettings.Metadata before SetSystemUsers runs.
                if ((this._taskType == i.к()))
                {
                    this.SetSystemUsers(targetFolder);
                }
                else if (!((this._mappingSettings == null)))
                {
                    this._taskSettings.Metadata.ImportFolderCreatedBy = this._mappingSettings.MetadataSettings.ImportFolderCreatedBy;
                    this._taskSettings.Metadata.FolderCreatedByOptions = this._mappingSettings.MetadataSettings.FolderCreatedByOptions.ToTaskOption();
                    this._taskSettings.Metadata.FolderCreatedBy = this._mappingSettings.MetadataSettings.FolderCreatedBy;

                    this._taskSettings.Metadata.ImportFolderModifiedBy = this._mappingSettings.MetadataSettings.ImportFolderModifiedBy;
                    this._taskSettings.Metadata.FolderModifiedByOptions = this._mappingSettings.MetadataSettings.FolderModifiedByOptions.ToTaskOption();
                    this._taskSettings.Metadata.FolderModifiedBy = this._mappingSettings.MetadataSettings.FolderModifiedBy;

                    this.SetSystemUsers(targetFolder);

                }



                // Applying content approval status

                this._contentApprovalStatusErrorDescription = "";
                this._haswarning = false;
                this._isContentApprovalError = false;
                if ((this._taskType == i.к()))
                {
                    this._contentApprovalStatusErrorDescription = this.CheckServiceStatusForContentApproval(true, this._destinationList);
                }
                else if (!((this._mappingSettings == null)))
                {
                    this._contentApprovalStatusErrorDescription = this.CheckServiceStatusForContentApproval(true, this._destinationList);
                    this._taskSettings.Metadata.FolderContentApprovalStatus = this._mappingSettings.MetadataSettings.FolderContentApprovalStatus.ToTaskOption();
                    this._taskSettings.Metadata.FolderContentApprovalStatusColumnName = this._mappingSettings.MetadataSettings.FolderContentApprovalStatusColumnName;
                    this._taskSettings.Metadata.FolderApproverCommentsOption = this._mappingSettings.MetadataSettings.FolderApproverCommentsOption.ToTaskOption();
                    this._taskSettings.Metadata.FolderContentApprovalStatusComment = this._mappingSettings.MetadataSettings.FolderContentApprovalStatusComment;

                }
                try
                {
                    // An empty description means the service check passed, so the configured
                    // approval status is applied. Otherwise the check's text is reported as an
                    // approval error in the else branch further down.
                    if ((this._contentApprovalStatusErrorDescription == ""))
                    {
                        switch (this._taskSettings.Metadata.FolderContentApprovalStatus)
                        {
                            case MetadataContentApprovalStatusOptions.UseHistory:

                                this._contentApprovalStatusErrorDescription = string.Empty;
                                this._contentApprovalStatus = SPContentApprovalStatusType.None;
                                this._contentApprovalStatusComment = string.Empty;
                                break;
                            case MetadataContentApprovalStatusOptions.UseColumn:
                                // When no metadata row exists, UseColumn changes neither the
                                // status nor the comment, so they keep the values they held before
                                // this call.
                                if (((dataRows != null)
                                                && (dataRows.Length != 0)))
                                {
                                    if (dataRows[0].Table.Columns.Contains(this._taskSettings.Metadata.FolderContentApprovalStatusColumnName))
                                    {
                                        this._contentApprovalStatusErrorDescription = this.SetContentApprovalStatus(dataRows[0][this._taskSettings.Metadata.FolderContentApprovalStatusColumnName].ToString(), true);
                                    }
                                    else
                                    {
                                        // A missing status column is reported as i.mr() plus the
                                        // column name plus i.ms(), and this later enters the
                                        // alternate-status retry below.
                                        this._contentApprovalStatusErrorDescription = (i.mr() + (this._taskSettings.Metadata.FolderContentApprovalStatusColumnName + i.ms()));
                                    }

                                    this._contentApprovalStatusComment = string.Empty;
                                }
                                break;
                            default:
                                this._contentApprovalStatusErrorDescription = string.Empty;
                                this._contentApprovalStatus = this._taskSettings.Metadata.FolderContentApprovalStatus.ToServiceStatus();
                                this._contentApprovalStatusComment = string.Empty;
                                break;
                        }
                        // The comment option is skipped for UseHistory, which has already cleared
                        // the comment.
                        if ((this._taskSettings.Metadata.FolderContentApprovalStatus != MetadataContentApprovalStatusOptions.UseHistory))
                        {
                            switch (this._taskSettings.Metadata.FolderApproverCommentsOption)
                            {

                                case MetadataApproverCommentOptions.UseDefault:

                                    this._contentApprovalStatusComment = string.Empty;
                                    break;
                                case MetadataApproverCommentOptions.UseColumn:

                                    // FolderContentApprovalStatusComment holds a column name here.
                                    // When there is no row or no such column, the comment keeps
                                    // its earlier empty value.
                                    if ((((dataRows != null)
                                                && (dataRows.Length != 0))
                                                && (dataRows[0].Table.Columns.Contains(this._taskSettings.Metadata.FolderContentApprovalStatusComment))))
                                    {
                                        this._contentApprovalStatusComment = dataRows[0][this._taskSettings.Metadata.FolderContentApprovalStatusComment].ToString();
                                    }
                                    break;
                                default:

                                    // For other options the setting is passed to
                                    // GetApproverComments instead of being used as a column name.
                                    this._contentApprovalStatusComment = this.GetApproverComments(this._taskSettings.Metadata.FolderContentApprovalStatusComment, true);
                                    break;
                            }
                        }

                        // A failed status is retried with the alternate status from the mapping
                        // settings. If that succeeds, the failure is kept only as a warning text.
                        // A task type with no mapping settings has no alternate status and takes
                        // the warning branch, as for the file.
                        if ((!string.IsNullOrEmpty(this._contentApprovalStatusErrorDescription)))
                        {
                            // The retry runs only when mapping settings exist and the alternate
                            // status is not equal to i.і() ignoring case. If the retry also fails,
                            // its error text replaces the first one and no warning is set, so it
                            // becomes an error below.
                            if ((this._mappingSettings != null) && (!string.Equals(this._mappingSettings.MetadataSettings.AlternateFolderContentApprovalStatus, i.і(), StringComparison.InvariantCultureIgnoreCase)))
                            {
                                this._contentApprovalStatusErrorDescription = this.SetContentApprovalStatus(this._mappingSettings.MetadataSettings.AlternateFolderContentApprovalStatus, true);
                                if (string.IsNullOrEmpty(this._contentApprovalStatusErrorDescription))
                                {
                                    this._haswarning = true;
                                    this._contentApprovalStatusErrorDescription = (i.nb() + (this._mappingSettings.MetadataSettings.AlternateFolderContentApprovalStatus + i.ox()));
                                }
                            }
                            else
                            {
                                this._haswarning = true;

                                // Without a usable alternate status, the warning text is chosen by
                                // whether the destination list has moderation enabled.
                                if (this._destinationList.EnableModerationStatus())
                                {
                                    this._contentApprovalStatusErrorDescription = i.oy();
                                }
                                else
                                {
                                    this._contentApprovalStatusErrorDescription = i.oz();
                                }
                            }
                        }

                        // Only a failure not turned into a warning is prefixed with i.pa() and
                        // flagged as an approval error. Warning text is kept without the flag and
                        // is reported later by PrepareFolder.
                        if ((!string.IsNullOrEmpty(this._contentApprovalStatusErrorDescription)))
                        {
                            if ((!this._haswarning))
                            {
                                this._contentApprovalStatusErrorDescription = this.AppendActionString(i.pa(), this._contentApprovalStatusErrorDescription);
                                this._isContentApprovalError = true;
                            }
                        }
                    }
                    else
                    {

                        this._contentApprovalStatusErrorDescription = this.AppendActionString(i.pa(), this._contentApprovalStatusErrorDescription);
                        this._isContentApprovalError = true;
                    }
                }
                catch (Exception ex)
                {
                    // An exception here is only logged, so the approval fields may be left partly
                    // updated.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(i.bx(), i.pb(), i.pc(), ex.Message);
                }


                // Scans the mapped columns for one whose type equals i.ґ() ignoring case and stops
                // at the first match. Without mapping settings the flag stays false.
                bool bSpecificColumnMappAvailable = false;
                if ((this._mappingSettings != null))
                {
                    foreach (MappingColumns column in this._mappingSettings.ColumnMapping.Columns)
                    {
                        if (string.Equals(column.type, i.ґ(), System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            bSpecificColumnMappAvailable = true;
                            break;
                        }
                    }
                }
                if (bSpecificColumnMappAvailable)
                {
                    string setMetadataErrorDescription = string.Empty;
                    // Each of the calls that pass _isMandatoryMetadataError as an out argument
                    // overwrites it. The last of SetMetadataValues, SetSpecificValuesforFolder and
                    // SetFunctionValuesforFolder to run decides its value, while their error texts
                    // accumulate.
                    setMetadataErrorDescription = this.SetSpecificValuesforFolder(targetFolder, this._metadataRow, out this._isMandatoryMetadataError);
                    this._metadataErrorDescription = this.AppendActionString(this._metadataErrorDescription, setMetadataErrorDescription);
                    this._isMetadataError = (this._isMetadataError || (this._metadataErrorDescription != string.Empty));
                }
                //added for function support
                bool bFurtherMappAvailable = false;
                // Same scan as above, but for mapped columns whose type equals i.ќ().
                if ((this._mappingSettings != null))
                {
                    foreach (MappingColumns column in this._mappingSettings.ColumnMapping.Columns)
                    {
                        if (string.Equals(column.type, i.ќ(), System.StringComparison.InvariantCultureIgnoreCase))
                        {
                            bFurtherMappAvailable = true;
                            break;
                        }
                    }
                }
                if (bFurtherMappAvailable)
                {
                    string setMetadataErrorDescription = string.Empty;
                    setMetadataErrorDescription = this.SetFunctionValuesforFolder(targetFolder, this._metadataRow, out this._isMandatoryMetadataError);
                    this._metadataErrorDescription = this.AppendActionString(this._metadataErrorDescription, setMetadataErrorDescription);
                    this._isMetadataError = (this._isMetadataError || (this._metadataErrorDescription != string.Empty));
                }
            }
            dataRows = null;
        }

        /// <summary>
        /// Checks mandatory column state.
        /// </summary>
        /// <param name="folder">The folder.</param>
        private void CheckMandatoryColumnStateForFolder(Folder folder)
        {
            // When earlier text exists and does not already end with i.cq(), i.ot() is appended
            // before any column messages.
            if ((this._metadataErrorDescription != string.Empty)
                        && !this._metadataErrorDescription.EndsWith(i.cq()))
            {
                this._metadataErrorDescription = (this._metadataErrorDescription + i.ot());
            }

            try
            {
                // Without a destination content type no column is checked and no mandatory error
                // is raised here.
                if ((this._destinationContentType != null))
                {
                    foreach (Field destinationActiveColumn in this._destinationList.Fields)
                    {
                        // A column counts only if it is required, belongs to the destination
                        // content type, has an empty default value, is not among the values of
                        // _listCache.AllFields, and has an empty value on a non-null folder. All
                        // five conditions must hold.
                        if (((destinationActiveColumn != null)
                                    && (destinationActiveColumn.Required
                                    && (this._destinationContentType.ContentColumns.Contains(destinationActiveColumn.InternalName)
                                    && ((((destinationActiveColumn.DefaultValue == string.Empty)
                                    && (!this._listCache.AllFields.ContainsValue(destinationActiveColumn)
                                    && ((folder != null)
                                    && this.HasEmptyValue(folder, destinationActiveColumn.InternalName))))))))))
                        {
                            this._isMandatoryMetadataError = true;
                            // Separates messages with i.cq() so that several missing columns
                            // accumulate as i.ej() plus the display name plus i.ou() each.
                            if ((this._metadataErrorDescription != string.Empty)
                                        && !this._metadataErrorDescription.EndsWith(i.cq()))
                            {
                                this._metadataErrorDescription = (this._metadataErrorDescription + i.cq());
                            }
                            this._metadataErrorDescription = (this._metadataErrorDescription + (i.ej() + (destinationActiveColumn.DisplayName + i.ou())));
                            this._isMetadataError = (this._isMetadataError || (this._metadataErrorDescription != string.Empty));
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(i.cc(), i.ov(), i.ow(), ex.Message);
            }
        }

        /// <summary>
        /// Determines whether [has empty value] [the specified folder].
        /// </summary>
        /// <param name="folder">The folder.</param>
        /// <param name="internalName">Name of the internal.</param>
        /// <returns>
        /// 	<c>true</c> if [has empty value] [the specified folder]; otherwise, <c>false</c>.
        /// </returns>
        private bool HasEmptyValue(Folder folder, string internalName)
        {
            bool bFlag = true;
            try
            {
                bFlag = ((folder.FieldValues[internalName] == null) || string.IsNullOrEmpty(folder.FieldValues[internalName].ToString()));
            }
            catch (Exception ex)
            {
                bFlag = true;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(i.la(), i.os(), ex.Message);
            }
            return bFlag;
        }

        /// <summary>
        /// Prepares the folder.
        /// </summary>
        /// <param name="targetFolder">The target folder.</param>
        private bool PrepareFolder(Folder targetFolder)
        {
            this.InitializeFolder();

            this.FetchBaseUrlAndReferenceValue(targetFolder);

            this.GatherDestinationFolderInformation(targetFolder);

            this.PrepareMetadataRule();

            this.AssignMetadata(targetFolder);

            this.PrepareImportConditionQueryForLastImportOption();

            this.CheckMandatoryColumnStateForFolder(targetFolder);

            // Starts as ErrorOccurred, so when the rule is not validated this value remains. That
            // matters only when import is not allowed further down.
            TaskRunnerCore.MetadataRuleValidationResult result = TaskRunnerCore.MetadataRuleValidationResult.ErrorOccurred;
            string errMessage = "";

            if ((this._applyImportCondition || this._applyDeleteCondition))
            {
                // When validation is not allowed, _doesRuleAllowToImport is not assigned in this
                // method and keeps the value it held before. If that value is false, the failure
                // is reported with _prepareInternalRuleError.
                if (this._doesRuleAllowToValidate)
                {
                    result = this.ValidateMetadataRule(out errMessage);
                    if ((result == TaskRunnerCore.MetadataRuleValidationResult.Satisfied))
                    {
                        // The setting used is DeleteRuleSettings only for task type i.к() with a
                        // Delete action, and UpdateRuleSettings otherwise. For example, a
                        // Satisfied result with ImportIfRuleSatisfied true allows import.
                        if ((((this._taskType == i.к()) && (this._action == ItemActionOptions.Delete)) ? this._taskSettings.DeleteRuleSettings.ImportIfRuleSatisfied : this._taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied))
                        {
                            this._doesRuleAllowToImport = true;
                        }
                    }
                    else if ((result == TaskRunnerCore.MetadataRuleValidationResult.NotSatisfied))
                    {
                        if ((this._taskType == i.к()))
                        {
                            if ((this._action == ItemActionOptions.Delete))
                            {
                                if ((!this._taskSettings.DeleteRuleSettings.ImportIfRuleSatisfied))
                                {
                                    this._doesRuleAllowToImport = true;
                                }
                            }
                            else
                            {

                                if ((!this._taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied))
                                {
                                    this._doesRuleAllowToImport = true;
                                }
                            }
                        }
                        else
                        {

                            if ((!this._taskSettings.UpdateRuleSettings.ImportIfRuleSatisfied))
                            {
                                this._doesRuleAllowToImport = true;
                            }
                        }
                    }
                    else if ((result == TaskRunnerCore.MetadataRuleValidationResult.ErrorOccurred))
                    {
                        this._doesRuleAllowToImport = false;
                    }
                }
                else
                {
                    this._doesRuleAllowToValidate = false;
                }
            }
            else
            {

                // With no import or delete condition to apply, the folder is always allowed
                // through the rule check.
                this._doesRuleAllowToImport = true;
            }


            if ((!this._doesRuleAllowToImport))
            {
                // A rule error records -704 with the validation message, or with
                // _prepareInternalRuleError when validation was not allowed. An evaluated rule
                // that blocks the folder records 20 and counts it in _filesIgnored.
                if ((result == TaskRunnerCore.MetadataRuleValidationResult.ErrorOccurred))
                {
                    this._actionResult = -704;
                    this._actionStatus = i.oj();
                    if (this._doesRuleAllowToValidate)
                    {
                        this._actionRemarks = errMessage;
                    }
                    else
                    {
                        this._actionRemarks = this._prepareInternalRuleError;
                    }
                }
                else
                {

                    this._actionResult = 20;
                    this._actionStatus = i.ok();
                    this._filesIgnored = (this._filesIgnored + 1);
                }
            }

            // Each description is passed with its own error flag, so text without the flag is
            // reported as a warning, such as an approval status that fell back to the alternate
            // value.
            this.SetErrorOrWarningMessage(this._contentTypeErrorDescription, this._isContentTypeError);

            this.SetErrorOrWarningMessage(this._contentApprovalStatusErrorDescription, this._isContentApprovalError);

            this.SetErrorOrWarningMessage(this._createdDateErrorDescription, this._isCreatedDateError);

            this.SetErrorOrWarningMessage(this._modifiedDateErrorDescription, this._isModifiedDateError);

            this.SetErrorOrWarningMessage(this._createdByErrorDescription, this._isCreatedByError);

            this.SetErrorOrWarningMessage(this._modifiedByErrorDescription, this._isModifiedByError);

            // Applies only when a metadata table exists but had no row for this folder. The prefix
            // is i.ol() when the folder is blocked, a required column is missing or a system user
            // failed, and i.om() otherwise.
            if (((this._isMetadataError && !this._isMetatdataEntryAvailable)
                        && (this._metadataTable != null)))
            {
                if ((!this._doesRuleAllowToImport || (this._isMandatoryMetadataError || this._isSystemUsersError)))
                {
                    this._metadataErrorDescription = this.AppendActionString(i.ol(), this._metadataErrorDescription);
                }
                else
                {

                    this._metadataErrorDescription = this.AppendActionString(i.om(), this._metadataErrorDescription);
                }
            }

            // Marks that some folder with a metadata row produced metadata errors. The flag is
            // only ever set here and never cleared.
            if (((this._isMetadataError && !(this._metadataErrorDescription == string.Empty))
                        && (!this._doesContainMetadataExtractionError && this._isMetatdataEntryAvailable)))
            {
                this._doesContainMetadataExtractionError = true;
            }

            // Metadata errors are added to the action remarks after an i.cq() separator and the
            // i.oo() prefix, and are also written to the metadata error activity log.
            if (this._isMetadataError && this._metadataErrorDescription != string.Empty)
            {
                if ((this._actionRemarks != string.Empty) && !this._actionRemarks.EndsWith(i.cq())) this._actionRemarks += i.cq();
                this._actionRemarks = this._actionRemarks + i.oo() + this._metadataErrorDescription;
                this.TrackMetadataErrorActivityLog(this._metadataRow, this._metadataErrorDescription);
            }

            // A folder blocked by the rule, or one for which CanAllowToUpdate is true, is tracked
            // and shown, and false is returned.
            if ((!this._doesRuleAllowToImport || this.CanAllowToUpdate))
            {
                this.TrackUpdateProcess();
                this.UpdateImportProcessUI();
                return false;
            }
            else
            {

                // A missing required value counts as a file error with result -800 and replaces
                // the remarks and info set earlier. Only a folder with no mandatory error returns
                // true.
                if (this._isMandatoryMetadataError)
                {
                    this._fileErrors = (this._fileErrors + 1);
                    this._actionResult = -800;
                    this._actionStatus = i.op();
                    this._actionRemarks = i.oq();
                    this._actionInfo = string.Empty;

                    this.TrackUpdateProcess();
                    this.UpdateImportProcessUI();
                    return false;
                }
                else
                {

                    return true;
                }
            }
        }

        /// <summary>
        /// Sets the value of the metadata.
        /// </summary>
        /// <param name="folder">The folder.</param>
        /// <param name="field">The field.</param>
        /// <param name="metadataValue">The metadata value.</param><param name="compiledMetadataValue">Compiled Metadata Value</param>
        /// <returns>Error if any</returns>
        private string SetMetadataValue(Folder folder, Field field, string metadataValue, out string compiledMetadataValue)
        {
            string soapColumnName = string.Empty;
            string errMessage = string.Empty;
            compiledMetadataValue = string.Empty;
            try
            {
                //added BDC column support
                if (field.FieldType == i.nz())
                {
                    // The cast to BdcResolveManagement.SPField throws for a field of any other
                    // class, and the catch below turns that into the returned message.
                    errMessage = this.SetMetadataValueForBDC(folder, (BdcResolveManagement.SPField)field, metadataValue, out compiledMetadataValue);
                }
                //added taxonomy support
                else if ((field.FieldType == i.oa())
                            || (field.FieldType == i.ob()))
                {
                    errMessage = this.SetMetadataValueForTaxonomy(folder, field, metadataValue, out compiledMetadataValue);
                }
                //added audience column support
                else if ((field.FieldType == i.oc()))
                {
                    // The compiled audience value is written as i.oe() plus the compiled value
                    // even when compiling reported an error. In that case the error text gets the
                    // suffix i.od().
                    errMessage = this.GetAudienceCompiledValue(metadataValue, out compiledMetadataValue);
                    if (!string.IsNullOrEmpty(errMessage))
                    {
                        errMessage = errMessage + i.od();
                    }
                    soapColumnName = i.oe() + compiledMetadataValue;
                    folder.SetSoapFieldValue(field.InternalName, soapColumnName);
                }
                else
                {
                    // Field types i.dk(), i.of() and i.og() are marked as local time, and type
                    // i.oh() has its user value reset, before the value is compiled.
                    string fieldType = field.FieldType;
                    if ((fieldType == i.dk()) || (fieldType == i.of()) || (fieldType == i.og()))
                    {
                        folder.SetDateTimeKind(field.InternalName, DateTimeKind.Local);
                    }
                    else if (fieldType == i.oh())
                    {
                        folder.ResetUserField(field.InternalName);
                    }

                    errMessage = field.CompileMetadataValue(metadataValue, ref compiledMetadataValue, ref soapColumnName, false);
                    // The compiled value is written even when CompileMetadataValue returned error
                    // text, so the folder may receive an empty or partial value.
                    folder.SetFieldValue(field.InternalName, compiledMetadataValue);
                }
            }
            catch (Exception ex)
            {
                // On an exception the message becomes the returned error, and
                // compiledMetadataValue keeps whatever was assigned before the failure.
                errMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(i.lz(), i.oi(), ex.Message);
            }

            return errMessage;
        }
        #endregion
        #endregion
    }
}
