//----------------------------------------------------------------------------
// <summary>
//    Defines migration process
// </summary>
//----------------------------------------------------------------------------

using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Pelvera.DMS;
using Pelvera.DMS.Controls;
using Pelvera.DMS.Importing;
using Pelvera.SharePoint.Exporting;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Data;
using Pelvera.Windows.Application.IO;
using Pelvera.Windows.Application.Logging;
using Pelvera.Windows.Application.UI;
using Pelvera.XPlica.Exporting;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.Dockit.Importing.Model;

namespace Pelvera.Dockit.Importing.ProcessManagement
{
    /// <summary>
    /// Defines migration process
    /// </summary>
    public partial class TaskRunner : TaskRunnerBase, IMoveFile, ITaskRunner, ICheckSumUpdater
    {
        #region Methods

        #region Private

        /// <summary>
        /// Validates Target and returns list object
        /// </summary>
        /// <param name="item">Represents item to be processed</param>
        /// <returns>Returns boolean</returns>
        private bool TargetConnectProcess(ref SourceItemDetails item)
        {
            // Starts true and is cleared by each failure path: a missing or empty library, a
            // folder chain that cannot be created, an absent destination folder, or any exception.
            // When it ends false, the method counts an error for the entry before returning.
            bool isTargetValid = true;
            bool BuildLibraryDirectories = false;
            bool isFolderCreated = false;
            // Set only when the reconnect block runs, so the library configuration further down is
            // applied to a freshly fetched library object.
            bool isListRetrieved = false;
            int entryIndex = 0;
            string sourcePath = String.Empty;
            string destinationPath = String.Empty;
            string listId = String.Empty;
            string listName = String.Empty;
            string foldername = String.Empty;
            string tempfoldername = String.Empty;
            string error = String.Empty;
            string createdFolderRelativePath = String.Empty;
            string connectionMessage = "ConnectToTargetURL";
            // Handed back through item.ParentFolder. For copy tasks it is never assigned, so the
            // item's parent stays null.
            Folder parentfolder = null;
            SourceItemDetails sourceItem = null;
            // One activity record per call. It reaches TrackProcess only on a failure path, with a
            // negative Result code naming the stage: -700 for the library, -22 for folder
            // creation, -23 for a missing location.
            ActivityLogData migrationphaseTrack = new ActivityLogData();
            try
            {
                // Keeps a local reference so that ParentFolder and RelativePath are written back
                // at the end to the same object the caller passed in.
                sourceItem = item;
                entryIndex = sourceItem.EntryIndex;
                sourcePath = sourceItem.SourcePath;
                destinationPath = sourceItem.DestinationPath;
                listId = sourceItem.ListID;
                listName = sourceItem.ListTitle;
                try
                {

                    // The record is filled from the item up front, so every failure path below can
                    // report it without reading the item again.
                    migrationphaseTrack.EntryIndex = entryIndex;
                    migrationphaseTrack.SourcePath = sourcePath;
                    migrationphaseTrack.DestinationPath = destinationPath;
                    migrationphaseTrack.ActivtyDate = DateTime.Now;
                    migrationphaseTrack.IsEntry = sourceItem.IsEntry;
                    //Validate Target only during delta run or during first run of List
                    if (_taskType.StartsWith("UpdateTask") || _list == null || !(destinationPath + "/").StartsWith(_previousdestinationPath.TrimEnd('/') + "/", StringComparison.InvariantCultureIgnoreCase) || ((destinationPath.StartsWith(_previousdestinationPath, StringComparison.InvariantCultureIgnoreCase) && _previousdestinationPath.Length != destinationPath.Length) && (destinationPath.Where(slash => object.Equals(slash, '/')).Count() == _previousdestinationPath.Where(slash => object.Equals(slash, '/')).Count())))
                    {
                        // This block runs only on an update task, on the first item (no library
                        // resolved yet), or when the destination leaves the previous library's
                        // path. A sibling path that shares the prefix without a following slash
                        // also counts. For example, with a previous path of
                        // "/sites/a/Docs", "/sites/a/Docs2" reconnects, while "/sites/a/Docs/Sub"
                        // has one more slash and reuses the cached _list and _web.
                        isListRetrieved = true;
                        // The last constructor argument is true only when the task type string
                        // starts with "UpdateTask" or "MigrationTask". Each reconnect builds a new
                        // request manager, which replaces _destinationRequestManager; later calls
                        // such as the SAML user-name lookup at the end of this method use that
                        // manager.
                        SPRequestManager migratorRequestManager = new SPRequestManager(_credential, GetRequestParity(), (SPAuthenticationMode)_authentication, _provider, null, ((_taskType.StartsWith("UpdateTask")) || (_taskType.StartsWith("MigrationTask"))) ? true : false);
                        migratorRequestManager.RequestProgressVisibility = false;

                        migratorRequestManager.ClientContextRetrivalProcessSetter(_container);
                        _destinationRequestManager = migratorRequestManager;
                        // The marquee is switched off after this try block. An exception inside
                        // the block jumps past that call to the catch, and MigrationProcess
                        // switches the marquee off again when the run ends.
                        TaskRunnerEventSource.OnTaskRunnerMarquee(true);
                        //Logging
                        if (_taskType != TaskTypes.CopyFileTask && _taskType != TaskTypes.CopyFolderTask)
                            UpdateRunnerUI(connectionMessage, 0, UIUpdateState.Migration);
                        else
                            UpdateRunnerUI(connectionMessage, entryIndex - 1, UIUpdateState.Updating);

                        string message = string.Empty;
                        // For these two task types the web is fetched first, so that
                        // site-collection admin rights can be checked and, when missing, granted
                        // before other target work. A web fetch failure is rethrown from the
                        // finally block as a new exception that carries only the message.
                        if (_taskType == TaskTypes.ExtMigrationTask || _taskType == TaskTypes.ClaimsToAADTask)
                        {
                            // The next line overwrites this value whenever _processingUrl is
                            // non-empty; otherwise both lines leave the configured admin center
                            // URL.
                            _destinationRequestManager.AdminCenterUrl = _taskSettings.Site.AdminCenterURL;
                            _destinationRequestManager.AdminCenterUrl = !string.IsNullOrEmpty(_processingUrl) ? _processingUrl : _taskSettings.Site.AdminCenterURL;
                            try
                            {
                                _web = migratorRequestManager.RetrieveWebReference(destinationPath, ref message, null);
                            }
                            catch (Exception ex)
                            {
                                error = ex.Message;
                            }
                            finally
                            {
                                if (!string.IsNullOrEmpty(error))
                                {
                                    throw new Exception(error);
                                }
                                else
                                {
                                    string logonuserString = string.Empty;
                                    // Reset on every reconnect for these task types. It becomes
                                    // true only when the current user already is a site admin, and
                                    // it stays false when rights had to be granted or when the
                                    // check is skipped during a validation run.
                                    IsAdminAlreadyAvailable = false;
                                    // During a validation run, admin rights are neither checked
                                    // nor granted.
                                    if (!_isTaskValidationRun)
                                    {
                                        // IsSiteAdmin also returns false when its own query fails,
                                        // so a failed check leads to a grant attempt as well,
                                        // using the e-mail it reported (empty after a failure).
                                        if (!IsSiteAdmin(_web.TargetWebURL, _destinationRequestManager, out logonuserString))
                                        {
                                            UpdateRunnerUI("Checking Target Site Destination Permission", 0, UIUpdateState.Migration);
                                            // The returned message is empty on success. Any other
                                            // text, including the message for hosts outside
                                            // SharePoint Online, is raised as an exception by the
                                            // following check and ends in the outer catch, which
                                            // fails the library.
                                            error = SetSiteAdminAccessPermission(_web.TargetWebURL, true, _destinationRequestManager, logonuserString);
                                        }
                                        else
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner", "User already Available in the Admin Group", "!!!!!!");
                                            IsAdminAlreadyAvailable = true;
                                        }
                                    }
                                    if (!string.IsNullOrEmpty(error))
                                    {
                                        throw new Exception(error);
                                    }
                                }

                            }

                        }
                        // Timestamps use a fixed pattern and the invariant culture, so the start
                        // and end entries around the web retrieval read the same on any machine.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner", "TargetConnectProcess", new object[] { "Retrieve Web Reference Start Time", DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture) });
                        //Target Web Validation
                        _web = migratorRequestManager.RetrieveWebReference(destinationPath, ref message, null);
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner", "TargetConnectProcess", new object[] { "Retrieve Web Reference End Time", DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture) });


                        if (_web != null)
                        {
                            _web.BuildFillInAppendType(_taskSettings.MappingMetadata.FillInFieldAppendType);
                            try
                            {
                                // A failure to build the metadata updater is logged and tolerated.
                                // _x64updater is left null, and the drop-off library lookup
                                // further down is then skipped.
                                _x64updater = new SPMetadataRemoteUpdater(_web.TargetWebURL, "", migratorRequestManager, _web.GetServer());
                            }
                            catch (Exception ex)
                            {
                                _x64updater = null;
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner", "User already Available in the Admin Group", new object[] { "Initalizing x64updater", ex.Message });
                            }
                            finally
                            {
                                // Runs whether or not the updater could be created.
                                LoadGlobalAudience();
                            }

                            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner", "TargetConnectProcess", new object[] { "Initializing user resolving time", DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture) });
                            // The four user-resolution lists start empty for each connection, so
                            // results from one web or library do not carry over to the next.
                            _sourceResolveUsersOrGroups = new List<string>();
                            _sourceUnResolveUsersOrGroups = new List<string>();
                            _targetResolveUsersOrGroups = new List<string>();
                            _targetUnResolveUsersOrGroups = new List<string>();
                            if (_taskType != TaskTypes.CopyFileTask && _taskType != TaskTypes.CopyFolderTask)
                                UpdateRunnerUI("Identified User or group Resolving", 0, UIUpdateState.Migration);

                            //List Validation
                            if ((string.IsNullOrEmpty(listId)) && (string.IsNullOrEmpty(listName)))
                            {
                                //Get Library Path validated
                                string foldername1 = (_web.TargetWebURL).Substring((_web.TargetWebURL).LastIndexOf("/") + 1).Trim();
                                foldername1 = InvalidatefolderName(foldername1);
                                string folderPath = Path.Combine(_taskRunUpdationPath, foldername1);
                                if (!Directory.Exists(folderPath))
                                    Directory.CreateDirectory(folderPath);
                                _web.RequestManager.TaskLogFilePath = folderPath;
                                // Neither a list ID nor a title was supplied, so after
                                // GetValidLocation the library is looked up from the destination
                                // path itself.
                                _web.GetValidLocation();
                                _list = _web.RetrieveListReference(destinationPath);
                            }
                            else if (!string.IsNullOrEmpty(listId))
                            {
                                // A list ID takes precedence over a title when both are set.
                                _list = _web.RetrieveListById(listId);
                            }
                            else if (!string.IsNullOrEmpty(listName))
                            {
                                _list = _web.RetrieveListByName(listName);
                            }
                            ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner", "TargetConnectProcess", new object[] { "Retrieve Library Reference End Time", DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture) });
                        }
                    }
                    TaskRunnerEventSource.OnTaskRunnerMarquee(false);

                }
                catch (Exception ex)
                {
                    // Clearing _list turns any failure in connecting, admin handling or library
                    // lookup into the library failure below, with the caught message kept as the
                    // remark.
                    error = ex.Message;
                    _list = null;
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner", "TargetConnectProcess", new object[] { "Retrieve Library Reference End Time", destinationPath, ex.Message });
                }

                // For the listed task types, a library reporting zero items is treated like a
                // missing one; other task types accept an empty library. Each failure here marks
                // all six library read activities as Failed and records the entry with code -700.
                if ((_list == null) ||
                    (_list != null && ((_taskType == TaskTypes.ExtMigrationTask || _taskType == TaskTypes.ClaimsToAADTask || _taskType == TaskTypes.MigrationTask || _taskType == TaskTypes.UpdateTask || _taskType == TaskTypes.CopyFileTask || _taskType == TaskTypes.CopyFolderTask) && _list.GetItemCount() == 0)))
                {
                    if (string.IsNullOrEmpty(error))
                        error = "Library does not exist in the target site";
                    migrationphaseTrack.Result = -700;
                    migrationphaseTrack.Remarks = error;
                    migrationphaseTrack.Status = "Library Validate ReadingFailed";
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibrarySettingsRead, destinationPath, "Failed");
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryColumnsRead, destinationPath, "Failed");
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryMetadataSystemDate, destinationPath, "Failed");
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, destinationPath, "Failed");
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryColumnUnMatchStatus, destinationPath, "Failed");
                    UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryFailedLocationStatus, destinationPath, "Failed");
                    TrackProcess(migrationphaseTrack);
                    isTargetValid = false;
                }
                else
                {
                    // A library object retrieved again for a URL already cached is set up too.
                    if (isListRetrieved || !_runnerListDetails.ContainsKey(_list.ServerRelativeUrl))
                    {
                        //Date and Time Format
                        _list.SetDateFormat(_dateFormat);
                        // Date, time and DateTimeKind.Local are applied before the
                        // ListDetailsCache for a new URL is built below.
                        _list.SetTimeFormat(_timeFormat);
                        _list.SetDateTimeKind(DateTimeKind.Local);
                        if (_x64updater != null)
                        {
                            // This is the drop-off library URL of the parent web; caching is
                            // bypassed only when the library being migrated is that drop-off
                            // library. If the updater is null, tempfoldername stays empty and any
                            // library with a non-empty URL gets ByPassCache(false).
                            tempfoldername = _x64updater.GetDropOffLibraryUrl(_list.ParentList.TargetWebURL);
                        }
                        if (_list.ServerRelativeUrl.Equals(tempfoldername, StringComparison.InvariantCultureIgnoreCase))
                            _list.ByPassCache(true);
                        else
                            _list.ByPassCache(false);
                    }
                    //Get List Details of source and destination
                    if (!_runnerListDetails.ContainsKey(_list.ServerRelativeUrl))
                    {
                        // The permission check and ListDetailsCache run once per library URL, and
                        // later items in the same library reuse the cached entry.
                        // _hasUserHavePermission keeps the value from the last library that was
                        // seen for the first time.
                        _hasUserHavePermission = DoesUserHavePermission();
                        ListDetailsCache listsdetails = new ListDetailsCache(_list, _columns, _taskSettings.MappingMetadata, _mappingSettings, "", "");
                        _runnerListDetails.Add(_list.ServerRelativeUrl, listsdetails);
                    }
                    // Builds the destination path relative to the site. When the library's DirPath
                    // is "/", as many characters as the web URL has are cut from the front of the
                    // destination. Otherwise the remainder after the library's server-relative URL
                    // is appended to its site-relative URL: destination "/sites/a/Docs/X/Y" under
                    // "/sites/a/Docs" appends "/X/Y". Both Substring calls need the destination to
                    // begin with that prefix.
                    if (string.Equals(_list.DirPath, "/", StringComparison.InvariantCultureIgnoreCase))
                        _siteRelativeDestinationPath = destinationPath.Substring(_list.ParentList.TargetWebURL.Length);
                    else
                    {
                        _siteRelativeDestinationPath = _list.SiteRelativeUrl + destinationPath.Substring((_list.ServerRelativeUrl).Length);
                    }

                    // Only the final slash is removed, so "L/X/" becomes "L/X".
                    if (_siteRelativeDestinationPath.EndsWith("/"))
                        _siteRelativeDestinationPath = _siteRelativeDestinationPath.Substring(0, _siteRelativeDestinationPath.LastIndexOf("/"));
                    //folder changes starts here
                    if (_taskType != TaskTypes.CopyFileTask && _taskType != TaskTypes.CopyFolderTask && !string.Equals(destinationPath, _list.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase))
                    {
                        // Copy tasks, and destinations that are the library root, skip this block.
                        // Otherwise the destination folder is resolved first, and only a folder
                        // that does not exist yet leads to creating the chain or failing the
                        // entry.
                        _folder = _list.TargetFolderLocation(_siteRelativeDestinationPath);
                        _folder.SetTimeFormat((_dateFormat + " " + _timeFormat));
                        migrationphaseTrack.SourcePath = sourcePath;
                        if (!_folder.TargetItemExists)
                        {
                            if (_taskSettings.FolderOptions.CreateUnavailableFolders)
                            {
                                // The one-based depth of the current segment. It equals the
                                // segment count only on the last segment, which is the only one
                                // that can become a document set.
                                int currentdepthofdestinationpath = 1;
                                bool isCreateAsDocumentSet = false;

                                // Removes every case-insensitive occurrence of the library URL
                                // from the destination, leaving the folder chain. For example,
                                // "/sites/a/Docs/X/Y" minus "/sites/a/Docs" gives "/X/Y", which
                                // splits into "X" and "Y" with empty entries dropped.
                                string tempdestpath = Regex.Replace(destinationPath.Trim(), Regex.Escape(_list.ServerRelativeUrl), string.Empty, RegexOptions.IgnoreCase);
                                string[] foldersinpath = tempdestpath.Split(new char[] { Convert.ToChar("/") }, StringSplitOptions.RemoveEmptyEntries);

                                // This is the part of the site-relative destination in front of
                                // the folder chain; "L/X/Y" with chain "/X/Y" gives "L". Each loop
                                // step appends one validated segment to it.
                                string createFolderPath = _siteRelativeDestinationPath.Substring(0, _siteRelativeDestinationPath.IndexOf(tempdestpath));

                                //Initializing Parent Folder
                                Folder parentFolder = null;
                                // Folders are created from the library root downward, and each
                                // created folder becomes the parent of the next segment.
                                parentFolder = _list.RootFolder;
                                foreach (string folder in foldersinpath)
                                {

                                    if (currentdepthofdestinationpath == foldersinpath.Count())
                                    {
                                        // A segment becomes a document set only when it is the
                                        // last one and the source path is an existing file rather
                                        // than a directory.
                                        if (File.Exists(sourcePath))
                                        {
                                            //mdsenabled document
                                            isCreateAsDocumentSet = true;
                                        }
                                    }

                                    // GetUploadFolderName supplies the segment's upload name and
                                    // also updates BuildLibraryDirectories and foldername through
                                    // ref. GetValidName then checks that name against the
                                    // candidate path. The path is rebuilt from the saved prefix
                                    // with the validated name, so a changed name appears in it.
                                    string foldernameother = GetUploadFolderName(sourcePath, folder, string.Empty, true, null, ref BuildLibraryDirectories, ref foldername, true);
                                    string createFolderUrl = createFolderPath;
                                    createFolderPath += "/" + foldernameother;
                                    foldernameother = GetValidName(true, foldernameother, createFolderPath, createdFolderRelativePath);
                                    createFolderPath = createFolderUrl + "/" + foldernameother;

                                    //creating folders in the destination 
                                    _folder = _list.TargetFolderLocation(createFolderPath);
                                    // Each folder in the chain is described with the same source
                                    // path and entry index, with IsNewFolder set and metadata
                                    // update turned off.
                                    FolderDetails folderInformation = new FolderDetails();
                                    folderInformation.SourcePath = sourcePath;
                                    folderInformation.EntryPath = sourcePath;
                                    folderInformation.ParentFolder = parentFolder;
                                    folderInformation.ParentList = _list;
                                    folderInformation.Folder = _folder;
                                    folderInformation.EntryIndex = entryIndex;
                                    folderInformation.IsCreateAsDocumentSet = isCreateAsDocumentSet;
                                    folderInformation.IsNewFolder = true;
                                    folderInformation.IsUpdateMetadata = false;
                                    // If FolderProcess fails, the entry is recorded with code -22,
                                    // the location is marked failed and the loop stops.
                                    // isFolderCreated is then false even if earlier segments were
                                    // created.
                                    if (!FolderProcess(folderInformation))
                                    {
                                        migrationphaseTrack.Result = -22;
                                        migrationphaseTrack.Remarks = "Failed to create folder in the destination";
                                        migrationphaseTrack.Status = "Failed in providing destination";
                                        UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryFailedLocation, _list.ServerRelativeUrl, _siteRelativeDestinationPath);
                                        _folder.Dispose();
                                        _folder = null;
                                        TrackProcess(migrationphaseTrack);
                                        isTargetValid = false;
                                        isFolderCreated = false;
                                        break;
                                    }
                                    parentFolder = _folder;
                                    // The next segment is appended to the URL the created folder
                                    // reports rather than to the computed path, so deeper levels
                                    // build on the folder's actual URL.
                                    createFolderPath = _folder.RelativeUrl;

                                    isFolderCreated = true;
                                    currentdepthofdestinationpath++;
                                }
                                if (isFolderCreated)
                                {
                                    // After a complete chain, the deepest folder becomes the
                                    // item's parent and its URL becomes the item's relative path.
                                    createdFolderRelativePath = _folder.RelativeUrl;

                                    parentfolder = _folder;
                                }
                            }
                            else
                            {
                                // With folder creation disabled, a missing destination folder
                                // fails the entry with code -23 and the folder reference is
                                // released.
                                migrationphaseTrack.Result = -23;
                                migrationphaseTrack.Remarks = "Destination location is not available or may be doesn't have permission";
                                migrationphaseTrack.Status = "Failed in providing destination";
                                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryFailedLocation, _list.ServerRelativeUrl, _siteRelativeDestinationPath);
                                _folder.Dispose();
                                _folder = null;
                                TrackProcess(migrationphaseTrack);
                                isTargetValid = false;
                            }
                        }
                    }
                    //folder changes ends here
                    if (_taskType != TaskTypes.CopyFileTask && _taskType != TaskTypes.CopyFolderTask)
                    {
                        // Reached when this call created no folder chain: the destination already
                        // existed, was the library root, or a creation step failed. The relative
                        // URL starts from GetSiteRelativeURL.
                        if (!isFolderCreated)
                        {
                            //Item case
                            createdFolderRelativePath = GetSiteRelativeURL(_list, destinationPath);
                            // The folder resolved earlier is used only when the destination is
                            // below the library root and the source is a directory. A file source,
                            // or a destination equal to the library root, gets the library root
                            // folder as parent and keeps the relative URL from GetSiteRelativeURL.
                            if (!string.Equals(_list.ServerRelativeUrl.Trim(), destinationPath.Trim(), StringComparison.InvariantCultureIgnoreCase) && Directory.Exists(sourcePath))
                            {
                                if (_folder != null)
                                {
                                    createdFolderRelativePath = _folder.RelativeUrl;
                                    parentfolder = _folder;
                                }
                            }
                            else
                            {
                                if (_list != null)
                                    parentfolder = _list.RootFolder;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Catches errors outside the inner try, such as path computation or folder
                // handling, and records them as the same -700 library failure used for a missing
                // library.
                migrationphaseTrack.Result = -700;
                migrationphaseTrack.Remarks = ex.Message;
                migrationphaseTrack.Status = "Library Validate ReadingFailed";
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibrarySettingsRead, destinationPath, "Failed");
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryColumnsRead, destinationPath, "Failed");
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryMetadataSystemDate, destinationPath, "Failed");
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryContentTypeRead, destinationPath, "Failed");
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryColumnUnMatchStatus, destinationPath, "Failed");
                UpdateTaskLibraryActivity(TaskLibraryActivityType.LibraryFailedLocationStatus, destinationPath, "Failed");
                TrackProcess(migrationphaseTrack);
                isTargetValid = false;
            }

            if (!isTargetValid)
            {
                if (_list == null)
                {
                    // For copy tasks without a library, the last path segment is dropped before
                    // the error is counted, so "/sites/a/Docs/file.txt" becomes "/sites/a/Docs".
                    // _previousdestinationPath also receives this shortened path further down.
                    if (_taskType == TaskTypes.CopyFileTask || _taskType == TaskTypes.CopyFolderTask)
                    {
                        //remove the extra irretreivable item in target part for move file task.
                        destinationPath = destinationPath.Substring(0, destinationPath.LastIndexOf('/'));
                    }
                    // The error is counted against the raw destination when no library was
                    // resolved, and against the library URL otherwise.
                    IncrementError(entryIndex, sourcePath, destinationPath, "Destination location is not available or may be doesn't have permission");
                }
                else
                    IncrementError(entryIndex, sourcePath, _list.ServerRelativeUrl, "Destination location is not available or may be doesn't have permission");
            }
            // Statistics are attached for non-copy tasks whether or not the target was valid.
            if (_taskType != TaskTypes.CopyFileTask && _taskType != TaskTypes.CopyFolderTask)
                ModifiyStatisticsDetails(destinationPath);
            //Update Previous destination Path
            if (_list == null)
                _previousdestinationPath = destinationPath;
            else
                _previousdestinationPath = _list.ServerRelativeUrl;
            // Written back on every outcome, so after a failure these hold whatever was assigned
            // before it. _previousdestinationPath, set just above, holds the library URL when one
            // was resolved, so following entries inside that library reuse the connection.
            sourceItem.ParentFolder = parentfolder;
            sourceItem.RelativePath = createdFolderRelativePath;
            if (_taskSettings.Site.Provider == StsProvider.Saml)
            {
                // For SAML, the user name is read from the request manager stored at the last
                // reconnect, on every call, including calls that reused the cached library.
                _userName = _destinationRequestManager.GetCurrentUserName();
            }
            return isTargetValid;

        }

        /// <summary>
        /// Checks the current user is site admin or not
        /// </summary>
        /// <param name="SiteUrl">Specifies site url</param>
        /// <param name="requestor">Holds the request object for perfoming action in target</param>
        /// <param name="logonuser">holds the logon user details</param>
        /// <returns>
        /// true -> If user is site admin
        /// false -> If the User is not site admin or exception occurred
        ///</returns>
        private bool IsSiteAdmin(string SiteUrl, SPRequestManager requestor, out string logonuser)

        {
            // Loads the web and its current user in a single ExecuteQuery round trip. The user's
            // e-mail is returned through logonuser, and the caller uses it as the login for an
            // admin grant.
            try
            {
                using (var context = requestor.RetrieveClientContext(SiteUrl))
                {
                    context.Load(context.Web);
                    Microsoft.SharePoint.Client.User user = context.Web.CurrentUser;
                    context.Load(user);
                    context.ExecuteQuery();
                    logonuser = user.Email;
                    if (user.IsSiteAdmin)
                        return true;
                    else
                        return false;
                }



            }
            catch (Exception ex)
            {
                // On any failure, logonuser is set to empty and the method returns false, so the
                // caller cannot tell a failed check from a user who is not an admin.
                logonuser = "";
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner", "Failed to check site admin", ex.Message);
            }
            return false;
        }

        /// <summary>
        /// sets the access permission in site collection to the current user
        /// </summary>
        /// <param name="destinationpath">denotes the destination path</param>
        /// <param name="setAdmin">whether the set admin set to true or not</param>
        /// <param name="requestor">Holds the request object for perfoming action in target</param>
        /// <param name="accessingUser">User name given to set permission in target</param>
        /// <returns>When successfully able to grant access -->  returns string.empty other wise return exception message</returns>
        private string SetSiteAdminAccessPermission(string destinationpath, bool setAdmin, SPRequestManager requestor, string accessingUser)
        {
            // Empty means success; the caller treats any returned text as an error.
            string exceptionMessage = string.Empty;
            try
            {
                string adminUrl = string.Empty;
                Uri destinationUri = new Uri(destinationpath);
                string tenantPath = destinationUri.GetLeftPart(UriPartial.Authority);
                if (tenantPath.Contains(".sharepoint.com"))
                {
                    adminUrl = tenantPath.Replace(".sharepoint.com", "-admin.sharepoint.com");
                    using (var context = requestor.RetrieveClientContext(adminUrl))
                    {
                        // Tenant.SetSiteAdmin queues the change of site collection admin status
                        // for accessingUser on destinationpath; ExecuteQuery sends it.
                        var tenant = new Microsoft.Online.SharePoint.TenantAdministration.Tenant(context);
                        tenant.SetSiteAdmin(destinationpath, accessingUser, setAdmin);
                        context.ExecuteQuery();
                    }
                }
                else
                    exceptionMessage = "ClientContext Not Assigned";
            }
            catch (Exception ex)
            {
                // An invalid URL or a failed admin request ends here, and its message is returned
                // rather than thrown.
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner", "Failed to grant permission", ex.Message);
                exceptionMessage = ex.Message;
            }
            return exceptionMessage;
        }

        /// <summary>
        /// Modifies the statistics details's count values.
        /// </summary>
        private void ModifiyStatisticsDetails(string destinationPath)
        {
            // Registers source statistics for a destination at most once. _sourceSepereator
            // remembers destinations already handled, compared case-insensitively. The first
            // SourceStatisticsDetails whose DestinationURL matches is added under the library URL,
            // or under the destination path when no library was resolved.
            string destinationURL = string.Empty;
            SourceStatisticsDetails sourceStatisticsDetails = null;
            destinationURL = destinationPath;
            if (!_sourceSepereator.Contains(destinationURL, StringComparer.InvariantCultureIgnoreCase))
            {
                IEnumerable<SourceStatisticsDetails> sourceDetail = from SourceStatisticsDetails source in _sourceDetails
                                                                    where string.Equals(source.DestinationURL, destinationURL, StringComparison.InvariantCultureIgnoreCase)
                                                                    select source;
                // A destination with no matching statistics is not added to _sourceSepereator, so
                // it is searched again on every later call.
                if (sourceDetail.Count() > 0)
                {
                    sourceStatisticsDetails = sourceDetail.First();
                    _sourceSepereator.Add(destinationURL);
                    if (_list == null)
                        _runnerListStatistics.AddSourceDetails(destinationURL, sourceStatisticsDetails);
                    else
                        _runnerListStatistics.AddSourceDetails(_list.ServerRelativeUrl, sourceStatisticsDetails);
                }
            }
        }

        /// <summary>
        /// Processes the migration
        /// </summary>
        private void MigrationProcess()
        {
            try
            {
                // BeginMigrationProcess runs only after PrepareMigrationProcess succeeds. If
                // either returns false, the run is only logged and goes straight to the completion
                // messages and EndMigrationProcess.
                if (PrepareMigrationProcess() && BeginMigrationProcess())
                {
                    try
                    {
                        // Copy tasks skip the inventory and only refresh the UI. Other tasks take
                        // inventory first, and LibraryProcess runs only if _exportResult is no
                        // longer TaskNotStarted afterwards.
                        if (_taskType == TaskTypes.CopyFileTask || _taskType == TaskTypes.CopyFolderTask)
                            UpdateRunnerUI("", 0, UIUpdateState.Updating);
                        else
                            InventoryProcess();
                        if (_exportResult != ExportResult.TaskNotStarted)
                            LibraryProcess();
                    }
                    catch (Exception ex)
                    {
                        // Errors from inventory or library processing are logged here, so the
                        // marquee is still stopped and the completion message still shown.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner", "MigrationProcess", new object[] { "Migration Completed With Error", ex.Message });
                    }
                }
                else
                {
                    //Logging
                    ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner", "MigrationProcess", new object[] { "PrepareMigrationProcess", "Failed" });

                }
                // Switches the marquee off however the run went, including when
                // TargetConnectProcess left it on because of an exception.
                TaskRunnerEventSource.OnTaskRunnerMarquee(false);
                if (_taskType != TaskTypes.CopyFileTask && _taskType != TaskTypes.CopyFolderTask)
                {
                    if (_isTaskValidationRun)
                        UpdateRunnerUI("Task Validation Completed", 0, UIUpdateState.Migration);
                    else
                        UpdateRunnerUI("Task Completed", 0, UIUpdateState.Migration);
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("TaskRunner", "MigrationProcess", ex.Message);
            }

            // Sits outside both try blocks, so it runs after success and after any logged failure
            // alike.
            EndMigrationProcess();
        }
        #endregion
        #endregion
    }
}
