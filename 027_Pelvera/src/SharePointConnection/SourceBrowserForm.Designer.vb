Imports TaskWizard

Namespace SharePointConnection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SourceBrowserForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SourceBrowserForm))
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.DetailPanel = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.SourceTreeView = New System.Windows.Forms.TreeView
        Me.imgSource = New System.Windows.Forms.ImageList(Me.components)
        Me.SourcePathTextBox = New System.Windows.Forms.TextBox
        Me.AddButton = New System.Windows.Forms.Button
        Me.FolderNameLabel = New System.Windows.Forms.Label
        Me.optionPanel = New System.Windows.Forms.Panel
        Me.RadBoth = New System.Windows.Forms.RadioButton
        Me.RadShare = New System.Windows.Forms.RadioButton
        Me.RadNTFS = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.ShareToolstrip = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ToolstripButton = New System.Windows.Forms.ToolStripDropDownButton
        Me.UseCurrentlyLoggedOnUserItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UseDifferentContextItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker
        Me.ExternalMetadataFileSelectorDialog = New System.Windows.Forms.OpenFileDialog
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.DetailPanel.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.optionPanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ShareToolstrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(358, 6)
        Me.cmdCancel.Name = UiText.cxl()
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = UiText.cxm()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(278, 6)
        Me.cmdOK.Name = UiText.cxn()
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = UiText.dtj()
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 8)
        Me.BannerLabel.Name = UiText.ctd()
        Me.BannerLabel.Size = New System.Drawing.Size(348, 15)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = UiText.duh()
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.GroupBox2)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = UiText.cxq()
        Me.BannerPanel.Size = New System.Drawing.Size(441, 32)
        Me.BannerPanel.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox2.Location = New System.Drawing.Point(0, 30)
        Me.GroupBox2.Name = UiText.О()
        Me.GroupBox2.Size = New System.Drawing.Size(441, 2)
        Me.GroupBox2.TabIndex = 33
        Me.GroupBox2.TabStop = False
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 254)
        Me.ActionPanel.Name = UiText.cxr()
        Me.ActionPanel.Size = New System.Drawing.Size(441, 33)
        Me.ActionPanel.TabIndex = 0
        '
        'DetailPanel
        '
        Me.DetailPanel.Controls.Add(Me.Panel1)
        Me.DetailPanel.Controls.Add(Me.optionPanel)
        Me.DetailPanel.Controls.Add(Me.Panel2)
        Me.DetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailPanel.Location = New System.Drawing.Point(0, 32)
        Me.DetailPanel.Name = UiText.cxs()
        Me.DetailPanel.Size = New System.Drawing.Size(441, 222)
        Me.DetailPanel.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.SourceTreeView)
        Me.Panel1.Controls.Add(Me.SourcePathTextBox)
        Me.Panel1.Controls.Add(Me.AddButton)
        Me.Panel1.Controls.Add(Me.FolderNameLabel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = UiText.Λ()
        Me.Panel1.Size = New System.Drawing.Size(441, 167)
        Me.Panel1.TabIndex = 70
        '
        'SourceTreeView
        '
        Me.SourceTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourceTreeView.CheckBoxes = True
        Me.SourceTreeView.HideSelection = False
        Me.SourceTreeView.ImageIndex = 0
        Me.SourceTreeView.ImageList = Me.imgSource
        Me.SourceTreeView.ItemHeight = 16
        Me.SourceTreeView.Location = New System.Drawing.Point(84, 35)
        Me.SourceTreeView.Name = UiText.djk()
        Me.SourceTreeView.SelectedImageIndex = 0
        Me.SourceTreeView.ShowLines = False
        Me.SourceTreeView.Size = New System.Drawing.Size(308, 126)
        Me.SourceTreeView.TabIndex = 58
        '
        'imgSource
        '
        Me.imgSource.ImageStream = CType(resources.GetObject(UiText.djd()), System.Windows.Forms.ImageListStreamer)
        Me.imgSource.TransparentColor = System.Drawing.Color.Transparent
        Me.imgSource.Images.SetKeyName(0, UiText.dfa())
        Me.imgSource.Images.SetKeyName(1, UiText.dec())
        Me.imgSource.Images.SetKeyName(2, UiText.dhm())
        Me.imgSource.Images.SetKeyName(3, UiText.dee())
        Me.imgSource.Images.SetKeyName(4, UiText.dje())
        Me.imgSource.Images.SetKeyName(5, UiText.dgm())
        Me.imgSource.Images.SetKeyName(6, UiText.deb())
        '
        'SourcePathTextBox
        '
        Me.SourcePathTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SourcePathTextBox.Location = New System.Drawing.Point(84, 8)
        Me.SourcePathTextBox.MaxLength = 100
        Me.SourcePathTextBox.Name = UiText.djr()
        Me.SourcePathTextBox.Size = New System.Drawing.Size(308, 21)
        Me.SourcePathTextBox.TabIndex = 56
        '
        'AddButton
        '
        Me.AddButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.AddButton.Enabled = False
        Me.AddButton.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.AddButton.Image = CType(resources.GetObject(UiText.dui()), System.Drawing.Image)
        Me.AddButton.Location = New System.Drawing.Point(398, 4)
        Me.AddButton.Name = UiText.cth()
        Me.AddButton.Size = New System.Drawing.Size(31, 26)
        Me.AddButton.TabIndex = 57
        Me.AddButton.UseVisualStyleBackColor = True
        '
        'FolderNameLabel
        '
        Me.FolderNameLabel.AutoSize = True
        Me.FolderNameLabel.Location = New System.Drawing.Point(10, 11)
        Me.FolderNameLabel.Name = UiText.duj()
        Me.FolderNameLabel.Size = New System.Drawing.Size(69, 13)
        Me.FolderNameLabel.TabIndex = 55
        Me.FolderNameLabel.Text = UiText.duk()
        '
        'optionPanel
        '
        Me.optionPanel.Controls.Add(Me.RadBoth)
        Me.optionPanel.Controls.Add(Me.RadShare)
        Me.optionPanel.Controls.Add(Me.RadNTFS)
        Me.optionPanel.Controls.Add(Me.Label2)
        Me.optionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.optionPanel.Location = New System.Drawing.Point(0, 167)
        Me.optionPanel.Name = UiText.dul()
        Me.optionPanel.Size = New System.Drawing.Size(441, 26)
        Me.optionPanel.TabIndex = 69
        '
        'RadBoth
        '
        Me.RadBoth.AutoSize = True
        Me.RadBoth.Location = New System.Drawing.Point(267, 5)
        Me.RadBoth.Name = UiText.dum()
        Me.RadBoth.Size = New System.Drawing.Size(47, 17)
        Me.RadBoth.TabIndex = 66
        Me.RadBoth.Text = UiText.dun()
        Me.RadBoth.UseVisualStyleBackColor = True
        '
        'RadShare
        '
        Me.RadShare.AutoSize = True
        Me.RadShare.Location = New System.Drawing.Point(173, 5)
        Me.RadShare.Name = UiText.duo()
        Me.RadShare.Size = New System.Drawing.Size(76, 17)
        Me.RadShare.TabIndex = 65
        Me.RadShare.Text = UiText.dup()
        Me.RadShare.UseVisualStyleBackColor = True
        '
        'RadNTFS
        '
        Me.RadNTFS.AutoSize = True
        Me.RadNTFS.Checked = True
        Me.RadNTFS.Location = New System.Drawing.Point(84, 5)
        Me.RadNTFS.Name = UiText.duq()
        Me.RadNTFS.Size = New System.Drawing.Size(73, 17)
        Me.RadNTFS.TabIndex = 64
        Me.RadNTFS.TabStop = True
        Me.RadNTFS.Text = UiText.dur()
        Me.RadNTFS.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 8)
        Me.Label2.Name = UiText.cop()
        Me.Label2.Size = New System.Drawing.Size(65, 13)
        Me.Label2.TabIndex = 63
        Me.Label2.Text = UiText.dus()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ShareToolstrip)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 193)
        Me.Panel2.Name = UiText.Ε()
        Me.Panel2.Size = New System.Drawing.Size(441, 29)
        Me.Panel2.TabIndex = 17
        '
        'ShareToolstrip
        '
        Me.ShareToolstrip.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShareToolstrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ShareToolstrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.ToolstripButton})
        Me.ShareToolstrip.Location = New System.Drawing.Point(0, 0)
        Me.ShareToolstrip.Name = UiText.dut()
        Me.ShareToolstrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ShareToolstrip.Size = New System.Drawing.Size(441, 29)
        Me.ShareToolstrip.TabIndex = 71
        Me.ShareToolstrip.Text = UiText.ι()
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = UiText.κ()
        Me.ToolStripLabel1.Size = New System.Drawing.Size(128, 26)
        Me.ToolStripLabel1.Text = UiText.duu()
        '
        'ToolstripButton
        '
        Me.ToolstripButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolstripButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UseCurrentlyLoggedOnUserItem, Me.UseDifferentContextItem})
        Me.ToolstripButton.Image = Global.My.Resources.Resources.user_icon
        Me.ToolstripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolstripButton.Name = UiText.duv()
        Me.ToolstripButton.Size = New System.Drawing.Size(183, 26)
        Me.ToolstripButton.Text = UiText.Қ()
        '
        'UseCurrentlyLoggedOnUserItem
        '
        Me.UseCurrentlyLoggedOnUserItem.Name = UiText.duw()
        Me.UseCurrentlyLoggedOnUserItem.Size = New System.Drawing.Size(225, 22)
        Me.UseCurrentlyLoggedOnUserItem.Text = UiText.dux()
        '
        'UseDifferentContextItem
        '
        Me.UseDifferentContextItem.Name = UiText.duy()
        Me.UseDifferentContextItem.Size = New System.Drawing.Size(225, 22)
        Me.UseDifferentContextItem.Text = UiText.duz()
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'ExternalMetadataFileSelectorDialog
        '
        Me.ExternalMetadataFileSelectorDialog.Multiselect = True
        Me.ExternalMetadataFileSelectorDialog.Title = UiText.Γ()
        '
        'FolderBrowserDialog
        '
        Me.FolderBrowserDialog.Description = UiText.dtq()
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = UiText.dts()
        Me.DataGridViewTextBoxColumn1.Name = UiText.cua()
        Me.DataGridViewTextBoxColumn1.Width = 474
        '
        'SourceBrowserForm
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(441, 287)
        Me.Controls.Add(Me.DetailPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font(UiText.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject(UiText.cyi()), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = UiText.dva()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = UiText.dtu()
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.DetailPanel.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.optionPanel.ResumeLayout(False)
        Me.optionPanel.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ShareToolstrip.ResumeLayout(False)
        Me.ShareToolstrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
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
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ShareToolstrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents optionPanel As System.Windows.Forms.Panel
    Friend WithEvents RadBoth As System.Windows.Forms.RadioButton
    Friend WithEvents RadShare As System.Windows.Forms.RadioButton
    Friend WithEvents RadNTFS As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SourceTreeView As System.Windows.Forms.TreeView
    Friend WithEvents SourcePathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AddButton As System.Windows.Forms.Button
    Friend WithEvents FolderNameLabel As System.Windows.Forms.Label
    Friend WithEvents imgSource As System.Windows.Forms.ImageList
    Friend WithEvents ToolstripButton As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents UseCurrentlyLoggedOnUserItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UseDifferentContextItem As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace
