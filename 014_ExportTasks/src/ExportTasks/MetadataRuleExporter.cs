/*
 * Builds the list-level metadata rule from the export options. The static constructor joins the
 * configured rules into one string once per type. Every instance passes that string to its base.
 * EvaluateRuleAsync reads the item count and total size and sets the level to 1. It then creates a
 * new five-column RuleTable, and CopyDefaultValueIntoMetadataRuleRowAsync copies those values into
 * a single row. ExportIfRuleSatisfied comes from the list rule settings.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Threading.Tasks;
using ExportApi;
using Pelvera.SPListX.Exporting.Model;
using static App.Resources.StringTable;
using static Diagnostics2.DiagnosticLogger;

namespace ExportTasks
{
    internal sealed partial class MetadataRuleExporter : MetadataRuleBase
    {
        /// <summary>
        /// Each instance gets the same rulesText, built once when the type is first used; later
        /// changes to the settings' rule list are not picked up.
        /// </summary>
        internal MetadataRuleExporter(ExportOptions options) : base(MetadataRuleExporter.rulesText)
        {
            exportOptions = options;
        }

        static MetadataRuleExporter()
        {
            MetadataRuleExporter.rulesText = string.Empty;
            MetadataRuleExporter.rulesText = MetadataRuleExporter.BuildRulesText(SharePointListExporter.TaskSettings.MetadataRules);
        }

        internal override async Task<bool> EvaluateRuleAsync()
        {
            bool result;
            bool flag = true;
            // These reads sit outside the try, so a failure here reaches the caller instead of
            // being logged.
            itemCount = exportOptions.GetItemCount();
            ruleLevel = 1;
            totalSize = exportOptions.GetTotalSize();
            try
            {
                // A new DataTable is created on each call, dropping any earlier rows and columns.
                RuleTable = new DataTable();
                RuleTable.Columns.Add(new DataColumn(ReadText335(), typeof(string)));
                RuleTable.Columns.Add(new DataColumn(ReadText334(), typeof(string)));
                RuleTable.Columns.Add(new DataColumn(ReadText336(), typeof(string)));
                RuleTable.Columns.Add(new DataColumn(ReadText337(), typeof(string)));
                RuleTable.Columns.Add(new DataColumn(ReadText338(), typeof(double)));
            }
            catch (Exception exception)
            {
                GetWriter().WriteError(exportOptions.GetId(), ReadText339(), ReadText311(), new string[] { exception.Message });
                // false is returned only when building the table fails.
                flag = false;
            }
            result = flag;
            return result;
        }

        protected override async Task CopyDefaultValueIntoMetadataRuleRowAsync()
        {
            try
            {
                if (RuleTable != null)
                {
                    if (RuleRow == null)
                    {
                        RuleRow = RuleTable.NewRow();
                    }
                    RuleRow[ReadText334()] = itemCount;
                    RuleRow[ReadText335()] = ruleLevel;
                    RuleRow[ReadText336()] = exportOptions.GetName();
                    // The ReadText337 column is always written empty; ReadText338 is the only
                    // double column and holds totalSize.
                    RuleRow[ReadText337()] = "";
                    RuleRow[ReadText338()] = totalSize;
                }
                return;
            }
            catch (Exception exception)
            {
                GetWriter().WriteError(exportOptions.GetId(), ReadText339(), ReadText281(), new string[] { exception.Message });
            }
            return;
        }

        private static string BuildRulesText(List<ExportRules> rules)
        {
            try
            {
                StringBuilder stringBuilder = new StringBuilder();
                foreach (ExportRules exportRules in rules)
                {
                    // Each InternalRule is followed by the separator, so the last one trails it
                    // too; Trim strips whitespace at both ends, which removes that trailing
                    // separator only when it is whitespace. An empty list gives an empty string.
                    stringBuilder.Append(exportRules.InternalRule + RuleSeparator());
                }
                return stringBuilder.ToString().Trim();
            }
            catch (Exception exception)
            {
                // A null list or a failing rule is logged and yields an empty string.
                GetWriter().WriteError(Guid.Empty, ReadText339(), ReadTextAt6420Length36(), new string[] { exception.Message });
            }
            return string.Empty;
        }

        public static string RulesText
        {
            get
            {
                return MetadataRuleExporter.rulesText;
            }
        }

        protected override bool ExportIfRuleSatisfied
        {
            get
            {
                // Read from the settings on each access rather than cached.
                return SharePointListExporter.TaskSettings.ListRuleSettings.ExportIfRuleSatisfied;
            }
        }
    }
}
