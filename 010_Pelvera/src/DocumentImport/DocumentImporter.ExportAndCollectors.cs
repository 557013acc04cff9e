/*
 * Exports the imported rows to a delimited text file, sets up and tears down an OLE DB connection,
 * and queues remote tree walks whose collectors import each file or process each folder found.
 * Queue methods build a FileCollector or FolderCollector from a folder looked up by URL and hand
 * it to the request manager, whose callbacks report progress and errors through the owner's
 * status, progress and error fields. LoadFileDetails and BuildFieldList fill ColumnRegistry from
 * resolver sessions and available fields, and ExportCollectedItems later exports each registered
 * session to outputPath. VersioningSettings compares versioning flags, and OleDocumentProperties
 * reads document properties out of zip-packaged files.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Web.Services.Protocols;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using BdcFields;
using Evaluation;
using Hosting;
using Logging;
using RemoteData;
using ResourceStrings = Resources.ResourceStrings;

namespace DocumentImport
{
    public partial class DocumentImporter : ExportTaskBase, IExportJob, IExportTarget, Evaluation.IJobCancellation
    {
        /// <summary>
        /// Writes a header row and then one row per row of sourceRows, each as number, path, title
        /// and extension joined by the delimiter through the RowFormat format string. Any
        /// exception, such as a missing column or an I/O failure, is logged and swallowed, so the
        /// caller gets no sign that the file is incomplete or absent.
        /// </summary>
        public void ExportToFile(string folderPath, string fileName)
        {
            FileStream filestream = null;
            StreamWriter streamwriter = null;
            try
            {
                // Only the custom and survey list types are exported; for any other type the
                // method returns before any folder or file is created.
                if (listType != ResourceStrings.CustomListType() && listType != ResourceStrings.SurveyListType())
                {
                    return;
                }
                if (!Directory.Exists(folderPath))
                {
                    Directory.CreateDirectory(folderPath);
                }
                // An empty configured delimiter falls back to the default one, so the columns are
                // never run together.
                ImportOptions importOptions = new ImportOptions();
                string delimiter = importOptions.GetDelimiter();
                if (delimiter == string.Empty)
                {
                    delimiter = ResourceStrings.DefaultDelimiter();
                }
                // FileMode.Create overwrites any existing file. The file is opened in folderPath,
                // created above. Encoding.Unicode writes UTF-16 with a byte order mark.
                using (filestream = new FileStream(System.IO.Path.Combine(folderPath, fileName), FileMode.Create))
                {
                    using (streamwriter = new StreamWriter(filestream, System.Text.Encoding.Unicode))
                    {
                        StreamWriter excelWriter = streamwriter;
                        // The header uses the same format string as the data rows, so it takes the
                        // same seven arguments, with the column names in place of the values.
                        excelWriter.WriteLine(string.Format(ResourceStrings.RowFormat(), ResourceStrings.ColumnNumber(), delimiter, ResourceStrings.ColumnPath(), delimiter, ResourceStrings.ColumnTitle(), delimiter, ResourceStrings.ColumnExtension()));
                        foreach (DataRow result in sourceRows.Rows)
                        {
                            StreamWriter excelWriter1 = streamwriter;
                            string constRowFormat1 = ResourceStrings.RowFormat();
                            // Slots 0, 2, 4 and 6 hold the cell values and slots 1, 3 and 5 hold
                            // the delimiter, matching the argument order of the header row above.
                            object[] objArray = new object[7];
                            // ToString on a DBNull cell gives an empty string, so a null value
                            // writes an empty column rather than failing.
                            objArray[0] = result[ResourceStrings.ColumnNumber()].ToString();
                            objArray[1] = delimiter;
                            objArray[2] = result[ResourceStrings.ColumnPath()].ToString();
                            objArray[3] = delimiter;
                            objArray[4] = result[ResourceStrings.ColumnTitle()].ToString();
                            objArray[5] = delimiter;
                            objArray[6] = result[ResourceStrings.ColumnExtension()].ToString();
                            excelWriter1.WriteLine(string.Format(constRowFormat1, objArray));
                        }
                        // The explicit Flush and Close come before the using blocks end; disposing
                        // the already closed writer and stream afterwards has no further effect.
                        excelWriter.Flush();
                        excelWriter.Close();
                    }
                    filestream.Close();
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.ExportToFileSource(), ex.Message);
            }
        }

        #region Private Methods
        /// <summary>
        /// Builds the OLE DB command and connection but does not open them, so a true result only
        /// means the objects were created, not that the data source can be reached.
        /// </summary>
        private bool TryInitializeConnection()
        {
            string filePath = string.Empty;
            string excelConnectionString = string.Empty;
            string msDriverVersion = string.Empty;
            string path = string.Empty;

            bool returnValue = false;
            // The connection string points at the workspace folder joined with databaseName, while
            // the existence check below tests databasePath.
            path = FileInspector.GetWorkspaceFolder() + ResourceStrings.PathSeparator() + databaseName;
            filePath = databasePath;
            // A missing file returns false before dbCommand and dbConnection are touched, so they
            // keep whatever values they had.
            if (!File.Exists(filePath))
            {
                return false;
            }
            msDriverVersion = ResourceStrings.DriverVersion();

            // The connection string is the fixed prefix, then the path, then the extended
            // properties, then the driver version, joined in that order.
            excelConnectionString = ResourceStrings.ConnectionString() + path + ResourceStrings.ConnectionStringExtendedProperties() + msDriverVersion;
            try
            {
                dbCommand = new OleDbCommand();
                // The OleDbConnection constructor throws on a malformed connection string; that
                // case lands in the catch below and gives false.
                dbConnection = new OleDbConnection(excelConnectionString);
                dbCommand.Connection = dbConnection;
                returnValue = true;
            }
            catch (Exception ex)
            {
                returnValue = false;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.ConnectionSource(), ex.Message);
            }
            return returnValue;
        }

        /// <summary>
        /// Disposes the command first and then the connection, closing the connection only when it
        /// is not already closed. Each field is set to null afterwards, so a second call does
        /// nothing, and an exception is logged rather than thrown.
        /// </summary>
        private void CloseConnection()
        {
            try
            {
                if (dbCommand != null)
                {
                    dbCommand.Dispose();
                    dbCommand = null;
                }
                if (dbConnection != null)
                {
                    if (dbConnection.State != ConnectionState.Closed)
                        dbConnection.Close();
                    dbConnection.Dispose();
                    dbConnection = null;
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.ConnectionSource(), ex.Message);
            }
        }

        #endregion Private Methods

        /// <summary>
        /// Walks the folder at item.DisplayUrl for list items by submitting a FileCollector of
        /// GetListItemTreeData type; the collector then imports each file it receives. Nothing
        /// happens when the importer is not ready.
        /// </summary>
        internal void QueueFolderCollection(SharePointItem item, double progressInterval)
        {
            if (IsReady)
            {
                RemoteFolder folder = null;
                FileCollector collector = null;
                // Status, path and elapsed time are updated before the lookup, so the progress
                // display shows this folder even if the lookup then fails.
                statusText = ResourceStrings.QueueFolderCollectionStatus();
                currentPath = item.DisplayUrl;
                RecordElapsedTime();
                try
                {
                    if (ItemLocator != null)
                    {
                        folder = ItemLocator.GetFolderByUrl(item.DisplayUrl);
                    }
                    // When the locator or request manager is missing, or no folder is found at the
                    // URL, no request is submitted and nothing is logged.
                    if (folder != null && requestManager != null)
                    {
                        collector = new FileCollector(this, folder, progressInterval);
                        requestManager.SubmitRequest(RequestType.GetListItemTreeData, collector, false);
                    }
                }
                catch (SoapException ex)
                {
                    // A SOAP fault carries the server's message in its Detail element, so its
                    // inner text is logged when present, falling back to the exception message.
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImporterModuleName(), ResourceStrings.QueueFolderCollectionSource(), ex.Detail != null ? ex.Detail.InnerText : ex.Message, item.DisplayUrl);
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImporterModuleName(), ResourceStrings.QueueFolderCollectionSource(), ex.Message, item.DisplayUrl);
                }
                finally
                {
                    collector = null;
                }
            }
        }

        /// <summary>
        /// Mirrors QueueFolderCollection but submits a FolderCollector of GetListFolderTreeData
        /// type, whose callbacks process each subfolder rather than each file.
        /// </summary>
        internal void QueueFileCollection(SharePointItem item, double progressInterval)
        {
            if (IsReady)
            {
                RemoteFolder folder = null;
                FolderCollector collector = null;
                statusText = ResourceStrings.QueueFileCollectionStatus();
                currentPath = item.DisplayUrl;
                RecordElapsedTime();
                try
                {
                    if (ItemLocator != null)
                    {
                        folder = ItemLocator.GetFolderByUrl(item.DisplayUrl);
                    }
                    if (folder != null && requestManager != null)
                    {
                        collector = new FolderCollector(this, folder, progressInterval);
                        requestManager.SubmitRequest(RequestType.GetListFolderTreeData, collector, false);
                    }
                }
                catch (SoapException ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImporterModuleName(), ResourceStrings.QueueFileCollectionSource(), ex.Detail != null ? ex.Detail.InnerText : ex.Message, item.DisplayUrl);
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImporterModuleName(), ResourceStrings.QueueFileCollectionSource(), ex.Message, item.DisplayUrl);
                }
                finally
                {
                    collector = null;
                }
            }
        }

        /// <summary>
        /// For each field in ColumnRegistry, finds the resolver session whose id equals the field
        /// id, passes it to the field, and registers the pair in ColumnRegistry.Sessions when the
        /// session is enabled. ExportCollectedItems later exports exactly these registered
        /// sessions.
        /// </summary>
        internal void LoadFileDetails()
        {
            if (ColumnRegistry != null && AppConfig != null && ItemLocator != null)
            {
                try
                {
                    string fieldTitle;
                    ResolverSession session;
                    foreach (BdcField field in ColumnRegistry.Fields)
                    {
                        // fieldTitle is reset before each field, so a failure while reading Title
                        // logs an empty title rather than the previous field's title.
                        fieldTitle = string.Empty;
                        // The inner try keeps one failing field from stopping the loop; the outer
                        // catch only sees failures in getting the field list itself.
                        try
                        {
                            fieldTitle = field.Title;
                            session = ItemLocator.GetResolverSessions().FindById(field.Id);
                            if (session != null)
                            {
                                // The resolver state is set on the field even when the session is
                                // disabled; only the registration below depends on IsEnabled.
                                field.SetResolverState(session);
                                if (session.IsEnabled())
                                {
                                    ColumnRegistry.Sessions.Add(field, session);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.LoadFileDetailsSource(), ResourceStrings.FieldErrorPrefix(), fieldTitle, ex.Message);
                        }
                    }
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.LoadFileDetailsSource(), ex.Message);
                }
            }
        }

        /// <summary>
        /// Returns true as soon as any field's Kind starts with the matching prefix, compared
        /// case-insensitively with the invariant culture. Any exception, including a null
        /// ColumnRegistry or a field with a null Kind, is logged and gives false.
        /// </summary>
        private bool HasMatchingFile()
        {
            bool returnValue = false;
            try
            {
                foreach (BdcField field in ColumnRegistry.Fields)
                {
                    if (field.Kind.StartsWith(ResourceStrings.MatchingKindPrefix(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        returnValue = true;
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                returnValue = false;
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImporterModuleName(), ResourceStrings.HasMatchingFileSource(), ex.Message);
            }
            return returnValue;
        }

        /// <summary>
        /// Exports every session registered by LoadFileDetails to outputPath, updating the status
        /// fields and elapsed time before each export so progress names the item being written.
        /// </summary>
        private void ExportCollectedItems()
        {
            try
            {
                if (ColumnRegistry != null)
                {
                    foreach (ResolverSession session in ColumnRegistry.Sessions.Values)
                    {
                        // Each session has its own try, so one failed export is logged with the
                        // session identifier and the loop goes on with the next session.
                        try
                        {
                            statusText = ResourceStrings.ExportStatus();
                            subStatusText = ResourceStrings.ExportSubStatus();
                            currentItemName = session.GetDisplayName();
                            currentPath = outputPath;
                            RecordElapsedTime();
                            session.Export(outputPath);
                        }
                        catch (Exception ex)
                        {
                            // The log call reads ItemLocator; if that throws inside this catch,
                            // the outer catch logs it and the remaining sessions are skipped.
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImporterModuleName(), ResourceStrings.ExportCollectedItemsSource(), session.GetIdentifier(), ItemLocator.GetServerRelativeUrl(), ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImporterModuleName(), ResourceStrings.ExportCollectedItemsSource(), ex.Message);
            }
        }

        /// <summary>
        /// Fills ColumnRegistry.SelectedFields from AppConfig.AvailableFields: first the lookup
        /// fields that have a resolver session of the same name, then the primary field, then the
        /// secondary field. No field is added unless the registry, config and locator are all
        /// present.
        /// </summary>
        private void BuildFieldList()
        {
            if (ColumnRegistry != null && AppConfig != null && ItemLocator != null)
            {
                List<BdcField> lookupFields = new List<BdcField>();
                BdcField primaryField = null;
                BdcField secondaryField = null;
                try
                {
                    try
                    {
                        // One pass gathers every lookup-kind field, while the primary and
                        // secondary fields keep the last field with the matching name when names
                        // repeat.
                        foreach (BdcField field in AppConfig.AvailableFields)
                        {
                            if (field.Kind == ResourceStrings.LookupFieldKind())
                            {
                                lookupFields.Add(field);
                            }
                            if (field.Name == ResourceStrings.PrimaryFieldName())
                            {
                                primaryField = field;
                            }
                            if (field.Name == ResourceStrings.SecondaryFieldName())
                            {
                                secondaryField = field;
                            }
                        }
                        foreach (BdcField lookupField in lookupFields)
                        {
                            // A lookup field is added once for each resolver session whose name
                            // equals its own, so two sessions with the same name add it twice.
                            foreach (ResolverSession session in ItemLocator.GetResolverSessions())
                            {
                                if (lookupField.Name == session.GetName())
                                {
                                    ColumnRegistry.SelectedFields.Add(lookupField);
                                }
                            }
                        }
                        // The primary and secondary fields are added after the lookup fields, so
                        // they come last in the order; a missing one is simply skipped.
                        if (primaryField != null)
                        {
                            ColumnRegistry.SelectedFields.Add(primaryField);
                        }
                        if (secondaryField != null)
                        {
                            ColumnRegistry.SelectedFields.Add(secondaryField);
                        }
                    }
                    catch (Exception ex)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.MappingModuleName(), ResourceStrings.BuildFieldListSource(), ex.Message);
                    }
                }
                finally
                {
                    // The temporary list is cleared in finally, so it runs whether or not the scan
                    // above threw.
                    lookupFields.Clear();
                    lookupFields = null;
                }
            }
        }

        private partial class FileCollector : ListItemTreeCollector, ICollectSource, ICollectHandler, ICollectProgress, IRequestWorker
        {
            /// <summary>
            /// Copies the web URL, relative URL and list id from the folder, records the owner's
            /// current progress as the starting point, and chooses the view fields by the remote
            /// server's version family. The legacy field set is used for the Office2007 family and
            /// the file field set for every other family.
            /// </summary>
            internal FileCollector(DocumentImporter owner, RemoteFolder folder, double progressInterval)
            {
                this.owner = owner;
                this.folder = folder;
                this.WebUrl = folder.GetContext().GetUrl();
                this.relativeUrl = folder.GetRelativeUrl();
                this.ListId = folder.GetList().GetId();
                this.progressInterval = progressInterval;
                this.ProgressStep = progressInterval;
                // startProgress is a snapshot taken at construction, so progress added by the
                // owner later does not change it.
                this.startProgress = this.owner.CompletedProgressUnits;
                this.Context = this.owner.ItemLocator.GetContext();
                this.locator = this.owner.ItemLocator;
                this.viewQuery = new ViewQuery();
                if (this.Context.GetRemoteVersionInfo().GetVersionFamily() == SPVersionFamily.Office2007)
                {
                    this.viewQuery.SetViewFields(ResourceStrings.LegacyViewFields());
                    return;
                }
                this.viewQuery.SetViewFields(ResourceStrings.FileViewFields());
            }
            /// <summary>
            /// The finalizer only drops references to the context, locator and view query; it
            /// releases no remote or file resources.
            /// </summary>
            ~FileCollector()
            {
                this.Context = null;
                this.locator = null;
                this.viewQuery = null;
            }
            /// <summary>
            /// Returns false, while FolderCollector returns true for the same property.
            /// </summary>
            public bool CollectFolderOnly
            {
                get { return false; }
            }
            /// <summary>
            /// Resetting collectCount before each pass makes the first result of the pass run the
            /// progress setup in OnCollect again.
            /// </summary>
            public void OnPrepareCollect()
            {
                this.collectCount = 0;
            }
            public string RelativeUrl
            {
                get { return this.relativeUrl; }
            }
            public Guid ViewGuid
            {
                // Guid.Empty is returned, so no stored view is given and the ViewQuery below
                // supplies the fields.
                get { return Guid.Empty; }
            }
            public ViewQuery ViewQuery
            {
                get { return viewQuery; }
            }
            public Guid ListGuid
            {
                get { return ListId; }
            }
            public string Url
            {
                get { return this.WebUrl; }
            }
            /// <summary>
            /// Handles one result of the tree walk: on the first result it resets the owner's
            /// progress totals, and for each non-folder item it finds the matching file in the
            /// configured library and imports it. Errors on one item set the owner's error fields
            /// and write a main log entry, and the walk goes on with the next result.
            /// </summary>
            public void OnCollect(CollectServerResult serverResult)
            {
                // The cast runs before the outer try, so a result of another type throws to the
                // caller instead of being logged.
                ListItemCollectServerResult excelServerResult = (ListItemCollectServerResult)serverResult;
                bool successful = true;
                ItemMetadata excelInnerListItem = null;
                RemoteDocument excelListFile = null;
                try
                {
                    successful = true;
                    // For example, with 250 results on the first call, TotalProgressUnits becomes
                    // 250 and CompletedProgressUnits gets collectCount's old value 0 while
                    // collectCount becomes 1, so this block runs once per pass.
                    if (this.collectCount == 0)
                    {
                        owner.CompletedProgressUnits = 0d;
                        owner.TotalProgressUnits = serverResult.GetTotalCount();
                        owner.CompletedProgressUnits = collectCount++;
                    }
                    // When the owner is not ready, each later result returns here, so the rest of
                    // the walk is skipped item by item.
                    if (!owner.IsReady)
                    {
                        return;
                    }
                    try
                    {
                        if (!excelServerResult.IsFolder())
                        {
                            excelInnerListItem = this.locator.GetListItem(excelServerResult.GetListId(), excelServerResult.GetListItemId());
                            // The library's server-relative URL plus its slash is cut from the
                            // front; for a library "/sites/a/Docs" and an item
                            // "/sites/a/Docs/Sub/f.txt" this leaves "Sub/f.txt". An item URL not
                            // longer than the library URL makes Substring throw, which marks the
                            // item as failed.
                            string excelRelativeUrl = excelInnerListItem.GetServerRelativeUrl().Substring(owner.AppConfig.Library.ServerRelativeUrl.Length + 1);
                            // Trimming leading and trailing "\" and "/" in folder names
                            excelRelativeUrl = excelRelativeUrl.Trim('/', '\\');
                            excelListFile = owner.AppConfig.Library.GetFileByUrl(excelRelativeUrl);
                            // A file that does not exist in the library is skipped without error;
                            // existing files are imported under the collector's own folder URL
                            // with a weight of 1.
                            if (excelListFile.Exists)
                            {
                                owner.ImportFile(excelListFile, relativeUrl, 1d);
                            }
                        }
                    }
                    catch (Exception exception)
                    {
                        successful = false;
                        owner.errorCode = -11;
                        owner.fileStatus = ResourceStrings.FileCollectionFailedStatus();
                        owner.errorMessage = exception.Message;
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.FileCollectorSource(), exception.Message);
                    }
                    finally
                    {
                        // The file is disposed in finally, so it is released whether the import
                        // succeeded or threw.
                        if (excelListFile != null)
                        {
                            excelListFile.Dispose();
                            excelListFile = null;
                        }
                        if (!successful)
                        {
                            owner.WriteMainLogEntry();
                        }
                    }
                    // Logs the processed count whenever it is a multiple of 100, including 0.
                    if ((owner.processedCount % 100) == 0)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.FileCollectorSource(), ResourceStrings.ProcessedCountPrefix() + owner.processedCount.ToString());
                    }
                    // Logs bytes at most once per 51200 bytes of growth: with lastLoggedBytes at 0
                    // and bytesProcessed at 51200, it logs and moves the mark to 51200, and the
                    // next log needs 102400.
                    if (owner.bytesProcessed >= owner.lastLoggedBytes + 51200d)
                    {
                        owner.lastLoggedBytes = owner.bytesProcessed;
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.FileCollectorProgressSource(), ResourceStrings.BytesProcessedPrefix() + owner.bytesProcessed.ToString());
                    }
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.FileCollectorErrorSource(), ex.Message);
                }
            }
            /// <summary>
            /// ItemCount comes from the ListItemTreeCollector base class.
            /// </summary>
            public int FileCount
            {
                get { return ItemCount; }
            }
            public void OnEndCollect(ListItemCollectState state)
            {
            }
        }

        private partial class FolderCollector : ListItemTreeCollector, ICollectSource, ICollectHandler, ICollectProgress, IRequestWorker
        {
            /// <summary>
            /// Built the same way as FileCollector, with the folder field set used for every
            /// version family except Office2007.
            /// </summary>
            internal FolderCollector(DocumentImporter owner, RemoteFolder folder, double progressInterval)
            {
                this.owner = owner;
                this.folder = folder;
                this.WebUrl = folder.GetContext().GetUrl();
                this.relativeUrl = folder.GetRelativeUrl();
                this.ListId = folder.GetList().GetId();
                this.progressInterval = progressInterval;
                this.ProgressStep = progressInterval;
                this.startProgress = this.owner.CompletedProgressUnits;
                this.Context = this.owner.ItemLocator.GetContext();
                this.locator = this.owner.ItemLocator;
                this.viewQuery = new ViewQuery();
                if (this.Context.GetRemoteVersionInfo().GetVersionFamily() == SPVersionFamily.Office2007)
                {
                    this.viewQuery.SetViewFields(ResourceStrings.LegacyViewFields());
                    return;
                }
                this.viewQuery.SetViewFields(ResourceStrings.FolderViewFields());
            }
            /// <summary>
            /// Unlike FileCollector's finalizer, this one also drops the folder and owner
            /// references.
            /// </summary>
            ~FolderCollector()
            {
                this.folder = null;
                this.Context = null;
                this.locator = null;
                this.viewQuery = null;
                this.owner = null;
            }
            public bool CollectFolderOnly
            {
                get { return true; }
            }
            public void OnPrepareCollect()
            {
                this.collectCount = 0;
            }
            public string RelativeUrl
            {
                get { return this.relativeUrl; }
            }
            public Guid ViewGuid
            {
                get { return Guid.Empty; }
            }
            public ViewQuery ViewQuery
            {
                get { return viewQuery; }
            }
            public Guid ListGuid
            {
                get { return ListId; }
            }
            public string Url
            {
                get { return this.WebUrl; }
            }
            public int FolderCount
            {
                get { return ItemCount; }
            }
            /// <summary>
            /// Handles only folder results; for each folder it finds the matching folder in the
            /// configured library and asks the owner to process it, counting one progress unit when
            /// ProcessFolder returns false. A failure on one folder sets the owner's error fields
            /// and writes a main log entry.
            /// </summary>
            public void OnCollect(CollectServerResult serverResult)
            {
                bool successful = true;
                ListItemCollectServerResult excelServerResult = (ListItemCollectServerResult)serverResult;
                if (excelServerResult.IsFolder())
                {
                    try
                    {
                        successful = true;
                        RemoteFolder excelInnerFolder;
                        SharePointItem excelListFolder;
                        string excelRelativeUrl;
                        // Same first-result progress reset as in FileCollector, but it only runs
                        // once a folder result arrives, since non-folder results are ignored
                        // above.
                        if (this.collectCount == 0)
                        {
                            owner.CompletedProgressUnits = 0d;
                            owner.TotalProgressUnits = serverResult.GetTotalCount();
                            owner.CompletedProgressUnits = collectCount++;
                        }
                        // When the owner is not ready, the folder tree request is marked complete
                        // here, unlike FileCollector, which only returns from each call.
                        if (!owner.IsReady)
                        {
                            Context.RequestManager.CompleteRequest(RequestType.GetListFolderTreeData);
                            return;
                        }
                        excelInnerFolder = null;
                        excelListFolder = null;
                        try
                        {
                            if (excelServerResult.IsFolder())
                            {
                                excelInnerFolder = this.locator.GetFolderItem(excelServerResult.GetListId(), excelServerResult.GetListItemId());
                                // The library prefix and its slash are removed and the slashes
                                // trimmed, as in FileCollector, so "/sites/a/Docs/Sub/" becomes
                                // "Sub" for library "/sites/a/Docs".
                                excelRelativeUrl = excelInnerFolder.GetServerRelativeUrl().Substring(owner.AppConfig.Library.ServerRelativeUrl.Length + 1);
                                // Trimming leading and trailing "\" and "/" in folder names
                                excelRelativeUrl = excelRelativeUrl.Trim('/', '\\');
                                excelListFolder = owner.AppConfig.Library.GetFolderByUrl(excelRelativeUrl);
                                // Progress is advanced here only when the folder exists and
                                // ProcessFolder returns false; when it returns true, this method
                                // adds no progress.
                                if (excelListFolder.Exists && !owner.ProcessFolder(excelListFolder, 1d))
                                {
                                    owner.CompletedProgressUnits += 1d;
                                    owner.RecordElapsedTime();
                                }
                            }
                        }
                        catch (Exception exception)
                        {
                            successful = false;
                            owner.errorCode = -12;
                            owner.fileStatus = ResourceStrings.FolderCollectionFailedStatus();
                            owner.errorMessage = exception.Message;
                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ModuleName(), ResourceStrings.FolderCollectorSource(), exception.Message);
                        }
                        finally
                        {
                            // The library folder object is disposed in finally on both the success
                            // and the failure path.
                            if (excelListFolder != null)
                            {
                                excelListFolder.Dispose();
                                excelListFolder = null;
                            }
                            if (!successful)
                            {
                                owner.WriteMainLogEntry();
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.CollectorModuleName(), ResourceStrings.FolderCollectorErrorSource(), ex.Message);
                    }
                }
            }
            /// <summary>
            /// Does nothing when the walk ends; the base class and request manager handle
            /// completion.
            /// </summary>
            public void OnEndCollect(ListItemCollectState state)
            {
            }
        }

        private partial class VersioningSettings
        {
            /// <summary>
            /// All three flags start false, so this instance matches only a source with versioning,
            /// minor versions and moderation all turned off.
            /// </summary>
            public VersioningSettings()
            {
                enableVersioning = false;
                enableMinorVersions = false;
                enableModeration = false;
            }

            /// <summary>
            /// A null library leaves all flags at false. Flags are read in order, so if reading one
            /// throws, the flags already read keep their values and the rest stay false.
            /// </summary>
            public VersioningSettings(LibraryInfo library)
            {
                try
                {
                    if (library != null)
                    {
                        enableVersioning = library.EnableVersioning;
                        enableMinorVersions = library.EnableMinorVersions;
                        enableModeration = library.EnableModeration;
                    }
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImporterModuleName(), ResourceStrings.VersioningFromLibrarySource(), ex.Message);
                }
            }

            /// <summary>
            /// Reads the same three flags from a client object model list; a property that was not
            /// loaded throws, and that is logged with the flags read so far kept.
            /// </summary>
            public VersioningSettings(Microsoft.SharePoint.Client.List list)
            {
                try
                {
                    if (list != null)
                    {
                        enableVersioning = list.EnableVersioning;
                        enableMinorVersions = list.EnableMinorVersions;
                        enableModeration = list.EnableModeration;
                    }
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ImporterModuleName(), ResourceStrings.VersioningFromListSource(), ex.Message);
                }
            }

            /// <summary>
            /// True only when all three flags are equal.
            /// </summary>
            public bool MatchesSettings(VersioningSettings other)
            {
                // A null other throws a NullReferenceException, since its fields are read with no
                // check.
                return enableVersioning == other.enableVersioning && enableMinorVersions == other.enableMinorVersions && enableModeration == other.enableModeration;
            }
        }

        private partial class OleDocumentProperties : DSOFile._OleDocumentProperties
        {
            /// <summary>
            /// Implements the DSOFile properties interface as read-only for zip-packaged documents:
            /// it reports read-only, never dirty, empty class and program ids, and keeps the
            /// summary and custom property stores made in the constructor.
            /// </summary>
            string DSOFile._OleDocumentProperties.CLSID
            {
                get { return string.Empty; }
            }

            /// <summary>
            /// Closing only drops the reader; the property stores and path stay set, and
            /// SaveBeforeClose is ignored.
            /// </summary>
            void DSOFile._OleDocumentProperties.Close(bool SaveBeforeClose)
            {
                try
                {
                    m_fileLoader = null;
                }
                catch (Exception)
                {
                }
            }

            DSOFile.CustomProperties DSOFile._OleDocumentProperties.CustomProperties
            {
                get { return m_customProperties; }
            }

            object DSOFile._OleDocumentProperties.Icon
            {
                get { return null; }
            }

            bool DSOFile._OleDocumentProperties.IsDirty
            {
                get { return false; }
            }

            /// <summary>
            /// m_isOleFile becomes true only when the summary or document properties entry is read;
            /// a non-zip file leaves it at its default.
            /// </summary>
            bool DSOFile._OleDocumentProperties.IsOleFile
            {
                get { return m_isOleFile; }
            }

            bool DSOFile._OleDocumentProperties.IsReadOnly
            {
                get { return true; }
            }

            string DSOFile._OleDocumentProperties.Name
            {
                get { return m_filePath; }
            }

            /// <summary>
            /// Logs a not-implemented message on every read and returns an empty string.
            /// </summary>
            string DSOFile._OleDocumentProperties.OleDocumentFormat
            {
                get
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.PropertiesModuleName(), ResourceStrings.OleDocumentFormatSource(), ResourceStrings.NotImplementedMessage());
                    return string.Empty;
                }
            }

            string DSOFile._OleDocumentProperties.OleDocumentType
            {
                get
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.PropertiesModuleName(), ResourceStrings.OleDocumentTypeSource(), ResourceStrings.NotImplementedMessage());
                    return string.Empty;
                }
            }

            /// <summary>
            /// The path is stored before the reader is created, because the reader copies the path
            /// in its constructor. The ReadOnly flag and the options are ignored, and a failure to
            /// read is logged, so Open never throws.
            /// </summary>
            void DSOFile._OleDocumentProperties.Open(string sFileName, bool ReadOnly, DSOFile.dsoFileOpenOptions Options)
            {
                m_filePath = sFileName;
                try
                {
                    m_fileLoader = new ZipPropertyReader(this);
                    m_fileLoader.ReadDocumentProperties();
                }
                catch (Exception ex)
                {
                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.PropertiesModuleName(), ResourceStrings.OpenSource(), ex.Message);
                }
            }

            /// <summary>
            /// The directory name comes from FileInfo; before Open the path is empty, and FileInfo
            /// throws an ArgumentException on an empty path.
            /// </summary>
            string DSOFile._OleDocumentProperties.Path
            {
                get { return new FileInfo(m_filePath).DirectoryName; }
            }

            string DSOFile._OleDocumentProperties.ProgID
            {
                get { return string.Empty; }
            }

            /// <summary>
            /// Nothing is written; the call only logs a not-implemented message.
            /// </summary>
            void DSOFile._OleDocumentProperties.Save()
            {
                LogManager.GetLogWriter().WriteToLog(ResourceStrings.PropertiesModuleName(), ResourceStrings.SaveSource(), ResourceStrings.NotImplementedMessage());
            }

            DSOFile.SummaryProperties DSOFile._OleDocumentProperties.SummaryProperties
            {
                get { return m_summaryProperties; }
            }

            /// <summary>
            /// The stores are created here, so the SummaryProperties and CustomProperties getters
            /// return usable objects even before Open.
            /// </summary>
            public OleDocumentProperties()
            {
                m_summaryProperties = new SummaryPropertiesStore();
                m_customProperties = new CustomPropertiesStore();
                m_filePath = string.Empty;
            }

            /// <summary>
            /// Unzips the file and reads the property streams inside.
            /// </summary>
            private partial class ZipPropertyReader
            {
                /// <summary>
                /// The owner's path is copied once, so a later Open on the owner needs a new reader
                /// to pick up the new path.
                /// </summary>
                internal ZipPropertyReader(OleDocumentProperties propertiesAndStreams)
                {
                    filePath = string.Empty;
                    owner = propertiesAndStreams;
                    filePath = owner.m_filePath;
                }

                /// <summary>
                /// Reads the summary, document and custom property entries, each in its own try, so
                /// a missing or broken entry is logged and the others are still read. A file that
                /// is not a zip is skipped with nothing loaded or logged.
                /// </summary>
                internal void ReadDocumentProperties()
                {
                    FileSystem.ZipFile zipFile = null;
                    try
                    {
                        if (FileSystem.ZipFile.IsZipFile(filePath))
                        {
                            // The file is opened for reading only, and the using block closes it
                            // even when parsing throws.
                            using (FileStream fileStream = new FileStream(filePath, FileMode.Open, FileAccess.Read))
                            {
                                try
                                {
                                    zipFile = FileSystem.ZipFile.ReadZipFile(fileStream);
                                    if (zipFile != null)
                                    {
                                        FileSystem.ZipEntry zipEntry = null;
                                        string strSummaryPropertiesEntryFileName = ResourceStrings.SummaryPropertiesEntry();
                                        string strDocumentPropertiesEntryFileName = ResourceStrings.DocumentPropertiesEntry();
                                        string strCustomPropertiesEntryFileName = ResourceStrings.CustomPropertiesEntry();
                                        try
                                        {
                                            if (zipFile.EntryFileNames.Contains(strSummaryPropertiesEntryFileName))
                                            {
                                                zipEntry = zipFile[strSummaryPropertiesEntryFileName];
                                                if (zipEntry != null)
                                                {
                                                    using (MemoryStream memoryStream = new MemoryStream())
                                                    {
                                                        // Extracting moves the memory stream to its end, so
                                                        // Position is reset to 0 before loading, or the
                                                        // loader would read nothing.
                                                        zipEntry.Extract(memoryStream);
                                                        memoryStream.Position = 0;
                                                        // Finding the summary or document entry marks the
                                                        // owner as holding properties; the custom entry
                                                        // below does not set this flag.
                                                        owner.m_isOleFile = true;
                                                        LoadSummaryProperties(memoryStream);
                                                    }
                                                    zipEntry = null;
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ReaderModuleName(), ResourceStrings.ReadPropertiesSource(), ex.Message, filePath, strSummaryPropertiesEntryFileName);
                                        }
                                        finally
                                        {
                                            zipEntry = null;
                                        }
                                        try
                                        {
                                            if (zipFile.EntryFileNames.Contains(strDocumentPropertiesEntryFileName))
                                            {
                                                zipEntry = zipFile[strDocumentPropertiesEntryFileName];
                                                if (zipEntry != null)
                                                {
                                                    using (MemoryStream memoryStream = new MemoryStream())
                                                    {
                                                        zipEntry.Extract(memoryStream);
                                                        memoryStream.Position = 0;
                                                        owner.m_isOleFile = true;
                                                        LoadDocumentProperties(memoryStream);
                                                    }
                                                    zipEntry = null;
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            LogManager.GetLogWriter().WriteToLog(ResourceStrings.ReaderModuleName(), ResourceStrings.ReadPropertiesSource(), ex.Message, filePath, strDocumentPropertiesEntryFileName);
                                        }
                                        finally
                                        {
                                            zipEntry = null;
                                        }
                                        {
                                            try
                                            {
                                                if (zipFile.EntryFileNames.Contains(strCustomPropertiesEntryFileName))
                                                {
                                                    zipEntry = zipFile[strCustomPropertiesEntryFileName];
                                                    if (zipEntry != null)
                                                    {
                                                        using (MemoryStream memoryStream = new MemoryStream())
                                                        {
                                                            zipEntry.Extract(memoryStream);
                                                            memoryStream.Position = 0;
                                                            LoadCustomProperties(memoryStream);
                                                        }
                                                        zipEntry = null;
                                                    }
                                                }
                                            }
                                            catch (Exception ex)
                                            {
                                                LogManager.GetLogWriter().WriteToLog(ResourceStrings.ReaderModuleName(), ResourceStrings.ReadPropertiesSource(), ex.Message, filePath, strCustomPropertiesEntryFileName);
                                            }
                                            finally
                                            {
                                                zipEntry = null;
                                            }
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // This catch covers failures in reading the zip structure
                                    // itself, so none of the three entries is loaded in that case.
                                    LogManager.GetLogWriter().WriteToLog(ResourceStrings.ReaderModuleName(), ResourceStrings.ReadPropertiesSource(), ex.Message, filePath);
                                }
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        LogManager.GetLogWriter().WriteToLog(ResourceStrings.ReaderModuleName(), ResourceStrings.ReadPropertiesSource(), ex.Message);
                    }
                }
            }
        }
    }
}
