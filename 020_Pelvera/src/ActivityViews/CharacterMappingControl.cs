/*
 * Edits an ordered list of find/replace character pairs kept in a DataTable and shown in a
 * read-only grid. The table keys rows by FindChars, so the Find text box doubles as a lookup: what
 * is typed there decides whether Add or Replace is shown, and fills the Replace box from an
 * existing row. Selecting a grid row copies its find text into that box. The four move buttons
 * reorder rows by rewriting the hidden SNo column that the grid sorts on. Every edit handler sets
 * the modified flag, and most end with UpdateButtonStates, which enables the move buttons from the
 * current row's position.
 */
using System;
using System.Data;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace ActivityViews
{
    public class CharacterMappingControl : UserControl
    {
        /// <summary>
        /// Mirrors InputPanel.Enabled as last set through Enabled.
        /// </summary>
        private bool fEnabled;
        private bool fReplaceEnabled;
        /// <summary>
        /// Set to true by every add, remove, replace and move action, even when an add is refused
        /// by validation; within this control only the HasChanges setter can clear it.
        /// </summary>
        private bool bModified;
        /// <summary>
        /// Backing store for the grid: SNo orders the rows, FindChars is the primary key and
        /// ReplaceChars holds the replacement.
        /// </summary>
        private DataTable mappingDataTable;
        private System.ComponentModel.IContainer components;
        internal System.Windows.Forms.DataGridView mappingGrid;
        private System.Windows.Forms.Panel InputPanel;
        private System.Windows.Forms.Panel NavigationPanel;
        internal System.Windows.Forms.Button MoveLastButton;
        internal System.Windows.Forms.Button moveDownButton;
        internal System.Windows.Forms.Button moveUpButton;
        internal System.Windows.Forms.Button moveTopButton;
        internal System.Windows.Forms.ImageList buttonImages;
        private System.Windows.Forms.DataGridViewTextBoxColumn sNoColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn findCharsColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn replaceCharsColumn;
        private System.Windows.Forms.Button Replace_Button;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private System.Windows.Forms.Button Remove_Button;
        private System.Windows.Forms.Button Add_Button;
        private System.Windows.Forms.Label FindLabel;
        private System.Windows.Forms.Label ReplaceLabel;
        private System.Windows.Forms.TextBox FindTextBox;
        private System.Windows.Forms.TextBox ReplaceTextBox;

        /// <summary>
        /// Constructor.
        /// </summary>
        public CharacterMappingControl()
        {
            InitializeComponent();

            mappingDataTable                 = new DataTable();
            // The MappingType values only decide how the columns are written when the table is
            // serialised as XML. SNo is a double, and the move handlers can push it to 0, below
            // zero or past the current maximum.
            mappingDataTable.Columns.Add(new DataColumn("SNo"           ,typeof(double),"",MappingType.Hidden));
            mappingDataTable.Columns.Add(new DataColumn("FindChars"     ,typeof(string),"",MappingType.Attribute));
            mappingDataTable.Columns.Add(new DataColumn("ReplaceChars"  ,typeof(string),"",MappingType.Attribute));

            // AutoIncrement only matters for a row added without an SNo; both add paths here
            // assign SNo explicitly.
            mappingDataTable.Columns["SNo"].AutoIncrement = true;
            // Keying on FindChars lets Rows.Find look up a mapping by its find text, and makes
            // adding a second row with the same find text throw a ConstraintException.
            mappingDataTable.PrimaryKey      = new DataColumn[] {mappingDataTable.Columns["FindChars"]};
            
            // Without this the grid would generate its own columns from the table; the designer
            // columns carry the names SNo and FindCharsDGVColumn that the handlers look up.
            mappingGrid.AutoGenerateColumns = false;
            mappingGrid.DataSource   = mappingDataTable;
            mappingGrid.Enabled      = true;
            // The move buttons stay unusable until UpdateButtonStates runs and sees an enabled
            // InputPanel.
            NavigationPanel.Enabled          = false;
            // Sorting by the hidden SNo column makes the grid order follow SNo, and the move
            // handlers depend on that order.
            mappingGrid.Sort(mappingGrid.Columns["SNo"],ListSortDirection.Ascending);
        }

        /// <summary>
        /// Reading returns the rows sorted by SNo. Setting discards the current rows, copies only
        /// FindChars and ReplaceChars, and renumbers SNo from 1, so rows with SNo 0, 5 and 9 come
        /// back as 1, 2 and 3. A null value throws after the table has already been cleared, and
        /// two rows with the same FindChars throw a ConstraintException partway through the copy.
        /// HasChanges is left as it was.
        /// </summary>
        [Browsable(false)]
        public DataRow[] Mappings
        {
            get
            {
                return mappingDataTable.Select("","SNo");
            }
            set
            {
                mappingDataTable.Clear();
                double SNo = 0;

                DataRow r;
                foreach(DataRow dr in value)
                {
                    SNo++;
                    r                = mappingDataTable.NewRow();
                    r["SNo"]         = SNo;
                    r["FindChars"]   = dr["FindChars"].ToString();
                    r["ReplaceChars"]= dr["ReplaceChars"].ToString();
                    mappingDataTable.Rows.Add(r);
                }
                // AcceptChanges commits the copied rows as unchanged, so the table carries no
                // pending edits.
                mappingDataTable.AcceptChanges();
            }	
        }
        
        /// <summary>
        /// Ignored while the input panel is disabled; otherwise it goes through
        /// FindTextBox_TextChanged just like typed text.
        /// </summary>
        public string FindText
        {
            set
            {
                if(InputPanel.Enabled)
                {
                    FindTextBox.Text = value;
                }
            }
        }

        public DataGridView MappingGrid
        {
            get
            {
                return this.mappingGrid;
            }
        }
        
        /// <summary>
        /// Empties the table without touching HasChanges.
        /// </summary>
        public void ClearMappings()
        {
            mappingDataTable.Clear();
            mappingDataTable.AcceptChanges();
        }

        /// <summary>
        /// Turns editing on or off through InputPanel only; the grid is not touched, so rows can
        /// still be selected.
        /// </summary>
        public bool Enabled
        {
            get
            {
                return fEnabled;
            }
            set
            {
                fEnabled         = value;
                this.InputPanel.Enabled =value;
            }
        }

        /// <summary>
        /// The getter reports the flag last set here, not the panel's actual Visible value, which
        /// also depends on its parents.
        /// </summary>
        public bool InputPanelVisible
        {
            get
            {
                return fReplaceEnabled;
            }
            set
            {
                fReplaceEnabled    = value;
                this.InputPanel.Visible = value;
            }
        }

        /// <summary>
        /// The control itself only ever sets this flag to true; callers can reset it to false.
        /// </summary>
        public bool HasChanges
        {
            get
            {
                return bModified;
            }
            set
            {
                bModified = value;
            }
        }

        private void TextBox_KeyPress(object sender,KeyPressEventArgs e)
        {
        }

        /// <summary>
        /// The checks run in this order: empty text, an existing row with the same find text, then
        /// the reserved-character test. Each failure shows a message and leaves the table
        /// unchanged.
        /// </summary>
        private void Add_Button_Click(object sender,EventArgs e)
        {
            bModified = true;

            if("" == FindTextBox.Text)
            {
                MessageBox.Show("Enter only invalid characters in SharePoint ( ~ # % & { } * | \\ : < > / ?  ) to be replaced.", this.ParentForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            if(mappingDataTable.Rows.Find(FindTextBox.Text) != null)
            {
                MessageBox.Show("The specified value already exists.", this.ParentForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            // IndexOf with a string argument tests whether the whole find text occurs as a run
            // inside the reserved list. So * or *+ is refused, while a* is accepted.
            if("[]^$.|~#%&?*+(){}\\".IndexOf(FindTextBox.Text) >= 0)
            {
                MessageBox.Show("The characters ~ # % & [ ] \\ ^ $ . | ? * + ( ) { } are reserved characters in regular expression. You have to use '\\' (backslash) as an escape sequence to treat them as normal characters.", this.ParentForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            double SNo = 0;
            if(mappingDataTable.Rows.Count > 0)
            {
                // The new row takes the largest SNo + 1, so with a largest SNo of 6 it gets SNo 7.
                SNo = Convert.ToDouble(mappingDataTable.Compute("MAX(SNo)", "")) + 1;
            }
            else
            {
                SNo = 1;
            }

            DataRow newRow             = mappingDataTable.NewRow();
            newRow["SNo"]              = SNo;
            newRow["FindChars"]      = FindTextBox.Text;
            newRow["ReplaceChars"]    = ReplaceTextBox.Text;
            mappingDataTable.Rows.Add(newRow);
            mappingDataTable.AcceptChanges();

            // Clearing the box fires FindTextBox_TextChanged, which disables Add and empties the
            // Replace box.
            FindTextBox.Text = "";
            UpdateButtonStates();
        }

        /// <summary>
        /// Deletes the row whose FindChars equals the Find box text. With no match nothing is
        /// removed, but the flag is still set. The Find box is then refilled from whichever row the
        /// grid now selects.
        /// </summary>
        private void Remove_Button_Click(object sender,EventArgs e)
        {
            DataRow row = mappingDataTable.Rows.Find(FindTextBox.Text);

            bModified = true;
            if(row != null)
            {
                // Delete followed by AcceptChanges removes the row from the table outright,
                // instead of leaving it marked as deleted.
                row.Delete();
                mappingDataTable.AcceptChanges();
            }
            FindTextBox.Text = "";

            if(mappingGrid.SelectedRows.Count > 0)
            {
                System.Windows.Forms.DataGridViewRow r;
                r = this.mappingGrid.SelectedRows[0];

                if(this.InputPanel.Enabled)
                {
                    FindTextBox.Text = r.Cells["FindCharsDGVColumn"].Value.ToString();
                }
            }
        }

        /// <summary>
        /// Overwrites ReplaceChars on the row that matches the Find box; FindTextBox_TextChanged
        /// makes this button visible only when such a row exists.
        /// </summary>
        private void Replace_Button_Click(object sender,EventArgs e)
        {
            DataRow row = mappingDataTable.Rows.Find(FindTextBox.Text);

            bModified = true;
            if(row != null)
            {
                row["ReplaceChars"] = ReplaceTextBox.Text;
                mappingDataTable.AcceptChanges();
            }
            UpdateButtonStates();
        }

        /// <summary>
        /// Add and Replace sit at almost the same spot, and exactly one of them is visible: Add for
        /// new find text, Replace for text already in the table. For example, with a row # -&gt; _
        /// in the table, typing # hides Add, shows Replace, enables Remove and puts _ in the
        /// Replace box.
        /// </summary>
        private void FindTextBox_TextChanged(object sender,EventArgs e)
        {
            DataRow row = mappingDataTable.Rows.Find(FindTextBox.Text);

            Add_Button.Enabled    = (""!= FindTextBox.Text);
            Add_Button.Visible    = (null==row);

            Replace_Button.Visible  = !(null==row);
            Remove_Button.Enabled   = !(null==row);
            
            if(row != null)
            {
                ReplaceTextBox.Text = row["ReplaceChars"].ToString();
            }
            else
            {
                ReplaceTextBox.Text = "";
            }
        }

        /// <summary>
        /// Copying the selected find text into the box drives FindTextBox_TextChanged, so selecting
        /// a row also loads its replacement and switches to Replace, but only while the input panel
        /// is enabled.
        /// </summary>
        private void MappingDataGridView_SelectionChanged(object sender,EventArgs e)
        {
            if(mappingGrid.SelectedRows.Count > 0)
            {
                System.Windows.Forms.DataGridViewRow r;
                r = this.mappingGrid.SelectedRows[0];

                if(this.InputPanel.Enabled)
                {
                    FindTextBox.Text = r.Cells["FindCharsDGVColumn"].Value.ToString();
                }
            }
            UpdateButtonStates();
        }

        /// <summary>
        /// Gives the current row an SNo one below the first row's, re-sorts, then makes row 0
        /// current, which now holds the moved row. Example: with SNo 1, 2, 3 and the third row
        /// current, that row gets 0 and sorts first, giving 0, 1, 2. Any exception is written to
        /// the error log and swallowed, and the finally block still refreshes the buttons.
        /// </summary>
        private void MoveTopButton_Click(object sender,EventArgs e)
        {
            bModified = true;
            try
            {
                System.Windows.Forms.DataGridViewRow current;
                System.Windows.Forms.DataGridViewRow previous;
                current             = mappingGrid.CurrentRow;
                previous            = mappingGrid.Rows[0];
                int iSelIndex       = previous.Index;
                const double dec    = 1;
                current.Cells["SNo"].Value = double.Parse(previous.Cells["SNo"].Value.ToString()) - dec; // Decrement
                mappingGrid.Sort(mappingGrid.Columns["SNo"],ListSortDirection.Ascending);	
                previous = mappingGrid.Rows[iSelIndex];

                mappingGrid.CurrentCell = previous.Cells["FindCharsDGVColumn"];
                if(this.InputPanel.Enabled)
                {
                    FindTextBox.Text = previous.Cells["FindCharsDGVColumn"].Value.ToString();
                }
            }
            catch(Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CharacterMappingControl","MoveTopButton",ex.Message);
            }
            finally
            {
                UpdateButtonStates();
            }
        }

        /// <summary>
        /// Swaps SNo with the row directly above, then makes the row at that upper index current.
        /// Example: with SNo 1, 2, 3 and the second row current, it takes 1 and the first row takes
        /// 2. On row 0 the index -1 throws into the catch, but UpdateButtonStates keeps Up disabled
        /// there.
        /// </summary>
        private void MoveUpButton_Click(object sender,EventArgs e)
        {
            bModified = true;
            try
            {
                System.Windows.Forms.DataGridViewRow current;
                System.Windows.Forms.DataGridViewRow previous;
                current             = mappingGrid.CurrentRow;
                previous            = mappingGrid.Rows[current.Index-1];
                int iSelIndex       = previous.Index;
                double temp         = double.Parse(current.Cells["SNo"].Value.ToString());
                current.Cells["SNo"].Value  = previous.Cells["SNo"].Value;
                previous.Cells["SNo"].Value = temp;
                previous            = mappingGrid.Rows[iSelIndex];
                mappingGrid.CurrentCell = previous.Cells["FindCharsDGVColumn"];
                if(this.InputPanel.Enabled)
                {
                    FindTextBox.Text        = previous.Cells["FindCharsDGVColumn"].Value.ToString();
                }
            }
            catch(Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CharacterMappingControl","MoveUpButton",ex.Message);
            }
            finally
            {
                UpdateButtonStates();
            }
        }

        /// <summary>
        /// Swaps SNo with the row directly below, then makes the row at that lower index current.
        /// On the last row, Rows[Count] throws and is logged, but UpdateButtonStates keeps Down
        /// disabled there.
        /// </summary>
        private void MoveDownButton_Click(object sender,EventArgs e)
        {
            bModified = true;
            try
            {
                System.Windows.Forms.DataGridViewRow current;
                System.Windows.Forms.DataGridViewRow next;
                current             = mappingGrid.CurrentRow;
                next                = mappingGrid.Rows[current.Index+1];
                int iSelIndex       = next.Index;
                double temp = double.Parse(current.Cells["SNo"].Value.ToString());
                current.Cells["SNo"].Value   = next.Cells["SNo"].Value;
                next.Cells["SNo"].Value      = temp;
                next                = mappingGrid.Rows[iSelIndex];
                mappingGrid.CurrentCell = next.Cells["FindCharsDGVColumn"];
                if(this.InputPanel.Enabled)
                {
                    FindTextBox.Text = next.Cells["FindCharsDGVColumn"].Value.ToString();
                }
            }
            catch(Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CharacterMappingControl","MoveDownButton",ex.Message);
            }
            finally
            {
                UpdateButtonStates();
            }
        }

        /// <summary>
        /// Gives the current row an SNo one above the last row's, re-sorts and makes the last index
        /// current. Example: with SNo 1, 2, 3 and the first row current, that row gets 4, so the
        /// order becomes 2, 3, 4.
        /// </summary>
        private void MoveLastButton_Click(object sender,EventArgs e)
        {
            bModified = true;
            try
            {
                System.Windows.Forms.DataGridViewRow current;
                System.Windows.Forms.DataGridViewRow last;
                current             = mappingGrid.CurrentRow;
                last                = mappingGrid.Rows[mappingGrid.Rows.Count-1];
                int iSelIndex       = last.Index;
                const double inc = 1;
                current.Cells["SNo"].Value = double.Parse(last.Cells["SNo"].Value.ToString()) + inc; // Increment
                mappingGrid.Sort(mappingGrid.Columns["SNo"],ListSortDirection.Ascending);	
                last                = mappingGrid.Rows[iSelIndex];
                mappingGrid.CurrentCell = last.Cells["FindCharsDGVColumn"];
                if(this.InputPanel.Enabled)
                {
                    FindTextBox.Text = last.Cells["FindCharsDGVColumn"].Value.ToString();
                }
            }
            catch(Exception ex)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog("CharacterMappingControl","MoveLastButton",ex.Message);
            }
            finally
            {
                UpdateButtonStates();
            }
        }

        /// <summary>
        /// The panel state decides whether the move buttons can be clicked at all. When the input
        /// panel is disabled, the checks below may still enable single buttons, but the disabled
        /// NavigationPanel keeps them unusable.
        /// </summary>
        public void UpdateButtonStates()
        {
            if(InputPanel.Enabled)
            {
                NavigationPanel.Enabled = true;
            }
            else
            {
                moveTopButton.Enabled   = false;
                moveUpButton.Enabled    = false;
                moveDownButton.Enabled  = false;
                MoveLastButton.Enabled  = false;
                NavigationPanel.Enabled = false;
            }

            // With zero or one row there is nothing to reorder, so all four buttons are disabled
            // and the position checks are skipped.
            if(mappingGrid.RowCount < 2)
            {
                moveTopButton.Enabled   = false;
                moveUpButton.Enabled    = false;
                moveDownButton.Enabled  = false;
                MoveLastButton.Enabled  = false;
                return;
            }
            System.Windows.Forms.DataGridViewRow selRow = mappingGrid.CurrentRow;
            // Example with 4 rows: current index 0 allows only Down and Last, index 3 only Top and
            // Up, and index 1 or 2 all four buttons.
            if( 0 == selRow.Index ) 
            {           
                moveTopButton.Enabled   = false;
                moveUpButton.Enabled    = false;
                moveDownButton.Enabled  = true;
                MoveLastButton.Enabled  = true;
            }	
            else if( selRow.Index == (mappingGrid.Rows.Count-1) ) 
            {
                moveTopButton.Enabled   = true;
                moveUpButton.Enabled    = true;
                moveDownButton.Enabled  = false;
                MoveLastButton.Enabled  = false;
            }	
            else 
            {
                moveTopButton.Enabled   = true;
                moveUpButton.Enabled    = true;
                moveDownButton.Enabled  = true;
                MoveLastButton.Enabled  = true;
            }
        }

        /// <summary>
        /// Public counterpart of MappingDataGridView_SelectionChanged, for callers that change the
        /// rows or the selection in code.
        /// </summary>
        public void SyncInputFromSelection()
        {
            if(mappingGrid.SelectedRows.Count > 0)
            {
                System.Windows.Forms.DataGridViewRow r;
                r = this.mappingGrid.SelectedRows[0];

                if(this.InputPanel.Enabled)
                {
                    FindTextBox.Text = r.Cells["FindCharsDGVColumn"].Value.ToString();
                }
            }
            UpdateButtonStates();
        }

        /// <summary>
        /// Marking the key handled drops the typed character, so the listed characters never reach
        /// the Replace box by typing.
        /// </summary>
        private void ReplaceTextBox_KeyPress(object sender,KeyPressEventArgs e)
        {
            if("~#%&*:<>?/\\{|}\"".IndexOf(e.KeyChar)>=0)
            {
                MessageBox.Show("Enter only valid characters in SharePoint in the Replace characters.\n\n Note: The characters ~ # \" % & { } * | : < > / \\ ? are invalid.", this.ParentForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
                e.Handled = true;
            }
        }

        /// <summary>
        /// components owns the ImageList created with it, so disposing it releases the button
        /// images.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if( components != null )
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        /// <summary>
        /// The grid's bound columns named SNo and FindCharsDGVColumn are the ones the handlers look
        /// up. The grid is read-only with single full-row selection, so all edits go through the
        /// input panel.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CharacterMappingControl));
            this.mappingGrid = new System.Windows.Forms.DataGridView();
            this.sNoColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.findCharsColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.replaceCharsColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.InputPanel = new System.Windows.Forms.Panel();
            this.Replace_Button = new System.Windows.Forms.Button();
            this.Remove_Button = new System.Windows.Forms.Button();
            this.Add_Button = new System.Windows.Forms.Button();
            this.FindLabel = new System.Windows.Forms.Label();
            this.ReplaceLabel = new System.Windows.Forms.Label();
            this.FindTextBox = new System.Windows.Forms.TextBox();
            this.ReplaceTextBox = new System.Windows.Forms.TextBox();
            this.NavigationPanel = new System.Windows.Forms.Panel();
            this.MoveLastButton = new System.Windows.Forms.Button();
            this.buttonImages = new System.Windows.Forms.ImageList(this.components);
            this.moveDownButton = new System.Windows.Forms.Button();
            this.moveUpButton = new System.Windows.Forms.Button();
            this.moveTopButton = new System.Windows.Forms.Button();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.mappingGrid)).BeginInit();
            this.InputPanel.SuspendLayout();
            this.NavigationPanel.SuspendLayout();
            this.SuspendLayout();
            this.mappingGrid.AllowUserToAddRows = false;
            this.mappingGrid.AllowUserToDeleteRows = false;
            this.mappingGrid.AllowUserToResizeColumns = false;
            this.mappingGrid.AllowUserToResizeRows = false;
            this.mappingGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.mappingGrid.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.sNoColumn,
            this.findCharsColumn,
            this.replaceCharsColumn});
            this.mappingGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.mappingGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.mappingGrid.Location = new System.Drawing.Point(0, 48);
            this.mappingGrid.MultiSelect = false;
            this.mappingGrid.Name = "MappingDataGridView";
            this.mappingGrid.ReadOnly = true;
            this.mappingGrid.RowHeadersVisible = false;
            this.mappingGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.mappingGrid.Size = new System.Drawing.Size(337, 210);
            this.mappingGrid.TabIndex = 1;
            this.mappingGrid.SelectionChanged += new System.EventHandler(this.MappingDataGridView_SelectionChanged);
            this.sNoColumn.DataPropertyName = "SNo";
            this.sNoColumn.HeaderText = "SNo";
            this.sNoColumn.Name = "SNo";
            this.sNoColumn.ReadOnly = true;
            this.sNoColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic;
            this.sNoColumn.Visible = false;
            this.findCharsColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.findCharsColumn.DataPropertyName = "FindChars";
            this.findCharsColumn.HeaderText = "Find";
            this.findCharsColumn.Name = "FindCharsDGVColumn";
            this.findCharsColumn.ReadOnly = true;
            this.findCharsColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.replaceCharsColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.replaceCharsColumn.DataPropertyName = "ReplaceChars";
            this.replaceCharsColumn.HeaderText = "Replace";
            this.replaceCharsColumn.Name = "ReplaceCharsDGVColumn";
            this.replaceCharsColumn.ReadOnly = true;
            this.replaceCharsColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.InputPanel.Controls.Add(this.Replace_Button);
            this.InputPanel.Controls.Add(this.Remove_Button);
            this.InputPanel.Controls.Add(this.Add_Button);
            this.InputPanel.Controls.Add(this.FindLabel);
            this.InputPanel.Controls.Add(this.ReplaceLabel);
            this.InputPanel.Controls.Add(this.FindTextBox);
            this.InputPanel.Controls.Add(this.ReplaceTextBox);
            this.InputPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.InputPanel.Location = new System.Drawing.Point(0, 0);
            this.InputPanel.Name = "InputPanel";
            this.InputPanel.Size = new System.Drawing.Size(376, 48);
            this.InputPanel.TabIndex = 0;
            this.Replace_Button.Location = new System.Drawing.Point(208, 14);
            this.Replace_Button.Name = "Replace_Button";
            this.Replace_Button.Size = new System.Drawing.Size(62, 23);
            this.Replace_Button.TabIndex = 5;
            this.Replace_Button.Text = "&Replace";
            this.Replace_Button.UseVisualStyleBackColor = true;
            this.Replace_Button.Visible = false;
            this.Replace_Button.Click += new System.EventHandler(this.Replace_Button_Click);
            this.Remove_Button.Enabled = false;
            this.Remove_Button.Location = new System.Drawing.Point(278, 14);
            this.Remove_Button.Name = "Remove_Button";
            this.Remove_Button.Size = new System.Drawing.Size(62, 23);
            this.Remove_Button.TabIndex = 14;
            this.Remove_Button.Text = "R&emove";
            this.Remove_Button.UseVisualStyleBackColor = true;
            this.Remove_Button.Click += new System.EventHandler(this.Remove_Button_Click);
            this.Add_Button.Enabled = false;
            this.Add_Button.Location = new System.Drawing.Point(210, 14);
            this.Add_Button.Name = "Add_Button";
            this.Add_Button.Size = new System.Drawing.Size(62, 23);
            this.Add_Button.TabIndex = 13;
            this.Add_Button.Text = "Add";
            this.Add_Button.UseVisualStyleBackColor = true;
            this.Add_Button.Click += new System.EventHandler(this.Add_Button_Click);
            this.FindLabel.AutoSize = true;
            this.FindLabel.Location = new System.Drawing.Point(3, 0);
            this.FindLabel.Name = "FindLabel";
            this.FindLabel.Size = new System.Drawing.Size(27, 13);
            this.FindLabel.TabIndex = 9;
            this.FindLabel.Text = "Find";
            this.ReplaceLabel.AutoSize = true;
            this.ReplaceLabel.Location = new System.Drawing.Point(111, 0);
            this.ReplaceLabel.Name = "ReplaceLabel";
            this.ReplaceLabel.Size = new System.Drawing.Size(47, 13);
            this.ReplaceLabel.TabIndex = 10;
            this.ReplaceLabel.Text = "Replace";
            this.FindTextBox.Location = new System.Drawing.Point(6, 16);
            this.FindTextBox.Name = "FindTextBox";
            this.FindTextBox.Size = new System.Drawing.Size(88, 20);
            this.FindTextBox.TabIndex = 11;
            this.FindTextBox.TextChanged += new System.EventHandler(this.FindTextBox_TextChanged);
            this.FindTextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.TextBox_KeyPress);
            this.ReplaceTextBox.Location = new System.Drawing.Point(114, 16);
            this.ReplaceTextBox.Name = "ReplaceTextBox";
            this.ReplaceTextBox.Size = new System.Drawing.Size(88, 20);
            this.ReplaceTextBox.TabIndex = 12;
            this.ReplaceTextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ReplaceTextBox_KeyPress);
            this.NavigationPanel.Controls.Add(this.MoveLastButton);
            this.NavigationPanel.Controls.Add(this.moveDownButton);
            this.NavigationPanel.Controls.Add(this.moveUpButton);
            this.NavigationPanel.Controls.Add(this.moveTopButton);
            this.NavigationPanel.Dock = System.Windows.Forms.DockStyle.Right;
            this.NavigationPanel.Location = new System.Drawing.Point(337, 48);
            this.NavigationPanel.Name = "NavigationPanel";
            this.NavigationPanel.Size = new System.Drawing.Size(39, 210);
            this.NavigationPanel.TabIndex = 2;
            this.MoveLastButton.Enabled = false;
            this.MoveLastButton.ImageIndex = 7;
            this.MoveLastButton.ImageList = this.buttonImages;
            this.MoveLastButton.Location = new System.Drawing.Point(9, 95);
            this.MoveLastButton.Name = "MoveLastButton";
            this.MoveLastButton.Size = new System.Drawing.Size(21, 24);
            this.MoveLastButton.TabIndex = 12;
            this.MoveLastButton.UseVisualStyleBackColor = true;
            this.MoveLastButton.Click += new System.EventHandler(this.MoveLastButton_Click);
            this.buttonImages.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgButtons.ImageStream")));
            this.buttonImages.TransparentColor = System.Drawing.Color.White;
            this.buttonImages.Images.SetKeyName(0, "");
            this.buttonImages.Images.SetKeyName(1, "");
            this.buttonImages.Images.SetKeyName(2, "");
            this.buttonImages.Images.SetKeyName(3, "");
            this.buttonImages.Images.SetKeyName(4, "ArrowDown.bmp");
            this.buttonImages.Images.SetKeyName(5, "ArrowUp.bmp");
            this.buttonImages.Images.SetKeyName(6, "");
            this.buttonImages.Images.SetKeyName(7, "");
            this.moveDownButton.Enabled = false;
            this.moveDownButton.ImageIndex = 4;
            this.moveDownButton.ImageList = this.buttonImages;
            this.moveDownButton.Location = new System.Drawing.Point(9, 65);
            this.moveDownButton.Name = "MoveDownButton";
            this.moveDownButton.Size = new System.Drawing.Size(21, 24);
            this.moveDownButton.TabIndex = 11;
            this.moveDownButton.UseVisualStyleBackColor = true;
            this.moveDownButton.Click += new System.EventHandler(this.MoveDownButton_Click);
            this.moveUpButton.Enabled = false;
            this.moveUpButton.ImageIndex = 5;
            this.moveUpButton.ImageList = this.buttonImages;
            this.moveUpButton.Location = new System.Drawing.Point(9, 35);
            this.moveUpButton.Name = "MoveUpButton";
            this.moveUpButton.Size = new System.Drawing.Size(21, 24);
            this.moveUpButton.TabIndex = 10;
            this.moveUpButton.UseVisualStyleBackColor = true;
            this.moveUpButton.Click += new System.EventHandler(this.MoveUpButton_Click);
            this.moveTopButton.Enabled = false;
            this.moveTopButton.ImageIndex = 6;
            this.moveTopButton.ImageList = this.buttonImages;
            this.moveTopButton.Location = new System.Drawing.Point(9, 5);
            this.moveTopButton.Name = "MoveTopButton";
            this.moveTopButton.Size = new System.Drawing.Size(21, 24);
            this.moveTopButton.TabIndex = 9;
            this.moveTopButton.UseVisualStyleBackColor = true;
            this.moveTopButton.Click += new System.EventHandler(this.MoveTopButton_Click);
            this.dataGridViewTextBoxColumn1.DataPropertyName = "SNo";
            this.dataGridViewTextBoxColumn1.HeaderText = "SNo";
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            this.dataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic;
            this.dataGridViewTextBoxColumn1.Visible = false;
            this.dataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dataGridViewTextBoxColumn2.DataPropertyName = "FindChars";
            this.dataGridViewTextBoxColumn2.HeaderText = "Find";
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            this.dataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.dataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dataGridViewTextBoxColumn3.DataPropertyName = "ReplaceChars";
            this.dataGridViewTextBoxColumn3.HeaderText = "Replace";
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this.dataGridViewTextBoxColumn3.ReadOnly = true;
            this.dataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.mappingGrid);
            this.Controls.Add(this.NavigationPanel);
            this.Controls.Add(this.InputPanel);
            this.Name = "CharacterMappingControl";
            this.Size = new System.Drawing.Size(376, 258);
            ((System.ComponentModel.ISupportInitialize)(this.mappingGrid)).EndInit();
            this.InputPanel.ResumeLayout(false);
            this.InputPanel.PerformLayout();
            this.NavigationPanel.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
