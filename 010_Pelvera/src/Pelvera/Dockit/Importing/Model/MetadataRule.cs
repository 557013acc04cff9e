using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Xml.Serialization;
namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Represents the collection of application profile metadata rules, which can be used to control metadata import.
    /// </summary>
    ///<seealso cref="XPlicaExecutor.CreateRuleCollection"/>
    ///<seealso cref="XPlicaExecutor.ImportMetadata"/>   
    public class MetadataRule
    {        
        /// <summary>
        /// Each row pairs the text shown to the user with the rule value that is actually used; the
        /// two lists stay index-aligned.
        /// </summary>
        private DataTable _dataTable;
        internal MetadataRule()
        {           
           _dataTable = new DataTable("ProfileRules");
           // The two columns are filled together by AddRule, so a row always holds both parts of
           // one rule.
           _dataTable.Columns.Add(new DataColumn("DisplayRule", typeof(String),"",MappingType.Attribute));
           _dataTable.Columns.Add(new DataColumn("InternalRule", typeof(String), "", MappingType.Attribute));                      
        }

        internal DataTable Table
        {
            get
            {
                return _dataTable;
            }
        }

        /// <summary>
        /// Adds an application profile metadata rule to the existing collection.
        /// </summary>        
        /// <param name="displayRule">A user friendly rule that is displayed in the user interface</param>
        /// <param name="internalRule">Actual value of the rule</param>
        public void AddRule(String displayRule, String internalRule)
        {
            // Rules are not checked for duplicates or empty text, and each call appends one row.
            DataRow _dataRow = _dataTable.NewRow();
            _dataRow["DisplayRule"] = displayRule;
            _dataRow["InternalRule"] =  internalRule;            
            _dataTable.Rows.Add(_dataRow);
        }


        /// <summary>
        /// Clears the application profile metadata rules collection
        /// </summary>
        public void Clear()
        {
            _dataTable.Clear();            
        }

        /// <summary>
        /// The internal rules are returned in insertion order, so index i here matches index i in
        /// DisplayRules.
        /// </summary>
        public ReadOnlyCollection<String> Rules()
        {            
            List<String> _rules = new List<string>();
            foreach (DataRow _dataRow in _dataTable.Rows)
            {
                // A null internal rule is stored as DBNull and returned as an empty string.
                _rules.Add(_dataRow["InternalRule"].ToString());
            }
            return _rules.AsReadOnly();
        }

        public ReadOnlyCollection<String> DisplayRules()
        {
            List<String> _displayRules = new List<string>();
            foreach (DataRow _dataRow in _dataTable.Rows)
            {
                // Display text and internal rule come from the same row, which keeps both lists
                // the same length.
                _displayRules.Add(_dataRow["DisplayRule"].ToString());
            }
            return _displayRules.AsReadOnly();
        }

        /// <summary>
        /// Saves the all the options specified for importing metadata to the local cache.
        /// </summary>
        /// 
        /// <remarks>
        /// Call this method, after you make any changes to this object or any other objects contained in this object.  
        /// </remarks>
        public void Save()
        {            
            // This accepts in-memory row changes for the rule rows only; settings in
            // MetadataRuleSettings need their own commit.
            _dataTable.AcceptChanges();
        }       
    }
}
