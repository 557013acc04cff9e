/*
 * Builds and fills a metadata rule row that describes one source list item for an export
 * condition. EvaluateRuleAsync awaits the base evaluation and then adds five extra columns to
 * RuleTable, and field columns too when field names are configured. PrepareMetadataRule empties
 * the previous row and rows. It then rewrites the rule filter by putting dates and versions from
 * the export result in place of two placeholders. CopyDefaultValueIntoMetadataRuleRowAsync writes
 * values into the row by column name, so the columns must exist before it runs. Each method logs
 * its exceptions and does not rethrow them.
 */
using App.Resources;
using App.Sharepoint.Export;
using ExportApi;
using System;
using System.Linq;
using System.Collections.Generic;
using System.Threading.Tasks;

namespace ExportTasks
{
    internal class ExportMetadataRule : FieldMetadataRule
    {
        internal ExportMetadataRule(SourceListItem item, ExportResultInfo exportResult, SharePointListExporter exporter, string ruleText) : base(item, exportResult, exporter, ruleText)
        {
        }

        /// <summary>
        /// Returns true on every path, including after a logged exception. The extra columns are
        /// added only when ApplyExportCondition is set, and only after the base evaluation has been
        /// awaited.
        /// </summary>
        internal override async Task<bool> EvaluateRuleAsync()
        {
            try
            {
                if (SharePointListExporter.TaskSettings.ItemRuleSettings.ApplyExportCondition)
                {
                    await base.EvaluateRuleAsync();

                    // These names are the keys that CopyDefaultValueIntoMetadataRuleRowAsync
                    // writes to. The third column holds a double. Calling this a second time on
                    // the same table would add duplicate column names, which DataTable rejects
                    // with an exception that ends in the catch below.
                    RuleTable.Columns.Add(new System.Data.DataColumn(StringTable.ReadText304(), typeof(string)));
                    RuleTable.Columns.Add(new System.Data.DataColumn(StringTable.ReadText305(), typeof(string)));
                    RuleTable.Columns.Add(new System.Data.DataColumn(StringTable.ReadText217(), typeof(double)));
                    RuleTable.Columns.Add(new System.Data.DataColumn(StringTable.ReadText306(), typeof(string)));
                    RuleTable.Columns.Add(new System.Data.DataColumn(StringTable.ReadText307(), typeof(string)));

                    // Field columns are added only when at least one field name is configured.
                    if (SharePointListExporter.TaskSettings.FieldNameCollection.Count > 0)
                    {
                        await AddFieldColumnsAsync();
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                // Only the exception message is logged, and the caller still gets true.
                Diagnostics2.DiagnosticLogger.GetInstance().WriteError(this.LogCategory, StringTable.DecodeAt8100Len24(), StringTable.ReadText311(), new string[] { ex.Message });
                return true;
            }
        }

        protected override void PrepareMetadataRule()
        {
            try
            {

                // The old row and all table rows are dropped, so every prepare starts from an
                // empty rule table.
                if (RuleRow != null)
                {
                    RuleRow.Delete();
                    RuleRow = null;
                }

                if (RuleTable != null)
                {
                    RuleTable.Rows.Clear();
                }
                string tempItemRuleMeta = string.Empty;
                // A non-empty RuleFilter replaces LastItemQuery. When it is empty, the previous
                // LastItemQuery is used instead, and null becomes an empty string.
                if (!string.IsNullOrEmpty(RuleFilter))
                {
                    ExportResult.LastItemQuery = RuleFilter;
                }
                tempItemRuleMeta = ExportResult.LastItemQuery ?? string.Empty;

                // The placeholder is looked up in tempItemRuleMeta, which holds the filter or the
                // previous LastItemQuery.
                if (tempItemRuleMeta.Contains(StringTable.ReadTextAt18902Length90()))
                {
                    UsesExportHistory = true;

                    DateTime exportDate;
                    string version;

                    // History values are taken only when there is exactly one record and at least
                    // one item. Otherwise the date falls back to DateTime.MinValue and the version
                    // to an empty string.
                    if (ExportResult.Items.Count > 0 && ExportResult.RecordCount == 1)
                    {
                        exportDate = ExportResult.Items[0].ExportDate;
                        version = ExportResult.Items[0].Version;
                    }
                    else
                    {
                        exportDate = DateTime.MinValue;
                        version = "";
                    }

                    // With a version, the replacement text also carries the version between its
                    // surrounding pieces. Without one, it ends with a different suffix.
                    if (!string.IsNullOrEmpty(version))
                    {
                        tempItemRuleMeta = tempItemRuleMeta.Replace(StringTable.ReadTextAt18902Length90(), StringTable.ReadTextAt17488Length88() + exportDate.ToString(StringTable.ReadTextAt44Length2()) + StringTable.ReadTextAt12438Length50() + version + StringTable.DecodeAt1822Len2());
                    }
                    else
                    {
                        tempItemRuleMeta = tempItemRuleMeta.Replace(StringTable.ReadTextAt18902Length90(), StringTable.ReadTextAt17488Length88() + exportDate.ToString(StringTable.ReadTextAt44Length2()) + StringTable.ReadTextAt11270Length4());
                    }
                }

                // The second placeholder is checked on its own, so a filter can hold both
                // placeholders. Only the export date is put in its place.
                if (tempItemRuleMeta.Contains(StringTable.ReadTextAt11112Length88()))
                {
                    UsesExportHistory = true;

                    DateTime exportDate;

                    if (ExportResult.Items.Count > 0 && ExportResult.RecordCount == 1)
                    {
                        exportDate = ExportResult.Items[0].ExportDate;

                        tempItemRuleMeta = tempItemRuleMeta.Replace(StringTable.ReadTextAt11112Length88(), StringTable.ReadTextAt9590Length84() + exportDate.ToString(StringTable.ReadTextAt44Length2()) + StringTable.DecodeAt8222Len2());
                    }
                    else
                    {
                        exportDate = DateTime.MinValue;
                        tempItemRuleMeta = tempItemRuleMeta.Replace(StringTable.ReadTextAt11112Length88(), StringTable.ReadTextAt9590Length84() + exportDate.ToString(StringTable.ReadTextAt44Length2()) + StringTable.DecodeAt8222Len2());
                    }
                }

                // The rewritten text goes back into both properties. Later calls then find no
                // placeholders left and keep the same filter.
                ExportResult.LastItemQuery = tempItemRuleMeta;
                RuleFilter = tempItemRuleMeta;
            }
            catch (Exception ex)
            {
                Diagnostics2.DiagnosticLogger.GetInstance().WriteError(this.LogCategory, StringTable.DecodeAt8100Len24(), StringTable.ReadTextAt2788Length38(), new string[] { ex.Message });
            }
        }

        protected async override Task CopyDefaultValueIntoMetadataRuleRowAsync()
        {
            try
            {
                // Every lookup is awaited in turn, and a failure in any of them skips filling the
                // row.
                string versionLabel = await SourceItem.GetVersionLabelAsync();

                IList<PermissionEntry> roleAssignments = await SourceItem.GetRoleAssignments().LoadAsync();
                // Takes the title of the first role assignment whose principal matches. It is null
                // when none matches.
                string permissionLevel = roleAssignments.Where(MatchesAssignedPrincipal).Select(f => f.GetTitle()).FirstOrDefault();

                ItemDetails author = await SourceItem.GetAuthorAsync();

                ItemDetails editor = await SourceItem.GetEditorAsync();

                string minorVersion = string.Empty;
                string majorVersion = string.Empty;

                DateTime createdDate = Convert.ToDateTime(SourceItem.GetCreated());
                DateTime modifiedDate = Convert.ToDateTime(SourceItem.GetModified());


                // For the label "3.2", dotIndex is 1, so minor becomes "2" and major becomes "3".
                // A label with no dot leaves both empty.
                int dotIndex = versionLabel.LastIndexOf('.');
                if (dotIndex > -1)
                {
                    minorVersion = versionLabel.Substring(dotIndex + 1, versionLabel.Length - (dotIndex + 1));
                    majorVersion = versionLabel.Remove(dotIndex);
                }

                if (RuleTable != null)
                {
                    // A new row comes from RuleTable.NewRow but is not added to RuleTable.Rows
                    // here.
                    if (RuleRow == null)
                    {
                        RuleRow = RuleTable.NewRow();
                    }

                    RuleRow[StringTable.ReadText300()] = SourceItem.GetItemId();
                    RuleRow[StringTable.ReadText301()] = permissionLevel;
                    // The created and modified columns each get the date part only. Their
                    // companion columns get the full time, converted from local time to UTC.
                    RuleRow[StringTable.ReadText293()] = createdDate.Date;
                    RuleRow[StringTable.ReadText302()] = TimeZoneInfo.ConvertTimeToUtc(createdDate, TimeZoneInfo.Local);
                    RuleRow[StringTable.ReadText303()] = author?.Title ?? string.Empty;

                    RuleRow[StringTable.ReadText304()] = minorVersion;
                    RuleRow[StringTable.ReadText305()] = majorVersion;
                    // Values are assigned by column name. A name that EvaluateRuleAsync never
                    // added makes the indexer throw, and the error is logged below.
                    RuleRow[StringTable.ReadText217()] = await SourceItem.GetFileSizeAsync();
                    RuleRow[StringTable.ReadText306()] = versionLabel;
                    RuleRow[StringTable.ReadText307()] = await SourceItem.GetCheckInCommentAsync();

                    RuleRow[StringTable.ReadText003()] = modifiedDate.Date;
                    RuleRow[StringTable.ReadText308()] = TimeZoneInfo.ConvertTimeToUtc(modifiedDate, TimeZoneInfo.Local);
                    RuleRow[StringTable.ReadText309()] = editor?.Title ?? string.Empty;
                    RuleRow[StringTable.ReadText006()] = SourceItem.GetItemPath();
                }
            }
            catch (Exception ex)
            {
                Diagnostics2.DiagnosticLogger.GetInstance().WriteError(this.LogCategory, StringTable.DecodeAt8100Len24(), StringTable.ReadText281(), new string[] { ex.Message });
            }
        }

        private bool MatchesAssignedPrincipal(PermissionEntry entry)
        {
            // Principal names are compared with the invariant culture, ignoring case.
            return entry.GetPrincipalName().Equals(SourceItem.GetAssignedPrincipal(), StringComparison.InvariantCultureIgnoreCase);
        }
    }
}
