// The migration rule checks of a web, list, folder and item before it is exported (PrepareWebExport, PrepareListExport,
// PrepareFolderExport, PrepareListItemExport), which the main version's TaskRunnerCore partials call (.4, .7, .15, .44,
// .45, .63) and which stand only in another version's file (TaskRunnerCore.4.2, out of the build, over that version's
// object wrappers and rule row). Missing from the first commit: their logic is carried over from .4.2 onto the main
// version's rule table: the object's values go into the rule row as .59's CopyDefaultValueIntoMetadataRuleRow writes
// them, and the level's condition (the rules joined by TaskRunnerCore15's Prepare*MigrationQueryString) is evaluated on
// that row. As in .4.2: with the level's rules off or empty everything is exported; a satisfied condition exports when
// "migrate if satisfied" is on, an unsatisfied one when it is off; an error exports nothing; the list's root folder is
// always exported. The folder and item query strings (PrepareFolder/ItemMigrationQueryString) are the web and list
// forms of TaskRunnerCore15 for the other two levels.
#if MAIN_TASKRUNNERCORE
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using Pelvera.SharePoint.Remoting;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Model;
using VL = Pelvera.XPlica.Exporting.XPlicaListManagement15;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        // The conditions of the folder and item rules, as _webMigrationConditionQuery and _migrationConditionQuery hold
        // those of the web and list rules.
        private string _folderMigrationConditionQuery = string.Empty;
        private string _itemMigrationConditionQuery = string.Empty;

        public bool PrepareWebExport(SPWeb web)
        {
            if (web == null || !RuleCheckApplies(_taskSettings.WebRuleSettings.ApplyMigrationCondition, _taskSettings.WebMetadataRules, _webMigrationConditionQuery))
            {
                return true;
            }
            CopyDefaultValueIntoMetadataRuleRow(DateTime.Now, DateTime.Now, 1.0, web.Title, string.Empty, string.Empty, web.Title,
                string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, false, web.ServerRelativeUrl, 0,
                string.Empty, web.ServerRelativeUrl, web.ServerRelativeUrl, web.ServerRelativeUrl);
            return RuleAllowsExport(_webMigrationConditionQuery, _taskSettings.WebRuleSettings.MigrateIfRuleSatisfied, "PrepareWebExport");
        }

        public bool PrepareListExport(IXPlicaList list)
        {
            return PrepareListExport(list != null ? list.List : null);
        }

        public bool PrepareListExport(SPList list)
        {
            if (list == null || !RuleCheckApplies(_taskSettings.ListRuleSettings.ApplyMigrationCondition, _taskSettings.ListMetadataRules, _migrationConditionQuery))
            {
                return true;
            }
            // As in .4.2, the list's dates are the time of the check and its size 1.
            CopyDefaultValueIntoMetadataRuleRow(DateTime.Now, DateTime.Now, 1.0, list.Title, string.Empty, string.Empty, list.Title,
                string.Empty, string.Empty, string.Empty, list.BaseType.ToString(), list.ServerTemplate.ToString(), false,
                list.ServerRelativeUrl, 0, list.Title, list.ServerRelativeUrl, list.DefaultViewUrl, list.ServerRelativeUrl);
            return RuleAllowsExport(_migrationConditionQuery, _taskSettings.ListRuleSettings.MigrateIfRuleSatisfied, "PrepareListExport");
        }

        public bool PrepareFolderExport(SPFolder folder, string destinationPath, bool isListRootFolder, double processIndex)
        {
            if (folder == null || isListRootFolder || !RuleCheckApplies(_taskSettings.FolderRuleSettings.ApplyMigrationCondition, _taskSettings.FolderMetadataRules, _folderMigrationConditionQuery))
            {
                return true;
            }
            SPList list = folder.ContainingList;
            CopyDefaultValueIntoMetadataRuleRow(folder.TimeCreated, folder.TimeModified, 0.0, folder.Name, folder.ContentTypeName, string.Empty, folder.Name,
                string.Empty, string.Empty, string.Empty, list != null ? list.BaseType.ToString() : string.Empty,
                list != null ? list.ServerTemplate.ToString() : string.Empty, true, folder.RelativeUrl, 0,
                list != null ? list.Title : string.Empty, folder.RelativeUrl, folder.RelativeUrl, list != null ? list.ServerRelativeUrl : string.Empty);
            return RuleAllowsExport(_folderMigrationConditionQuery, _taskSettings.FolderRuleSettings.MigrateIfRuleSatisfied, "PrepareFolderExport");
        }

        public bool PrepareListItemExport(SPListItem item, double processIndex)
        {
            if (item == null || !RuleCheckApplies(_taskSettings.ItemRuleSettings.ApplyMigrationCondition, _taskSettings.ItemMetadataRules, _itemMigrationConditionQuery))
            {
                return true;
            }
            SPList list = item.ContainingList;
            double size;
            double.TryParse(item.Size, out size);
            string name = item.Name ?? string.Empty;
            int dot = name.LastIndexOf('.');
            CopyDefaultValueIntoMetadataRuleRow(item.TimeCreated, item.TimeModified, size, name, item.ContentTypeName,
                dot >= 0 ? name.Substring(dot + 1) : string.Empty, dot >= 0 ? name.Substring(0, dot) : name,
                string.Empty, string.Empty, string.Empty, list != null ? list.BaseType.ToString() : string.Empty,
                list != null ? list.ServerTemplate.ToString() : string.Empty, false, item.RelativeUrl, 0,
                list != null ? list.Title : string.Empty, item.RelativeUrl, item.RelativeUrl, list != null ? list.ServerRelativeUrl : string.Empty);
            return RuleAllowsExport(_itemMigrationConditionQuery, _taskSettings.ItemRuleSettings.MigrateIfRuleSatisfied, "PrepareListItemExport");
        }

        /// <summary>True when the level's rules are on, it holds rules, the rule table stands and its condition is built.</summary>
        private bool RuleCheckApplies(bool applyMigrationCondition, List<MigrationRules> rules, string condition)
        {
            return applyMigrationCondition && rules != null && rules.Count > 0 && _applyMigrationCondition
                && _metadataRuleTable != null && !string.IsNullOrEmpty(condition);
        }

        /// <summary>Evaluates the condition on the rule row just filled, and keeps or skips the object as .4.2 does.</summary>
        private bool RuleAllowsExport(string condition, bool migrateIfRuleSatisfied, string caller)
        {
            try
            {
                if (_metadataRuleRow == null)
                {
                    return true;
                }
                DataTable table = _metadataRuleTable.Clone();
                table.Rows.Add(_metadataRuleRow.ItemArray);
                bool satisfied = table.Select(condition).Length == 1;
                return satisfied == migrateIfRuleSatisfied;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogType.ERROR, caller, ex.Message, condition);
                return false;
            }
        }

        /// <summary>The folder rules' condition, built as TaskRunnerCore15's PrepareListMigrationQueryString builds the list's.</summary>
        private void PrepareFolderMigrationQueryString(List<MigrationRules> rules)
        {
            _folderMigrationConditionQuery = JoinMigrationRules(rules);
        }

        /// <summary>The item rules' condition, built as the list's.</summary>
        private void PrepareItemMigrationQueryString(List<MigrationRules> rules)
        {
            _itemMigrationConditionQuery = JoinMigrationRules(rules);
        }

        private string JoinMigrationRules(List<MigrationRules> rules)
        {
            StringBuilder migrationQueryBuilder = new StringBuilder();
            try
            {
                foreach (MigrationRules rule in rules)
                {
                    migrationQueryBuilder.Append(rule.InternalRule + VL.br.acz());
                }
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(VL.br.alf(), VL.br.aui(), ex.Message);
            }
            return migrationQueryBuilder.ToString().Trim();
        }
    }
}
#endif
