/*
 * Creates a destination list item or folder for one source item during an export, and records the
 * outcome in the runner's shared _action* fields. CreateNewItem adds an item, passes it through
 * the prepare and begin import gates, sets its file-system object type, copies metadata, and can
 * hand off to RetainItemID. CreateNewFolderItemRetainID saves a folder item directly and, when IDs
 * must be kept and the updater cannot write system metadata, calls RetainFolderItemID to re-add
 * the folder until its ID reaches the source ID. Both creators report in finally blocks that fill
 * the action fields, update counters and call TrackImportProcess. The created-by, modified-by,
 * date and content-type descriptions left by the metadata step are merged into either
 * _actionRemarks or _actionInfo, depending on their error flags.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Pelvera.DMS;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.DMSManagement;
using Pelvera.XPlica.Exporting.Runtime;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.SharePoint.Remoting;
using XPlicaList = Pelvera.SharePoint.Remoting.SPList;
using XPlicaListFolder = Pelvera.SharePoint.Remoting.SPFolder;
using XPlicaListItem = Pelvera.SharePoint.Remoting.SPListItem;
using Pelvera.XPlica.Exporting.Model;
using System.Linq;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
		#region Export Methods

		/// <summary>
		/// Creates a file or folder item for sourceItem under destinationFolder and returns it
		/// through targetItem; RetainItemID may replace that item. A failure to prepare or begin
		/// the import sets the field _isItemImportFailed and writes no tracking entry. Any later
		/// outcome, success or error, is reported once by the finally block.
		/// </summary>
		void CreateNewItem(XPlicaListItem sourceItem, XPlicaListFolder destinationFolder, string absoluteSourceFilePath, bool isFolderItem, bool hasUnique, ref XPlicaListItem targetItem)
        {
            bool result = false;
            string errorMessage = string.Empty;
            // Starts as true so that the finally block stays silent unless BeginListItemImport
            // succeeded; the early return after a failed prepare therefore leaves no tracking row.
            bool isImportFailed = true;

            try
            {
                // The time and name are set before any work, so every TrackImportProcess call made
                // from the finally block carries them.
                _actionTime = DateTime.Now;
                _actionName = isFolderItem ? "Insert New Folder" : "Insert New Item";
                // The new item is assigned to the ref parameter at once, so the caller holds it
                // even if a later step fails or throws.
                targetItem = destinationFolder.AddItem();

                if (!PrepareListItemImport(targetItem, absoluteSourceFilePath, 1))
                {
                    _isItemImportFailed = true;
                    return;
                }

                // Only after this gate succeeds does the method count as having attempted an
                // import; from here on, the finally block always reports a success or an error.
                if (BeginListItemImport(targetItem, 1))
                {
                    isImportFailed = false;
                    string _createdValue = string.Empty;
                    string _modifiedValue = string.Empty;

                    // Folders go through the SetFSObjType helper with the enum cast to int, while
                    // files use the item's own SetFSObjType method.
                    if (isFolderItem)
                    {
                        SetFSObjType(targetItem, (int)SPFileSystemObjectType.Folder);
                    }
                    else
                    {
                        targetItem.SetFSObjType(SPFileSystemObjectType.File);
                    }

                    // A discussion board destination is forced to File after the branch above,
                    // which overrides the Folder type even when isFolderItem is true.
                    if (_destinationList.ListType == SPListType.DiscussionBoard)
                    {
                        SetFSObjType(targetItem, (int)SPFileSystemObjectType.File);
                    }

                    // Copies the field values from sourceItem onto targetItem and returns the
                    // success flag that the finally block reports; on failure, errorMessage holds
                    // the text that becomes the action remarks.
                    result = UpdateMetadataValues(targetItem, sourceItem, absoluteSourceFilePath, hasUnique, true, out _createdValue, out _modifiedValue, out errorMessage);

                    if (_taskSettings.ListOption.RetainListItemID)
                    {
                        // RetainItemID receives the current result and may replace the result, the
                        // error message, the failed flag and the target item itself. The finally
                        // block then reports whatever these hold when it returns.
                        result = RetainItemID(sourceItem, destinationFolder, absoluteSourceFilePath, isFolderItem, hasUnique, ref targetItem, result, ref errorMessage, ref isImportFailed);
                    }
                }
                else
                {
                    // isImportFailed stays true here, so the finally block writes nothing; only
                    // the shared flag tells the caller that the item was not imported.
                    _isItemImportFailed = true;
                }
            }
            catch (Exception ex)
            {
                // If the exception happens after BeginListItemImport succeeded, the finally block
                // reports an error row with the exception message; if it happens earlier, only
                // this log entry remains.
                result = false;
                errorMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Constants.INMIGRATION_LOGGER, "XPlica.Exporting.ProcessManagement.TaskRunnerCore.Export - Error occurred while inserting new file/folder", ex.Message);
            }
            finally
            {
                if (!isImportFailed)
                {
                    if (!result)
                    {
                        // Failure branch: marks the action as failed, picks the folder or item
                        // error status, and stores the collected error message as the remarks
                        // before tracking.
                        _actionResult = (int)ResultStatusIndex.ActionFailed;

                        if (isFolderItem)
                        {
                            _actionStatusIndex = (int)ResultStatusIndex.FolderErrored;
                            _actionStatus = Resources.Constants.STATUS_FOLDER_ERROR;
                            _entryFolderErrors++;
                        }
                        else
                        {
                            _actionStatusIndex = (int)ResultStatusIndex.ItemErrored;
                            _actionStatus = Resources.Constants.STATUS_ITEM_ERROR;
                            _entryFolderErrors++;
                        }

                        _actionRemarks = errorMessage;
                        // The file size is cleared so that a value left by an earlier action is
                        // not reported for this one.
                        _actionFileSize = string.Empty;
                        TrackImportProcess();
                    }
                    else
                    {
                        // The version, URL and base URL are read from targetItem as it stands now,
                        // which is the replacement item if RetainItemID swapped it.
                        _actionDestinationFileVersion = targetItem.ListItemVersion.VersionNumber.ToString();
                        _actionDestination = targetItem.RelativeUrl;
                        _actionDestinationBaseURL = targetItem.ParentList.BaseURL.RelativeUrl;
                        _actionResult = (int)ResultStatusIndex.ActionSucceeded;
                        // _filesExported is incremented for folders and items alike; the branch
                        // below keeps separate folder and item completion counts.
                        _filesExported++;

                        if (isFolderItem)
                        {
                            _actionStatusIndex = (int)ResultStatusIndex.FolderSucceeded;
                            _actionStatus = Resources.Constants.STATUS_FOLDER_SUCCESS;
                            _entryFolderCompleted++;
                        }
                        else
                        {
                            _actionStatusIndex = (int)ResultStatusIndex.ItemSucceeded;
                            _actionStatus = Resources.Constants.STATUS_ITEM_SUCCESS;
                            _entryItemCompleted++;
                        }

                        _actionFileSize = string.Empty;
                        // The destination name is stored before the self-lookup check because that
                        // check matches handlers against this exact value.
                        _actionDestinationItemName = GetItemName(targetItem);

                        // The self-lookup update has its own try block, so an exception there is
                        // logged and the remarks merge and tracking below still run.
                        try
                        {
                            if (_sourceList.ListType == SPListType.IssueTracking)
                            {
                                // Selects the handlers whose RequiredTitle equals the new item's
                                // name. The query is lazy, so Count() and the foreach each
                                // enumerate _selfLookupHandler again.
                                var _selfLookupHandler = this._selfLookupHandler.Where(hdlr => hdlr.RequiredTitle == _actionDestinationItemName);

                                if (_selfLookupHandler != null && _selfLookupHandler.Count() > 0)
                                {
                                    foreach (SelfLookupHandler _handler in _selfLookupHandler)
                                    {
                                        // Records that the item a handler was waiting for now
                                        // exists in the destination.
                                        _handler.IsItemExists = true;
                                    }
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Constants.POSREMIGRATION_LOGGER, "XPlica.Exporting.ProcessManagement.TaskRunnerCore.CreateNewItem", ex.Message);
                        }

                        // Each of the five descriptions goes to _actionRemarks when its error flag
                        // is set and to _actionInfo otherwise. A ';' is inserted only when the
                        // target string is non-empty and does not already end in ';'. For example,
                        // remarks "A" plus description "B" gives "A;B", while empty remarks give
                        // just "B".
                        if (!string.IsNullOrEmpty(_createdByErrorDescription))
                        {
                            if (_isCreatedByError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(";"))
                                {
                                    _actionRemarks += ";";
                                }

                                _actionRemarks += _createdByErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(";"))
                                {
                                    _actionInfo += ";";
                                }

                                _actionInfo += _createdByErrorDescription;
                            }
                        }

                        // Same merge rule for the modified-by description, controlled by
                        // _isModifiedByError.
                        if (!string.IsNullOrEmpty(_modifiedByErrorDescription))
                        {
                            if (_isModifiedByError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(";"))
                                {
                                    _actionRemarks += ";";
                                }

                                _actionRemarks += _modifiedByErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(";"))
                                {
                                    _actionInfo += ";";
                                }

                                _actionInfo += _modifiedByErrorDescription;
                            }
                        }

                        // Same merge rule for the created-date description, controlled by
                        // _isCreatedDateError.
                        if (!string.IsNullOrEmpty(_createdDateErrorDescription))
                        {
                            if (_isCreatedDateError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(";"))
                                {
                                    _actionRemarks += ";";
                                }

                                _actionRemarks += _createdDateErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(";"))
                                {
                                    _actionInfo += ";";
                                }

                                _actionInfo += _createdDateErrorDescription;
                            }
                        }

                        // Same merge rule for the modified-date description, controlled by
                        // _isModifiedDateError.
                        if (!string.IsNullOrEmpty(_modifiedDateErrorDescription))
                        {
                            if (_isModifiedDateError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(";"))
                                {
                                    _actionRemarks += ";";
                                }

                                _actionRemarks += _modifiedDateErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(";"))
                                {
                                    _actionInfo += ";";
                                }

                                _actionInfo += _modifiedDateErrorDescription;
                            }
                        }

                        // In the remarks branch the content-type description is joined with '|'
                        // instead of ';', while the test still looks for a trailing ';'. Remarks
                        // "A" plus "C" gives "A|C", and remarks "A;" plus "C" gives "A;C".
                        if (!string.IsNullOrEmpty(_contentTypeErrorDescription))
                        {
                            if (_isContentTypeError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(";"))
                                {
                                    _actionRemarks += "|";
                                }

                                _actionRemarks += _contentTypeErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(";"))
                                {
                                    _actionInfo += ";";
                                }

                                _actionInfo += _contentTypeErrorDescription;
                            }
                        }

                        // When the stored result is greater than zero and the remarks contain
                        // non-blank text, the status gets the "_WRERROR" suffix, so a success that
                        // carries error remarks is reported apart from a clean success.
                        if (_actionResult > 0 && _actionRemarks.Trim() != string.Empty)
                        {
                            _actionStatus += "_WRERROR";
                        }

                        TrackImportProcess();
                    }
                }
            }
        }

        /// <summary>
        /// Repeats folder creation while the source ID is greater than the target's ID. On each
        /// pass it resets the current target with ResetStatus, adds a new item and saves it again,
        /// stopping when the IDs match or the target's ID passes the source's. For example, if
        /// sourceItem.Id is 5 and the added items return IDs 3, then 4, then 5, the body runs twice
        /// after the first item. The result of the last pass is returned; exceptions are logged and
        /// the current result is returned.
        /// </summary>
        bool RetainFolderItemID(XPlicaListItem sourceItem, string absoluteSourceFilePath, XPlicaListFolder destinationFolder, ref XPlicaListItem targetItem, ref XPlicaListFolder targetFolder, ref string errorMessage, ref bool isImportFailed, ref bool isCSOMApiSet, bool result)
        {
            try
            {
                // The inequality check is already implied by the greater-than test; the loop ends
                // once the target ID is equal to or above the source ID.
                while (sourceItem.Id != targetItem.Id && sourceItem.Id > targetItem.Id)
                {
                    // The outcome flags are reset on every pass, so only the last pass decides
                    // what the caller reports; isCSOMApiSet is cleared again as well.
                    result = false;
                    errorMessage = string.Empty;
                    isImportFailed = true;
                    isCSOMApiSet = false;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Constants.INMIGRATION_LOGGER, "XPlica.Exporting.ProcessManagement.TaskRunnerCore.CreateNewFileItemRetainID - Issue found in the list item dependency check");

                    if (targetItem.CanDeleteItem)
                    {
                        targetItem.ResetStatus();
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Constants.INMIGRATION_LOGGER, "XPlica.Exporting.ProcessManagement.TaskRunnerCore.CreateNewFileItemRetainID - Deleting the item to retain the ID");
                    }
                    else
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Constants.INMIGRATION_LOGGER, "XPlica.Exporting.ProcessManagement.TaskRunnerCore.CreateNewFileItemRetainID - Folder/List is not deletable");
                        // Stops without another attempt when the current target cannot be deleted,
                        // returning the false set at the start of this pass.
                        return result;
                    }

                    targetItem = destinationFolder.AddItem();

                    // A failed prepare goes back to the loop condition with the new item as the
                    // target, and isImportFailed stays true for that pass.
                    if (!PrepareListItemImport(targetItem, absoluteSourceFilePath, 1))
                    {
                        continue;
                    }

                    // The begin gate is checked on the targetFolder passed in by the caller, not
                    // on the item that was just added.
                    if (!BeginFolderItemImport(targetFolder, 1))
                    {
                        continue;
                    }

                    isImportFailed = false;

                    SetFSObjType(targetItem, (int)SPFileSystemObjectType.Folder);

                    // For server versions above Sps2010, the request timeout is switched on and
                    // the switch is recorded, so that the caller's finally block can switch it off
                    // again.
                    if ((int)targetItem.ParentList.ParentSite.SPServerVersion > (int)SPVersionFamily.Sps2010)
                    {
                        targetItem.ParentList.RequestManager.SetRequestTimeout(true);
                        isCSOMApiSet = true;
                    }

                    if (_destinationList.ListType == SPListType.Links)
                    {
                        // For a Links destination the Title is set to the source item's name
                        // before the save.
                        targetItem.SetFieldValueWithoutAttach(SPBuiltInFieldId.Title, _actionSourceItemName);
                    }

                    if (targetItem.ParentList.IsThrottledList)
                    {
                        // Throttled lists have their system data persisted before the save. The
                        // return value is ignored here; only the later call affects result.
                        PersistSystemData(targetItem, true);
                    }
                    
                    if (targetItem != null && !targetItem.IsSystemUpdateUsed)
                    {
                        // When IsSystemUpdateUsed is true this save is skipped, and result keeps
                        // the false set at the start of the pass.
                        result = targetItem.UpdateListItem();
                    }

                    //If Item is overwritten with different version, then need to update System Metadata. Some case this system data not required since this value will generate internally(Unique Id - GUID).
                    if (result && IsRomWSAccessible)
                    {
                        // System data is written a second time only after a successful save, and
                        // its outcome replaces result.
                        result = PersistSystemData(targetItem, true);
                    }

                    // Clears the item's pending state after saving, so the field values set below
                    // begin from a clean item.
                    targetItem.ResetStatus();

                    if (_metadataErrorDescription != null)
                    {
                        // A metadata error description replaces the remarks completely instead of
                        // being appended to them.
                        _actionRemarks = _metadataErrorDescription;
                    }

                    //BCS and other system data need to override if that value is retaining while overwriting - update after item created.
                    if (IsRomWSAccessible && _destinationList.ParentSite.SPServerVersion == SPVersionFamily.Sps2010)
                    {
                        // The copy-source value joins the source site's relative URL and the file
                        // path with a backslash; for example, "/sites/a" and "Docs/x" give
                        // "/sites/a\Docs/x".
                        targetItem.SetFieldValueWithoutAttach(SPBuiltInFieldId._CopySource_x0020_, string.Concat(sourceItem.ParentList.ParentSite.BaseURL.RelativeUrl, "\\", absoluteSourceFilePath));

                        //Bulk update
                        if (targetItem != null)
                        {
                            if (_destinationList.ListType == SPListType.DiscussionBoard || _destinationList.ListType == SPListType.Links)
                            {
                                // For discussion boards and links the bulk update runs, and
                                // continue goes straight back to the ID check, skipping the update
                                // for BDC fields below.
                                _x64updater.UpdateListItem(targetItem, true);
                                continue;
                            }
                        }

                        //20-Jul-2015: If update required for selected item only since it contains BDC fields only
                        if (_doesItemContainsBDCField)
                        {
                            // The updater is called for other list types only when the item
                            // contains BDC fields.
                            _x64updater.UpdateListItem(targetItem, true);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception is only logged; the result reached so far is still returned, and
                // the ref flags keep their last values.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Constants.INMIGRATION_LOGGER, "XPlica.Exporting.ProcessManagement.TaskRunnerCore.CreateNewFileItemRetainID", ex.Message);
            }

            return result;
        }

        /// <summary>
        /// Creates a folder item under destinationFolder. On success it also updates targetFolder
        /// to the folder at destinationFolder's URL plus the new item's name, so the caller can
        /// place children inside it. Prepare or begin failures return early with no tracking row,
        /// and unlike CreateNewItem they do not set _isItemImportFailed.
        /// </summary>
        void CreateNewFolderItemRetainID(XPlicaListItem sourceItem, string absoluteSourceFilePath, XPlicaListFolder destinationFolder, ref XPlicaListItem targetItem, ref XPlicaListFolder targetFolder)
        {
            bool result = false;
            string errorMessage = string.Empty;
            bool isImportFailed = true;
            // Records whether the request timeout was switched on, either here or inside
            // RetainFolderItemID, so that the success path can switch it off again.
            bool isCSOMApiSet = false;


            try
            {
                _actionTime = DateTime.Now;
                _actionName = "Insert New Folder";
                targetItem = destinationFolder.AddItem();

                if (!PrepareListItemImport(targetItem, absoluteSourceFilePath, 1))
                {
                    return;
                }

                // The begin gate uses the targetFolder supplied by the caller, before this method
                // assigns it a new value in the finally block.
                if (!BeginFolderItemImport(targetFolder, 1))
                {
                    return;
                }

                isImportFailed = false;

                SetFSObjType(targetItem, (int)SPFileSystemObjectType.Folder);

                if ((int)targetItem.ParentList.ParentSite.SPServerVersion > (int)SPVersionFamily.Sps2010)
                {
                    targetItem.ParentList.RequestManager.SetRequestTimeout(true);
                    isCSOMApiSet = true;
                }

                if (_destinationList.ListType == SPListType.Links)
                {
                    targetItem.SetFieldValueWithoutAttach(SPBuiltInFieldId.Title, _actionSourceItemName);
                }

                if (targetItem.ParentList.IsThrottledList)
                {
                    PersistSystemData(targetItem, true);
                }

                if (targetItem != null && !targetItem.IsSystemUpdateUsed)
                {
                    // The direct save result is what the finally block reports, unless the
                    // system-data step or the ID retention below replaces it.
                    result = targetItem.UpdateListItem();
                }

                //If Item is overwritten with different version, then need to update System Metadata. Some case this system data not required since this value will generate internally(Unique Id - GUID).
                if (result && IsRomWSAccessible)
                {
                    result = PersistSystemData(targetItem, true);
                }

                targetItem.ResetStatus();

                if (_metadataErrorDescription != null)
                {
                    _actionRemarks = _metadataErrorDescription;
                }

                //BCS and other system data need to override if that value is retaining while overwriting - update after item created.
                if (IsRomWSAccessible && _destinationList.ParentSite.SPServerVersion == SPVersionFamily.Sps2010)
                {
                    targetItem.SetFieldValueWithoutAttach(SPBuiltInFieldId._CopySource_x0020_, string.Concat(sourceItem.ParentList.ParentSite.BaseURL.RelativeUrl, "\\", absoluteSourceFilePath));

                    //Bulk update
                    if (targetItem != null && (_destinationList.ListType == SPListType.DiscussionBoard || _destinationList.ListType == SPListType.Links))
                    {
                        _x64updater.UpdateListItem(targetItem, true);
                    }
                    //20-Jul-2015: If update required for selected item only since it contains BDC fields only
                    else if (_doesItemContainsBDCField)
                    {
                        _x64updater.UpdateListItem(targetItem, true);
                    }
                }

                if (_taskSettings.ListOption.RetainListItemID)
                {
                    // ID retention by re-adding items is used only when no updater exists or the
                    // updater cannot update system metadata, and only for generic source lists;
                    // its result replaces the one from the first save.
                    if ((_x64updater == null) || !_x64updater.CanUpdateSystemMetadata)
                    {
                        if (_sourceList.ListType == SPListType.GenericList)
                        {
                            result = RetainFolderItemID(sourceItem, absoluteSourceFilePath, destinationFolder, ref targetItem, ref targetFolder, ref errorMessage, ref isImportFailed, ref isCSOMApiSet, result);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The finally block still reports an error if the begin gate had passed, using the
                // exception message as the remarks.
                result = false;
                errorMessage = ex.Message;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Resources.Constants.INMIGRATION_LOGGER, "XPlica.Exporting.ProcessManagement.TaskRunnerCore.CreateNewFileItemRetainID - Error Occurred while inserting new file/folder", ex.Message);
            }
            finally
            {
                if (!isImportFailed)
                {
                    if (!result)
                    {
                        // The failure branch sets no status index and no counters, unlike
                        // CreateNewItem; it only records the folder error status and the message.
                        _actionResult = (int)ResultStatusIndex.ActionFailed;
                        _actionStatus = Resources.Constants.STATUS_FOLDER_ERROR;
                        _actionRemarks = errorMessage;
                        TrackImportProcess();
                    }
                    else
                    {
                        _actionDestinationFileVersion = targetItem.ListItemVersion.VersionNumber.ToString();
                        _actionDestinationBaseURL = targetItem.ParentList.BaseURL.RelativeUrl;
                        _actionResult = (int)ResultStatusIndex.ActionSucceeded;
                        // Re-reads the created folder by joining the parent URL and the item name
                        // with "/"; for example, "Lists/Tasks" and "Q1" give "Lists/Tasks/Q1". The
                        // value is returned to the caller through targetFolder.
                        targetFolder = _destinationList.GetFolder(string.Concat(destinationFolder.RelativeUrl, @"/", targetItem.Name));

                        // Navigation links in the destination are pointed at the new folder's
                        // relative URL, which is derived from the source path.
                        UpdateNavigationLink(_sourceList, _destinationList, absoluteSourceFilePath, targetItem.RelativeUrl);

                        _actionDestinationItemName = GetItemName(targetItem);
                        _actionDestination = targetItem.RelativeUrl;

                        if (!string.IsNullOrEmpty(_createdByErrorDescription))
                        {
                            if (_isCreatedByError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(";"))
                                {
                                    _actionRemarks += ";";
                                }

                                _actionRemarks += _createdByErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(";"))
                                {
                                    _actionInfo += ";";
                                }

                                _actionInfo += _createdByErrorDescription;
                            }
                        }

                        if (!string.IsNullOrEmpty(_modifiedByErrorDescription))
                        {
                            if (_isModifiedByError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(";"))
                                {
                                    _actionRemarks += ";";
                                }

                                _actionRemarks += _modifiedByErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(";"))
                                {
                                    _actionInfo += ";";
                                }

                                _actionInfo += _modifiedByErrorDescription;
                            }
                        }

                        if (!string.IsNullOrEmpty(_createdDateErrorDescription))
                        {
                            if (_isCreatedDateError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(";"))
                                {
                                    _actionRemarks += ";";
                                }

                                _actionRemarks += _createdDateErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(";"))
                                {
                                    _actionInfo += ";";
                                }

                                _actionInfo += _createdDateErrorDescription;
                            }
                        }

                        if (!string.IsNullOrEmpty(_modifiedDateErrorDescription))
                        {
                            if (_isModifiedDateError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(";"))
                                {
                                    _actionRemarks += ";";
                                }

                                _actionRemarks += _modifiedDateErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(";"))
                                {
                                    _actionInfo += ";";
                                }

                                _actionInfo += _modifiedDateErrorDescription;
                            }
                        }

                        if (!string.IsNullOrEmpty(_contentTypeErrorDescription))
                        {
                            if (_isContentTypeError)
                            {
                                if (_actionRemarks != string.Empty && !_actionRemarks.EndsWith(";"))
                                {
                                    _actionRemarks += "|";
                                }

                                _actionRemarks += _contentTypeErrorDescription;
                            }
                            else
                            {
                                if (_actionInfo != string.Empty && !_actionInfo.EndsWith(";"))
                                {
                                    _actionInfo += ";";
                                }

                                _actionInfo += _contentTypeErrorDescription;
                            }
                        }

                        // The timeout switched on during creation is switched off again here, in
                        // the success path only.
                        if (isCSOMApiSet)
                        {
                            targetItem.ParentList.RequestManager.SetRequestTimeout(false);
                        }

                        // Appends the same "_WRERROR" suffix as CreateNewItem when a positive
                        // result carries non-blank remarks.
                        if (_actionResult > 0 && _actionRemarks.Trim() != string.Empty)
                        {
                            _actionStatus += "_WRERROR";
                        }

                        TrackImportProcess();
                    }
                }
            }
        }
        #endregion
    }
}
