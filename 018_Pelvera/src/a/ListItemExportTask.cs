/*
 * Exports list items through a collect request whose callbacks the remoting request manager
 * drives. The constructor builds an SPQuery whose view fields cover each field of the task's
 * current list, creates and prepares a handler of type T, and picks an exporter. Each collected
 * result passes through OnCollect to the current exporter, which hands it to a handler's Export. A
 * QueryItemExporter runs with the handler's own query string; when the dbd flag is already set, or
 * a ThresholdExceeded notification arrives, a FallbackItemExporter from
 * CreateThresholdSafeExporter is used instead. OnIgnore and OnEndCollect write status and result
 * values back onto the owning task.
 */
namespace a {
    using System;
    using System.Text;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    
    
    public partial class ListItemExportTask : b, __neb8e40d572004dcfc5f37f2a.C0mct {
        
        public partial class ListItemCollectRequest<T> : Pelvera.SharePoint.Remoting.RequestManagement.IListItemCollectRequest, Pelvera.SharePoint.Remoting.RequestManagement.IViewCollectRequest, Pelvera.SharePoint.Remoting.RequestManagement.IWebCollectRequest, Pelvera.SharePoint.Remoting.RequestManagement.ICollectRequest, Pelvera.SharePoint.Remoting.RequestManagement.IRequest where T : a.c, new() {
            
            /// <summary>
            /// The web URL and list ID are read from folder and the target URL from targetFolder,
            /// so both must be non-null and folder needs a parent web and containing list;
            /// currentList and its web come from the task instead, and progress is stored in both
            /// vg and slfJ7.
            /// </summary>
            internal ListItemCollectRequest(a.ListItemExportTask task, Pelvera.SharePoint.Remoting.SPFolder folder, string relativeUrl, Pelvera.SharePoint.Remoting.SPFolder targetFolder, double progress) {
                vj = task;
                SWwCbZ = folder;
                vh = targetFolder;
                webUrl = folder.ParentWeb.Url;
                vb = relativeUrl;
                vc = targetFolder.FolderUrl;
                _listGuid = folder.ContainingList.ID;
                vg = progress;
                slfJ7 = progress;
                vf = vj.cyy;
                ppyWz = vj.currentList.ParentWeb;
                currentList = vj.currentList;
                vi = new Pelvera.SharePoint.Remoting.SPQuery();
                StringBuilder viewFields = new StringBuilder();
                // One view-field entry is appended for each field, with the internal name passed
                // through FilterQuoter.Quotes and wrapped between two fixed fragments; a list with
                // no fields gives an empty ViewFields string.
                foreach (SPField field in currentList.Fields) {
                    viewFields.Append(string.Concat(bo.ұ(), TextUtilities.FilterQuoter.Quotes(field.InternalName), bo.Ҳ()));
                }
                vi.ViewFields = viewFields.ToString();
                // Threshold-safe execution is switched on for the web's request manager before any
                // query runs, and Query starts with the same threshold-safe text, which only the
                // non-fallback path below replaces.
                currentList.ParentWeb.RequestManager.AllowThresholdSafeExecution = true;
                vi.ThresholdSafeQuery = bo.ҳ();
                vi.Query = bo.ҳ();
                // The handler is created and prepared with task, list and target folder before an
                // exporter is chosen, because both exporter kinds wrap it.
                vl = new T();
                vl.Prepare(vj, currentList, vh);
                // With dbd already set, the constructor returns early with the fallback exporter,
                // so Query keeps the threshold-safe text rather than the handler's query string.
                if (vj.jt.dbd) {
                    itemExporter = CreateThresholdSafeExporter();
                    return;
                }
                vi.Query = vl.GetQueryString();
                itemExporter = new ListItemExportTask.QueryItemExporter(vl);
            }
            
            public bool CollectFolderOnly {
                get {
                    return vj.jm.FolderOptions.ImportFolderStructureOnly;
                }
            }
            
            public RequestResultType CollectResultType {
                get {
                    return RequestResultType.ListItem;
                }
            }
            
