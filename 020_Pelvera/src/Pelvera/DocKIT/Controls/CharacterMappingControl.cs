using System;
using System.Data;
using System.Windows.Forms;
using System.ComponentModel;

using Pelvera.Windows.Application.Logging;

namespace Pelvera.DocKIT.Controls
{
	/// <summary>
	/// Editable list of find and replace pairs. FindChars is the primary key, and only the hidden
	/// SNo column carries the order.
	/// </summary>
	public class CharacterMappingControl : System.Windows.Forms.UserControl
	{
		#region Constructor and Private Fields
		private string FindValue="";

		// defines a variable to store the character set mapping table.
		System.Data.DataTable m_MappingTable;

		public CharacterMappingControl()
		{
			InitializeComponent();

			// Create a new DataTable and define column.
			m_MappingTable = new System.Data.DataTable();

			// Define the SNo column.
			m_MappingTable.Columns.Add(new DataColumn("SNo", typeof(double), "", MappingType.Hidden));

			// Define the FindChars column.
			m_MappingTable.Columns.Add(new DataColumn("FindChars", typeof(string), "", MappingType.Attribute));

			// Define the ReplaceChars column.
			m_MappingTable.Columns.Add(new DataColumn("ReplaceChars", typeof(string), "", MappingType.Attribute));

			// Set the SNo column as the AutoIncrement type
			// column. This increments the value of the column
			// automatically.
			m_MappingTable.Columns["SNo"].AutoIncrement = true;

			// Set the FindChars column as the primary key for the data table.
			m_MappingTable.PrimaryKey = new DataColumn[] { m_MappingTable.Columns["FindChars"]};

			// Bind the DataGridView to the charactersetmapping DataTable.
            MappingDataGridView.AutoGenerateColumns = false;
            // AutoGenerateColumns is off, so only the designer columns show, matched to table
            // columns by DataPropertyName.
            MappingDataGridView.DataSource = m_MappingTable;

			// Initially enable the grid.
			MappingDataGridView.Enabled = true;

			// Initially disable the navigation buttons, since the number of row
			// should be more than two to move.
			this.NavigationPanel.Enabled = false;

            // Columns[0] is the hidden SNo column. Its Programmatic sort mode allows this call,
            // which keeps the rows shown in SNo order.
            MappingDataGridView.Sort(MappingDataGridView.Columns[0], System.ComponentModel.ListSortDirection.Ascending);
		}

		#endregion Constructor and Private Fields

		#region CharacterSetMappingCollection Property
		/// <summary>
		/// Kept out of the designer's property grid.
		/// </summary>
		[Browsable(false)]
		public DataRow[] Rows
		{
			get
			{
                // Rows come back ordered by SNo, not by insertion order, so callers read the order
                // set with the move buttons. They are the table's own rows.
                return m_MappingTable.Select("", "SNo");
			}
			// Renumbers SNo as 1, 2, 3 in the order given and ignores any incoming SNo. Each
			// source row needs FindChars and ReplaceChars columns. A repeated FindChars breaks the
			// primary key, so Rows.Add throws. A null array throws at the loop.
			set
			{
				// Clear first so that assigning replaces the list instead of appending to it.
				m_MappingTable.Clear();
				// SNo is a double column. Moving a row to the top subtracts 1 from the first SNo,
				// so values can fall to zero or below.
				double dataindex = 0;
				foreach(DataRow dr in value)
				{
					dataindex++;
					DataRow newrow = m_MappingTable.NewRow();
					newrow["SNo"] = dataindex;
					newrow["FindChars"] = dr["FindChars"].ToString();
					newrow["ReplaceChars"] = dr["ReplaceChars"].ToString();
					m_MappingTable.Rows.Add(newrow);
				}
				m_MappingTable.AcceptChanges();
			}
		}

		/// <summary>
		/// Ignored while the input panel is disabled. Setting it runs the same lookup as typing.
		/// </summary>
		public string FindTextValue
		{
			set
			{
				if(this.InputPanel.Enabled)
					FindTextBox.Text=value;
			}
		}

        public System.Windows.Forms.DataGridView MappingGridView
		{
			get
			{
				return MappingDataGridView;
			}
		}
		#endregion CharacterSetMappingCollection Property

