/*
 * Static helpers that change a DataGridView's rows through Control.Invoke. They can be called from
 * a worker thread: the grid's thread does the work while the caller waits for it. FitColumns and
 * AutoSizeColumns form a pair. The first locks painting of the grid with LockWindowUpdate and
 * switches to Fill sizing. The second turns automatic sizing off, applies the minimum width and
 * unlocks painting.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace DocumentTools
{
    public static class DataGridHelper
    {
        [DllImport("user32.dll")]
        public static extern bool LockWindowUpdate(IntPtr intPtr);


        public static void AppendRow(DataGridView gridView, object[] rowValues)
        {
            DataGridViewRow row = new DataGridViewRow();
            row.CreateCells(gridView, rowValues);
            gridView.Invoke(new AddRowFunc(gridView.Rows.Add), row);

        }

        public static void AppendRow(DataGridView gridView, DataGridViewRow row)
        {
            gridView.Invoke(new AddRowFunc(gridView.Rows.Add), row);
        }

        public static void ClearRows(DataGridView gridView)
        {
            gridView.Invoke(new ClearRowsAction(gridView.Rows.Clear));
        }

        /// <summary>
        /// Only the first column is tested. If it is under 100 pixels, every column is set to
        /// exactly 100, wider ones included. A grid without columns makes the indexer throw.
        /// </summary>
        public static void EnsureMinimumColumnWidth(DataGridView gridView)
        {
            DataGridViewColumn column = gridView.Columns[0];
            if (column.Width < 100)
            {
                foreach (DataGridViewColumn col in gridView.Columns)
                {
                    col.Width = 100;
                }
            }
        }

        public static void FitColumns(DataGridView gridView)
        {
            LockWindowUpdate(gridView.Handle);
            gridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill;
        }

        public static void AutoSizeColumns(DataGridView gridView)
        {
            gridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None;
            gridView.Invoke(new ResizeColumnsAction(EnsureMinimumColumnWidth), gridView);
            // Passing IntPtr.Zero releases the lock taken in FitColumns.
            LockWindowUpdate(IntPtr.Zero);
        }

        public delegate int AddRowFunc(DataGridViewRow row);
        public delegate void ClearRowsAction();
        public delegate void ResizeColumnsAction(DataGridView contentGridView);
    }
}
