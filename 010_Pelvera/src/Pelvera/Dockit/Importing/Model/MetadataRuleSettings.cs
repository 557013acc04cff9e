using System;
using System.Data;
using Pelvera.DMS;

namespace Pelvera.Dockit.Importing.Model
{
    /// <summary>
    /// Provides application profile metadata import rules settings      
    /// </summary>
    ///<seealso cref="XPlicaExecutor.ImportMetadata"/> 
    public class MetadataRuleSettings: SingleRowTable
    {     
        /// <summary>
        /// The rule collection is created once and owned here; Rules always returns this same
        /// instance.
        /// </summary>
        private MetadataRule rules;         
        internal MetadataRuleSettings() 
        {            
            // The base class is expected to treat this table as holding at most one row of
            // settings, read through m_DataRow.
            m_DataTable = new DataTable("ProfileRuleSettings");
            m_DataTable.Columns.Add(new DataColumn("ApplyFileRule", typeof(Boolean),"",MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn("RuleOption", typeof(Int32), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn("ImportIfRuleSatisfied", typeof(Boolean), "", MappingType.Attribute));                       
            m_DataTable.Columns.Add(new DataColumn("FileRuleQuery", typeof(String), "", MappingType.Attribute));
            rules = new MetadataRule();
        }

        internal DataTable Table
        {
            get
            {
                return m_DataTable;
            }
        }


        /// <summary>
        /// Provides an object, which represents the application profile metadata rules collection 
        /// </summary>
        public MetadataRule Rules
        {
            get
            {
                return rules;
            }            
        }

        /// <summary>
        /// Gets or sets a value, indicating whether the application profile rules to be evaluated for importing the data.              
        /// </summary>
        public bool ApplyImportCondition
        {
            get
            {
                // When no row exists yet, each getter returns its own default: false here, true
                // for ImportIfRuleSatisfied, "" for FileRuleQuery and 0 for RuleMode.
                if (rowExists == false)
                {                       
                    return false;                    
                }
                m_FieldName = "ApplyFileRule";
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                {                    
                    return false;
                }
                return (Boolean)m_DataRow[m_FieldName];
            }

            set
            {
                // Every setter creates the settings row on first use, so setting any one property
                // makes the other columns DBNull until they are set.
                checkAndCreateRow();
                m_FieldName = "ApplyFileRule";
                if (value == false)
                {
                    m_DataRow[m_FieldName] = value;
                    return;                                       
                }
                else
                {
                    m_DataRow[m_FieldName] = value;
                }                                 
            }
        }


        /// <summary>
        /// Gets or sets a value, indicating whether to import the file, if the application profile rule condition is satisfied.              
        /// </summary>
        public bool ImportIfRuleSatisfied
        {
            get
            {
                // An unset value means import when the rule is satisfied, so both a missing row
                // and DBNull read as true.
                if (rowExists == false)
                {
                    return true;
                }
                m_FieldName = "ImportIfRuleSatisfied";
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                {
                    return true;
                }
                return (Boolean)m_DataRow[m_FieldName];
            }

            set
            {
                checkAndCreateRow();
                m_FieldName = "ImportIfRuleSatisfied";
                
                if(value == false )
                {                    
                    m_DataRow[m_FieldName] = value;
                    return;                   
                }
                else
                {
                    m_DataRow[m_FieldName] = value;
                }                
            }
        }


        /// <summary>
        /// Gets or sets a value of library query  for evaluating when to import the document
        /// </summary>
        public string FileRuleQuery
        {
            get
            {
                if (rowExists == false)
                {
                    return "";                    
                }
                m_FieldName = "FileRuleQuery";
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                {
                    return "";
                }
                return m_DataRow[m_FieldName].ToString();
            }

            set
            {
                checkAndCreateRow();
                m_FieldName = "FileRuleQuery";
                // An empty string is stored as DBNull, which the getter reads back as "", so ""
                // and unset cannot be told apart.
                if(value == "")
                {
                    m_DataRow[m_FieldName] = DBNull.Value;
                    return;
                    
                }
                // A null value is stored directly rather than being converted like "".
                m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// Gets or sets a value, indicating profile rule options.
        /// </summary>
        public Int32 RuleMode
        {
            get
            {
                // A missing row and an existing row with DBNull both give 0, so the default
                // does not depend on whether another setting created the row.
                if (rowExists == false)
                {
                    return 0;
                }
                m_FieldName = "RuleOption";
                if (DBNull.Value.Equals(m_DataRow[m_FieldName]))
                {
                    return 0;
                }
                // The column is typed Int32, so the unboxing cast matches the stored type.
                return (int)m_DataRow[m_FieldName];
            }

            set
            {
                checkAndCreateRow();
                m_FieldName = "RuleOption";
                // Both branches store the value unchanged, so 0 is stored like any other mode.
                if (value == 0)
                {
                    m_DataRow[m_FieldName] = value;
                    return;                    
                }
                m_DataRow[m_FieldName] = value;                
            }
        }
    }
}
