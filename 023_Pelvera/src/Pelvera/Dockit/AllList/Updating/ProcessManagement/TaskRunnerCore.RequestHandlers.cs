/*
 * Three nested request handlers turn list-item results from the remoting request manager into work
 * on the runner core's destination list. Each is built from a destination folder, copying its web
 * URL, relative URL and list GUID, and exposes these with a query that describes what to collect;
 * CommonRequestHandler uses an empty query, while the other two pick a CAML query by platform
 * version. OnCollect does the work: it ensures an item, document or folder on the destination
 * list, may pass it to ProcessListItem or ProcessFolder, and disposes it in a finally block. The
 * handlers share the runner's state: they read CanProceed and _totalFiles, and on failure they
 * write _actionResult, _actionStatus and _actionRemarks and call TrackUpdateProcess. Every handler
 * reports PartialResult, and only FolderRequestHandler asks for folders only.
 */
using System;

using Pelvera.DMS;
using Pelvera.Windows.Application.Logging;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Dockit.AllList.Updating.ListManagement;

namespace Pelvera.Dockit.AllList.Updating.ProcessManagement {
    /// <summary>
    /// Represents the task runner core which collects and processes list folders and items.
    /// </summary>
    public partial class TaskRunnerCore: TaskRunnerBase, Pelvera.DMS.ITaskRunner {
        private partial class CommonRequestHandler: ITaskFolderRequestHandler, IListItemCollectHandler, IListItemCollectStateHandler, ICollectResultTypeProvider, IRequestNotificationHandler {
            /// <summary>
            /// Copies the folder's web URL, relative URL and list GUID when the handler is built,
            /// so the properties read during collection return fixed values, while the folder
            /// object itself is also kept for use in OnCollect.
            /// </summary>
            internal CommonRequestHandler(TaskRunnerCore runnerCore, Pelvera.DMS.AllList.IDListFolder destinationFolder, double innerProcessIndex) {
                this._runnerCore = runnerCore;

                this._destinationFolder = destinationFolder;
                this._url = destinationFolder.DListWeb.Url;
                this._destinationRelativeUrl = destinationFolder.RelativeUrl;
                this._listGuid = destinationFolder.DList.Guid;

                // The web and list used in OnCollect both come from the runner's destination list,
                // not from the folder passed in; the folder supplies only the location and list
                // GUID that describe what to collect.
                this._destinationWeb = this._runnerCore._destinationList.DListWeb;
                this._sourceList = this._runnerCore._destinationList;
                // An empty query string is set here, unlike the other two handlers, which choose a
                // CAML query resource by platform version.
                this._query = new Pelvera.DMS.AllList.DListQuery();
                this._query.Query = "";
            }

            /// <summary>
            /// The finalizer only drops references to the web, list and query and disposes nothing,
            /// so objects created in OnCollect must be released there.
            /// </summary>
            ~CommonRequestHandler() {
                this._destinationWeb = null;
                this._sourceList = null;
                this._query = null;
            }

            #region ITaskFolderRequestHandler Members

            /// <summary>
            /// Returns false, so collection is not limited to folders; FolderRequestHandler is the
            /// only one of the three that returns true.
            /// </summary>
            public bool CollectFolderOnly {
                get {
                    return false;
                }
            }

            /// <summary>
            /// Invoked on prepare collect.
            /// </summary>
            public void OnPrepareCollect() {
            }

            /// <summary>
            /// Gets the folder relative url.
            /// </summary>
            public string RelativeUrl {
                get {
                    return this._destinationRelativeUrl;
                }
            }

            /// <summary>
            /// Gets the folder view guid.
            /// </summary>
            public Guid ViewGuid {
                // All three handlers return Guid.Empty here and supply their filtering through
                // ViewQuery instead.
                get {
                    return Guid.Empty;
                }
            }

            /// <summary>
            /// Gets the folder view query.
            /// </summary>
            public Pelvera.DMS.AllList.DListQuery ViewQuery {
                get {
                    return this._query;
                }
            }

