Namespace App.Export.Ui
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MigrationItemPage
    Inherits WizardFramework.WizardPageBase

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
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MigrationItemPage))
        Me.MainPanel = New Panel()
        Me.ItemOptionsPanel = New Panel()
        Me.ExistingItemsLabel = New Label()
        Me.HintLabel = New Label()
        Me.ReplaceExistingRadio = New RadioButton()
        Me.EditButton = New Button()
        Me.KeepExistingRadio = New RadioButton()
        Me.AttachmentPanel = New Panel()
        Me.MigrationOrderLabel = New Label()
        Me.SkipWarningIcon = New PictureBox()
        Me.LinkWarningIcon = New PictureBox()
        Me.MigrationOrderComboBox = New ComboBox()
        Me.InsertFieldButton = New Button()
        Me.AttachmentColumnComboBox = New ComboBox()
        Me.AlternateFileNameTextBox = New TextBox()
        Me.AlternateFileNameLabel = New Label()
        Me.AttachmentColumnLabel = New Label()
        Me.LinkAttachmentsRadio = New RadioButton()
        Me.ReferenceAttachmentsRadio = New RadioButton()
        Me.EmbedAttachmentsRadio = New RadioButton()
        Me.SkipAttachmentsRadio = New RadioButton()
        Me.AttachmentHeaderLabel = New Label()
        Me.UpdateItemRadio = New RadioButton()
        Me.CreateItemRadio = New RadioButton()
        Me.ItemActionLabel = New Label()
        Me.HelpToolTip = New ToolTip(components)
        Me.MainPanel.SuspendLayout()
        Me.ItemOptionsPanel.SuspendLayout()
        Me.AttachmentPanel.SuspendLayout()
        CType(Me.SkipWarningIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LinkWarningIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ItemOptionsPanel)
        Me.MainPanel.Controls.Add(Me.AttachmentPanel)
        Me.MainPanel.Controls.Add(Me.UpdateItemRadio)
        Me.MainPanel.Controls.Add(Me.CreateItemRadio)
        Me.MainPanel.Controls.Add(Me.ItemActionLabel)
        Me.MainPanel.Dock = DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = "pnlPageContainer1"
        Me.MainPanel.Size = New System.Drawing.Size(694, 335)
        Me.MainPanel.TabIndex = 3
        '
        'ItemOptionsPanel
        '
        Me.ItemOptionsPanel.Controls.Add(Me.ExistingItemsLabel)
        Me.ItemOptionsPanel.Controls.Add(Me.HintLabel)
        Me.ItemOptionsPanel.Controls.Add(Me.ReplaceExistingRadio)
        Me.ItemOptionsPanel.Controls.Add(Me.EditButton)
        Me.ItemOptionsPanel.Controls.Add(Me.KeepExistingRadio)
        Me.ItemOptionsPanel.Location = New System.Drawing.Point(57, 71)
        Me.ItemOptionsPanel.Name = "pnlItemActionOptions"
        Me.ItemOptionsPanel.Size = New System.Drawing.Size(397, 85)
        Me.ItemOptionsPanel.TabIndex = 29
        '
        'ExistingItemsLabel
        '
        Me.ExistingItemsLabel.AutoSize = True
        Me.ExistingItemsLabel.Location = New System.Drawing.Point(3, 4)
        Me.ExistingItemsLabel.Name = "lblItemSettings"
        Me.ExistingItemsLabel.Size = New System.Drawing.Size(348, 13)
        Me.ExistingItemsLabel.TabIndex = 22
        Me.ExistingItemsLabel.Text = "Item Settings"
        '
        'HintLabel
        '
        Me.HintLabel.AutoSize = True
        Me.HintLabel.Location = New System.Drawing.Point(3, 56)
        Me.HintLabel.Name = "lblMatchBy"
        Me.HintLabel.Size = New System.Drawing.Size(168, 13)
        Me.HintLabel.TabIndex = 26
        Me.HintLabel.Text = "Matching Action Column Value"
        '
        'ReplaceExistingRadio
        '
        Me.ReplaceExistingRadio.AutoSize = True
        Me.ReplaceExistingRadio.Location = New System.Drawing.Point(25, 24)
        Me.ReplaceExistingRadio.Name = "rdExistingItemSettingsOnly"
        Me.ReplaceExistingRadio.Size = New System.Drawing.Size(145, 17)
        Me.ReplaceExistingRadio.TabIndex = 10
        Me.ReplaceExistingRadio.Text = "Update Existing Items"
        Me.ReplaceExistingRadio.UseVisualStyleBackColor = True
        '
        'EditButton
        '
        Me.EditButton.Location = New System.Drawing.Point(180, 50)
        Me.EditButton.Name = "btnConfigure"
        Me.EditButton.Size = New System.Drawing.Size(82, 25)
        Me.EditButton.TabIndex = 13
        Me.EditButton.Text = "Configure..."
        Me.EditButton.UseVisualStyleBackColor = True
        '
        'KeepExistingRadio
        '
        Me.KeepExistingRadio.AutoSize = True
        Me.KeepExistingRadio.Checked = True
        Me.KeepExistingRadio.Location = New System.Drawing.Point(216, 24)
        Me.KeepExistingRadio.Name = "rdConditionalExistingItemSettings"
        Me.KeepExistingRadio.Size = New System.Drawing.Size(118, 17)
        Me.KeepExistingRadio.TabIndex = 11
        Me.KeepExistingRadio.TabStop = True
        Me.KeepExistingRadio.Text = "Update if Different"
        Me.KeepExistingRadio.UseVisualStyleBackColor = True
        '
        'AttachmentPanel
        '
        Me.AttachmentPanel.Controls.Add(Me.MigrationOrderLabel)
        Me.AttachmentPanel.Controls.Add(Me.SkipWarningIcon)
        Me.AttachmentPanel.Controls.Add(Me.LinkWarningIcon)
        Me.AttachmentPanel.Controls.Add(Me.MigrationOrderComboBox)
        Me.AttachmentPanel.Controls.Add(Me.InsertFieldButton)
        Me.AttachmentPanel.Controls.Add(Me.AttachmentColumnComboBox)
        Me.AttachmentPanel.Controls.Add(Me.AlternateFileNameTextBox)
        Me.AttachmentPanel.Controls.Add(Me.AlternateFileNameLabel)
        Me.AttachmentPanel.Controls.Add(Me.AttachmentColumnLabel)
        Me.AttachmentPanel.Controls.Add(Me.LinkAttachmentsRadio)
        Me.AttachmentPanel.Controls.Add(Me.ReferenceAttachmentsRadio)
        Me.AttachmentPanel.Controls.Add(Me.EmbedAttachmentsRadio)
        Me.AttachmentPanel.Controls.Add(Me.SkipAttachmentsRadio)
        Me.AttachmentPanel.Controls.Add(Me.AttachmentHeaderLabel)
        Me.AttachmentPanel.Dock = DockStyle.Bottom
        Me.AttachmentPanel.Location = New System.Drawing.Point(0, 176)
        Me.AttachmentPanel.Name = "Panel1"
        Me.AttachmentPanel.Size = New System.Drawing.Size(694, 159)
        Me.AttachmentPanel.TabIndex = 27
        '
        'MigrationOrderLabel
        '
        Me.MigrationOrderLabel.AutoSize = True
        Me.MigrationOrderLabel.Location = New System.Drawing.Point(41, 135)
        Me.MigrationOrderLabel.Name = "lblAlternative1"
        Me.MigrationOrderLabel.Size = New System.Drawing.Size(105, 13)
        Me.MigrationOrderLabel.TabIndex = 40
        Me.MigrationOrderLabel.Text = "When no file is found"
        '
        'SkipWarningIcon
        '
        Me.SkipWarningIcon.Location = New System.Drawing.Point(567, 76)
        Me.SkipWarningIcon.Name = "PictureBox1"
        Me.SkipWarningIcon.Size = New System.Drawing.Size(16, 16)
        Me.SkipWarningIcon.SizeMode = PictureBoxSizeMode.StretchImage
        Me.SkipWarningIcon.TabIndex = 39
        Me.SkipWarningIcon.TabStop = False
        Me.HelpToolTip.SetToolTip(Me.SkipWarningIcon, "Refer the template for a list of preset variables.")
        '
        'LinkWarningIcon
        '
        Me.LinkWarningIcon.Location = New System.Drawing.Point(538, 135)
        Me.LinkWarningIcon.Name = "pictureBox2"
        Me.LinkWarningIcon.Size = New System.Drawing.Size(16, 16)
        Me.LinkWarningIcon.SizeMode = PictureBoxSizeMode.StretchImage
        Me.LinkWarningIcon.TabIndex = 38
        Me.LinkWarningIcon.TabStop = False
        Me.HelpToolTip.SetToolTip(Me.LinkWarningIcon, resources.GetString("pictureBox2.ToolTip"))
        '
        'MigrationOrderComboBox
        '
        Me.MigrationOrderComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me.MigrationOrderComboBox.FormattingEnabled = True
        Me.MigrationOrderComboBox.Items.AddRange(New Object() {"Oldest File", "Latest File"})
        Me.MigrationOrderComboBox.Location = New System.Drawing.Point(256, 132)
        Me.MigrationOrderComboBox.Name = "cmbMatchAgainst"
        Me.MigrationOrderComboBox.Size = New System.Drawing.Size(276, 21)
        Me.MigrationOrderComboBox.TabIndex = 37
        '
        'InsertFieldButton
        '
        Me.InsertFieldButton.Location = New System.Drawing.Point(534, 74)
        Me.InsertFieldButton.Name = "btnBrowse"
        Me.InsertFieldButton.Size = New System.Drawing.Size(27, 23)
        Me.InsertFieldButton.TabIndex = 36
        Me.InsertFieldButton.Text = "..."
        Me.InsertFieldButton.UseVisualStyleBackColor = True
        '
        'AttachmentColumnComboBox
        '
        Me.AttachmentColumnComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        Me.AttachmentColumnComboBox.FormattingEnabled = True
        Me.AttachmentColumnComboBox.Items.AddRange(New Object() {"<None>"})
        Me.AttachmentColumnComboBox.Location = New System.Drawing.Point(256, 104)
        Me.AttachmentColumnComboBox.Name = "cmbForeignKey"
        Me.AttachmentColumnComboBox.Size = New System.Drawing.Size(276, 21)
        Me.AttachmentColumnComboBox.TabIndex = 35
        '
        'AlternateFileNameTextBox
        '
        Me.AlternateFileNameTextBox.Location = New System.Drawing.Point(256, 76)
        Me.AlternateFileNameTextBox.Name = "txtFolderName"
        Me.AlternateFileNameTextBox.Size = New System.Drawing.Size(276, 20)
        Me.AlternateFileNameTextBox.TabIndex = 35
        '
        'AlternateFileNameLabel
        '
        Me.AlternateFileNameLabel.AutoSize = True
        Me.AlternateFileNameLabel.Location = New System.Drawing.Point(43, 78)
        Me.AlternateFileNameLabel.Name = "lblFolderNameFormat"
        Me.AlternateFileNameLabel.Size = New System.Drawing.Size(115, 13)
        Me.AlternateFileNameLabel.TabIndex = 34
        Me.AlternateFileNameLabel.Text = "Default file name format"
        '
        'AttachmentColumnLabel
        '
        Me.AttachmentColumnLabel.AutoSize = True
        Me.AttachmentColumnLabel.Location = New System.Drawing.Point(41, 107)
        Me.AttachmentColumnLabel.Name = "lblMatchAgainst"
        Me.AttachmentColumnLabel.Size = New System.Drawing.Size(186, 13)
        Me.AttachmentColumnLabel.TabIndex = 34
        Me.AttachmentColumnLabel.Text = "Existing file matching the following field"
        '
        'LinkAttachmentsRadio
        '
        Me.LinkAttachmentsRadio.AutoSize = True
        Me.LinkAttachmentsRadio.Location = New System.Drawing.Point(285, 51)
        Me.LinkAttachmentsRadio.Name = "rdKeepExistingFile"
        Me.LinkAttachmentsRadio.Size = New System.Drawing.Size(233, 17)
        Me.LinkAttachmentsRadio.TabIndex = 32
        Me.LinkAttachmentsRadio.Text = "Keep Existing Version and add new version"
        Me.LinkAttachmentsRadio.UseVisualStyleBackColor = True
        '
        'ReferenceAttachmentsRadio
        '
        Me.ReferenceAttachmentsRadio.AutoSize = True
        Me.ReferenceAttachmentsRadio.Location = New System.Drawing.Point(44, 51)
        Me.ReferenceAttachmentsRadio.Name = "rdUpdateFile"
        Me.ReferenceAttachmentsRadio.Size = New System.Drawing.Size(220, 17)
        Me.ReferenceAttachmentsRadio.TabIndex = 31
        Me.ReferenceAttachmentsRadio.Text = "Update Existing Version and add new one"
        Me.ReferenceAttachmentsRadio.UseVisualStyleBackColor = True
        '
        'EmbedAttachmentsRadio
        '
        Me.EmbedAttachmentsRadio.AutoSize = True
        Me.EmbedAttachmentsRadio.Checked = True
        Me.EmbedAttachmentsRadio.Location = New System.Drawing.Point(44, 23)
        Me.EmbedAttachmentsRadio.Name = "rdMigrationAttachment"
        Me.EmbedAttachmentsRadio.Size = New System.Drawing.Size(138, 17)
        Me.EmbedAttachmentsRadio.TabIndex = 30
        Me.EmbedAttachmentsRadio.TabStop = True
        Me.EmbedAttachmentsRadio.Text = "Add 'New Version'"
        Me.EmbedAttachmentsRadio.UseVisualStyleBackColor = True
        '
        'SkipAttachmentsRadio
        '
        Me.SkipAttachmentsRadio.AutoSize = True
        Me.SkipAttachmentsRadio.Location = New System.Drawing.Point(286, 23)
        Me.SkipAttachmentsRadio.Name = "rdIncludeAttachmentDocuments"
        Me.SkipAttachmentsRadio.Size = New System.Drawing.Size(155, 17)
        Me.SkipAttachmentsRadio.TabIndex = 29
        Me.SkipAttachmentsRadio.Text = "Include File Attachments"
        Me.SkipAttachmentsRadio.UseVisualStyleBackColor = True
        '
        'AttachmentHeaderLabel
        '
        Me.AttachmentHeaderLabel.AutoSize = True
        Me.AttachmentHeaderLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AttachmentHeaderLabel.Location = New System.Drawing.Point(14, 4)
        Me.AttachmentHeaderLabel.Name = "rdNoAttachments"
        Me.AttachmentHeaderLabel.Size = New System.Drawing.Size(373, 13)
        Me.AttachmentHeaderLabel.TabIndex = 28
        Me.AttachmentHeaderLabel.Text = "Migration Settings for Attachments of 'Document' Content Type:"
        '
        'UpdateItemRadio
        '
        Me.UpdateItemRadio.AutoSize = True
        Me.UpdateItemRadio.Location = New System.Drawing.Point(44, 47)
        Me.UpdateItemRadio.Name = "lblWSSAttachmentSettings"
        Me.UpdateItemRadio.Size = New System.Drawing.Size(174, 17)
        Me.UpdateItemRadio.TabIndex = 24
        Me.UpdateItemRadio.Text = "Add 'New Item' with Attachment"
        Me.UpdateItemRadio.UseVisualStyleBackColor = True
        '
        'CreateItemRadio
        '
        Me.CreateItemRadio.AutoSize = True
        Me.CreateItemRadio.Checked = True
        Me.CreateItemRadio.Location = New System.Drawing.Point(44, 19)
        Me.CreateItemRadio.Name = "rdExportOnlyNewItem"
        Me.CreateItemRadio.Size = New System.Drawing.Size(298, 17)
        Me.CreateItemRadio.TabIndex = 23
        Me.CreateItemRadio.TabStop = True
        Me.CreateItemRadio.Text = "Create New Items for all (Existing Items will not be matched)"
        Me.CreateItemRadio.UseVisualStyleBackColor = True
        '
        'ItemActionLabel
        '
        Me.ItemActionLabel.AutoSize = True
        Me.ItemActionLabel.Location = New System.Drawing.Point(14, 1)
        Me.ItemActionLabel.Name = "rdExportNewExistingItem"
        Me.ItemActionLabel.Size = New System.Drawing.Size(250, 13)
        Me.ItemActionLabel.TabIndex = 22
        Me.ItemActionLabel.Text = "Export to New and Existing Item (Matched Item)"
        '
        'HelpToolTip
        '
        Me.HelpToolTip.AutoPopDelay = 10000
        Me.HelpToolTip.InitialDelay = 100
        Me.HelpToolTip.IsBalloon = True
        Me.HelpToolTip.ReshowDelay = 100
        Me.HelpToolTip.ShowAlways = True
        Me.HelpToolTip.ToolTipIcon = ToolTipIcon.Info
        Me.HelpToolTip.ToolTipTitle = "Information"
        '
        'MigrationItemPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainPanel)
        Me.FinishButtonKey = resources.GetString("$this.FinishButtonKey")
        Me.Name = "ExportMigrationOptionsPage"
        Me.Size = New System.Drawing.Size(694, 335)
        Me.ToolTipText = resources.GetString("$this.ToolTipText")
        Me.MainPanel.ResumeLayout(False)
        Me.MainPanel.PerformLayout()
        Me.ItemOptionsPanel.ResumeLayout(False)
        Me.ItemOptionsPanel.PerformLayout()
        Me.AttachmentPanel.ResumeLayout(False)
        Me.AttachmentPanel.PerformLayout()
        CType(Me.SkipWarningIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LinkWarningIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents EditButton As System.Windows.Forms.Button
    Friend WithEvents KeepExistingRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ReplaceExistingRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ItemActionLabel As Label
    Friend WithEvents CreateItemRadio As RadioButton
    Friend WithEvents HintLabel As Label
    Friend WithEvents ExistingItemsLabel As Label
    Friend WithEvents LinkAttachmentsRadio As RadioButton
    Friend WithEvents ReferenceAttachmentsRadio As RadioButton
    Friend WithEvents SkipAttachmentsRadio As RadioButton
    Friend WithEvents AttachmentHeaderLabel As Label
    Friend WithEvents EmbedAttachmentsRadio As RadioButton
    Friend WithEvents AttachmentColumnComboBox As ComboBox
    Friend WithEvents AttachmentColumnLabel As Label
    Friend WithEvents InsertFieldButton As Button
    Friend WithEvents AlternateFileNameTextBox As TextBox
    Friend WithEvents AlternateFileNameLabel As Label
    Friend WithEvents HelpToolTip As ToolTip
    Friend WithEvents ItemOptionsPanel As Panel
    Friend WithEvents MigrationOrderComboBox As ComboBox
    Friend WithEvents LinkWarningIcon As PictureBox
    Friend WithEvents SkipWarningIcon As PictureBox
    Friend WithEvents UpdateItemRadio As RadioButton
    Friend WithEvents AttachmentPanel As System.Windows.Forms.Panel
    Friend WithEvents MigrationOrderLabel As System.Windows.Forms.Label

End Class
End Namespace
