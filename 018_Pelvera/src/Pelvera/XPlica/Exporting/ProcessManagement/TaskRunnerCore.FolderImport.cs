/*
 * Creates one destination folder during a library migration, records the outcome as an activity
 * entry, and provides small wrappers that turn check-out, check-in, undo and delete failures into
 * false plus a remark. CreateFolder builds the target path and applies the reimport and redo
 * rules. It fills the shared _action* fields, then calls PrepareFolderImport to gather source data
 * and metadata. It then either creates the folder, through a system-update call when that is
 * allowed, or treats the folder as existing. Its inner finally turns the flags into a status,
 * counters and remarks, and its outer finally calls TrackImportProcess once the folder reached
 * preparation. BeginListItemImport and BeginFolderItemImport use _isPreExportActionDone so the
 * overwrite delete runs only on the first call while that flag is clear.
 */
#region Initialization

using System;
using System.Data;
using System.IO;
using System.Security.Cryptography.X509Certificates;
using System.Windows.Forms;
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.WorkflowServices;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.DMS;
using Pelvera.SharePoint;
using Pelvera.SharePoint.Exceptions;
using Pelvera.SharePoint.Remoting.Lists;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using Pelvera.XPlica.Exporting.Layout;
using Pelvera.XPlica.Exporting.Metadata;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Model.ColumnMappings;
using Pelvera.XPlica.Exporting.Model.LogAnalysis;
using Pelvera.XPlica.Exporting.Model.Metadata;
using Pelvera.XPlica.Exporting.Model.Filter;
using Pelvera.XPlica.Exporting.ProcessManagement.Importer;
using Pelvera.XPlica.Exporting.Services;
using Pelvera.XPlica.Exporting.Taxonomy;
using Pelvera.SharePoint.Remoting.UserProfiles;

