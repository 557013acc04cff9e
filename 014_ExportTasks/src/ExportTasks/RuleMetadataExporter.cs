/*
 * Supplies a metadata rule built from the task's site metadata rules, evaluated against a
 * two-column table that holds the context's title and server-relative path. The static constructor
 * joins each rule's InternalRule with a separator into one text shared by every instance.
 * EvaluateRuleAsync creates the table and CopyDefaultValueIntoMetadataRuleRowAsync fills its row.
 * FillRuleRow does nothing until the table exists, so evaluation has to come first. Whether a
 * satisfied rule means export is read from the site rule settings.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Threading.Tasks;
using App.Resources;
using Diagnostics2;
using Pelvera.SPListX.Exporting.Model;

namespace ExportTasks
{
    internal sealed class RuleMetadataExporter : MetadataRuleBase
    {
        /// <summary>
        /// Computed once per process in the static constructor and passed to the base constructor
        /// for every instance.
        /// </summary>
        private static readonly string ruleText;
        private readonly ExportApi.ExportContext context;
        internal RuleMetadataExporter(ExportApi.ExportContext exportContext) : base(ruleText)
        {
            context = exportContext;
        }

        static RuleMetadataExporter()
        {
            ruleText = string.Empty;
            // If the rules list is null or reading it throws, BuildRuleText logs the error and
            // this stays empty.
            ruleText = BuildRuleText(SharePointListExporter.TaskSettings.SiteMetadataRules);
        }

        private static string BuildRuleText(List<ExportRules> ie)
        {
            try
            {
                StringBuilder sb = new StringBuilder();
                foreach (ExportRules ru in ie)
                {
                    sb.Append(ru.InternalRule + StringTable.Я());
                }

                // Trim strips leading and trailing white space from the joined text.
                return sb.ToString().Trim();
            }
            catch (System.Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(Guid.Empty, StringTable.ReadText280(), StringTable.ReadTextAt5012Length36(), new string[] { ex.Message });
            }
            return string.Empty;
        }
        internal override Task<bool> EvaluateRuleAsync()
        {
            // Runs on a pool thread; a failure to build the table yields false instead of an
            // exception.
            return Task.Run(() => CreateRuleTable());
        }
        protected async override Task CopyDefaultValueIntoMetadataRuleRowAsync()
        {
            try
            {
                await Task.Run(() => FillRuleRow());
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(context.GetObjectId(), StringTable.ReadText280(), StringTable.ReadText281(), new string[] { ex.Message });
            }
        }

        protected override bool ExportIfRuleSatisfied
        {
            get { return SharePointListExporter.TaskSettings.SiteRuleSettings.ExportIfRuleSatisfied; }
        }
        private bool CreateRuleTable()
        {
            bool ifSuccess = true;
            try
            {
                // Each call replaces RuleTable with a new, empty table.
                RuleTable = new DataTable();
                RuleTable.Columns.Add(new DataColumn(StringTable.ReadTextAt25420Length18(), typeof(string)));
                RuleTable.Columns.Add(new DataColumn(StringTable.ReadText337(), typeof(string)));
            }
            catch (System.Exception ex)
            {
                DiagnosticLogger.GetActiveLogWriter().WriteError(context.GetObjectId(), StringTable.ReadText280(), StringTable.ReadText311(), new string[] { ex.Message });
                ifSuccess = false;
            }
            return ifSuccess;
        }
        private void FillRuleRow()
        {
            if (RuleTable != null)
            {
                // An existing row is reused, so repeated calls overwrite the same two cells.
                if (RuleRow == null)
                {
                    RuleRow = RuleTable.NewRow();
                }
                // The column names come from the same StringTable calls as in CreateRuleTable, so
                // they match the table's columns.
                RuleRow[StringTable.ReadTextAt25420Length18()] = context.ReadTitle();
                RuleRow[StringTable.ReadText337()] = context.GetServerRelativePath();
            }
        }
    }
}
