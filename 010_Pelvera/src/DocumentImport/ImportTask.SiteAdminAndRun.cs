/*
 * Imports the rows of an import sheet into SharePoint libraries, one row at a time. RunImport
 * needs FinishTask and then PrepareTask to succeed before ImportRows opens the sheet, applies any
 * row selection, and passes each row through ReadFolderRow and ImportItem. Export task types then
 * go to ImportFolder and all other types go to ProcessItem. ImportItem keeps state across rows in
 * fields: the open library in ResultStream, the last library URL or location in ExportFormat, the
 * connection, site and session state, and a per-library cache of SiteHandler objects in
 * TableDefinitions, so that consecutive rows in one library share a single connection. For online
 * site tasks, CheckSiteAdmin and GrantSiteAdmin give the connected user site admin rights through
 * the tenant admin host before a row, and take them away after it unless the user already held
 * them.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Microsoft.SharePoint.Client;
using Microsoft.Online.SharePoint.TenantAdministration;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.Usage;
using Pelvera.Windows.Application.Data;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Dockit.Importing.ProcessManagement;
using TaskModels;
using SourceModels;
using Messages = Resources.Messages;
using ImportSessionState = Resources.ImportSessionState;

namespace DocumentImport
{
    public partial class ImportTask : AssignerBase, IImportHandler, ExportContracts.IColumnWriter, IAssignmentProvider
    {
        /// <summary>
        /// Prepares one sheet row for import by opening or reusing a site connection and library,
        /// working out InputPath, and checking or creating the target folder. It returns false,
        /// writes a failed main entry and records a failed file entry in four cases: no library
        /// opened, an empty library for online or export types, a folder that is missing or could
        /// not be created, or any exception. On every path it writes the chosen ListFolder and
        /// RelativeUrl back onto the row and updates ExportFormat, which the next call uses to
        /// decide whether to reconnect.
        /// </summary>
        private bool ImportItem(ref FolderImportRequest importRow)
        {
            bool _status = true;
            bool _hasMapping = false;
            bool _libraryOpened = false;
            int _rowIndex = 0;
            string _fileName = string.Empty;
            string _location = string.Empty;
            string _relativeUrl = string.Empty;
            string _lookupKey = string.Empty;
            string _rootFolderUrl = string.Empty;
            string _exceptionMessage = string.Empty;
            // Used only for the progress report sent when a new connection is opened below.
            string _statusMessage = Messages.ProcessingLocationStatus();
            DocumentSource _targetFolder = null;
            FolderImportRequest _mdRow = null;
            // Filled in step by step and written through WriteMainEntry only on the failure paths
            // in this method.
            ActivityRecord _activityRecord = new ActivityRecord();
            try
            {
                _mdRow = importRow;

                _rowIndex = _mdRow.RowIndex;
                _fileName = _mdRow.FileName;
                _location = _mdRow.Location;

                try
                {
                    _activityRecord.RowIndex = _rowIndex;
                    _activityRecord.FileName = _fileName;
                    _activityRecord.Location = _location;
                    _activityRecord.ImportStartTime = DateTime.Now;
                    _activityRecord.IsValidRow = _mdRow.IsValidRow;

                    // The condition treats a row as needing a new connection when the task type
                    // starts with the skipped prefix, when no library is open yet, when the
                    // location lies outside the last library URL (a location that shares its
                    // prefix without a following '/' counts as outside), or when it is a sibling at
                    // the same path depth as that URL (same count of '/' but a different length).
                    // Any other location beneath the current library reuses the open connection
                    // and library.
                    if (TaskType.StartsWith(Messages.SkippedTaskPrefix()) || ResultStream == null
                        || !(_location + "/").StartsWith(ExportFormat.TrimEnd('/') + "/", StringComparison.InvariantCultureIgnoreCase)
                        || (_location.StartsWith(ExportFormat, StringComparison.InvariantCultureIgnoreCase)
                            && ExportFormat.Length != _location.Length
                            && _location.Where(slash => slash == '/').Count() == ExportFormat.Where(slash => slash == '/').Count()))
                    {
                        // Example of the reuse test above, with ExportFormat "/s/Docs". The
                        // location "/s/Docs/A" passes the prefix test as "/s/Docs/A/", and it has
                        // 3 slashes against 2, so the open library is reused. The location
                        // "/s/Docs2" fails the "/s/Docs/" prefix test and reconnects. Each
                        // reconnect builds a new SiteConnection and stores it in siteConnection,
                        // which later admin checks, the revoke step in ImportRows and the
                        // connected user name all read.
                        SiteConnection _connection = new SiteConnection(ColumnHandlers, GetPassword(), (SPAuthenticationMode)authenticationType, siteUrl, null);
                        _connection.SetThrottling(false);
                        siteConnection = _connection;
                        TaskRunnerEventSource.SetBusy(true);

                        // Export task types report the zero-based row position in the Updating
                        // state. Every other type reports 0 in the Migration state.
                        if (TaskType != Messages.SourceExportTask() && TaskType != Messages.SourceExportTaskV2())
                        {
                            ReportProgress(_statusMessage, 0, UIUpdateState.Migration);
                        }
                        else
                        {
                            ReportProgress(_statusMessage, _rowIndex - 1, UIUpdateState.Updating);
                        }

                        string _siteError = string.Empty;

                        if (TaskType == Messages.OnlineSiteTask() || TaskType == Messages.OnlineSiteBulkTask())
                        {
                            // The target is first set to the default, then to ImportTag when that
                            // is not empty, so the default is used only when there is no tag.
                            siteConnection.SetTarget(ImportSettings.Connection.DefaultTarget);
                            siteConnection.SetTarget(!string.IsNullOrEmpty(ImportTag) ? ImportTag : ImportSettings.Connection.DefaultTarget);
                            try
                            {
                                // For online site tasks the site is opened here first, only to
                                // check and grant admin rights. It is opened again after this
                                // block. An OpenSite failure is kept as text and rethrown from the
                                // finally block, so it reaches the catch that clears ResultStream.
                                currentSite = _connection.OpenSite(_location, ref _siteError, null);
                            }
                            catch (System.Exception siteException)
                            {
                                _exceptionMessage = siteException.Message;
                            }
                            finally
                            {
                                if (!string.IsNullOrEmpty(_exceptionMessage))
                                    throw new System.Exception(_exceptionMessage);

                                string _authenticatedUser = string.Empty;
                                // Reset on each reconnect. ImportRows reads it after ProcessItem,
                                // and rights are revoked only when this stays false.
                                siteAdminAlreadyAssigned = false;
                                // Validation runs neither check nor grant admin rights.
                                if (!IsTaskValidationRun)
                                {
                                    // CheckSiteAdmin also returns false when the check itself
                                    // throws, so a failed check leads into the grant step as well.
                                    // GrantSiteAdmin returns an empty string on success and error
                                    // text otherwise. Non-empty text is thrown just below and
                                    // fails the row.
                                    if (!CheckSiteAdmin(currentSite.GetUrl(), siteConnection, out _authenticatedUser))
                                    {
                                        ReportProgress(Messages.GrantingSiteAdminStatus(), 0, UIUpdateState.Migration);
                                        _exceptionMessage = GrantSiteAdmin(currentSite.GetUrl(), true, siteConnection, _authenticatedUser);
                                    }
                                    else
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ApplicationName(), Messages.SiteLogCategory(), Messages.SiteAdminAlreadyPresentMessage());
                                        siteAdminAlreadyAssigned = true;
                                    }
                                }

                                if (!string.IsNullOrEmpty(_exceptionMessage))
                                    throw new System.Exception(_exceptionMessage);
                            }
                        }

                        // When this returns null, no library is set up. The row then falls to the
                        // failure branch below only if ResultStream is also null.
                        currentSite = _connection.OpenSite(_location, ref _siteError, null);
                        if (currentSite != null)
                        {
                            // The local download folder is named after the text following the last
                            // folder separator in the site URL. It is sanitized for use as a file
                            // name, placed under ExportBaseName, and created if it does not exist.
                            string _folderName = currentSite.GetUrl().Substring(currentSite.GetUrl().LastIndexOf(Messages.FolderSeparator()) + 1).Trim();
                            _folderName = SanitizeFileName(_folderName);
                            string _targetFolderPath = Path.Combine(ExportBaseName, _folderName);
                            if (!Directory.Exists(_targetFolderPath))
                                Directory.CreateDirectory(_targetFolderPath);

                            currentSite.SetDownloadFolder(_targetFolderPath);
                            currentSite.LoadProperties();
                            currentSite.SetOptions(ImportSettings.ImportOptions.SiteOption);
                            try
                            {
                                // A session state failure is only logged. sessionState stays null,
                                // which skips root-library detection below and leaves
                                // _rootFolderUrl empty. LoadGlobalAudiences runs in the finally
                                // block, so it runs whether or not this succeeds.
                                sessionState = new ImportSessionState(currentSite.GetUrl(), _connection, currentSite);
                            }
                            catch (System.Exception sessionException)
                            {
                                sessionState = null;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ApplicationName(), Messages.SiteLogCategory(), Messages.SessionStateErrorMessage(), sessionException.Message);
                            }
                            finally
                            {
                                LoadGlobalAudiences();
                            }
                            currentSite.LoadLists();
                            currentSite.EnableCaching(true);
                            // The pending and created folder and file lists start empty for each
                            // newly opened library.
                            pendingFolders = new List<string>();
                            pendingFiles = new List<string>();
                            createdFolders = new List<string>();
                            createdFiles = new List<string>();
                            // Setting _libraryOpened makes the credential and root-library setup
                            // below run for this library even when its URL is already cached.
                            ResultStream = currentSite.GetLibrary(_location);
                            _libraryOpened = true;
                        }
                    }
                    // Also reached when no reconnect was needed. When an exception skips this
                    // line, the busy flag stays set until RunImport clears it.
                    TaskRunnerEventSource.SetBusy(false);
                }
                catch (System.Exception contentAndMetadataProcessException)
                {
                    // Clearing ResultStream sends this row into the failure branch below. It also
                    // forces the next row to reconnect, because the reuse test checks ResultStream
                    // for null.
                    _exceptionMessage = contentAndMetadataProcessException.Message;
                    ResultStream = null;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ApplicationName(), Messages.ImportItemLogCategory(), Messages.ImportItemErrorMessage(), _location, contentAndMetadataProcessException.Message);
                }

                // A row fails here when no library is open. For online site, online library and
                // export types it also fails when the open library reports zero items. In both
                // cases all six library activity kinds are marked failed for the location.
                if (ResultStream == null || (ResultStream != null
                    && (TaskType == Messages.OnlineSiteTask() || TaskType == Messages.OnlineSiteBulkTask() || TaskType == Messages.OnlineLibraryTask() || TaskType == Messages.OnlineLibraryBulkTask() || TaskType == Messages.SourceExportTask() || TaskType == Messages.SourceExportTaskV2())
                    && ResultStream.GetItemCount() == 0))
                {
                    //Updating Log Information of library failed Location
                    if (string.IsNullOrEmpty(_exceptionMessage)) _exceptionMessage = Messages.ImportFailedMessage();
                    _activityRecord.ProcessStatusCode = -700;
                    _activityRecord.ProcessStatus = _exceptionMessage;
                    _activityRecord.FilterStatus = Messages.FailedFilterStatus();

                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibrarySettingsRead, _location, Messages.MigrationFailedStatus());
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryColumnsRead, _location, Messages.MigrationFailedStatus());
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryMetadataSystemDate, _location, Messages.MigrationFailedStatus());
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, _location, Messages.MigrationFailedStatus());
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryColumnUnMatchStatus, _location, Messages.MigrationFailedStatus());
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryFailedLocationStatus, _location, Messages.MigrationFailedStatus());

                    WriteMainEntry(_activityRecord);
                    _status = false;
                }
                else
                {
                    // A library object is set up whenever it is opened. Column reading and handler
                    // setup run once per library URL; later rows in the same library reuse the
                    // cached SiteHandler.
                    if (_libraryOpened || !TableDefinitions.ContainsKey(ResultStream.GetLibraryUrl()))
                    {
                        // Credentials and local date handling are set on each newly opened library
                        // and on any library not yet in TableDefinitions.
                        ResultStream.SetCredentialName(PasswordText);
                        ResultStream.SetCredentialSecret(ConnectionString);
                        ResultStream.SetDateTimeKind(DateTimeKind.Local);
                        if (sessionState != null)
                        {
                            // The web's root folder URL is compared with the library URL, ignoring
                            // case, to flag the root library. With no session state the empty URL
                            // never matches, so the flag is false.
                            _rootFolderUrl = sessionState.GetRootFolderUrl(ResultStream.GetWeb().GetUrl());
                        }
                        if (ResultStream.GetLibraryUrl().Equals(_rootFolderUrl, StringComparison.InvariantCultureIgnoreCase))
                        {
                            ResultStream.SetIsRootLibrary(true);
                        }
                        else
                        {
                            ResultStream.SetIsRootLibrary(false);
                        }
                    }
                    if (!TableDefinitions.ContainsKey(ResultStream.GetLibraryUrl()))
                    {
                        // libraryColumns is read only the first time a library URL appears. The
                        // SiteHandler built from it is cached under that URL, and the ContainsKey
                        // guard keeps Add from meeting a duplicate key.
                        libraryColumns = ReadLibraryColumns();
                        SiteHandler _siteHandler = new SiteHandler(ResultStream, ColumnList, ImportSettings.ImportOptions, fieldMappings, "", "");
                        TableDefinitions.Add(ResultStream.GetLibraryUrl(), _siteHandler);
                    }

                    // On a root web, InputPath is the location with the web URL removed. Otherwise
                    // it is the library's server-relative URL plus whatever follows the library
                    // URL in the location. Example: with library URL ".../s/Docs", server-relative
                    // URL "/s/Docs" and location ".../s/Docs/A/B", the result is "/s/Docs/A/B". A
                    // location shorter than that URL makes Substring throw, and the outer catch
                    // fails the row.
                    if (string.Equals(ResultStream.GetWebRelativeUrl(), Messages.FolderSeparator(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        InputPath = _location.Substring(ResultStream.GetWeb().GetUrl().Length);
                    }
                    else
                    {
                        InputPath = string.Concat(ResultStream.GetServerRelativeUrl(), _location.Substring(ResultStream.GetLibraryUrl().Length));
                    }

                    // Only one trailing separator is removed, so "/s/Docs/A/" becomes "/s/Docs/A".
                    if (InputPath.EndsWith(Messages.FolderSeparator()))
                    {
                        InputPath = InputPath.Substring(0, InputPath.LastIndexOf(Messages.FolderSeparator()));
                    }

                    // The folder check runs only for non-export rows whose location is a folder
                    // below the library, not the library itself.
                    if (TaskType != Messages.SourceExportTask() && TaskType != Messages.SourceExportTaskV2() && !string.Equals(_location, ResultStream.GetLibraryUrl(), StringComparison.InvariantCultureIgnoreCase))
                    {
                        LogStream = ResultStream.GetFolder(InputPath);
                        // The folder receives the name and secret joined by the credential
                        // separator resource.
                        LogStream.SetCredentials(string.Concat(PasswordText, Messages.CredentialSeparator(), ConnectionString));
                        _activityRecord.FileName = _fileName;
                        if (!LogStream.Exists())
                        {
                            if (ImportSettings.FolderOptions.CreateMissingFolders)
                            {
                                // Missing folders are created one level at a time from the library
                                // root. The relative path is the location with the library URL
                                // removed, ignoring case. Example: library "L" and location
                                // "L/A/B" give "/A/B", so the names are A then B.
                                int _folderLevel = 1;
                                bool _isLastFolder = false;
                                string _relativeFolderPath = Regex.Replace(_location.Trim(), Regex.Escape(ResultStream.GetLibraryUrl()), string.Empty, RegexOptions.IgnoreCase);
                                string[] _folderNames = _relativeFolderPath.Split(new char[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
                                // The starting URL is the part of InputPath before the relative
                                // path. If the relative path is not found there, IndexOf returns
                                // -1, Substring throws, and the outer catch fails the row.
                                string _currentFolderUrl = InputPath.Substring(0, InputPath.IndexOf(_relativeFolderPath));
                                DocumentSource _parentFolder = null;
                                _parentFolder = ResultStream.GetRootFolder();
                                string _mappedFolderName;
                                FileImportRequest _folderRequest;
                                foreach (string _folderName in _folderNames)
                                {
                                    // IsLastFolder is set only at the last name, and only when
                                    // _fileName is an existing file on disk.
                                    if (_folderLevel == _folderNames.Count() && System.IO.File.Exists(_fileName))
                                    {
                                        _isLastFolder = true;
                                    }
                                    // Each name goes through BuildFolderName, which may map it to
                                    // a different folder name, before being appended to the URL
                                    // built so far.
                                    _mappedFolderName = BuildFolderName(_fileName, _folderName, string.Empty, true, null, ref _hasMapping, ref _lookupKey, true);
                                    _currentFolderUrl = string.Concat(_currentFolderUrl, Messages.FolderSeparator(), _mappedFolderName);
                                    LogStream = ResultStream.GetFolder(_currentFolderUrl);

                                    _folderRequest = new FileImportRequest();
                                    _folderRequest.SourcePath = _fileName;
                                    _folderRequest.DisplayName = _fileName;
                                    _folderRequest.ParentFolder = _parentFolder;
                                    _folderRequest.Library = ResultStream;
                                    _folderRequest.Folder = LogStream;
                                    _folderRequest.RowIndex = _rowIndex;
                                    _folderRequest.IsLastFolder = _isLastFolder;
                                    _folderRequest.IsFolder = true;
                                    // Folders are requested through ImportFile with IsFolder set
                                    // and Overwrite off.
                                    _folderRequest.Overwrite = false;

                                    // On failure the row is marked failed and LogStream is
                                    // disposed, but the loop goes on to the next name.
                                    // _parentFolder stays at the last folder that succeeded.
                                    if (!ImportFile(_folderRequest))
                                    {
                                        _activityRecord.ProcessStatusCode = -22;
                                        _activityRecord.ProcessStatus = Messages.FolderCreationFailedMessage();
                                        _activityRecord.FilterStatus = Messages.FolderFailedFilterStatus();
                                        UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryFailedLocation, ResultStream.GetLibraryUrl(), InputPath);
                                        LogStream.Dispose();
                                        LogStream = null;
                                        WriteMainEntry(_activityRecord);
                                        _status = false;
                                    }
                                    else
                                    {
                                        _parentFolder = LogStream;
                                        // On success the next level builds on the created folder's
                                        // own relative URL, so a mapped name carries through to
                                        // deeper levels.
                                        _currentFolderUrl = LogStream.RelativeUrl;
                                    }
                                    _folderLevel++;
                                }
                            }
                            else
                            {
                                // The folder is missing and creating folders is turned off, so the
                                // row fails without any attempt to create it.
                                _activityRecord.ProcessStatusCode = -23;
                                _activityRecord.ProcessStatus = Messages.FailedStatusText();
                                _activityRecord.FilterStatus = Messages.FolderFailedFilterStatus();
                                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryFailedLocation, ResultStream.GetLibraryUrl(), InputPath);
                                LogStream.Dispose();
                                LogStream = null;
                                WriteMainEntry(_activityRecord);
                                _status = false;
                            }
                        }
                    }

                    // The target folder is LogStream only when the location is below the library
                    // and _fileName is a directory on disk. When the location is the library
                    // itself, or _fileName is not a directory, the library root folder is used.
                    // Export types leave both the target folder and the relative URL empty.
                    if (TaskType != Messages.SourceExportTask() && TaskType != Messages.SourceExportTaskV2())
                    {
                        _relativeUrl = GetRelativeFolderPath(ResultStream, _location);
                        if (!string.Equals(ResultStream.GetLibraryUrl().Trim(), _location.Trim(), StringComparison.InvariantCultureIgnoreCase) && Directory.Exists(_fileName))
                        {
                            if (LogStream != null)
                            {
                                _relativeUrl = LogStream.RelativeUrl;
                                _targetFolder = LogStream;
                            }
                        }
                        else if (ResultStream != null)
                        {
                            _targetFolder = ResultStream.GetRootFolder();
                        }
                    }
                }
            }
            catch (System.Exception importException)
            {
                // Any exception not handled above ends here. It is logged like the empty-library
                // failure, with the exception message as the status.
                _activityRecord.ProcessStatusCode = -700;
                _activityRecord.ProcessStatus = importException.Message;
                _activityRecord.FilterStatus = Messages.FailedFilterStatus();

                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibrarySettingsRead, _location, Messages.MigrationFailedStatus());
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryColumnsRead, _location, Messages.MigrationFailedStatus());
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryMetadataSystemDate, _location, Messages.MigrationFailedStatus());
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, _location, Messages.MigrationFailedStatus());
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryColumnUnMatchStatus, _location, Messages.MigrationFailedStatus());
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryFailedLocationStatus, _location, Messages.MigrationFailedStatus());

                WriteMainEntry(_activityRecord);
                _status = false;
            }

            // Failed rows get a file entry under the library URL when one is open. Otherwise they
            // get it under the location, which for export types is cut back to the text before its
            // last '/', so "a/b/c" becomes "a/b".
            if (!_status)
            {
                if (ResultStream == null)
                {
                    if (TaskType == Messages.SourceExportTask() || TaskType == Messages.SourceExportTaskV2())
                    {
                        _location = _location.Substring(0, _location.LastIndexOf('/'));
                    }
                    RecordFileEntry(_rowIndex, _fileName, _location, Messages.FailedStatusText());
                }
                else
                {
                    RecordFileEntry(_rowIndex, _fileName, ResultStream.GetLibraryUrl(), Messages.FailedStatusText());
                }
            }

            if (TaskType != Messages.SourceExportTask() && TaskType != Messages.SourceExportTaskV2())
            {
                // Registration runs for successful and failed non-export rows alike.
                RegisterLocation(_location);
            }

            // ExportFormat holds the URL the next row's location is compared with in the reuse
            // test.
            if (ResultStream == null)
            {
                ExportFormat = _location;
            }
            else
            {
                ExportFormat = ResultStream.GetLibraryUrl();
            }

            // These values go back onto the request object that ImportRows passes to ImportFolder
            // or ProcessItem.
            _mdRow.ListFolder = _targetFolder;
            _mdRow.RelativeUrl = _relativeUrl;

            if (ImportSettings.Connection.AuthenticationProvider == StsProvider.Office365)
            {
                connectedUserName = siteConnection.GetConnectedUserName();
            }

            return _status;
        }

        /// <summary>
        /// Loads the web and its current user in one ExecuteQuery round trip. It reports the user's
        /// e-mail through the out parameter and returns the user's site admin flag. Any exception
        /// is logged, the e-mail is set to an empty string, and false is returned.
        /// </summary>
        private bool CheckSiteAdmin(string _destinationUrl, SiteConnection connection, out string _authenticateduser)
        {
            try
            {
                using (var clientContext = connection.GetAuthenticatedClientContext(_destinationUrl))
                {

                    // Load only queues the request. Email and IsSiteAdmin can be read only after
                    // ExecuteQuery has run.
                    clientContext.Load(clientContext.Web);
                    var _user = clientContext.Web.CurrentUser;
                    clientContext.Load(_user);
                    clientContext.ExecuteQuery();
                    _authenticateduser = _user.Email;
                    if (_user.IsSiteAdmin)
                        return true;
                    else
                        return false;
                }
            }
            catch (Exception ex)
            {
                _authenticateduser = "";
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ApplicationName(), Messages.SiteAdminCheckLogCategory(), ex.Message);
            }

            return false;
        }

        /// <summary>
        /// Sets or clears, depending on isAdmin, the site admin flag for authenticatedUser on the
        /// site through the tenant API. It returns an empty string on success and error text
        /// otherwise. ImportItem uses it to grant rights, and ImportRows uses it to revoke them
        /// without reading the result.
        /// </summary>
        private string GrantSiteAdmin(string _sourceUrl, bool isAdmin, SiteConnection connection, string authenticatedUser)
        {
            string _error = string.Empty;

            try
            {
                string baseUrlAsString = string.Empty;
                Uri baseUrl = new Uri(_sourceUrl);
                // GetLeftPart with Authority keeps only the scheme, host and port and drops the
                // path. A relative or malformed URL makes the Uri constructor throw, which is
                // caught and returned as the error.
                string relativeBaseUrl = baseUrl.GetLeftPart(UriPartial.Authority);
                if (relativeBaseUrl.Contains(Messages.SharePointRootHost()))
                {
                    // The tenant admin host is reached by replacing the root host resource inside
                    // the authority. URLs whose authority lacks that resource get an error message
                    // and no tenant call.
                    baseUrlAsString = relativeBaseUrl.Replace(Messages.SharePointRootHost(), Messages.SharePointAdminHost());
                    using (ClientContext context = connection.GetAuthenticatedClientContext(baseUrlAsString))
                    {
                        Tenant tenant = new Tenant(context);
                        tenant.SetSiteAdmin(_sourceUrl, authenticatedUser, isAdmin);
                        context.ExecuteQuery();
                    }
                }
                else
                {
                    _error = Messages.InvalidSharePointUrlMessage();
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ApplicationName(), Messages.GrantSiteAdminLogCategory(), ex.Message);

                _error = ex.Message;
            }
            return _error;

        }

        /// <summary>
        /// Reports a location to ResultReader at most once, ignoring case. The first ImportRows2
        /// entry whose folder URL matches, after trimming spaces and trailing '/', is passed on
        /// with the open library URL, or with the location when no library is open. The URL is
        /// added to ErrorList only when a match is found, so an unmatched URL is searched again on
        /// each call.
        /// </summary>
        private void RegisterLocation(string _parentUrl)
        {
            ListInfo _importRow = null;
            IEnumerable<ListInfo> _listInfoCollection;

            if (!ErrorList.Contains(_parentUrl, StringComparer.InvariantCultureIgnoreCase))
            {
                _listInfoCollection = from row in ImportRows2.Cast<ListInfo>()
                                      where row.SharePointFolderUrl.Trim().TrimEnd('/').Equals(_parentUrl.Trim().TrimEnd('/'), StringComparison.InvariantCultureIgnoreCase)
                                      select row;
                if (_listInfoCollection.Count() > 0)
                {
                    _importRow = _listInfoCollection.First();
                    ErrorList.Add(_parentUrl);
                    if (ResultStream == null)
                        ResultReader.WrittenFolderUrl(_parentUrl, _importRow);
                    else
                        ResultReader.WrittenFolderUrl(ResultStream.GetLibraryUrl(), _importRow);
                }
            }
        }

        /// <summary>
        /// Runs the whole import. PrepareTask runs only when FinishTask succeeds. Errors at any
        /// stage are logged rather than thrown, so the busy flag is cleared when no outer exception
        /// occurs, and FinalizeOutput runs at the end in every case.
        /// </summary>
        private void RunImport()
        {
            try
            {
                if (FinishTask() && PrepareTask())
                {
                    try
                    {
                        if (TaskType == Messages.SourceExportTask() || TaskType == Messages.SourceExportTaskV2())
                        {
                            ReportProgress(Messages.UpdatingStatus(), 0, UIUpdateState.Updating);
                        }
                        else
                        {
                            // Folder statistics are gathered only for non-export types before rows
                            // are imported.
                            ImportFolderStatistics();
                        }
                        ImportRows();
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ApplicationName(), Messages.RunImportLogCategory(), Messages.RunImportErrorMessage(), ex.Message);
                    }
                }
                else
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ApplicationName(), Messages.RunImportLogCategory(), Messages.RunImportNotStartedMessage(), Messages.PreparationFailedMessage());
                }

                // This also clears a busy flag left set when ImportItem failed after starting a
                // connection.
                TaskRunnerEventSource.SetBusy(false);

                if (TaskType != Messages.SourceExportTask() && TaskType != Messages.SourceExportTaskV2())
                {
                    // The final status tells a validation run apart from a migration run. Export
                    // types report nothing further here.
                    if (IsTaskValidationRun)
                    {
                        ReportProgress(Messages.IncludeHeadersStatus(), 0, UIUpdateState.Migration);
                    }
                    else
                    {
                        ReportProgress(Messages.MigrationStatus(), 0, UIUpdateState.Migration);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ApplicationName(), Messages.RunImportLogCategory(), ex.Message);
            }
            FinalizeOutput();
        }

        /// <summary>
        /// Opens the import sheet, applies any saved row selection, and imports records 1 to
        /// TotalRecords in order. A failure in one row is logged and the loop moves to the next
        /// row. Failures that stop the loop are also logged, and the finally block closes the
        /// readers and resets the import file in every case.
        /// </summary>
        private void ImportRows()
        {
            try
            {
                // Files with the OpenXml extension are read through OpenXmlManager. Any other file
                // is opened as a text stream with ReadWrite sharing, so other processes that hold
                // it open for writing do not block the read.
                if (ImportSettings.ImportFilePath.EndsWith(Messages.OpenXmlExtension(), StringComparison.InvariantCultureIgnoreCase))
                {
                    excelReader = new OpenXmlManager();
                    excelReader.Initialize(ImportSettings.ImportFilePath, ImportSettings.WorksheetName);
                    excelReader.IsPreparation = false;
                    ImportSettings.ExcelReader = excelReader;
                }
                else
                {
                    ImportSettings.ImportFileStream = new FileStream(ImportSettings.ImportFilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
                    ImportSettings.ImportFileReader = new StreamReader(ImportSettings.ImportFileStream);
                }

                // When OverwriteExisting is set, a selection or mapping file is loaded. Validation
                // runs use the header path, and export types use selection paths instead of
                // mapping paths.
                if (OverwriteExisting)
                {
                    string _selectionPath = string.Empty;
                    if (TaskType == Messages.SourceExportTask() || TaskType == Messages.SourceExportTaskV2())
                    {
                        if (IsTaskValidationRun)
                            _selectionPath = ImportSettings.HeaderSelectionPath;
                        else
                            _selectionPath = ImportSettings.GetSelectionPath();
                    }
                    else if (IsTaskValidationRun)
                    {
                        _selectionPath = ImportSettings.HeaderMappingPath;
                    }
                    else
                    {
                        _selectionPath = ImportSettings.GetMappingPath();
                    }
                    ImportSettings.LoadSelection(_selectionPath, TaskType);
                }

                processedCount = 0;
                // Record indexes are 1-based and include TotalRecords itself.
                for (int _recordIndex = 1; _recordIndex <= TotalRecords; _recordIndex++)
                {
                    bool _isSelected = false;
                    int _rowId = 0;
                    StartTime = DateTime.Now;
                    LogFilePath = string.Empty;
                    DataRow _dataRow = null;
                    FolderImportRequest _importRow = null;
                    try
                    {
                        _importRow = new FolderImportRequest();
                        _importRow.RowIndex = _recordIndex;
                        _importRow.IsValidRow = true;

                        // When CanImportFiles is false, the loop stops at this record and no later
                        // rows are read.
                        if (!CanImportFiles)
                        {
                            EvalLimitReached = !EvalRestrictor.CanAllowFileImport;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ApplicationName(), Messages.ImportRowsLogCategory(), Messages.ImportLimitReachedMessage(), _recordIndex);
                            break;
                        }

                        try
                        {
                            // A read error is logged and leaves _dataRow null, so the row is
                            // skipped without a failure entry.
                            _dataRow = GetRecordAtPage(_recordIndex);
                        }
                        catch (Exception readException)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ApplicationName(), Messages.ImportRowsLogCategory(), Messages.ReadRowErrorMessage(), _recordIndex, readException.Message);
                        }

                        if (_dataRow != null)
                        {
                            if (OverwriteExisting)
                            {
                                if (TaskType == Messages.RowSelectionTask() || TaskType == Messages.MappedSelectionTask() || TaskType == Messages.RowSelectionTaskV2() || TaskType == Messages.MappedSelectionTaskV2())
                                {
                                    try
                                    {
                                        if (TaskType == Messages.RowSelectionTask() || TaskType == Messages.RowSelectionTaskV2())
                                        {
                                            // An empty Selected cell counts as selected. Otherwise
                                            // bool.Parse decides: "False" skips the row, and text
                                            // such as "yes" throws. That exception is caught below
                                            // and logged, and because the continue is not reached,
                                            // the row is imported.
                                            _isSelected = string.IsNullOrEmpty(_dataRow[Messages.SelectedColumn()].ToString()) || bool.Parse(_dataRow[Messages.SelectedColumn()].ToString());
                                            int.TryParse(_dataRow[Messages.RowIdColumn()].ToString(), out _rowId);
                                        }
                                        else if (TaskType == Messages.MappedSelectionTask() || TaskType == Messages.MappedSelectionTaskV2())
                                        {
                                            // The n-th record is paired with the n-th entry of
                                            // SelectedRows in enumeration order. The entry key
                                            // becomes the row id and the RowIndex. An unparsable
                                            // first value leaves _isSelected false, so the row is
                                            // skipped, and an index past the end throws into the
                                            // catch below.
                                            KeyValuePair<int, string[]> _selection = ImportSettings.SelectedRows.ElementAt(_recordIndex - 1);
                                            _rowId = _selection.Key;
                                            bool.TryParse(_selection.Value[0], out _isSelected);
                                            _importRow.RowIndex = _rowId;
                                        }

                                        if (!_isSelected)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ApplicationName(), Messages.ImportRowsLogCategory(), Messages.RowSkippedPrefix() + _recordIndex + Messages.RowSkippedSuffix());
                                            if (IsTaskValidationRun)
                                            {
                                                ReportProgress(Messages.IncludeHeadersStatus(), 0, UIUpdateState.Migration);
                                            }
                                            else
                                            {
                                                ReportProgress(Messages.MigrationStatus(), 0, UIUpdateState.Migration);
                                            }
                                            continue;
                                        }
                                    }
                                    catch (Exception selectionException)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ApplicationName(), Messages.ImportRowsLogCategory(), Messages.RowSelectionErrorMessage(), _recordIndex, selectionException.Message);
                                    }
                                }
                            }

                            // ImportItem runs only when ReadFolderRow succeeds, and the row is
                            // dispatched only when both return true.
                            if (ReadFolderRow(_dataRow, ref _importRow) && ImportItem(ref _importRow))
                            {
                                if (TaskType == Messages.SourceExportTask() || TaskType == Messages.SourceExportTaskV2())
                                {
                                    if (OverwriteExisting)
                                    {
                                        // Per-row settings are looked up by _rowId, which stays 0
                                        // unless a row selection supplied it.
                                        RecordCounts = ImportSettings.GetRowSettings(_rowId);
                                    }
                                    ImportFolder(_importRow);
                                }
                                else
                                {
                                    if (OverwriteExisting)
                                    {
                                        RecordCounts = ImportSettings.GetRowSettings(_rowId);
                                    }
                                    ProcessItem(_importRow, true);
                                    ClearProperties();
                                    // After an online site row, admin rights granted by ImportItem
                                    // are revoked when the user is still an admin. Rights the user
                                    // already held, and validation runs, are left alone.
                                    if (TaskType == Messages.OnlineSiteTask() || TaskType == Messages.OnlineSiteBulkTask())
                                    {
                                        if (!IsTaskValidationRun && !siteAdminAlreadyAssigned)
                                        {
                                            string _authenticatedUser = string.Empty;
                                            if (CheckSiteAdmin(currentSite.GetUrl(), siteConnection, out _authenticatedUser))
                                            {
                                                ReportProgress(Messages.RevokingSiteAdminStatus(), 0, UIUpdateState.Migration);
                                                GrantSiteAdmin(currentSite.GetUrl(), false, siteConnection, _authenticatedUser);
                                            }
                                        }
                                    }
                                }

                                // Only the non-bulk online site type counts down per-site pending
                                // items. Site URLs missing from siteItemCounts are ignored.
                                // Example: with {A:2, B:1}, a row for B sets B to 0, and
                                // completedSiteCount becomes 1, since sites at 0 or -1 count as
                                // complete.
                                if (TaskType == Messages.OnlineSiteTask() && !DBNull.Value.Equals(_dataRow[Messages.SiteUrlColumn()]))
                                {
                                    string _siteUrl = _dataRow[Messages.SiteUrlColumn()].ToString().TrimEnd(Messages.FolderSeparator().ToCharArray());
                                    int _pendingCount = 0;
                                    if (siteItemCounts.TryGetValue(_siteUrl, out _pendingCount))
                                    {
                                        siteItemCounts[_siteUrl] = siteItemCounts[_siteUrl] - 1;
                                    }
                                    completedSiteCount = siteItemCounts.Where(sites => sites.Value.Equals(0) || sites.Value.Equals(-1)).Count();
                                }

                                // Export types report progress with the record index in the
                                // Updating state. Others report 0 in the Migration state.
                                if (ImportSettings.GetTaskType() == Messages.SourceExportTask() || TaskType == Messages.SourceExportTaskV2())
                                {
                                    if (IsTaskValidationRun)
                                    {
                                        ReportProgress(Messages.IncludeHeadersStatus(), _recordIndex, UIUpdateState.Updating);
                                    }
                                    else
                                    {
                                        ReportProgress(Messages.UpdatingRowStatus(), _recordIndex, UIUpdateState.Updating);
                                    }
                                }
                                else if (IsTaskValidationRun)
                                {
                                    ReportProgress(Messages.IncludeHeadersStatus(), 0, UIUpdateState.Migration);
                                }
                                else
                                {
                                    ReportProgress(Messages.MigrationStatus(), 0, UIUpdateState.Migration);
                                }
                            }
                        }
                    }
                    catch (Exception rowException)
                    {
                        // A failing row is logged and the loop continues with the next record.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ApplicationName(), Messages.ImportRowsLogCategory(), Messages.ImportRowErrorMessage(), rowException.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(Messages.ApplicationName(), Messages.ImportRowsLogCategory(), ex.Message);
            }
            finally
            {
                // Readers are closed even when the loop ended with an exception. ResetImportFile
                // then prepares the settings for the next run.
                if (excelReader != null)
                {
                    excelReader.Close();
                }
                if (ImportSettings.ImportFileReader != null)
                {
                    ImportSettings.ImportFileReader.Close();
                }
                if (ImportSettings.ImportFileStream != null)
                {
                    ImportSettings.ImportFileStream.Close();
                }
                ImportSettings.ResetImportFile();
            }
        }
    }
}
