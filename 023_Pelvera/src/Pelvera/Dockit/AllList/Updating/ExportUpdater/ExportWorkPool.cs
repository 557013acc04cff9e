/*
 * Builds the export pool's bookkeeping and drives per-item export. UpdateExportedListMembers sends
 * collected fill-in choice values back to a list through the list web service. CreateLibrarySchema
 * and ExportSchemaInitialize record each library, its content types, sync columns and column
 * mappings in the in-memory LibrarySettings tables, keyed by library URL. ExportStatisticsResults
 * and WriteWorkPoolSchema write those tables and per-list statistics as XML files into
 * resultFolder. Three nested collectors receive server results one at a time: two export list
 * items or documents, and one gathers folders, all through the owning pool's currentTask.
 */
using System;
using System.Collections.Generic;
using System.Text;

using System.IO;
using System.Data;

using System.Collections.Specialized;

using System.Xml;
using System.Web;

using Pelvera.DocKIT.AllList.Updating.Common;
using Pelvera.DocKIT.AllList.Updating.Collection;
using Pelvera.DocKIT.AllList.Updating.Processing;

using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;

using Pelvera.Windows.Application.Text;
using Pelvera.Windows.Application.Logging;


namespace Pelvera.DocKIT.AllList.Updating.ExportUpdater
{
    public partial class ExportWorkPool : WorkPool, IExportWorkPool
    {

        /// <summary>
        /// Adds the collected choice values for each qualifying field and sends them in one
        /// UpdateList call. A field's entry is its schema attributes, its choices and its default
        /// value. The method returns without a call when no field qualifies. Every failure is
        /// logged and never rethrown.
        /// </summary>
        private void UpdateExportedListMembers(ListFieldUpdateInfo updateInfo, System.Net.ICredentials credentials)
        {
            ListManagement.Lists listService = null;
            XmlDocument updateDocument = null;
            XmlNode updateNode = null;
            try
            {
                // With no update info or no collected fields there is nothing to send, so the web
                // service proxy is never created.
                if (updateInfo != null && updateInfo.fieleNamesColl.Keys.Count > 0)
                {
                    listService = new ListManagement.Lists();
                    // The service address is the list's server URL with a fixed service path
                    // appended directly. No separator is inserted between them.
                    listService.Url = String.Concat(updateInfo.listDefinition.GetServerContext().GetServerUrl(), ExportServices.LISTWSURL);
                    listService.Credentials = credentials;

                    updateDocument = new XmlDocument();
                    // The element is created with an empty namespace. Its children come only from
                    // the InnerXml assignment further down.
                    updateNode = updateDocument.CreateNode(XmlNodeType.Element, ExportServices.LISTUPDATENODENAME, "");

                    StringBuilder fieldDoc = new StringBuilder();

                    // Numbers the field entries from 1. Only fields that pass the fill-in filter
                    // take a number, so if the second of three fields is filtered out, the
                    // remaining two get 1 and 2.
                    int fieldCounter = 1;

                    foreach (DataFieldWrapper field in updateInfo.fieleNamesColl.Keys)
                    {

                        // The global fill-in setting decides which fields are included. All takes
                        // every collected field. VisibleInForms takes only fields visible in
                        // forms. Any other setting skips every field, which leaves fieldDoc empty.
                        if (GlobalConfiguration.Metadata.AllowFillInSettings == FillInFieldAppendType.All || (GlobalConfiguration.Metadata.AllowFillInSettings == FillInFieldAppendType.VisibleInForms && field.IsVisibleInForms() && field.IsVisibleInForms()))
                        {

                            StringCollection fieldChoices = updateInfo.fieleNamesColl[field];
                            fieldDoc.Append(String.Concat(ExportServices.FIELDNODENAME, fieldCounter++, ExportServices.FIELDATTRIBUTES));
                            XmlElement fieldSchema = field.ToXmlElmFieldSchema();
                            fieldDoc.Append(ExportServices.ATTRNODESTART);

                            // Each schema attribute is copied as name=quoted value followed by a
                            // space, so the server sees the field's current definition together
                            // with the new choices.
                            foreach (XmlAttribute attribute in fieldSchema.Attributes)
                            {
                                fieldDoc.Append(String.Concat(attribute.Name, ExportServices.EQUALS, StringFormat.Quotes(attribute.Value), ExportServices.SPACE));
                            }
                            fieldDoc.Append(ExportServices.ATTRDONE);

                            fieldDoc.Append(ExportServices.CHOICECLOSEMARK);

                            foreach (string choice in fieldChoices)
                            {
                                // Choice text is HTML-encoded so that characters such as < or & in
                                // a user-entered value cannot break the XML parsed at the InnerXml
                                // assignment.
                                fieldDoc.Append(String.Concat(ExportServices.CHOICE, HttpUtility.HtmlEncode(choice), ExportServices.CHOICEOPENMARK));
                            }

                            fieldDoc.Append(ExportServices.CHOICEATTRDONE);
                            // Only an existing default child element is carried over, with its
                            // text encoded in the same way as the choices.
                            XmlNode defaultNode = fieldSchema[ExportServices.DEFAULTNODENAME];
                            if (defaultNode != null)
                            {
                                fieldDoc.Append(String.Concat(ExportServices.DEFAULTNODEOPEN, HttpUtility.HtmlEncode(defaultNode.InnerText), ExportServices.DEFAULTNODECLOSE));
                            }
                            fieldDoc.Append(ExportServices.CHOICECOMPLETE);


                            fieldDoc.Append(ExportServices.FIELDOPCLOSE);
                        }

                    }



                    // An empty builder means no field qualified. The update is skipped rather than
                    // sent with no fields.
                    if (fieldDoc.Length > 0)
                    {
                        // Setting InnerXml parses the whole fragment at once. Malformed text
                        // throws an XmlException here, before any server call, and the general
                        // catch logs it.
                        updateNode.InnerXml = fieldDoc.ToString();


                        // The list is addressed by its GUID and current version. The field node is
                        // the only non-null node argument.
                        listService.UpdateList(updateInfo.listDefinition.GetId().ToString(), null, null, updateNode, null, updateInfo.listDefinition.GetVersion().ToString());
                    }
                }
            }
            catch (System.Web.Services.Protocols.SoapException soapException)
            {
                // A SOAP fault carries the server's own error text in Detail. That text is logged
                // when present, and the generic message otherwise.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.SOURCE, ExportServices.FAILED_NEW_LIST_FIELD, soapException.Detail != null ? soapException.Detail.InnerText : soapException.Message);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.SOURCE, ExportServices.FAILED_NEW_LIST_FIELD, ex.Message);
            }
            finally
            {
                // The proxy is disposed on every path, including early failures, because it is
                // created inside the try block.
                if (listService != null)
                {
                    listService.Dispose();
                    listService = null;
                }

                updateDocument = null;
                updateNode = null;
            }
        }