using Pelvera.SharePoint.Remoting.RequestManagement;
#endregion

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// Represents the core run time for all tasks. This class is base for all tasks.
    /// </summary>
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// This is the core method for folder/library migration.
        /// </summary>
        /// <param name="sourceFolder">Source folder.</param>
        /// <param name="destinationFolder">Destination folder.</param>
        /// <param name="doesRequireFolderCreation">
        /// States if folder is to be created.
        /// </param>
        /// <param name="doesListCreatedByXPlica">
        /// States if the list is created by XPlica.
        /// </param>
        /// <param name="targetFolder">Created targe folder is returned as out parameter.</param>
        /// <param name="isCreatedByXPlica">Specifies whether the record is created by XPlica.</param>
        /// <returns>True on success otherwise false.</returns>
        bool CreateFolder(
            IFolder sourceFolder,
            IFolder destinationFolder,
            bool doesRequireFolderCreation,
            bool doesListCreatedByXPlica,
            out IFolder targetFolder,
            out bool isCreatedByXPlica)
        {
            // The eligibility flags are reset on every call: export defaults to allowed and delete
            // to not allowed, and only a matching reimport or redo row below changes them.
            _isElligleForFolderExport = true;
            _isElligleForFolderDelete = false;
            bool isSuccess = false;
            bool isAlreadyProcessed = false;
            string errorDescription;
            bool isStatusSet = false;
            bool contentApproval = false;
            bool isDocumentLibraryCreatedByXPlica = false;
            bool isCaseFolderCreated = false;
            // targetFolder starts as the destination, so callers get the destination back when no
            // folder is created or the method leaves before the create call.
            targetFolder = destinationFolder;
            isCreatedByXPlica = false;
            try
            {
                isAlreadyProcessed = false;
                // This is taken before the creation check, so it is updated even when
                // doesRequireFolderCreation is false.
                _discussionLastUpdatedTime = sourceFolder.DiscussionLastActiveDateTime;
                if (doesRequireFolderCreation)
                {
                    // Its result is not kept here; the name used below comes from
                    // GetUploadFolderName on the source item properties.
                    this.RetrieveNewNameForFolder(sourceFolder.Name);

                    string folderName = this.GetUploadFolderName(sourceFolder.FolderItemProperty);

                    // The default path is the destination relative URL, the path separator
                    // constant and the folder name; for example a destination at Docs/A and a
                    // folder B give Docs/A, the separator, then B.
                    string relativeUrl = destinationFolder.RelativeURL + SpecialConstants.sSharePointSite_Seperator_Path + folderName;

                    // When the destination has an explorer and a parent explorer whose relative
                    // URL begins with the system-document prefix (case-insensitive), the path is
                    // rebuilt from the site-relative destination path instead, and
                    // isCaseFolderCreated records that choice.
                    if (destinationFolder.Explorer != null && destinationFolder.ParentExplorer != null && destinationFolder.ParentExplorer.RelativeURL.StartsWith(SpecialConstants.sSystemDocument_ContentType, StringComparison.InvariantCultureIgnoreCase))
                    {
                        relativeUrl = this._siteRelativeDestiantionPath + SpecialConstants.sSharePointSite_Seperator_Path + folderName;
                        isCaseFolderCreated = true;
                    }

                    //Create New Folder
                    targetFolder = this._destinationList.CreateFolder(folderName, relativeUrl, true);

                    // Reimport and redo both look up a prior activity row for this folder, and the
                    // first row counts only if its object path equals the source name and its
                    // object type is the folder type. A match makes a reimport skip the folder and
                    // a redo delete it. With both set, the reimport skip wins because of the early
                    // return below.
                    if (this._isTaskReimport || this._isRedo)
                    {
                        DataRow[] row = this._taskSettings.GetReimportActivityRow(sourceFolder.Name, this._sourceIndex.ToString(), Constant.sNotApplicable);

                        if (row != null && row.Length > 0)
                        {
                            DataRow sourceRow = row[0];

                            if (sourceRow[Constant.sObjectPath].ToString() == sourceFolder.Name &&
                                sourceRow[Constant.sObjectType].ToString() == Constant.sFolderObjectName)
                            {
                                if (this._isTaskReimport)
                                {
                                    this._isElligleForFolderExport = false;
                                }

                                if (this._isRedo)
                                {
                                    this._isElligleForFolderDelete = true;
                                }
                            }
                        }
                    }

                    //Do not process the folders and files that are not selected for Re-import option
                    if (!this._isElligleForFolderExport && this._isTaskReimport)
                    {
                        // The skipped folder is counted and reported as success.
                        // isAlreadyProcessed is still false, so the outer finally writes no
                        // activity record for it.
                        this._entryFolderIgnored++;
                        return true;
                    }

                    // An existing folder is deleted only for a matching redo row. Its status is
                    // reset only when the delete succeeds, so after a failed delete the folder is
                    // still treated as existing.
                    if (targetFolder.IsFolderExists)
                    {
                        if (this._isElligleForFolderDelete && targetFolder.Delete())
                            targetFolder.ResetStatus();
                    }

                    // These fields describe the activity record for this folder.
                    // PrepareFolderImport sets several of them again and clears _actionInfo, so
                    // _actionTime ends up as the time Prepare ran, while the item-name fields set
                    // here survive.
                    this._actionName = Constant.sCreateFolder;
                    this._actionSource = sourceFolder.Name;
                    this._actionSourceBaseURL = sourceFolder.Explorer.Name;
                    this._actionSourceItemName = sourceFolder.DisplayName;
                    this._actionDestination = targetFolder.Explorer.Name;
                    this._actionDestinationBaseURL = targetFolder.Explorer.Name;
                    this._actionDestinationItemName = targetFolder.DisplayName;
                    this._actionResult = 0;
                    this._actionRemarks = string.Empty;
                    this._actionStatusIndex = 0;
                    this._actionMetadataRemarks = string.Empty;
                    this._actionStatus = string.Empty;
                    this._actionFileSize = Constant.sNotApplicable;
                    this._actionSourceFileVersion = Constant.sNotApplicable;
                    this._actionDestinationFileVersion = Constant.sNotApplicable;
                    this._actionTime = DateTime.Now;
                    this._actionSorceItemID = sourceFolder.ID.ToString();
                    this.InitializeFolderImport();
                    this.UpdateRunnerUI(Constant.sCreateFolder, this._index, UIUpdateState.Migration);
                    if (!isCaseFolderCreated)
                        _ = targetFolder.Explorer.RelativeURL;
                    // PrepareFolderImport returns true on every path that does not throw, so this
                    // branch runs whenever preparation completes. isAlreadyProcessed is set inside
                    // it, so from here on the outer finally tracks the folder.
                    if (this.PrepareFolderImport(targetFolder, sourceFolder) == true)
                    {
                        isDocumentLibraryCreatedByXPlica = false;
                        errorDescription = string.Empty;
                        isAlreadyProcessed = true;
                        string currentContentType = string.Empty;
                        try
                        {
                            // && binds tighter than ||, so this reads as (list created by XPlica
                            // and parent template not 109) or folder missing. A missing folder
                            // always goes through the create call; an existing one does so only in
                            // such a list.
                            if (
                                doesListCreatedByXPlica
                                && (
                                targetFolder.ParentList.BaseTemplate != 109
                                ) ||
                                !targetFolder.IsFolderExists
                                )
                            {
                                // The system-update route is chosen only when the destination
                                // content type name starts with the system-document prefix and an
                                // updater exists that reports CanUpdateSystemMetadataByCsom;
                                // otherwise the plain create is used.
                                if (this._destinationContentType != null && this._destinationContentType.Name.StartsWith(SpecialConstants.sSystemDocument_ContentType, StringComparison.InvariantCultureIgnoreCase) && this._x64updater != null && this._x64updater.CanUpdateSystemMetadataByCsom)
                                {
                                    contentApproval = true;
                                }
                                else
                                {
                                    contentApproval = false;
                                }

                                //in folders we have to update metadata
                                if (this._destinationContentType != null)
                                {
                                    currentContentType = this._destinationContentType.Name;
                                }
                                else
                                {
                                    // Without a destination content type, the folder default
                                    // content type constant is passed to either create call.
                                    currentContentType = SpecialConstants.sDefaultContentTypeForFolder;
                                }

                                if (contentApproval)
                                {
                                    isSuccess = targetFolder.CreateFolder_SystemUpdateByCsom(currentContentType);
                                }
                                else
                                {
                                    isSuccess = targetFolder.CreateFolder(currentContentType);
                                }


                                // isStatusSet becomes true only when the system-update create
                                // succeeded. The finally block uses it to tell a new folder from
                                // an existing one on the approval path.
                                if (isSuccess)
                                {
                                    this._actionDestination = targetFolder.Name;
                                    if (contentApproval)
                                    {
                                        isStatusSet = true;
                                    }

                                    //Document Library Created
                                    isDocumentLibraryCreatedByXPlica = true;
                                }
                            }
                            else
                            {
                                // On the existing-folder path the folder counts as a success
                                // without any create call. isStatusSet stays false, so the finally
                                // block reports it as already existing.
                                isSuccess = true;
                                this._actionDestination = targetFolder.Name;

                                // A destination list with base template 117 sets
                                // _isWorkflowExists; nothing in this file resets it.
                                if (this._destinationList.BaseTemplate == 117)
                                {
                                    this._isWorkflowExists = true;
                                }

                                // Unlike the create path, the approval flag here depends only on
                                // the content type name, not on the updater.
                                if (this._destinationContentType != null && this._destinationContentType.Name.StartsWith(SpecialConstants.sSystemDocument_ContentType, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    contentApproval = true;
                                }

                                /// We will have property saying this is a document set 
                                /// and call the snapshot/V1.0 Version capture
                                if (targetFolder.ParentList.IsDocumentSetLibrary ||
                                    targetFolder.ParentList.DoesContainDocumentSetItems
                                    )
                                {
                                    // A major version is the default. A list that contains
                                    // document set items takes a major version only when the
                                    // content approval status is Approved; any other status gives
                                    // a minor one.
                                    bool isMajorVersion = true;

                                    if (targetFolder.ParentList.DoesContainDocumentSetItems)
                                    {
                                        if (this._contentApprovalStatus == XPlicaListManagement12.SPContentApprovalStatusType.Approved)
                                        {
                                            isMajorVersion = true;
                                        }
                                        else
                                        {
                                            isMajorVersion = false;
                                        }
                                    }
                                    // A document set version is captured only with an updater and while
                                    // _lastCapturedFolder is empty. It is set just below and never
                                    // cleared in this method, so after the first folder in a run,
                                    // no later folder takes this capture.
                                    if (contentApproval && this._x64updater != null && String.IsNullOrEmpty(this._lastCapturedFolder))
                                    {
                                        this._x64updater.CaptureDocumentSetVersion(targetFolder.ParentList, targetFolder.ParentList.ID, targetFolder.RelativeUrl, isMajorVersion, string.Empty, ref errorDescription);
                                    }
                                    // The undo check-out and the _lastCapturedFolder update happen
                                    // for every document set folder, whether or not a version was
                                    // captured above.
                                    targetFolder.UndoCheckout();
                                    this._lastCapturedFolder = targetFolder.RelativeUrl;
                                }
                            }
                        }
                        #region Catch

                        catch (Exception ex)
                        {
                            // A failure in creation or capture is logged and turns isSuccess
                            // false. The exception message becomes the error remark in the finally
                            // block.
                            isSuccess = false;
                            errorDescription = ex.Message;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Constant.sProductName, Constant.sCreateFolderFailedLog, errorDescription);
                        }

                        #endregion
                        finally
                        {
                            // isContentApprovalSet only decides whether a successful status gets
                            // the warning suffix at the end of this block.
                            bool isContentApprovalSet = false;
                            if (isSuccess)
                            {
                                // On the approval path, isStatusSet gives status index 3 and
                                // Success, and without it the status is AlreadyExists. On the
                                // plain path, a new folder gives index 3 and Completed, otherwise
                                // FolderAlreadyExists. Both paths count the folder as completed,
                                // and isCreatedByXPlica is true only in the index-3 cases.
                                this._actionResult = 1;
                                if (contentApproval)
                                {
                                    if (isStatusSet)
                                    {
                                        this._actionStatusIndex = 3;
                                        this._actionStatus = Constant.sSuccess;
                                        isCreatedByXPlica = true;
                                    }
                                    else
                                    {
                                        this._actionStatus = Constant.sAlreadyExists;
                                    }
                                    this._entryFolderCompleted++;
                                }
                                else
                                {
                                    if (isDocumentLibraryCreatedByXPlica)
                                    {
                                        this._actionStatusIndex = 3;
                                        this._actionStatus = Constant.sCompleted;
                                        isCreatedByXPlica = true;
                                    }
                                    else
                                    {
                                        this._actionStatus = Constant.sFolderAlreadyExists;
                                    }
                                    this._entryFolderCompleted++;
                                }
                                // These steps run for new and existing folders alike, so
                                // _foldersCreated and the statistics also count folders that were
                                // already present.
                                this.UpdateNavigationLink(this._sourceList.ParentWeb, this._destinationList.ParentWeb, sourceFolder.Name, targetFolder.Name);

                                // For each successful folder, the statistics are created,
                                // incremented and saved, in that order.
                                ProductStatisticsManager.CreateInstance();
                                
                                ProductStatisticsManager.IncrementFolderCount(this._taskName, _taskType, this._taskSettings.CreatedOn);
                                ProductStatisticsManager.Save();

                                this._foldersCreated++;
                                // The time recorded is _actionTime as last set by
                                // PrepareFolderImport.
                                this.AddImportedItems(sourceFolder.Name, this._actionTime, this._taskHistoryPath, Constant.sImportedFolder);
                                
                                if (this._columnMappingSettings.MetadataSettings.FolderContentTypeOption != ContentTypeOptions.DoNotImport)
                                {
                                    // && binds tighter than ||, so this branch runs when there is
                                    // neither a mandatory-metadata error nor a content-type error,
                                    // or when content-type problems are warnings only. Existing
                                    // folders are then marked Updated and flagged. Folders created
                                    // here keep their status and are not flagged. The & below
                                    // evaluates both sides but gives the same result as &&.
                                    if (!this._isMandatoryMetadataError && !this._isContentTypeError || this._isContentTypeWarningOnly)
                                    {
                                        if (!isDocumentLibraryCreatedByXPlica && !contentApproval)
                                        {
                                            isContentApprovalSet = true;
                                            this._actionStatus = Constant.sUpdated;
                                        }
                                        else if (!isStatusSet & contentApproval)
                                        {
                                            isContentApprovalSet = true;
                                            this._actionStatus = Constant.sUpdated;
                                        }
                                    }
                                    else
                                    {
                                        // With metadata or content-type errors, folders created
                                        // here are only flagged. Existing ones get a status saying
                                        // the content type could not be updated, with a separate
                                        // variant for the approval path.
                                        if (isDocumentLibraryCreatedByXPlica | isStatusSet)
                                        {
                                            isContentApprovalSet = true;
                                        }
                                        else if (
                                            contentApproval)
                                        {
                                            this._actionStatus = Constant.sAlreadyExistsForContentTypeApproveUpdate;
                                        }
                                        else
                                        {
                                            this._actionStatus = Constant.sAlreadyExistsForContentTypeUpdate;
                                        }
                                    }
                                }
                                else // if no data is available for column mapping, mark it as updated or already updated..
                                {
                                    // With content types not imported, only folders created here
                                    // are flagged: created without approval, or status set with
                                    // approval. Existing folders keep their already-exists status
                                    // and never get the warning suffix.
                                    if (isDocumentLibraryCreatedByXPlica && !contentApproval)
                                    {
                                        isContentApprovalSet = true;
                                    }
                                    else if (isStatusSet & contentApproval)
                                    {
                                        isContentApprovalSet = true;
                                    }
                                }

                                // System data is persisted only for successful folders.
                                this.PersistSystemData(targetFolder);
                            }
                            else // is not success
                            {
                                // On failure both branches use status index -3 and count an error;
                                // only the status text differs between the approval and plain
                                // paths.
                                this._actionResult = -1;
                                if (contentApproval)
                                {
                                    this._actionStatusIndex = -3;
                                    this._actionStatus = Constant.sFolderMigrationFailed;
                                    this._entryFolderErrors++;
                                }
                                else
                                {
                                    this._actionStatusIndex = -3;
                                    this._actionStatus = Constant.sFailed;
                                    this._entryFolderErrors++;
                                }
                                // errorDescription is non-empty only when the inner catch ran or
                                // the capture call filled it.
                                if (errorDescription != string.Empty)
                                    this._actionRemarks = this.AppendActionString(errorDescription, this._actionRemarks);
                            }
                            // TrackTaskProcessDetails runs at most once per runner, because
                            // _doesContainMetadataExtractionError is set here and is not cleared
                            // in this file.
                            if (this._isMetadataError)
                            {
                                if (!this._doesContainMetadataExtractionError && this._isMetatdataEntryAvailable)//to display the taskprocess info, otherwise task process info column will be blank. 
                                {
                                    this._doesContainMetadataExtractionError = true;
                                    this.TrackTaskProcessDetails();
                                }

                                // The metadata error goes to its own activity log and is added to
                                // the remarks behind the metadata-error prefix.
                                if (this._metadataErrorDescription != string.Empty)
                                {
                                    this.TrackMetadataErrorActivityLog(this._metadataRow, this._metadataErrorDescription);
                                    this._actionRemarks = this.AppendActionString(this._actionRemarks, Constant.sMETADATAERROR + this._metadataErrorDescription);
                                }
                            }
                            // Each of the four created/modified descriptions goes to the remarks
                            // when its error flag is set, and to _actionInfo otherwise. A
                            // semicolon-newline separator is added first when the target already
                            // has text that does not end in one; for example remarks A plus
                            // description B become A, the separator, then B.
                            if (!string.IsNullOrEmpty(this._createdByErrorDescription))
                            {
                                if (this._isCreatedByError)
                                {
                                    if (this._actionRemarks != string.Empty && !this._actionRemarks.EndsWith(SpecialConstants.sSemiColonWithNewLineAppended))
                                    {
                                        this._actionRemarks = this._actionRemarks + SpecialConstants.sSemiColonWithNewLineAppended;
                                    }
                                    this._actionRemarks += this._createdByErrorDescription;
                                }
                                else
                                {
                                    if (this._actionInfo != string.Empty && !this._actionInfo.EndsWith(SpecialConstants.sSemiColonWithNewLineAppended))
                                    {
                                        this._actionInfo = this._actionInfo + SpecialConstants.sSemiColonWithNewLineAppended;
                                    }
                                    this._actionInfo += this._createdByErrorDescription;
                                }
                            }

                            // The same rule applies to the modified-by description.
                            if (!string.IsNullOrEmpty(this._modifiedByErrorDescription))
                            {
                                if (this._isModifiedByError)
                                {
                                    if (this._actionRemarks != string.Empty && !this._actionRemarks.EndsWith(SpecialConstants.sSemiColonWithNewLineAppended))
                                    {
                                        this._actionRemarks = this._actionRemarks + SpecialConstants.sSemiColonWithNewLineAppended;
                                    }
                                    this._actionRemarks += this._modifiedByErrorDescription;
                                }
                                else
                                {
                                    if (this._actionInfo != string.Empty && !this._actionInfo.EndsWith(SpecialConstants.sSemiColonWithNewLineAppended))
                                    {
                                        this._actionInfo = this._actionInfo + SpecialConstants.sSemiColonWithNewLineAppended;
                                    }
                                    this._actionInfo += this._modifiedByErrorDescription;
                                }
                            }

                            // The same rule applies to the created-date description.
                            if (!string.IsNullOrEmpty(this._createdDateErrorDescription))
                            {
                                if (this._isCreatedDateError)
                                {
                                    if (this._actionRemarks != string.Empty && !this._actionRemarks.EndsWith(SpecialConstants.sSemiColonWithNewLineAppended))
                                    {
                                        this._actionRemarks = this._actionRemarks + SpecialConstants.sSemiColonWithNewLineAppended;
                                    }
                                    this._actionRemarks += this._createdDateErrorDescription;
                                }
                                else
                                {
                                    if (this._actionInfo != string.Empty && !this._actionInfo.EndsWith(SpecialConstants.sSemiColonWithNewLineAppended))
                                    {
                                        this._actionInfo = this._actionInfo + SpecialConstants.sSemiColonWithNewLineAppended;
                                    }
                                    this._actionInfo += this._createdDateErrorDescription;
                                }
                            }
                            // The same rule applies to the modified-date description.
                            if (!string.IsNullOrEmpty(this._modifiedDateErrorDescription))
                            {
                                if (this._isModifiedDateError)
                                {
                                    if (this._actionRemarks != string.Empty && !this._actionRemarks.EndsWith(SpecialConstants.sSemiColonWithNewLineAppended))
                                    {
                                        this._actionRemarks = this._actionRemarks + SpecialConstants.sSemiColonWithNewLineAppended;
                                    }
                                    this._actionRemarks += this._modifiedDateErrorDescription;
                                }
                                else
                                {
                                    if (this._actionInfo != string.Empty && !this._actionInfo.EndsWith(SpecialConstants.sSemiColonWithNewLineAppended))
                                    {
                                        this._actionInfo = this._actionInfo + SpecialConstants.sSemiColonWithNewLineAppended;
                                    }
                                    this._actionInfo += this._modifiedDateErrorDescription;
                                }
                            }
                            // A content-type error is always appended to the remarks. When the
                            // remarks have text not ending in the semicolon separator, this one
                            // inserts the newline constant instead of that separator.
                            if (this._isContentTypeError)
                            {
                                if (this._actionRemarks != string.Empty && !this._actionRemarks.EndsWith(SpecialConstants.sSemiColonWithNewLineAppended))
                                {
                                    this._actionRemarks = this._actionRemarks + SpecialConstants.sNewLine;
                                }
                                this._actionRemarks = this._actionRemarks + Constant.sContentTypeError + this._contentTypeErrorDescription;
                            }
                            // Any content approval status message is carried into the remarks
                            // behind its own prefix.
                            if (this._contentApprovalStatusErrorDescription != string.Empty)
                            {
                                this._actionRemarks = this.AppendActionString(this._actionRemarks, Constant.sContentApprovalCarriedForwardRemark + this._contentApprovalStatusErrorDescription);
                            }
                            // The warning suffix applies only to flagged successful folders that
                            // collected a non-blank remark. For example, an existing folder marked
                            // Updated that has a created-by error ends as Updated plus the warning
                            // text.
                            if (isContentApprovalSet && this._actionResult > 0 && this._actionRemarks.Trim() != string.Empty)
                            {
                                this._actionStatus = this._actionStatus + Constant.sWithWarning;
                            }
                        }
                    }
                }
                else
                {
                    // Without folder creation the call succeeds with no activity record, since
                    // isAlreadyProcessed stays false.
                    isSuccess = true;
                }

                // Returning from inside the try still runs the finally below.
                return isSuccess;
            }
            catch (Exception exp)
            {
                // An exception that escapes the inner block, such as one from the success steps in
                // the inner finally, is logged. The method then returns whatever isSuccess held at
                // that point, which may already be true.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constant.sProductName, Constant.sCreateFolderFailedLog, exp.Message);
            }
            finally
            {
                // The activity record is written only once preparation was reached, for success
                // and failure alike, after all status and remark fields were set.
                if (isAlreadyProcessed)
                {
                    this.TrackImportProcess();
                }
            }

            return isSuccess;
        }

        #region Common Methods for Migration

        /// <summary>
        /// Prepares common elements for folder import
        /// </summary>
        private bool PrepareFolderImport(IFolder targetFolder, IFolder sourceFolder)
        {
            // This resets the activity fields for this folder, gathers source folder data unless
            // the task is a user import, and assigns metadata. For user imports the action name
            // switches to the create-user constant.
            string sourceFolderPath = sourceFolder.Name;
            // Retrieve the path of the SharePoint folder to upload.
            string fullPath = targetFolder.Name;

            this.InitializeFolderImport();
            this._actionName = ((this._taskType != TaskType.UserImport) ? Constant.sCreateFolder : Constant.sCreateUser);
            this._actionSource = sourceFolderPath;
            this._actionSourceBaseURL = sourceFolder.Explorer.Name;
            this._actionDestination = targetFolder.Explorer.Name;
            this._actionDestinationBaseURL = targetFolder.Explorer.Name;
            this._actionResult = 0;
            this._actionStatusIndex = 0;
            this._actionRemarks = string.Empty;
            this._actionStatus = string.Empty;
            this._actionInfo = string.Empty;
            this._actionTime = DateTime.Now;
            this._actionSorceItemID = sourceFolder.ID.ToString();
            this.UpdateRunnerUI(this._actionName, this._index, UIUpdateState.Migration);
            
            if (this._taskType != TaskType.UserImport)
            {
                this.GatherSourceFolderInformation(sourceFolderPath);
            }
            this.AssignMetadata(targetFolder, sourceFolder);

            // When a metadata error occurs with a metadata table present but no entry for this
            // folder, a mandatory or general description is combined with any existing
            // description; _isMandatoryMetadataError decides which one.
            if (this._isMetadataError && !this._isMetatdataEntryAvailable && this._metadataTable != null)
            {
                if (this._isMandatoryMetadataError)
                {
                    this._metadataErrorDescription = this.AppendActionString(Constant.sMandatoryMetaDataErrorDesc, this._metadataErrorDescription);
                }
                else
                {
                    this._metadataErrorDescription = this.AppendActionString(Constant.sMetaDataErrorDesc, this._metadataErrorDescription);
                }
            }

            // This is always true when no exception is thrown; problems show only through the
            // error flags and descriptions.
            return true;
        }

        /// <summary>
        /// Returns the CheckOut result. A false result or an exception replaces, rather than
        /// appends to, _actionRemarks with the check-out failure constant, plus a dash and the
        /// exception message when there is one.
        /// </summary>
        bool CheckOut(IContent file)
        {
            bool isCheckedOut = true;
            string message = string.Empty;
            try
            {
                isCheckedOut = file.CheckOut();
            }
            catch (Exception exp)
            {
                message = exp.Message;
                isCheckedOut = false;
            }
            finally
            {
                if (!isCheckedOut)
                {
                    this._actionRemarks = Constant.sCheckOutFailed;
                    if (message != string.Empty)
                        this._actionRemarks = this._actionRemarks + Constant.sDash + message;
                }
            }

            return isCheckedOut;
        }

        /// <summary>
        /// Returns the UndoCheckOut result, and any failure replaces _actionRemarks with the undo
        /// failure constant, plus the message after a dash.
        /// </summary>
        bool UndoCheckOut(IContent file)
        {
            bool isUndoCheckedOut = true;
            string message = string.Empty;
            try
            {
                isUndoCheckedOut = file.UndoCheckOut();
            }
            #region SoapException Catch
            catch (System.Web.Services.Protocols.SoapException ex)
            {
                // For a SOAP fault, the message is the inner text of its Detail node when present,
                // otherwise the exception message.
                message = ex.Detail != null ? ex.Detail.InnerText : ex.Message;
                isUndoCheckedOut = false;
            }
            #endregion
            #region Catch
            catch (Exception ex)
            {
                message = ex.Message;
                isUndoCheckedOut = false;
            }
            #endregion
            finally
            {
                if (!isUndoCheckedOut)
                {
                    this._actionRemarks = Constant.sUndoCheckOutFailed;
                    if (message != string.Empty)
                        this._actionRemarks = this._actionRemarks + Constant.sDash + message;
                }
            }

            return isUndoCheckedOut;
        }

        /// <summary>
        /// Success is assumed unless CheckIn throws. The comment is built from _fileCheckInComment
        /// without slash replacement, and a failure replaces _actionRemarks.
        /// </summary>
        bool CheckIn(IContent file)
        {
            bool isCheckedIn = true;
            string message = string.Empty;
            string checkInComment = string.Empty;
            try
            {
                checkInComment = this.GetCheckInComments(this._fileCheckInComment, false);
                file.CheckIn(checkInComment);
            }
            #region Catch
            // all other exceptions
            catch (Exception ex)
            {
                message = ex.Message;
                isCheckedIn = false;
                checkInComment = this.GetCheckInComments(this._fileCheckInComment, false);
            }
            #endregion
            finally
            {

                if (!isCheckedIn)
                {
                    this._actionRemarks = Constant.sCheckInFailed;
                    if (message != string.Empty)
                        this._actionRemarks = this._actionRemarks + Constant.sDash + message;
                }
            }

            return isCheckedIn;
        }

        /// <summary>
        /// Check the file in.
        /// </summary>
        /// <param name="file">File object reference to retrieve the file.</param>
        /// <param name="versioning">Type of check in</param>
        /// <returns>On successful check in returns true. On failure, returns false.</returns>
        bool CheckIn(IContent file, CheckInType versioning)
        {
            // This works like the plain check-in but passes the check-in type through to the
            // content object.
            bool isCheckedIn = true;
            string message = string.Empty;
            string checkInComment = string.Empty;
            try
            {
                checkInComment = this.GetCheckInComments(this._fileCheckInComment, false);
                file.CheckIn(checkInComment, versioning);
            }
            #region Catch
            // all other exceptions
            catch (Exception ex)
            {
                message = ex.Message;
                isCheckedIn = false;
            }
            #endregion
            finally
            {

                if (!isCheckedIn)
                {
                    this._actionRemarks = Constant.sCheckInFailed;
                    if (message != string.Empty)
                        this._actionRemarks = this._actionRemarks + Constant.sDash + message;
                }
            }

            return isCheckedIn;
        }

        /// <summary>
        /// This is an overwrite check-in with the same comment rules; a failure uses the
        /// overwrite-specific remark constant.
        /// </summary>
        bool OverwriteCheckIn(IContent file)
        {
            bool isCheckedIn = true;
            string message = string.Empty;
            string checkInComment = string.Empty;
            try
            {
                checkInComment = this.GetCheckInComments(this._fileCheckInComment, false);
                file.OverwriteCheckIn(checkInComment);
            }
            #region Catch
            // all other exceptions
            catch (Exception ex)
            {
                message = ex.Message;
                isCheckedIn = false;
            }
            #endregion
            finally
            {
                if (!isCheckedIn)
                {
                    this._actionRemarks = Constant.sCheckInFailedOverwrite;
                    if (message != string.Empty)
                        this._actionRemarks = this._actionRemarks + Constant.sDash + message;
                }
            }

            return isCheckedIn;
        }

        /// <summary>
        /// Placeholders are filled only when the task's check-in comment option is Specified;
        /// otherwise the comment is returned unchanged. The platform placeholder becomes the task
        /// name and the user placeholder becomes _destinationDomainUserName.
        /// </summary>
        private string GetCheckInComments(string comments, bool isReplaceSlash)
        {
            string checkInComments = string.Empty;
            string sourceUser = this._destinationDomainUserName;
            try
            {
                checkInComments = comments;

                if (this._taskSettings.FileOptions.CheckInCommentOption == Model.CheckInCommentOptions.Specified)
                {
                    // With isReplaceSlash, forward slash constants in the comment become back
                    // slash constants first. The user name is used as is when it already holds a
                    // back slash; otherwise its forward slashes are converted too. Every caller in
                    // this file passes false.
                    if (isReplaceSlash)
                    {
                        checkInComments = checkInComments.Replace(SpecialConstants.sForward, SpecialConstants.sBack);
                        checkInComments = checkInComments.Replace(Constant.sCheckInComment_xPlicaPlatform, this._taskName);

                        if (sourceUser.Contains(SpecialConstants.sBack))
                        {
                            checkInComments = checkInComments.Replace(Constant.sCheckInComment_UserName, sourceUser);
                        }
                        else
                        {
                            checkInComments = checkInComments.Replace(Constant.sCheckInComment_UserName, sourceUser.Replace(SpecialConstants.sForward, SpecialConstants.sBack));
                        }


                    }
                    else
                    {
                        checkInComments = checkInComments.Replace(Constant.sCheckInComment_xPlicaPlatform, this._taskName);
                        checkInComments = checkInComments.Replace(Constant.sCheckInComment_UserName, sourceUser);
                    }
                }

            }
            catch (Exception ex)
            {
                // Any exception, including a null comment on the Specified path, yields an empty
                // comment and a log entry instead of failing the check-in.
                checkInComments = "";
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Constant.sProductName, Constant.sCommentFormatCheckInFailedLog, ex.Message);
            }
            return checkInComments;
        }

        /// <summary>
        /// Returns the Delete result; a false result or an exception sets the file-delete remark,
        /// plus the message after a dash.
        /// </summary>
        bool DeleteFile(IContent file)
        {
            bool isDeleted = true;
            string message = string.Empty;
            try
            {
                isDeleted = file.Delete();
            }
            #region Catch
            // all other exceptions
            catch (Exception ex)
            {
                message = ex.Message;
                isDeleted = false;
            }
            #endregion
            finally
            {
                if (!isDeleted)
                {
                    this._actionRemarks = Constant.sFileDelete;
                    if (message != string.Empty)
                        this._actionRemarks = this._actionRemarks + Constant.sDash + message;
                }
            }

            return isDeleted;
        }

        /// <summary>
        /// Works the same way for list items, with the item-delete remark.
        /// </summary>
        bool DeleteItem(IItem item)
        {
            bool isDeleted = true;
            string message = string.Empty;
            try
            {
                isDeleted = item.Delete();
            }
            #region Catch
            // all other exceptions
            catch (Exception ex)
            {
                message = ex.Message;
                isDeleted = false;
            }
            #endregion
            finally
            {
                if (!isDeleted)
                {
                    this._actionRemarks = Constant.sItemDelete;
                    if (message != string.Empty)
                        this._actionRemarks = this._actionRemarks + Constant.sDash + message;
                }
            }

            return isDeleted;
        }

        /// <summary>
        /// Works the same way for folders, but the message is joined with the space-hyphen-space
        /// constant instead of the dash.
        /// </summary>
        bool DeleteFolder(IFolder folder)
        {
            bool isDeleted = true;
            string message = string.Empty;
            try
            {
                isDeleted = folder.Delete();
            }
            #region Catch
            // all other exceptions
            catch (Exception ex)
            {
                message = ex.Message;
                isDeleted = false;
            }
            #endregion
            finally
            {
                if (!isDeleted)
                {
                    this._actionRemarks = Constant.sFolderDelete;
                    if (message != string.Empty)
                        this._actionRemarks = this._actionRemarks + Constant.sSpaceHyphenSpace + message;
                }
            }

            return isDeleted;
        }

        /// <summary>
        /// Implements what to do before item is imported or exported.
        /// </summary>
        /// <param name="item">Item object on where it will take the action.</param>
        /// <param name="innerProcessIndex">
        /// The value which determines the process index 
        /// to move or copy.
        /// </param>
        /// <returns></returns>
        bool BeginListItemImport(IItem item, double innerProcessIndex)
        {
            /// This check is to make sure that no files would 
            /// go into a folder that is not in a Sharepoint 
            /// document location. This can happen in a
            /// folder-files export scenario where a document set
            /// also exists which has its files inside elligible 
            /// for export to another library
            if (!item.IsFolderExists)
            {
                // When IsFolderExists is false, the item is marked ignored with a positive result
                // and the pre-export flag is set, so no delete happens and later calls take the
                // post-migration branch.
                this._isPreExportActionDone = true;
                this._actionStatusIndex = 5;
                this._actionResult = 1;
                this._actionStatus = Constant.sIgnoredDueToDocumentSetFolderExport;
            }
            else
            {
                // _isPreExportActionDone makes the overwrite delete run only on the first call,
                // and nothing in this method clears it.
                if (!this._isPreExportActionDone)
                {
                    this._isPreExportActionDone = true;

                    Model.ItemOptions.ExistingItemSettingsOptions option = this._taskSettings.ItemOptions.Option;
                    if (option == Model.ItemOptions.ExistingItemSettingsOptions.Overwrite)
                    {
                        // A failed delete is recorded at once: error status, the item error count,
                        // an activity record, the progress index advanced by innerProcessIndex and
                        // a UI refresh. Then false is returned.
                        if (!this.DeleteItem(item))
                        {
                            this._actionStatusIndex = -5;
                            this._actionResult = -3;
                            this._actionStatus = Constant.sExistingItemDeleteFailed;
                            this._entryItemErrors++;
                            this.TrackImportProcess();
                            ProcessIndex += innerProcessIndex;
                            this.UpdateRunnerUI(this._actionName, this._index, UIUpdateState.Migration);
                            this._isFileImportFailed = true;
                            return false;
                        }

                        ((IDocumentTypeExplorer)item).ResetStatus();
                        // After a successful delete, the status is reset through the
                        // IDocumentTypeExplorer cast, the item is no longer treated as existing,
                        // and the status says a new version will be created.
                        this._actionStatusIndex = 5;
                        this._isFileAlreadyExist = false;
                        this._actionResult = 3;
                        this._actionStatus = Constant.sOverwriteSettingsToCreateNewVersion;
                    }
                }
                else //post migration operations
                {
                    // On later calls with overwrite set, the record only notes that deletion was
                    // skipped because child files overwrite.
                    if (this._taskSettings.ItemOptions.Option == Model.ItemOptions.ExistingItemSettingsOptions.Overwrite)
                    {
                        this._actionStatusIndex = 5;
                        this._actionResult = 3;
                        this._actionStatus = Constant.sDeletionSkippedDueToChildFileOverwrites;
                    }
                }
            }
            return true;
        }

        bool BeginFolderItemImport(IFolder folder, double innerProcessIndex)
        {
            // A folder whose parent folder does not exist at the destination is reported completed
            // without any delete, and is counted as a completed folder.
            if (folder != null && folder.ParentFolder != null && !folder.ParentFolder.IsFolderExists)
            {
                this._isPreExportActionDone = true;
                this._actionStatusIndex = 3;
                this._actionResult = 1;
                this._actionStatus = Constant.sCompleted;
                this._entryFolderCompleted++;
            }
            else
            {
                // The first-call rule is the same as for items: only the first call deletes an
                // existing folder under overwrite, and later calls change nothing here.
                if (!this._isPreExportActionDone)
                {
                    this._isPreExportActionDone = true;

                    Model.ItemOptions.ExistingItemSettingsOptions option = this._taskSettings.ItemOptions.Option;
                    if (option == Model.ItemOptions.ExistingItemSettingsOptions.Overwrite)
                    {
                        // Failure handling mirrors the item case, but it counts a folder error and
                        // uses status index -3.
                        if (!this.DeleteFolder(folder))
                        {
                            this._actionStatusIndex = -3;
                            this._actionResult = -3;
                            this._actionStatus = Constant.sExistingFolderDeleteFailed;
                            this._entryFolderErrors++;
                            this.TrackImportProcess();
                            ProcessIndex += innerProcessIndex;
                            this.UpdateRunnerUI(this._actionName, this._index, UIUpdateState.Migration);
                            this._isFileImportFailed = true;
                            return false;
                        }

                        // A successful delete resets the folder status, so the folder is treated
                        // as not existing when it is written again.
                        folder.ResetStatus();
                        this._actionStatusIndex = 3;
                        this._isFileAlreadyExist = false;
                        this._actionResult = 3;
                        this._actionStatus = Constant.sOverwriteSettingsToExecuteThisFolder; 
                    }
                }
            }
            return true;
        }
        #endregion
    }
}
