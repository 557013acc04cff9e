/*
 * Stores a content type source and source type for documents as two string columns of a one-row
 * DataTable named DocumentContentType, using the row members inherited from
 * Pelvera.DocKIT.SingleRowTable. Getters return an empty string until rowExists is true, and
 * setters call checkAndCreateRow before writing to m_DataRow. Table returns the underlying
 * DataTable, which holds whatever the setters wrote.
 */
using System;
using System.Data;
using static Pelvera.Windows.Application.Logging.ErrorLog;

namespace Pelvera.Dockit.Importing.Model
{
    #region Document Content Type

    public class DocumentContentType  : Pelvera.DocKIT.SingleRowTable
    {
        internal DocumentContentType()
        {
        
            // The table name, not the columns, is what tells this table apart from
            // FolderContentType, which declares the same two attribute-mapped columns.
            this.m_DataTable = new DataTable("DocumentContentType");
            this.m_DataTable.Columns.Add(new DataColumn("Source", typeof (string), "", MappingType.Attribute));
            this.m_DataTable.Columns.Add(new DataColumn("SourceType", typeof (string), "", MappingType.Attribute));
        }
        public string Source
        {
            get
            {
                if (!this.rowExists)
                {
                    return "";
                }
                this.m_FieldName = "Source";
                if (DBNull.Value.Equals(this.m_DataRow[this.m_FieldName]))
                {
                    return "";
                }
                return (string) this.m_DataRow[this.m_FieldName];
            }
            set
            {
                this.checkAndCreateRow();
                this.m_FieldName = "Source";
                // Empty input is written as DBNull; reading it back yields "" again.
                if (value == "")
                {
                    this.m_DataRow[this.m_FieldName] = DBNull.Value;
                    return;
                }
                this.m_DataRow[this.m_FieldName] = value;
            }
        }

        public string SourceType
        {
            get
            {
                if (!this.rowExists)
                {
                    return "";
                }
                this.m_FieldName = "SourceType";
                if (DBNull.Value.Equals(this.m_DataRow[this.m_FieldName]))
                {
                    return "";
                }
                // Read with ToString rather than a cast; for this string column both give the same
                // text.
                return this.m_DataRow[this.m_FieldName].ToString();
            }
            set
            {
                this.checkAndCreateRow();
                this.m_FieldName = "SourceType";
                if (value == "")
                {
                    this.m_DataRow[this.m_FieldName] = DBNull.Value;
                    return;
                }
                this.m_DataRow[this.m_FieldName] = value;
            }
        }
        
        public DataTable Table
        {
            get { return this.m_DataTable; }
        }

    }
    #endregion Document Content Type
}
