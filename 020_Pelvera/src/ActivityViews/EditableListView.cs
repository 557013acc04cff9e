/*
 * A ListView that overlays a TextBox or a drop-down ComboBox on the first selected row so the
 * row's text can be edited in place. Callers register editable cells in the editor table, keyed by
 * CellKey: a null value asks for a text box and a StringCollection asks for a combo with those
 * choices. A mouse press and release, or a Left or Right key, in Details view with FullRowSelect
 * runs GetCellRect to fill editRow, editColumn and the bounds. FindCellKey then picks a registered
 * key, and ShowTextBox or ShowComboBox positions the editor. The editor's Leave or
 * SelectedIndexChanged handler writes its text back into the sub-item at editRow and editColumn.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Collections;
using System.Collections.Specialized;
using System.Windows.Forms;
using System.Drawing;

namespace ActivityViews
{

    public class EditableListView : System.Windows.Forms.ListView
    {
        internal class NativeMethods
        {
            public const int EditMessage = 4152;
            public const int ZeroFlag = 0;
            /// <summary>
            /// CellRect is passed by reference so the native side can fill its four int fields in
            /// place; a C# struct's default sequential layout keeps Left, Top, Right and Bottom in
            /// that order.
            /// </summary>
            [DllImport("user32.dll", EntryPoint = "SendMessage", SetLastError = true)]
            public static extern int SendMessage(IntPtr hWnd, int msg, int wP, ref CellRect lP);



        }

        // Fields
        bool autoAddSubItems, keepComboVisible, mouseDown;
        /// <summary>
        /// Both at -1 means no cell is being edited. GetCellRect resets them, and the write-back
        /// handlers check them before touching Items.
        /// </summary>
        int editRow, editColumn;
        TextBox editBox;
        ComboBox editCombo;
        /// <summary>
        /// Maps a CellKey to null (edit with the text box) or to a StringCollection (edit with the
        /// combo). CellKey overrides neither Equals nor GetHashCode, so the table compares keys by
        /// reference. Lookups therefore go through FindCellKey, which matches on Row and Column and
        /// treats -1 as a wildcard.
        /// </summary>
        Hashtable editors;

        /// <summary>
        /// Write-only. When true, EnsureSubItems pads the edited row with empty sub-items up to the
        /// column count before an editor is shown.
        /// </summary>
        public bool AutoAddSubItems
        {
            set
            {
                autoAddSubItems = value;
            }
        }

        /// <summary>
        /// Write-only. After a combo choice is written back, the combo's visibility is set to this
        /// value, so false closes the combo on each pick.
        /// </summary>
        public bool KeepComboVisible
        {
            set
            {
                keepComboVisible = value;
            }
        }

        /// <summary>
        /// Both editors start hidden and are added as child controls of the list view. Their
        /// Location is therefore in the list view's client coordinates, which is how the bounds
        /// from GetCellRect are used.
        /// </summary>
        public EditableListView()
        {
            editRow = editColumn = -1;

            editBox = new TextBox();

            editBox.Visible = false;
            editBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            editBox.Leave += new EventHandler(EditBoxLeave);
            editBox.KeyUp += new KeyEventHandler(EditBoxKeyUp);

            editCombo = new ComboBox();
            editCombo.Visible = false;

            this.Controls.Add(editBox);
            this.Controls.Add(editCombo);
            // DropDownList limits the combo to the registered choices; its text can't be typed
            // freely.
            editCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            editCombo.SelectedIndexChanged += new EventHandler(EditComboSelectedIndexChanged);

            editors = new Hashtable();

        }

        /// <summary>
        /// Reads the first selected item, so with nothing selected the indexer throws and the
        /// calling mouse or key handler swallows the exception. For each column it records the
        /// item's index as editRow, sets editColumn to 0 and copies the item's whole Bounds. With
        /// any columns present, the result therefore spans the full row. With no columns, editRow
        /// and editColumn stay -1 and the callers show no editor.
        /// </summary>
        private CellRect GetCellRect(Point point)
        {
            CellRect rect;
            rect = new CellRect();
            editRow = editColumn = -1;
            ListViewItem item = this.SelectedItems[0];
            int result;
            int column;
            if (item != null)
            {
                for (column = 0; column < this.Columns.Count; column++)
                {
                    rect.Top = column + 1;
                    try
                    {
                        result = 1;
                        if (result != 0)
                        {
                            editRow = item.Index;
                            editColumn = 0;
                            rect.Left = item.Bounds.Left;
                            rect.Right = item.Bounds.Right;
                            rect.Top = item.Bounds.Top;
                            rect.Bottom = item.Bounds.Bottom;
                        }
                        else
                        {
                            throw new Win32Exception();
                        }
                    }
                    catch (Win32Exception e1)
                    {
                        Trace.WriteLine(string.Format("Exception while getting subitem rect, {0}", e1.Message));
                    }
                }
            }
            return rect;
        }

        //public application interfaces
        public void ClearEditorValue(int row, int subItem)
        {
            bool found = false;
            foreach (CellKey candidate in new ArrayList(editors.Keys))
            {
                if (candidate.Row == row && candidate.Column == subItem)
                {
                    editors[candidate] = null;
                    found = true;
                }
            }
            if (!found)
                editors[new CellKey(row, subItem)] = null;
        }

        /// <summary>
        /// Each call adds a new entry rather than replacing an earlier one for the same cell, since
        /// a fresh CellKey never equals an existing key. FindCellKey returns whichever matching key
        /// the Hashtable enumerates first. Passing -1 as the row or column registers a wildcard.
        /// </summary>
        public void SetEditorValue(int row, int subItem, StringCollection items)
        {
            editors[new CellKey(row, subItem)] = items;
        }

        /// <summary>
        /// A null array makes AddRange throw; the exception is traced and nothing is stored.
        /// </summary>
        public void SetEditorValues(int row, int subItem, string[] items)
        {
            try
            {
                StringCollection tmp = new StringCollection();
                tmp.AddRange(items);
                this.SetEditorValue(row, subItem, tmp);
            }
            catch (Exception e1)
            {
                Trace.WriteLine(e1.ToString());
            }
        }

        /// <summary>
        /// Refills the combo with the choices, preselects the cell's current text and widens the
        /// drop-down list to fit the longest choice. If editRow or editColumn is past the row's
        /// sub-items, the indexer throws before Show is reached. The exception is swallowed and the
        /// combo stays hidden.
        /// </summary>
        void ShowComboBox(Point location, Size size, StringCollection items)
        {
            try
            {
                editCombo.Size = size;
                editCombo.Location = location;
                editCombo.Items.Clear();
                foreach (string it in items)
                {
                    editCombo.Items.Add(it);
                }
                editCombo.Text = this.Items[editRow].SubItems[editColumn].Text;
                editCombo.DropDownWidth = GetDropDownWidth(items);
                editCombo.Show();
            }
            catch (ArgumentOutOfRangeException)
            {
            }
        }

        /// <summary>
        /// Fixed3D replaces the FixedSingle border set in the constructor. The box takes focus so
        /// that typing goes straight into it and so that losing focus later raises Leave, which
        /// writes the text back.
        /// </summary>
        private void ShowTextBox(Point location, Size size)
        {
            try
            {
                editBox.Size = size;
                editBox.Location = location;
                editBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
                editBox.Text = this.Items[editRow].SubItems[editColumn].Text;
                editBox.Show();
                editBox.Focus();
            }
            catch (ArgumentOutOfRangeException)
            {
            }
        }

        /// <summary>
        /// Any open editor is hidden first, so every click closes the previous editor even when no
        /// new one follows. The guards require a preceding OnMouseDown, FullRowSelect and Details
        /// view, and mouseDown is cleared only after they pass.
        /// </summary>
        protected override void OnMouseUp(System.Windows.Forms.MouseEventArgs e)
        {
            try
            {
                editBox.Visible = editCombo.Visible = false;
                if (!mouseDown)
                    return;
                if (!this.FullRowSelect)
                    return;
                if (this.View != System.Windows.Forms.View.Details)
                    return;
                mouseDown = false;
                CellRect rtFocusedCell = GetCellRect(new Point(e.X, e.Y));
                CellKey focusedCellProperty;
                Size size;
                Point location;
                if (editRow != -1 && editColumn != -1)
                {
                    focusedCellProperty = FindCellKey(new CellKey(editRow, editColumn));
                    if (focusedCellProperty != null)
                    {
                        // The editor is 20 pixels narrower than the column and as tall as the row.
                        // In column 0 it starts at x = 20, otherwise at the cell's left edge. For
                        // example, with a 120-pixel column 0 and a row whose top is 40, the editor
                        // is 100 pixels wide at (20, 40).
                        size = new Size(this.Columns[editColumn].Width - 20, this.Items[editRow].Bounds.Height);
                        location = editColumn == 0 ? new Point(20, rtFocusedCell.Top) : new Point(rtFocusedCell.Left, rtFocusedCell.Top);
                        // Padding runs before the editor reads SubItems[editColumn], so with
                        // AutoAddSubItems set that index exists.
                        EnsureSubItems();
                        // A null value, as stored by ClearEditorValue, chooses the text box; any
                        // other value is cast to StringCollection for the combo.
                        if (editors[focusedCellProperty] == null)
                        {
                            ShowTextBox(location, size);
                        }
                        else
                        {
                            ShowComboBox(location, size, (StringCollection)editors[focusedCellProperty]);
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Left and Right rerun the same sequence as OnMouseUp but without the mouseDown check, so
        /// the arrow keys reopen an editor on the selected row. Return and Escape are marked
        /// handled and close only the text box.
        /// </summary>
        protected override void OnKeyUp(KeyEventArgs e)
        {
            if (e.KeyCode == System.Windows.Forms.Keys.Left || e.KeyCode == System.Windows.Forms.Keys.Right)
            {
                try
                {
                    editBox.Visible = editCombo.Visible = false;
                    if (!FullRowSelect)
                        return;
                    if (View != System.Windows.Forms.View.Details)
                        return;
                    mouseDown = false;
                    CellRect rtFocusedCell = GetCellRect(new Point(0, 0));
                    CellKey focusedCellProperty;
                    Size size;
                    Point location;
                    if (editRow != -1 && editColumn != -1)
                    {
                        focusedCellProperty = FindCellKey(new CellKey(editRow, editColumn));
                        if (focusedCellProperty != null)
                        {
                            size = new Size(Columns[editColumn].Width - 20, Items[editRow].Bounds.Height);
                            location = editColumn == 0 ? new Point(20, rtFocusedCell.Top) : new Point(rtFocusedCell.Left, rtFocusedCell.Top);
                            EnsureSubItems();

                            if (editors[focusedCellProperty] == null)
                            {
                                ShowTextBox(location, size);
                            }
                            else
                            {
                                ShowComboBox(location, size, (StringCollection)editors[focusedCellProperty]);
                            }
                        }
                    }
                }
                catch (Exception)
                {

                }
            }
            else if (e.KeyCode == Keys.Return || e.KeyCode == Keys.Escape)
            {
                e.Handled = true;
                editBox.Hide();
            }
        }




        /// <summary>
        /// For example, a row with 2 sub-items in a 4-column view gets two empty sub-items, ending
        /// at 4. When autoAddSubItems is false the loop doesn't run, and a short row makes the
        /// editor's later sub-item lookup throw.
        /// </summary>
        private void EnsureSubItems()
        {
            try
            {
                while (Items[editRow].SubItems.Count < Columns.Count && autoAddSubItems)
                {
                    Items[editRow].SubItems.Add("");
                }
            }
            catch (Exception e1)
            {
                Trace.WriteLine(e1.ToString());
            }
        }

        /// <summary>
        /// Picks the choice with the most characters and returns its pixel width in the list view's
        /// font; on ties the first one wins, since only a strictly longer string replaces it. With
        /// no choices, the drop-down keeps the combo's own width. For the choices "ab", "abcd" and
        /// "wxyz", "abcd" is measured.
        /// </summary>
        private int GetDropDownWidth(StringCollection items)
        {
            if (items.Count == 0)
            {
                return editCombo.Width;
            }
            string maxString = items[0];
            foreach (string s in items)
            {
                if (maxString.Length < s.Length)

                    maxString = s;
            }
            return (int)this.CreateGraphics().MeasureString(maxString, this.Font).Width;
        }

        /// <summary>
        /// Scans the keys in Hashtable order and returns the first one that matches the cell
        /// exactly or through -1 wildcards: (-1, column) for a whole column, (row, -1) for a whole
        /// row, and (-1, -1) for every cell. Each candidate is tested against all four patterns
        /// before the scan moves on, so an exact key doesn't outrank a wildcard that is enumerated
        /// earlier. Null means the cell gets no editor.
        /// </summary>
        private CellKey FindCellKey(CellKey key)
        {
            try
            {
                foreach (CellKey candidate in editors.Keys)
                {
                    if (candidate.Row == key.Row && candidate.Column == key.Column)
                    {
                        return candidate;
                    }
                    if (candidate.Row == -1 && candidate.Column == key.Column)
                    {
                        return candidate;
                    }
                    if (candidate.Row == key.Row && candidate.Column == -1)
                    {
                        return candidate;
                    }
                    if (candidate.Row == -1 && candidate.Column == -1)
                    {
                        return candidate;
                    }
                }
            }
            catch (Exception e1)
            {
                Trace.WriteLine(e1.ToString());
            }
            return null;
        }

        /// <summary>
        /// Pixel bounds in the list view's client coordinates, filled from ListViewItem.Bounds by
        /// GetCellRect.
        /// </summary>
        internal struct CellRect
        {
            public int Left;
            public int Top;
            public int Right;
            public int Bottom;
        }

        /// <summary>
        /// Immutable row and column pair, where -1 stands for any row or any column in FindCellKey.
        /// </summary>
        internal class CellKey
        {
            public readonly int Row, Column;
            public CellKey(int hitem, int hsubitem) { Row = hitem; Column = hsubitem; }
        }


        /// <summary>
        /// Records the press that OnMouseUp requires and closes the text box; OnMouseUp later hides
        /// both editors.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            try
            {
                mouseDown = true;
                editBox.Hide();
            }
            catch (Exception e1)
            {
                Trace.WriteLine(e1.ToString());
            }
        }

        /// <summary>
        /// When focus moves away, commits the box's text into the cell at editRow and editColumn,
        /// then hides the box. If the cell is out of range, the exception is traced and the box
        /// stays visible.
        /// </summary>
        private void EditBoxLeave(object sender, EventArgs e)
        {
            try
            {
                if (editRow != -1 && editColumn != -1)
                {
                    this.Items[editRow].SubItems[editColumn].Text = editBox.Text;
                    editBox.Hide();
                }
            }
            catch (Exception e1)
            {
                Trace.WriteLine(e1.ToString());
            }
        }

        /// <summary>
        /// Both keys only hide the box; no text is written back here.
        /// </summary>
        private void EditBoxKeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return || e.KeyCode == Keys.Escape)
            {
                editBox.Hide();
            }
        }

        /// <summary>
        /// Writes the chosen text into the edited cell, then shows or hides the combo according to
        /// KeepComboVisible. The event fires on every selection change, including changes made from
        /// code.
        /// </summary>
        private void EditComboSelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (editRow != -1 && editColumn != -1)
                {
                    this.Items[editRow].SubItems[editColumn].Text = editCombo.Text;
                    editCombo.Visible = keepComboVisible;

                }
            }
            catch (Exception e1)
            {
                Trace.WriteLine(e1.ToString());
            }
        }

    }
}
