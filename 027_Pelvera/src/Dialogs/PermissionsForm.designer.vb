Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PermissionsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PermissionsForm))
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.PermissionsGroup = New System.Windows.Forms.GroupBox
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.DetailPanel = New System.Windows.Forms.Panel
        Me.OptionsPanel = New System.Windows.Forms.Panel
        Me.ShareToolStrip = New System.Windows.Forms.ToolStrip
        Me.CredentialSplitButton = New System.Windows.Forms.ToolStripSplitButton
        Me.CurrentContextItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DifferentContextItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextLabel = New System.Windows.Forms.ToolStripLabel
        Me.SpToolStrip = New System.Windows.Forms.ToolStrip
        Me.SpCredentialSplitButton = New System.Windows.Forms.ToolStripSplitButton
        Me.SpCurrentContextItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SpDifferentContextItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SpContextLabel = New System.Windows.Forms.ToolStripLabel
        Me.MetadataFilePanel = New System.Windows.Forms.Panel
        Me.TaskListCombo = New System.Windows.Forms.ComboBox
        Me.FileNameLabel = New System.Windows.Forms.Label
        Me.BackgroundWorker = New System.ComponentModel.BackgroundWorker
        Me.MetadataFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.EntryColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.OptionsPanel.SuspendLayout()
        Me.ShareToolStrip.SuspendLayout()
        Me.SpToolStrip.SuspendLayout()
        Me.MetadataFilePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(238, 6)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(158, 6)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "&Assign"
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 8)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(348, 15)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Select a task list"
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.PermissionsGroup)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(321, 32)
        Me.BannerPanel.TabIndex = 1
        '
        'PermissionsGroup
        '
        Me.PermissionsGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PermissionsGroup.Location = New System.Drawing.Point(0, 30)
        Me.PermissionsGroup.Name = "GroupBox1"
        Me.PermissionsGroup.Size = New System.Drawing.Size(321, 2)
        Me.PermissionsGroup.TabIndex = 33
        Me.PermissionsGroup.TabStop = False
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 96)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(321, 33)
        Me.ActionPanel.TabIndex = 0
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.OptionsPanel)
        Me.DetailPanel.Controls.Add(Me.MetadataFilePanel)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 32)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(321, 64)
        Me.DetailPanel.TabIndex = 2
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Controls.Add(Me.ShareToolStrip)
        Me.OptionsPanel.Controls.Add(Me.SpToolStrip)
        Me.OptionsPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OptionsPanel.Location = New System.Drawing.Point(0, 35)
        Me.OptionsPanel.Name = "MetadataFilePanel"
        Me.OptionsPanel.Size = New System.Drawing.Size(321, 29)
        Me.OptionsPanel.TabIndex = 17
        '
        'ShareToolStrip
        '
        Me.ShareToolStrip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShareToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ShareToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CredentialSplitButton, Me.ContextLabel})
        Me.ShareToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ShareToolStrip.Name = "ShareToolstrip"
        Me.ShareToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ShareToolStrip.Size = New System.Drawing.Size(321, 29)
        Me.ShareToolStrip.TabIndex = 71
        Me.ShareToolStrip.Text = "ToolStrip1"
        '
        'CredentialSplitButton
        '
        Me.CredentialSplitButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.CredentialSplitButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CurrentContextItem, Me.DifferentContextItem})
        Me.CredentialSplitButton.Image = CType(resources.GetObject("CredentialButton.Image"), System.Drawing.Image)
        Me.CredentialSplitButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CredentialSplitButton.Name = "CredentialButton"
        Me.CredentialSplitButton.Size = New System.Drawing.Size(158, 26)
        Me.CredentialSplitButton.Text = "Current User"
        '
        'CurrentContextItem
        '
        Me.CurrentContextItem.Name = "currentcontextItem"
        Me.CurrentContextItem.Size = New System.Drawing.Size(204, 22)
        Me.CurrentContextItem.Text = "Current User"
        '
        'DifferentContextItem
        '
        Me.DifferentContextItem.Name = "differentcontextItem"
        Me.DifferentContextItem.Size = New System.Drawing.Size(204, 22)
        Me.DifferentContextItem.Text = "Different User"
        '
        'ContextLabel
        '
        Me.ContextLabel.Name = "ToolStripLabel1"
        Me.ContextLabel.Size = New System.Drawing.Size(113, 26)
        Me.ContextLabel.Text = "User Credentials:"
        '
        'SpToolStrip
        '
        Me.SpToolStrip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SpToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SpCredentialSplitButton, Me.SpContextLabel})
        Me.SpToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.SpToolStrip.Name = "SPToolStrip"
        Me.SpToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.SpToolStrip.Size = New System.Drawing.Size(321, 29)
        Me.SpToolStrip.TabIndex = 70
        Me.SpToolStrip.Text = "ToolStrip1"
        '
        'SpCredentialSplitButton
        '
        Me.SpCredentialSplitButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SpCredentialSplitButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SpCurrentContextItem, Me.SpDifferentContextItem})
        Me.SpCredentialSplitButton.Image = My.Resources.Resources.user_icon
        Me.SpCredentialSplitButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SpCredentialSplitButton.Name = "SPCredentialButton"
        Me.SpCredentialSplitButton.Size = New System.Drawing.Size(158, 26)
        Me.SpCredentialSplitButton.Text = "Current User"
        '
        'SpCurrentContextItem
        '
        Me.SpCurrentContextItem.Name = "SPcurrentcontextItem"
        Me.SpCurrentContextItem.Size = New System.Drawing.Size(204, 22)
        Me.SpCurrentContextItem.Text = "Current User"
        '
        'SpDifferentContextItem
        '
        Me.SpDifferentContextItem.Name = "SPdifferentcontextItem"
        Me.SpDifferentContextItem.Size = New System.Drawing.Size(204, 22)
        Me.SpDifferentContextItem.Text = "Different User"
        '
        'SpContextLabel
        '
        Me.SpContextLabel.Name = "ToolStripLabel2"
        Me.SpContextLabel.Size = New System.Drawing.Size(133, 26)
        Me.SpContextLabel.Text = "SharePoint Credentials:"
        '
        'MetadataFilePanel
        '
        Me.MetadataFilePanel.Controls.Add(Me.TaskListCombo)
        Me.MetadataFilePanel.Controls.Add(Me.FileNameLabel)
        Me.MetadataFilePanel.Location = New System.Drawing.Point(3, 3)
        Me.MetadataFilePanel.Name = "Panel1"
        Me.MetadataFilePanel.Size = New System.Drawing.Size(306, 29)
        Me.MetadataFilePanel.TabIndex = 16
        '
        'TaskListCombo
        '
        Me.TaskListCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TaskListCombo.FormattingEnabled = True
        Me.TaskListCombo.Location = New System.Drawing.Point(75, 4)
        Me.TaskListCombo.Name = "cboTaskList"
        Me.TaskListCombo.Size = New System.Drawing.Size(222, 21)
        Me.TaskListCombo.TabIndex = 1
        '
        'FileNameLabel
        '
        Me.FileNameLabel.AutoSize = True
        Me.FileNameLabel.Location = New System.Drawing.Point(4, 7)
        Me.FileNameLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FileNameLabel.Name = "lblFileName"
        Me.FileNameLabel.Size = New System.Drawing.Size(66, 13)
        Me.FileNameLabel.TabIndex = 0
        Me.FileNameLabel.Text = "Task List(s):"
        '
        'BackgroundWorker
        '
        Me.BackgroundWorker.WorkerReportsProgress = True
        Me.BackgroundWorker.WorkerSupportsCancellation = True
        '
        'MetadataFileDialog
        '
        Me.MetadataFileDialog.Multiselect = True
        Me.MetadataFileDialog.Title = "Metadata File Selection"
        '
        'FolderBrowserDialog
        '
        Me.FolderBrowserDialog.Description = "Select the destination folder"
        '
        'EntryColumn
        '
        Me.EntryColumn.HeaderText = "Status"
        Me.EntryColumn.Name = "Status"
        Me.EntryColumn.Width = 474
        '
        'PermissionsForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(321, 129)
        Me.Controls.Add(Me.DetailPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TaskListsAssign"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Assign Task List"
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.DetailPanel.ResumeLayout(False)
        Me.OptionsPanel.ResumeLayout(False)
        Me.OptionsPanel.PerformLayout()
        Me.ShareToolStrip.ResumeLayout(False)
        Me.ShareToolStrip.PerformLayout()
        Me.SpToolStrip.ResumeLayout(False)
        Me.SpToolStrip.PerformLayout()
        Me.MetadataFilePanel.ResumeLayout(False)
        Me.MetadataFilePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents BackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents MetadataFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents EntryColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PermissionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ContextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MetadataFilePanel As System.Windows.Forms.Panel
    Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents ShareToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents CredentialSplitButton As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents CurrentContextItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DifferentContextItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SpToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents SpCredentialSplitButton As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents SpCurrentContextItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpDifferentContextItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpContextLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TaskListCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FileNameLabel As System.Windows.Forms.Label

End Class
End Namespace
