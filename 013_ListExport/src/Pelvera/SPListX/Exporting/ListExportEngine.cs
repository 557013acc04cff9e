/*
 * Exports a remote list hierarchy to a local folder tree. ExportUrl resolves a URL to a remote
 * object of one of several kinds and keeps it in shared fields. It then either exports one
 * resolved folder through StartExport, or walks sites or lists recursively through ExportSiteTree
 * or ExportListTree. Both walks create local directories and call ExportListFolders, which loads
 * each folder into the shared fields and hands it to ExportCurrentFolder. The _current*, _log* and
 * _progress* fields carry state between these methods and must be set before PrepareLogEntry,
 * AddLogEntry or RefreshProgress read them. A ProcessState.Break from ExportCurrentFolder, raised
 * on cancellation or the evaluation limit, stops the remaining folders.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SPListX.Exporting.ObjectModel;
using RemoteObjectType = Pelvera.SharePoint.Remoting.RequestManagement.RemoteObjectType;

namespace Pelvera.SPListX.Exporting
{
    public partial class ListExportEngine : Engine, IListExporter, IEvaluationComponent
    {
        /// <summary>
        /// Resolves a user-supplied URL and starts an export from it. A null or empty URL does
        /// nothing. Any exception during retrieval or export is written to the message log and
        /// swallowed, so callers never see a failure from this method.
        /// </summary>
        private void ExportUrl(string url)
        {
            string warnings = string.Empty;
            string errors = string.Empty;
            bool skipFailureEntry = false;
            string message = string.Empty;
            if (!string.IsNullOrEmpty(url))
            {
                // Everything from the last occurrence of the site separator onward is dropped
                // before the URL is normalized.
                if (url.Contains(LocalizedMessage.SiteUrlSeperator))
                {
                    url = url.Substring(0, url.LastIndexOf(LocalizedMessage.SiteUrlSeperator));
                }
                // The selected, source and current URLs start out equal; later branches may move
                // _currentUrl to the resolved folder, file or item URL.
                _selectedUrl = NormalizeUrl(url);
                _sourceUrl = _selectedUrl;
                _currentUrl = _selectedUrl;

                // Cleared on every call so that a failure from an earlier URL does not block the
                // dispatch below.
                _retrieveFailed = false;
                try
                {
                    message = GetChildMessage(null);
                    // Because && binds tighter than ||, retrieval runs when nothing was retrieved
                    // yet, or when the new URL differs from the last one (ignoring case) and does
                    // not lie under it. For example, with last "…/Docs", the URL "…/Docs" followed
                    // by the path separator and "Sub" reuses the existing folder and list without
                    // a new round trip.
                    if (_lastRetrievedUrl == string.Empty || string.Compare(_lastRetrievedUrl, _currentUrl, true, CultureInfo.InvariantCulture) != 0 && !_currentUrl.ToLower().Contains(_lastRetrievedUrl.ToLower() + LocalizedMessage.SiteUrlPathSeparator))
                    {
                        TaskRunnerEventSource.LogStopProcessing(true);
                        _progressCaption = LocalizedMessage.ModelStartModelRetrieval;
                        _progressDetail = LocalizedMessage.ModelStartModelRetrievalDetail;
                        // The item and container URLs, target path and entry kind must be set here
                        // because RefreshProgress and any later log entry read them.
                        _logItemUrl = _currentUrl;
                        _logContainerUrl = _currentUrl;
                        _logTitle = "";
                        _logEntryKind = 1;
                        _logTargetPath = _exportRootPath;
                        _statusText = LocalizedMessage.ModelStatusRetrieving;
                        _statusDetail = LocalizedMessage.ModelStatusRetrieving;
                        RefreshProgress();
                        // A fresh model package is built for each retrieval, using the site
                        // connection, new credentials, the source site provider and the client
                        // tag.
                        _modelPackage = new ModelPackage(_siteConnection, CreateCredentials(), _settings.SourceSite.Provider, _clientTag);
                        RemoteObjectType objectType = RemoteObjectType.undefined;
                        // objectType is filled in by reference; undefined or a null object counts
                        // as a retrieval failure.
                        object remoteObject = RetrieveRemoteObject(_selectedUrl, _modelPackage, ref objectType);
                        if (remoteObject == null || objectType == RemoteObjectType.undefined)
                        {
                            // Status code -700 marks a retrieval failure in the log; the same code
                            // is used when no list folder can be resolved.
                            _logStatusCode = -700;
                            _logStatus = LocalizedMessage.ModelStatusModelPackageRetrieveFailed;
                            _logErrors = LocalizedMessage.ModelErrorModelPackageRetrieveFailed;
                            _logEntryKind = 0;
                            PrepareLogEntry();
                            AddLogEntry(_logItemUrl, _logTargetPath, 0d, 0d, 0d, 0d);
                            UpdateSummary();
                            // This flag records that retrieval failed for this URL. _currentFolder
                            // and _currentList are left as they were, and the dispatch below
                            // skips them.
                            _retrieveFailed = true;
                            // The failure entry has already been written, so changing _logStatus
                            // here only affects what NotifyStatusChanged reports next.
                            _logStatus = LocalizedMessage.ModelStatusModelPackageRetrieved;
                            NotifyStatusChanged();
                            MessageLog.GetInstance().WriteToLog(LocalizedMessage.ModelTrace, LocalizedMessage.ModelMessageModelPackageRetrieveFailed, objectType.ToString(), _currentUrl);
                        }
                        else
                        {
                            // For a list URL, the previously held list is disposed and the folder
                            // is cleared, so the dispatch below takes the list path.
                            if (objectType == RemoteObjectType.SPList)
                            {
                                if (_currentList != null)
                                {
                                    _currentList.Dispose();
                                    _currentList = null;
                                }
                                _currentFolder = null;
                                _currentList = (SPList)remoteObject;
                            }
                            else
                            {
                                // For every non-list kind, the list status message is preset to
                                // the access-denied text before the folder, list and URL are
                                // derived from the object's parents.
                                _listStatusNote = "";
                                _listStatusMessage = LocalizedMessage.ModelMessageSPListAccessDenied;
                                // A folder is used directly; its parent list and URL become the
                                // current ones.
                                if (objectType == RemoteObjectType.SPFolder)
                                {
                                    _currentFolder = null;
                                    _currentFolder = (SPFolder)remoteObject;
                                    _currentList = _currentFolder.GetParentList();
                                    _currentUrl = _currentFolder.GetUrl();
                                }
                                else if (objectType == RemoteObjectType.SPFile)
                                {
                                    // For a file, the current folder is the file's parent folder,
                                    // and _currentUrl ends up as the file's own URL.
                                    SPFile file = (SPFile)remoteObject;
                                    _currentFolder = file.GetParentFolder();
                                    _currentList = _currentFolder.GetParentList();
                                    _currentUrl = _currentFolder.GetUrl();
                                    _currentUrl = file.GetUrl();
                                }
                                else if (objectType == RemoteObjectType.SPWeb)
                                {
                                    // For a site, the folder and list come straight from the web
                                    // object rather than through the folder's parent list.
                                    SPWeb web = (SPWeb)remoteObject;
                                    _currentFolder = web.GetParentFolder();
                                    _currentList = web.GetParentList();
                                    _currentUrl = web.GetUrl();
                                }
                                else if (objectType == RemoteObjectType.SPListItem)
                                {
                                    // For a list item, the folder is the item's parent and the
                                    // list is that folder's parent.
                                    SPListItem listItem = (SPListItem)remoteObject;
                                    _currentFolder = listItem.GetParentFolder();
                                    _currentList = _currentFolder.GetParentList();
                                    _currentUrl = listItem.GetUrl();
                                }
                            }

                            // _lastRetrievedUrl records the folder URL, not the requested URL, so
                            // later requests under this folder skip retrieval.
                            if (_currentFolder != null)
                            {
                                LoadFolderSettings(_currentFolder, ref _folderSettings, true);
                                _lastRetrievedUrl = _currentFolder.GetUrl();

                                // Rule filters are rebuilt only when at least one of the list,
                                // folder or item rules has its export condition switched on;
                                // _ruleFilter is cleared first so that rules from the previous URL
                                // do not accumulate.
                                if (_settings.ListRuleSettings.ApplyExportCondition || _settings.FolderRuleSettings.ApplyExportCondition || _settings.ItemRuleSettings.ApplyExportCondition)
                                {
                                    _ruleFilter = "";
                                    ApplyFolderRules(_settings.FolderMetadataRules);
                                    ApplyItemRules(_settings.ItemMetadataRules);
                                }

                                if (_settings.Metadata.LateMetadateFileCreation)
                                {
                                    // With late metadata file creation enabled, the metadata file
                                    // for the resolved folder is created at this point.
                                    CreateLateMetadataFile(_currentFolder);
                                }
                            }
                            else if (!skipFailureEntry)
                            {
                                // Reached whenever no folder was resolved, including the list case
                                // above, which sets the folder to null. Clearing _lastRetrievedUrl
                                // forces the next call to retrieve again.
                                _lastRetrievedUrl = string.Empty;
                                _logStatusCode = -700;
                                _logStatus = LocalizedMessage.ModelStatusListFolderRetrieveFailed;
                                PrepareLogEntry();
                                AddLogEntry(_logItemUrl, _logTargetPath, 0d, 0d, 0d, 0d);
                                UpdateSummary();
                                _logStatus = LocalizedMessage.ModelStatusListFolderRetrieved;
                                _logMessage = LocalizedMessage.ModelMessageConnectFailed;
                                NotifyStatusChanged();
                            }
                        }
                    }

                    // Dispatch also runs when retrieval was skipped. In that case it uses the
                    // folder or list kept from the earlier call.
                    if (!_retrieveFailed && _currentFolder != null)
                    {
                        // A resolved folder is exported on its own after its per-folder state is
                        // reset.
                        ResetFolderState();
                        StartExport("");
                    }
                    else if (!_retrieveFailed && _currentList != null)
                    {
                        SiteNode parentSite = _currentList.GetParentWeb();
                        // A list with a parent web whose id is not Guid.Empty is exported from
                        // that web down through its child sites; otherwise only the list and its
                        // child lists are exported.
                        if (parentSite != null && !object.Equals(parentSite.GetId(), Guid.Empty))
                        {
                            ExportSiteTree(parentSite, _exportRootPath, ref errors, ref warnings, message);
                        }
                        else
                        {
                            ExportListTree(_currentList, _exportRootPath, ref errors, ref warnings, message);
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Exceptions from retrieval and export end up here and are logged against the
                    // invalid document URL message.
                    MessageLog.GetInstance().WriteToLog(LocalizedMessage.ModelTrace, LocalizedMessage.ModelMessageInvalidDocumentURL, ex.Message);
                }
            }
        }

        /// <summary>
        /// Maps an upload option string onto the four folder-import flags. A null or empty option
        /// leaves the settings unchanged, and DoNotImportAnyContent is always set to false.
        /// </summary>
        private void ApplyUploadFolderOption(string option)
        {
            if (!string.IsNullOrEmpty(option))
            {
                if (option == LocalizedMessage.OptionsParseUploadFoldersAndSubFolders)
                {
                    // Folders and subfolders: structure kept, not top level only, not structure
                    // only.
                    _settings.FolderOptions.ImportTopLevelOnly = false;
                    _settings.FolderOptions.ImportWithFolderStructure = true;
                    _settings.FolderOptions.ImportFolderStructureOnly = false;
                    _settings.FolderOptions.DoNotImportAnyContent = false;
                }
                else if (option == LocalizedMessage.OptionsParseUploadContentOnly)
                {
                    // Content only: all four flags are false, so items are imported without their
                    // folder structure.
                    _settings.FolderOptions.ImportTopLevelOnly = false;
                    _settings.FolderOptions.ImportWithFolderStructure = false;
                    _settings.FolderOptions.ImportFolderStructureOnly = false;
                    _settings.FolderOptions.DoNotImportAnyContent = false;
                }
                else if (option == LocalizedMessage.OptionsParseUploadFolderStructureOnly)
                {
                    // Structure only: both the structure flag and the structure-only flag are
                    // true.
                    _settings.FolderOptions.ImportTopLevelOnly = false;
                    _settings.FolderOptions.ImportWithFolderStructure = true;
                    _settings.FolderOptions.ImportFolderStructureOnly = true;
                    _settings.FolderOptions.DoNotImportAnyContent = false;
                }
                else if (option == LocalizedMessage.OptionsParseUploadFoldersOrSubFolder)
                {
                    // The folder-or-subfolder option is the only one that sets ImportTopLevelOnly.
                    _settings.FolderOptions.ImportTopLevelOnly = true;
                    _settings.FolderOptions.ImportWithFolderStructure = false;
                    _settings.FolderOptions.ImportFolderStructureOnly = false;
                    _settings.FolderOptions.DoNotImportAnyContent = false;
                }
                else
                {
                    // Any unrecognized option gets the same flags as the folders-and-subfolders
                    // option.
                    _settings.FolderOptions.ImportTopLevelOnly = false;
                    _settings.FolderOptions.ImportWithFolderStructure = true;
                    _settings.FolderOptions.ImportFolderStructureOnly = false;
                    _settings.FolderOptions.DoNotImportAnyContent = false;
                }
            }
        }

        /// <summary>
        /// Builds a local folder path under basePath, named after the last path segment of url. If
        /// the URL has no path, the name is host, separator and port. If the URL cannot be parsed,
        /// the name is the current time in the load-folder format.
        /// </summary>
        private string GetExportFolderPath(string basePath, string url)
        {
            string folderPath;
            DateTime now = DateTime.Now;
            folderPath = now.ToString(LocalizedMessage.ConstLoadFolderNameFormat);
            try
            {
                System.UriBuilder uriBuilder = new UriBuilder(url);
                string lastSegment = uriBuilder.Path.Trim('\\', '/', ' ');
                lastSegment = lastSegment.Replace('/', '\\');
                int separatorIndex = lastSegment.LastIndexOf('\\');
                int startIndex = 0;
                if (separatorIndex > -1)
                    startIndex = separatorIndex + 1;
                lastSegment = lastSegment.Substring(startIndex);
                if (string.IsNullOrEmpty(lastSegment))
                    folderPath = Path.Combine(basePath, uriBuilder.Host + LocalizedMessage.ConstHostPortSeparator + uriBuilder.Port);
                else
                    folderPath = Path.Combine(basePath, lastSegment);
            }
            catch (Exception ex)
            {
                // UriBuilder throws on a malformed URL; the fallback name uses the current time,
                // so two failures within the same formatted time give the same path.
                folderPath = Path.Combine(basePath, DateTime.Now.ToString(LocalizedMessage.ConstLoadFolderNameFormat));
                MessageLog.GetInstance().WriteToLog(LocalizedMessage.ModelTrace,
                    LocalizedMessage.ModelMessageSaveSettingsErrorOccured, ex.Message, LocalizedMessage.ModelMessageSaveSettingWithCurrentDate, url, folderPath);
            }
            return folderPath;
        }

        /// <summary>
        /// Exports one list and then, recursively, each of its child lists. Each child's local
        /// folder sits inside its parent's folder. Exceptions from a child are logged and the next
        /// child is still processed.
        /// </summary>
        private void ExportListTree(SPList list, string path, ref string errors, ref string currentUrl, string message)
        {
            try
            {
                // The local folder is named after the last segment of the list URL.
                path = GetExportFolderPath(path, list.GetListUrl());
                bool ready = false;
                bool folderCreated = false;
                try
                {
                    try
                    {
                        // A directory is created only when physical files are exported and it does
                        // not exist yet; folderCreated records whether this call created it.
                        if (_settings.FileOptions.ExportPhysicalFile && !Common.IO.DirectoryExist(path))
                        {
                            Common.IO.CreateDirectory(path);
                            folderCreated = true;
                        }
                        ready = true;
                    }
                    catch (Exception ex)
                    {
                        MessageLog.GetInstance().WriteToLog(LocalizedMessage.ModelTrace, LocalizedMessage.ModelMessageTechnicalDetailsLabel, LocalizedMessage.ModelMessageCouldnotGetSPWebRelativePath, ex.Message);
                        ready = false;
                    }
                }
                finally
                {
                    // The list log entry is written only when the directory step did not throw.
                    // The catch above handles every exception, so this finally block always runs
                    // after it.
                    if (ready)
                    {
                        _logContainerUrl = list.GetListUrl();
                        _logItemUrl = list.GetListUrl();
                        _logTargetPath = path;
                        _logTitle = list.GetTitle();
                        _logStatusCode = 1;
                        _logErrors = "";
                        _logWarnings = "";
                        _logTime = DateTime.Now;
                        _logAction = LocalizedMessage.ModelMessageExportingWeb;
                        _logMessagePrefix = message;
                        _logItemCount = 0;
                        _logEntryKind = 1;
                        // The status shows whether the folder was created here or is missing when
                        // empty top-level folders are not created. Otherwise it shows the exported
                        // state.
                        if (folderCreated)
                        {
                            _logStatus = LocalizedMessage.ModelMessageWebFolderCreated;
                            _statusDetail = "";
                        }
                        else if (!Common.IO.DirectoryExist(path) && !_settings.FolderOptions.CreateTopLevelFolderForEmptyListItems)
                        {
                            _logStatus = LocalizedMessage.ModelMessageUnableToCreateWebFolder;
                        }
                        else
                        {
                            _logStatus = LocalizedMessage.ModelMessageExportedFile;
                        }
                        // Clearing ready keeps the entry from being written twice within this
                        // block.
                        ready = false;
                        PrepareLogEntry();
                        AddFolderLogEntry(_logItemUrl, _logTargetPath, 0, 0, 0d, 0d);
                    }
                }
                // A Break from any folder stops this list and skips all of its child lists.
                if (ExportListFolders(list, path, ref errors, ref currentUrl, message) == ProcessState.Break)
                {
                    return;
                }
                foreach (SPList childList in list.GetChildLists())
                {
                    try
                    {
                        // Each child list is exported into this list's folder, with a message
                        // derived from the current one.
                        ExportListTree(childList, path, ref errors, ref currentUrl, GetChildMessage(message));
                    }
                    catch (Exception ex)
                    {
                        MessageLog.GetInstance().WriteToLog(LocalizedMessage.ModelTrace, LocalizedMessage.ModelMessageTechnicalDetailsLabel, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageLog.GetInstance().WriteToLog(LocalizedMessage.ModelTrace, LocalizedMessage.ModelMessageTechnicalDetailsLabel, ex.Message);
            }
        }

        /// <summary>
        /// Exports one site's root list into a folder named after the site, then recurses into each
        /// child site. Because this method returns nothing, a Break inside a child subtree ends
        /// only that subtree; the remaining sibling sites are still processed.
        /// </summary>
        private void ExportSiteTree(SiteNode site, string path, ref string errors, ref string currentUrl, string message)
        {
            try
            {
                // The site name is combined directly with the parent path, unlike lists, which go
                // through GetExportFolderPath.
                path = Path.Combine(path, site.GetName());
                if (_settings.FileOptions.ExportPhysicalFile && !Common.IO.DirectoryExist(path))
                {
                    Common.IO.CreateDirectory(path);
                }
                // Only the site's root list is exported at this level; other lists under the site
                // are not visited by this method.
                if (ExportListFolders(site.GetRootList(), path, ref errors, ref currentUrl, message) == ProcessState.Break)
                {
                    return;
                }
                foreach (SiteNode childSite in site.GetChildSites())
                {
                    try
                    {
                        ExportSiteTree(childSite, path, ref errors, ref currentUrl, GetChildMessage(message));
                    }
                    catch (Exception ex)
                    {
                        MessageLog.GetInstance().WriteToLog(LocalizedMessage.ModelTrace, LocalizedMessage.ModelMessageChildSiteError, ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                MessageLog.GetInstance().WriteToLog(LocalizedMessage.ModelTrace, LocalizedMessage.ModelMessageSiteError, ex.Message);
            }
        }

        /// <summary>
        /// Exports every folder of a list, or only the folders matching the list rule when one
        /// applies. It returns Break as soon as one folder's export returns Break, and None in
        /// every other case, including exceptions.
        /// </summary>
        private ProcessState ExportListFolders(SPList list, string path, ref string errors, ref string currentUrl, string message)
        {
            string childMessage = string.Empty;
            try
            {
                // List-level state is reset before the folders are fetched so that values from the
                // previous list do not leak into this one.
                ResetListState();
                SPFolderCollection folders = null;
                if (_settings.ListRuleSettings.ApplyExportCondition)
                {
                    // The rule text is looked up by element path in the metadata rules XML. An
                    // empty result falls back to all folders, so the rule filter is skipped even
                    // though the export condition is on.
                    string rule = XMLParser.GetElementDataByElementPath(_settings.MetadataRules,
                        _settings.ListRuleSettings.ExportIfRuleSatisfied);
                    if (!string.IsNullOrEmpty(rule))
                    {
                        folders = list.GetFoldersMatchingRule(rule);
                    }
                    else
                    {
                        folders = list.GetFolders();
                    }
                }
                else
                {
                    folders = list.GetFolders();
                }
                if (folders.Count > 0)
                {
                    // _exportRootPath is shared state that ExportCurrentFolder reads; it is only
                    // updated when the list has at least one folder.
                    _exportRootPath = path;
                    foreach (SPFolder folder in folders)
                    {
                        try
                        {
                            childMessage = GetChildMessage(message);
                            _currentFolder = folder;
                            if (_currentFolder != null)
                            {
                                // Filters, views, view fields and the view query are cleared
                                // before each folder so that settings from the previous folder do
                                // not carry over.
                                _folderFilter = "";
                                _listViews = new List<ListViewInformation>();
                                _viewFields = new List<string>();
                                _viewQuery = "";
                                ResetFolderState();
                                LoadFolderSettings(_currentFolder, ref _folderSettings, true);
                                _currentUrl = _currentFolder.GetUrl();
                                // The ref parameter is updated as well, so the caller's variable
                                // holds the URL of the last folder visited.
                                currentUrl = _currentFolder.GetUrl();
                                _logItemUrl = _currentFolder.GetUrl();
                                _currentFolderTitle = _currentFolder.GetTitle();
                                // The list template and base type are stored on ExportContext
                                // before exporting, so code reached from ExportCurrentFolder can
                                // read them for this folder.
                                ExportContext.CurrentListTemplate = _currentFolder.GetListTemplate();
                                ExportContext.CurrentListBaseType = _currentFolder.GetListBaseType();
                                // Break, raised on cancellation or the evaluation limit, ends the
                                // loop and is passed up to the tree walk.
                                if (ExportCurrentFolder(childMessage) == ProcessState.Break)
                                {
                                    return ProcessState.Break;
                                }
                            }
                            else
                            {
                                // A null entry in the collection is logged as a failed folder
                                // retrieval with code -700, and the loop moves on to the next
                                // folder.
                                MessageLog.GetInstance().WriteToLog(LocalizedMessage.ModelTrace, LocalizedMessage.ModelMessageListExportTrace,
                                    LocalizedMessage.ModelMessageProcessItemSettingsAreEmpty);
                                currentUrl = string.Empty;
                                _logStatusCode = -700;
                                _logErrors = errors;
                                _logStatus = LocalizedMessage.ModelStatusListFolderRetrieveFailed;
                                _logMessage = LocalizedMessage.ModelMessageConnectFailed;
                                PrepareLogEntry();
                                AddLogEntry(_logItemUrl, _logTargetPath, 0d, 0d, 0d, 0d);
                                UpdateSummary();
                                _logStatus = LocalizedMessage.ModelStatusContinue;
                                NotifyStatusChanged();
                                continue;
                            }
                        }
                        catch (Exception ex)
                        {
                            // An exception from one folder is logged and the loop continues with
                            // the next folder.
                            MessageLog.GetInstance().WriteToLog(LocalizedMessage.ModelTrace, LocalizedMessage.ModelMessageListExportTrace,
                                LocalizedMessage.ModelMessageRetrieveFolderItemsSettingsFailed, ex.Message);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                MessageLog.GetInstance().WriteToLog(LocalizedMessage.ModelTrace, LocalizedMessage.ModelMessageListExportTrace, ex.Message);
            }
            return ProcessState.None;
        }

        /// <summary>
        /// Exports whatever remote object _currentUrl points to inside _currentFolder, then sets
        /// the final status and progress. It expects _currentFolder, _currentUrl and
        /// _exportRootPath to be set by the caller. It returns Break only when the result is
        /// cancellation or the evaluation limit.
        /// </summary>
        internal ProcessState ExportCurrentFolder(string message)
        {
            try
            {
                PrepareFolder(_currentFolder);
                ResetCounters();
                _canContinue = true;
                // Exported-folder tracking is reset only when the folder differs from the one
                // exported last, so repeated calls for the same folder keep it.
                if (_lastExportedFolderUrl == null || _lastExportedFolderUrl != _currentFolder.GetUrl())
                {
                    ResetExportedFolder();
                }
                string exportMode = _exportMode;
                if (exportMode != null)
                {
                    // Only the three folder-structure modes export anything. With any other mode,
                    // or a null mode, the method goes straight to the status section with
                    // _exportResult unchanged.
                    if (exportMode == LocalizedMessage.ConstNewFolderStructure ||
                        exportMode == LocalizedMessage.ConstExistingFolderStructure ||
                        exportMode == LocalizedMessage.ConstCrawlFolderStructure)
                    {
                        _progressCaption = LocalizedMessage.ModelMessageExportingFolder;
                        _progressDetail = LocalizedMessage.ModelMessageExportingFolderDetail;
                        RefreshProgress();
                        RemoteObjectType objectType = RemoteObjectType.undefined;
                        // The object is looked up through the folder's parent list; objectType
                        // decides which branch runs below.
                        object remoteObject = _currentFolder.GetParentList().GetRemoteObject(_currentUrl, ref objectType);
                        TaskRunnerEventSource.LogStopProcessing(false);
                        MessageLog.GetInstance().WriteToLog(LocalizedMessage.ModelTrace,
                            LocalizedMessage.ModelMessageRemoteObjectType, objectType.ToString());
                        if (objectType == RemoteObjectType.SPFolder)
                        {
                            // A single object is exported, so progress runs from 0 to a total of
                            // 1.
                            _progressTotal = 1d;
                            _progressDone = 0d;
                            SPFolder folder = (SPFolder)remoteObject;
                            _currentUrl = folder.GetUrl();
                            _logAction = LocalizedMessage.ModelMessageExportingFolderAction;
                            _exportStarted = true;
                            _logItemCount = 0;
                            // If the folder may not be exported, _canContinue is cleared, which
                            // later selects the "no filtered files" status when nothing was
                            // exported.
                            if (CanExportFolder(_currentFolder))
                            {
                                // The relative path is the part of _currentUrl after the list URL
                                // and one separator character. For example, list ".../Docs" and
                                // URL ".../Docs/Reports/Q1" give "Reports/Q1". The URL must be
                                // longer than the list URL, or Substring throws and the outer
                                // catch logs it.
                                ExportFolder(_currentUrl.Substring(_currentFolder.GetParentList().GetListUrl().Length + 1), _exportRootPath,
                                    _settings.FolderOptions.CreateRootFolder, 1d, remoteObject, message);
                            }
                            else
                            {
                                _logContainerUrl = _currentFolder.GetUrl();
                                _logTargetPath = "";
                                _canContinue = false;
                                _logStatus = LocalizedMessage.ModelMessageCannotExportFolder;
                                PrepareLogEntry();
                                AddLogEntry(_logItemUrl, _logTargetPath, 0d, 0d, 0d, 0d);
                            }
                            // The result is chosen in a fixed order: a stopped export first, then
                            // cancellation, then the evaluation limit, and Complete only if none
                            // of them applies. The other branches repeat the same order.
                            if (!_continueExport)
                                _exportResult = ExportResult.CouldntContinue;
                            else if (_cancelled)
                                _exportResult = ExportResult.InCompleteByCancellation;
                            else if (!ModelValidation.IsEvaluationValid())
                                _exportResult = ExportResult.InCompleteByEvalLimit;
                            else
                                _exportResult = ExportResult.Complete;
                        }
                        else if (objectType == RemoteObjectType.SPWeb)
                        {
                            // Handled like a folder, except that the log action names a web.
                            _progressTotal = 1d;
                            _progressDone = 0d;
                            SPWeb web = (SPWeb)remoteObject;
                            _currentUrl = web.GetUrl();
                            _logAction = LocalizedMessage.ModelMessageExportingWebAction;
                            _exportStarted = true;
                            _logItemCount = 0;
                            if (CanExportFolder(_currentFolder))
                            {
                                ExportFolder(_currentUrl.Substring(_currentFolder.GetParentList().GetListUrl().Length + 1), _exportRootPath,
                                    _settings.FolderOptions.CreateRootFolder, 1d, remoteObject, message);
                            }
                            else
                            {
                                _logContainerUrl = _currentFolder.GetUrl();
                                _logTargetPath = "";
                                _canContinue = false;
                                _logStatus = LocalizedMessage.ModelMessageCannotExportFolder;
                                PrepareLogEntry();
                                AddLogEntry(_logItemUrl, _logTargetPath, 0d, 0d, 0d, 0d);
                            }
                            if (!_continueExport)
                                _exportResult = ExportResult.CouldntContinue;
                            else if (_cancelled)
                                _exportResult = ExportResult.InCompleteByCancellation;
                            else if (!ModelValidation.IsEvaluationValid())
                                _exportResult = ExportResult.InCompleteByEvalLimit;
                            else
                                _exportResult = ExportResult.Complete;
                        }
                        else if (objectType == RemoteObjectType.SPFile)
                        {
                            SPFile file = (SPFile)remoteObject;
                            _currentUrl = file.GetUrl();
                            _exportStarted = true;
                            _isFileExport = true;
                            // The file name is the text after the last path separator, passed
                            // through GetSafeFileName. The target path is the export root, the
                            // separator and that name.
                            string fileName = _currentUrl.Substring(_currentUrl.LastIndexOf(LocalizedMessage.ConstPathSeparator) + 1);
                            fileName = GetSafeFileName(fileName);
                            string targetPath = string.Concat(_exportRootPath, LocalizedMessage.ConstPathSeparator, fileName);
                            _progressTotal = 1d;
                            _progressDone = 0d;
                            _logItemUrl = _currentUrl;
                            _logContainerUrl = _currentFolder.GetUrl();
                            _logTargetPath = targetPath;
                            _logStatusCode = 0;
                            _logErrors = "";
                            _logWarnings = "";
                            _logStatus = "";
                            _logMessagePrefix = message;
                            // File content is exported only when _exportFileContent is set;
                            // otherwise no export or log entry is made for the file, but the
                            // result is still computed.
                            if (_exportFileContent)
                            {
                                if (CanExportFolder(_currentFolder))
                                {
                                    ExportFile(_exportRootPath, fileName, 1d, remoteObject, Guid.Empty);
                                }
                                else
                                {
                                    _canContinue = false;
                                    _logTargetPath = "";
                                    _logStatus = LocalizedMessage.ModelMessageCannotExportFolder;
                                    PrepareLogEntry();
                                    AddLogEntry(_logItemUrl, _logTargetPath, 0d, 0d, 0d, 0d);
                                }
                            }
                            remoteObject = null;
                            if (!_continueExport)
                                _exportResult = ExportResult.CouldntContinue;
                            else if (_cancelled)
                                _exportResult = ExportResult.InCompleteByCancellation;
                            else if (!ModelValidation.IsEvaluationValid())
                                _exportResult = ExportResult.InCompleteByEvalLimit;
                            else
                                _exportResult = ExportResult.Complete;
                        }
                        else if (objectType == RemoteObjectType.SPListItem)
                        {
                            SPListItem listItem = (SPListItem)remoteObject;
                            _currentUrl = listItem.GetUrl();
                            _isFileExport = true;
                            // A list item gets the same name and target path rules as a file, and
                            // is written through ExportListItem.
                            string itemName = _currentUrl.Substring(_currentUrl.LastIndexOf(LocalizedMessage.ConstPathSeparator) + 1);
                            itemName = GetSafeFileName(itemName);
                            string targetPath = string.Concat(_exportRootPath, LocalizedMessage.ConstPathSeparator, itemName);
                            _progressTotal = 1d;
                            _progressDone = 0d;
                            _logItemUrl = _currentUrl;
                            _logContainerUrl = _currentFolder.GetUrl();
                            _logTargetPath = targetPath;
                            _logStatusCode = 0;
                            _logErrors = "";
                            _logWarnings = "";
                            _logStatus = "";
                            _logMessagePrefix = message;
                            if (_exportFileContent)
                            {
                                if (CanExportFolder(_currentFolder))
                                {
                                    ExportListItem(_exportRootPath, itemName, 1d, remoteObject, false, Guid.Empty);
                                }
                                else
                                {
                                    _canContinue = false;
                                    _logTargetPath = "";
                                    _logStatus = LocalizedMessage.ModelMessageCannotExportFolder;
                                    PrepareLogEntry();
                                    AddLogEntry(_logItemUrl, _logTargetPath, 0d, 0d, 0d, 0d);
                                }
                            }
                            remoteObject = null;
                            if (!_continueExport)
                                _exportResult = ExportResult.CouldntContinue;
                            else if (_cancelled)
                                _exportResult = ExportResult.InCompleteByCancellation;
                            else if (!ModelValidation.IsEvaluationValid())
                                _exportResult = ExportResult.InCompleteByEvalLimit;
                            else
                                _exportResult = ExportResult.Complete;
                        }
                        else if (_settings.GetProductVersion() != LocalizedMessage.ConstCrawlFolderStructure)
                        {
                            // An unrecognized object kind is logged with code -3, unless the
                            // product version equals the crawl structure constant.
                            _logStatusCode = -3;
                            _logStatus = LocalizedMessage.ModelMessageRemoteObjectExportFailed;
                            PrepareLogEntry();
                            AddLogEntry(_logItemUrl, _logTargetPath, 0d, 0d, 0d, 0d);
                        }
                    }
                }
                TaskRunnerEventSource.LogStopProcessing(false);
                // Complete and Nothing share the same status: finished if any item was exported,
                // "no filtered files" if export was blocked, and "no files" otherwise.
                if (_exportResult == ExportResult.Complete || _exportResult == ExportResult.Nothing)
                {
                    if (_exportedItemCount > 0)
                        _logStatus = LocalizedMessage.ModelMessageListExportFinished;
                    else if (!_canContinue)
                        _logStatus = LocalizedMessage.ModelMessageNoFilterFilesFoundInList;
                    else
                        _logStatus = LocalizedMessage.ModelMessageNoFilesFoundInList;
                }
                else if (_exportResult == ExportResult.CouldntContinue)
                {
                    // A stopped export is still reported with the finished status.
                    _logStatus = LocalizedMessage.ModelMessageListExportFinished;
                }
                else if (_exportResult == ExportResult.InCompleteByEvalLimit)
                {
                    _logStatus = LocalizedMessage.ModelMessageExportDataLimitedToByTrialVersion;
                }
                else if (_exportResult == ExportResult.InCompleteByCancellation)
                {
                    _logStatus = LocalizedMessage.ModelMessageUSExportIsCanceledByUser;
                }
                // Progress is set to 100 and the summary is refreshed whatever the result,
                // including when nothing matched.
                _progressPercent = 100;
                RefreshProgress();
                UpdateSummary();
                NotifyStatusChanged();
                // Only cancellation and the evaluation limit stop the caller's loop; a stopped
                // export lets the next folder run.
                if (_exportResult == ExportResult.InCompleteByEvalLimit || _exportResult == ExportResult.InCompleteByCancellation)
                {
                    return ProcessState.Break;
                }
            }
            catch (Exception ex)
            {
                // Exceptions, including a Substring failure on the relative path, are logged under
                // the remote object type message, and the method returns None.
                MessageLog.GetInstance().WriteToLog(LocalizedMessage.ModelTrace,
                    LocalizedMessage.ModelMessageRemoteObjectType, ex.Message);
            }
            return ProcessState.None;
        }
    }
}
