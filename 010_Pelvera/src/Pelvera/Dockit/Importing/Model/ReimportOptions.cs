/*
 * Keeps three re-import switches as boolean attributes of one row in a table that OldTaskSettings
 * adds to its DataSet. Each getter reads true until a value is stored, whether the row is missing
 * or the field is DBNull, and each setter creates the row before writing.
 */
using System;
using System.Data;
using Pelvera.DMS;

namespace Pelvera.Dockit.Importing.Model
{
    public class ReimportOptions : SingleRowTable
    {
        /// <summary>
        /// The columns map to XML attributes, so the row is saved as attributes of a single
        /// element.
        /// </summary>
        internal ReimportOptions()
        {
            m_DataTable = new DataTable(SharableConstants.METAXML_REIMPORTOPTIONS);

            m_DataTable.Columns.Add(new DataColumn(SharableConstants.METAXML_ATTR_REIMPORTALLFAILEDITEMS, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(SharableConstants.METAXML_ATTR_PERFORMSTRICTVERSIONCHECKINGPRIORTOIMPORT, typeof(bool), "", MappingType.Attribute));
            m_DataTable.Columns.Add(new DataColumn(SharableConstants.METAXML_ATTR_REIMPORTALLPENDINGITEMS, typeof(bool), "", MappingType.Attribute));
        }

        /// <summary>
        /// GenerateStructure reads this to add the table to the task's DataSet.
        /// </summary>
        internal DataTable Table { get { return m_DataTable; } }

        /// <summary>
        /// Example: a task file without this element reads true here. Setting false creates the row
        /// and stores false, which then reads back as false.
        /// </summary>
        public bool ReimportAllFailedItems
        {
            get
            {
                if (rowExists == false) { return true; }
                m_FieldName = SharableConstants.METAXML_ATTR_REIMPORTALLFAILEDITEMS;
                if (m_DataRow[m_FieldName] == System.DBNull.Value) { return true; }
                return (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = SharableConstants.METAXML_ATTR_REIMPORTALLFAILEDITEMS;
                if (value == false)
                {
                    m_DataRow[m_FieldName] = value;
                    return;
                }
                m_DataRow[m_FieldName] = value;
            }
        }

        /// <summary>
        /// Has the same true default as the other two switches.
        /// </summary>
        public bool PerformStrictVersionChecking
        {
            get
            {
                if (rowExists == false) { return true; }
                m_FieldName = SharableConstants.METAXML_ATTR_PERFORMSTRICTVERSIONCHECKINGPRIORTOIMPORT;
                if (m_DataRow[m_FieldName] == System.DBNull.Value) { return true; }
                return (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = SharableConstants.METAXML_ATTR_PERFORMSTRICTVERSIONCHECKINGPRIORTOIMPORT;
                if (value == false)
                {
                    m_DataRow[m_FieldName] = value;
                    return;
                }
                m_DataRow[m_FieldName] = value;
            }
        }

        public bool ReImportAllPendingItems
        {
            get
            {
                if (rowExists == false) { return true; }
                m_FieldName = SharableConstants.METAXML_ATTR_REIMPORTALLPENDINGITEMS;
                if (m_DataRow[m_FieldName] == System.DBNull.Value) { return true; }
                return (bool)m_DataRow[m_FieldName];
            }
            set
            {
                checkAndCreateRow();
                m_FieldName = SharableConstants.METAXML_ATTR_REIMPORTALLPENDINGITEMS;
                if (value == false)
                {
                    m_DataRow[m_FieldName] = value;
                    return;
                }
                m_DataRow[m_FieldName] = value;
            }
        }


    }

}
