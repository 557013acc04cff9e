using System;
using System.Windows.Forms;
using Pelvera.Windows.Application.UI;

namespace Pelvera.DMS
{
    /// <summary>
    /// Grid helpers that the result viewers and dialogs call (missing from the first commit), written from their
    /// callers. LockWindowUpdate is the Windows redraw lock of 017's UIManagement; off Windows there is no user32
    /// to lock a window with, and the grid is drawn as its rows come.
    /// </summary>
    public static class GridView
    {
        public static bool LockWindowUpdate(IntPtr handle)
        {
            if (Environment.OSVersion.Platform != PlatformID.Win32NT)
                return false;
            return UIManagement.LockWindowUpdate(handle);
        }

        /// <summary>Locks the grid's window while rows are added; LockWindowUpdate(IntPtr.Zero) releases it.</summary>
        public static void BeginUpdate(DataGridView grid)
        {
            LockWindowUpdate(grid.Handle);
        }

        /// <summary>Adds a row from any thread: on the grid's own thread when called from another (the pickers' loaders).</summary>
        public static void AddRow(DataGridView grid, DataGridViewRow row)
        {
            if (grid.InvokeRequired)
                grid.Invoke(new Action(() => grid.Rows.Add(row)));
            else
                grid.Rows.Add(row);
        }

        /// <summary>Releases the lock BeginUpdate set (027's SelectItemsToReimportDialog pairs the two).</summary>
        public static void EndUpdate(DataGridView grid)
        {
            LockWindowUpdate(IntPtr.Zero);
        }

        /// <summary>Sizes the grid's columns to their content once it is filled.</summary>
        public static void ResizeGridView(DataGridView grid)
        {
            grid.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells);
        }
    }
}
