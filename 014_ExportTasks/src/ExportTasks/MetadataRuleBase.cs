using System;
using System.Data;
using System.Threading.Tasks;
using App.Resources;
using Diagnostics2;

namespace ExportTasks
{
    /// <summary>
    /// This is the base rule object of all type of metadata rule object
    /// </summary>
    abstract class MetadataRuleBase 
    {
        /// <summary>
        /// Data table holding a single row with the metadata of the enumerable item.
        /// </summary>
        protected DataTable RuleTable;
        protected DataRow RuleRow;

        /// <summary>
        /// The metadata rule expression that is used to filter the metadata row of the input enumerable item.
        /// </summary>
        /// <example>
        /// Here are a few examples:
        /// <code>
        /// Title = 'MyTitle' and CustomMetadata&lt;&gt;'Test' and Modified&gt;Created
        /// AppVersion&lt;=15.0
        /// </code>
        /// You can use a combination of metadata attributes with SQL operator: 'And','Or','&gt;', '&lt;', '=', '&gt;=', '&lt;=' and '&lt;&gt;'
        /// </example>
        protected string RuleFilter;

        protected abstract Task CopyDefaultValueIntoMetadataRuleRowAsync();

        protected abstract bool ExportIfRuleSatisfied
        {
            get;
        }

        internal MetadataRuleBase(string sMetadataRuleExpression)
        {
            RuleFilter = sMetadataRuleExpression;
        }

        /// <summary>
        /// Build a data row of the input enumerable item and use the MetadataRule to filter its metadata.
        /// Returns true if the item is legitimate and should be exported.
        /// </summary>
        /// <returns>A bool value indicating either the input enumerable item should be exported or not.</returns>
        internal virtual async Task<bool> ExportRuleAsync()
        {
            bool shouldExport = false;
            try
            {
                PrepareMetadataRule();
                // This must run after PrepareMetadataRule, which drops the previous row. The
                // override is expected to build RuleRow and the table for the current item.
                await CopyDefaultValueIntoMetadataRuleRowAsync();

                SharePointListExporter.MetadataRuleValidationResult Result = ValidateMetadataRule();
                
                // An ErrorOccurred result matches neither branch, so an evaluation error always
                // leaves the item unexported, whichever way the rule is set.
                if (Result == SharePointListExporter.MetadataRuleValidationResult.Satisfied && ExportIfRuleSatisfied)
                {
                    shouldExport = true;
                }
                else if (Result == SharePointListExporter.MetadataRuleValidationResult.NotSatisfied && ExportIfRuleSatisfied == false)
                {
                    shouldExport = true;
                }
            }
            catch (Exception ex)
            {
                DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.DecodeAt9992Len24(), StringTable.ReadText415(), new string[]{ex.Message});
            }
            return shouldExport;
        }

        protected virtual SharePointListExporter.MetadataRuleValidationResult ValidateMetadataRule()
        {
            // With no table, the result stays ErrorOccurred, so ExportRuleAsync returns false.
            SharePointListExporter.MetadataRuleValidationResult Result = SharePointListExporter.MetadataRuleValidationResult.ErrorOccurred;

            if (RuleTable != null)
            {
                try
                {
                    // Clearing first keeps the table at a single row even when it is validated
                    // more than once.
                    RuleTable.Rows.Clear();
                    if (RuleRow != null)
                    {
                        RuleTable.Rows.Add(RuleRow);
                        // The added row is marked unchanged before the filter runs against it.
                        RuleRow.AcceptChanges();
                    }

                    // An empty expression accepts every item. A null expression is not equal to
                    // the empty string, so it still goes to Select.
                    if (RuleFilter != string.Empty)
                    {
                        DataRow[] matchingRows = null;
                        matchingRows = RuleTable.Select(RuleFilter);
                        // The table holds at most one row, so exactly one match means that row
                        // passed the filter. Zero matches, including when no row was added, count
                        // as NotSatisfied.
                        if (matchingRows != null && matchingRows.Length == 1)
                        {
                            Result = SharePointListExporter.MetadataRuleValidationResult.Satisfied;
                        }
                        else
                        {
                            Result = SharePointListExporter.MetadataRuleValidationResult.NotSatisfied;
                        }
                    }
                    else
                    {
                        Result = SharePointListExporter.MetadataRuleValidationResult.Satisfied;
                    }
                }
                catch (Exception ex)
                {
                    Result = SharePointListExporter.MetadataRuleValidationResult.ErrorOccurred;
                    DiagnosticLogger.GetInstance().WriteError(Guid.Empty, StringTable.DecodeAt9992Len24(), StringTable.ReadTextAt9316Length40(), new string[]{ex.Message});
                }
            }
            return Result;
        }

        protected virtual void PrepareMetadataRule()
        {
            if (RuleRow != null)
            {
                RuleRow.Delete();
                // Clearing the reference means a row that is never rebuilt is not validated again.
                RuleRow = null;
            }
            if (RuleTable != null)
            {
                RuleTable.Rows.Clear();
            }
        }

        internal abstract Task<bool> EvaluateRuleAsync();

    }
}