		#region Clear Method

		/// <summary>
		/// Leaves IsDirty and the buttons as they are.
		/// </summary>
		public void Clear()
		{
			m_MappingTable.Clear();
			m_MappingTable.AcceptChanges();
		}

		#endregion Clear Method

		#region Public Properties With Browseable False
		private bool m_Enabled;
		/// <summary>
		/// Hides Control.Enabled. Only the input panel is switched, so the grid stays browsable.
		/// </summary>
		public bool Enabled
		{
			get
			{
				return m_Enabled;
			}
			set
			{
				m_Enabled=value;
				InputPanel.Enabled=value;
			}
		}

		private bool m_Editable;
		/// <summary>
		/// Shows or hides the input panel. The handlers test InputPanel.Enabled, not its
		/// visibility.
		/// </summary>
		public bool Editable
		{
			get
			{
				return m_Editable;
			}
			set
			{
				m_Editable=value;
				InputPanel.Visible=value;
			}
		}

		private bool m_isDirty;
		/// <summary>
		/// Every edit and move handler sets this, even when nothing changed. Nothing here resets
		/// it, so callers must.
		/// </summary>
		public bool IsDirty
		{
			get
			{
				return m_isDirty;
			}
			set
			{
				m_isDirty=value;
			}
		}
		#endregion Public Properties
		
		#region Control Events

		#region Validations
		private void FindTextBox_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
		}

		private void ReplaceTextBox_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
		{
			// Setting Handled to true drops the keystroke, so these characters never reach the box
			// by typing. Keep this list and the message in step.
			if("~#%&*:<>?/\\{|}".IndexOf(e.KeyChar)>=0)
			{
				// ParentForm.Text needs the control to be hosted on a form.
				MessageBox.Show(
                    "Enter only valid characters in SharePoint in the Replace characters.\n\nNote: The characters ~ # % & { } * | \\ : < > / ? are invalid.",
                    this.ParentForm.Text, 
                    MessageBoxButtons.OK, 
                    MessageBoxIcon.Asterisk);
				e.Handled=true;
			}
		}
		#endregion Validations

