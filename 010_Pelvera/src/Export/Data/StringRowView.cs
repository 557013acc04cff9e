using System.Data;

namespace Export.Data
{
    /// <summary>
    /// Wraps a data row and exposes its value column.
    /// </summary>
    public class StringRowView
    {
        #region Instance Variables

        private DataRow _SourceColumnData = null;

        #endregion

        #region Constructors

        /// <summary>
        /// StringRowView Constructor.
        /// </summary>
        public StringRowView(DataRow _KitSourceColumnData)
        {
            // The row is held by reference, so setting Value writes straight into the owning
            // table.
            _SourceColumnData = _KitSourceColumnData;
        }

        #endregion

        #region Public methods

        /// <summary>
        ///  This method helps to set  and get value to the Value column.
        /// </summary>
        public string Value
        {
            get
            {
                // Throws when the row's table has no value column or the wrapped row is null.
                return _SourceColumnData[ImportMessages.ValueColumn].ToString();
            }
            set
            {
                // Assigning null here throws unless the value column allows nulls.
                _SourceColumnData[ImportMessages.ValueColumn] = value;
            }
        }

        #endregion
    }
}
