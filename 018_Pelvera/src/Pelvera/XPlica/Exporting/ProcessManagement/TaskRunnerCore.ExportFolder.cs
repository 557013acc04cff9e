/*
 * Exports one SharePoint folder to a destination list and hands its contents and subfolders to the
 * export steps that follow. ExportFolder first runs PrepareListExport and PrepareFolderExport,
 * then creates the destination folder. For library folders it also records source-to-destination
 * item and workflow mappings. It then applies item permissions and exports the folder's contents:
 * files for libraries, and list items plus documents linked from the list's root page otherwise.
 * After that it persists system data and passes subfolders to EnumerateFolders. The steps share
 * many instance fields with the rest of TaskRunnerCore, notably the _action* fields that
 * TrackImportProcess reports and _exportQuery. EnumerateFiles turns item metadata rules into a
 * query, then queues a FileExportHandler request on the source request manager instead of copying
 * files itself.
 */
using Pelvera.DMS;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Model;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Web.Services;
using System.Web.Services.Protocols;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.ListManagement;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.Windows.Application.Logging.Model;
using Pelvera.XPlica.Exporting.Properties;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.UrlCacheManager;
using Pelvera.XPlica.Exporting.Utils;
using Microsoft.SharePoint.Client.Taxonomy;
using Pelvera.XPlica.Exporting.Schema10;
using System.Text.RegularExpressions;
using System.Linq;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    /// <summary>
    /// Handles migration of SharePoint content between site collections
    /// </summary>
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Methods

        /// <summary>
        /// Exports the specified folder from SharePoint
        /// </summary>
        /// <param name="sourceFolder">folder object of source list</param>
        /// <param name="siteRelativeSourcePath">source folder site relative path</param>
        /// <param name="destinationFolder">folder object of destination list</param>
        /// <param name="doesRequireFolderCreation">requires folder creation</param>
        /// <param name="isListRootFolder">is the list's root folder</param>
        /// <returns>exported status as boolean value</returns>
        private bool ExportFolder(SPFolder sourceFolder, string siteRelativeSourcePath, SPFolder destinationFolder, bool doesRequireFolderCreation, bool isListRootFolder, double innerProcessIndex, bool doesListCreatedbyXPlica)
        {
            // Stays true unless CreateFolder reports failure; a false value makes the method
            // return false before any contents are exported.
            bool response = true;
            bool isFolderAlreadyExists = false;
            SPFolder destinationSPFolder = null;

            // Read further down when deciding whether to skip a library folder's files; it is
            // reset here so a value left by an earlier folder does not carry over into this one.
            _isWorkflowExists = false;

            // Pagination is turned on only when the ROM web service cannot be reached and the task
            // is set to use the CSOM API.
            destinationFolder.RequestManager.EnablePagination(!IsRomWSAccessible && _taskSettings.ItemOptions.UseCsomApi);

            // These _action* fields describe the current operation for TrackImportProcess and the
            // runner UI, so they must be set before any tracking call below.
            _actionSource = sourceFolder.Url;
            _actionSourceBaseURL = sourceFolder.RootFolder.Url;
            _actionSourceItemName = sourceFolder.Name;
            _actionSorceItemID = sourceFolder.ItemID.ToString();

            // Cleared because no destination is known until the folder has been created.
            _actionDestination = "";
            _actionDestinationItemName = "";

            // Cleared so that a query built for a previous folder is not applied to this one.
            _exportQuery = string.Empty;

            try
            {
                // Both preparations must succeed, and PrepareFolderExport is skipped entirely when
                // PrepareListExport returns false; otherwise one of the filter or rule-error
                // branches at the end runs.
                if (PrepareListExport(sourceFolder.ListObject) && PrepareFolderExport(sourceFolder, sourceFolder.Url, isListRootFolder, 1))
                {
                    // Progress is reset to 0 of 1 for this folder; the finally block later sets it
                    // to 1 of 1.
                    ProcessIndex = 0;
                    ProcessIndexMax = 1;
                    UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                    _totalFolders++;
                    // The source folder's request manager is pointed at its list and web before
                    // any folder or item request is issued.
                    sourceFolder.AssignRequestManagerList();
                    sourceFolder.AssignRequestManagerWeb();

                    //permission migration only when Item Unique permissions checkbox is checked and Option selected as Migrate
                    if (_taskSettings.PermissionSettings.option !=
                        Exporting.Model.SPPermissionSettings.PermissionOption.DoNotMigrate)
                    {
                        //Item unique permissions migration sholud happen only when Migrate option is selected for Item unique permissions
                        if ((isWebLevelMigration
                            && (_taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.Both
                            || _taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.Site))
                            || (_taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.List
                            || _taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.Both))
                        {
                            //we need to apply item unique permissions to only list root folder
                            if (_x64updaterSource != null && _sourceList.ParentWeb.WebApplication.VersionFamily == SPVersionFamily.SharePoint2007)
                            {
                                // The list's unique-role flag is copied to the item only for the
                                // list root folder, recognised by its URL matching the list URL;
                                // subfolders keep whatever _itemHasUniquerole already holds.
                                if (sourceFolder.Url.Equals(_sourceList.Url, StringComparison.CurrentCultureIgnoreCase))
                                {
                                    _itemHasUniquerole = _listHasUniqueRole;
                                }
                            }
                            else if (_sourceList.ParentWeb.WebApplication.VersionFamily >= SPVersionFamily.SharePointOnline)
                            {
                                // Same rule as the SharePoint 2007 branch above, applied to
                                // SharePoint Online and later source versions.
                                if (sourceFolder.Url.Equals(_sourceList.Url, StringComparison.CurrentCultureIgnoreCase))
                                {
                                    _itemHasUniquerole = _listHasUniqueRole;
                                }
                            }
                        }
                    }


                    // BaseType 1 is handled as a document library, as the comment before the file
                    // export shows; every other base type takes this list branch.
                    if (_sourceList.BaseType != 1)
                    {
                        //create folder only when parent path (relative path) is found
                        if (sourceFolder.ParentPath != null)
                        {
                            // For a list folder with a parent path, ExportFolderItem creates the
                            // destination folder; its result does not change response, so this
                            // path never returns false for a failed creation.
                            ExportFolderItem(sourceFolder, sourceFolder.ParentPath,
                                destinationFolder, doesRequireFolderCreation, 1, out destinationSPFolder);
                        }
                        else
                        {
                            // A folder without a parent path, such as the list root, goes through
                            // CreateFolder, which also reports whether the destination already
                            // existed.
                            response = CreateFolder(sourceFolder, destinationFolder, doesRequireFolderCreation, doesListCreatedbyXPlica, out destinationSPFolder, out isFolderAlreadyExists);
                        }
                    }
                    else
                    {
                        // Library folders always go through CreateFolder; the mapping steps below
                        // run only if it succeeds and both source and destination have a parent
                        // path.
                        response = CreateFolder(sourceFolder, destinationFolder, doesRequireFolderCreation, doesListCreatedbyXPlica, out destinationSPFolder, out isFolderAlreadyExists);

                        if (response && sourceFolder.ParentPath != null && destinationSPFolder.ParentPath != null)
                        {
                            //we need to add source item ID to destination item ID mapping, inorder to migrate alerts
                            if (_taskSettings.SharePointContentOptions.AlertOption == Exporting.Model.SPContentOptions.AlertOptions.Migrate
                                && _itemIdTable != null
                                && !_itemIdTable.ContainsKey(sourceFolder.ParentPath.ItemID))
                            {
                                // ContainsKey is checked first, so a source item ID that is
                                // already mapped keeps its first destination ID and no duplicate
                                // key is added.
                                _itemIdTable.Add(sourceFolder.ParentPath.ItemID, destinationSPFolder.ParentPath.ItemID);
                            }

                            //we need to add workflow instance's workflow ID -> item ID mapping, inorder to migrate workflow instances
                            if (_taskSettings.SharePointContentOptions.WorkflowOption == Exporting.Model.SPContentOptions.WorkflowSettings.Migrate
                                && _taskSettings.SharePointContentOptions.WorkflowType != Exporting.Model.SPContentOptions.WorkflowTypes.None
                                && _workflowInstances != null
                                && !_workflowInstances.ContainsKey(destinationSPFolder.ParentPath.AssociatedItem)
                                && sourceFolder.ParentPath.AssociatedItem.WorkflowInstances.Count > 0)
                            {
                                // Source workflow instances are copied into a new list keyed by
                                // the destination item, but only when the source item has at least
                                // one instance and the destination item is not yet in the table.
                                List<SPWorkflowInstanceManager> _instances = new List<SPWorkflowInstanceManager>();
                                foreach (SPWorkflowInstanceManager instance in sourceFolder.ParentPath.AssociatedItem.WorkflowInstances)
                                {
                                    _instances.Add(instance);
                                }
                                _workflowInstances.Add(destinationSPFolder.ParentPath.AssociatedItem, _instances);
                            }

                            // and, we need workflow instance and  workflow association table for 2013 to 2013 site level migration only
                            if (_isSiteLevelMigration
                                && _taskSettings.SharePointContentOptions.WorkflowOption == Exporting.Model.SPContentOptions.WorkflowSettings.Migrate
                                && _taskSettings.SharePointContentOptions.WorkflowType != Exporting.Model.SPContentOptions.WorkflowTypes.None
                                && sourceFolder.ListObject.ParentWeb.WebApplication.VersionFamily == SPVersionFamily.SharePoint2013
                                && destinationSPFolder.ListObject.ParentWeb.WebApplication.VersionFamily == SPVersionFamily.SharePoint2013
                                && _workflowInstances2013 != null
                                && !_workflowInstances2013.ContainsKey(destinationSPFolder.ParentPath.AssociatedItem))
                            {
                                // This table is filled only for site-level migrations where both
                                // source and destination run SharePoint 2013, and an empty result
                                // is not stored.
                                List<string> _workflows = GetWorkflowInstances2013(sourceFolder.ParentPath.AssociatedItem);
                                if (_workflows.Count > 0)
                                {
                                    _workflowInstances2013.Add(destinationSPFolder.ParentPath.AssociatedItem, _workflows);
                                }
                            }
                        }
                    }

                    // This second permission pass runs after creation because it needs
                    // destinationSPFolder; it is skipped if creation failed.
                    if (response && _taskSettings.PermissionSettings.option !=
                        Exporting.Model.SPPermissionSettings.PermissionOption.DoNotMigrate)
                    {
                        //Item unique permissions migration sholud happen only when Migrate option is selected for Item unique permissions
                        if ((isWebLevelMigration
                            && (_taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.Both
                            || _taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.Site))
                            || (_taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.List
                            || _taskSettings.PermissionSettings.optionType == SPPermissionSettings.PermissionOptionType.Both))
                        {
                            // Inheritance is broken only on folders below the list root and only
                            // for sources newer than SharePoint 2010; the source folder's
                            // HasUniqueRoleAssignments value is passed along.
                            if (!destinationSPFolder.Url.Equals(destinationSPFolder.ListObject.Url, StringComparison.CurrentCultureIgnoreCase)
                                && _sourceList.ParentWeb.WebApplication.VersionFamily > SPVersionFamily.SharePoint2010)
                            {
                                BreakRoleInheritance(sourceFolder, false, destinationSPFolder.RelativeUrl, destinationSPFolder.Url, sourceFolder.Url,
                                    sourceFolder.HasUniqueRoleAssignments);
                            }
                        }
                    }

                    //exports failed
                    if (!response || _taskSettings.FolderOptions.DoNotImportAnyContent)
                    {
                        // Returning here skips every content and subfolder step, but the finally
                        // block still marks progress complete.
                        return false;
                    }

                    //Clear the collection before use
                    _defaultMetadataCollection = new Dictionary<string, string>();
                    // Defaults for the destination folder's path replace the fresh dictionary from
                    // the line above, and the field holds them while this folder's contents are
                    // exported below.
                    _defaultMetadataCollection = _destinationList.GetDefaultColumnValues(destinationSPFolder.RelativeUrl, destinationSPFolder);

                    //export the files only if source folder is SharePoint document library else export list items
                    if (_sourceList.BaseType == 1)
                    {
                        //Skip migrating the contents of the list if it contains valid workflow and custom workflow skip option is selected
                        if (isListRootFolder || !_isWorkflowExists || _taskSettings.SharePointContentOptions.ExistingWorkflows != SPContentOptions.WorkflowsConflict.Skip)
                        {
                            // The version bump is applied only to lists not created by XPlica, and
                            // only when a web was created and the template ID is 117 or 119.
                            if (!doesListCreatedbyXPlica)
                            {
                                //Increment the major version +1 
                                if (_isWebCreated && (_destinationList.TemplateID == 117 || _destinationList.TemplateID == 119))
                                {
                                    _destinationList.MajorVersion_Plus_1();
                                }
                            }

                            // Files are not copied here; EnumerateFiles queues a request for them.
                            EnumerateFiles(sourceFolder, siteRelativeSourcePath, destinationSPFolder, innerProcessIndex, doesListCreatedbyXPlica);
                        }
                        else
                        {
                            // Reached only for a non-root folder when a workflow was detected and
                            // the conflict option is Skip; result 2 records the folder as skipped,
                            // not failed.
                            _skipCustomListWorkflows.Add(destinationSPFolder.Name);
                            _actionResult = 2;
                            _actionStatus = "Folder " + destinationSPFolder.Name + " Skipped due to Custom Workflow";
                            TrackImportProcess();
                        }
                    }
                    else
                    {
                        // Cleared below when the task must keep list item IDs but no system
                        // metadata updater can do so; the folder's list items are then not
                        // exported.
                        bool canMigrateListItems = true;

                        // All four conditions must hold: a non-root folder, RetainListItemID set,
                        // a destination major version above 15, and a source at SharePoint Online
                        // or later.
                        if (sourceFolder.ParentPath != null &&
                            _taskSettings.ListOption.RetainListItemID &&
                                _destinationList.ParentWeb.WebApplication.GetMajorVersion() > 15 &&
                                    _sourceList.ParentWeb.WebApplication.VersionFamily >= SPVersionFamily.SharePointOnline)
                        {
                            if (_x64updater == null || _x64updater.CanUpdateSystemMetadata == false)
                            {
                                //show notification to turn on System Properties Updater Web Service
                                if (_sourceList.TemplateID == 100)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(message: XPlicaMsg.warningTitle,
                                                     criticality: CriticalityEnum.Error,
                                                     parameters: "Migration of list items to SharePoint version 16 (2013), cannot use the automatic active updates. Copy and paste the code from 'PropertiesUpdater.asmx.cs' provided under 'Extras' folder in the XPlica application folder to a separate C# class file in your Visual Studio project. Change the namespace and the web method name if required.");
                                    // Only template 100 is blocked here; lists with other template
                                    // IDs still export their items without a usable updater.
                                    canMigrateListItems = false;
                                }
                            }
                        }

                        if (canMigrateListItems)
                        {
                            try
                            {
                                // Root-page linked documents are handled only when
                                // MigrateRootDocuments is set; any failure in this block is caught
                                // below, so list item export still goes ahead.
                                if (_taskSettings.ListOption.MigrateRootDocuments)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(message: "Migrate Link Doc Error Log", criticality: CriticalityEnum.Error, parameters: "*********************************************************");
                                    // Limited to the list's root folder (no parent path) of a
                                    // non-library list, and only when a source web object exists.
                                    if (_sourceWeb != null && _sourceList.BaseType != 1 && sourceFolder.ParentPath == null) //Avoid when it is document library
                                    {

                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(message: "Migrate Link Doc Error Log", criticality: CriticalityEnum.Error, parameters: "Checking Root Pages exists or not");
                                        // The web URL prefix is removed to get a web-relative list
                                        // URL; for example, a folder URL equal to the web URL plus
                                        // "/Lists/Tasks" becomes "Lists/Tasks".
                                        string url = sourceFolder.Url.Substring(_sourceWeb.Url.Length).TrimStart('/');

                                        var _pageHtml = _sourceWeb.GetList(url).GetPageHtml();


                                        ParseHTML _obj = new ParseHTML();

                                        // ParseHTML pulls file names out of the page markup, and
                                        // each returned name is fetched and migrated in turn
                                        // below.
                                        List<string> _fileNames = _obj.doParsing(_pageHtml);
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(message: "Migrate Link Doc Error Log", criticality: CriticalityEnum.Error, parameters: new object[] { "Pages with webparts on the Page - ", url, _pageHtml });



                                        foreach (string fileName in _fileNames)
                                        {
                                            // A new handler is created for each file, and the
                                            // using block disposes the content stream after each
                                            // one.
                                            UrlCacheManager.CachedUrlRequestHandler _cachedUrlRequestHandler = new UrlCacheManager.CachedUrlRequestHandler();
                                            try
                                            {
                                                // The file URL is the trimmed web URL with trailing
                                                // slashes removed, joined to the file name with one
                                                // "/".
                                                using (Stream _uStream = _cachedUrlRequestHandler.GetFileContentFromWeb(_sourceWeb.Url.Trim().TrimEnd('/') + "/" + fileName, fileName, _sourceWeb))
                                                {
                                                    // Each linked file is written into the destination
                                                    // list, and the action is logged at Error
                                                    // criticality so it appears in the error log.
                                                    _destinationList.MigrateLinkFiles(_sourceList, fileName, _uStream);
                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(message: "Migrate Link Doc Error Log", criticality: CriticalityEnum.Error, parameters: new object[] { "Added in the list", fileName, _sourceList.Url });

                                                    //WP Rewrite
                                                    if (fileName.EndsWith(".aspx", StringComparison.InvariantCultureIgnoreCase) && !string.Equals(fileName, "Default.aspx", StringComparison.InvariantCultureIgnoreCase))
                                                    {
                                                        // Pages other than Default.aspx are registered in
                                                        // _rootPageWebparts, matched case-insensitively on
                                                        // source page URL and target list URL, so each page
                                                        // and target list pair is held by a single manager
                                                        // entry.
                                                        IEnumerable<WebPartManager> _arr = _rootPageWebparts.Cast<WebPartManager>().Where(mgr => string.Equals(mgr.SourceURl, _sourceList.ParentWeb.Url.Trim().TrimEnd('/') + "/" + fileName, StringComparison.InvariantCultureIgnoreCase) && string.Equals(mgr.TargetList.Url, _destinationList.Url, StringComparison.InvariantCultureIgnoreCase));

                                                        FileWebParts _boj = new FileWebParts();
                                                        _boj.SourceFileName = fileName;
                                                        _boj.TargetFileName = fileName;

                                                        // With no matching manager, a new one is created for
                                                        // this page and target list; otherwise the file
                                                        // details are added to the first match.
                                                        if (_arr.Count() == 0)
                                                        {
                                                            WebPartManager _objRoot = new WebPartManager();
                                                            _objRoot.SourceURl = _sourceList.ParentWeb.Url.Trim().TrimEnd('/') + "/" + fileName;
                                                            _objRoot.TargetList = _destinationList;
                                                            _objRoot.FileWebPartDetails.Add(_boj);
                                                            _rootPageWebparts.Add(_objRoot);
                                                        }
                                                        else if (_arr.Count() > 0)
                                                        {
                                                            _arr.FirstOrDefault().FileWebPartDetails.Add(_boj);
                                                        }
                                                    }

                                                    // Result 1 marks success; the _action* fields are
                                                    // rewritten per file so TrackImportProcess reports
                                                    // this file, not the folder.
                                                    _actionStatus = "Migrated Successfully";
                                                    _actionRemarks = "";
                                                    _actionSourceItemName = fileName;
                                                    _actionDestinationItemName = fileName;
                                                    _actionResult = 1;
                                                    _actionSource = _sourceList.ParentWeb.Url.Trim().TrimEnd('/') + "/" + fileName;
                                                    _actionDestination = _destinationList.ParentWeb.Url.Trim().TrimEnd('/') + "/" + fileName;
                                                    TrackImportProcess();
                                                }
                                            }
                                            catch (Exception _elllem)
                                            {
                                                // A failing file is logged as a warning and tracked
                                                // with result -1, and the loop continues with the
                                                // next file name.
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog("Page Migrator Error Log", criticality: CriticalityEnum.Warning, parameters: new object[3] { "Could not Migrate Page", fileName, _elllem.Message });
                                                _actionStatus = "Performance Optimized";
                                                _actionRemarks = _elllem.Message;
                                                _actionSourceItemName = fileName;
                                                _actionDestinationItemName = fileName;
                                                _actionResult = -1;
                                                _actionSource = _sourceList.ParentWeb.Url.Trim().TrimEnd('/') + "/" + fileName;
                                                _actionDestination = _destinationList.ParentWeb.Url.Trim().TrimEnd('/') + "/" + fileName;
                                                TrackImportProcess();
                                            }
                                        }
                                    }
                                }
                            }
                            catch (Exception _ell)
                            {
                                // Errors from reading or parsing the root page end root-document
                                // handling, but list item export below still runs.
                                ErrorLog.ActiveErrorLogWriter.WriteToLog("Page Migrator Error Log", criticality: CriticalityEnum.Warning, parameters: new object[2] { "Could not Migrate Page", _ell.Message });

                            }

                            //Increment the major version +1
                            if (!doesListCreatedbyXPlica)
                            {
                                // Lists named "SitePages" and lists with template ID 544 or 108
                                // are excluded from the version bump.
                                if (_isWebCreated && _destinationList.Name != "SitePages" && _destinationList.TemplateID != 544 && _destinationList.TemplateID != 108)
                                {
                                    _destinationList.MajorVersion_Plus_1();
                                }
                            }

                            // As with files, list items are passed to EnumerateListItems with the
                            // created destination folder.
                            EnumerateListItems(sourceFolder, siteRelativeSourcePath, destinationSPFolder, innerProcessIndex, doesListCreatedbyXPlica);
                        }
                    }

                    //persist all system data to destination
                    if (sourceFolder.ListObject.TemplateID != 108)
                    {
                        // Template 108 is excluded here because its system data is persisted at
                        // the end, after its subfolders are handled.
                        PersistSystemData(destinationSPFolder);
                    }

                    // Returning false here keeps contents already exported but skips subfolders,
                    // document set version capture and the template 108 date handling.
                    if (_taskSettings.FolderOptions.ImportTopLevelOnly)
                    {
                        return false;
                    }

                    bool canMigrateSubFolders = true;

                    // Same updater check as for list items but without the parent-path condition,
                    // so it also blocks subfolders of the list root folder.
                    if (_taskSettings.ListOption.RetainListItemID
                        && _destinationList.ParentWeb.WebApplication.GetMajorVersion() > 15
                        && _sourceList.ParentWeb.WebApplication.VersionFamily >= SPVersionFamily.SharePointOnline)
                    {
                        if (_x64updater == null || _x64updater.CanUpdateSystemMetadata == false)
                        {
                            //show notification to turn on System Properties Updater Web Service
                            if (_sourceList.TemplateID == 100)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(message: XPlicaMsg.errTitle,
                                                                criticality: CriticalityEnum.Error,
                                                                parameters: XPlicaMsg.ConsumePropertiesWebServiceMsg + "PropertiesUpdater." + XPlicaMsg.ShowRestrictDocSetExportedMsg2);
                                canMigrateSubFolders = false;
                            }
                        }
                    }

                    // Subfolders are handed to EnumerateFolders only after this folder's own
                    // contents have been queued or exported.
                    if (canMigrateSubFolders)
                    {
                        EnumerateFolders(sourceFolder, siteRelativeSourcePath, destinationSPFolder, innerProcessIndex, doesListCreatedbyXPlica);
                    }

                    //Capture Document Set version History
                    if (sourceFolder.ContentTypeOb != null && sourceFolder.ContentTypeOb.IsDocumentSet == true)
                    {
                        // Document set versions are captured only when an updater exists and the
                        // destination list has major or minor versioning enabled.
                        if (_x64updater != null && (destinationSPFolder.ListObject.EnableVersioning || destinationSPFolder.ListObject.EnableMinorVersions))
                        {
                            bool _majorVersion = true;
                            string _captureLogDetailsUpdate = string.Empty;

                            if (destinationSPFolder.ListObject.EnableMinorVersions)
                            {
                                // With minor versions enabled, the capture counts as a major
                                // version only when _contentApprovalStatus is Approved; otherwise
                                // a minor version is captured.
                                _majorVersion = _contentApprovalStatus == XPlicaListManagement12.SPContentApprovalStatusType.Approved;
                            }

                            _x64updater.CaptureDocumentSetVersion(destinationSPFolder.ListObject, destinationSPFolder.ListObject.ID, destinationSPFolder.RelativeUrl, _majorVersion, "", ref _captureLogDetailsUpdate);
                            // Records the destination relative URL of the last document set whose
                            // version was captured.
                            _lastCapturedFolder = destinationSPFolder.RelativeUrl;
                        }
                    }

                    // For template 108, dates are set and the parent's system data is
                    // force-persisted only after subfolders are done, so these values are applied
                    // after that work.
                    if (sourceFolder.ListObject.TemplateID == 108)
                    {
                        SetSystemDates(destinationSPFolder, sourceFolder);
                        SetSystemLastUpdatedDate();
                        PersistSystemData(destinationSPFolder.ParentPath, force: true);     
                    }
                }
                else if(!string.IsNullOrEmpty(_prepareInternalRuleError))
                {
                    // A rule error from preparation is reported as skipped (result 2) with the
                    // error as remarks.
                    _actionResult = 2;
                    _actionStatus = "No items found based on rule";
                    _actionRemarks = _prepareInternalRuleError;
                    TrackImportProcess();
                }
                else if (string.IsNullOrEmpty(_actionStatus) && !isListRootFolder)
                {
                    // With no rule error and no status already set, a non-root folder that failed
                    // preparation is reported as filtered; the list root folder is never reported
                    // this way.
                    _actionResult = 2;
                    _actionStatus = "Folder Filtered";
                    TrackImportProcess();
                }
            }
            catch (Exception _outerEx)
            {
                // Any exception is logged with the source web URL and both folder URLs and is not
                // rethrown, so the method still returns true.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaMsg.errTitle, criticality: CriticalityEnum.Error, parameters: new object[4] { _outerEx.Message, _sourceList.ParentWeb.Url, sourceFolder.Url, destinationFolder.Url });
            }
            finally
            {
                //Update progress (Incase on the fly filtering, No property listitems were returned, no child item objects were returned)
                ProcessIndex = 0;
                // Progress is forced to 1 of 1 on every exit, including early returns, filtered
                // folders and caught exceptions, so the UI always shows this folder as finished.
                ProcessIndexMax = 1;
                ProcessIndex = 1;
                UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
            }

            // Reached by every path except the explicit false returns, including the filter,
            // rule-error and exception paths.
            return true;
        }

        /// <summary>
        /// Chooses all four file and folder content-approval metadata options together: FromSource
        /// when the source list has content approval enabled, otherwise DoNotImport. If the check
        /// throws, the error is logged and the options keep their earlier values.
        /// </summary>
        private void ResetContentApprovalSettings()
        {
            try
            {
                if (_sourceList.IsContentApprovalEnabled())
                {
                    _columnMappingSettings.MetadataSettings.FileContentApprovalStatus = ContentApprovalStatusOptions.FromSource;
                    _columnMappingSettings.MetadataSettings.FileApproverCommentsOption = ApproverCommentOptions.FromSource;
                    _columnMappingSettings.MetadataSettings.FolderContentApprovalStatus = ContentApprovalStatusOptions.FromSource;
                    _columnMappingSettings.MetadataSettings.FolderApproverCommentsOption = ApproverCommentOptions.FromSource;
                }
                else
                {
                    _columnMappingSettings.MetadataSettings.FileContentApprovalStatus = ContentApprovalStatusOptions.DoNotImport;
                    _columnMappingSettings.MetadataSettings.FileApproverCommentsOption = ApproverCommentOptions.DoNotImport;
                    _columnMappingSettings.MetadataSettings.FolderContentApprovalStatus = ContentApprovalStatusOptions.DoNotImport;
                    _columnMappingSettings.MetadataSettings.FolderApproverCommentsOption = ApproverCommentOptions.DoNotImport;
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog("Content Approval", criticality: Pelvera.Windows.Application.Logging.Model.CriticalityEnum.Error,
                                 parameters: ex.Message);
            }
        }

        /// <summary>
        ///  Exports the files from a source location
        /// </summary>
        /// <param name="sourceFolder">folder object of source list</param>
        /// <param name="siteRelativeSourcePath">source folder site relative path</param>
        /// <param name="destinationFolder">folder object of destination list</param>
        /// <param name="innerProcessIndex">The maximum index</param>
        internal void EnumerateFiles(SPFolder sourceFolder, string siteRelativeSourcePath, SPFolder destinationFolder, double innerProcessIndex, bool doesListCreatedByXPlica)
        {
            // Nothing is queued when only the folder structure is being imported or when
            // CanProceed is false.
            if (!_taskSettings.FolderOptions.ImportFolderStructureOnly && CanProceed)
            {
                GenericRequestHandler<FileExportHandler> _getSourceFilesHandler = null;

                _actionName = "Exporting Documents...";
                _actionSource = sourceFolder.Url;
                _actionSourceBaseURL = sourceFolder.ListObject.Url;
                _actionDestination = destinationFolder.Url;
                _actionDestinationBaseURL = destinationFolder.ListObject.Url;
                _actionSorceItemID = sourceFolder.ItemID.ToString();
                UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

                // With exactly one metadata rule, MigrateIfRuleSatisfied is forced on; this
                // changes the task settings themselves, so the change stays in effect for later
                // folders.
                if (_taskSettings.ItemMetadataRules.Count == 1)
                {
                    _taskSettings.ItemRuleSettings.MigrateIfRuleSatisfied = true;
                }

                // A query is built only when migration conditions are enabled, at least one rule
                // exists, and MigrateIfRuleSatisfied is set.
                if (_taskSettings.ItemRuleSettings.ApplyMigrationCondition
                    && _taskSettings.ItemMetadataRules.Count > 0
                    && _taskSettings.ItemRuleSettings.MigrateIfRuleSatisfied)
                {
                    List<MigrationRules> _migrationRulesCollection = PrepareMigrationRules(_taskSettings.ItemMetadataRules);

                    CreateCAMLQuery(_migrationRulesCollection, _sourceList.DataView, false, false);

                    // When the rules need a data table check, the query is emptied, which also
                    // leaves _CAMLItemConditionSatisfied false below.
                    if (isDataTableConditionCheckNeeded)
                    {
                        _exportQuery = string.Empty;
                    }

                    // The flag is true only when a non-empty query remains; for example, an empty
                    // _exportQuery gives false.
                    _CAMLItemConditionSatisfied = string.IsNullOrEmpty(_exportQuery) ? false : true;

                    // Reset the query if we have any SharePoint 2010 <= content to export
                    if (_sourceList.ParentWeb.WebApplication.VersionFamily == SPVersionFamily.SharePoint2010
                        && _sourceList.TemplateID != 101)
                    {
                        _exportQuery = string.Empty;
                        _CAMLItemConditionSatisfied = false;
                    }
                }

                try
                {
                    // The handler receives this runner and the folder arguments, and the request
                    // is queued on the source request manager as a Folder request.
                    _getSourceFilesHandler = new GenericRequestHandler<FileExportHandler>(this, sourceFolder, siteRelativeSourcePath, destinationFolder, innerProcessIndex, doesListCreatedByXPlica);
                    RequestType _requestType = RequestType.Folder;
                    _sourceRequestManager.EnqueueRequest(_requestType, _getSourceFilesHandler, false, "");
                }
                catch (SoapException _sEx)
                {
                    // For a SOAP fault, the fault detail text is logged when present, otherwise
                    // the exception message, together with the web and folder URLs.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaMsg.errTitle, criticality: CriticalityEnum.Error,
                    parameters: new object[] { _sEx.Detail != null ? _sEx.Detail.InnerText : _sEx.Message,
                    _sourceList.ParentWeb.Url, sourceFolder.Url, destinationFolder.Url });
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaMsg.errTitle, criticality: CriticalityEnum.Error,
                    parameters: new object[] { ex.Message,
                    _sourceList.ParentWeb.Url, sourceFolder.Url, destinationFolder.Url });
                }
                finally
                {
                    // The query and flag are cleared whether or not queueing succeeded, so the
                    // next folder starts with no query.
                    _getSourceFilesHandler = null;
                    _exportQuery = string.Empty;
                    _CAMLItemConditionSatisfied = false;
                }
            }
        }
        #endregion
    }
}
