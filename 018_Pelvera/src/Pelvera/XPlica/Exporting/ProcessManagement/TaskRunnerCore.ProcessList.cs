/*
 * Migrates one source list into a destination web as one step of a task run. It resets the
 * per-list state held in this partial class's fields, can delete and re-resolve the destination
 * list, and records an Ignored or error row when the destination already existed. It then builds
 * the list cache, exports items, and migrates alerts and site- and list-level workflows according
 * to the source and destination version families. Each outcome is reported by filling the shared
 * _action* fields and then calling TrackImportProcess, so the field writes must come before the
 * call that records them. After the main branch, required-field flags and related-item lookups
 * gathered in shared collections are written to the destination list, and every exit passes
 * through EndExportProcess in the finally block.
 */
namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.Linq;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Text;
    using System.Xml;
    using System.Xml.XPath;
    using System.Web;
    using System.Web.Services.Protocols;
    using System.Windows.Forms;

    using Pelvera.Common.Exceptions;
    using Pelvera.SharePoint.Remoting.ListManagement;
    using Pelvera.SharePoint.Remoting.RequestManagement;
    using Pelvera.DMS;
    using Pelvera.Windows.Application.Logging;
    using SPRemoteObjects = Pelvera.SharePoint.Remoting;
    using Pelvera.Import;
    using Pelvera.Import.Exceptions;
    using Pelvera.Import.ReportCreationManagement;
    using Pelvera.XPlica.Core.Writer;
    using Pelvera.XPlica.Exporting.Model;
    using Pelvera.XPlica.Exporting.SOM;
    using Web = Pelvera.SharePoint.Remoting.SPWeb;
    using List = RemoteSiteModel.SiteList;
    using ListItem = Pelvera.SharePoint.Remoting.SPListItem;
    using WorkflowInstance = Pelvera.XPlica.Exporting.ProcessManagement.ItemWorkflow;
    using Workflow = Pelvera.XPlica.Exporting.ProcessManagement.ItemWorkflow;
    using Field = Pelvera.SharePoint.Remoting.SPField;

    /// <summary>
    /// 
    /// This Core class to run the tasks
    /// 
    /// </summary>

    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        /// <summary>
        /// 
        /// Returns bool to move list to source to  destinations
        /// 
        /// </summary> 
        /// 
        /// <param name="sourceList">
        /// Source list to be migrated
        /// </param>
        /// <param name="destinationWeb">
        /// Destination target web
        /// </param>
        /// <returns></returns>

        public bool ProcessList(List sourceList, Web destinationWeb, Web sourceWeb, bool isWebCreatedByXPlica, bool isWebMigration, bool isWorkFlowHistory = false)
        {
            // The try spans the whole method. Any exception that no inner handler catches is
            // logged together with the destination list title and then swallowed, so execution
            // falls through to return true. The finally block runs EndExportProcess on every exit,
            // including the early returns inside the try, such as the duplicate lookup-list skip
            // just below.
            try
            {
                //To skip duplicate Lookup lists in the source web
                if (sourceList != null && _processedLookuplists != null && _processedLookuplists.Contains(sourceList.GetTitle()))
                    return true;

                // The same runner instance processes list after list, so every call first resets
                // the per-list flags and status fields. Without this, values left over from the
                // previous list would leak into this list's status rows. Export starts as allowed
                // and deletion as not allowed; only the redo check below can turn deletion on in
                // this method.
                _isElligleForListExport = true;
                _isElligleForListDelete = false;
                _sourceList = sourceList;

                // The _action* fields form the status row that TrackImportProcess writes. A result
                // of 0 and empty remarks are the neutral starting values. When the source list is
                // null, the source location and name become empty strings, but the destination is
                // still read from destinationWeb, so that parameter must not be null even on this
                // path.
                _actionName = AppResources.StatusListExport;
                _actionResult = 0;
                _actionSource = _sourceList != null ? _sourceList.GetLocation() : "";
                _actionSourceItemName = _sourceList != null ? _sourceList.GetTitle() : "";
                _actionDestination = destinationWeb.GetUrl();
                _actionRemarks = "";
                _actionInfo = "";

                _actionStatus = "";
                _actionStatusIndex = 0;

                // The list-export stage is shown in the runner UI before any remote call is made
                // for this list.
                UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

                // Item migration starts as allowed. The content-type check further down can switch
                // it off, and PrepareExport, item export and the final Skipped branch all test
                // this flag. The created-by flag is reset to false here and is not set to true
                // anywhere in this method, so a true value seen later must come from one of the
                // methods called in between.
                _canProceedItemMigration = true;
                _isListDeleted = false;
                // These collections are rebuilt empty for every list. _itemIdTable is read after
                // item export to translate an alert's source ItemID into the destination ID. The
                // two workflow-instance dictionaries are keyed by list item and are read at the
                // end to restart workflows on the exported items. The two issue handler lists feed
                // the related-item update after the main branch.
                _itemIdTable = new Dictionary<int, int>();
                _workflowInstances = new Dictionary<ListItem, List<WorkflowInstance>>();
                _workflowInstances2013 = new Dictionary<ListItem, List<string>>();
                _isListCreatedByXPlica = false;
                _nonCurrentItemHandler = new List<RelatedIssueHandler>();
                _issueListHandler = new List<RelatedIssueHandler>();

                if (_isRedo && _sourceList != null)  //set _isElligleForListDelete = true if the incremental list not created 
                {
                    // In a redo run, the reimport activity rows for this source location and
                    // source index are fetched. Only the first row is examined. Deletion is
                    // enabled only when that row names this same location as its source and the
                    // List resource value as its destination type. A first row recorded for an
                    // item, or for another location, leaves deletion off.
                    DataRow[] dRows = _taskSettings.GetReimportActivityRow(_sourceList.GetLocation(), _sourceIndex.ToString(), AppResources.GenStringEmpty);
                    if (dRows != null && dRows.Length != 0)
                    {
                        DataRow dRow = dRows[0];

                        if (dRow[AppResources.itemSource].ToString() == _sourceList.GetLocation() && dRow[AppResources.destinationType].ToString() == (AppResources.List))
                            _isElligleForListDelete = true;
                    }
                }

                // In an incremental run the existing destination list is never deleted, whatever
                // the replace settings say, nor when the source list is missing.
                if (!_isIncrement && _sourceList != null)
                {
                    // _destinationList is not reset at the start of the method, so it still holds
                    // the destination resolved before this call. All three delete rules require
                    // that list to exist: a task-level delete from the redo check, a site-level
                    // run with ReplaceAvailableList, or a list-level run with
                    // IsListLevelMigrationReplaceList. None of them applies in an incremental run.
                    if ((_isElligleForListDelete && _destinationList != null)                                     // Task Level Delete
                        || (_isSiteLevelMigration && _taskSettings.SiteOptions.ReplaceAvailableList && _destinationList != null)       // For Site level Delete
                        || (!_isSiteLevelMigration && _taskSettings.IsListLevelMigrationReplaceList && _destinationList != null)       // For List level Delete
                        )
                    {
                        // When the delete succeeds, clearing _destinationList forces the
                        // resolution step below to run. _isListDeleted then selects the
                        // ListCreated status text instead of ListRecreated once export finishes.
                        // When the delete fails, a Skipped row with ListDeleteError is tracked,
                        // but processing continues into the list that is still there.
                        if (destinationWeb.DeleteList(_destinationList.GetLocation(), _destinationList.GetTitle(), destinationWeb.GetUrl()))
                        {
                            _destinationList = null;
                            _isListDeleted = true;
                        }
                        else
                        {
                            _actionResult = -1;
                            _actionStatus = AppResources.Skipped;
                            _actionRemarks = AppResources.ListDeleteError;

                            TrackImportProcess();
                        }
                    }
                }

                // When no destination list is known, either because none was resolved or because
                // it was just deleted, GetAssociateDestinationList supplies one for the source
                // list. If it returns null, control reaches the final else branch, which records
                // the list as not exported and returns false.
                if (_destinationList == null && _sourceList != null)
                {
                    _destinationList = GetAssociateDestinationList(destinationWeb, sourceList, isWebCreatedByXPlica);
                }

                // All export work requires both lists. The else branch near the end of the method
                // handles a missing source or a missing destination and always returns false
                // there.
                if (_sourceList != null && _destinationList != null)
                {
                    // The export flag is set to true at the start and not changed by this method,
                    // so the reimport branch further down runs only if a call in between clears
                    // it.
                    if (_isElligleForListExport)
                    {
                        // Navigation links pointing at the source list location are redirected to
                        // the destination location before any content is copied.
                        UpdateNavigationLink(sourceWeb, destinationWeb, _sourceList.GetLocation(), _destinationList.GetLocation());

                        // This block handles a destination list that already existed rather than
                        // one created for this run. In a web-level migration whose settings do not
                        // ask for list import, the list is left untouched and the method returns
                        // true; the finally block still runs. Otherwise an Ignored row is
                        // prepared, counted in _entryListIgnored, and export continues into the
                        // existing list.
                        if (!IsListCreatedByXPlica)
                        {
                            if (isWebLevelMigration && !_taskSettings.IsImportList)
                            {
                                return true;
                            }
                            _actionSourceBaseURL = _sourceList.GetWeb().GetUrl();
                            _actionSourceItemName = _sourceList.GetTitle();
                            _actionDestinationBaseURL = _destinationList.GetWeb().GetUrl();
                            // The destination item name takes the source title, so the Ignored row
                            // shows the same name on both sides even if the existing destination
                            // list is named differently.
                            _actionDestinationItemName = _sourceList.GetTitle();
                            _actionSorceItemID = _sourceList.GetId().ToString();
                            _actionStatus = AppResources.Ignored;

                            _entryListIgnored++;
                            _actionStatusIndex = 2;

                            // When a document library is copied into a list that is not a document
                            // library, a web created in this run on a family above OW12 has its
                            // list settings adjusted and export continues. Otherwise the list
                            // fails if any version other than the latest is exported, or if
                            // existing files (base type 1) or items (base type 0) are set to
                            // CreateNewVersion. If none of these settings apply, the Ignored row
                            // is tracked with result 0 and no remarks.
                            if (_sourceList.IsDocumentLibrary() && !_destinationList.IsDocumentLibrary())
                            {
                                if (isWebCreatedByXPlica && (_destinationList.GetWeb().GetVersion().GetVersionFamily() > SPVersionFamily.OW12))
                                {
                                    ModifyListSettings(_sourceList, _destinationList);
                                }
                                else if (_taskSettings.FileOptions.VersionType != FileOptions.ExportVersionType.LatestVersion || (_destinationList.GetBaseType() == 1 && _taskSettings.FileOptions.Option == FileOptions.ExistingFileSettingsOptions.CreateNewVersion)
                                    || (_destinationList.GetBaseType() == 0 && _taskSettings.ItemOptions.Option == ItemOptions.ExistingItemSettingsOptions.CreateNewVersion))
                                {
                                    // Status index -2 and result -1 mark this as an error row and
                                    // _entryListErrors is incremented. Returning false stops this
                                    // list before any item is touched; EndExportProcess still runs
                                    // in the finally block.
                                    _actionStatusIndex = -2;
                                    _actionRemarks = AppResources.DoclibNonShadow;
                                    _actionResult = -1;
                                    _actionStatus = AppResources.DoclibNonShadowShort;
                                    _entryListErrors++;

                                    TrackImportProcess();
                                    return false;
                                }
                            }
                            else if (!_sourceList.IsDocumentLibrary() && _destinationList.IsDocumentLibrary())
                            {
                                // The reverse mismatch, a plain list copied into a document
                                // library, does not stop export. It is only noted in the remarks,
                                // with result 2.
                                _actionRemarks = AppResources.DoclibNonShadowAgain;
                                _actionResult = 2;
                            }
                            else
                            {
                                _actionRemarks = "";
                                _actionResult = 2;
                            }

                            // Exactly one Ignored row is tracked for each pre-existing destination
                            // list that passes the checks above; item export then proceeds into
                            // that list.
                            TrackImportProcess();
                        }

                        // The paths are stored on the instance, where other steps of the export
                        // can read them after this method moves on.
                        _sourcePath = _sourceList.GetLocation();
                        _destinationPath = _destinationList.GetLocation();

                        // Both lists resolve users by domain name and share the task's date and
                        // time formats, so a value read from the source is formatted the same way
                        // when it is written to the destination.
                        _sourceList.SetNTNameQueryType(UserIDQueryType.DomainName);
                        _destinationList.SetNTNameQueryType(UserIDQueryType.DomainName);

                        _sourceList.SetDateFormat(_taskSettings.Lookup.DateFormat);
                        _sourceList.SetTimeFormat(_taskSettings.Lookup.TimeFormat);

                        _destinationList.SetDateFormat(_taskSettings.Lookup.DateFormat);
                        _destinationList.SetTimeFormat(_taskSettings.Lookup.TimeFormat);

                        // The CAML settings receive the source web, base type and time zone here,
                        // before PrepareExport and Export later in this method build their item
                        // queries.
                        CAMLSettings.sourceWeb = _sourceList.GetWeb();
                        CAMLSettings.BaseType = _sourceList.GetBaseType();
                        CAMLSettings.SourceListTimeZone = _sourceList.GetSourceTimeZone();

                        // Field properties are adjusted only on a list created in this run and
                        // only when ExportSharePointColumns is non-zero. A failure is logged and
                        // export continues with the fields as they are.
                        if (_isListCreatedByXPlica && _taskSettings.Metadata.ExportSharePointColumns != 0)
                        {
                            try
                            {
                                ModifyFieldProperties();
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.ListModifyFieldPropertyError, ex.Message);
                            }
                        }

                        _actionName = AppResources.StatusContentExport;
                        _actionSourceBaseURL = _sourceList.GetWeb().GetUrl();
                        // The destination base URL here is read from the _destinationWeb field,
                        // not from the destinationWeb parameter used elsewhere in the method.
                        _actionDestinationBaseURL = _destinationWeb.GetUrl();
                        _actionSorceItemID = _sourceList.GetId().ToString();

                        UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);

                        // Site columns are gathered only for sources of family OW12 or later.
                        // Working through the condition, a site column is skipped only when the
                        // source is OW15 or later and on Office 365 while the destination is OW15
                        // or earlier and not on Office 365; in every other combination it is kept.
                        if ((_sourceList.GetWeb().GetVersion().GetVersionFamily()) >= SPVersionFamily.OW12)
                        {
                            try
                            {
                                foreach (Field field in _sourceList.GetFields())
                                {
                                    if (field.IsSiteColumn)
                                    {
                                        if ((_sourceList.GetWeb().GetVersion().GetVersionFamily()) < SPVersionFamily.OW15 || !_sourceList.GetWeb().RequestManager.IsOffice365() ||
                                              _destinationWeb.GetVersion().GetVersionFamily() > SPVersionFamily.OW15 || _destinationWeb.RequestManager.IsOffice365())
                                        {
                                            // Columns are compared by GetId, so a site column
                                            // already collected, for example from another list in
                                            // the same run, is not added a second time. Any
                                            // exception in this loop is logged and does not stop
                                            // the export.
                                            if (_unresolvedSiteColumns.Cast<Field>().Where(f => (f.GetId() == field.GetId())).Count() == 0)
                                            {
                                                _unresolvedSiteColumns.Add(field);
                                            }
                                        }
                                    }
                                }
                            }
                            catch (Exception exp)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.SiteColumnTrackingErrid, exp.Message);
                            }
                        }

                        // The collection is cleared straight after WebDetailsCache runs, so the
                        // columns gathered above are available to that call only and are not
                        // carried over to the next list.
                        this.WebDetailsCache(_taskSettings, _x64updater, false);
                        _unresolvedSiteColumns.Clear();

                        if (_canProceedItemMigration)
                        {
                            _actionName = AppResources.StatusSecurityExport;
                            UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                            // The source updater is created once and reused across lists; the
                            // workflow code further down replaces it with a fresh instance for
                            // OW12 sources. Alerts are read only when the updater can update
                            // system metadata and the alert option is Migrate.
                            if (_x64updaterSource == null)
                            {
                                _x64updaterSource = new SPMetadataRemoteUpdater(sourceWeb.GetUrl(), sourceWeb.GetLogin(), sourceWeb.RequestManager, sourceWeb.GetVersion());
                            }

                            if (_x64updaterSource != null && _x64updaterSource.CanUpdateSystemMetadata && _taskSettings.SharePointContentOptions.AlertOption == SPContentOptions.AlertOptions.Migrate)
                            {
                                AlertDetail[] dResult = _x64updaterSource.GetAlerts();
                                if (dResult != null)
                                {
                                    // GetAlerts takes no list argument, so _alerts holds alerts
                                    // for the whole source; they are narrowed to this list by
                                    // title further down. _alerts is not reset at the start of the
                                    // method, so when GetAlerts returns null the previous value is
                                    // kept.
                                    _alerts = dResult.ToList();
                                }
                                _itemIdTable = new Dictionary<int, int>();
                            }
                        }

                        // A content-type request handler is attached only when file or folder
                        // content types are taken from the source, the source list has content
                        // types, and MigrateContentTypes is on. Lists of template 303, 102 or 600
                        // are excluded. The handler receives this runner and is registered as the
                        // source list's request-complete delegation.
                        if ((_columnMappingSettings.MetadataSettings.FileContentTypeOption == Pelvera.XPlica.ContentTypeOptions.FromSource
                            || _columnMappingSettings.MetadataSettings.FolderContentTypeOption == Pelvera.XPlica.ContentTypeOptions.FromSource)
                            && _sourceList.HasContentTypes() && _taskSettings.ListOption.MigrateContentTypes
                            && _sourceList.GetTemplateType() != 303 && _sourceList.GetTemplateType() != 102
                            && _sourceList.GetTemplateType() != 600)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogData, AppResources.CalledGetExistingContentTypes);

                            ContentTypeRequestHandler _ctHandler = new ContentTypeRequestHandler(this);
                            _sourceList.SetRequestCompleteDelegation(_ctHandler);

                            ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogData, new object[2] { AppResources.CalledGetExistingContentTypesForList, _sourceList.GetLocation() });
                        }
                        else
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogInfo, AppResources.NoContentTypeToMigrate);
                        }

                        // Workflows on the destination are paused before items are written and
                        // resumed after the workflow step. In the OW12 branch the second half of
                        // the outer condition is false, so the first half must hold and
                        // _x64updater is therefore non-null there.
                        if ((_x64updater != null && _x64updater.CanUpdateSystemMetadata || _destinationList.GetWeb().GetVersion().GetVersionFamily() > SPVersionFamily.OW12)
                            && _canProceedItemMigration && _sourceList.GetTemplateType() != 600)
                        {
                            if (_taskSettings.SharePointContentOptions.WorkflowOption == SPContentOptions.WorkflowSettings.Migrate && _canProceedItemMigration)
                            {
                                if (_destinationList.GetWeb().GetVersion().GetVersionFamily() > SPVersionFamily.OW12)
                                {
                                    PauseWorkflows(); //issue# 209145 
                                }
                                else if (_destinationList.GetWeb().GetVersion().GetVersionFamily() == SPVersionFamily.OW12)
                                {
                                    // The OW12 updater pauses workflows by destination list title
                                    // and returns the paused IDs, which are kept in
                                    // _pausedWorkflows so the matching resume call later gets the
                                    // same set. Any error text comes back through id and is
                                    // logged.
                                    string id = string.Empty;
                                    var pausedWorkflows = _x64updater.PauseWorkflows(_destinationList.GetTitle(), out id);
                                    if (pausedWorkflows != null && pausedWorkflows.Count() >= 0)
                                    {
                                        _pausedWorkflows = pausedWorkflows.ToList();
                                    }
                                    if (id != string.Empty)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogData, new object[2] { AppResources.WorkflowPauseErrors, id });
                                    }
                                }
                            }
                        }
                        else if (_x64updater != null && !_x64updater.CanUpdateSystemMetadata && _sourceList.GetWeb().GetVersion().GetVersionFamily() == SPVersionFamily.OW12 && _canProceedItemMigration
                            && (_columnMappingSettings.MetadataSettings.FileContentTypeOption == Pelvera.XPlica.ContentTypeOptions.FromSource
                            || _columnMappingSettings.MetadataSettings.FolderContentTypeOption == Pelvera.XPlica.ContentTypeOptions.FromSource) && _sourceList.HasContentTypes())
                        {
                            _actionResult = -1;
                            _actionSourceBaseURL = _sourceList.GetLocation();
                            _actionDestinationBaseURL = _destinationList.GetLocation();
                            _actionSorceItemID = _sourceList.GetId().ToString();
                            _actionStatus = AppResources.ExportContentTypeErrors;

                            // For an OW12 destination the remarks carry RemarksSharepointSM. The
                            // same text is copied into _remarksBehindReverting, which the Skipped
                            // row at the end reuses as its remarks. Other destination families get
                            // empty remarks.
                            if (_destinationList.GetWeb().GetVersion().GetVersionFamily() == SPVersionFamily.OW12)
                            {
                                if (_x64updater == null || !_x64updater.CanUpdateSystemMetadata)
                                {
                                    _actionRemarks = AppResources.RemarksSharepointSM;
                                    _remarksBehindReverting = AppResources.RemarksSharepointSM;
                                }
                                else
                                {
                                    _actionRemarks = "";
                                    _remarksBehindReverting = "";
                                }
                            }
                            else
                            {
                                _actionRemarks = "";
                                _remarksBehindReverting = "";
                            }
                            _canProceedItemMigration = false;
                            _entryListErrors++;
                            TrackImportProcess();
                        }
                    }
                    else
                    {
                        // This branch is reached only when the export flag is off. In a task
                        // reimport the list is counted as ignored, but its paths are still set for
                        // later steps.
                        if (_isTaskReimport && !_isElligleForListExport)
                        {
                            _entryListIgnored++;
                            _destinationPath = _destinationList.GetLocation();
                            _sourcePath = _sourceList.GetLocation();
                        }
                    }

                    // Custom CAML is appended to queries for every family except OW11. The flag
                    // lives on the shared task settings, so it affects all later queries until the
                    // next list sets it again.
                    if (_sourceList.GetWeb().GetVersion().GetVersionFamily() == SPVersionFamily.OW11)
                    {
                        _taskSettings.appendCustomCamlQuery = false;
                    }
                    else
                    {
                        _taskSettings.appendCustomCamlQuery = true;
                    }


                    // The old list cache is disposed and cleared before PrepareExport runs, so the
                    // IsSourceStructureCreated check below reflects only the cache built for this
                    // list. When item migration is blocked, PrepareExport does not run, _listCache
                    // stays null, and item export is skipped.
                    RemoveStandardQueryForFolderAndItemEnumerationProcess();

                    if (_listCache != null)
                    {
                        _listCache.Dispose();
                        _listCache = null;
                    }

                    if (_canProceedItemMigration)
                    {
                        PrepareExport(true, destinationWeb, false);
                    }

                    //reset webdetailscache
                    if (_webDetailsCache != null)
                    {
                        // The web details cache is reset after preparation so that details cached
                        // for this list do not leak into the next one.
                        _webDetailsCache.ResetCache();
                    }

                    // Items are exported only when a cache was built, its source structure was
                    // created, and item migration is still allowed. Otherwise the else branch near
                    // the end records why the list was not exported.
                    if (_listCache != null && _listCache.IsSourceStructureCreated && _canProceedItemMigration)
                    {
                        if (_isListCreatedByXPlica & _isElligleForListExport)
                        {
                            // A list created in this run gets a completed row with result 1 and
                            // status index 2, and _entryListCompleted is incremented. If the old
                            // destination was deleted earlier, the text reads ListCreated;
                            // otherwise it reads ListRecreated.
                            _actionStatusIndex = 2;

                            if (_isListDeleted)
                                _actionStatus = AppResources.ListCreated;
                            else
                                _actionStatus = AppResources.ListRecreated;

                            _actionSourceItemName = _sourceList.GetTitle();
                            _actionDestinationItemName = _destinationList.GetTitle();
                            _actionResult = 1;
                            _actionSource = _sourceList.GetLocation();
                            _actionDestination = _destinationList.GetLocation();
                            _entryListCompleted++;

                            TrackImportProcess();

                            // When listViewWebparts is 0 and this is not a web migration, one
                            // WebPartManager is kept per pair of source and target web URLs,
                            // compared without regard to case. A second list in the same pair of
                            // webs reuses the existing entry, and any failure is logged.
                            if (_taskSettings.Webparts.listViewWebparts == 0 && !(isWebMigration))
                            {
                                try
                                {
                                    if (_webPartsForListLevel.Cast<WebPartManager>().Where(mgr => (string.Equals(mgr.SourceURl, _sourceList.GetWeb().GetUrl(), StringComparison.InvariantCultureIgnoreCase) && string.Equals(mgr.TargetUrl, _destinationList.GetWeb().GetUrl(), StringComparison.InvariantCultureIgnoreCase))).Count() == 0)
                                    {
                                        WebPartManager webpartmanager = new WebPartManager();
                                        webpartmanager.SourceWeb = _sourceList.GetWeb();
                                        webpartmanager.TargetWeb = _destinationList.GetWeb();
                                        webpartmanager.SourceURl = _sourceList.GetWeb().GetUrl();
                                        webpartmanager.TargetUrl = _destinationList.GetWeb().GetUrl();
                                        _webPartsForListLevel.Add(webpartmanager);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.SP2007WebPartMessage, ex.Message);
                                }
                            }
                        }

                        // A form-page web part manager is queued for every list that reaches
                        // export, whether it was created in this run or already existed. It is
                        // keyed by the two lists, so both URLs are left empty.
                        WebPartManager FormPagewebpartmanager = new WebPartManager();
                        FormPagewebpartmanager.SourceList = _sourceList;
                        FormPagewebpartmanager.TargetList = _destinationList;
                        FormPagewebpartmanager.SourceURl = string.Empty;
                        FormPagewebpartmanager.TargetUrl = string.Empty;
                        _formPageWebparts.Add(FormPagewebpartmanager);

                        ResetContentApprovalSettings();

                        // isModified records whether this method turned content approval on. The
                        // revert after export therefore touches only lists it changed, and a
                        // template 102 list that already had approval on keeps it.
                        bool isModified = false;
                        if (_destinationList.GetTemplateType() == 102 && _destinationList.GetContentApprovalSettings() != true)
                        {
                            _destinationList.SetContentApprovalSettings(true);  //Site Workflow in Approvals List cannot be set if the content approval is set in the list. so this will be reverted once the export of the workflows are completed.
                            isModified = true;
                        }

                        // The portal library schema update is optional: any exception is swallowed
                        // and item export goes ahead with the existing schema.
                        try
                        {
                            // Check for Portal Library and change the document template URL with destinationLocation if it exists in destination
                            if (_destinationList != null && _destinationList.GetTemplateType() == 301 && _sourceList != null && _sourceList.GetTemplateType() == 301)
                            {
                                ListSchemaObject listSchema = _destinationList.GetListSchema(AppResources.DocumentTemplateURL);
                                _destinationList.SetListSchema(listSchema);
                            }
                        }
                        catch (Exception)
                        {

                        }

                        // Items are exported for every template except 600. The alert and workflow
                        // steps below read _itemIdTable and the workflow-instance dictionaries,
                        // which stay empty from the reset at the start unless they are filled
                        // during this export.
                        if (_sourceList.GetTemplateType() != 600)
                        {
                            Export(null, RemoteObjectType.ListItem, _isListCreatedByXPlica);
                        }

                        // Approval is switched back off only when it was switched on above. The
                        // flag is cleared so the revert cannot run twice.
                        if (_destinationList != null && isModified)
                        {
                            _destinationList.SetContentApprovalSettings(!isModified);  //Site Workflow in Approvals List cannot be set if the content approval is set in the list. so this will be reverted once the export of the workflows are completed.
                            isModified = false;
                        }

                        // Alerts are migrated only with the Migrate option and a destination
                        // updater. result collects error strings for each alert, alertsList
                        // batches alerts for the updater, and the two out values are filled by the
                        // batch call.
                        if (_taskSettings.SharePointContentOptions.AlertOption == SPContentOptions.AlertOptions.Migrate && _x64updater != null)
                        {
                            string[] result = null;
                            string sConflictResult = string.Empty;
                            string[] nonProcessedAlerts = null;
                            List<AlertDetail> alertsList = new List<AlertDetail>();
                            if (_alerts != null)
                            {
                                _actionName = AppResources.StatusAlertExport;
                                UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                                foreach (AlertDetail alert in _alerts)
                                {
                                    // Only alerts whose ListName matches the source title,
                                    // ignoring case, are handled. The alert objects are changed in
                                    // place. An ItemID found in _itemIdTable is swapped for the
                                    // destination ID: an alert on item 7 with 7 mapped to 12 is
                                    // created on item 12, while an unmapped ID is kept as is.
                                    if (string.Equals(alert.ListName, _sourceList.GetTitle(), StringComparison.InvariantCultureIgnoreCase))
                                    {
                                        int newItemId;
                                        bool isUserNameMapped = false;

                                        if (_itemIdTable.Count > 0 && _itemIdTable.ContainsKey(alert.ItemID))
                                        {
                                            _itemIdTable.TryGetValue(alert.ItemID, out newItemId);
                                            alert.ItemID = newItemId;
                                        }

                                        // The conflict rule comes from ExistingAlerts: Skip and
                                        // Merge map directly, and any other setting becomes
                                        // Replace.
                                        if (_taskSettings.SharePointContentOptions.ExistingAlerts == SPContentOptions.AlertsConflict.Skip)
                                        {
                                            alert.Conflict = ConflictType.Skip;
                                        }
                                        else if (_taskSettings.SharePointContentOptions.ExistingAlerts == SPContentOptions.AlertsConflict.Merge)
                                        {
                                            alert.Conflict = ConflictType.Merge;
                                        }
                                        else
                                        {
                                            alert.Conflict = ConflictType.Replace;
                                        }

                                        // The user is remapped in stages, each running only while
                                        // nothing has matched yet: lookup user mappings, then the
                                        // AllUsers fallback, then domain mappings. Any exception
                                        // is logged, and the alert continues with whatever user
                                        // name it holds at that point.
                                        try
                                        {
                                            string XMLuserName = string.Empty;
                                            string userName = string.Empty;
                                            string domainName = string.Empty;
                                            string userEmailID = string.Empty;
                                            string NewUserName = string.Empty;

                                            // When the source web resolves the alert user to an
                                            // ID, the login, e-mail and domain are read from that
                                            // user record. Otherwise the raw alert user name is
                                            // used as the login, and the e-mail and domain stay
                                            // empty strings.
                                            string _uid = _sourceList.GetWeb().GetUidFromString(alert.UserName, UserIDQueryType.DomainName, ref XMLuserName);
                                            if (_uid != AppResources.User_Not_Found && _uid != AppResources.No_Local_User)
                                            {
                                                Dictionary<string, string> userData = _sourceList.GetWeb().GetUserRecord(_uid, UserIDQueryType.ID, false);
                                                if (userData != null)
                                                {
                                                    userName = userData[AppResources.AttributeLoginName].ToString();
                                                    userEmailID = userData[AppResources.AttributeEMail].ToString();
                                                    domainName = userData[AppResources.DomainName].ToString();
                                                }
                                            }
                                            else
                                            {
                                                userName = alert.UserName;
                                            }

                                            NewUserName = GetUserName(userName);

                                            // Lookup user settings code

                                            if (!string.IsNullOrEmpty(_taskSettings.Lookup.UserTemplateName) && _userMappingSettings != null && _userMappingSettings.PermissionsMapping.UsersList.Count > 0)
                                            {
                                                List<MappingUsers> usersList = _userMappingSettings.PermissionsMapping.UsersList;
                                                foreach (MappingUsers user in usersList)
                                                {
                                                    if (string.Equals(alert.UserName, user.Source, StringComparison.InvariantCultureIgnoreCase) || string.Equals(userName, user.Source, StringComparison.InvariantCultureIgnoreCase)
                                                        || string.Equals(userEmailID, user.Source, StringComparison.InvariantCultureIgnoreCase) || string.Equals(NewUserName, user.Source, StringComparison.InvariantCultureIgnoreCase) || string.Equals(domainName, user.Source, StringComparison.InvariantCultureIgnoreCase))
                                                    {
                                                        // The mapped destination is resolved to an ID and
                                                        // then to the destination web's login. If either
                                                        // lookup fails, the alert keeps its user name and
                                                        // the mapping counts as unmatched.
                                                        string newUserId = GetUserId(user.Destination, _taskSettings.Metadata.SystemUserIDQueryType);
                                                        string newLogin = string.Empty;
                                                        if (newUserId != AppResources.User_Not_Found && newUserId != AppResources.No_Local_User)
                                                        {
                                                            Dictionary<string, string> newUserDetails = _destinationList.GetWeb().GetUserRecord(newUserId, UserIDQueryType.ID, false);
                                                            if (newUserDetails != null)
                                                            {
                                                                newLogin = newUserDetails[AppResources.AttributeLoginName].ToString();
                                                                alert.UserName = newLogin;

                                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogData, new object[3] { AppResources.MappingUserSourceFound, userName, newLogin });
                                                                isUserNameMapped = true;
                                                            }
                                                        }
                                                    }
                                                }

                                                // The AllUsers fallback runs only when no entry
                                                // matched and the alert user is not a group on the
                                                // source web. Only the first entry whose trimmed
                                                // Source equals the AllUsers value is used.
                                                if (!isUserNameMapped)
                                                {
                                                    if (_sourceList.GetWeb().GetSharePointGroup(alert.UserName, true) == null)
                                                    {
                                                        IEnumerable<MappingUsers> sourceAllUsers = usersList.Where(user => (string.Equals(user.Source.Trim(), AppResources.AllUsers, StringComparison.InvariantCultureIgnoreCase)));

                                                        if (sourceAllUsers != null && sourceAllUsers.Count() > 0)
                                                        {
                                                            MappingUsers sourceAllUserRecord = sourceAllUsers.FirstOrDefault();

                                                            string newUserId = GetUserId(sourceAllUserRecord.Destination, _taskSettings.Metadata.SystemUserIDQueryType);
                                                            string newLogin = string.Empty;

                                                            if (newUserId != AppResources.User_Not_Found && newUserId != AppResources.No_Local_User)
                                                            {
                                                                Dictionary<string, string> newUserDetails = _destinationList.GetWeb().GetUserRecord(newUserId, UserIDQueryType.ID, false);
                                                                if (newUserDetails != null)
                                                                {
                                                                    newLogin = newUserDetails[AppResources.AttributeLoginName].ToString();
                                                                    alert.UserName = newLogin;
                                                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogData, new object[3] { AppResources.MappingUserSourceFound, userName, newLogin });

                                                                    isUserNameMapped = true;
                                                                }
                                                            }
                                                        }
                                                    }
                                                }
                                            }

                                            // Domain mapping runs only when the user is still
                                            // unmapped. Each entry's Source may list several
                                            // domains separated by commas, each compared trimmed
                                            // and ignoring case. The break ends only the inner
                                            // loop, so a later entry that also matches replaces
                                            // newUserId.
                                            if (!isUserNameMapped && _domainMappingSettings != null && _domainMappingSettings.PermissionsMapping.DomainsList.Count > 0)
                                            {
                                                List<MappingDomains> domainList = _domainMappingSettings.PermissionsMapping.DomainsList;
                                                string sourceDomain = GetUserDomain(userName);
                                                string sourceLogin = GetUserName(userName);
                                                string destinationLogin = string.Empty;
                                                string newUserId = string.Empty;

                                                /* issue# 210832 - Domain settings does not follow any different rule from Lookup settings */

                                                foreach (MappingDomains domain in domainList)
                                                {
                                                    foreach (string strSourceDomain in domain.Source.Split(','))
                                                    {
                                                        if (string.Equals((strSourceDomain.Trim()), (sourceDomain.Trim()), StringComparison.InvariantCultureIgnoreCase))
                                                        {
                                                            // The destination login is built one of two ways. If
                                                            // the mapped destination contains the backslash
                                                            // value, it is the source login, then the semicolon
                                                            // value, then the destination. Otherwise it is the
                                                            // destination, then the single-slash value, then the
                                                            // source login. For example, login abc with
                                                            // destination D2 gives D2, the slash value, then
                                                            // abc.
                                                            if (domain.Destination.Contains(AppResources.backSlash))
                                                            {
                                                                destinationLogin = sourceLogin + AppResources.semiColon + domain.Destination;
                                                            }
                                                            else
                                                            {
                                                                destinationLogin = domain.Destination + AppResources.splitSingleSlash + sourceLogin;
                                                            }

                                                            newUserId = GetUserId(destinationLogin, _taskSettings.Metadata.SystemUserIDQueryType);

                                                            break; //break the loop because the correct destination is already set to new User Id.
                                                        }
                                                    }
                                                }

                                                // Only an ID that resolves to a record on the
                                                // destination web changes the alert user; the
                                                // mapping is then logged with both names.
                                                if (newUserId != AppResources.User_Not_Found && newUserId != AppResources.No_Local_User)
                                                {
                                                    Dictionary<string, string> newUserDetails = _destinationList.GetWeb().GetUserRecord(newUserId, UserIDQueryType.ID, false);
                                                    if (newUserDetails != null)
                                                    {
                                                        destinationLogin = newUserDetails[AppResources.AttributeLoginName].ToString();
                                                        alert.UserName = destinationLogin;
                                                        isUserNameMapped = true;
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogData, new object[3] { AppResources.MappingUserDomainFound, userName, destinationLogin });
                                                    }
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogData, new object[2] { AppResources.MappingUserError, ex.Message });
                                        }

                                        try
                                        {
                                            // When no user template is set, the current alert user
                                            // is resolved directly on the destination web and
                                            // replaced by the destination login. A failure here is
                                            // logged and leaves the name unchanged.
                                            if (string.IsNullOrEmpty(_taskSettings.Lookup.UserTemplateName) && !string.IsNullOrEmpty(alert.UserName))
                                            {
                                                string newUserId = GetUserId(alert.UserName, _taskSettings.Metadata.SystemUserIDQueryType);
                                                string newLogin = string.Empty;
                                                if (newUserId != AppResources.User_Not_Found && newUserId != AppResources.No_Local_User)
                                                {
                                                    Dictionary<string, string> newUserDetails = _destinationList.GetWeb().GetUserRecord(newUserId, UserIDQueryType.ID, false);
                                                    if (newUserDetails != null)
                                                    {
                                                        newLogin = newUserDetails[AppResources.AttributeLoginName].ToString();
                                                        alert.UserName = newLogin;
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogData, new object[3] { AppResources.CommonDataG16Success, alert.UserName, newLogin });
                                                    }
                                                }
                                            }
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogData, new object[3] { AppResources.CommonDataG16Catch, alert.UserName, ex.Message });
                                        }

                                        // If the updater can write system metadata, the alert is
                                        // queued for one batch call below. Otherwise, only a
                                        // destination reporting a compatible version above 15 gets
                                        // alerts created one by one through SetAlert. For any
                                        // other destination nothing is created or recorded for the
                                        // alert.
                                        if (_x64updater.CanUpdateSystemMetadata)
                                        {
                                            alertsList.Add(alert);
                                        }
                                        else if (_destinationList.GetWeb().GetVersion().GetCompatibleSharePointVersion() > 15) //this will not execute when the alert settings is migrate because if the alerts list is created by XPlica, it will create all alerts irrespective of the conflict settings
                                        {
                                            string _tempResult = "";
                                            // A destination user that cannot be resolved, or
                                            // resolves to an empty ID, produces an InvalidUser
                                            // message instead of an alert. The result array grows
                                            // by one slot for each message, starting from null.
                                            string destUid = _destinationList.GetWeb().GetUidFromString(alert.UserName, UserIDQueryType.DomainName, ref _tempResult);
                                            if (destUid == AppResources.User_Not_Found || destUid == AppResources.No_Local_User || destUid == "")
                                            {
                                                Array.Resize(ref result, (result == null ? 0 : result.Length) + 1);
                                                result[result.Length - 1] = AppResources.InvalidUser + alert.UserName + AppResources.AlertNotCreated;
                                            }
                                            else
                                            {
                                                // The destination list ID is wrapped in the
                                                // curly-brace values to form the Guid, and the user
                                                // ID is parsed as an integer. A non-empty return
                                                // string is an error and is added to result.
                                                string alertResult = _destinationList.GetWeb().SetAlert(new Guid(AppResources.OpenCurly + _destinationList.GetId() + AppResources.CloseCurly), alert.ItemID, alert.Title, alert.AlertType, alert.EventType, alert.DeliveryChannel, alert.AlertTemplate, alert.AlertFrequency, alert.Filter, alert.AlertTime, alert.AlwaysNotify, int.Parse(destUid));
                                                if (!String.IsNullOrEmpty(alertResult))
                                                {
                                                    Array.Resize(ref result, (result == null ? 0 : result.Length) + 1);
                                                    result[result.Length - 1] = alertResult;
                                                }
                                            }
                                        }
                                    }
                                }
                            }

                            if (alertsList.Count > 0)
                            {
                                // The batch call replaces result with the updater's errors and
                                // returns conflict text and unprocessed alerts through its out
                                // parameters. It runs only when at least one alert was queued.
                                result = _x64updater.CreateAlerts(alertsList.ToArray(), out sConflictResult, out nonProcessedAlerts);
                            }

                            if (sConflictResult != string.Empty)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogWarning, new object[2] { AppResources.AlertGetConflict, sConflictResult });
                            }

                            // All alert errors are joined into a single AlertExportErrors row with
                            // result -1, one message per line in the remarks.
                            if (result != null && result.Count() > 0)
                            {
                                _actionResult = -1;
                                _actionSourceBaseURL = _sourceList.GetLocation();
                                _actionDestinationBaseURL = _destinationList.GetLocation();
                                _actionSorceItemID = _sourceList.GetId().ToString();
                                _actionStatus = AppResources.AlertExportErrors;

                                StringBuilder errorString = new StringBuilder();
                                foreach (var str in result)
                                {
                                    errorString.Append(str);
                                    errorString.AppendLine();
                                }

                                _actionRemarks = errorString.ToString();
                                TrackImportProcess();
                            }

                            // Unprocessed alerts produce a separate row with result 0. Their
                            // messages, one per line, go into the status field and the remarks are
                            // empty.
                            if (nonProcessedAlerts != null && nonProcessedAlerts.Count() > 0)
                            {
                                _actionResult = 0;
                                _actionSourceBaseURL = _sourceList.GetLocation();
                                _actionDestinationBaseURL = _destinationList.GetLocation();
                                _actionSorceItemID = _sourceList.GetId().ToString();
                                StringBuilder errorString = new StringBuilder();
                                foreach (var str in nonProcessedAlerts)
                                {
                                    errorString.Append(str);
                                    errorString.AppendLine();
                                }

                                _actionStatus = errorString.ToString();
                                _actionRemarks = "";
                                TrackImportProcess();
                            }
                        }

                        // Workflows are skipped for calls flagged as workflow history and for
                        // template 600. The order is: site workflows once, then list workflows,
                        // then resuming paused workflows, then restarting captured instances.
                        if (!isWorkFlowHistory && _taskSettings.SharePointContentOptions.WorkflowOption == SPContentOptions.WorkflowSettings.Migrate && _sourceList.GetTemplateType() != 600)
                        {
                            // Site workflows in the older style are handled for sources above OW11
                            // unless only list workflows are selected. An OW12 source gets a fresh
                            // source updater, replacing the one cached earlier, which reads the
                            // content type workflows. Newer sources use GetSiteWorkflows.
                            if (_sourceList.GetWeb().GetVersion().GetVersionFamily() > SPVersionFamily.OW11 && !_hasAssociatedSiteWorkflows && _taskSettings.SharePointContentOptions.WorkflowType != SPContentOptions.WorkflowTypes.List)
                            {
                                List<WorkflowDetails> workflowDetails = null;
                                string eMessage = string.Empty;

                                string[] _cResult;

                                if (_sourceList.GetWeb().GetVersion().GetVersionFamily() == SPVersionFamily.OW12)
                                {
                                    _x64updaterSource = new SPMetadataRemoteUpdater(_sourceList.GetWeb().GetUrl(), _sourceList.GetWeb().GetLogin(), _sourceList.GetWeb().RequestManager, _sourceList.GetWeb().GetVersion());
                                    if (_x64updaterSource != null && _x64updaterSource.CanUpdateSystemMetadata)
                                    {
                                        WorkflowDetails[] workDetails = _x64updaterSource.GetContentTypeWorkflows(out eMessage);
                                        if (workDetails != null && workDetails.Count() > 0)
                                        {
                                            workflowDetails = workDetails.ToList();
                                        }
                                    }
                                }
                                else
                                {
                                    workflowDetails = GetSiteWorkflows(out eMessage);
                                }

                                _cResult = null;

                                // Nothing happens when no workflows are returned and no error is
                                // reported. For a destination above OW12, missing workflows are
                                // created and then associated on the destination web. A non-empty
                                // association result, with trailing commas and spaces trimmed,
                                // becomes a single error string.
                                if (workflowDetails != null && eMessage.Equals(string.Empty) && _destinationList.GetWeb().GetVersion().GetVersionFamily() > SPVersionFamily.OW12)
                                {
                                    _actionName = AppResources.StatusWorkflowExportSite;
                                    UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                                    CreateUnavailableWorkflows(ref workflowDetails, destinationWeb, true);
                                    string assoicateResult = AssociateWorkflows(workflowDetails, _destinationList.GetWeb());
                                    if (assoicateResult != string.Empty)
                                    {
                                        _cResult = new string[] { assoicateResult.TrimEnd(new char[] { ',', ' ' }) };
                                    }
                                }
                                else if (workflowDetails != null && eMessage.Equals(string.Empty) && _destinationList.GetWeb().GetVersion().GetVersionFamily() == SPVersionFamily.OW12)
                                {
                                    _actionName = AppResources.StatusWorkflowExportSite;
                                    UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                                    // For an OW12 destination, each workflow's association data is
                                    // rewritten by ProcessWorkflowData from its template, list and
                                    // content type names before the updater associates them.
                                    // Without metadata rights, a SiteWorkflowExportErrors row is
                                    // tracked instead.
                                    if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                                    {
                                        string eMessage2 = string.Empty;
                                        foreach (var workflow in workflowDetails)
                                        {
                                            workflow.AssociationData = ProcessWorkflowData(workflow.AssociationData, workflow.BaseTemplateName, workflow.AssociatedListName, workflow.ContentTypeName);
                                        }
                                        CreateUnavailableWorkflows(ref workflowDetails, destinationWeb, true);
                                        _cResult = _x64updater.AssociateWorkflows(workflowDetails, out eMessage2);
                                        if (eMessage2 != string.Empty)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogError, new object[2] { AppResources.CatchSiteWFAssociate12, eMessage2 });
                                        }
                                    }
                                    else if (_x64updater != null && !_x64updater.CanUpdateSystemMetadata)
                                    {
                                        _actionResult = -1;
                                        _actionSourceBaseURL = _sourceList.GetLocation();
                                        _actionSorceItemID = _sourceList.GetId().ToString();
                                        _actionDestinationBaseURL = _destinationList.GetLocation();
                                        _actionStatus = AppResources.SiteWorkflowExportErrors;
                                        _actionRemarks = AppResources.RemarksSharepointSM;
                                        TrackImportProcess();
                                    }
                                }
                                else if (eMessage != string.Empty)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogError, new object[2] { AppResources.CatchSiteWFFetch12, eMessage });
                                }

                                // Association errors from either destination family are joined
                                // into one WorkflowAssociateErrors row, one message per line.
                                if (_cResult != null && _cResult.Count() > 0)
                                {
                                    _actionResult = -1;
                                    _actionSourceBaseURL = _sourceList.GetLocation();
                                    _actionDestinationBaseURL = _destinationList.GetLocation();
                                    _actionSorceItemID = _sourceList.GetId().ToString();
                                    _actionStatus = AppResources.WorkflowAssociateErrors;

                                    StringBuilder errorString = new StringBuilder();
                                    foreach (var str in _cResult)
                                    {
                                        errorString.Append(str);
                                        errorString.AppendLine();
                                    }

                                    _actionRemarks = errorString.ToString();
                                    TrackImportProcess();
                                }
                            }

                            // Site workflows in the 2013 style are handled only when both webs are
                            // OW15. Definitions are saved before they are associated on the
                            // destination web, and a fetch error is logged as a warning.
                            if (_sourceList.GetWeb().GetVersion().GetVersionFamily() == SPVersionFamily.OW15 && _destinationList.GetWeb().GetVersion().GetVersionFamily() == SPVersionFamily.OW15 && !_hasAssociatedSiteWorkflows && _taskSettings.SharePointContentOptions.WorkflowType != SPContentOptions.WorkflowTypes.List)
                            {
                                List<Workflow2013> workflowDetails = null;
                                string eMessage = string.Empty;

                                workflowDetails = GetSiteWorkflows2013(out eMessage);

                                if (workflowDetails != null && eMessage.Equals(string.Empty))
                                {
                                    _actionName = AppResources.StatusWorkflowExportSite;
                                    UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                                    SaveWorkflowDefinition2013(workflowDetails);
                                    AssociateWorkflows2013(workflowDetails, destinationWeb);
                                }
                                else if (eMessage != string.Empty)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogWarning, new object[2] { AppResources.CatchSiteWFFetch15, eMessage });
                                }
                            }

                            // The flag is set whether or not any site workflow step ran. Site
                            // workflows are therefore handled at most once per runner until
                            // something else clears the flag, and later lists skip straight to
                            // list workflows.
                            _hasAssociatedSiteWorkflows = true;

                            // List workflows run for sources above OW11 unless only site workflows
                            // are selected. The path is chosen by destination family: OW12, or
                            // OW14 and OW15 together. Any other destination family does nothing in
                            // this switch.
                            if (_sourceList.GetWeb().GetVersion().GetVersionFamily() > SPVersionFamily.OW11 && _taskSettings.SharePointContentOptions.WorkflowType != SPContentOptions.WorkflowTypes.Site)
                            {
                                string[] _cResult = null;

                                switch (_destinationList.GetWeb().GetVersion().GetVersionFamily())
                                {
                                    case SPVersionFamily.OW12:

                                        // An OW12 destination handles only OW12 sources. A fresh
                                        // source updater reads this list's workflows by source
                                        // title, association data is rewritten, and the
                                        // destination updater associates them. Without metadata
                                        // rights, a ListWorkflowExportErrors row is tracked
                                        // instead.
                                        if (_sourceList.GetWeb().GetVersion().GetVersionFamily() == SPVersionFamily.OW12)
                                        {
                                            List<WorkflowDetails> workflowDetails = null;
                                            string eMessage = string.Empty;
                                            _x64updaterSource = new SPMetadataRemoteUpdater(_sourceList.GetWeb().GetUrl(), _sourceList.GetWeb().GetLogin(), _sourceList.GetWeb().RequestManager, _sourceList.GetWeb().GetVersion());
                                            if (_x64updaterSource != null && _x64updaterSource.CanUpdateSystemMetadata)
                                            {
                                                string[] listName = { _sourceList.GetTitle() };
                                                WorkflowDetails[] workDetails = _x64updaterSource.GetListWorkflows(listName, out eMessage);
                                                if (workDetails != null && workDetails.Count() > 0)
                                                {
                                                    workflowDetails = workDetails.ToList();
                                                }
                                            }

                                            if (workflowDetails != null && eMessage.Equals(string.Empty))
                                            {
                                                _actionName = AppResources.StatusWorkflowExportList; // "Exporting Workflows in the List";
                                                UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                                                if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                                                {
                                                    string eMessage2 = string.Empty;
                                                    foreach (var workflow in workflowDetails)
                                                    {
                                                        workflow.AssociationData = ProcessWorkflowData(workflow.AssociationData, workflow.BaseTemplateName, workflow.AssociatedListName, workflow.ContentTypeName);
                                                    }
                                                    CreateUnavailableWorkflows(ref workflowDetails, destinationWeb, true);
                                                    _cResult = _x64updater.AssociateWorkflows(workflowDetails, out eMessage2);
                                                    if (eMessage2 != string.Empty)
                                                    {
                                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogError, new object[2] { AppResources.CatchWFAssociate12, eMessage2 });
                                                    }
                                                }
                                                else if (_x64updater != null && !_x64updater.CanUpdateSystemMetadata)
                                                {
                                                    _actionResult = -1;
                                                    _actionSourceBaseURL = _sourceList.GetLocation();
                                                    _actionDestinationBaseURL = _destinationList.GetLocation();
                                                    _actionSorceItemID = _sourceList.GetId().ToString();
                                                    _actionStatus = AppResources.ListWorkflowExportErrors;
                                                    _actionRemarks = AppResources.RemarksSharepointSM;
                                                    TrackImportProcess();
                                                }
                                            }
                                            else if (eMessage != string.Empty)
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogError, new object[2] { AppResources.CatchWFFetch12, eMessage });
                                            }
                                        }
                                        break;
                                    case SPVersionFamily.OW14:
                                    case SPVersionFamily.OW15:
                                        // For OW14 and OW15 destinations, an OW12 source is read
                                        // through a fresh source updater by source title. A newer
                                        // source is read with GetListWorkflows using the
                                        // destination list title. Both paths then create missing
                                        // workflows and associate them on the destination web.
                                        if (_sourceList.GetWeb().GetVersion().GetVersionFamily() == SPVersionFamily.OW12)
                                        {
                                            List<WorkflowDetails> workflowDetails = null;
                                            string eMessage = string.Empty;
                                            _x64updaterSource = new SPMetadataRemoteUpdater(_sourceList.GetWeb().GetUrl(), _sourceList.GetWeb().GetLogin(), _sourceList.GetWeb().RequestManager, _sourceList.GetWeb().GetVersion());
                                            if (_x64updaterSource != null && _x64updaterSource.CanUpdateSystemMetadata)
                                            {
                                                string[] listName = { _sourceList.GetTitle() };
                                                WorkflowDetails[] workDetails = _x64updaterSource.GetListWorkflows(listName, out eMessage);
                                                if (workDetails != null && workDetails.Count() > 0)
                                                {
                                                    workflowDetails = workDetails.ToList();
                                                }

                                            }

                                            if (workflowDetails != null && eMessage.Equals(string.Empty))
                                            {
                                                _actionName = AppResources.StatusWorkflowExportList; // "Exporting Workflows in the List";
                                                UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                                                CreateUnavailableWorkflows(ref workflowDetails, destinationWeb, true);
                                                string assoicateResult = AssociateWorkflows(workflowDetails, _destinationList.GetWeb());
                                                if (assoicateResult != string.Empty)
                                                {
                                                    _cResult = new string[] { assoicateResult.TrimEnd(new char[] { ',', ' ' }) };
                                                }
                                            }
                                            else if (eMessage != string.Empty)
                                            {
                                                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogError, new object[2] { AppResources.CatchWFFetch14, eMessage });
                                            }
                                        }
                                        else if (_sourceList.GetWeb().GetVersion().GetVersionFamily() > SPVersionFamily.OW12)
                                        {
                                            List<WorkflowDetails> workflowDetails = null;
                                            string eMessage = string.Empty;
                                            workflowDetails = GetListWorkflows(_destinationList.GetTitle(), out eMessage);
                                            if (workflowDetails != null && eMessage.Equals(string.Empty))
                                            {
                                                _actionName = AppResources.StatusWorkflowExportList; // "Exporting Workflows in the List";
                                                UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                                                CreateUnavailableWorkflows(ref workflowDetails, destinationWeb, true);
                                                string assoicateResult = AssociateWorkflows(workflowDetails, _destinationList.GetWeb());
                                                if (assoicateResult != string.Empty)
                                                {
                                                    _cResult = new string[] { assoicateResult.TrimEnd(new char[] { ',', ' ' }) };
                                                }
                                            }
                                        }
                                        break;
                                }

                                // List association errors are joined into one
                                // ListWorkflowAssociateErrors row with result -1, one message per
                                // line.
                                if (_cResult != null && _cResult.Count() > 0)
                                {
                                    _actionResult = -1;
                                    _actionSourceBaseURL = _sourceList.GetLocation();
                                    _actionDestinationBaseURL = _destinationList.GetLocation();
                                    _actionSorceItemID = _sourceList.GetId().ToString();
                                    _actionStatus = AppResources.ListWorkflowAssociateErrors;

                                    StringBuilder errorString = new StringBuilder();
                                    foreach (var str in _cResult)
                                    {
                                        errorString.Append(str);
                                        errorString.AppendLine();
                                    }

                                    _actionRemarks = errorString.ToString();
                                    TrackImportProcess();
                                }
                            }

                            // List workflows in the 2013 style need OW15 on both sides and are
                            // fetched by destination list title. Their definitions are saved
                            // before association.
                            if (_sourceList.GetWeb().GetVersion().GetVersionFamily() == SPVersionFamily.OW15 && _destinationList.GetWeb().GetVersion().GetVersionFamily() == SPVersionFamily.OW15 && _taskSettings.SharePointContentOptions.WorkflowType != SPContentOptions.WorkflowTypes.Site)
                            {
                                List<Workflow2013> workflowDetails = null;
                                string eMessage = string.Empty;

                                workflowDetails = GetListWorkflows2013(_destinationList.GetTitle(), out eMessage);

                                if (workflowDetails != null && eMessage.Equals(string.Empty))
                                {
                                    _actionName = AppResources.StatusWorkflowExportList; // "Exporting Workflows in the List";
                                    UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                                    SaveWorkflowDefinition2013(workflowDetails);
                                    AssociateWorkflows2013(workflowDetails, destinationWeb);
                                }
                            }

                            // Resuming mirrors the pause step above. Destinations above OW12 call
                            // ResumeWorkflows. OW12 destinations with metadata rights pass the
                            // stored paused IDs to the updater and then empty _pausedWorkflows, so
                            // a later list cannot resume the same set again.
                            if (_destinationList.GetWeb().GetVersion().GetVersionFamily() > SPVersionFamily.OW12)
                            {
                                ResumeWorkflows(); //issue# 209145 
                            }
                            else if (_destinationList.GetWeb().GetVersion().GetVersionFamily() == SPVersionFamily.OW12 && _x64updater != null && _x64updater.CanUpdateSystemMetadata)
                            {
                                string eMessage = _x64updater.ResumeWorkflows(_pausedWorkflows, _destinationList.GetTitle());
                                _pausedWorkflows = new List<String>();

                                if (eMessage != string.Empty)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogError, new object[2] { AppResources.WFResumeExceptionMsg, eMessage });
                                }
                            }

                            // Captured workflow instances are restarted on their exported items,
                            // but only those whose status ID is 2 or 1026. For each one, the first
                            // association on the item with the same association ID is started, and
                            // the loop stops at that match.
                            if (_workflowInstances.Count > 0)
                            {
                                foreach (KeyValuePair<ListItem, List<WorkflowInstance>> KVP in _workflowInstances)
                                {
                                    foreach (WorkflowInstance wfinstance in KVP.Value)
                                    {
                                        if (wfinstance.GetStatusId() == 2 || wfinstance.GetStatusId() == 1026)
                                        {
                                            if (KVP.Key.GetAssociations().Count > 0)
                                            {
                                                foreach (WorkflowInstance assoc in KVP.Key.GetAssociations())
                                                {
                                                    XmlNode data = null;
                                                    if (assoc.GetAssociationId() == wfinstance.GetAssociationId())
                                                    {
                                                        // The association's own data XML is used when it is
                                                        // not blank. Otherwise the BasicWFAssociatoinData
                                                        // resource is loaded, so StartWorkflow always
                                                        // receives a document element.
                                                        if (!string.IsNullOrWhiteSpace(assoc.GetDataIDValue()))
                                                        {
                                                            XmlDocument _doc = new XmlDocument();
                                                            _doc.LoadXml(assoc.GetDataIDValue());
                                                            data = _doc.DocumentElement;
                                                        }
                                                        if (data == null)
                                                        {
                                                            XmlDocument _doc = new XmlDocument();
                                                            _doc.LoadXml(AppResources.BasicWFAssociatoinData);
                                                            data = _doc.DocumentElement;
                                                        }

                                                        Workflow.StartWorkflow(KVP.Key, assoc.GetName(), data);
                                                        break;
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }

                            if (_workflowInstances2013.Count > 0)
                            {
                                foreach (KeyValuePair<ListItem, List<string>> KVP in _workflowInstances2013)
                                {
                                    // Each item captured for 2013-style workflows is passed to
                                    // StartWorkflow2013 together with its stored strings.
                                    StartWorkflow2013(KVP.Key, KVP.Value);
                                }
                            }
                        }
                    }
                    else
                    {
                        // This branch runs when item export did not happen. A list created in this
                        // run is deleted from the destination. If the delete succeeds and the
                        // cache reports no source structure, a ListCreateError row is tracked and
                        // every source item is counted as an item error: 250 items add 250. If the
                        // delete fails, only a warning is logged.
                        if (_isListCreatedByXPlica & _isElligleForListExport)
                        {
                            if (_destinationList.GetWeb().DeleteList(_destinationList.GetLocation(), _destinationList.GetTitle(), _destinationList.GetWeb().GetUrl()))  // checking whtether the list created by XPlica and deleted
                            {
                                if (_listCache != null && !_listCache.IsSourceStructureCreated)
                                {
                                    _actionStatusIndex = -2;
                                    _actionStatus = AppResources.ListCreateError;
                                    _actionRemarks = _listCache.FieldCreationError + AppResources.Separator + _remarksBehindReverting;
                                    _actionSourceItemName = "";
                                    _actionDestinationItemName = "";
                                    _actionResult = -1;
                                    _actionSource = _sourceList.GetLocation();
                                    _actionDestination = _destinationList.GetLocation();
                                    _entryListErrors++;
                                    _entryItemErrors += (ulong)_sourceList.GetItemCount();
                                    TrackImportProcess();
                                }
                            }
                            else
                                //creation failed
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogWarning, AppResources.CatchListError);
                        }
                        else if (_listCache != null && !_listCache.IsSourceStructureCreated & _isElligleForListExport)
                        {
                            // For a list that already existed and whose cache has no structure, a
                            // ListNoExist row is tracked. The field creation error is appended to
                            // whatever remarks were already set.
                            _actionStatus = AppResources.ListNoExist;
                            _actionRemarks = _actionRemarks + AppResources.Separator + _listCache.FieldCreationError;
                            _actionSourceItemName = "";
                            _actionDestinationItemName = "";
                            _actionResult = -1;
                            _actionSource = _sourceList.GetLocation();
                            _actionDestination = _destinationList.GetLocation();
                            _actionSorceItemID = _sourceList.GetId().ToString();
                            _entryListErrors++;

                            TrackImportProcess();
                        }
                        else if (!_canProceedItemMigration)
                        {
                            // When item migration was blocked, for example by the content-type
                            // check above, a Skipped row is tracked whose remarks come from
                            // _remarksBehindReverting.
                            _actionStatus = AppResources.Skipped;
                            _actionRemarks = _remarksBehindReverting;
                            _actionSourceItemName = "";
                            _actionDestinationItemName = "";
                            _actionResult = -1;
                            _actionSource = _sourceList.GetLocation();
                            _actionDestination = _destinationList.GetLocation();
                            TrackImportProcess();
                        }
                    }
                }
                else
                {
                    if (_sourceList == null)
                    {
                        // A missing source list gives result -700 and an error count, followed by
                        // task details. The status is then switched to ListAndItemProcessCount so
                        // the count row carries that label, and the method returns false.
                        _actionResult = -700;
                        _actionStatus = AppResources.ListExistErr;
                        _entryListErrors++;
                        TrackImportProcess();
                        TrackTaskProcessDetails();
                        _actionStatus = AppResources.ListAndItemProcessCount;
                        TrackListItemProcessCount();
                        return false;
                    }

                    if (_destinationList == null)
                    {
                        // A missing destination list gives result 2 with source details and empty
                        // destination names. For an OW12 destination whose updater lacks metadata
                        // rights, the remarks read DefaultListExist. Task and count rows are
                        // tracked, and the method returns false.
                        if (_sourceList != null)
                        {
                            _actionSourceBaseURL = _sourceList.GetLocation();
                            _actionSource = _sourceList.GetLocation();
                            _actionSourceItemName = _sourceList.GetTitle();
                            _actionSourceFileVersion = AppResources.GenStringEmpty;
                            _actionDestinationItemName = "";
                            _actionDestinationBaseURL = destinationWeb.GetUrl();
                            _actionDestinationFileVersion = AppResources.GenStringEmpty;

                            _actionResult = 2;

                            _actionDestinationItemName = "";

                            if (_x64updater != null && !_x64updater.CanUpdateSystemMetadata && destinationWeb.GetVersion().GetVersionFamily() == SPVersionFamily.OW12)
                            {
                                _actionRemarks = AppResources.DefaultListExist;
                            }

                            TrackImportProcess();

                            TrackTaskProcessDetails();

                            TrackListItemProcessCount();
                        }

                        return false;
                    }
                }

                #region Custom registered required column last for issue 242622

                // Required flags are applied last, once items have been written. Each stored ID is
                // parsed as a Guid and that destination field is marked required. An exception,
                // such as a malformed ID or a missing field, leaves the remaining IDs unapplied
                // and the collection uncleared, and it is ignored.
                try
                {
                    if (_requiredFieldHandler != null && _requiredFieldHandler.Count > 0 && _destinationList != null)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogError, AppResources.RequiredFieldUpdateMsg);
                        foreach (string requiredFieldId in _requiredFieldHandler)
                        {
                            _destinationList.GetFields().GetField(new Guid(requiredFieldId)).SetRequired(true);
                        }
                        _requiredFieldHandler.Clear();
                    }
                }
                catch (Exception)
                {
                    //try, as this is a last additional property update which exception can be ignored for anything goes wrong. 
                }

                #endregion

                #region Lookup Issue ID update

                try
                {
                    // The retry runs only when _nonCurrentItemHandler holds entries. It was
                    // emptied at the start, so any entries came from this list's steps. The work
                    // itself walks _issueListHandler, and the lookup status is shown in the UI
                    // first.
                    if (_nonCurrentItemHandler.Count() > 0)
                    {
                        _actionName = AppResources.StatusLookupUpdateRetry;
                        UpdateRunnerUI(_actionName, _index, UIUpdateState.Migration);
                        foreach (RelatedIssueHandler handler in _issueListHandler)
                        {
                            // For each handler, the titles of all handlers sharing its
                            // SourceRelatedID are joined, skipping those with the same trimmed
                            // SourceIssueID. For example, A (issue 1, related X, title T1) and B
                            // (issue 2, related X, title T2) give A the value T2 plus SEPARATOR
                            // and give B T1 plus SEPARATOR.
                            IEnumerable<RelatedIssueHandler> items = _issueListHandler.Cast<RelatedIssueHandler>().Where(hldr => string.Equals(hldr.SourceRelatedID, handler.SourceRelatedID, StringComparison.InvariantCultureIgnoreCase));
                            bool isItemFound = false;
                            string lookupValue = string.Empty;
                            string result = string.Empty;
                            string result2 = string.Empty;
                            string _uid = string.Empty;
                            foreach (RelatedIssueHandler item in items)
                            {
                                if (!string.Equals(item.SourceIssueID.Trim(), handler.SourceIssueID.Trim(), StringComparison.InvariantCultureIgnoreCase))
                                {
                                    lookupValue = lookupValue + item.TitleValue + AppResources.SEPARATOR;
                                    isItemFound = true;
                                }
                            }
                            if (isItemFound)
                            {
                                // The joined titles are converted to CAML through the RelatedItems
                                // field, and the target item is loaded by its destination ID. Its
                                // UpdateBy value is resolved to a destination user ID and written
                                // back with the new related items, so the commit carries that
                                // editor rather than leaving the field unset.
                                _destinationList.GetFields().GetField(AppResources.RelatedItems).ConvertLookupValuesToCAMLFormat(lookupValue, ref result, ref result2, false);
                                ListItem _issueItem = _destinationList.GetItemByItemId(_destinationList.GetFields().GetField(AppResources.ID), handler.TargetItemID);
                                _uid = _destinationWeb.GetUidFromString(_issueItem.GetUpdateBy(), UserIDQueryType.None, ref _uid);
                                _issueItem.SetValue(AppResources.UpdateBy, _uid);
                                _issueItem.SetValue(AppResources.RelatedItems, result);
                                _issueItem.Commit();
                            }
                        }
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogError, AppResources.LookupUpdateSuccessMessage);
                        // Only _nonCurrentItemHandler is cleared here; _issueListHandler is
                        // replaced at the start of the next call. An exception anywhere in this
                        // block is logged and the remaining items are skipped.
                        _nonCurrentItemHandler.Clear();
                    }
                }
                catch (Exception ex)
                {
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogError, new object[2] { AppResources.LookupUpdateCatch, ex.Message });
                }

                #endregion
            }
            catch (Exception ex)
            {
                // Unexpected failures are logged with the message and the destination title, or an
                // empty string when no destination list exists. The method does not rethrow.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(AppResources.LogNone, AppResources.LogError, new object[3] { AppResources.listFunctionG2Err, ex.Message, _destinationList != null ? _destinationList.GetTitle() : "" });
            }
            finally
            {
                // EndExportProcess runs on every exit, including the early returns and the
                // exception path, so it must cope with a list that was never exported.
                EndExportProcess();
            }
            // True is returned both after a normal run and after a logged exception, so it does
            // not by itself mean the list was exported. Failures are reported through the tracked
            // rows instead.
            return true;
        }
    }
}
