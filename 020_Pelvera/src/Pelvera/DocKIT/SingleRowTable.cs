/*
 * Base for types that keep their settings in a single row of a table. Subclasses supply
 * m_DataTable, and the helpers find or create that row in m_DataRow.
 */
using System;
using System.Data;
using System.Data.OleDb;
using System.Windows;

namespace Pelvera.DocKIT
{
    /// <summary>
    /// It calculates the  settings for single row table
    /// </summary>

    public abstract class SingleRowTable
    {
        #region Protected Members
        protected DataTable m_DataTable;
        protected DataRow m_DataRow;
        protected string m_FieldName;
        #endregion

        #region Protected Functions
        /// <summary>
        /// Adds a new row only when no row is cached and the table is empty, so repeated calls
        /// still leave a single row.
        /// </summary>
        protected void checkAndCreateRow()
        {
            if (rowExists == true)
            {
                return;
            }

            m_DataRow = m_DataTable.NewRow();
            m_DataTable.Rows.Add(m_DataRow);
        }
        #endregion
        #region Properties

        protected Boolean rowExists
        {
            get
            {
                if (m_DataRow != null)
                {
                    return true;
                }

                // Caches the table's first existing row, so later calls return true at once.
                if (m_DataTable.Rows.Count > 0)
                {
                    m_DataRow = m_DataTable.Rows[0];
                }


                return !(null == m_DataRow);
            }
        #endregion
        }
    }
}
