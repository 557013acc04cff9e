// Two steps of the migration rules that TaskRunnerCore.PrepareExport's PrepareExport calls and no file of any version holds
// (missing from the first commit):
// - PrepareCustomMetadataRuleTableStructure: gives the rule table (_metadataRuleTable, built at the task's start by
//   TaskRunnerCore.ImportedItemsAndRuleTables's PrepareMetadataRuleTableStructure) a column for each custom column of the source list, named as
//   .MetadataRuleRows's CopyCustomColumnsIntoMetadataRuleRow fills them (internal name + "_XPlicaValue"; the transfer column is never
//   copied), typed as .MetadataRuleRows writes them (numbers and currency double, dates DateTime, the rest text).
// - PrepareFolderInternalRuleForUserDefinedColumn: the folder counterpart of .UserColumnRules's
//   PrepareItemInternalRuleForUserDefinedColumn. A folder rule has the same grammar as an item rule, so the item form
//   builds it; its result is the folder condition (_folderConditionQuery, which .IncrementalRules reads) and the item condition is left
//   as it was.
#if MAIN_TASKRUNNERCORE
using System;
using System.Collections.Generic;
using System.Data;
using Pelvera.Windows.Application.Logging;
using Pelvera.XPlica.Exporting.Model;

namespace Pelvera.XPlica.Exporting.ProcessManagement
{
    public partial class TaskRunnerCore
    {
        private const string CustomRuleColumnSuffix = "_XPlicaValue";

        private void PrepareCustomMetadataRuleTableStructure()
        {
            // No rule table: no migration condition applies, so no custom column is read into it either.
            if (_metadataRuleTable == null || _sourceList == null || _sourceList.MetadataFields == null)
            {
                return;
            }
            try
            {
                foreach (MetadataField metaDataField in _sourceList.MetadataFields)
                {
                    if (metaDataField.InternalColumnName == XPlicaListManagement15.Resource.TRANSFER_METADATA)
                    {
                        continue;
                    }
                    string columnName = metaDataField.InternalColumnName + CustomRuleColumnSuffix;
                    if (_metadataRuleTable.Columns.Contains(columnName))
                    {
                        continue;
                    }
                    Type columnType = typeof(string);
                    if (metaDataField.DestinationFieldType == Resource.SP_NUMBERFIELDTYPE || metaDataField.DestinationFieldType == Resource.SP_CURRENCYFIELDTYPE)
                    {
                        columnType = typeof(double);
                    }
                    else if (metaDataField.DestinationFieldType == Resource.SP_DATETIMEFIELDTYPE)
                    {
                        columnType = typeof(DateTime);
                    }
                    _metadataRuleTable.Columns.Add(new DataColumn(columnName, columnType));
                }
                // The row being filled was made for the table's former columns.
                _metadataRuleRow = null;
            }
            catch (Exception ex)
            {
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogType.ERROR, "PrepareCustomMetadataRuleTableStructure", ex.Message);
            }
        }

        private void PrepareFolderInternalRuleForUserDefinedColumn(List<MigrationRules> rules)
        {
            string itemConditionQuery = _itemConditionQuery;
            PrepareItemInternalRuleForUserDefinedColumn(rules);
            _folderConditionQuery = _itemConditionQuery;
            _itemConditionQuery = itemConditionQuery;
        }
    }
}
#endif