		private void Add_Button_Click(object sender, System.EventArgs e)
		{
			// The control is marked dirty before validation, so a refused add still counts as a
			// change.
			m_isDirty=true;
			if("" == FindTextBox.Text)
			{
				MessageBox.Show("Enter only invalid characters in SharePoint ( ~ # % & { } * | \\ : < > / ?  ) to be replaced.", this.ParentForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				return;
			}
			// FindChars is the primary key, so this check keeps Rows.Add from throwing. The table
			// is not case-sensitive by default, so "a" and "A" count as the same key.
			if(m_MappingTable.Rows.Find(FindTextBox.Text) != null)
			{
                MessageBox.Show("The specified value already exists.", this.ParentForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
				return;
			}

			double dataindex = 0;
			if (m_MappingTable.Rows.Count > 0)
			{
				// The new row goes after the highest SNo. Three rows numbered 1, 2,
				// 3 give the new row 4.
				dataindex = Convert.ToDouble(m_MappingTable.Compute("Max(SNo)", "")) + 1;
			}
			else
			{
				dataindex = 1;
			}
			// Create a new Row in the DataTable.
			DataRow newrow = m_MappingTable.NewRow();

			newrow["SNo"] = dataindex;
			newrow["FindChars"] = FindTextBox.Text;
			newrow["ReplaceChars"] = ReplaceTextBox.Text;

			m_MappingTable.Rows.Add(newrow);
			m_MappingTable.AcceptChanges();

			// Clearing the text fires FindTextBox_TextChanged, which clears ReplaceTextBox and
			// resets the Add, Replace and Remove buttons.
			FindTextBox.Text="";

			EnableNavigationButtons();
		}

		private void Remove_Button_Click(object sender, System.EventArgs e)
		{
			// Get Found Row from table.
			DataRow dr = m_MappingTable.Rows.Find(FindTextBox.Text);
			m_isDirty=true;
			// Check to see if the specified value found.
			if(dr != null)
			{
				dr.Delete();
				// AcceptChanges drops the deleted row from Rows, so the Rows.Count used for
				// numbering in Add_Button_Click counts only live rows.
				m_MappingTable.AcceptChanges();
			}
			FindTextBox.Text="";
			if(MappingDataGridView.SelectedRows.Count > 0)
			{
				DataGridViewRow currentRow = MappingDataGridView.SelectedRows[0];
				if (this.InputPanel.Enabled)
				{
					FindTextBox.Text = currentRow.Cells["FindCharsDGVColumn"].Value.ToString();
				}
			}
		}

		private void Replace_Button_Click(object sender, System.EventArgs e)
		{
			// Get Found Row from table.
			DataRow dr = m_MappingTable.Rows.Find(FindTextBox.Text);
			m_isDirty=true;
			// Check to see if the specified value found.
			if(dr != null)
			{
				dr["ReplaceChars"] = ReplaceTextBox.Text;
				m_MappingTable.AcceptChanges();
			}

			EnableNavigationButtons();
		}

		private void FindTextBox_TextChanged(object sender, System.EventArgs e)
		{
			// Get Found Row from table.
			DataRow dr = m_MappingTable.Rows.Find(FindTextBox.Text);
			// Add and Replace sit at nearly the same spot, and exactly one of them is visible.
			// Replace shows only when the typed text is already a key.
			Add_Button.Enabled = (FindTextBox.Text != "");
			Add_Button.Visible = (dr == null);
			Replace_Button.Visible = (dr != null);
			Remove_Button.Enabled = (dr != null);
			// Check to see if the specified value found.
			if(dr != null)
			{
				// Returning here keeps the stored replacement in the box.
				ReplaceTextBox.Text= dr["ReplaceChars"].ToString();
				return;
			}
			ReplaceTextBox.Text="";
		}
		#region Navigation Buttons

		private void MappingDataGridView_SelectionChanged(object sender, System.EventArgs e)
		{
			if(MappingDataGridView.SelectedRows.Count > 0)
			{
				DataGridViewRow currentRow = MappingDataGridView.SelectedRows[0];
				if (this.InputPanel.Enabled)
				{
					// Setting the text fires FindTextBox_TextChanged, which loads the matching
					// replacement.
					FindTextBox.Text = currentRow.Cells["FindCharsDGVColumn"].Value.ToString();
				}
			}
			EnableNavigationButtons();
		}

		/// <summary>
		/// Gives the current row the first row's SNo minus 1 and re-sorts. With SNo 1, 2, 3 and the
		/// third row current, that row gets 0 and the order becomes 0, 1, 2. Afterwards grid index
		/// 0 holds the moved row, which becomes current.
		/// </summary>
		private void MoveTopButton_Click(object sender, System.EventArgs e)
		{
			m_isDirty=true;
			try
			{
				// Finding selected row in data grid view. 
				DataGridViewRow currentRow = MappingDataGridView.CurrentRow;
				// Finding first row in the data grid view. 
				DataGridViewRow presentRow = MappingDataGridView.Rows[0];
				// Storing datagridview's row index.
				// Used to display first row content in the text propeties.
				int defultRow = presentRow.Index;
				// Giving the current row an SNo one below the first row's SNo.
				currentRow.Cells["SNo"].Value = double.Parse(presentRow.Cells["SNo"].Value.ToString())-1;
				// Sort the selected row to top position.
				MappingDataGridView.Sort(MappingDataGridView.Columns["SNo"], System.ComponentModel.ListSortDirection.Ascending);
				// Finding the display row using data grid view's row index.
				presentRow = MappingDataGridView.Rows[defultRow];
				// Setting the first row as a current row in the datagridview.
				MappingDataGridView.CurrentCell = presentRow.Cells["FindCharsDGVColumn"];
				// Display the selected row column value  which is in the first row.	
				if (this.InputPanel.Enabled)
				{
					FindTextBox.Text = presentRow.Cells["FindCharsDGVColumn"].Value.ToString();
				}
			}
			catch(System.Exception e1)
			{
				// Failures such as having no current row are logged, not shown. The finally block
				// still refreshes the buttons.
				ErrorLog.ActiveErrorLogWriter.WriteToLog("CharacterMappingControl", "MoveTopButton", e1.Message);
			}
			finally
			{
				// Change the Navigation Buttons according to the current row position.
				EnableNavigationButtons();
			}
		}

		/// <summary>
		/// Swaps SNo with the row directly above. On the top row the index is -1, and the throw is
		/// caught and logged.
		/// </summary>
		private void MoveUpButton_Click(object sender, System.EventArgs e)
		{
			m_isDirty=true;
			try
			{
				// Finding selected row in datagridview. 
				DataGridViewRow currentRow = MappingDataGridView.CurrentRow;
				// Finding one row above the selected row in the datagridview.
				DataGridViewRow presentRow = MappingDataGridView.Rows[currentRow.Index - 1];
				// Storing above row datagridview's row index.
				// Used to display above row content in the text propeties.
				int defultRow = presentRow.Index;
				// Storing the SNo of the selected row.
				double value = double.Parse(currentRow.Cells["SNo"].Value.ToString());
				// Swapping the SNo of the selected row and the above row.
				currentRow.Cells["SNo"].Value = presentRow.Cells["SNo"].Value;
				presentRow.Cells["SNo"].Value = value;
				// Finding the display row using data grid view's row index.
				presentRow = MappingDataGridView.Rows[defultRow];
				// Setting the above row as a current row in the datagridview.
				MappingDataGridView.CurrentCell = presentRow.Cells["FindCharsDGVColumn"];
				// Display the selected row column value  which is in the above row.	
				if (this.InputPanel.Enabled)
				{
					FindTextBox.Text = presentRow.Cells["FindCharsDGVColumn"].Value.ToString();
				}
			}
			catch(System.Exception e1)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog("CharacterMappingControl", "MoveUpButton", e1.Message);
			}
			finally
			{
				EnableNavigationButtons();
			}
		
		}

		/// <summary>
		/// Swaps SNo with the row directly below. On the last row the lookup throws and is logged.
		/// </summary>
		private void MoveDownButton_Click(object sender, System.EventArgs e)
		{
			m_isDirty=true;
			try
			{
				// Finding selected row in datagridview. 
				DataGridViewRow currentRow = MappingDataGridView.CurrentRow;
				// Finding the below row for the select row in the datagridview.
				DataGridViewRow presentRow = MappingDataGridView.Rows[currentRow.Index + 1];
				// Storing below row datagridview's row index.
				// Used to display below row content in the text propeties.
				int defultRow = presentRow.Index;
				double value = double.Parse(currentRow.Cells["SNo"].Value.ToString());
				currentRow.Cells["SNo"].Value = presentRow.Cells["SNo"].Value;
				presentRow.Cells["SNo"].Value = value;
				// Finding the display row using data grid view's row index.
				presentRow = MappingDataGridView.Rows[defultRow];
				// Setting the below row as a current row in the datagridview.
				MappingDataGridView.CurrentCell = presentRow.Cells["FindCharsDGVColumn"];
				// Display the selected row column value  which is in the below row.	
				if (this.InputPanel.Enabled)
				{
					FindTextBox.Text = presentRow.Cells["FindCharsDGVColumn"].Value.ToString();
				}
			}
			catch(System.Exception e1)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog("CharacterMappingControl", "MoveDownButton", e1.Message);
			}
			finally
			{
				// change the Navigation Buttons according to the current row position.
				EnableNavigationButtons();
			}
		
		}

