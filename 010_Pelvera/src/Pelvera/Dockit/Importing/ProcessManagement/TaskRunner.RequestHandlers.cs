/*
 * Two nested handlers feed collected SharePoint list items back into the owning TaskRunner: one
 * updates files, the other updates folders. Each is built from a destination folder, whose web
 * URL, server-relative URL and list id it exposes with a view query chosen by server version
 * family, while each returned item is fetched again through the runner's own list. A collection
 * cycle starts with OnPrepareCollect resetting the item counter; OnCollect then runs once per
 * result, sets up the runner's progress range on the first item, stops when the runner can no
 * longer proceed, and passes each existing file or folder to UpdateRemoteObject with the metadata
 * values and folder option. Failures are written into the runner's action result, status and
 * remarks, logged, and followed by TrackImportProcess, and the fetched object is disposed whether
 * or not the update succeeded.
 */
using Microsoft.SharePoint.Client;
using System;
using System.Collections.Generic;
using RemoteObject = Pelvera.SharePoint.Lists.RemoteItem;

using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.ServerOperations;
using Pelvera.Windows.FileSystem;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application;
using Pelvera.Windows.Extensions;
using Iso = Pelvera.Dockit.LibraryObjectLibrary.Isos;
using ModelObject = Pelvera.Dockit.ModelLibrary.ModelObject;
using Pelvera.SharePoint.Wrappers;
using Pelvera.Dockit.ModelLibrary;
using System.Web.UI;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        /// <summary>
        /// Handles file items; CollectFolderOnly is false and OnCollect skips folder results, so
        /// only non-folder items reach UpdateRemoteObject.
        /// </summary>
        private class FileRequestHandler : IRequestHandler, IListRequestHandler, IListItemCollector, ICollectStateHandler, INotificationHandler
        {
            private TaskRunner _runnerCore;
            private RemoteFolder _romDestinationFolder;
            private TaskRunner.FolderOption _folderOption;
            private string _url;
            private string _destinationRelativeUrl;
            private Guid _listGuid;
            /// <summary>
            /// Kept as a double but truncated to int when passed to UpdateRemoteObject, so a value
            /// of 3.7 is sent as 3.
            /// </summary>
            private double _processIndex;
            private double _progressIndex;
            private RemoteWeb _romDestinationWeb;
            private RemoteList _romSourceList;
            private Dictionary<string, object> _metadataValues;
            private RemoteQuery _romQuery;
            private int _itemIndex;
            private int _itemCount;

            /// <summary>
            /// Destination values (web URL, folder URL, list id) describe where the collection
            /// runs, while the source list and its web come from the runner's _list and are used to
            /// fetch each item.
            /// </summary>
            internal FileRequestHandler(TaskRunner runner, RemoteFolder destinationFolder, double processIndex, Dictionary<string, object> metadataValues, TaskRunner.FolderOption folderOption)
            {
                _runnerCore = runner;
                _romDestinationFolder = destinationFolder;
                _folderOption = folderOption;
                _url = destinationFolder.Web.Url;
                _destinationRelativeUrl = destinationFolder.ServerRelativeUrl;
                _listGuid = destinationFolder.List.Id;
                _processIndex = processIndex;
                _progressIndex = _runnerCore.ProcessIndex;
                _romDestinationWeb = _runnerCore._list.Web;
                _romSourceList = _runnerCore._list;
                _metadataValues = metadataValues;
                _romQuery = new RemoteQuery();
                // SharePoint 2007 servers get the legacy view XML and the constructor returns
                // early; every other version family gets the file view query.
                if (_romDestinationWeb.ServerInfo.VersionFamily == SPVersionFamily.SharePoint2007)
                {
                    _romQuery.SetViewXml(ImportStrings.LegacyViewQuery);
                    return;
                }
                _romQuery.SetViewXml(ImportStrings.FileViewQuery);
            }

            ~FileRequestHandler()
            {
                _romDestinationWeb = null;
                _romSourceList = null;
                _romQuery = null;
            }

            public bool CollectFolderOnly => false;

            /// <summary>
            /// Resetting the counter to zero makes the next OnCollect call treat its item as the
            /// first one and set up the runner's progress range again.
            /// </summary>
            public void OnPrepareCollect()
            {
                _itemIndex = 0;
            }

            public string RelativeUrl => _destinationRelativeUrl;

            /// <summary>
            /// The empty Guid is returned, so the view information this handler carries is
            /// ViewQuery.
            /// </summary>
            public Guid ViewGuid => Guid.Empty;

            public RemoteQuery ViewQuery => _romQuery;

            public Guid ListGuid => _listGuid;

            public string Url => _url;

            public void OnEndCollect()
            {
            }

            public void OnPrepareCollect(int result)
            {
            }

            /// <summary>
            /// Called for each collected result; the result is cast to ListItemResult, so a result
            /// of any other type throws before the try block and is not logged here.
            /// </summary>
            public void OnCollect(RequestResult serverResult)
            {
                ListItemResult listItem = (ListItemResult)serverResult;
                bool succeeded = true;
                RemoteFile remoteFile = null;
                try
                {
                    succeeded = true;
                    // Runs only for the first item of a cycle: for a TotalCount of 25,
                    // ProcessIndex becomes 0, ProcessIndexMax becomes 25, ProcessIndex is set to 0
                    // again and _itemIndex moves to 1, so later items skip this block until
                    // OnPrepareCollect resets it.
                    if (_itemIndex == 0)
                    {
                        _runnerCore.ProcessIndex = 0d;
                        _runnerCore.ProcessIndexMax = listItem.TotalCount;
                        _runnerCore.ProcessIndex = _itemIndex++;
                    }
                    // When the runner cannot proceed, the item is skipped before any file is
                    // fetched, so there is nothing to dispose and no failure is tracked.
                    if (!_runnerCore.CanProceed)
                    {
                        return;
                    }
                    try
                    {
                        try
                        {
                            if (!listItem.IsFolder)
                            {
                                // The file is looked up in the runner's own list by its FileRef
                                // and item id; an item whose file does not exist is left unchanged
                                // and counts as success.
                                remoteFile = _romSourceList.GetFile(listItem.FileRef, listItem.ItemId, true);
                                if (remoteFile.Exists)
                                {
                                    _runnerCore.UpdateRemoteObject(remoteFile, (int)_processIndex, _metadataValues, "", _folderOption);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // The result code -11 marks a file update failure; status and remarks
                            // hold the failed status text and the exception message for the runner
                            // to report.
                            succeeded = false;
                            _runnerCore._actionResult = -11;
                            _runnerCore._actionStatus = ImportStrings.FileUpdateFailedStatus;
                            _runnerCore._actionRemarks = ex.Message;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportStrings.LogSource, ImportStrings.FileUpdateError, ex.Message);
                        }
                    }
                    finally
                    {
                        // Disposal sits in finally so the fetched file is released both after a
                        // successful update and after an exception.
                        if (remoteFile != null)
                        {
                            ((IDisposable)remoteFile).Dispose();
                            remoteFile = null;
                        }
                        // TrackImportProcess is called only after a failed update, once the
                        // failure details are already stored on the runner.
                        if (!succeeded)
                        {
                            _runnerCore.TrackImportProcess();
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Catches anything thrown outside the update itself, such as while setting the
                    // progress range, so one bad item does not end the collection.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportStrings.LogSource, ImportStrings.FileCollectError, ex.Message);
                }
            }

            public int ItemCount => _itemCount;

            public void OnEndCollect(ListItemCollectState state)
            {
            }

            public RequestResultType CollectResultType => RequestResultType.ListItems;

            public void OnIgnore(RequestResult result)
            {
            }

            public void OnNotify(NotificationEventType notificationEventType)
            {
            }
        }

        /// <summary>
        /// Handles folder items; CollectFolderOnly is true and non-folder results are ignored, and
        /// unlike the file handler it cancels the whole collection when the runner cannot proceed.
        /// </summary>
        private class FolderRequestHandler : IRequestHandler, IListRequestHandler, IListItemCollector, ICollectStateHandler, INotificationHandler
        {
            private TaskRunner _runnerCore;
            private RemoteFolder _destinationFolder;
            private TaskRunner.FolderOption _folderOption;
            private string _url;
            private string _destinationRelativeUrl;
            private Guid _listGuid;
            /// <summary>
            /// Stored as an int here, so it goes to UpdateRemoteObject and UpdateRunnerUI without a
            /// cast.
            /// </summary>
            private int _processIndex;
            private double _progressIndex;
            private RemoteWeb _romDestinationWeb;
            private RemoteList _romSourceList;
            private Dictionary<string, object> _metadataValues;
            private RemoteQuery _romQuery;
            private int _itemIndex;
            private int _itemCount;

            internal FolderRequestHandler(TaskRunner runner, RemoteFolder destinationFolder, int processIndex, Dictionary<string, object> metadataValues, TaskRunner.FolderOption folderOption)
            {
                _runnerCore = runner;
                _destinationFolder = destinationFolder;
                _folderOption = folderOption;
                _url = destinationFolder.Web.Url;
                _destinationRelativeUrl = destinationFolder.ServerRelativeUrl;
                _listGuid = destinationFolder.List.Id;
                _processIndex = processIndex;
                _progressIndex = _runnerCore.ProcessIndex;
                _romDestinationWeb = _runnerCore._list.Web;
                _romSourceList = _runnerCore._list;
                _metadataValues = metadataValues;
                _romQuery = new RemoteQuery();
                // SharePoint 2007 servers use the legacy view XML, as in the file handler; other
                // versions use the folder view query.
                if (_romDestinationWeb.ServerInfo.VersionFamily == SPVersionFamily.SharePoint2007)
                {
                    _romQuery.SetViewXml(ImportStrings.LegacyViewQuery);
                    return;
                }
                _romQuery.SetViewXml(ImportStrings.FolderViewQuery);
            }

            ~FolderRequestHandler()
            {
                _destinationFolder = null;
                _romDestinationWeb = null;
                _romSourceList = null;
                _romQuery = null;
                _runnerCore = null;
            }

            public bool CollectFolderOnly => true;

            public void OnPrepareCollect()
            {
                _itemIndex = 0;
            }

            public string RelativeUrl => _destinationRelativeUrl;

            public Guid ViewGuid => Guid.Empty;

            public RemoteQuery ViewQuery => _romQuery;

            public Guid ListGuid => _listGuid;

            public string Url => _url;

            public void OnPrepareCollect(int result)
            {
            }

            public void OnEndCollect()
            {
            }

            public int ItemCount => _itemCount;

            /// <summary>
            /// Only folder results are processed; other result types are dropped silently without
            /// touching progress or failure state.
            /// </summary>
            public void OnCollect(RequestResult serverResult)
            {
                bool succeeded = true;
                ListItemResult listItem = (ListItemResult)serverResult;
                if (listItem.IsFolder)
                {
                    try
                    {
                        succeeded = true;
                        // For the first folder of a cycle, the progress range is set from
                        // TotalCount and _itemIndex moves from 0 to 1, so later folders skip this.
                        if (_itemIndex == 0)
                        {
                            _runnerCore.ProcessIndex = 0d;
                            _runnerCore.ProcessIndexMax = listItem.TotalCount;
                            _runnerCore.ProcessIndex = _itemIndex++;
                        }
                        if (!_runnerCore.CanProceed)
                        {
                            // Cancels the pending CollectListItems request on the runner's list
                            // web, so no further results arrive after the runner stops, not just
                            // this one.
                            _romDestinationWeb.RequestManager.Cancel(RequestType.CollectListItems);
                            return;
                        }
                        RemoteFolder remoteFolder = null;
                        try
                        {
                            try
                            {
                                if (listItem.IsFolder)
                                {
                                    // The folder is fetched from the runner's own list by FileRef
                                    // and item id before its existence is checked.
                                    remoteFolder = _romSourceList.GetFolder(listItem.FileRef, listItem.ItemId, true);
                                    if (remoteFolder.Exists && !_runnerCore.UpdateRemoteObject(remoteFolder, _processIndex, _metadataValues, "", _folderOption))
                                    {
                                        // Progress advances by one and the runner UI is refreshed
                                        // only when the folder exists and UpdateRemoteObject
                                        // returns false; a true result leaves ProcessIndex
                                        // unchanged.
                                        _runnerCore.ProcessIndex += 1d;
                                        _runnerCore.UpdateRunnerUI(_runnerCore._actionName, _processIndex, UIUpdateState.Updating);
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                succeeded = false;
                                // The result code -12 marks a folder update failure, distinct from
                                // the -11 used for files, with the exception message kept as
                                // remarks.
                                _runnerCore._actionResult = -12;
                                _runnerCore._actionStatus = ImportStrings.FolderUpdateFailedStatus;
                                _runnerCore._actionRemarks = ex.Message;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportStrings.LogSource, ImportStrings.FolderUpdateError, ex.Message);
                            }
                        }
                        finally
                        {
                            if (remoteFolder != null)
                            {
                                // The folder is disposed in finally, so it is released on both the
                                // success and the exception path.
                                remoteFolder.Dispose();
                                remoteFolder = null;
                            }
                            // As in the file handler, TrackImportProcess runs only after a failed
                            // update.
                            if (!succeeded)
                            {
                                _runnerCore.TrackImportProcess();
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Errors outside the update step are logged under the folder-collect
                        // source and do not propagate to the caller.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportStrings.FolderCollectSource, ImportStrings.FolderCollectError, ex.Message);
                    }
                }
            }

            public void OnEndCollect(ListItemCollectState state)
            {
            }

            public RequestResultType CollectResultType => RequestResultType.ListItems;

            public void OnIgnore(RequestResult result)
            {
            }

            public void OnNotify(NotificationEventType notificationEventType)
            {
            }
        }
    }
}