        /// <summary>
        /// Adds a library row, its content-type rows and its sync-column rows, but only the first
        /// time a library URL is seen. Later calls for the same URL find the row and add nothing.
        /// </summary>
        private void CreateLibrarySchema(LibraryInfo library)
        {
            Schema.LibrarySettings.LibraryRow libraryRow = null;
            try
            {
                // Rows.Find looks up by the table's primary key, here the library URL. Without a
                // primary key on the table Find throws, and the catch below logs it.
                libraryRow = libraryTable.Rows.Find(library.GetUrl()) as Schema.LibrarySettings.LibraryRow;
                if (libraryRow == null)
                {
                    libraryRow = libraryTable.AddLibraryRow(library.GetUrl(), library.GetTitle(), library.GetEnableModeration(), library.GetEnableVersioning(), library.GetEnableMinorVersions(), library.GetBaseType().ToString(), library.IsHidden(), CREATED);

                    // The first content type returned by the library is stored as the default and
                    // every later one is not. With three content types the flags are true, false,
                    // false.
                    bool isDefault = true;
                    foreach (DataContentType contentType in library.GetContentTypes())
                    {
                        contentTypeTable.AddContentTypeRow(libraryRow, contentType.ContentTypeId, isDefault);
                        isDefault = false;
                    }


                    foreach (DataFieldWrapper field in library.GetFields())
                    {
                        // Only fields marked as sync fields become column rows. All other fields
                        // of the library are left out of the schema.
                        if (field.IsSyncField())
                        {

                            libraryColumnTable.AddLibraryColumnRow(libraryRow, field.GetFieldName(), field.GetFieldType(), true, field.IsRequired());
                        }
                    }


                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.SOURCE, ExportServices.CREATE_LIBRARY_TABLE_ERROR, new object[] { library.GetUrl(), ex.Message });
            }
            finally
            {
                // These commits run even after a failure. Any rows already added stay accepted and
                // are not rolled back.
                libraryTable.AcceptChanges();
                contentTypeTable.AcceptChanges();
                libraryRow = null;
            }
        }

