Namespace Pelvera.XPlica.UIManagement.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoadFromDCDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoadFromDCDialog))
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdLoad = New System.Windows.Forms.Button()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.BannerPanel = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.DetailPanel = New System.Windows.Forms.Panel()
        Me.MetadataFilePanel = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SheetNamePanel = New System.Windows.Forms.Panel()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.ProfileList = New System.Windows.Forms.ComboBox()
        Me.lblConnect = New System.Windows.Forms.Label()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.txtDCName = New System.Windows.Forms.TextBox()
        Me.lblDCName = New System.Windows.Forms.Label()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.ExternalMetadataFileSelectorDialog = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.MetadataFilePanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SheetNamePanel.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(279, 6)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdLoad
        '
        Me.cmdLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdLoad.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdLoad.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdLoad.Location = New System.Drawing.Point(199, 6)
        Me.cmdLoad.Name = "cmdLoad"
        Me.cmdLoad.Size = New System.Drawing.Size(75, 23)
        Me.cmdLoad.TabIndex = 0
        Me.cmdLoad.Text = "Load"
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 8)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(348, 15)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Dialog Header - Dynamic"
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.GroupBox2)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(362, 32)
        Me.BannerPanel.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox2.Location = New System.Drawing.Point(0, 30)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(362, 2)
        Me.GroupBox2.TabIndex = 33
        Me.GroupBox2.TabStop = False
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdLoad)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 96)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(362, 33)
        Me.ActionPanel.TabIndex = 0
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.MetadataFilePanel)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 32)
        Me.DetailPanel.Name = "DetailPanel"
        Me.DetailPanel.Size = New System.Drawing.Size(362, 64)
        Me.DetailPanel.TabIndex = 2
        '
        'MetadataFilePanel
        '
        Me.MetadataFilePanel.Controls.Add(Me.Panel1)
        Me.MetadataFilePanel.Controls.Add(Me.Panel16)
        Me.MetadataFilePanel.Location = New System.Drawing.Point(3, 3)
        Me.MetadataFilePanel.Name = "MetadataFilePanel"
        Me.MetadataFilePanel.Size = New System.Drawing.Size(351, 60)
        Me.MetadataFilePanel.TabIndex = 16
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.SheetNamePanel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 27)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(351, 30)
        Me.Panel1.TabIndex = 84
        '
        'SheetNamePanel
        '
        Me.SheetNamePanel.Controls.Add(Me.cmdBrowse)
        Me.SheetNamePanel.Controls.Add(Me.ProfileList)
        Me.SheetNamePanel.Controls.Add(Me.lblConnect)
        Me.SheetNamePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SheetNamePanel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SheetNamePanel.Location = New System.Drawing.Point(0, 0)
        Me.SheetNamePanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SheetNamePanel.Name = "SheetNamePanel"
        Me.SheetNamePanel.Size = New System.Drawing.Size(351, 30)
        Me.SheetNamePanel.TabIndex = 8
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBrowse.Location = New System.Drawing.Point(320, 2)
        Me.cmdBrowse.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(27, 24)
        Me.cmdBrowse.TabIndex = 3
        Me.cmdBrowse.Text = "..."
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'ProfileList
        '
        Me.ProfileList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProfileList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProfileList.FormattingEnabled = True
        Me.ProfileList.Location = New System.Drawing.Point(99, 3)
        Me.ProfileList.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.ProfileList.Name = "ProfileList"
        Me.ProfileList.Size = New System.Drawing.Size(217, 21)
        Me.ProfileList.TabIndex = 1
        '
        'lblConnect
        '
        Me.lblConnect.AutoSize = True
        Me.lblConnect.Location = New System.Drawing.Point(8, 8)
        Me.lblConnect.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblConnect.Name = "lblConnect"
        Me.lblConnect.Size = New System.Drawing.Size(65, 13)
        Me.lblConnect.TabIndex = 0
        Me.lblConnect.Text = "Load Profile"
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.txtDCName)
        Me.Panel16.Controls.Add(Me.lblDCName)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel16.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel16.Location = New System.Drawing.Point(0, 0)
        Me.Panel16.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(351, 27)
        Me.Panel16.TabIndex = 82
        '
        'txtDCName
        '
        Me.txtDCName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDCName.BackColor = System.Drawing.SystemColors.Window
        Me.txtDCName.Location = New System.Drawing.Point(99, 3)
        Me.txtDCName.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtDCName.Name = "txtDCName"
        Me.txtDCName.Size = New System.Drawing.Size(217, 21)
        Me.txtDCName.TabIndex = 6
        '
        'lblDCName
        '
        Me.lblDCName.AutoSize = True
        Me.lblDCName.Location = New System.Drawing.Point(3, 7)
        Me.lblDCName.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDCName.Name = "lblDCName"
        Me.lblDCName.Size = New System.Drawing.Size(99, 13)
        Me.lblDCName.TabIndex = 0
        Me.lblDCName.Text = "Domain Controller"
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'ExternalMetadataFileSelectorDialog
        '
        Me.ExternalMetadataFileSelectorDialog.Multiselect = True
        Me.ExternalMetadataFileSelectorDialog.Title = "Select Metadata Files"
        '
        'FolderBrowserDialog
        '
        Me.FolderBrowserDialog.Description = "Please select the folder."
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Details for '{0}' view"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 474
        '
        'LoadFromDCDialog
        '
        Me.AcceptButton = Me.cmdLoad
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(362, 129)
        Me.Controls.Add(Me.DetailPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LoadFromDCDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LoadFromDC"
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.DetailPanel.ResumeLayout(False)
        Me.MetadataFilePanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.SheetNamePanel.ResumeLayout(False)
        Me.SheetNamePanel.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdLoad As System.Windows.Forms.Button
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents DetailPanel As System.Windows.Forms.Panel
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ExternalMetadataFileSelectorDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Contextcolumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MetadataFilePanel As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents SheetNamePanel As System.Windows.Forms.Panel
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents ProfileList As System.Windows.Forms.ComboBox
    Friend WithEvents lblConnect As System.Windows.Forms.Label
    Friend WithEvents Panel16 As System.Windows.Forms.Panel
    Friend WithEvents txtDCName As System.Windows.Forms.TextBox
    Friend WithEvents lblDCName As System.Windows.Forms.Label
End Class
End Namespace
