/*
 * Three nested listeners receive paged list-item results from a SharePoint server and pass each
 * page to the owning TaskRunnerCore for export: one for folder items, one for rich data rows and
 * one for document library files. Each constructor takes the list URL, list GUID and folder URLs
 * from the supplied rows. It then picks the CAML view query from the server version family, any
 * configured view query and the columns the data source has. The server calls OnPrepareCollect,
 * which resets the per-collection index, and then OnCollect once per result; the first OnCollect
 * resets the runner's ProcessIndex and sets ProcessIndexMax from the result's total count. Every
 * OnCollect checks CanProceed and cancels the request instead of exporting when it is false, while
 * export errors are written into the runner's ResultCode, ExceptionCode and ExceptionMessage,
 * logged, and followed by UnsubscribeAllEvents.
 */
using System;
using System.IO;
using System.Xml.XPath;
using System.Xml.Xsl;
using Pelvera.Office.SharePoint.Remoting;
using Pelvera.Office.SharePoint.Remoting.ListManagement;
using Pelvera.Office.SharePoint.Remoting.RequestManagement;
using Pelvera.Office.SharePoint.Remoting.Logging;
using Pelvera.Office.SharePoint.Remoting.XPlicaDataExchange;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
	public partial class TaskRunnerCore : TaskRunnerBase, ISharePointServiceListener
	{              
        internal partial class CompiledLobSystem
        {
            /// <summary>
            /// Stores the compiled value together with the details passed alongside it, exactly as
            /// given and without any checks.
            /// </summary>
            internal CompiledLobSystem(string CompiledValue, LobSystemDetails Details)
            {
                this.CompiledValue = CompiledValue;
                this.Details = Details;
            }
        }
        
        #region Query Classes

        private partial class FolderItemCollectListener : ListItemCollectionPositionMonitor, IListItemCollectListener, IRequestListener, IListCollectPositionListener, IListCollectProgressMonitor
        {
            #region Constructor
               
            /// <summary>
            /// Reads everything it needs from both rows up front, so row and parentFolderRow must
            /// be non-null; the view query is built once here and ViewQuery later returns that same
            /// object.
            /// </summary>
            internal FolderItemCollectListener(TaskRunnerCore taskRunnerCore, VsDataRow row, string folderRelativeUrl, VsDataRow parentFolderRow, double fileContentSize)
            {
                this.__taskRunnerCore = taskRunnerCore;
                this.__folderInRow = row;
                this.__parentFolderRow = parentFolderRow;
                
                // The list URL and list GUID come from the row being exported, while the parent
                // row's relative URL is kept apart from the folder's own relative URL.
                this.__url = row.GetQueryString().GetListUrl();
                this.__folderRelativeUrl = folderRelativeUrl;
                this.__parentFolderRelativeUrl = parentFolderRow.GetRelativeUrl();
                this.__listId = row.GetListInfo().GetListGuid();
                this.__fileContentSize = fileContentSize;
                
                // The file content size field and localParentFolderContentSize both start from the
                // same value passed in.
                this.localParentFolderContentSize = fileContentSize;
                // Records the runner's ProcessIndex as it stood when this listener was created,
                // before the first OnCollect resets it to zero.
                this.__startProcessIndex = taskRunnerCore.ProcessIndex;
                
                this.__serverProvider = taskRunnerCore.drDtp.GetServerProvider();
                this.__drDtp = taskRunnerCore.drDtp;
                this.__viewQuery = new XPlicaCamlViewQuery();
                
                // Only the Office2010 family looks at the row position; every other family uses
                // the All variants, or the configured query without a prefix.
                if (this.__serverProvider.GetServerVersion().GetSPVersionFamily() == SPVersionFamily.Office2010)
                {
                    // True when rows remain after the current position. For example, 5 rows at
                    // position 3 selects the non-All commands, while position 5 of 5 falls to the
                    // else branch and the All commands.
                    if (this.__drDtp.GetRowCount() > this.__drDtp.GetRowPositionInDataSource())
                    {
                        // not the last one
                        if (String.IsNullOrEmpty(taskRunnerCore.configBasedViewQuery))
                        {
                            // OriginalFileName is tested first, so a data source with both columns
                            // gets the folder command and not the document command.
                            if (this.__drDtp.GetDataSource().GetColumn(Constants.OriginalFileName) != null)
                            {
                                this.__viewQuery.SetQueryXml(Constants.CamlViewCommandFolder);
                            }
                            else if (this.__drDtp.GetDataSource().GetColumn(Constants.CommandDocument) != null)
                            {
                                this.__viewQuery.SetQueryXml(Constants.CamlViewCommandDocument);
                            }
                            else
                            {
                                // With neither column present, the query XML is set to an empty
                                // string.
                                this.__viewQuery.SetQueryXml(string.Empty);
                            }
                        }
                        else
                        {
                            // In the Office2010 family, a configured query is appended to the
                            // Constants.queryemptytagwiththeConfigAppend prefix instead of being
                            // used alone.
                            this.__viewQuery.SetQueryXml(Constants.queryemptytagwiththeConfigAppend + taskRunnerCore.configBasedViewQuery);
                        }
                    }
                    else
                    {
                        // the last one
                        if (String.IsNullOrEmpty(taskRunnerCore.configBasedViewQuery))
                        {
                            // Same column precedence as above, but with the All variants because
                            // this row is the last one.
                            if (this.__drDtp.GetDataSource().GetColumn(Constants.OriginalFileName) != null)
                            {
                                this.__viewQuery.SetQueryXml(Constants.CamlViewCommandFolderAll);
                            }
                            else if (this.__drDtp.GetDataSource().GetColumn(Constants.CommandDocument) != null)
                            {
                                this.__viewQuery.SetQueryXml(Constants.CamlViewCommandDocumentAll);
                            }
                            else
                            {
                                this.__viewQuery.SetQueryXml(string.Empty);
                            }
                        }
                        else
                        {
                            this.__viewQuery.SetQueryXml(Constants.queryemptytagwiththeConfigAppend + taskRunnerCore.configBasedViewQuery);
                        }
                    }
                }
                else
                {
                    // Families other than Office2010 skip the row-position check entirely.
                    if (String.IsNullOrEmpty(taskRunnerCore.configBasedViewQuery))
                    {
                        if (this.__drDtp.GetDataSource().GetColumn(Constants.OriginalFileName) != null)
                        {
                            this.__viewQuery.SetQueryXml(Constants.CamlViewCommandFolderAll);
                        }
                        else if (this.__drDtp.GetDataSource().GetColumn(Constants.CommandDocument) != null)
                        {
                            this.__viewQuery.SetQueryXml(Constants.CamlViewCommandDocumentAll);
                        }
                        else
                        {
                            this.__viewQuery.SetQueryXml(string.Empty);
                        }
                    }
                    else
                    {
                        // Outside Office2010, the configured query is passed as it is, without the
                        // prefix.
                        this.__viewQuery.SetQueryXml(taskRunnerCore.configBasedViewQuery);
                    }
                }
            }

            #endregion

            #region Finalizer

            /// <summary>
            /// Drops the references to the runner, both rows, the provider, the data source and the
            /// query when the garbage collector finalizes the listener.
            /// </summary>
            ~FolderItemCollectListener()
            {
                this.__taskRunnerCore = null;
                this.__folderInRow = null;
                this.__parentFolderRow = null;
                this.__serverProvider = null;
                this.__drDtp = null;
                this.__viewQuery = null;
            }

            #endregion
        
            #region IListCollectPositionListener Members

            /// <summary>
            /// True, so the collection is restricted to folders; the rich data and document library
            /// listeners return false.
            /// </summary>
            public bool CollectFolderOnly
            {
                get 
                {
                    return true;
                }
            }

            /// <summary>
            /// Resets the local index so that the next OnCollect is treated as the first page and
            /// reinitializes the runner's progress counters.
            /// </summary>
            public void OnPrepareCollect()
            {
                this.__procIndex = 0;
            }
            
            #endregion

            #region ISubsiteListInfomation Members

            public string RelativeUrl
            {
                get { return this.__folderRelativeUrl; }
            }

            public Guid ViewGuid
            {
                // Always Guid.Empty, so no view is named by GUID; the query comes from ViewQuery.
                get { return Guid.Empty; }
            }

            public XPlicaCamlViewQuery ViewQuery
            {
                get { return this.__viewQuery; }
            }

            public Guid ListGuid
            {
                get { return this.__listId; }
            }

            public string Url
            {
                get { return this.__url; }
            }
            
            /// <summary>
            /// Returns count_done, which none of the methods here change.
            /// </summary>
            public int ItemCount
            {
                get { return this.count_done; }
            }

            #endregion

            #region IListItemCollectListener Members
            
            /// <summary>
            /// Exports one page of results. Nothing happens unless the result reports success, and
            /// a false CanProceed cancels the Export request instead of exporting.
            /// </summary>
            public void OnCollect(ListItemCollectResult serverResult)
            {
                // Only the inner catch clears handled, and that is what makes the finally block
                // call UnsubscribeAllEvents.
                bool handled = true;
                // The cast expects the server to hand over a ListItemCollectResult__168; any other
                // type throws InvalidCastException before either try block is entered.
                ListItemCollectResult__168 pResult = (ListItemCollectResult__168)serverResult; // Cast to latest version
                if (pResult.GetOk())
                {
                    try
                    {
                        handled = true;

                        VsDataRow sp = null;

                        // Runs only on the first page after OnPrepareCollect.
                        if (this.__procIndex == 0)
                        {
                            this.__taskRunnerCore.ProcessIndex = 0;
                            this.__taskRunnerCore.ProcessIndexMax = serverResult.GetTotalItemCount();
                            // Post-increment: ProcessIndex becomes 0 and __procIndex becomes 1, so
                            // later pages skip this block.
                            this.__taskRunnerCore.ProcessIndex = this.__procIndex++;
                        }

                        // Checked on every page after the first-page reset, so a cancelled run
                        // still has its counters reset before the request is cancelled.
                        if (!this.__taskRunnerCore.CanProceed)
                        {
                            // Cancel
                            this.__serverProvider.RequestManager.Cancel(RequestType.Export);
                            return;
                        }

                        try
                        {
                            // The row built from this page's formsets and itemsets is a temporary;
                            // the finally block disposes of it whether or not the export succeeds.
                            sp = this.__drDtp.CreateVsDataRow(pResult.GetFormsets(), pResult.GetItemsets());
                            if (sp.IsOk())
                            {
                                // Exports with the parent folder row and the runner's
                                // ImportWithFolderStructure option. A false return still advances
                                // ProcessIndex by one and checks it against ProcessIndexMax.
                                if (this.__taskRunnerCore.ExportFolderItems(sp, pResult.GetItemsets(), this.__parentFolderRow, this.__taskRunnerCore.FileOptions.FolderOptions.ImportWithFolderStructure, false, 1) == false)
                                {
                                    this.__taskRunnerCore.ProcessIndex += 1;
                                    this.__taskRunnerCore.CheckProcessIndexMax();
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            // The folder-item error path sets ResultCode to -12; the rich data and
                            // document library listeners use -11.
                            handled = false;
                            this.__taskRunnerCore.ResultCode = -12;
                            this.__taskRunnerCore.ExceptionCode = Constants.ExpFileExportFailedItemMessage;

                            this.__taskRunnerCore.ExceptionMessage = ex.Message;

                            ExportLog.GetInstance().WriteToLog(Constants.QueryManagementLog,
                                 Constants.ExpFolderItemExportLogTitle, ex.Message);
                        }
                        finally
                        {
                            // The row is disposed before the unsubscribe below runs, so it is
                            // released even when export failed.
                            if (sp != null)
                            {
                                sp.Dispose();
                                sp = null;
                            }

                            // Cover exception that getting from throw
                            if (!handled)
                            {
                                // Unsubscribe all events
                                this.__taskRunnerCore.UnsubscribeAllEvents();
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Catches anything that escapes the inner handling, such as a failure from
                        // Cancel, Dispose or UnsubscribeAllEvents, and only logs it without
                        // touching ResultCode.
                        ExportLog.GetInstance().WriteToLog(Constants.SystemExceptionDetails,
                                 Constants.CANTPROCEEDSERVERRESULT, ex.Message);
                    }
                }
            }

            /// <summary>
            /// There is nothing to finish when collection ends; per-page cleanup already happens
            /// inside OnCollect.
            /// </summary>
            public void OnEndCollect(ListItemCollectState state)
            {
            }
            
            #endregion
        }
        
        private partial class RichDataCollectListener : ListItemCollectionPositionMonitor, IListItemCollectListener, IRequestListener, IListCollectPositionListener, IListCollectProgressMonitor
        {
            #region Constructor
            
            /// <summary>
            /// Captures the same row data as the folder listener, but the query choice here ignores
            /// the row position.
            /// </summary>
            internal RichDataCollectListener(TaskRunnerCore taskRunnerCore, VsDataRow row, string folderRelativeUrl, VsDataRow parentFolderRow, double fileContentSize)
            {
                this.__taskRunnerCore = taskRunnerCore;
                this.__folderInRow = row;
                this.__parentFolderRow = parentFolderRow;
                                
                this.__url = row.GetQueryString().GetListUrl();
                this.__folderRelativeUrl = folderRelativeUrl;
                this.__parentFolderRelativeUrl = parentFolderRow.GetRelativeUrl();
                this.__listId = row.GetListInfo().GetListGuid();
                this.__fileContentSize = fileContentSize;
                
                this.localParentFolderContentSize = fileContentSize;
                this.__startProcessIndex = taskRunnerCore.ProcessIndex;

                this.__drDtp = taskRunnerCore.drDtp;
                this.__serverProvider = taskRunnerCore.drDtp.GetServerProvider();
                this.__viewQuery = new XPlicaCamlViewQuery();

                // Office2010 uses the All command or the prefixed configured query, whatever
                // columns the data source has.
                if (this.__drDtp.GetServerProvider().GetServerVersion().GetSPVersionFamily() == SPVersionFamily.Office2010)
                {
                    if (String.IsNullOrEmpty(taskRunnerCore.configBasedViewQuery))
                    {
                        this.__viewQuery.SetQueryXml(Constants.CamlViewCommandAll);
                    }
                    else
                    {
                        this.__viewQuery.SetQueryXml(Constants.queryemptytagwiththeConfigAppend + taskRunnerCore.configBasedViewQuery);
                    }
                }
                else
                {
                    // 2007 & 2003
                    if (String.IsNullOrEmpty(taskRunnerCore.configBasedViewQuery))
                    {
                        // For other families, the OriginalFileName column selects its own command;
                        // without that column the recursive command is used.
                        if (this.__drDtp.GetDataSource().GetColumn(Constants.OriginalFileName) != null)
                        {
                            this.__viewQuery.SetQueryXml(Constants.CamlViewCommandOriginalFileName);
                        }
                        else
                        {
                            this.__viewQuery.SetQueryXml(Constants.CamlViewCommandAllRecursive);
                        }
                    }
                    else
                    {
                        // Outside Office2010, the configured query is used without the prefix.
                        this.__viewQuery.SetQueryXml(taskRunnerCore.configBasedViewQuery);
                    }
                }
            }
            #endregion
            
            #region Finalizer

            /// <summary>
            /// Clears only the provider, data source and query references; the runner and row
            /// references are left as they are.
            /// </summary>
            ~RichDataCollectListener()
            {
                this.__serverProvider = null;
                this.__drDtp = null;
                this.__viewQuery = null;
            }

            #endregion
            
            #region IListCollectPositionListener Members

            public bool CollectFolderOnly
            {
                get 
                {
                    // False, so items are collected and not only folders.
                    return false;
                }
            }

            public void OnPrepareCollect()
            {
                this.__procIndex = 0;
            }
            #endregion

            #region ISubsiteListInfomation Members

            public string RelativeUrl
            {
                get { return this.__folderRelativeUrl; }
            }

            public Guid ViewGuid
            {
                get { return Guid.Empty; }
            }

            public XPlicaCamlViewQuery ViewQuery
            {
                get { return this.__viewQuery; }
            }

            public Guid ListGuid
            {
                get { return this.__listId; }
            }

            public string Url
            {
                get { return this.__url; }
            }
            
            #endregion

            #region IListItemCollectListener Members
            
            /// <summary>
            /// Exports one page as rich data. GetOk is never consulted; the adapter's own IsOk
            /// decides whether the page is exported.
            /// </summary>
            public void OnCollect(ListItemCollectResult serverResult)
            {
                ListItemCollectResult__168 pResult = (ListItemCollectResult__168)serverResult; // Cast to latest version
                // handled is cleared only in the inner catch, and that triggers
                // UnsubscribeAllEvents in the finally block.
                bool handled = true;
                XPlicaDataTableAdapter handler = null;

                try
                {

                    handled = true;

                    // First page only: ProcessIndex is set to 0, ProcessIndexMax takes the
                    // server's total count, and __procIndex moves from 0 to 1.
                    if (this.__procIndex == 0)
                    {
                        this.__taskRunnerCore.ProcessIndex = 0;
                        this.__taskRunnerCore.ProcessIndexMax = serverResult.GetTotalItemCount();
                        this.__taskRunnerCore.ProcessIndex = this.__procIndex++;
                    }

                    // Cancellation goes through the runner's serverProvider field with
                    // RequestType.ExportWithFilesStructure, not through this listener's cached
                    // provider.
                    if (!this.__taskRunnerCore.CanProceed)
                    {
                        // Cancel
                        this.__taskRunnerCore.serverProvider.RequestManager.Cancel(RequestType.ExportWithFilesStructure);
                        return;
                    }

                    try
                    {
                        // The adapter wraps this page's formsets and itemsets; it is exported only
                        // when IsOk is true and is disposed in the finally block either way.
                        handler = this.__drDtp.CreateRichDataServerDataTableAdapter(pResult.GetFormsets(), pResult.GetItemsets());
                        if (handler.IsOk())
                        {
                            this.__taskRunnerCore.ExportRichData(handler, this.__parentFolderRow, 1);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Sets -11 with the file-uploading message, logs under the rich data
                        // title, and then the finally block unsubscribes all events.
                        handled = false;
                        this.__taskRunnerCore.ResultCode = -11;
                        this.__taskRunnerCore.ExceptionCode = Constants.ExpFileUploadingFailedItemMessage;

                        this.__taskRunnerCore.ExceptionMessage = ex.Message;

                        ExportLog.GetInstance().WriteToLog(Constants.QueryManagementLog,
                             Constants.ExpRichDataExportLogTitle, ex.Message);
                    }
                    finally
                    {
                        if (handler != null)
                        {
                            handler.Dispose();
                            handler = null;
                        }

                        // Cover exception that getting from throw
                        if (!handled)
                        {
                            // Unsubscribe all events
                            this.__taskRunnerCore.UnsubscribeAllEvents();
                        }
                    }

                    // Progress is logged whenever NumProcessedFiles is a multiple of 100, for
                    // example 100 or 200. It also logs at 0, and it logs again on the next page if
                    // the count is still on the same multiple.
                    if (this.__taskRunnerCore.NumProcessedFiles % 100 == 0)
                    {
                        ExportLog.GetInstance().WriteToLog(Constants.QueryManagementLog,
                             Constants.ExpRichDataExportLogTitle, Constants.ExpNumberOfImportedFilesMessage + this.__taskRunnerCore.NumProcessedFiles.ToString());
                    }
                }
                catch (Exception ex)
                {
                    // Logs under the unexpected-error title only; ResultCode and the exception
                    // fields are left unchanged.
                    ExportLog.GetInstance().WriteToLog(Constants.QueryManagementLog,
                         Constants.ExpRichDataUnexpectedErrorTitle, ex.Message);
                }

            }

            /// <summary>
            /// Empty, as in the other listeners; cleanup is done per page.
            /// </summary>
            public void OnEndCollect(ListItemCollectState state)
            {
            }
            
            /// <summary>
            /// Returns count_done, which none of the methods here change.
            /// </summary>
            public int ItemCount
            {
                get { return this.count_done; }
            }
            
            #endregion
        }

        private partial class DocumentLibraryCollectListener : ListItemCollectionPositionMonitor, IListItemCollectListener, IRequestListener, IListCollectPositionListener, IListCollectProgressMonitor
        {
            #region Constructor
            
            /// <summary>
            /// Builds the same field set as the other listeners; only the document library query
            /// choice differs.
            /// </summary>
            internal DocumentLibraryCollectListener(TaskRunnerCore taskRunnerCore, VsDataRow row, string folderRelativeUrl, VsDataRow parentFolderRow, double fileContentSize)
            {
                this.__taskRunnerCore = taskRunnerCore;
                this.__folderInRow = row;
                this.__parentFolderRow = parentFolderRow;

                this.__url = row.GetQueryString().GetListUrl();
                this.__folderRelativeUrl = folderRelativeUrl;
                this.__parentFolderRelativeUrl = parentFolderRow.GetRelativeUrl();
                this.__listId = row.GetListInfo().GetListGuid();
                this.__fileContentSize = fileContentSize;

                this.localParentFolderContentSize = fileContentSize;
                this.__startProcessIndex = taskRunnerCore.ProcessIndex;
                
                this.__drDtp = taskRunnerCore.drDtp;
                this.__serverProvider = taskRunnerCore.drDtp.GetServerProvider();
                this.__viewQuery = new XPlicaCamlViewQuery();

                // Office2010 uses the All command or the prefixed configured query, without
                // looking at columns.
                if (this.__drDtp.GetServerProvider().GetServerVersion().GetSPVersionFamily() == SPVersionFamily.Office2010)
                {
                    if (String.IsNullOrEmpty(taskRunnerCore.configBasedViewQuery))
                    {
                        this.__viewQuery.SetQueryXml(Constants.CamlViewCommandAll);
                    }
                    else
                    {
                        this.__viewQuery.SetQueryXml(Constants.queryemptytagwiththeConfigAppend + taskRunnerCore.configBasedViewQuery);
                    }
                }
                else
                {
                    // 2007 & 2003
                    if (String.IsNullOrEmpty(taskRunnerCore.configBasedViewQuery))
                    {
                        // Outside Office2010, the OriginalFileName column selects the document
                        // library command; otherwise the query XML is empty.
                        if (this.__drDtp.GetDataSource().GetColumn(Constants.OriginalFileName) != null)
                        {
                            this.__viewQuery.SetQueryXml(Constants.CamlViewDocLibOriginalFileName);
                        }
                        else
                        {
                            this.__viewQuery.SetQueryXml(string.Empty);
                        }
                    }
                    else
                    {
                        this.__viewQuery.SetQueryXml(taskRunnerCore.configBasedViewQuery);
                    }
                }
            }

            #endregion

            #region Finalizer

            /// <summary>
            /// Clears only the provider, data source and query references when the listener is
            /// finalized.
            /// </summary>
            ~DocumentLibraryCollectListener()
            {
                this.__serverProvider = null;
                this.__drDtp = null;
                this.__viewQuery = null;
            }

            #endregion

            #region IListCollectPositionListener Members

            public bool CollectFolderOnly
            {
                get 
                {
                    // False, so library files are collected and not only folders.
                    return false;
                }
            }

            public void OnPrepareCollect()
            {
                this.__procIndex = 0;
            }
            #endregion

            #region ISubsiteListInfomation Members

            public string RelativeUrl
            {
                get { return this.__folderRelativeUrl; }
            }

            public Guid ViewGuid
            {
                get { return Guid.Empty; }
            }

            public XPlicaCamlViewQuery ViewQuery
            {
                get { return this.__viewQuery; }
            }

            public Guid ListGuid
            {
                get { return this.__listId; }
            }

            public string Url
            {
                get { return this.__url; }
            }
            
            #endregion

            #region IListItemCollectListener Members
            
            /// <summary>
            /// Exports one page as document library files through a LibraryFilesServerDataAdapter,
            /// using the same first-page reset and cancel check as the rich data listener.
            /// </summary>
            public void OnCollect(ListItemCollectResult serverResult)
            {
                ListItemCollectResult__168 pResult = (ListItemCollectResult__168)serverResult; // Cast to latest version
                bool handled = true;
                LibraryFilesServerDataAdapter handler = null;

                try 
                {

                    handled = true;

                    // First page only: resets ProcessIndex, takes ProcessIndexMax from the total
                    // count, and moves __procIndex to 1.
                    if (this.__procIndex == 0)
                    {
                        this.__taskRunnerCore.ProcessIndex = 0;
                        this.__taskRunnerCore.ProcessIndexMax = serverResult.GetTotalItemCount();
                        this.__taskRunnerCore.ProcessIndex = this.__procIndex++;
                    }

                    if (!this.__taskRunnerCore.CanProceed)
                    {
                        // Cancel
                        this.__taskRunnerCore.serverProvider.RequestManager.Cancel(RequestType.ExportWithFilesStructure);
                        return;
                    }

                    try
                    {
                        // Built from the itemsets alone; unlike the other two listeners, no
                        // formsets are passed.
                        handler = this.__drDtp.GetRichDataDocumentLibServerDataTableAdapter(pResult.GetItemsets());
                        // A null adapter is only logged, without setting ResultCode or
                        // unsubscribing, and the progress check below still runs.
                        if (handler != null)
                        {
                            // Export needs both a successful adapter and a non-null file list;
                            // otherwise the page is skipped silently.
                            if (handler.IsOk() && handler.GetFiles() != null)
                            {
                                this.__taskRunnerCore.ExportLibraryFiles(handler, this.__parentFolderRow, 1);
                            }
                        }
                        else
                        {
                            ExportLog.GetInstance().WriteToLog(
                                Constants.DocLibAdapterLog,
                                Constants.CANTPROCEEDSERVERRESULT,
                                Constants.DocLibAdapterNotCreatedMessage);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Sets -11 with the document library message, logs it, and leaves the
                        // finally block to dispose of the adapter and unsubscribe.
                        handled = false;
                        this.__taskRunnerCore.ResultCode = -11;
                        this.__taskRunnerCore.ExceptionCode = Constants.ExpDocLibExportFailedItemMessage;

                        this.__taskRunnerCore.ExceptionMessage = ex.Message;

                        ExportLog.GetInstance().WriteToLog(Constants.QueryManagementLog,
                             Constants.ExpDocLibExportLogTitle, ex.Message);
                    }
                    finally
                    {
                        if (handler != null)
                        {
                            handler.Dispose();
                            handler = null;
                        }

                        // Cover exception that getting from throw
                        if (!handled)
                        {
                            // Unsubscribe all events
                            this.__taskRunnerCore.UnsubscribeAllEvents();
                        }
                    }

                    // Logs progress at every multiple of 100 processed files, zero included; with
                    // 300 files the message carries 300.
                    if (this.__taskRunnerCore.NumProcessedFiles % 100 == 0)
                    {
                        ExportLog.GetInstance().WriteToLog(Constants.QueryManagementLog,
                             Constants.ExpDocLibProgressLogTitle, Constants.ExpNumberOfExportedDocumentsMessage + this.__taskRunnerCore.NumProcessedFiles.ToString());
                    }
                }
                catch (Exception ex)
                {
                    // Any failure outside the inner handling is logged under the document library
                    // unexpected-error title and otherwise ignored.
                    ExportLog.GetInstance().WriteToLog(Constants.QueryManagementLog,
                         Constants.ExpDocLibUnexpectedErrorTitle, ex.Message);
                }
            }

            /// <summary>
            /// Empty; the adapter is already disposed at the end of each OnCollect.
            /// </summary>
            public void OnEndCollect(ListItemCollectState state)
            {
            }

            public int ItemCount
            {
                get { return this.count_done; }
            }
            
            #endregion
        }

        #endregion
    }
    
}
