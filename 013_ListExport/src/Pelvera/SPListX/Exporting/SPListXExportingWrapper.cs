/*
 * Exports SharePoint list content and local or network folder trees into the export path,
 * reporting progress through fields on the outer SPListXExportingWrapper.
 * ExportSubTaskRunnerEventListner<T> builds a view query from every field of the wrapper's current
 * list and sends each collected item to a runner. That runner is a WebPartNotification around a T
 * handler, or an SPDlErrorExport fallback once ex_flag is set or an AbortTask arrives.
 * SPItemSearcherLibs resolves a URL into a web, list, folder, item or file, then exports list
 * files or web content types. SPItemDownloaderFilesLibs impersonates the path root, copies a
 * folder tree depth-first, writes metadata rows and sets the final status text.
 */
#region SPListXDotNetApiWrapper
namespace Pelvera.SPListX.Exporting
{
    using Pelvera.NetApi.SPListX.Common;
    using Pelvera.NetApi.SPListX.Exporting;
    using System;
    using System.IO;
    using System.Text;
    using System.Net;
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;
    using Pelvera.SharePoint.Remoting.UtilityManagement;
    using System.Globalization;
    using Pelvera.SPListX.Exporting.ContentManagement;
    using Pelvera.SPListX.Exporting.Licensing;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.SharePoint.Remoting;
    using Pelvera.SharePoint.Remoting.ObjectModel;
    using Pelvera.Logger;
    using Pelvera.SPListX.Exporting.ProcessManagement;

    public partial class SPListXExportingWrapper : ExportTaskRunnerEventListener, IExportProgressSource, IExportStatusProvider
    {
        public partial class ExportSubTaskRunnerEventListner<T> : IListItemCollector, IListItemCollectSource, IListViewProvider, ICollectNotificationHandler, ISubTaskCounter where T : ItemExportHandler, new()
        {
            #region .SCA
            /// <summary>
            /// Builds one listener for a single list. The list comes from the wrapper's oSPFindWeb,
            /// not from the arguments, so the wrapper must already hold a resolved list before
            /// construction. The view name becomes the handler's view, and the handler type string
            /// is kept for a later fallback runner. Steps run in a fixed order: the query is built
            /// first, then the handler is prepared, and only then may the handler rewrite the
            /// query.
            /// </summary>
            internal ExportSubTaskRunnerEventListner(SPListXExportingWrapper exportWrapper, string webUrl, string listName, string viewName, Guid listGuid, ListRuleConfiguration listRule, double iUniqueNumber, string exportHandlerType)
            {
                m_ExportWrapper = exportWrapper;
                m_SPDList = webUrl;
                m_SPDItem = listName;
                m_SPDItemMetadata = viewName;
                m_ItemAttachmentExport = listGuid;
                m_ItemAttachmentMetadataExport = listRule;
                m_dUniqueNumber = iUniqueNumber;
                // Both fields start from the same number, so the initial value stays available
                // after m_dUniqueNumber changes.
                m_dInitialUniqueNumber = iUniqueNumber;
                // Snapshot of the wrapper's file progress count when this listener was created;
                // later changes to iFilesProgress are not copied here.
                m_iCommonCompleteCount = m_ExportWrapper.iFilesProgress;
                strWebServiceSubTaskRunnerUncl = exportHandlerType;
                // Both lines dereference oSPFindWeb, so a null list throws here before any query
                // is built.
                loWebServiceSubTaskRunnerUncl = m_ExportWrapper.oSPFindWeb.GetWeb();
                oSPList = m_ExportWrapper.oSPFindWeb;
                sSPDelcl = new ViewQuery();
                // Without a list rule, requ is left as it is, and ViewGuid returns that value.
                if (listRule != null)
                {
                    requ = listRule.GetViewGuid();
                }
                // Wraps each field's internal name in a fixed prefix and suffix and joins the
                // results in field order. A list with three fields gives three wrapped names in
                // one string. ToSafeString is applied to each name before it is added.
                StringBuilder stringBuilderRefreshList = new StringBuilder();
                foreach (ListField eClasses in oSPList.GetFields())
                {
                    stringBuilderRefreshList.Append(bgString.GetString(301) + StringUtility.ToSafeString(eClasses.GetInternalName()) + bgString.GetString(302));
                }
                sSPDelcl.SetFolderMetadataRules(stringBuilderRefreshList.ToString());
                // Request reuse is switched on for the list's web before any collection uses this
                // listener's query.
                oSPList.GetWeb().RequestManager.EnableRequestReuse(true);
                sSPDelcl.SetEvaluatePermission(bgString.GetString(225));
                sSPDelcl.SetEvaluateMode(bgString.GetString(225));
                // The new() constraint lets each listener create its own handler. Prepare gets the
                // same list, rule, view name and handler type that a fallback runner would get
                // later.
                m_ExportHandler = new T();
                m_ExportHandler.Prepare(exportWrapper, oSPList, m_ItemAttachmentMetadataExport, m_SPDItemMetadata, exportHandlerType);
                // ex_flag is shared on the wrapper. While it is false, the handler may replace the
                // query, which is passed by ref and returned, and items go through
                // WebPartNotification. The early return keeps the fallback from overwriting that
                // runner. Once an earlier abort has set the flag, every new listener starts on the
                // fallback runner and keeps the query as built above.
                if (!m_ExportWrapper.ex_flag)
                {
                    sSPDelcl = m_ExportHandler.GetQueryString(ref sSPDelcl);
                    m_WebPartNotify = new WebPartNotification(m_ExportHandler);
                    return;
                }
                m_WebPartNotify = CreateFallbackRunner();
            }
            #endregion

            #region .Props
            /// <summary>
            /// Read from the wrapper's folder options on every access, so a change there takes
            /// effect on the next collection.
            /// </summary>
            public bool CollectFolderOnly => m_ExportWrapper.hw.FolderOptions.ImportFolderStructureOnly;

            public RequestResultType CollectResultType => RequestResultType.Xml;
            #endregion

            #region .Mthds
            public void OnEndCollect(ListItemCollectState state)
            {
            }

            /// <summary>
            /// Resets the per-collection item count so each collection run starts from zero.
            /// </summary>
            public void OnPrepareCollect()
            {
                m_iCollectedItemCount = 0;
            }

            /// <summary>
            /// These members only return values passed to the constructor: RelativeUrl is the
            /// listName argument, Url is webUrl, ListGuid is listGuid and ViewQuery is the query
            /// built there.
            /// </summary>
            public string RelativeUrl => m_SPDItem;

            public Guid ViewGuid => requ;

            public ViewQuery ViewQuery => sSPDelcl;