		/// <summary>
		/// Gives the current row the last row's SNo plus 1 and re-sorts. With SNo 1, 2, 3 and the
		/// first row current, that row gets 4, giving 2, 3, 4.
		/// </summary>
		private void MoveLastButton_Click(object sender, System.EventArgs e)
		{
			m_isDirty=true;
			try
			{
				// Finding selected row in data grid view. 
				DataGridViewRow currentRow = MappingDataGridView.CurrentRow;
				// Finding last row in the data grid view. 
				DataGridViewRow presentRow = MappingDataGridView.Rows[MappingDataGridView.Rows.Count - 1];
				// Storing datagridview's row index.
				// Used to display last row content in the text propeties.
				int defultRow = presentRow.Index;
				// Giving the current row an SNo one above the last row's SNo.
				currentRow.Cells["SNo"].Value = double.Parse(presentRow.Cells["SNo"].Value.ToString())+1;
				// Sort the selected row to Last position.
				MappingDataGridView.Sort(MappingDataGridView.Columns["SNo"], System.ComponentModel.ListSortDirection.Ascending);
				presentRow = MappingDataGridView.Rows[defultRow];
				// Setting the presentRow row as a current row in the datagridview.
				MappingDataGridView.CurrentCell = presentRow.Cells["FindCharsDGVColumn"];
				// Display the selected row column value  which is in the last row.	
				if (this.InputPanel.Enabled)
				{
					FindTextBox.Text = presentRow.Cells["FindCharsDGVColumn"].Value.ToString();
				}
			}
			catch(System.Exception e1)
			{
				ErrorLog.ActiveErrorLogWriter.WriteToLog("CharacterMappingControl", "MoveLastButton", e1.Message);
			}
			finally
			{
				EnableNavigationButtons();
			}
		}

