/*
 * Runs the list stage of copying one SharePoint web into another, plus the follow-up passes that
 * depend on it. EnumerateList associates updaters with both webs and may process the source web's
 * root-folder list. It then hands the bulk list export to the source web's request manager through
 * a ListExportHandler, and revisits each list recorded in _listWithLookupColumns to export its
 * items. Outcomes flow through the shared _action* fields into TrackImportProcess and the
 * entry-list counters. It ends by retrying queued web parts, writing back their new IDs and
 * rewriting links, while EnumerateLookUpListForHidden processes a hidden list's lookup targets
 * depth-first. Exceptions are logged through ErrorLog and not rethrown.
 */
using System;
using System.Globalization;
using System.Linq;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SharePoint.Remoting.RequestManagement.Utils;
using Pelvera.Windows.Application;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.Properties;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.XPlica.Exporting.SOM.XPlicaMetadata;
using Web = Pelvera.SharePoint.Remoting.SPWeb;
using List = RemoteSiteModel.SiteList;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Migration Helpers
        /// <summary>
        /// Runs the list stage for one source/destination web pair and always returns
        /// ProcessState.None. Success or failure is reported only through the tracking fields and
        /// ErrorLog, so callers cannot tell the outcome from the return value. doesWebCreated is
        /// passed unchanged to ProcessList, ListExportHandler and the other helpers that receive
        /// it.
        /// </summary>
        private ProcessState EnumerateList(Web sourceweb, Web destinationWeb, bool doesWebCreated)
        {
            try
            {
                // Set back to true at the start of every lookup-list iteration below, so the
                // publishing-site cache refresh guarded by it can run once for each such list, not
                // once per call.
                var isFirstListProcessed = true;

                var hasTrackedSourceListItemInfo = false;
                // Both updaters are associated before any list is processed. The source web is
                // tagged SourceSharePoint and the destination web DestinationSharePoint.
                AssociateUpdater(sourceweb, SharePointEnvironment.SourceSharePoint);
                AssociateUpdater(destinationWeb, SharePointEnvironment.DestinationSharePoint);
                // The root-folder list is handled here, ahead of the bulk export, only when all
                // four hold: the source web reports a non-empty root folder URL, list import is
                // enabled, the workflow option is Migrate, and the run can still proceed.
                if (!string.IsNullOrEmpty(sourceweb.RootFolderUrl()) && this._taskSettings.SiteOptions.ImportList && this._taskSettings.SharePointContentOptions.WorkflowOption == SPContentOptions.WorkflowSettings.Migrate && this.CanProceed)
                {
                    // GetList may return null for this URL; the check below then skips root-list
                    // processing without raising an error.
                    List rootList = sourceweb.GetList(sourceweb.RootFolderUrl());
                    if (rootList != null)
                    {
                        this.ProcessList(rootList, destinationWeb, sourceweb, doesWebCreated, true, false);
                    }
                }

                // Both workflow collections are emptied before the export request is issued, so
                // whatever the export records into them starts from an empty set.
                this._processedWorkflowTaskListCollection.Clear();
                this._processedWorkflowHistorylistCollection.Clear();
                // The handler holds this runner and both webs, which lets the request manager call
                // back into this instance while it performs the list export.
                var listHandler = new ListExportHandler(this, sourceweb, destinationWeb, doesWebCreated);
                sourceweb.RequestManager.Request(RequestType.ListExport, listHandler, false, "");

                //Tracking Lookup Entry List - Start
                if (_listWithLookupColumns != null && _listWithLookupColumns.Count > 0 && this.CanProceed)
                {
                    // Second pass over the lists that have lookup columns, keyed by source list.
                    // Each list gets its own try/catch/finally, so an exception in one list is
                    // logged and the loop moves on to the next, and EndExportProcess runs after
                    // every list, including those left through continue.
                    foreach (var list in _listWithLookupColumns.Keys)
                    {
                        try
                        {
                            // The shared _action* fields and _canProceedItemMigration are reset
                            // here for each list, because TrackImportProcess reads whatever values
                            // they hold when it is called.
                            _sourceList = list;
                            _canProceedItemMigration = true;
                            _actionName = XPlicaListManagement15.r.ffu();
                            _actionResult = 0;
                            _actionSource = _sourceList.RootFolderUrl();
                            _actionSourceItemName = _sourceList.Title;
                            _actionDestination = destinationWeb.Url;
                            // Resolves the destination counterpart of this source list. A null
                            // result takes the else branch further down, which records an error
                            // and skips the list.
                            _destinationList = GetAssociateDestinationList(destinationWeb, list, false);
                            isFirstListProcessed = true;
                            if (_sourceList != null && _destinationList != null)
                            {
                                // Updates navigation links that point at the source list's root
                                // folder so they point at the destination list's root folder.
                                UpdateNavigationLink(_sourceList.Parent, _destinationList.Parent, _sourceList.RootFolderUrl(), _destinationList.RootFolderUrl());

                                _sourcePath = _sourceList.RootFolderUrl();
                                _destinationPath = _destinationList.RootFolderUrl();
                                // Both lists are loaded with the full list-view query and given
                                // the same date and time formats from the lookup settings, so
                                // values read from the source and written to the destination use
                                // matching formats.
                                _sourceList.LoadProperty(UserIDQueryType.FullQueryOnListView);
                                _destinationList.LoadProperty(UserIDQueryType.FullQueryOnListView);
                                _sourceList.SetCalendarType(_taskSettings.Lookup.DateFormat);
                                _sourceList.SetTimeFormat(_taskSettings.Lookup.TimeFormat);

                                _destinationList.SetCalendarType(_taskSettings.Lookup.DateFormat);
                                _destinationList.SetTimeFormat(_taskSettings.Lookup.TimeFormat);
                                // CAMLSettings is filled from the source list before PrepareExport
                                // and Export run.
                                CAMLSettings.sourceWeb = _sourceList.Parent;
                                CAMLSettings.BaseType = _sourceList.GetListType();
                                CAMLSettings.SourceListTimeZone = _sourceList.GetServerTimeZone();
                                var contentTypeMigrationOption = _columnMappingSettings.MetadataSettings.FileContentTypeOption;


                                // Refreshes the web details cache through _x64updater, but only
                                // when the source list belongs to a publishing site.
                                if (isFirstListProcessed)
                                {
                                    if (_sourceList.IsPublishingSite())
                                    {
                                        this.WebDetailsCache(this._taskSettings, _x64updater, true);
                                        isFirstListProcessed = false;
                                    }
                                }




                                // The outer test passes when the updater is missing or cannot
                                // update system metadata, and the inner test additionally requires
                                // it to exist. Together they block item migration only in this
                                // case: the updater exists but cannot update system metadata, the
                                // destination is SP2013 or older, the source is exactly SP2013,
                                // the file or folder content type option is FromSource, and the
                                // source list is on a publishing site.
                                if (_x64updater == null || !_x64updater.CanUpdateSystemMetadata)
                                {
                                    if (_destinationList.Parent.GetSPVersion().ProductVersion <= SPVersionFamily.SP2013 && _x64updater != null && !_x64updater.CanUpdateSystemMetadata && _sourceList.Parent.GetSPVersion().ProductVersion == SPVersionFamily.SP2013)
                                    {
                                        if (_columnMappingSettings.MetadataSettings.FileContentTypeOption == ContentTypeOptions.FromSource || _columnMappingSettings.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.FromSource)
                                        {
                                            if (_sourceList.IsPublishingSite())
                                            {

                                                _actionResult = -1;
                                                _actionSourceBaseURL = _sourceList.RootFolderUrl();
                                                _actionDestinationBaseURL = _destinationList.RootFolderUrl();
                                                _actionStatus = XPlicaListManagement15.r.fgc();
                                                _actionSorceItemID = (_sourceList.Id.ToString());
                                                // Remarks are filled only when the destination is
                                                // exactly SP2013. An older destination that reached
                                                // this branch gets empty remarks.
                                                if (_destinationList.Parent.GetSPVersion().ProductVersion == SPVersionFamily.SP2013 && (_x64updater == null || !_x64updater.CanUpdateSystemMetadata))
                                                {
                                                    _actionRemarks = XPlicaListManagement15.r.ffa();
                                                    _remarksBehindReverting = XPlicaListManagement15.r.ffa();
                                                }
                                                else
                                                {
                                                    _actionRemarks = "";
                                                    _remarksBehindReverting = "";
                                                }

                                                // With item migration blocked, PrepareExport is
                                                // skipped and the error counted here is not counted
                                                // again. The list then falls into the no-cache
                                                // branch below, which reports it with
                                                // _remarksBehindReverting.
                                                _canProceedItemMigration = false;


                                                _entryListErrors++;
                                                TrackImportProcess();
                                                

                                            }

                                        }
                                    }
                                }
                               


                                // The previous list's cache is disposed and cleared first, so the
                                // _listCache checks below only see a cache that PrepareExport
                                // built for this list, or null.
                                if (_listCache != null)
                                {
                                    _listCache.Dispose();
                                    _listCache = null;
                                }
                                if (_canProceedItemMigration)
                                {
                                    PrepareExport(true, destinationWeb, false);
                                }
                               

                                // Items are exported only when PrepareExport left a cache and
                                // migration was not blocked. Every other outcome is reported in
                                // the else branch.
                                if (_listCache != null && _canProceedItemMigration)
                                {
                                    // When XPlica created the destination list, a success row is
                                    // tracked before the export starts: status index 2, result 1,
                                    // and one more completed list. The status text depends on
                                    // whether the list had been deleted.
                                    if (_isListCreatedByXPlica)
                                    {
                                        if (_isListDeleted)
                                        {
                                            _actionStatus = XPlicaListManagement15.r.fha();
                                        }
                                        else
                                        {
                                            _actionStatus = XPlicaListManagement15.r.ffz();
                                        }
                                        _actionStatusIndex = 2;
                                        _actionSourceItemName = _sourceList.Title;
                                        _actionDestinationItemName = _destinationList.Title;
                                        _actionResult = 1;
                                        _actionSource = _sourceList.RootFolderUrl();
                                        _actionDestination = _destinationList.RootFolderUrl();
                                        _entryListCompleted++;
                                        TrackImportProcess();
                                    }

                                    // Content approval settings are reset before the
                                    // draft-required workaround reads the destination list's
                                    // state.
                                    ResetContentApprovalSettings();

                                    // Workaround for Content Approval - Start
                                    bool needToRevert = false;
                                    // For lists with server template 102 that do not require
                                    // drafts, drafts are switched on only for the duration of
                                    // Export. needToRevert remembers to switch them back.
                                    if (_destinationList.GetServerTemplate() == 102 && !_destinationList.GetDraftRequired())
                                    {
                                        _destinationList.SetDraftRequired(true); // workaround
                                        needToRevert = true;
                                    }
                                    // Workaround for Content Approval - End 
                                    Export(null, RemoteObjectType.None, _isListCreatedByXPlica);
                                    if (_destinationList != null && needToRevert) // Workaround for Content Approval - Revert to actualls state
                                    {
                                        // needToRevert is true at this point, so this passes false
                                        // and restores the setting read before the export.
                                        _destinationList.SetDraftRequired(!needToRevert);
                                        needToRevert = false;
                                    }
                                }
                                else
                                {
                                    // Reached when no cache was built or item migration was
                                    // blocked. A status is reported only for lists XPlica created
                                    // that exist on the destination, or for lists whose source
                                    // structure failed to be created.
                                    if (_isListCreatedByXPlica)
                                    {
                                        // If the created list cannot be found on the destination,
                                        // the only action is a log entry; no tracking row is
                                        // written.
                                        if (_destinationList.Parent.DirectoryExists(_destinationList.RootFolderUrl(), _destinationList.Title, _destinationList.Parent.Url))
                                        {
                                            // A cache that failed to create the source structure
                                            // turns the list into an error. The error count goes
                                            // up by one and the completed count down by one, and
                                            // the remarks join the field creation error, a
                                            // separator text and any blocking remarks.
                                            if (_listCache != null && !_listCache.IsSourceStructureCreated)
                                            {
                                                _actionStatus = XPlicaListManagement15.r.ffb();
                                                _actionStatusIndex = -2;
                                                _actionRemarks = _listCache.FieldCreationError + XPlicaListManagement15.r.ffe() + _remarksBehindReverting;
                                                _actionSourceItemName = "";
                                                _actionDestinationItemName = "";
                                                _actionResult = -1;
                                                _actionSource = _sourceList.RootFolderUrl();
                                                _actionDestination = _destinationList.RootFolderUrl();
                                                _entryListErrors++;
                                                _entryListCompleted--;
                                                TrackImportProcess();
                                            }
                                            else if (!_canProceedItemMigration)
                                            {
                                                _actionStatus = XPlicaListManagement15.r.fgf();
                                                _actionRemarks = _remarksBehindReverting;
                                                _actionSourceItemName = "";
                                                _actionDestinationItemName = "";
                                                _actionResult = -1;
                                                _actionSource = _sourceList.RootFolderUrl();
                                                _actionDestination = _destinationList.RootFolderUrl();
                                                TrackImportProcess();
                                            }
                                        }
                                        else
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.r.fa(), XPlicaListManagement15.r.fgd(), XPlicaListManagement15.r.ffk());
                                        }
                                    }
                                    else if (_listCache != null && !_listCache.IsSourceStructureCreated)
                                    {
                                        _actionStatus = XPlicaListManagement15.r.ffl();
                                        _actionRemarks = _listCache.FieldCreationError;
                                        _actionSourceItemName = "";
                                        _actionDestinationItemName = "";
                                        _actionResult = -1;
                                        _actionSource = _sourceList.RootFolderUrl();
                                        _actionDestination = _destinationList.RootFolderUrl();
                                        _entryListErrors++;
                                        TrackImportProcess();
                                    }
                                }
                            }
                            else
                            {
                                // A missing source list is tracked with result -700. The status is
                                // then replaced before TrackListItemProcessCount, so the task
                                // details and the item count record different status texts.
                                if (_sourceList == null)
                                {
                                    _actionResult = -700;
                                    _actionStatus = XPlicaListManagement15.r.ffm();
                                    _entryListErrors++;
                                    TrackImportProcess();
                                    TrackTaskProcessDetails();
                                    _actionStatus = XPlicaListManagement15.r.fgh();
                                    TrackListItemProcessCount();

                                    continue;
                                }
                                else if (_destinationList == null)
                                {
                                    _actionSourceBaseURL = _sourceList.RootFolderUrl();
                                    _actionSource = _sourceList.RootFolderUrl();
                                    _actionSourceItemName = _sourceList.Title;
                                    _actionSourceFileVersion = XPlicaListManagement15.r.fp();
                                    _actionDestinationItemName = "";
                                    _actionDestinationBaseURL = destinationWeb.Url;
                                    _actionDestinationFileVersion = XPlicaListManagement15.r.fp();
                                    _actionSorceItemID = (_sourceList.Id.ToString());
                                    // The first branch also probes for a directory named after the
                                    // source list title on the destination web.
                                    if (hasTrackedSourceListItemInfo)
                                    {
                                        destinationWeb.DirectoryExists("", _sourceList.Title, destinationWeb.Url);
                                        _actionResult = -1;
                                    }
                                    else
                                    {
                                        _actionResult = 2;
                                    }

                                    _actionStatusIndex = -2;
                                    _actionStatus = XPlicaListManagement15.r.fgf();
                                    if (_x64updater != null && !_x64updater.CanUpdateSystemMetadata && destinationWeb.GetSPVersion().ProductVersion == SPVersionFamily.SP2013)
                                    {
                                        _actionRemarks = XPlicaListManagement15.r.fgg();
                                    }
                                    _entryListErrors++;
                                    TrackImportProcess();
                                    TrackTaskProcessDetails();
                                    TrackListItemProcessCount();

                                    // continue skips the required-field handling below, but the
                                    // finally block still calls EndExportProcess.
                                    continue;
                                }
                            }

                            // Fields recorded in _requiredFieldHandler are marked required again
                            // on the destination list after the export. The collection is then
                            // cleared, so the next list does not repeat them.
                            if (_requiredFieldHandler != null && _requiredFieldHandler.Count > 0 && _destinationList != null)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.r.fa(), XPlicaListManagement15.r.fgd(), Resources.ReqdFldLog);
                                foreach (string fieldID in _requiredFieldHandler)
                                {
                                    // new Guid throws FormatException on a malformed ID. The catch
                                    // below logs it, and the remaining IDs are neither applied nor
                                    // cleared for this list.
                                    _destinationList.GetField(new Guid(fieldID)).SetRequire(true);
                                }
                                _requiredFieldHandler.Clear();
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.r.fa(), XPlicaListManagement15.r.fgd(), new object[] { XPlicaListManagement15.r.ffn(), ex.Message });
                        }
                        finally
                        {
                            // Runs after every lookup list, whether the body finished, continued
                            // or threw.
                            EndExportProcess();
                        }
                    }
                }

                //Tracking Lookup Entry List - ENd

                if (destinationWeb != null && sourceweb != null && _webPartsToRetry != null && _webPartsToRetry.Count > 0)
                {
                    // Retry pass for web parts queued in _webPartsToRetry, run only when both webs
                    // exist and the queue is non-empty.
                    try
                    {

                        ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.r.fa(), XPlicaListManagement15.r.fgd(), Resources.ClientProcessReQuery);

                        // ProcessWebPart sits outside the inner try blocks. If it throws, the
                        // outer catch logs the error and the remaining queued web parts are not
                        // retried.
                        foreach (WebpartInfo item in _webPartsToRetry)
                        {
                            var webPartId = string.Empty;
                            // webPartId starts empty and is filled through ref. An empty result
                            // skips both the ID propagation and the list item update below.
                            destinationWeb.ProcessWebPart(item.Url, item.WebPart, sourceweb, ref webPartId);


                            try
                            {
                                // Copies the new ID to every queued entry whose URL matches,
                                // ignoring case, and whose web part is a form web part, including
                                // the current entry. For example, two queued entries for the same
                                // page written in different letter case both receive the ID.
                                foreach (var itemtosetID in _webPartsToRetry)
                                {
                                    if (string.Equals(item.Url, itemtosetID.Url, StringComparison.InvariantCultureIgnoreCase) && !string.IsNullOrEmpty(webPartId))
                                    {
                                        if (itemtosetID.WebPart.IsFormWebPart())
                                        {
                                            itemtosetID.WebPart.SetID(webPartId);
                                        }
                                    }
                                }

                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.r.fgi(), XPlicaListManagement15.r.fgj(), ex.Message);
                            }

                            try
                            {

                                // The destination list item is updated only for form web parts
                                // with a new ID, and only on destinations newer than SP2013.
                                if (item.WebPart.IsFormWebPart() && (!string.IsNullOrEmpty(webPartId)) && (destinationWeb.GetSPVersion().ProductVersion > SPVersionFamily.SP2013))
                                {
                                    // The client context is created for the destination web URL
                                    // and disposed at the end of the using block.
                                    using (var destClient = _destinationRequestManager.NewClientContext(destinationWeb.Url))
                                    {
                                        destClient.Load(destClient.Web);
                                        Microsoft.SharePoint.Client.List spUri = destClient.Web.Lists.GetById(item.ListID);
                                        destClient.Load(spUri);
                                        destClient.ExecuteQuery();
                                        // The original versioning flags are saved and, if either
                                        // is on, both are turned off for the update. The finally
                                        // block below restores them from these saved values.
                                        bool Prevbool = false;
                                        bool PrevbooL = false;
                                        Prevbool = spUri.EnableVersioning;
                                        PrevbooL = spUri.EnableMinorVersions;
                                        if (Prevbool || PrevbooL)
                                        {
                                            spUri.EnableVersioning = false;
                                            spUri.EnableMinorVersions = false;
                                            spUri.Update();
                                            destClient.ExecuteQuery();
                                        }


                                        try
                                        {
                                        // GetFileByServerRelativeUrl takes a server-relative path,
                                        // so only the path part of item.Url is used, without
                                        // scheme and host.
                                        var uriName = new Uri(item.Url);
                                        var fileResult = destClient.Web.GetFileByServerRelativeUrl(uriName.LocalPath);

                                        destClient.Load(fileResult);
                                        destClient.Load(fileResult.ListItemAllFields);
                                        destClient.ExecuteQuery();
                                        DateTime dt = DateTime.Now;
                                        // Convert.ToDateTime returns DateTime.MinValue for a null
                                        // field value, and the DateTime.Now assigned just above is
                                        // always overwritten.
                                        dt = Convert.ToDateTime(fileResult.ListItemAllFields[XPlicaListManagement15.r.fmn()], CultureInfo.InvariantCulture);
                                        Microsoft.SharePoint.Client.ListItem listitem = fileResult.ListItemAllFields;
                                        // The new ID is written into one field. The date read
                                        // above is written back, and another field is assigned its
                                        // own current value, so both travel with the update
                                        // unchanged.
                                        listitem[XPlicaListManagement15.r.ffm()] = webPartId;
                                        listitem[XPlicaListManagement15.r.fmn()] = dt;
                                        listitem[XPlicaListManagement15.r.fmp()] = listitem[XPlicaListManagement15.r.fmp()];
                                        listitem.Update();
                                        // A failed update is logged on its own. The finally block
                                        // still restores the versioning settings.
                                        try
                                        {
                                            destClient.ExecuteQuery();
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.r.fgi(), XPlicaListManagement15.r.fgl(), ex.Message);
                                        }
                                        }
                                        finally
                                        {
                                        // The settings are restored only if they were changed,
                                        // which costs one more round trip to the server.
                                        if (Prevbool || PrevbooL)
                                        {
                                            spUri.EnableVersioning = Prevbool;
                                            spUri.EnableMinorVersions = PrevbooL;
                                            spUri.Update();
                                            destClient.ExecuteQuery();
                                        }
                                        }
                                    }
                                }

                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.r.fgi(), XPlicaListManagement15.r.fgk(), ex.Message);
                            }


                            try
                            {
                                // Links are rewritten only when the updater can update system
                                // metadata. The source web's path is replaced with the web part's
                                // URL.
                                if (_x64updater != null && _x64updater.CanUpdateSystemMetadata)
                                {
                                    var strsourceUrl = string.Empty;
                                    Uri oURI = new Uri(sourceweb.Url);
                                    strsourceUrl = oURI.LocalPath;
                                    // A path that is blank after trimming is replaced with a
                                    // resource value before ReplaceLinks is called.
                                    if (string.IsNullOrEmpty(strsourceUrl.Trim()))
                                    {
                                        strsourceUrl = XPlicaListManagement15.r.ftp();
                                    }
                                    if (strsourceUrl != null && strsourceUrl != string.Empty)
                                    {
                                        try
                                        {
                                            _x64updater.ReplaceLinks(strsourceUrl, item.Url);
                                        }
                                        catch (Exception ex)
                                        {
                                            ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.r.fgn(), XPlicaListManagement15.r.fgo(), ex.Message);
                                        }
                                    }
                                }

                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.r.fgn(), XPlicaListManagement15.r.fgp(), ex.Message);
                            }

                        }
                        // Logged only when the whole retry loop finishes without an exception
                        // escaping to the catch below.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.r.fa(), XPlicaListManagement15.r.fgd(), Resources.ClientProcessReQueryCompleted);
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.r.fa(), XPlicaListManagement15.r.fgq(), ex.Message);
                    }
                }

            }

            catch (Exception ex)
            {
                // Catches anything not handled by the inner blocks, including failures in the
                // root-list step or the bulk export request, so the lookup pass and the retry pass
                // after the failure point are skipped.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.r.fa(), XPlicaListManagement15.r.fgd(), ex.Message);
            }
            return ProcessState.None;
        }
        /// <summary>
        /// Walks the lookup fields of a hidden list depth-first so the lists it depends on are
        /// processed before it. A lookup target is handled only if the destination has no list with
        /// its title and it has not been migrated yet. Its URL is added to
        /// _dependentLookUpHiddenLists before the recursion and never removed, so a cycle such as A
        /// looking up B and B looking up A stops when B's lookup back to A finds A already in the
        /// set. After ProcessList, the URL is recorded in _migratedLookUpHiddenLists.
        /// </summary>
        private void EnumerateLookUpListForHidden(List hiddenList, Web sWeb, Web dWeb, bool doesWebCreated)
        {
            try
            {
                // Keeps fields of either of the two lookup type names, compared ignoring case, and
                // excludes system-reserved fields.
                var lookUpColumns = from SPField f in hiddenList.GetFields().Cast<SPField>()
                                    where
                                      (string.Equals(f.Type, XPlicaListManagement15.r.bda(), StringComparison.InvariantCultureIgnoreCase) || string.Equals(f.Type, XPlicaListManagement15.r.bdc(), StringComparison.InvariantCultureIgnoreCase))
                                      && !f.IsSystemReservedField()
                                    select f;
                var lookups = lookUpColumns.Distinct();
                foreach (var item in lookups)
                {
                    try
                    {
                        string lookUpListName = string.Empty;
                        string lookupListUrl = item.LookupList();
                        var fieldId = item.GetID();
                        string destinationFolder = string.Empty;
                        // A lookup URL that lacks the expected prefix is wrapped with a prefix and
                        // a suffix, so the same target is compared in one form against both
                        // tracking sets.
                        if (!lookupListUrl.StartsWith(XPlicaListManagement15.r.bcp()))
                        {
                            lookupListUrl = XPlicaListManagement15.r.bcp() + lookupListUrl + XPlicaListManagement15.r.bdq();
                        }
                        // Skips lookups that point back at this list, comparing its root folder
                        // URL with the upper-cased lookup URL, as well as targets already in the
                        // dependency chain.
                        if (string.Equals(hiddenList.RootFolderUrl(), lookupListUrl.ToUpper()) || _dependentLookUpHiddenLists.Contains(lookupListUrl))
                        {
                            continue;
                        }
                        List lookUpList = sWeb.GetLookUpListByURI(lookupListUrl);
                        if (lookUpList != null)
                        {
                            lookUpListName = lookUpList.Title;
                            var lookupListfolderPath = lookUpList.RootFolderUrl();
                            // The destination is checked by list title, while the migrated set is
                            // keyed by lookup URL.
                            if (dWeb.GetList(lookUpListName) == null && !_migratedLookUpHiddenLists.Contains(lookupListUrl))
                            {
                                _dependentLookUpHiddenLists.Add(lookupListUrl);
                                EnumerateLookUpListForHidden(lookUpList, sWeb, dWeb, doesWebCreated);
                                ProcessList(lookUpList, dWeb, sWeb, doesWebCreated, true, false);
                                _migratedLookUpHiddenLists.Add(lookupListUrl);
                            }

                        }
                    }
                    catch (Exception ex)
                    {
                        // A failure on one lookup field is logged, and the remaining fields are
                        // still examined.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.r.fa(), XPlicaListManagement15.r.fgd(), ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                // Catches failures in reading the list's fields. In that case no dependency of
                // this list is processed.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(XPlicaListManagement15.r.fa(), XPlicaListManagement15.r.fgd(), ex.Message);
            }
        }
        #endregion Migration Helpers
    }
}