            public Guid ListGuid => m_ItemAttachmentExport;

            public string Url => m_SPDList;

            public int ProcessedCount => m_iProcessedCount;

            /// <summary>
            /// A result that is not a SchemaItem reaches the runner as null. Any exception is
            /// logged and swallowed, so one failing item does not stop the rest of the collection.
            /// </summary>
            public void OnCollect(IListItemResult result)
            {
                try
                {
                    m_WebPartNotify.OnExport(result as SchemaItem);
                }
                catch (Exception ex)
                {
                    LogHandler.GetLogger().WriteToLog(bgString.GetString(32), bgString.GetString(31), ex.Message);
                }
            }

            /// <summary>
            /// Only AbortTask is handled; every other notification is ignored.
            /// </summary>
            public void OnNotify(NotificationEventType notificationEventType)
            {
                switch (notificationEventType)
                {
                    case NotificationEventType.AbortTask:
                        {
                            // An exact type match, not an is-check, so the swap happens once.
                            // After the first abort the runner is an SPDlErrorExport, and later
                            // aborts only fall through. Setting ex_flag makes listeners created
                            // afterwards start on the fallback path too.
                            if (typeof(WebPartNotification).Equals(m_WebPartNotify.GetType()))
                            {
                                m_WebPartNotify = CreateFallbackRunner();
                                m_ExportWrapper.ex_flag = true;
                                LogHandler.GetLogger().WriteToLog(bgString.GetString(60), bgString.GetString(56), bgString.GetString(57));
                            }
                            break;
                        }
                }
            }

            /// <summary>
            /// Any exception in this method is logged and swallowed. If that leaves no runner, the
            /// ApplicationException below is the only sign of failure the caller gets. Each
            /// branch wraps the handler it prepares.
            /// </summary>
            private ExportTaskRunner CreateFallbackRunner()
            {
                ExportTaskRunner webpartnotify = null;
                try
                {
                    string strLibraryUrlDecepFlag;
                    // Clears the wrapper's completion and start-time flags and notifies listeners
                    // before any handler is prepared, so the progress view is reset even if
                    // preparation below fails.
                    m_ExportWrapper.bExportCompleted = false;
                    m_ExportWrapper.bIsStartDateTime = false;
                    m_ExportWrapper.TaskRunnerEventSource.Notify(true);
                    // The status text is refreshed only when cmbInterval holds a value.
                    if (!String.IsNullOrEmpty(m_ExportWrapper.cmbInterval))
                    {
                        m_ExportWrapper.lblExportStatusText = bgString.GetString(16);
                        m_ExportWrapper.UpdateProgressList();
                    }
                    // Folder-type handlers are rebuilt as a folder handler chosen by the list's
                    // base type: 1 selects SchemaRuleFolder, and any other value selects
                    // SchemaItemFolder.
                    if (m_ExportHandler.ExportHandlerType == ListItemExportHandlerType.Folder)
                    {
                        ItemExportHandler schemaItemErrorWrite;
                        if (oSPList.GetBaseType() != 1)
                        {
                            schemaItemErrorWrite = new SchemaItemFolder();
                        }
                        else
                        {
                            schemaItemErrorWrite = new SchemaRuleFolder();
                        }
                        schemaItemErrorWrite.Prepare(m_ExportWrapper, oSPList, m_ItemAttachmentMetadataExport, m_SPDItemMetadata, strWebServiceSubTaskRunnerUncl);
                        webpartnotify = new SPDlErrorExport(schemaItemErrorWrite);
                    }
                    else
                    {
                        // The assignment inside the call runs first, so the counter goes up before
                        // formatting. With iTotalSubTaskCnt at 0, the string is built with 1 and
                        // the field becomes 1. That string, not the original handler type, is
                        // passed to SchemaErrorWrite.Prepare.
                        strLibraryUrlDecepFlag = string.Format(bgString.GetString(33), strWebServiceSubTaskRunnerUncl, iTotalSubTaskCnt = iTotalSubTaskCnt + 1);
                        SchemaErrorWrite schemaerrorwrite = new SchemaErrorWrite();
                        schemaerrorwrite.Prepare(m_ExportWrapper, oSPList, m_ItemAttachmentMetadataExport, m_SPDItemMetadata, strLibraryUrlDecepFlag);
                        webpartnotify = new SPDlErrorExport(schemaerrorwrite);
                    }
                }
                catch (Exception ex)
                {
                    LogHandler.GetLogger().WriteToLog(bgString.GetString(54), bgString.GetString(55), ex.Message);
                }
                // If Prepare or construction threw above, webpartnotify is still null and this
                // exception is raised instead of a null return.
                if (webpartnotify is null)
                {
                    throw new ApplicationException(bgString.GetString(58));
                }
                return webpartnotify;
            }

            /// <summary>
            /// Counts every ignored item before the current-item text is read, so the count also
            /// includes items whose text update fails. The row attribute is preferred, and the
            /// title is the fallback when the row or attribute is missing. Failures are logged and
            /// not rethrown.
            /// </summary>
            public void OnIgnore(IListItemResult result)
            {
                try
                {
                    SchemaItem schemaItemErrorWrite = result as SchemaItem;
                    m_iIgnoredItemCount++;
                    m_ExportWrapper.lblExportStatusText = String.Format(bgString.GetString(59), m_iIgnoredItemCount);
                    if (schemaItemErrorWrite.GetRowElement() != null && schemaItemErrorWrite.GetRowElement().HasAttribute(bgString.GetString(61)))
                    {
                        m_ExportWrapper.lblCurrentExportTextStr = schemaItemErrorWrite.GetRowElement().GetAttribute(bgString.GetString(61));
                    }
                    else
                    {
                        m_ExportWrapper.lblCurrentExportTextStr = string.Format(bgString.GetString(62), schemaItemErrorWrite.GetTitle());
                    }
                    m_ExportWrapper.UpdateProgressList();
                    m_ExportWrapper.TaskRunnerEventSource.Notify(true);
                }
                catch (Exception ex)
                {
                    LogHandler.GetLogger().WriteToLog(bgString.GetString(60), bgString.GetString(63), ex.Message);
                }
            }
            #endregion
        }

        public partial class WebPartNotification : ExportTaskRunner
        {
            /// <summary>
            /// Wraps the handler used for normal export.
            /// </summary>
            public WebPartNotification(ItemExportHandler fileNotify)
            {
                m_ExportHandler = fileNotify;
            }

            /// <summary>
            /// With a null handler this does nothing. Handler exceptions are logged, so collection
            /// goes on with the next item.
            /// </summary>
            public void OnExport(SchemaItem itemResult)
            {
                try
                {
                    if (m_ExportHandler != null)
                    {
                        m_ExportHandler.Export(itemResult);
                    }
                }
                catch (Exception ex)
                {
                    LogHandler.GetLogger().WriteToLog(bgString.GetString(64), bgString.GetString(65), ex.Message);
                }
            }
        }

