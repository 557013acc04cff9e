/*
 * Imports files, list items and folder items into a destination SharePoint list for the task
 * runner, and records each outcome in shared action fields (_actionResult, _actionStatus,
 * _actionRemarks, destination version and URL) and in running counters. ImportFileFromSource sets
 * system metadata properties, uploads the content stream, persists metadata and checks the file
 * in. ImportFileFromDropOffToTargetLibrary first resolves a routing destination folder and creates
 * the target file there. Only after PrepareFileImport and BeginFileImport succeed does it pass the
 * content to ImportFileFromSource. For folders, InitializeFolderImport clears per-folder state,
 * then GatherSourceFolderInformation and AssignMetadata look up a metadata table row and apply
 * content type, column values, system dates, users and content approval. Most methods catch and
 * log exceptions instead of rethrowing them, so callers learn of failures through return values
 * and the action fields.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using System.Net;
using System.Windows.Forms;
using System.Xml.Serialization;

using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.ListManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.UserGroupManagement;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Comparer;
using Pelvera.Windows.Application.ExceptionManagement;
using Pelvera.Windows.Application.IO;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Text;

using Pelvera.DMS;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.ClassificationManagement;
using Pelvera.XPlica.Exporting.ConfigurationManager;
using Pelvera.XPlica.Exporting.FileManagement;
using Pelvera.XPlica.Exporting.IOManagement;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using rc = Pelvera.XPlica.Exporting.RuleManagement;
#endregion

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
	public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
	{
        #region ImportFileFromSource()
        /// <summary>
        /// Returns the upload result, replaced by PersistMetadata's result when the upload
        /// succeeds. Later check-in failures set _isFileImportFailed and append to the remarks but
        /// leave the return value as it is. Once the upload attempt is entered, the content stream
        /// is closed and disposed whether the upload succeeds or throws.
        /// </summary>
        private bool ImportFileFromSource(SPFileCore file, Stream content)
        {
            bool functionReturnValue = false;
            // Starts true so the finally block still records the destination version if an
            // exception interrupts the import. It is cleared after PersistMetadata runs and set
            // again whenever a check-in is performed.
            bool isCheckedOut = true;
            bool isCheckInNeeded = false;
            try
            {
                // When CanAllowToImport is true, nothing is uploaded. Result -10 and the cancelled
                // status are recorded, and the method returns false.
                if (CanAllowToImport)
                {
                    _isFileImportFailed = true;
                    _actionResult = -10;
                    _actionStatus = Resources.ARS_CANCELLED;
                }
                else
                {
                    try
                    {
                        bool isRequestToResetCreatedDateModifiedDate;

                        // A reset of the Created and Modified dates is requested only for a file
                        // that does not yet exist at the destination.
                        isRequestToResetCreatedDateModifiedDate = !file.IsExisting();

                        // Files whose URL ends with the system-attached suffix never request the
                        // reset. For other files the request also needs PersistSystemUser to
                        // return true. The non-short-circuit & makes PersistSystemUser run even
                        // for files that already exist.
                        if (!file.ServerRelativeUrl.EndsWith(Resources.ARS_SYSTEMATTACHEDSUFFIX, StringComparison.InvariantCultureIgnoreCase))
                        {
                            isRequestToResetCreatedDateModifiedDate = PersistSystemUser(file) & isRequestToResetCreatedDateModifiedDate;
                        }
                        else
                        {
                            isRequestToResetCreatedDateModifiedDate = false;
                        }

                        file.ResetStatus();

                        // For an existing file in a document library, the version before upload is
                        // captured. After the upload it is compared with the new version to decide
                        // whether a minor check-in is needed.
                        if (file.IsExisting() && _destinationList.IsDocumentLibrary())
                        {
                            _actionDestinationFileVersion = file.MajorMinorVersionUI.ToString();
                            
                            BeginDocumentVersioning(file);                            
                        }

                        try
                        {
                            // The property-setting upload is used only when the destination
                            // version family value is at least 2 and the file URL ends with
                            // neither the owner suffix nor the author suffix. Every other file
                            // goes through the four-argument UploadFile overload with fixed flags.
                            if (((int)_destinationList.DestinationSiteSPVFc.MajorMinorVersionUILatest.SPVersionFamily) >= 2 && file.Url.EndsWith(Resources.ARS_IOWNER, StringComparison.InvariantCultureIgnoreCase) == false && file.Url.EndsWith(Resources.ARS_IAUTHOR, StringComparison.InvariantCultureIgnoreCase) == false)
                            {
                                bool isToCheckOut = false;
                                // System properties are set here only when there is no _x64updater
                                // or it reports that it cannot update system metadata. Otherwise
                                // the upload runs without them, with isToCheckOut and
                                // isCheckInNeeded both left false.
                                if ((_x64updater == null) || (_x64updater.CanUpdateSystemMetadata == false))
                                {
                                    isCheckInNeeded = this._isFilePublishNeeded;
                                    try
                                    {
                                        if (((int)_destinationList.DestinationSiteSPVFc.MajorMinorVersionUILatest.SPVersionFamily) == 2)
                                        {
                                            // Clears the check-in comment for version family 2.
                                            // Because _fileCheckInComment is a field, the empty
                                            // comment also remains for later calls.
                                            _fileCheckInComment = "";
                                        }

                                        // The template name is compared case-insensitively. A
                                        // match requests a check-out as part of the upload.
                                        if (string.IsNullOrEmpty(_taskSettings.Lookup.ColumnMappingTemplate) == false && (string.Equals(_taskSettings.Lookup.ColumnMappingTemplate, "Complete Machine-Readable Metadata", StringComparison.InvariantCultureIgnoreCase)))
                                        {
                                            isToCheckOut = true;
                                        }
                                        // Approval status and approval comment are written only
                                        // when mapping settings exist, file approval import is not
                                        // DoNotImport, and the destination list has content
                                        // approval enabled.
                                        if (((this._columnMappingSettings != null) && this._columnMappingSettings.MetadataSettings.FileContentApprovalStatus != ContentApprovalStatusOptions.DoNotImport) && _destinationList.IsContentApprovalEnabled())
                                        {
                                            file.SetProperty(Resources.ARS_APPROVALSTATUS, this._contentApprovalStatus.ToString());
                                            file.SetProperty(Resources.ARS_SPSDS_APPROVALCOMMENT, this._contentApprovalStatusComment);
                                        }

                                        if ((this._columnMappingSettings != null) && this._columnMappingSettings.MetadataSettings.ImportFileCreatedDate)
                                        {
                                            // The UTC value wins whenever it differs from
                                            // DateTime.MinValue, and Created is then tagged Utc.
                                            // Only when the UTC value is MinValue is the local
                                            // value used, and only if it is later than MinValue;
                                            // Created is then tagged Local. If both are MinValue,
                                            // Created is not set at all.
                                            if (this._fileTimeCreatedUtc.CompareTo(DateTime.MinValue) == 0)
                                            {
                                                if (this._fileTimeCreated.CompareTo(DateTime.MinValue) > 0)
                                                {
                                                    file.SetProperty(Resources.ARS_CREATED, this._fileTimeCreated.ToString());
                                                    file.ChangeToDateTimeKind(Resources.ARS_CREATED, DateTimeKind.Local);
                                                }
                                            }
                                            else
                                            {
                                                file.SetProperty(Resources.ARS_CREATED, this._fileTimeCreatedUtc.ToString());
                                                file.ChangeToDateTimeKind(Resources.ARS_CREATED, DateTimeKind.Utc);
                                            }
                                        }

                                        if ((this._columnMappingSettings != null) && this._columnMappingSettings.MetadataSettings.ImportFileModifiedDate)
                                        {
                                            // Follows the same rule as Created: the UTC modified
                                            // time if set, otherwise the local modified time if
                                            // later than MinValue, otherwise Modified is left
                                            // unset.
                                            if (this._fileTimeLastModifiedUtc.CompareTo(DateTime.MinValue) == 0)
                                            {
                                                if (this._fileTimeLastModified.CompareTo(DateTime.MinValue) > 0)
                                                {
                                                    file.SetProperty(Resources.ARS_MODIFIED, this._fileTimeLastModified.ToString());
                                                    file.ChangeToDateTimeKind(Resources.ARS_MODIFIED, DateTimeKind.Local);
                                                }
                                            }
                                            else
                                            {
                                                file.SetProperty(Resources.ARS_MODIFIED, this._fileTimeLastModifiedUtc.ToString());
                                                file.ChangeToDateTimeKind(Resources.ARS_MODIFIED, DateTimeKind.Utc);
                                            }
                                        }
                                        // The source author ID is kept only when created-by import
                                        // is enabled and the ID is neither "0" nor the system user
                                        // ID. In every other case, including null mapping
                                        // settings, the author becomes the ID looked up for the
                                        // destination log-on user.
                                        if ((this._columnMappingSettings != null) && this._columnMappingSettings.MetadataSettings.ImportFileCreatedBy && (this._fileCreatedById != "0" && this._fileCreatedById != Resources.ARS_ID_SYSTEMUSER))
                                        {
                                            file.SetProperty(Resources.ARS_AUTHOR, this._fileCreatedById);
                                        }
                                        else
                                        {
                                            string id = string.Empty;
                                            string logOnUserName = string.Empty;
                                            // Claims-based SharePoint 2007 destinations use the
                                            // request manager's service log-on user name. All
                                            // other providers use _destinationDomainUserName.
                                            if (_taskSettings.DestinationSite.Provider == StsProvider.SharePoint2007ClaimsBased)
                                            {
                                                logOnUserName = _destinationList.DestinationSiteSPVFc.RequestManager.ServiceLogOnUserNameToUse;
                                            }
                                            else
                                            {
                                                logOnUserName = _destinationDomainUserName;
                                            }
                                            string newVal = _destinationList.DestinationSiteSPVFc.GetUserID(logOnUserName, UserIDQueryType.ById, ref id);
                                            file.SetProperty(Resources.ARS_AUTHOR, newVal);
                                        }

                                        // Uses the same selection as the author field, applied to
                                        // the editor: the source modifier ID if it qualifies,
                                        // otherwise the looked-up destination log-on user ID.
                                        if ((this._columnMappingSettings != null) && this._columnMappingSettings.MetadataSettings.ImportFileModifiedBy && (this._fileModifiedById != "0" && this._fileModifiedById != Resources.ARS_ID_SYSTEMUSER))
                                        {
                                            file.SetProperty(Resources.ARS_EDITOR, this._fileModifiedById);
                                        }
                                        else
                                        {
                                            string id = string.Empty;
                                            string logOnUserName = string.Empty;
                                            if (_taskSettings.DestinationSite.Provider == StsProvider.SharePoint2007ClaimsBased)
                                            {
                                                logOnUserName = _destinationList.DestinationSiteSPVFc.RequestManager.ServiceLogOnUserNameToUse;
                                            }
                                            else
                                            {
                                                logOnUserName = _destinationDomainUserName;
                                            }
                                            string newVal = _destinationList.DestinationSiteSPVFc.GetUserID(logOnUserName, UserIDQueryType.ById, ref id);
                                            file.SetProperty(Resources.ARS_EDITOR, newVal);
                                        }
                                    }
                                    catch (Exception exc)
                                    {
                                        // A failure while setting properties is only logged as a
                                        // warning. The upload still proceeds with whatever
                                        // properties were already set.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_LOG_CLASSNAME, Resources.ARS_WARN, new object[]{Resources.ARS_EXCLUDED_PERSISTSYSTEMUSER_ERROR, exc.Message});
                                    }
                                }

                                // Passes the check-in, check-out and date-reset decisions made
                                // above, together with the current check-in comment.
                                functionReturnValue = file.UploadFile(content, isCheckInNeeded, _fileCheckInComment, isToCheckOut, isRequestToResetCreatedDateModifiedDate);
                            }
                            else
                            {
                                functionReturnValue = file.UploadFile(content, _fileCheckInComment, false, true);
                            }
                        }
                        catch (Exception exc)
                        {
                            // An upload exception only sets the remarks. functionReturnValue stays
                            // false, so the failure branch below marks the file as failed.
                            _actionRemarks = exc.Message;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_ERROR, Resources.ARS_LOG_MODULENAME, exc.Message);
                        }
                        finally
                        {
                            if (content != null)
                            {
                                // Closes and disposes the stream here, so the caller must not use
                                // it afterwards. Setting content to null affects only the local
                                // parameter.
                                content.Close();
                                content.Dispose();
                                content = null;
                            }
                        }

                        // Resets the status again before the post-upload version is read and
                        // logged.
                        file.ResetStatus(); 

                        _actionDestinationFileVersion = file.MajorMinorVersionUI.ToString();
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_LOG_CLASSNAME, Resources.ARS_INFO, new object[]{Resources.ARS_UPLOADING_FILE, _destinationList.FullUrl(), file.FullUrl(), file.ParentFolder.ServerRelativeUrl});

                        // For destination lists with base template number 117, each parent folder
                        // URL is cached once in _workflowFilesChanged. The Contains check prevents
                        // duplicate entries when several files share a folder.
                        if ((_destinationList.GetBaseTemplateNo() == 117) && (_workflowFilesChanged.Contains(file.ParentFolder.ServerRelativeUrl) == false))
                        {
                            _workflowFilesChanged.Add(file.ParentFolder.ServerRelativeUrl);
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_LOG_CLASSNAME, Resources.ARS_INFO, new object[]{Resources.ARS_CACHING_WORKFLOWCHANGE_DUETO_FILEUPLOAD, _destinationList.FullUrl(), file.FullUrl(), file.ParentFolder.ServerRelativeUrl});
                        }

                        if (functionReturnValue == false)
                        {
                            // A false upload result is recorded as status index -4, result -1 and
                            // the failed status.
                            _actionStatusIndex = -4;
                            _isFileImportFailed = true;
                            _actionResult = -1;
                            _actionStatus = Resources.ARS_FAILED;
                        }
                        else
                        {
                            // Uses the _actionResult value present on entry. Only 1 and 3 update
                            // the counters: both add _fileSize to _exportedSize; 1 also counts a
                            // new version or a new file depending on _isFileAlreadyExist, and 3
                            // counts an overwrite. Any other value changes no counter.
                            switch (_actionResult)
                            {
                                case 1:
                                    //New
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
                                    //Overwritten
                                    _exportedSize += _fileSize;
                                    _filesOverwritten++;
                                    break;
                            }

                            if (functionReturnValue)
                            {
                                // Metadata is persisted after the upload, and its result becomes
                                // the return value. isCheckedOut is cleared, so the version is
                                // re-read only if a check-in follows.
                                functionReturnValue = PersistMetadata(file);
                                isCheckedOut = false;
                            }

                            // For SharePoint2010RTM document libraries, a minor check-in runs when
                            // the version string differs from the one captured earlier, compared
                            // case-insensitively. For example, a captured "1.0" against a current
                            // "1.1" triggers it. Equal strings skip the check-in.
                            if (_destinationList.DestinationSiteSPVFc.MajorMinorVersionUILatest.SPVersionFamily == SPVersionFamily.SharePoint2010RTM && _destinationList.IsDocumentLibrary() && string.Compare(_actionDestinationFileVersion, file.MajorMinorVersionUI.ToString(), true, CultureInfo.InvariantCulture) != 0)
                            {
                                bool isCheckedIn = CheckIn(file, CheckInType.MinorCheckIn);
                                if (isCheckedIn)
                                {
                                    file.ResetStatus();
                                    isCheckedOut = true;
                                }
                                else
                                {
                                    _isFileImportFailed = true;
                                    _actionRemarks = AppendActionString(_actionRemarks, Resources.ARS_FILECHECKIN_FAILED);
                                }
                            }
                            if (isCheckedOut)
                            {
                                _actionDestinationFileVersion = file.MajorMinorVersionUI.ToString();
                            }
                            _actionDestinationItemName = file.ServerRelativeUrl;
                            try
                            {
                                // If a checked-out version is still present, CheckIn runs. The
                                // remarks are saved before it and restored after it, so only the
                                // appended failure text reflects the check-in outcome.
                                if (file.HasCheckedOutVersion())
                                {
                                    string currentRemarks = _actionRemarks;
                                    bool appendFailure = !(CheckIn(file));
                                    _actionRemarks = currentRemarks;
                                    file.ResetStatus();
                                    isCheckedOut = true;
                                    if (appendFailure)
                                    {
                                        _isFileImportFailed = true;
                                        _actionRemarks = AppendActionString(_actionRemarks, Resources.ARS_FILECHECKIN_FAILED);
                                    }
                                }
                            }
                            catch (Exception exc)
                            {
                                _actionRemarks = exc.Message;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_SINGLEFILEIMPL, Resources.ARS_ERROR, new object[]{Resources.ARS_TO_DETERMINE_FILESTATUS_ERROR, exc.Message});
                            }
                        }
                    }
                    catch (Exception exc)
                    {
                        // Any exception in the import body is recorded as status index -4, result
                        // -7 and the failed status, with the exception message as the remarks, and
                        // the method returns false.
                        functionReturnValue = false;
                        _actionStatusIndex = -4;
                        _actionResult = -7;
                        _actionRemarks = exc.Message;
                        _actionStatus = Resources.ARS_FAILED;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_SINGLEFILEIMPL, Resources.ARS_UPLOADING_FILE_ERROR, exc.Message);
                    }
                    finally
                    {
                        // Runs on success and failure alike. The version is refreshed only when
                        // isCheckedOut is set, while the base URL is always set to the parent
                        // folder's full URL.
                        if (isCheckedOut)
                        {
                            _actionDestinationFileVersion = file.MajorMinorVersionUI.ToString();
                        }

                        _actionDestinationBaseURL = file.ParentFolder.FullUrl();
                    }
                }
            }
            catch (Exception exc)
            {
                // The outer catch only logs and returns false. It does not touch the action
                // fields.
                functionReturnValue = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_SINGLEFILEIMPL, Resources.ARS_ERROR, exc.Message);
            }
            return functionReturnValue;
        }
        #endregion

        #region ImportFileFromDropOffToTargetLibrary()
        /// <summary>
        /// Reads the source content either as a buffered stream (writeStreamBuffering) or as a web
        /// response. It resolves the final routing folder through _x64updater, creates the target
        /// file there, then prepares, begins and imports it. targetFile is set only when the whole
        /// chain succeeds. If the import step is never reached, the stream or response is closed
        /// here.
        /// </summary>
        private bool ImportFileFromDropOffToTargetLibrary(SPFileCore sourceFile, string absoluteSourceFilePath, bool writeStreamBuffering, out SPFileCore targetFile)
        {
            bool flag = false;
            Stream stream = null;
            HttpWebResponse response = null;
            string finalDestinationFolder = string.Empty;
            targetFile = null;
            string sourceFileName = string.Empty;
            SPFileCore resultFile = null;
            SPFolderCore core = null;
            try
            {
                string fullUrl = sourceFile.FullUrl();
                if (writeStreamBuffering)
                {
                    stream = sourceFile.GetContentStream(Resources.ARS_ID_SYSTEMUSER, ApplicationProtocolLayerType.Http);
                }
                else
                {
                    response = sourceFile.GetWebResponse();
                }
                // Takes the text after the last slash as the file name. For example,
                // "Drop/Sub/a.docx" yields "a.docx". With no slash, LastIndexOf returns -1, so the
                // whole URL is used.
                sourceFileName = fullUrl.Substring(fullUrl.LastIndexOf(@"/") + 1);
                try
                {
                    // A failure to resolve the routing folder is only logged.
                    // finalDestinationFolder stays empty, and the failure branch below records it.
                    finalDestinationFolder = _x64updater.GetFinalRoutingDestinationFolderUrl(_destinationList.DestinationSiteSPVFc.SiteUrl, sourceFile.FullUrl());
                }
                catch (Exception exc)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_ERROR, Resources.ARS_INITIALIZE_ASYNC_IMPORT, exc.Message);
                }
                if (string.IsNullOrEmpty(finalDestinationFolder) == false)
                {
                    // Finds the list that owns the destination folder. Its date format, time
                    // format and ById user option are set before the file is created in the
                    // folder.
                    SPListCore core2 = _destinationList.DestinationSiteSPVFc.GetSPList(finalDestinationFolder);
                    core = core2.GetFolder(finalDestinationFolder);
                    core2.DateFormat = _taskSettings.Lookup.DateFormat;
                    core2.TimeFormat = _taskSettings.Lookup.TimeFormat;
                    core2.UserOption(UserIDQueryType.ById);
                    string uniqueIdOfSourceLibrary = finalDestinationFolder.Substring(core2.DestinationSiteSPVFc.SiteUrl.Length + 1) + @"/" + sourceFileName;
                    resultFile = core2.UploadFile(sourceFileName, core.RelativeUrl + @"/" + sourceFileName, true);
                }
                else
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_SINGLEFILEIMPL, Resources.ARS_INITIALIZE_ASYNC_IMPORT, new object[]{Resources.ARS_UNABLETOFIND_DESTINATIONFOLDER, sourceFile.FullUrl()});
                    // Appends the failed text to the existing status rather than replacing it.
                    _actionStatus = _actionStatus + Resources.ARS_FAILED;
                }
            }
            catch (Exception exc)
            {
                flag = false;
                // Clearing the folder URL makes the condition below skip the import and close the
                // stream or response instead.
                finalDestinationFolder = string.Empty;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_SINGLEFILEIMPL, Resources.ARS_INITIALIZE_ASYNC_IMPORT, exc.Message);
            }
            // Short-circuit order matters. PrepareFileImport runs only when a file was created in
            // a resolved folder, and BeginFileImport runs only after PrepareFileImport returns
            // true.
            if (((resultFile != null) && string.IsNullOrEmpty(finalDestinationFolder) == false) && (PrepareFileImport(resultFile, absoluteSourceFilePath, 1.0) && BeginFileImport(resultFile, 1.0)))
            {
                if (writeStreamBuffering)
                {
                    if (ImportFileFromSource(resultFile, stream))
                    {
                        flag = true;
                        targetFile = resultFile;
                    }
                }
                else if (ImportFileFromSource(resultFile, response))
                {
                    flag = true;
                    targetFile = resultFile;
                }
            }
            else
            {
                // On this path neither the stream nor the response has been handed on, so both are
                // closed here.
                if (stream != null)
                {
                    stream.Close();
                }
                if (response != null)
                {
                    response.Close();
                }
            }
            return flag;
        }
        #endregion

        #region EndDocumentVersioning()
        /// <summary>
        /// Returns the result of CheckIn for the file. An exception is logged and returns false.
        /// </summary>
        private bool EndDocumentVersioning(SPFileCore file)
        {
            bool functionReturnValue = false;
            try
            {
                VersioningType type;
                type = _taskSettings.FileOptions.DocumentVersioning;
                functionReturnValue = CheckIn(file);
            }
            catch (Exception exc)
            {
                functionReturnValue = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_INITIALIZE_ASYNC_IMPORT, Resources.ARS_END_FILE_VERSIONING, exc.Message);
            }
            return functionReturnValue;
        }
        #endregion

        #region ImportListItem()
        /// <summary>
        /// Updates the destination item in place when it already exists. Otherwise it creates a new
        /// item under destinationFolder, passing destinationItem by ref. A failure clears the
        /// destination name and records the export-failed status, the exception message and result
        /// -702.
        /// </summary>
        private void ImportListItem(SPListItemCore sourceItem, SPFolderCore destinationFolder, bool hasUnique, ref SPListItemCore destinationItem, string absoluteSourceFilePath)
        {
            try
            {
                if ((destinationItem != null) && destinationItem.IsExisting())
                {
                    //RE-EXPORT
                    UpdateListItem(sourceItem, absoluteSourceFilePath, 1.0, hasUnique, false, ref destinationItem);
                }
                else
                {
                    CreateNewItem(sourceItem, destinationFolder, absoluteSourceFilePath, false, hasUnique, ref destinationItem);
                }
            }
            catch (Exception exc)
            {
                _actionStatus = Resources.ARS_EXPORTFAILED;
                _actionDestinationItemName = "";
                _actionRemarks = exc.Message;
                _actionResult = -702;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_LOG_MODULENAME, Resources.ARS_FILERUNNERTASKCORE, exc.Message);
            }
        }
        #endregion

        #region ImportFolderItem()
        /// <summary>
        /// Updates an existing destination item through UpdateFolderItem. Otherwise the
        /// RetainListItemID setting chooses between the retain-ID and plain creation methods. Both
        /// receive the class field _targetItem by ref rather than the destinationItem parameter.
        /// Exceptions are only logged and leave the action fields unchanged.
        /// </summary>
        private void ImportFolderItem(SPListItemCore sourceItem, SPFolderCore destinationFolder, string absoluteSourceFilePath, bool hasUnique, ref SPListItemCore destinationItem, ref SPFolderCore targetFolder)
        {
            try
            {
                if ((destinationItem != null) && destinationItem.IsExisting())
                {
                    //RE-EXPORT
                    UpdateFolderItem(sourceItem, absoluteSourceFilePath, destinationFolder, 1.0, hasUnique, ref destinationItem, ref targetFolder);
                }
                else if (_taskSettings.ListOption.RetainListItemID)
                {
                    CreateNewFolderItemRetainID(sourceItem, absoluteSourceFilePath, destinationFolder, ref _targetItem, ref targetFolder);
                }
                else
                {
                    CreateNewFolderItem(absoluteSourceFilePath, destinationFolder, ref _targetItem, ref targetFolder, sourceItem);
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_LOG_MODULENAME, Resources.ARS_EXPORTFOLDERITEM, exc.Message);
            }
        }
        #endregion

        #region InitializeFolderImport()
        /// <summary>
        /// Resets per-folder flags, values and error descriptions so that nothing from a previously
        /// processed folder carries over. AssignMetadata only ORs into _isMetadataError, so that
        /// flag has to be cleared here first.
        /// </summary>
        private void InitializeFolderImport()
        {
            _doesRuleAllowToImport = false;
            _isMandatoryMetadataError = false;
            _isSystemUsersError = false;
            _isMetatdataEntryAvailable = false;
            _isMetadataError = false;
            _isContentTypeError = false;
            _isFileAlreadyExist = false;
            _folderExtension = "";
            // The local time fields start at the current UTC time, while the UTC fields start at
            // DateTime.MinValue.
            _folderTimeCreated = DateTime.UtcNow;
            _folderTimeCreatedUtc = DateTime.MinValue;
            _folderTimeLastModified = DateTime.UtcNow; ;
            _folderTimeLastModifiedUtc = DateTime.MinValue;
            // Created-by and modified-by default to the system user ID, with empty display names.
            _folderCreatedById = Resources.ARS_ID_SYSTEMUSER;
            _folderCreatedBy = string.Empty;
            _folderModifiedById = Resources.ARS_ID_SYSTEMUSER;
            _folderModifiedBy = string.Empty;
            _metadataErrorDescription = "";
            _actionInfo = "";
            _createdByErrorDescription = string.Empty;
            _createdDateErrorDescription = string.Empty;
            _modifiedByErrorDescription = string.Empty;
            _modifiedDateErrorDescription = string.Empty;
            _isCreatedByError = false;
            _isCreatedDateError = false;
            _isModifiedByError = false;
            _isModifiedDateError = false;
            _contentTypeErrorDescription = "";
            _metadataRow = null;
            // A new list is allocated each time, so unresolved taxonomy fields from earlier
            // folders are dropped.
            _unresolvedTaxonomyFields = new List<MetadataColumnSyncWithUnresolvedTaxonomyFields>();
            // Approval defaults to Pending with an empty comment and no error.
            _contentApprovalStatus = SPContentApprovalStatusType.Pending;
            _contentApprovalStatusComment = "";
            _contentApprovalStatusErrorDescription = "";
        }
        #endregion

        #region GatherSourceFolderInformation()
        /// <summary>
        /// Resets the file type, size and time fields, setting the time fields to local now. It
        /// then stores the first matching metadata row in _metadataRow. When nothing matches,
        /// _metadataRow keeps its earlier value.
        /// </summary>
        private void GatherSourceFolderInformation(string absoluteSourceFolderPath)
        {
            _fileType = "";
            _fileSize = 0;
            _fileTimeCreated = System.DateTime.Now;
            _fileTimeLastModified = System.DateTime.Now;
            DataRow[] metadataRow = null;
            metadataRow = GetMetadataRowForFolder(absoluteSourceFolderPath);
            if (metadataRow != null && metadataRow.Length > 0)
            {
                _metadataRow = metadataRow[0];
            }
        }
        #endregion

        #region GetMetadataRowForFolder
        /// <summary>
        /// Returns null when there is no metadata table. When the batch file is the lookup file,
        /// the table's first row is used. Otherwise three lookups are tried in turn: the given
        /// folder path, then _sourcePath, then the source list URL. The result may be an empty
        /// array.
        /// </summary>
        private DataRow[] GetMetadataRowForFolder(string absoluteSourceFolderPath)
        {
            DataRow[] rows = null;
            try
            {
                if (_metadataTable != null)
                {
                    if (_taskSettings.IsBatchFileUsedAsLookupFile == true)
                    {
                        // On an empty table, Rows[0] throws. The catch logs it and null is
                        // returned.
                        rows = new DataRow[] { _metadataTable.Rows[0] };
                    }
                    else
                    {
                        // For example, if no row has the folder path but one has _sourcePath, the
                        // second Select returns that row, and the list URL is never tried.
                        rows = _metadataTable.Select(string.Format("mlc.FilePath = {0}", StringFormat.Quotes(absoluteSourceFolderPath)));
                        if (rows.Length == 0)
                        {
                            rows = _metadataTable.Select(string.Format("mlc.FilePath = {0}", StringFormat.Quotes(_sourcePath)));
                            if (rows.Length == 0)
                            {
                                rows = _metadataTable.Select(string.Format("mlc.FilePath = {0}", StringFormat.Quotes(_sourceList.FullUrl())));
                            }
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_ERROR, Resources.ARS_EXECUTE_JOB, new object[]{exc.Message, absoluteSourceFolderPath});
            }
            return rows;
        }
        #endregion

        #region AssignMetadata()
        /// <summary>
        /// Looks up the metadata row by the source folder's full URL and assigns the content type.
        /// It then applies, in order, row values, source column values, specific values, system
        /// dates, users and approval settings. Error texts accumulate through AppendActionString,
        /// and _isMetadataError is only ever ORed.
        /// </summary>
        private void AssignMetadata(SPFolderCore targetFolder, SPFolderCore sourceFolder)
        {
            DataRow[] rows = null;
            string fileServerRelativeUrl = sourceFolder.FullUrl();
            rows = GetMetadataRowForFolder(fileServerRelativeUrl);
            if (rows != null && rows.Length > 0)
            {
                _isMetatdataEntryAvailable = true;
                _metadataRow = rows[0];
            }
            else if (_metadataTable != null)
            {
                _isMetatdataEntryAvailable = false;
            }
            AssignContentType(targetFolder, sourceFolder);
            if (_isMetatdataEntryAvailable)
            {
                if (_metadataRow != null)
                {
                    // The out argument overwrites _isMandatoryMetadataError. The later setters
                    // take it by ref and can only build on this value.
                    _metadataErrorDescription = SetMetadataValues(targetFolder, _metadataRow, out _isMandatoryMetadataError);
                    _isMetadataError |= _metadataErrorDescription != string.Empty;
                }
            }
            // For source lists with base template number 108 where a real folder is found, list
            // item properties and version family come from that real folder instead.
            if (_sourceList.GetBaseTemplateNo() == 108 && sourceFolder.GetRealFolderIfFounded() != null)
            {
                FetchMetadata(_sourceList, sourceFolder.GetRealFolderIfFounded().ListItemProperties, sourceFolder.GetRealFolderIfFounded().SPVersionFamily, true);
            }
            else
            {
                FetchMetadata(_sourceList, sourceFolder.ListItemProperties, sourceFolder.SPVersionFamily, true);
            }
            // Writes the column values to the folder's associated item and appends any error text.
            _metadataErrorDescription = AppendActionString(_metadataErrorDescription, SetColumnValues(targetFolder.AssociatedItem, ref _isMandatoryMetadataError));
            _isMetadataError |= _metadataErrorDescription != string.Empty;
            // Specific values are applied only when the list cache defines specific-value fields.
            if (_listCache.SpecifcValueFields.Count > 0)
            {
                _metadataErrorDescription = AppendActionString(_metadataErrorDescription, SetSpecificValues(targetFolder, ref _isMandatoryMetadataError));
                _isMetadataError |= _metadataErrorDescription != string.Empty;
            }
            SetSystemDates(targetFolder, sourceFolder);
            SetSystemLastUpdatedDate(sourceFolder);
            SetSystemUsers(targetFolder, sourceFolder);
            //Check content approval status service settings
            _contentApprovalStatusErrorDescription = "";
            // An empty string means the approval service check passed. Only then are the folder
            // approval options applied below.
            _contentApprovalStatusErrorDescription = CheckServiceStatusForContentApproval(false);
            try
            {
                if (_columnMappingSettings != null)
                {
                    SetFolderApproverComments();
                }
                if (_contentApprovalStatusErrorDescription == "")
                {
                    string approvalText = string.Empty;
                    // DoNotImport restores Pending with an empty comment. FromSource derives the
                    // status from the source folder's approval status property. Every other option
                    // converts directly through ToApprovalStatus. In the last two cases the
                    // resulting approval text replaces the status tag in the comment.
                    switch (_columnMappingSettings.MetadataSettings.FolderContentApprovalStatus)
                    {
                        case ContentApprovalStatusOptions.DoNotImport:
                            _contentApprovalStatusErrorDescription = "";
                            _contentApprovalStatus = SPContentApprovalStatusType.Pending;
                            _contentApprovalStatusComment = "";
                            break;
                        case ContentApprovalStatusOptions.FromSource:
                            _contentApprovalStatusErrorDescription = SetContentApprovalStatus(sourceFolder.ListItemProperties[Resources.ARS_APPROVALSTATUS].ToString(), true, sourceFolder.ContainingList.History());
                            approvalText = GetApprovalText(_contentApprovalStatus, sourceFolder.ContainingList.History());
                            ReplaceContentApprovalCommentMacro(approvalText);
                            break;
                        default:
                            _contentApprovalStatusErrorDescription = "";
                            _contentApprovalStatus = _columnMappingSettings.MetadataSettings.FolderContentApprovalStatus.ToApprovalStatus();
                            approvalText = GetApprovalText(_contentApprovalStatus, sourceFolder.ContainingList.History());
                            ReplaceContentApprovalCommentMacro(approvalText);
                            break;
                    }
                }
            }
            catch (Exception exc)
            {
                // Exceptions while applying approval settings are only logged as a warning. The
                // remaining metadata results stay in place.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_ERROR, Resources.ARS_CONTENTSTATUS_SETTINGS, new object[]{Resources.ARS_SS_WARNING, exc.Message});
            }

            // Any created-by, created-date, modified-by, modified-date or content-type error also
            // marks a metadata error. The flag is never cleared here.
            _isMetadataError = _isMetadataError || _isCreatedByError || _isCreatedDateError || _isModifiedByError || _isModifiedDateError || _isContentTypeError;
            rows = null;
        }
        #endregion

        #region ReplaceContentApprovalCommentMacro()
        /// <summary>
        /// Replaces every occurrence of the status tag in the approval comment with the given
        /// status. For example, a comment holding the tag once, with status "Approved", becomes the
        /// same text with "Approved" in place of the tag. A null comment is left null, and
        /// exceptions are only logged.
        /// </summary>
        private void ReplaceContentApprovalCommentMacro(string status)
        {
            try
            {
                if (_contentApprovalStatusComment != null)
                {
                    _contentApprovalStatusComment = _contentApprovalStatusComment.Replace(Resources.ARS_CONTENTAPPROVAL_STATUS_SMART_TAG, status);
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.ARS_ERROR, Resources.ARS_REPLACE_APPROVAL_STATUS, exc.Message);
            }
        }
        #endregion
	}
}