		/// <summary>
		/// The navigation panel follows InputPanel.Enabled. Fewer than two rows disables every
		/// move. The top row cannot move up or to the top, and the last row cannot move down or to
		/// the end.
		/// </summary>
		public void EnableNavigationButtons()
		{
			// Enable the navigation panel only if the input panel is enabled.
			if(this.InputPanel.Enabled)
				NavigationPanel.Enabled = true;
			else
			{
				MoveTopButton.Enabled = false;
				MoveUpButton.Enabled = false;
				MoveDownButton.Enabled = false;
				MoveLastButton.Enabled = false;
				NavigationPanel.Enabled = false;
			}

			// If the grid does not has atleast two rows,
			// disable all the buttons.
			if(MappingDataGridView.RowCount < 2)
			{
				MoveTopButton.Enabled = false;
				MoveUpButton.Enabled = false;
				MoveDownButton.Enabled = false;
				MoveLastButton.Enabled = false;
				return;
			}

			// Finding current row.
			DataGridViewRow currentRow = MappingDataGridView.CurrentRow;

			// If the current row is at topmost position,
			// disable the move top and move up and 
			// enable the move down and move to bottom.
			if(currentRow.Index == 0)
			{
				MoveTopButton.Enabled = false;
				MoveUpButton.Enabled = false;
				MoveDownButton.Enabled = true;
				MoveLastButton.Enabled = true;
				return;
			}

			// If the current row is at last position,
			// disable the move down and move to bottom,
			// enable the move top and move up.
			if(currentRow.Index == MappingDataGridView.Rows.Count-1)
			{
				MoveTopButton.Enabled = true;
				MoveUpButton.Enabled = true;
				MoveDownButton.Enabled = false;
				MoveLastButton.Enabled = false;
				return;
			}

			// If the current row is at middle,
			// enable all the button.
			MoveTopButton.Enabled = true;
			MoveUpButton.Enabled = true;
			MoveDownButton.Enabled = true;
			MoveLastButton.Enabled = true;
		}

		/// <summary>
		/// Fills the find box from the selected row and refreshes the move buttons.
		/// </summary>
		public void LoadItemsOnEdit()
		{
			if(MappingDataGridView.SelectedRows.Count > 0)
			{
				DataGridViewRow currentRow = MappingDataGridView.SelectedRows[0];
				if (this.InputPanel.Enabled)
				{
					FindTextBox.Text = currentRow.Cells["FindCharsDGVColumn"].Value.ToString();
				}
			}
			EnableNavigationButtons();
		}
		#endregion Navigation Buttons

		#endregion Control Events



		#region Windows Code

		private System.ComponentModel.IContainer components;
		internal System.Windows.Forms.DataGridView MappingDataGridView;
		private System.Windows.Forms.Panel InputPanel;
		private System.Windows.Forms.Panel NavigationPanel;
		internal System.Windows.Forms.Button MoveLastButton;
		internal System.Windows.Forms.Button MoveDownButton;
		internal System.Windows.Forms.Button MoveUpButton;
		internal System.Windows.Forms.Button MoveTopButton;
		internal System.Windows.Forms.ImageList imgButtons;
		private System.Windows.Forms.DataGridViewTextBoxColumn SNo;
		private System.Windows.Forms.DataGridViewTextBoxColumn FindCharsDGVColumn;
		private System.Windows.Forms.DataGridViewTextBoxColumn ReplaceCharsDGVColumn;
		private System.Windows.Forms.Button Replace_Button;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn2;
        private DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private Button Remove_Button;
        private Button Add_Button;
        private Label FindLabel;
        private Label ReplaceLabel;
        private TextBox FindTextBox;
        private TextBox ReplaceTextBox;
	

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}



		// NOTE: The following procedure is required by the Windows Form Designer.
		// It can be modified using the Windows Form Designer.  
		// Do not modify it using the code editor.
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CharacterMappingControl));
            this.MappingDataGridView = new System.Windows.Forms.DataGridView();
            this.SNo = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.FindCharsDGVColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ReplaceCharsDGVColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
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
            this.imgButtons = new System.Windows.Forms.ImageList(this.components);
            this.MoveDownButton = new System.Windows.Forms.Button();
            this.MoveUpButton = new System.Windows.Forms.Button();
            this.MoveTopButton = new System.Windows.Forms.Button();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.MappingDataGridView)).BeginInit();
            this.InputPanel.SuspendLayout();
            this.NavigationPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // MappingDataGridView
            // 
            this.MappingDataGridView.AllowUserToAddRows = false;
            this.MappingDataGridView.AllowUserToDeleteRows = false;
            this.MappingDataGridView.AllowUserToResizeColumns = false;
            this.MappingDataGridView.AllowUserToResizeRows = false;
            this.MappingDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.MappingDataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.SNo,
            this.FindCharsDGVColumn,
            this.ReplaceCharsDGVColumn});
            this.MappingDataGridView.Dock = System.Windows.Forms.DockStyle.Fill;
            this.MappingDataGridView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically;
            this.MappingDataGridView.Location = new System.Drawing.Point(0, 48);
            this.MappingDataGridView.MultiSelect = false;
            this.MappingDataGridView.Name = "MappingDataGridView";
            this.MappingDataGridView.ReadOnly = true;
            this.MappingDataGridView.RowHeadersVisible = false;
            this.MappingDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.MappingDataGridView.Size = new System.Drawing.Size(337, 210);
            this.MappingDataGridView.TabIndex = 1;
            this.MappingDataGridView.SelectionChanged += new System.EventHandler(this.MappingDataGridView_SelectionChanged);
            // 
            // SNo
            // 
            this.SNo.DataPropertyName = "SNo";
            this.SNo.HeaderText = "SNo";
            this.SNo.Name = "SNo";
            this.SNo.ReadOnly = true;
            this.SNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic;
            this.SNo.Visible = false;
            // 
            // FindCharsDGVColumn
            // 
            this.FindCharsDGVColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.FindCharsDGVColumn.DataPropertyName = "FindChars";
            this.FindCharsDGVColumn.HeaderText = "Find";
            this.FindCharsDGVColumn.Name = "FindCharsDGVColumn";
            this.FindCharsDGVColumn.ReadOnly = true;
            this.FindCharsDGVColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // ReplaceCharsDGVColumn
            // 
            this.ReplaceCharsDGVColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.ReplaceCharsDGVColumn.DataPropertyName = "ReplaceChars";
            this.ReplaceCharsDGVColumn.HeaderText = "Replace";
            this.ReplaceCharsDGVColumn.Name = "ReplaceCharsDGVColumn";
            this.ReplaceCharsDGVColumn.ReadOnly = true;
            this.ReplaceCharsDGVColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // InputPanel
            // 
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
            // 
            // Replace_Button
            // 
            this.Replace_Button.Location = new System.Drawing.Point(208, 14);
            this.Replace_Button.Name = "Replace_Button";
            this.Replace_Button.Size = new System.Drawing.Size(62, 23);
            this.Replace_Button.TabIndex = 5;
            this.Replace_Button.Text = "&Replace";
            this.Replace_Button.UseVisualStyleBackColor = true;
            this.Replace_Button.Visible = false;
            this.Replace_Button.Click += new System.EventHandler(this.Replace_Button_Click);
            // 
            // Remove_Button
            // 
            this.Remove_Button.Enabled = false;
            this.Remove_Button.Location = new System.Drawing.Point(278, 14);
            this.Remove_Button.Name = "Remove_Button";
            this.Remove_Button.Size = new System.Drawing.Size(62, 23);
            this.Remove_Button.TabIndex = 14;
            this.Remove_Button.Text = "R&emove";
            this.Remove_Button.UseVisualStyleBackColor = true;
            this.Remove_Button.Click += new System.EventHandler(this.Remove_Button_Click);
            // 
            // Add_Button
            // 
            this.Add_Button.Enabled = false;
            this.Add_Button.Location = new System.Drawing.Point(210, 14);
            this.Add_Button.Name = "Add_Button";
            this.Add_Button.Size = new System.Drawing.Size(62, 23);
            this.Add_Button.TabIndex = 13;
            this.Add_Button.Text = "Add";
            this.Add_Button.UseVisualStyleBackColor = true;
            this.Add_Button.Click += new System.EventHandler(this.Add_Button_Click);
            // 
            // FindLabel
            // 
            this.FindLabel.AutoSize = true;
            this.FindLabel.Location = new System.Drawing.Point(3, 0);
            this.FindLabel.Name = "FindLabel";
            this.FindLabel.Size = new System.Drawing.Size(27, 13);
            this.FindLabel.TabIndex = 9;
            this.FindLabel.Text = "Find";
            // 
            // ReplaceLabel
            // 
            this.ReplaceLabel.AutoSize = true;
            this.ReplaceLabel.Location = new System.Drawing.Point(111, 0);
            this.ReplaceLabel.Name = "ReplaceLabel";
            this.ReplaceLabel.Size = new System.Drawing.Size(47, 13);
            this.ReplaceLabel.TabIndex = 10;
            this.ReplaceLabel.Text = "Replace";
            // 
            // FindTextBox
            // 
            this.FindTextBox.Location = new System.Drawing.Point(6, 16);
            this.FindTextBox.Name = "FindTextBox";
            this.FindTextBox.Size = new System.Drawing.Size(88, 20);
            this.FindTextBox.TabIndex = 11;
            this.FindTextBox.TextChanged += new System.EventHandler(this.FindTextBox_TextChanged);
            this.FindTextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.FindTextBox_KeyPress);
            // 
            // ReplaceTextBox
            // 
            this.ReplaceTextBox.Location = new System.Drawing.Point(114, 16);
            this.ReplaceTextBox.Name = "ReplaceTextBox";
            this.ReplaceTextBox.Size = new System.Drawing.Size(88, 20);
            this.ReplaceTextBox.TabIndex = 12;
            this.ReplaceTextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.ReplaceTextBox_KeyPress);
            // 
            // NavigationPanel
            // 
            this.NavigationPanel.Controls.Add(this.MoveLastButton);
            this.NavigationPanel.Controls.Add(this.MoveDownButton);
            this.NavigationPanel.Controls.Add(this.MoveUpButton);
            this.NavigationPanel.Controls.Add(this.MoveTopButton);
            this.NavigationPanel.Dock = System.Windows.Forms.DockStyle.Right;
            this.NavigationPanel.Location = new System.Drawing.Point(337, 48);
            this.NavigationPanel.Name = "NavigationPanel";
            this.NavigationPanel.Size = new System.Drawing.Size(39, 210);
            this.NavigationPanel.TabIndex = 2;
            // 
            // MoveLastButton
            // 
            this.MoveLastButton.Enabled = false;
            this.MoveLastButton.ImageIndex = 7;
            this.MoveLastButton.ImageList = this.imgButtons;
            this.MoveLastButton.Location = new System.Drawing.Point(9, 95);
            this.MoveLastButton.Name = "MoveLastButton";
            this.MoveLastButton.Size = new System.Drawing.Size(21, 24);
            this.MoveLastButton.TabIndex = 12;
            this.MoveLastButton.UseVisualStyleBackColor = true;
            this.MoveLastButton.Click += new System.EventHandler(this.MoveLastButton_Click);
            // 
            // imgButtons
            // 
            this.imgButtons.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imgButtons.ImageStream")));
            this.imgButtons.TransparentColor = System.Drawing.Color.White;
            this.imgButtons.Images.SetKeyName(0, "");
            this.imgButtons.Images.SetKeyName(1, "");
            this.imgButtons.Images.SetKeyName(2, "");
            this.imgButtons.Images.SetKeyName(3, "");
            this.imgButtons.Images.SetKeyName(4, "ArrowDown.bmp");
            this.imgButtons.Images.SetKeyName(5, "ArrowUp.bmp");
            this.imgButtons.Images.SetKeyName(6, "");
            this.imgButtons.Images.SetKeyName(7, "");
            // 
            // MoveDownButton
            // 
            this.MoveDownButton.Enabled = false;
            this.MoveDownButton.ImageIndex = 4;
            this.MoveDownButton.ImageList = this.imgButtons;
            this.MoveDownButton.Location = new System.Drawing.Point(9, 65);
            this.MoveDownButton.Name = "MoveDownButton";
            this.MoveDownButton.Size = new System.Drawing.Size(21, 24);
            this.MoveDownButton.TabIndex = 11;
            this.MoveDownButton.UseVisualStyleBackColor = true;
            this.MoveDownButton.Click += new System.EventHandler(this.MoveDownButton_Click);
            // 
            // MoveUpButton
            // 
            this.MoveUpButton.Enabled = false;
            this.MoveUpButton.ImageIndex = 5;
            this.MoveUpButton.ImageList = this.imgButtons;
            this.MoveUpButton.Location = new System.Drawing.Point(9, 35);
            this.MoveUpButton.Name = "MoveUpButton";
            this.MoveUpButton.Size = new System.Drawing.Size(21, 24);
            this.MoveUpButton.TabIndex = 10;
            this.MoveUpButton.UseVisualStyleBackColor = true;
            this.MoveUpButton.Click += new System.EventHandler(this.MoveUpButton_Click);
            // 
            // MoveTopButton
            // 
            this.MoveTopButton.Enabled = false;
            this.MoveTopButton.ImageIndex = 6;
            this.MoveTopButton.ImageList = this.imgButtons;
            this.MoveTopButton.Location = new System.Drawing.Point(9, 5);
            this.MoveTopButton.Name = "MoveTopButton";
            this.MoveTopButton.Size = new System.Drawing.Size(21, 24);
            this.MoveTopButton.TabIndex = 9;
            this.MoveTopButton.UseVisualStyleBackColor = true;
            this.MoveTopButton.Click += new System.EventHandler(this.MoveTopButton_Click);
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.DataPropertyName = "SNo";
            this.dataGridViewTextBoxColumn1.HeaderText = "SNo";
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
            this.dataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic;
            this.dataGridViewTextBoxColumn1.Visible = false;
            // 
            // dataGridViewTextBoxColumn2
            // 
            this.dataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dataGridViewTextBoxColumn2.DataPropertyName = "FindChars";
            this.dataGridViewTextBoxColumn2.HeaderText = "Find";
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.ReadOnly = true;
            this.dataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // dataGridViewTextBoxColumn3
            // 
            this.dataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill;
            this.dataGridViewTextBoxColumn3.DataPropertyName = "ReplaceChars";
            this.dataGridViewTextBoxColumn3.HeaderText = "Replace";
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            this.dataGridViewTextBoxColumn3.ReadOnly = true;
            this.dataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // CharacterMappingControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.MappingDataGridView);
            this.Controls.Add(this.NavigationPanel);
            this.Controls.Add(this.InputPanel);
            this.Name = "CharacterMappingControl";
            this.Size = new System.Drawing.Size(376, 258);
            ((System.ComponentModel.ISupportInitialize)(this.MappingDataGridView)).EndInit();
            this.InputPanel.ResumeLayout(false);
            this.InputPanel.PerformLayout();
            this.NavigationPanel.ResumeLayout(false);
            this.ResumeLayout(false);

		}
        #endregion Windows Code
    }
}
