Namespace App.MetadataPages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TemplateSelectionPage
    Inherits WizardViews.WizardPageBase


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
        Me.TemplateFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ItemContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuItemPrimary = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuItemSecondary = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ContentPanel = New System.Windows.Forms.Panel()
        Me.PageHostPanel = New System.Windows.Forms.Panel()
        Me.BodyPanel = New System.Windows.Forms.Panel()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.AdvancedOptionsPanel = New System.Windows.Forms.Panel()
        Me.UserTemplatePanel = New System.Windows.Forms.Panel()
        Me.UserTemplateLabel = New System.Windows.Forms.Label()
        Me.UserTemplateTextBox = New System.Windows.Forms.TextBox()
        Me.UserTemplateCheckBox = New System.Windows.Forms.CheckBox()
        Me.UserTemplateFolderComboBox = New System.Windows.Forms.ComboBox()
        Me.DomainTemplateTextBox = New System.Windows.Forms.TextBox()
        Me.DomainTemplateCheckBox = New System.Windows.Forms.CheckBox()
        Me.DomainTemplateFolderComboBox = New System.Windows.Forms.ComboBox()
        Me.DomainTemplateHintLabel = New System.Windows.Forms.Label()
        Me.MetadataPanel = New System.Windows.Forms.Panel()
        Me.MetadataHintLabel = New System.Windows.Forms.Label()
        Me.MetadataLabel = New System.Windows.Forms.Label()
        Me.MetadataComboBox = New System.Windows.Forms.ComboBox()
        Me.FileTemplatePanel = New System.Windows.Forms.Panel()
        Me.FileTemplateHintLabel = New System.Windows.Forms.Label()
        Me.FileTemplateLabel = New System.Windows.Forms.Label()
        Me.UserTemplateComboBox = New System.Windows.Forms.ComboBox()
        Me.DomainTemplatePanel = New System.Windows.Forms.Panel()
        Me.DomainHintLabel = New System.Windows.Forms.Label()
        Me.DomainTemplateLabel = New System.Windows.Forms.Label()
        Me.DomainTemplateComboBox = New System.Windows.Forms.ComboBox()
        Me.TemplateSelectionPanel = New System.Windows.Forms.Panel()
        Me.TemplateNameHintLabel = New System.Windows.Forms.Label()
        Me.TemplateLabel = New System.Windows.Forms.Label()
        Me.ModeOptionsPanel = New System.Windows.Forms.Panel()
        Me.SeparateMetadataRadioButton = New System.Windows.Forms.RadioButton()
        Me.EmbeddedMetadataRadioButton = New System.Windows.Forms.RadioButton()
        Me.EditMappingButton = New System.Windows.Forms.Button()
        Me.TemplateComboBox = New System.Windows.Forms.ComboBox()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.AdvancedSettingsButton = New System.Windows.Forms.Button()
        Me.ApplyNoteLabel = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ItemContextMenu.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.PageHostPanel.SuspendLayout()
        Me.BodyPanel.SuspendLayout()
        Me.MainPanel.SuspendLayout()
        Me.AdvancedOptionsPanel.SuspendLayout()
        Me.UserTemplatePanel.SuspendLayout()
        Me.MetadataPanel.SuspendLayout()
        Me.FileTemplatePanel.SuspendLayout()
        Me.DomainTemplatePanel.SuspendLayout()
        Me.TemplateSelectionPanel.SuspendLayout()
        Me.ModeOptionsPanel.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TemplateFileDialog
        '
        Me.TemplateFileDialog.Filter = UiStrings.bim()
        Me.TemplateFileDialog.Title = UiStrings.bin()
        '
        'ItemContextMenu
        '
        Me.ItemContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextMenuItemPrimary, Me.ContextMenuItemSecondary})
        Me.ItemContextMenu.Name = UiStrings.bio()
        Me.ItemContextMenu.Size = New System.Drawing.Size(111, 48)
        '
        'ContextMenuItemPrimary
        '
        Me.ContextMenuItemPrimary.Name = UiStrings.bip()
        Me.ContextMenuItemPrimary.Size = New System.Drawing.Size(110, 22)
        Me.ContextMenuItemPrimary.Text = UiStrings.biq()
        '
        'ContextMenuItemSecondary
        '
        Me.ContextMenuItemSecondary.Name = UiStrings.bir()
        Me.ContextMenuItemSecondary.Size = New System.Drawing.Size(110, 22)
        Me.ContextMenuItemSecondary.Text = UiStrings.bis()
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.PageHostPanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContentPanel.Name = UiStrings.bit()
        Me.ContentPanel.Size = New System.Drawing.Size(650, 360)
        Me.ContentPanel.TabIndex = 64
        '
        'PageHostPanel
        '
        Me.PageHostPanel.Controls.Add(Me.BodyPanel)
        Me.PageHostPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PageHostPanel.Location = New System.Drawing.Point(0, 0)
        Me.PageHostPanel.Name = UiStrings.biu()
        Me.PageHostPanel.Size = New System.Drawing.Size(650, 360)
        Me.PageHostPanel.TabIndex = 78
        '
        'BodyPanel
        '
        Me.BodyPanel.Controls.Add(Me.MainPanel)
        Me.BodyPanel.Controls.Add(Me.ButtonPanel)
        Me.BodyPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BodyPanel.Font = New System.Drawing.Font(UiStrings.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BodyPanel.Location = New System.Drawing.Point(0, 0)
        Me.BodyPanel.Name = UiStrings.biw()
        Me.BodyPanel.Size = New System.Drawing.Size(650, 360)
        Me.BodyPanel.TabIndex = 74
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.AdvancedOptionsPanel)
        Me.MainPanel.Controls.Add(Me.MetadataPanel)
        Me.MainPanel.Controls.Add(Me.FileTemplatePanel)
        Me.MainPanel.Controls.Add(Me.DomainTemplatePanel)
        Me.MainPanel.Controls.Add(Me.TemplateSelectionPanel)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = UiStrings.bix()
        Me.MainPanel.Size = New System.Drawing.Size(650, 333)
        Me.MainPanel.TabIndex = 69
        '
        'AdvancedOptionsPanel
        '
        Me.AdvancedOptionsPanel.Controls.Add(Me.UserTemplatePanel)
        Me.AdvancedOptionsPanel.Controls.Add(Me.DomainTemplateTextBox)
        Me.AdvancedOptionsPanel.Controls.Add(Me.DomainTemplateCheckBox)
        Me.AdvancedOptionsPanel.Controls.Add(Me.DomainTemplateFolderComboBox)
        Me.AdvancedOptionsPanel.Controls.Add(Me.DomainTemplateHintLabel)
        Me.AdvancedOptionsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.AdvancedOptionsPanel.Location = New System.Drawing.Point(0, 156)
        Me.AdvancedOptionsPanel.Name = UiStrings.biy()
        Me.AdvancedOptionsPanel.Size = New System.Drawing.Size(650, 66)
        Me.AdvancedOptionsPanel.TabIndex = 84
        Me.AdvancedOptionsPanel.Visible = False
        '
        'UserTemplatePanel
        '
        Me.UserTemplatePanel.Controls.Add(Me.UserTemplateLabel)
        Me.UserTemplatePanel.Controls.Add(Me.UserTemplateTextBox)
        Me.UserTemplatePanel.Controls.Add(Me.UserTemplateCheckBox)
        Me.UserTemplatePanel.Controls.Add(Me.UserTemplateFolderComboBox)
        Me.UserTemplatePanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UserTemplatePanel.Location = New System.Drawing.Point(0, 36)
        Me.UserTemplatePanel.Name = UiStrings.biz()
        Me.UserTemplatePanel.Size = New System.Drawing.Size(650, 30)
        Me.UserTemplatePanel.TabIndex = 59
        '
        'UserTemplateLabel
        '
        Me.UserTemplateLabel.AutoSize = True
        Me.UserTemplateLabel.Font = New System.Drawing.Font(UiStrings.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserTemplateLabel.Location = New System.Drawing.Point(69, 9)
        Me.UserTemplateLabel.Name = UiStrings.bja()
        Me.UserTemplateLabel.Size = New System.Drawing.Size(104, 13)
        Me.UserTemplateLabel.TabIndex = 62
        Me.UserTemplateLabel.Text = UiStrings.bjb()
        '
        'UserTemplateTextBox
        '
        Me.UserTemplateTextBox.Enabled = False
        Me.UserTemplateTextBox.Location = New System.Drawing.Point(545, 5)
        Me.UserTemplateTextBox.Name = UiStrings.bjc()
        Me.UserTemplateTextBox.Size = New System.Drawing.Size(75, 21)
        Me.UserTemplateTextBox.TabIndex = 61
        Me.UserTemplateTextBox.Text = UiStrings.bjd()
        '
        'UserTemplateCheckBox
        '
        Me.UserTemplateCheckBox.AutoSize = True
        Me.UserTemplateCheckBox.Location = New System.Drawing.Point(349, 8)
        Me.UserTemplateCheckBox.Name = UiStrings.bje()
        Me.UserTemplateCheckBox.Size = New System.Drawing.Size(180, 17)
        Me.UserTemplateCheckBox.TabIndex = 63
        Me.UserTemplateCheckBox.Text = UiStrings.bjf()
        Me.UserTemplateCheckBox.UseVisualStyleBackColor = True
        '
        'UserTemplateFolderComboBox
        '
        Me.UserTemplateFolderComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UserTemplateFolderComboBox.FormattingEnabled = True
        Me.UserTemplateFolderComboBox.Location = New System.Drawing.Point(177, 5)
        Me.UserTemplateFolderComboBox.Name = UiStrings.bjg()
        Me.UserTemplateFolderComboBox.Size = New System.Drawing.Size(162, 21)
        Me.UserTemplateFolderComboBox.TabIndex = 60
        '
        'DomainTemplateTextBox
        '
        Me.DomainTemplateTextBox.Enabled = False
        Me.DomainTemplateTextBox.Location = New System.Drawing.Point(545, 9)
        Me.DomainTemplateTextBox.Name = UiStrings.bjh()
        Me.DomainTemplateTextBox.Size = New System.Drawing.Size(75, 21)
        Me.DomainTemplateTextBox.TabIndex = 54
        Me.DomainTemplateTextBox.Text = UiStrings.bjd()
        '
        'DomainTemplateCheckBox
        '
        Me.DomainTemplateCheckBox.AutoSize = True
        Me.DomainTemplateCheckBox.Location = New System.Drawing.Point(349, 11)
        Me.DomainTemplateCheckBox.Name = UiStrings.bji()
        Me.DomainTemplateCheckBox.Size = New System.Drawing.Size(194, 17)
        Me.DomainTemplateCheckBox.TabIndex = 60
        Me.DomainTemplateCheckBox.Text = UiStrings.bjj()
        Me.DomainTemplateCheckBox.UseVisualStyleBackColor = True
        '
        'DomainTemplateFolderComboBox
        '
        Me.DomainTemplateFolderComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DomainTemplateFolderComboBox.FormattingEnabled = True
        Me.DomainTemplateFolderComboBox.Location = New System.Drawing.Point(177, 9)
        Me.DomainTemplateFolderComboBox.Name = UiStrings.bjk()
        Me.DomainTemplateFolderComboBox.Size = New System.Drawing.Size(162, 21)
        Me.DomainTemplateFolderComboBox.TabIndex = 49
        '
        'DomainTemplateHintLabel
        '
        Me.DomainTemplateHintLabel.AutoSize = True
        Me.DomainTemplateHintLabel.Font = New System.Drawing.Font(UiStrings.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DomainTemplateHintLabel.Location = New System.Drawing.Point(55, 12)
        Me.DomainTemplateHintLabel.Name = UiStrings.bgb()
        Me.DomainTemplateHintLabel.Size = New System.Drawing.Size(118, 13)
        Me.DomainTemplateHintLabel.TabIndex = 0
        Me.DomainTemplateHintLabel.Text = UiStrings.bjl()
        '
        'MetadataPanel
        '
        Me.MetadataPanel.Controls.Add(Me.MetadataHintLabel)
        Me.MetadataPanel.Controls.Add(Me.MetadataLabel)
        Me.MetadataPanel.Controls.Add(Me.MetadataComboBox)
        Me.MetadataPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MetadataPanel.Location = New System.Drawing.Point(0, 126)
        Me.MetadataPanel.Name = UiStrings.bjm()
        Me.MetadataPanel.Size = New System.Drawing.Size(650, 30)
        Me.MetadataPanel.TabIndex = 83
        Me.MetadataPanel.Visible = False
        '
        'MetadataHintLabel
        '
        Me.MetadataHintLabel.AutoSize = True
        Me.MetadataHintLabel.Font = New System.Drawing.Font(UiStrings.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MetadataHintLabel.Location = New System.Drawing.Point(347, 8)
        Me.MetadataHintLabel.Name = UiStrings.bjn()
        Me.MetadataHintLabel.Size = New System.Drawing.Size(168, 13)
        Me.MetadataHintLabel.TabIndex = 52
        Me.MetadataHintLabel.Text = UiStrings.bjo()
        '
        'MetadataLabel
        '
        Me.MetadataLabel.AutoSize = True
        Me.MetadataLabel.Font = New System.Drawing.Font(UiStrings.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MetadataLabel.Location = New System.Drawing.Point(19, 8)
        Me.MetadataLabel.Name = UiStrings.bjp()
        Me.MetadataLabel.Size = New System.Drawing.Size(154, 13)
        Me.MetadataLabel.TabIndex = 2
        Me.MetadataLabel.Text = UiStrings.bjq()
        '
        'MetadataComboBox
        '
        Me.MetadataComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MetadataComboBox.FormattingEnabled = True
        Me.MetadataComboBox.Location = New System.Drawing.Point(177, 5)
        Me.MetadataComboBox.Name = UiStrings.bjr()
        Me.MetadataComboBox.Size = New System.Drawing.Size(162, 21)
        Me.MetadataComboBox.TabIndex = 3
        '
        'FileTemplatePanel
        '
        Me.FileTemplatePanel.Controls.Add(Me.FileTemplateHintLabel)
        Me.FileTemplatePanel.Controls.Add(Me.FileTemplateLabel)
        Me.FileTemplatePanel.Controls.Add(Me.UserTemplateComboBox)
        Me.FileTemplatePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FileTemplatePanel.Location = New System.Drawing.Point(0, 96)
        Me.FileTemplatePanel.Name = UiStrings.bjs()
        Me.FileTemplatePanel.Size = New System.Drawing.Size(650, 30)
        Me.FileTemplatePanel.TabIndex = 82
        '
        'FileTemplateHintLabel
        '
        Me.FileTemplateHintLabel.AutoSize = True
        Me.FileTemplateHintLabel.Font = New System.Drawing.Font(UiStrings.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileTemplateHintLabel.Location = New System.Drawing.Point(347, 6)
        Me.FileTemplateHintLabel.Name = UiStrings.bjt()
        Me.FileTemplateHintLabel.Size = New System.Drawing.Size(274, 13)
        Me.FileTemplateHintLabel.TabIndex = 51
        Me.FileTemplateHintLabel.Text = UiStrings.bju()
        '
        'FileTemplateLabel
        '
        Me.FileTemplateLabel.AutoSize = True
        Me.FileTemplateLabel.Font = New System.Drawing.Font(UiStrings.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileTemplateLabel.Location = New System.Drawing.Point(9, 6)
        Me.FileTemplateLabel.Name = UiStrings.bgh()
        Me.FileTemplateLabel.Size = New System.Drawing.Size(164, 13)
        Me.FileTemplateLabel.TabIndex = 50
        Me.FileTemplateLabel.Text = UiStrings.bjv()
        '
        'UserTemplateComboBox
        '
        Me.UserTemplateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UserTemplateComboBox.FormattingEnabled = True
        Me.UserTemplateComboBox.Location = New System.Drawing.Point(177, 3)
        Me.UserTemplateComboBox.Name = UiStrings.bjw()
        Me.UserTemplateComboBox.Size = New System.Drawing.Size(162, 21)
        Me.UserTemplateComboBox.TabIndex = 49
        '
        'DomainTemplatePanel
        '
        Me.DomainTemplatePanel.Controls.Add(Me.ApplyNoteLabel)
        Me.DomainTemplatePanel.Controls.Add(Me.DomainHintLabel)
        Me.DomainTemplatePanel.Controls.Add(Me.DomainTemplateLabel)
        Me.DomainTemplatePanel.Controls.Add(Me.DomainTemplateComboBox)
        Me.DomainTemplatePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DomainTemplatePanel.Location = New System.Drawing.Point(0, 65)
        Me.DomainTemplatePanel.Name = UiStrings.bjx()
        Me.DomainTemplatePanel.Size = New System.Drawing.Size(650, 31)
        Me.DomainTemplatePanel.TabIndex = 81
        '
        'DomainHintLabel
        '
        Me.DomainHintLabel.AutoSize = True
        Me.DomainHintLabel.Font = New System.Drawing.Font(UiStrings.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DomainHintLabel.Location = New System.Drawing.Point(347, 7)
        Me.DomainHintLabel.Name = UiStrings.bjy()
        Me.DomainHintLabel.Size = New System.Drawing.Size(168, 13)
        Me.DomainHintLabel.TabIndex = 53
        Me.DomainHintLabel.Text = UiStrings.bjo()
        Me.DomainHintLabel.Visible = False
        '
        'DomainTemplateLabel
        '
        Me.DomainTemplateLabel.AutoSize = True
        Me.DomainTemplateLabel.Font = New System.Drawing.Font(UiStrings.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DomainTemplateLabel.Location = New System.Drawing.Point(34, 7)
        Me.DomainTemplateLabel.Name = UiStrings.bgd()
        Me.DomainTemplateLabel.Size = New System.Drawing.Size(139, 13)
        Me.DomainTemplateLabel.TabIndex = 48
        Me.DomainTemplateLabel.Text = UiStrings.bjz()
        '
        'DomainTemplateComboBox
        '
        Me.DomainTemplateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DomainTemplateComboBox.FormattingEnabled = True
        Me.DomainTemplateComboBox.Location = New System.Drawing.Point(177, 4)
        Me.DomainTemplateComboBox.Name = UiStrings.bka()
        Me.DomainTemplateComboBox.Size = New System.Drawing.Size(162, 21)
        Me.DomainTemplateComboBox.TabIndex = 1
        '
        'TemplateSelectionPanel
        '
        Me.TemplateSelectionPanel.Controls.Add(Me.TemplateNameHintLabel)
        Me.TemplateSelectionPanel.Controls.Add(Me.TemplateLabel)
        Me.TemplateSelectionPanel.Controls.Add(Me.ModeOptionsPanel)
        Me.TemplateSelectionPanel.Controls.Add(Me.EditMappingButton)
        Me.TemplateSelectionPanel.Controls.Add(Me.TemplateComboBox)
        Me.TemplateSelectionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TemplateSelectionPanel.Location = New System.Drawing.Point(0, 0)
        Me.TemplateSelectionPanel.Name = UiStrings.bkb()
        Me.TemplateSelectionPanel.Size = New System.Drawing.Size(650, 65)
        Me.TemplateSelectionPanel.TabIndex = 66
        '
        'TemplateNameHintLabel
        '
        Me.TemplateNameHintLabel.AutoSize = True
        Me.TemplateNameHintLabel.Location = New System.Drawing.Point(174, 42)
        Me.TemplateNameHintLabel.Name = UiStrings.bkc()
        Me.TemplateNameHintLabel.Size = New System.Drawing.Size(244, 13)
        Me.TemplateNameHintLabel.TabIndex = 55
        Me.TemplateNameHintLabel.Text = UiStrings.bkd()
        '
        'TemplateLabel
        '
        Me.TemplateLabel.AutoSize = True
        Me.TemplateLabel.Font = New System.Drawing.Font(UiStrings.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TemplateLabel.Location = New System.Drawing.Point(35, 15)
        Me.TemplateLabel.Name = UiStrings.Њ()
        Me.TemplateLabel.Size = New System.Drawing.Size(136, 13)
        Me.TemplateLabel.TabIndex = 53
        Me.TemplateLabel.Text = UiStrings.bke()
        '
        'ModeOptionsPanel
        '
        Me.ModeOptionsPanel.Controls.Add(Me.SeparateMetadataRadioButton)
        Me.ModeOptionsPanel.Controls.Add(Me.EmbeddedMetadataRadioButton)
        Me.ModeOptionsPanel.Location = New System.Drawing.Point(421, 38)
        Me.ModeOptionsPanel.Name = UiStrings.bkf()
        Me.ModeOptionsPanel.Size = New System.Drawing.Size(91, 23)
        Me.ModeOptionsPanel.TabIndex = 52
        '
        'SeparateMetadataRadioButton
        '
        Me.SeparateMetadataRadioButton.AutoSize = True
        Me.SeparateMetadataRadioButton.Location = New System.Drawing.Point(51, 3)
        Me.SeparateMetadataRadioButton.Name = UiStrings.bkg()
        Me.SeparateMetadataRadioButton.Size = New System.Drawing.Size(38, 17)
        Me.SeparateMetadataRadioButton.TabIndex = 52
        Me.SeparateMetadataRadioButton.Text = UiStrings.bkh()
        Me.SeparateMetadataRadioButton.UseVisualStyleBackColor = True
        '
        'EmbeddedMetadataRadioButton
        '
        Me.EmbeddedMetadataRadioButton.AutoSize = True
        Me.EmbeddedMetadataRadioButton.Checked = True
        Me.EmbeddedMetadataRadioButton.Location = New System.Drawing.Point(3, 3)
        Me.EmbeddedMetadataRadioButton.Name = UiStrings.bki()
        Me.EmbeddedMetadataRadioButton.Size = New System.Drawing.Size(42, 17)
        Me.EmbeddedMetadataRadioButton.TabIndex = 51
        Me.EmbeddedMetadataRadioButton.TabStop = True
        Me.EmbeddedMetadataRadioButton.Text = UiStrings.bkj()
        Me.EmbeddedMetadataRadioButton.UseVisualStyleBackColor = True
        '
        'EditMappingButton
        '
        Me.EditMappingButton.Location = New System.Drawing.Point(359, 9)
        Me.EditMappingButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.EditMappingButton.Name = UiStrings.bkk()
        Me.EditMappingButton.Size = New System.Drawing.Size(119, 25)
        Me.EditMappingButton.TabIndex = 54
        Me.EditMappingButton.Text = UiStrings.bkl()
        Me.EditMappingButton.UseVisualStyleBackColor = True
        Me.EditMappingButton.Visible = False
        '
        'TemplateComboBox
        '
        Me.TemplateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TemplateComboBox.FormattingEnabled = True
        Me.TemplateComboBox.Location = New System.Drawing.Point(177, 12)
        Me.TemplateComboBox.Name = UiStrings.bkm()
        Me.TemplateComboBox.Size = New System.Drawing.Size(162, 21)
        Me.TemplateComboBox.TabIndex = 51
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.AdvancedSettingsButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 333)
        Me.ButtonPanel.Name = UiStrings.bkn()
        Me.ButtonPanel.Size = New System.Drawing.Size(650, 27)
        Me.ButtonPanel.TabIndex = 68
        '
        'AdvancedSettingsButton
        '
        Me.AdvancedSettingsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AdvancedSettingsButton.Location = New System.Drawing.Point(528, 2)
        Me.AdvancedSettingsButton.Name = UiStrings.bko()
        Me.AdvancedSettingsButton.Size = New System.Drawing.Size(119, 25)
        Me.AdvancedSettingsButton.TabIndex = 64
        Me.AdvancedSettingsButton.Text = UiStrings.bkp()
        Me.AdvancedSettingsButton.UseVisualStyleBackColor = True
        '
        'ApplyNoteLabel
        '
        Me.ApplyNoteLabel.AutoSize = True
        Me.ApplyNoteLabel.Font = New System.Drawing.Font(UiStrings.biv(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ApplyNoteLabel.Location = New System.Drawing.Point(348, 7)
        Me.ApplyNoteLabel.Name = UiStrings.bkq()
        Me.ApplyNoteLabel.Size = New System.Drawing.Size(274, 13)
        Me.ApplyNoteLabel.TabIndex = 54
        Me.ApplyNoteLabel.Text = UiStrings.bju()
        '
        'TemplateSelectionPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ContentPanel)
        Me.__n7fc9f99984959c3a45b80cfe(UiStrings.bkr())
        Me.Name = UiStrings.bks()
        Me.Size = New System.Drawing.Size(650, 360)
        Me.BYMBGZ(UiStrings.bkt())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ItemContextMenu.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.PageHostPanel.ResumeLayout(False)
        Me.BodyPanel.ResumeLayout(False)
        Me.MainPanel.ResumeLayout(False)
        Me.AdvancedOptionsPanel.ResumeLayout(False)
        Me.AdvancedOptionsPanel.PerformLayout()
        Me.UserTemplatePanel.ResumeLayout(False)
        Me.UserTemplatePanel.PerformLayout()
        Me.MetadataPanel.ResumeLayout(False)
        Me.MetadataPanel.PerformLayout()
        Me.FileTemplatePanel.ResumeLayout(False)
        Me.FileTemplatePanel.PerformLayout()
        Me.DomainTemplatePanel.ResumeLayout(False)
        Me.DomainTemplatePanel.PerformLayout()
        Me.TemplateSelectionPanel.ResumeLayout(False)
        Me.TemplateSelectionPanel.PerformLayout()
        Me.ModeOptionsPanel.ResumeLayout(False)
        Me.ModeOptionsPanel.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TemplateFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ItemContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextMenuItemPrimary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuItemSecondary As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents PageHostPanel As System.Windows.Forms.Panel
    Friend WithEvents BodyPanel As System.Windows.Forms.Panel
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents AdvancedOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents UserTemplatePanel As System.Windows.Forms.Panel
    Friend WithEvents UserTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents UserTemplateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UserTemplateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UserTemplateFolderComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DomainTemplateTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DomainTemplateCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents DomainTemplateFolderComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DomainTemplateHintLabel As System.Windows.Forms.Label
    Friend WithEvents MetadataPanel As System.Windows.Forms.Panel
    Friend WithEvents MetadataHintLabel As System.Windows.Forms.Label
    Friend WithEvents MetadataLabel As System.Windows.Forms.Label
    Friend WithEvents MetadataComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FileTemplatePanel As System.Windows.Forms.Panel
    Friend WithEvents FileTemplateHintLabel As System.Windows.Forms.Label
    Friend WithEvents FileTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents UserTemplateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DomainTemplatePanel As System.Windows.Forms.Panel
    Friend WithEvents DomainHintLabel As System.Windows.Forms.Label
    Friend WithEvents DomainTemplateLabel As System.Windows.Forms.Label
    Friend WithEvents DomainTemplateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TemplateSelectionPanel As System.Windows.Forms.Panel
    Friend WithEvents TemplateNameHintLabel As System.Windows.Forms.Label
    Friend WithEvents TemplateLabel As System.Windows.Forms.Label
    Friend WithEvents ModeOptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents SeparateMetadataRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EmbeddedMetadataRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents EditMappingButton As System.Windows.Forms.Button
    Friend WithEvents TemplateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents AdvancedSettingsButton As System.Windows.Forms.Button
    Friend WithEvents ApplyNoteLabel As System.Windows.Forms.Label

End Class
End Namespace
