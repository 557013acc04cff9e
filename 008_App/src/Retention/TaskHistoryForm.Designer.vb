Namespace Retention
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TaskHistoryForm
    Inherits System.Windows.Forms.Form
    Implements IComponentHost, IMainFormActions, IActionHandler, IHistoryNavigator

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TaskHistoryForm))
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.TaskStatusTool = New System.Windows.Forms.ToolStrip()
        Me.ShowStatusLabel = New System.Windows.Forms.ToolStripLabel()
        Me.NumberOfDaysTextBox = New System.Windows.Forms.ToolStripTextBox()
        Me.DaysLabel = New System.Windows.Forms.ToolStripLabel()
        Me.GoButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RefreshButton = New System.Windows.Forms.ToolStripButton()
        Me.OpenLogFolderButton = New System.Windows.Forms.ToolStripButton()
        Me.ViewActivityLogButton = New System.Windows.Forms.ToolStripButton()
        Me.RemoveButton = New System.Windows.Forms.ToolStripButton()
        Me.RemoveAllButton = New System.Windows.Forms.ToolStripButton()
        Me.ContanierPanel = New System.Windows.Forms.Panel()
        Me.TaskHistoryGridView = New System.Windows.Forms.DataGridView()
        Me.TaskNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TaskTypeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StartTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.EndTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ElapsedTimeColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RemarksColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UnlockColumn = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.SourceUserColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.LoadTaskStatusAtStartupCheckbox = New System.Windows.Forms.CheckBox()
        Me.BannerPanel.SuspendLayout()
        Me.TaskStatusTool.SuspendLayout()
        Me.ContanierPanel.SuspendLayout()
        CType(Me.TaskHistoryGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(737, 541)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(822, 26)
        Me.BannerPanel.TabIndex = 1
        '
        'BannerLabel
        '
        Me.BannerLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BannerLabel.Location = New System.Drawing.Point(12, 5)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(798, 15)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Specify days to retrieve the tasks (ie. Past N days) :"
        '
        'TaskStatusTool
        '
        Me.TaskStatusTool.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TaskStatusTool.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowStatusLabel, Me.NumberOfDaysTextBox, Me.DaysLabel, Me.GoButton, Me.ToolStripSeparator1, Me.RefreshButton, Me.OpenLogFolderButton, Me.ViewActivityLogButton, Me.RemoveButton, Me.RemoveAllButton})
        Me.TaskStatusTool.Location = New System.Drawing.Point(0, 26)
        Me.TaskStatusTool.Name = "TaskStatusTool"
        Me.TaskStatusTool.Size = New System.Drawing.Size(822, 25)
        Me.TaskStatusTool.TabIndex = 2
        Me.TaskStatusTool.Text = "ToolStrip1"
        '
        'ShowStatusLabel
        '
        Me.ShowStatusLabel.Name = "ShowStatusLabel"
        Me.ShowStatusLabel.Size = New System.Drawing.Size(83, 22)
        Me.ShowStatusLabel.Text = "Show past :"
        '
        'NumberOfDaysTextBox
        '
        Me.NumberOfDaysTextBox.Name = "NumberOfDaysTextBox"
        Me.NumberOfDaysTextBox.Size = New System.Drawing.Size(50, 25)
        Me.NumberOfDaysTextBox.Text = "7"
        '
        'DaysLabel
        '
        Me.DaysLabel.Name = "DaysLabel"
        Me.DaysLabel.Size = New System.Drawing.Size(30, 22)
        Me.DaysLabel.Text = "days"
        '
        'GoButton
        '
        Me.GoButton.Image = My.Resources.Go
        Me.GoButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.GoButton.Name = "GoButton"
        Me.GoButton.Size = New System.Drawing.Size(40, 22)
        Me.GoButton.Text = "&Go"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'RefreshButton
        '
        Me.RefreshButton.Image = My.Resources.Refresh
        Me.RefreshButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RefreshButton.Name = "RefreshButton"
        Me.RefreshButton.Size = New System.Drawing.Size(65, 22)
        Me.RefreshButton.Text = "Refresh"
        '
        'OpenLogFolderButton
        '
        Me.OpenLogFolderButton.Image = My.Resources.TaskHistory
        Me.OpenLogFolderButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenLogFolderButton.Name = "OpenLogFolderButton"
        Me.OpenLogFolderButton.Size = New System.Drawing.Size(106, 22)
        Me.OpenLogFolderButton.Text = "Open Log folder"
        '
        'ViewActivityLogButton
        '
        Me.ViewActivityLogButton.Image = My.Resources.TaskHistory
        Me.ViewActivityLogButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ViewActivityLogButton.Name = "ViewActivityLogButton"
        Me.ViewActivityLogButton.Size = New System.Drawing.Size(108, 22)
        Me.ViewActivityLogButton.Text = "View activity log"
        '
        'RemoveButton
        '
        Me.RemoveButton.Image = My.Resources.Delete
        Me.RemoveButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(66, 22)
        Me.RemoveButton.Text = "Remove"
        '
        'RemoveAllButton
        '
        Me.RemoveAllButton.Image = My.Resources.EraseAll
        Me.RemoveAllButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.RemoveAllButton.Name = "RemoveAllButton"
        Me.RemoveAllButton.Size = New System.Drawing.Size(80, 22)
        Me.RemoveAllButton.Text = "Remove All"
        '
        'ContanierPanel
        '
        Me.ContanierPanel.Controls.Add(Me.TaskHistoryGridView)
        Me.ContanierPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContanierPanel.Location = New System.Drawing.Point(0, 51)
        Me.ContanierPanel.Name = "ContanierPanel"
        Me.ContanierPanel.Padding = New System.Windows.Forms.Padding(10, 10, 10, 5)
        Me.ContanierPanel.Size = New System.Drawing.Size(822, 490)
        Me.ContanierPanel.TabIndex = 0
        '
        'TaskHistoryGridView
        '
        Me.TaskHistoryGridView.AllowUserToAddRows = False
        Me.TaskHistoryGridView.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TaskHistoryGridView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.TaskHistoryGridView.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.TaskHistoryGridView.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCellsExceptHeaders
        Me.TaskHistoryGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TaskHistoryGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.TaskNameColumn, Me.TaskTypeColumn, Me.StartTimeColumn, Me.EndTimeColumn, Me.ElapsedTimeColumn, Me.RemarksColumn, Me.UnlockColumn, Me.SourceUserColumn})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.MenuBar
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TaskHistoryGridView.DefaultCellStyle = DataGridViewCellStyle2
        Me.TaskHistoryGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskHistoryGridView.GridColor = System.Drawing.SystemColors.Control
        Me.TaskHistoryGridView.Location = New System.Drawing.Point(10, 10)
        Me.TaskHistoryGridView.Name = "TaskHistoryGridView"
        Me.TaskHistoryGridView.ReadOnly = True
        Me.TaskHistoryGridView.RowHeadersVisible = False
        Me.TaskHistoryGridView.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.TaskHistoryGridView.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.TaskHistoryGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.TaskHistoryGridView.Size = New System.Drawing.Size(802, 475)
        Me.TaskHistoryGridView.StandardTab = True
        Me.TaskHistoryGridView.TabIndex = 0
        '
        'TaskNameColumn
        '
        Me.TaskNameColumn.HeaderText = "Task Name"
        Me.TaskNameColumn.Name = "TaskNameColumn"
        Me.TaskNameColumn.ReadOnly = True
        '
        'TaskTypeColumn
        '
        Me.TaskTypeColumn.HeaderText = "Task Type"
        Me.TaskTypeColumn.Name = "TaskTypeColumn"
        Me.TaskTypeColumn.ReadOnly = True
        Me.TaskTypeColumn.Visible = False
        '
        'StartTimeColumn
        '
        Me.StartTimeColumn.HeaderText = "Started On"
        Me.StartTimeColumn.Name = "StartTimeColumn"
        Me.StartTimeColumn.ReadOnly = True
        '
        'EndTimeColumn
        '
        Me.EndTimeColumn.HeaderText = "Completed On"
        Me.EndTimeColumn.Name = "EndTimeColumn"
        Me.EndTimeColumn.ReadOnly = True
        '
        'ElapsedTimeColumn
        '
        Me.ElapsedTimeColumn.HeaderText = "Elapsed Time"
        Me.ElapsedTimeColumn.Name = "ElapsedTimeColumn"
        Me.ElapsedTimeColumn.ReadOnly = True
        '
        'RemarksColumn
        '
        Me.RemarksColumn.HeaderText = "Remarks"
        Me.RemarksColumn.Name = "RemarksColumn"
        Me.RemarksColumn.ReadOnly = True
        '
        'SourceUserColumn
        '
        Me.SourceUserColumn.HeaderText = "Source User"
        Me.SourceUserColumn.Name = "SourceUserColumn"
        Me.SourceUserColumn.ReadOnly = True
        Me.SourceUserColumn.Visible = False
        '
        'UnlockColumn
        '
        Me.UnlockColumn.HeaderText = "Unlock"
        Me.UnlockColumn.Name = "UnlockColumn"
        Me.UnlockColumn.ReadOnly = True
        Me.UnlockColumn.Visible = False
        '
        'StatusLabel
        '
        Me.StatusLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(12, 546)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(72, 13)
        Me.StatusLabel.TabIndex = 4
        Me.StatusLabel.Text = "No Selection"
        '
        'LoadTaskStatusAtStartupCheckbox
        '
        Me.LoadTaskStatusAtStartupCheckbox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LoadTaskStatusAtStartupCheckbox.AutoSize = True
        Me.LoadTaskStatusAtStartupCheckbox.Enabled = False
        Me.LoadTaskStatusAtStartupCheckbox.Location = New System.Drawing.Point(612, 545)
        Me.LoadTaskStatusAtStartupCheckbox.Name = "LoadTaskStatusAtStartupCheckbox"
        Me.LoadTaskStatusAtStartupCheckbox.Size = New System.Drawing.Size(103, 17)
        Me.LoadTaskStatusAtStartupCheckbox.TabIndex = 5
        Me.LoadTaskStatusAtStartupCheckbox.Text = "Show on startup"
        Me.LoadTaskStatusAtStartupCheckbox.UseVisualStyleBackColor = True
        '
        'TaskHistoryForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(822, 576)
        Me.Controls.Add(Me.LoadTaskStatusAtStartupCheckbox)
        Me.Controls.Add(Me.StatusLabel)
        Me.Controls.Add(Me.ContanierPanel)
        Me.Controls.Add(Me.TaskStatusTool)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.CloseButton)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 477)
        Me.Name = "TaskActivityStatusForm"
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 35)
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Taskbar Activity Status"
        Me.BannerPanel.ResumeLayout(False)
        Me.TaskStatusTool.ResumeLayout(False)
        Me.TaskStatusTool.PerformLayout()
        Me.ContanierPanel.ResumeLayout(False)
        CType(Me.TaskHistoryGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CloseButton As Button
    Friend WithEvents BannerPanel As Panel
    Friend WithEvents BannerLabel As Label
    Friend WithEvents TaskStatusTool As ToolStrip
    Friend WithEvents ShowStatusLabel As ToolStripLabel
    Friend WithEvents NumberOfDaysTextBox As ToolStripTextBox
    Friend WithEvents DaysLabel As ToolStripLabel
    Friend WithEvents GoButton As ToolStripButton
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents RefreshButton As ToolStripButton
    Friend WithEvents ViewActivityLogButton As ToolStripButton
    Friend WithEvents RemoveButton As ToolStripButton
    Friend WithEvents RemoveAllButton As ToolStripButton
    Friend WithEvents ContanierPanel As Panel
    Friend WithEvents TaskHistoryGridView As DataGridView
    Friend WithEvents StatusLabel As Label
    Friend WithEvents LoadTaskStatusAtStartupCheckbox As CheckBox
    Friend WithEvents TaskNameColumn As DataGridViewTextBoxColumn
    Friend WithEvents TaskTypeColumn As DataGridViewTextBoxColumn
    Friend WithEvents StartTimeColumn As DataGridViewTextBoxColumn
    Friend WithEvents EndTimeColumn As DataGridViewTextBoxColumn
    Friend WithEvents ElapsedTimeColumn As DataGridViewTextBoxColumn
    Friend WithEvents RemarksColumn As DataGridViewTextBoxColumn
    Friend WithEvents UnlockColumn As DataGridViewCheckBoxColumn
    Friend WithEvents OpenLogFolderButton As ToolStripButton
    Friend WithEvents SourceUserColumn As DataGridViewTextBoxColumn
End Class
End Namespace
