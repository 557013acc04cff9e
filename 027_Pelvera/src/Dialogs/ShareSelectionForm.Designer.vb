Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ShareSelectionForm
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ShareSelectionForm))
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.HeaderGroup = New System.Windows.Forms.GroupBox
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.ContentPanel = New System.Windows.Forms.Panel
        Me.BrowsePanel = New System.Windows.Forms.Panel
        Me.SourceTreeView = New System.Windows.Forms.TreeView
        Me.IconImages = New System.Windows.Forms.ImageList(Me.components)
        Me.SourcePathBox = New System.Windows.Forms.TextBox
        Me.AddButton = New System.Windows.Forms.Button
        Me.FolderNameLabel = New System.Windows.Forms.Label
        Me.OptionPanel = New System.Windows.Forms.Panel
        Me.BothRadio = New System.Windows.Forms.RadioButton
        Me.ShareRadio = New System.Windows.Forms.RadioButton
        Me.NtfsRadio = New System.Windows.Forms.RadioButton
        Me.OptionLabel = New System.Windows.Forms.Label
        Me.ToolbarPanel = New System.Windows.Forms.Panel
        Me.ShareToolStrip = New System.Windows.Forms.ToolStrip
        Me.CredentialButton = New System.Windows.Forms.ToolStripSplitButton
        Me.CurrentContextItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DifferentContextItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusLabel = New System.Windows.Forms.ToolStripLabel
        Me.ScanWorker = New System.ComponentModel.BackgroundWorker
        Me.MetadataDialog = New System.Windows.Forms.OpenFileDialog
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.NameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.BrowsePanel.SuspendLayout()
        Me.OptionPanel.SuspendLayout()
        Me.ToolbarPanel.SuspendLayout()
        Me.ShareToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'CancelButton
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(358, 6)
        Me.cmdCancel.Name = "CancelButton"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
        '
        'OKButton
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(278, 6)
        Me.cmdOK.Name = "OKButton"
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'LabelLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 8)
        Me.BannerLabel.Name = "LabelLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(348, 15)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "We recommend - Label"
        '
        'TopPanel
        '
        Me.BannerPanel.Controls.Add(Me.HeaderGroup)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "TopPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(441, 32)
        Me.BannerPanel.TabIndex = 1
        '
        'GroupBox1
        '
        Me.HeaderGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HeaderGroup.Location = New System.Drawing.Point(0, 30)
        Me.HeaderGroup.Name = "GroupBox1"
        Me.HeaderGroup.Size = New System.Drawing.Size(441, 2)
        Me.HeaderGroup.TabIndex = 33
        Me.HeaderGroup.TabStop = False
        '
        'Panel1
        '
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 254)
        Me.ActionPanel.Name = "Panel1"
        Me.ActionPanel.Size = New System.Drawing.Size(441, 33)
        Me.ActionPanel.TabIndex = 0
        '
        'dialogPanel
        '
        Me.ContentPanel.Controls.Add(Me.BrowsePanel)
        Me.ContentPanel.Controls.Add(Me.OptionPanel)
        Me.ContentPanel.Controls.Add(Me.ToolbarPanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 32)
        Me.ContentPanel.Name = "dialogPanel"
        Me.ContentPanel.Size = New System.Drawing.Size(441, 222)
        Me.ContentPanel.TabIndex = 2
        '
        'Panel2
        '
        Me.BrowsePanel.Controls.Add(Me.SourceTreeView)
        Me.BrowsePanel.Controls.Add(Me.SourcePathBox)
        Me.BrowsePanel.Controls.Add(Me.AddButton)
        Me.BrowsePanel.Controls.Add(Me.FolderNameLabel)
        Me.BrowsePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BrowsePanel.Location = New System.Drawing.Point(0, 0)
        Me.BrowsePanel.Name = "Panel2"
        Me.BrowsePanel.Size = New System.Drawing.Size(441, 167)
        Me.BrowsePanel.TabIndex = 70
        '
        'SourceTreeView
        '
        Me.SourceTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceTreeView.CheckBoxes = True
        Me.SourceTreeView.HideSelection = False
        Me.SourceTreeView.ImageIndex = 0
        Me.SourceTreeView.ImageList = Me.IconImages
        Me.SourceTreeView.ItemHeight = 16
        Me.SourceTreeView.Location = New System.Drawing.Point(84, 35)
        Me.SourceTreeView.Name = "SourceTreeView"
        Me.SourceTreeView.SelectedImageIndex = 0
        Me.SourceTreeView.ShowLines = False
        Me.SourceTreeView.Size = New System.Drawing.Size(308, 126)
        Me.SourceTreeView.TabIndex = 58
        '
        'imgSource
        '
        Me.IconImages.ImageStream = CType(resources.GetObject("imgSource.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IconImages.TransparentColor = System.Drawing.Color.Transparent
        Me.IconImages.Images.SetKeyName(0, "Computer")
        Me.IconImages.Images.SetKeyName(1, "Network")
        Me.IconImages.Images.SetKeyName(2, "Server")
        Me.IconImages.Images.SetKeyName(3, "Folder")
        Me.IconImages.Images.SetKeyName(4, "Share")
        Me.IconImages.Images.SetKeyName(5, "UNC")
        Me.IconImages.Images.SetKeyName(6, "NetworkRootFolder")
        '
        'SourcePathTextBox
        '
        Me.SourcePathBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourcePathBox.Location = New System.Drawing.Point(84, 8)
        Me.SourcePathBox.MaxLength = 100
        Me.SourcePathBox.Name = "SourcePathTextBox"
        Me.SourcePathBox.Size = New System.Drawing.Size(308, 21)
        Me.SourcePathBox.TabIndex = 56
        '
        'AddButton
        '
        Me.AddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.AddButton.Enabled = False
        Me.AddButton.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.AddButton.Image = CType(resources.GetObject("AddButton.Image"), System.Drawing.Image)
        Me.AddButton.Location = New System.Drawing.Point(398, 4)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(31, 26)
        Me.AddButton.TabIndex = 57
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'FolderNameLabel
        '
        Me.FolderNameLabel.AutoSize = True
        Me.FolderNameLabel.Location = New System.Drawing.Point(10, 11)
        Me.FolderNameLabel.Name = "FolderNameLabel"
        Me.FolderNameLabel.Size = New System.Drawing.Size(69, 13)
        Me.FolderNameLabel.TabIndex = 55
        Me.FolderNameLabel.Text = "Search Path:"
        '
        'ShareOptionPanel
        '
        Me.OptionPanel.Controls.Add(Me.BothRadio)
        Me.OptionPanel.Controls.Add(Me.ShareRadio)
        Me.OptionPanel.Controls.Add(Me.NtfsRadio)
        Me.OptionPanel.Controls.Add(Me.OptionLabel)
        Me.OptionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OptionPanel.Location = New System.Drawing.Point(0, 167)
        Me.OptionPanel.Name = "ShareOptionPanel"
        Me.OptionPanel.Size = New System.Drawing.Size(441, 26)
        Me.OptionPanel.TabIndex = 69
        '
        'RadBoth
        '
        Me.BothRadio.AutoSize = True
        Me.BothRadio.Location = New System.Drawing.Point(267, 5)
        Me.BothRadio.Name = "RadBoth"
        Me.BothRadio.Size = New System.Drawing.Size(47, 17)
        Me.BothRadio.TabIndex = 66
        Me.BothRadio.Text = "Both"
        Me.BothRadio.UseVisualStyleBackColor = True
        '
        'RadShare
        '
        Me.ShareRadio.AutoSize = True
        Me.ShareRadio.Location = New System.Drawing.Point(173, 5)
        Me.ShareRadio.Name = "RadShare"
        Me.ShareRadio.Size = New System.Drawing.Size(76, 17)
        Me.ShareRadio.TabIndex = 65
        Me.ShareRadio.Text = "S&hare only"
        Me.ShareRadio.UseVisualStyleBackColor = True
        '
        'RadNTFS
        '
        Me.NtfsRadio.AutoSize = True
        Me.NtfsRadio.Checked = True
        Me.NtfsRadio.Location = New System.Drawing.Point(84, 5)
        Me.NtfsRadio.Name = "RadNTFS"
        Me.NtfsRadio.Size = New System.Drawing.Size(73, 17)
        Me.NtfsRadio.TabIndex = 64
        Me.NtfsRadio.TabStop = True
        Me.NtfsRadio.Text = "&NTFS only"
        Me.NtfsRadio.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.OptionLabel.AutoSize = True
        Me.OptionLabel.Location = New System.Drawing.Point(10, 8)
        Me.OptionLabel.Name = "Label2"
        Me.OptionLabel.Size = New System.Drawing.Size(65, 13)
        Me.OptionLabel.TabIndex = 63
        Me.OptionLabel.Text = "Permission :"
        '
        'ContextMenupanel
        '
        Me.ToolbarPanel.Controls.Add(Me.ShareToolStrip)
        Me.ToolbarPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolbarPanel.Location = New System.Drawing.Point(0, 193)
        Me.ToolbarPanel.Name = "ContextMenupanel"
        Me.ToolbarPanel.Size = New System.Drawing.Size(441, 29)
        Me.ToolbarPanel.TabIndex = 17
        '
        'ShareToolstrip
        '
        Me.ShareToolStrip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShareToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ShareToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CredentialButton, Me.StatusLabel})
        Me.ShareToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ShareToolStrip.Name = "ShareToolstrip"
        Me.ShareToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ShareToolStrip.Size = New System.Drawing.Size(441, 29)
        Me.ShareToolStrip.TabIndex = 71
        Me.ShareToolStrip.Text = "ToolStrip1"
        '
        'CredentialButton
        '
        Me.CredentialButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.CredentialButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CurrentContextItem, Me.DifferentContextItem})
        Me.CredentialButton.Image = CType(resources.GetObject("CredentialButton.Image"), System.Drawing.Image)
        Me.CredentialButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CredentialButton.Name = "CredentialButton"
        Me.CredentialButton.Size = New System.Drawing.Size(158, 26)
        Me.CredentialButton.Text = "Current Machine Credentials"
        '
        'currentcontextItem
        '
        Me.CurrentContextItem.Name = "currentcontextItem"
        Me.CurrentContextItem.Size = New System.Drawing.Size(204, 22)
        Me.CurrentContextItem.Text = "Current Machine Credentials"
        '
        'differentcontextItem
        '
        Me.DifferentContextItem.Name = "differentcontextItem"
        Me.DifferentContextItem.Size = New System.Drawing.Size(204, 22)
        Me.DifferentContextItem.Text = "Different Credentials..."
        '
        'ToolStripLabel1
        '
        Me.StatusLabel.Name = "ToolStripLabel1"
        Me.StatusLabel.Size = New System.Drawing.Size(122, 26)
        Me.StatusLabel.Text = "SharePoint Domain"
        '
        'BackgroundWorker1
        '
        Me.ScanWorker.WorkerReportsProgress = True
        Me.ScanWorker.WorkerSupportsCancellation = True
        '
        'ExternalMetadataFileSelectorDialog
        '
        Me.MetadataDialog.Multiselect = True
        Me.MetadataDialog.Title = "Select Metadata Files"
        '
        'FolderBrowserDialog
        '
        Me.FolderDialog.Description = "Select a Folder to migrate..."
        '
        'DataGridViewTextBoxColumn1
        '
        Me.NameColumn.HeaderText = "Context"
        Me.NameColumn.Name = "DataGridViewTextBoxColumn1"
        Me.NameColumn.Width = 474
        '
        'PermissionDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(441, 287)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PermissionDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select the Permission Options to Migrate"
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.BrowsePanel.ResumeLayout(False)
        Me.BrowsePanel.PerformLayout()
        Me.OptionPanel.ResumeLayout(False)
        Me.OptionPanel.PerformLayout()
        Me.ToolbarPanel.ResumeLayout(False)
        Me.ToolbarPanel.PerformLayout()
        Me.ShareToolStrip.ResumeLayout(False)
        Me.ShareToolStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents ScanWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents MetadataDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents NameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HeaderGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ContextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolbarPanel As System.Windows.Forms.Panel
    Friend WithEvents ShareToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents CredentialButton As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents CurrentContextItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DifferentContextItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BrowsePanel As System.Windows.Forms.Panel
    Friend WithEvents OptionPanel As System.Windows.Forms.Panel
    Friend WithEvents BothRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ShareRadio As System.Windows.Forms.RadioButton
    Friend WithEvents NtfsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents OptionLabel As System.Windows.Forms.Label
    Friend WithEvents SourceTreeView As System.Windows.Forms.TreeView
    Friend WithEvents SourcePathBox As System.Windows.Forms.TextBox
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents FolderNameLabel As System.Windows.Forms.Label
    Friend WithEvents IconImages As System.Windows.Forms.ImageList
End Class
End Namespace
