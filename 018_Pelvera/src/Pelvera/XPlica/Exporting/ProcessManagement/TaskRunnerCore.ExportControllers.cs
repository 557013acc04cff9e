/*
 * Exports source list content one item at a time as part of a migration task. A controller
 * receives each ItemResult and hands it to an IListItemExport handler. The folder handler takes
 * items with attachments, and the item handler takes the rest unless system metadata is
 * restricted. Each handler sets up progress on its first call and stops when the runner cannot
 * proceed. It builds the source object from the item's XML on older sources, or from its ID,
 * bytes, attachments and data table on newer ones, then passes it to the runner's ExportFolder or
 * ExportListItem, disposes it, and reports failures through the runner's action fields and
 * TrackImportProcess. SPListSettings captures three versioning and moderation flags so two lists
 * can be compared.
 */
using System;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
namespace Pelvera.XPlica.Exporting.ProcessManagement {
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner {
        public partial class FolderExportHandler : IListItemExport {
            /// <summary>
            /// Handles only items that have attachments and treats each one as a folder. Exceptions
            /// thrown after the attachment check are logged and not rethrown to the controller.
            /// </summary>
            public void Export(ItemResult itemResult) {
                bool isItemAdded = true;
                if (!itemResult.HasAttachment) {
                    return;
                }
                try {
                    isItemAdded = true;
                    //TotalItem Count Calculation
                    if (_itemIndex == 0) {
                        // Runs on the first call only. The progress index is reset, its maximum is
                        // set to the total count the item reports, and _itemIndex moves from 0 to
                        // 1 so the block does not repeat unless that field is reset. ProcessIndex
                        // gets the value before the increment, which is 0.
                        _runnerCore.ProcessIndex = 0;
                        _runnerCore.ProcessIndexMax = itemResult.TotalItemsCount;
                        _runnerCore.ProcessIndex = _itemIndex++;
                    }
                    // When the runner cannot go on, queued bulk file downloads are flushed and the
                    // item is dropped without being tracked as a failure.
                    if (!_runnerCore.CanProceed) {
                        _runnerCore._sourceWeb.RequestManager.FlushRequest(RequestType.BulkFileDownload);
                        return;
                    }
                    SPFolder dataItem = null;
                    try {
                        // For a source on MOSS or earlier, the destination item count is fetched
                        // when the destination list is not yet known to hold items. A failure here
                        // is only logged, so the export itself still runs.
                        if (_runnerCore._sourceList.OwnerSiteSettings.XPV.VersionFamily == Pelvera.SharePoint.Remoting.SPVersionFamily.MOSSOrEarlier) {
                            if (!_runnerCore._destinationList.doesListHasItems) {
                                _runnerCore._destinationList.OwnerSiteSettings.RequestManager.GetListItemsCount(_runnerCore._destinationList, _runnerCore._destinationList.OwnerSiteSettings);
                            }
                        }
                    } catch (Exception ex) {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ni(), br.nj(), ex.Message);
                    }
                    try {
                        // Below SPOnline2013 the folder is built from the item's XML node. Newer
                        // sources build it from the ID, content bytes, attachment list and data
                        // table.
                        if (_sourceList.OwnerSiteSettings.XPV.VersionFamily < Pelvera.SharePoint.Remoting.SPVersionFamily.SPOnline2013) {//on premise
                            dataItem = _runnerCore._sourceList.CreateNewFolderItem(itemResult.XmlNode);
                        } else {
                            dataItem = _runnerCore._sourceList.CreateNewFolderItem(itemResult.ItemID, itemResult.ContentBytes, itemResult.AttachmentList, itemResult.DataTable);
                        }
                        // The folder is exported only when it reports itself valid. When
                        // ExportFolder returns false, progress advances by one and the UI is
                        // refreshed for the current action and index.
                        if (dataItem.IsValid() && !_runnerCore.ExportFolder(dataItem, itemResult.ContentBytes, this._destinationFolder, _runnerCore._taskSettings.FolderOptions.ImportWithFolderStructure, false, 1, _doesListCreatedByXPlica)) {
                            _runnerCore.ProcessIndex += 1;
                            _runnerCore.UpdateRunnerUI(_runnerCore._actionName, _runnerCore._index, UIUpdateState.Migration);
                        }
                    } catch (Exception ex) {
                        // A failure marks the run as ListCreationFailed with error status and the
                        // exception text as remarks, and the finally block then reports it through
                        // TrackImportProcess.
                        isItemAdded = false;
                        _runnerCore._actionResult = ActionResults.ListCreationFailed;
                        _runnerCore._actionStatus = br.lm();
                        _runnerCore._actionRemarks = ex.Message;
                        _runnerCore._actionStatusIndex = ActionStatusIndex.Error;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ni(), br.lo(), ex.Message);
                    } finally {
                        // The source folder is disposed whether or not the export succeeded.
                        // TrackImportProcess is called only when the catch above cleared
                        // isItemAdded.
                        if (dataItem != null) {
                            dataItem.Dispose();
                            dataItem = null;
                        }
                        if (!isItemAdded) {
                            _runnerCore.TrackImportProcess();
                        }
                    }
                } catch (Exception ex) {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ni(), br.lr(), ex.Message);
                }
            }
            public ListItemExportHandlerType ExportHandlerType {
                get { return ListItemExportHandlerType.Folder; }
            }
        }
        /// <summary>
        /// Forwards each item to the single handler it was built with. A null handler makes
        /// OnExport do nothing, and handler exceptions are logged rather than passed on.
        /// </summary>
        public class DefaultExportController : IExportController {
            private IListItemExport _exportHandler;
            public DefaultExportController(IListItemExport handler) {
                _exportHandler = handler;
            }
            public void OnExport(ItemResult itemResult) {
                try {
                    if (_exportHandler != null) {
                        _exportHandler.Export(itemResult);
                    }
                } catch (Exception ex) {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.mm(), br.ml(), ex.Message);
                }
            }
        }
        public class SafeExportController : IExportController {
            private IListItemExport _itemHandler;
            private IListItemExport _folderHandler;
            private TaskRunnerCore _taskRunnerCore;
            public SafeExportController(IListItemExport _itemHandler, IListItemExport _folderHandler, TaskRunnerCore taskRunnerCore) {
                this._itemHandler = _itemHandler;
                this._folderHandler = _folderHandler;
                this._taskRunnerCore = taskRunnerCore;
            }
            public SafeExportController(IListItemExport _itemHandler, TaskRunnerCore taskRunnerCore) {
                this._itemHandler = _itemHandler;
            }
            /// <summary>
            /// Sends every item to the item handler and logs any exception it throws instead of
            /// rethrowing it.
            /// </summary>
            public void OnExport(ItemResult itemResult) {
                try {
                    _itemHandler.Export(itemResult);
                } catch (Exception ex) {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.mk(), br.ml(), ex.Message);
                }
            }
        }
        /// <summary>
        /// The parameterless constructor leaves all three flags false, and so does a null source in
        /// the other constructors.
        /// </summary>
        private class SPListSettings {
            public SPListSettings() {
                VersioningEnabled = false;
                MinorVersioningEnabled = false;
                ModerationEnabled = false;
            }
            public SPListSettings(IXPlicaList sourceList) {
                // Flags are read one at a time, so when a read throws, the earlier flags keep the
                // source values and the later ones stay false. For example, a failure reading
                // EnableMinorVersions leaves VersioningEnabled set from the source while
                // MinorVersioningEnabled and ModerationEnabled stay false. The exception is
                // logged, not rethrown.
                try {
                    if (sourceList != null) {
                        VersioningEnabled = sourceList.EnableVersioning;
                        MinorVersioningEnabled = sourceList.EnableMinorVersions;
                        ModerationEnabled = sourceList.EnableModeration;
                    }
                } catch (Exception ex) {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.mh(), br.mj(), ex.Message);
                }
            }
            public SPListSettings(Microsoft.SharePoint.Client.List sourceList) {
                // Reads in the same order and keeps the same partial results as the IXPlicaList
                // constructor. In the SharePoint client object model, reading a property that was
                // not loaded throws, and that exception lands in this catch.
                try {
                    if (sourceList != null) {
                        VersioningEnabled = sourceList.EnableVersioning;
                        MinorVersioningEnabled = sourceList.EnableMinorVersions;
                        ModerationEnabled = sourceList.EnableModeration;
                    }
                } catch (Exception ex) {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.mh(), br.mi(), ex.Message);
                }
            }
            public bool VersioningEnabled;
            public bool MinorVersioningEnabled;
            public bool ModerationEnabled;
            /// <summary>
            /// This returns true only when all three settings match. For example, versioning
            /// on/off against on/on compares as false even though the moderation flag matches.
            /// </summary>
            public bool Compare(SPListSettings target) {
                // target must not be null, because a null target throws NullReferenceException
                // here.
                return (this.VersioningEnabled == target.VersioningEnabled && this.MinorVersioningEnabled == target.MinorVersioningEnabled && this.ModerationEnabled == target.ModerationEnabled);
            }
        }
        public partial class ItemExportHandler : IListItemExport {
            /// <summary>
            /// Set only by Prepare, so Prepare must run before Export. Until it does,
            /// GetQueryString returns an empty string.
            /// </summary>
            private TaskRunnerCore _runnerCore;
            /// <summary>
            /// Read and incremented only by the first-call progress setup in Export.
            /// </summary>
            private int _itemIndex = 0;
            private bool _doesListCreatedbyXPlica;
            /// <summary>
            /// Read only by GetQueryString for template 544 on newer sources, and set only by the
            /// five-argument Prepare.
            /// </summary>
            private string _postId = string.Empty;
            public ItemExportHandler() {
            }
            /// <summary>
            /// Stores the runner, source list and destination folder for later calls. This overload
            /// leaves _postId at whatever value it already held.
            /// </summary>
            public void Prepare(TaskRunnerCore runnerCore, IXPlicaList sourceList, SPFolder destinationFolder, bool doesListCreatedbyXPlica) {
                _runnerCore = runnerCore;
                _sourceList = sourceList;
                _destinationFolder = destinationFolder;
                _doesListCreatedbyXPlica = doesListCreatedbyXPlica;
            }
            public void Prepare(TaskRunnerCore runnerCore, IXPlicaList sourceList, SPFolder destinationFolder, bool doesListCreatedbyXPlica, string postId) {
                _runnerCore = runnerCore;
                _sourceList = sourceList;
                _destinationFolder = destinationFolder;
                _doesListCreatedbyXPlica = doesListCreatedbyXPlica;
                _postId = postId;
            }
            /// <summary>
            /// Builds the item query for the export. Sources at SPOnline2013 or later start from a
            /// preset that depends on the template, then append the task's own export query if one
            /// is set. Older sources use the task query alone when it is set. Otherwise they pick a
            /// preset by checking, in order, which of two XPath nodes exists in the on-premise list
            /// data, with the first match winning and an empty string when neither matches.
            /// </summary>
            public string GetQueryString() {
                string _exportQueryString = string.Empty;
                if (_runnerCore != null && _sourceList != null) {
                    if (_sourceList.OwnerSiteSettings.XPV.VersionFamily >= Pelvera.SharePoint.Remoting.SPVersionFamily.SPOnline2013) {
                        // For template 544, a post ID is placed between a prefix and a suffix.
                        // Without a post ID, a fixed query is used instead.
                        if (_sourceList.BaseTemplate == 544) {
                            if (_postId != string.Empty) {
                                _exportQueryString = br.lz() + _postId + br.ma();
                            } else {
                                _exportQueryString = br.mb();
                            }
                        } else {
                            _exportQueryString = br.mc();
                        }
                        if (!string.IsNullOrEmpty(_runnerCore._exportQuery)) {
                            _exportQueryString += _runnerCore._exportQuery;
                        }
                    } else if (string.IsNullOrEmpty(_runnerCore._exportQuery)) {
                        if (_runnerCore._sourceList.OnPremsiseLists.SelectSingleNode(br.md()) != null) {
                            _exportQueryString = br.me();
                        } else if (_runnerCore._sourceList.OnPremsiseLists.SelectSingleNode(br.mf()) != null) {
                            _exportQueryString = br.mg();
                        } else {
                            _exportQueryString = string.Empty;
                        }
                    } else {
                        _exportQueryString = _runnerCore._exportQuery;
                    }
                }
                return _exportQueryString;
            }
            public void Export(ItemResult itemResult) {
                // The restriction applies when the task keeps list item IDs, the destination
                // version is above 15, no updater exists or it cannot set system metadata, and the
                // source template is 100.
                bool isMetadataRestricted = false;
                if (_runnerCore._taskSettings.ListOption.RetainListItemID && _runnerCore._destinationList.OwnerSiteSettings.XPV.Version > 15) {
                    if (_runnerCore._x64updater == null || !_runnerCore._x64updater.CanUpdateSystemMetadata) {
                        if (_runnerCore._sourceList.BaseTemplate == 100) {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.kt(), br.ku()); //Migration of system metadata fields is not possible for generic lists in migration tasks having SharePoint 2013 and above versions as the target. Not supported
                            isMetadataRestricted = true;
                        }
                    }
                }
                // Unrestricted items with attachments are left to the folder handler, so here they
                // are logged and skipped. Restricted items go on even when they have attachments
                // and take the folder path further down.
                if (!isMetadataRestricted && itemResult.HasAttachment) {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.kv(), br.ku()); //Item folder migration is not allowed
                    return;
                }
                bool isItemAdded = true;
                SPListItem dataItem = null;
                try {
                    isItemAdded = true;
                    //TotalItem Count Calculation
                    if (_itemIndex == 0) {
                        _runnerCore.ProcessIndex = 0;
                        _runnerCore.ProcessIndexMax = itemResult.TotalItemsCount;
                        _runnerCore.ProcessIndex = _itemIndex++;
                    }
                    // Flushes queued bulk item downloads and returns before any item is built, so
                    // nothing is tracked as failed.
                    if (!_runnerCore.CanProceed) {
                        _runnerCore._sourceWeb.RequestManager.FlushRequest(RequestType.BulkItemDownload);
                        return;
                    }
                    try {
                        if (_sourceList.OwnerSiteSettings.XPV.VersionFamily < Pelvera.SharePoint.Remoting.SPVersionFamily.SPOnline2013) {//on premise
                            // For the SPOnlineRequest2013 family with template 1100 and the
                            // attribute present, the item may be deferred instead of created.
                            if (_sourceList.OwnerSiteSettings.XPV.VersionFamily == Pelvera.SharePoint.Remoting.SPVersionFamily.SPOnlineRequest2013) {
                                if (_sourceList.BaseTemplate == 1100 && itemResult.XmlNode.HasAttribute(br.kw())) {
                                    int submitChangeIssueID = -1;
                                    // int.TryParse writes 0 when the attribute does not parse, so
                                    // the -1 start value is always overwritten and a non-numeric
                                    // value takes the same path as 0.
                                    int.TryParse(itemResult.XmlNode.Attributes[br.kw()].Value, out submitChangeIssueID);
                                    if (submitChangeIssueID == 0) {
                                        // A value of 0 records the issue, item, related and title
                                        // values with the runner through SetNonCurrentItems and
                                        // leaves dataItem null. The item is not exported now, and
                                        // only the null-item log below runs.
                                        RelatedIssueHandler relatedIssueHandler = new RelatedIssueHandler();
                                        relatedIssueHandler.SourceIssueID = itemResult.XmlNode.Attributes[br.kx()].Value;
                                        relatedIssueHandler.SourceItemID = itemResult.ItemID;
                                        relatedIssueHandler.SourceRelatedID = itemResult.XmlNode.Attributes[br.ky()].Value;
                                        relatedIssueHandler.TitleValue = itemResult.XmlNode.Attributes[br.kz()].Value;
                                        _runnerCore.SetNonCurrentItems(relatedIssueHandler);
                                        dataItem = null;
                                    } else {
                                        dataItem = _runnerCore._sourceList.CreateNewListItem(itemResult.XmlNode);
                                    }
                                } else {
                                    dataItem = _runnerCore._sourceList.CreateNewListItem(itemResult.XmlNode);
                                }
                            } else {
                                dataItem = _runnerCore._sourceList.CreateNewListItem(itemResult.XmlNode);
                            }
                        } else {
                            // Newer sources build the item from its parts and also pass the ID
                            // parsed as an integer with the invariant culture. A non-numeric ID
                            // throws FormatException, which the catch below records as
                            // ListItemCreationFailed.
                            dataItem = _runnerCore._sourceList.CreateNewListItem(itemResult.ItemID, itemResult.ContentBytes, itemResult.AttachmentList, itemResult.DataTable, Int32.Parse(itemResult.ItemID, System.Globalization.CultureInfo.InvariantCulture));
                        }
                        if (dataItem != null) {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.la(), br.lb()); //dataItem Is  Not Null

                            // Repeats the restriction test from the top of Export to choose the
                            // folder-aware path.
                            if (_runnerCore._taskSettings.ListOption.RetainListItemID && _runnerCore._destinationList.OwnerSiteSettings.XPV.Version > 15) {
                                if (_runnerCore._x64updater == null || !_runnerCore._x64updater.CanUpdateSystemMetadata) {
                                    if (_runnerCore._sourceList.BaseTemplate == 100) {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.la(), br.lc());

                                        //When Creation date or created by field selected, META DATA of the item will be changed while creating, so intial object got changed.
                                        if (!String.Equals(_destinationFolder.RelativeUrl, dataItem.Folder.RelativeUrl, StringComparison.InvariantCultureIgnoreCase)) {
                                            string collabPath = string.Empty;
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.la(), br.ld());

                                            // The destination path is made by swapping the source
                                            // root folder URL for the destination's. For example,
                                            // an item folder "/Lists/Src/A" with roots
                                            // "/Lists/Src" and "/Lists/Dst" maps to
                                            // "/Lists/Dst/A". Replace changes every occurrence of
                                            // the root string.
                                            collabPath = dataItem.Folder.RelativeUrl.Replace(_runnerCore._sourceList.RootFolderUrl(), _runnerCore._destinationList.RootFolderUrl());
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.la(), br.le());

                                            // _destinationFolder is replaced for the rest of this
                                            // handler's life, so later items export into this
                                            // folder until another mismatch moves it.
                                            _destinationFolder = _runnerCore._destinationList.CheckAndCreateDocumentFolder(dataItem.Folder.Name, collabPath, true);
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.la(), br.lf());

                                        }

                                        // An item with attachments is exported as a folder the
                                        // same way FolderExportHandler does it. This block has its
                                        // own catch that records ListCreationFailed, plus its own
                                        // dispose and tracking.
                                        if (itemResult.HasAttachment) {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.la(), br.lg());
                                            SPFolder dataItemFolder = null;
                                            try {
                                                if (_sourceList.OwnerSiteSettings.XPV.VersionFamily < Pelvera.SharePoint.Remoting.SPVersionFamily.SPOnline2013) {//on premise
                                                    dataItemFolder = _runnerCore._sourceList.CreateNewFolderItem(itemResult.XmlNode);
                                                } else {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.la(), br.lh());
                                                    dataItemFolder = _runnerCore._sourceList.CreateNewFolderItem(itemResult.ItemID, itemResult.ContentBytes, itemResult.AttachmentList, itemResult.DataTable);
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.la(), br.li());
                                                }
                                                if (dataItemFolder.IsValid()) {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.la(), br.lj());
                                                    // As in the folder handler, a false return from
                                                    // ExportFolder advances progress by one and
                                                    // refreshes the UI.
                                                    if (!_runnerCore.ExportFolder(dataItemFolder, itemResult.ContentBytes, this._destinationFolder, _runnerCore._taskSettings.FolderOptions.ImportWithFolderStructure, false, 1, _doesListCreatedbyXPlica)) {
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.la(), br.lk());
                                                        _runnerCore.ProcessIndex += 1;
                                                        _runnerCore.UpdateRunnerUI(br.ll(), _runnerCore._index, UIUpdateState.Migration);
                                                    }
                                                }
                                            } catch (Exception ex) {
                                                isItemAdded = false;
                                                _runnerCore._actionResult = ActionResults.ListCreationFailed;
                                                _runnerCore._actionStatus = br.lm();
                                                _runnerCore._actionRemarks = ex.Message;
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ln(), br.lo(), ex.Message);
                                            } finally {
                                                if (dataItemFolder != null) {
                                                    dataItemFolder.Dispose();
                                                    dataItemFolder = null;
                                                }
                                                if (!isItemAdded) {
                                                    _runnerCore.TrackImportProcess();
                                                }
                                            }
                                        } else {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.la(), br.lp());
                                            // Without attachments, the item is exported directly
                                            // into the possibly updated destination folder at
                                            // level 1.
                                            _runnerCore.ExportListItem(dataItem, _destinationFolder, 1, _doesListCreatedbyXPlica);
                                        }
                                    } else {
                                        // Other source templates skip the folder remapping and
                                        // export straight into the current destination folder.
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.la(), br.lq(), dataItem.GetID().ToString());
                                        _runnerCore.ExportListItem(dataItem, _destinationFolder, 1, _doesListCreatedbyXPlica);
                                    }
                                } else {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.la(), br.lq(), dataItem.GetID().ToString());
                                    _runnerCore.ExportListItem(dataItem, _destinationFolder, 1, _doesListCreatedbyXPlica);

                                }
                            } else {
                                //Continue with normal item export
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.la(), br.lq(), dataItem.GetID().ToString());
                                _runnerCore.ExportListItem(dataItem, _destinationFolder, 1, _doesListCreatedbyXPlica);
                            }
                        } else {
                            // Reached when the item was deferred as a related issue, and logs that
                            // nothing was created.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.lr(), br.ls());
                        }

                    } catch (Exception ex) {
                        // Any failure building or exporting the item marks the run as
                        // ListItemCreationFailed with the exception text as remarks. Unlike in the
                        // folder handler, the status index is not set here.
                        isItemAdded = false;
                        _runnerCore._actionResult = ActionResults.ListItemCreationFailed;
                        _runnerCore._actionStatus = br.lt();
                        _runnerCore._actionRemarks = ex.Message;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(br.ks(), br.lu(), ex.Message);
                    } finally {
                        // The source item is disposed in every case, and TrackImportProcess runs
                        // only when a catch cleared isItemAdded.
                        if (dataItem != null) {
                            dataItem.Dispose();
                            dataItem = null;
                        }
                        if (!isItemAdded) {
                            _runnerCore.TrackImportProcess();
                        }
                    }
                    // Logs the running total on every hundredth file. With _totalFiles at 200 it
                    // logs, and at 250 or 0 it does not. The count is only read here, never
                    // changed.
                    if (_runnerCore._totalFiles != 0 && (_runnerCore._totalFiles % 100) == 0) {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(br.lv(), br.lw(), br.lx() + _runnerCore._totalFiles.ToString()); //Total the number of list items created
                    }
                } catch (Exception ex) {
                    // Catches failures outside the inner try, such as those from progress updates
                    // or CanProceed, so they are logged rather than thrown to the controller.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(br.lv(), br.ly(), ex.Message);
                }
            }
            /// <summary>
            /// Implemented explicitly, so the handler type can be read only through
            /// IListItemExport.
            /// </summary>
            ListItemExportHandlerType IListItemExport.ExportHandlerType {
                get { return ListItemExportHandlerType.Item; }
            }
        }
    }
}
