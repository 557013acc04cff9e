/*
 * Prepares a list export run by turning the version and date settings into item metadata rules and
 * a list filter query, then setting up the session's data sources, log folder, tables and progress
 * counters. ApplyVersionRules resets state and edits ExportSettings; StartExportSession reads
 * those settings. The two are linked because the export conditions forced on in ApplyVersionRules
 * make StartExportSession call BuildExportTable. PrepareExportFolder and EnsureTemplatesLoaded set
 * up shared fields used by both. AddDefaultRules and RemoveDefaultRules add and later take out a
 * matching pair of default folder and item rules.
 */
using System;
using System.IO;
using System.Data;
using System.Globalization;

using Pelvera.SPListX.Exporting.Model;

using ExportContracts;
using Logging;

using FileOptions = Pelvera.SPListX.Exporting.Model.FileOptions;

namespace ListExport
{
    public partial class ListExporter : ExporterBase, IExportTask, IExportContext
    {
        /// <summary>
        /// Always returns true. Errors while building the filter query are only logged, so a failed
        /// parse still lets the run go on, with whatever rules were already added.
        /// </summary>
        internal override bool ApplyVersionRules()
        {
            // Puts the item position back to 0 and clears export state. The summary row is then
            // written and the report saved before the rules below are changed.
            currentItemIndex = 0;
            ResetExportState();
            WriteSummaryRow();
            SaveReport();

            // Turning both conditions on ensures StartExportSession later takes the
            // BuildExportTable branch.
            ExportSettings.FolderRuleSettings.ApplyExportCondition = true;
            ExportSettings.ItemRuleSettings.ApplyExportCondition = true;

            if (ExportSettings.FileOptions.VersionType == FileOptions.ExportVersionType.SpecificDateVersions)
            {
                try
                {
                    DateTime vsd = DateTime.MinValue;
                    // The start date is printed and parsed back with AssumeUniversal and
                    // AdjustToUniversal, so vsd keeps the same midnight clock value but is marked
                    // UTC. If the parse fails, the out value is DateTime.MinValue.
                    DateTime.TryParse(ExportSettings.FileOptions.VersionStartDate.Date.ToString(CultureInfo.InvariantCulture),
                        CultureInfo.InvariantCulture,
                        DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out vsd);

                    // With an end date, a range is built. Without one, only a lower bound on the
                    // start date is built.
                    if (ExportSettings.FileOptions.ExportVersionWithEndDate)
                    {
                        DateTime ved = DateTime.MinValue;
                        DateTime.TryParse(ExportSettings.FileOptions.VersionEndDate.Date.ToString(CultureInfo.InvariantCulture),
                            CultureInfo.InvariantCulture,
                            DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out ved);

                        // If the user already set item rules, only bracketed DateTimeValue rules
                        // are appended and ItemFilterQuery is left unchanged. With no prior rules,
                        // a {DateTimeValueType=...} marker rule is added as well and the filter
                        // query is set.
                        if (ExportSettings.ItemMetadataRules.Count > 0)
                        {
                            // The display text uses the date as entered, while the metadata text
                            // uses the UTC-marked value parsed above. Both use the current
                            // culture's default ToString format.
                            String displayRule1 = "[DateTimeValue=" + ExportSettings.FileOptions.VersionStartDate.Date.ToString() + "]";
                            String metadataRule1 = "[DateTimeValue=" + vsd.Date.ToString() + "]";
                            ExportRules rule1 = new ExportRules(displayRule1, metadataRule1);
                            ExportSettings.ItemMetadataRules.Add(rule1);
                            String displayRule2 = "[DateTimeValue=" + ExportSettings.FileOptions.VersionEndDate.Date.ToString() + "]";
                            String metadataRule2 = "[DateTimeValue=" + ved.Date.ToString() + "]";
                            ExportRules rule2 = new ExportRules(displayRule2, metadataRule2);
                            ExportSettings.ItemMetadataRules.Add(rule2);
                        }
                        else
                        {
                            // This curly-brace DateTimeValueType marker is what the else-if branch
                            // below searches for in DisplayRule on a later call.
                            String displayRule1 = "{DateTimeValueType=" + ExportSettings.FileOptions.VersionStartDate.Date.ToString() + "}";
                            String metadataRule1 = "{DateTimeValueType=" + vsd.Date.ToString() + "}";
                            ExportRules rule1 = new ExportRules(displayRule1, metadataRule1);
                            ExportSettings.ItemMetadataRules.Add(rule1);
                            String displayRule2 = "[DateTimeValue=" + ExportSettings.FileOptions.VersionStartDate.Date.ToString() + "]";
                            String metadataRule2 = "[DateTimeValue=" + vsd.Date.ToString() + "]";
                            ExportRules rule2 = new ExportRules(displayRule2, metadataRule2);
                            ExportSettings.ItemMetadataRules.Add(rule2);
                            // Filters on the Modified field, with FilterOp1=Geq on the start date
                            // and FilterOp2=Leq on the end date. Both dates are formatted with
                            // ExportStrings.dateOnly.
                            ExportSettings.ItemRuleSettings.ItemFilterQuery = string.Format("&FilterField1=Modified&FilterValue1={0}&FilterLookupId1=TRUE&FilterType1=DateTime&FilterOp1=Geq&FilterField2=Modified&FilterValue2={1}&FilterLookupId2=TRUE&FilterType2=DateTime&FilterOp2=Leq",
                                 vsd.Date.ToString(ExportStrings.dateOnly), ved.Date.ToString(ExportStrings.dateOnly));
                        }
                    }
                    else
                    {
                        if (ExportSettings.ItemMetadataRules.Count > 0)
                        {
                            String displayRule = "[DateTimeValue=" + ExportSettings.FileOptions.VersionStartDate.Date.ToString() + "]";
                            String metadataRule = "[DateTimeValue=" + vsd.Date.ToString() + "]";
                            ExportRules rule = new ExportRules(displayRule, metadataRule);
                            ExportSettings.ItemMetadataRules.Add(rule);
                        }
                        else
                        {
                            String displayRule = "{DateTimeValueType=" + ExportSettings.FileOptions.VersionStartDate.Date.ToString() + "}";
                            String metadataRule = "{DateTimeValueType=" + vsd.Date.ToString() + "}";
                            ExportRules rule = new ExportRules(displayRule, metadataRule);
                            ExportSettings.ItemMetadataRules.Add(rule);
                            // Filter with a single condition: Modified greater than or equal to
                            // the start date.
                            ExportSettings.ItemRuleSettings.ItemFilterQuery = string.Format("&FilterField1=Modified&FilterValue1={0}&FilterLookupId1=TRUE&FilterType1=DateTime&FilterOp1=Geq",
                                 vsd.Date.ToString(ExportStrings.dateOnly));
                        }
                    }

                    // Logs the resulting query. The query can still be the earlier value when the
                    // existing-rules branch ran.
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.exportModule, ExportStrings.logMessageFormat, "File Version Export Filter Query ", ExportSettings.ItemRuleSettings.ItemFilterQuery);
                }
                catch (Exception ex)
                {
                    ExportLogger.GetLogger().WriteToLog(ExportStrings.exportModule, ExportStrings.logMessageFormat, "Export Filter Query Generation Exception : ", ex.Message);
                }
            }