        /// <summary>
        /// Records an export pair for the library URL, once. On the first call it also builds the
        /// library schema and one associated-field row per mapped data column. On every call it
        /// updates the pair's remarks and content-type sources.
        /// </summary>
        private void ExportSchemaInitialize(LibraryInfo library)
        {

            Schema.LibrarySettings.ExportLibraryPairRow exportLibraryPair = null;
            try
            {
                // The pair table is keyed by library URL as well, so a second call for the same
                // library reuses the existing pair.
                exportLibraryPair = exportLibraryPairTable.Rows.Find(library.GetUrl()) as Schema.LibrarySettings.ExportLibraryPairRow;
                if (exportLibraryPair == null)
                {
                    exportLibraryPair = exportLibraryPairTable.AddExportLibraryPairRow(library.GetUrl(), statusMessage);

                    // Library rows are created at the same time as a new pair. A library seen
                    // first here always ends up with both a pair and library rows.
                    CreateLibrarySchema(library);


                    if (columnMapping != null)
                    {
                        DataFieldWrapper mappedField;
                        foreach (DataColumn dcol in columnMapping.fieldMap.Keys)
                        {
                            mappedField = null;
                            // Each column has its own try block, so one bad mapping is logged and
                            // the remaining columns are still processed.
                            try
                            {
                                mappedField = columnMapping.fieldMap[dcol];
                                if (mappedField != null)
                                {

                                    // A mapped column records the target field's name, type and
                                    // required flag, with the mapped flag true and an order value
                                    // of 1.
                                    associatedFieldTable.AddAssociatedFieldRow(exportLibraryPair, dcol.ColumnName, ExportServices.SYSTEM_FIELD, mappedField.GetFieldName(), mappedField.GetFieldType(), true, mappedField.IsRequired(), 1);
                                }
                                else
                                {

                                    // An unmapped column whose name equals the no-type field name,
                                    // compared case-insensitively with the invariant culture, gets
                                    // no row at all.
                                    if (string.Compare(ExportServices.NOTYPEFIELD, dcol.ColumnName, true, System.Globalization.CultureInfo.InvariantCulture) == 0)
                                    {
                                        continue;
                                    }

                                    // Any other unmapped column is still recorded, with an empty
                                    // field name and type and both flags false, so the table lists
                                    // every source column.
                                    associatedFieldTable.AddAssociatedFieldRow(exportLibraryPair, dcol.ColumnName, ExportServices.SYSTEM_FIELD, "", "", false, false, 1);
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.SOURCE, ExportServices.CREATE_LIBRARY_TABLE_ERROR, ex.Message);
                            }
                            finally
                            {
                                associatedFieldTable.AcceptChanges();
                            }
                        }
                    }
                }
                // This block runs for pairs that were just added and for pairs found earlier, so
                // Remarks always takes the current statusMessage.
                if (exportLibraryPair != null)
                {
                    exportLibraryPair.Remarks = statusMessage;
                    exportLibraryPair.AcceptChanges();

                    if (columnMapping != null)
                    {
                        // Each content-type source is stored as its integer enum value next to the
                        // content type key.
                        foreach (KeyValuePair<string, ProcessManagement.ContentTypeSource> contentTypeSource in columnMapping.contentTypeSources)
                        {
                            externalContentTypeTable.AddExternalContentTypeRow(exportLibraryPair, contentTypeSource.Key, (int)contentTypeSource.Value);
                        }
                    }

                    externalContentTypeTable.AcceptChanges();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.SOURCE, ExportServices.CREATE_LIBRARY_TABLE_ERROR, ex.Message);
            }
            finally
            {
                // Committing in finally keeps the pair table accepted even when the body threw
                // after adding a row.
                exportLibraryPairTable.AcceptChanges();
                exportLibraryPair = null;
            }

        }

        /// <summary>
        /// Serializes the whole work pool schema DataSet to a fixed file name in resultFolder. A
        /// write failure is logged and not rethrown.
        /// </summary>
        private void WriteWorkPoolSchema()
        {
            XmlTextWriter schemaWriter = null;
            try
            {
                // The file name is appended directly to resultFolder, and the writer uses UTF-16
                // encoding.
                schemaWriter = new XmlTextWriter(String.Concat(resultFolder, ExportServices.WORKPOOL_SCHEMA_FILENAME), System.Text.Encoding.Unicode);

                workPoolSchema.WriteXml(schemaWriter);
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.WORK_PROCESS_EXPORT_JOB, ExportServices.WORKPOOL_WRITE_ERR, ex.Message);

            }
            finally
            {
                // Flush and Close run only when the writer was created. If the constructor failed,
                // for example on a missing folder, there is nothing to close.
                if (schemaWriter != null)
                {
                    schemaWriter.Flush();
                    schemaWriter.Close();
                    schemaWriter = null;
                }
            }
        }

        /// <summary>
        /// Creates a fresh result DataSet and caches its two tables. It must run before
        /// ExportStatisticsResults, whose table access would otherwise fail and only be logged.
        /// </summary>
        private void ExportStatisticsinitialize()
        {
            exportResult = new Schema.ExportProcessResult();
            taskProcessDetails = exportResult.TaskProcessDetails;
            listProcessStatistics = exportResult.ListProcessStatistics;
        }

