/*
 * Holds the folder metadata rule options for an import as one row of a DataTable named
 * FolderMetadataRule, plus a separate FolderMetadataRule object holding the rule list. The flag,
 * level and query properties follow the SingleRowTable pattern: getters fall back to a default
 * while rowExists is false or the field is DBNull, and setters call checkAndCreateRow before
 * writing. With no row, a fresh object reads ApplyToAll true, ImportIfRuleSatisfied true,
 * ApplyImportCondition false, Level 1 and an empty query.
 */
using System;
using System.Data;
using static Pelvera.Windows.Application.Logging.ErrorLog;

namespace Pelvera.Dockit.Importing.Model
{
    #region Folder Mdetadata Rules

    public class FolderMetadataRuleSettings : Pelvera.DocKIT.SingleRowTable
    {
        private FolderMetadataRule rules;
        internal FolderMetadataRuleSettings()
        {
        
            // Three bool columns, one int and one string, all mapped to XML attributes of the
            // FolderMetadataRule row element.
            this.m_DataTable = new DataTable("FolderMetadataRule");
            this.m_DataTable.Columns.Add(new DataColumn("ImportApplyCondition", typeof (bool), "",
                                                        MappingType.Attribute));
            this.m_DataTable.Columns.Add(new DataColumn("IsImportConditionMatch", typeof (bool), "",
                                                        MappingType.Attribute));
            this.m_DataTable.Columns.Add(new DataColumn("IsApplyToAll", typeof (bool), "", MappingType.Attribute));
            this.m_DataTable.Columns.Add(new DataColumn("Level", typeof (int), "", MappingType.Attribute));
            this.m_DataTable.Columns.Add(new DataColumn("Query", typeof (string), "", MappingType.Attribute));
            // The rule list lives in its own table, not in a column of this one; creating it here
            // means Rules never returns null.
            rules = new  FolderMetadataRule();
        }
        internal DataTable Table
        {
            get { return this.m_DataTable; }
        }
        public FolderMetadataRule Rules
        {
            get { return rules; }
        }
        public string FolderRuleQuery
        {
            get
            {
                if (!this.rowExists)
                {
                    return "";
                }
                this.m_FieldName = "Query";
                if (DBNull.Value.Equals(this.m_DataRow[this.m_FieldName]))
                {
                    return "";
                }
                return this.m_DataRow[this.m_FieldName].ToString();
            }
            set
            {
                this.checkAndCreateRow();
                this.m_FieldName = "Query";
                // Only the string query maps "" to DBNull; the bool and int setters below store
                // every value as given.
                if (value == "")
                {
                    this.m_DataRow[this.m_FieldName] = DBNull.Value;
                    return;
                }
                this.m_DataRow[this.m_FieldName] = value;
            }
        }

        public bool ApplyToAll
        {
            get
            {
                if (!this.rowExists)
                {
                    return true;
                }
                this.m_FieldName = "IsApplyToAll";
                if (DBNull.Value.Equals(this.m_DataRow[this.m_FieldName]))
                {
                    return true;
                }
                // The cast relies on the column being typed bool; DBNull has already returned true
                // above.
                return (bool) this.m_DataRow[this.m_FieldName];
            }
            set
            {
                this.checkAndCreateRow();
                this.m_FieldName = "IsApplyToAll";
                // Both branches write the value, so false is stored explicitly and read back as
                // false rather than as the true default.
                if (!value)
                {
                    this.m_DataRow[this.m_FieldName] = value;
                    return;
                }
                this.m_DataRow[this.m_FieldName] = value;
            }
        }
        public int Level
        {
            get
            {
                // No row or DBNull gives 1. The setter does no range check, so zero or negative
                // levels are stored and returned as they are.
                if (!this.rowExists)
                {
                    return 1;
                }
                this.m_FieldName = "Level";
                if (DBNull.Value.Equals(this.m_DataRow[this.m_FieldName]))
                {
                    return 1;
                }
                return (int) this.m_DataRow[this.m_FieldName];
            }
            set
            {
                this.checkAndCreateRow();
                this.m_FieldName = "Level";
                if (value == 1)
                {
                    this.m_DataRow[this.m_FieldName] = value;
                    return;
                }
                this.m_DataRow[this.m_FieldName] = value;
            }
        }

        public bool ApplyImportCondition
        {
            get
            {
                if (!this.rowExists)
                {
                    return false;
                }
                // The column is ImportApplyCondition while the property is ApplyImportCondition;
                // its default is false, unlike the other two flags.
                this.m_FieldName = "ImportApplyCondition";
                if (DBNull.Value.Equals(this.m_DataRow[this.m_FieldName]))
                {
                    return false;
                }
                return (bool) this.m_DataRow[this.m_FieldName];
            }
            set
            {
                this.checkAndCreateRow();
                this.m_FieldName = "ImportApplyCondition";
                if (!value)
                {
                    this.m_DataRow[this.m_FieldName] = value;
                    return;
                }
                this.m_DataRow[this.m_FieldName] = value;
            }
        }

        public bool ImportIfRuleSatisfied
        {
            get
            {
                if (!this.rowExists)
                {
                    return true;
                }
                // Backed by the IsImportConditionMatch column; an unset value reads as true.
                this.m_FieldName = "IsImportConditionMatch";
                if (DBNull.Value.Equals(this.m_DataRow[this.m_FieldName]))
                {
                    return true;
                }
                return (bool) this.m_DataRow[this.m_FieldName];
            }
            set
            {
                this.checkAndCreateRow();
                this.m_FieldName = "IsImportConditionMatch";
                if (!value)
                {
                    this.m_DataRow[this.m_FieldName] = value;
                    return;
                }
                this.m_DataRow[this.m_FieldName] = value;
            }
        }
    }
    #endregion
}
