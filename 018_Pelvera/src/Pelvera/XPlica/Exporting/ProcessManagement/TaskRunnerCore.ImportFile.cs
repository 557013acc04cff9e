/*
 * Imports one SPFile into the destination list as one step of a task run, and records the outcome
 * in the runner's shared action fields. ImportFile drives the sequence: PrepareFileImport and
 * BeginFileImport gate the work, and ImportFileFromSource commits the content together with its
 * created and modified dates and users. When the destination has file publishing enabled, the
 * committed file is then moved from the drop-off to the target library. ImportFileFromSource also
 * updates the export counters, persists metadata and checks the file in. Finally ImportFile folds
 * the metadata, user, date, content type and approval error descriptions into _actionRemarks or
 * _actionInfo, tracks the process and refreshes the runner UI.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Threading;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Exceptions;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.DAL;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.XPlica.Exporting.XPlicaListManagement15.V15;
using Pelvera.XPlica.Exporting.XPlicaListManagement15.V16;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region PRIVATE METHODS...

        /// <summary>
        /// Runs the whole import for one file, and nothing is committed unless both
        /// PrepareFileImport and BeginFileImport return true. Of the two gates, only a false result
        /// from PrepareFileImport sets _isFileImportFailed here. Once the import has begun,
        /// innerProcessIndex is added to ProcessIndex whether or not it throws.
        /// writeStreamBuffering is only passed on to the drop-off move.
        /// </summary>
        private void ImportFile(SPFile file, string absoluteSourceFilePath, double innerProcessIndex,
             bool writeStreamBuffering, HttpWebResponse response)
        {
            if (PrepareFileImport(file, absoluteSourceFilePath, innerProcessIndex))
            {
                // When BeginFileImport returns false, the method returns without advancing
                // ProcessIndex, appending error descriptions, tracking or updating the UI.
                if (BeginFileImport(file, innerProcessIndex))
                {
                    try
                    {
                        // Commits the file and its system metadata; the outcome is recorded in
                        // shared fields such as _actionResult, _actionStatus, _actionRemarks and
                        // _isFileImportFailed, which the finally block reads.
                        ImportFileFromSource(file, response);

                        if (_destinationList != null)
                        {
                            //Check the file publish available...
                            if (_destinationList.IsFilePublishingEnabled())
                            {
                                SPFile destinationSpFile = null;
                                // The out parameter receives the file as it exists in the target
                                // library after it has been moved out of the drop-off.
                                if (ImportFileFromDropOffToTargetLibrary(file, absoluteSourceFilePath, writeStreamBuffering, out destinationSpFile))
                                {
                                    // The source file is cleaned up and the destination URLs are
                                    // switched only when a moved file actually came back, so
                                    // tracking and the UI update below describe the final
                                    // location.
                                    if (destinationSpFile != null)
                                    {
                                        file.Cleanup();
                                        _actionDestination = destinationSpFile.GetServerRelativeUrl();
                                        _actionDestinationBaseURL = destinationSpFile.GetParentFolder().GetServerRelativeUrl();
                                        // This reassigns the local parameter only, so the later
                                        // steps in this method use the moved file; the caller's
                                        // variable is not affected.
                                        file = destinationSpFile;
                                    }
                                }
                            }
                        }
                    }
                    catch (Exception exception)
                    {
                        // Any exception from the commit or the publishing move marks the action
                        // failed with these fixed codes and counts one more entry error; the
                        // finally block still appends the error descriptions and tracks the
                        // process.
                        _actionStatusIndex = -4;
                        _actionResult = -7;
                        _actionRemarks = exception.Message;
                        _actionStatus = "Failed";

                        //Incremet the errors count
                        _entryFileErrors++;

                        //Write a log to Error Log
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore : ImportFile", "ImportAllSettings : ImportFileFromSource", exception.Message);
                    }
                    finally
                    {
                        // Runs whether or not the import threw, so once BeginFileImport succeeded
                        // progress advances by innerProcessIndex exactly once.
                        ProcessIndex += innerProcessIndex;

                        #region Metadata Error

                        // Metadata problems are reported in two ways: a single task-level tracking
                        // entry, and a per-file remark plus activity log entry.
                        if (_isMetadataError)
                        {
                            //Add the entry to the task details if there is any extraction error on metadata file_only once
                            if (!_doesContainMetadataExtractionError && _isMetatdataEntryAvailable)
                            {
                                // Setting the flag before TrackTaskProcessDetails means that, once
                                // it is true, later files skip this branch, so the extraction
                                // error entry is tracked only once.
                                _doesContainMetadataExtractionError = true;

                                //Track the process ...
                                TrackTaskProcessDetails();
                            }

                            if (_metadataErrorDescription != string.Empty)
                            {
                                // A period is added only when the remarks already hold text that
                                // doesn't end with one. For example, remarks "Timeout" become
                                // "Timeout." before the description is appended, while empty
                                // remarks get no leading period.
                                if (_actionRemarks != string.Empty)
                                {
                                    if (!_actionRemarks.EndsWith("."))

                                        _actionRemarks += ".";
                                }

                                // The metadata description is prefixed with
                                // CommonMessages.MetadataErrorInSourceFile, and it is also written
                                // to the activity log against _metadataRow.
                                _actionRemarks += CommonMessages.MetadataErrorInSourceFile + _metadataErrorDescription;

                                //Track the Activity Log Errors...
                                TrackMetadataErrorActivityLog(_metadataRow, _metadataErrorDescription);
                            }
                        }

                        #endregion Metadata Error

                        #region Errors during Created By update or modified By update or created date update or modified date update

                        //Errors during Created By update or modified By or created or modified date updates
                        if (!string.IsNullOrEmpty(_createdByErrorDescription))
                        {
                            // Each of the four user and date descriptions goes to _actionRemarks
                            // when its matching error flag is set, and to _actionInfo otherwise.
                            // Only remarks feed the " with Errors" suffix set below.
                            if (_isCreatedByError)
                            {
                                if (_actionRemarks != string.Empty)
                                {
                                    if (!_actionRemarks.EndsWith("."))

                                        _actionRemarks += ".";
                                }

                                _actionRemarks += _createdByErrorDescription;
                            }
                            else
                            {
                                // When the flag is not set, the same period rule is applied to
                                // _actionInfo, so the description is kept as information rather
                                // than as an error.
                                if (_actionInfo != string.Empty)
                                {
                                    if (!_actionInfo.EndsWith("."))

                                        _actionInfo += ".";
                                }

                                //Implace with Info ...
                                _actionInfo += _createdByErrorDescription;
                            }
                        }

                        // The modified-by description follows the same routing, keyed on
                        // _isModifiedByError.
                        if (!string.IsNullOrEmpty(_modifiedByErrorDescription))
                        {
                            if (_isModifiedByError)
                            {
                                if (_actionRemarks != string.Empty)
                                {
                                    if (!_actionRemarks.EndsWith("."))

                                        _actionRemarks += ".";
                                }

                                _actionRemarks += _modifiedByErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty)
                                {
                                    if (!_actionInfo.EndsWith("."))

                                        _actionInfo += ".";
                                }

                                //Implace with Info
                                _actionInfo += _modifiedByErrorDescription;
                            }
                        }

                        // The created-date description follows the same routing, keyed on
                        // _isCreatedDateError.
                        if (!string.IsNullOrEmpty(_createdDateErrorDescription))
                        {
                            if (_isCreatedDateError)
                            {
                                if (_actionRemarks != string.Empty)
                                {
                                    if (!_actionRemarks.EndsWith("."))

                                        _actionRemarks += ".";
                                }

                                _actionRemarks += _createdDateErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty)
                                {
                                    if (!_actionInfo.EndsWith("."))

                                        _actionInfo += ".";
                                }

                                //Implace with Info
                                _actionInfo += _createdDateErrorDescription;
                            }
                        }

                        // The modified-date description follows the same routing, keyed on
                        // _isModifiedDateError.
                        if (!string.IsNullOrEmpty(_modifiedDateErrorDescription))
                        {
                            if (_isModifiedDateError)
                            {
                                if (_actionRemarks != string.Empty)
                                {
                                    if (!_actionRemarks.EndsWith("."))

                                        _actionRemarks += ".";
                                }

                                _actionRemarks += _modifiedDateErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty)
                                {
                                    if (!_actionInfo.EndsWith("."))

                                        _actionInfo += ".";
                                }

                                //Implace with Info
                                _actionInfo += _modifiedDateErrorDescription;
                            }
                        }

                        #endregion Errors during Created By update or modified By update or created date update or modified date update

                        #region OTHERS...

                        // The content type description follows the same routing, keyed on
                        // _isContentTypeError.
                        if (!string.IsNullOrEmpty(_contentTypeErrorDescription))
                        {
                            if (_isContentTypeError)
                            {
                                if (_actionRemarks != string.Empty)
                                {
                                    if (!_actionRemarks.EndsWith("."))

                                        _actionRemarks += ".";
                                }

                                _actionRemarks += _contentTypeErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty)
                                {
                                    if (!_actionInfo.EndsWith("."))

                                        _actionInfo += ".";
                                }

                                //Implace with Info ...
                                _actionInfo += _contentTypeErrorDescription;
                            }
                        }

                        // Unlike the blocks above, an approval status description always goes to
                        // the remarks. It is prefixed with
                        // CommonMessages.ErrorIncontentApprovalStatus and joined through
                        // AppendActionString instead of the inline period rule.
                        if (_contentApprovalStatusErrorDescription != "")
                        {
                            _actionRemarks = AppendActionString(_actionRemarks, CommonMessages.ErrorIncontentApprovalStatus +
                                                                                _contentApprovalStatusErrorDescription);
                        }

                        // A positive _actionResult with non-blank remarks means the file went in
                        // but something failed along the way, so " with Errors" is appended to the
                        // current status. The failure paths set negative results, so "Failed" is
                        // never given the suffix here.
                        if (_actionResult > 0 && _actionRemarks.Trim() != string.Empty)
                        {
                            _actionStatus = _actionStatus + " with Errors";
                        }

                        #endregion OTHERS...

                        //Track the import process states
                        TrackImportProcess();

                        //change the associate Monitor to _isAdvancedSettingsExists- index
                        UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                    }//finally        
                }//if
            }//if
            else
            {
                // A false PrepareFileImport only flags the failure; ProcessIndex, tracking and the
                // UI update are left untouched.
                _isFileImportFailed = true;
            }
        }

        /// <summary>
        /// Returns true only when CommitWithCheckin succeeded and the following PersistMetadata
        /// also succeeded. A failed check-in afterwards sets _isFileImportFailed and the remarks
        /// but does not change the returned value. Exceptions raised inside are caught, logged and
        /// turn the result false.
        /// </summary>
        private bool ImportFileFromSource(SPFile file, HttpWebResponse response)
        {
            bool returnState = false;
            // Stays false unless the system-property branch below copies _isFilePublishNeeded into
            // it; it is then passed to CommitWithCheckin.
            bool isPublishNeeded = false;
            try
            {
                // When CanAllowToImport is true, the file is not committed at all: the action is
                // marked failed with result -10 and the method returns false.
                if (CanAllowToImport)
                {
                    //Set the Error occured, because can import to list
                    _isFileImportFailed = true;

                    _actionResult = -10;
                    _actionStatus = "Failed";
                }
                else
                {
                    try
                    {
                        #region Intitalize _isPublish variable

                        // isPublish starts true only for a file that is not a new version of an
                        // existing one.
                        bool isPublish = !file.IsNewFileVersion();

                        // Files whose name ends with "ndTeamplink" (case-insensitive) are never
                        // published. For all other files PersistSystemUser runs and its result is
                        // combined in; because the non-short-circuit & is used, PersistSystemUser
                        // is called even when isPublish is already false.
                        if (!file.GetName().EndsWith("ndTeamplink", StringComparison.InvariantCultureIgnoreCase))
                        {
                            isPublish = PersistSystemUser(file) & isPublish;
                        }
                        else
                        {
                            isPublish = false;
                        }

                        #endregion Intitalize _isPublish variable

                        //Persist the source file
                        file.ResetStatus();
                        // For a new version, versioning is started before the commit only if the
                        // destination list keeps versions, and the version number being imported
                        // is recorded first.
                        if (file.IsNewFileVersion())
                        {
                            if (_destinationList.IsVersioningEnabled())
                            {
                                //Enable document versioning.......
                                _actionDestinationFileVersion = file.GetVersion().ToString();
                                BeginDocumentVersioning(file);
                            }
                        }

                        //Persist the destination file
                        _actionDestinationItemName = file.GetName();

                        // Failures while setting attributes or committing are logged and stored in
                        // _actionRemarks but don't skip the clean-up below; returnState then stays
                        // false and the failure branch runs.
                        try
                        {
                            //Default false, this will be set to true for the Reader column mapping template
                            var createdByAsFileAuthor = false;

                            // System properties are set on the file only for servers at or above
                            // the 2010 version, and only for files outside folders ending in
                            // WorkflowHistory or Workflows. In every other case the file is
                            // committed with its properties untouched.
                            if (_destinationList.GetSite().GetVersion().GetServerVersion() >= SPServerVersion.SPServer2010 &&
                                !file.GetRelativeFolder().EndsWith("WorkflowHistory", StringComparison.InvariantCultureIgnoreCase) &&
                                !file.GetRelativeFolder().EndsWith("Workflows", StringComparison.InvariantCultureIgnoreCase))
                            {
                                //Check _spMetadataUpdater is NULL or not for web part and aspx pages...
                                if (_destinationList.GetSite().GetVersion().GetServerVersion() > SPServerVersion.SPServer2013 || _x64updater == null || (!_x64updater.CanUpdateSystemMetadata))
                                {
                                    // Reached when the server is newer than 2013, when no
                                    // _x64updater exists, or when it can't update system metadata.
                                    // In those cases the attributes are set on the file before
                                    // CommitWithCheckin, and publishing follows
                                    // _isFilePublishNeeded.
                                    isPublishNeeded = _isFilePublishNeeded;

                                    #region Set the default attributers

                                    // A failure while setting any attribute is only logged. The
                                    // commit still goes ahead with whichever properties were set
                                    // before the exception.
                                    try
                                    {
                                        // Only the "Reader" column mapping template (compared
                                        // case-insensitively) asks the commit to use the
                                        // created-by user as the file author.
                                        if (!string.IsNullOrEmpty(_taskSettings.Lookup.ColumnMappingTemplate) && string.Equals(_taskSettings.Lookup.ColumnMappingTemplate, "Reader", StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            createdByAsFileAuthor = true;
                                        }

                                        // Approval status and comments are copied only when column
                                        // mapping settings exist, approval import is not
                                        // DoNotImport, and the destination list is moderated.
                                        if (_columnMappingSettings != null &&
                                           _columnMappingSettings.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.DoNotImport &&
                                            _destinationList.IsListModerated())
                                        {
                                            #region World Wide Migration

                                            file.SetProperty(PSPropertyNames.MODERATION_STATUS, _contentApprovalStatus.ToString());
                                            file.SetProperty(PSPropertyNames.APPROVER_COMMENTS, _contentApprovalStatusComment);

                                            #endregion World Wide Migration
                                        }

                                        #region FileInfo

                                        // The created date prefers UTC: a _fileTimeCreatedUtc
                                        // other than MinValue is written with DateTimeKind.Utc.
                                        // Otherwise the local time is used only if it is later
                                        // than MinValue, and if both are MinValue the property is
                                        // not set.
                                        if (_columnMappingSettings != null && _columnMappingSettings.MetadataSettings.ImportFileCreatedDate)
                                        {
                                            //Check the UTC Times available, if not use the local times

                                            if (_fileTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                                            {
                                                //Local Time
                                                if (_fileTimeCreated.CompareTo(DateTime.MinValue) > 0)
                                                {
                                                    // The value is passed as text from
                                                    // DateTime.ToString(), which formats with the
                                                    // current culture, and its kind is recorded
                                                    // separately.
                                                    file.SetProperty(PSPropertyNames.CREATED_DATE, _fileTimeCreated.ToString());
                                                    file.SetDateTimeKind(PSPropertyNames.CREATED_DATE, DateTimeKind.Local);
                                                }
                                            }
                                            else
                                            {
                                                //use utc
                                                file.SetProperty(PSPropertyNames.CREATED_DATE, _fileTimeCreatedUtc.ToString());
                                                file.SetDateTimeKind(PSPropertyNames.CREATED_DATE, DateTimeKind.Utc);
                                            }
                                        }

                                        // The modified date follows the same rule: the UTC value
                                        // is used if it is set, the local value if only that one
                                        // is set, and nothing is written otherwise.
                                        if (_columnMappingSettings != null && _columnMappingSettings.MetadataSettings.ImportFileModifiedDate)
                                        {
                                            if (_fileTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                                            {
                                                //Local Time
                                                if (_fileTimeLastModified.CompareTo(DateTime.MinValue) > 0)
                                                {
                                                    file.SetProperty(PSPropertyNames.MODIFIED_DATE, _fileTimeLastModified.ToString());
                                                    file.SetDateTimeKind(PSPropertyNames.MODIFIED_DATE, DateTimeKind.Local);
                                                }
                                            }
                                            else
                                            {
                                                //use utc
                                                file.SetProperty(PSPropertyNames.MODIFIED_DATE, _fileTimeLastModifiedUtc.ToString());
                                                file.SetDateTimeKind(PSPropertyNames.MODIFIED_DATE, DateTimeKind.Utc);
                                            }
                                        }
                                        // The source creator is kept only when created-by import
                                        // is enabled and the id is neither of the two system
                                        // accounts. In every other case, including when no mapping
                                        // settings exist, the importing account is resolved and
                                        // written instead.
                                        if (_columnMappingSettings != null &&
                                            _columnMappingSettings.MetadataSettings.ImportFileCreatedBy &&
                                            _fileCreatedById != SystemUsers.SYSTEM && _fileCreatedById != SystemUsers.SYSTEM_Office365)
                                        {
                                            file.SetProperty(PSPropertyNames.CREATEDBY, _fileCreatedById);
                                        }
                                        else
                                        {
                                            //If the createdby property is empty, set the current user as author
                                            string errorInfo = string.Empty;

                                            //Fix for Task ID: 208984 and 209179 Issue: Unable to set created by and modified by field in current user

                                            string userLogin = null;

                                            // Office 365 destinations use the app name from the
                                            // site's request manager as the login, while other
                                            // providers use _destinationDomainUserName.
                                            if (_taskSettings.DestinationSite.Provider == StsProvider.Office365)
                                            {
                                                //Fixed Issue for Task ID: 209179 Unable to set created by and modified by field in office 365
                                                userLogin = _destinationList.GetSite().RequestManager.GetSPAppName();
                                            }
                                            else
                                            {
                                                //Fixed Issue for Task ID: 208984
                                                userLogin = _destinationDomainUserName;
                                            }

                                            // The login is resolved against the destination site,
                                            // and the resolved value is what gets stored as the
                                            // creator.
                                            string resolvedUserLogin = _destinationList.GetSite().ResolveUserOrGroup(userLogin, UserIDQueryType.UserLogin, ref errorInfo);
                                            file.SetProperty(PSPropertyNames.CREATEDBY, resolvedUserLogin);
                                        }

                                        // The modified-by value mirrors the created-by rule: the
                                        // source id is kept only when import is enabled and the id
                                        // is not a system account, and otherwise the importing
                                        // account is resolved.
                                        if (_columnMappingSettings != null &&
                                            _columnMappingSettings.MetadataSettings.ImportFileModifiedBy &&
                                            _fileModifiedById != SystemUsers.SYSTEM && _fileModifiedById != SystemUsers.SYSTEM_Office365)
                                        {
                                            file.SetProperty(PSPropertyNames.MODIFIEDBY, _fileModifiedById);
                                        }
                                        else
                                        {
                                            string errorInfo = string.Empty;

                                            string userLogin = null;

                                            if (_taskSettings.DestinationSite.Provider == StsProvider.Office365)
                                            {
                                                //Fixed Issue for Task ID: 209179 Unable to set created by and modified by field in office 365
                                                userLogin = _destinationList.GetSite().RequestManager.GetSPAppName();
                                            }
                                            else
                                            {
                                                //Fixed Issue for Task ID: 208984
                                                userLogin = _destinationDomainUserName;
                                            }

                                            string resolvedUserLogin = _destinationList.GetSite().ResolveUserOrGroup(userLogin, UserIDQueryType.UserLogin, ref errorInfo);
                                            file.SetProperty(PSPropertyNames.MODIFIEDBY, resolvedUserLogin);
                                        }

                                        #endregion FileInfo
                                    }
                                    catch (Exception except)
                                    {
                                        // Logging here keeps attribute failures apart from commit
                                        // failures, which are logged under FileImport below.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore : ImportFileFromSource", "ImportAllSettings : FileAttribute", new object[] { "Failed import the file attribute to XPlica", except.Message });
                                    }

                                    #endregion Set the default attributers
                                }
                            }

                            // Uploads the content from the response together with the check-in
                            // comment and the size as text, passing the publish and author flags
                            // computed above. The result decides every later branch.
                            returnState = file.CommitWithCheckin(response, _fileCheckInComment, Convert.ToString(_fileSizeInBytes), isPublishNeeded, createdByAsFileAuthor, isPublish);
                        }
                        catch (Exception exception1)
                        {
                            // A commit error replaces any earlier remarks, and returnState stays
                            // false so that the failure branch below runs.
                            _actionRemarks = exception1.Message;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunnerCore : ImportFileFromSource", "ImportAllSettings : FileImport", exception1.Message);
                        }
                        #region Clean up...

                        //Reset the File status
                        file.ResetStatus();

                        //Update the information...
                        _actionDestinationFileVersion = file.GetVersion().ToString();

                        // Logs the destination list URL, the file URL and the parent folder name
                        // for each committed or attempted file.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonMessages.TaskRunnerCoreName, "ImportFileFromSource", new object[] { "", _destinationList.GetServerRelativeUrl(), file.GetServerRelativeUrl(), file.GetParentFolder().GetName() });

                        //intialize to check if the workflow list is the destination of the current file
                        if (_destinationList.GetBaseTemplate() == 117 && (!_workflowFilesChanged.Contains(file.GetParentFolder().GetName())))
                        {
                            // When the destination list's base template is 117, each parent folder
                            // name is recorded in _workflowFilesChanged, and the Contains check
                            // keeps each name there only once.
                            _workflowFilesChanged.Add(file.GetParentFolder().GetName());
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(CommonMessages.TaskRunnerCoreName, "ImportFileFromSource", new object[] { "", _destinationList.GetServerRelativeUrl(), file.GetServerRelativeUrl(), file.GetParentFolder().GetName() });
                        }

                        // A failed commit overwrites the result with these codes, including any
                        // result set earlier for this file.
                        if (!returnState)
                        {
                            _isFileImportFailed = true;
                            _actionResult = -1;
                            _actionStatusIndex = -4;
                            _actionStatus = "Failed";
                        }
                        else
                        {
                            // Counters change only for _actionResult 1 or 3. For example, result 1
                            // with _isFileAlreadyExist true adds _fileSize to _exportedSize and
                            // increments _fileVersionsExported, whereas result 3 adds the size and
                            // counts an overwrite.
                            switch (_actionResult)
                            {
                                case 1:
                                    //Report
                                    _exportedSize += _fileSize;
                                    if (_isFileAlreadyExist)
                                    {
                                        _fileVersionsExported++;
                                    }
                                    else
                                    {
                                        _filesExported++;
                                    }
                                    break;

                                case 3:
                                    //Report
                                    _exportedSize += _fileSize;
                                    _filesOverwritten++;
                                    break;
                            }

                            //Fix for TASK ID : 130843
                            //Shift the metadata updation at the end of the iteration.(For new versions,folder file count will be 0 so metadata updation ignored)
                            if (returnState)
                            {
                                // Metadata is persisted only after the commit, and its result
                                // replaces returnState, so a metadata failure makes the method
                                // return false even though the file was committed.
                                returnState = PersistMetadata(file);
                            }

                            // The version and name are read again because committing and
                            // persisting metadata can change them on the destination file.
                            _actionDestinationFileVersion = file.GetVersion().ToString();
                            _actionDestinationItemName = file.GetName();

                            // The check-in is wrapped separately so that its failure only sets
                            // remarks and leaves the commit result and counters intact.
                            try
                            {
                                //intialize to check if the CheckIn is enabled or not
                                if (file.IsCheckInEnabled())
                                {
                                    //Save the original remarks
                                    var remarks = _actionRemarks;

                                    //Check the file is checked-in or not
                                    var failedToCheckIn = !CheckIn(file);

                                    //Restore the remarks...
                                    _actionRemarks = remarks;

                                    // CheckIn may overwrite _actionRemarks, so the earlier remarks
                                    // are restored before the status is reset. A failed check-in
                                    // then marks the import failed and appends
                                    // CommonMessages.UnableToCheckIn.
                                    file.ResetStatus();

                                    if (failedToCheckIn)
                                    {
                                        _isFileImportFailed = true;
                                        _actionRemarks = AppendActionString(_actionRemarks, CommonMessages.UnableToCheckIn);
                                    }
                                }
                            }
                            catch (Exception exception)
                            {
                                // An exception from the check-in replaces the remarks with its
                                // message and is logged, while returnState keeps its value.
                                _actionRemarks = exception.Message;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(@"TaskRunnerCore : ImportFileFromSource", @"ImportFileFromSource", new object[] { @"ImportAllSettings : CheckIn", exception.Message });
                            }
                        }

                        #endregion Clean up...
                    }
                    catch (Exception exception)
                    {
                        // Any exception outside the inner guarded blocks marks the action failed
                        // with the same codes that ImportFile uses for its own failures.
                        returnState = false;
                        _actionStatusIndex = -4;
                        _actionResult = -7;
                        _actionRemarks = exception.Message;
                        _actionStatus = "Failed";

                        //Write to the Log
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(
                            "TaskRunnerCore : ImportFileFromSource", "ImportAllSettings : Commit",
                            exception.Message);
                    }
                    finally
                    {
                        // Runs on success and on failure, so the recorded version and base URL
                        // reflect the file's state even after an error.
                        file.ResetStatus();

                        //if there is any error and still it put in the files
                        _actionDestinationFileVersion = file.GetVersion().ToString();

                        // The parent folder URL is stored here as the base URL. ImportFile may
                        // later replace it with the target library folder after a publishing move.
                        _actionDestinationBaseURL = file.GetParentFolder().GetServerRelativeUrl();
                    }
                }
            }
            catch (Exception exception)
            {
                // The outer catch also covers exceptions thrown from the finally block above, and
                // only logs them.
                returnState = false;

                //Write to the Log
                ErrorLog.ActiveErrorLogWriter.WriteToLog(
                    "TaskRunnerCore : ImportFileFromSource", "ImportFileFromSource",
                    exception.Message);
            }

            // Returns false for a skipped import, a failed commit, failed metadata persistence or
            // any caught exception.
            return returnState;
        }

        #endregion PRIVATE METHODS...
    }
}