            /// <summary>
            /// Only the Completed state writes results: the list URL, target folder URL and remarks
            /// built around the handled item count go onto the task, ResultNumber becomes -1, and
            /// oJu9V runs last. Other states do nothing, and exceptions in this body are logged
            /// instead of rethrown.
            /// </summary>
            public void OnEndCollect(ListItemCollectState state) {
                try {
                    bool flag = state == ListItemCollectState.Completed;
                    if (flag) {
                        vj.XPmaEZ = currentList.AbsoluteUrl;
                        vj.et = vh.AbsoluteUrl;
                        vj.ew = bo.ҝ();
                        vj.ResultNumber = -1;
                        string text = string.Empty;
                        // A failure while formatting handledItemCount is logged and leaves text empty, so
                        // the status message is still written.
                        try {
                            text = vj.handledItemCount.ToString();
                        } catch (Exception ex) {
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bo.Ң(), bo.ң(), ex.Message);
                        }
                        vj.ResultRemarks = string.Concat(bo.Ү(), text, bo.ү());
                        vj.oJu9V();
                    }
                } catch (Exception ex2) {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bo.Ұ(), bo.ң(), ex2.Message);
                }
            }
            
            public void OnPrepareCollect() {
                // vd is reset to zero before a collect begins.
                vd = 0;
            }
            
            public string RelativeUrl {
                get {
                    return vb;
                }
            }
            
            /// <summary>
            /// No view is used, since the collect runs from ViewQuery, so the view ID is
            /// Guid.Empty.
            /// </summary>
            public System.Guid ViewGuid {
                get {
                    return System.Guid.Empty;
                }
            }
            
            public SPQuery ViewQuery {
                get {
                    return vi;
                }
            }
            
            public System.Guid ListGuid {
                get {
                    return _listGuid;
                }
            }
            
            public string Url {
                get {
                    return webUrl;
                }
            }
            public int Sequence {
                get {
                    return K9P64Z;
                }
            }
            
