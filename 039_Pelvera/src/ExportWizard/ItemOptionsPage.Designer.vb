Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ItemOptionsPage
    Inherits WizardViews.WizardPageBase

    'ItemOptionsPage overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ItemOptionsPage))
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.ReferenceTemplatePanel = New System.Windows.Forms.Panel()
        Me.ReferenceTemplateLabel = New System.Windows.Forms.Label()
        Me.ReferenceTemplateComboBox = New System.Windows.Forms.ComboBox()
        Me.BrowseTemplateButton = New System.Windows.Forms.Button()
        Me.ItemOptionsGroup = New System.Windows.Forms.GroupBox()
        Me.ItemGroupSeparator = New System.Windows.Forms.GroupBox()
        Me.AttachmentGroupSeparator = New System.Windows.Forms.GroupBox()
        Me.ReplaceExistingRadio = New System.Windows.Forms.RadioButton()
        Me.KeepExistingRadio = New System.Windows.Forms.RadioButton()
        Me.MergeExistingRadio = New System.Windows.Forms.RadioButton()
        Me.AttachmentPanel = New System.Windows.Forms.Panel()
        Me.InfoIconPictureBox = New System.Windows.Forms.PictureBox()
        Me.InsertFieldButton = New System.Windows.Forms.Button()
        Me.AlternateFileNameTextBox = New System.Windows.Forms.TextBox()
        Me.AlternateFileNameLabel = New System.Windows.Forms.Label()
        Me.IncludeAttachmentsRadio = New System.Windows.Forms.RadioButton()
        Me.SkipAttachmentsRadio = New System.Windows.Forms.RadioButton()
        Me.AttachmentHintLabel = New System.Windows.Forms.Label()
        Me.ExistingItemsRadio = New System.Windows.Forms.RadioButton()
        Me.SkipItemsRadio = New System.Windows.Forms.RadioButton()
        Me.ExistingItemsHintLabel = New System.Windows.Forms.Label()
        Me.ToolTipHelp = New System.Windows.Forms.ToolTip(Me.components)
        Me.BalloonToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.ReferenceTemplatePanel.SuspendLayout()
        Me.AttachmentPanel.SuspendLayout()
        CType(Me.InfoIconPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.DescriptionLabel)
        Me.MainPanel.Controls.Add(Me.ReferenceTemplatePanel)
        Me.MainPanel.Controls.Add(Me.ItemOptionsGroup)
        Me.MainPanel.Controls.Add(Me.ItemGroupSeparator)
        Me.MainPanel.Controls.Add(Me.AttachmentGroupSeparator)
        Me.MainPanel.Controls.Add(Me.ReplaceExistingRadio)
        Me.MainPanel.Controls.Add(Me.KeepExistingRadio)
        Me.MainPanel.Controls.Add(Me.MergeExistingRadio)
        Me.MainPanel.Controls.Add(Me.AttachmentPanel)
        Me.MainPanel.Controls.Add(Me.ExistingItemsRadio)
        Me.MainPanel.Controls.Add(Me.SkipItemsRadio)
        Me.MainPanel.Controls.Add(Me.ExistingItemsHintLabel)
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = resources.GetString("jgq.Name")
        Me.MainPanel.Size = New System.Drawing.Size(694, 322)
        Me.MainPanel.TabIndex = 3
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Location = New System.Drawing.Point(10, 125)
        Me.DescriptionLabel.Name = resources.GetString("H4IDlZ.Name")
        Me.DescriptionLabel.Size = New System.Drawing.Size(674, 42)
        Me.DescriptionLabel.TabIndex = 42
        Me.DescriptionLabel.Text = resources.GetString("H4IDlZ.Text")
        '
        'ReferenceTemplatePanel
        '
        Me.ReferenceTemplatePanel.Controls.Add(Me.ReferenceTemplateLabel)
        Me.ReferenceTemplatePanel.Controls.Add(Me.ReferenceTemplateComboBox)
        Me.ReferenceTemplatePanel.Controls.Add(Me.BrowseTemplateButton)
        Me.ReferenceTemplatePanel.Location = New System.Drawing.Point(428, 52)
        Me.ReferenceTemplatePanel.Name = resources.GetString("Wyyq9Z.Name")
        Me.ReferenceTemplatePanel.Size = New System.Drawing.Size(263, 57)
        Me.ReferenceTemplatePanel.TabIndex = 41
        '
        'ReferenceTemplateLabel
        '
        Me.ReferenceTemplateLabel.AutoSize = True
        Me.ReferenceTemplateLabel.Location = New System.Drawing.Point(2, 9)
        Me.ReferenceTemplateLabel.Name = resources.GetString("jgy.Name")
        Me.ReferenceTemplateLabel.Size = New System.Drawing.Size(114, 26)
        Me.ReferenceTemplateLabel.TabIndex = 8
        Me.ReferenceTemplateLabel.Text = resources.GetString("jgy.Text")
        '
        'ReferenceTemplateComboBox
        '
        Me.ReferenceTemplateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ReferenceTemplateComboBox.FormattingEnabled = True
        Me.ReferenceTemplateComboBox.Location = New System.Drawing.Point(122, 9)
        Me.ReferenceTemplateComboBox.Name = resources.GetString("QUjnSZ.Name")
        Me.ReferenceTemplateComboBox.Size = New System.Drawing.Size(107, 21)
        Me.ReferenceTemplateComboBox.TabIndex = 3
        '
        'BrowseTemplateButton
        '
        Me.BrowseTemplateButton.Font = New System.Drawing.Font(resources.GetString("jgz.Font"), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseTemplateButton.Location = New System.Drawing.Point(234, 8)
        Me.BrowseTemplateButton.Name = resources.GetString("jgz.Name")
        Me.BrowseTemplateButton.Size = New System.Drawing.Size(28, 23)
        Me.BrowseTemplateButton.TabIndex = 4
        Me.BrowseTemplateButton.Text = resources.GetString("jgz.Text")
        Me.BrowseTemplateButton.UseVisualStyleBackColor = True
        '
        'ItemOptionsGroup
        '
        Me.ItemOptionsGroup.Location = New System.Drawing.Point(388, 116)
        Me.ItemOptionsGroup.Name = resources.GetString("HURfx.Name")
        Me.ItemOptionsGroup.Size = New System.Drawing.Size(35, 2)
        Me.ItemOptionsGroup.TabIndex = 17
        Me.ItemOptionsGroup.TabStop = False
        '
        'ItemGroupSeparator
        '
        Me.ItemGroupSeparator.Location = New System.Drawing.Point(422, 39)
        Me.ItemGroupSeparator.Name = resources.GetString("HURfW.Name")
        Me.ItemGroupSeparator.Size = New System.Drawing.Size(2, 81)
        Me.ItemGroupSeparator.TabIndex = 16
        Me.ItemGroupSeparator.TabStop = False
        '
        'AttachmentGroupSeparator
        '
        Me.AttachmentGroupSeparator.Location = New System.Drawing.Point(389, 44)
        Me.AttachmentGroupSeparator.Name = resources.GetString("HURfw.Name")
        Me.AttachmentGroupSeparator.Size = New System.Drawing.Size(35, 2)
        Me.AttachmentGroupSeparator.TabIndex = 15
        Me.AttachmentGroupSeparator.TabStop = False
        '
        'ReplaceExistingRadio
        '
        Me.ReplaceExistingRadio.AutoSize = True
        Me.ReplaceExistingRadio.Location = New System.Drawing.Point(13, 47)
        Me.ReplaceExistingRadio.Name = resources.GetString("JC1RPZ.Name")
        Me.ReplaceExistingRadio.Size = New System.Drawing.Size(297, 17)
        Me.ReplaceExistingRadio.TabIndex = 0
        Me.ReplaceExistingRadio.Text = resources.GetString("JC1RPZ.Text")
        Me.ReplaceExistingRadio.UseVisualStyleBackColor = True
        '
        'KeepExistingRadio
        '
        Me.KeepExistingRadio.AutoSize = True
        Me.KeepExistingRadio.Location = New System.Drawing.Point(13, 71)
        Me.KeepExistingRadio.Name = resources.GetString("jha.Name")
        Me.KeepExistingRadio.Size = New System.Drawing.Size(226, 17)
        Me.KeepExistingRadio.TabIndex = 2
        Me.KeepExistingRadio.Text = resources.GetString("jha.Text")
        Me.KeepExistingRadio.UseVisualStyleBackColor = True
        '
        'MergeExistingRadio
        '
        Me.MergeExistingRadio.AutoSize = True
        Me.MergeExistingRadio.Location = New System.Drawing.Point(13, 94)
        Me.MergeExistingRadio.Name = resources.GetString("eL30F.Name")
        Me.MergeExistingRadio.Size = New System.Drawing.Size(402, 17)
        Me.MergeExistingRadio.TabIndex = 1
        Me.MergeExistingRadio.Text = resources.GetString("eL30F.Text")
        Me.MergeExistingRadio.UseVisualStyleBackColor = True
        '
        'AttachmentPanel
        '
        Me.AttachmentPanel.Controls.Add(Me.InfoIconPictureBox)
        Me.AttachmentPanel.Controls.Add(Me.InsertFieldButton)
        Me.AttachmentPanel.Controls.Add(Me.AlternateFileNameTextBox)
        Me.AttachmentPanel.Controls.Add(Me.AlternateFileNameLabel)
        Me.AttachmentPanel.Controls.Add(Me.IncludeAttachmentsRadio)
        Me.AttachmentPanel.Controls.Add(Me.SkipAttachmentsRadio)
        Me.AttachmentPanel.Controls.Add(Me.AttachmentHintLabel)
        Me.AttachmentPanel.Location = New System.Drawing.Point(0, 180)
        Me.AttachmentPanel.Name = resources.GetString("jgt.Name")
        Me.AttachmentPanel.Size = New System.Drawing.Size(688, 76)
        Me.AttachmentPanel.TabIndex = 6
        '
        'InfoIconPictureBox
        '
        Me.InfoIconPictureBox.Location = New System.Drawing.Point(543, 23)
        Me.InfoIconPictureBox.Name = resources.GetString("oWA49Z.Name")
        Me.InfoIconPictureBox.Size = New System.Drawing.Size(16, 16)
        Me.InfoIconPictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.InfoIconPictureBox.TabIndex = 39
        Me.InfoIconPictureBox.TabStop = False
        Me.ToolTipHelp.SetToolTip(Me.InfoIconPictureBox, resources.GetString("oWA49Z.ToolTip"))
        '
        'InsertFieldButton
        '
        Me.InsertFieldButton.Location = New System.Drawing.Point(510, 20)
        Me.InsertFieldButton.Name = resources.GetString("jgv.Name")
        Me.InsertFieldButton.Size = New System.Drawing.Size(27, 23)
        Me.InsertFieldButton.TabIndex = 7
        Me.InsertFieldButton.Text = resources.GetString("jgv.Text")
        Me.InsertFieldButton.UseVisualStyleBackColor = True
        '
        'AlternateFileNameTextBox
        '
        Me.AlternateFileNameTextBox.Location = New System.Drawing.Point(303, 22)
        Me.AlternateFileNameTextBox.Name = resources.GetString("MHTNzZ.Name")
        Me.AlternateFileNameTextBox.Size = New System.Drawing.Size(201, 20)
        Me.AlternateFileNameTextBox.TabIndex = 6
        '
        'AlternateFileNameLabel
        '
        Me.AlternateFileNameLabel.AutoSize = True
        Me.AlternateFileNameLabel.Location = New System.Drawing.Point(158, 25)
        Me.AlternateFileNameLabel.Name = resources.GetString("jgw.Name")
        Me.AlternateFileNameLabel.Size = New System.Drawing.Size(139, 13)
        Me.AlternateFileNameLabel.TabIndex = 5
        Me.AlternateFileNameLabel.Text = resources.GetString("jgw.Text")
        '
        'IncludeAttachmentsRadio
        '
        Me.IncludeAttachmentsRadio.AutoSize = True
        Me.IncludeAttachmentsRadio.Checked = True
        Me.IncludeAttachmentsRadio.Location = New System.Drawing.Point(13, 23)
        Me.IncludeAttachmentsRadio.Name = resources.GetString("jgu.Name")
        Me.IncludeAttachmentsRadio.Size = New System.Drawing.Size(138, 17)
        Me.IncludeAttachmentsRadio.TabIndex = 1
        Me.IncludeAttachmentsRadio.TabStop = True
        Me.IncludeAttachmentsRadio.Text = resources.GetString("jgu.Text")
        Me.IncludeAttachmentsRadio.UseVisualStyleBackColor = True
        '
        'SkipAttachmentsRadio
        '
        Me.SkipAttachmentsRadio.AutoSize = True
        Me.SkipAttachmentsRadio.Location = New System.Drawing.Point(13, 46)
        Me.SkipAttachmentsRadio.Name = resources.GetString("DiPfMZ.Name")
        Me.SkipAttachmentsRadio.Size = New System.Drawing.Size(155, 17)
        Me.SkipAttachmentsRadio.TabIndex = 2
        Me.SkipAttachmentsRadio.Text = resources.GetString("DiPfMZ.Text")
        Me.SkipAttachmentsRadio.UseVisualStyleBackColor = True
        '
        'AttachmentHintLabel
        '
        Me.AttachmentHintLabel.AutoSize = True
        Me.AttachmentHintLabel.Font = New System.Drawing.Font(resources.GetString("H4rfmZ.Font"), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AttachmentHintLabel.Location = New System.Drawing.Point(2, 4)
        Me.AttachmentHintLabel.Name = resources.GetString("H4rfmZ.Name")
        Me.AttachmentHintLabel.Size = New System.Drawing.Size(373, 13)
        Me.AttachmentHintLabel.TabIndex = 0
        Me.AttachmentHintLabel.Text = resources.GetString("H4rfmZ.Text")
        '
        'ExistingItemsRadio
        '
        Me.ExistingItemsRadio.AutoSize = True
        Me.ExistingItemsRadio.Location = New System.Drawing.Point(262, 342)
        Me.ExistingItemsRadio.Name = resources.GetString("jgr.Name")
        Me.ExistingItemsRadio.Size = New System.Drawing.Size(328, 17)
        Me.ExistingItemsRadio.TabIndex = 2
        Me.ExistingItemsRadio.Text = resources.GetString("jgr.Text")
        Me.ExistingItemsRadio.UseVisualStyleBackColor = True
        '
        'SkipItemsRadio
        '
        Me.SkipItemsRadio.AutoSize = True
        Me.SkipItemsRadio.Checked = True
        Me.SkipItemsRadio.Location = New System.Drawing.Point(13, 24)
        Me.SkipItemsRadio.Name = resources.GetString("jgs.Name")
        Me.SkipItemsRadio.Size = New System.Drawing.Size(150, 17)
        Me.SkipItemsRadio.TabIndex = 1
        Me.SkipItemsRadio.TabStop = True
        Me.SkipItemsRadio.Text = resources.GetString("jgs.Text")
        Me.SkipItemsRadio.UseVisualStyleBackColor = True
        '
        'ExistingItemsHintLabel
        '
        Me.ExistingItemsHintLabel.AutoSize = True
        Me.ExistingItemsHintLabel.Location = New System.Drawing.Point(1, 3)
        Me.ExistingItemsHintLabel.Name = resources.GetString("H5dioZ.Name")
        Me.ExistingItemsHintLabel.Size = New System.Drawing.Size(250, 13)
        Me.ExistingItemsHintLabel.TabIndex = 0
        Me.ExistingItemsHintLabel.Text = resources.GetString("H5dioZ.Text")
        '
        'ToolTipHelp
        '
        Me.ToolTipHelp.AutoPopDelay = 10000
        Me.ToolTipHelp.InitialDelay = 100
        Me.ToolTipHelp.IsBalloon = True
        Me.ToolTipHelp.ReshowDelay = 100
        Me.ToolTipHelp.ShowAlways = True
        Me.ToolTipHelp.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.ToolTipHelp.ToolTipTitle = "Information"
        '
        'BalloonToolTip
        '
        Me.BalloonToolTip.AutoPopDelay = 5000
        Me.BalloonToolTip.InitialDelay = 100
        Me.BalloonToolTip.IsBalloon = True
        Me.BalloonToolTip.ReshowDelay = 100
        Me.BalloonToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.BalloonToolTip.ToolTipTitle = "Error"
        '
        'ItemOptionsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainPanel)
        Me.BackgroundLayoutName = Nothing
        Me.Name = "TemplateMapperItems"
        Me.Size = New System.Drawing.Size(694, 335)
        Me.Text = resources.GetString("$this.Text")
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        Me.ReferenceTemplatePanel.ResumeLayout(False)
        Me.ReferenceTemplatePanel.PerformLayout()
        Me.AttachmentPanel.ResumeLayout(False)
        Me.AttachmentPanel.PerformLayout()
        CType(Me.InfoIconPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents MergeExistingRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ReplaceExistingRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ExistingItemsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SkipItemsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ExistingItemsHintLabel As System.Windows.Forms.Label
    Friend WithEvents AttachmentPanel As System.Windows.Forms.Panel
    Friend WithEvents AttachmentHintLabel As System.Windows.Forms.Label
    Friend WithEvents IncludeAttachmentsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SkipAttachmentsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents InsertFieldButton As System.Windows.Forms.Button
    Friend WithEvents AlternateFileNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AlternateFileNameLabel As System.Windows.Forms.Label
    Friend WithEvents ToolTipHelp As System.Windows.Forms.ToolTip
    Friend WithEvents InfoIconPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ReferenceTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents ReferenceTemplateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents BrowseTemplateButton As System.Windows.Forms.Button
    Friend WithEvents KeepExistingRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ItemOptionsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ItemGroupSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents AttachmentGroupSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents BalloonToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ReferenceTemplatePanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label

End Class
End Namespace