            else if (ExportSettings.ItemMetadataRules.Count > 0)
            {
                // Used when the version type is not SpecificDateVersions but item rules exist. The
                // code looks for a rule containing "DateTimeValueType", which is a substring match
                // on the display text.
                bool isDateTime = false;
                foreach (ExportRules rule in ExportSettings.ItemMetadataRules)
                {
                    if (rule.DisplayRule.Contains("DateTimeValueType"))
                    {
                        isDateTime = true;
                        break;
                    }
                }

                if (isDateTime)
                {
                    // PrepareExportFolder runs before dbTableDateTime is read, so the folder paths
                    // and tables it sets up are in place first.
                    PrepareExportFolder();
                    if (dbTableDateTime.Rows.Count > 0)
                    {
                        DataRow dr = dbTableDateTime.Rows[0];
                        if (dr != null)
                        {
                            // Only the first row's second column (index 1) is used. It is parsed
                            // the same way as the version dates, and a failed parse leaves
                            // DateTime.MinValue.
                            String dt = dr.ItemArray[1].ToString();
                            DateTime ldt = DateTime.MinValue;
                            DateTime.TryParse(dt,
                                CultureInfo.InvariantCulture,
                                DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out ldt);
                            // Replaces the filter with a single Modified greater-than-or-equal
                            // condition on that stored date.
                            ExportSettings.ItemRuleSettings.ItemFilterQuery = string.Format("&FilterField1=Modified&FilterValue1={0}&FilterLookupId1=TRUE&FilterType1=DateTime&FilterOp1=Geq",
                                 ldt.Date.ToString(ExportStrings.dateOnly));
                        }
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Always returns true. It picks the row source for the run, loads templates and tables,
        /// and resets the progress counters.
        /// </summary>
        internal override bool StartExportSession()
        {
            // In C#, && binds tighter than ||. So this branch runs either for a list site with a
            // batch file name, or whenever a batch sheet name is set, whatever the selected type.
            if (selectedType == ExportStrings.listSite && ExportSettings.BatchOptions.BatchFileName != "" || ExportSettings.BatchOptions.BatchSheetName != "")
            {
                if (selectedType == ExportStrings.listSite)
                    LoadBatchFile();
                else if (selectedType == ExportStrings.list && ExportSettings.SearchOptions.SearchBy == SearchOptions.SearchOptionsType.GetAll)
                    Separator = ExportStrings.searchRootTag;
                else
                    Separator = ExportStrings.exportRootTag;
            }
            else if (selectedType == ExportStrings.list && ExportSettings.SearchOptions.SearchBy == SearchOptions.SearchOptionsType.GetAll)
            {
                // For a plain list in GetAll search mode, the batch file is loaded and the search
                // root tag becomes the separator.
                LoadBatchFile();
                Separator = ExportStrings.searchRootTag;
            }

            WriteSummaryRow();
            SaveReport();

            // The position starts at -1 here, while ApplyVersionRules sets 0.
            currentItemIndex = -1;

            // Browse-mode list exports count and read rows from SearchItems through an OData
            // helper. Every other case reads ExportItems.
            if (ExportSettings.GetExportSettingsType() == ExportStrings.list && ExportSettings.SearchOptions.SearchBy == SearchOptions.SearchOptionsType.BrowseMode)
            {
                collectionCount = ExportSettings.SearchItems.GetTotalRowCount();
                ProgressReporter = new ItemRowSource();
                ProgressReporter.InitializeODataHelper(ExportSettings.SearchItems.sourceListUrl);
                ExportSettings.SearchItems.ODataManager = ProgressReporter;
            }
            else
            {
                collectionCount = ExportSettings.ExportItems.GetTotalRowCount();
                // A source URL ending with CSOMURLCheck (compared ignoring case) gets a CSOM
                // helper stored in Throttle. Any other URL gets an OData helper in
                // ProgressReporter. The helper is assigned back onto ExportItems so later reads go
                // through it.
                if (ExportSettings.ExportItems.sourceListUrl.EndsWith(ExportStrings.CSOMURLCheck, StringComparison.CurrentCultureIgnoreCase))
                {
                    Throttle = new ExportItemSource();
                    Throttle.InitializeCSOMHelper(ExportSettings.ExportItems.sourceListUrl, ExportSettings.ExportItems.sourceListTitle);
                    ExportSettings.ExportItems.CSOMManager = Throttle;
                }
                else
                {
                    ProgressReporter = new ItemRowSource();
                    ProgressReporter.InitializeODataHelper(ExportSettings.ExportItems.sourceListUrl);
                    ExportSettings.ExportItems.ODataManager = ProgressReporter;
                }
            }

            // Initializing Template Manager
            if (ExportSettings.Metadata.CreateMetadataFile
                && Directory.Exists(ExportPaths.apiRootLocation + ExportStrings.APIMetadataPath)
                 && File.Exists(ExportPaths.apiRootLocation + ExportStrings.APITemplatePath))
            {
                // Templates are loaded only when a metadata file is requested and both the API
                // metadata folder and the template file exist. Otherwise Templates keeps its
                // current value.
                Templates = AdSettingsLoader<TemplateManager>.Deserialize(ExportPaths.apiRootLocation + ExportStrings.APITemplatePath);
            }

            // The folder and tables are set up before BuildExportTable, which runs only when at
            // least one list, folder or item condition is on.
            PrepareExportFolder();
            EnsureTemplatesLoaded();
            if (ExportSettings.ListRuleSettings.ApplyExportCondition ||
                ExportSettings.FolderRuleSettings.ApplyExportCondition ||
                ExportSettings.ItemRuleSettings.ApplyExportCondition)
            {
                BuildExportTable();
            }

            // Each item's share of the progress bar, in percent. For example, with collectionCount
            // 4 this gives 1/4*100 = 25.
            percentageOfEachFile = 1d / collectionCount * 100d;
            TotalWeight = 1d;
            CompletedWeight = 0d;
            return true;
        }


        /// <summary>
        /// Builds the per-run log paths from logRootLocation, the log path and executionID, then
        /// creates the tables used to record results. Exceptions are logged and not rethrown, so
        /// callers continue even if setup failed part-way.
        /// </summary>
        internal void PrepareExportFolder()
        {
            try
            {
                String rootPath = ExportPaths.logRootLocation;
                // The trailing backslash lets the metadata folder and first-level log file names
                // be appended directly.
                logFolder = rootPath + ExportStrings.logPath + executionID + "\\";
                metadataFolder = logFolder + ExportStrings.metadataRootPath;
                firstLogFilePath = logFolder + ExportStrings.firstLevelLogFileName;
                if (!DirectoryHelper.DirectoryExists(logFolder))
                    DirectoryHelper.CreateDirectory(logFolder);

                // The file and item tables are always created. The folder table is created only
                // when metadata is appended or overwritten.
                CreateFileTable();

                CreateItemTable();

                if (ExportSettings.Metadata.AppendMetadataFile || ExportSettings.Metadata.OverwriteMetadataFile)
                {
                    CreateFolderTable();
                }
                // An existing first-level CSV at this path is loaded after the tables are created,
                // so its rows go into the newly made file table.
                if (FileHelper.IsCSVFileExist(firstLogFilePath))
                {
                    LoadFileTable(firstLogFilePath);
                }
            }
            catch (Exception ex)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.exportModule, "Initialize Directory Exception : ", ex.Message);
            }
        }

        /// <summary>
        /// Creates the summary table only while metadataCollectionFile is null, so repeated calls
        /// do not rebuild it.
        /// </summary>
        internal void EnsureTemplatesLoaded()
        {
            if (metadataCollectionFile == null)
            {
                CreateSummaryTable();
            }
        }

        /// <summary>
        /// Adds one default folder rule and one default item rule to the settings. Each is chosen
        /// by whether that rule list was empty before the call, and a display-name field entry is
        /// added too. Errors are logged only.
        /// </summary>
        private void AddDefaultRules()
        {
            ExportRules rulesFolder = null;
            MetadataSubRules subRulesFolder = null;
            ExportRules rulesFile = null;
            MetadataSubRules subRulesFile = null;

            try
            {
                // With no folder rules yet, the condition and ExportIfRuleSatisfied are both
                // switched on. The schema rule uses a not-null sub-rule without the checkbox
                // argument. When rules already exist, the schema1 form with the checkbox argument
                // is used instead.
                if (ExportSettings.FolderMetadataRules.Count == 0)
                {
                    ExportSettings.FolderRuleSettings.ApplyExportCondition = true;
                    ExportSettings.FolderRuleSettings.ExportIfRuleSatisfied = true;
                    rulesFolder = new ExportRules(ExportStrings.folderMetadataSchema, String.Empty);
                    subRulesFolder = new MetadataSubRules(ExportStrings.displayName, String.Empty,
                        ExportStrings.isEqualTo, ExportStrings.isNotNull, ExportStrings.and, string.Empty);
                }
                else
                {
                    ExportSettings.FolderRuleSettings.ApplyExportCondition = true;
                    rulesFolder = new ExportRules(ExportStrings.folderMetadataSchema1, String.Empty);
                    subRulesFolder = new MetadataSubRules(ExportStrings.displayName, String.Empty,
                        ExportStrings.isEqualTo, ExportStrings.isNotNull, ExportStrings.and, ExportStrings.checkbox);
                }

                rulesFolder.SubRules = subRulesFolder;
                ExportSettings.FolderMetadataRules.Add(rulesFolder);

                // Items follow the same choice, using a boolean sub-rule. ExportIfRuleSatisfied is
                // not set for items.
                if (ExportSettings.ItemMetadataRules.Count == 0)
                {
                    ExportSettings.ItemRuleSettings.ApplyExportCondition = true;
                    rulesFile = new ExportRules(ExportStrings.itemMetadataSchema, String.Empty);
                    subRulesFile = new MetadataSubRules(ExportStrings.displayName, String.Empty,
                        ExportStrings.isEqualTo, ExportStrings.isBoolean, ExportStrings.and, string.Empty);
                }
                else
                {
                    rulesFile = new ExportRules(ExportStrings.itemMetadataSchema1, String.Empty);
                    subRulesFile = new MetadataSubRules(ExportStrings.displayName, String.Empty,
                        ExportStrings.isEqualTo, ExportStrings.isBoolean, ExportStrings.and, ExportStrings.checkbox);
                }

                rulesFile.SubRules = subRulesFile;
                ExportSettings.ItemMetadataRules.Add(rulesFile);

                ExportSettings.FieldNameCollection.Add(new FieldNameCollection(ExportStrings.displayName, ExportStrings.checkboxDescription));
            }
            catch (Exception ex)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.exportModule, "Apply Metadata Rule Exception : ", ex.Message);
            }
        }

