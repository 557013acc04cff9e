// The item and folder rules as a CAML query (TaskRunnerCore .ExportFolder's EnumerateFiles, .MigrateList's EnumerateFolders and
// EnumerateListItems: PrepareMigrationRules, then CreateCAMLQuery, whose query is left in _exportQuery; when
// isDataTableConditionCheckNeeded is set the callers drop the query and the rules are checked on the rule table).
// .UserColumnRules walks the prepared rules too. Missing from the first commit (no file of any version holds them under these
// names). Built from the main version's own pieces: each rule is split into relation, column, type, operator and value
// by CAMLSettings.GetCAMLProperties against the list's columns, and joined into one condition by .FileImportSetup's simple and
// complex CAML builders (the ones its reference query uses). A rule those pieces cannot put into CAML (no column of the
// list, an operator they do not know or CAML can't express, as does-not-contain) leaves the whole check to the rule table.
#if MAIN_TASKRUNNERCORE
using System;
using System.Collections.Generic;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Model;
using VL = Pelvera.XPlica.Exporting.XPlicaListManagement15;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        /// <summary>The task's rules as the query builders take them: a list of their own (the callers and .UserColumnRules rewrite the
        /// rules' texts, not the task's list), without empty entries, in the task's order.</summary>
        private List<MigrationRules> PrepareMigrationRules(List<MigrationRules> rules)
        {
            List<MigrationRules> prepared = new List<MigrationRules>();
            if (rules != null)
            {
                foreach (MigrationRules rule in rules)
                {
                    if (rule != null && (rule.SubRules != null || !string.IsNullOrEmpty(rule.InternalRule) || !string.IsNullOrEmpty(rule.DisplayRule)))
                    {
                        prepared.Add(rule);
                    }
                }
            }
            return prepared;
        }

        /// <summary>
        /// Sets _exportQuery to the rules' CAML where clause (empty when there is none) and isDataTableConditionCheckNeeded
        /// when a rule can only be checked on the rule table. Folder and item rules give the same clause; the handler
        /// that takes the query (folders or items) scopes it. doesIncludeUTC is handed to the builders (dates as UTC).
        /// </summary>
        private void CreateCAMLQuery(List<MigrationRules> rules, IEnumerable<SPField> fieldSchema, bool isFolder = false, bool doesIncludeUTC = false)
        {
            _exportQuery = string.Empty;
            isDataTableConditionCheckNeeded = false;
            Criteria criteria = null;
            Expression expression = null;
            try
            {
                foreach (MigrationRules rule in rules ?? new List<MigrationRules>())
                {
                    string ruleText = !string.IsNullOrEmpty(rule.InternalRule) ? rule.InternalRule : rule.DisplayRule;
                    if (string.IsNullOrEmpty(ruleText))
                    {
                        continue;
                    }
                    string relation = string.Empty;
                    string fieldName = string.Empty;
                    string fieldType = string.Empty;
                    string fieldValue = string.Empty;
                    string operatorName = string.Empty;
                    CAMLSettings.GetCAMLProperties(ruleText, ref relation, ref fieldName, ref fieldType, ref fieldValue, ref operatorName, fieldSchema);
                    if (string.IsNullOrEmpty(fieldName))
                    {
                        isDataTableConditionCheckNeeded = true;
                        break;
                    }
                    if (criteria == null && expression == null)
                    {
                        criteria = CreateSimpleCAMLQueryString(operatorName, fieldName, fieldType, fieldValue, doesIncludeUTC);
                        if (criteria == null)
                        {
                            isDataTableConditionCheckNeeded = true;
                            break;
                        }
                        continue;
                    }
                    string joiner = CAMLSettings.GetComplexRelation(relation ?? string.Empty) == VL.br.adh() ? "or" : "and";
                    Expression next = expression != null
                        ? CreateComplexCAMLQueryString(expression, joiner, operatorName, fieldName, fieldType, fieldValue, doesIncludeUTC)
                        : CreateComplexCAMLQueryString(criteria, joiner, operatorName, fieldName, fieldType, fieldValue, doesIncludeUTC);
                    if (next == null)
                    {
                        isDataTableConditionCheckNeeded = true;
                        break;
                    }
                    expression = next;
                }
                Expression query = expression ?? criteria;
                if (!isDataTableConditionCheckNeeded && query != null)
                {
                    _exportQuery = "<Where>" + query.GetCAML() + "</Where>";
                }
            }
            catch (Exception ex)
            {
                isDataTableConditionCheckNeeded = true;
                _exportQuery = string.Empty;
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogType.ERROR, "CreateCAMLQuery", ex.Message);
            }
        }
    }
}
#endif
