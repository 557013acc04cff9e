/*
 * Runs one named export task from start to finish and supplies the helpers the export uses for
 * metadata files, permission rows and name length limits. RunTask loads the task settings and, for
 * a scheduled run with saved credentials, fetches those credentials. It then copies the task and
 * options files into the temporary directory, records the file and folder name limits, calls
 * beginExport and maps the resulting _exitStatus onto a RunTaskResult. The two ExportMetadata
 * overloads pick a writer for the configured metadata format, build a file name, open the file in
 * create, append or reopen mode, write headers and record a result row. These methods share
 * _taskoptions, _exportedFile, _cObject, _siteGroupingHashTable and the statistics fields with the
 * rest of the partial class. In the view-title overload, FindMetadataRecord fills sequence,
 * _existingFileType and subsiteOffsetCount, and the Open call that follows reads them.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using Pelvera.SPListX;
using Pelvera.SPListX.Exporting;
using Pelvera.SPListX.Exporting.Model;
using System.Net;
using System.IO;
using Pelvera.SharePoint.Remoting.RequestManagement;
namespace ListExport
{
    public partial class ListExporter : ExportJobBase, IMetadataTracker, ExportHostModel.IExportCallbacks
    {
        #region Public Methods
        /// <summary>
        /// Returns Failed unless the export ends normally with a known status: Complete maps to
        /// Successful, CouldntContinue and Failed map to Failed, InCompleteByEvalLimit maps to
        /// Incomplete, and InCompleteByCancellation maps to Cancelled. Any other status keeps the
        /// Failed default. isScheduledRun is passed by ref but is only read here, to decide whether
        /// saved credentials are loaded.
        /// </summary>
        public RunTaskResult RunTask(string taskName, ref bool isScheduledRun)
        {
            // Stored before anything else, so the settings load below and later helpers see the
            // current task name.
            _curTaskName = taskName;
            // Default result. It is still the answer if an exception is thrown before the status
            // mapping below is reached.
            RunTaskResult functionReturnValue = RunTaskResult.Failed;
            try
            {
                TaskRunnerEventSource.EventWriteLogMsg(StringTable.ReadText218(), "", "", 0, 0, 0, 0, 0, 0, 0);
                // The temporary directory must exist before the File.Copy calls below, because
                // File.Copy does not create missing target folders.
                if (!FileSystemHelpers.DirectoryHelper.Exists(TemporaryFileDirectory))
                {
                    FileSystemHelpers.DirectoryHelper.Create(TemporaryFileDirectory);
                }

                // Settings are loaded per task name and list kind. Every later step, including
                // credentials, name limits and metadata options, reads from this _taskoptions
                // instance.
                _taskoptions = TaskSettings.Load(_curTaskName, _SPList);
                //Scheduled run then we need to pass the saved user credentials
                if (isScheduledRun == true && _taskoptions.SourceSite.SaveCredentials == true)
                {
                    creds = ExportHostModel.CredentialProvider.GetCredentials(_taskoptions.SourceSite.DomainUserName);
                    _credentials = creds;
                }
                // Runs after credentials are settled and before beginExport, so the export is
                // configured with the final credentials and options.
                setExportConfigDetails();
                // File.Copy is called without the overwrite flag, so an existing file at the
                // target name makes it throw. The run then goes to the catch below with Failed.
                File.Copy(_taskoptions.GetTaskFilePath(), TemporaryFileDirectory + StringTable.ReadText219());
                // The options file is optional. The task file on the line above is copied
                // unconditionally.
                if (File.Exists(_taskoptions.GetOptionsFilePath()))
                {
                    File.Copy(_taskoptions.GetOptionsFilePath(), TemporaryFileDirectory + StringTable.ReadText220());
                }
                // A limit of zero or less turns truncation off. For example,
                // MaxAllowedFileNameLength 0 gives _hasFileLength false, and TruncateFileName then
                // only trims spaces.
                _maxFileLength = _taskoptions.FileOptions.MaxAllowedFileNameLength;
                _hasFileLength = (_maxFileLength > 0);
                _maxFolderNameLength = _taskoptions.FolderOptions.MaxAllowedFolderNameLength;
                _hasFolderLength = (_maxFolderNameLength > 0);
                // Runs the export itself. The outcome is read from _exitStatus after this call
                // returns.
                beginExport();
                // ExportMetadata skips membership and permission output for web ids already in
                // this table. Clearing it here means the next run starts with no web treated as
                // already handled.
                _siteGroupingHashTable.Clear();
                Diagnostics.LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText221(), _exitStatus.ToString());
                if (_exitStatus == ExportResult.Complete)
                {
                    functionReturnValue = RunTaskResult.Successful;
                }
                else if (_exitStatus == ExportResult.CouldntContinue || _exitStatus == ExportResult.Failed)
                {
                    functionReturnValue = RunTaskResult.Failed;
                }
                else if (_exitStatus == ExportResult.InCompleteByEvalLimit)
                {
                    functionReturnValue = RunTaskResult.Incomplete;
                }
                else if (_exitStatus == ExportResult.InCompleteByCancellation)
                {
                    functionReturnValue = RunTaskResult.Cancelled;
                }

                // Progress is forced to 100 and refreshed only on the normal path. An exception
                // thrown earlier skips this block.
                _processComplete = true;
                _tmrProgress = 100;
                tmrUpdateProgress();
                // The per-run counters are reset only after a normal finish. If an exception ends
                // the run, the counters keep their values.
                _statis_listsCount = 0;
                _statis_itemsCount = 0;
                _statis_filesCount = 0;
                _statis_bytes = 0;
                _usageCount = 0;
            }
            catch (Exception Exp)
            {
                // The logged result is whatever functionReturnValue held when the exception was
                // thrown. For example, a failure inside tmrUpdateProgress after a Complete status
                // still returns Successful.
                Diagnostics.LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText221(), taskName, Exp.Message);
            }
            // Logged on both the normal and the exception path, just before returning.
            Diagnostics.LogProvider.GetLogger().WriteToLog(StringTable.ReadText039(), StringTable.ReadText221(), functionReturnValue.ToString());
            return functionReturnValue;
        }
        /// <summary>
        /// Returns false on every path, whether or not the abort succeeds.
        /// </summary>
        public bool CancelTask()
        {
            try
            {
                // The flag is raised before TaskCanceller.Abort is called, so it is already set
                // even if Abort throws into the catch.
                _abTask = true;
                TaskCanceller.Abort(false);
            }
            catch (Exception Exp)
            {
                Diagnostics.LogProvider.GetLogger().WriteToLog(this.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, Exp.Message);
            }
            return false;
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Starts from a default name chosen by provider, then replaces it with the name carried by
        /// the request credentials when one is present. For example, Domain "D" and UserName "u"
        /// give D, then the account separator, then u. A user name with no domain is returned as it
        /// is. With both fields empty, the default is kept.
        /// </summary>
        private string ResolveUserName(ICredentials requestCredentials)
        {
            string userdomainstring = string.Empty;

            // For the Holdingpen provider the default is a fixed table string. For any other
            // provider it is the process's own domain and user name.
            if (_taskoptions.SourceSite.Provider == Pelvera.SharePoint.Remoting.RequestManagement.StsProvider.Holdingpen)
            {
                userdomainstring = StringTable.ReadText215();
            }
            else
            {
                userdomainstring = Environment.UserDomainName + StringTable.ReadAccountSeparator() + Environment.UserName;
            }
            try
            {
                if (requestCredentials != null)
                {
                    // A non-null credential that is not a NetworkCredential makes this cast throw.
                    // The exception is logged and the default name from above is returned.
                    NetworkCredential nc = (NetworkCredential)requestCredentials;
                    if (!string.IsNullOrEmpty(nc.Domain) && !string.IsNullOrEmpty(nc.UserName))
                    {
                        userdomainstring = nc.Domain + StringTable.ReadAccountSeparator() + nc.UserName;
                    }
                    else if (!string.IsNullOrEmpty(nc.UserName) && nc.UserName.Contains(StringTable.ReadText216()))
                    {
                        userdomainstring = nc.UserName;
                    }
                    else if (!string.IsNullOrEmpty(nc.UserName))
                    {
                        userdomainstring = nc.UserName;
                    }
                }
            }
            catch (Exception E)
            {
                Diagnostics.LogProvider.GetLogger().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText217(), E.Message);
            }
            return userdomainstring;
        }

        /// <summary>
        /// Splits off the extension, truncates only the base name so the extension survives, and
        /// then reattaches the extension. For example, with a limit of 20 and a 4-character
        /// extension, a 30-character base is cut to 16, giving 20 characters before trimming.
        /// </summary>
        private string TruncateFileName(string fileName)
        {
            string validFileName = fileName;

            string ext = "";
            // IndexOf only tests whether a separator is present. The split itself uses
            // LastIndexOf, so for a name with two separators the extension is everything from the
            // last one onward.
            if ((validFileName.IndexOf(StringTable.ReadExtensionSeparator()) >= 0))
            {
                ext = validFileName.Substring(validFileName.LastIndexOf(StringTable.ReadExtensionSeparator()));
                validFileName = validFileName.Substring(0, validFileName.LastIndexOf(StringTable.ReadExtensionSeparator()));
            }


            if ((_hasFileLength))
            {
                // The base may use only the limit minus the extension length. If that is zero or
                // less, for example a limit of 3 with a 4-character extension, TruncateToLength
                // leaves the base unchanged.
                validFileName = TruncateToLength(validFileName, _maxFileLength - ext.Length);
            }
            // The base is trimmed before the extension is added, so spaces exposed at the cut
            // point are removed. The result can therefore end up shorter than the limit.
            validFileName = validFileName.Trim() + ext;
            return validFileName.Trim();
        }
        /// <summary>
        /// Applies the folder limit only when one was configured in RunTask, and trims the result
        /// in every case.
        /// </summary>
        private string TruncateFolderName(string folderName)
        {
            string validFolderName = folderName;
            if ((_hasFolderLength))
            {
                validFolderName = TruncateToLength(validFolderName, _maxFolderNameLength);
            }

            return validFolderName.Trim();
        }

        /// <summary>
        /// Cuts only when the string is longer than the limit and the limit is positive. For
        /// example, "abcdef" with 4 gives "abcd", while any string with 0 or a negative limit is
        /// returned unchanged.
        /// </summary>
        private string TruncateToLength(string fileName, int maxFileLength)
        {
            string trimmedfileName = fileName;

            if ((trimmedfileName.Length > maxFileLength))
            {
                if ((maxFileLength > 0))
                {
                    trimmedfileName = trimmedfileName.Substring(0, maxFileLength);
                }
            }
            return trimmedfileName;
        }

        /// <summary>
        /// Fills _importHT from the configured batch file and sheet. Returns true only when the
        /// load reports success, and in every path leaves a status text in _exportError.
        /// </summary>
        private bool TryLoadBatchSettings()
        {
            try
            {
                if ((_taskoptions.ExportItems.GetExportItemsFromBatch(_taskoptions.BatchOptions.BatchFileName, _taskoptions.BatchOptions.BatchSheetName, out _importHT)))
                {
                    _exportError = StringTable.ReadNoErrorText();
                    return true;
                }
                else
                {
                    // A load that reports failure without throwing sets an error and logs it, but
                    // does not increment _cntErrors. Only the exception path below increments it.
                    _exportError = StringTable.ReadText210();
                    Diagnostics.LogProvider.GetLogger().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText211(), StringTable.ReadText212());
                }
            }
            catch (System.Exception Exp)
            {
                _cntErrors = _cntErrors + 1;
                Diagnostics.LogProvider.GetLogger().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText213(), Exp.Message);
                // After an exception, a missing batch file gets a fixed error text. Any other
                // failure passes the exception message through.
                if (!File.Exists(_taskoptions.BatchOptions.BatchFileName))
                {
                    _exportError = StringTable.ReadText214();
                }
                else
                {
                    _exportError = Exp.Message.Trim();
                }
            }
            return false;
        }

        /// <summary>
        /// Opens the web for the URL and asks it for the object there. If that returns null, the
        /// root web is asked instead. Returns null after any exception; the failure text is then
        /// left in _previousURL.
        /// </summary>
        private object FetchRemoteObject(string dataURL, ExportModel.RemoteClientFactory ClientContext, ref RemoteObjectType clientObject)
        {
            object _retVal = null;
            try
            {
                // Reset first, so a caller sees Unknown unless a GetObject call sets it.
                clientObject = RemoteObjectType.Unknown;
                string _webUrl = string.Empty;
                // The web URL produced here is not used further by this method.
                _cObject = ClientContext.OpenWeb(dataURL, ref _webUrl, null);
                _retVal = _cObject.GetObject(dataURL, ref clientObject);
                if (_retVal == null)
                {
                    _retVal = ClientContext.GetRootWeb().GetObject(dataURL, ref clientObject);
                }
            }
            catch (System.Web.Services.Protocols.SoapException soapExp)
            {
                // For SOAP faults, the fault detail text is kept rather than the exception
                // message.
                _previousURL = soapExp.Detail.InnerText;
                Diagnostics.LogProvider.GetLogger().WriteToLog(StringTable.ReadText208(), StringTable.ReadText209(), dataURL, _previousURL, soapExp.Message);

            }
            catch (System.Exception Exp)
            {
                _previousURL = Exp.Message;
                Diagnostics.LogProvider.GetLogger().WriteToLog(StringTable.ReadText208(), StringTable.ReadText209(), dataURL, Exp.Message);
            }
            finally
            {
                // Whatever _cObject holds is disposed and cleared in finally. After a normal
                // return the field is null.
                if ((_cObject != null))
                {
                    _cObject.Dispose();
                    _cObject = null;
                }
            }
            return _retVal;
        }

        /// <summary>
        /// First chooses the columns. If the view guid is found, that view's columns are used and
        /// _structure is rebuilt from them. If the guid is not found, the existing _structure is
        /// used with no view name. If the guid is empty, _structure is rebuilt for _sourceList.
        /// When metadata files are enabled, it then writes the metadata file and records its result
        /// row.
        /// </summary>
        private void ExportMetadata(RemoteSiteModel.ExportContext siteDefinition, Guid viewGuid, string viewTitle)
        {
            string metadataFilePath = "";
            List<MetadataColumn> columnInformation = new List<MetadataColumn>();
            ListViewInformation listviewStructure = new ListViewInformation();
            string viewName = null;
            if (!viewGuid.Equals(System.Guid.Empty))
            {
                //Only the selected fields.
                if (siteDefinition.GetViewMetadataColumns().ViewExists(viewGuid))
                {
                    var listMatadata = siteDefinition.GetViewMetadataColumns().GetViewMetadataColumn(viewGuid);
                    viewName = listMatadata.GetViewName();
                    List<ColumnDefinition> metadataStructureList = new List<ColumnDefinition>();
                    // Keyed by column static name, and the first column wins for a repeated name.
                    // metadataStructureList and columnInformation still receive every column,
                    // including duplicates.
                    _metaDataHashTable = new Hashtable();
                    foreach (ColumnDefinition metaColumn in listMatadata.GetMetaColumns())
                    {
                        metadataStructureList.Add(metaColumn);
                        if (!_metaDataHashTable.Contains(metaColumn.GetStaticName()))
                        {
                            _metaDataHashTable.Add(metaColumn.GetStaticName(), new ColumnInfo(metaColumn));
                        }
                        columnInformation.Add(new MetadataColumn(metaColumn));
                    }
                    // _structure now covers only this view's columns. The XmlExporter calls
                    // further down read _structure.List from it.
                    _structure = new ColumnCollectionView(siteDefinition, metadataStructureList.AsReadOnly());
                }
                else
                {
                    // Because the guid was not found, the naming convention on the shared
                    // _taskoptions is switched to the file name mask. The change stays in effect
                    // for the rest of the run. columnInformation stays empty in this branch.
                    _taskoptions.Metadata.MetadataFileNameMaskSelection = Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileNameConventions.UseFileNameMask;
                    viewName = string.Empty;

                    _metaDataHashTable = new Hashtable();
                    foreach (ColumnDefinition metaColumn in _structure.FieldColumnDefinitions)
                    {
                        if (!_metaDataHashTable.Contains(metaColumn.GetStaticName()))
                        {
                            _metaDataHashTable.Add(metaColumn.GetStaticName(), new ColumnInfo(metaColumn));
                        }
                    }
                }
            }
            else
            {
                // Rebuilds _structure through the ref argument before its columns are read below.
                InitializeExport(_sourceList, ref _structure, false);
                _metaDataHashTable = new Hashtable();
                foreach (ColumnDefinition metaColumn in _structure.FieldColumnDefinitions)
                {
                    if (!_metaDataHashTable.Contains(metaColumn.GetStaticName()))
                    {
                        _metaDataHashTable.Add(metaColumn.GetStaticName(), new ColumnInfo(metaColumn));
                    }
                    columnInformation.Add(new MetadataColumn(metaColumn));
                }
            }
            if ((_taskoptions.Metadata.CreateMetadataFile))
            {
                try
                {
                    // Writes destinationPath into the shared options, so later calls also see this
                    // path as the metadata folder.
                    if (_taskoptions.Metadata.UseListPathForMetadata)
                    {
                        _taskoptions.Metadata.MetadataFileExportPath = destinationPath;
                    }
                    // The folder is created only when CreateUnavailableFolder is set. If it is
                    // still missing, the else branch at the end records a fixed message in
                    // _siteURL.
                    if (!FileSystemHelpers.DirectoryHelper.Exists(_taskoptions.Metadata.MetadataFileExportPath) && _taskoptions.Metadata.CreateUnavailableFolder)
                    {
                        FileSystemHelpers.DirectoryHelper.Create(_taskoptions.Metadata.MetadataFileExportPath);
                    }
                    if (FileSystemHelpers.DirectoryHelper.Exists(_taskoptions.Metadata.MetadataFileExportPath))
                    {
                        // The previous writer is closed before a new one is created, so only one
                        // metadata writer is open at a time.
                        if (_exportedFile != null)
                        {
                            _exportedFile.Close();
                            _exportedFile = null;
                        }
                        try
                        {
                            // Only the five listed formats create a writer. Any other format value
                            // leaves _exportedFile null.
                            switch (_taskoptions.Metadata.MetadataFileFormat)
                            {
                                case MetadataOptions.MetadataFileType.CSV:
                                    _exportedFile = new CsvMetadataWriter(this);
                                    break;
                                case MetadataOptions.MetadataFileType.MDB:
                                    _exportedFile = new AccessExporter(this);
                                    break;
                                case MetadataOptions.MetadataFileType.XLSX:
                                    // XLSX uses SpreadsheetExporter only when _SPList equals a
                                    // fixed table string and search buffering is off. Every other
                                    // case uses XlsxMetadataWriter.
                                    if (_SPList == StringTable.ReadStringAt758Len8() && !_taskoptions.SearchRuleSettings.EnableSearchBuffering)
                                    {
                                        _exportedFile = new SpreadsheetExporter(this);
                                    }
                                    else
                                    {
                                        _exportedFile = new XlsxMetadataWriter(this);
                                    }
                                    break;
                                case MetadataOptions.MetadataFileType.XML:
                                    _exportedFile = new XmlMetadataWriter(this);
                                    break;
                                case MetadataOptions.MetadataFileType.XMLDTD:
                                    _exportedFile = new XmlDtdMetadataWriter(this);
                                    break;
                            }
                            string metadataFileName = string.Empty;
                            // The mask's tokens are replaced in this order: title, web id, view
                            // name (sanitised, or removed when there is none), then two date/time
                            // tokens using formats from the table.
                            if (!string.IsNullOrEmpty(_taskoptions.Metadata.MetadataFileName))
                            {
                                metadataFileName = _taskoptions.Metadata.MetadataFileName;
                                metadataFileName = metadataFileName.Replace(StringTable.ReadText063(), siteDefinition.GetTitle());

                                metadataFileName = metadataFileName.Replace(StringTable.ReadStringAt6276Len12(), siteDefinition.GetWebId().ToString());

                                if (!string.IsNullOrEmpty(viewName))
                                {
                                    metadataFileName = metadataFileName.Replace(StringTable.ReadText203(), SanitizeFileName(viewName));
                                }
                                else
                                {
                                    metadataFileName = metadataFileName.Replace(StringTable.ReadText203(), string.Empty);
                                }
                                metadataFileName = metadataFileName.Replace(StringTable.ReadText204(), DateTime.Now.ToString(StringTable.ReadText205()));

                                metadataFileName = metadataFileName.Replace(StringTable.ReadText206(), DateTime.Now.ToString(StringTable.ReadStringAt14974Len30()));


                                // The counter token is first replaced by a placeholder, then
                                // numbered from 1 upward until no file exists at the formatted
                                // path. For example, if the names for 1 and 2 exist, 3 is used.
                                // The path format matches the one used for metadataFilePath below,
                                // so the check and the final file agree.
                                if ((metadataFileName.Contains(StringTable.ReadText207())))
                                {
                                    int iFileCounter = 1;
                                    metadataFileName = metadataFileName.Replace(StringTable.ReadText207(), StringTable.ReadText001());
                                    string computedFileName = metadataFileName.Replace(StringTable.ReadText001(), iFileCounter.ToString());
                                    string fileName = string.Format(StringTable.ReadStringAt22022Len22(), _taskoptions.Metadata.MetadataFileExportPath, computedFileName, _taskoptions.Metadata.MetadataFileFormat);
                                    while (FileSystemHelpers.FileHelper.Exists(fileName))
                                    {
                                        iFileCounter = iFileCounter + 1;
                                        computedFileName = metadataFileName.Replace(StringTable.ReadText001(), iFileCounter.ToString());
                                        fileName = string.Format(StringTable.ReadStringAt22022Len22(), _taskoptions.Metadata.MetadataFileExportPath, computedFileName, _taskoptions.Metadata.MetadataFileFormat);
                                    }
                                    metadataFileName = computedFileName;
                                }
                            }
                            else if (!string.IsNullOrEmpty(viewName))
                            {
                                metadataFileName = string.Format(StringTable.ReadStringAt8246Len14(), siteDefinition.GetTitle(), SanitizeFileName(viewName));
                            }
                            else
                            {
                                metadataFileName = string.Format(StringTable.ReadText195(), siteDefinition.GetTitle());
                            }
                            // The membership file is written only when permissions can be read,
                            // both permission options are on and this web id is not yet in
                            // _siteGroupingHashTable. Parallel.Invoke returns only after its
                            // action finishes, so the membership file is complete before the
                            // metadata file is opened.
                            if (_cObject.CanReadPermissions() && _taskoptions.PermissionOptions.CreateMembersipFile && _taskoptions.PermissionOptions.ExportPermission)
                            {
                                if (!_siteGroupingHashTable.Contains(siteDefinition.GetWebId().ToString()))
                                {
                                    System.Threading.Tasks.Parallel.Invoke(
                                            () => WriteMembershipFile(metadataFileName)
                                        );
                                }
                            }
                            metadataFilePath = string.Format(StringTable.ReadStringAt22022Len22(), _taskoptions.Metadata.MetadataFileExportPath, metadataFileName, _taskoptions.Metadata.MetadataFileFormat);
                            // Append mode is used only when appending is enabled and the file
                            // already exists. This branch does not reset SubSiteOffset, set
                            // FileName or add a result row.
                            if (_taskoptions.Metadata.AppendMetadataFile && File.Exists(metadataFilePath))
                            {
                                _exportedFile.Open(_taskoptions.Metadata.MetadataFileExportPath, metadataFileName, siteDefinition.GetTitle(), System.IO.FileMode.Append, true, _taskoptions.GetListType());
                                WriteHeaders(siteDefinition);
                                if (_taskoptions.Metadata.MetadataFileFormat == Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XML || _taskoptions.Metadata.MetadataFileFormat == Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XMLDTD)
                                {
                                    // For the two XML formats, a separate structure document is
                                    // written alongside the metadata file, in both the append and
                                    // the create branch.
                                    XmlExporter structureFileManager = new XmlExporter(_structure.List, _taskoptions.Metadata.MetadataFileExportPath, metadataFileName);
                                    structureFileManager.ExportAll();
                                    structureFileManager.SaveDocument();
                                }
                            }
                            else
                            {
                                _exportedFile.Open(_taskoptions.Metadata.MetadataFileExportPath, metadataFileName, siteDefinition.GetTitle(), System.IO.FileMode.CreateNew, true, _taskoptions.GetListType());
                                // A fresh file starts at offset 1, and subsiteOffsetCount is kept
                                // in step with the writer.
                                _exportedFile.SubSiteOffset = 1;
                                subsiteOffsetCount = 1;
                                WriteHeaders(siteDefinition);
                                string _tasklevel = null;
                                FileName = _exportedFile.FileName;
                                if (!string.IsNullOrEmpty(listsettingspagelink_pp))
                                {
                                    // The task level starts one character after the first
                                    // occurrence of the table marker. If the marker is absent,
                                    // IndexOf gives -1, the start becomes 0 and the whole link is
                                    // kept. The text is then cut at the last occurrence of the
                                    // second marker, if there is one.
                                    _tasklevel = listsettingspagelink_pp.Substring(listsettingspagelink_pp.IndexOf(StringTable.ReadText164()) + 1);
                                    int findfisrdirectorTopath = _tasklevel.LastIndexOf(StringTable.ReadText197());
                                    if (findfisrdirectorTopath > -1)
                                    {
                                        _tasklevel = _tasklevel.Remove(findfisrdirectorTopath);
                                    }
                                }

                                // Records the site URL, the writer's actual file name, the
                                // computed name, the view guid and the task level for this new
                                // file.
                                UpsertResultRow(siteDefinition.GetUrl(), _exportedFile.FileName, metadataFileName, viewGuid, _tasklevel);
                                if (_taskoptions.Metadata.MetadataFileFormat == Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XML || _taskoptions.Metadata.MetadataFileFormat == Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XMLDTD)
                                {
                                    XmlExporter structureFileManager = new XmlExporter(_structure.List, _taskoptions.Metadata.MetadataFileExportPath, metadataFileName);
                                    structureFileManager.ExportAll();
                                    structureFileManager.SaveDocument();

                                }
                            }
                            _exportedFileName = _exportedFile.FileName;
                            listviewStructure.AvailableColumns = columnInformation;
                            listviewStructure.MetadataPath = _exportedFile.FileName;
                            listviewStructure.ViewName = viewName == null ? string.Empty : viewName;
                            // A view structure is added only if no entry with the same view name
                            // is already in _listviewInfo.
                            if (!_listviewInfo.Exists(x => x.ViewName == viewName))
                            {
                                _listviewInfo.Add(listviewStructure);
                            }

                            // Statistics count one more successful list, and _siteURL is set to
                            // the success text. Both catches below overwrite _siteURL with the
                            // failure text instead.
                            _statistics_Metadata.Add(_exportedFile.FileName);
                            _statis_successlists = _statis_successlists + 1;
                            _siteURL = _successMessage;

                            // Permission rows are written once per web: skipped when the web id is
                            // already in the grouping table or the URL ends with the table suffix.
                            if (_cObject.CanReadPermissions() && _taskoptions.PermissionOptions.ExportPermission)
                            {
                                if (!_siteGroupingHashTable.Contains(siteDefinition.GetWebId().ToString()) && !siteDefinition.GetUrl().EndsWith(StringTable.ReadText198()))
                                {
                                    ExportPermissions(siteDefinition);
                                }
                            }
                            // When permissions are requested but cannot be read, a warning naming
                            // the current login is built instead of writing rows.
                            if (!_cObject.CanReadPermissions() && _taskoptions.PermissionOptions.ExportPermission)
                            {
                                _permissionWarning = StringTable.ReadText199() + _cObject.GetCurrentUser().GetLoginName().ToString() + StringTable.ReadText200();
                            }
                        }
                        catch (System.Exception Exp)
                        {
                            // Failures after the folder check only set _siteURL. The outer catch
                            // additionally logs the metadata path.
                            _siteURL = Exp.Message;
                        }
                    }
                    else
                    {
                        _siteURL = StringTable.ReadText201();
                    }
                }
                catch (System.Exception Exp)
                {
                    _siteURL = Exp.Message;
                    Diagnostics.LogProvider.GetLogger().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText184(), StringTable.ReadText202(), _taskoptions.Metadata.MetadataFileExportPath, Exp.Message);
                }
            }
        }

        /// <summary>
        /// Handles metadata without view columns. The name comes from the view title when per-file
        /// metadata is on, and otherwise from the title and web id. An existing file that already
        /// has a matching record is reopened. Any other existing file is appended to or overwritten
        /// according to the options, and a missing file is created.
        /// </summary>
        private void ExportMetadata(RemoteSiteModel.ExportContext siteDefinition, string viewTitle)
        {
            string metadataFilePath = "";
            if ((_taskoptions.Metadata.CreateMetadataFile))
            {
                try
                {
                    if (_taskoptions.Metadata.UseListPathForMetadata)
                    {
                        _taskoptions.Metadata.MetadataFileExportPath = destinationPath;
                    }
                    if (!FileSystemHelpers.DirectoryHelper.Exists(_taskoptions.Metadata.MetadataFileExportPath) && _taskoptions.Metadata.CreateUnavailableFolder)
                    {
                        FileSystemHelpers.DirectoryHelper.Create(_taskoptions.Metadata.MetadataFileExportPath);
                    }
                    if (FileSystemHelpers.DirectoryHelper.Exists(_taskoptions.Metadata.MetadataFileExportPath))
                    {
                        if (_exportedFile != null)
                        {
                            _exportedFile.Close();
                            _exportedFile = null;
                        }
                        try
                        {
                            switch (_taskoptions.Metadata.MetadataFileFormat)
                            {
                                case MetadataOptions.MetadataFileType.CSV:
                                    _exportedFile = new CsvMetadataWriter(this);
                                    break;
                                case MetadataOptions.MetadataFileType.MDB:
                                    _exportedFile = new AccessExporter(this);
                                    break;
                                case MetadataOptions.MetadataFileType.XLSX:
                                    if (_SPList == StringTable.ReadStringAt758Len8() && !_taskoptions.SearchRuleSettings.EnableSearchBuffering)
                                    {
                                        _exportedFile = new SpreadsheetExporter(this);
                                    }
                                    else
                                    {
                                        _exportedFile = new XlsxMetadataWriter(this);
                                    }
                                    break;
                                case MetadataOptions.MetadataFileType.XML:
                                    _exportedFile = new XmlMetadataWriter(this);
                                    break;
                                case MetadataOptions.MetadataFileType.XMLDTD:
                                    _exportedFile = new XmlDtdMetadataWriter(this);
                                    break;
                            }
                            var metadataFileName = string.Empty;
                            if ((_taskoptions.Metadata.CreateMetadataForEachFile && !string.IsNullOrEmpty(viewTitle)))
                            {
                                // Uses the same table format as the title-only name in the
                                // view-guid overload, here filled with the sanitised view title.
                                metadataFileName = string.Format(StringTable.ReadText195(), SanitizeFileName(viewTitle));
                            }
                            else
                            {
                                metadataFileName = string.Format(StringTable.ReadText196(), siteDefinition.GetTitle(), siteDefinition.GetWebId());
                            }
                            if (_cObject.CanReadPermissions() && _taskoptions.PermissionOptions.CreateMembersipFile && _taskoptions.PermissionOptions.ExportPermission)
                            {
                                if (!_siteGroupingHashTable.Contains(siteDefinition.GetWebId().ToString()))
                                {
                                    System.Threading.Tasks.Parallel.Invoke(
                                            () => WriteMembershipFile(metadataFileName)
                                        );
                                }
                            }
                            metadataFilePath = string.Format(StringTable.ReadStringAt22022Len22(), _taskoptions.Metadata.MetadataFileExportPath, metadataFileName, _taskoptions.Metadata.MetadataFileFormat);
                            // File.Exists is tested first, so the record lookup runs only for
                            // files already on disk. FindMetadataRecord must succeed before the
                            // Open below, because it sets sequence, _existingFileType and
                            // subsiteOffsetCount.
                            if (File.Exists(metadataFilePath) && FindMetadataRecord(siteDefinition.GetUrl(), Guid.Empty, metadataFilePath))
                            {
                                _exportedFile.SubSiteOffset = subsiteOffsetCount;
                                // Reopens with the stored sequence as the name and the stored file
                                // type, continuing from the stored sub-site offset. No result row
                                // is added in this branch.
                                _exportedFile.Open(_taskoptions.Metadata.MetadataFileExportPath, sequence, siteDefinition.GetTitle(), System.IO.FileMode.Open, true, _existingFileType);
                                WriteHeaders(siteDefinition);
                            }
                            else if (File.Exists(metadataFilePath))
                            {
                                // When both options are set, append takes precedence over
                                // overwrite.
                                if (_taskoptions.Metadata.AppendMetadataFile)
                                {
                                    _exportedFile.Open(_taskoptions.Metadata.MetadataFileExportPath, metadataFileName, siteDefinition.GetTitle(), System.IO.FileMode.Append, true, _SPList);
                                    WriteHeaders(siteDefinition);
                                }
                                else if (_taskoptions.Metadata.OverwriteMetadataFile)
                                {
                                    _exportedFile.Open(_taskoptions.Metadata.MetadataFileExportPath, metadataFileName, siteDefinition.GetTitle(), System.IO.FileMode.CreateNew, true, _SPList);
                                    WriteHeaders(siteDefinition);
                                }
                                string tasklevel = null;
                                FileName = _exportedFile.FileName;
                                if (!string.IsNullOrEmpty(listsettingspagelink_pp))
                                {
                                    tasklevel = listsettingspagelink_pp.Substring(listsettingspagelink_pp.IndexOf(StringTable.ReadText164()) + 1);
                                    int findfisrdirectorTopath = tasklevel.LastIndexOf(StringTable.ReadText197());
                                    if ((findfisrdirectorTopath > -1))
                                    {
                                        tasklevel = tasklevel.Remove(findfisrdirectorTopath);
                                    }
                                }

                                // Existing files without a matching record get a result row with
                                // an empty list guid, the same key shape FindMetadataRecord
                                // searches for.
                                UpsertResultRow(siteDefinition.GetUrl(), _exportedFile.FileName, metadataFileName, Guid.Empty, tasklevel);
                                if (_taskoptions.Metadata.MetadataFileFormat == Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XML || _taskoptions.Metadata.MetadataFileFormat == Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XMLDTD)
                                {
                                    XmlExporter structureFileManager = new XmlExporter(_structure.List, _taskoptions.Metadata.MetadataFileExportPath, metadataFileName);
                                    structureFileManager.ExportAll();
                                    structureFileManager.SaveDocument();

                                }
                            }
                            else
                            {
                                _exportedFile.Open(_taskoptions.Metadata.MetadataFileExportPath, metadataFileName, siteDefinition.GetTitle(), System.IO.FileMode.CreateNew, true, _SPList);
                                WriteHeaders(siteDefinition);
                                string tasklevel = null;
                                FileName = _exportedFile.FileName;
                                if (!string.IsNullOrEmpty(listsettingspagelink_pp))
                                {
                                    tasklevel = listsettingspagelink_pp.Substring(listsettingspagelink_pp.IndexOf(StringTable.ReadText164()) + 1);
                                    int findfisrdirectorTopath = tasklevel.LastIndexOf(StringTable.ReadText197());
                                    if ((findfisrdirectorTopath > -1))
                                    {
                                        tasklevel = tasklevel.Remove(findfisrdirectorTopath);
                                    }
                                }

                                UpsertResultRow(siteDefinition.GetUrl(), _exportedFile.FileName, metadataFileName, Guid.Empty, tasklevel);
                                if (_taskoptions.Metadata.MetadataFileFormat == Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XML || _taskoptions.Metadata.MetadataFileFormat == Pelvera.SPListX.Exporting.Model.MetadataOptions.MetadataFileType.XMLDTD)
                                {
                                    XmlExporter structureFileManager = new XmlExporter(_structure.List, _taskoptions.Metadata.MetadataFileExportPath, metadataFileName);
                                    structureFileManager.ExportAll();
                                    structureFileManager.SaveDocument();

                                }
                            }
                            _exportedFileName = _exportedFile.FileName;
                            // Replaces the view list with an empty one. The view-guid overload
                            // adds to the existing list instead.
                            _listviewInfo = new List<ListViewInformation>() { };
                            _statis_successlists = _statis_successlists + 1;
                            _siteURL = _successMessage;

                            if (_cObject.CanReadPermissions() && _taskoptions.PermissionOptions.ExportPermission)
                            {
                                if (!_siteGroupingHashTable.Contains(siteDefinition.GetWebId().ToString()) && !siteDefinition.GetUrl().EndsWith(StringTable.ReadText198()))
                                {
                                    ExportPermissions(siteDefinition);
                                }
                            }
                            if (!_cObject.CanReadPermissions() && _taskoptions.PermissionOptions.ExportPermission)
                            {
                                _permissionWarning = StringTable.ReadText199() + _cObject.GetCurrentUser().GetLoginName().ToString() + StringTable.ReadText200();
                            }
                        }
                        catch (System.Exception Exp)
                        {
                            _siteURL = Exp.Message;
                        }
                    }
                    else
                    {
                        _siteURL = StringTable.ReadText201();
                    }
                }
                catch (System.Exception Exp)
                {
                    _siteURL = Exp.Message;
                    Diagnostics.LogProvider.GetLogger().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText184(), StringTable.ReadText202(), _taskoptions.Metadata.MetadataFileExportPath, Exp.Message);
                }
            }
        }

        /// <summary>
        /// Writes up to two rows to the open metadata writer: one for the parent web when site
        /// permissions are enabled, and one for this list when list permissions are enabled. Any
        /// failure is logged, and rows already written stay written.
        /// </summary>
        private void ExportPermissions(RemoteSiteModel.ExportContext siteDefinition)
        {
            try
            {
                if ((_taskoptions.PermissionOptions.ExportSitePermissions))
                {
                    // The site row uses the parent web's URL. The list row further down uses this
                    // list's own URL.
                    _exportedFile.WriteCell(_dataUrlColumn, siteDefinition.GetParentWeb().GetUrl().ToString());
                    _exportedFile.WriteCell(_parentPathColumn, destinationPath);
                    _exportedFile.WriteCell(_entityTypeColumn, GetPermissibleEntities(true, false, siteDefinition));
                    if ((_taskoptions.PermissionOptions.CreateInheritedColumn))
                    {
                        // The inherited column uses one table text when
                        // siteandlistuniqueRoleAssignment is set and the other text otherwise. The
                        // same flag drives both the site row and the list row.
                        if ((siteandlistuniqueRoleAssignment))
                        {
                            _exportedFile.WriteCell(_inheritedColumn, StringTable.ReadText192());
                        }
                        else
                        {
                            _exportedFile.WriteCell(_inheritedColumn, StringTable.ReadText193());
                        }
                    }
                    // The row is written and ended before its cells are cleared. The clearing
                    // stops entity and inheritance values carrying into the next row. The data URL
                    // and parent path cells are not cleared here.
                    _exportedFile.WriteDataRow();
                    _exportedFile.EndRow();
                    _exportedFile.WriteCell(_entityTypeColumn, string.Empty);
                    _exportedFile.WriteCell(_inheritedColumn, string.Empty);
                }
                if ((_taskoptions.PermissionOptions.ExportListPermissions))
                {
                    _exportedFile.WriteCell(_dataUrlColumn, siteDefinition.GetUrl());
                    _exportedFile.WriteCell(_parentPathColumn, destinationPath);
                    _exportedFile.WriteCell(_entityTypeColumn, GetPermissibleEntities(false, true, siteDefinition));
                    if ((_taskoptions.PermissionOptions.CreateInheritedColumn))
                    {
                        if ((siteandlistuniqueRoleAssignment))
                        {
                            _exportedFile.WriteCell(_inheritedColumn, StringTable.ReadText192());
                        }
                        else
                        {
                            _exportedFile.WriteCell(_inheritedColumn, StringTable.ReadText193());
                        }
                    }
                    _exportedFile.WriteDataRow();
                    _exportedFile.EndRow();
                    _exportedFile.WriteCell(_entityTypeColumn, string.Empty);
                    _exportedFile.WriteCell(_inheritedColumn, string.Empty);
                }
            }
            catch (System.Exception Exp)
            {
                Diagnostics.LogProvider.GetLogger().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText194(), Exp.Message);
            }
        }
        /// <summary>
        /// Looks up the row for the site URL, list guid and file name in fileNamejs and copies its
        /// stored name, file type and sub-site offset into the shared fields. Returns false when
        /// the table is empty, no row matches or an exception occurs.
        /// </summary>
        private bool FindMetadataRecord(string parentSiteUrl, Guid listGuid, string fileName)
        {
            Boolean _success = false;
            try
            {
                // Rows.Find is skipped on an empty table. Find needs a three-column primary key in
                // this order, and throws if the table has none; the exception is caught below.
                if (fileNamejs.Rows.Count > 0)
                {

                    DataRow dbank = fileNamejs.Rows.Find(new object[] { parentSiteUrl, listGuid, fileName });

                    if ((dbank != null))
                    {
                        // A missing column throws here and goes to the outer catch, which returns
                        // false. sequence may already have been updated by then.
                        sequence = dbank[StringTable.ReadText187()].ToString();
                        _existingFileType = dbank[StringTable.ReadText188()].ToString();
                        try
                        {
                            // An unparsable value falls back to 1. For example, "3" gives 3, while
                            // an empty cell, such as one holding DBNull, gives 1.
                            if ((!int.TryParse(dbank[StringTable.ReadText189()].ToString(), out subsiteOffsetCount)))
                            {
                                subsiteOffsetCount = 1;
                            }
                        }
                        catch (System.Exception Exp)
                        {
                            subsiteOffsetCount = 1;
                            Diagnostics.LogProvider.GetLogger().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText190(), Exp.Message);
                        }
                        _success = true;
                    }
                    else
                    {
                        _success = false;
                    }
                }
                else
                {
                    _success = false;
                }
            }
            catch (System.Exception Exp)
            {
                Diagnostics.LogProvider.GetLogger().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText191(), Exp.Message);
            }
            return _success;
        }

        #endregion

    }
}
