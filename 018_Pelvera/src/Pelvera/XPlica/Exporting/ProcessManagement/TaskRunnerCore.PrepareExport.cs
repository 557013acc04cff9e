/*
 * Prepares one list export for this task runner and rebuilds shared SharePoint state.
 * ResumeWorkflows re-enables, through the client object model, the workflow associations named in
 * _pausedWorkflows on the destination list and its content types, then empties that list.
 * PrepareExport runs the pre-migration steps in a fixed order and resets the _action* fields that
 * tracking reads. WebDetailsCache replaces _webDetailsCache for the list pair, then for the web
 * pair, and tracks an error row when site fields fail. Most failures are written to the error log
 * and swallowed, so callers get no exception.
 */
using Microsoft.SharePoint.Client;
using Microsoft.SharePoint.Client.Taxonomy;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.SOM;
using Pelvera.Windows.Application.Logging;
using Pelvera.DMS;
using Pelvera.XPlica.Exporting.XPlicaListManagement15;
using Pelvera.XPlica.Exporting;
using System.Web;
using Meta = Microsoft.SharePoint.Client;
using Pelvera.XPlica.Exporting.XPlicaListManagement15.MigrationProcess;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore : TaskRunnerBase, Pelvera.DMS.ITaskRunner
    {

        private void ResumeWorkflows()
        {
            // With a null or empty list nothing runs, and _pausedWorkflows is left as it is.
            if (_pausedWorkflows != null && _pausedWorkflows.Count > 0)
            {
                List<String> wNames = new List<string>();
                foreach (var wf in _pausedWorkflows)
                {
                    // A new context is opened on the destination list's admin URL for each
                    // workflow name and disposed when that name is done.
                    using (var clientContext = _destinationRequestManager.GetSPClientObject(_destinationList.ClientList().GetTargetAdminURL()))
                    {
                        string listName = _destinationList.ListTitle();

                        var lists = clientContext.LoadQuery(clientContext.Web.Lists.Include(lis => lis.Title, lis => lis.ContentTypes).Where(lis => lis.Title == listName));

                        // A failed lookup is only logged, so the code goes on to read whatever the
                        // query returned.
                        try
                        {
                            clientContext.ExecuteQuery();
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogType.ERROR, "ResumeWorkflows", ex.Message);
                        }

                        // When no list has that title, oList is null, the next access throws, and
                        // the outer catch logs it, so only this workflow name is skipped.
                        List oList = lists.FirstOrDefault();

                        try
                        {
                            // The Where on the association name is passed to the server, so only
                            // associations whose name equals wf are loaded.
                            IQueryable<Meta.Workflow.WorkflowAssociation> wfAssocColl = 
                                oList.WorkflowAssociations.Include(wfAssoc => wfAssoc.Enabled, wfAssoc => wfAssoc.Name);

                            var workflows = clientContext.LoadQuery(wfAssocColl.Where(d => d.Name == wf)); 

                            IQueryable<Meta.ContentType> ctColl =
                                oList.ContentTypes.Include(ctct => ctct.Name, ctct => ctct.WorkflowAssociations);
                            var contentTypes = clientContext.LoadQuery(ctColl.Where(c => c.WorkflowAssociations != null)); 

                            // A single round trip loads both the list-level associations and the
                            // content types that have associations.
                            clientContext.ExecuteQuery();

                            foreach (Meta.ContentType item in contentTypes)
                            {
                                IQueryable<Meta.Workflow.WorkflowAssociation> wfAssocColls = 
                                    item.WorkflowAssociations.Include(wfa => wfa.Enabled, wfa => wfa.Name);
                                // Each content type needs its own round trip, because its
                                // associations can only be queried after the content type itself
                                // has loaded.
                                var workflowsColl = clientContext.LoadQuery(wfAssocColls.Where(d => d.Name == wf));
                                clientContext.ExecuteQuery();
                                foreach (Meta.Workflow.WorkflowAssociation wfAssoc in workflowsColl)
                                {
                                    wfAssoc.Enabled = true;
                                    wfAssoc.Update();
                                    // Each update is sent on its own, so one failed association
                                    // does not stop the others. The name is added once per
                                    // success, so it can appear more than once in wNames.
                                    try
                                    {
                                        clientContext.ExecuteQuery();
                                        wNames.Add(wf);
                                    }
                                    catch (Exception ex)
                                    {
                                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogType.ERROR, "ResumeWorkflowsPart 1", ex.Message);
                                    }
                                }
                            }

                            // List-level associations are enabled only after the content-type
                            // ones, using the results loaded by the shared ExecuteQuery.
                            foreach (Meta.Workflow.WorkflowAssociation wfAssoc in workflows)
                            {
                                wfAssoc.Enabled = true;
                                wfAssoc.Update();
                                try
                                {
                                    clientContext.ExecuteQuery();
                                    wNames.Add(wf);
                                }
                                catch (Exception ex)
                                {
                                    ErrorLog.ActiveErrorLogWriter.WriteToLog(LogType.ERROR, "ResumeWorkflowsPart 2", ex.Message);
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogType.ERROR, "ResumeWorkflows", ex.Message);
                        }
                    }
                }

                // The list is reset even when some updates failed, so a later call does not retry
                // them.
                _pausedWorkflows = new List<string>();
            }
        }

        void PrepareExport(bool siteLevelPermissionMigrationRequired, Meta.Web targetWeb, bool isItemLevel)
        {
            try
            {
                // _canProceedItemMigration is checked only after CacheList, so preparation stops
                // at this point whenever the flag is false then.
                CacheList(_destinationWeb, siteLevelPermissionMigrationRequired);

                if (!_canProceedItemMigration)
                {
                    return;
                }

                // Reference columns are associated by source list type unless both lists report
                // DataType 1, and only with the default-template option.
                if (_sourceList.DataType() != 1 || _destinationList.DataType() != 1)
                {
                    if (_taskSettings.ItemOptions.ReferenceColumnOption == ReferenceColumnOption.UseDefaultTemplate)
                    {
                        AssociateReferenceColumnForListType(_sourceList.ListType);
                    }
                }

                PrepareCustomMetadataRuleTableStructure();

                // Rule preparation runs when any one of the list, folder or item rule settings
                // applies migration conditions.
                if (_taskSettings.ListRuleSettings.ApplyMigrationCondition || _taskSettings.FolderRuleSettings.ApplyMigrationCondition || _taskSettings.ItemRuleSettings.ApplyMigrationCondition)
                {
                    _prepareInternalRuleError = "";

                    // The standard enumeration query is removed whenever appendCustomCamlQuery is
                    // false. Only for list type 101 is the flag also set, and because it stays in
                    // _taskSettings, a later call skips the removal for that type.
                    if (!_taskSettings.appendCustomCamlQuery && _sourceList.ListType == 101)
                    {
                        RemoveStandardQueryForFolderAndItemEnumerationProcess();
                        _taskSettings.appendCustomCamlQuery = true;
                    }
                    else if (!_taskSettings.appendCustomCamlQuery && _sourceList.ListType != 101)
                    {
                        RemoveStandardQueryForFolderAndItemEnumerationProcess();
                    }

                    try
                    {
                        // Each item rule loses its internal names, and its display name is cut
                        // before the last "__Condition__". For example
                        // "A__Condition__B__Condition__C" becomes "A__Condition__B". An exception
                        // partway through leaves the rules after it unchanged.
                        foreach (MigrationRules mRule in _taskSettings.ItemMetadataRules)
                        {
                            mRule.SubRules.InternalName = "";
                            mRule.InternalRule = "";
                            if (mRule.SubRules.DisplayName.IndexOf("__Condition__") != -1)
                            {
                                mRule.SubRules.DisplayName = mRule.SubRules.DisplayName.Substring(0, mRule.SubRules.DisplayName.LastIndexOf("__Condition__"));
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogType.ERROR, "PrepareExport", ex.Message);
                    }

                    // A separate try means a failure in the item rules does not stop the folder
                    // rules from being reset.
                    try
                    {
                        foreach (MigrationRules mRule in _taskSettings.FolderMetadataRules)
                        {
                            mRule.SubRules.InternalName = "";
                            mRule.InternalRule = "";
                            if (mRule.SubRules.DisplayName.IndexOf("__Condition__") != -1)
                            {
                                mRule.SubRules.DisplayName = mRule.SubRules.DisplayName.Substring(0, mRule.SubRules.DisplayName.LastIndexOf("__Condition__"));
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogType.ERROR, "PrepareExport", ex.Message);
                    }

                    // The internal rules are rebuilt from the display names cleaned above, so
                    // these calls must come after the two loops.
                    PrepareFolderInternalRuleForUserDefinedColumn(_taskSettings.FolderMetadataRules);

                    PrepareItemInternalRuleForUserDefinedColumn(_taskSettings.ItemMetadataRules);
                }

                // Views, then permissions, then the library pair settings are migrated in this
                // order, before the action fields are reset.
                MigrateListViews();

                MigratePermissions(siteLevelPermissionMigrationRequired, isItemLevel);

                UpdateExportLibraryPairSettings(_sourceList, _destinationList);

                // The tracking fields are set to a list-level row: both ends point at the list
                // paths, item names are empty, and size and versions use "-".
                _actionSource = _sourcePath;
                _actionSourceBaseURL = _sourcePath;
                _actionSourceItemName = "";
                _actionDestination = _destinationPath;
                _actionDestinationBaseURL = _destinationPath;
                _actionDestinationItemName = "";
                _actionFileSize = "-";

                _actionSourceFileVersion = "-";
                _actionDestinationFileVersion = "-";

                _actionRemarks = "";
                _actionStatus = "";
                // The result and status index go back to 0 so that errors from earlier steps are
                // not carried into later tracking.
                _actionResult = 0;
                _actionStatusIndex = 0;

                // Settings are serialized only after every step above has changed them.
                SerializeLibrarySettings();

                // Track entries are cleared only when _canClearEntries is set, after the settings
                // have been saved.
                if (_canClearEntries)
                {
                    ClearTrackEntries();
                }

            }
            catch (Exception ex)
            {
                // Any failure from the calls above ends preparation early, so the steps after it
                // and the field reset do not run.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogType.ERROR, "PrepareExport", ex.Message);
            }

        }

        /// <summary>
        /// Adds the handler to _nonCurrentItemHandler; this code does not check for a handler that
        /// is already there.
        /// </summary>
        void SetNonCurrentItems(RelatedIssueHandler handler)
        {
            _nonCurrentItemHandler.Add(handler);
        }

        private void WebDetailsCache(Pelvera.XPlica.Exporting.Model.TaskSettings settings, SPMetadataRemoteUpdater x64Updater, bool isSiteMigration)
        {
            try
            {
                // When a list pair exists, the old cache is disposed before the new one is built
                // from the two client lists.
                if (_sourceList != null && _destinationList != null)
                {
                    if (_webDetailsCache != null)
                    {
                        _webDetailsCache.Dispose();
                        _webDetailsCache = null;
                    }
                    _webDetailsCache = new WebDetailsCache(_sourceList.ClientList(), _destinationList.ClientList(), _taskSettings, x64Updater, this, isSiteMigration);
                    // For list type 600 the method returns here, which skips both the site-field
                    // error check and the web-pair rebuild below.
                    if (_sourceList != null && _sourceList.ListType == 600)
                    {
                        return;
                    }
                    // A site-field error is written as a tracked row with result -1 and the error
                    // caption as status, pointing at the two list URLs.
                    if (!string.IsNullOrEmpty(_webDetailsCache.SiteFieldError))
                    {
                        _actionResult = -1;
                        _actionSource = _sourceList.ListUrl();
                        _actionDestination = _destinationList.ListUrl();
                        _actionStatus = Properties.Resources.ERROR_RULE_STATUS_CAPTION;
                        _actionRemarks = _webDetailsCache.SiteFieldError;
                        TrackImportProcess();
                    }
                }
                // When the webs are also set, this second build replaces the list-based cache, so
                // the web-pair cache is the one that remains.
                if (_sourceWeb != null && _destinationWeb != null)
                {
                    if (_webDetailsCache != null)
                    {
                        _webDetailsCache.Dispose();
                        _webDetailsCache = null;
                    }
                    _webDetailsCache = new WebDetailsCache(_sourceWeb, _destinationWeb, _taskSettings, x64Updater, this, isSiteMigration);
                    // Errors from the web-level cache are tracked in the same way, still using the
                    // list URLs as source and destination.
                    if (!string.IsNullOrEmpty(_webDetailsCache.SiteFieldError))
                    {
                        _actionResult = -1;
                        _actionSource = _sourceList.ListUrl();
                        _actionDestination = _destinationList.ListUrl();
                        _actionStatus = Properties.Resources.ERROR_RULE_STATUS_CAPTION;
                        _actionRemarks = _webDetailsCache.SiteFieldError;
                        TrackImportProcess();
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception, including one thrown by the cache constructor, is only logged,
                // and _webDetailsCache may then be null.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogType.ERROR, "WebDetailsCache", ex.Message);
            }

        }

    }
}
