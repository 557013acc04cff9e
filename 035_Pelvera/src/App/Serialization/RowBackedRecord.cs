/*
 * Base for records stored in one DataTable row. HasRow adopts the table's first row when none is
 * held. EnsureRow adds a new row only when the table is empty, which prevents duplicate rows.
 */
using System.Data;
namespace  App.Serialization
{
    public abstract class RowBackedRecord
    {
        protected DataTable table;
        protected DataRow row;
        protected string currentValue;
        protected void EnsureRow()
        {
            if (HasRow)
                return;

            row = table.NewRow();
            table.Rows.Add(row);

        }

        protected bool HasRow
        {
            get
            {
                if (row != null)
                    return true;

                if (table.Rows.Count > 0)
                    row = table.Rows[0];
                return !(null == row);
            }
        }
    }
}
