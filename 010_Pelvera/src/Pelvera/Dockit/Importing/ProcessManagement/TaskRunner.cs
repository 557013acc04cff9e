/*
 * Two nested handlers of TaskRunner consume list items streamed back by a SharePoint remoting
 * collect: FileRequestHandler acts on non-folder items and FolderRequestHandler on folders. Each
 * is built with a destination folder, a process index, metadata values and a folder option, and
 * exposes the URL, list GUID, relative path and field query for the request. OnPrepareCollect
 * resets the item counter, and OnCollect handles each result. It rebuilds the object from the
 * runner's list and passes it to UpdateRemoteObject. On failure it writes a negative result code,
 * status and remarks into the runner's shared action fields and calls TrackImportProcess.
 */
using System;
using System.Collections.Generic;
using Pelvera.DMS;
using Pelvera.DMS.IO;
using Pelvera.DMS.Runner;
using Pelvera.DMS.Security;
using Pelvera.Windows.Application.Logging;
using Pelvera.Dockit.Importing.Model;
using Pelvera.Dockit.Common;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        private partial class FileRequestHandler : ISharePointObjectCollectFolderHandler, ISharePointObjectCollectHandler, ISharePointObjectCollectFilterHandler, ISharePointObjectCollectReportHandler, ISharePointObjectCollectQueryHandler
        {
            /// <summary>
            /// Captures the destination's web URL, relative path and list GUID up front; the web
            /// used for the version check comes from the runner's _list, not from sharePointFolder.
            /// </summary>
            internal FileRequestHandler(TaskRunner taskRunner, ISharePointDestinationFolder sharePointFolder, double processIndex, Dictionary<string, object> metadataValues, FolderOption folderOption)
            {
                _runnerCore = taskRunner;
                _romDestinationFolder = sharePointFolder;
                _folderOption = folderOption;
                _url = sharePointFolder.Web().Url();
                _destinationRelativeUrl = sharePointFolder.RelativeFolderPath();
                _listGuid = sharePointFolder.List().ListGuid();
                _processIndex = processIndex;
                _progressIndex = _runnerCore.ProcessIndex;                

                _romDestinationWeb = _runnerCore._list.Web();
                _romSourceList = _runnerCore._list;
                _metadataValues = metadataValues;

                _romQuery = new SharePointDestinationQuery();
                // Hosts of the 2003 version family get only name and id fields selected; other
                // versions get the read-only field set.
                if (_romDestinationWeb.Host().Version() == SPVersionFamily.SPVersion2003)
                    _romQuery.SelectFields(ImportStrings.NameIdOnlyFields());
                else
                    _romQuery.SelectFields(ImportStrings.AllReadonlyFields());
            }

            /// <summary>
            /// Only drops references to the web, list and query; nothing is disposed here.
            /// </summary>
            ~FileRequestHandler()
            {
                _romDestinationWeb = null;
                _romSourceList = null;
                _romQuery = null;
            }

            /// <summary>
            /// False lets the collect return files as well as folders; OnCollect skips the folders
            /// itself.
            /// </summary>
            public bool CollectFolderOnly
            {
                get { return false; }
            }

            public void OnPrepareCollect()
            {
                // Resetting to zero makes the next OnCollect set up the runner's progress range
                // again.
                _itemIndex = 0;              
            }

            public string RelativeUrl
            {
                get { return _destinationRelativeUrl; }
            }

            public Guid ViewGuid
            {
                // Empty GUID, so no list view is named; the field selection comes from ViewQuery.
                get { return Guid.Empty; }
            }

            public SharePointDestinationQuery ViewQuery
            {
                get { return _romQuery; }
            }

            public Guid ListGuid
            {
                get { return _listGuid; }
            }

            public string Url
            {
                get { return _url; }
            }

            public void OnEndCollect()
            {

            }

            public void OnPrepareCollect(int result)
            {
                
            }

            public void OnCollect(ServerResult serverResult)
            {
                ListItemCollectServerResult itemResult = (ListItemCollectServerResult)serverResult;
                bool success = true;
                SPSOmObject sharePointObject = null;

                try
                {
                    success = true;
                    // Runs only for the first result after OnPrepareCollect: sets the runner's
                    // progress to 0 and its maximum from the server result.
                    if (_itemIndex == 0)
                    {
                        _runnerCore.ProcessIndex = 0;
                        _runnerCore.ProcessIndexMax = serverResult.GetProcessIndexMax();

                        // Post-increment stores 0 into ProcessIndex and leaves _itemIndex at 1, so
                        // later results in the same collect skip this block.
                        _runnerCore.ProcessIndex = _itemIndex++;
                    }

                    // Once the runner cannot proceed, each remaining result returns here without
                    // work; unlike the folder handler, the request is not cancelled.
                    if (_runnerCore.CanProceed == false)
                        return;

                    try
                    {
                        // Folders are ignored here; only file items are rebuilt and updated.
                        if (!itemResult.IsFolder())
                        {
                            sharePointObject = _romSourceList.GetSharePointFile(itemResult.GetPrimaryValueAt(),
                                itemResult.GetConstructValuesAt(), true);
                            if (sharePointObject.IsObjectCreated())
                            {
                                // The bool result is not checked, so files do not advance
                                // ProcessIndex or refresh the UI as the folder handler does.
                                _runnerCore.UpdateRemoteObject(sharePointObject, (int)_processIndex, _metadataValues, "", _folderOption);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        success = false;
                        // The negated enum value is recorded, so failures appear as negative
                        // results in the runner's shared action fields.
                        _runnerCore._actionResult = (-(int)UploadResultType.RemotingException);
                        _runnerCore._actionStatus = ImportStrings.DxRemotingException();
                        _runnerCore._actionRemarks = ex.Message;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportStrings.TaskRunner(), ImportStrings.ReceiverWorkFlowRemotingException(), ex.Message);
                    }
                    finally
                    {
                        // Disposal happens whether or not the update threw, and before
                        // TrackImportProcess runs.
                        if (sharePointObject != null)
                        {
                            sharePointObject.Dispose();
                            sharePointObject = null;
                        }
                        // TrackImportProcess is called only on failure, after the catch has filled
                        // in the action fields.
                        if (success == false)
                            _runnerCore.TrackImportProcess();
                    }
                }
                catch (Exception exception)
                {
                    // Logs failures from the progress setup or from TrackImportProcess without
                    // changing the action fields.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportStrings.TaskRunner(), ImportStrings.FileCollectFailed(), exception.Message);
                }
            }

            public int ItemCount
            {
                get { return _itemCount; }
            }

            public void OnEndCollect(ListItemCollectState state)
            {
                
            }

            public RequestResultType CollectResultType
            {
                get { return RequestResultType.Partial;}
            }

            public void OnIgnore(ServerResult result)
            {
               
            }

            public void OnNotify(Pelvera.SharePoint.Remoting.RequestManagement.NotificationEventType notificationEventType)
            {
               
            }
        }

        private partial class FolderRequestHandler : ISharePointObjectCollectFolderHandler, ISharePointObjectCollectHandler, ISharePointObjectCollectFilterHandler, ISharePointObjectCollectReportHandler, ISharePointObjectCollectQueryHandler
        {
            /// <summary>
            /// Same setup as FileRequestHandler, except the process index is an int and non-2003
            /// hosts get all fields rather than only read-only ones.
            /// </summary>
            internal FolderRequestHandler(TaskRunner taskRunner, ISharePointDestinationFolder destinationFolder, int processIndex, Dictionary<string, object> metadataValues, FolderOption folderOption)
            {
                _runnerCore = taskRunner;
                _destinationFolder = destinationFolder;
                _folderOption = folderOption;

                _url = destinationFolder.Web().Url();
                _destinationRelativeUrl = destinationFolder.RelativeFolderPath();
                _listGuid = destinationFolder.List().ListGuid();
                _processIndex = processIndex;
                _progressIndex = _runnerCore.ProcessIndex;
               

                _romDestinationWeb = _runnerCore._list.Web();
                _romSourceList = _runnerCore._list;
                _metadataValues = metadataValues;


                _romQuery = new SharePointDestinationQuery();
                if (_romDestinationWeb.Host().Version() == SPVersionFamily.SPVersion2003)
                    _romQuery.SelectFields(ImportStrings.NameIdOnlyFields());
                else
                    _romQuery.SelectFields(ImportStrings.AllFields());
            }

            /// <summary>
            /// Also clears the runner reference, which the file handler's finalizer leaves in
            /// place.
            /// </summary>
            ~FolderRequestHandler()
            {
                _destinationFolder = null;
                _romDestinationWeb = null;
                _romSourceList = null;
                _romQuery = null;
                _runnerCore = null;
            }

            public bool CollectFolderOnly
            {
                // True asks the collect for folders only; OnCollect still drops any non-folder
                // result.
                get { return true; }
            }

            public void OnPrepareCollect()
            {
                _itemIndex = 0;
            }

            public string RelativeUrl
            {
                get { return _destinationRelativeUrl; }
            }

            public Guid ViewGuid
            {
                get { return Guid.Empty; }
            }

            public SharePointDestinationQuery ViewQuery
            {
                get { return _romQuery; }
            }

            public Guid ListGuid
            {
                get { return _listGuid; }
            }

            public string Url
            {
                get { return _url; }
            }

            public void OnPrepareCollect(int result)
            {

            }

            public void OnEndCollect()
            {

            }

            public int ItemCount
            {
                get { return _itemCount; }
            }

            public void OnCollect(ServerResult serverResult)
            {
                bool success = true;
                ListItemCollectServerResult itemResult = (ListItemCollectServerResult)serverResult;
                
                // Non-folder results return before the try, so they neither touch progress nor
                // reach the failure handling.
                if (!itemResult.IsFolder())
                    return;

                try
                {
                    success = true;
                    if (_itemIndex == 0)
                    {
                        _runnerCore.ProcessIndex = 0;
                        _runnerCore.ProcessIndexMax = serverResult.GetProcessIndexMax();

                        _runnerCore.ProcessIndex = _itemIndex++;
                    }

                    // When the runner cannot proceed, this handler cancels the whole CollectItems
                    // request on the destination web rather than just skipping the item.
                    if (_runnerCore.CanProceed == false)
                    {
                        _romDestinationWeb.RequestManager.Cancel(RequestType.CollectItems);
                        return;
                    }

                    ISharePointDestinationFolder sharePointObject = null;
                    try
                    {
                        // Always true here because of the earlier check.
                        if (itemResult.IsFolder())
                        {
                            sharePointObject = _romSourceList.GetSharePointFolder(itemResult.GetPrimaryValueAt(), 
                                itemResult.GetConstructValuesAt(),true);
                            if (sharePointObject.IsObjectCreated())
                            {
                                // A false result advances the runner's progress by one and
                                // refreshes the UI in the Updating state; a true result leaves
                                // progress unchanged.
                                if (!_runnerCore.UpdateRemoteObject(sharePointObject, (int)_processIndex, _metadataValues, "", _folderOption))
                                {
                                    _runnerCore.ProcessIndex += 1.0;
                                    _runnerCore.UpdateRunnerUI(_runnerCore._actionName, (int)_processIndex, UIUpdateState.Updating);
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        success = false;
                        // Any exception while getting or updating the folder is recorded as a
                        // folder-creation failure, with the exception message as remarks.
                        _runnerCore._actionResult = (-(int)UploadResultType.FolderCreationFailed);
                        _runnerCore._actionStatus = ImportStrings.DxCouldNotCreateFolder();
                        _runnerCore._actionRemarks = ex.Message;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportStrings.TaskRunner(), ImportStrings.SenderWorkFlowRemotingException(), ex.Message);
                    }
                    finally
                    {
                        // Same order as the file handler: dispose first, then track the import
                        // only when the update failed.
                        if (sharePointObject != null)
                        {
                            sharePointObject.Dispose();
                            sharePointObject = null;
                        }
                        if (success == false)
                            _runnerCore.TrackImportProcess();
                    }
                }
                catch (Exception exception)
                {
                    // Logged under the generic exception and failure strings, not the TaskRunner
                    // strings the file handler uses.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportStrings.Exception(), ImportStrings.Failed(), exception.Message);
                }
            }

            public void OnEndCollect(ListItemCollectState state)
            {

            }

            public RequestResultType CollectResultType
            {
                get { return RequestResultType.Partial; }
            }

            public void OnIgnore(ServerResult result)
            {

            }

            public void OnNotify(Pelvera.SharePoint.Remoting.RequestManagement.NotificationEventType notificationEventType)
            {
                
            }
        }
    }
}