        /// <summary>
        /// Updates the statistics row for the current list and rewrites the whole results file. It
        /// adds a new row when the list changes and otherwise overwrites the last row in place.
        /// </summary>
        private void ExportStatisticsResults()
        {
            string listName = string.Empty;
            try
            {
                if (currentTask != null)
                {
                    listName = currentTask.GetUrl();
                }
                else
                {
                    listName = string.Empty;
                }

                // A new row is added when none exists yet or when the list URL differs, ignoring
                // case, from the last one. For calls on lists A, A, B, A this gives rows A, B and
                // then a second row for A.
                if (statisticsRow == null || String.Compare(listName, lastListName, true) != 0)
                {
                    statisticsRow = listProcessStatistics.AddListProcessStatisticsRow(exportId.ToString(), taskID, taskName, listName,
                            ProcTime, totalItemCount, processedItemCount, failedItemCount, skippedItemCount, folderCount, fileCount, versionCount, warningCount, errorCount, duration, statusMessage, (int)taskServer, totalSize, errorType, logFileName);
                    lastTaskID = taskID;
                    lastListName = listName;
                }
                else
                {
                    // Replacing ItemArray overwrites every column of the existing row at once. The
                    // array order must match the table's column order exactly.
                    statisticsRow.ItemArray = new object[] { exportId, taskID, taskName, listName, ProcTime, totalItemCount, processedItemCount, failedItemCount, skippedItemCount, folderCount, fileCount, versionCount, warningCount, errorCount, duration, statusMessage, taskServer, totalSize, errorType, logFileName };
                }

                // Accepting changes before serializing keeps the row state unchanged, so the
                // written file holds plain current values.
                listProcessStatistics.AcceptChanges();

                XmlTextWriter resultWriter = null;
                try
                {
                    // Every call re-creates the results file from the full DataSet. The file
                    // always holds all rows so far, not only the latest one.
                    resultWriter = new XmlTextWriter(String.Concat(resultFolder, ExportServices.FILENAME_EXPORT_RESULTS), System.Text.Encoding.Unicode);

                    exportResult.WriteXml(resultWriter);
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.WORK_PROCESS_EXPORT_JOB, ExportServices.EXPORT_RESULTS_WRITE_ERR, ex.Message);
                }
                finally
                {
                    if (resultWriter != null)
                    {
                        resultWriter.Flush();
                        resultWriter.Close();
                        resultWriter = null;
                    }
                }

            }
            catch (Exception ex)
            {
                // Errors while building the row are logged here under a different source from the
                // file-write errors caught above.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.EXPORT_JOB, ExportServices.EXPORT_RESULTS_WRITE_ERR, ex.Message);
            }

        }

        /// <summary>
        /// Logs the domain-qualified account name, replaces userName with the MD5 string computed
        /// from userIdentity, and then runs the user cleanup procedure. The procedure runs even
        /// when hashing failed.
        /// </summary>
        void UpdateClientCacheSetting()
        {
            // The format is domain, separator, user, taken from the account the process runs
            // under.
            userName = String.Concat(Environment.UserDomainName, ExportServices.DOMAIN_SEPARATOR, Environment.UserName);

            try
            {

                ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.SOURCE, ExportServices.USERTEXT, new Object[] { ExportServices.USERNAME, userName });

                // From this point userName holds the hash text. If hashing throws, userName keeps
                // the plain domain and user text, and that value is passed to cleanup.
                userName = ComputeMD5HashString(userIdentity);

                ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.SOURCE, ExportServices.USERTEXT, new Object[] { ExportServices.USERMD5, userName });
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.EXPORT_JOB, ExportServices.USERERROR, ex.Message);
               
            }
            finally
            {
                // The cleanup call has its own try block, so a database failure is logged and
                // never escapes from finally.
                try 
                {
                    databaseHelper.ExecuteProcedure(userName, ExportServices.PROCEDURECLEANUPUSR);
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.EXPORT_JOB, ExportServices.USERERROR, new Object[] { ExportServices.PROCEDURECLEANUPERROR, ex.Message });
                }
            }

        }



        /// <summary>
        /// Returns true for a file that lacks the System attribute and has a parent directory.
        /// </summary>
        private static bool IsNonSystemFile(FileInfo file)
        {
            return (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null;
        }

        /// <summary>
        /// FileInfo.Length throws when the file does not exist or is a directory, and this method
        /// does not catch it.
        /// </summary>
        private static long GetFileLength(FileInfo file)
        {
            return file.Length;

        }

        /// <summary>
        /// Applies the same test as IsNonSystemFile: no System attribute and a non-null directory.
        /// </summary>
        private static bool IsExportableFile(FileInfo file)
        {

            return (file.Attributes & FileAttributes.System) != FileAttributes.System && file.Directory != null;
        }

        /// <summary>
        /// Returns the byte length of the file, with the same throwing behaviour as GetFileLength.
        /// </summary>
        private static long GetExportFileLength(FileInfo file)
        {
            return file.Length;

        }

        private partial class ExportListItemCollector : ICollector, INextCollector, IViewCollector, ICollectResultHandler, ICollectNotification
        {

            /// <summary>
            /// Captures the source's server URL, relative URL and list GUID, plus the owner's
            /// current task and its server context, at construction time. The collector keeps using
            /// those even if the pool later moves to another task. The view query string starts
            /// empty.
            /// </summary>
            internal ExportListItemCollector(ExportWorkPool owner, DataRowExtractResultClass listSource, double progress)
            {
                workPool = owner; source = listSource;
                url = listSource.GetServerContext().GetServerUrl();
                relativeUrl = listSource.GetRelativeUrl();
                listGuid = listSource.GetListDefinition().GetId();
                serverContext = workPool.currentTask.GetServerContext();
                task = workPool.currentTask;
                viewQuery = new ExportRequestResult.ExportViewQuery();
                viewQuery.SetQueryString("");
            }

            ~ExportListItemCollector()
            {
                serverContext = null;
                task = null;
                viewQuery = null;

            }

            #region INextCollector Members


            /// <summary>
            /// False means this collector receives list items and not only folders.
            /// </summary>
            public bool CollectFolderOnly
            {
                get
                {
                    return false;
                }
            }

            public void OnPrepareCollect()
            {

            }

            public string RelativeUrl
            {
                get
                {
                    return relativeUrl;
                }
            }

            /// <summary>
            /// An empty GUID means no named view is used. Items are selected through ViewQuery
            /// alone.
            /// </summary>
            public Guid ViewGuid
            {
                get
                {
                    return Guid.Empty;
                }
            }

            public ExportRequestResult.ExportViewQuery ViewQuery
            {
                get { return viewQuery; }
            }

            public Guid ListGuid
            {
                get { return listGuid; }
            }

            public string Url
            {
                get { return url; }
            }

            /// <summary>
            /// Becomes true once a single item export reports an exception, which tells the caller
            /// to stop collecting.
            /// </summary>
            public bool NoMoreItem
            {
                get { return noMoreItem; }
            }

            /// <summary>
            /// Exports one collected item. Lists with base type 1 go through ExportDocument; any
            /// other base type goes through ExportListItem with index 0. A reported export
            /// exception queues a stop request. A thrown exception also marks the pool's task as
            /// failed and stops it.
            /// </summary>
            public void OnCollect(DocKITServerResult serverResult)
            {
                ExportServerResult exportResult = (ExportServerResult)serverResult;

                bool succeeded = true;
                ExportSettings.SiteContext siteContext = null;
                ExportRequestResult.ExportTask exportTask = null;

                RemoteObjectType objectType = RemoteObjectType.List;

                try
                {
                    succeeded = true;

                    // When the pool is no longer active, a stop request is queued on the server
                    // context captured at construction, and the item is not exported.
                    if (workPool.Active == false)
                    {
                        serverContext.RequestManager.AddActions(RequestType.StopMetaDataExport);
                        return;
                    }

                    try
                    {
                        // The object type is resolved from the source URL before the item is
                        // exported.
                        task.ResolveObjectType(source.GetUrl(), ref objectType);

                        if (source.GetListDefinition().GetBaseType() != 1)
                        {
                            exportTask = task.ExportListItem(exportResult.GetItemId(), exportResult.GetItemUrl(), 0);

                            // A reported exception does not throw. It queues a stop and sets
                            // noMoreItem, so collection ends after this item without marking the
                            // task failed.
                            if (exportTask.HasException() == true)
                            {
                                task.GetServerContext().RequestManager.AddActions(RequestType.StopMetaDataExport);
                                noMoreItem = true;
                            }

                        }
                        else
                        {

                            siteContext = task.ExportDocument(exportResult.GetItemId(), exportResult.GetItemUrl());


                            if (siteContext.HasException() == true)
                            {
                                task.GetServerContext().RequestManager.AddActions(RequestType.StopMetaDataExport);
                                noMoreItem = true;
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        // Sets the pool's status code, message and failure text. StopTask is then
                        // called in finally, after the export results are disposed.
                        succeeded = false;
                        workPool.taskStatus = -11;
                        workPool.statusMessage = ExportServices.LISTITEMOPERATIONERROR;
                        workPool.TaskFailedMessage = ex.Message;
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.SOURCE, ExportServices.LISTITEMSERVERERRMESSAGE, ex.Message);
                    }
                    finally
                    {
                        if (siteContext != null) { siteContext.Dispose(); siteContext = null; }
                        if (exportTask != null) { exportTask.Dispose(); exportTask = null; }

                        // StopTask runs only after a thrown exception, never after a reported
                        // HasException result.
                        if (succeeded == false)
                        {
                            workPool.StopTask();
                        }

                    }

                    // A progress line is logged whenever the pool's processed count is a multiple
                    // of 100. That includes 0, so while the count stays at 0 every item logs. At
                    // 200 it logs, at 250 it does not.
                    if (workPool.processedItemCount % 100 == 0)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.SOURCE, ExportServices.NORMALLOGLEVEL, String.Concat(ExportServices.TASKWORKED, workPool.processedItemCount.ToString()));
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.SOURCE, ExportServices.LISTMEMBERSERVERERROR, ex.Message);
                }

            }

            public int PageSize
            {
                get { return itemPageSize; }
            }

            public void OnEndCollect(ListItemCollectState state)
            {

            }

            public RequestResultType CollectResultType
            {
                get
                {
                    return RequestResultType.Xml;
                }
            }

            public void OnIgnore(DocKITServerResult result)
            {

            }

            public void OnNotify(NotificationEventType notificationEventType)
            {

            }

            #endregion

        }

        private partial class ListExportMemberCollector : ICollector, INextCollector, IViewCollector, ICollectResultHandler, ICollectNotification
        {

            /// <summary>
            /// Sets up an item collector over the whole list. Servers at the 2010 level or later
            /// get the recursive view query; older servers get the item query.
            /// </summary>
            internal ListExportMemberCollector(ExportWorkPool owner, DataRowExtractResultClass listSource, bool exportListItemsRead)
            {
                collectListMemberNames = true;
                url = string.Empty;
                relativeUrl = string.Empty;

                workPool = owner;

                url = listSource.GetServerContext().GetServerUrl();
                relativeUrl = listSource.GetRelativeUrl();
                listGuid = listSource.GetListDefinition().GetId();

                collectListMemberNames = exportListItemsRead;

                viewQuery = new ExportRequestResult.ExportViewQuery();

                // The version is read from the pool's current task, not from listSource, so both
                // must refer to the same server.
                if (workPool.currentTask.GetServerContext().GetVersion().GetServerVersion() >= SharePointVersion.SharePoint2010)
                {
                    viewQuery.SetQueryString(ExportServices.RECURSIVE_VIEW_QUERY);
                }
                else
                {
                    viewQuery.SetQueryString(ExportServices.ITEM_VIEW_QUERY);
                }



            }

            /// <summary>
            /// Same as the first constructor but with a caller-supplied query. The relative URL is
            /// derived by cutting the server URL out of the list URL.
            /// </summary>
            internal ListExportMemberCollector(ExportWorkPool owner, DataRowExtractResultClass listSource, string queryText, bool exportListItemsRead)
            {
                collectListMemberNames = true;
                url = string.Empty;
                relativeUrl = string.Empty;

                workPool = owner;

                url = listSource.GetServerContext().GetServerUrl();
                relativeUrl = listSource.GetUrl().Replace(listSource.GetServerContext().GetServerUrl(), String.Empty);
                listGuid = listSource.GetListDefinition().GetId();

                collectListMemberNames = exportListItemsRead;
                viewQuery = new ExportRequestResult.ExportViewQuery();

                // The custom query is used only on servers at the 2010 level or later. Older
                // servers always get the fixed item query and ignore queryText.
                if (workPool.currentTask.GetServerContext().GetVersion().GetServerVersion() >= SharePointVersion.SharePoint2010)
                {
                    viewQuery.SetQueryString(queryText);
                }
                else
                {
                    viewQuery.SetQueryString(ExportServices.ITEM_VIEW_QUERY);
                }

            }

            ~ListExportMemberCollector()
            {
                viewQuery = null;
            }

            #region INextCollector Members


            public bool CollectFolderOnly
            {
                get
                {
                    return false;
                }
            }

            public void OnPrepareCollect()
            {

            }

            public string RelativeUrl
            {
                get
                {
                    return relativeUrl;
                }
            }

            public Guid ViewGuid
            {
                get
                {
                    return Guid.Empty;
                }
            }

            public ExportRequestResult.ExportViewQuery ViewQuery
            {
                get { return viewQuery; }
            }

            public Guid ListGuid
            {
                get { return listGuid; }
            }

            public string Url
            {
                get { return url; }
            }

            /// <summary>
            /// Exports one non-folder item through the pool's current task. An item failure is
            /// reported only when collectListMemberNames is set. A thrown exception fails and stops
            /// the task.
            /// </summary>
            public void OnCollect(DocKITServerResult serverResult)
            {
                ExportServerResult exportResult = (ExportServerResult)serverResult;

                bool succeeded = true;

                ExportRequestResult.ExportTask exportTask = null;

                // Folder results are ignored entirely: they are neither exported nor counted in
                // the progress log.
                if (exportResult.IsFolder() == false)
                {
                    try
                    {
                        succeeded = true;

                        if (workPool.Active == false)
                        {
                            workPool.currentTask.GetServerContext().RequestManager.AddActions(RequestType.StopMetaDataExport);
                            return;
                        }


                        try
                        {
                            string itemIndexText = exportResult.GetItemIndex();
                            int itemIndex = 0;
                            int.TryParse(itemIndexText, out itemIndex);

                            // Servers at the 2007 level or earlier export from the raw item XML
                            // node. Newer servers export by id, URL and numeric item index.
                            if (workPool.currentTask.GetServerContext().GetVersion().GetServerVersion() <= SharePointVersion.SharePoint2007)
                            {
                                exportTask = workPool.currentTask.ExportLegacyListItem(exportResult.GetItemNode());
                            }
                            else
                            {
                                // int.Parse with the invariant culture throws FormatException on a
                                // non-numeric index. The catch below then fails and stops the
                                // task.
                                exportTask = workPool.currentTask.ExportListItem(exportResult.GetItemId(), exportResult.GetItemUrl(), int.Parse(exportResult.GetItemIndex(), System.Globalization.CultureInfo.InvariantCulture));
                            }

                            // A reported failure here neither stops the export nor sets a
                            // no-more-item flag. It is only recorded through ReportFailedItem, and
                            // only when collectListMemberNames is true.
                            if (collectListMemberNames && exportTask.HasException())
                            {
                                workPool.ReportFailedItem(workPool.exportContext, exportTask, exportTask.GetUrl());

                            }


                        }
                        catch (Exception ex)
                        {
                            succeeded = false;
                            workPool.taskStatus = -11;
                            workPool.statusMessage = ExportServices.LISTITEMOPERATIONERROR;
                            workPool.TaskFailedMessage = ex.Message;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.SOURCE, ExportServices.LISTITEMSERVERERRMESSAGE, ex.Message);
                        }
                        finally
                        {

                            if (exportTask != null) { exportTask.Dispose(); exportTask = null; }

                            if (succeeded == false)
                            {
                                workPool.StopTask();
                            }

                        }

                        // Logs the same every-100 progress line as the other item collector, under
                        // the same zero-count behaviour.
                        if (workPool.processedItemCount % 100 == 0)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.SOURCE, ExportServices.NORMALLOGLEVEL, String.Concat(ExportServices.TASKWORKED, workPool.processedItemCount.ToString()));
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.SOURCE, ExportServices.LISTMEMBERSERVERERROR, ex.Message);
                    }
                }
            }

            public int PageSize
            {
                get { return itemPageSize; }
            }

            public void OnEndCollect(ListItemCollectState state)
            {

            }

            public RequestResultType CollectResultType
            {
                get
                {
                    return RequestResultType.Xml;
                }
            }

            public void OnIgnore(DocKITServerResult result)
            {

            }

            public void OnNotify(NotificationEventType notificationEventType)
            {

            }

            #endregion

        }
        private partial class ListMemberCollector : ICollector, INextCollector, IViewCollector, ICollectResultHandler, ICollectNotification
        {

            /// <summary>
            /// Sets up a folder-only collector. isLibrary is passed on to AddFolder for every
            /// folder found.
            /// </summary>
            internal ListMemberCollector(ExportWorkPool owner, DataRowExtractResultClass listSource, bool isLibrary)
            {
                workPool = owner;
                url = listSource.GetServerContext().GetServerUrl();
                relativeUrl = listSource.GetRelativeUrl();
                listGuid = listSource.GetListDefinition().GetId();

                this.isLibrary = isLibrary;
                viewQuery = new ExportRequestResult.ExportViewQuery();

                // Newer servers get the recursive query. Servers before the 2010 level get the
                // folder query.
                if (workPool.currentTask.GetServerContext().GetVersion().GetServerVersion() >= SharePointVersion.SharePoint2010)
                {
                    viewQuery.SetQueryString(ExportServices.RECURSIVE_VIEW_QUERY);
                }
                else
                {
                    viewQuery.SetQueryString(ExportServices.FOLDER_VIEW_QUERY);
                }
            }

            ~ListMemberCollector()
            {
                viewQuery = null;
                workPool = null;
            }

            #region INextCollector Members


            /// <summary>
            /// True means the caller sends only folder results to this collector.
            /// </summary>
            public bool CollectFolderOnly
            {
                get
                {
                    return true;
                }
            }

            public void OnPrepareCollect()
            {

            }

            public string RelativeUrl
            {
                get
                {
                    return relativeUrl;
                }
            }

            public Guid ViewGuid
            {
                get
                {
                    return Guid.Empty;
                }
            }

            public ExportRequestResult.ExportViewQuery ViewQuery
            {
                get { return viewQuery; }
            }

            public Guid ListGuid
            {
                get { return listGuid; }
            }

            public string Url
            {
                get { return url; }
            }

            /// <summary>
            /// Turns each folder result into a folder object and hands it to the pool. A failure
            /// sets the pool's failure status and stops the task.
            /// </summary>
            public void OnCollect(DocKITServerResult serverResult)
            {

                bool succeeded = true;

                ExportServerResult exportResult = (ExportServerResult)serverResult;
                if (exportResult.IsFolder())
                {


                    try
                    {
                        succeeded = true;

                        // An inactive pool queues the folder-only stop request rather than the
                        // metadata-export one used by the item collectors.
                        if (workPool.Active == false)
                        {
                            workPool.currentTask.GetServerContext().RequestManager.AddActions(RequestType.StopMetadataCollectFolderOnly);
                            return;
                        }

                        DataRowExtractResultClass folder = null;
                        try
                        {
                            if (exportResult.IsFolder())
                            {
                                folder = workPool.currentTask.GetFolder(exportResult.GetItemId(), exportResult.GetItemUrl());
                                // The folder is added to the pool's export context with the second
                                // flag false and with this collector's isLibrary value.
                                workPool.AddFolder(workPool.exportContext, folder, false, isLibrary);


                            }

                        }
                        catch (Exception ex)
                        {
                            succeeded = false;
                            workPool.taskStatus = -12;
                            workPool.statusMessage = ExportServices.FOLDERLISTCOLLECTERROR;
                            workPool.TaskFailedMessage = ex.Message;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.SOURCE, ExportServices.FOLDERLISTCOLLECTERR, ex.Message);
                        }
                        finally
                        {
                            // The folder object is disposed as soon as AddFolder returns, so
                            // whatever the pool keeps from it must not rely on it staying
                            // undisposed.
                            if (folder != null) { folder.Dispose(); folder = null; }

                            if (succeeded == false)
                            {
                                workPool.StopTask();
                            }

                        }

                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.FOLDERLISTADDING, ExportServices.LISTFOLDERERROR, ex.Message);

                    }

                }
            }

            public void OnEndCollect(ListItemCollectState state)
            {

            }

            public RequestResultType CollectResultType
            {
                get
                {
                    return RequestResultType.Xml;
                }
            }

            public void OnIgnore(DocKITServerResult result)
            {

            }

            public void OnNotify(NotificationEventType notificationEventType)
            {

            }

            #endregion

        }

        private partial struct FieldState
        {
            /// <summary>
            /// Pairs a field name with its enabled flag.
            /// </summary>
            internal FieldState(string fieldName, bool isEnabled)
            {
                name = fieldName;
                enabled = isEnabled;
            }

        }

        internal partial class LobSystemDefinitionWrapper
        {
            /// <summary>
            /// Pairs a name with its schema details.
            /// </summary>
            internal LobSystemDefinitionWrapper(string name, DocKITListManagement12.LobSystemDetails instanceSchemaDetails)
            {
                lobsystemName = name;
                lobSystemSchemaDetails = instanceSchemaDetails;
            }
        }


        private partial class ExportSchemaVariation
        {
            /// <summary>
            /// A default variation has all three flags false.
            /// </summary>
            public ExportSchemaVariation()
            {
                textIsVersioning = false;
                textIsContentApprovalEnabled = false;
                IsModerationEnabled = false;
            }

            /// <summary>
            /// Copies the library's versioning, minor-version and moderation settings. The
            /// minor-version setting is stored in textIsContentApprovalEnabled. A null library, or
            /// a getter that throws, leaves the remaining flags false; a throw is also logged.
            /// </summary>
            public ExportSchemaVariation(LibraryInfo library)
            {

                try
                {
                    if (library != null)
                    {
                        textIsVersioning = library.GetEnableVersioning();
                        textIsContentApprovalEnabled = library.GetEnableMinorVersions();
                        IsModerationEnabled = library.GetEnableModeration();
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.EXPORT_JOB, ExportServices.GET_LIBRARY_SETTINGS_ERROR, ex.Message);
                }
            }

            /// <summary>
            /// Reading a client object model property that was not loaded throws. The catch then
            /// logs it, and any flag not yet assigned stays false.
            /// </summary>
            public ExportSchemaVariation(Microsoft.SharePoint.Client.List list)
            {
                try
                {
                    if (list != null)
                    {
                        textIsVersioning = list.EnableVersioning;
                        textIsContentApprovalEnabled = list.EnableMinorVersions;
                        IsModerationEnabled = list.EnableModeration;
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ExportServices.EXPORT_JOB, ExportServices.CR_EXPORT_LIST_SVERSION, ex.Message);
                }

            }

            /// <summary>
            /// sV is read without a null check, so callers must pass an instance.
            /// </summary>
            public bool Equals(ExportSchemaVariation sV)
            {
                // Two variations count as equal only when all three flags match.
                return (textIsVersioning == sV.textIsVersioning && textIsContentApprovalEnabled == sV.textIsContentApprovalEnabled && IsModerationEnabled == sV.IsModerationEnabled);



            }
        }

    }
}
