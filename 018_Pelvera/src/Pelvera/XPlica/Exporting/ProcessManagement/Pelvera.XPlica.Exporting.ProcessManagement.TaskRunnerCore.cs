/*
 * Exports one source item at a time into a destination document library: it finds and validates
 * the item's source-data row, applies the existing-file option, uploads the file, writes column
 * values, and records a status, counters and a log line. ProcessInformation drives a file through
 * LoadInformation, then MapFileToDocLibAndUpload, then MapAndUploadTheSourceData, and each step
 * stops the item by returning false once it has reported the outcome itself. GetBatchFile runs the
 * same three steps on a second file. All steps share the base-class state (ProcesssingStatus,
 * StatusDescription, Message, LogMessage, HasWarnings, the column flags and _currentRowItem), so
 * ClearAllVariablesToEmpty and InitializeItemVariables must run before an item is loaded. Folder
 * items go through the folder overloads of the same loading and mapping steps.
 */
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
  using System;
  using System.Data;

  using Pelvera.Office.SharePoint.Remoting;
  using Pelvera.Office.SharePoint.Remoting.Lookup;
  using Pelvera.Office.SharePoint.Remoting.RequestManagement;
  using Pelvera.XPlica.Exporting.XPlicaListManagement12;

  using Pelvera.XPlica.Exporting.FileIO;
  using Pelvera.XPlica.Exporting.Model;
  using Pelvera.XPlica.Exporting.Model.FileOptions;
  using Pelvera.XPlica.Metadata;
  using Pelvera.XPlica.Log;

  /// <summary>
  /// Core process manager.
  /// </summary>
  public class TaskRunnerCore : TaskRunnerBase, ITaskRunner
  {
    /// <summary>
    /// Reads the column mapping values and writes them as properties of the destination folder.
    /// </summary>
    /// <param name="folder">Destination folder.</param>
    private void LoadMetadataFileInformation(DestinationFolderOperator folder)
    {
      // Buffers filled through ref by GetDataFromColumnMappingSettings; in this overload only the
      // mapping-file value is written to the folder.
      string strMetaDataFile = string.Empty;
      string strMetaData = string.Empty;

      // When all user-defined columns are exported, this mapping step does nothing and the folder
      // gets no properties here.
      if (this.Model.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.ExportAllUserDefined)
      {
        bool isProperty = true;
        try
        {
          // Existence is read once, before the loop; both branches below add the same mapping-file
          // value.
          isProperty = folder.Exists();

          foreach (TargetColumn targetCol in this.DestinationDocLib.GetTargetColumns())
          {
            // Skips null and non-exported columns and any column that is already a field of the
            // target list, so only extra mapped columns become folder properties.
            if (targetCol != null && targetCol.IsExported() && !this.TargetList.AllFields.ContainsValue(targetCol))
            {
              // Reset on every column so that a mapping which assigns nothing does not carry the
              // previous column's value.
              strMetaDataFile = string.Empty;
              strMetaData = string.Empty;
              targetCol.GetDataFromColumnMappingSettings(string.Empty, ref strMetaDataFile, ref strMetaData);
              if (isProperty)
              {
                folder.AddProperty(targetCol.GetInternalName(), strMetaDataFile);
              }
              else
              {
                folder.AddProperty(targetCol.GetInternalName(), strMetaDataFile);
              }
            }
          }
        }
        catch (Exception e)
        {
          // One failing column ends the loop. Properties already added stay, and the error is
          // logged with the folder URL instead of being rethrown.
          ExceptionLogger.GetInstance().WriteToLog(MessageConstants.XPLICA_EXPORT_LOG_NAME, MessageConstants.GET_META_DATA_FILE_ERROR_MESSAGE, MessageConstants.ERROR_LOADING_FOLDER_METADATA, folder.GetUrl(), e.Message);
        }
      }
    }

    /// <summary>
    /// Loads the details of the file, applies the existing file settings and uploads it.
    /// </summary>
    /// <param name="file">File details.</param>
    /// <param name="itemFileName">File name of the item.</param>
    /// <param name="fileSizeInKB">File size in KB.</param>
    /// <param name="targetStream">Target stream value.</param>
    private void ProcessInformation(DocumentLibraryFileOperator file, string itemFileName, double fileSizeInKB, System.IO.Stream targetStream)
    {
      // LoadInformation returns false when the item was already stopped and logged (for example,
      // skipped because of warnings or invalid column values). Only the error flag is set in the
      // else branch.
      if (this.LoadInformation(file, itemFileName, fileSizeInKB))
      {
        // A false result means the file was skipped, could not be overwritten or could not be
        // checked in; that method has already advanced ProcessIndex and written the log, so
        // nothing more is done here.
        if (this.MapFileToDocLibAndUpload(file, fileSizeInKB))
        {
          try
          {
            // The returned success value is not used here; a failed upload shows up through
            // ProcesssingStatus and _hasFileProcessingError, which the call sets.
            this.MapAndUploadTheSourceData(file, targetStream);

            if (this.DestinationDocLib != null && this.DestinationDocLib.IsBatchFileEnabled())
            {
              DocumentLibraryFileOperator batchFile = null;
              // GetBatchFile runs the load, map and upload steps again on the batch copy, and
              // those steps overwrite the shared status, message and FileName fields.
              bool hasBatchFileFound = this.GetBatchFile(file, itemFileName, out batchFile);
              if (hasBatchFileFound && batchFile != null)
              {
                // On success the original file is refreshed, and the batch copy's URL and library
                // URL become the values reported for this item.
                file.Refresh();
                this.FileName = batchFile.GetUrl();
                this.DocLibUrl = batchFile.GetDocumentLibrary().GetUrl();
              }
            }
          }
          catch (Exception generalException)
          {
            // Any exception from the upload or batch steps marks the item as cancelled; the
            // finally block below still reports it.
            this.ProcesssingStatus = -7; //cancel
            this.Message = generalException.Message;
            this.StatusDescription = MessageConstants.FILE_EXPORT_FAILED_ERROR_UPLOADING_FILE;
            ExceptionLogger.GetInstance().WriteToLog(MessageConstants.XPLICA_EXPORT_LOG_NAME, MessageConstants.EXPORT_REP_ERROR_UPDATING_FILE, generalException.Message);
          }
          finally
          {
            // The progress index moves by the file's KB once on this path. The early-stop paths in
            // LoadInformation and MapFileToDocLibAndUpload advance it themselves, so an item is
            // not counted twice.
            this.ProcessIndex += fileSizeInKB;

            // HasDataFile makes the export-report line increment happen only once per item, and
            // only for an item that has a source row.
            if (this.HasWarnings)
            {
              //Update the warning report
              if (!this.HasDataFile && this.HasSourceRow)
              {
                this.HasDataFile = true;
                this.IncrementExportReportLine();
              }
              // A separator is added only when Message is non-empty and does not already end in
              // CRLF. An empty message therefore gets no leading line break, and "abc" becomes
              // "abc" + NEW_LINE + the row text.
              if (this.Message != string.Empty && !this.Message.EndsWith(MessageConstants.CRLF))
              {
                this.Message += MessageConstants.NEW_LINE;
              }
              this.Message = this.Message + MessageConstants.ROW_PROCESS_STARTED + this.LogMessage;
              this.UpdateSourceRowWarning(this._currentRowItem, this.LogMessage);
            }

            if (this.HasProcessingTimeMessage)
            {
              if (this.Message != string.Empty && !this.Message.EndsWith(MessageConstants.CRLF))
              {
                this.Message += MessageConstants.NEW_LINE;
              }
              this.Message = this.Message + MessageConstants.ROW_PROCESSING_ENDED + this.ProcessingTimeMessage;
            }

            if (this.LogSource2 != string.Empty)
            {
              // The approval-status text built into LogSource2 is appended with its prefix after
              // the warning and timing lines.
              this.Message = Append(this.Message, MessageConstants.APPROVAL_STATUS_PREFIX + this.LogSource2);
            }

            // Positive statuses (1 new or new version, 2 skipped, 3 overwritten) that carry a
            // non-blank message get the warning suffix on their description; negative failure
            // statuses keep their description unchanged.
            if (this.ProcesssingStatus > 0 && this.Message.Trim() != string.Empty)
            {
              this.StatusDescription += MessageConstants.TASK_COMPLETED_WITH_WARNING;
            }

            // The totals update and log write come last so that they see the final status,
            // description and message built above.
            this.UpdateTotalInfo();

            this.WriteIntoLogFile();
          }
        }
      }
      else
      {
        this._hasFileProcessingError = true;
      }
    }

    /// <summary>
    /// Loads the source row and column details of the file and decides whether it can be uploaded.
    /// </summary>
    /// <param name="file">File details</param>
    /// <param name="itemFileName">File name of the item.</param>
    /// <param name="fileSizeInKB">File size in KB.</param>
    /// <returns>Returns true if the file can be uploaded, otherwise false.</returns>
    private bool LoadInformation(DocumentLibraryFileOperator file, string itemFileName, double fileSizeInKB)
    {
      // The source row is cleared first, so values from the previous item cannot leak into this
      // one.
      this.ClearSourceRow();
      this.FileName = file.GetUrl();
      this.FileExists = file.Exists();
      if (this.FileExists)
      {
        // The parent folder URL is only recorded for an existing file; for a new file it is set
        // later, after the upload.
        this.CurrentDestinationSubFolderUrl = file.GetParentFolderUrl().ToString();
      }

      // These loads must run before the checks below, which read HasWarnings, HasSourceRow and the
      // missing or invalid column flags.
      this.LoadRootFolderDetailsToCurrentSourceRow(file, itemFileName);
      this.LoadSourceRowDetailsFromMetadataFile();
      this.IsFileInformationLoaded = true;

      // CanAllowToImport being true means the item must be stopped. The disabled status is set
      // only when no earlier step already wrote a description, so an earlier reason is kept.
      if (this.CanAllowToImport && this.StatusDescription == string.Empty)
      {
        this.ProcesssingStatus = -10; //disabled
        this.StatusDescription = MessageConstants.FILE_SKIPPED_AS_PER_CONTINUE_WITH_WARNING_SETTING;
      }

      // This applies when source data exists but no row matched the item. The log message gets a
      // "row not found" prefix, with a different text when column warnings are also present.
      if (this.HasWarnings && !this.HasSourceRow && this.SourceDataTable != null)
      {
        if (this._hasMissingColumnValues || this._hasInvalidColumnValues)
        {
          this.LogMessage = Append(MessageConstants.ROW_NOT_FOUND_WITH_COLUMN_WARNINGS, this.LogMessage);
        }
        else
        {
          this.LogMessage = Append(MessageConstants.ROW_NOT_FOUND_IN_SOURCE_DATA, this.LogMessage);
        }
      }

      // The first validation problem sets status -10 and the "validation failed" header; a later
      // one only adds a line break. With both flags set, the description reads header + invalid
      // detail + NEW_LINE + missing detail.
      if (this._hasInvalidColumnValues)
      {
        if (this.StatusDescription == string.Empty)
        {
          this.ProcesssingStatus = -10; //disabled
          this.StatusDescription = MessageConstants.COLUMN_VALIDATION_FAILED;
        }
        else
        {
          this.StatusDescription += MessageConstants.NEW_LINE;
        }

        // The detail text depends on whether the target version is the default one.
        if (this.TargetVersion == MessageConstants.DEFAULT_TARGET_VERSION)
        {
          this.StatusDescription += MessageConstants.INVALID_COLUMN_VALUES_FOR_DEFAULT_VERSION;
        }
        else
        {
          this.StatusDescription += MessageConstants.INVALID_COLUMN_VALUES;
        }
      }

      if (this._hasMissingColumnValues)
      {
        if (this.StatusDescription == string.Empty)
        {
          this.ProcesssingStatus = -10; //disabled
          this.StatusDescription = MessageConstants.COLUMN_VALIDATION_FAILED;
        }
        else
        {
          this.StatusDescription += MessageConstants.NEW_LINE;
        }

        if (this.TargetVersion == MessageConstants.DEFAULT_TARGET_VERSION)
        {
          this.StatusDescription += MessageConstants.MISSING_COLUMN_VALUES_FOR_DEFAULT_VERSION;
        }
        else
        {
          this.StatusDescription += MessageConstants.MISSING_COLUMN_VALUES;
        }
      }

      // Missing values alone do not stop the item here; it stops only when values are invalid or
      // CanAllowToImport holds.
      if (this._hasInvalidColumnValues || this.CanAllowToImport)
      {
        // The caller's reporting block is not reached on this early-stop path, so the warning,
        // timing and approval lines are built here in the same order.
        if (this.HasWarnings)
        {
          if (!this.HasDataFile && this.HasSourceRow)
          {
            this.HasDataFile = true;
            this.IncrementExportReportLine();
          }
          this.UpdateSourceRowWarning(this._currentRowItem, this.LogMessage);
          this.Message = Append(this.Message, MessageConstants.ROW_PROCESS_STARTED + this.LogMessage);
        }

        if (this.HasProcessingTimeMessage)
        {
          if (this.Message != string.Empty && !this.Message.EndsWith(MessageConstants.CRLF))
          {
            this.Message += MessageConstants.NEW_LINE;
          }
          this.Message = this.Message + MessageConstants.ROW_PROCESSING_ENDED + this.ProcessingTimeMessage;
        }

        if (this.LogSource2 != string.Empty)
        {
          this.Message = Append(this.Message, MessageConstants.APPROVAL_STATUS_PREFIX + this.LogSource2);
        }

        // The progress, totals and log line for the stopped item are written here, and the false
        // return then makes ProcessInformation set the processing error.
        this.ProcessIndex += fileSizeInKB;
        this.UpdateTotalInfo();
        this.WriteIntoLogFile();
        return false;
      }

      return true;
    }

    /// <summary>
    /// Applies the existing file settings on the destination file.
    /// </summary>
    /// <param name="file">File details.</param>
    /// <param name="fileSizeInKB">File size in KB.</param>
    /// <returns>Returns true if the file has to be uploaded, otherwise false.</returns>
    private bool MapFileToDocLibAndUpload(DocumentLibraryFileOperator file, double fileSizeInKB)
    {
      // A file that does not exist yet is always treated as new. IsFileOptionApplied is set so
      // that a later call for the same item takes the else branch, and this path returns without a
      // check-out.
      if (!file.Exists())
      {
        this.IsFileOptionApplied = true;
        this.ProcesssingStatus = 1; //new file
        this.StatusDescription = MessageConstants.NEW_FILE_UPLOADED;
        return true;
      }

      // The existing-file option is applied only once. A repeated call (IsFileOptionApplied
      // already true), such as the one GetBatchFile makes, checks in a checked-out file and marks
      // the item as a new version.
      if (!this.IsFileOptionApplied)
      {
        this.IsFileOptionApplied = true;
        switch (this.Model.FileOptions.Option)
        {
          case ExistingFileSettingsOptions.DontOverwrite:
            if (file.Exists())
            {
              // Don't-overwrite skips the item, counts it as skipped and reports the file's URLs,
              // then ends the item with its own totals, progress and log line.
              this.ProcesssingStatus = 2; //skipped
              this.StatusDescription = MessageConstants.FILE_SKIPPED_ALREADY_EXISTS;
              this.DocLibUrl = file.GetUrl();
              this.FileUrl = file.GetAbsoluteUrl();
              this.NoOfSkippedFiles++;
              this.UpdateTotalInfo();
              this.ProcessIndex += fileSizeInKB;
              this.WriteIntoLogFile();
              return false;
            }
            break;

          case ExistingFileSettingsOptions.Overwrite:
            string checkedOutMessage = string.Empty;
            // The checked-out note is built only for a file that has versions and is checked out
            // to another user. It is shown only if the delete below fails.
            if (file.IsCheckedOut() && file.GetVersions().Count > 0 && !this.IsCheckedOutToCurrentUser(file))
            {
              checkedOutMessage = this.Message + string.Format(MessageConstants.FILE_CHECKED_OUT_BY_USER_FORMAT, file.GetCheckedOutUserName());
            }

            // Overwrite deletes the existing document before the upload; if the delete fails, the
            // item ends with status -3 and an error.
            if (!this.DeleteTheDocument(file))
            {
              this.ProcesssingStatus = -3; //can't be overwritten
              this.StatusDescription = MessageConstants.COULD_NOT_OVERWRITE_FILE;
              if (checkedOutMessage != string.Empty)
              {
                this.Message = checkedOutMessage + MessageConstants.NEW_LINE + this.Message;
              }
              this.UpdateTotalInfo();
              this.ProcessIndex += fileSizeInKB;
              this.WriteIntoLogFile();
              this._hasFileProcessingError = true;
              return false;
            }

            // After the delete the cached file state is refreshed, and FileExists is cleared so
            // the upload counters treat the file as not previously present.
            file.ResetStatus();
            this.FileExists = false;
            this.ProcesssingStatus = 3; //overwritten
            this.StatusDescription = MessageConstants.FILE_OVERWRITTEN;
            break;

          case ExistingFileSettingsOptions.CreateNewVersion:
            if (!file.IsCheckedOut())
            {
              // For a file that is not checked out, status 1 is set only when the target version
              // differs from the default. Otherwise the status stays as the earlier steps left it.
              if (this.Model.GetTargetVersion() != MessageConstants.DEFAULT_TARGET_VERSION)
              {
                this.ProcesssingStatus = 1; //new version
                this.StatusDescription = MessageConstants.NEW_VERSION_UPLOADED;
              }
            }
            else
            {
              switch (this.Model.FileOptions.UserCheckedOutAction)
              {
                // For a checked-out file the user option decides: leave as is skips the item,
                // overwrite uploads over it with status 3, and check-in checks it in first.
                case CheckedOutUserOptions.LeaveAsIs:
                  if (file.Exists())
                  {
                    this.ProcesssingStatus = 2; //skipped
                    this.StatusDescription = MessageConstants.FILE_SKIPPED_ALREADY_EXISTS;
                    this.DocLibUrl = file.GetUrl();
                    this.FileUrl = file.GetAbsoluteUrl();
                    this.NoOfSkippedFiles++;
                    this.UpdateTotalInfo();
                    this.ProcessIndex += fileSizeInKB;
                    this.WriteIntoLogFile();
                    return false;
                  }
                  break;

                case CheckedOutUserOptions.Overwrite:
                  this.ProcesssingStatus = 3; //overwritten
                  this.StatusDescription = MessageConstants.CHECKED_OUT_FILE_OVERWRITTEN;
                  break;

                case CheckedOutUserOptions.CheckIn:
                  // A failed check-in ends the item with status -4 and its own progress and log
                  // line.
                  if (!this.CheckInTheDocument(file))
                  {
                    this.ProcesssingStatus = -4; //can't be checked in
                    this.StatusDescription = MessageConstants.COULD_NOT_CHECK_IN_FILE;
                    this.DocLibUrl = file.GetUrl();
                    this.FileUrl = file.GetAbsoluteUrl();
                    this.ProcessIndex += fileSizeInKB;
                    this.WriteIntoLogFile();
                    this._hasFileProcessingError = true;
                    return false;
                  }

                  file.ResetStatus();
                  this.ProcesssingStatus = 1; //new version
                  this.StatusDescription = MessageConstants.NEW_VERSION_UPLOADED;
                  break;
              }
            }
            break;
        }
      }
      else
      {
        if (file.IsCheckedOut())
        {
          // On a repeated call, a checked-out file must be checked in before the new version is
          // uploaded.
          if (!this.CheckInTheDocument(file))
          {
            this.ProcesssingStatus = -4; //can't be checked in
            this.StatusDescription = MessageConstants.COULD_NOT_CHECK_IN_FILE;
            this.UpdateTotalInfo();
            this.ProcessIndex += fileSizeInKB;
            this.WriteIntoLogFile();
            this._hasFileProcessingError = true;
            return false;
          }

          file.ResetStatus();
        }

        this.ProcesssingStatus = 1; //new version
        this.StatusDescription = MessageConstants.NEW_VERSION_UPLOADED;
      }

      // Every path that returns true, except the new-file path, ends by checking the file out
      // while keeping the status fields as they are.
      this.CheckOutWithoutStatusChange(file);
      return true;
    }

    /// <summary>
    /// Adds a warning for every exported required column that has no mapped value.
    /// </summary>
    private void LoadAllVirtualTargetColumns()
    {
      // The separator is added before the loop, so the first missing-column line does not run into
      // earlier text.
      if (this.LogMessage != string.Empty && !this.LogMessage.EndsWith(MessageConstants.CRLF))
      {
        this.LogMessage += MessageConstants.NEW_LINE;
      }

      try
      {
        if (this.ConfigurationRow != null)
        {
          foreach (TargetColumn targetCol in this.DestinationDocLib.GetTargetColumns())
          {
            // This warns only for an exported column that is listed by internal name in the
            // configuration row's required columns, has an empty mapped value, and is not a field
            // of the target list.
            if (targetCol != null && targetCol.IsExported() && this.ConfigurationRow.RequiredColumns.Contains(targetCol.GetInternalName()) && targetCol.GetMappedValue() == string.Empty && !this.TargetList.AllFields.ContainsValue(targetCol))
            {
              this._hasMissingColumnValues = true;
              if (this.LogMessage != string.Empty && !this.LogMessage.EndsWith(MessageConstants.CRLF))
              {
                this.LogMessage += MessageConstants.CRLF;
              }

              // For a column displayed as "Title", the line is the missing-value prefix + "Title"
              // + the suffix.
              this.LogMessage = this.LogMessage + MessageConstants.REQUIRED_COLUMN_VALUE_MISSING_PREFIX + targetCol.GetDisplayName() + MessageConstants.REQUIRED_COLUMN_VALUE_MISSING_SUFFIX;
              // HasWarnings is only ever raised here, never cleared, so earlier warnings survive.
              this.HasWarnings = this.HasWarnings || this.LogMessage != string.Empty;
            }
          }
        }
      }
      catch (Exception e)
      {
        // Errors are logged but not rethrown, and flags already set for earlier columns remain.
        ExceptionLogger.GetInstance().WriteToLog(MessageConstants.XPLICA_EXPORT_LOG_NAME, MessageConstants.ERROR_VALIDATING_REQUIRED_COLUMNS, MessageConstants.ERROR_VALIDATING_REQUIRED_COLUMNS_DETAILS, e.Message);
      }
    }

    /// <summary>
    /// Returns true if the item has warnings and continuing with warnings is not allowed.
    /// </summary>
    private bool CanAllowToImport
    {
      get
      {
        // True means the item must not be imported: it has warnings and the continue-with-warnings
        // setting is off.
        return this.Model.Metadata.DoesContinueWithWarnings == false && this.HasWarnings;
      }
    }

    /// <summary>
    /// Checks out the file when it is not checked out, keeping the current processing status.
    /// </summary>
    /// <param name="file">File details.</param>
    private void CheckOutWithoutStatusChange(DocumentLibraryFileOperator file)
    {
      // The status, description and message are saved so that the finally block can undo whatever
      // the check-out call or its failure writes to them.
      int preprocessedProcessingStatus = this.ProcesssingStatus;
      string preprocessedStatusDescription = this.StatusDescription;
      string preprocessedMessage = this.Message;

      try
      {
        // The check-out is attempted only when the file is not already checked out.
        if (!file.IsCheckedOut())
        {
          this.CheckOutTheDocument(file);
        }
      }
      catch (Exception upgradeException)
      {
        // A failed check-out is only logged; the caller carries on with the upload.
        ExceptionLogger.GetInstance().WriteToLog(MessageConstants.XPLICA_EXPORT_LOG_NAME, MessageConstants.READING_UPGRADE_FILE_ERROR, MessageConstants.ERROR_CHECKING_OUT_UPGRADED_FILE, upgradeException.Message);
      }
      finally
      {
        this.ProcesssingStatus = preprocessedProcessingStatus;
        this.StatusDescription = preprocessedStatusDescription;
        this.Message = preprocessedMessage;
        // The file's cached state is refreshed after the attempt, whatever the outcome was.
        file.ResetStatus();
      }
    }

    /// <summary>
    /// Allows to map and upload the source data.
    /// </summary>
    /// <param name="file">File details.</param>
    /// <param name="targetStream">The target stream value.</param>
    /// <returns>Returns true or false</returns>
    private bool MapAndUploadTheSourceData(DocumentLibraryFileOperator file, System.IO.Stream targetStream)
    {
      bool hasUploadSucceeded = false;

      try
      {
        // An item with warnings is marked disabled and not uploaded when continuing with warnings
        // is off; the method then returns false.
        if (this.CanAllowToImport)
        {
          this._hasFileProcessingError = true;
          this.ProcesssingStatus = -10; //disabled
          this.StatusDescription = MessageConstants.EXPORT_ITEM_SKIPPED_DUE_TO_FAILED_ANALYSIS;
        }
        else
        {
          bool isUpgrade = false;
          try
          {
            // Existence is captured before metadata is passed. If the file exists only afterwards
            // and upgrade is enabled, it is treated as an upgrade: its folder is recorded and it
            // is checked out while the status is kept.
            bool wasExisting = file.Exists();
            this.PassMetadataToFile(file); //INSERT METADATA
            file.ResetStatus();
            //manage upgrade
            if (!wasExisting && file.Exists() && this.DestinationDocLib.IsUpgradeEnabled())
            {
              isUpgrade = true;
              this.CurrentDestinationSubFolderUrl = file.GetParentFolderUrl().ToString();
              this.CheckOutWithoutStatusChange(file);
            }

            try
            {
              // Both branches upload in the same way. Only when there is no source data and all
              // user-defined columns are exported are the field variables then read back from the
              // file.
              if (this.SourceDataTable == null && this.Model.Metadata.ExportSharePointColumns == ExportSharePointColumnsOptions.ExportAllUserDefined)
              {
                hasUploadSucceeded = file.Upload(targetStream, this.BatchOrder, false); //UPLOAD
                this.UpdateSourceRowFieldVariables(file);
              }
              else
              {
                hasUploadSucceeded = file.Upload(targetStream, this.BatchOrder, false); //UPLOAD
              }
            }
            catch (Exception uploadException)
            {
              // An upload exception leaves hasUploadSucceeded false and replaces Message with the
              // exception text.
              this.Message = uploadException.Message;
              ExceptionLogger.GetInstance().WriteToLog(MessageConstants.UPLOAD_LOG_NAME, MessageConstants.ERROR_WHILE_UPLOADING_FILE, uploadException.Message);
            }

            file.ResetStatus(); //get latest file status, because file size and all change.
            // On the upgrade path the folder was already recorded before the upload.
            if (!isUpgrade)
            {
              this.CurrentDestinationSubFolderUrl = file.GetParentFolderUrl().ToString();
            }
            if (hasUploadSucceeded == false)
            {
              this._hasFileProcessingError = true;
              this.ProcesssingStatus = -1; //fail
              this.StatusDescription = MessageConstants.FILE_EXPORT_FAILED_ERROR_UPLOADING_FILE;
            }
            else
            {
              // Status 1 adds the file size to the period total. It counts a new version when the
              // file existed before, or a first upload otherwise. Status 3 counts a replacement,
              // and any other status adds to no counter.
              switch (this.ProcesssingStatus)
              {
                case 1:
                  this.NoOfUploadedFilesInProcessingPeriod += this.FileSize;
                  if (this.FileExists)
                  {
                    this.NoOfNewFilesUploaded++;
                  }
                  else
                  {
                    this.NoOfUploadedFiles++;
                  }
                  break;
                case 3:
                  this.NoOfUploadedFilesInProcessingPeriod += this.FileSize;
                  this.NoOfReplaceVersionLatestFileUploaded++;
                  break;
              }

              if (hasUploadSucceeded)
              {
                // From here on, the method's result is whether the column values could be written
                // to the library.
                hasUploadSucceeded = this.UpdateColumnValuesInDocLib(file);
              }

              this.CurrentDestinationSubFolderUrl = file.GetParentFolderUrl().ToString();
              this.FileUrl = file.GetAbsoluteUrl();

              try
              {
                if (file.IsCheckedOut())
                {
                  // Message is saved and restored around the check-in so that the call's own text
                  // does not replace it; a failure only appends the checkout-status note.
                  string msg = this.Message;
                  bool hasCheckInFailed = !this.CheckInTheDocument(file);
                  this.Message = msg;
                  file.ResetStatus();
                  if (hasCheckInFailed)
                  {
                    this._hasFileProcessingError = true;
                    this.Message = Append(this.Message, MessageConstants.COULD_NOT_UPDATE_CHECKOUT_STATUS);
                  }
                }
              }
              catch (Exception checkInException)
              {
                this.Message = checkInException.Message;
                ExceptionLogger.GetInstance().WriteToLog(MessageConstants.EXPORT_TASK_RUNNER_LOG_NAME, MessageConstants.ERROR_WHILE_UPLOADING_FILE, MessageConstants.ERROR_WHILE_CHECKING_IN_FILE, checkInException.Message);
              }

              // The created-by and modified-by values from the user mapping are applied after the
              // check-in attempt.
              this.UpdateCreatedModifiedByFromUserMapping(file);
            }
          }
          catch (Exception generalException)
          {
            // Any exception in the upload path marks the item as cancelled and makes the method
            // return false.
            hasUploadSucceeded = false;
            this.ProcesssingStatus = -7; //cancel
            this.Message = generalException.Message;
            this.StatusDescription = MessageConstants.FILE_EXPORT_FAILED_ERROR_UPLOADING_FILE;
            ExceptionLogger.GetInstance().WriteToLog(MessageConstants.EXPORT_TASK_RUNNER_LOG_NAME, MessageConstants.ERROR_XPLICA_EXPORT_TASK_RUNNER_MAPANDUPLOAD_ITEM, generalException.Message);
          }
          finally
          {
            // The state is refreshed and the folder and library URLs are recorded even after a
            // failure. An exception thrown here goes to the outer catch.
            file.ResetStatus();
            this.CurrentDestinationSubFolderUrl = file.GetParentFolderUrl().ToString();
            this.DocLibUrl = file.GetDocumentLibrary().GetUrl();
          }
        }
      }
      catch (Exception exception)
      {
        // The outer catch only logs; the status fields keep whatever the inner steps set.
        hasUploadSucceeded = false;
        ExceptionLogger.GetInstance().WriteToLog(MessageConstants.EXPORT_TASK_RUNNER_LOG_NAME, MessageConstants.ERROR_WHILE_UPLOADING_FILE, exception.Message);
      }

      return hasUploadSucceeded;
    }

    /// <summary>
    /// Gets the batch file from the routing destination folder and uploads it.
    /// </summary>
    /// <param name="file">File details.</param>
    /// <param name="fileName">File Name</param>
    /// <param name="batchFile">Batch file</param>
    /// <returns>Returns true if the batch file was uploaded.</returns>
    private bool GetBatchFile(DocumentLibraryFileOperator file, string fileName, out DocumentLibraryFileOperator batchFile)
    {
      bool result = false;
      System.IO.FileStream batchStream = null;
      string batchFilePath = string.Empty;
      batchFile = null;
      string batchRelativeFileName = string.Empty;
      string batchFolderRelativeUrl = string.Empty;
      DocumentLibraryFileOperator batchDestinationFile = null;
      DocumentLibraryFolderOperator batchDestinationFolder = null;

      try
      {
        string fullFilePath = file.GetUrl();
        // The file name is the text after the last ROOT_FOLDER in the URL, skipping one character.
        // With "/" as the separator, "Docs/Sub/a.pdf" gives "a.pdf"; if no separator is found,
        // LastIndexOf gives -1 and the whole URL is kept.
        batchRelativeFileName = fullFilePath.Substring(fullFilePath.LastIndexOf(MessageConstants.ROOT_FOLDER) + 1);
        // The routing selection decides the destination folder for the batch copy; an empty result
        // means no batch folder, which is logged and noted in the description.
        batchFilePath = this.RoutingSelection.GetFinalRoutingDestinationFolderUrl(this.DestinationDocLib.GetSite().GetSiteUrl(), file.GetUrl());
        if (!string.IsNullOrEmpty(batchFilePath))
        {
          DocumentLibraryRemotingOperator batchFileRemotingOperator = this.DestinationDocLib.GetSite().GetDocumentLibraryOperator(batchFilePath);
          batchDestinationFolder = batchFileRemotingOperator.GetFolder(batchFilePath);

          // The date and time format and the email-based user lookup are set on the operator
          // before any file is read through it.
          batchFileRemotingOperator.SetDateTimeFormat(this.Model.Lookup.DateFormat + MessageConstants.SPACE + this.Model.Lookup.TimeFormat);
          batchFileRemotingOperator.SetUserIdQueryType(UserIDQueryType.UserEmailID);
          // This is the folder URL with the site URL and one following character removed, so a
          // site "s" and the folder "s/Review" give "Review".
          batchFolderRelativeUrl = batchFilePath.Substring(batchFileRemotingOperator.GetSite().GetSiteUrl().Length + 1);

          // The batch file is addressed by the folder's server-relative URL, then the separator,
          // then the file name taken from the source URL.
          batchDestinationFile = batchFileRemotingOperator.GetFile(batchRelativeFileName, batchDestinationFolder.GetServerRelativeUrl() + MessageConstants.ROOT_FOLDER + batchRelativeFileName);
          // The batch file is uploaded with the content of the source file.
          batchStream = System.IO.File.Open(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read);
        }
        else
        {
          ExceptionLogger.GetInstance().WriteToLog(MessageConstants.XPLICA_EXPORT_LOG_NAME, MessageConstants.GET_BATCH_FILE_OBJECT_FAILED, MessageConstants.ERROR_GETTING_SOURCE_BATCH_FILE, file.GetUrl());
          this.StatusDescription += MessageConstants.EXPORT_BATCH_FILE_NOT_FOUND_IN_REVIEW_FOLDER;
        }
      }
      catch (Exception generalException)
      {
        // Clearing the path after any exception makes the upload block below skip, even if the
        // destination file object was already created.
        result = false;
        batchFilePath = string.Empty;
        ExceptionLogger.GetInstance().WriteToLog(MessageConstants.XPLICA_EXPORT_LOG_NAME, MessageConstants.GET_BATCH_FILE_OBJECT_FAILED, generalException.Message);
      }

      //load the batch file information and upload it
      if (batchDestinationFile != null && !string.IsNullOrEmpty(batchFilePath)
        && this.LoadInformation(batchDestinationFile, fileName, 1d)
        && this.MapFileToDocLibAndUpload(batchDestinationFile, 1d)
        && this.MapAndUploadTheSourceData(batchDestinationFile, batchStream))
      {
        // This is reached only when the three steps succeed in turn for the batch file, each with
        // a size of 1 KB; a false step stops the ones after it. Their early-stop paths advance
        // ProcessIndex by 1.
        result = true;
        batchFile = batchDestinationFile;
      }

      // The stream is closed whether or not the batch upload ran or succeeded.
      if (batchStream != null)
      {
        batchStream.Close();
      }

      return result;
    }

    /// <summary>
    /// Returns the result of CheckInTheDocument; an exception is logged and gives false.
    /// </summary>
    private bool IsCheckOutSuccessfulIfDocumentVersioningEnabled(DocumentLibraryFileOperator file)
    {
      bool isSuccessful = false;

      try
      {
        isSuccessful = this.CheckInTheDocument(file);
      }
      catch (Exception typeConvertException)
      {
        isSuccessful = false;
        ExceptionLogger.GetInstance().WriteToLog(MessageConstants.XPLICA_EXPORT_LOG_NAME, MessageConstants.IS_DOCUMENT_VERSION_SPT_ENABLED, typeConvertException.Message);
      }

      return isSuccessful;
    }

    /// <summary>
    /// Checks in or checks out the file based on the document status setting.
    /// </summary>
    /// <param name="file">File Object</param>
    private void CheckInOrUpdateCheckoutStatus(DocumentLibraryFileOperator file)
    {
      bool isSuccessful = true;

      try
      {
        // The status fields are cleared first, so only this step's outcome is reported.
        this.ProcesssingStatus = 0;
        this.Message = string.Empty;
        this.StatusDescription = string.Empty;

        switch (this.Model.FileOptions.DocumentStatus)
        {
          case DocumentStatusOptions.CheckOut:

            if (file.IsCheckedOut())
            {
              // When the file is already in the wanted state, the method returns early; the
              // finally block still runs, but isSuccessful is still true, so no status is
              // recorded.
              return; //document is already in checkout status
            }
            else
            {
              // Document-status values other than check-out and check-in take no action.
              isSuccessful = this.CheckOutTheDocument(file);
            }
            break;

          case DocumentStatusOptions.CheckIn:

            if (!file.IsCheckedOut())
            {
              return; //document is already in check-in status
            }
            else
            {
              isSuccessful = this.CheckInTheDocument(file);
            }
            break;
        }
      }
      catch (Exception genralException)
      {
        // An exception leaves isSuccessful true, so it is only logged and does not produce status
        // -6.
        ExceptionLogger.GetInstance().WriteToLog(MessageConstants.XPLICA_EXPORT_LOG_NAME, MessageConstants.ERROR_CHECK_IN_OR_CHECKOUT_STATUS, genralException.Message);
      }
      finally
      {
        if (!isSuccessful)
        {
          // A failed check-out or check-in is recorded as status -6 and counted in the totals.
          this.ProcesssingStatus = -6; //can't be checkout
          this.UpdateTotalInfo();
        }
      }
    }

    /// <summary>
    /// Maps the source folder to doc lib.
    /// </summary>
    /// <param name="folder">Folder to map.</param>
    /// <param name="foldersDestinationFolder">Destination folder.</param>
    /// <param name="currentFolderFileSize">Folder size.</param>
    private void MapFolderToDocLibAndCreate(DocumentLibraryFolderOperator folder, ref DestinationFolderOperator foldersDestinationFolder, string currentFolderFileSize)
    {
      try
      {
        // An existing destination folder is mapped with a size of 1; otherwise a new folder is
        // created. The ref parameter lets the callee replace the folder operator.
        if (foldersDestinationFolder != null && foldersDestinationFolder.Exists())
        {
          MapExistingFolderInDocLib(currentFolderFileSize, 1d, false, ref foldersDestinationFolder);
        }
        else
        {
          CreateNewFolderInDocLib(folder, currentFolderFileSize, false, ref foldersDestinationFolder);
        }
      }
      catch (Exception exception)
      {
        this.StatusDescription = MessageConstants.COULD_NOT_UPDATE_FOLDER_DETAILS_DUE_TO_EXCEPTION;
        this.FileUrl = string.Empty;
        this.Message = exception.Message;
        // A mapping or creation failure clears FileUrl and reports status -702 with the exception
        // text.
        this.ProcesssingStatus = -702; //Folder cannot be create or update
        ExceptionLogger.GetInstance().WriteToLog(MessageConstants.EXPORT_TASK_RUNNER_LOG_NAME, MessageConstants.MAP_DEST_FOLDER_ERROR, exception.Message);
      }
    }

    /// <summary>
    /// Creates folder within the destination doc lib.
    /// </summary>
    /// <param name="folder">Folder to map.</param>
    /// <param name="currentFolderFileSize">Folder size.</param>
    /// <param name="existingFolder">Existing destination folder.</param>
    /// <param name="destinationFolder">Destination folder.</param>
    private void MapFolderToDocLibAndCreate(DocumentLibraryFolderOperator folder, string currentFolderFileSize, ref DestinationFolderOperator existingFolder, ref DocumentLibraryFolderOperator destinationFolder)
    {
      try
      {
        // A missing folder is created under the shared destination root folder, which is passed by
        // ref so the callee can replace it. Errors here are only logged and set no status.
        if (existingFolder != null && existingFolder.Exists())
        {
          UpdateExistingFolderInDocLib(currentFolderFileSize, folder, 1d, ref existingFolder, ref destinationFolder);
        }
        else
        {
          CreateFolderInDocLib(currentFolderFileSize, folder, ref this._destinationRootFolder, ref destinationFolder);
        }
      }
      catch (Exception e)
      {
        ExceptionLogger.GetInstance().WriteToLog(MessageConstants.EXPORT_TASK_RUNNER_LOG_NAME, MessageConstants.CREATE_DEST_FOLDER_ERROR, e.Message);
      }
    }

    /// <summary>
    /// Clears all the execution variables.
    /// </summary>
    private void ClearAllVariablesToEmpty()
    {
      // Per-item reset. UTC dates start at now and local dates at MinValue, users get the default
      // name with no email, and the approval status returns to pending.
      this.IsFileInformationLoaded = false;
      this._hasMissingColumnValues = false;
      this._hasInvalidColumnValues = false;
      this.HasSourceRow = false;
      this.HasWarnings = false;
      this.HasProcessingTimeMessage = false;
      this.FileExists = false;
      this.ItemErrorMessage = string.Empty;
      this.CreatedDateUtc = DateTime.UtcNow;
      this.CreatedDate = DateTime.MinValue;
      this.ModifiedDateUtc = DateTime.UtcNow;
      this.ModifiedDate = DateTime.MinValue;
      this.CreatedByUser = MessageConstants.DEFAULT_USER_NAME;
      this.CreatedByEmail = string.Empty;
      this.ModifiedByUser = MessageConstants.DEFAULT_USER_NAME;
      this.ModifiedByEmail = string.Empty;
      this.LogMessage = string.Empty;
      this.ProcessingTimeMessage = string.Empty;
      this._currentRowItem = null;
      this._metadataContentApprovalStatus = SPContentApprovalStatusType.Pending;
      this._metadataContentApprovalStatusComment = string.Empty;
      this.LogSource2 = string.Empty;
    }

    /// <summary>
    /// Resets the item variables and finds the source row of the item.
    /// </summary>
    /// <param name="itemName">Name of the item.</param>
    private void InitializeItemVariables(string itemName)
    {
      // Item timing starts here, and FileSize is zeroed for the new item.
      this.ItemStatusMessage = string.Empty;
      this.FileSize = 0d;
      this.ItemStartTime = DateTime.Now;
      this.ItemProcessStartTime = DateTime.Now;
      System.Data.DataRow[] sourceRows = null;
      sourceRows = this.FetchRowForBatchOfFileAndFolder(itemName);
      // When nothing matches, _currentRowItem keeps its old value, so ClearAllVariablesToEmpty,
      // which nulls it, must run first.
      if (sourceRows != null && sourceRows.Length != 0)
      {
        this._currentRowItem = sourceRows[0];
      }
    }

    /// <summary>
    /// Gets the source rows that match the item name, the source folder name or the source list.
    /// </summary>
    /// <param name="itemName">Name of the item.</param>
    /// <returns>Returns the matching rows.</returns>
    private System.Data.DataRow[] FetchRowForBatchOfFileAndFolder(string itemName)
    {
      System.Data.DataRow[] sourceRows = null;
      try
      {
        if (this.SourceDataTable != null)
        {
          // In lookup-file mode the first row is always used. An empty table makes the index
          // throw; the catch logs it and the method returns null.
          if (this.Model.IsBatchFileUsedAsLookupFile)
          {
            sourceRows = new System.Data.DataRow[] { this.SourceDataTable.Rows[0] };
          }
          else
          {
            // Matching falls back from the item name to the source folder name and then to the
            // source list URL. Each value is escaped before it is formatted into the row filter.
            sourceRows = this.SourceDataTable.Select(string.Format(MessageConstants.SOURCE_ROW_FILTER_FORMAT, DataTableFilter.EscapeValue(itemName)));
            if (sourceRows.Length == 0)
            {
              sourceRows = this.SourceDataTable.Select(string.Format(MessageConstants.SOURCE_ROW_FILTER_FORMAT, DataTableFilter.EscapeValue(this.SourceFolderName)));
              if (sourceRows.Length == 0)
              {
                sourceRows = this.SourceDataTable.Select(string.Format(MessageConstants.SOURCE_ROW_FILTER_FORMAT, DataTableFilter.EscapeValue(this.SourceList.GetUrl())));
              }
            }
          }
        }
      }
      catch (Exception e)
      {
        ExceptionLogger.GetInstance().WriteToLog(MessageConstants.TASK_RUNNER_CORE_LOG_NAME, MessageConstants.ERROR_FETCHING_SOURCE_ROWS, e.Message, itemName);
      }

      // Returns null when there is no source table or an error occurred, and an empty array when
      // none of the three filters matched.
      return sourceRows;
    }

    /// <summary>
    /// Loads the source row, column values and content approval status of the folder.
    /// </summary>
    /// <param name="destinationFolder">Destination folder.</param>
    /// <param name="sourceFolder">Source folder.</param>
    private void LoadRootFolderDetailsToCurrentSourceRow(DocumentLibraryFolderOperator destinationFolder, DocumentLibraryFolderOperator sourceFolder)
    {
      System.Data.DataRow[] sourceRows = null;
      string sourceFolderUrl = sourceFolder.GetUrl();
      // The folder's row is searched for by its URL, using the same fallback chain as files.
      sourceRows = this.FetchRowForBatchOfFileAndFolder(sourceFolderUrl);
      if (sourceRows != null && sourceRows.Length != 0)
      {
        this.HasSourceRow = true;
        this._currentRowItem = sourceRows[0];
      }
      else if (this.SourceDataTable != null)
      {
        // A missing row counts as a warning only when source data exists; with no source table, no
        // warning is raised.
        this.HasSourceRow = false;
        this.HasWarnings = true;
      }

      this.MapRootFolderDetails(destinationFolder, sourceFolder);

      if (this.HasSourceRow && this._currentRowItem != null)
      {
        // Row validation replaces LogMessage and sets the missing-values flag through out, before
        // the later validation appends to it.
        this.LogMessage = this.ValidateSourceRow(destinationFolder, this._currentRowItem, out this._hasMissingColumnValues);
        this.HasWarnings = this.HasWarnings || this.LogMessage != string.Empty;
      }

      //discussion board items take their values from the parent item
      if (this.SourceList.GetBaseTemplate() == 108 && sourceFolder.GetParentItem() != null)
      {
        this.LoadItemPropertiesIntoSourceRow(this.SourceList, sourceFolder.GetParentItem().GetProperties(), sourceFolder.GetParentItem().GetFieldValues());
      }
      else
      {
        this.LoadItemPropertiesIntoSourceRow(this.SourceList, sourceFolder.GetProperties(), sourceFolder.GetFieldValues());
      }

      // Column validation is appended to the row warnings. The order after it is property mapping,
      // column mapping, user mappings and then column defaults.
      this.LogMessage = Append(this.LogMessage, this.ValidateColumnValues(destinationFolder, ref this._hasMissingColumnValues));
      this.HasWarnings = this.HasWarnings || this.LogMessage != string.Empty;
      this.LoadMetadataFileInformation(destinationFolder);
      this.MapColumnValues(destinationFolder, sourceFolder);
      this.LoadUserMappings(sourceFolder);
      this.ApplyColumnDefaults(destinationFolder, sourceFolder);

      this.LogSource2 = string.Empty;
      // The folder approval setting below applies only when GetLogSource2 returns nothing.
      this.LogSource2 = GetLogSource2(false);

      try
      {
        if (this.LogSource2 == string.Empty)
        {
          switch (this.Model.Metadata.FolderContentApprovalStatus)
          {
            case ContentApprovalStatusOptions.None:
              this.LogSource2 = string.Empty;
              this._metadataContentApprovalStatus = SPContentApprovalStatusType.Pending;
              this._metadataContentApprovalStatusComment = string.Empty;
              break;

            case ContentApprovalStatusOptions.SharePointColumn:
              // The SharePoint-column option reads the status and comment from the folder's
              // properties; a failure reading them is caught below and logged.
              this.LogSource2 = ConvertApprovalStatusToLogSource2(sourceFolder.GetProperties()[MessageConstants.COL__APPROVAL_CONTENT_STATUS].ToString(), true);
              this._metadataContentApprovalStatusComment = sourceFolder.GetProperties()[MessageConstants.COL__APPROVAL_CONTENT_STATUS_MESSAGE].ToString();
              break;

            case ContentApprovalStatusOptions.MetadataFileColumn:
              // The metadata-file option uses the first matched row and leaves the values
              // unchanged when no row matched.
              if (sourceRows != null && sourceRows.Length > 0)
              {
                this.LogSource2 = ConvertApprovalStatusToLogSource2(sourceRows[0][this.Model.Metadata.FolderContentApprovalStatusColumnName].ToString(), true);
                this._metadataContentApprovalStatusComment = sourceRows[0][this.Model.Metadata.FolderContentApprovalStatusComment].ToString();
              }
              break;

            default:
              this.LogSource2 = string.Empty;
              // Any other option value is used directly as the approval status, together with the
              // configured comment.
              this._metadataContentApprovalStatus = (SPContentApprovalStatusType)this.Model.Metadata.FolderContentApprovalStatus;
              this._metadataContentApprovalStatusComment = this.Model.Metadata.FolderContentApprovalStatusComment;
              break;
          }
        }
      }
      catch (Exception e)
      {
        ExceptionLogger.GetInstance().WriteToLog(MessageConstants.TASK_RUNNER_CORE_LOG_NAME, MessageConstants.ERROR_READING_METADATA_FILE_FOR_ALL_STATUS, MessageConstants.ERROR_UPDATING_APPROVAL_STATUS, e.Message);
      }
    }

    /// <summary>
    /// Reads the column mapping values and writes them as properties of the folder.
    /// </summary>
    /// <param name="folder">Destination folder.</param>
    private void LoadMetadataFileInformation(DocumentLibraryFolderOperator folder)
    {
      string strMetaDataFile = string.Empty;
      string strMetaData = string.Empty;

      if (this.Model.Metadata.ExportSharePointColumns != ExportSharePointColumnsOptions.ExportAllUserDefined)
      {
        bool isProperty = true;
        try
        {
          // An existing folder has its properties updated, while a new one gets them added.
          isProperty = folder.Exists();

          foreach (TargetColumn targetCol in this.DestinationDocLib.GetTargetColumns())
          {
            if (targetCol != null && targetCol.IsExported() && !this.TargetList.AllFields.ContainsValue(targetCol))
            {
              strMetaDataFile = string.Empty;
              strMetaData = string.Empty;
              targetCol.GetDataFromColumnMappingSettings(string.Empty, ref strMetaDataFile, ref strMetaData);
              if (isProperty)
              {
                // A column value source of 1 writes the metadata value; any other source writes
                // the mapping-file value.
                if (this.DestinationDocLib.GetColumnValueSource() == 1)
                {
                  folder.UpdateProperty(targetCol.GetInternalName(), strMetaData);
                }
                else
                {
                  folder.UpdateProperty(targetCol.GetInternalName(), strMetaDataFile);
                }
              }
              else if (this.DestinationDocLib.GetColumnValueSource() == 1)
              {
                folder.AddProperty(targetCol.GetInternalName(), strMetaData);
              }
              else
              {
                folder.AddProperty(targetCol.GetInternalName(), strMetaDataFile);
              }
            }
          }
        }
        catch (Exception e)
        {
          // One failing column ends the loop; properties already written stay, and the error is
          // logged with the folder URL.
          ExceptionLogger.GetInstance().WriteToLog(MessageConstants.XPLICA_EXPORT_LOG_NAME, MessageConstants.UPDATE_META_DATA_ERROR_MESSAGE, MessageConstants.ERROR_LOADING_FOLDER_METADATA, folder.GetUrl(), e.Message);
        }
      }
    }

    /// <summary>
    /// Loads the row identifier of the item from the lookup table.
    /// </summary>
    /// <param name="itemName">Name of the item.</param>
    private void LoadRowIdentifierFromLookupTable(string itemName)
    {
      System.Data.DataRow[] rows = null;
      System.Data.DataRow row = null;
      try
      {
        rows = this.FetchRowsFromLookupTable(itemName);
        if (rows != null && rows.Length != 0)
        {
          row = rows[0];
        }

        // Both a missing identifier column and a DBNull value give an empty identifier.
        if (row != null && row.Table.Columns.IndexOf(MessageConstants.COL_ROW_IDENTIFIER) != -1)
        {
          this.RowIdentifier = DBNull.Value.Equals(row[MessageConstants.COL_ROW_IDENTIFIER]) ? string.Empty : row[MessageConstants.COL_ROW_IDENTIFIER].ToString();
        }
        else
        {
          this.RowIdentifier = string.Empty;
        }
      }
      catch (Exception e)
      {
        // After an exception, RowIdentifier keeps its previous value.
        ExceptionLogger.GetInstance().WriteToLog(MessageConstants.TASK_RUNNER_CORE_LOG_NAME, MessageConstants.ERROR_LOADING_ROW_IDENTIFIER_FROM_LOOKUP, e.Message, itemName);
      }
    }

    /// <summary>
    /// Loads the row identifier of the item from the source data table.
    /// </summary>
    /// <param name="itemName">Name of the item.</param>
    private void LoadRowIdentifierFromSourceTable(string itemName)
    {
      System.Data.DataRow[] rows = null;
      System.Data.DataRow row = null;
      try
      {
        // This uses the same fallback chain as the item lookup, so the identifier can come from
        // the folder's or the list's row.
        rows = this.FetchRowForBatchOfFileAndFolder(itemName);
        if (rows != null && rows.Length != 0)
        {
          row = rows[0];
        }

        if (row != null && row.Table.Columns.IndexOf(MessageConstants.COL_ROW_IDENTIFIER) != -1)
        {
          this.RowIdentifier = DBNull.Value.Equals(row[MessageConstants.COL_ROW_IDENTIFIER]) ? string.Empty : row[MessageConstants.COL_ROW_IDENTIFIER].ToString();
        }
        else
        {
          this.RowIdentifier = string.Empty;
        }
      }
      catch (Exception e)
      {
        // After an exception, RowIdentifier keeps its previous value.
        ExceptionLogger.GetInstance().WriteToLog(MessageConstants.TASK_RUNNER_CORE_LOG_NAME, MessageConstants.ERROR_LOADING_ROW_IDENTIFIER, e.Message, itemName);
      }
    }

    /// <summary>
    /// Walks the folder path below the doc lib root and checks every folder on it.
    /// </summary>
    /// <param name="folder">Folder whose path is checked; set to the last folder of the path.</param>
    /// <returns>Returns true if every folder on the path exists or can be used, otherwise false.</returns>
    private bool ResolveFolderPath(ref DocumentLibraryFolderOperator folder)
    {
      bool isFound = true;
      string folderName = string.Empty;
      string folderPath = string.Empty;
      try
      {
        // BACKWARD_STRING is replaced with ROOT_FOLDER so that the path can be split on "/" below.
        folderPath = folder.RelativeUrl;
        folderPath = folderPath.Replace(MessageConstants.BACKWARD_STRING, MessageConstants.ROOT_FOLDER);

        // The root folder URL is stripped without regard to case, then one leading separator is
        // removed. With "/" as the separator, root "Shared" and path "Shared/A/B" give "A/B".
        if (folderPath.StartsWith(this.DestinationDocLib.GetRootFolderUrl(), StringComparison.InvariantCultureIgnoreCase))
        {
          folderPath = folderPath.Substring(this.DestinationDocLib.GetRootFolderUrl().Length);
        }

        if (folderPath.StartsWith(MessageConstants.ROOT_FOLDER))
        {
          folderPath = folderPath.Substring(1);
        }

        // Folders are checked from the top down: "A/B" checks "/A" and then "/A/B". Empty segments
        // from doubled or trailing separators are skipped.
        string[] subFolderNames = folderPath.Split('/');
        folderPath = string.Empty;
        for (int i = 0; isFound && i < subFolderNames.Length; i++)
        {
          folderName = subFolderNames[i].Trim();
          if (!string.IsNullOrEmpty(folderName))
          {
            folderPath = folderPath + MessageConstants.ROOT_FOLDER + folderName;

            folder = this.DestinationDocLib.GetFolder(folderPath);

            // A missing folder is acceptable if it can be created. The first one that cannot be
            // created ends the loop, and folder is left pointing at it.
            if (!folder.Exists())
            {
              isFound = folder.CanBeCreated();
            }
          }
        }
      }
      catch (Exception exception)
      {
        // On an exception, folder keeps the last operator assigned, and the method returns false.
        isFound = false;
        ExceptionLogger.GetInstance().WriteToLog(MessageConstants.TASK_RUNNER_CORE_LOG_NAME, MessageConstants.APPLYING_FILTER_FAILED, exception.Message, folderPath);
      }

      return isFound;
    }
  }
}
