/*
 * Builds the list exporter and runs its setup stages before items are exported. The constructor
 * gives every state field a starting value, stores the credential and proxy arguments, creates the
 * export client, and only then calls SetupServices and CreateTables. InitializeExport selects
 * batch or search settings by source type, saves the summary, counts selected items, loads an
 * optional metadata template, prepares the output folders and tables, loads the rule tables when
 * any export condition is on, and sets the progress step. AddDefaultMetadataRules appends one
 * default folder rule, one default item rule and one field-name entry to the settings.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Data;
using Pelvera.SharePoint.Remoting.RequestManagement;
using Pelvera.SPListX.Exporting.Model;
using Pelvera.SharePoint.Remoting.Search;

namespace ListExport
{
    /// <summary>
    /// Export Engine for SPList Base
    /// </summary>
    public partial class ListExporter : ExportJobBase, IMetadataTracker, ExportHostModel.IExportCallbacks
    {
        #region Constructor
        /// <summary>
        /// SPList Base Export Engine
        /// </summary>
        /// <param name="siteURL">Site Collection URL</param>
        /// <param name="webURL">Site URL</param>
        /// <param name="spSiteListId">Site List Id</param>
        /// <param name="siteCredentials">User Credentials of the SW</param>
        /// <param name="spAuthMode">Authentication Type of the SW</param>
        /// <param name="applyDefaultCredentials">Use Default Credential Value - True/False</param>
        /// <param name="useDefaultProxy">Use Proxy Credential Value - True/False</param>
        /// <param name="proxyServer">Proxy Server Value</param>
        public ListExporter(string siteURL, string webURL, string spSiteListId, System.Net.ICredentials siteCredentials, SPAuthenticationMode spAuthMode, bool applyDefaultCredentials, bool useDefaultProxy, string proxyServer)
            : base(siteURL, webURL, spSiteListId, siteCredentials, spAuthMode)
        {
            // Fields are set before SetupServices and CreateTables run at the end, so those calls
            // see initialized collections and strings.
            this.searchServiceType = SearchServiceType.ManagedSearchService; this.assetId = string.Empty; _exportHandler = new ExportHostModel.ExportEventSource();
            this.currentUserDomain = string.Empty; this.exportUserName = string.Empty; this.itemPathNewName = "";
            this.userDomain = string.Empty; this.userToImpersonate = string.Empty; this.isItemCountFetchComplete = true; this.ListViews = new List<ListViewInformation>();
            this.currentSearchCondition = ""; this.listTemplate = StringTable.ReadText293(); this.versionLimit = 1; this.exportSettingsFilePath = string.Empty;
            this.isFileNameConsolidationEnabled = true; this.currentNumberingCount = string.Empty; this.setCreatedDateForCommonPath = string.Empty;
            this.preListItemExportTime = DateTime.Now; this.currListItemExportTime = DateTime.Now; this.previousExportTime = DateTime.Now; this.preListItemModifiedTime = DateTime.Now;
            this.approvalStatus = string.Empty; this.lastItemExportTimeStamp = string.Empty;
            this.lastListExportTimeStamp = string.Empty; this.createdDateTimeStamp = string.Empty; this.createdBy = string.Empty; this.createdByAccountID = string.Empty; this.modifiedDateTimeStamp = string.Empty;
            this.modifiedBy = string.Empty; this.modifiedByAccountID = string.Empty; this.currentVersionModifiedBy = string.Empty; this.version = string.Empty; this.setModifiedDateForCommonPath = string.Empty;
            this.site = string.Empty; this.itemFileSize = string.Empty; this.folderPath = string.Empty; this.fileExtension = string.Empty;
            this.effectiveServerType = string.Empty; this.listName = string.Empty; this.sanitizedListName = string.Empty; this.isItemExportApplicable = string.Empty; this.lastExportVersionNumber = string.Empty;
            // isExportConditionSatisfied starts true and filterQuery and searchQuery start empty;
            // ExportListItem recomputes the condition for each item.
            this.filterQuery = string.Empty; this.searchQuery = ""; this.itemTable = new DataTable(); this.isExportConditionSatisfied = true;
            this.listExportStartTime = DateTime.Now; this.dataFromADModifyTimeStamp = DateTime.Now; this.lastExportTime = DateTime.Now;
            this.ADProperty = string.Empty; this.adPropertyCaption = string.Empty; this.isNewExport = true;
            this.copyACLForSubFiles = new List<string>(); this.exportedFolderPaths = new List<string>(); this.exportedFilePaths = new List<string>();
            this.AD_Settings = new ADSettings();
            // arrDateForCommonPath starts empty and is replaced after its dates are applied in
            // ExportListItem's finally block.
            this.arrDateForCommonPath = new Dictionary<string, List<DateTime>>();
            this.failedItemPaths = new List<string>();
            this.IFolderListItemName = string.Empty;
            this.docSetCurrentItemInSubItemLoopCount = string.Empty;
            this.referenceManagementId = string.Empty;
            this.serviceUrl = string.Empty;
            this.fileTable = new DataTable();
            this.templateManager = new TemplateManager();
            this.mappingXmlTemplate = string.Empty;
            this.fileNameDestOption = "";
            this.numberingCountForPath = "";
            this.mappingXmlTemplateName = "";
            this.proxyServerAddress = "";

            // Page maximum and item limit both start at 15.
            this.pageMaximumLimit = this.itemLimit = 15;
            this.tempPath = this.MetadataPath = this.tempPathForAttachments = string.Empty;
            // IsSaveContent takes applyDefaultCredentials, hasBrowserModeSyntax takes
            // useDefaultProxy, and proxyServerAddress takes the proxy argument, replacing the
            // empty value set above.
            this.IsSaveContent = applyDefaultCredentials;
            this.hasBrowserModeSyntax = useDefaultProxy;
            this.proxyServerAddress = proxyServer;
            this.exportClient = new ExportHostModel.ExportClient();
            // This call runs before SetupServices and CreateTables.
            ExportSettingsModel.ProgressTracker.__n7c6805c69d6f2747d1d935f8();
            SetupServices();
            CreateTables();
        }
        #endregion
        #region Pre Export
        /// <summary>
        /// Intentionally empty; the preparation work is in PrepareExport2 and InitializeExport.
        /// </summary>
        internal override void OnBeforeExport()
        {
        }

        internal override bool PrepareExport2()
        {
            // Resets the processed count, loads the AD properties for the path, and saves the
            // summary and data set before the condition flags are set.
            this.processedItemCount = 0; LoadADPropertiesForPath(); this.SaveSummaryRow(); this.SaveDataSetFile(); _exportSettings.FolderRuleSettings.ApplyExportCondition = true;
            // After this runs, the folder and item rule settings both have ApplyExportCondition
            // on, so InitializeExport's rule-table check is true for them.
            _exportSettings.ItemRuleSettings.ApplyExportCondition = true; return true;
        }

        internal override bool InitializeExport()
        {
            // && binds tighter than ||, so the block is entered when the source matches with a
            // batch file name set, or whenever a batch sheet name is set, whatever the source.
            if (exportSourceType == StringTable.ReadStringAt2470Len8() && _exportSettings.BatchOptions.BatchFileName != "" || _exportSettings.BatchOptions.BatchSheetName != "")
            {
                // Inside the block only the first source loads batch settings; the other source
                // with site syntax and every remaining case only choose a file-name destination
                // option.
                if (exportSourceType == StringTable.ReadStringAt2470Len8())
                    this.TryLoadBatchSettings();
                else if (exportSourceType == StringTable.ReadStringAt758Len8() && _exportSettings.SearchOptions.SearchBy == Pelvera.SPListX.Exporting.Model.SearchOptions.SearchOptionsType.SPSiteSyntax)
                    this.fileNameDestOption = StringTable.ґ();
                else
                    this.fileNameDestOption = StringTable.Ҝ();
            }
            else if ((exportSourceType == StringTable.ReadStringAt758Len8()) && (_exportSettings.SearchOptions.SearchBy == Pelvera.SPListX.Exporting.Model.SearchOptions.SearchOptionsType.SPSiteSyntax))
            {
                // A site-syntax search without batch names also loads batch settings and uses the
                // same destination option as the site-syntax case above.
                this.TryLoadBatchSettings();
                this.fileNameDestOption = StringTable.ґ();
            }
            this.SaveSummaryRow();
            this.SaveDataSetFile();
            // totalCount starts at -1.
            this.totalCount = -1;
            // Browse-mode searches count the selected search items; every other task counts the
            // export items.
            if (_exportSettings.GetTaskType() == StringTable.ReadStringAt758Len8() && _exportSettings.SearchOptions.SearchBy == Pelvera.SPListX.Exporting.Model.SearchOptions.SearchOptionsType.BrowseMode)
                this.totalSelectedItems = _exportSettings.SearchItems.GetTotalRowCount();
            else
                this.totalSelectedItems = _exportSettings.ExportItems.GetTotalRowCount();
            if (_exportSettings.Metadata.CreateMetadataFile)
            {
                // A saved template is loaded only if both the settings subfolder and the template
                // file exist; otherwise the constructor's empty TemplateManager remains.
                if (Directory.Exists(string.Concat(ExportHostModel.PathValidator.GetSettingsFolder(), StringTable.ReadText291())) && File.Exists(string.Concat(ExportHostModel.PathValidator.GetSettingsFolder(), StringTable.ReadText292())))
                {
                    this.templateManager = ExportHostModel.ServiceLocator<TemplateManager>.LoadFromFile(string.Concat(ExportHostModel.PathValidator.GetSettingsFolder(), StringTable.ReadText292()));
                }
            }

            // Output folders and tables are prepared before the template check and the rule
            // tables, and the progress values are set last.
            PrepareOutputFolders();
            EnsureTemplateLoaded();
            if (_exportSettings.ListRuleSettings.ApplyExportCondition || _exportSettings.FolderRuleSettings.ApplyExportCondition || _exportSettings.ItemRuleSettings.ApplyExportCondition)
            {
                LoadRuleTables();
            }
            // Each item adds 100 divided by the selected count to the progress bar; with 200 items
            // the step is 0.5. With 0 items the double division gives infinity rather than
            // throwing.
            this.valueToIncreaseProgressBar = 1.0 / totalSelectedItems * 100.0;
            this.eventsToIncrease = 1.0;
            this.loopCount = 0.0;
            return true;
        }
        #endregion

        #region Setting up Export Location
        internal void PrepareOutputFolders()
        {
            try
            {
                string archiveDirectory = ExportHostModel.PathValidator.GetRunTablesFolder();
                // Run artefacts go in a folder named by ADPropertyValue under the run-tables
                // folder; the spreadsheet and metadata paths add fixed suffixes to it.
                this.ADTagExportPath = string.Concat(archiveDirectory, StringTable.π(), this.ADPropertyValue);
                this.ADTagExportExlPath = string.Concat(this.ADTagExportPath, StringTable.ReadText288());
                this.metadatainfo = string.Concat(this.ADTagExportPath, StringTable.ReadText289());
                // The folder is created only when DirectoryHelper.wl reports false for it.
                if (!FileSystemHelpers.DirectoryHelper.wl(this.ADTagExportPath))
                {
                    FileSystemHelpers.DirectoryHelper.EnsureDirectory(this.ADTagExportPath);
                }
                // The file and item tables are always initialized; the folder table is initialized
                // only for append or overwrite metadata modes.
                InitFileTable();
                InitItemTable();
                if (_exportSettings.Metadata.AppendMetadataFile || _exportSettings.Metadata.OverwriteMetadataFile)
                    InitFolderTable();
                // An existing spreadsheet from an earlier run is loaded into the file table after
                // it has been initialized.
                if (FileSystemHelpers.FileHelper.wf(this.ADTagExportExlPath))
                {
                    LoadFileTable(this.ADTagExportExlPath);
                }
            }
            catch (Exception ex)
            {
                // A failure is logged and not rethrown, so InitializeExport still goes on to the
                // template and rule steps.
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText290(), ex.Message);
            }
        }
        #endregion

        #region Setting up MetaData
        internal void EnsureTemplateLoaded()
        {
            // CreateResultTable runs only while propDetails is null, so repeated calls do not
            // rebuild it.
            if (propDetails == null)
            {
                CreateResultTable();
            }
        }

        private void AddDefaultMetadataRules()
        {
            ExportRules exportRule = null; MetadataSubRules subRules = null;
            ExportRules exportItemRule = null; MetadataSubRules subItemRules = null;
            try
            {
                // A default folder rule is always appended. With no existing rules it also sets
                // ExportIfRuleSatisfied and leaves the sub-rule's last argument empty; otherwise
                // that argument is StringTable.в(), the value ApplyFilterRules compares
                // TrimmedMatch with.
                if (_exportSettings.FolderMetadataRules.Count == 0)
                {
                    _exportSettings.FolderRuleSettings.ApplyExportCondition = true;
                    _exportSettings.FolderRuleSettings.ExportIfRuleSatisfied = true;
                    exportRule = new ExportRules(StringTable.ReadText282(), string.Empty);
                    subRules = new MetadataSubRules(StringTable.И(), string.Empty, StringTable.ReadStringAt968Len2(), StringTable.Қ(), StringTable.ReadStringAt5944Len12(), string.Empty);
                }
                else
                {
                    _exportSettings.FolderRuleSettings.ApplyExportCondition = true;
                    exportRule = new ExportRules(StringTable.ReadText283(), string.Empty);
                    subRules = new MetadataSubRules(StringTable.И(), string.Empty, StringTable.ReadStringAt968Len2(), StringTable.Қ(), StringTable.ReadStringAt5944Len12(), StringTable.в());
                }
                exportRule.SubRules = subRules;
                _exportSettings.FolderMetadataRules.Add(exportRule);

                // A default item rule is always appended; ApplyExportCondition is turned on only
                // when the item rule list was empty.
                if (_exportSettings.ItemMetadataRules.Count == 0)
                {
                    _exportSettings.ItemRuleSettings.ApplyExportCondition = true;
                    exportItemRule = new ExportRules(StringTable.ReadText284(), string.Empty);
                    subItemRules = new MetadataSubRules(StringTable.И(), string.Empty, StringTable.ReadStringAt968Len2(), StringTable.ң(), StringTable.ReadStringAt5944Len12(), string.Empty);
                }
                else
                {
                    exportItemRule = new ExportRules(StringTable.ReadText285(), string.Empty);
                    subItemRules = new MetadataSubRules(StringTable.И(), string.Empty, StringTable.ReadStringAt968Len2(), StringTable.ң(), StringTable.ReadStringAt5944Len12(), StringTable.в());
                }
                exportItemRule.SubRules = subItemRules;
                _exportSettings.ItemMetadataRules.Add(exportItemRule);
                // The field-name entry is added on every call, so repeated calls add duplicates.
                _exportSettings.FieldNameCollection.Add(new FieldNameCollection(StringTable.И(), StringTable.ReadStringAt5944Len12()));
            }
            catch (Exception ex)
            {
                // A failure part way through is logged, and the rules not yet added are not added.
                Diagnostics.LogProvider.GetErrorLogWriter().WriteToLog(StringTable.ReadStringAt2876Len28(), StringTable.ReadText287(), ex.Message);
            }
        }
        #endregion
    }
}
