Namespace MetadataViewer
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FolderImportDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FolderImportDialog))
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.BottomGroupBox = New System.Windows.Forms.GroupBox()
        Me.CreateTopLevelFolderPanelControl = New System.Windows.Forms.Panel()
        Me.FolderDescriptionPictureBox = New System.Windows.Forms.PictureBox()
        Me.YesToCreateOption = New System.Windows.Forms.RadioButton()
        Me.NoToCreateOption = New System.Windows.Forms.RadioButton()
        Me.CreateTopLevelFolderLabel = New System.Windows.Forms.Label()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.HeaderPanelControl = New System.Windows.Forms.Panel()
        Me.HeaderGroupBox = New System.Windows.Forms.GroupBox()
        Me.BalloonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.FolderTraversalOptionPanel = New System.Windows.Forms.Panel()
        Me.FolderTraversalLabel = New System.Windows.Forms.Label()
        Me.ImportFullStructureOption = New System.Windows.Forms.RadioButton()
        Me.ImportTopLevelOnlyOption = New System.Windows.Forms.RadioButton()
        Me.IgnoreStructureOption = New System.Windows.Forms.RadioButton()
        Me.ImportSubFoldersOnlyOption = New System.Windows.Forms.RadioButton()
        Me.OptionsPanel = New System.Windows.Forms.Panel()
        Me.ConflictPanel = New System.Windows.Forms.Panel()
        Me.ConflictLabel = New System.Windows.Forms.Label()
        Me.SkipOption = New System.Windows.Forms.RadioButton()
        Me.MergeOption = New System.Windows.Forms.RadioButton()
        Me.ReplaceOption = New System.Windows.Forms.RadioButton()
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.ActionPanel.SuspendLayout()
        Me.CreateTopLevelFolderPanelControl.SuspendLayout()
        CType(Me.FolderDescriptionPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HeaderPanelControl.SuspendLayout()
        Me.FolderTraversalOptionPanel.SuspendLayout()
        Me.OptionsPanel.SuspendLayout()
        Me.ConflictPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(353, 6)
        Me.CloseButton.Name = Resources2.Strings2.GetCloseButtonName()
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = Resources2.Strings2.GetCancelButtonText()
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(272, 6)
        Me.OkButton.Name = Resources2.Strings2.GetOkButtonName()
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = Resources2.Strings2.GetOkButtonText()
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.BottomGroupBox)
        Me.ActionPanel.Controls.Add(Me.OkButton)
        Me.ActionPanel.Controls.Add(Me.CloseButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 227)
        Me.ActionPanel.Name = Resources2.Strings2.GetActionPanelName()
        Me.ActionPanel.Size = New System.Drawing.Size(431, 33)
        Me.ActionPanel.TabIndex = 2
        '
        'BottomGroupBox
        '
        Me.BottomGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.BottomGroupBox.Location = New System.Drawing.Point(0, 0)
        Me.BottomGroupBox.Name = Resources2.Strings2.GetBannerSeparatorName()
        Me.BottomGroupBox.Size = New System.Drawing.Size(431, 2)
        Me.BottomGroupBox.TabIndex = 2
        Me.BottomGroupBox.TabStop = False
        '
        'CreateTopLevelFolderPanelControl
        '
        Me.CreateTopLevelFolderPanelControl.Controls.Add(Me.FolderDescriptionPictureBox)
        Me.CreateTopLevelFolderPanelControl.Location = New System.Drawing.Point(512, 3)
        Me.CreateTopLevelFolderPanelControl.Name = Resources2.Strings2.GetCreateTopLevelFolderPanelName()
        Me.CreateTopLevelFolderPanelControl.Size = New System.Drawing.Size(10, 23)
        Me.CreateTopLevelFolderPanelControl.TabIndex = 8
        '
        'FolderDescriptionPictureBox
        '
        Me.FolderDescriptionPictureBox.Location = New System.Drawing.Point(99, 2)
        Me.FolderDescriptionPictureBox.Name = Resources2.Strings2.GetFolderDescriptionPictureBoxName()
        Me.FolderDescriptionPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.FolderDescriptionPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.FolderDescriptionPictureBox.TabIndex = 20
        Me.FolderDescriptionPictureBox.TabStop = False
        Me.BalloonToolTip.SetToolTip(Me.FolderDescriptionPictureBox, resources.GetString(Resources2.Strings2.GetFolderDescriptionToolTipKey()))
        '
        'YesToCreateOption
        '
        Me.YesToCreateOption.AutoSize = True
        Me.YesToCreateOption.Location = New System.Drawing.Point(324, 9)
        Me.YesToCreateOption.Name = Resources2.Strings2.GetYesToCreateOptionName()
        Me.YesToCreateOption.Size = New System.Drawing.Size(42, 17)
        Me.YesToCreateOption.TabIndex = 0
        Me.YesToCreateOption.Text = Resources2.Strings2.GetYesText()
        Me.YesToCreateOption.UseVisualStyleBackColor = True
        '
        'NoToCreateOption
        '
        Me.NoToCreateOption.AutoSize = True
        Me.NoToCreateOption.Checked = True
        Me.NoToCreateOption.Location = New System.Drawing.Point(373, 9)
        Me.NoToCreateOption.Name = Resources2.Strings2.GetNoToCreateOptionName()
        Me.NoToCreateOption.Size = New System.Drawing.Size(38, 17)
        Me.NoToCreateOption.TabIndex = 1
        Me.NoToCreateOption.TabStop = True
        Me.NoToCreateOption.Text = Resources2.Strings2.GetNoText()
        Me.NoToCreateOption.UseVisualStyleBackColor = True
        '
        'CreateTopLevelFolderLabel
        '
        Me.CreateTopLevelFolderLabel.AutoSize = True
        Me.CreateTopLevelFolderLabel.Location = New System.Drawing.Point(3, 11)
        Me.CreateTopLevelFolderLabel.Name = Resources2.Strings2.GetCreateTopLevelFolderLabelName()
        Me.CreateTopLevelFolderLabel.Size = New System.Drawing.Size(315, 13)
        Me.CreateTopLevelFolderLabel.TabIndex = 7
        Me.CreateTopLevelFolderLabel.Text = Resources2.Strings2.GetCreateTopLevelFolderLabelText()
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = Resources2.Strings2.GetBannerLabelName()
        Me.BannerLabel.Size = New System.Drawing.Size(454, 33)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = Resources2.Strings2.GetBannerLabelText()
        '
        'HeaderPanelControl
        '
        Me.HeaderPanelControl.Controls.Add(Me.HeaderGroupBox)
        Me.HeaderPanelControl.Controls.Add(Me.BannerLabel)
        Me.HeaderPanelControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanelControl.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPanelControl.Name = Resources2.Strings2.GetHeaderPanelName()
        Me.HeaderPanelControl.Size = New System.Drawing.Size(431, 40)
        Me.HeaderPanelControl.TabIndex = 0
        '
        'HeaderGroupBox
        '
        Me.HeaderGroupBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HeaderGroupBox.Location = New System.Drawing.Point(0, 38)
        Me.HeaderGroupBox.Name = Resources2.Strings2.GetActionSeparatorName()
        Me.HeaderGroupBox.Size = New System.Drawing.Size(431, 2)
        Me.HeaderGroupBox.TabIndex = 5
        Me.HeaderGroupBox.TabStop = False
        '
        'FolderTraversalOptionPanel
        '
        Me.FolderTraversalOptionPanel.Controls.Add(Me.ConflictPanel)
        Me.FolderTraversalOptionPanel.Controls.Add(Me.FolderTraversalLabel)
        Me.FolderTraversalOptionPanel.Controls.Add(Me.ImportFullStructureOption)
        Me.FolderTraversalOptionPanel.Controls.Add(Me.ImportTopLevelOnlyOption)
        Me.FolderTraversalOptionPanel.Controls.Add(Me.IgnoreStructureOption)
        Me.FolderTraversalOptionPanel.Controls.Add(Me.ImportSubFoldersOnlyOption)
        Me.FolderTraversalOptionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FolderTraversalOptionPanel.Location = New System.Drawing.Point(0, 44)
        Me.FolderTraversalOptionPanel.Name = Resources2.Strings2.GetFolderTraversalOptionPanelName()
        Me.FolderTraversalOptionPanel.Size = New System.Drawing.Size(431, 143)
        Me.FolderTraversalOptionPanel.TabIndex = 3
        '
        'FolderTraversalLabel
        '
        Me.FolderTraversalLabel.AutoSize = True
        Me.FolderTraversalLabel.Location = New System.Drawing.Point(6, 4)
        Me.FolderTraversalLabel.Name = Resources2.Strings2.GetFolderTraversalLabelName()
        Me.FolderTraversalLabel.Size = New System.Drawing.Size(124, 13)
        Me.FolderTraversalLabel.TabIndex = 0
        Me.FolderTraversalLabel.Text = Resources2.Strings2.GetFolderTraversalLabelText()
        '
        'ImportFullStructureOption
        '
        Me.ImportFullStructureOption.AutoSize = True
        Me.ImportFullStructureOption.Location = New System.Drawing.Point(31, 23)
        Me.ImportFullStructureOption.Name = Resources2.Strings2.GetImportFullStructureOptionName()
        Me.ImportFullStructureOption.Size = New System.Drawing.Size(398, 17)
        Me.ImportFullStructureOption.TabIndex = 1
        Me.ImportFullStructureOption.Text = Resources2.Strings2.GetImportFullStructureOptionText()
        Me.ImportFullStructureOption.UseVisualStyleBackColor = True
        '
        'ImportTopLevelOnlyOption
        '
        Me.ImportTopLevelOnlyOption.Location = New System.Drawing.Point(31, 51)
        Me.ImportTopLevelOnlyOption.Name = Resources2.Strings2.GetImportTopLevelOnlyOptionName()
        Me.ImportTopLevelOnlyOption.Size = New System.Drawing.Size(397, 17)
        Me.ImportTopLevelOnlyOption.TabIndex = 2
        Me.ImportTopLevelOnlyOption.Text = Resources2.Strings2.GetImportTopLevelOnlyOptionText()
        Me.ImportTopLevelOnlyOption.UseVisualStyleBackColor = True
        '
        'IgnoreStructureOption
        '
        Me.IgnoreStructureOption.Location = New System.Drawing.Point(31, 102)
        Me.IgnoreStructureOption.Name = Resources2.Strings2.GetIgnoreStructureOptionName()
        Me.IgnoreStructureOption.Size = New System.Drawing.Size(397, 33)
        Me.IgnoreStructureOption.TabIndex = 4
        Me.IgnoreStructureOption.Text = Resources2.Strings2.GetIgnoreStructureOptionText()
        Me.IgnoreStructureOption.UseVisualStyleBackColor = True
        '
        'ImportSubFoldersOnlyOption
        '
        Me.ImportSubFoldersOnlyOption.Location = New System.Drawing.Point(31, 79)
        Me.ImportSubFoldersOnlyOption.Name = Resources2.Strings2.GetImportSubFoldersOnlyOptionName()
        Me.ImportSubFoldersOnlyOption.Size = New System.Drawing.Size(397, 17)
        Me.ImportSubFoldersOnlyOption.TabIndex = 3
        Me.ImportSubFoldersOnlyOption.Text = Resources2.Strings2.GetImportSubFoldersOnlyOptionText()
        Me.ImportSubFoldersOnlyOption.UseVisualStyleBackColor = True
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Controls.Add(Me.YesToCreateOption)
        Me.OptionsPanel.Controls.Add(Me.NoToCreateOption)
        Me.OptionsPanel.Controls.Add(Me.CreateTopLevelFolderPanelControl)
        Me.OptionsPanel.Controls.Add(Me.CreateTopLevelFolderLabel)
        Me.OptionsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.OptionsPanel.Location = New System.Drawing.Point(0, 0)
        Me.OptionsPanel.Name = Resources2.Strings2.GetOptionsPanelName()
        Me.OptionsPanel.Size = New System.Drawing.Size(431, 56)
        Me.OptionsPanel.TabIndex = 9
        '
        'ConflictPanel
        '
        Me.ConflictPanel.Controls.Add(Me.ConflictLabel)
        Me.ConflictPanel.Controls.Add(Me.SkipOption)
        Me.ConflictPanel.Controls.Add(Me.MergeOption)
        Me.ConflictPanel.Controls.Add(Me.ReplaceOption)
        Me.ConflictPanel.Location = New System.Drawing.Point(9, 151)
        Me.ConflictPanel.Name = Resources2.Strings2.GetConflictPanelName()
        Me.ConflictPanel.Size = New System.Drawing.Size(416, 58)
        Me.ConflictPanel.TabIndex = 11
        Me.ConflictPanel.Visible = False
        '
        'ConflictLabel
        '
        Me.ConflictLabel.AutoSize = True
        Me.ConflictLabel.Location = New System.Drawing.Point(6, 12)
        Me.ConflictLabel.Name = Resources2.Strings2.GetTypeLabelName()
        Me.ConflictLabel.Size = New System.Drawing.Size(321, 13)
        Me.ConflictLabel.TabIndex = 3
        Me.ConflictLabel.Text = Resources2.Strings2.GetConflictLabelText()
        '
        'SkipOption
        '
        Me.SkipOption.AutoSize = True
        Me.SkipOption.Location = New System.Drawing.Point(237, 35)
        Me.SkipOption.Name = Resources2.Strings2.GetSkipOptionName()
        Me.SkipOption.Size = New System.Drawing.Size(44, 17)
        Me.SkipOption.TabIndex = 2
        Me.SkipOption.TabStop = True
        Me.SkipOption.Text = Resources2.Strings2.GetSkipText()
        Me.SkipOption.UseVisualStyleBackColor = True
        '
        'MergeOption
        '
        Me.MergeOption.AutoSize = True
        Me.MergeOption.Location = New System.Drawing.Point(291, 35)
        Me.MergeOption.Name = Resources2.Strings2.GetMergeOptionName()
        Me.MergeOption.Size = New System.Drawing.Size(55, 17)
        Me.MergeOption.TabIndex = 1
        Me.MergeOption.TabStop = True
        Me.MergeOption.Text = Resources2.Strings2.GetMergeText()
        Me.MergeOption.UseVisualStyleBackColor = True
        '
        'ReplaceOption
        '
        Me.ReplaceOption.AutoSize = True
        Me.ReplaceOption.Location = New System.Drawing.Point(354, 35)
        Me.ReplaceOption.Name = Resources2.Strings2.GetReplaceOptionName()
        Me.ReplaceOption.Size = New System.Drawing.Size(63, 17)
        Me.ReplaceOption.TabIndex = 0
        Me.ReplaceOption.TabStop = True
        Me.ReplaceOption.Text = Resources2.Strings2.GetReplaceText()
        Me.ReplaceOption.UseVisualStyleBackColor = True
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.FolderTraversalOptionPanel)
        Me.ContentPanel.Controls.Add(Me.OptionsPanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 40)
        Me.ContentPanel.Name = Resources2.Strings2.GetContentPanelName()
        Me.ContentPanel.Size = New System.Drawing.Size(431, 187)
        Me.ContentPanel.TabIndex = 10
        '
        'FolderImportDialog
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(431, 260)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.HeaderPanelControl)
        Me.Font = New System.Drawing.Font(Resources2.Strings2.GetDialogFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = Resources2.Strings2.GetFolderImportDialogName()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = Resources2.Strings2.GetFolderImportDialogText()
        Me.ActionPanel.ResumeLayout(False)
        Me.CreateTopLevelFolderPanelControl.ResumeLayout(False)
        CType(Me.FolderDescriptionPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HeaderPanelControl.ResumeLayout(False)
        Me.FolderTraversalOptionPanel.ResumeLayout(False)
        Me.FolderTraversalOptionPanel.PerformLayout()
        Me.OptionsPanel.ResumeLayout(False)
        Me.OptionsPanel.PerformLayout()
        Me.ConflictPanel.ResumeLayout(False)
        Me.ConflictPanel.PerformLayout()
        Me.ContentPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents HeaderPanelControl As System.Windows.Forms.Panel
    Friend WithEvents BalloonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents CreateTopLevelFolderPanelControl As System.Windows.Forms.Panel
    Friend WithEvents YesToCreateOption As System.Windows.Forms.RadioButton
    Friend WithEvents NoToCreateOption As System.Windows.Forms.RadioButton
    Friend WithEvents FolderDescriptionPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents CreateTopLevelFolderLabel As System.Windows.Forms.Label
    Friend WithEvents BottomGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents FolderTraversalOptionPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderTraversalLabel As System.Windows.Forms.Label
    Friend WithEvents ImportFullStructureOption As System.Windows.Forms.RadioButton
    Friend WithEvents ImportTopLevelOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents IgnoreStructureOption As System.Windows.Forms.RadioButton
    Friend WithEvents ImportSubFoldersOnlyOption As System.Windows.Forms.RadioButton
    Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents HeaderGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents ConflictPanel As System.Windows.Forms.Panel
    Friend WithEvents ConflictLabel As System.Windows.Forms.Label
    Friend WithEvents SkipOption As System.Windows.Forms.RadioButton
    Friend WithEvents MergeOption As System.Windows.Forms.RadioButton
    Friend WithEvents ReplaceOption As System.Windows.Forms.RadioButton
End Class
End Namespace
