using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;

namespace Export.Data
{
    /// <summary>
    /// List of string values held in a data table.
    /// </summary>
    public partial class StringTable
    {
        #region Instance Variables

        private DataTable _SourceColumnDataList;

        #endregion

        #region Constructors

        /// <summary>
        /// StringTable Constructor.
        /// </summary>
        internal StringTable()
        {
            _SourceColumnDataList = new DataTable(ImportMessages.SourceColumnDataListName);
            // The ID column is hidden, so XML written from this table carries only the name
            // attribute; rows never set it, so it stays null.
            _SourceColumnDataList.Columns.Add(new DataColumn(ImportMessages.SourceColumnIDColumn, typeof(int), string.Empty, MappingType.Hidden));
            // The name column maps to an XML attribute, so each row serializes as one element
            // carrying the name.
            _SourceColumnDataList.Columns.Add(new DataColumn(ImportMessages.NameColumn, typeof(string), string.Empty, MappingType.Attribute));
        }

        #endregion

        #region Properties

        /// <summary>
        /// Gets the underlying data table.
        /// </summary>
        internal DataTable Table
        {
            get { return _SourceColumnDataList; }
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// This method helps to add a row with the specified value to the table.
        /// </summary>
        public void AddRow(string name)
        {
            DataRow _sourceColumnDataRow = _SourceColumnDataList.NewRow();
            _sourceColumnDataRow[ImportMessages.NameColumn] = name;
            _SourceColumnDataList.Rows.Add(_sourceColumnDataRow);
        }

        /// <summary>
        /// This method is used to clear the Datalist
        /// </summary>
        public void ClearRows()
        {
            // Clear removes every row but keeps the columns, so AddRow still works afterwards.
            _SourceColumnDataList.Clear();
        }

        /// <summary>
        /// This method helps to get the values of all rows in the table.
        /// </summary>
        public ReadOnlyCollection<string> GetValues()
        {
            List<string> _sourceColumnNames = new List<string>();
            foreach (DataRow _sourceColumnDataRow in _SourceColumnDataList.Rows)
            {
                // A null name is stored as DBNull, which ToString turns into an empty string here,
                // not null.
                _sourceColumnNames.Add(_sourceColumnDataRow[ImportMessages.NameColumn].ToString());
            }
            // The caller gets a read-only snapshot; later rows added to the table do not appear in
            // it.
            return _sourceColumnNames.AsReadOnly();
        }
        #region Persistable members

        public void AcceptAllChanges()
        {
            // Marks every row unchanged, so later change tracking only sees edits made after this
            // call.
            _SourceColumnDataList.AcceptChanges();
        }
        #endregion

        #endregion
    }
}
