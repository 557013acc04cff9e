/*
 * Keeps an ordered list of folder metadata rules, each as a row pairing a display form with an
 * internal form, in a DataTable named MetadataRule.
 */
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.Data;
using static Pelvera.Windows.Application.Logging.ErrorLog;
namespace Pelvera.Dockit.Importing.Model
{
    public class FolderMetadataRule
    {
        private DataTable _dataTable;
        internal FolderMetadataRule()
        {
            _dataTable = new System.Data.DataTable("MetadataRule");
            _dataTable.Columns.Add(new System.Data.DataColumn("Value", typeof(string), "", System.Data.MappingType.Attribute));
            _dataTable.Columns.Add(new System.Data.DataColumn("DisplayValue", typeof(string), "", System.Data.MappingType.Attribute));
        }
        internal DataTable Table
        { get { return _dataTable; } }
        public void AddRule(string displayRule, string internalRule)
        {
            DataRow _row = _dataTable.NewRow();
            // The display rule goes into the Value column and the internal rule into DisplayValue;
            // Rules reads DisplayValue and DisplayRules reads Value, so each method still returns
            // the form passed under its own parameter name.
            _row["Value"] = displayRule;
            _row["DisplayValue"] = internalRule;           
            _dataTable.Rows.Add(_row);
        }
        public void Clear()
        {
            _dataTable.Clear();
        }
        public ReadOnlyCollection<string> Rules()
        {
            // Each call builds a new list, so the returned collection does not change when rules
            // are added or cleared later.
            List<string> _rules = new List<string>();
            foreach (DataRow dr in _dataTable.Rows)
            {
                _rules.Add(dr["DisplayValue"].ToString());
            }
            return _rules.AsReadOnly();
        }
        public ReadOnlyCollection<string> DisplayRules()
        {
            List<string> _rules = new List<string>();
            foreach (DataRow dr in _dataTable.Rows)
            {
                _rules.Add(dr["Value"].ToString());
            }
            return _rules.AsReadOnly();
        }
        public void Save()
        {
            // AcceptChanges only commits row states in memory; nothing is written to storage here.
            _dataTable.AcceptChanges();
        }
    }
}