            /// <summary>
            /// Gets the folder list guid.
            /// </summary>
            public Guid ListGuid {
                get {
                    return this._listGuid;
                }
            }

            /// <summary>
            /// Invoked on end collect.
            /// </summary>
            public void OnEndCollect() {
            }

            /// <summary>
            /// Like the parameterless OnPrepareCollect and OnEndCollect, this overload does
            /// nothing, so the flag behind DoesFolderContainingItems is not reset between
            /// collections.
            /// </summary>
            public void OnPrepareCollect(int index) {
            }

            public string Url {
                get {
                    return this._url;
                }
            }

            /// <summary>
            /// OnCollect sets this flag to true when an ensured item or document reports IsItem;
            /// the prepare and end callbacks leave it unchanged.
            /// </summary>
            public bool DoesFolderContainingItems {
                get {
                    return this._isFolderContainingItems;
                }
            }
            #endregion

            #region ITaskFolderRequestHandler Members

            /// <summary>
            /// The cast sits outside the try blocks, so a result that is not a ListItemResult
            /// throws to the caller instead of being logged.
            /// </summary>
            public void OnCollect(ServerResult serverResult) {
                ListItemResult requestResult = (ListItemResult)serverResult;

                // The flag stays true unless the inner catch runs; the finally block calls
                // TrackUpdateProcess only when it is false, which means once per failed result.
                bool refreshItemCache = true;
                Pelvera.DMS.AllList.DListDocument document = null;
                Pelvera.DMS.AllList.DListItem listItem = null;
                RemoteObjectType remoteObjectType = default(RemoteObjectType);

                try {
                    refreshItemCache = true;

                    // When the runner cannot go on, PrepareFilter is called for GetListItem and
                    // the method returns before the inner try, so nothing is ensured, disposed or
                    // tracked for this result.
                    if(!this._runnerCore.CanProceed) {
                        this._destinationWeb.RequestManager.PrepareFilter(RequestType.GetListItem);
                        return;
                    }

                    try {
                        // The list's object path is pointed at the destination folder before the
                        // item is ensured; remoteObjectType is passed by reference.
                        this._sourceList.EnsureAndSetObjectPath(this._destinationFolder.Url, ref remoteObjectType);

                        // The branch depends on the destination list's ItemCount: any value other
                        // than 1 ensures a generic list item with a count argument of 0, while
                        // exactly 1 ensures a document instead. For example, ItemCount 0 or 5
                        // takes the EnsureItem path.
                        if(this._destinationFolder.DList.ItemCount != 1) {
                            listItem = this._sourceList.EnsureItem(requestResult.ServerRelativeUrl, requestResult.CurrentFolder, 0);

                            // A result that ensures as an item sets the containment flag and calls
                            // PrepareFilter for GetListItem, the same call made when the runner is
                            // stopping; later items repeat both steps.
                            if(listItem.IsItem) {
                                this._sourceList.DListWeb.RequestManager.PrepareFilter(RequestType.GetListItem);
                                this._isFolderContainingItems = true;
                            }
                        }
                        else {
                            document = this._sourceList.EnsureDocument(requestResult.ServerRelativeUrl, requestResult.CurrentFolder, true);

                            if(document.IsItem) {
                                this._sourceList.DListWeb.RequestManager.PrepareFilter(RequestType.GetListItem);
                                this._isFolderContainingItems = true;
                            }
                        }
                    }
                    catch(Exception exp) {
                        refreshItemCache = false;
                        this._runnerCore._actionResult = -11;
                        this._runnerCore._actionStatus = StringResources.ErrorCollecting;
                        this._runnerCore._actionRemarks = exp.Message;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.SeqAllListUpdater, StringResources.ErrorPreparingFolder, exp.Message);
                    }
                    finally {
                        if(document != null) {
                            ((IDisposable)document).Dispose();
                            document = null;
                        }

                        if(listItem != null) {
                            ((IDisposable)listItem).Dispose();
                            listItem = null;
                        }

                        // TrackUpdateProcess is called only after a failure, once for each failing
                        // result.
                        if(!refreshItemCache) {
                            this._runnerCore.TrackUpdateProcess();
                        }
                    }

                    // This handler only reads _totalFiles. A progress line is logged whenever it
                    // is a multiple of 100, including 0, so counts of 0, 100 and 200 log while 150
                    // does not, and the same count may be logged for many results.
                    if(this._runnerCore._totalFiles % 100 == 0) {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.SeqAllListUpdater, StringResources.WceErrorString2, StringResources.PreparedItems + this._runnerCore._totalFiles.ToString());
                    }
                }
                catch(Exception exp) {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.SeqAllListUpdater, StringResources.EventError, exp.Message);
                }
            }

            public int ItemCount {
                get {
                    return this._itemCount;
                }
            }
            #endregion

            #region ITaskFolderRequestHandler Members
            public void OnEndCollect(Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectState state) {
            }
            #endregion

            #region ITaskFolderRequestHandler Members

            /// <summary>
            /// All three handlers report PartialResult, so this value is the same whichever handler
            /// the runner builds.
            /// </summary>
            public RequestResultType CollectResultType {
                get {
                    return RequestResultType.PartialResult;
                }
            }

            #endregion

            #region ITaskFolderRequestHandler Members

            /// <summary>
            /// OnIgnore and OnNotify are empty, so ignored results and notifications leave the
            /// runner state untouched.
            /// </summary>
            public void OnIgnore(ServerResult result) {
            }

            #endregion

            #region ITaskFolderRequestHandler Members

            public void OnNotify(Pelvera.SharePoint.Remoting.RequestManagement.NotificationEventType notificationEventType) {
            }

            #endregion
        }

        private partial class ItemRequestHandler: ITaskFolderRequestHandler, IListItemCollectHandler, IListItemCollectStateHandler, ICollectResultTypeProvider, IRequestNotificationHandler {
            internal ItemRequestHandler(TaskRunnerCore runnerCore, Pelvera.DMS.AllList.IDListFolder destinationFolder, bool doAction) {
                this._doAction = true;
                this._url = string.Empty;
                this._destinationRelativeUrl = string.Empty;
                this._runnerCore = runnerCore;

                this._url = destinationFolder.DListWeb.Url;
                this._destinationRelativeUrl = destinationFolder.RelativeUrl;
                this._listGuid = destinationFolder.DList.Guid;
                this._doAction = doAction;

                this._query = new Pelvera.DMS.AllList.DListQuery();
                
                // The cast to int makes this a numeric comparison: platform versions 2 and above
                // query with CamlQueryFileRef, and lower versions with CamlQueryFileLeafRef.
                if((int)this._runnerCore._destinationList.DListWeb.Platform.Version >= 2) {
                    this._query.Query = StringResources.CamlQueryFileRef;
                }
                else {
                    this._query.Query = StringResources.CamlQueryFileLeafRef;
                }
            }

            /// <summary>
            /// This overload differs from the first in two ways: the relative URL is derived by
            /// removing the web URL from the folder URL rather than taken from RelativeUrl, and the
            /// caller's query is used only on platform version 2 and above.
            /// </summary>
            internal ItemRequestHandler(TaskRunnerCore runnerCore, Pelvera.DMS.AllList.IDListFolder destinationFolder, string query, bool doAction) {
                this._doAction = true;
                this._url = string.Empty;
                this._destinationRelativeUrl = string.Empty;

                this._runnerCore = runnerCore;
                this._url = destinationFolder.DListWeb.Url;
                // string.Replace removes every occurrence of the web URL, not only the leading
                // one; for a folder URL made of the web URL followed by "/Docs/Sub", the result is
                // "/Docs/Sub".
                this._destinationRelativeUrl = destinationFolder.Url.Replace(destinationFolder.DListWeb.Url, string.Empty);
                this._listGuid = destinationFolder.DList.Guid;
                this._doAction = doAction;

                this._query = new Pelvera.DMS.AllList.DListQuery();

                if((int)this._runnerCore._destinationList.DListWeb.Platform.Version >= 2) {
                    this._query.Query = query;
                }
                else {
                    this._query.Query = StringResources.CamlQueryFileLeafRef;
                }
            }

            ~ItemRequestHandler() {
                this._query = null;
            }

            #region ITaskFolderRequestHandler Members

            public bool CollectFolderOnly {
                get {
                    return false;
                }
            }

            /// <summary>
            /// Invoked on prepare collect.
            /// </summary>
            public void OnPrepareCollect() {
            }

            /// <summary>
            /// Gets the folder relative url.
            /// </summary>
            public string RelativeUrl {
                get {
                    return _destinationRelativeUrl;
                }
            }

            /// <summary>
            /// Gets the folder view guid.
            /// </summary>
            public Guid ViewGuid {
                get {
                    return Guid.Empty;
                }
            }

            /// <summary>
            /// Gets the folder view query.
            /// </summary>
            public Pelvera.DMS.AllList.DListQuery ViewQuery {
                get {
                    return this._query;
                }
            }

            /// <summary>
            /// Gets the folder list guid.
            /// </summary>
            public Guid ListGuid {
                get {
                    return _listGuid;
                }
            }

            public string Url {
                get {
                    return this._url;
                }
            }

            /// <summary>
            /// Invoked on end collect.
            /// </summary>
            public void OnEndCollect() {
            }

            public void OnPrepareCollect(int index) {
            }

            #endregion

            #region ITaskFolderRequestHandler Members

            /// <summary>
            /// Folder results are skipped entirely, with no filter call, logging or tracking; only
            /// non-folder results go through the ensure-and-process steps.
            /// </summary>
            public void OnCollect(ServerResult serverResult) {
                ListItemResult requestResult = (ListItemResult)serverResult;

                bool refreshItemCache = true;
                Pelvera.DMS.AllList.DListItem listItem = null;

                if(!requestResult.IsFolder) {
                    try {
                        refreshItemCache = true;

                        // Stopping works as in CommonRequestHandler: PrepareFilter for GetListItem
                        // on the destination list's web, then a return before anything is ensured.
                        if(!this._runnerCore.CanProceed) {
                            this._runnerCore._destinationList.DListWeb.RequestManager.PrepareFilter(RequestType.GetListItem);
                            return;
                        }

                        try {
                            string returnedValue = requestResult.ContentCount;
                            int contentCount = 0;
                            int.TryParse(returnedValue, out contentCount);

                            // Versions 1 and lower look the item up by its FileRef alone, while
                            // higher versions pass the server-relative URL, current folder and
                            // content count; on integers the two tests, at most 1 and at least 2,
                            // cover every version.
                            if((int)this._runnerCore._destinationList.DListWeb.Platform.Version <= 1) {
                                listItem = this._runnerCore._destinationList.EnsureItemByUrl(requestResult.FileRef);
                            }
                            else {
                                // ContentCount is parsed here with int.Parse and the invariant
                                // culture, which throws for empty or non-numeric text; that
                                // exception lands in the inner catch and is recorded as -11.
                                listItem = this._runnerCore._destinationList.EnsureItem(requestResult.ServerRelativeUrl, requestResult.CurrentFolder, int.Parse(requestResult.ContentCount, System.Globalization.CultureInfo.InvariantCulture));
                            }

                            // With doAction false the item is still ensured and disposed but never
                            // processed. With true, only an object that reports IsItem goes to
                            // ProcessListItem, together with the runner's current _action and the
                            // item's own Url.
                            if(this._doAction) {
                                if(listItem.IsItem) {
                                    this._runnerCore.ProcessListItem(this._runnerCore._action, listItem, listItem.Url);
                                }
                            }
                        }
                        catch(Exception exp) {
                            refreshItemCache = false;
                            this._runnerCore._actionResult = -11;
                            this._runnerCore._actionStatus = StringResources.ErrorCollecting;
                            this._runnerCore._actionRemarks = exp.Message;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.SeqAllListUpdater, StringResources.ErrorPreparingFolder, exp.Message);
                        }
                        finally {
                            // The item is disposed as soon as ProcessListItem returns, so
                            // ProcessListItem must not keep the reference for later use.
                            if(listItem != null) {
                                ((IDisposable)listItem).Dispose();
                                listItem = null;
                            }

                            if(!refreshItemCache) {
                                this._runnerCore.TrackUpdateProcess();
                            }
                        }

                        // This is the same progress check as in CommonRequestHandler; it is
                        // reached only by non-folder results that passed the CanProceed check.
                        if(this._runnerCore._totalFiles % 100 == 0) {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.SeqAllListUpdater, StringResources.WceErrorString2, StringResources.PreparedItems + this._runnerCore._totalFiles.ToString());
                        }
                    }
                    catch(Exception exp) {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.SeqAllListUpdater, StringResources.EventError, exp.Message);
                    }
                }
            }

            public int ItemCount {
                get {
                    return this._itemCount;
                }
            }
            #endregion

            #region ITaskFolderRequestHandler Members
            public void OnEndCollect(Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectState state) {
            }
            #endregion

            #region ITaskFolderRequestHandler Members

            public RequestResultType CollectResultType {
                get {
                    return RequestResultType.PartialResult;
                }
            }

            #endregion

            #region ITaskFolderRequestHandler Members

            public void OnIgnore(ServerResult result) {
            }

            #endregion

            #region ITaskFolderRequestHandler Members

            public void OnNotify(Pelvera.SharePoint.Remoting.RequestManagement.NotificationEventType notificationEventType) {
            }

            #endregion
        }

        private partial class FolderRequestHandler: ITaskFolderRequestHandler, IListItemCollectHandler, IListItemCollectStateHandler, ICollectResultTypeProvider, IRequestNotificationHandler {
            /// <summary>
            /// This handler keeps its query in _romQuery; platform version 2 and above use
            /// CamlQueryFileRef, and lower versions use CamlQueryFileDirRef.
            /// </summary>
            internal FolderRequestHandler(TaskRunnerCore runnerCore, Pelvera.DMS.AllList.IDListFolder destinationFolder, bool doAction) {
                this._runnerCore = runnerCore;

                this._url = destinationFolder.DListWeb.Url;
                this._destinationRelativeUrl = destinationFolder.RelativeUrl;
                this._listGuid = destinationFolder.DList.Guid;
                this._doAction = doAction;

                this._romQuery = new Pelvera.DMS.AllList.DListQuery();

                if((int)this._runnerCore._destinationList.DListWeb.Platform.Version >= 2) {
                    this._romQuery.Query = StringResources.CamlQueryFileRef;
                }
                else {
                    this._romQuery.Query = StringResources.CamlQueryFileDirRef;
                }
            }

            /// <summary>
            /// Unlike the other finalizers, this one also drops the reference to the runner core.
            /// </summary>
            ~FolderRequestHandler() {
                this._romQuery = null;
                this._runnerCore = null;
            }

            #region ITaskFolderRequestHandler Members

            /// <summary>
            /// True makes this the only handler of the three that asks for folders only; OnCollect
            /// still checks IsFolder on every result.
            /// </summary>
            public bool CollectFolderOnly {
                get {
                    return true;
                }
            }

            /// <summary>
            /// Invoked on prepare collect.
            /// </summary>
            public void OnPrepareCollect() {
            }

            /// <summary>
            /// Gets the folder relative url.
            /// </summary>
            public string RelativeUrl {
                get {
                    return _destinationRelativeUrl;
                }
            }

            /// <summary>
            /// Gets the folder view guid.
            /// </summary>
            public Guid ViewGuid {
                get {
                    return Guid.Empty;
                }
            }

            /// <summary>
            /// Gets the folder view query.
            /// </summary>
            public Pelvera.DMS.AllList.DListQuery ViewQuery {
                get {
                    return this._romQuery;
                }
            }

            /// <summary>
            /// Gets the folder list guid.
            /// </summary>
            public Guid ListGuid {
                get {
                    return this._listGuid;
                }
            }

            public string Url {
                get {
                    return this._url;
                }
            }

            /// <summary>
            /// Invoked on end collect.
            /// </summary>
            public void OnEndCollect() {
            }

            public void OnPrepareCollect(int index) {
            }

            #endregion

            #region ITaskFolderRequestHandler Members

            public void OnCollect(ServerResult serverResult) {
                bool refreshItemCache = true;
                // As in the item handlers, the cast is outside the try blocks, so a result that is
                // not a ListItemResult throws to the caller.
                ListItemResult requestResult = (ListItemResult)serverResult;

                // Non-folder results are ignored here, and this handler writes no progress log.
                if(requestResult.IsFolder) {
                    try {
                        refreshItemCache = true;

                        // When stopping, PrepareFilter is called for GetListFolder rather than
                        // GetListItem, matching the folder-only collection.
                        if(!this._runnerCore.CanProceed) {
                            this._runnerCore._destinationList.DListWeb.RequestManager.PrepareFilter(RequestType.GetListFolder);
                            return;
                        }

                        Pelvera.DMS.AllList.IDListFolder currentFolder = null;

                        try {
                            if(requestResult.IsFolder) {
                                // The ensured folder is cast to Folder for ProcessFolder; if it is
                                // another IDListFolder type, the cast throws and the catch below
                                // handles it as a folder error. ProcessFolder receives false and
                                // this handler's _doAction.
                                currentFolder = this._runnerCore._destinationList.EnsureFolder(requestResult.ServerRelativeUrl, requestResult.CurrentFolder, true);
                                this._runnerCore.ProcessFolder(this._runnerCore._action, (Folder)currentFolder, false, this._doAction);
                            }
                        }
                        catch(Exception exp) {
                            // Folder failures use code -12 with status PreparatedOneFolder,
                            // distinct from the -11 used for items, and are logged as
                            // ErrorPreparingSubFolder.
                            refreshItemCache = false;
                            this._runnerCore._actionResult = -12;
                            this._runnerCore._actionStatus = StringResources.PreparatedOneFolder;
                            this._runnerCore._actionRemarks = exp.Message;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.SeqAllListUpdater, StringResources.ErrorPreparingSubFolder, exp.Message);
                        }
                        finally {
                            // The folder is disposed even after ProcessFolder fails, so
                            // ProcessFolder must not keep a reference to it.
                            if(currentFolder != null) {
                                currentFolder.Dispose();
                                currentFolder = null;
                            }

                            if(!refreshItemCache) {
                                this._runnerCore.TrackUpdateProcess();
                            }
                        }
                    }
                    catch(Exception exp) {
                        // Outer failures in this handler are logged under the folder updater
                        // sequence with ErrorGettingFileUrl, not under EventError as in the item
                        // handlers.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(StringResources.SeqAllListFolderUpdater, StringResources.ErrorGettingFileUrl, exp.Message);
                    }
                }
            }

            #endregion

            #region ITaskFolderRequestHandler Members

            public void OnEndCollect(Pelvera.SharePoint.Remoting.RequestManagement.ListItemCollectState state) {
            }
            #endregion

            #region ITaskFolderRequestHandler Members

            public RequestResultType CollectResultType {
                get {
                    return RequestResultType.PartialResult;
                }
            }

            #endregion

            #region ITaskFolderRequestHandler Members

            public void OnIgnore(ServerResult result) {
            }

            #endregion

            #region ITaskFolderRequestHandler Members

            public void OnNotify(Pelvera.SharePoint.Remoting.RequestManagement.NotificationEventType notificationEventType) {
            }

            #endregion
        }
    }
}
