/*
 * Stores a content type source and source type for folders in a one-row DataTable named
 * FolderContentType, with the same column layout and accessor logic as DocumentContentType.
 * Getters return an empty string while rowExists is false or the field is DBNull; setters call
 * checkAndCreateRow first and store an empty string as DBNull.
 */
using System;
using System.Data;
using static Pelvera.Windows.Application.Logging.ErrorLog;
namespace Pelvera.Dockit.Importing.Model
{
      #region Folder Content Type
    //Folder ContentType
    public class FolderContentType : Pelvera.DocKIT.SingleRowTable
    {
        internal FolderContentType()
        {
            // Columns map to XML attributes, so a serialized row carries Source and SourceType as
            // attributes of a FolderContentType element.
            this.m_DataTable = new DataTable("FolderContentType");
            this.m_DataTable.Columns.Add(new DataColumn("Source", typeof (string), "", MappingType.Attribute));
            this.m_DataTable.Columns.Add(new DataColumn("SourceType", typeof (string), "", MappingType.Attribute));
        }
        public string Source
        {
            get
            {
                if (!this.rowExists)
                {
                    // Reading before any setter has run returns "" without touching m_DataRow.
                    return "";
                }
                this.m_FieldName = "Source";
                if (DBNull.Value.Equals(this.m_DataRow[this.m_FieldName]))
                {
                    return "";
                }
                // Cast directly; the DBNull case has already returned above, and the column only
                // holds strings.
                return (string) this.m_DataRow[this.m_FieldName];
            }
            set
            {
                this.checkAndCreateRow();
                this.m_FieldName = "Source";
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
                // Any non-empty value, including whitespace, is stored unchanged.
                this.m_DataRow[this.m_FieldName] = value;
            }
        }

        public DataTable Table
        {
            get { return this.m_DataTable; }
        }

    }
    #endregion Folder Content Type
}
