/*
 * Reads process terms from a database file into the shared _dtProcessTerms table and writes them
 * out as a Unicode report. It queues move and copy jobs on the request manager, collects the
 * selected documents of a collection and updates their metadata. Its main job is the move process.
 * MoveProcess or ExecuteMove reads an XML list of folders and a database of earlier activity
 * records. Each listed folder, with its contents, is moved to a destination, skipping items whose
 * records show earlier problems, and each emptied source folder is deleted. Every step writes an
 * entry line, and a running failure count decides whether the result is Complete or Incomplete.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Xml;
using Export.Data;
using ContentCache;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging;
using Pelvera.Dockit.Importing.ProcessManagement;

namespace App.Importing
{
    public partial class DocumentExporter : EncryptedRequestBase, IDocumentSource, Contracts.IImportStatus, IFolderImporter
    {
        #region "Private Function"

        /// <summary>
        /// Appends the process-term rows for one processed file to _dtProcessTerms, which
        /// WriteReportFile later reads. Returns false only when the file does not exist. A failure
        /// while querying is logged and the method still returns true.
        /// </summary>
        private bool ImportDataFile(string processedFilePath)
        {
            string sFile;
            OleDbDataAdapter _oleDbDataAdapter = null;
            if (!File.Exists(processedFilePath))
            {
                string.Format(ImportMessages.FileNotFoundError(), processedFilePath);
                return (false);
            }

            string _szProcessTermFileName = ImportMessages.ProcessTermFileName();
            // The connection string is the prefix followed by the data folder, a separator and the
            // process-term file name, so that database lives under _dataFolderPath and not beside
            // the processed file.
            string szOleDbConnectionString = ImportMessages.ProcessTermConnectionPrefix() +
             _dataFolderPath + ImportMessages.ProcessTermPathSeparator() + _szProcessTermFileName;
            // Keeps the text after the last separator as the file name. When the separator is
            // absent, LastIndexOf gives -1, the start index becomes 0 and the whole path is used.
            sFile = processedFilePath.Substring(processedFilePath.LastIndexOf(ImportMessages.DoubleBackSlash()) + 1);

            try
            {
                // Each single quote in the file name is doubled before the name is formatted into
                // the query text. The adapter is built from the connection string, so it opens and
                // closes its own connection during Fill.
                _oleDbDataAdapter = new OleDbDataAdapter(string.Format(ImportMessages.ProcessTermQuery(), sFile.Replace("'", "''")), szOleDbConnectionString);
                // Fill adds the query's rows to whatever the table already holds, so repeated
                // calls build up terms from several files in one table.
                _oleDbDataAdapter.Fill(_dtProcessTerms);
                // Marks every row as unchanged, so the table holds no pending inserts after
                // loading.
                _dtProcessTerms.AcceptChanges();
            }
            catch (Exception exc)
            {
                // The exception is only logged; the table keeps any rows loaded before the
                // failure.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(),
                    ImportMessages.ReadProcessTermFileInfoError(), exc.Message);
            }
            finally
            {
                // The adapter is disposed on both paths, whether or not Fill succeeded.
                if (_oleDbDataAdapter != null)
                {
                    _oleDbDataAdapter.Dispose();
                    _oleDbDataAdapter = null;
                }
            }
            return (true);
        }


        /// <summary>
        /// Writes one header line and one line per row of _dtProcessTerms to exportTermsXmlPath. It
        /// does this only for the two include-subfolder methods, and it logs any exception instead
        /// of rethrowing it.
        /// </summary>
        private void WriteReportFile(string exportLogFilePath, string exportTermsXmlPath)
        {
            Contracts.SessionRecorder sessionRecorder = null;
            try
            {
                // For any other Method value the report is skipped entirely and no folder or file
                // is created.
                if (Method != ImportMessages.MethodIncludeSubFolders() && Method != ImportMessages.MethodIncludeSubFoldersAndTerms())
                {
                    return;
                }
                // The log folder is created here even though the report itself goes to
                // exportTermsXmlPath, which is opened separately below.
                if (!Directory.Exists(exportLogFilePath))
                {
                    Directory.CreateDirectory(exportLogFilePath);
                }
                sessionRecorder = new Contracts.SessionRecorder();
                string result = sessionRecorder.GetSessionName();
                // An empty session name is replaced by the default report name, so the format
                // arguments never contain an empty name.
                if (result == string.Empty)
                {
                    result = ImportMessages.DefaultReportName();
                }
                // Create truncates an existing file, so no bytes from an earlier report remain
                // past the end of the new content.
                using (FileStream fileStream = new FileStream(exportTermsXmlPath, System.IO.FileMode.Create))
                {
                    // Encoding.Unicode writes UTF-16 little-endian with a byte-order mark, so a
                    // reader of the report must expect that encoding.
                    using (StreamWriter streamWriter = new StreamWriter(fileStream, System.Text.Encoding.Unicode))
                    {
                        // The header line takes seven format arguments. The four column names are
                        // at positions 0, 2, 4 and 6, and the session name fills positions 1, 3
                        // and 5 between them. The data lines below use the same layout.
                        streamWriter.WriteLine(string.Format(ImportMessages.ReportLineFormat(), new object[]
					{
						ImportMessages.TermColumn(),
						result,
						ImportMessages.LogPathColumn(),
						result,
						ImportMessages.StatusColumn(),
						result,
						ImportMessages.ReasonColumn()
					}));
                        // Each row must have all four columns. A missing column makes the DataRow
                        // indexer throw, and the catch below logs it after the lines written so
                        // far.
                        foreach (DataRow current in this._dtProcessTerms.Rows)
                        {
                            streamWriter.WriteLine(string.Format(ImportMessages.ReportLineFormat(), new object[]
						{
							current[ImportMessages.TermColumn()].ToString(),
							result,
							current[ImportMessages.LogPathColumn()].ToString(),
							result,
							current[ImportMessages.StatusColumn()].ToString(),
							result,
							current[ImportMessages.ReasonColumn()].ToString()
						}));
                        }
                        streamWriter.Flush();
                        streamWriter.Close();
                    }
                    fileStream.Close();
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.ExportProcessTermsError(), exc.Message);
            }
        }

        /// <summary>
        /// Method is used to queue a request that moves the given item to the server.
        /// </summary>
        internal void QueueFolderMove(ContentItem file, int docLibraryID, Dictionary<string, object> propCollections, FolderOption folderOption)
        {
            // Nothing happens unless CanImportFiles is true. In that case the progress message is
            // reported before the job is built, so the UI shows the item even if queuing then
            // fails.
            if (CanImportFiles)
            {
                FileCollectionJob reqDocKITImportService = null;
                Dictionary<string, object> propCollection = propCollections;

                MessageData = ImportMessages.LazyConnectMessage();
                MessageSource = file.GetFullName();
                ReportProgress(MessageData, docLibraryID, UIUpdateState.Updating);
                try
                {
                    // With no request manager nothing is queued and no error is logged; the
                    // progress report above has already been sent.
                    if (file != null && _requestManager != null)
                    {
                        // The job gets this exporter, the item, the library ID, the property
                        // dictionary and the folder option, and it is queued as a history-version
                        // move request.
                        reqDocKITImportService = new FileCollectionJob(this, file, docLibraryID, propCollection, folderOption);
                        _requestManager.AddRequest(RequestType.MoveHistoryVersionOfFile, reqDocKITImportService, false, "");
                    }
                }
                catch (System.Web.Services.Protocols.SoapException soapEx)
                {
                    // SOAP faults are logged with their detail text when there is one. Any other
                    // exception is logged with its message.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForException(), ImportMessages.MovingHistoryVersionFilesToPathSoapException(), soapEx.Detail != null ? soapEx.Detail.InnerText : soapEx.Message, file.GetFullName());
                }
                catch (Exception exc)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForException(), ImportMessages.MovingHistoryVersionFilesToPathSoapException(), exc.Message, file.GetFullName());
                }
                finally
                {
                    reqDocKITImportService = null;
                }
            }
        }

        /// <summary>
        /// Method is used to queue a request that copies the given item to the server.
        /// </summary>
        internal void QueueFolderCopy(ContentItem fileItem, int docLibraryID, Dictionary<string, object> propCollections, FolderOption folderOption)
        {
            // Works like QueueFolderMove but builds a FolderCollectionJob and queues it with the
            // MoveDocument request type. Its progress message is the path-check text instead of
            // the connect text.
            if (CanImportFiles)
            {
                FolderCollectionJob reqDocKITImportService = null;
                Dictionary<string, object> propCollection = propCollections;

                MessageData = ImportMessages.CheckAndCreatePath();
                MessageSource = fileItem.GetFullName();
                ReportProgress(MessageData, docLibraryID, UIUpdateState.Updating);
                try
                {
                    if (fileItem != null && _requestManager != null)
                    {
                        // The property dictionary is passed on as given; both queue methods hand
                        // the caller's dictionary to the job.
                        reqDocKITImportService = new FolderCollectionJob(this, fileItem, docLibraryID, propCollection, folderOption);
                        _requestManager.AddRequest(RequestType.MoveDocument, reqDocKITImportService, false, "");
                    }
                }
                catch (System.Web.Services.Protocols.SoapException soapEx)
                {
                    // Logged with the same shape as the move case: the SOAP detail text when
                    // present, otherwise the message, plus the item's full name.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForException(), ImportMessages.MovingFilesToPathSoapException(), soapEx.Detail != null ? soapEx.Detail.InnerText : soapEx.Message, fileItem.GetFullName());
                }
                catch (Exception exc)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForException(), ImportMessages.MovingFilesToPathSoapException(), exc.Message, fileItem.GetFullName());
                }
                finally
                {
                    reqDocKITImportService = null;
                }
            }
        }

        /// <summary>
        /// Method is used to collect the selected documents of the given collection
        /// </summary> 
        internal void CollectSelectedItems(ref MappingSet processLogCollection, ref FileIdentity folder)
        {
            // Does nothing when either argument is null. The folder argument is checked but not
            // used by the loop.
            if (processLogCollection != null && folder != null)
            {
                try
                {
                    string sMessage;
                    // Each document is handled in its own try, so one failing document is logged
                    // and the remaining ones are still examined.
                    foreach (CacheKey document in processLogCollection.Documents)
                    {
                        // Reset for each document so that, if GetDisplayName throws, the log entry
                        // carries an empty name instead of the previous document's name.
                        sMessage = string.Empty;
                        try
                        {
                            sMessage = document.GetDisplayName();

                            if (document != null && document.IsSelected())
                            {
                                // Each selected document is stored as both key and value of
                                // ProcessedDocuments, which ProcessCollectedItems later walks
                                // through its Values.
                                processLogCollection.ProcessedDocuments.Add(document, document);
                            }
                        }
                        catch (Exception exc)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.BuildMoveProcessLogCollectionsIterationError(), ImportMessages.UniqueToken(), sMessage, exc.Message);
                        }
                    }
                }
                catch (Exception exc)
                {
                    // Catches failures of the enumeration itself, which stop the whole collection
                    // pass.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.BuildMoveProcessLogCollectionsIterationError(), exc.Message);
                }
            }
        }

        /// <summary>
        /// Method is used to check whether any path of the given items starts with the path prefix
        /// </summary> 
        private bool HasPrefixedItem(System.Collections.ObjectModel.ReadOnlyCollection<CacheKey> fileOriginalPath)
        {
            // Returns true as soon as one item's path starts with the PathFormat prefix, comparing
            // without regard to case. An empty collection gives false.
            bool bIsFilePathExceeded = false;
            try
            {
                foreach (CacheKey fullName in fileOriginalPath)
                {
                    if (fullName.GetPath().StartsWith(ImportMessages.PathFormat(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        bIsFilePathExceeded = true;
                        break;
                    }
                }
            }
            catch (Exception exc)
            {
                // Any exception during the scan makes the result false, even if a match had been
                // found before the exception was thrown.
                bIsFilePathExceeded = false;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForException(), ImportMessages.BuildCollectionsMaxPathError(), exc.Message);
            }
            return (bIsFilePathExceeded);
        }

        /// <summary>
        /// Method is used to update the metadata of the collected documents.
        /// </summary>
        private void ProcessCollectedItems(ref MappingSet processLogCollection)
        {
            // Walks the documents gathered by CollectSelectedItems and calls UpdateMetadata on
            // each with the current Header. A null collection is skipped without logging.
            try
            {
                if (processLogCollection != null)
                {
                    foreach (CacheKey document in processLogCollection.ProcessedDocuments.Values)
                    {
                        try
                        {
                            // The message fields are set for each document before its state is
                            // reported and its metadata update runs.
                            MessageData = ImportMessages.UpdatingDocumentsForTerm();
                            MessageCategory = ImportMessages.MetadataMapping();
                            MessageItem = document.GetDisplayName();
                            MessageSource = Header;

							ReportState(MessageData, UIUpdateState.Updating);
							// A failure here is logged with the document's move path and the
							// process folder's full name, and the loop continues with the next
							// document.
							document.UpdateMetadata(Header);
                        }
                        catch (Exception exc)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForException(), ImportMessages.UpdatingProcessTermDocumentError(), document.GetMoveDocumentPath(), processLogCollection.ProcessFolder.GetFullName(), exc.Message);
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                // Catches failures of the loop itself, such as enumerating ProcessedDocuments,
                // which end the pass.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForException(), ImportMessages.UpdatingProcessTermDocumentError(), exc.Message);
            }
        }
        #endregion

        /// <summary>
        /// Public property to read the complete path of the log file created during Move process. 
        /// </summary>
        public string LogFilePath
        {
            get
            {
                // A plain string concatenation with no separator inserted, so the value depends on
                // how the path passed to MoveProcess ends.
                return (_sMoveProcessLogPath + ImportMessages.MoveProcessLogFileName());
            }
        }
        /// <summary>
        /// Public method to start the move process from outside this package.
        /// Call this method with the path to read the move log and to move the files to corresponding folders / libraries.
        /// </summary>
        /// <param name="activityLogPath">The path to read the move log.</param>
        public MoveProcessResult MoveProcess(string activityLogPath)
        {
            // ExecuteMove, CloseReader's callers and LogFilePath all read this field, so it must
            // be set before the move runs.
            _sMoveProcessLogPath = activityLogPath;
            try
            {
                // ExecuteMove stores its result in _moveProcessResult, which is returned below.
                // That value stands even when an exception escapes here and is only logged.
                ExecuteMove();
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMoveException(), ImportMessages.MoveProcessError(), exc.Message); }
            return (_moveProcessResult);
        }
        /// <summary>
        /// Method is used to process the move log file
        /// </summary>
        public MoveProcessResult ExecuteMove()
        {
            // Runs the move only when a move option is set and Method is not the disabled value.
            // It checks or creates the destination, builds an optional timestamp subfolder, and
            // then moves each folder listed in the XML file using the records from the activity
            // data file. The metadata writer is closed at the end on every path.
            string szSourcePath = string.Empty;
            try
            {
                szSourcePath = _sMoveProcessLogPath;
				
                if (FormatSource.MoveSettings.MoveOption != MoveSettings.MoveOptions.None && Method != ImportMessages.MethodMoveDisabled())
                {
                    try
                    {
                        // The activity writer is closed and the metadata header is written before
                        // any entry line. A failure here is logged and the move still goes on.
                        CloseActivityWriter();
                        WriteMetadataHeader(szSourcePath);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.ProcessMoveProcessLogFileError(), ImportMessages.ReadProcessTermException(), ex.Message);
                    }
                    // Builds one summary entry for the destination: priority 1 when the folder was
                    // found or created, -1 when it is missing or could not be created.
                    ItemInfo destinationInfo = new ItemInfo();
                    try
                    {
                        destinationInfo.Modified = System.DateTime.Now;
                        destinationInfo.Description = FormatSource.MoveSettings.DestinationPath;

                        //Check the given destination path is available or not. If it is not available, Create destination path based user selection.
                        if (!System.IO.Directory.Exists(FormatSource.MoveSettings.DestinationPath))
                        {
                            // Without CreateDestination a missing destination sets the result to
                            // Incomplete. The Directory.Exists check below then skips all moving,
                            // so Incomplete is what gets returned.
                            if (FormatSource.MoveSettings.CreateDestination)
                            {
                                System.IO.Directory.CreateDirectory(FormatSource.MoveSettings.DestinationPath);
                                destinationInfo.Priority = 1;
                                destinationInfo.Tag = ImportMessages.DestinationPathCreated();
                            }
                            else
                            {
                                _moveProcessResult = MoveProcessResult.Incomplete;
                                destinationInfo.Priority = -1;
                                destinationInfo.Tag = ImportMessages.DestinationPathDoesNotExist();
                            }
                        }
                        else
                        {
                            destinationInfo.Priority = 1;
                            destinationInfo.Tag = ImportMessages.DestinationPathFound();
                        }
                    }
                    catch (Exception exc)
                    {
                        _moveProcessResult = MoveProcessResult.Incomplete;
                        destinationInfo.Priority = -1;
                        destinationInfo.Category = exc.Message;
                        destinationInfo.Tag = ImportMessages.DestinationPathCreationError();
                    }
                    // The destination summary is written before any item entry, so it is the first
                    // entry line of the move log.
                    WriteShortEntryLine(destinationInfo);
                    // Checked again because creation may have failed. Only an existing destination
                    // lets the move go ahead.
                    if (System.IO.Directory.Exists(FormatSource.MoveSettings.DestinationPath))
                    {
                        string sTempDstBackUpFolderPath = string.Empty;
                        string sDateTimeFormat = ImportMessages.TimeStampFormat();
                        try
                        {
                            sTempDstBackUpFolderPath = sTempDstBackUpFolderPath.Trim().EndsWith(ImportMessages.DoubleBackSlash()) ? FormatSource.MoveSettings.DestinationPath.Trim() : FormatSource.MoveSettings.DestinationPath.Trim() + ImportMessages.DoubleBackSlash();
                           
                            try
                            {
                                // With CreateTimeStampFolder the base path gets a subfolder named
                                // by the current time in TimeStampFormat. The path is extended
                                // before the folder is created, so if creation fails the error is
                                // logged and that path is still used as the base.
                                if (FormatSource.MoveSettings.CreateTimeStampFolder)
                                {
                                    sTempDstBackUpFolderPath = sTempDstBackUpFolderPath + System.DateTime.Now.ToString(sDateTimeFormat) + ImportMessages.DoubleBackSlash();
                                    if (!System.IO.Directory.Exists(sTempDstBackUpFolderPath))
                                    {
                                        System.IO.Directory.CreateDirectory(sTempDstBackUpFolderPath);
                                    }
                                }
                            }
                            catch (Exception exc)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.MoveFilesInLogFileError(), ImportMessages.MoveFilesInLogFileCannotCreateDirectory(), exc.Message);
                            }
                            ReportState(ImportMessages.CalculatingMoveFiles(), UIUpdateState.Calculation);

                            XmlReaderSettings xmlReaderSettings;
                            int iDocumentLibraryID;
                            string szQualifedFilePath, szFileInfo, szFileName;
                            List<ServerInfo> recordCollections;
                            try
                            {
                                // Whitespace nodes are skipped, so the loop below sees only
                                // elements and other significant nodes.
                                xmlReaderSettings = new XmlReaderSettings();
                                xmlReaderSettings.IgnoreWhitespace = true;
                                // The data file is opened as a forward-only reader before the XML
                                // is read, because ReadRecordsSince pulls rows from it once for
                                // each document element. No separator is inserted between the log
                                // path and the file name.
                                OpenActivityReader(_sMoveProcessLogPath + ImportMessages.MoveProcessDataFileName());
                                using (XmlReader xmlReader = XmlReader.Create(_sMoveProcessLogPath + ImportMessages.MoveProcessXmlFileName(), xmlReaderSettings))
                                {
                                    while (xmlReader.Read())
                                    {
                                        // Only elements named like DocumentElement, compared
                                        // without regard to case and carrying attributes, are
                                        // handled; every other node is passed over.
                                        if (xmlReader.NodeType == XmlNodeType.Element && string.Equals(xmlReader.Name, ImportMessages.DocumentElement(), StringComparison.InvariantCultureIgnoreCase) && xmlReader.HasAttributes)
                                        {
                                            // The per-element values are reset so a failure while
                                            // reading attributes cannot reuse the previous
                                            // element's library ID or path.
                                            iDocumentLibraryID = 0;
                                            szFileInfo = string.Empty;
                                            szFileName = string.Empty;
                                            szQualifedFilePath = string.Empty;
                                            recordCollections = null;
                                            try
                                            {
                                                // int.Parse throws when the attribute is missing or
                                                // not numeric. The error is logged and the library
                                                // ID stays 0, so the records matched below are those
                                                // with ID 0.
                                                iDocumentLibraryID = int.Parse(xmlReader.GetAttribute(ImportMessages.DocumentLibraryIdAttribute()));
                                                szFileInfo = xmlReader.GetAttribute(ImportMessages.FilePathAttribute());
                                            }
                                            catch (Exception exc)
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.ProcessMoveProcessLogFileError(), ImportMessages.MoveFilesInLogFileReadAttribute(), exc.Message);
                                            }

                                            try
                                            {
                                                // When the path ends with the separator, TrimEnd
                                                // removes every trailing backslash. For example
                                                // C:\Data\Reports\ becomes C:\Data\Reports, so the
                                                // next line gets Reports as the folder name.
                                                szFileInfo = szFileInfo.Trim().EndsWith(ImportMessages.DoubleBackSlash()) ? szFileInfo.Trim().TrimEnd(new char[] { '\\' }) : szFileInfo.Trim();
                                                szFileName = szFileInfo.Substring(szFileInfo.LastIndexOf('\\') + 1);
                                                // The folder keeps its own name under the backup
                                                // base. For example a base of D:\Backup\ and a name
                                                // of Reports give D:\Backup\Reports.
                                                szQualifedFilePath = sTempDstBackUpFolderPath + szFileName;
                                                ReportState(ImportMessages.CalculatingMoveEntries(), UIUpdateState.Calculation);
                                                // ReadRecordsSince only moves forward, so document
                                                // elements must come in the same ascending library
                                                // order as the data rows. An element whose library's
                                                // rows were already passed gets only what is left,
                                                // often nothing, and is skipped.
                                                recordCollections = ReadRecordsSince(iDocumentLibraryID);
                                            }
                                            catch (Exception exc)
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.ProcessMoveProcessLogFileError(), ImportMessages.MoveFilesInLogFileCreationError(), exc.Message);
                                            }
                                            // MoveEntry runs only when at least one record exists
                                            // for the library. It is called with SaveLog true, and
                                            // its result decides whether the emptied source folder
                                            // is deleted.
                                            if (recordCollections != null && recordCollections.Count() > 0 && MoveEntry(recordCollections, iDocumentLibraryID, szFileInfo, szQualifedFilePath, true))
                                            {
                                                try
                                                {
                                                    // After a successful move the source folder is
                                                    // removed only if nothing is left in it. Items that
                                                    // were blocked keep their folder in place.
                                                    if (System.IO.Directory.Exists(szFileInfo) && IsDirectoryEmpty(szFileInfo))
                                                    {
                                                        DeleteEmptyDirectory(iDocumentLibraryID, szFileInfo, szQualifedFilePath);
                                                    }
                                                }
                                                catch (Exception exc)
                                                {
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.MoveFilesInLogFileError(), ImportMessages.CreateMoveFilesBackupError(), szFileInfo, exc.Message);
                                                }
                                            }
                                        }
                                    }
                                }
                                // Closing the reader also closes its connection, because the
                                // command was run with CommandBehavior.CloseConnection.
                                CloseReader();
                            }
                            catch (Exception exc)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.MoveProcessLogFileError(), ImportMessages.MoveProcessLogFileDetail(), exc.Message);
                            }
                            // _iFolderBlockCount is raised by MoveEntry and DeleteEmptyDirectory
                            // for every negative result. Any such failure gives Incomplete, and
                            // none gives Complete.
                            if (_iFolderBlockCount == 0)
                            {
                                _moveProcessResult = MoveProcessResult.Complete;
                            }
                            else
                            {
                                _moveProcessResult = MoveProcessResult.Incomplete;
                            }
                        }
                        catch (Exception ex)
                        {
                            // An exception that escapes the inner blocks marks the whole move as
                            // Terminated instead of Incomplete.
                            _moveProcessResult = MoveProcessResult.Terminated;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.ProcessMoveProcessLogFileError(), ex.Message);
                        }
                    }
                }
                else
                {
                    // When the move is switched off, only a log entry is written, and
                    // _moveProcessResult is returned unchanged.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.ProcessMoveProcessLogFileError(), ImportMessages.MoveNotAvailable());
                }
            }
            catch (Exception ex)
            {
                _moveProcessResult = MoveProcessResult.Incomplete;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.ProcessMoveProcessLogFileError(), ex.Message);
            }
            // Reached on every path because the outer catch handles all exceptions, so the
            // metadata writer opened for this run is always closed.
            CloseMetadataWriter();
            return (_moveProcessResult);
        }

        /// <summary>
        /// Method for reading the activity records of the given document library.
        /// </summary>
        private List<ServerInfo> ReadRecordsSince(int iDocLibID)
        {
            // Returns the records for one library by reading _activityReader forward. Rows with a
            // lower library ID are passed over. The first row with a higher ID is stored in
            // _lastRecordItem and _iLastDocumentLibraryId, and reading stops there, so the next
            // call for that library starts with it.
            List<ServerInfo> recordItems = null;
            try
            {
                recordItems = new List<ServerInfo>();
                // The row stored by the previous call belongs to this library, so it is added
                // first, before reading continues past it.
                if (iDocLibID == _iLastDocumentLibraryId)
                {
                    recordItems.Add(_lastRecordItem);
                }
                // If the reader was never opened or is already closed, Read throws. The outer
                // catch logs it and the list built so far is returned.
                while (_activityReader.Read())
                {
                    int iDocID = 0, iResultFlag = 0;
                    string sOriginalSrc, sMetadata, sDocumentDestination, sResultFlagMessage;
                    ServerInfo recordItem = null;
                    sOriginalSrc = string.Empty;
                    sMetadata = string.Empty;
                    sDocumentDestination = string.Empty;
                    sResultFlagMessage = string.Empty;
                    try
                    {
                        // TryParse leaves 0 on a bad value. A row with an unreadable ID therefore
                        // counts as library 0, and it is skipped whenever a higher library is
                        // requested.
                        int.TryParse(_activityReader[ImportMessages.DocumentLibraryIdColumn()].ToString(), out iDocID);
                        sOriginalSrc = _activityReader[ImportMessages.FilePathAttribute()].ToString();
                        int.TryParse(_activityReader[ImportMessages.ResultFlagColumn()].ToString(), out iResultFlag);
                        sMetadata = _activityReader[ImportMessages.MetadataColumn()].ToString();
                        sDocumentDestination = _activityReader[ImportMessages.DocumentDestinationColumn()].ToString();
                        sResultFlagMessage = _activityReader[ImportMessages.ResultFlagMessageColumn()].ToString();
                        if (iDocID == iDocLibID)
                        {
                            // Keeps at most one record per source path: an earlier record with the
                            // same Host is removed, so the latest row for a path wins.
                            IEnumerable<ServerInfo> documentIDWithCollections = recordItems.Cast<ServerInfo>().Where(x => x.Host == sOriginalSrc);
                            if (documentIDWithCollections != null && documentIDWithCollections.Any())
                            {
                                recordItems.Remove(documentIDWithCollections.First());
                            }
                            // The record fields carry the row's values: Port is the library ID,
                            // Host the source path, Level the result flag, Scope the metadata,
                            // Alias the destination text and Label the result message. MoveEntry
                            // reads them under these names.
                            recordItem = new ServerInfo();
                            recordItem.Port = iDocID;
                            recordItem.Host = sOriginalSrc;
                            recordItem.Level = iResultFlag;
                            recordItem.Scope = sMetadata;
                            recordItem.Alias = sDocumentDestination;
                            recordItem.Label = sResultFlagMessage;
                            recordItems.Add(recordItem);
                        }
                        else if (iDocID > iDocLibID)
                        {
                            // This row belongs to a later library, so it is kept for the next call
                            // instead of being lost. The break leaves the reader positioned just
                            // after it.
                            _lastRecordItem = new ServerInfo();
                            _lastRecordItem.Port = iDocID;
                            _lastRecordItem.Host = sOriginalSrc;
                            _lastRecordItem.Level = iResultFlag;
                            _lastRecordItem.Scope = sMetadata;
                            _lastRecordItem.Alias = sDocumentDestination;
                            _lastRecordItem.Label = sResultFlagMessage;
                            _iLastDocumentLibraryId = iDocID;
                            break;
                        }
                    }
                    catch (Exception exc)
                    {
                        // A failure on one row is logged and reading goes on with the next row.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.ReadRecordsError(), ImportMessages.ReadRecordError(), exc.Message);
                    }
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.ReadRecordsError(), ImportMessages.ReadRecordsLoopError(), exc.Message);
            }
            return (recordItems);
        }

        /// <summary>
        /// Closes and disposes the shared activity reader if one exists. Errors are logged, not
        /// rethrown.
        /// </summary>
        private void CloseReader()
        {
            try
            {
                if (_activityReader != null)
                {
                    _activityReader.Close();
                    _activityReader.Dispose();
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.FinalizeErrorInSQLConnection(), exc.Message);
            }
        }

        /// <summary>
        /// Opens the data file with the query from DocumentInfoQuery and stores the reader in
        /// _activityReader for ReadRecordsSince.
        /// </summary>
        private void OpenActivityReader(string szFileName)
        {
            try
            {
                if (!File.Exists(szFileName))
                {
                    // A missing file is only logged, and _activityReader keeps whatever it held
                    // before.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextSQLException(), ImportMessages.MoveFilesInLogFileInitializationError(), ImportMessages.ActivityFileMissing(), string.Format(ImportMessages.FileNotFoundError(), szFileName));
                }
                else if (szFileName != null)
                {
                    OleDbConnection objOleDbConnection = null;
                    OleDbCommand objOleDbCommand = null;
                    System.Text.StringBuilder objSBOleDbConnectionString = null;
                    string szPassword = ImportMessages.DatabasePassword();
                    string szSQLQuery = string.Empty;
                    // The connection string is built from the file name and the password, which is
                    // passed by reference.
                    objSBOleDbConnectionString = new System.Text.StringBuilder(Contracts.ConnectionHelper.BuildConnectionString(szFileName, ref szPassword));
                    objOleDbConnection = new OleDbConnection(objSBOleDbConnectionString.ToString());
                    objOleDbConnection.Open();
                    szSQLQuery = ImportMessages.DocumentInfoQuery();
                    objOleDbCommand = new OleDbCommand(szSQLQuery, objOleDbConnection);
                    // CommandBehavior.CloseConnection ties the connection to the reader, so
                    // CloseReader closing the reader also closes the connection opened above.
                    _activityReader = objOleDbCommand.ExecuteReader(CommandBehavior.CloseConnection);
                }
            }
            catch (Exception exc)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextSQLException(), ImportMessages.MoveFilesInLogFileInitializationError(), exc.Message);
            }
        }

        /// <summary>
        /// Moves one folder or file from OriginalSource to DocumentDestination, but only when
        /// recordList holds a record whose Host equals OriginalSource. For folders it creates the
        /// destination and recurses into files and then subfolders. Each handled item writes one
        /// entry line, and each negative result adds one to _iFolderBlockCount.
        /// </summary>
        private bool MoveEntry(List<ServerInfo> recordList, int DocLibID, string OriginalSource, string DocumentDestination, bool SaveLog)
        {
            bool bIsFolderAvailable = false;
            bool bIsFolderPathReadAccessPermitted = true;
            int iResultFlag = 0;
            int iDocumentLibraryId = DocLibID;
            string sResultFlagMessage = string.Empty;
            string sDetailedMessage = string.Empty;
            ItemInfo entryInfo = null;
            ServerInfo matchedRecord = null;
            List<ServerInfo> recordItems = null;
            try
            {
                // The return value starts as SaveLog. Only the directory branch overwrites it, so
                // for files, for items without a record and after an exception the caller gets
                // SaveLog back.
                bIsFolderAvailable = SaveLog;
                recordItems = recordList;
                entryInfo = new ItemInfo();
                entryInfo.Modified = System.DateTime.Now;
                entryInfo.Name = OriginalSource;
                entryInfo.Description = DocumentDestination;
                entryInfo.Size = iDocumentLibraryId;
                IEnumerable<ServerInfo> documentIDWithCollections = recordItems.Cast<ServerInfo>().Where(x => x.Host == OriginalSource);
                // An item with no matching record is left alone: nothing is moved, no entry is
                // written and the count does not change. This also holds for children reached by
                // recursion.
                if (documentIDWithCollections.Count() > 0)
                {
                    matchedRecord = documentIDWithCollections.First();
                    if (System.IO.Directory.Exists(OriginalSource))
                    {
                        try
                        {
                            // Under ExcludeErrorsAndWarning a folder is blocked if its record has
                            // a negative Level, or a positive Level with non-empty metadata, or a
                            // truncated-path prefix in Alias together with Level 20 or more. For
                            // example Level 1 with metadata "x" blocks, while Level 1 with empty
                            // metadata does not.
                            if (FormatSource.MoveSettings.MoveOption == MoveSettings.MoveOptions.ExcludeErrorsAndWarning)
                            {
                                if (matchedRecord != null && ((matchedRecord.Level < 0) || ((matchedRecord.Level > 0) && !string.IsNullOrEmpty(matchedRecord.Scope)) || ((matchedRecord.Alias.StartsWith(ImportMessages.SourceFilepathIsTruncated(), StringComparison.InvariantCulture) || matchedRecord.Alias.StartsWith(ImportMessages.DestinationFilepathIsTruncated(), StringComparison.InvariantCulture)) && (matchedRecord.Level >= 20))))
                                {
                                    iResultFlag = 20;
                                    sDetailedMessage = ImportMessages.AFileCannotBeMoveDueToPreviousErrors();
                                    sResultFlagMessage = ImportMessages.FileCannotBeMoveDueToPreviousErrors();
                                    bIsFolderPathReadAccessPermitted = false;
                                }
                            }
                            else if (FormatSource.MoveSettings.MoveOption == MoveSettings.MoveOptions.IncludeWarningsOnly)
                            {
                                // Under IncludeWarningsOnly only a negative Level, or a
                                // truncated-path prefix with Level 20 or more, blocks the folder.
                                // Positive Levels with metadata pass.
                                if (matchedRecord != null && ((matchedRecord.Level < 0) || ((matchedRecord.Alias.StartsWith(ImportMessages.SourceFilepathIsTruncated(), StringComparison.InvariantCulture) || matchedRecord.Alias.StartsWith(ImportMessages.DestinationFilepathIsTruncated(), StringComparison.InvariantCulture)) && (matchedRecord.Level >= 20))))
                                {
                                    iResultFlag = 20;
                                    sDetailedMessage = ImportMessages.AFileCannotBeMoveDueToPreviousErrors();
                                    sResultFlagMessage = ImportMessages.DueMissingReferredSourcePath();
                                    bIsFolderPathReadAccessPermitted = false;
                                }
                            }
                            else if (FormatSource.MoveSettings.MoveOption == MoveSettings.MoveOptions.ExcludeErrorsAndWarning)
                            {
                                if (matchedRecord != null)
                                {
                                    if (matchedRecord.Alias.StartsWith(ImportMessages.SourceFilepathIsTruncated(), StringComparison.InvariantCulture) || matchedRecord.Alias.StartsWith(ImportMessages.DestinationFilepathIsTruncated(), StringComparison.InvariantCulture))
                                    {
                                        if (matchedRecord.Level >= 20)
                                        {
                                            iResultFlag = 20;
                                            sDetailedMessage = ImportMessages.AFileCannotBeMoveDueToPreviousErrors();
                                            sResultFlagMessage = ImportMessages.FolderCannotBeMoveDueToTruncatedPath();
                                            bIsFolderPathReadAccessPermitted = false;
                                        }
                                    }
                                }
                            }
                            // A blocked item keeps the flag 20 set above and skips creation. For
                            // an allowed item a new folder gives flag 1 and an existing folder
                            // gives flag 20.
                            if (bIsFolderPathReadAccessPermitted)
                            {
                                if (!System.IO.Directory.Exists(DocumentDestination))
                                {
                                    System.IO.Directory.CreateDirectory(DocumentDestination);
                                    iResultFlag = 1;
                                    sDetailedMessage = ImportMessages.DestinationPathCreated();
                                }
                                else
                                {
                                    // An existing destination folder is not an error. The flag
                                    // stays positive, so the folder's contents are still moved
                                    // into it below.
                                    iResultFlag = 20;
                                    sDetailedMessage = ImportMessages.FolderAlreadyExistsMessage();
                                }
                            }
                        }
                        catch (System.UnauthorizedAccessException aexc)
                        {
                            // Access and IO failures give flag -1. These failures are logged with
                            // the destination path, the exception's HRESULT from
                            // Marshal.GetHRForException and its message; other exceptions are
                            // recorded only in the entry.
                            iResultFlag = -1;
                            sDetailedMessage = ImportMessages.DestinationPathCreationError();
                            sResultFlagMessage = ImportMessages.OriginalSourceFileAccessIssue();

                            int iHResult = Marshal.GetHRForException(aexc);
                            string szLogMessage = string.Format(ImportMessages.MoveFilesToPortalExceptionWritePathUnauthorizedLogMessage(), DocumentDestination, iHResult, aexc.Message);
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMoveException(), ImportMessages.MoveFilesToPortalException(), szLogMessage);
                        }
                        catch (System.IO.IOException ioexc)
                        {
                            iResultFlag = -1;
                            sDetailedMessage = ImportMessages.DestinationPathCreationError();
                            sResultFlagMessage = ImportMessages.ADestinationRelatedIOExceptions();

                            int iHResult = Marshal.GetHRForException(ioexc);
                            string szLogMessage = string.Format(ImportMessages.MoveFilesToPortalIOExceptionWritePathLogMessage(), DocumentDestination, iHResult, ioexc.Message);
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMoveException(), ImportMessages.MoveFilesToPortalException(), szLogMessage);
                        }
                        catch (Exception exc)
                        {
                            iResultFlag = -1;
                            sResultFlagMessage = exc.Message;
                            sDetailedMessage = ImportMessages.DestinationPathCreationError();
                        }
                        // The folder counts as available only when the flag is positive and the
                        // item was not blocked. Flag 1 (created) and 20 (already present) go on
                        // into the contents; a blocked 20 or any -1 does not.
                        bIsFolderAvailable = (iResultFlag <= 0) ? false : bIsFolderPathReadAccessPermitted;
                        if (bIsFolderAvailable)
                        {
                            // Files are moved before subfolders. Each child is looked up in the
                            // same record list, so only children with their own record are moved.
                            DirectoryInfo objParent = new DirectoryInfo(OriginalSource);
                            DirectoryInfo[] objSubDir = objParent.GetDirectories();
                            FileInfo[] objChildFiles = objParent.GetFiles();
                            foreach (FileInfo file in objChildFiles)
                            {
                                string temppath = System.IO.Path.Combine(DocumentDestination, file.Name);
                                MoveEntry(recordItems, iDocumentLibraryId, file.FullName, temppath, true);
                            }
                            foreach (DirectoryInfo subdir in objSubDir)
                            {
                                string temppath = System.IO.Path.Combine(DocumentDestination, subdir.Name);
                                MoveEntry(recordItems, iDocumentLibraryId, subdir.FullName, temppath, true);
                                // After recursing into a subfolder, the source subfolder is
                                // deleted once it is empty. Folders are thus removed from the
                                // deepest level upward as their contents move out.
                                if (IsDirectoryEmpty(subdir.FullName))
                                {
                                    DeleteEmptyDirectory(iDocumentLibraryId, subdir.FullName, temppath);
                                }
                            }
                        }
                    }
                    else
                    {
                        if (System.IO.File.Exists(OriginalSource))
                        {
                            try
                            {
                                if (FormatSource.MoveSettings.MoveOption == MoveSettings.MoveOptions.ExcludeErrorsAndWarning)
                                {
                                    // For files the truncated-path prefixes checked are
                                    // SourceFilepathIsTruncated and OriginalFilepathIsTruncated.
                                    // The block rules are otherwise the same as for folders.
                                    if (matchedRecord != null && ((matchedRecord.Level < 0) || ((matchedRecord.Level > 0) && !string.IsNullOrEmpty(matchedRecord.Scope)) || ((matchedRecord.Alias.StartsWith(ImportMessages.SourceFilepathIsTruncated(), StringComparison.InvariantCulture) || matchedRecord.Alias.StartsWith(ImportMessages.OriginalFilepathIsTruncated(), StringComparison.InvariantCulture)) && (matchedRecord.Level >= 20))))
                                    {
                                        iResultFlag = 20;
                                        sDetailedMessage = ImportMessages.SourceFileBlockedByPreviousErrors();
                                        sResultFlagMessage = ImportMessages.ACannotMoveDueMissingOriginalSourcePath();
                                        bIsFolderPathReadAccessPermitted = false;
                                    }
                                }
                                else if (FormatSource.MoveSettings.MoveOption == MoveSettings.MoveOptions.IncludeWarningsOnly)
                                {
                                    if (matchedRecord != null && ((matchedRecord.Level < 0) || ((matchedRecord.Alias.StartsWith(ImportMessages.SourceFilepathIsTruncated(), StringComparison.InvariantCulture) || matchedRecord.Alias.StartsWith(ImportMessages.OriginalFilepathIsTruncated(), StringComparison.InvariantCulture)) && (matchedRecord.Level >= 20))))
                                    {
                                        iResultFlag = 20;
                                        sDetailedMessage = ImportMessages.SourceFileBlockedByPreviousErrors();
                                        sResultFlagMessage = ImportMessages.DueMissingOriginalSourcePath();
                                        bIsFolderPathReadAccessPermitted = false;
                                    }
                                }
                                else if (FormatSource.MoveSettings.MoveOption == MoveSettings.MoveOptions.ExcludeErrorsAndWarning)
                                {
                                    if (matchedRecord != null)
                                    {
                                        if (matchedRecord.Alias.StartsWith(ImportMessages.SourceFilepathIsTruncated(), StringComparison.InvariantCulture) || matchedRecord.Alias.StartsWith(ImportMessages.OriginalFilepathIsTruncated(), StringComparison.InvariantCulture))
                                        {
                                            if (matchedRecord.Level >= 20)
                                            {
                                                iResultFlag = 20;
                                                sDetailedMessage = ImportMessages.SourceFileBlockedByPreviousErrors();
                                                sResultFlagMessage = ImportMessages.CannotMoveDueTruncatedOriginalPath();
                                                bIsFolderPathReadAccessPermitted = false;
                                            }
                                        }
                                    }
                                }
                                if (bIsFolderPathReadAccessPermitted)
                                {
                                    if (!System.IO.File.Exists(DocumentDestination))
                                    {
                                        // The file is moved only when nothing exists at the
                                        // destination. An existing file gives flag 20 and the
                                        // source stays where it is.
                                        System.IO.File.Move(OriginalSource, DocumentDestination);
                                        iResultFlag = 1;
                                        sDetailedMessage = ImportMessages.ISourceFileMoveSucceded();
                                    }
                                    else
                                    {
                                        iResultFlag = 20;
                                        sDetailedMessage = ImportMessages.FileAlreadyExistsMessage();
                                    }
                                }
                            }
                            catch (System.UnauthorizedAccessException uauexc)
                            {
                                iResultFlag = -1;
                                sResultFlagMessage = uauexc.Message;
                                sDetailedMessage = ImportMessages.ADestinationRelatedFileSystemExceptions();
                                int iHResult = Marshal.GetHRForException(uauexc);
                                string szLogMessage = string.Format(ImportMessages.MoveFilesToPortalExceptionWritePathUnauthorizedLogMessageFull(), DocumentDestination, iHResult, uauexc.Message, OriginalSource);
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMoveException(), ImportMessages.MoveFilesToPortalException(), szLogMessage);
                            }
                            catch (System.IO.IOException ioexc)
                            {
                                iResultFlag = -1;
                                sResultFlagMessage = ioexc.Message;
                                sDetailedMessage = ImportMessages.ADestinationRelatedFileSystemExceptions();
                                int iHResult = Marshal.GetHRForException(ioexc);
                                string szLogMessage = string.Format(ImportMessages.MoveFilesToPortalIOExceptionWritePathLogMessageFull(), DocumentDestination, iHResult, ioexc.Message, OriginalSource);
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMoveException(), ImportMessages.MoveFilesToPortalException(), szLogMessage);
                            }
                            catch (Exception exc)
                            {
                                iResultFlag = -1;
                                sResultFlagMessage = exc.Message;
                                sDetailedMessage = ImportMessages.ADestinationRelatedFileSystemExceptions();
                            }
                        }
                        else
                        {
                            // A source path that is neither a folder nor a file gives -1, which
                            // counts as a failure.
                            iResultFlag = -1;
                            sDetailedMessage = ImportMessages.OriginalSourceFileDoesNotExists();
                        }
                    }
                    // Only negative flags count as failures. A flag of 20 for a blocked or already
                    // existing item does not affect the Complete result.
                    if (iResultFlag < 0)
                    {
                        _iFolderBlockCount = _iFolderBlockCount + 1;
                    }
                    // The entry keeps the detail text in Tag, the result message in Category and
                    // the flag in Priority, beside the paths and library ID set above, and is
                    // written for every item that had a record.
                    entryInfo.Tag = sDetailedMessage;
                    entryInfo.Category = sResultFlagMessage;
                    entryInfo.Priority = iResultFlag;
                    WriteShortEntryLine(entryInfo);
                }
            }
            catch (Exception ex)
            {
                // An exception outside the inner handlers is logged and counted as one failure. No
                // entry line is written for the item.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.ImportFilesInEntityModeError(), ex.Message);
                _iFolderBlockCount = _iFolderBlockCount + 1;
            }

            return (bIsFolderAvailable);
        }

        public bool IsDirectoryEmpty(string folderPath)
        {
            // Any stops at the first entry found, so only one entry is read. A missing folder
            // makes the enumeration throw, which the callers' catch blocks handle.
            return !Directory.EnumerateFileSystemEntries(folderPath).Any();
        }

        /// <summary>
        /// Deletes one emptied source folder and writes an entry for it, with flag 1 on success and
        /// -1 when the folder is missing or the delete fails. A negative result adds one to
        /// _iFolderBlockCount.
        /// </summary>
        private void DeleteEmptyDirectory(int DocLibID, string OriginalSource, string DocumentDestination)
        {
            int iResultFalg = 0;
            ItemInfo entryInfo = null;
            string sDetailedMessage = string.Empty;
            string sResultFlagMessage = string.Empty;

            try
            {
                entryInfo = new ItemInfo();
                entryInfo.Modified = System.DateTime.Now;
                entryInfo.Name = OriginalSource;
                entryInfo.Description = DocumentDestination;
                entryInfo.Size = DocLibID;
                if (System.IO.Directory.Exists(OriginalSource))
                {
                    // Directory.Delete without the recursive flag throws if the folder still has
                    // entries. Callers check IsDirectoryEmpty first, so a throw here means the
                    // folder changed in between or access was refused.
                    System.IO.Directory.Delete(OriginalSource);
                    sDetailedMessage = ImportMessages.AMoveFilesInLogFileSubFolderDeletionSucceded();
                    iResultFalg = 1;
                }
                else
                {
                    iResultFalg = -1;
                    sDetailedMessage = ImportMessages.AMoveFilesInLogFileSubFolderDeletionSourceFolderMissing();
                }
            }
            catch (Exception exc)
            {
                iResultFalg = -1;
                sResultFlagMessage = exc.Message;
                sDetailedMessage = ImportMessages.AMoveFilesInLogFileSubFolderDeletionExceptions();
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ImportMessages.LogTextForMethodException(), ImportMessages.MoveFilesInLogFileSubFolderDeletionLogMessage(), OriginalSource, exc.Message);
            }

            // A failed delete counts toward _iFolderBlockCount like a failed move, so leftover
            // source folders make the move Incomplete.
            if (iResultFalg < 0)
            {
                _iFolderBlockCount = _iFolderBlockCount + 1;
            }
            entryInfo.Tag = sDetailedMessage;
            entryInfo.Category = sResultFlagMessage;
            entryInfo.Priority = iResultFalg;
            WriteShortEntryLine(entryInfo);
        }
    }
}
