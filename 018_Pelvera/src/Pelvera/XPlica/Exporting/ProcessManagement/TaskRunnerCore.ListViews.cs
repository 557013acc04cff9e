/*
 * Prepares list items for import or update and migrates list views from a source SharePoint list
 * to a destination list. The run reports through state that the partial class shares: `_action*`
 * fields describe the current entry, `TrackImportProcess` records one log row from them, and
 * `UpdateRunnerUI` shows progress. `MigrateListViews` is the view entry point and resets the view
 * counters first. It then runs `CreateListViews` for views the list cache marks for creation, and
 * `BeginUpdateListViews` for views it marks for update. Under the Overwrite option it finally
 * copies the source list's quick-launch setting onto the destination list. The two item methods
 * build the status and remarks text for one item and return whether the caller may go on with it.
 */
using System;
using System.Collections.Generic;
using System.IO.Compression;
using System.Linq;
using System.Windows.Forms;
using DocumentFormat.OpenXml.Packaging;
using DocumentFormat.OpenXml.Wordprocessing;
using M = Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.WorkflowServices;
using Pelvera.DMS;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application;
using ErrorLog = Pelvera.Windows.Application.Logging.ErrorLog;
using Pelvera.Windows.Application.Logging.EventLog;
using Pelvera.Windows.Application.Logging.TextLog;
using Pelvera.Windows.Application.Security;
using Pelvera.Windows.Database;
using Pelvera.Windows.Resource;
using Pelvera.Windows.Security;
using Pelvera.Windows.Serialization;
using Pelvera.Windows.Threading;
using Pelvera.Windows.UserInterface;
using Pelvera.Windows.UserInterface.Combination;
using Pelvera.Windows.UserInterface.Controls;
using Pelvera.XPlica;
using Pelvera.XPlica.DMS;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.XPlica.Exporting;
using Item = Pelvera.SharePoint.Remoting.SPListItem;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, ITaskRunner
    {
        #region Item
        /// <summary>
        /// Fills the shared action fields for one item about to be imported and turns the metadata
        /// error flags set by `AssignMetadata` into status and remark text. The result depends only
        /// on `CanAllowToImport` after those steps. When it is true, the item is logged and shown
        /// in the UI, and the method returns false. Otherwise it returns true and nothing is logged
        /// here.
        /// </summary>
        private bool PrepareListItemImport(Item item, string absoluteSourceFilePath, double innerProcessIndex)
        {
            // `InitializeFileImport` runs after the timestamp and before any other field is set,
            // so the values written below are not cleared by it.
            _actionTime = DateTime.Now;
            InitializeFileImport();
            // The destination is the target absolute URL with the item's relative path appended,
            // unless the item reports that it has no URL, in which case only the absolute URL is
            // kept.
            _actionDestination = item.GetTargetAbsoluteURL() + (item.HasNoURL() ? string.Empty : item.GetTargetRelativePath());
            _isFileAlreadyExist = item.GetExistStatus();

            // The destination version is read only when the item already exists at the target, so
            // a new item keeps whatever `InitializeFileImport` left in that field.
            if (_isFileAlreadyExist)
                _actionDestinationFileVersion = item.GetDestinationItemVersion().ToString();

            // `AssignMetadata` must run before the checks below, because they read the metadata
            // error flags and descriptions it sets. The rule flag is then forced to true for the
            // rest of the method.
            AssignMetadata(item, absoluteSourceFilePath);
            _doesRuleAllowToImport = true;

            // With an empty status and `CanAllowToImport` true, the item gets the list-column-rule
            // message, status index -5 and result -10, and one entry error is counted. A second
            // count can follow at the end of the method.
            if (CanAllowToImport && this._actionStatus == "")
            {
                this._actionStatusIndex = -5;
                this._actionResult = -10;
                this._actionStatus = ResourceHelper.ErrorMetadataListColumnRuleBrokenMessage;
                this._entryItemErrors++;
            }
            // Runs only when metadata failed, no matching metadata entry was found and a metadata
            // table is loaded. The chosen reason is put in front of any description already
            // collected.
            if (this._isMetadataError && this._isMetatdataEntryAvailable == false && this._metadataTable != null)
            {
                // The rule flag was set true above, so the item-does-not-exist text is chosen only
                // when a mandatory-field or system-user error is flagged. Otherwise the
                // entry-not-found text is used.
                if (_doesRuleAllowToImport == false || _isMandatoryMetadataError || _isSystemUsersError)
                {
                    this._metadataErrorDescription = this.AppendActionString(ResourceHelper.ErrorMetadataExtractionFailedSourceItemDoesNotExist, _metadataErrorDescription);
                }
                else
                {
                    this._metadataErrorDescription = this.AppendActionString(ResourceHelper.ErrorMetadataExtractionFailedSourceMetadataEntryNotFound, _metadataErrorDescription);
                }
            }

            // Status messages build up in order, system users first and then mandatory fields. If
            // the status is empty, the result becomes -10 and the message starts the text.
            // Otherwise the error separator goes first. Example: with an empty status and both
            // errors set, the status ends as the system-user message, the separator and the
            // mandatory-field message, with index -5.
            if (this._isSystemUsersError)
            {

                // An empty status means no earlier error marked this item, so the result code is
                // set here. When the status is not empty, the earlier result code is left as it
                // is.
                if (this._actionStatus == "")
                {
                    this._actionStatusIndex = 0;
                    this._actionResult = -10;
                    this._actionStatus = "";
                }
                else
                {
                    this._actionStatus += ResourceHelper.ActionStatusErrorConcat;
                }
                this._actionStatusIndex = -5;
                this._actionStatus += ResourceHelper.ErrorMetadataSystemUserInvalidMessage;
            }

            // Same pattern as the system-user block. When both flags are set, the mandatory-field
            // text follows the separator after the system-user text.
            if (this._isMandatoryMetadataError)
            {
                if (this._actionStatus == "")
                {
                    this._actionStatusIndex = 0;
                    this._actionResult = -10;
                    this._actionStatus = "";
                }
                else
                {
                    this._actionStatus += ResourceHelper.ActionStatusErrorConcat;
                }
                this._actionStatusIndex = -5;
                this._actionStatus += ResourceHelper.ErrorMetadataMandatoryFieldIssueMessage;
            }

            // This branch records the item instead of handing it back, and it returns false.
            // Remarks are built in a fixed order: metadata extraction, created-by, modified-by,
            // created-date, modified-date, content type and content approval.
            if (this.CanAllowToImport)
            {
                if (this._isMetadataError == true)
                {
                    // `TrackTaskProcessDetails` is called at most once per run of extraction
                    // errors. `_doesContainMetadataExtractionError` stays true after the first
                    // call, and the call needs a metadata entry to exist.
                    if (!this._doesContainMetadataExtractionError && _isMetatdataEntryAvailable)
                    {
                        this._doesContainMetadataExtractionError = true;
                        this.TrackTaskProcessDetails();
                    }
                    // The metadata activity log is written only when there is a description to
                    // report. The same text goes into the remarks after the extraction-failed
                    // prefix.
                    if (!string.IsNullOrEmpty(_metadataErrorDescription))
                    {
                        TrackMetadataErrorActivityLog(_metadataRow, _metadataErrorDescription);
                        this._actionRemarks = this.AppendActionString(this._actionRemarks, ResourceHelper.LogGridMetadataExtractionFailedByReason + _metadataErrorDescription);
                    }
                }
                // Each of the four created/modified descriptions is added only when its flag is
                // also set. A single space goes in first when the remarks already hold text that
                // does not end in a space, so adjacent messages do not run together.
                if (!string.IsNullOrEmpty(_createdByErrorDescription) && _isCreatedByError)
                {
                    if (this._actionRemarks != string.Empty && !this._actionRemarks.EndsWith(ResourceHelper.CharacterSpace))
                        this._actionRemarks += ResourceHelper.CharacterSpace;

                    this._actionRemarks += _createdByErrorDescription;
                }
                if (!string.IsNullOrEmpty(_modifiedByErrorDescription) && _isModifiedByError)
                {
                    if (this._actionRemarks != string.Empty && !this._actionRemarks.EndsWith(ResourceHelper.CharacterSpace))
                        this._actionRemarks += ResourceHelper.CharacterSpace;

                    this._actionRemarks += _modifiedByErrorDescription;
                }
                if (!string.IsNullOrEmpty(_createdDateErrorDescription) && _isCreatedDateError)
                {
                    if (this._actionRemarks != string.Empty && !this._actionRemarks.EndsWith(ResourceHelper.CharacterSpace))
                        this._actionRemarks += ResourceHelper.CharacterSpace;

                    this._actionRemarks += _createdDateErrorDescription;
                }
                if (!string.IsNullOrEmpty(_modifiedDateErrorDescription) && _isModifiedDateError)
                {
                    if (this._actionRemarks != string.Empty && !this._actionRemarks.EndsWith(ResourceHelper.CharacterSpace))
                        this._actionRemarks += ResourceHelper.CharacterSpace;

                    this._actionRemarks += _modifiedDateErrorDescription;
                }
                // Content-type text uses the error separator instead of a space, under the same
                // condition: remarks are not empty and do not already end in a space.
                if (_isContentTypeError == true)
                {
                    if (this._actionRemarks != string.Empty && !this._actionRemarks.EndsWith(ResourceHelper.CharacterSpace))
                        this._actionRemarks += ResourceHelper.ActionStatusErrorConcat;

                    this._actionRemarks += ResourceHelper.ErrorContentTypeMessage + _contentTypeErrorDescription;
                }
                if (_contentApprovalStatusErrorDescription != "")
                {
                    this._actionRemarks = this.AppendActionString(this._actionRemarks, ResourceHelper.ErrorContentApprovalWorkflowFailMigrationMessage + _contentApprovalStatusErrorDescription);
                }

                // The destination item name is cleared, so the log row written below for this item
                // carries no destination name.
                this._actionDestinationItemName = "";

                // `innerProcessIndex` is added to the shared progress counter before the row is
                // tracked and the UI refreshed, so the UI shows progress that includes this item.
                this.ProcessIndex += innerProcessIndex;
                this.TrackImportProcess();
                this.UpdateRunnerUI(this._actionName, _index, UIUpdateState.Migration);
                // This is a second entry-error count, on top of any count from the rule-broken
                // block. Example: an empty status with a mandatory-field error adds two to
                // `_entryItemErrors`.
                if (_isSystemUsersError || _isMandatoryMetadataError)
                    _entryItemErrors++;
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Same preparation as the import method, applied to an item that already exists and is
        /// being updated. The differences are listed at the lines below. It returns false after
        /// logging when system-user errors are flagged or `CanAllowToImport` is true, and true
        /// otherwise.
        /// </summary>
        private bool PrepareListItemUpdate(Item item, string absoluteSourceFilePath, double innerProcessIndex)
        {
            _actionTime = DateTime.Now;
            InitializeFileImport();
            // Unlike the import path, the relative path is not appended here; the destination is
            // only the target absolute URL.
            _actionDestination = item.GetTargetAbsoluteURL();
            _isFileAlreadyExist = item.GetExistStatus();

            if (_isFileAlreadyExist)
                _actionDestinationFileVersion = item.GetDestinationItemVersion().ToString();

            AssignMetadata(item, absoluteSourceFilePath);
            _doesRuleAllowToImport = true;

            // Same rule-broken marking as in the import method: result -10, index -5 and one entry
            // error when the status is still empty.
            if (CanAllowToImport && this._actionStatus == "")
            {
                this._actionStatusIndex = -5;
                this._actionResult = -10;
                this._actionStatus = ResourceHelper.ErrorMetadataListColumnRuleBrokenMessage;
                this._entryItemErrors++;
            }

            // For updates the fallback reason is the entry-is-missing text, and the rule flag
            // plays no part in the choice.
            if (this._isMetadataError && this._isMetatdataEntryAvailable == false && this._metadataTable != null)
            {
                if (_isMandatoryMetadataError || _isSystemUsersError)
                {
                    this._metadataErrorDescription = this.AppendActionString(ResourceHelper.ErrorMetadataExtractionFailedSourceItemDoesNotExist, _metadataErrorDescription);
                }
                else
                {
                    this._metadataErrorDescription = this.AppendActionString(ResourceHelper.ErrorMetadataExtractionFailedSourceMetadataEntryIsMissing, _metadataErrorDescription);
                }
            }

            // Status text builds up in the same order and with the same result codes as in the
            // import method.
            if (this._isSystemUsersError)
            {

                if (this._actionStatus == "")
                {
                    this._actionStatusIndex = 0;
                    this._actionResult = -10;
                    this._actionStatus = "";
                }
                else
                {
                    this._actionStatus += ResourceHelper.ActionStatusErrorConcat;
                }
                this._actionStatusIndex = -5;
                this._actionStatus += ResourceHelper.ErrorMetadataSystemUserInvalidMessage;
            }

            if (this._isMandatoryMetadataError)
            {
                if (this._actionStatus == "")
                {
                    this._actionStatusIndex = 0;
                    this._actionResult = -10;
                    this._actionStatus = "";
                }
                else
                {
                    this._actionStatus += ResourceHelper.ActionStatusErrorConcat;
                }
                this._actionStatusIndex = -5;
                this._actionStatus += ResourceHelper.ErrorMetadataMandatoryFieldIssueMessage;
            }

            // A system-user error alone is enough to log the item and return false, even when
            // `CanAllowToImport` is false.
            if (this._isSystemUsersError || this.CanAllowToImport)
            {
                if (this._isMetadataError == true)
                {
                    if (!this._doesContainMetadataExtractionError && _isMetatdataEntryAvailable)
                    {
                        this._doesContainMetadataExtractionError = true;
                        this.TrackTaskProcessDetails();
                    }
                    // Unlike the import path, the activity log and the remarks are written
                    // whenever `_isMetadataError` is set, even if the description is empty. The
                    // created/modified remarks are not added on this path.
                    this.TrackMetadataErrorActivityLog(_metadataRow, _metadataErrorDescription);
                    this._actionRemarks = this.AppendActionString(this._actionRemarks, ResourceHelper.LogGridMetadataExtractionFailedByReason + _metadataErrorDescription);
                }
                if (_isContentTypeError == true)
                {
                    if (this._actionRemarks != string.Empty && !this._actionRemarks.EndsWith(ResourceHelper.CharacterSpace))
                        this._actionRemarks += ResourceHelper.ActionStatusErrorConcat;

                    this._actionRemarks += ResourceHelper.ErrorContentTypeMessage + _contentTypeErrorDescription;
                }
                if (_contentApprovalStatusErrorDescription != "")
                {
                    this._actionRemarks = this.AppendActionString(this._actionRemarks, ResourceHelper.ErrorContentApprovalWorkflowFailMigrationMessage + _contentApprovalStatusErrorDescription);
                }
                // The destination item name is not cleared before tracking here, so the row
                // carries whatever that field held before.
                this.ProcessIndex += innerProcessIndex;
                this.TrackImportProcess();
                this.UpdateRunnerUI(this._actionName, _index, UIUpdateState.Migration);
                if (_isSystemUsersError || _isMandatoryMetadataError)
                    _entryItemErrors++;
                return false;
            }
            else
            {
                return true;
            }
        }
        #endregion

        #region List Views
        /// <summary>
        /// Entry point for view migration of the current list. The order is fixed: reset counters,
        /// create views, update or ignore existing views, then copy the quick-launch setting under
        /// the Overwrite option.
        /// </summary>
        private void MigrateListViews()
        {
            // The four counters are zeroed here and raised only by the create and update methods,
            // so after this call they hold the totals for this list alone.
            this._totalViews = 0;
            this._viewsIgnored = 0;
            this._viewsOverwritten = 0;
            this._viewsCreated = 0;

            // The starting message is shown only when all views are exported. A failure while
            // reading the source title or updating the UI is swallowed, so it cannot stop the
            // migration.
            if (_taskSettings.Metadata.ExportSharePointViews == ExportSharePointViewsOptions.ExportAll)
            {
                try
                {
                    this._actionName = ResourceHelper.LogMessageBeginMigratingViewsforList + _sourceList.GetTitle() + ResourceHelper.DotKeyword;
                    this.UpdateRunnerUI(this._actionName, _index, UIUpdateState.Migration);
                }
                catch (Exception)
                {
                }
            }

            // Creation runs before updating. Both methods write the same shared action fields and
            // counters, and each tracks its own rows.
            CreateListViews();
            BeginUpdateListViews();

            if (_taskSettings.Metadata.viewOption == Model.MetadataSettings.ExistingViewSettingsOptions.Overwrite)
            {
                try
                {
                    // The quick-launch copy runs only when the destination web base URL has more
                    // than one path segment. In that case the request manager is switched to site
                    // mode before a client context is opened on its base URL.
                    if (_destinationList.GetRequestManager().GetWebBaseUrl().GetAbsPathSegments().Count() > 1)
                    {
                        _destinationList.GetRequestManager().SetIsSite(true);
                        using (var destinationContext = _destinationRequestManager.GetClientContext(_destinationList.GetRequestManager().GetBaseURL()))
                        {
                            var Web = destinationContext.Web;
                            // The web is loaded and the query executed before the list lookup, so
                            // the list is fetched through a context that has already reached the
                            // server.
                            destinationContext.Load(Web);
                            destinationContext.ExecuteQuery();

                            var targetlist = Web.Lists.GetByTitle(_destinationList.GetTitle());
                            destinationContext.Load(targetlist);
                            // Only `OnQuickLaunch` is taken from the source list. `Update`
                            // together with the second `ExecuteQuery` sends that one change to the
                            // server.
                            targetlist.OnQuickLaunch = _sourceList.GetOnQuickLaunch();

                            targetlist.Update();
                            destinationContext.ExecuteQuery();
                        }
                    }
                }
                catch (Exception ae)
                {
                    // Any failure in the quick-launch step is written to the error log and not
                    // rethrown, so view migration still counts as finished.
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceHelper.SharepointExporterApp, ResourceHelper.ViewMigrationExceptionMessage, ResourceHelper.CategoryColon, ae.Message);
                }
            }
        }

        /// <summary>
        /// Handles each view that the list cache marks for creation. It builds the source and
        /// destination URLs, looks up the matching destination entry, queues web part details,
        /// updates navigation links and records one log row per view. Nothing runs unless all views
        /// are exported, the cache exists and it holds at least one view to create.
        /// </summary>
        private void CreateListViews()
        {
            // Declared outside the loop and assigned per view by the cache lookup. The finally
            // block reads it to decide whether the view is counted as created or ignored.
            ListDetailsCache.FilePathInformation destinationItem = null;
            string errorDescription = string.Empty;
            bool isError = false;
            Dictionary<string, string> destinationListViewUrlDictionary = new Dictionary<string, string>();
            try
            {
                if (_taskSettings.Metadata.ExportSharePointViews == ExportSharePointViewsOptions.ExportAll && _listCache != null &&
                    _listCache.DestinationListCreateViews.Count > 0)
                {
                    foreach (ListDetailsCache.FilePathInformation filePathInformation in _listCache.DestinationListCreateViews)
                    {
                        // Each view goes through its own try/finally, so a failure on one view
                        // still records a row for it and the loop moves on to the next.
                        string sourceTrimmedPath = filePathInformation.GetSharePointURL();
                        string destinationTrimmedPath = string.Empty;
                        try
                        {

                            this._totalViews++;
                            this._actionFileSize = "";
                            // For any platform other than SharePoint Online, the platform marker
                            // string is removed from the cached path. The remainder is then joined
                            // to the site base URL.
                            if (string.Equals(this._sourceList.GetSPPlatformInformation(), ResourceHelper.SharepointON) == false)
                            {
                                sourceTrimmedPath = sourceTrimmedPath.Replace(this._sourceList.GetSPPlatformInformation(), "");
                            }
                            // Joins base URL and path with exactly one slash. A path that already
                            // starts with a slash is appended as is; otherwise a slash is put
                            // between them. Example: base B and path Lists/A/v.aspx give
                            // B/Lists/A/v.aspx.
                            if (sourceTrimmedPath.StartsWith(ResourceHelper.PathForwardSlash))
                            {
                                this._actionSource = this._sourceList.GetRequestManager().GetBaseURL() + sourceTrimmedPath;
                            }
                            else
                            {
                                this._actionSource = this._sourceList.GetRequestManager().GetBaseURL() + ResourceHelper.PathForwardSlash + sourceTrimmedPath;
                            }
                            this._actionSourceBaseURL = this._sourceList.GetTargetAbsoluteURL();
                            this._actionSourceItemName = filePathInformation.GetItemName();
                            this._actionDestinationBaseURL = this._destinationList.GetTargetAbsoluteURL();
                            this._actionSorceItemID = this._sourceList.GetItemId().ToString();
                            isError = false;

                            this.UpdateRunnerUI(this._actionSource, _index, UIUpdateState.Migration);

                            // The related list cache maps the source view to its destination
                            // entry. A null result means no destination was found, and the finally
                            // block counts the view as ignored.
                            destinationItem = this._destinationList.GetRelatedListCache().GetDestinationList(filePathInformation);

                            if (destinationItem != null)
                            {
                                destinationTrimmedPath = destinationItem.GetSharePointURL();
                                if (string.Equals(this._destinationList.GetSPPlatformInformation(), ResourceHelper.SharepointON) == false)
                                {
                                    destinationTrimmedPath = destinationTrimmedPath.Replace(this._destinationList.GetSPPlatformInformation(), "");
                                }
                            }
                        }

                        catch (Exception ex)
                        {
                            // A failure while resolving the view is logged and its message kept in
                            // the remarks. The finally block still classifies the view and tracks
                            // it.
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceHelper.viewMigration_CreateListViewCatch, ResourceHelper.viewMigration_CreateListViewCatch_Write, ex.Message);
                            this._actionRemarks = ex.Message;
                        }
                        finally
                        {
                            // A view with no destination entry gets result -5 and the ignored
                            // status, and it is added to the ignored count.
                            if (destinationItem == null && isError == false)
                            {
                                this._viewsIgnored++;
                                this._actionResult = -5;
                                this._actionStatus = ResourceHelper.ErrorDestinationViewMigrationIgnored;
                            }
                            else if (isError == true && errorDescription != string.Empty)
                            {
                                this._viewsIgnored++;
                                this._actionResult = -5;
                                this._actionStatus = ResourceHelper.ErrorDestinationViewMigrationIgnored;
                                this._actionRemarks = errorDescription;
                            }
                            else
                            {
                                sourceTrimmedPath = sourceTrimmedPath.Replace(this._sourceList.GetTitle(), _destinationList.GetTitle());

                                // `GetLeftPart(UriPartial.Authority)` keeps only the scheme, host
                                // and port of the destination base URL. The destination path is
                                // therefore treated as server-relative and joined to them with one
                                // slash.
                                var destinationItemPath = new Uri(this._destinationList.GetRequestManager().GetBaseURL());
                                if (destinationTrimmedPath.StartsWith(ResourceHelper.PathForwardSlash, StringComparison.InvariantCultureIgnoreCase))
                                {
                                    this._actionDestination = destinationItemPath.GetLeftPart(UriPartial.Authority) + destinationTrimmedPath;
                                }
                                else
                                {
                                    this._actionDestination = destinationItemPath.GetLeftPart(UriPartial.Authority) + ResourceHelper.PathForwardSlash + destinationTrimmedPath;
                                }

                                try
                                {
                                    // Web part details are queued only when the collection exists.
                                    // A failure here is logged but does not stop navigation
                                    // updates or the counting for this view.
                                    if (_webPartDetails != null)
                                    {
                                        WebPartManager webPartdetail = new WebPartManager();
                                        webPartdetail.SourceList = this._sourceList;
                                        webPartdetail.TargetList = this._destinationList;
                                        webPartdetail.SourceURl = this._actionSource;
                                        webPartdetail.TargetUrl = this._actionDestination;
                                        _webPartDetails.Add(webPartdetail);
                                    }
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceHelper.viewMigration_UpdateListViewsImportCatch, ResourceHelper.viewMigration_UpdateListViewsImportCatchWrite, ex.Message);
                                }
                                // The navigation link update receives the full source and
                                // destination URLs built above, so it must run after they are set.
                                UpdateNavigationLink(_sourceList.ParentWeb, _destinationList.ParentWeb, _actionSource, _actionDestination);
                                this._actionDestinationItemName = filePathInformation.GetItemName();
                                // Result 3 is the default for a migrated view. It stays with the
                                // overwritten status when the cache also lists the view for
                                // overwriting. It changes to 1 with the created status only when
                                // the view is not listed for overwriting and item migration may
                                // proceed.
                                this._actionResult = 3;
                                if (_listCache.DestinationListOverwriteViews.Contains(filePathInformation))
                                {
                                    this._actionStatus = ResourceHelper.ErrorDestinationViewMigrationOverwrittenMessage;
                                }
                                else if (_canProceedItemMigration == true)
                                {
                                    this._actionResult = 1;
                                    this._actionStatus = ResourceHelper.ErrorDestinationViewMigrationCreatedMessage;
                                }
                                // Created and overwritten views both add to `_viewsCreated`.
                                this._viewsCreated++;
                            }
                            // Tracking in the finally block gives exactly one log row per view,
                            // whatever branch was taken.
                            this.TrackImportProcess();
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Catches failures outside the per-view handling, such as reading the cache or
                // settings. The remaining views are skipped and the error is logged.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceHelper.viewMigration_CreateListViewCatch, ResourceHelper.viewMigration_CreateListViewProcessViewFilePathInformationCatch, ex.Message);
            }
        }

        /// <summary>
        /// Chooses how existing destination views are handled. Under the Overwrite or Append
        /// options they are copied through `UpdateListViews`. Under any other option each cached
        /// view pair is only logged as ignored.
        /// </summary>
        private void BeginUpdateListViews()
        {
            try
            {
                if (_taskSettings.Metadata.viewOption == Model.MetadataSettings.ExistingViewSettingsOptions.Overwrite
                    || _taskSettings.Metadata.viewOption == Model.MetadataSettings.ExistingViewSettingsOptions.AppendSourceValuesToTheExistingValues)
                {
                    this.UpdateListViews();
                }
                else
                {
                    // On this path nothing is copied. Each pair only has its source and
                    // destination URLs built, web part details queued and an ignored row tracked.
                    if (_listCache.DestinationListUpdateViews.Count > 0)
                    {
                        foreach (KeyValuePair<ListDetailsCache.FilePathInformation, ListDetailsCache.FilePathInformation> thisItem in _listCache.DestinationListUpdateViews)
                        {
                            ListDetailsCache.FilePathInformation sourceItem = thisItem.Key;
                            string sourceTrimmedPath = thisItem.Key.GetSharePointURL();
                            this._actionFileSize = "";
                            if (string.Equals(this._sourceList.GetSPPlatformInformation(), ResourceHelper.SharepointON) == false)
                            {
                                sourceTrimmedPath = sourceTrimmedPath.Replace(this._sourceList.GetSPPlatformInformation(), "");
                            }
                            if (sourceTrimmedPath.StartsWith(ResourceHelper.PathForwardSlash))
                            {
                                this._actionSource = this._sourceList.GetRequestManager().GetBaseURL() + sourceTrimmedPath;
                            }
                            else
                            {
                                this._actionSource = this._sourceList.GetRequestManager().GetBaseURL() + ResourceHelper.PathForwardSlash + sourceTrimmedPath;
                            }
                            this._actionSourceBaseURL = this._sourceList.GetTargetAbsoluteURL();
                            this._actionSourceItemName = sourceItem.GetItemName();
                            this._actionDestinationBaseURL = this._destinationList.GetTargetAbsoluteURL();
                            this._actionSorceItemID = this._sourceList.GetItemId().ToString();
                            string destinationTrimmedPath = thisItem.Value.GetSharePointURL();
                            // Here the destination platform marker is removed without checking the
                            // platform first, unlike the source path above.
                            destinationTrimmedPath = destinationTrimmedPath.Replace(this._destinationList.GetSPPlatformInformation(), "");
                            if (destinationTrimmedPath.StartsWith(ResourceHelper.PathForwardSlash))
                            {
                                this._actionDestination = this._destinationList.GetRequestManager().GetBaseURL() + destinationTrimmedPath;
                            }
                            else
                            {
                                this._actionDestination = this._destinationList.GetRequestManager().GetBaseURL() + ResourceHelper.PathForwardSlash + destinationTrimmedPath;
                            }

                            try
                            {
                                if (_webPartDetails != null)
                                {
                                    WebPartManager webPartdetail = new WebPartManager();
                                    webPartdetail.SourceList = this._sourceList;
                                    webPartdetail.TargetList = this._destinationList;
                                    webPartdetail.SourceURl = this._actionSource;
                                    webPartdetail.TargetUrl = this._actionDestination;
                                    _webPartDetails.Add(webPartdetail);
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceHelper.viewMigration_UpdateListViewsImportCatch, ResourceHelper.viewMigration_UpdateListViewsImportCatchWrite, ex.Message);
                            }
                            this._actionDestinationItemName = sourceItem.GetItemName();
                            // Result 2 with the ignored message marks a view that already exists
                            // and was left as it was. Each such view adds one to `_viewsIgnored`.
                            this._actionResult = 2;
                            this._actionStatus = ResourceHelper.ErrorDestinationViewMigrationIgnoredMessage;

                            this._viewsIgnored++;
                            this.TrackImportProcess();
                        }
                    }

                }
            }
            catch (Exception ex)
            {
                // Any failure outside the web part step is logged under the view-process message,
                // and the remaining pairs are skipped.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceHelper.viewMigration_CreateListViewCatch, ResourceHelper.viewMigration_UpdateListViewsViewProcessCatch, ex.Message);
            }
        }

        /// <summary>
        /// Copies each source view onto its existing destination view and records the outcome as
        /// overwritten or failed. Like creation, it runs only when all views are exported and the
        /// cache holds views to update.
        /// </summary>
        private void UpdateListViews()
        {
            // The flag starts true and is cleared only in the catch block. In the finally block,
            // true therefore marks a view whose copy went through, and false marks a failure.
            bool isError = true;
            string errorDescription = string.Empty;
            try
            {
                if (_taskSettings.Metadata.ExportSharePointViews == ExportSharePointViewsOptions.ExportAll && _listCache != null && _listCache.DestinationListUpdateViews.Count > 0)
                {
                    foreach (var thisItem in _listCache.DestinationListUpdateViews)
                    {
                        ListDetailsCache.FilePathInformation sourceItem = thisItem.Key;
                        ListDetailsCache.FilePathInformation destinationItem = thisItem.Value;
                        string sourceTrimmedPath = thisItem.Key.GetSharePointURL();
                        string destinationTrimmedPath = string.Empty;
                        // The flag is reset for each pair, so a failure on one view does not mark
                        // the next one.
                        isError = true;
                        try
                        {
                            this._totalViews++;
                            this._actionFileSize = "";
                            if (string.Equals(this._sourceList.GetSPPlatformInformation(), ResourceHelper.SharepointON) == false)
                            {
                                sourceTrimmedPath = sourceTrimmedPath.Replace(this._sourceList.GetSPPlatformInformation(), "");
                            }
                            if (sourceTrimmedPath.StartsWith(ResourceHelper.PathForwardSlash))
                            {
                                this._actionSource = this._sourceList.GetRequestManager().GetBaseURL() + sourceTrimmedPath;
                            }
                            else
                            {
                                this._actionSource = this._sourceList.GetRequestManager().GetBaseURL() + ResourceHelper.PathForwardSlash + sourceTrimmedPath;
                            }
                            this._actionSourceBaseURL = this._sourceList.GetTargetAbsoluteURL();
                            this._actionSourceItemName = sourceItem.GetItemName();
                            this._actionDestinationBaseURL = this._destinationList.GetTargetAbsoluteURL();
                            this._actionSorceItemID = this._sourceList.GetItemId().ToString();
                            destinationTrimmedPath = thisItem.Value.GetSharePointURL();
                            if (string.Equals(this._destinationList.GetSPPlatformInformation(), ResourceHelper.SharepointON) == false)
                            {
                                destinationTrimmedPath = destinationTrimmedPath.Replace(this._destinationList.GetSPPlatformInformation(), "");
                            }
                            if (destinationTrimmedPath.StartsWith(ResourceHelper.PathForwardSlash))
                            {
                                this._actionDestination = this._destinationList.GetRequestManager().GetBaseURL() + destinationTrimmedPath;
                            }
                            else
                            {
                                this._actionDestination = this._destinationList.GetRequestManager().GetBaseURL() + ResourceHelper.PathForwardSlash + destinationTrimmedPath;
                            }
                            this.UpdateRunnerUI(this._actionSource, _index, UIUpdateState.Migration);
                            // `CopyFrom` is the step that writes the source view onto the
                            // destination entry. Everything before it only builds URLs and
                            // reports.
                            destinationItem.CopyFrom(sourceItem);

                            // A web part failure is handled in its own try, so it does not clear
                            // the flag or change a successful copy into a failure.
                            try
                            {
                                if (_webPartDetails != null)
                                {
                                    WebPartManager webPartdetail = new WebPartManager();
                                    webPartdetail.SourceList = this._sourceList;
                                    webPartdetail.TargetList = this._destinationList;
                                    webPartdetail.SourceURl = this._actionSource;
                                    webPartdetail.TargetUrl = this._actionDestination;
                                    _webPartDetails.Add(webPartdetail);
                                }
                            }
                            catch (Exception ex)
                            {
                                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceHelper.viewMigration_UpdateListViewsImportCatch, ResourceHelper.viewMigration_UpdateListViewsImportCatchWrite, ex.Message);
                            }
                        }
                        catch (Exception ex)
                        {
                            // The exception message is kept, and the failure branch below puts it
                            // into this view's remarks.
                            isError = false;
                            errorDescription = ex.Message;
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceHelper.viewMigration_CreateListViewCatch, ResourceHelper.viewMigration_UpdateListViewCatch, ex.Message);
                        }
                        finally
                        {
                            if (isError)
                            {
                                // The destination URL is rebuilt from the destination entry before
                                // navigation links are updated, using the same one-slash join as
                                // the source URL.
                                destinationTrimmedPath = destinationItem.GetSharePointURL();
                                if (string.Equals(this._sourceList.GetSPPlatformInformation(), ResourceHelper.SharepointON) == false)
                                {
                                    destinationTrimmedPath = destinationTrimmedPath.Replace(this._destinationList.GetSPPlatformInformation(), "");
                                }
                                if (destinationTrimmedPath.StartsWith(ResourceHelper.PathForwardSlash))
                                {
                                    this._actionDestination = this._destinationList.GetRequestManager().GetBaseURL() + destinationTrimmedPath;
                                }
                                else
                                {
                                    this._actionDestination = this._destinationList.GetRequestManager().GetBaseURL() + ResourceHelper.PathForwardSlash + destinationTrimmedPath;
                                }
                                // Navigation links are updated only for views that copied without
                                // error. Such a view gets result 3 with the success message and
                                // adds one to `_viewsOverwritten`.
                                UpdateNavigationLink(_sourceList.ParentWeb, _destinationList.ParentWeb, _actionSource, _actionDestination);
                                this._actionDestinationItemName = sourceItem.GetItemName();
                                this._actionResult = 3;
                                this._actionStatus = ResourceHelper.ErrorMetadataMigrationSuccessMessage;
                                this._viewsOverwritten++;
                            }
                            else
                            {
                                // A failed copy gets result -5, the view-fail status and the
                                // exception text as remarks, and it adds one to `_viewsIgnored`.
                                this._viewsIgnored++;
                                this._actionResult = -5;
                                this._actionDestinationItemName = sourceItem.GetItemName();
                                this._actionStatus = ResourceHelper.ErrorDestinationViewMigrationFail;
                                this._actionRemarks = errorDescription;
                            }
                            // One row is tracked per view pair in the finally block, on success
                            // and on failure alike.
                            this.TrackImportProcess();
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                // Catches failures that escape the per-view handling. The remaining views are
                // skipped and the error is logged.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceHelper.viewMigration_CreateListViewCatch, ResourceHelper.viewMigration_UpdateListViewCatch, ex.Message);
            }
        }
        #endregion
    }
}
