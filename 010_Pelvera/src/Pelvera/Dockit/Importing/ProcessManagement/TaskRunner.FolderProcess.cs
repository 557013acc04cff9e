/*
 * Imports one source folder into a SharePoint list, as a plain folder or as a document set, and
 * records the outcome in the activity tracker, the task counters and the runner UI. FolderProcess
 * copies the FolderDetails into an ItemDetails and, when configured, searches for a free copy
 * name. It then calls PrepareProcess, whose tracker and DefaultFields values drive the rest of the
 * method. A validation run only counts and logs. A real run sets the date and user properties,
 * deletes or reuses an existing folder, creates the folder or document set, sets the tracker
 * result, applies mapped permissions and persists system data. It reads and writes TaskRunner
 * fields such as _isdocumentset, _docSetFolder, _folderCType, _lastCapturedFolder,
 * _isFolderCreated and _isNewFolderCreated.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;

using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.DMS.SourceA;
using Pelvera.DMS.TargetA;
using Pelvera.DMS.Utilities;
using Pelvera.Dockit.Importing.Dispatchers;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Importing.Model.LogFile;
using Pelvera.Dockit.Importing.Model.TaskBuilding;
using static Pelvera.Dockit.Importing.Model.TaskSettings;
using Pelvera.Dockit.Importing.Model.Transitional;
using Pelvera.Dockit.Importing.Model.Transitional.Compression;
using Pelvera.Dockit.Importing.Model.Transitional.Data;
using Pelvera.Dockit.Importing.Model.Transitional.FileSystemDetails;
using Pelvera.Dockit.Importing.Properties;
using Pelvera.Dockit.Importing.Utilities;
using Pelvera.DMS.SourceA.SourceListForm;
using Pelvera.SharePoint.Remoting.Data;
using Pelvera.SharePoint.Remoting.SchemaManagement;
using Pelvera.SharePoint.Remoting.Helper;
using Pelvera.XPlica.Exporting.SercretKey;
using Pelvera.XPlica.Exporting.Web;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.Configurator;
using Pelvera.SharePoint.Remoting.Configurator.Actions;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;
using Pelvera.Dockit.Importing.Model.Transitional.Compression.BZIP2;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Microsoft.SharePoint.Client;
using Pelvera.SharePoint.Remoting.Manager;
using Pelvera.Dockit.Importing.Model.Transitional.Compression.ZIP;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using Pelvera.Dockit.Importing.Dispatchers.UI;
using System.Resources;
using Pelvera.SharePoint.Remoting.OOB;
using Pelvera.XPlica.Exporting.SOM;
namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        /// <summary>
        /// Returns true when the folder is created, reused or left in place, and on every
        /// validation run once PrepareProcess succeeds. Returns false when PrepareProcess reports
        /// failure, when creation does not succeed, or when an exception reaches the outer catch.
        /// The caller's FolderDetails changes when a copy name is chosen, because details.Folder is
        /// replaced with the renamed folder.
        /// </summary>
        private bool FolderProcess(FolderDetails details)
        {
            // Stays false unless a creation call succeeds or the folder is found to exist already.
            // It is both the return value and the switch between the success and error logging at
            // the end.
            bool success = false;
            bool isNewFolder = false;
            // Set to true for a folder that already exists, and after any creation attempt that
            // does not throw out of its enclosing try. It therefore marks a folder as handled
            // rather than strictly new. It picks the tracker status and decides tracking for new
            // folders.
            bool isFolderCreated = false;
            // True only when this call created a document set. Together with isFolderCreated it
            // sets _isNewFolderCreated and decides whether a new folder is written to the tracker.
            bool isDocumentSetCreated = false;

            bool isAsDocumentSet = false;
            bool peristSystemMetadata = false;
            SPContentTypeData folderCType = null;
            string folderCTId = string.Empty;
            string errDescription = string.Empty;
            // Never changed in this method, so every UpdateRunnerUI call below reports the
            // Migration state.
            UIUpdateState updateState = UIUpdateState.Migration;

            string entryPath = string.Empty;
            string sourceParentFolder = string.Empty;
            string destinationParentFolderRelativeUrl = string.Empty;

            DestinationItemDetails itemDetails = null;
            XPlicaList xpList = null;
            XPlicaFolder xpParentFolder = null;
            XPlicaFolder xpFolderToProcess = null;
            ActivityLogData tracker = null;

            // Carries the source path, entry data, metadata values and target folder into
            // PrepareProcess.
            ItemDetails metadataItemDetails = null;
            Dictionary<string, object> metaDataItems = null;
            bool isEntry = false;
            int itemIndex = 0;
            try
            {
                metadataItemDetails = new ItemDetails();
                // Replaces the shared property bag on every call, so values from an earlier folder
                // are discarded.
                _propertyBag = new Dictionary<string, string>();
                sourceParentFolder = details.SourcePath;
                entryPath = details.EntryPath;
                metaDataItems = details.MetadaValues;
                itemIndex = details.EntryIndex;
                xpList = details.ParentList;
                xpParentFolder = details.ParentFolder;
                xpFolderToProcess = details.Folder;
                isNewFolder = details.IsNewFolder;
                isAsDocumentSet = details.IsCreateAsDocumentSet;
                peristSystemMetadata = details.IsUpdateMetadata;
                isEntry = details.IsEntry;

                metadataItemDetails.SourcePath = sourceParentFolder;
                metadataItemDetails.EntryPath = entryPath;
                metadataItemDetails.Values = metaDataItems;
                metadataItemDetails.EntryIndex = itemIndex;
                metadataItemDetails.RemoteObject = xpFolderToProcess;
                metadataItemDetails.ParentFolder = xpParentFolder;
                metadataItemDetails.DoNotImportWithErrors = _isDonotImportWithError;
                metadataItemDetails.IsEntry = isEntry;

                // The target folder's URL before any renaming. The copy-name logic below splits it
                // into the folder name and its parent path.
                destinationParentFolderRelativeUrl = xpFolderToProcess.RelativeUrl;
                // _isdocumentset is per-call state taken from the details. _docSetFolder is
                // cleared here so that only a document set detected or created in this call is
                // left in it.
                _isdocumentset = isAsDocumentSet;
                _docSetFolder = default(XPlicaFolder);

                // With CreateNewFolder an existing folder is never reused. Instead a new name is
                // searched for next to it.
                if (_folderOverwriteOption == FolderOptions.ExistingFolderSettingsOption.CreateNewFolder)
                {
                    string folderName = string.Empty;
                    string destpath = string.Empty;
                    // For a URL ending in "/Docs/Reports" these two lines give folderName
                    // "Reports" and destpath ending in "/Docs". A URL with no slash gives
                    // LastIndexOf -1, so the second Substring throws and the outer catch returns
                    // false.
                    folderName = destinationParentFolderRelativeUrl.Substring(destinationParentFolderRelativeUrl.LastIndexOf(PathConstants.FOWARDSLASH) + 1);
                    destpath = destinationParentFolderRelativeUrl.Substring(0, destinationParentFolderRelativeUrl.LastIndexOf(PathConstants.FOWARDSLASH));
                    if (xpFolderToProcess.IsFolderAvailable())
                    {
                        string newName = string.Empty;
                        string baseFolderName = folderName;
                        int copyNo = 0;
                        // Each pass increments copyNo, builds a candidate name, asks the list for
                        // a folder object at that path, and repeats while that folder still
                        // exists. The loop therefore ends only when a free name is found.
                        do
                        {
                            copyNo++;
                            // When the copy-number token appears in the prepend or append text, it
                            // is replaced by the counter and the text is wrapped around the
                            // unchanged base name. Pass 1 therefore tries the name with 1, pass 2
                            // with 2, and so on, each built from the base name.
                            if (_folderPrependText.Contains(StringConstants.COPYNO) || _folderAppendText.Contains(StringConstants.COPYNO))
                            {
                                folderName = string.Format(StringConstants.CONSTANT_STRING, _folderPrependText.Replace(StringConstants.COPYNO, copyNo.ToString()), baseFolderName, _folderAppendText.Replace(StringConstants.COPYNO, copyNo.ToString()));
                            }
                            else
                            {
                                folderName = string.Format(StringConstants.CONSTANT_STRING, _folderPrependText, folderName, _folderAppendText);
                            }
                            folderName = folderName.Trim();
                            newName = destpath + PathConstants.FOWARDSLASH + folderName;
                            xpFolderToProcess = xpList.Createfolder(folderName, newName, true);
                            // Writes the renamed folder back into the caller's details, so the
                            // caller sees the folder that was actually used.
                            details.Folder = xpFolderToProcess;
                        }
                        while (xpFolderToProcess.IsFolderAvailable());
                    }
                }
                // Reassigned after the rename loop so PrepareProcess works on the folder being
                // imported, not on the one first passed in.
                metadataItemDetails.RemoteObject = xpFolderToProcess;
                // PrepareProcess supplies the tracker and the DefaultFields array. When its
                // SUCCESS is false, nothing is created or tracked and the method returns false.
                itemDetails = PrepareProcess(metadataItemDetails);
                tracker = itemDetails.Tracker;

                if (itemDetails.SUCCESS)
                {
                    // A validation run makes no remote changes: it only updates counters and the
                    // tracker, tracks the row, refreshes the UI and returns true. Folders marked
                    // isNewFolder update no counters here. Result 8 marks an existing folder that
                    // would be ignored, and 1 marks a folder that would be imported or
                    // overwritten.
                    if (_isTaskValidationRun)
                    {
                        if (xpFolderToProcess.IsFolderAvailable() && !_isFolderOverWrite)
                        {
                            if (!isNewFolder)
                            {
                                IncrementFolderIgnored(itemIndex, xpList.GetUrl(), string.Empty, string.Empty, string.Empty);
                                tracker.Remarks = tracker.Status;
                                tracker.Result = 8;
                            }
                        }
                        else if (xpFolderToProcess.IsFolderAvailable() && _isFolderOverWrite)
                        {
                            if (!isNewFolder)
                            {
                                tracker.Result = 1;
                                IncrementFolderImported(itemIndex, xpList.GetUrl(), isNewFolder);
                                tracker.Remarks = tracker.Status;
                            }
                        }
                        
                        else
                        {
                            if (!isNewFolder)
                            {
                                tracker.Result = 1;
                                IncrementFolderImported(itemIndex, xpList.GetUrl(), isNewFolder);
                            }
                        }
                        TrackProcess(tracker);
                        UpdateRunnerUI(TaskTrackerConstants.FILEMIGRATING, itemIndex, UIUpdateState.Migration);
                        return true;
                    }
                    try
                    {
                        // The DefaultFields values are read by DefaultItemFields index and cast
                        // directly. A null or wrongly typed value throws, and the catch at the end
                        // of this block turns that into a failure with the message in
                        // errDescription.
                        folderCType = (SPContentTypeData)itemDetails.DefaultFields[(int)DefaultItemFields.CONTENTTYPE].FieldValue;

                        SPContentApprovalStatusType contentApprovalStatus = (SPContentApprovalStatusType)itemDetails.DefaultFields[(int)DefaultItemFields.FILECONTENTAPPROVALSTATUS].FieldValue;
                        string defaultValue = itemDetails.DefaultFields[(int)DefaultItemFields.FILECONTENTAPPROVALSTATUS_APPROVALCOMMENTS].FieldValue.ToString();

                        DateTime createdDate = (DateTime)itemDetails.DefaultFields[(int)DefaultItemFields.FILECREATEDDATE].FieldValue;
                        DateTime createdDateLocal = (DateTime)itemDetails.DefaultFields[(int)DefaultItemFields.FILECREATEDDATE].DestinationDateLocal;

                        DateTime modifiedDate = (DateTime)itemDetails.DefaultFields[(int)DefaultItemFields.FILEMODIFIEDDATE].FieldValue;
                        DateTime modifiedDateLocal = (DateTime)itemDetails.DefaultFields[(int)DefaultItemFields.FILEMODIFIEDDATE].DestinationDateLocal;

                        string HCCreateBy = itemDetails.DefaultFields[(int)DefaultItemFields.HTMLCONVERSIONCREATEDBY].FieldValue.ToString();
                        string HCModifiedBy = itemDetails.DefaultFields[(int)DefaultItemFields.HTMLCONVERSIONMODIFIEDBY].FieldValue.ToString();
                        #region computed fields
                        // The created, modified, author and editor properties are set on the
                        // folder object before it is created or reused. A failure here is only
                        // logged, and processing continues with whatever was already set.
                        try
                        {
                            // A DestinationDateLocal of MinValue means there is no converted date.
                            // In that case FieldValue is used only if it is later than MinValue,
                            // and the property is tagged Local. Otherwise DestinationDateLocal is
                            // written and tagged Utc. When both are MinValue, the created property
                            // is not set at all.
                            if (_mappingSettings != null && _mappingSettings.MetadataSettings.ImportFileCreatedDate)
                            {
                                if (createdDateLocal.CompareTo(DateTime.MinValue) == 0)
                                {
                                    if (createdDate.CompareTo(DateTime.MinValue) > 0)
                                    {
                                        xpFolderToProcess.SetPropertyValue(StringConstants.CREATED, createdDate.ToString());
                                        xpFolderToProcess.SetPropertyValueKind(StringConstants.CREATED, DateTimeKind.Local); 
                                    }
                                }
                                else
                                {
                                    xpFolderToProcess.SetPropertyValue(StringConstants.CREATED, createdDateLocal.ToString());
                                    xpFolderToProcess.SetPropertyValueKind(StringConstants.CREATED, DateTimeKind.Utc); 
                                }
                            }
                            // Uses the same rule as the created date: the converted value is
                            // tagged Utc, and the raw field value, used as a fallback, is tagged
                            // Local.
                            if (_mappingSettings != null && _mappingSettings.MetadataSettings.ImportFileModifiedDate)
                            {
                                if (modifiedDateLocal.CompareTo(DateTime.MinValue) == 0)
                                {
                                    if (modifiedDate.CompareTo(DateTime.MinValue) > 0)
                                    {
                                        xpFolderToProcess.SetPropertyValue(StringConstants.MODIFIED, modifiedDate.ToString());
                                        xpFolderToProcess.SetPropertyValueKind(StringConstants.MODIFIED, DateTimeKind.Local); 
                                    }
                                }
                                else
                                {
                                    xpFolderToProcess.SetPropertyValue(StringConstants.MODIFIED, modifiedDateLocal.ToString());
                                    xpFolderToProcess.SetPropertyValueKind(StringConstants.MODIFIED, DateTimeKind.Utc); 
                                }
                            }

                            // The mapped creator is used only when the import option is on and the
                            // value is not the system account. Otherwise, including when
                            // _mappingSettings is null, the task's _userName is resolved to a
                            // login through the web with an email lookup, and that login becomes
                            // the author.
                            if (_mappingSettings != null && _mappingSettings.MetadataSettings.ImportFileCreatedBy && HCCreateBy != StringConstants.SYSTEMACCOUNT)
                            {
                                xpFolderToProcess.SetPropertyValue(StringConstants.AUTHOR, HCCreateBy);
                            }
                            else
                            {
                                string currentUserEmail = string.Empty;
                                string createdUser = xpList.GetWeb().ResolveUserLogin(_userName, UserIDQueryType.IDTYPE_EMAIL, ref currentUserEmail);
                                xpFolderToProcess.SetPropertyValue(StringConstants.AUTHOR, createdUser);
                            }

                            // Uses the same rule for the editor: the mapped modifier, or else the
                            // resolved login of the task user.
                            if (_mappingSettings != null && _mappingSettings.MetadataSettings.ImportFileModifiedBy && HCModifiedBy != StringConstants.SYSTEMACCOUNT)
                            {
                                xpFolderToProcess.SetPropertyValue(StringConstants.EDITOR, HCModifiedBy);
                            }
                            else
                            {
                                string currentUserEmail = string.Empty;
                                string createdUser = xpList.GetWeb().ResolveUserLogin(_userName, UserIDQueryType.IDTYPE_EMAIL, ref currentUserEmail);
                                xpFolderToProcess.SetPropertyValue(StringConstants.EDITOR, createdUser);
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(TraceMessages.ALL_TRACE_ERROR_MESSAGE, TraceMessages.CONTENTCREATION_PROCESS_LABEL, ex.Message);
                        }
                        #endregion
                        // Stores the mapped content type in a field so other TaskRunner members
                        // can read it after this call.
                        _folderCType = folderCType;
                        if (xpFolderToProcess.IsFolderAvailable())
                        {
                            isFolderCreated = true;
                            // With overwrite on, the existing folder is deleted. A failed delete
                            // sets Result -3 and the delete-error status, and a successful one
                            // sets Result 2 with the overwrite status. ResetStatus follows; if the
                            // folder then no longer reports available, the creation branch below
                            // recreates it.
                            if (_isFolderOverWrite)
                            {
                                string message = string.Empty;
                                if (!DeleteFolder(xpFolderToProcess, ref message))
                                {
                                    tracker.Result = -3;
                                    tracker.Status = Messages.LOGFILE_MESSAGE_DELETE_EXISTINGFOLDER;
                                    tracker.Remarks = tracker.Status;
                                    tracker.Info = string.Empty;
                                }
                                else
                                {
                                    tracker.Result = 2;
                                    tracker.Status = Messages.LOGFILE_MESSAGE_IMPORT_OVERWRITE;
                                }
                                xpFolderToProcess.ResetStatus();
                            }
                            else
                            {
                                try
                                {
                                    // An existing folder whose content type name starts with the
                                    // document-set name is recorded as the current document-set
                                    // folder.
                                    if (xpFolderToProcess.GetContentType() != null && xpFolderToProcess.GetContentType().Name.StartsWith(StringConstants.DOCUMENTSETCONTENTTYPENAME, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        _docSetFolder = xpFolderToProcess;
                                    }

                                    // Capturing a version of an existing document set requires all
                                    // of the following: the library supports or can create
                                    // document sets, the mapped type is a document set, the
                                    // updater is present and allows system metadata over CSOM, the
                                    // task creates document sets, and system metadata is
                                    // persisted.
                                    if ((xpFolderToProcess.Container.IsOfficeDocumentSetLibrary() || xpFolderToProcess.Container.CanCreateDocumentSetLibrary()) && folderCType != null && folderCType.Name.StartsWith(StringConstants.DOCUMENTSETCONTENTTYPENAME, StringComparison.InvariantCultureIgnoreCase) && _x64updater != null && _x64updater.CanUpdateSystemMetadataByCsom && _isdocumentset && peristSystemMetadata)
                                    {
                                        // Stays true except in a library that can create document
                                        // sets while the approval status is not Approved, where it
                                        // becomes false.
                                        bool isVersionChanged = true;
                                        if (xpFolderToProcess.Container.CanCreateDocumentSetLibrary())
                                        {
                                            if (contentApprovalStatus == SPContentApprovalStatusType.Approved)
                                            {
                                                isVersionChanged = true;
                                            }
                                            else
                                            {
                                                isVersionChanged = false;
                                            }
                                        }
                                        // While no folder has been captured yet, the version is
                                        // captured once before RefreshFolder and once after. Only
                                        // the first document set handled by this runner gets two
                                        // captures, because _lastCapturedFolder is filled right
                                        // after.
                                        if (string.IsNullOrEmpty(_lastCapturedFolder))
                                        {
                                            _x64updater.CaptureDocumentSetVersion(xpFolderToProcess.Container, xpFolderToProcess.Container.DefaultFields, xpFolderToProcess.RelativeUrl, isVersionChanged, "", ref errDescription);
                                        }
                                        xpFolderToProcess.RefreshFolder();
                                        _x64updater.CaptureDocumentSetVersion(xpFolderToProcess.Container, xpFolderToProcess.Container.DefaultFields, xpFolderToProcess.RelativeUrl, isVersionChanged, "", ref errDescription);
                                        _lastCapturedFolder = xpFolderToProcess.RelativeUrl;
                                        IncrementFolderImported(itemIndex, xpList.GetUrl(), isNewFolder);
                                        AddImportedItems(xpFolderToProcess.GetUrl(), sourceParentFolder, _actionTime, _taskHistoryPath);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A failed capture is only logged with the source path and
                                    // does not change success.
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TraceMessages.ALL_TRACE_ERROR_MESSAGE, TraceMessages.TASKRUNNER_PROCESS_LABEL, new object[] { TraceMessages.EXCEPTION_SOURCE1, sourceParentFolder, ex.Message });
                                }
                                UpdateRunnerUI(TaskTrackerConstants.FOLDERUPDATE, 0, updateState);
                            }
                            
                        }
                        // Also runs when the overwrite delete above left the folder unavailable,
                        // so the folder is recreated in the same call.
                        if (!xpFolderToProcess.IsFolderAvailable())
                        {
                            // The document-set path needs a mapped document-set content type, an
                            // updater that allows system metadata over CSOM, and isAsDocumentSet.
                            // Anything else creates an ordinary folder.
                            if (folderCType != null && folderCType.Name.StartsWith(StringConstants.DOCUMENTSETCONTENTTYPENAME, StringComparison.InvariantCultureIgnoreCase) && _x64updater != null && _x64updater.CanUpdateSystemMetadataByCsom & isAsDocumentSet)
                            {
                                try
                                {
                                    // On version family 14 servers where the updater can write
                                    // system metadata, the updater creates the document set under
                                    // the parent folder's URL. success is then replaced by the
                                    // result of RefreshFolder. Other servers use
                                    // CreateRemoteDocumentSet with the content type name.
                                    if (_x64updater != null && _x64updater.CanUpdateSystemMetadata && _web.GetServer().GetVersionFamily() == SPVersionFamily.VERSION_FAMILY_14)
                                    {
                                        success = _x64updater.CreateDocumentSet(xpFolderToProcess.GetParentFolder().RelativeUrl, folderCType.Name, xpFolderToProcess.GetName(), true, ref errDescription);
                                        success = xpFolderToProcess.RefreshFolder();
                                    }
                                    else
                                    {
                                        success = xpFolderToProcess.CreateRemoteDocumentSet(folderCType.Name);
                                    }
                                    
                                }
                                catch (Exception ex)
                                {
                                    success = false;
                                    // An exception makes the creation a failure, and its message
                                    // becomes the tracker remarks.
                                    tracker.Remarks = ex.Message;
                                }

                                if (success)
                                {
                                    isDocumentSetCreated = true;
                                    // Marks the new document set as the current document-set
                                    // folder. Unlike the version capture, this does not require
                                    // persisting system metadata.
                                    if ((xpFolderToProcess.Container.IsOfficeDocumentSetLibrary() || xpFolderToProcess.Container.CanCreateDocumentSetLibrary()) && folderCType != null && folderCType.Name.StartsWith(StringConstants.DOCUMENTSETCONTENTTYPENAME, StringComparison.InvariantCultureIgnoreCase) && _x64updater != null && _x64updater.CanUpdateSystemMetadataByCsom && _isdocumentset)
                                    {
                                        _docSetFolder = xpFolderToProcess;
                                    }
                                }
                            }
                            else
                            {
                                try
                                {
                                    // Chooses the content type name for the new folder. A
                                    // document-set name is considered only when it also starts
                                    // with the folder-hierarchy prefix: it is kept when
                                    // _isdocumentset is set and otherwise replaced by the plain
                                    // folder type. Any other name under that prefix is kept. A
                                    // null or unrelated type becomes the plain folder type.
                                    if (folderCType != null && folderCType.Name.StartsWith(StringConstants.CONTENTTYPEHIERRACHY_FOLDER, StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        if (folderCType.Name.StartsWith(StringConstants.DOCUMENTSETCONTENTTYPENAME, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            if (_isdocumentset)
                                            {
                                                folderCTId = folderCType.Name;
                                            }
                                            else
                                            {
                                                folderCTId = StringConstants.CONTENTTYPEHIERRACHY_FOLDER;
                                            }
                                        }
                                        else
                                        {
                                            folderCTId = folderCType.Name;
                                        }
                                    }
                                    else
                                    {
                                        folderCTId = StringConstants.CONTENTTYPEHIERRACHY_FOLDER;
                                    }
                                    // When system metadata is persisted, the folder is created
                                    // directly with the chosen type. Otherwise default properties
                                    // are added first on version 14 or later servers, and a
                                    // document-set or null type falls back to the plain folder
                                    // type.
                                    if (peristSystemMetadata)
                                    {
                                        try
                                        {
                                            success = xpFolderToProcess.CreateRemoteFolder(folderCTId);
                                        }
                                        catch (Exception ex)
                                        {
                                            success = false;
                                            tracker.Remarks = ex.Message;
                                        }
                                    }
                                    else
                                    {
                                        if (xpList.GetWeb().RequestManager.GetVersionFamily() >= SPVersionFamily.VERSION_FAMILY_14)
                                        {
                                            xpFolderToProcess.AddDefaultProperties();
                                        }
                                        if (folderCType != null && !folderCType.Name.StartsWith(StringConstants.DOCUMENTSETCONTENTTYPENAME, StringComparison.InvariantCultureIgnoreCase))
                                        {
                                            try
                                            {
                                                success = xpFolderToProcess.CreateRemoteFolder(folderCTId);
                                                tracker.Info = string.Empty;
                                                tracker.Remarks = string.Empty;
                                            }
                                            catch (Exception ex)
                                            {
                                                success = false;
                                                tracker.Remarks = ex.Message;
                                            }
                                        }
                                        else
                                        {
                                            try
                                            {
                                                success = xpFolderToProcess.CreateRemoteFolder(StringConstants.CONTENTTYPEHIERRACHY_FOLDER);
                                                tracker.Info = string.Empty;
                                            }
                                            catch (Exception ex)
                                            {
                                                success = false;
                                                tracker.Remarks = ex.Message;
                                            }
                                        }
                                    }
                                    // Reached after every attempt that did not throw out of this
                                    // try, including one that failed in an inner catch. In that
                                    // case success is still false while isFolderCreated is true.
                                    isFolderCreated = true;
                                }
                                catch (Exception ex)
                                {
                                    success = false;
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(TraceMessages.ALL_TRACE_ERROR_MESSAGE, TraceMessages.TASKRUNNER_PROCESS_LABEL, new object[] { TraceMessages.FOLDER_TYPE_LABEL, ex.Message });
                                }

                                // Only a successful creation counts as imported and raises the
                                // product folder statistics. A failure to save the statistics is
                                // only logged.
                                if (success)
                                {
                                    IncrementFolderImported(itemIndex, xpList.GetUrl(), isNewFolder);
                                    isFolderCreated = true;
                                    try
                                    {
                                        ProductStatisticsManager.IncrementFolderCount(_taskName, _taskType, _createdOn);
                                        ProductStatisticsManager.Save();
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TraceMessages.ALL_TRACE_ERROR_MESSAGE, TraceMessages.TASKRUNNER_PROCESS_LABEL, new object[] { TraceMessages.FOLDER_STATISTICS_LABEL, ex.Message });
                                    }
                                }
                            }
                            // Always false for content-migrator tasks. For other tasks it is true
                            // when this call handled a folder or created a document set.
                            _isNewFolderCreated = _taskType != TaskTypes.TASKTYPE_CONTENTMIGRATOR ? isFolderCreated | isDocumentSetCreated : false;
                            // Records the folder URL against the source path in the task history
                            // whether or not creation succeeded.
                            AddImportedItems(xpFolderToProcess.GetUrl(), sourceParentFolder, _actionTime, _taskHistoryPath);
                            UpdateRunnerUI(TaskTrackerConstants.FOLDERUPDATE, 0, updateState);
                        }
                        else
                        {
                            // An existing folder that is not recreated counts as success. The
                            // document-set version capture follows the same conditions as above.
                            // Otherwise a folder not marked new is counted as ignored.
                            success = true;
                            try
                            {
                                if (xpFolderToProcess.GetContentType() != null && xpFolderToProcess.GetContentType().Name.StartsWith(StringConstants.DOCUMENTSETCONTENTTYPENAME, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    _docSetFolder = xpFolderToProcess;
                                }

                                if ((xpFolderToProcess.Container.IsOfficeDocumentSetLibrary() || xpFolderToProcess.Container.CanCreateDocumentSetLibrary()) && folderCType != null && folderCType.Name.StartsWith(StringConstants.DOCUMENTSETCONTENTTYPENAME, StringComparison.InvariantCultureIgnoreCase) && _x64updater != null && _x64updater.CanUpdateSystemMetadataByCsom && _isdocumentset && peristSystemMetadata)
                                {
                                    bool isVersionChanged = true;
                                    if (xpFolderToProcess.Container.CanCreateDocumentSetLibrary())
                                    {
                                        if (contentApprovalStatus == SPContentApprovalStatusType.Approved)
                                        {
                                            isVersionChanged = true;
                                        }
                                        else
                                        {
                                            isVersionChanged = false;
                                        }
                                    }
                                    if (string.IsNullOrEmpty(_lastCapturedFolder))
                                    {
                                        _x64updater.CaptureDocumentSetVersion(xpFolderToProcess.Container, xpFolderToProcess.Container.DefaultFields, xpFolderToProcess.RelativeUrl, isVersionChanged, "", ref errDescription);
                                    }
                                    xpFolderToProcess.RefreshFolder();
                                    _x64updater.CaptureDocumentSetVersion(xpFolderToProcess.Container, xpFolderToProcess.Container.DefaultFields, xpFolderToProcess.RelativeUrl, isVersionChanged, "", ref errDescription);
                                    _lastCapturedFolder = xpFolderToProcess.RelativeUrl;
                                    IncrementFolderImported(itemIndex, xpList.GetUrl(), isNewFolder);
                                    AddImportedItems(xpFolderToProcess.GetUrl(), sourceParentFolder, _actionTime, _taskHistoryPath);
                                }
                                else if (!isNewFolder)
                                {
                                    IncrementFolderIgnored(itemIndex, xpList.GetUrl(), string.Empty, string.Empty, string.Empty);
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(TraceMessages.ALL_TRACE_ERROR_MESSAGE, TraceMessages.TASKRUNNER_PROCESS_LABEL, new object[] { TraceMessages.EXCEPTION_SOURCE1, sourceParentFolder, ex.Message });
                            }
                            UpdateRunnerUI(TaskTrackerConstants.FOLDERUPDATE, 0, updateState);
                            
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any exception from reading fields or from the create and reuse steps
                        // makes the call a failure, with its message kept for the error remarks.
                        success = false;
                        errDescription = ex.Message;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(TraceMessages.ALL_TRACE_ERROR_MESSAGE, TraceMessages.TASKRUNNER_PROCESS_LABEL, errDescription);
                    }

                    if (success)
                    {
                        // This is the field, not the local variable. While the field is false, a
                        // document-set run gets Result 1 with the created or overwrite status, or
                        // Result 20 with the already-exists status. A folder run gets Result 1,
                        // with the overwrite message only for a top-level overwrite. Anything else
                        // gets Result 20 with the ignore status.
                        if (!_isFolderCreated)
                        {
                            if (folderCType != null && folderCType.Name.StartsWith(StringConstants.DOCUMENTSETCONTENTTYPENAME, StringComparison.InvariantCultureIgnoreCase) && isAsDocumentSet)
                            {
                                if (isDocumentSetCreated)
                                {
                                    tracker.Status = Messages.LOGFILE_MESSAGE_CREATEFOLDERASDOCUMENTSET;
                                    if (_isFolderOverWrite)
                                    {
                                        tracker.Status = Messages.LOGFILE_MESSAGE_DOCUMENTSET_OVERWRITE;

                                    }
                                    tracker.Result = 1;
                                }
                                else
                                {
                                    tracker.Status = Messages.LOGFILE_MESSAGE_DOCUMENTSET_ALREADYEXISTS;
                                    tracker.Remarks = string.Empty;
                                    tracker.Info = string.Empty;
                                    tracker.Result = 20;
                                }
                            }
                            else if (isFolderCreated)
                            {
                                if (_isFolderOverWrite && !_isSubFolder)
                                {
                                    tracker.Status = Messages.LOGFILE_MESSAGE_EXISTINGFOLDER_OVERWRITE;
                                }
                                else
                                {
                                    tracker.Status = Messages.LOGFILE_MESSAGE_READ_FILE_CREATEFOLDER;
                                }
                                tracker.Result = 1;
                            }
                            else
                            {
                                tracker.Status = Messages.LOGFILE_MESSAGE_SECURITY_FOLDERPROCESS_IGNORE;
                                tracker.Remarks = string.Empty;
                                tracker.Info = string.Empty;
                                tracker.Result = 20;
                            }
                        }
                        else
                        {
                            if (isFolderCreated)
                            {
                                tracker.Status = Messages.LOGFILE_MESSAGE_EXISTINGFOLDER_OVERWRITE;
                                tracker.Result = 1;
                            }
                            else
                            {
                                tracker.Status = Messages.LOGFILE_MESSAGE_SECURITY_FOLDERPROCESS_IGNORE;
                                tracker.Remarks = string.Empty;
                                tracker.Info = string.Empty;
                                tracker.Result = 20;
                            }
                            // Clears the field after it has chosen the status, so it affects only
                            // this one call.
                            _isFolderCreated = false;
                        }

                        // Mapped permissions are applied only with AssignFromMapping on a server
                        // whose version family is above 1, and only for folders not marked new.
                        // The entry folder's URL is stored before roles are assigned. Without user
                        // permission, a note naming _userName is appended to Info instead.
                        if (_ntfsMappingOption == NTFSMappingOptions.AssignFromMapping && (int)xpFolderToProcess.GetWeb().GetServer().GetVersionFamily() > 1)
                        {
                            if (_hasUserHavePermission)
                            {
                                if (!isNewFolder)
                                {
                                    if (details.IsEntry)
                                    {
                                        _topFolderServerRelativeUrl = xpFolderToProcess.RelativeUrl;
                                    }
                                    string otherInfo = GetRightsAndAssignRoles(xpFolderToProcess, sourceParentFolder, details.IsEntry);
                                    if (!string.IsNullOrEmpty(otherInfo))
                                    {
                                        tracker.Info = AppendActionString(tracker.Info, otherInfo);
                                    }
                                }
                            }
                            else
                            {
                                tracker.Info = AppendActionString(tracker.Info, Messages.LOGFILES_MESSAGE_SECURITY_USER + _userName + Messages.LOGFILES_MESSAGE_SECURITY_NONEXIST);
                            }
                        }
                        // System data is persisted for content-migrator and NTFS-importer tasks,
                        // for version family 12 servers, and whenever a folder approval status
                        // option is mapped.
                        if ((_taskType == TaskTypes.TASKTYPE_CONTENTMIGRATOR) || (_taskType == TaskTypes.TASKTYPE_NTFSIMPORTER) || _list.GetWeb().GetServer().GetVersionFamily() == SPVersionFamily.VERSION_FAMILY_12 || (_mappingSettings != null && _mappingSettings.MetadataSettings.FolderContentApprovalStatus != ContentApprovalStatusOptions.None))
                        {
                            PersistSystemData(xpList, xpFolderToProcess, itemDetails.DefaultFields);
                        }    
                    }
                    else
                    {
                        // On failure the tracker gets Result -1 and the create-folder error
                        // status. errDescription is combined with _actionRemarks only when it is
                        // not empty. New folders are counted as errors without paths, and other
                        // folders with the source path, folder URL and description.
                        tracker.Result = -1;
                        tracker.Status = Messages.LOGFILE_MESSAGE_CREATEFOLDER_ERROR;
                        if (errDescription != string.Empty)
                        {
                            tracker.Remarks = AppendActionString(errDescription, _actionRemarks);
                        }
                        if (isNewFolder)
                        {
                            IncrementFolderError(itemIndex, _list.GetUrl(), string.Empty, string.Empty, string.Empty);
                        }
                        else
                        {
                            IncrementFolderError(itemIndex, _list.GetUrl(), sourceParentFolder, xpFolderToProcess.GetUrl(), errDescription);
                        }
                    }
                    // Folders not marked new are always tracked. New folders are tracked on
                    // failure, and on success only when this call handled a folder or created a
                    // document set.
                    if (isNewFolder)
                    {
                        if (success)
                        {
                            if (isFolderCreated | isDocumentSetCreated)
                            {
                                TrackProcess(tracker);
                            }
                        }
                        else
                        {
                            TrackProcess(tracker);
                        }
                    }
                    else
                    {
                        TrackProcess(tracker);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception that escapes the inner handlers makes the result false and is
                // logged. The tracker row is not written in that case.
                success = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(TraceMessages.ALL_TRACE_ERROR_MESSAGE, TraceMessages.TASKRUNNER_PROCESS_LABEL, ex.Message);
            }
            return success;
        }
    }
}