        /// <summary>
        /// Undoes AddDefaultRules by rebuilding the rule it would have added and removing the first
        /// stored rule that AreEqual matches. If no rule matches, that list is left unchanged.
        /// </summary>
        private void RemoveDefaultRules()
        {
            ExportRules rulesFolder = null;
            MetadataSubRules subRulesFolder = null;
            ExportRules rulesFile = null;
            MetadataSubRules subRulesFile = null;

            try
            {
                // A count of 1 is taken to mean the default rule is the only one, which matches
                // AddDefaultRules on an empty list. For example, if 0 folder rules existed before
                // adding, 1 now remains, so the no-checkbox schema form is rebuilt. With 3
                // remaining, the schema1 checkbox form is rebuilt.
                if (ExportSettings.FolderMetadataRules.Count == 1)
                {
                    rulesFolder = new ExportRules(ExportStrings.folderMetadataSchema, String.Empty);
                    subRulesFolder = new MetadataSubRules(ExportStrings.displayName, String.Empty,
                        ExportStrings.isEqualTo, ExportStrings.isNotNull, ExportStrings.and, string.Empty);
                }
                else
                {
                    rulesFolder = new ExportRules(ExportStrings.folderMetadataSchema1, String.Empty);
                    subRulesFolder = new MetadataSubRules(ExportStrings.displayName, String.Empty,
                        ExportStrings.isEqualTo, ExportStrings.isNotNull, ExportStrings.and, ExportStrings.checkbox);
                }
                ExportRules expRuleFolder = ExportSettings.FolderMetadataRules.Find(p => p.AreEqual(rulesFolder));
                if (expRuleFolder != null)
                {
                    ExportSettings.FolderMetadataRules.Remove(expRuleFolder);
                }

                // The item list is checked the same way, against the boolean sub-rule forms.
                if (ExportSettings.ItemMetadataRules.Count == 1)
                {
                    rulesFile = new ExportRules(ExportStrings.itemMetadataSchema, String.Empty);
                    subRulesFile = new MetadataSubRules(ExportStrings.displayName, String.Empty,
                        ExportStrings.isEqualTo, ExportStrings.isBoolean, ExportStrings.and, string.Empty);
                }
                else
                {
                    rulesFile = new ExportRules(ExportStrings.itemMetadataSchema1, String.Empty);
                    subRulesFile = new MetadataSubRules(ExportStrings.displayName, String.Empty,
                        ExportStrings.isEqualTo, ExportStrings.isBoolean, ExportStrings.and, ExportStrings.checkbox);
                }
                ExportRules expRuleFile = ExportSettings.ItemMetadataRules.Find(p => p.AreEqual(rulesFile));
                if (expRuleFile != null)
                {
                    ExportSettings.ItemMetadataRules.Remove(expRuleFile);
                }
                // Asks to remove a new display-name field entry built with the same values that
                // AddDefaultRules added.
                ExportSettings.FieldNameCollection.Remove(new FieldNameCollection(ExportStrings.displayName, ExportStrings.checkboxDescription));
            }
            catch (Exception ex)
            {
                ExportLogger.GetLogger().WriteToLog(ExportStrings.exportModule, "Remove Metadata Rule Exception : ", ex.Message);
            }
        }
    }
}
