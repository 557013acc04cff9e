/*
 * Runs the update step for one source entry against a destination list, and finishes the run.
 * Update works out a destination folder from the type of the remote object it is given, can move
 * into a subfolder named by _newFolder and create the missing levels, and then finds the target
 * item with a CAML query or creates one. ProcessRemoteObject passes the result to ProcessFolder or
 * ProcessListItem, which update, delete or overwrite it. Each outcome goes into the shared
 * _action* fields and counters, which are filled in before TrackUpdateProcess and
 * UpdateImportProcessUI are called. EndUpdateProcess saves the list settings, releases the list
 * and cache, and settles the final _updateResult.
 */
using System;
using System.Text;
using System.Text.RegularExpressions;
using Pelvera.Dockit.AllList.Exporting.ExportManagement;
using Pelvera.Dockit.AllList.Updating.Instrumentation;
using Pelvera.Dockit.AllList.Updating.Instrumentation.DataAccess;
using Pelvera.Dockit.AllList.Updating.Model;
using Pelvera.Dockit.AllList.Updating.ListManagement;
using Pelvera.DMS;
using Pelvera.Utility;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using Pelvera.XPlica.Exporting.Configuration.Mapping;
using Pelvera.XPlica.Exporting.Connection;
using Pelvera.XPlica.Exporting.Exceptions;
using Pelvera.XPlica.Exporting.SOM;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement
{
    /// <summary>
    /// Base class for the task runner instances.
    /// </summary>
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// Changes its ref arguments only when destinationFolder is non-null and IsFolder() is
        /// true. It then puts whatever GetFolderAt returns into remoteObject and sets objectType to
        /// ListItem, so ProcessRemoteObject sends it down its ListItem branch. Any exception is
        /// logged and swallowed. It returns true on every path, so the result says nothing about
        /// success, and Update does not read it.
        /// </summary>
        bool CreateNewListItem(Folder destinationFolder, ref object remoteObject, ref Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType objectType)
        {
            try
            {
                if ((null != destinationFolder)
                    && (destinationFolder.IsFolder()))
                {
                    // The folder passed in is not changed here; only the caller's remoteObject
                    // reference is replaced.
                    remoteObject = destinationFolder.GetFolderAt();
                    objectType = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.ListItem;
                }            
            }
            catch (Exception ex)
            {
                // Logging with the message only means a failure here leaves both ref arguments as
                // they were, usually the None type from Update's lookup.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResource.ClassName, AppResource.M_UD_CreateNewLI, ex.Message);
            }
            return true;
        }

        /// <summary>
        /// Update the documents and metadata in destination folder and library.
        /// </summary>
        /// <param name="RemoteObject">RemoteObject</param>
        /// <param name="remoteObjectType">Type of the remote object</param>
        /// <returns>Returns false, if there is any problem in updating</returns>
        internal bool Update(object RemoteObject, Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType remoteObjectType)
        {
            // Kept in a local because the non-export path resets it to None and passes it by ref
            // to GetListItem, which can overwrite it with the type of the item it finds.
            Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType objectTypeHolder = remoteObjectType;
            object RemoteObjectHolder = null;
            Folder folderHolder = null;
            // Starts each update with the task's reference value; CreateUnavailableFolders later
            // overwrites it with each folder name it handles, for logging.
            _actionReferenceValue = _referenceValue;

            // Only these types set folderHolder. Any other type leaves it null, and the
            // folder steps below need it.
            switch (objectTypeHolder)
            {
                // RemoteObject must be a WebBase here: the cast uses as, so any other class gives
                // null and the next call throws, and Update has no catch of its own.
                case Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.Web:
                    WebBase tmpWeb = RemoteObject as WebBase;
                    // Compute the web base url.
                    folderHolder = tmpWeb.GetRootFolder();
                    // Every handled case sets _actionBaseUrl from the folder it resolved, so later
                    // log entries carry that folder's URL.
                    _actionBaseUrl = folderHolder.BaseUrl();
                    break;
                // RemoteObject is ignored in this case; the folder always comes from
                // _destinationList.
                case Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.List:
                    // The destination is the list itself (TaskRunnerCore.UpdateProcess GetRemoteObject): its items are
                    // looked up in its root folder.
                    folderHolder = _destinationList.GetRootFolder();
                    _actionBaseUrl = folderHolder.BaseUrl();
                    break;
                // Folder and RootFolder are handled the same way: the object itself is the folder
                // to work in.
                case Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.Folder:
                case Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.RootFolder:
                    folderHolder = RemoteObject as Folder;
                    _actionBaseUrl = folderHolder.BaseUrl();
                    break;
                // For an item, the work happens in the root folder of the item's parent list, not
                // in any folder that contains the item.
                case Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.ListItem:
                    ListItem tmpListItem = RemoteObject as ListItem;
                    folderHolder = tmpListItem.GetParentList().GetRootFolder();
                    _actionBaseUrl = folderHolder.BaseUrl();
                    break;
            }

            // The new folder path is relative to the folder resolved above. For example,
            // RelativeUrl "/Docs" and _newFolder "Reports" are joined with
            // StringHelper.ForwardSlash into the URL looked up in _destinationList.
            if (!string.IsNullOrEmpty(_newFolder))
            {
                string strFolderUrl = String.Empty;
                strFolderUrl = folderHolder.RelativeUrl + StringHelper.ForwardSlash + _newFolder;
                // folderHolder now points at the subfolder, whether or not it exists yet.
                folderHolder = _destinationList.GetFolder(strFolderUrl);

                // Because of short-circuit evaluation, CreateUnavailableFolders runs only when the
                // subfolder is missing. It creates each missing level and, through its ref
                // argument, leaves folderHolder at the deepest folder it reached.
                if (!folderHolder.IsFolder() && !CreateUnavailableFolders(ref folderHolder))
                {
                    // Result code -2 marks a failed subfolder creation. This is the only path
                    // where Update returns false, and _updateResult is not set on it.
                    _actionResult = -2;
                    _actionRemarks = AppResource.RP_NewFolderCreation_Error;
                    _actionStatus = AppResource.RS_Error;
                    TrackUpdateProcess();
                    folderHolder.Dispose();
                    folderHolder = null;
                    return false;
                }
            }
          
            // For database table, EnumarateItems returns the remote list item object. Hence, use that object directly.
            if (_taskType == ListManagement.ExportTaskRunner.TaskType)
            {
                // The incoming object and its type are passed on as they are, with no query.
                RemoteObjectHolder = RemoteObject;
            }
            else
            {
                // Reset before the lookup so that the check below can treat None as "no matching
                // item".
                objectTypeHolder = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.None;
                // The query is built from the reference field (cast to Field) and _referenceValue,
                // and it runs against the chosen folder.
                string strFolderView = PrepareCAMLQuery((Field)_referenceField, _referenceValue);

                // Get list item which matches the query.
                RemoteObjectHolder = folderHolder.GetListItem(strFolderView, ref objectTypeHolder, Pelvera.SharePoint.Remoting.SPViewScope.Default);
            }

            // The CreateNew action always goes down the create path, even when the query found a
            // matching item.
            if (objectTypeHolder == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.None || _action == ItemActionOptions.CreateNew)
            {
                // No item matches. So, create a new item.
                CreateNewListItem(folderHolder, ref RemoteObjectHolder, ref objectTypeHolder);
            }
            // Runs on both paths: on the object that was found, or on what CreateNewListItem
            // produced.
            ProcessRemoteObject(objectTypeHolder, RemoteObjectHolder);

            // The checks are ordered: a stop from CanContinueUpdate wins over cancellation,
            // cancellation wins over the evaluation limit, and only when none applies is the
            // result Complete.
            if (!CanContinueUpdate)
            {
                _updateResult = UpdateResult.CouldntContinue;
            }
            else if (IsTaskCancelled)
            {
                _updateResult = UpdateResult.InCompleteByCancellation;
            }
            else if (!EvalRestrictor.CanAllowFileImport)
            {
                _updateResult = UpdateResult.InCompleteByEvalLimit;
            }
            else
            {
                _updateResult = UpdateResult.Complete;
            }
            // True is returned even when single items failed; those failures show only in the
            // counters and tracked entries, and EndUpdateProcess later turns Complete into
            // Incomplete if _overallErrors is above zero.
            return true;
        }

        /// <summary>
        /// Sends the object to the handler for its type. RootFolder and Web go to ProcessFolder as
        /// a root folder that must be acted on, ListItem goes to ProcessListItem with
        /// _destinationPath, and None is tracked as an invalid reference. Any other type, such as
        /// Folder or List, is not acted on.
        /// </summary>
        void ProcessRemoteObject(Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType objectType, object remoteObject)
        {            
            ListItem listItemHolder = null;
            try
            {
                if (objectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.RootFolder || 
                    objectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.Web)
                {
                    // For a Web the destination list's root folder is used, not the web object;
                    // for RootFolder the object passed in is used.
                    Folder folderHolder = objectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.Web ?
                        _destinationList.GetRootFolder() : remoteObject as Folder;
                    
                    // The two true arguments mark the folder as the root and require its action to
                    // run, which enables the top-level item pass in ProcessFolder.
                    ProcessFolder(_action, folderHolder, true, true);
                    if (null != folderHolder)
                    {
                        // The folder is disposed after processing, including a RootFolder object
                        // that came in from the caller.
                        folderHolder.Dispose();
                        folderHolder = null;
                    }
                }
                else if (objectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.ListItem)
                {
                    // A failed cast leaves listItemHolder null; ProcessListItem then throws on
                    // item.BaseUrl() and logs the error itself.
                    listItemHolder = remoteObject as ListItem;
                    ProcessListItem(_action, listItemHolder, _destinationPath);

                    // Disposed through IDisposable once processing is done; the caller must not
                    // use the object afterwards.
                    if (null != listItemHolder)
                    {
                        (listItemHolder as IDisposable).Dispose();
                        listItemHolder = null;
                    }
                }
                else if (objectType == Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType.None)
                {
                    // Result code -702 marks a lookup that found no source reference; both the
                    // tracker and the UI are updated for it.
                    _actionResult = -702;
                    _actionRemarks = AppResource.RP_InvalidSourceRef_Error;
                    _actionStatus = AppResource.RS_GeneralError;
                    TrackUpdateProcess();
                    UpdateImportProcessUI();
                }
            }
            catch (Exception ex)
            {
                // Errors are logged and not rethrown, so Update still goes on to set
                // _updateResult.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResource.ClassName, AppResource.M_UD_ProcessRemObj, ex.Message);
            }
        }

        /// <summary>
        /// Makes sure every folder level of the given folder's path exists in _destinationList. The
        /// path is cut into segments by removing the list's BaseUrl from the folder's BaseUrl, and
        /// then built up again from the root folder's relative URL one segment at a time, creating
        /// each missing level. It returns false at the first failure, and through the ref argument
        /// it leaves the caller at the last folder object it reached.
        /// </summary>
        bool CreateUnavailableFolders(ref Folder folder)
        {
            bool retVal = true;
            string strUrl = string.Empty;

            // strBaseUrl is the server-relative root of the list that the path is rebuilt from;
            // strBase is the full base URL that is cut off the folder URL.
            string strBaseUrl = _destinationList.GetRootFolder().RelativeUrl;
            string strBase = _destinationList.BaseUrl();

            string[] arrFolders = null;

            try
            {
                // Resets the shared action fields so the log entries for created folders do not
                // carry values from an earlier action.
                _actionTime = DateTime.Now;
                _actionResult = 0;
                _actionRemarks = string.Empty;
                _actionInfo = string.Empty;
                _actionStatus = string.Empty;

                strUrl = folder.BaseUrl();

                // Backslashes are turned into forward slashes first, so a path using either
                // separator splits on '/' below.
                strUrl = strUrl.Replace(StringHelper.BackSlash, StringHelper.ForwardSlash);

                arrFolders = Regex.Replace(strUrl, Regex.Escape(strBase), "", RegexOptions.IgnoreCase).Trim().Split('/');

                strUrl = strBaseUrl;

                // The loop stops as soon as retVal turns false, so no deeper level is tried once a
                // parent could not be created.
                for (int Index = 0; ((retVal == true) && (Index < arrFolders.Length)); Index++)
                {
                    string strFolder = arrFolders[Index].Trim();

                    // Ignore empty string values.
                    if (!string.IsNullOrEmpty(strFolder))
                    {
                        // Used in log info.
                        _actionReferenceValue = strFolder;
                        // Destination and base URL are recorded as the parent path, before the
                        // current segment is added.
                        _actionDestination = folder.GetWeb().WebUrl() + strUrl;
                        _actionBaseUrl = (folder.GetWeb().WebUrl() + strUrl);

                        strUrl = strUrl + StringHelper.ForwardSlash + strFolder;

                        // The ref argument is replaced at each level. After the loop the caller
                        // holds the deepest folder, or the one whose creation failed.
                        folder = _destinationList.GetFolder(strUrl);

                        // Levels that already exist are only walked through; they are not tracked
                        // or counted.
                        if (!folder.IsFolder())
                        {
                            _actionName = AppResource.E_CreateSubFolder;
                            UpdateImportProcessUI();

                            try
                            {
                                // ResetStatus runs only after AddFolder returns; if AddFolder
                                // throws, it is skipped.
                                retVal = folder.AddFolder(AppResource.S_Empty);
                                folder.ResetStatus();
                            }
                            catch (Exception)
                            {
                                // An exception counts as a failed creation, which ends the loop.
                                retVal = false;
                            }

                            if (retVal)
                            {
                                // Result code 5 marks one created folder; each created level adds
                                // one to both _totalFolders and _foldersCreated and gets its own
                                // tracked entry.
                                _actionResult = 5;
                                _actionStatus = AppResource.RS_SubfoldersCreated;
                                _totalFolders++;
                                _foldersCreated++;
                                _previousBaseUrl = folder.BaseUrl();
                                TrackUpdateProcess();
                                UpdateImportProcessUI();
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Anything outside the per-folder try, such as a null folder, fails the whole
                // walk; strUrl in the log is the path built so far.
                retVal = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResource.ClassName, AppResource.AD_CreateSubFolder_Error, new object[] { ex.Message, strUrl });
            }
            return retVal;
        }

        /// <summary>
        /// Process the folder and its contents.
        /// Deletes folder and/or its content from the destination, if the folder matches the parameter specified in the
        /// reference value.
        /// </summary>        
        /// <remarks>
        /// This method does actual import process.
        /// </remarks>
        /// <param name="folder">ReferenceFolder</param>
        /// <param name="doesRootFolder">Must set true if the folder is considered to be root folder.</param>
        /// <param name="doAction">Specifies whether the folder should be processed.</param>
        void ProcessFolder(ItemActionOptions action, Folder folder, bool doesRootFolder, bool doAction)
        {            
            bool result = true;
            string error = string.Empty;
            string errorStack = string.Empty;

            try
            {
                if (CanProceed && doAction)
                {
                    _actionTime = DateTime.Now;
                    _actionName = AppResource.AN_DeleteFolder;

                    // A null folder throws here and ends in the outer catch, so nothing is tracked
                    // for it.
                    _actionDestination = folder.BaseUrl();

                    _actionResult = 0;
                    _actionRemarks = string.Empty;
                    _actionInfo = string.Empty;
                    _actionStatus = string.Empty;

                    UpdateImportProcessUI();
                    // A folder whose URL equals the list's own URL gets the -5 result below
                    // instead of an action; the content walk after tracking still runs for it.
                    if (_destinationList.BaseUrl() != folder.BaseUrl())
                    {
                        // When PrepareFolder returns false, no outcome is set in this block, so
                        // the folder is tracked with the reset values (result 0) and its contents
                        // are still walked.
                        if (PrepareFolder(folder))
                        {
                            if (folder.IsFolder())
                            {
                                switch (action)
                                {
                                    case ItemActionOptions.Update:
                                    case ItemActionOptions.UpdateOrCreate:
                                    case ItemActionOptions.UpdateAll:
                                        {
                                            _actionName = AppResource.AN_UpdateFolder;
                                            UpdateImportProcessUI();

                                            try
                                            {
                                                // The rename is done only after a successful update,
                                                // and _newName is cleared so it applies to one
                                                // folder only. PersistSystemData runs whether or not
                                                // the update succeeded, unless an exception was
                                                // thrown.
                                                result = folder.Update(ref error);
                                                if (result)
                                                {
                                                    Rename(folder, _newName);
                                                    _newName = String.Empty;
                                                }
                                                PersistSystemData(folder);
                                            }
                                            catch (Exception ex)
                                            {
                                                result = false;
                                                error = ex.Message;
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResource.ClassName, AppResource.AD_UpdateFolder_Error, new object[] { errorStack, error });
                                            }

                                            // When Update succeeded, the folder counts toward
                                            // _totalFolders with result 1.
                                            if (result)
                                            {
                                                _actionResult = 1;
                                                _totalFolders++;
                                                _actionStatus = AppResource.RS_Success;

                                                // Any remark left from earlier steps adds the
                                                // RS_WithErrors suffix to the success status.
                                                if ((_actionResult > 0) && (_actionRemarks.Trim() != String.Empty))
                                                {
                                                    _actionStatus = _actionStatus + AppResource.RS_WithErrors;
                                                }
                                            }
                                            else
                                            {
                                                // Result code -800 marks a failed update; the error
                                                // text is added to any existing remarks instead of
                                                // replacing them.
                                                _actionResult = -800;
                                                _actionStatus = AppResource.RS_Error;
                                                if (!string.IsNullOrEmpty(error))
                                                {
                                                    _actionRemarks = AppendActionString(error, _actionRemarks);
                                                }
                                            }
                                        }
                                        break;
                                    case ItemActionOptions.Delete:
                                    case ItemActionOptions.DeleteAll:
                                        {
                                            _actionName = AppResource.AN_DeleteFolder;
                                            UpdateImportProcessUI();

                                            try
                                            {
                                                // Validate task to delete folder 
                                                if (_taskType == ListManagement.DeleteTaskRunner.TaskType || _deleteOption == FolderDeleteOption.DeleteAll)
                                                {
                                                    result = folder.DeleteFolder();
                                                    if (!result)
                                                    {
                                                        _folderErrors++;
                                                        _actionResult = -800;
                                                        _actionStatus = AppResource.RS_GeneralError;
                                                        _actionRemarks = AppResource.RP_DeleteFolder_Error;
                                                    }
                                                    else
                                                    {
                                                        _totalFolders++;
                                                        _folderDeleted++;
                                                        _actionRemarks = "";
                                                        _actionInfo = "";
                                                        _actionStatus = AppResource.RS_FolderDeleted;
                                                    }
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                // An exception from the delete is treated like a
                                                // failed delete, but with the exception message as
                                                // the remark.
                                                error = ex.Message;
                                                _folderErrors++;
                                                _actionResult = -800;
                                                _actionStatus = AppResource.RS_GeneralError;
                                                _actionRemarks = error;                                                
                                            }
                                        }
                                        break;

                                    case ItemActionOptions.None:
                                        // With no action chosen, the folder is recorded as a
                                        // metadata mismatch (-7) and counted as a folder error.
                                        _actionResult = -7;
                                        _actionStatus = AppResource.RS_MetadataMismatch;
                                        _actionRemarks = AppResource.WP_DestinationMetaDataNotMatched + _actionValue + AppResource.WP_FolderNameColMismatch;
                                        _folderErrors++;
                                        break;
                                }
                            }
                            else
                            {
                                // The folder does not exist in the destination. Every action here
                                // ends with result -7 and one folder error; only status and
                                // remarks depend on the action.
                                if ((action == ItemActionOptions.DeleteAll) || (action == ItemActionOptions.Delete))
                                {                                    
                                    _actionStatus = AppResource.RS_GeneralError;
                                    _actionRemarks = AppResource.RP_DeleteFolder_Error;
                                }
                                else if ((action == ItemActionOptions.UpdateAll) || (action == ItemActionOptions.Update) || (action == ItemActionOptions.UpdateOrCreate))
                                {
                                    _actionStatus = AppResource.RS_SubFolderReplications;
                                    _actionRemarks = AppResource.RP_DeleteFolder_Error;
                                }
                                else if (action == ItemActionOptions.None)
                                {
                                    _actionStatus = AppResource.RS_MetadataMismatch;
                                    _actionRemarks = AppResource.WP_DestinationMetaDataNotMatched + _actionValue + AppResource.WP_FolderNameColMismatch;
                                }
                                _actionResult = -7;
                                _folderErrors++;
                            }
                        }
                    }
                    else
                    {
                        // Result -5 marks the case where the target is the list itself rather than
                        // a folder in it.
                        _actionResult = -5;
                        _actionStatus = AppResource.RS_MetadataMismatch;
                        _actionStatus = AppResource.WP_DestinationAssociated;
                        _folderErrors++;
                    }

                    // These calls run for every folder that reached this point, whichever branch
                    // above set the outcome.
                    TrackUpdateProcess();
                    UpdateImportProcessUI();

                    // For deletes, contents are walked only when the folder itself is not being
                    // removed under DeleteAll. The three item-level options each enumerate the
                    // folder's items.
                    if (action == ItemActionOptions.DeleteAll || action == ItemActionOptions.Delete)
                    {
                        if (_deleteOption != FolderDeleteOption.DeleteAll)
                        {
                            if (_deleteOption == FolderDeleteOption.DeleteFolderItems
                                || _deleteOption == FolderDeleteOption.DeleteItemButKeepFoldersIntact || _deleteOption == FolderDeleteOption.DeleteTopLevelItemsOnly)
                            {
                                EnumerateItems(folder, string.Empty, true);
                            }
                            else if (_deleteOption == FolderDeleteOption.DeleteFolderItems)
                            {
                                EnumerateFolders(folder, true);
                            }
                        }
                    }
                    else if (action == ItemActionOptions.UpdateAll || action == ItemActionOptions.Update || action == ItemActionOptions.UpdateOrCreate )
                    {
                        // With both top-level options set, only the folder's own items are
                        // handled. Otherwise subfolders are enumerated (the flag follows
                        // ProcessAllFolders) before the items.
                        if (_taskSettings.FolderOptions.ProcessTopLevelFolderOnly && _taskSettings.FolderOptions.ProcessTopLevelOnly)
                        {
                            EnumerateItems(folder, string.Empty, true);
                        }
                        else
                        {
                            if (_taskSettings.FolderOptions.ProcessAllFolders)
                            {
                                EnumerateFolders(folder, true);
                            }
                            else
                            {
                                EnumerateFolders(folder, false);
                            }
                            // To also process the files present in the first level 
                            // destination folders.
                            if (doesRootFolder && _taskSettings.FolderOptions.ProcessTopLevelOnly)
                            {
                                EnumerateItems(folder, string.Empty, true);
                            }
                            else if (_taskSettings.FolderOptions.ProcessFolderItems)
                            {
                                EnumerateItems(folder, string.Empty, true);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged and not rethrown, so one failing folder does not stop the
                // caller.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResource.ClassName, AppResource.AD_ReplicateFolder_Error, ex.Message);
            }
        }

        /// <summary>
        /// Process the folder item.
        /// Deletes the item from the destination library, if destination already contains
        /// the file which matches the parameter specified in the reference value.
        /// </summary>        
        /// <remarks>
        /// This method does actual import process.
        /// </remarks>
        /// <param name="item">Folder Item</param>
        void ProcessListItem(ItemActionOptions action, ListItem item,  string absolutePath)
        {
            bool result = true;
            string retError = string.Empty;

            try
            {
                if (CanProceed)
                {
                    _actionTime = DateTime.Now;
                    _actionName = AppResource.AN_DeleteFile;
                    // A null item throws here and ends in the outer catch with only a log line.
                    _actionDestination = item.BaseUrl();

                    _actionResult = 0;
                    _actionRemarks = string.Empty;
                    _actionInfo = string.Empty;
                    _actionStatus = string.Empty;

                    UpdateImportProcessUI();

                    if (PrepareListItem(item, absolutePath))
                    {
                        if (item.IsItem())
                        {
                            if (action == ItemActionOptions.DeleteAttachments)
                            {
                                _actionName = AppResource.AN_DeleteAttachment;
                                UpdateImportProcessUI();

                                StringBuilder sbErrors = new StringBuilder();
                                try
                                {
                                    // Attachment names are separated by ';' and trimmed. For
                                    // example "a.pdf; b.docx" gives "a.pdf" and "b.docx", while an
                                    // empty entry from a trailing ';' is skipped. An entry is
                                    // acted on only when it is non-empty and IsRomWSAccessible is
                                    // true.
                                    if (!string.IsNullOrEmpty(_attachmentValue))
                                    {
                                        string[] strAttachments = _attachmentValue.Split(';');

                                        foreach (string strAttachmentName in strAttachments)
                                        {
                                            try
                                            {
                                                if (!string.IsNullOrEmpty(strAttachmentName) && IsRomWSAccessible)
                                                {
                                                    string error = _x64updater.RemoveAttachment(item, strAttachmentName.Trim());

                                                    // A non-empty string from RemoveAttachment means
                                                    // that attachment failed; the message is gathered so
                                                    // the other names are still tried.
                                                    if (!string.IsNullOrEmpty(error))
                                                    {
                                                        sbErrors.AppendLine(AppResource.AN_AttachmentName + strAttachmentName + AppResource.WP_AttachmentReplication_Failed + error + AppResource.BreakLine);
                                                    }
                                                }
                                            }
                                            catch (Exception innerEx)
                                            {
                                                // An exception for one attachment is logged and does
                                                // not go into sbErrors, so by itself it does not
                                                // change the result.
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResource.ClassName, AppResource.AD_DeleteFileAttachmentsAction_Error, new object[] { AppResource.AN_ExportingSingleAttachment, innerEx.Message, _attachmentValue });
                                            }
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    sbErrors.AppendLine(ex.Message + AppResource.AN_CouldNotFindIdentifyAttachments);
                                }

                                // Update status and result.
                                if (sbErrors.Length > 0)
                                {
                                    // Any gathered error gives -50 with the text added to the
                                    // remarks; no errors give result 4.
                                    _actionResult = -50;
                                    _actionStatus = AppResource.RS_DeletionOfAttachments;
                                    _actionRemarks = AppendActionString(_actionRemarks, AppResource.AN_Trace + sbErrors.ToString());
                                }
                                else
                                {
                                    _actionResult = 4;
                                    _actionStatus = AppResource.RS_FilesDeleted;
                                }
                            }
                            else if (action == ItemActionOptions.Delete || action == ItemActionOptions.DeleteAll)
                            {
                                _actionName = AppResource.AN_DeleteFile;
                                UpdateImportProcessUI();

                                try
                                {
                                    // A false result or an exception both count as a failed
                                    // delete; only an exception supplies the remark text.
                                    result = item.DeleteListItem();
                                }
                                catch (Exception ex)
                                {
                                    retError = ex.Message;                                    
                                    result = false;
                                }

                                if (!result)
                                {
                                    _fileErrors++;
                                    _actionResult = -800;
                                    _actionStatus = AppResource.RS_GeneralError;
                                    _actionRemarks = retError;
                                }
                                else
                                {
                                    // A successful delete adds one to both _itemsDeleted and
                                    // _totalFiles, records result 3, and clears remarks and info.
                                    _itemsDeleted++;
                                    _totalFiles++;
                                    _actionRemarks = "";
                                    _actionInfo = "";
                                    _actionResult = 3;
                                    _actionStatus = AppResource.RS_FileDeleted;

                                }
                            }
                            
                            else if ((action == ItemActionOptions.OverwriteItem) || ( action == ItemActionOptions.OverwriteVersion) ||
                                (action == ItemActionOptions.Update) || (action == ItemActionOptions.UpdateAll) || 
                                (action == ItemActionOptions.UpdateOrCreate) )
                            {
                                _actionName = AppResource.AN_OverwriteFile;
                                UpdateImportProcessUI();

                                // OverwriteItem first deletes the existing item and then writes
                                // the metadata through the same item object; a failed delete skips
                                // the write and leads to -200.
                                if (action == ItemActionOptions.OverwriteItem)
                                {
                                    try
                                    {
                                        result = item.DeleteListItem();
                                    }
                                    catch (Exception innerEx)
                                    {
                                        retError = innerEx.Message;
                                        result = false;
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResource.ClassName, AppResource.AD_OverwriteFileDeleteAction_Error, innerEx.Message);
                                    }
                                }

                                // result is still true from its start value for actions other than
                                // OverwriteItem, so they go straight to the metadata write.
                                if (result)
                                {
                                    try
                                    {
                                        result = UpdateMetadataValues(item, ref retError);

                                    }
                                    catch (Exception ex)
                                    {
                                        result = false;
                                        retError = ex.Message;
                                    }

                                    // On failure the status is chosen by the action, and any error
                                    // text is added to the existing remarks.
                                    if (!result)
                                    {                                        
                                        _actionResult = -800;
                                        
                                        if ((action == ItemActionOptions.CreateNew) || (action == ItemActionOptions.UpdateOrCreate))
                                        {
                                            _actionStatus = AppResource.RS_ItemReplicationError;
                                        }
                                        else if ((action == ItemActionOptions.Update) || (action == ItemActionOptions.UpdateAll))
                                        {
                                            _actionStatus = AppResource.RS_ItemUpdateError;
                                        }
                                        else if ((action == ItemActionOptions.OverwriteItem) || (action == ItemActionOptions.OverwriteVersion))
                                        {
                                            _actionStatus = AppResource.RS_FileOverwriteError;
                                        }

                                        if (retError != string.Empty)
                                        {
                                            _actionRemarks = AppendActionString(_actionRemarks, retError);
                                        }
                                        _fileErrors++;
                                    }
                                    else
                                    {
                                        // On success the result code depends on the action: 1 for
                                        // UpdateOrCreate, 2 for Update or UpdateAll, and 3 for the
                                        // two overwrite actions.
                                        if ((action == ItemActionOptions.CreateNew) || (action == ItemActionOptions.UpdateOrCreate))
                                        {
                                            _actionStatus = AppResource.RS_ItemCreated;
                                            _actionResult = 1;
                                            _itemsCreated++;
                                        }
                                        else if ((action == ItemActionOptions.Update) || (action == ItemActionOptions.UpdateAll))
                                        {
                                            _itemsCreated++;
                                            _actionStatus = AppResource.RS_ItemUpdated;
                                            _actionResult = 2;
                                        }
                                        else if ((action == ItemActionOptions.OverwriteItem) || (action == ItemActionOptions.OverwriteVersion))
                                        {
                                            _actionStatus = AppResource.RS_FileOverwritten;
                                            _filesOverwritten++;
                                            _actionResult = 3;
                                        }

                                        // Upload attachment to destination list item
                                        if (_taskSettings.Metadata.AttachmentOption && _taskType == ListManagement.ExportTaskRunner.TaskType)
                                        {
                                            if ((null != _destinationList) && (_destinationList.IsAttachmentEnabled()))
                                            {
                                                UploadAttachment(item);
                                            }
                                            else
                                            {
                                                _actionRemarks = AppendActionString(_actionRemarks, AppResource.AD_AttachmentNotAllowd);
                                            }
                                        }

                                        if ((_actionResult > 0) && (_actionRemarks.Trim() != string.Empty))
                                        {
                                            _actionStatus = _actionStatus + AppResource.RS_WithErrors;
                                        }
                                        item.ResetStatus();
                                        // As in case of overwrite item operation, version is not 
                                        // copied correctly which is be fixed by this line.
                                        _actionDestinationFileVersion = item.VersionNo().ToString();
                                        _totalFiles++;
                                    }
                                }
                                else
                                {                                    
                                    // Reached only when the delete for OverwriteItem failed;
                                    // retError holds the exception message, or is empty if
                                    // DeleteListItem returned false.
                                    _actionResult = -200;
                                    _actionStatus = AppResource.RS_FileOverwriteError;
                                    _actionRemarks = retError;
                                }
                            }
                            else
                            {
                                // Any other action on an existing item, for example None or
                                // CreateNew, is recorded as a metadata mismatch (-7).
                                _fileErrors++;
                                _actionResult = -7;
                                _actionStatus = AppResource.RS_NoMetadataMatch;
                                _actionRemarks = AppResource.WP_DestinationMetaDataNotMatched + _actionValue + AppResource.WP_ItemNameColMismatch;
                            }
                        }
                        else
                        {
                            // There is no existing item to delete or to remove attachments from,
                            // so these actions fail with -10.
                            if (action == ItemActionOptions.DeleteAttachments || action == ItemActionOptions.Delete
                                || action == ItemActionOptions.DeleteAll)
                            {
                                _fileErrors++;
                                _actionResult = -10;
                                _actionStatus = AppResource.RS_NoMetadataMatch;
                                _actionRemarks = AppResource.RP_InvalidItemRef_Error;
                            }
                            else if (action == ItemActionOptions.OverwriteItem || action == ItemActionOptions.OverwriteVersion ||
                                action == ItemActionOptions.Update || action == ItemActionOptions.UpdateAll ||
                                action == ItemActionOptions.CreateNew || action == ItemActionOptions.UpdateOrCreate)
                            {
                                // The try covers both the metadata write and the attachment
                                // upload, so an exception in either marks the whole item as
                                // failed.
                                try
                                {
                                    _actionName = AppResource.AN_UpdateMetadata;
                                    UpdateImportProcessUI();

                                    result = UpdateMetadataValues(item, ref retError);

                                    // Upload attachment to destination list item
                                    if (_taskSettings.Metadata.AttachmentOption && _taskType == ListManagement.ExportTaskRunner.TaskType)
                                    {
                                        if ((null != _destinationList) && (_destinationList.IsAttachmentEnabled()))
                                        {
                                            UploadAttachment(item);
                                        }
                                        else
                                        {
                                            _actionRemarks = AppendActionString(_actionRemarks, AppResource.AD_AttachmentNotAllowd);
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    result = false;
                                    retError = ex.Message;
                                }

                                if (!result)
                                {                                    
                                    _actionResult = -800;

                                    // Only CreateNew and UpdateOrCreate get a failure status; for
                                    // the other actions _actionStatus stays empty from the reset
                                    // at the start.
                                    if ((action == ItemActionOptions.CreateNew) || (action == ItemActionOptions.UpdateOrCreate))
                                    {
                                        _actionStatus = AppResource.RS_ItemReplicationError;
                                    }

                                    if (retError != string.Empty)
                                    {
                                        _actionRemarks = AppendActionString(_actionRemarks, retError);
                                    }

                                    _fileErrors++;
                                }
                                else
                                {
                                    // On this path every success is recorded as a created item
                                    // with result 1, whichever action asked for it.
                                    _actionStatus = AppResource.RS_ItemCreated;
                                    _actionResult = 1;
                                    _itemsCreated++;
                                    _totalFiles++;

                                    if ((_actionResult > 0) && (_actionRemarks.Trim() != string.Empty))
                                    {
                                        _actionStatus = _actionStatus + AppResource.RS_WithErrors;
                                    }
                                    // The version is read after ResetStatus, as in the
                                    // existing-item branch above.
                                    item.ResetStatus();
                                    _actionDestinationFileVersion = item.VersionNo().ToString();
                                }
                            }
                            else if (action == ItemActionOptions.None)
                            {
                                _fileErrors++;
                                _actionResult = -7;
                                _actionStatus = AppResource.RS_NoMetadataMatch;
                                _actionRemarks = AppResource.WP_DestinationMetaDataNotMatched + _actionValue + AppResource.WP_ItemNameColMismatch;
                            }
                        }                       
                        // One tracker and UI update per item that PrepareListItem accepted, after
                        // the branches above set the outcome.
                        TrackUpdateProcess();
                        UpdateImportProcessUI();
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged and not rethrown, so the caller goes on with the next item.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResource.ClassName, AppResource.AD_ReplicateFile_Error, ex.Message);
            }
        }

        /// <summary>
        /// Ends the run in a fixed order. The list settings and choice fields are written while
        /// _destinationList and _listCache are still open, and then both are disposed and set to
        /// null, so a second call skips these steps. UpdateChoicesFields needs _listCache, so it
        /// must run before the cache is disposed below.
        /// </summary>
        internal override void EndUpdateProcess()
        {
            if (null != _destinationList)
            {
                UpdateExportLibrarySettings(_destinationList);
                UpdateChoicesFields(_listCache, _destinationCredentials);
                SerializeLibrarySettings();
                (_destinationList as IDisposable).Dispose();
                _destinationList = null;
            }

            if (null != _listCache)
            {
                _listCache.Dispose();
                _listCache = null;
            }

            // Only closing the lookup connection is guarded; exceptions from the settings steps
            // above reach the caller.
            try
            {
                // The lookup connection is closed only for export tasks that use the batch file as
                // the lookup file.
                if (_taskType == ListManagement.ExportTaskRunner.TaskType &&
                    _taskSettings.IsBatchFileUsedAsLookupFile == true)
                {
                    _taskSettings.Lookup.CloseConnection();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResource.ClassName, AppResource.AD_End_Processing_Error, ex.Message);
            }

            // A Complete result with any overall errors becomes Incomplete; the other results,
            // such as cancellation or the evaluation limit, stay as they are.
            if ((_updateResult == UpdateResult.Complete) && (_overallErrors > 0))
            {
                _updateResult = UpdateResult.Incomplete;
            }
        }
    }
}