            /// <summary>
            /// The cast uses as, so a result that is not a ListItemRequestResult reaches the
            /// exporter as null; failures inside the exporter are logged and the call returns
            /// normally.
            /// </summary>
            public void OnCollect(RequestResult result) {
                try {
                    itemExporter.OnExport((object)result as ListItemRequestResult);
                } catch (Exception ex) {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bo.қ(), bo.Ҝ(), ex.Message);
                }
            }
            
            public void OnNotify(NotificationEventType notificationEventType) {
                NotificationEventType eventType = notificationEventType;
                // Only ThresholdExceeded is acted on; every other event returns at once.
                switch (eventType) {
                    default:
                        return;
                    case NotificationEventType.ThresholdExceeded:
                        // The exact type is compared, so the switch happens only once; after it,
                        // itemExporter is already a FallbackItemExporter and later threshold events are
                        // ignored.
                        bool flag = typeof(ListItemExportTask.QueryItemExporter).Equals(itemExporter.GetType());
                        if (flag) {
                            itemExporter = CreateThresholdSafeExporter();
                            // Setting dbd makes any request constructed later from the same task
                            // and the same jt start directly with the fallback exporter.
                            vj.jt.dbd = true;
                            LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bo.џ(), bo.җ(), bo.Қ());
                            return;
                        }
                        return;
                }
            }
            
            /// <summary>
            /// Clears the task's jg and jf flags and shows the server-busy indicator; when N5FvlZ
            /// is non-empty, a status text is set and eaBt is called. In the folder branch, handler
            /// d is chosen for a list whose BaseType is 1, and j for any other.
            /// </summary>
            private SsZt9 CreateThresholdSafeExporter() {
                SsZt9 result = null;
                try {
                    vj.jg = false;
                    vj.jf = false;
                    vj.TaskRunnerEventSource.ShowServerBusy(true);
                    bool flag = !string.IsNullOrEmpty(vj.N5FvlZ);
                    if (flag) {
                        vj.ep = bo.ґ();
                        vj.eaBt();
                    }
                    c handler;
                    bool flag2 = vl.ExportHandlerType == Pelvera.XPlica.Exporting.ProcessManagement.ListItemExportHandlerType.Folder;
                    if (flag2) {
                        bool flag3 = currentList.BaseType == 1;
                        c folderHandler;
                        if (flag3) {
                            folderHandler = new ListItemExportTask.d();
                        } else {
                            folderHandler = new ListItemExportTask.j();
                        }
                        handler = folderHandler;
                        handler.Prepare(vj, currentList, vh);
                        // The exporter is built around vl together with the folder handler
                        // prepared just above.
                        result = new ListItemExportTask.FallbackItemExporter(vl, handler, vj);
                    } else {
                        handler = new ListItemExportTask.FilesAndFoldersHandler();
                        handler.Prepare(vj, currentList, vh);
                        result = new ListItemExportTask.FallbackItemExporter(vl, vj);
                    }
                } catch (Exception ex) {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bo.Ғ(), bo.ғ(), ex.Message);
                }
                // A null result means the code above threw and was only logged; throwing here
                // keeps a null exporter from being returned into itemExporter.
                bool flag4 = result == null;
                if (flag4) {
                    throw new System.ApplicationException(bo.Җ());
                }
                return result;
            }
            
            /// <summary>
            /// Each ignored result increments ve, and the status text is formatted with that
            /// running count, so the third ignore shows 3. The URL value set on the task comes from
            /// a named attribute of the item's XML node when present, otherwise from a template
            /// around ItemUrl. A result that is not a ListItemRequestResult makes the cast null,
            /// the attribute check throws after the counter and status text are already updated,
            /// and the exception is only logged.
            /// </summary>
            public void OnIgnore(RequestResult result) {
                try {
                    ListItemRequestResult listItemRequestResult = (object)result as ListItemRequestResult;
                    ve++;
                    vj.ep = string.Format(bo.ћ(), ve);
                    bool flag = listItemRequestResult.ListItemNode != null && listItemRequestResult.ListItemNode.HasAttribute(bo.ќ());
                    if (flag) {
                        vj.XPmaEZ = listItemRequestResult.ListItemNode.GetAttribute(bo.ќ());
                    } else {
                        vj.XPmaEZ = string.Format(bo.ў(), listItemRequestResult.ItemUrl);
                    }
                    vj.eaBt();
                    vj.TaskRunnerEventSource.ShowServerBusy(true);
                } catch (Exception ex) {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bo.џ(), bo.Ґ(), ex.Message);
                }
            }
        }
        
        public partial class QueryItemExporter : SsZt9 {
            
            /// <summary>
            /// A null handler is allowed; OnExport then drops each result without error.
            /// </summary>
            public QueryItemExporter(c handler) {
                vn = handler;
            }
            
            public void OnExport(ListItemRequestResult itemResult) {
                try {
                    bool flag = vn != null;
                    if (flag) {
                        vn.Export(itemResult);
                    }
                } catch (Exception ex) {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bo.њ(), bo.љ(), ex.Message);
                }
            }
        }

        public partial class FallbackItemExporter : SsZt9 {
            /// <summary>
            /// vo is the object whose Export receives each item; folderHandler and task are kept in
            /// vp and vq.
            /// </summary>
            public FallbackItemExporter(c handler, c folderHandler, ListItemExportTask task) {
                vo = handler;
                vp = folderHandler;
                vq = task;
            }

            public FallbackItemExporter(c handler, ListItemExportTask task) {
                vo = handler;
            }

            /// <summary>
            /// Unlike QueryItemExporter, vo is not checked for null, so a null handler or a failing
            /// Export throws inside the try and is logged, and one bad item does not end the
            /// collect.
            /// </summary>
            public void OnExport(ListItemRequestResult itemResult) {
                try {
                    vo.Export(itemResult);
                } catch (Exception ex) {
                    LogAccess.ErrorLogAccess.GetErrorLogWriter().WriteToLog(bo.ј(), bo.љ(), ex.Message);
                }
            }
        }
    }
}
