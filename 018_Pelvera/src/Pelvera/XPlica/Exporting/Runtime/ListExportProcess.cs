/*
 * Runs the row loop of a list export: each row read from the export job's item source names a
 * source path and a destination path, and the loop resolves both to SharePoint lists or webs.
 * Where they are missing it creates the destination site, list, columns and content types, then
 * hands the pair to the list exporter or to the web-level area and list handlers. The connected
 * objects live in the instance fields sourceList, sourceWeb, destinationList and destinationWeb.
 * They are reused while a later row's path equals the last connected URL or UrlUtility.IsChildUrl
 * places it under that URL. Row outcome fields such as rowStatus, rowRemarks and errorNumber are
 * shared with RefreshProgress and UpdateOutput, so they are set before those calls; a failing row
 * reports through UpdateOutput and moves on with continue. After the loop, the entries left in
 * exportLog drive a version-export pass, and FinishExport closes the run.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Xml;
using Pelvera.SharePoint.Remoting;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.XPlica;
using Pelvera.XPlica.Exporting.Model;
using Pelvera.XPlica.Exporting.XPlicaListManagement12;

namespace Pelvera.XPlica.Exporting.Runtime
{
    public partial class ListExportProcess : ExportProcessBase, IExportTask
    {
        /// <summary>
        /// Processes the counted rows of the export job's item source in order. Results reach the
        /// user only through RefreshProgress and UpdateOutput. The list, web and request-manager
        /// fields are left pointing at the last connected pair, so the version pass after the loop
        /// can use them. FinishExport runs at the end whether or not the loop ran.
        /// </summary>
        internal override void ExportRows()
        {
            // Declared before the loop, so currentSourceUrl and currentDestinationUrl carry the
            // last connected list URLs from row to row, which is what lets later rows skip
            // reconnecting. The scope, version and top-level-site strings also keep the previous
            // row's value whenever a row lacks the column that would overwrite them.
            string currentSourceUrl = string.Empty, currentDestinationUrl = string.Empty;
            string sourceStatus = string.Empty, destinationStatus = string.Empty;
            string sourceScope = string.Empty;
            string sourceFileVersion = string.Empty, exportSpecific = string.Empty;
            string createTopLevelSite = string.Empty;
            // A fresh dictionary per call, so row values from an earlier run cannot leak into this
            // one.
            this.rowValues = new Dictionary<string, string>();
            DataRow source_DataRow = null;
            // When either check fails, the whole loop is skipped and control goes straight to the
            // finishing log, the version pass and FinishExport.
            if (this.IsReadyToExport() && this.CanContinueExport())
            {
                // rowCount must not be negative here, since casting a negative int to ulong wraps
                // to a very large number that would then feed the progress figures.
                this.totalRowCount = (ulong)this.rowCount;
                this.bufferingSize = ProductBufferingSettings.GetBufferingSize();
                // The template caches and the additional-field list start empty for each run. They
                // are filled only when a destination reconnect loads templates or content-type
                // columns are gathered.
                this.destinationWebTemplates = new List<Templates>();
                this.sourceWebTemplates = new List<Templates>();
                this.sourceListTemplates = new List<ListTemplate>();
                this.destinationListTemplates = new List<ListTemplate>();
                this.additionalFields = new List<SPField>();
                this.lstMultiLookupCols = new List<MultiLookupColumn>();
                // Runs once, before any row is read.
                this.pushMetadataBytesToList();

                // i counts rows toward rowCount, while j is the page index into ExportItems. Both
                // advance together, but a row with a blank path decrements i, so j can run ahead
                // of i and more pages are read than rowCount.
                int i = 0;
                int j = 0;
                for (; i < this.rowCount; i++, j++)
                {
                    source_DataRow = null;
                    try
                    {
                        // Requests a single-row page at index j and takes the first row of the
                        // resulting table. An empty table makes Rows[0] throw, which is caught
                        // below like any other read failure.
                        this.exportJob.ExportItems.ReadPage(j, 1, false);
                        source_DataRow = this.exportJob.ExportItems.dataTable.Rows[0];

                        // When the batch file also serves as the lookup source, the lookup reader
                        // is moved to the same page j so both readers stay on the same row.
                        if (this.exportSourceType == GlobalConstants.BatchFileSourceType() && this.exportJob.IsBatchFileUsedAsLookupFile)
                        {
                            this.exportJob.Lookup.ReadPage(j, 1, false);
                        }
                    }
                    catch (Exception er)
                    {
                        // A read failure is logged and the row becomes null, so nothing else
                        // happens in this iteration. Both i and j still advance, so the failed row
                        // still uses up one of the rowCount slots.
                        ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.ErrorCategory(), GlobalConstants.ExportListsLocation(), er.Message);
                        source_DataRow = null;
                    }

                    // Per-row flags are reset before the null check. exportLog is also replaced
                    // here, so after the loop it holds only the entries from the last iteration.
                    this.blnFileMetaDataFound = false;
                    this.isNewListCreated = false;
                    this.blnIsFolderExists = false;
                    this.exportLog = new List<ExportLogEntry>();

                    if (source_DataRow != null)
                    {
                        // isExportRunning is checked only once a row has been read. Clearing it
                        // stops the loop before this row is touched.
                        if (!this.isExportRunning) { break; }

                        // Progress is reset to a single unit per row and isRowCompleted is cleared
                        // until the row reaches its end.
                        this.totalProgress = 1.0;
                        this.currentProgress = 0.0;
                        this.isRowCompleted = false;
                        this.currentRowIndex = i;
                        // DBNull cells become empty strings. Paths are trimmed and passed through
                        // ModifyMetaDataContent before any comparison, so the reconnect checks
                        // below see the adjusted text.
                        this.sourcePath = (System.DBNull.Value.Equals(source_DataRow[GlobalConstants.SourceColumn()]) ? "" : source_DataRow[GlobalConstants.SourceColumn()].ToString());
                        this.sourcePath = ModifyMetaDataContent(this.sourcePath.Trim());
                        this.destinationPath = (System.DBNull.Value.Equals(source_DataRow[GlobalConstants.DestinationColumn()]) ? "" : source_DataRow[GlobalConstants.DestinationColumn()].ToString());
                        this.destinationPath = ModifyMetaDataContent(this.destinationPath.Trim());

                        // For site migration the template and top-level-site columns are optional.
                        // Each one is read only when the row's table has it, otherwise the value
                        // from the earlier assignment stays.
                        if (this.exportJob.GetSourceType() == GlobalConstants.SiteMigrationSourceType())
                        {
                            if (source_DataRow.Table.Columns.IndexOf(GlobalConstants.SourceTemplateColumn()) != -1)
                            {
                                sourceScope = (System.DBNull.Value.Equals(source_DataRow[GlobalConstants.SourceTemplateColumn()]) ? "" : source_DataRow[GlobalConstants.SourceTemplateColumn()].ToString());
                            }
                            if (source_DataRow.Table.Columns.IndexOf(GlobalConstants.CreateTopLevelSiteColumn()) != -1)
                            {
                                createTopLevelSite = (System.DBNull.Value.Equals(source_DataRow[GlobalConstants.CreateTopLevelSiteColumn()]) ? "" : source_DataRow[GlobalConstants.CreateTopLevelSiteColumn()].ToString());
                            }
                            if (source_DataRow.Table.Columns.IndexOf(GlobalConstants.DestinationTemplateColumn()) != -1)
                            {
                                destinationTemplate = (System.DBNull.Value.Equals(source_DataRow[GlobalConstants.DestinationTemplateColumn()]) ? "" : source_DataRow[GlobalConstants.DestinationTemplateColumn()].ToString());
                            }
                            // createTopLevelSite is set on the shared SiteOptions only when
                            // non-empty. Convert.ToBoolean accepts only true or false text in any
                            // letter case and throws a FormatException otherwise; nothing in this
                            // method catches that.
                            if (!String.IsNullOrEmpty(createTopLevelSite))
                            {
                                this.exportJob.SiteOptions.CreateTopLevelSite = Convert.ToBoolean(createTopLevelSite);
                            }
                        }
                        else if (this.exportJob.GetSourceType() == GlobalConstants.BatchFileSourceType())
                        {
                            // In a batch file, the scope is taken from a suffix on the source
                            // path. When one of the four suffixes matches, everything from the
                            // last path separator onward is cut off, and the shortened path goes
                            // through ModifyMetaDataContent again. The suffixes are tested in
                            // order and the first match wins.
                            if (sourcePath.EndsWith(GlobalConstants.WebScopeSuffix()))
                            {
                                sourceScope = GlobalConstants.WebScope();
                                sourcePath = ModifyMetaDataContent(sourcePath.Substring(0, sourcePath.LastIndexOf(GlobalConstants.PathSeparator())));
                            }
                            else if (sourcePath.EndsWith(GlobalConstants.ListScopeSuffix()))
                            {
                                sourceScope = GlobalConstants.ListScope();
                                sourcePath = ModifyMetaDataContent(sourcePath.Substring(0, sourcePath.LastIndexOf(GlobalConstants.PathSeparator())));
                            }
                            else if (sourcePath.EndsWith(GlobalConstants.FolderScopeSuffix()))
                            {
                                sourceScope = GlobalConstants.FolderScope();
                                sourcePath = ModifyMetaDataContent(sourcePath.Substring(0, sourcePath.LastIndexOf(GlobalConstants.PathSeparator())));
                            }
                            else if (sourcePath.EndsWith(GlobalConstants.ItemScopeSuffix()))
                            {
                                sourceScope = GlobalConstants.ItemScope();
                                sourcePath = ModifyMetaDataContent(sourcePath.Substring(0, sourcePath.LastIndexOf(GlobalConstants.PathSeparator())));
                            }
                            else
                            {
                                // A path with none of the suffixes is treated as list scope and
                                // kept as written.
                                sourceScope = GlobalConstants.ListScope();
                            }
                        }

                        // The scope is applied before any connection is made, so the connection
                        // and error branches below see the row's scope.
                        this.SetSourceScope(sourceScope);

                        // Version columns apply only to site-migration sources. Both are optional,
                        // and when absent the previous row's values are passed to
                        // GetExportSpecificVersions.
                        if (this.exportSourceType == GlobalConstants.SiteMigrationSourceType())
                        {
                            if (source_DataRow.Table.Columns.IndexOf(GlobalConstants.FileVersionColumn()) != -1)
                            {
                                sourceFileVersion = (System.DBNull.Value.Equals(source_DataRow[GlobalConstants.FileVersionColumn()]) ? "" : source_DataRow[GlobalConstants.FileVersionColumn()].ToString());
                            }
                            if (source_DataRow.Table.Columns.IndexOf(GlobalConstants.ExportSpecificColumn()) != -1)
                            {
                                exportSpecific = (System.DBNull.Value.Equals(source_DataRow[GlobalConstants.ExportSpecificColumn()]) ? "" : source_DataRow[GlobalConstants.ExportSpecificColumn()].ToString());
                            }
                            GetExportSpecificVersions(sourceFileVersion, exportSpecific);
                        }

                        // Attachment values are cleared for every row, while the column name
                        // always comes from the job's attachment settings.
                        attachmentFileName = string.Empty;
                        attachmentFileSize = string.Empty;
                        attachmentColumnName = this.exportJob.AttachmentSettings.AttachmentColumn;

                        // For batch files, a missing destination template column falls back to the
                        // default template. That default is also the value that later triggers the
                        // source-derived template choice during top-level site creation.
                        if (this.exportSourceType == GlobalConstants.BatchFileSourceType())
                        {
                            if (source_DataRow.Table.Columns.IndexOf(GlobalConstants.AttachmentFileNameColumn()) != -1)
                            {
                                attachmentFileName = (System.DBNull.Value.Equals(source_DataRow[GlobalConstants.AttachmentFileNameColumn()]) ? "" : source_DataRow[GlobalConstants.AttachmentFileNameColumn()].ToString());
                            }
                            if (source_DataRow.Table.Columns.IndexOf(GlobalConstants.DestinationTemplateColumn()) != -1)
                            {
                                destinationTemplate = (System.DBNull.Value.Equals(source_DataRow[GlobalConstants.DestinationTemplateColumn()]) ? "" : source_DataRow[GlobalConstants.DestinationTemplateColumn()].ToString());
                            }
                            else
                            {
                                destinationTemplate = GlobalConstants.DefaultTemplate();
                            }
                        }

                        // The output fields start at their placeholders, and RefreshProgress shows
                        // the row before any connection work, so a row skipped for a blank path
                        // still appears briefly in the progress display.
                        sourceListUrl = sourcePath;
                        sourceWebUrl = sourcePath;
                        destinationListUrl = destinationPath;
                        destinationWebUrl = destinationPath;
                        sourceItemName = GlobalConstants.NotAvailable();
                        destinationItemName = GlobalConstants.NotAvailable();
                        itemDetails = GlobalConstants.NotAvailable();
                        rowRemarks = "";
                        rowStatus = "";
                        errorNumber = 0;
                        this.combinedMappingSelectedValues = string.Empty;
                        this.RefreshProgress();

                        // A row with a blank source or destination path is skipped, and i is
                        // decremented so it does not count toward rowCount. For example, with
                        // rowCount 3 and rows A, blank, B, C: j reads pages 0 to 3 while i ends at
                        // 3, so A, B and C are processed.
                        if ((System.DBNull.Value.Equals(((object)sourcePath)) || sourcePath == "" || (System.DBNull.Value.Equals(((object)destinationPath)) || destinationPath == "")))
                        {
                            i = (i - 1);
                        }
                        else
                        {
                            // On the last counted row, the item source connection is closed. This
                            // row's data is already held in source_DataRow, so processing
                            // continues normally; a close failure is only logged.
                            if (i == (this.rowCount - 1))
                            {
                                try
                                {
                                    this.exportJob.ExportItems.CloseConnection();
                                }
                                catch (Exception er)
                                {
                                    ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.ErrorCategory(), GlobalConstants.ExportRowLocation(), er.Message);
                                    source_DataRow = null;
                                }
                            }

                            // Set whenever either side reconnects. Only then are content types,
                            // field mappings and the destination prepared for the newly connected
                            // pair.
                            bool bCreateNewSite = false;

                            currentOperation = GlobalConstants.ConnectingOperation();
                            sourceListUrl = sourcePath;
                            sourceWebUrl = sourcePath;
                            destinationListUrl = destinationPath;
                            destinationWebUrl = destinationPath;
                            sourceItemName = GlobalConstants.NotAvailable();
                            destinationItemName = GlobalConstants.NotAvailable();
                            itemDetails = GlobalConstants.NotAvailable();
                            sourceListTitle = "";
                            destinationListTitle = "";
                            this.RefreshProgress();

                            // The source reconnects when nothing is connected yet, or when
                            // forceReconnect is set. It also reconnects when the new path differs
                            // from currentSourceUrl (ignoring case) and UrlUtility.IsChildUrl does
                            // not place it under that URL plus a separator. A row under the
                            // current list therefore reuses sourceList and sourceWeb.
                            if (currentSourceUrl == string.Empty || (string.Compare(currentSourceUrl, sourcePath, true, System.Globalization.CultureInfo.InvariantCulture) != 0 && !UrlUtility.IsChildUrl(sourcePath.ToLower(), currentSourceUrl.ToLower() + GlobalConstants.UrlSeparator()) || this.forceReconnect))
                            {
                                bCreateNewSite = true;
                                // The previous list and web are disposed and nulled first. As a
                                // result, a non-null sourceWeb after GetList can only have been
                                // assigned by GetList itself.
                                if (this.sourceList != null)
                                {
                                    this.sourceList.Dispose();
                                    this.sourceList = null;
                                }

                                if (this.sourceWeb != null)
                                {
                                    this.sourceWeb.Dispose();
                                    this.sourceWeb = null;
                                }
                                // Marks the task runner busy for the connection work. It is
                                // cleared again after both sides are resolved.
                                TaskRunnerEventSource.SetBusy(true);
                                // Each reconnect builds a new request manager from the job's
                                // connection settings, and GetList then resolves the path against
                                // the source environment.
                                this.sourceRequestManager = new HttpRequestManager(this.sourceConnectionSettings, this.GetHttpSettings(), this.exportJob.SourceSite.Provider, this.requestOptions);
                                this.sourceList = GetList(sourcePath, this.sourceRequestManager, SharePointEnvironment.SourceSharePoint);

                                if (this.sourceList != null)
                                {
                                    // An inaccessible list ends the row with errorNumber 2 and its
                                    // title in both title fields. currentSourceUrl is not updated,
                                    // so the next row reconnects again.
                                    if (!IsListAccessible(this.sourceList))
                                    {
                                        errorNumber = 2;
                                        sourceListTitle = this.sourceList.Title;
                                        destinationListTitle = this.sourceList.Title;
                                        rowStatus = GlobalConstants.ListNotAccessibleStatus();
                                        this.UpdateOutput();
                                        continue;
                                    }
                                    // The source web is always the list's parent web when a list
                                    // was found.
                                    this.sourceWeb = this.sourceList.ParentWeb;
                                }
                                else if (this.sourceWeb != null && !string.Equals(this.sourceWeb.Url, System.Web.HttpUtility.UrlDecode(sourcePath.Trim()), System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    currentSourceUrl = string.Empty;
                                    errorNumber = -700;
                                    rowRemarks = GlobalConstants.SourceSiteNotFoundRemarks();
                                    rowStatus = GlobalConstants.SourceSiteNotFoundStatus();
                                    this.UpdateOutput();
                                    ClearRowValues();
                                    ClearAttachmentValues();
                                    continue;
                                }

                                // The source status is the connected message unless an earlier
                                // step of this row already wrote remarks.
                                sourceStatus = rowRemarks == "" ? GlobalConstants.SourceSiteConnected() : rowRemarks;
                            }

                            // The same reconnect rule as for the source, applied to
                            // currentDestinationUrl and destinationPath.
                            if (currentDestinationUrl == string.Empty || (string.Compare(currentDestinationUrl, destinationPath, true, System.Globalization.CultureInfo.InvariantCulture) != 0 && !UrlUtility.IsChildUrl(destinationPath.ToLower(), currentDestinationUrl.ToLower() + GlobalConstants.UrlSeparator()) || this.forceReconnect))
                            {
                                bCreateNewSite = true;
                                if (this.destinationList != null)
                                {
                                    // The list exporter is released against the old destination
                                    // before that list is disposed.
                                    this.ReleaseListExporter(this.listExporter, this.destinationConnectionSettings, false);
                                    this.destinationList.Dispose();
                                    this.destinationList = null;
                                }
                                if (this.destinationWeb != null)
                                {
                                    this.destinationWeb.Dispose();
                                    this.destinationWeb = null;
                                }

                                TaskRunnerEventSource.SetBusy(true);

                                // siteCreated stays true unless a site creation attempt below
                                // fails. List creation further down requires it to be true.
                                bool siteCreated = true;

                                this.destinationRequestManager = new HttpRequestManager(this.destinationConnectionSettings, this.GetHttpSettings(), this.exportJob.DestinationSite.Provider, this.requestOptions);
                                this.destinationList = GetList(destinationPath, this.destinationRequestManager, SharePointEnvironment.DestinationSharePoint);

                                // The source list exists but the destination path resolved to a
                                // web whose URL differs from the decoded path rather than to a
                                // list. The row fails as destination site not found and clears
                                // currentDestinationUrl.
                                if (this.sourceList != null && this.destinationList == null && this.destinationWeb != null && !string.Equals(this.destinationWeb.Url, System.Web.HttpUtility.UrlDecode(destinationPath.Trim()), System.StringComparison.InvariantCultureIgnoreCase))
                                {
                                    currentDestinationUrl = string.Empty;
                                    errorNumber = -700;
                                    rowRemarks = GlobalConstants.DestinationSiteNotFoundRemarks();
                                    rowStatus = GlobalConstants.DestinationSiteNotFoundStatus();
                                    this.UpdateOutput();
                                    ClearRowValues();
                                    ClearAttachmentValues();
                                    continue;
                                }

                                // Templates are loaded only when the destination request manager
                                // identified a SharePoint type. Each side's lists are refreshed
                                // only if that side's web is present, so the other side keeps its
                                // previous cache.
                                if (this.destinationRequestManager.SharepointType != SharePointType.NA)
                                {
                                    currentOperation = GlobalConstants.LoadingTemplatesOperation();
                                    this.RefreshProgress();
                                    if (this.destinationWeb != null)
                                    {
                                        this.destinationWebTemplates = this.destinationWeb.GetAvailableTemplateProperties();
                                        this.destinationListTemplates = this.destinationWeb.GetListTemplates();
                                    }
                                    if (this.sourceWeb != null)
                                    {
                                        this.sourceWebTemplates = this.sourceWeb.GetAvailableTemplateProperties();
                                        this.sourceListTemplates = this.sourceWeb.GetListTemplates();
                                    }
                                }
                                // A top-level site is created only when the option is on and the
                                // source row did not resolve to a list, that is, the source is a
                                // site. Without an identified destination SharePoint type, the row
                                // fails as service not installed.
                                if (this.exportJob.SiteOptions.CreateTopLevelSite && this.sourceList == null)
                                {
                                    ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.InfoCategory(), GlobalConstants.SiteCreationLocation(), GlobalConstants.CreatingTopLevelSiteMessage());
                                    if (this.destinationRequestManager.SharepointType != SharePointType.NA)
                                    {
                                        string Template = string.Empty;
                                        if (this.sourceWeb != null && this.destinationWeb != null)
                                        {
                                            // With the default template and a source of at least
                                            // the 2007 family, the template name is read from the
                                            // source site's list service. If that service is
                                            // unavailable, the row fails as site creation failed.
                                            if (destinationTemplate == GlobalConstants.DefaultTemplate() && this.sourceWeb.Version.Family >= SPVersionFamily.SP2007)
                                            {
                                                this.sourceListService = new ListManagementService(this.sourceWeb.Url, this.sourceWeb.RequestManager, this.sourceWeb.Version);
                                                if (this.sourceListService != null && this.sourceListService.IsServiceAvailable)
                                                {
                                                    string strErrorCode = string.Empty;
                                                    Template = this.sourceListService.GetDefaultWebTemplate(out strErrorCode);
                                                    siteCreated = CreateDestinationSite(Template);
                                                }
                                                else
                                                {
                                                    siteCreated = false;
                                                    errorNumber = -1;
                                                    rowStatus = GlobalConstants.FailedStatus();
                                                    rowRemarks = GlobalConstants.SiteCreationFailedRemarks();
                                                    this.UpdateOutput();
                                                    continue;
                                                }
                                            }
                                            else
                                            {
                                                // Otherwise the destination's web templates are
                                                // searched for one whose title equals
                                                // destinationTemplate, ignoring case, and the first
                                                // match's name is used.
                                                IEnumerable<Templates> TemplatesProperty = ((IEnumerable)this.destinationWebTemplates).Cast<Templates>().Where(temp => string.Equals(temp.TemplateTitle, destinationTemplate, StringComparison.InvariantCultureIgnoreCase));

                                                if (TemplatesProperty.Any())
                                                {
                                                    Template = TemplatesProperty.First().TemplateName;
                                                    siteCreated = CreateDestinationSite(Template);
                                                }
                                                else
                                                {
                                                    // With no title match, the destination list
                                                    // service's default web template is tried. An
                                                    // exception there is only logged, and the emptiness
                                                    // check below decides the outcome.
                                                    try
                                                    {
                                                        string outputLogMessage = string.Empty;
                                                        Template = this.destinationListService.GetDefaultWebTemplate(out outputLogMessage);
                                                        siteCreated = CreateDestinationSite(Template);
                                                    }
                                                    catch (Exception er)
                                                    {
                                                        ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.WarningCategory(), GlobalConstants.ExportListsLocation(), GlobalConstants.DefaultTemplateErrorPrefix(), er.Message);
                                                    }
                                                    // An empty template name means no template could be
                                                    // found, so the row fails without attempting
                                                    // creation again.
                                                    if (string.IsNullOrEmpty(Template))
                                                    {
                                                        siteCreated = false;
                                                        errorNumber = -1;
                                                        rowStatus = GlobalConstants.FailedStatus();
                                                        rowRemarks = GlobalConstants.SiteCreationFailedRemarks();
                                                        this.UpdateOutput();
                                                        continue;
                                                    }
                                                }
                                            }
                                        }

                                        // When either web was missing, Template stays empty and
                                        // siteCreated stays true, so the flow simply tries GetList
                                        // again below.
                                        if (!siteCreated) { continue; }
                                        // The destination list is resolved again now that the site
                                        // may exist.
                                        this.destinationList = GetList(destinationPath, this.destinationRequestManager, SharePointEnvironment.DestinationSharePoint);
                                    }
                                    else
                                    {
                                        siteCreated = false;
                                        errorNumber = -1;
                                        rowStatus = GlobalConstants.FailedStatus();
                                        rowRemarks = GlobalConstants.ServiceNotInstalledRemarks();
                                        this.UpdateOutput();
                                        continue;
                                    }
                                }

                                // As a fallback, the destination web is searched for a list with
                                // the source list's title. If found, destinationPath is switched
                                // to that list's absolute URL.
                                if (this.destinationList == null && this.destinationWeb != null && this.sourceList != null)
                                {
                                    this.destinationList = this.destinationWeb.Lists[this.sourceList.Title];
                                    if (this.destinationList != null)
                                    {
                                        destinationPath = this.destinationList.AbsoluteUrl;
                                    }
                                }

                                // A destination list is created only when it is still missing, the
                                // destination list service is available and there is a source
                                // list. In addition, site creation must not have failed, a
                                // SharePoint type must be known and the source list must not be
                                // hidden.
                                if (this.destinationList == null && this.destinationListService != null && this.destinationListService.IsServiceAvailable && this.sourceList != null)
                                {
                                    if (siteCreated && this.destinationRequestManager.SharepointType != SharePointType.NA && this.sourceList.IsHidden == false)
                                    {
                                        ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.InfoCategory(), GlobalConstants.ExportListsLocation(), GlobalConstants.CreatingListMessage());
                                        currentOperation = GlobalConstants.CreatingListPrefix() + this.sourceList.Title + GlobalConstants.CreatingListSuffix();
                                        sourceWebUrl = this.sourceList.ParentWeb.Url;
                                        destinationWebUrl = this.destinationWeb.Url;
                                        this.RefreshProgress();

                                        // The new list starts with the source list's description
                                        // and server template number. The number may be replaced
                                        // by a matching destination template below.
                                        ListCreationDetails listCreationProperty = new ListCreationDetails();
                                        listCreationProperty.Description = this.sourceList.Description;
                                        listCreationProperty.TemplateID = this.sourceList.ServerTemplate;

                                        string TemplateDisplayNameOnLookupSource = string.Empty;
                                        string TemplateDisplayNameOnLookupDestination = string.Empty;

                                        // The source template is found by its number, its display
                                        // name is mapped through
                                        // GetDestinationTemplateDisplayName, and the destination
                                        // template with that display name supplies the TemplateID.
                                        // If the mapped name has no destination match, the source
                                        // number is kept unchecked.
                                        IEnumerable<ListTemplate> sourceTemplateMatches = ((IEnumerable)this.sourceListTemplates).Cast<ListTemplate>().Where(sourceTemplate => sourceTemplate.TemplateType == this.sourceList.ServerTemplate);
                                        if (sourceTemplateMatches.Any())
                                        {
                                            TemplateDisplayNameOnLookupSource = sourceTemplateMatches.First().TemplateDisplayName;
                                            TemplateDisplayNameOnLookupDestination = GetDestinationTemplateDisplayName(TemplateDisplayNameOnLookupSource);
                                            if (!string.IsNullOrEmpty(TemplateDisplayNameOnLookupDestination))
                                            {
                                                IEnumerable<ListTemplate> listDataLookup = ((IEnumerable)this.destinationListTemplates).Cast<ListTemplate>().Where(destinationTemplateItem => destinationTemplateItem.TemplateDisplayName == TemplateDisplayNameOnLookupDestination);
                                                if (listDataLookup.Any()) { listCreationProperty.TemplateID = listDataLookup.First().TemplateType; }
                                            }
                                        }

                                        // When no destination display name was obtained, the
                                        // destination must offer a template with the same number
                                        // as TemplateID. Otherwise the row fails, and the remark
                                        // names the source display name, which may be empty.
                                        if (string.IsNullOrEmpty(TemplateDisplayNameOnLookupDestination))
                                        {
                                            IEnumerable<ListTemplate> listContainsDataLookup = ((IEnumerable)this.destinationListTemplates).Cast<ListTemplate>().Where(destinationTemplateItem => destinationTemplateItem.TemplateType == listCreationProperty.TemplateID);
                                            if (!listContainsDataLookup.Any())
                                            {
                                                rowRemarks = GlobalConstants.TemplateNotFoundPrefix() + TemplateDisplayNameOnLookupSource + GlobalConstants.TemplateNotFoundSuffix();
                                                errorNumber = -1;
                                                rowStatus = GlobalConstants.ListCreationFailedStatus();
                                                this.UpdateOutput();
                                                continue;
                                            }
                                        }

                                        // Both identifiers start empty, and only the switch below
                                        // fills them for particular template numbers.
                                        listCreationProperty.DocumentTemplateID = string.Empty;
                                        listCreationProperty.TemplateFeatureID = string.Empty;

                                        switch (listCreationProperty.TemplateID)
                                        {
                                            case 101:
                                                // For template 101, the document template is chosen
                                                // from the file extension of DocTemplateUrl, meaning
                                                // the text after its last separator, lowercased and
                                                // normalized. An empty DocTemplateUrl gives the
                                                // default document template, while a normalized
                                                // extension of null or one with no match leaves the
                                                // ID empty.
                                                if (this.sourceList.DocTemplateUrl != string.Empty)
                                                {
                                                    string strDocTemplateExtensions = this.sourceList.DocTemplateUrl.Substring(this.sourceList.DocTemplateUrl.LastIndexOf(GlobalConstants.PathSeparator()) + 1).ToLower();
                                                    strDocTemplateExtensions = this.NormalizeExtension(strDocTemplateExtensions);
                                                    if (strDocTemplateExtensions != null)
                                                    {
                                                        if (strDocTemplateExtensions == GlobalConstants.TemplateExtension01())
                                                            listCreationProperty.DocumentTemplateID = GlobalConstants.DocumentTemplateId01();
                                                        else if (strDocTemplateExtensions == GlobalConstants.TemplateExtension02())
                                                            listCreationProperty.DocumentTemplateID = GlobalConstants.DocumentTemplateId02();
                                                        else if (strDocTemplateExtensions == GlobalConstants.TemplateExtension03())
                                                            listCreationProperty.DocumentTemplateID = GlobalConstants.DocumentTemplateId03();
                                                        else if (strDocTemplateExtensions == GlobalConstants.TemplateExtension04())
                                                            listCreationProperty.DocumentTemplateID = GlobalConstants.DocumentTemplateId04();
                                                        else if (strDocTemplateExtensions == GlobalConstants.TemplateExtension05())
                                                            listCreationProperty.DocumentTemplateID = GlobalConstants.DocumentTemplateId05();
                                                        else if (strDocTemplateExtensions == GlobalConstants.TemplateExtension06())
                                                            listCreationProperty.DocumentTemplateID = GlobalConstants.DocumentTemplateId06();
                                                        else if (strDocTemplateExtensions == GlobalConstants.TemplateExtension07())
                                                            listCreationProperty.DocumentTemplateID = GlobalConstants.DocumentTemplateId07();
                                                        else if (strDocTemplateExtensions == GlobalConstants.TemplateExtension08())
                                                            listCreationProperty.DocumentTemplateID = GlobalConstants.DocumentTemplateId07();
                                                        else if (strDocTemplateExtensions == GlobalConstants.TemplateExtension09())
                                                            listCreationProperty.DocumentTemplateID = GlobalConstants.DocumentTemplateId09();
                                                        else if (strDocTemplateExtensions == GlobalConstants.TemplateExtension10())
                                                            listCreationProperty.DocumentTemplateID = GlobalConstants.DocumentTemplateId10();
                                                        else if (strDocTemplateExtensions == GlobalConstants.TemplateExtension11())
                                                            listCreationProperty.DocumentTemplateID = GlobalConstants.DocumentTemplateId11();
                                                        else if (strDocTemplateExtensions == GlobalConstants.TemplateExtension12())
                                                            listCreationProperty.DocumentTemplateID = GlobalConstants.DocumentTemplateId12();
                                                    }
                                                }
                                                else
                                                    listCreationProperty.DocumentTemplateID = GlobalConstants.DefaultDocumentTemplateId();
                                                break;
                                            // Template 102 takes its feature ID plus the ShowUser
                                            // and AllowMultiResponses settings from the source
                                            // list.
                                            case 102:
                                                listCreationProperty.TemplateFeatureID = GlobalConstants.SurveyFeatureId();
                                                listCreationProperty.ShowUser = this.sourceList.ShowUser;
                                                listCreationProperty.AllowMultiResponses = this.sourceList.AllowMultiResponses;
                                                break;
                                            // The remaining cases copy a single setting or set a
                                            // feature ID; every other template number keeps both
                                            // IDs empty.
                                            case 106:
                                                listCreationProperty.EnablePeopleSelector = this.sourceList.EnablePeopleSelector;
                                                break;
                                            case 432:
                                                listCreationProperty.TemplateFeatureID = GlobalConstants.Template432FeatureId();
                                                break;
                                            case 433:
                                                listCreationProperty.TemplateFeatureID = GlobalConstants.Template433FeatureId();
                                                break;
                                            case 480:
                                                listCreationProperty.TemplateFeatureID = GlobalConstants.Template480FeatureId();
                                                break;
                                            case 600:
                                                listCreationProperty.ExternalDataSourceName = this.sourceList.EntityName;
                                                break;
                                            case 851:
                                                listCreationProperty.TemplateFeatureID = GlobalConstants.Template851FeatureId();
                                                break;
                                            case 2100:
                                                listCreationProperty.TemplateFeatureID = GlobalConstants.Template2100FeatureId();
                                                break;
                                            default:
                                                break;
                                        }

                                        // Quick launch is copied for every template; the
                                        // versioning and folder settings below are copied for
                                        // every template except 102.
                                        listCreationProperty.QuickLaunch = this.sourceList.OnQuickLaunch;

                                        if (listCreationProperty.TemplateID != 102)
                                        {
                                            listCreationProperty.EnableVersioning = this.sourceList.EnableVersioning;
                                            listCreationProperty.DraftVersionVisibility = (int)this.sourceList.DraftVersionVisibility;
                                            listCreationProperty.MajorVersionLimit = this.sourceList.MajorVersionLimit;
                                            listCreationProperty.DraftMajorVersionsLimit = this.sourceList.MajorWithMinorVersionsLimit;
                                            listCreationProperty.EnableMinorVersion = this.sourceList.EnableMinorVersion;
                                            listCreationProperty.ForceCheckout = this.sourceList.RequireCheckOut;
                                            listCreationProperty.RequireModeration = this.sourceList.EnableModeration;

                                            // Folder creation is copied only for sources newer
                                            // than the 2007 family. Older sources with BaseType 1
                                            // force it on, and other older sources keep the
                                            // default.
                                            if (this.sourceList.ParentWeb.Version.Family > SPVersionFamily.SP2007)
                                            {
                                                listCreationProperty.EnableFolderCreation = this.sourceList.EnableFolderCreation;
                                            }
                                            else if (this.sourceList.BaseType == 1)
                                            {
                                                listCreationProperty.EnableFolderCreation = true;
                                            }

                                            // Content types are enabled when the source list has
                                            // more than two of them; for example, three enable
                                            // them and two do not. The fixed template numbers
                                            // below enable them regardless.
                                            if (this.sourceList.ContentTypes.Count > 2)
                                                listCreationProperty.EnableContentTypes = true;
                                            else
                                                listCreationProperty.EnableContentTypes = false;

                                            if (listCreationProperty.TemplateID == 130 ||
                                                listCreationProperty.TemplateID == 108 ||
                                                listCreationProperty.TemplateID == 851 ||
                                                listCreationProperty.TemplateID == 480 ||
                                                listCreationProperty.TemplateID == 433 ||
                                                listCreationProperty.TemplateID == 106 ||
                                                listCreationProperty.TemplateID == 107 ||
                                                listCreationProperty.TemplateID == 150 ||
                                                listCreationProperty.TemplateID == 432 ||
                                                listCreationProperty.TemplateID == 404 ||
                                                listCreationProperty.TemplateID == 403 ||
                                                listCreationProperty.TemplateID == 405 ||
                                                listCreationProperty.TemplateID == 402
                                               )
                                            {
                                                listCreationProperty.EnableContentTypes = true;
                                            }
                                        }

                                        // Copied for every template, including 102.
                                        listCreationProperty.ExcludeFromOfflineClient = this.sourceList.ExcludeFromOfflineClient;

                                        string OutputLogMessage = string.Empty;
                                        string DestinationListURL = string.Empty;

                                        // Once the evaluation limit is reached, no list is created
                                        // and DestinationListURL stays empty, so GetList below
                                        // receives an empty path. destinationStatus records the
                                        // limit remark.
                                        if (this.isEvaluationLimitReached)
                                        {
                                            errorNumber = 0;
                                            destinationStatus = GlobalConstants.LimitReachedRemarks();
                                        }
                                        else
                                        {
                                            DestinationListURL = this.destinationListService.CreateList(this.sourceList.Title, listCreationProperty, out OutputLogMessage);
                                        }
                                        // The destination path becomes whatever URL the create
                                        // call returned, and the list is resolved from it.
                                        destinationPath = DestinationListURL;
                                        this.destinationList = GetList(destinationPath, this.destinationRequestManager, SharePointEnvironment.DestinationSharePoint);
                                        if (this.destinationList != null)
                                        {
                                            // isNewListCreated marks this list for column
                                            // creation, and for deletion if the exporter is not
                                            // ready. It is added to the destination web's list
                                            // collection so later title lookups in that web see
                                            // it.
                                            this.isNewListCreated = true;
                                            this.destinationWeb.Lists.Add(this.destinationList);
                                            rowRemarks = "";
                                            errorNumber = 0;
                                            sourceWebUrl = this.sourceList.ParentWeb.Url;
                                            sourceListTitle = this.sourceList.Title;
                                            destinationWebUrl = this.destinationList.ParentWeb.Url;
                                            destinationListTitle = this.sourceList.Title;
                                            rowStatus = GlobalConstants.ListCreatedStatus();
                                            this.UpdateOutput();
                                        }
                                        else
                                        {
                                            // When no list was produced, the remark is the
                                            // service's output message if the service is
                                            // available, or a service error otherwise, and the row
                                            // fails.
                                            destinationListTitle = this.sourceList.Title;
                                            destinationWebUrl = this.destinationWeb.Url;
                                            if (this.destinationListService != null && this.destinationListService.IsServiceAvailable)
                                            {
                                                rowRemarks = OutputLogMessage;
                                            }
                                            else { rowRemarks = GlobalConstants.ListCreationServiceError(); }
                                            errorNumber = -1;
                                            rowStatus = GlobalConstants.ListCreationFailedStatus();
                                            this.UpdateOutput();
                                            continue;
                                        }
                                    }
                                }

                                // The list is still missing and the destination list service is
                                // unavailable. A hidden source list is skipped without any output
                                // row; any other list fails, with the remark depending on whether
                                // the destination web has an identified SharePoint type.
                                if (this.sourceList != null && this.destinationList == null && this.destinationListService != null && !this.destinationListService.IsServiceAvailable)
                                {
                                    if (this.sourceList.IsHidden) { continue; }
                                    sourceListUrl = this.sourceList.AbsoluteUrl;
                                    sourceListTitle = this.sourceList.Title;
                                    rowStatus = GlobalConstants.ListCreationFailedStatus();
                                    errorNumber = -1;
                                    if (this.destinationWeb != null && this.destinationWeb.RequestManager.SharepointType != SharePointType.NA)
                                    {
                                        rowRemarks = GlobalConstants.ListCreationServiceError();
                                    }
                                    else
                                    {
                                        rowRemarks = GlobalConstants.ServiceNotInstalledRemarks();
                                    }
                                    this.UpdateOutput();
                                    continue;
                                }

                                if (this.destinationList != null)
                                {
                                    // A connected destination list clears forceReconnect, so the
                                    // next row can reuse the connection.
                                    this.forceReconnect = false;
                                    // For an existing list, the row is reported as connected after
                                    // a versioning comparison; a newly created list has already
                                    // reported its own status.
                                    if (!this.isNewListCreated)
                                    {
                                        sourceWebUrl = this.sourceList.ParentWeb.Url;
                                        sourceListTitle = this.sourceList.Title;
                                        destinationWebUrl = this.destinationList.ParentWeb.Url;
                                        destinationListTitle = this.destinationList.Title;
                                        rowStatus = GlobalConstants.ListsConnectedStatus();
                                        if (this.sourceList.EnableVersioning && !this.destinationList.EnableVersioning)
                                        {
                                            // When the source is versioned and the destination is
                                            // not, the row fails unless only the latest version is
                                            // exported and neither the file option nor the item
                                            // option asks for a new version. For example, latest
                                            // version with the file option set to overwrite still
                                            // proceeds.
                                            if (!(this.exportJob.FileOptions.VersionType == Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.LatestVersion &&
                                                (this.exportJob.FileOptions.Option != Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.CreateNewVersion) &&
                                                 this.exportJob.FileOptions.Option != Pelvera.XPlica.Exporting.Model.FileOptions.ExistingFileSettingsOptions.CreateNewVersion &&
                                                 this.exportJob.ItemOptions.Option != Pelvera.XPlica.Exporting.Model.ItemOptions.ExistingItemSettingsOptions.CreateNewVersion))
                                            {
                                                rowRemarks = GlobalConstants.VersioningMismatchRemarks();
                                                errorNumber = -1;
                                                rowStatus = GlobalConstants.VersioningMismatchStatus();
                                                this.UpdateOutput();
                                                continue;
                                            }
                                        }
                                        else if (!this.sourceList.EnableVersioning && this.destinationList.EnableVersioning)
                                        {
                                            rowRemarks = GlobalConstants.DestinationVersioningRemarks();
                                            errorNumber = 2;
                                        }
                                        else
                                        {
                                            rowRemarks = "";
                                            errorNumber = 2;
                                        }
                                        this.UpdateOutput();
                                    }

                                    // Columns are created only on a list made in this row and only
                                    // when SharePoint column export is not None. A failure is
                                    // logged and does not stop the row.
                                    if (this.isNewListCreated && exportJob.Metadata.ExportSharePointColumns != Pelvera.XPlica.Exporting.MetadataOptions.SharePointColumnExport.None)
                                    {
                                        try
                                        {
                                            this.CreateListColumns();
                                        }
                                        catch (Exception er)
                                        {
                                            ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.InfoCategory(), GlobalConstants.CreateColumnsLocation(), er.Message);
                                        }
                                    }
                                }

                                // A destination whose parent web has no version family is disposed
                                // and dropped with an unsupported-version remark. The row then
                                // falls into the missing-list handling below.
                                if (this.destinationList != null && this.destinationList.ParentWeb.Version.Family == SPVersionFamily.None)
                                {
                                    this.destinationList.Dispose();
                                    this.destinationList = null;
                                    rowRemarks = GlobalConstants.UnsupportedVersionRemarks();
                                }
                            }
                            // Cleared here only when the row reaches this point; rows that leave
                            // earlier with continue skip this call.
                            TaskRunnerEventSource.SetBusy(false);

                            // Setup for the list pair runs only after a reconnect and while the
                            // evaluation limit has not been reached. Rows that reuse the
                            // connection go straight to the export below.
                            if (bCreateNewSite && !this.isEvaluationLimitReached)
                            {
                                if (this.sourceList != null && this.destinationList != null)
                                {
                                    // Recording both absolute URLs here is what lets later rows
                                    // under the same lists skip reconnecting.
                                    currentSourceUrl = this.sourceList.AbsoluteUrl;
                                    currentDestinationUrl = this.destinationList.AbsoluteUrl;

                                    ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.InfoCategory(), GlobalConstants.ExportListsLocation(), GlobalConstants.ListsConnectedMessage());

                                    currentOperation = GlobalConstants.ExportingListOperation();
                                    sourceWebUrl = this.sourceList.ParentWeb.Url;
                                    destinationWebUrl = this.destinationWeb.Url;
                                    this.RefreshProgress();

                                    List<XmlElement> AllContentTypeFields = new List<XmlElement>();
                                    // Content-type columns are gathered only when the destination
                                    // list service is available and the source is at least in the
                                    // 2007 family. AllContentTypeFields stays empty otherwise, so
                                    // the XML-based creation below has nothing to send.
                                    if (this.destinationListService.IsServiceAvailable && this.sourceList.ParentWeb.Version.Family >= SPVersionFamily.SP2007)
                                    {
                                        // Content types of the source list that the destination web lacks
                                        IEnumerable<SPContentType> missingContentTypes = ((IEnumerable)this.sourceList.ContentTypes).Cast<SPContentType>().Where(contentType => this.destinationList.ParentWeb.ContentTypes[contentType.Name] == null);

                                        // For each missing content type with a parent, the walk
                                        // starts from the parent when both share a name, and
                                        // otherwise from the type itself.
                                        SPContentType ct1 = null;
                                        try
                                        {
                                            foreach (SPContentType CT in missingContentTypes)
                                            {
                                                if (CT.Parent != null)
                                                {
                                                    if (CT.Name == CT.Parent.Name)
                                                    {
                                                        ct1 = CT.Parent;
                                                    }
                                                    else
                                                    {
                                                        ct1 = CT;
                                                    }
                                                    // Climbs the parent chain until it reaches a content
                                                    // type name already present in the destination web,
                                                    // collecting the XML of each missing level. Each
                                                    // level's associated columns that exist among the
                                                    // source web's fields are added to additionalFields
                                                    // once per field ID.
                                                    while (this.destinationWeb.ContentTypes[ct1.Name] == null)
                                                    {
                                                        foreach (string sFieldGuid in ct1.AssociatedColumns)
                                                        {
                                                            Guid gtCTColumn_Site = new Guid(sFieldGuid);
                                                            if (this.sourceWeb.Fields[gtCTColumn_Site] != null)
                                                            {
                                                                if (((IEnumerable)this.additionalFields).Cast<SPField>().Where(field => field.ID == gtCTColumn_Site).Count() == 0)
                                                                {
                                                                    this.additionalFields.Add(this.sourceWeb.Fields[gtCTColumn_Site]);
                                                                }
                                                            }
                                                        }
                                                        // Entries are appended child first, for example
                                                        // Contract then its missing parent Document, which
                                                        // the reversal below turns into Document then
                                                        // Contract.
                                                        AllContentTypeFields.Add(ct1.Xml);
                                                        ct1 = ct1.Parent;
                                                    }
                                                }
                                            }
                                        }
                                        catch (Exception er)
                                        {
                                            // An exception anywhere in the walk ends it and is
                                            // only logged; the XML gathered up to that point is
                                            // still used.
                                            ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.InfoCategory(), GlobalConstants.ContentTypeColumnsLocation(), er.Message);
                                        }

                                        // Parent content types first
                                        AllContentTypeFields.Reverse();

                                        // Adding additional site columns only
                                        try
                                        {
                                            // Every site column of the source list not already
                                            // collected is added, so additionalFields ends up
                                            // holding content-type columns and site columns with
                                            // no repeated ID.
                                            foreach (SPField spf in this.sourceList.Fields)
                                            {
                                                if (spf.IsSiteColumn && ((IEnumerable)this.additionalFields).Cast<SPField>().Where(field => field.ID == spf.ID).Count() == 0)
                                                {
                                                    this.additionalFields.Add(spf);
                                                }
                                            }
                                        }
                                        catch (Exception er)
                                        {
                                            ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.InfoCategory(), GlobalConstants.SiteColumnsLocation(), er.Message);
                                        }
                                    }
                                    // Runs for each reconnected pair, whether or not content types
                                    // are created.
                                    this.InitializeMetadataMapping(exportJob, destinationListService, false);

                                    // True when either the file or the folder content-type option
                                    // asks for the list's content types. Content types are created
                                    // only in that case.
                                    bool IfCT = (exportProfile.MetadataSettings.FileContentTypeOption == ContentTypeOptions.UseListContentType || exportProfile.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.UseListContentType);

                                    // Associate cross site content types
                                    if (this.contentTypeSettings.CreateContentTypes)
                                    {
                                        ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.InfoCategory(), GlobalConstants.ExportListsLocation(), GlobalConstants.CreatingContentTypesMessage());
                                        // Creation needs an available destination list service, a
                                        // source of at least the 2007 family and a source template
                                        // not in unsupportedContentTypeTemplates. It then depends
                                        // on the destination web's version family, and families
                                        // other than those handled below do nothing.
                                        if (this.destinationListService.IsServiceAvailable && this.sourceList.ParentWeb.Version.Family >= SPVersionFamily.SP2007 && this.unsupportedContentTypeTemplates.Contains(this.sourceList.ServerTemplate) == false)
                                        {
                                            if (IfCT)
                                            {
                                                currentOperation = GlobalConstants.CreatingContentTypesOperation();
                                                this.RefreshProgress();

                                                switch (this.destinationList.ParentWeb.Version.Family)
                                                {
                                                    case SPVersionFamily.SP2007:
                                                        string[] strOutput = null;
                                                        ContentTypeDetails[] contentTypeDetails = null;
                                                        // For a 2007-family destination, content type
                                                        // details are read from the source list service,
                                                        // created on demand, and passed to the destination
                                                        // service. Every returned error becomes one line of
                                                        // rowRemarks.
                                                        if (sourceListService == null)
                                                        {
                                                            sourceListService = new ListManagementService(this.sourceList.ParentWeb.Url, this.sourceRequestManager, this.sourceList.ParentWeb.Version);
                                                        }
                                                        if (sourceListService != null && sourceListService.IsServiceAvailable)
                                                        {
                                                            contentTypeDetails = sourceListService.GetContentTypeDetails(out strOutput);
                                                        }
                                                        else
                                                        {
                                                            errorNumber = -1;
                                                            rowStatus = GlobalConstants.ContentTypeFailedStatus();
                                                            rowRemarks = GlobalConstants.ContentTypeServiceRemarks();
                                                            this.UpdateOutput();
                                                        }
                                                        if (contentTypeDetails != null)
                                                        {
                                                            string[] errorMessage = destinationListService.CreateContentTypes(contentTypeDetails);
                                                            if (errorMessage != null && errorMessage.Count<string>() > 0)
                                                            {
                                                                errorNumber = -1;
                                                                rowStatus = GlobalConstants.ContentTypeFailedStatus();
                                                                StringBuilder builder = new StringBuilder();
                                                                foreach (string errormessage in errorMessage) { builder.AppendLine(errormessage); }
                                                                rowRemarks = builder.ToString();
                                                                this.UpdateOutput();
                                                            }
                                                        }
                                                        break;

                                                    case SPVersionFamily.SP2010:
                                                    case SPVersionFamily.SP2013:
                                                        // For 2010 and 2013 destinations, the gathered
                                                        // parent-first XML is wrapped between the start and
                                                        // end markers and sent in one call. Nothing is sent
                                                        // when no content type was missing.
                                                        StringBuilder WriteXMl = new StringBuilder();
                                                        if (AllContentTypeFields.Count > 0)
                                                        {
                                                            WriteXMl.AppendLine(GlobalConstants.ContentTypesXmlStart());
                                                            foreach (XmlElement mappingContentType in AllContentTypeFields)
                                                            {
                                                                WriteXMl.AppendLine(mappingContentType.OuterXml);
                                                            }
                                                            WriteXMl.AppendLine(GlobalConstants.ContentTypesXmlEnd());
                                                            string[] strOut = destinationListService.CreateContentTypesFromXml(WriteXMl.ToString(), this.destinationList.ParentWeb.Url);
                                                            if (strOut != null && strOut.Count<string>() > 0)
                                                            {
                                                                errorNumber = -1;
                                                                rowStatus = GlobalConstants.ContentTypeFailedStatus();
                                                                StringBuilder builder = new StringBuilder();
                                                                foreach (string errormessage in strOut) { builder.AppendLine(errormessage); }
                                                                rowRemarks = builder.ToString();
                                                                this.UpdateOutput();
                                                            }
                                                        }
                                                        break;
                                                }
                                            }
                                        }
                                        else if (this.sourceWeb.Version.Family > SPVersionFamily.None)
                                        {
                                            // Without the service, a supported source template
                                            // that needs list content types fails the row. The
                                            // remark depends on whether a destination SharePoint
                                            // type was identified.
                                            if (!this.unsupportedContentTypeTemplates.Contains(this.sourceList.ServerTemplate) && IfCT)
                                            {
                                                errorNumber = -1;
                                                rowStatus = GlobalConstants.ContentTypeFailedStatus();
                                                if (this.destinationRequestManager.SharepointType != SharePointType.NA)
                                                {
                                                    rowRemarks = GlobalConstants.ContentTypeNotSupportedRemarks();
                                                }
                                                else
                                                {
                                                    rowRemarks = GlobalConstants.ServiceNotInstalledRemarks();
                                                }
                                                this.UpdateOutput();
                                            }
                                        }
                                    }
                                    else
                                    {
                                        ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.InfoCategory(), GlobalConstants.ContentTypeSettingsLocation(), GlobalConstants.ContentTypeCreationDisabledMessage());
                                    }

                                    // Content types are associated with the destination list only
                                    // when at least one of the file or folder options differs from
                                    // the destination default.
                                    if (this.destinationListService.IsServiceAvailable && this.sourceList.ParentWeb.Version.Family >= SPVersionFamily.SP2007)
                                    {
                                        ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.InfoCategory(), GlobalConstants.ExportListsLocation(), GlobalConstants.AssociatingContentTypesMessage());
                                        if (exportProfile.MetadataSettings.FileContentTypeOption != ContentTypeOptions.DestinationDefault || exportProfile.MetadataSettings.FolderContentTypeOption != ContentTypeOptions.DestinationDefault)
                                        {
                                            List<string> contentTypes = new List<string>();
                                            // Folder content types come from the specific name, or
                                            // from the source list's content types with a parent
                                            // whose ID starts with the folder prefix. File content
                                            // types below take the remaining parented types.
                                            if (exportProfile.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.UseSpecificContentType)
                                            {
                                                contentTypes.Add(exportProfile.MetadataSettings.FolderContentType);
                                            }
                                            else if (exportProfile.MetadataSettings.FolderContentTypeOption == ContentTypeOptions.UseListContentType)
                                            {
                                                foreach (SPContentType ct in this.sourceList.ContentTypes)
                                                {
                                                    if (ct.ID.StartsWith(GlobalConstants.FolderContentTypeIdPrefix()) && ct.Parent != null)
                                                    {
                                                        contentTypes.Add(ct.Name);
                                                    }
                                                }
                                            }
                                            if (exportProfile.MetadataSettings.FileContentTypeOption == ContentTypeOptions.UseSpecificContentType)
                                            {
                                                contentTypes.Add(exportProfile.MetadataSettings.FileContentType);
                                            }
                                            else if (exportProfile.MetadataSettings.FileContentTypeOption == ContentTypeOptions.UseListContentType)
                                            {
                                                foreach (SPContentType ct in this.sourceList.ContentTypes)
                                                {
                                                    if (!ct.ID.StartsWith(GlobalConstants.FolderContentTypeIdPrefix()) && ct.Parent != null)
                                                    {
                                                        contentTypes.Add(ct.Name);
                                                    }
                                                }
                                            }
                                            currentOperation = GlobalConstants.AssociatingContentTypesOperation();
                                            this.RefreshProgress();
                                            string[] OutputMessage = new string[0];
                                            if (contentTypes.Count > 0)
                                            {
                                                // For destinations newer than the 2007 family, the
                                                // four built-in names are taken out before
                                                // association. List.Remove drops only the first
                                                // occurrence of each.
                                                if (this.destinationList.ParentWeb.Version.Family > SPVersionFamily.SP2007)
                                                {
                                                    contentTypes.Remove(GlobalConstants.BuiltInContentType1());
                                                    contentTypes.Remove(GlobalConstants.BuiltInContentType2());
                                                    contentTypes.Remove(GlobalConstants.BuiltInContentType3());
                                                    contentTypes.Remove(GlobalConstants.BuiltInContentType4());
                                                }
                                                // After association, the destination list's field
                                                // collection is reset so later field lookups see the
                                                // columns the new content types bring.
                                                OutputMessage = this.destinationListService.AddContentTypesToList(contentTypes.ToArray(), this.destinationList.Title);
                                                this.destinationList.ResetFieldCollection();
                                            }
                                            // Association errors fail the row, and for this report
                                            // the web URL fields carry the two lists' absolute
                                            // URLs.
                                            if (OutputMessage != null && OutputMessage.Count<string>() > 0)
                                            {
                                                errorNumber = -1;
                                                sourceWebUrl = this.sourceList.AbsoluteUrl;
                                                destinationWebUrl = this.destinationList.AbsoluteUrl;
                                                rowStatus = GlobalConstants.ContentTypeAssociationFailedStatus();
                                                StringBuilder builder = new StringBuilder();
                                                foreach (string outputmessage in OutputMessage) { builder.Append(outputmessage); builder.AppendLine(); }
                                                rowRemarks = builder.ToString();
                                                this.UpdateOutput();
                                            }
                                        }
                                    }
                                    else if (!this.destinationListService.IsServiceAvailable && this.sourceWeb.Version.Family > SPVersionFamily.None)
                                    {
                                        // Without the service, a content type option other than
                                        // the destination default fails the association for any
                                        // source with a version family.
                                        if (exportProfile.MetadataSettings.FileContentTypeOption != ContentTypeOptions.DestinationDefault || exportProfile.MetadataSettings.FolderContentTypeOption != ContentTypeOptions.DestinationDefault)
                                        {
                                            errorNumber = -1;
                                            sourceWebUrl = this.sourceList.AbsoluteUrl;
                                            destinationWebUrl = this.destinationList.AbsoluteUrl;
                                            rowStatus = GlobalConstants.ContentTypeAssociationFailedStatus();
                                            if (this.destinationRequestManager.SharepointType != SharePointType.NA)
                                            {
                                                rowRemarks = GlobalConstants.ListCreationServiceError();
                                            }
                                            else
                                            {
                                                rowRemarks = GlobalConstants.ServiceNotInstalledRemarks();
                                            }
                                            this.UpdateOutput();
                                        }
                                    }

                                    // A custom CAML query is appended only when the source web has
                                    // a version family.
                                    if (this.sourceList.ParentWeb.Version.Family == SPVersionFamily.None)
                                    {
                                        exportJob.appendCustomCamlQuery = false;
                                    }
                                    else { exportJob.appendCustomCamlQuery = true; }

                                    // Field mappings are loaded before the destination is prepared
                                    // for the newly connected list.
                                    LoadFieldMappings();
                                    PrepareDestination(false, this.destinationList.ParentWeb);
                                }
                                else
                                {
                                    // A reconnect left one list missing, and the site-level flags
                                    // decide which side to report. With neither side site level,
                                    // the missing source list is reported first.
                                    if (isSourceSiteLevel == false && isDestinationSiteLevel == false)
                                    {
                                        if (this.sourceList == null)
                                        {
                                            currentSourceUrl = string.Empty;
                                            errorNumber = -700;
                                            rowStatus = GlobalConstants.SourceListNotFoundStatus();
                                            this.UpdateOutput();
                                            ClearRowValues();
                                            ClearAttachmentValues();
                                            continue;
                                        }

                                        if (this.destinationList == null)
                                        {
                                            currentDestinationUrl = string.Empty;
                                            errorNumber = -700;
                                            rowStatus = GlobalConstants.DestinationListNotFoundStatus();
                                            this.UpdateOutput();
                                            ClearRowValues();
                                            ClearAttachmentValues();
                                            continue;
                                        }
                                    }
                                    else if (isSourceSiteLevel == true && isDestinationSiteLevel == false)
                                    {
                                        // A site-level source needs only a destination web.
                                        if (this.destinationWeb == null)
                                        {
                                            currentDestinationUrl = string.Empty;
                                            errorNumber = -700;
                                            rowRemarks = GlobalConstants.DestinationSiteNotFoundRemarks();
                                            rowStatus = GlobalConstants.DestinationSiteNotFoundStatus();
                                            this.UpdateOutput();
                                            ClearRowValues();
                                            ClearAttachmentValues();
                                            continue;
                                        }
                                    }
                                    else if (isSourceSiteLevel == false && isDestinationSiteLevel == true)
                                    {
                                        // A site-level destination without a list is reported as a
                                        // creation failure when the destination type is
                                        // unidentified, as a missing source web when there is
                                        // none, and otherwise as destination not found.
                                        if (this.destinationList == null)
                                        {
                                            currentSourceUrl = string.Empty;
                                            errorNumber = -700;
                                            if (this.destinationWeb != null && this.destinationWeb.RequestManager.SharepointType == SharePointType.NA)
                                            {
                                                rowStatus = GlobalConstants.ListCreationFailedStatus();
                                                rowRemarks = GlobalConstants.ServiceNotInstalledRemarks();
                                            }
                                            else if (this.sourceWeb == null)
                                            {
                                                rowStatus = GlobalConstants.SourceWebNotFoundStatus();
                                            }
                                            else
                                            {
                                                rowStatus = GlobalConstants.DestinationNotFoundStatus();
                                            }
                                            this.UpdateOutput();
                                            ClearRowValues();
                                            ClearAttachmentValues();
                                            continue;
                                        }
                                    }
                                    else if (this.sourceWeb == null && isSourceSiteLevel == true)
                                    {
                                        // Reached only when both sides are site level, since the
                                        // three branches above cover every other combination of
                                        // the two flags.
                                        currentSourceUrl = string.Empty;
                                        errorNumber = -700;
                                        rowRemarks = GlobalConstants.SourceSiteNotFoundRemarks();
                                        rowStatus = GlobalConstants.SourceSiteNotFoundStatus();
                                        this.UpdateOutput();
                                        ClearRowValues();
                                        ClearAttachmentValues();
                                        continue;
                                    }
                                    else if (this.destinationWeb == null && isDestinationSiteLevel == true)
                                    {
                                        currentDestinationUrl = string.Empty;
                                        errorNumber = -700;
                                        rowRemarks = GlobalConstants.DestinationSiteNotFoundRemarks();
                                        rowStatus = GlobalConstants.DestinationSiteNotFoundStatus();
                                        this.UpdateOutput();
                                        ClearRowValues();
                                        ClearAttachmentValues();
                                        continue;
                                    }
                                }
                            }

                            // Runs for every row with both lists connected, whether just connected
                            // or reused. The item converter takes its time zone, base type and web
                            // from the source list.
                            if (this.sourceList != null && this.destinationList != null)
                            {
                                this.itemConverter.Context.TimeZone = this.sourceList.TimeZone;
                                this.itemConverter.Context.BaseType = this.sourceList.BaseType;
                                this.itemConverter.Context.Web = this.sourceList.ParentWeb;

                                // With no initialized list exporter, nothing is exported, and a
                                // list created in this row is deleted again.
                                if (this.listExporter != null && this.listExporter.IsInitialized)
                                {
                                    PrepareListExport();

                                    bool bForceMultiAccess = false;

                                    // Allow multiple responses while exporting
                                    if (this.destinationList.ServerTemplate == 102 && this.destinationList.AllowMultiResponses == false)
                                    {
                                        // For template 102, multiple responses are switched on for
                                        // the export and switched back afterwards, whether
                                        // ExportListItems succeeds or not.
                                        this.destinationList.AllowMultiResponses = true;
                                        bForceMultiAccess = true;
                                    }

                                    if (this.ExportListItems() == false)
                                    {
                                        if (this.destinationList != null && bForceMultiAccess)
                                        {
                                            this.destinationList.AllowMultiResponses = !bForceMultiAccess;
                                            bForceMultiAccess = false;
                                        }

                                        // A failed export skips the status, counter and progress
                                        // updates for this row.
                                        continue;
                                    }
                                    else
                                    {
                                        if (this.destinationList != null)
                                        {
                                            if (bForceMultiAccess)
                                            {
                                                this.destinationList.AllowMultiResponses = !bForceMultiAccess;
                                                bForceMultiAccess = false;
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    if (this.isNewListCreated == true)
                                    {
                                        this.destinationList.ParentWeb.DeleteList(this.destinationList.AbsoluteUrl, this.destinationList.Title, this.destinationList.ParentWeb.Url);
                                    }
                                }
                            }
                            else if (this.sourceWeb != null && this.destinationWeb != null)
                            {
                                // With only webs connected, a source area with a non-empty GUID
                                // and a destination area routes to ExportAreas, and any other case
                                // goes to DefaultListProcess. Both receive the status and current
                                // URL variables by reference and may change them.
                                Area AreaOfSourceWeb = this.sourceWeb.AssociatedArea;
                                Area AreaOfDestinationWeb = this.destinationWeb.AssociatedArea;
                                if (AreaOfSourceWeb != null && !object.Equals(AreaOfSourceWeb.AreaGuid, Guid.Empty) && AreaOfDestinationWeb != null)
                                {
                                    ExportAreas(AreaOfSourceWeb, AreaOfDestinationWeb, ref sourceStatus, ref currentSourceUrl, ref destinationStatus, ref currentDestinationUrl);
                                }
                                else
                                {
                                    DefaultListProcess(this.sourceWeb, this.destinationWeb, ref sourceStatus, ref currentSourceUrl, ref destinationStatus, ref currentDestinationUrl);
                                }
                            }
                            else
                            {
                                // Neither a list pair nor a web pair is available, so the row is
                                // only logged.
                                ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.InfoCategory(), GlobalConstants.ExportRowLocation(), GlobalConstants.ListNotFoundMessage(), GlobalConstants.ListNotFoundDetail());
                            }

                            // A complete result, or the enum's default value, gives completed or
                            // completed with errors depending on errorCount. The other results map
                            // to their own statuses, and any other value leaves rowStatus
                            // unchanged.
                            if (exportResult == ExportResult.Complete || exportResult == default(ExportResult))
                            {
                                if (errorCount > 0)
                                {
                                    rowStatus = GlobalConstants.CompletedWithErrorsStatus();
                                }
                                else
                                {
                                    rowStatus = GlobalConstants.CompletedStatus();
                                }
                            }
                            else if (exportResult == ExportResult.CouldntContinue)
                                rowStatus = GlobalConstants.CompletedWithErrorsStatus();
                            else if (exportResult == ExportResult.InCompleteByEvalLimit)
                                rowStatus = GlobalConstants.EvaluationLimitStatus();
                            else if (exportResult == ExportResult.InCompleteByCancellation)
                                rowStatus = GlobalConstants.CancelledStatus();

                            // Marks the row finished at 100 percent and advances both counters
                            // before the final progress refresh.
                            isRowCompleted = true;
                            progressPercent = 100;
                            batchCount = (batchCount + 1);
                            currentRowCount = (currentRowCount + 1);
                            this.RefreshProgress();
                            // Row values and attachment values are cleared after the refresh, so
                            // the refresh still reports this row.
                            ClearRowValues();
                            ClearAttachmentValues();
                            // Reaching the evaluation limit or a cancellation stops the loop right
                            // after the current row is reported.
                            if (exportResult == ExportResult.InCompleteByEvalLimit || exportResult == ExportResult.InCompleteByCancellation)
                                break;
                        }
                    }
                }
            }
            // Logged whether the loop ran, ended early or finished all rows.
            ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.InfoCategory(), GlobalConstants.SiteCreationLocation(), GlobalConstants.ExportRowsFinishedMessage());

            try
            {
                // Only the entries left from the last loop iteration are present here, since
                // exportLog is replaced at the start of each iteration.
                if (exportLog.Count() > 0)
                {
                    currentOperation = GlobalConstants.RetryingVersionsOperation();
                    this.RefreshProgress();
                }
                // Sorting on the negated IsPrimary flag puts primary entries first, because false
                // orders before true.
                IEnumerable<ExportLogEntry> PreExportLog = ((IEnumerable)exportLog).Cast<ExportLogEntry>().OrderBy(g => !g.IsPrimary);
                // The version pass needs the last connected list pair; without it, the pass is
                // only logged as skipped.
                if (this.sourceList != null && this.destinationList != null)
                {
                    foreach (ExportLogEntry preExportLog in PreExportLog)
                    {
                        RemoteObjectType Destination_ObjectType = RemoteObjectType.Unknown;
                        RemoteObjectType Source_ObjectType = RemoteObjectType.Unknown;

                        SPFolder Destination_Folder = null;
                        SPListItem Source_File = null;
                        IEnumerable<ExportLogEntry> loglistItems = ((IEnumerable)exportLog).Cast<ExportLogEntry>().Where(log => log.ItemKey == preExportLog.ItemKey);

                        if (loglistItems.Count() == 0 && !preExportLog.IsSkipped)
                        {
                            // Both URLs are resolved to remote objects, and each call reports the
                            // object type through its ref argument.
                            object source_Object = this.sourceList.GetRemoteObject(preExportLog.SourceUrl, ref Source_ObjectType);
                            object destination_Object = this.destinationList.GetRemoteObject(preExportLog.DestinationUrl, ref Destination_ObjectType);

                            // A library target uses the destination list's root folder and a
                            // folder target uses the folder itself; any other type leaves the
                            // folder null.
                            if (Destination_ObjectType == RemoteObjectType.Library)
                            {
                                Destination_Folder = this.destinationList.RootFolder;
                            }
                            else if (Destination_ObjectType == RemoteObjectType.Folder)
                            {
                                Destination_Folder = destination_Object as SPFolder;
                            }
                            if (Source_ObjectType == RemoteObjectType.File)
                            {
                                Source_File = source_Object as SPListItem;
                                // For a file, the job's shared file options are changed to export
                                // specific versions, from the entry's start version to the file's
                                // current major version. These settings stay changed after the
                                // call.
                                exportJob.FileOptions.VersionStartRange = preExportLog.VersionStart;
                                exportJob.FileOptions.VersionEndRange = Source_File.Version.Major.ToString();
                                exportJob.FileOptions.VersionType = Pelvera.XPlica.Exporting.Model.FileOptions.ExportVersionType.SpecificVersions;
                                ExportFileVersions(Source_File, Destination_Folder, 0.0);
                                ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.InfoCategory(), GlobalConstants.ExportListsLocation(), Source_File.AbsoluteUrl, Source_File.Title);
                            }
                        }
                    }
                }
                else
                {
                    ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.InfoCategory(), GlobalConstants.VersionExportLocation(), GlobalConstants.VersionExportSkippedMessage());
                }
            }
            catch (Exception er)
            {
                // Any exception in the version pass is logged, and the export still finishes.
                ExceptionManagement.LogManager.GetLogger().WriteToLog(GlobalConstants.ExceptionCategory(), GlobalConstants.SiteCreationLocation(), GlobalConstants.VersionExportErrorPrefix(), er.Message);
            }

            // Called after the loop and the version pass in every path through this method.
            FinishExport();
        }
    }
}
