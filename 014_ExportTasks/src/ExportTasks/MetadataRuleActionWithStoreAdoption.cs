/*
 * Builds and checks a one-row metadata rule table for a single exported store, such as a list item
 * or its content. EvaluateRuleAsync fetches the store's unique key and adds fixed columns to the
 * shared RuleTable. AddFieldColumnsAsync adds one typed column for each configured field that
 * matches a list field. ExportRuleAsync then may pull item version records through the database
 * service, fills RuleRow with converted field values and runs RuleFilter over that single row. The
 * rule's outcome and the ExportIfRuleSatisfied setting together decide whether the store is
 * exported. Every method catches its own exceptions and logs them rather than passing them to the
 * caller.
 */
namespace ExportTasks
{
    using System;
    using System.Data;
    using System.Data.SQLite;
    using System.Threading.Tasks;
    using App.Resources;
    using App.Sharepoint.Export;
    using Converters;
    using Diagnostics2;
    using ExportApi;
    using Pelvera.SPListX.Exporting.Model;

    internal abstract partial class MetadataRuleActionWithStoreAdoption : MetadataRuleBase
    {
        /// <summary>
        /// Correlation key used in every log entry; it stays Guid.Empty until EvaluateRuleAsync
        /// loads the store's key, so it should run before the other methods.
        /// </summary>
        protected Guid RuleActionUniqueKey;
        /// <summary>
        /// Store being evaluated; it supplies the list fields, field values, URLs and the key for
        /// the item or content query.
        /// </summary>
        protected readonly IStore TaskStore;
        protected readonly SharePointListExporter Exporter;
        /// <summary>
        /// Receives the record count and the copied version records collected in ExportRuleAsync.
        /// </summary>
        protected readonly ExportResultInfo ExportResult;

        /// <summary>
        /// Keeps the given references as they are; no store call happens until EvaluateRuleAsync.
        /// </summary>
        internal MetadataRuleActionWithStoreAdoption(IStore sourceStore, ExportResultInfo exportResult,
            SharePointListExporter exporter, string ruleActionType) : base(ruleActionType)
        {
            RuleActionUniqueKey = Guid.Empty;
            TaskStore = sourceStore;
            Exporter = exporter;
            ExportResult = exportResult;
        }

        #region "METADATA ACTION METHODS"

        /// <summary>
        /// Gets the store key first, so any error logged while adding columns already carries it.
        /// The nine fixed columns are added by name; calling this again on the same table throws
        /// DuplicateNameException, which is logged, and the method still returns true in every
        /// case.
        /// </summary>
        internal override async Task<bool> EvaluateRuleAsync()
        {
            RuleActionUniqueKey = await TaskStore.GetUniqueKeyAsync();
            try
            {
                if (RuleTable == null)
                    RuleTable = new DataTable();
                RuleTable.Columns.Add(new DataColumn(StringTable.ReadText300(), typeof(string)));
                RuleTable.Columns.Add(new DataColumn(StringTable.ReadText301(), typeof(string)));
                RuleTable.Columns.Add(new DataColumn(StringTable.ReadText293(), typeof(DateTime)));
                RuleTable.Columns.Add(new DataColumn(StringTable.ReadText302(), typeof(DateTime)));
                RuleTable.Columns.Add(new DataColumn(StringTable.ReadText303(), typeof(string)));
                RuleTable.Columns.Add(new DataColumn(StringTable.ReadText003(), typeof(DateTime)));
                RuleTable.Columns.Add(new DataColumn(StringTable.ReadText308(), typeof(DateTime)));
                RuleTable.Columns.Add(new DataColumn(StringTable.ReadText309(), typeof(string)));
                RuleTable.Columns.Add(new DataColumn(StringTable.ReadText006(), typeof(double)));
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(RuleActionUniqueKey, StringTable.ReadText414(), StringTable.ReadText311(), new[]{ex.Message});
            }

            return true;
        }

