/*
 * Decides whether one source item should be exported by evaluating folder metadata rules against a
 * single rule row. EvaluateRuleAsync runs first and adds three extra columns, plus custom field
 * columns, to the shared RuleTable when export conditions are enabled. ExportRuleAsync then checks
 * the folder rules for a date rule and, if one is found, loads the item's earlier export records
 * from the SQLite log database into ExportResult. It then calls PrepareMetadataRule to rewrite
 * RuleFilter with the last export date and version, fills RuleRow with custom and default values,
 * and validates the row. Every method logs its exceptions and does not rethrow them.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.Linq;
using System.Threading.Tasks;
using Pelvera.SPListX.Exporting.Model;
using App.Resources;
using App.Sharepoint.Export;
using ExportApi;
using Converters;
using Diagnostics2;

namespace ExportTasks
{
    internal class MetadataRuleExporter3 : MetadataRuleActionWithStoreAdoption
    {
        /// <summary>
        /// Item whose name and server-relative URL are written into the rule row and used to build
        /// the log-database lookup URL, while SourceItem supplies the metadata.
        /// </summary>
        private ExportFile exportItem;

        public MetadataRuleExporter3(ExportFile exportItem, ExportFile sourceItem, ExportResultInfo resultInfo, SharePointListExporter listExporter, string ruleFilter)
            : base(sourceItem, resultInfo, listExporter, ruleFilter)
        {
            this.exportItem = exportItem;
        }

        /// <summary>
        /// Columns are added only when ApplyExportCondition is set; the later writes to these
        /// column names in CopyDefaultValueIntoMetadataRuleRowAsync depend on this having run.
        /// </summary>
        internal override async Task<bool> EvaluateRuleAsync()
        {
            try
            {
                if (SharePointListExporter.TaskSettings.FolderRuleSettings.ApplyExportCondition)
                {
                    await base.EvaluateRuleAsync();

                    //Add Metadata Rule Result data table columns
                    RuleTable.Columns.Add(new DataColumn(StringTable.DecodeAt8298Len10(), typeof(Double)));
                    RuleTable.Columns.Add(new DataColumn(StringTable.DecodeAt27610Len22(), typeof(String)));
                    RuleTable.Columns.Add(new DataColumn(StringTable.DecodeAt27358Len38(), typeof(String)));

                    // Custom field columns are added only when field names are configured, which
                    // matches the same check before CopyCustomColumnsIntoMetadataRuleRow.
                    if (SharePointListExporter.TaskSettings.FieldNameCollection.Count > 0)
                    {
                        //Add custom columns in Metadata Rule Result data table
                        await AddFieldColumnsAsync();
                    }
                }

            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(ProcessId, StringTable.DecodeAt6578Len28(), StringTable.ReadText311(), new string[] { ex.Message });
            }
            // Returns true even when the settings skip the work or an exception was logged.
            return true;
        }

        internal override async Task<bool> ExportRuleAsync()
        {
            bool isExported = false;
            try
            {
                bool usingCreatedDate = false;
                bool hasDateRule = false;
                string sourceUrl = string.Empty;

                // The first rule whose DisplayRule contains either marker decides the date source.
                // The first marker is tested before the second, so a rule containing both counts
                // as the created-date case. If no rule matches, no records are read and
                // ExportResult.Items is left unchanged.
                foreach (ExportRules rule in SharePointListExporter.TaskSettings.FolderMetadataRules)
                {
                    if (rule.DisplayRule.Contains(StringTable.ReadText411()))
                    {
                        hasDateRule = true;
                        usingCreatedDate = true;
                        break;
                    }
                    if (rule.DisplayRule.Contains(StringTable.ReadText412()))
                    {
                        hasDateRule = true;
                        usingCreatedDate = false;
                        break;
                    }
                }

                if (hasDateRule)
                {
                    // Lookup URL is the parent web URL combined with the export item's
                    // server-relative URL, not the source item's.
                    sourceUrl = UrlUtility.CombineUrl(new Uri(SourceItem.GetParentList().GetParentWeb().GetUrl()), exportItem.GetServerRelativeUrl());

                    if (!usingCreatedDate)
                    {
                        SourceItem.GetModified();
                    }
                    else
                    {
                        SourceItem.GetCreated();
                    }

                    // The item id is concatenated into the template before string.Format inserts
                    // the escaped source URL.
                    string selectExportQuery = string.Format(string.Concat(StringTable.ReadText413(), SourceItem.GetId(), StringTable.ReadText248()), UrlUtility.EscapeQueryValue(sourceUrl));

                    // RecordCount takes the reader's return value, while the callback copies four
                    // fields of each row into ExportResult.Items; PrepareMetadataRule uses these
                    // values only when RecordCount is exactly 1.
                    ExportResult.RecordCount = await ListExporter.LogDatabase.ReadRowsAsync<ItemVersionRecord>(new SQLiteCommand(selectExportQuery), (item) =>
                    {
                        try
                        {
                            ExportResult.Items.Add(new ItemVersionRecord() { ExportDate = item.ExportDate, Version = item.Version, SourceUrl = item.SourceUrl, ItemId = item.ItemId });
                        }
                        catch (Exception ex)
                        {
                            // A failure on one row is logged under a fresh Guid instead of
                            // ProcessId and does not leave the callback.
                            DiagnosticLogger.GetInstance().WriteError(Guid.NewGuid(), StringTable.DecodeAt6578Len28(), StringTable.ReadTextAt9316Length16(), new string[] { ex.Message });
                        }
                    });
                }

                // Runs before the copy steps because it deletes the old row and clears the table,
                // so the copies below start from a fresh row.
                PrepareMetadataRule();

                if (SharePointListExporter.TaskSettings.FieldNameCollection.Count > 0)
                {
                    await CopyCustomColumnsIntoMetadataRuleRow();
                }
                await CopyDefaultValueIntoMetadataRuleRowAsync();

                // Export happens when the result matches ExportIfRuleSatisfied: Satisfied with
                // true, or Not_Satisfied with false. Any other result, such as Satisfied with
                // false, leaves isExported false.
                SharePointListExporter.MetadataRuleValidationResult result = ValidateMetadataRule();

                if (result == SharePointListExporter.MetadataRuleValidationResult.Satisfied && SharePointListExporter.TaskSettings.FolderRuleSettings.ExportIfRuleSatisfied)
                {
                    isExported = true;
                }
                else if (result == SharePointListExporter.MetadataRuleValidationResult.Not_Satisfied && !SharePointListExporter.TaskSettings.FolderRuleSettings.ExportIfRuleSatisfied)
                {
                    isExported = true;
                }

            }
            catch (Exception ex)
            {
                // After an exception the method returns false, so the item is not exported.
                DiagnosticLogger.GetInstance().WriteError(ProcessId, StringTable.DecodeAt6578Len28(), StringTable.ReadText415(), new string[] { ex.Message });
            }
            return isExported;
        }

        protected override async Task CopyDefaultValueIntoMetadataRuleRowAsync()
        {
            try
            {
                IList<ContentItem> contentTypes = await SourceItem.GetParentList().GetContentTypesAsync();

                // Despite its name, this holds the name of the content type whose id matches the
                // item's content type id, compared case-insensitively, or null if none matches.
                String contentTypeId = contentTypes.Where(m => m.GetId().Equals(SourceItem.GetContentTypeId(), StringComparison.InvariantCultureIgnoreCase)).Select(m => m.GetName()).FirstOrDefault();
                ItemDetails author = await SourceItem.GetAuthorAsync();
                ItemDetails editor = await SourceItem.GetEditorAsync();
                // Each date is stored twice below: its date part alone, and its UTC value. For
                // example, 14:30 local time in a UTC+2 zone is stored as 12:30 UTC.
                var createdDate = Convert.ToDateTime(SourceItem.GetCreated());
                var modifiedDate = Convert.ToDateTime(SourceItem.GetModified());

                if (RuleTable != null)
                {
                    // Reuses the row from earlier custom-column copying if there is one. NewRow
                    // only creates a row with this table's schema and does not add it to
                    // RuleTable.Rows.
                    if (RuleRow == null) { RuleRow = RuleTable.NewRow(); };
                    RuleRow[StringTable.ReadText300()] = SourceItem.GetName();
                    RuleRow[StringTable.ReadText301()] = contentTypeId;
                    RuleRow[StringTable.ReadText293()] = createdDate.Date;
                    RuleRow[StringTable.ReadText302()] = TimeZoneInfo.ConvertTimeToUtc(createdDate, TimeZoneInfo.Local);
                    // A missing author or editor is stored as an empty string instead of DBNull.
                    RuleRow[StringTable.ReadText303()] = author?.Title ?? string.Empty;

                    // The Double column added in EvaluateRuleAsync always starts at 0.0 here.
                    RuleRow[StringTable.DecodeAt8298Len10()] = 0.0;
                    RuleRow[StringTable.DecodeAt27610Len22()] = exportItem.GetName();
                    RuleRow[StringTable.DecodeAt27358Len38()] = exportItem.GetServerRelativeUrl();
                    RuleRow[StringTable.ReadText003()] = modifiedDate.Date;
                    RuleRow[StringTable.ReadText308()] = TimeZoneInfo.ConvertTimeToUtc(modifiedDate, TimeZoneInfo.Local);
                    RuleRow[StringTable.ReadText309()] = editor?.Title ?? string.Empty;
                    RuleRow[StringTable.ReadText006()] = StringTable.DecodeAt17742Len6();
                }

            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(ProcessId, StringTable.DecodeAt6578Len28(), StringTable.ReadText281(), new string[] { ex.Message });
            }
        }

        /// <summary>
        /// Resets the rule row and table, then rewrites the filter text by replacing two
        /// export-date markers with concrete conditions built from the loaded export record.
        /// </summary>
        protected override void PrepareMetadataRule()
        {
            try
            {
                if (RuleRow != null)
                {
                    RuleRow.Delete();
                    RuleRow = null;
                }

                if (RuleTable != null)
                {
                    RuleTable.Rows.Clear();
                }

                String metadataRuleValue = string.Empty;

                // A non-empty filter replaces the stored folder query. Otherwise the query kept
                // from the previous call is reused, and null is treated as empty.
                if (!string.IsNullOrEmpty(RuleFilter))
                {
                    ExportResult.LastFolderQuery = RuleFilter;
                }

                metadataRuleValue = ExportResult.LastFolderQuery ?? string.Empty;

                // This marker is searched for in metadataRuleValue, which holds the filter or the
                // last stored folder query.
                if (metadataRuleValue.Contains(StringTable.ReadTextAt18902Length90()))
                {
                    UsesExportDate = true;
                    DateTime lastExportDate = DateTime.MinValue;
                    string version = string.Empty;

                    // Date and version are taken only when exactly one record was read. With zero
                    // or several records, the date stays DateTime.MinValue and the version stays
                    // empty.
                    if (ExportResult.Items.Count > 0 && ExportResult.RecordCount == 1)
                    {
                        lastExportDate = ExportResult.Items[0].ExportDate;
                        version = ExportResult.Items[0].Version;
                    }

                    // With a known version, the replacement text includes both the date and the
                    // version; without one, only the date and a fixed suffix.
                    if (!string.IsNullOrEmpty(version))
                    {
                        metadataRuleValue = metadataRuleValue.Replace(StringTable.ReadTextAt18902Length90(), $"{StringTable.ReadTextAt17488Length88()}{lastExportDate.ToString(StringTable.ReadTextAt44Length2())}{StringTable.ReadTextAt12438Length50()}{version}{StringTable.DecodeAt1822Len2()}");
                    }
                    else
                    {
                        metadataRuleValue = metadataRuleValue.Replace(StringTable.ReadTextAt18902Length90(), $"{StringTable.ReadTextAt17488Length88()}{lastExportDate.ToString(StringTable.ReadTextAt44Length2())}{StringTable.ReadTextAt11270Length4()}");
                    }
                }

                // The second marker is checked after the first, so a single pass can replace both
                // markers in the same filter.
                if (metadataRuleValue.Contains(StringTable.ReadTextAt11112Length88()))
                {
                    UsesExportDate = true;
                    DateTime lastExportDate = DateTime.MinValue;

                    if (ExportResult.Items.Count > 0 && ExportResult.RecordCount == 1)
                    {
                        lastExportDate = ExportResult.Items[0].ExportDate;
                        metadataRuleValue = metadataRuleValue.Replace(StringTable.ReadTextAt11112Length88(), $"{StringTable.ReadTextAt9590Length84()}{lastExportDate.ToString(StringTable.ReadTextAt44Length2())}{StringTable.DecodeAt8222Len2()}");
                    }
                    else
                    {
                        metadataRuleValue = metadataRuleValue.Replace(StringTable.ReadTextAt11112Length88(), $"{StringTable.ReadTextAt9590Length84()}{lastExportDate.ToString(StringTable.ReadTextAt44Length2())}{StringTable.DecodeAt8222Len2()}");
                    }
                }

                // The rewritten text is saved to both fields, so later calls start from it rather
                // than from the original filter.
                ExportResult.LastFolderQuery = metadataRuleValue;
                RuleFilter = metadataRuleValue;
            }
            catch (Exception ex)
            {
                // Errors are logged under ProcessId. Whatever was set before the failure, such as
                // the cleared row, stays in effect.
                DiagnosticLogger.GetInstance().WriteError(ProcessId, StringTable.DecodeAt6578Len28(), StringTable.ReadTextAt2788Length38(), new string[] { ex.Message });
            }
        }
    }
}
