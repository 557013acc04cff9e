/*
 * Keeps a batch file name and a sheet name as the two string columns of a one-row DataTable named
 * BatchFile, built on the row and field members inherited from Pelvera.DocKIT.SingleRowTable.
 * Getters read m_DataRow only when rowExists is true, and setters call checkAndCreateRow before
 * writing, so either property can be assigned first. Table exposes the DataTable itself, so values
 * written through the properties show in it directly.
 */
using System;
using System.Data;
using static Pelvera.Windows.Application.Logging.ErrorLog;
namespace Pelvera.Dockit.Importing.Model
{
    #region BatchFile

    public class BatchFile : Pelvera.DocKIT.SingleRowTable
    {
        internal BatchFile()
        {
        
            // Both columns use MappingType.Attribute, so DataTable XML serialization writes them
            // as attributes of each BatchFile row element; the empty expression string leaves them
            // as ordinary stored columns.
            this.m_DataTable = new DataTable("BatchFile");
            this.m_DataTable.Columns.Add(new DataColumn("BatchFileName", typeof (string), "", MappingType.Attribute));
            this.m_DataTable.Columns.Add(new DataColumn("BatchSheetName", typeof (string), "", MappingType.Attribute));
        }
        public DataTable Table
        {
            get { return this.m_DataTable; }
        }
        public string BatchFileName
        {
            get
            {
                if (!this.rowExists)
                {
                    return "";
                }
                this.m_FieldName = "BatchFileName";
                if (DBNull.Value.Equals(this.m_DataRow[this.m_FieldName]))
                {
                    return "";
                }
                return (string) this.m_DataRow[this.m_FieldName];
            }
            set
            {
                this.checkAndCreateRow();
                this.m_FieldName = "BatchFileName";
                // An empty name is stored as DBNull and the getter turns DBNull back into an empty
                // string, so "" round-trips while the column itself never holds an empty string.
                if (value == "")
                {
                    this.m_DataRow[this.m_FieldName] = DBNull.Value;
                    return;
                }
                this.m_DataRow[this.m_FieldName] = value;
            }
        }

        public string BatchSheetName
        {
            get
            {
                if (!this.rowExists)
                {
                    return "";
                }
                this.m_FieldName = "BatchSheetName";
                if (DBNull.Value.Equals(this.m_DataRow[this.m_FieldName]))
                {
                    return "";
                }
                return this.m_DataRow[this.m_FieldName].ToString();
            }
            set
            {
                this.checkAndCreateRow();
                this.m_FieldName = "BatchSheetName";
                if (value == "")
                {
                    this.m_DataRow[this.m_FieldName] = DBNull.Value;
                    return;
                }
                this.m_DataRow[this.m_FieldName] = value;
            }
        }
    }

    #endregion
}