        /// <summary>
        /// Adds one column per configured field that matches a list field by title, ignoring case,
        /// so CopyCustomColumnsIntoMetadataRuleRow has a typed cell to write into. A failure
        /// anywhere is logged and ends the loop, so later fields get no column.
        /// </summary>
        protected async Task AddFieldColumnsAsync()
        {
            try
            {
                if (RuleTable == null)
                    RuleTable = new DataTable();
                if (RuleTable != null)
                {
                    foreach (var item in SharePointListExporter.TaskSettings.FieldNameCollection)
                    {
                        // Rewrites the display name on the shared settings item itself, so later
                        // matching in this class and elsewhere sees the new name.
                        if (string.Equals(item.DisplayName, StringTable.ReadRenamedFieldTitle(), StringComparison.InvariantCultureIgnoreCase))
                        {
                            item.DisplayName = StringTable.DecodeAt2494Len10();
                        }

                        // The list's fields are fetched again for each configured field; every
                        // list field with the same title is checked.
                        var sourceListVersions = await TaskStore.GetList().GetFieldsAsync();
                        foreach (var listVersion in sourceListVersions)
                        {
                            // The check against existing columns avoids DuplicateNameException
                            // when two configured entries, or a rename, resolve to the same
                            // internal name; one internal name is never given a column.
                            if (string.Equals(item.DisplayName, listVersion.GetTitle(), StringComparison.InvariantCultureIgnoreCase) && listVersion.GetInternalName() != StringTable.DecodeAt5230Len22()
                                && !RuleTable.Columns.Contains(listVersion.GetInternalName()))
                            {
                                // The column type follows the field kind: the date kind becomes
                                // DateTime, three kinds become double and every other kind becomes
                                // string, matching the values the copy method writes.
                                if (listVersion.GetFieldTypeKind() == StringTable.ReadText416())
                                {
                                    RuleTable.Columns.Add(new DataColumn(listVersion.GetInternalName(), typeof(DateTime)));
                                }
                                else if (listVersion.GetFieldTypeKind() == StringTable.ReadText419())
                                {
                                    RuleTable.Columns.Add(new DataColumn(listVersion.GetInternalName(), typeof(double)));
                                }

                                else if (listVersion.GetFieldTypeKind() == StringTable.ReadText420())
                                {
                                    RuleTable.Columns.Add(new DataColumn(listVersion.GetInternalName(), typeof(double)));
                                }
                                else if (listVersion.GetFieldTypeKind() == StringTable.DecodeAt34522Len14())
                                {
                                    RuleTable.Columns.Add(new DataColumn(listVersion.GetInternalName(), typeof(double)));
                                }
                                else
                                { 
                                    RuleTable.Columns.Add(new DataColumn(listVersion.GetInternalName(), typeof(string)));
                                         
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(RuleActionUniqueKey, StringTable.ReadText414(), StringTable.DecodeAt10052Len88(), new[]{ex.Message});
            }
        }

        /// <summary>
        /// Fills RuleRow from the store's current field values for each configured field whose
        /// title matches a list field. Each matched field must already have a column from
        /// AddFieldColumnsAsync; a missing column or a value that fails to parse throws, and the
        /// outer catch logs it and skips all remaining fields.
        /// </summary>
        protected virtual async Task CopyCustomColumnsIntoMetadataRuleRow()
        {
            try
            {
                string fieldInternalName = string.Empty;
                string valueText = string.Empty;
                // With no table there is nothing to write into; otherwise a new row is created
                // from the table so it has the table's columns.
                if (RuleTable == null) return;
                if (RuleRow == null)
                    RuleRow = RuleTable.NewRow();
             
                var listVersions = await TaskStore.GetList().GetFieldsAsync();
                foreach (var column in SharePointListExporter.TaskSettings.FieldNameCollection)
                {
                    foreach (var listVersion in listVersions)
                    {
                        if (string.Equals(column.DisplayName, listVersion.GetTitle(), StringComparison.InvariantCultureIgnoreCase))
                        {

                            fieldInternalName = listVersion.GetInternalName();

                                // The value collection is keyed by the field object, so a field
                                // with no stored value leaves valueText empty rather than
                                // throwing.
                                var fieldValues = await TaskStore.GetFieldValueCollectionAsync();

                                valueText = string.Empty;
                                if (fieldValues.ContainsKey(listVersion))
                                    valueText = fieldValues[listVersion].ValueText; 

                                if (listVersion.GetFieldTypeKind() == StringTable.ReadText416())
                                {
                                    //Date
                                    DateTime dateTime = DateTime.MinValue;
                                    // Only the date part is stored, so the time of day is dropped;
                                    // an unparseable value is logged and the cell is left as it
                                    // was, while a null value is shown in the log as a fixed text.
                                    if ((!string.IsNullOrEmpty(valueText)) && (DateTime.TryParse(valueText, out dateTime)))
                                        RuleRow[fieldInternalName] =dateTime.Date;
                                    else
                                        DiagnosticLogger.GetInstance().WriteLine(RuleActionUniqueKey, StringTable.ReadText414(),
                                            StringTable.ReadText417(), new[]{valueText ?? StringTable.ReadText418()});

                                }
                                else if (listVersion.GetFieldTypeKind() == StringTable.ReadText419())
                                {
                                    //Number
                                    if ((!string.IsNullOrEmpty(valueText)))
                                        RuleRow[fieldInternalName] = Convert.ToDouble(Double.Parse(valueText));
                                    else
                                        RuleRow[fieldInternalName] = 0;
                                }
                                else if (listVersion.GetFieldTypeKind() == StringTable.ReadText420()) 
                                {
                                    //Currency
                                    if ((!string.IsNullOrEmpty(valueText)))
                                    {
                                        // Locale 0 means no culture, so nothing is stripped. For
                                        // example, locale 1033 gives the symbol "$", turning
                                        // "$12.50" into "12.50", which is stored as 12.5.
                                        if (listVersion.GetLocale() != 0)
                                        {

                                            string currencySymbol = new System.Globalization.CultureInfo(listVersion.GetLocale()).NumberFormat.CurrencySymbol;

                                            valueText = valueText.Replace(currencySymbol, string.Empty);
                                        }
                                        RuleRow[fieldInternalName] = Convert.ToDouble(Double.Parse(valueText));
                                    }
                                    else
                                    {
                                        RuleRow[fieldInternalName] = 0;
                                    }
                                }
                                else if (listVersion.GetFieldTypeKind() == StringTable.ReadText421())
                                {
                                    if ((!string.IsNullOrEmpty(valueText)))
                                    {
                                        // A value equal to the first text, or any value other than
                                        // the second text, stores the same text; only the second
                                        // text, matched ignoring case, stores the other one. An
                                        // empty value stores an empty string.
                                        if (valueText == StringTable.ReadText365())
                                            RuleRow[fieldInternalName] = StringTable.DecodeAt132Len4();
                                        else if (valueText.Equals(StringTable.DecodeAt20102Len6(), StringComparison.InvariantCultureIgnoreCase))
                                            RuleRow[fieldInternalName] = StringTable.DecodeAt1734Len6();
                                        else
                                            RuleRow[fieldInternalName] = StringTable.DecodeAt132Len4();
                                    }
                                    else
                                    {
                                        RuleRow[fieldInternalName] = "";
                                    }
                                }
                                else if (listVersion.GetFieldTypeKind() == StringTable.ReadFieldTypeText1())
                                {
                                    if ((!string.IsNullOrEmpty(valueText)))
                                    {
                                        RuleRow[fieldInternalName] = valueText;
                                    }
                                    else
                                    {
                                        RuleRow[fieldInternalName] = "";
                                    }

                                }
                                else if (listVersion.GetFieldTypeKind() == StringTable.ReadFieldTypeText2() || listVersion.GetFieldTypeKind() == StringTable.DecodeAt25212Len22()
                                    || listVersion.GetFieldTypeKind() == StringTable.DecodeAt4136Len22() || listVersion.GetFieldTypeKind() == StringTable.ReadFieldTypeText3()
                                    || listVersion.GetFieldTypeKind() == StringTable.DecodeAt3074Len22())
                                {
                                    if ((!string.IsNullOrEmpty(valueText)))
                                    {
                                        RuleRow[fieldInternalName] = valueText;
                                    }
                                    else
                                    {
                                        RuleRow[fieldInternalName] = "";
                                    }
                                }
                                else if (!string.IsNullOrEmpty(valueText))
                                {
                                    RuleRow[fieldInternalName] = valueText;
                                }
                                else
                                {
                                    //when Value Text is null or empty keep it blank.
                                    RuleRow[fieldInternalName] = "";
                                }
                            
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(RuleActionUniqueKey, StringTable.ReadText414(), StringTable.ReadText417(), new[]{ex.Message});
            }
        }

        /// <summary>
        /// Returns true only when the store should be exported. Example: if validation gives
        /// Satisfied and ExportIfRuleSatisfied is true, it returns true; if validation gives
        /// NotSatisfied and the setting is false, it also returns true; ErrorOccurred or any caught
        /// exception returns false.
        /// </summary>
        internal override async Task<bool> ExportRuleAsync()
        {
            bool isMetadataRuleExecuted = false;
            try
            {
                bool isItemRule = false;
                bool isRuleFound = false;
                string contentUrl = string.Empty;
                //Find whether Items are mentioned in metadata rules
                foreach (ExportRules metadataRuleEntity in SharePointListExporter.TaskSettings.ItemMetadataRules)
                {
                    if (metadataRuleEntity.DisplayRule.Contains(StringTable.ReadText411()))
                    {
                        isRuleFound = true;
                        isItemRule = true;
                        break;
                    }
                    if (metadataRuleEntity.DisplayRule.Contains(StringTable.ReadText412()))
                    {
                        isRuleFound = true;
                        isItemRule = false;
                        break;
                    }
                }
                if (isRuleFound)
                {
                    Uri webUri = new Uri(TaskStore.GetList().GetWeb().GetUrl());
                    string relativeUrl = await TaskStore.GetServerRelativeUrlAsync();
                    // The absolute content URL is built from the web URL and the store's
                    // server-relative path, then encoded into the query below.
                    contentUrl = UrlConverter.Combine(webUri, relativeUrl);
                    // The key matching the chosen mode is set up on the store before the query
                    // text is built from its web name.
                    if (!isItemRule)
                        TaskStore.EnsureContentKey();
                    else
                        TaskStore.EnsureItemKey();

                    var extractItemVersionsQuery = string.Format(StringTable.ReadText413() + TaskStore.GetStoreWebName() + StringTable.ReadText248(), UrlConverter.Encode(contentUrl));
                    // Each returned record is passed to AddContentExportDateToDestination, and the
                    // count the service returns is stored on the result.
                    ExportResult.RecordCount = await Exporter.DBService.AddToDatasetExportRules<ItemVersionRecord>(new SQLiteCommand(extractItemVersionsQuery), AddContentExportDateToDestination);
                }

                // The row is prepared first, then custom values and default values are written,
                // and only then is the filter run against the finished row.
                PrepareMetadataRule();
                if (SharePointListExporter.TaskSettings.FieldNameCollection.Count > 0)
                    await CopyCustomColumnsIntoMetadataRuleRow();
                await CopyDefaultValueIntoMetadataRuleRowAsync();
                //Validate the Metadata Rule according exporting list item metadata
                SharePointListExporter.MetadataRuleValidationResult metadataRuleValidationResult = ValidateMetadataRule();
                if (metadataRuleValidationResult == SharePointListExporter.MetadataRuleValidationResult.Satisfied && SharePointListExporter.TaskSettings.ItemRuleSettings.ExportIfRuleSatisfied)
                    isMetadataRuleExecuted = true;
                else if (metadataRuleValidationResult == SharePointListExporter.MetadataRuleValidationResult.NotSatisfied && !SharePointListExporter.TaskSettings.ItemRuleSettings.ExportIfRuleSatisfied)
                    isMetadataRuleExecuted = true;
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(RuleActionUniqueKey, StringTable.ReadText414(), StringTable.ReadText415(), new[]{ex.Message});
            }
            return isMetadataRuleExecuted;
        }

        /// <summary>
        /// Reads the shared task setting each time, so it reflects the current setting value.
        /// </summary>
        protected override bool ExportIfRuleSatisfied { get { return SharePointListExporter.TaskSettings.ItemRuleSettings.ExportIfRuleSatisfied; } }

        /// <summary>
        /// Clears the table and adds only RuleRow, so Select can return at most one row; one match
        /// means Satisfied and none means NotSatisfied. An empty filter counts as Satisfied, a
        /// missing table keeps ErrorOccurred, and an exception sets ErrorOccurred.
        /// </summary>
        protected override SharePointListExporter.MetadataRuleValidationResult ValidateMetadataRule()
        {
            SharePointListExporter.MetadataRuleValidationResult ruleValidationResult = SharePointListExporter.MetadataRuleValidationResult.ErrorOccurred;
            try
            {
                if (RuleTable != null)
                {
                    try
                    {
                        RuleTable.Rows.Clear();
                        if (RuleRow != null)
                        {
                            RuleTable.Rows.Add(RuleRow);
                            // Accepting changes after the add leaves the row in the Unchanged
                            // state before the filter runs.
                            RuleRow.AcceptChanges();
                        }
                        if (RuleFilter != string.Empty)
                        {
                            DataRow[] rows = null;
                            if (IsVoiliationInfoRowNeeded)
                            {
                                rows = RuleTable.Select(RuleFilter);
                            }
                            else
                            {
                                rows = RuleTable.Select(RuleFilter);
                            }
                            if (rows != null && rows.Length == 1)
                            {
                                ruleValidationResult = SharePointListExporter.MetadataRuleValidationResult.Satisfied;
                                // The success message is posted to the logger rather than written
                                // directly, and the store title is read inside that action.
                                DiagnosticLogger.Post(new Action(() =>
                                {
                                    DiagnosticLogger.GetInstance().WriteLine(RuleActionUniqueKey, StringTable.ReadText414(), StringTable.ReadTextAt9316Length40(), new string[]{StringTable.ReadTextAt32624Length52(), TaskStore.GetStoreTitleAsync().Result, RuleFilter});
                                }));
                            }
                            else
                            {
                                ruleValidationResult = SharePointListExporter.MetadataRuleValidationResult.NotSatisfied;
                            }
                        }
                        else
                        {
                            ruleValidationResult = SharePointListExporter.MetadataRuleValidationResult.Satisfied;
                        }
                    }
                    catch (Exception ex)
                    {
                        ruleValidationResult=SharePointListExporter.MetadataRuleValidationResult.ErrorOccurred;
                        // The log key here is fetched again from the store, while the outer catch
                        // uses the saved RuleActionUniqueKey.
                        DiagnosticLogger.GetInstance().WriteError(TaskStore.GetUniqueKeyAsync().Result, StringTable.ReadText414(), StringTable.ReadTextAt9316Length40(), new string[]{ex.Message});
                    }
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(RuleActionUniqueKey, StringTable.ReadText414(), StringTable.ReadTextAt9316Length40(), new string[]{ex.Message});
            }
            return ruleValidationResult;
        }

        #endregion

        #region "DELEGATES"

        /// <summary>
        /// Callback for each version record from the rule query: copies the export date, version,
        /// source URL and item id into a new record added to ExportResult.Items. A failure is
        /// logged under a new random key instead of the rule key, so it is not linked to this
        /// rule's other entries.
        /// </summary>
        private void AddContentExportDateToDestination(ItemVersionRecord entity)
        {
            try
            {
                ExportResult.Items.Add(new ItemVersionRecord() { ExportDate = entity.ExportDate, Version = entity.Version, SourceUrl = entity.SourceUrl, ItemId = entity.ItemId });
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.NewGuid(), StringTable.ReadText414(), StringTable.ReadText415(), new string[]{ex.Message});
            }
        }

        #endregion
    }
}