        public partial class SPDlErrorExport : ExportTaskRunner
        {
            /// <summary>
            /// Wraps the fallback handler built by CreateFallbackRunner.
            /// </summary>
            public SPDlErrorExport(ItemExportHandler fileGroupHandler)
            {
                m_FileGroupHandler = fileGroupHandler;
            }

            /// <summary>
            /// Calls the handler without a null check. Any exception, including one from a null
            /// handler, is logged and swallowed.
            /// </summary>
            public void OnExport(SchemaItem itemResult)
            {
                try
                {
                    m_FileGroupHandler.Export(itemResult);
                }
                catch (Exception ex)
                {
                    LogHandler.GetLogger().WriteToLog(bgString.GetString(66), bgString.GetString(65), ex.Message);
                }
            }
        }

        internal partial class SPItemSearcherLibs : ColorExports
        {
            /// <summary>
            /// Keeps the calling wrapper. All state this searcher reads and writes, such as labels,
            /// the current list and web, and paths, lives on that wrapper.
            /// </summary>
            internal SPItemSearcherLibs(SPListXExportingWrapper callingClass)
            {
                m_SPDListItems = callingClass;
            }

            /// <summary>
            /// An empty or null URL does nothing.
            /// </summary>
            public void ExportSearchResult(string url)
            {
                string strFileName = string.Empty;
                string strFilePath = string.Empty;
                bool bFromContext = false;
                string szItem = string.Empty;
                string szFilePath = string.Empty;
                if (!string.IsNullOrEmpty(url))
                {
                    // Cuts the URL at the last occurrence of the marker text, keeping only what
                    // precedes it, and then passes the result through RemoveAlternativeCSS. All
                    // three URL fields start from that value. strDlFleExpItemStr may later be
                    // narrowed to a folder, item or file URL.
                    if (url.Contains(bgString.GetString(72)))
                    {
                        url = url.Substring(0, url.LastIndexOf(bgString.GetString(72)));
                    }
                    m_SPDListItems.m_strDocumentLibraryUrl = m_SPDListItems.RemoveAlternativeCSS(url);
                    m_SPDListItems.strExportListItems = m_SPDListItems.m_strDocumentLibraryUrl;
                    m_SPDListItems.strDlFleExpItemStr = m_SPDListItems.m_strDocumentLibraryUrl;
                    m_SPDListItems.bSearchFailed = false;
                    try
                    {
                        RemoteObjectType remoteObjectType = RemoteObjectType.Unknown;
                        object returnObject = null;
                        // The export path is saved here and restored in finally, so changes made
                        // by the export calls below do not outlast this method, even on an
                        // exception.
                        szFilePath = m_SPDListItems.m_strExportPath;
                        szItem = m_SPDListItems.strDefaultViewUrl(null);
                        // Because && binds tighter than ||, a new lookup runs when no list is
                        // current, or when the URL differs case-insensitively from the current
                        // list URL and does not begin with that URL plus the text from
                        // GetString(75). In every other case the lookup is skipped: oSPFindWeb is
                        // reused, remoteObjectType stays Unknown and returnObject stays null.
                        if (m_SPDListItems.m_strCurrentListUrl == string.Empty || String.Compare(m_SPDListItems.m_strCurrentListUrl, m_SPDListItems.strDlFleExpItemStr, true, CultureInfo.InvariantCulture) != 0 && !StringUtility.StartsWithText(m_SPDListItems.strDlFleExpItemStr.ToLower(), m_SPDListItems.m_strCurrentListUrl.ToLower() + bgString.GetString(75)))
                        {
                            m_SPDListItems.TaskRunnerEventSource.Notify(true);
                            m_SPDListItems.lblExportStatusText = bgString.GetString(105);
                            m_SPDListItems.lblLocalExportText = bgString.GetString(17);
                            m_SPDListItems.lblCurrentExportTextStr = m_SPDListItems.strDlFleExpItemStr;
                            m_SPDListItems.m_strCurrentURL = m_SPDListItems.strDlFleExpItemStr;
                            m_SPDListItems.strCurrentFileText = "";
                            m_SPDListItems.iFileProgress = 1;
                            m_SPDListItems.lblFilePathtext = m_SPDListItems.m_strExportPath;
                            m_SPDListItems.lblFileSizeValueText = bgString.GetString(48);
                            m_SPDListItems.lblFileProcessedValueText = bgString.GetString(48);
                            m_SPDListItems.UpdateProgressList();
                            // A new site connection is created for each lookup with the wrapper's
                            // credentials, provider and anonymous flag. HTTP authentication is set
                            // up before m_GetRemoteObject, which reports the object kind through
                            // remoteObjectType.
                            m_SPDListItems.webrefCertificate = new WebReferenceSite (m_SPDListItems.WebReferenceSiteURL, m_SPDListItems.ViewProgress(), m_SPDListItems.m_hwUserCredentials, m_SPDListItems.hw.SourceSite.Provider, m_SPDListItems.bAnonymousAccess);
                            #region .expcl
                            m_SPDListItems.webrefCertificate.HttpAuthentication(ConnectionType.Http);
                            returnObject = m_SPDListItems.m_GetRemoteObject(m_SPDListItems.m_strDocumentLibraryUrl, m_SPDListItems.webrefCertificate, ref remoteObjectType);
                            #endregion
                            // The lookup failed: the list is cleared, a card with all-zero counts
                            // is written and bSearchFailed is set. lblExportText is set twice, so
                            // ErrorandFailure, CardWriter and UpdateExportList see the first text
                            // and RefreshExportSummary sees the second.
                            if (returnObject == null || remoteObjectType == RemoteObjectType.Unknown)
                            {
                                m_SPDListItems.oSPFindWeb = null;
                                m_SPDListItems.iWebSubTaskRetryCount = -700;
                                m_SPDListItems.lblExportText = bgString.GetString(106);
                                m_SPDListItems.lblErroeMessageText = bgString.GetString(107);
                                m_SPDListItems.iFileProgress = 0;
                                m_SPDListItems.ErrorandFailure();
                                m_SPDListItems.CardWriter(m_SPDListItems.lblCurrentExportTextStr, m_SPDListItems.lblFilePathtext, 0, 0, 0, 0);
                                m_SPDListItems.UpdateExportList();
                                m_SPDListItems.bSearchFailed = true;
                                m_SPDListItems.lblExportText = bgString.GetString(108);
                                m_SPDListItems.RefreshExportSummary();
                                LogHandler.GetLogger().WriteToLog(bgString.GetString(84), bgString.GetString(67), remoteObjectType.ToString(), m_SPDListItems.strDlFleExpItemStr);
                            }
                            else
                            {
                                // The previous web is disposed before it is replaced. Clearing
                                // oSPFindWeb sends control to the web-level export branch further
                                // down instead of the list branch.
                                if (remoteObjectType == RemoteObjectType.Web)
                                {
                                    if (m_SPDListItems.sSPDlErrorHandler != null)
                                    {
                                        m_SPDListItems.sSPDlErrorHandler.Dispose();
                                        m_SPDListItems.sSPDlErrorHandler = null;
                                    }
                                    m_SPDListItems.sSPDlErrorHandler = (SPWeb)returnObject;
                                    m_SPDListItems.oSPFindWeb = null;
                                }
                                else
                                {
                                    m_SPDListItems.strCSSFiles = "";
                                    m_SPDListItems.lblCurrentFileExportTextStr = bgString.GetString(103);
                                    // Each kind resolves to a parent list and its web. For a list,
                                    // the working URL is the list URL. For a folder, it is first
                                    // set to the list URL and then overwritten with the folder
                                    // URL. For an item or file, it is the item's or file's own
                                    // URL, and an item supplies its web directly.
                                    if (remoteObjectType == RemoteObjectType.List)
                                    {
                                        m_SPDListItems.oSPFindWeb = null;
                                        m_SPDListItems.oSPFindWeb = (SPList)returnObject;
                                        m_SPDListItems.sSPDlErrorHandler = m_SPDListItems.oSPFindWeb.GetWeb();
                                        m_SPDListItems.strDlFleExpItemStr = m_SPDListItems.oSPFindWeb.GetUrl();
                                    }
                                    else if (remoteObjectType == RemoteObjectType.Folder)
                                    {
                                        SPFolder tempFolder = (SPFolder)returnObject;
                                        m_SPDListItems.oSPFindWeb = tempFolder.GetParentList();
                                        m_SPDListItems.sSPDlErrorHandler = m_SPDListItems.oSPFindWeb.GetWeb();
                                        m_SPDListItems.strDlFleExpItemStr = m_SPDListItems.oSPFindWeb.GetUrl();
                                        m_SPDListItems.strDlFleExpItemStr = tempFolder.GetUrl();
                                    }
                                    else if (remoteObjectType == RemoteObjectType.ListItem)
                                    {
                                        SPListItem tempListItem = (SPListItem)returnObject;
                                        m_SPDListItems.oSPFindWeb = tempListItem.GetParentList();
                                        m_SPDListItems.sSPDlErrorHandler = tempListItem.GetWeb();
                                        m_SPDListItems.strDlFleExpItemStr = tempListItem.GetUrl();
                                    }
                                    else if (remoteObjectType == RemoteObjectType.File)
                                    {
                                        SPFile tempFile = (SPFile)returnObject;
                                        m_SPDListItems.oSPFindWeb = tempFile.GetParentList();
                                        m_SPDListItems.sSPDlErrorHandler = m_SPDListItems.oSPFindWeb.GetWeb();
                                        m_SPDListItems.strDlFleExpItemStr = tempFile.GetUrl();
                                    }
                                }
                                // With a list, the context is prepared first. m_strCurrentListUrl
                                // is recorded next, and later calls compare against it to decide
                                // whether to look up again. Metadata rules are applied only when
                                // any of the three rule settings asks for an export condition.
                                if (m_SPDListItems.oSPFindWeb != null)
                                {
                                    m_SPDListItems.PrepareListContext(m_SPDListItems.oSPFindWeb, ref m_SPDListItems.oListContext, true);
                                    m_SPDListItems.m_strCurrentListUrl = m_SPDListItems.oSPFindWeb.GetUrl();
                                    if (m_SPDListItems.hw.ListRuleSettings.ApplyExportCondition || m_SPDListItems.hw.FolderRuleSettings.ApplyExportCondition || m_SPDListItems.hw.ItemRuleSettings.ApplyExportCondition)
                                    {
                                        m_SPDListItems.strVaryingAppliedRule = "";
                                        m_SPDListItems.ApplyFolderMetadataRules(m_SPDListItems.hw.FolderMetadataRules);
                                        m_SPDListItems.ApplyItemMetadataRules(m_SPDListItems.hw.ItemMetadataRules);
                                    }
                                    if (m_SPDListItems.hw.Metadata.LateMetadateFileCreation)
                                    {
                                        m_SPDListItems.m_LateMetadataFileCreation(m_SPDListItems.oSPFindWeb, string.Empty);
                                    }
                                }
                                else
                                {
                                    // Clearing the current list URL makes the next call look the
                                    // URL up again, because an empty value always satisfies the
                                    // lookup test above.
                                    if (!bFromContext)
                                    {
                                        m_SPDListItems.m_strCurrentListUrl = string.Empty;
                                        m_SPDListItems.iWebSubTaskRetryCount = -700;
                                        m_SPDListItems.lblExportText = bgString.GetString(109);
                                        m_SPDListItems.ErrorandFailure();
                                        m_SPDListItems.CardWriter(m_SPDListItems.lblCurrentExportTextStr, m_SPDListItems.lblFilePathtext, 0, 0, 0, 0);
                                        m_SPDListItems.UpdateExportList();
                                        m_SPDListItems.lblExportText = bgString.GetString(110);
                                        m_SPDListItems.lblProcessStatusText = bgString.GetString(111);
                                        m_SPDListItems.RefreshExportSummary();
                                    }
                                    else
                                    {
                                        m_SPDListItems.m_strCurrentListUrl = string.Empty;
                                    }
                                }
                            }
                        }

                        // Reached both after a lookup and when one was skipped. With a list, file
                        // text is written using remoteObjectType and returnObject, which are
                        // Unknown and null when the lookup was skipped.
                        if (m_SPDListItems.oSPFindWeb != null)
                        {
                            m_SPDListItems.genFileBuilder();
                            m_SPDListItems.writeFileText(string.Empty, remoteObjectType, returnObject);
                        }
                        else if (m_SPDListItems.sSPDlErrorHandler != null)
                        {
                            // With only a web, content types that report a non-empty parent list
                            // ID go to strExportingContentTypes. Otherwise the web itself is
                            // exported through m_SetRemoteObject, with the default view URL read
                            // earlier.
                            ContentTypeCollection spContentTypes = m_SPDListItems.sSPDlErrorHandler.GetContentTypes();
                            if (spContentTypes != null && !Guid.Equals(spContentTypes.GetParentListId(), Guid.Empty))
                            {
                                m_SPDListItems.strExportingContentTypes(spContentTypes, m_SPDListItems.m_strExportPath, ref strFilePath, ref strFileName, szItem);
                            }
                            else
                            {
                                m_SPDListItems.m_SetRemoteObject(m_SPDListItems.sSPDlErrorHandler, m_SPDListItems.m_strExportPath, ref strFilePath, ref strFileName, szItem);
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        LogHandler.GetLogger().WriteToLog(bgString.GetString(84), bgString.GetString(68), ex.Message);
                    }
                    finally
                    {
                        m_SPDListItems.m_strExportPath = szFilePath;
                    }
                }
            }
        }

        internal partial class SPItemDownloaderFilesLibs : ColorExports
        {
            /// <summary>
            /// m_GroupName holds the path root used for impersonation and starts empty, so the
            /// removal in finally always has a value to work with.
            /// </summary>
            internal SPItemDownloaderFilesLibs(SPListXExportingWrapper callingClass)
            {
                m_GroupName = string.Empty;
                m_SPDListItems = callingClass;
            }

            /// <summary>
            /// Exports a file-system path. strExportListItems and m_strCurrentURL are taken from
            /// the URL before it is rewritten below. The local target is the export path plus a
            /// fixed subfolder, created if missing.
            /// </summary>
            public void ExportSearchResult(string url)
            {
                try
                {
                    m_SPDListItems.lblExportStatusText = bgString.GetString(112);
                    m_SPDListItems.lblLocalExportText = bgString.GetString(113);
                    m_SPDListItems.strExportListItems = Path.GetDirectoryName(url);
                    m_SPDListItems.m_strCurrentURL = url;
                    m_SPDListItems.lblFilePathtext = m_SPDListItems.m_strExportPath;
                    m_SPDListItems.UpdateProgressList();
                    m_SPDListItems.lblCurrentFileExportTextStr = "";
                    m_SPDListItems.TaskRunnerEventSource.Notify(false);
                    m_SPDListItems.lblFilePathtext = System.IO.Path.Combine(m_SPDListItems.lblFilePathtext, bgString.GetString(226));
                    if (!System.IO.Directory.Exists(m_SPDListItems.lblFilePathtext))
                    {
                        LocalObjectPathHandler.CreateLocalDirectory(m_SPDListItems.lblFilePathtext);
                    }
                    // After the text replacement, the first five characters are dropped. A URL
                    // shorter than five characters throws here and ends in the catch block with a
                    // failure card.
                    url = url.Replace(bgString.GetString(121), bgString.GetString(120));
                    url = url.Remove(0, 5);
                    string parentFolderCredentialsMapped = string.Empty;
                    // Traversal runs only when impersonation of the path root succeeds. Otherwise
                    // a zero-count failure card is written, and the error message is cleared
                    // afterwards so it does not carry over to the next entry.
                    if (IsFolderCyclingPermission(url, ref parentFolderCredentialsMapped))
                    {
                        GetSubFolderFilesRecursively(url);
                    }
                    else
                    {
                        m_SPDListItems.iWebSubTaskRetryCount = -7;
                        m_SPDListItems.iFileProgress = 0;
                        m_SPDListItems.ErrorandFailure();
                        m_SPDListItems.lblExportText = bgString.GetString(114);
                        m_SPDListItems.lblErroeMessageText = bgString.GetString(115);
                        m_SPDListItems.CardWriter(url, m_SPDListItems.lblFilePathtext, 0, 0, 0, 0);
                        m_SPDListItems.lblErroeMessageText = string.Empty;
                    }
                }
                catch (Exception ex)
                {
                    m_SPDListItems.iWebSubTaskRetryCount = -7;
                    m_SPDListItems.iFileProgress = 0;
                    m_SPDListItems.lblExportText = bgString.GetString(104);
                    m_SPDListItems.ErrorandFailure();
                    m_SPDListItems.CardWriter(url, m_SPDListItems.lblFilePathtext, 0, 0, 0, 0);
                    LogHandler.GetLogger().WriteToLog(bgString.GetString(84), bgString.GetString(69), ex.Message);
                }
                finally
                {
                    // Always undoes the impersonation for m_GroupName and flushes any pending
                    // batch, even after an exception.
                    DomainUserHelper.m_RemoveUserImpersonation(m_GroupName);
                    if (m_SPDListItems.oPendingBatch != null)
                    {
                        m_SPDListItems.FlushPendingBatch();
                    }
                    // iProcessStatus holds whatever the last DownloadFile or CopySubFolders call
                    // set, so the final text reflects the last entry processed. Complete and
                    // NotStarted still show the failure text when iFailedCount is above zero.
                    if (m_SPDListItems.iProcessStatus == ExportResult.Complete || m_SPDListItems.iProcessStatus == ExportResult.NotStarted)
                    {
                        if (m_SPDListItems.iFailedCount > 0)
                        {
                            m_SPDListItems.lblExportText = bgString.GetString(125);
                        }
                        else
                        {
                            m_SPDListItems.lblExportText = bgString.GetString(126);
                        }
                    }
                    else if (m_SPDListItems.iProcessStatus == ExportResult.CouldntContinue)
                    {
                        m_SPDListItems.lblExportText = bgString.GetString(125);
                    }
                    else if (m_SPDListItems.iProcessStatus == ExportResult.InCompleteByEvalLimit)
                    {
                        m_SPDListItems.lblExportText = bgString.GetString(127);
                    }
                    else if (m_SPDListItems.iProcessStatus == ExportResult.InCompleteByCancellation)
                    {
                        m_SPDListItems.lblExportText = bgString.GetString(128);
                    }
                    m_SPDListItems.iCurrentExportCompletedPercentage = 100;
                    m_SPDListItems.UpdateProgressList();
                    m_SPDListItems.UpdateExportList();
                    m_SPDListItems.RefreshExportSummary();
                    // The metadata writer is closed only when its entry count equals the number of
                    // files copied in this run. Both counters are then reset to zero for the next
                    // export.
                    if ((m_SPDListItems.oMetadataWriter != null) && (m_SPDListItems.iMetadataEntryCount == iWritten))
                    {
                        m_SPDListItems.oMetadataWriter.Close();
                        m_SPDListItems.oMetadataWriter = null;
                        m_SPDListItems.iMetadataEntryCount = 0;
                        iWritten = 0;
                    }
                }
            }

            /// <summary>
            /// Copies one file into a destination folder and records metadata. Per-file labels and
            /// the retry code are reset first. iTotalItemCount and iLocalFileFoundCount go up
            /// before any copy, so they count attempts rather than successes.
            /// </summary>
            private void DownloadFile(string szFile, string szDestination)
            {
                string strOmitDocuments = string.Empty;

                try
                {
                    m_SPDListItems.lblExportStatusText = bgString.GetString(116);
                    m_SPDListItems.lblLocalExportText = bgString.GetString(117);
                    m_SPDListItems.lblCurrentExportTextStr = szFile;
                    m_SPDListItems.m_strCurrentURL = szFile;
                    m_SPDListItems.strDlFleExpItemStr = szFile;
                    m_SPDListItems.strCurrentFileText = Path.GetFileName(szFile);
                    m_SPDListItems.iFileProgress = 0;
                    m_SPDListItems.lblFilePathtext = szDestination;

                    m_SPDListItems.lblFileSizeValueText = bgString.GetString(48);
                    m_SPDListItems.lblFileProcessedValueText = bgString.GetString(48);
                    m_SPDListItems.lblFileDetailText = bgString.GetString(118);
                    m_SPDListItems.strCurrentItemId = "";
                    m_SPDListItems.iWebSubTaskRetryCount = 0;
                    m_SPDListItems.lblErroeMessageText = "";
                    m_SPDListItems.lblExportMessageText = "";
                    m_SPDListItems.lblExportText = "";
                    m_SPDListItems.dtCurrentStartTime = DateTime.Now;
                    m_SPDListItems.iTotalItemCount++;
                    m_SPDListItems.iLocalFileFoundCount++;
                    m_SPDListItems.lblCurrentFileExportTextStr = bgString.GetString(103);
                    m_SPDListItems.UpdateProgressList();

                    // Source creation and last-write times are read once here and used later for
                    // alternate names and metadata rows.
                    DateTime cDate = File.GetCreationTime(szFile);
                    DateTime lDate = File.GetLastWriteTime(szFile);

                    // When export is not allowed, nothing is copied or recorded in metadata, but
                    // the finally block still writes a card and sets the status.
                    if (m_SPDListItems.bExportAllowed)
                    {
                        if (m_SPDListItems.hw.FileOptions.ExportPhysicalFile)
                        {
                            if (!LocalObjectPathHandler.m_CheckDirectoryExists(szDestination))
                            {
                                LocalObjectPathHandler.CreateLocalDirectory(szDestination);
                            }
                            // The target is the destination folder plus the source file name. When
                            // it exists and masking is on, it is renamed to the generated name
                            // plus the original extension: a generated name of a_2 for
                            // D:\out\a.txt gives D:\out\a_2.txt. An empty generated name leaves
                            // only the extension as the file name.
                            strOmitDocuments = Path.Combine(szDestination, Path.GetFileName(szFile));
                            m_SPDListItems.lblFilePathtext = strOmitDocuments;
                            if (FileIOHandler.FileExists(strOmitDocuments) && m_SPDListItems.hw.FileOptions.FileMaskingOption)
                            {
                                string strAlternateFileName = GenerateAlternateFileName(strOmitDocuments, cDate, lDate);
                                strOmitDocuments = Path.Combine(Path.GetDirectoryName(strOmitDocuments), strAlternateFileName + Path.GetExtension(strOmitDocuments));
                            }

                            // Copies when the target is missing or overwrite is on.
                            // FileMode.Create truncates an existing target, and the loop copies up
                            // to 4096 bytes at a time until Read returns 0.
                            if (!FileIOHandler.FileExists(strOmitDocuments) || m_SPDListItems.hw.FileOptions.FileOverWriteOption)
                            {
                                using (FileStream responseStream = new FileStream(szFile, FileMode.Open, FileAccess.Read)) { using (FileStream writeStream = FileIOHandler.CreateFileStreamUsingCurrentCulture(strOmitDocuments, FileMode.Create, FileAccess.ReadWrite)) { byte[] resultByteStream = new byte[4096]; int contentsSize = 0; while ((contentsSize = responseStream.Read(resultByteStream, 0, 4096)) > 0) { writeStream.Write(resultByteStream, 0, contentsSize); } } }

                                // The dates are read from the source file again here, not taken
                                // from cDate and lDate.
                                if (m_SPDListItems.hw.FileOptions.RetainCreatedDate)
                                {
                                    FileIOHandler.SetFileCreationDateTime(strOmitDocuments, File.GetCreationTime(szFile));
                                }
                                if (m_SPDListItems.hw.FileOptions.RetainModifiedDate)
                                {
                                    FileIOHandler.SetFileLastModifiedDateTime(strOmitDocuments, File.GetLastWriteTime(szFile));
                                }

                                // On a successful copy the retry code is 1, the file size is added
                                // to the totals and the evaluation limit, and one statistics
                                // record is written between BeginRecord and EndRecord. iWritten is
                                // the count checked later before closing the metadata writer.
                                m_SPDListItems.lblFileSizeValueText = m_SPDListItems.GetSizeText(FileIOHandler.GetFileSize(szFile)).ToString();
                                m_SPDListItems.lblExportText = bgString.GetString(130);
                                m_SPDListItems.iLocalFileExportedCount++;
                                m_SPDListItems.iWebSubTaskRetryCount = 1;
                                m_SPDListItems.iTotalExportedCount++;
                                m_SPDListItems.iTotalFileSize += (ulong)FileIOHandler.GetFileSize(szFile);
                                iWritten++;
                                EvaluationLimit.AddExportedSize((double)FileIOHandler.GetFileSize(szFile));
                                ExportStatistics.BeginRecord();
                                ExportStatistics.AddRecord(m_SPDListItems.m_filename, m_SPDListItems.m_strExportType, (double)FileIOHandler.GetFileSize(szFile), 1, m_SPDListItems.hw.GetTaskName());
                                ExportStatistics.EndRecord();
                            }
                            else
                            {
                                // The target exists and overwrite is off, so the file is skipped
                                // with retry code 2 and counted as a file error.
                                m_SPDListItems.iFileErrorCount++;
                                m_SPDListItems.iWebSubTaskRetryCount = 2;
                                m_SPDListItems.lblExportText = bgString.GetString(131);
                            }
                        }

                        // Metadata does not depend on the physical copy. The writer is created on
                        // first use, after its directory is ensured. When physical export is off,
                        // strOmitDocuments is still empty, so the row gets an empty destination.
                        if (m_SPDListItems.hw.Metadata.CreateMetadataFile)
                        {
                            if (m_SPDListItems.oMetadataWriter == null)
                            {
                                if (!LocalObjectPathHandler.m_CheckDirectoryExists(m_SPDListItems.hw.Metadata.MetadataFileExportPath))
                                {
                                    LocalObjectPathHandler.CreateLocalDirectory(m_SPDListItems.hw.Metadata.MetadataFileExportPath);
                                }
                                m_CreateMetadataFile();
                            }

                            if (m_SPDListItems.oMetadataWriter != null)
                            {
                                CommonExcelMetadataUpdator(szFile, strOmitDocuments, cDate.ToString(), lDate.ToString());
                            }
                        }
                    }
                    else
                    {
                        m_SPDListItems.lblFilePathtext = "";
                        m_SPDListItems.lblExportText = bgString.GetString(119);
                    }

                }
                catch (Exception ex)
                {
                    // Any exception sets retry code -7 and puts the exception message into the
                    // error label, which the card in finally then reports.
                    m_SPDListItems.iWebSubTaskRetryCount = -7;
                    m_SPDListItems.lblExportText = bgString.GetString(119);
                    m_SPDListItems.lblErroeMessageText = ex.Message;
                    LogHandler.GetLogger().WriteToLog(bgString.GetString(84), bgString.GetString(132), ex.Message);
                }
                finally
                {
                    // A card is written for every file with counts 1, 1, 0, 0, whatever the
                    // outcome. The status then follows this precedence: unable to continue, then
                    // cancelled, then over the evaluation limit, then complete.
                    m_SPDListItems.ErrorandFailure();
                    m_SPDListItems.CardWriter(m_SPDListItems.lblCurrentExportTextStr, strOmitDocuments, 1, 1, 0, 0);

                    if (!m_SPDListItems.bCanContinue)
                    {
                        m_SPDListItems.iProcessStatus = ExportResult.CouldntContinue;
                    }

                    else if (m_SPDListItems.m_blnProcessCancelled)
                    {
                        m_SPDListItems.iProcessStatus = ExportResult.InCompleteByCancellation;
                    }

                    else if (!EvaluationLimit.IsWithinLimit())
                    {
                        m_SPDListItems.iProcessStatus = ExportResult.InCompleteByEvalLimit;
                    }
                    else
                    {
                        m_SPDListItems.iProcessStatus = ExportResult.Complete;
                    }
                }
            }

            /// <summary>
            /// A directory gets its top-level files copied into the export path plus the
            /// directory's name, and then its subfolders are copied recursively. Any other path is
            /// treated as a single file. Its root is removed and the rest appended by plain
            /// concatenation: root \\srv\share and path \\srv\share\a\b.txt leave \a\b.txt, so the
            /// file goes into the export path plus \a.
            /// </summary>
            private void GetSubFolderFilesRecursively(string szDocLibrary)
            {
                try
                {
                    string strFleUrlPrefix, strExpFleHdlr, strLocalFilePath;
                    if (Directory.Exists(szDocLibrary))
                    {
                        string[] spNodeNetwork;
                        strExpFleHdlr = Path.Combine(m_SPDListItems.lblFilePathtext, Path.GetFileName(szDocLibrary));
                        spNodeNetwork = Directory.GetFiles(szDocLibrary, bgString.GetString(133), SearchOption.TopDirectoryOnly);
                        foreach (string szFiles in spNodeNetwork)
                        {
                            DownloadFile(szFiles, strExpFleHdlr);
                        }
                        CopySubFolders(szDocLibrary, strExpFleHdlr);
                    }
                    else
                    {
                        strFleUrlPrefix = szDocLibrary.Replace(Path.GetPathRoot(szDocLibrary), "");
                        strLocalFilePath = m_SPDListItems.lblFilePathtext + strFleUrlPrefix;
                        DownloadFile(szDocLibrary, Path.GetDirectoryName(strLocalFilePath));
                    }
                }
                catch (Exception ex)
                {
                    m_SPDListItems.iWebSubTaskRetryCount = -7;
                    m_SPDListItems.iFileProgress = 0;
                    m_SPDListItems.lblExportText = bgString.GetString(104);
                    m_SPDListItems.ErrorandFailure();
                    m_SPDListItems.CardWriter(szDocLibrary, m_SPDListItems.lblFilePathtext, 0, 0, 0, 0);
                    LogHandler.GetLogger().WriteToLog(bgString.GetString(84), bgString.GetString(70), ex.Message);
                }
            }

            /// <summary>
            /// Depth-first copy: for each subfolder, the destination folder is created if missing,
            /// a folder card is written and its files are copied before recursing. Because szFolder
            /// is a rooted path, Path.Combine returns it unchanged, so the label and the metadata
            /// dates come from the source folder. The status is set to Complete here, and
            /// DownloadFile may override it. An exception stops the remaining folders at this level
            /// and is only logged.
            /// </summary>
            private void CopySubFolders(string szSubFolder, string szDestination)
            {
                try
                {
                    string[] szDirectories = Directory.GetDirectories(szSubFolder);
                    foreach (string szFolder in szDirectories)
                    {
                        string szFolderDestination = Path.Combine(szDestination, Path.GetFileName(szFolder));
                        m_SPDListItems.lblCurrentExportTextStr = Path.Combine(m_SPDListItems.lblCurrentExportTextStr, szFolder);
                        m_SPDListItems.iLocalFolderExportedCount = 1;
                        if (!Directory.Exists(szFolderDestination))
                        {
                            Directory.CreateDirectory(szFolderDestination);
                            m_SPDListItems.lblExportText = bgString.GetString(135);
                        }
                        else
                        {
                            m_SPDListItems.lblExportText = bgString.GetString(19);
                        }
                        if (m_SPDListItems.hw.Metadata.CreateMetadataFile)
                        {
                            CommonExcelMetadataUpdator(m_SPDListItems.lblCurrentExportTextStr, szFolderDestination, Directory.GetCreationTime(m_SPDListItems.lblCurrentExportTextStr).ToString(), Directory.GetLastWriteTime(m_SPDListItems.lblCurrentExportTextStr).ToString());
                        }
                        m_SPDListItems.ErrorandFailure();
                        m_SPDListItems.CardWriter(m_SPDListItems.lblCurrentExportTextStr, szFolderDestination, 1, 1, 0, 0);
                        m_SPDListItems.iProcessStatus = ExportResult.Complete;
                        string[] szFiles = Directory.GetFiles(szFolder, bgString.GetString(133));
                        foreach (string _fileName in szFiles)
                        {
                            DownloadFile(_fileName, szFolderDestination);
                        }
                        m_SPDListItems.iLocalFolderFoundCount++;
                        CopySubFolders(szFolder, szFolderDestination);
                    }
                }
                catch (Exception ex)
                {
                    LogHandler.GetLogger().WriteToLog(bgString.GetString(84), bgString.GetString(71), ex.Message);
                }
            }

            /// <summary>
            /// First tries to impersonate the path root with no credentials and returns true on
            /// success. Otherwise it reads the saved credential file for the current user key from
            /// the application data path. The first row whose domain column contains the root,
            /// compared case-insensitively, supplies a decrypted credential for a second attempt.
            /// No file or no matching row sets the failure labels and returns false. m_GroupName is
            /// set before any attempt so the caller's finally can undo it.
            /// </summary>
            private bool IsFolderCyclingPermission(string url, ref string strParentFolderCredentialsMapped)
            {
                bool isAuthenticationValid = false;
                DataColumn domainName; DataColumn userName;
                DataTable dtble; string tempCreFile; string FileName; DataSet credentialFile;
                IEnumerable<DataRow> dataRows; DataRow dtrow;
                NetworkCredential _credential;
                domainName = new DataColumn(bgString.GetString(229), Type.GetType(bgString.GetString(230)));
                userName = new DataColumn(bgString.GetString(231), Type.GetType(bgString.GetString(230)));
                m_GroupName = string.Empty;
                try
                {
                    dtble = new DataTable(bgString.GetString(232));
                    dtble.Columns.AddRange(new DataColumn[] { domainName, userName });
                    // The domain column is the primary key, so the file is expected to hold one
                    // row per domain value.
                    dtble.PrimaryKey = new DataColumn[] { domainName };

                    FileName = String.Format(bgString.GetString(233), ApplicationPaths.GetUserKey());
                    tempCreFile = Path.Combine(ApplicationPaths.GetApplicationDataPath(), FileName);
                    credentialFile = new DataSet();

                    m_GroupName = Path.GetPathRoot(url);
                    isAuthenticationValid = DomainUserHelper.m_ImpersonateUser(m_GroupName, null, null, ref strParentFolderCredentialsMapped, false);
                    if (!isAuthenticationValid)
                    {
                        if (File.Exists(tempCreFile))
                        {
                            // The table is added only when the file exists, so Tables.Count is
                            // zero when there is no file.
                            credentialFile.Tables.Add(dtble);
                            credentialFile.ReadXml(tempCreFile);
                        }
                        if (credentialFile.Tables.Count > 0)
                        {
                            var sourceDepPath = m_GroupName;
                            // Contains matching means a stored entry that only includes the root
                            // as part of a longer value also matches. The loop keeps the first
                            // match in table order.
                            dataRows = credentialFile.Tables[bgString.GetString(232)].AsEnumerable().Where<DataRow>((rows) => rows.Field<string>(bgString.GetString(229)).ToLower().Contains(sourceDepPath.ToLower()));
                            dtrow = null;
                            foreach (DataRow thirdRow in dataRows)
                            {
                                dtrow = thirdRow;
                                break;
                            }
                            if (dtrow != null)
                            {
                                _credential = (NetworkCredential)DecryptionHelper.DecryptCredential(dtrow[bgString.GetString(231)].ToString());
                                isAuthenticationValid = DomainUserHelper.m_ImpersonateUser(m_GroupName, _credential.Domain + bgString.GetString(120) + _credential.UserName, _credential.Password, ref strParentFolderCredentialsMapped, false);
                            }
                            else
                            {
                                m_SPDListItems.lblExportText = bgString.GetString(114);
                                m_SPDListItems.lblErroeMessageText = bgString.GetString(115);
                            }
                        }
                        else
                        {
                            m_SPDListItems.lblExportText = bgString.GetString(114);
                            m_SPDListItems.lblErroeMessageText = bgString.GetString(115);
                        }
                    }
                    else
                    {
                        return true;
                    }

                }
                catch (Exception ex)
                {
                    m_SPDListItems.lblExportText = ex.Message;
                    LogHandler.GetLogger().WriteToLog(bgString.GetString(84), bgString.GetString(73), ex.Message);
                }
                return isAuthenticationValid;
            }

            /// <summary>
            /// Returns an empty string when no template is set or any step throws. The caller adds
            /// the extension. The placeholders are replaced in a fixed order: current time, profile
            /// name, a new GUID, created date, modified date, original base name, then one fixed
            /// replacement.
            /// </summary>
            private string GenerateAlternateFileName(string ImmCheck, DateTime createdDate, DateTime modifiedDate)
            {
                string rowsFetched = string.Empty;
                try
                {
                    if (!string.IsNullOrEmpty(m_SPDListItems.hw.FileOptions.AlternateFileName))
                    {
                        rowsFetched = m_SPDListItems.hw.FileOptions.AlternateFileName;
                        rowsFetched = rowsFetched.Replace(bgString.GetString(236), System.DateTime.Now.ToString(bgString.GetString(246)));
                        rowsFetched = rowsFetched.Replace(bgString.GetString(237), m_SPDListItems.hw.GetProfileName());
                        rowsFetched = rowsFetched.Replace(bgString.GetString(238), Guid.NewGuid().ToString(bgString.GetString(247)));
                        rowsFetched = rowsFetched.Replace(bgString.GetString(239), createdDate.ToString(bgString.GetString(246)));
                        rowsFetched = rowsFetched.Replace(bgString.GetString(240), modifiedDate.ToString(bgString.GetString(246)));
                        rowsFetched = rowsFetched.Replace(bgString.GetString(241), Path.GetFileNameWithoutExtension(ImmCheck));
                        rowsFetched = rowsFetched.Replace(bgString.GetString(242), bgString.GetString(134));
                        // When the counter placeholder is present, counters from 1 upwards are
                        // tried until the formatted path does not exist. If names with 1 and 2
                        // exist but not with 3, the template with 3 is returned without directory
                        // or extension.
                        if (rowsFetched.Contains(bgString.GetString(243)))
                        {
                            var fileCounter = 1;
                            rowsFetched = rowsFetched.Replace(bgString.GetString(243), bgString.GetString(244));
                            var probableLatest = rowsFetched.Replace(bgString.GetString(244), fileCounter.ToString());
                            var probableFileName = String.Format(bgString.GetString(245), Path.GetDirectoryName(ImmCheck), probableLatest, Path.GetExtension(ImmCheck));
                            while (FileIOHandler.FileExists(probableFileName))
                            {
                                fileCounter = fileCounter + 1;
                                probableLatest = rowsFetched.Replace(bgString.GetString(244), fileCounter.ToString());
                                probableFileName = String.Format(bgString.GetString(245), Path.GetDirectoryName(probableFileName), probableLatest, Path.GetExtension(ImmCheck));
                            }
                            rowsFetched = probableLatest;
                        }
                    }
                }
                catch (Exception e)
                {
                    LogHandler.GetLogger().WriteToLog(bgString.GetString(84), bgString.GetString(82), e.Message);
                }
                return rowsFetched;
            }
        }
    }
}
#endregion
