/*
 * Helpers for filling a DataGridView from another thread. Adding and clearing rows go through
 * Control.Invoke, so they run on the grid's UI thread. FillColumnsWithoutFlicker and
 * ApplyColumnWidths are called as a pair. The first freezes window redrawing with the Win32
 * LockWindowUpdate call and switches to fill sizing. The second turns autosizing off, applies the
 * minimum width on the UI thread and unfreezes redrawing by passing a zero handle.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;
namespace  App.Serialization
{
    public static class GridHelper
    {
        public delegate void ColumnWidthAction( DataGridView contentGridView);
        public delegate void ClearRowsAction();
        public delegate int AddRowDelegate(DataGridViewRow row);
        [DllImport("user32.dll", EntryPoint = "LockWindowUpdate")]
        public static extern bool LockWindowUpdate(System.IntPtr hWnd);
        public static void AddRow( DataGridView contentGridView, object[] rowValues)
        {
            DataGridViewRow _row = new DataGridViewRow();
            _row.CreateCells(contentGridView, rowValues);
            // The cells are built on the calling thread; only Rows.Add is marshalled onto the
            // grid's thread.
            contentGridView.Invoke(new AddRowDelegate(contentGridView.Rows.Add), _row);
        }
        public static void AddRow( DataGridView contentGridView, DataGridViewRow _row)
        {
            contentGridView.Invoke(new AddRowDelegate(contentGridView.Rows.Add), _row);
        }
        public static void ClearRows( DataGridView contentGridView)
        {
            contentGridView.Invoke(new ClearRowsAction(contentGridView.Rows.Clear));
        }
        public static void EnsureMinimumColumnWidth( DataGridView contentGridView)
        {
            DataGridViewColumn _column = contentGridView.Columns[0];
            // Only the first column is tested. If it is narrower than 100, every column is set to
            // 100, so widths 60 and 300 both become 100.
            if (_column.Width < 100)
            {
                foreach (DataGridViewColumn _col in contentGridView.Columns)
                {
                    _col.Width = 100;
                }
            }
        }
        public static void FillColumnsWithoutFlicker(DataGridView contentGridView)
        {
            GridHelper.LockWindowUpdate(contentGridView.Handle);
            contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
        }
        public static void ApplyColumnWidths(DataGridView contentGridView)
        {
            contentGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None;
            contentGridView.Invoke(new ColumnWidthAction(EnsureMinimumColumnWidth), contentGridView);
            LockWindowUpdate(IntPtr.Zero);
        }
    }
}
