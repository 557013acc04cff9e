Imports App.Wizard

Namespace Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SharePointConnectForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SharePointConnectForm))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblAction = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.SeparatorBox = New System.Windows.Forms.GroupBox
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.ContentPanel = New System.Windows.Forms.Panel
        Me.SpToolStrip = New System.Windows.Forms.ToolStrip
        Me.CredentialButton = New System.Windows.Forms.ToolStripSplitButton
        Me.CurrentContextItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DifferentContextItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusLabel = New System.Windows.Forms.ToolStripLabel
        Me.UrlPanel = New System.Windows.Forms.Panel
        Me.SiteUrlBox = New System.Windows.Forms.TextBox
        Me.FileNameLabel = New System.Windows.Forms.Label
        Me.FileWorker = New System.ComponentModel.BackgroundWorker
        Me.MetadataFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.FolderDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.MiniToolStrip = New System.Windows.Forms.ToolStrip
        Me.PathColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.SpToolStrip.SuspendLayout()
        Me.UrlPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(279, 6)
        Me.btnCancel.Name = Strings2.csl()
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = Strings2.csm()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.Location = New System.Drawing.Point(199, 6)
        Me.btnOK.Name = Strings2.csn()
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = Strings2.dnt()
        '
        'lblAction
        '
        Me.lblAction.Location = New System.Drawing.Point(6, 8)
        Me.lblAction.Name = Strings2.cph()
        Me.lblAction.Size = New System.Drawing.Size(348, 15)
        Me.lblAction.TabIndex = 0
        Me.lblAction.Text = Strings2.dnu()
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.SeparatorBox)
        Me.BannerPanel.Controls.Add(Me.lblAction)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = Strings2.csq()
        Me.BannerPanel.Size = New System.Drawing.Size(362, 32)
        Me.BannerPanel.TabIndex = 1
        '
        'SeparatorBox
        '
        Me.SeparatorBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SeparatorBox.Location = New System.Drawing.Point(0, 30)
        Me.SeparatorBox.Name = Strings2.г()
        Me.SeparatorBox.Size = New System.Drawing.Size(362, 2)
        Me.SeparatorBox.TabIndex = 33
        Me.SeparatorBox.TabStop = False
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.btnCancel)
        Me.ActionPanel.Controls.Add(Me.btnOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 91)
        Me.ActionPanel.Name = Strings2.cro()
        Me.ActionPanel.Size = New System.Drawing.Size(362, 33)
        Me.ActionPanel.TabIndex = 0
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.SpToolStrip)
        Me.ContentPanel.Controls.Add(Me.UrlPanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 32)
        Me.ContentPanel.Name = Strings2.csr()
        Me.ContentPanel.Size = New System.Drawing.Size(362, 59)
        Me.ContentPanel.TabIndex = 2
        '
        'SpToolStrip
        '
        Me.SpToolStrip.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SpToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.SpToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CredentialButton, Me.StatusLabel})
        Me.SpToolStrip.Location = New System.Drawing.Point(0, 34)
        Me.SpToolStrip.Name = Strings2.dod()
        Me.SpToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.SpToolStrip.Size = New System.Drawing.Size(362, 25)
        Me.SpToolStrip.TabIndex = 84
        Me.SpToolStrip.Text = Strings2.έ()
        '
        'CredentialButton
        '
        Me.CredentialButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.CredentialButton.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CurrentContextItem, Me.DifferentContextItem})
        Me.CredentialButton.Image = Global.My.Resources.Resources.user_icon
        Me.CredentialButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.CredentialButton.Name = Strings2.doe()
        Me.CredentialButton.Size = New System.Drawing.Size(158, 22)
        Me.CredentialButton.Text = Strings2.dny()
        '
        'CurrentContextItem
        '
        Me.CurrentContextItem.Name = Strings2.dof()
        Me.CurrentContextItem.Size = New System.Drawing.Size(204, 22)
        Me.CurrentContextItem.Text = Strings2.dny()
        '
        'DifferentContextItem
        '
        Me.DifferentContextItem.Name = Strings2.dog()
        Me.DifferentContextItem.Size = New System.Drawing.Size(204, 22)
        Me.DifferentContextItem.Text = Strings2.dob()
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = Strings2.ckz()
        Me.StatusLabel.Size = New System.Drawing.Size(133, 22)
        Me.StatusLabel.Text = Strings2.doh()
        '
        'UrlPanel
        '
        Me.UrlPanel.Controls.Add(Me.SiteUrlBox)
        Me.UrlPanel.Controls.Add(Me.FileNameLabel)
        Me.UrlPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.UrlPanel.Font = New System.Drawing.Font(Strings2.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UrlPanel.Location = New System.Drawing.Point(0, 0)
        Me.UrlPanel.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.UrlPanel.Name = Strings2.ҝ()
        Me.UrlPanel.Size = New System.Drawing.Size(362, 27)
        Me.UrlPanel.TabIndex = 83
        '
        'SiteUrlBox
        '
        Me.SiteUrlBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SiteUrlBox.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.SiteUrlBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.HistoryList
        Me.SiteUrlBox.BackColor = System.Drawing.SystemColors.Window
        Me.SiteUrlBox.Location = New System.Drawing.Point(98, 3)
        Me.SiteUrlBox.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.SiteUrlBox.Name = Strings2.dpc()
        Me.SiteUrlBox.Size = New System.Drawing.Size(256, 21)
        Me.SiteUrlBox.TabIndex = 6
        '
        'FileNameLabel
        '
        Me.FileNameLabel.AutoSize = True
        Me.FileNameLabel.Location = New System.Drawing.Point(2, 6)
        Me.FileNameLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.FileNameLabel.Name = Strings2.dok()
        Me.FileNameLabel.Size = New System.Drawing.Size(91, 13)
        Me.FileNameLabel.TabIndex = 0
        Me.FileNameLabel.Text = Strings2.dpd()
        '
        'FileWorker
        '
        Me.FileWorker.WorkerReportsProgress = True
        Me.FileWorker.WorkerSupportsCancellation = True
        '
        'MetadataFileDialog
        '
        Me.MetadataFileDialog.Multiselect = True
        Me.MetadataFileDialog.Title = Strings2.Β()
        '
        'FolderDialog
        '
        Me.FolderDialog.Description = Strings2.dom()
        '
        'MiniToolStrip
        '
        Me.MiniToolStrip.AutoSize = False
        Me.MiniToolStrip.CanOverflow = False
        Me.MiniToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.MiniToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MiniToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MiniToolStrip.Name = Strings2.Ї()
        Me.MiniToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MiniToolStrip.Size = New System.Drawing.Size(443, 29)
        Me.MiniToolStrip.TabIndex = 70
        '
        'PathColumn
        '
        Me.PathColumn.HeaderText = Strings2.don()
        Me.PathColumn.Name = Strings2.cpn()
        Me.PathColumn.Width = 474
        '
        'SharePointConnectForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(362, 124)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Font = New System.Drawing.Font(Strings2.Ι(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject(Strings2.cth()), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Strings2.dox()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = Strings2.dop()
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.ContentPanel.PerformLayout()
        Me.SpToolStrip.ResumeLayout(False)
        Me.SpToolStrip.PerformLayout()
        Me.UrlPanel.ResumeLayout(False)
        Me.UrlPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnCancel As System.Windows.Forms.Button
    Private WithEvents btnOK As System.Windows.Forms.Button
    Private WithEvents lblAction As System.Windows.Forms.Label
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents FileWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents MetadataFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents PathColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SeparatorBox As System.Windows.Forms.GroupBox
    Friend WithEvents ContextColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MiniToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents UrlPanel As System.Windows.Forms.Panel
    Friend WithEvents SiteUrlBox As System.Windows.Forms.TextBox
    Friend WithEvents FileNameLabel As System.Windows.Forms.Label
    Friend WithEvents SpToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents CredentialButton As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents CurrentContextItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DifferentContextItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripLabel

End Class
End Namespace
