Namespace ActivityLogViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActivityLogViewerForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ActivityLogViewerForm))
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.TopPanel = New System.Windows.Forms.Panel()
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.Toolbar = New System.Windows.Forms.ToolStrip()
        Me.FilterLabel = New System.Windows.Forms.ToolStripLabel()
        Me.DaysTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.DaysLabel = New System.Windows.Forms.ToolStripLabel()
        Me.SearchButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolbarSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.RefreshButton = New System.Windows.Forms.ToolStripButton()
        Me.ViewLogButton = New System.Windows.Forms.ToolStripButton()
        Me.DeleteButton = New System.Windows.Forms.ToolStripButton()
        Me.ClearAllButton = New System.Windows.Forms.ToolStripButton()
        Me.GridPanel = New System.Windows.Forms.Panel()
        Me.LogGrid = New System.Windows.Forms.DataGridView()
        Me.TaskNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TaskTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StartTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EndTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ElapsedTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RemarksColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UnlockColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.UnlockCheckBox = New System.Windows.Forms.CheckBox()
        Me.ViewHistoryButton = New System.Windows.Forms.ToolStripButton()
        Me.TopPanel.SuspendLayout()
        Me.Toolbar.SuspendLayout()
        Me.GridPanel.SuspendLayout()
        CType(Me.LogGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(745, 549)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'TopPanel
        '
        Me.TopPanel.Controls.Add(Me.InfoLabel)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(830, 26)
        Me.TopPanel.TabIndex = 1
        '
        'InfoLabel
        '
        Me.InfoLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InfoLabel.Location = New System.Drawing.Point(12, 5)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(806, 15)
        Me.InfoLabel.TabIndex = 0
        Me.InfoLabel.Text = "The Task History displays the task execution results."
        '
        'Toolbar
        '
        Me.Toolbar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Toolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FilterLabel, Me.DaysTextBox, Me.DaysLabel, Me.SearchButton, Me.ToolbarSeparator, Me.RefreshButton, Me.ViewHistoryButton, Me.ViewLogButton, Me.DeleteButton, Me.ClearAllButton})
        Me.Toolbar.Location = New System.Drawing.Point(0, 26)
        Me.Toolbar.Name = "Toolbar"
        Me.Toolbar.Size = New System.Drawing.Size(830, 25)
        Me.Toolbar.TabIndex = 2
        Me.Toolbar.Text = "CommonToolStrip"
        '
        'FilterLabel
        '
        Me.FilterLabel.Name = "FilterLabel"
        Me.FilterLabel.Size = New System.Drawing.Size(83, 22)
        Me.FilterLabel.Text = "Show History "
        '
        'DaysTextBox
        '
        Me.DaysTextBox.Name = "DaysTextBox"
        Me.DaysTextBox.Size = New System.Drawing.Size(50, 25)
        Me.DaysTextBox.Text = "7"
        '
        'DaysLabel
        '
        Me.DaysLabel.Name = "DaysLabel"
        Me.DaysLabel.Size = New System.Drawing.Size(30, 22)
        Me.DaysLabel.Text = "days"
        '
        'SearchButton
        '
        Me.SearchButton.Image = My.Resources.Resources.Go
        Me.SearchButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SearchButton.Name = "SearchButton"
        Me.SearchButton.Size = New System.Drawing.Size(40, 22)
        Me.SearchButton.Text = "Go"
        '
        'ToolbarSeparator
        '
        Me.ToolbarSeparator.Name = "ToolbarSeparator"
        Me.ToolbarSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'RefreshButton
        '
        Me.RefreshButton.Image = My.Resources.Resources.Refresh
        Me.RefreshButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshButton.Name = "RefreshButton"
        Me.RefreshButton.Size = New System.Drawing.Size(65, 22)
        Me.RefreshButton.Text = "Refresh"
        '
        'ViewLogButton
        '
        Me.ViewLogButton.Image = My.Resources.Resources.TaskHistory
        Me.ViewLogButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ViewLogButton.Name = "ViewLogButton"
        Me.ViewLogButton.Size = New System.Drawing.Size(108, 22)
        Me.ViewLogButton.Text = "View Task Log"
        '
        'DeleteButton
        '
        Me.DeleteButton.Image = My.Resources.Resources.Delete
        Me.DeleteButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(66, 22)
        Me.DeleteButton.Text = "Delete"
        '
        'ClearAllButton
        '
        Me.ClearAllButton.Image = My.Resources.Resources.EraseAll
        Me.ClearAllButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ClearAllButton.Name = "ClearAllButton"
        Me.ClearAllButton.Size = New System.Drawing.Size(80, 22)
        Me.ClearAllButton.Text = "Delete All"
        '
        'GridPanel
        '
        Me.GridPanel.Controls.Add(Me.LogGrid)
        Me.GridPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridPanel.Location = New System.Drawing.Point(0, 51)
        Me.GridPanel.Name = "GridPanel"
        Me.GridPanel.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.GridPanel.Size = New System.Drawing.Size(830, 498)
        Me.GridPanel.TabIndex = 0
        '
        'LogGrid
        '
        Me.LogGrid.AllowUserToAddRows = False
        Me.LogGrid.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LogGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.LogGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.LogGrid.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.LogGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LogGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TaskNameColumn, Me.TaskTypeColumn, Me.StartTimeColumn, Me.EndTimeColumn, Me.ElapsedTimeColumn, Me.RemarksColumn, Me.UnlockColumn})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.LogGrid.DefaultCellStyle = DataGridViewCellStyle2
        Me.LogGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LogGrid.GridColor = System.Drawing.SystemColors.Control
        Me.LogGrid.Location = New System.Drawing.Point(10, 10)
        Me.LogGrid.Name = "LogGrid"
        Me.LogGrid.ReadOnly = True
        Me.LogGrid.RowHeadersVisible = False
        Me.LogGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.LogGrid.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.LogGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.LogGrid.Size = New System.Drawing.Size(810, 483)
        Me.LogGrid.StandardTab = True
        Me.LogGrid.TabIndex = 0
        '
        'TaskNameColumn
        '
        Me.TaskNameColumn.HeaderText = "Name"
        Me.TaskNameColumn.Name = "TaskNameColumn"
        Me.TaskNameColumn.ReadOnly = True
        '
        'TaskTypeColumn
        '
        Me.TaskTypeColumn.HeaderText = "Type"
        Me.TaskTypeColumn.Name = "TaskTypeColumn"
        Me.TaskTypeColumn.ReadOnly = True
        Me.TaskTypeColumn.Visible = False
        '
        'StartTimeColumn
        '
        Me.StartTimeColumn.HeaderText = "Start Time"
        Me.StartTimeColumn.Name = "StartTimeColumn"
        Me.StartTimeColumn.ReadOnly = True
        '
        'EndTimeColumn
        '
        Me.EndTimeColumn.HeaderText = "End Time"
        Me.EndTimeColumn.Name = "EndTimeColumn"
        Me.EndTimeColumn.ReadOnly = True
        '
        'ElapsedTimeColumn
        '
        Me.ElapsedTimeColumn.HeaderText = "Execution Time"
        Me.ElapsedTimeColumn.Name = "ElapsedTimeColumn"
        Me.ElapsedTimeColumn.ReadOnly = True
        '
        'RemarksColumn
        '
        Me.RemarksColumn.HeaderText = "Task Status"
        Me.RemarksColumn.Name = "RemarksColumn"
        Me.RemarksColumn.ReadOnly = True
        '
        'UnlockColumn
        '
        Me.UnlockColumn.HeaderText = "SilentMode"
        Me.UnlockColumn.Name = "UnlockColumn"
        Me.UnlockColumn.ReadOnly = True
        Me.UnlockColumn.Visible = False
        '
        'StatusLabel
        '
        Me.StatusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(12, 554)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(72, 13)
        Me.StatusLabel.TabIndex = 4
        Me.StatusLabel.Text = "(*) Evaluation"
        '
        'UnlockCheckBox
        '
        Me.UnlockCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UnlockCheckBox.AutoSize = True
        Me.UnlockCheckBox.Enabled = False
        Me.UnlockCheckBox.Location = New System.Drawing.Point(620, 553)
        Me.UnlockCheckBox.Name = "UnlockCheckBox"
        Me.UnlockCheckBox.Size = New System.Drawing.Size(103, 17)
        Me.UnlockCheckBox.TabIndex = 5
        Me.UnlockCheckBox.Text = "Don't show again"
        Me.UnlockCheckBox.UseVisualStyleBackColor = True
        '
        'ViewHistoryButton
        '
        Me.ViewHistoryButton.Image = My.Resources.Resources.TaskHistory
        Me.ViewHistoryButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ViewHistoryButton.Name = "ViewHistoryButton"
        Me.ViewHistoryButton.Size = New System.Drawing.Size(106, 22)
        Me.ViewHistoryButton.Text = "View Task Log"
        '
        'ActivityLogViewerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(830, 584)
        Me.Controls.Add(Me.UnlockCheckBox)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.GridPanel)
        Me.Controls.Add(Me.Toolbar)
        Me.Controls.Add(Me.TopPanel)
        Me.Controls.Add(Me.CloseButton)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 477)
        Me.Name = "ActivityLogViewerForm"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 35)
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Task History"
        Me.TopPanel.ResumeLayout(False)
        Me.Toolbar.ResumeLayout(False)
        Me.Toolbar.PerformLayout()
        Me.GridPanel.ResumeLayout(False)
        CType(Me.LogGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents Toolbar As System.Windows.Forms.ToolStrip
    Friend WithEvents FilterLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents DaysTextBox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents DaysLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SearchButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolbarSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RefreshButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ViewLogButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents DeleteButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClearAllButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents GridPanel As System.Windows.Forms.Panel
    Friend WithEvents LogGrid As System.Windows.Forms.DataGridView
    Friend WithEvents StatusLabel As System.Windows.Forms.Label
    Friend WithEvents UnlockCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents TaskNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TaskTypeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StartTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents EndTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ElapsedTimeColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RemarksColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UnlockColumn As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ViewHistoryButton As System.Windows.Forms.ToolStripButton
End Class
End Namespace
