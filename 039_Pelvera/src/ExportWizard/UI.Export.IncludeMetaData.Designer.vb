Namespace ExportWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SharePointColumnsPage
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
        Me.FolderBrowser = New System.Windows.Forms.FolderBrowserDialog()
        Me.NoColumnsRadio = New System.Windows.Forms.RadioButton()
        Me.CustomColumnsLabel = New System.Windows.Forms.Label()
        Me.ColumnsTextBox = New System.Windows.Forms.TextBox()
        Me.CustomColumnsRadio = New System.Windows.Forms.RadioButton()
        Me.AllColumnsRadio = New System.Windows.Forms.RadioButton()
        Me.ColumnsHeaderLabel = New System.Windows.Forms.Label()
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.ColumnsInfoIcon = New System.Windows.Forms.PictureBox()
        Me.TemplateInfoIcon = New System.Windows.Forms.PictureBox()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.TemplatePanel = New System.Windows.Forms.Panel()
        Me.TemplateComboBox = New System.Windows.Forms.ComboBox()
        Me.TemplateLabel = New System.Windows.Forms.Label()
        Me.BrowseTemplateButton = New System.Windows.Forms.Button()
        Me.AppendNoteLabel = New System.Windows.Forms.Label()
        Me.AppendModeHeading = New System.Windows.Forms.Label()
        Me.AppendModePanel = New System.Windows.Forms.Panel()
        Me.SuffixAppendRadio = New System.Windows.Forms.RadioButton()
        Me.PrefixAppendRadio = New System.Windows.Forms.RadioButton()
        Me.OverwriteAppendRadio = New System.Windows.Forms.RadioButton()
        Me.FillInNoteLabel = New System.Windows.Forms.Label()
        Me.ColumnsSeparator = New System.Windows.Forms.GroupBox()
        Me.AppendSeparator = New System.Windows.Forms.GroupBox()
        Me.TemplateSeparator = New System.Windows.Forms.GroupBox()
        Me.VerticalSeparator = New System.Windows.Forms.GroupBox()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ColumnsInfoIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TemplateInfoIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BottomPanel.SuspendLayout()
        Me.TemplatePanel.SuspendLayout()
        Me.AppendModePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'NoColumnsRadio
        '
        Me.NoColumnsRadio.AutoSize = True
        Me.NoColumnsRadio.Location = New System.Drawing.Point(133, 23)
        Me.NoColumnsRadio.Name = Strings2.GetNoColumnsRadioName()
        Me.NoColumnsRadio.Size = New System.Drawing.Size(136, 17)
        Me.NoColumnsRadio.TabIndex = 1
        Me.NoColumnsRadio.Text = Strings2.GetNoColumnsRadioText()
        Me.NoColumnsRadio.UseVisualStyleBackColor = True
        '
        'CustomColumnsLabel
        '
        Me.CustomColumnsLabel.Location = New System.Drawing.Point(382, 187)
        Me.CustomColumnsLabel.Name = Strings2.GetCustomColumnsLabelName()
        Me.CustomColumnsLabel.Size = New System.Drawing.Size(304, 18)
        Me.CustomColumnsLabel.TabIndex = 6
        Me.CustomColumnsLabel.Text = Strings2.GetCustomColumnsLabelText()
        Me.CustomColumnsLabel.Visible = False
        '
        'ColumnsTextBox
        '
        Me.ColumnsTextBox.Enabled = False
        Me.ColumnsTextBox.ForeColor = System.Drawing.SystemColors.GrayText
        Me.ColumnsTextBox.Location = New System.Drawing.Point(150, 102)
        Me.ColumnsTextBox.Multiline = True
        Me.ColumnsTextBox.Name = Strings2.GetColumnsTextBoxName()
        Me.ColumnsTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ColumnsTextBox.Size = New System.Drawing.Size(226, 105)
        Me.ColumnsTextBox.TabIndex = 4
        Me.ColumnsTextBox.Tag = Strings2.GetColumnsTextBoxTag()
        Me.ColumnsTextBox.Text = Strings2.GetColumnsTextBoxText()
        '
        'CustomColumnsRadio
        '
        Me.CustomColumnsRadio.AutoSize = True
        Me.CustomColumnsRadio.Location = New System.Drawing.Point(133, 73)
        Me.CustomColumnsRadio.Name = Strings2.GetCustomColumnsRadioName()
        Me.CustomColumnsRadio.Size = New System.Drawing.Size(145, 17)
        Me.CustomColumnsRadio.TabIndex = 3
        Me.CustomColumnsRadio.Text = Strings2.GetCustomColumnsRadioText()
        Me.CustomColumnsRadio.UseVisualStyleBackColor = True
        '
        'AllColumnsRadio
        '
        Me.AllColumnsRadio.AutoSize = True
        Me.AllColumnsRadio.Checked = True
        Me.AllColumnsRadio.Location = New System.Drawing.Point(133, 47)
        Me.AllColumnsRadio.Name = Strings2.GetAllColumnsRadioName()
        Me.AllColumnsRadio.Size = New System.Drawing.Size(115, 17)
        Me.AllColumnsRadio.TabIndex = 2
        Me.AllColumnsRadio.TabStop = True
        Me.AllColumnsRadio.Text = Strings2.GetAllColumnsRadioText()
        Me.AllColumnsRadio.UseVisualStyleBackColor = True
        '
        'ColumnsHeaderLabel
        '
        Me.ColumnsHeaderLabel.AutoSize = True
        Me.ColumnsHeaderLabel.Location = New System.Drawing.Point(8, 6)
        Me.ColumnsHeaderLabel.Name = Strings2.GetUrlLabelName()
        Me.ColumnsHeaderLabel.Size = New System.Drawing.Size(130, 13)
        Me.ColumnsHeaderLabel.TabIndex = 0
        Me.ColumnsHeaderLabel.Text = Strings2.GetColumnsHeaderText()
        '
        'HelpToolTip
        '
        Me.HelpToolTip.AutoPopDelay = 10000
        Me.HelpToolTip.InitialDelay = 100
        Me.HelpToolTip.IsBalloon = True
        Me.HelpToolTip.ReshowDelay = 100
        Me.HelpToolTip.ShowAlways = True
        Me.HelpToolTip.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
        Me.HelpToolTip.ToolTipTitle = Strings2.GetHelpToolTipTitle()
        '
        'ColumnsInfoIcon
        '
        Me.ColumnsInfoIcon.Location = New System.Drawing.Point(635, 187)
        Me.ColumnsInfoIcon.Name = Strings2.GetColumnsInfoIconName()
        Me.ColumnsInfoIcon.Size = New System.Drawing.Size(16, 16)
        Me.ColumnsInfoIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ColumnsInfoIcon.TabIndex = 12
        Me.ColumnsInfoIcon.TabStop = False
        Me.HelpToolTip.SetToolTip(Me.ColumnsInfoIcon, Strings2.GetColumnsInfoToolTip())
        Me.ColumnsInfoIcon.Visible = False
        '
        'TemplateInfoIcon
        '
        Me.TemplateInfoIcon.Location = New System.Drawing.Point(653, 187)
        Me.TemplateInfoIcon.Name = Strings2.GetTemplateInfoIconName()
        Me.TemplateInfoIcon.Size = New System.Drawing.Size(16, 16)
        Me.TemplateInfoIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.TemplateInfoIcon.TabIndex = 15
        Me.TemplateInfoIcon.TabStop = False
        Me.HelpToolTip.SetToolTip(Me.TemplateInfoIcon, Strings2.GetTemplateInfoToolTip())
        Me.TemplateInfoIcon.Visible = False
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.TemplatePanel)
        Me.BottomPanel.Controls.Add(Me.AppendNoteLabel)
        Me.BottomPanel.Controls.Add(Me.AppendModeHeading)
        Me.BottomPanel.Controls.Add(Me.AppendModePanel)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(0, 211)
        Me.BottomPanel.Name = Strings2.GetBottomPanelName()
        Me.BottomPanel.Size = New System.Drawing.Size(694, 179)
        Me.BottomPanel.TabIndex = 16
        '
        'TemplatePanel
        '
        Me.TemplatePanel.Controls.Add(Me.TemplateComboBox)
        Me.TemplatePanel.Controls.Add(Me.TemplateLabel)
        Me.TemplatePanel.Controls.Add(Me.BrowseTemplateButton)
        Me.TemplatePanel.Location = New System.Drawing.Point(11, 13)
        Me.TemplatePanel.Name = Strings2.GetTemplatePanelName()
        Me.TemplatePanel.Size = New System.Drawing.Size(398, 27)
        Me.TemplatePanel.TabIndex = 60
        '
        'TemplateComboBox
        '
        Me.TemplateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TemplateComboBox.FormattingEnabled = True
        Me.TemplateComboBox.Location = New System.Drawing.Point(143, 3)
        Me.TemplateComboBox.Name = Strings2.GetTemplateComboBoxName()
        Me.TemplateComboBox.Size = New System.Drawing.Size(186, 21)
        Me.TemplateComboBox.TabIndex = 56
        '
        'TemplateLabel
        '
        Me.TemplateLabel.AutoSize = True
        Me.TemplateLabel.Location = New System.Drawing.Point(15, 6)
        Me.TemplateLabel.Name = Strings2.GetCaptionLabelName()
        Me.TemplateLabel.Size = New System.Drawing.Size(126, 13)
        Me.TemplateLabel.TabIndex = 55
        Me.TemplateLabel.Text = Strings2.GetTemplateLabelText()
        '
        'BrowseTemplateButton
        '
        Me.BrowseTemplateButton.Location = New System.Drawing.Point(350, 3)
        Me.BrowseTemplateButton.Name = Strings2.GetBrowseTemplateButtonName()
        Me.BrowseTemplateButton.Size = New System.Drawing.Size(29, 23)
        Me.BrowseTemplateButton.TabIndex = 57
        Me.BrowseTemplateButton.Text = Strings2.GetBrowseButtonText()
        Me.BrowseTemplateButton.UseVisualStyleBackColor = True
        '
        'AppendNoteLabel
        '
        Me.AppendNoteLabel.AutoSize = True
        Me.AppendNoteLabel.Location = New System.Drawing.Point(10, 75)
        Me.AppendNoteLabel.Name = Strings2.GetNoteLabelName()
        Me.AppendNoteLabel.Size = New System.Drawing.Size(179, 13)
        Me.AppendNoteLabel.TabIndex = 58
        Me.AppendNoteLabel.Text = Strings2.GetAppendNoteText()
        '
        'AppendModeHeading
        '
        Me.AppendModeHeading.AutoSize = True
        Me.AppendModeHeading.Font = New System.Drawing.Font(Strings2.GetFontName(), 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AppendModeHeading.Location = New System.Drawing.Point(10, 57)
        Me.AppendModeHeading.Name = Strings2.GetTypeLabelName()
        Me.AppendModeHeading.Size = New System.Drawing.Size(129, 13)
        Me.AppendModeHeading.TabIndex = 53
        Me.AppendModeHeading.Text = Strings2.GetAppendModeHeadingText()
        '
        'AppendModePanel
        '
        Me.AppendModePanel.Controls.Add(Me.SuffixAppendRadio)
        Me.AppendModePanel.Controls.Add(Me.PrefixAppendRadio)
        Me.AppendModePanel.Controls.Add(Me.OverwriteAppendRadio)
        Me.AppendModePanel.Location = New System.Drawing.Point(133, 91)
        Me.AppendModePanel.Name = Strings2.GetAppendModePanelName()
        Me.AppendModePanel.Size = New System.Drawing.Size(553, 83)
        Me.AppendModePanel.TabIndex = 54
        '
        'SuffixAppendRadio
        '
        Me.SuffixAppendRadio.AutoSize = True
        Me.SuffixAppendRadio.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.SuffixAppendRadio.Location = New System.Drawing.Point(3, 42)
        Me.SuffixAppendRadio.Name = Strings2.GetSuffixAppendRadioName()
        Me.SuffixAppendRadio.Size = New System.Drawing.Size(515, 30)
        Me.SuffixAppendRadio.TabIndex = 6
        Me.SuffixAppendRadio.Text = Strings2.GetSuffixAppendRadioText()
        Me.SuffixAppendRadio.UseVisualStyleBackColor = True
        '
        'PrefixAppendRadio
        '
        Me.PrefixAppendRadio.AutoSize = True
        Me.PrefixAppendRadio.Location = New System.Drawing.Point(3, 23)
        Me.PrefixAppendRadio.Name = Strings2.GetPrefixAppendRadioName()
        Me.PrefixAppendRadio.Size = New System.Drawing.Size(486, 17)
        Me.PrefixAppendRadio.TabIndex = 5
        Me.PrefixAppendRadio.Text = Strings2.GetPrefixAppendRadioText()
        Me.PrefixAppendRadio.UseVisualStyleBackColor = True
        '
        'OverwriteAppendRadio
        '
        Me.OverwriteAppendRadio.AutoSize = True
        Me.OverwriteAppendRadio.Location = New System.Drawing.Point(3, 3)
        Me.OverwriteAppendRadio.Name = Strings2.GetOverwriteAppendRadioName()
        Me.OverwriteAppendRadio.Size = New System.Drawing.Size(247, 17)
        Me.OverwriteAppendRadio.TabIndex = 4
        Me.OverwriteAppendRadio.Text = Strings2.GetOverwriteAppendRadioText()
        Me.OverwriteAppendRadio.UseVisualStyleBackColor = True
        '
        'FillInNoteLabel
        '
        Me.FillInNoteLabel.Location = New System.Drawing.Point(312, 59)
        Me.FillInNoteLabel.Name = Strings2.GetInfoLabelName()
        Me.FillInNoteLabel.Size = New System.Drawing.Size(301, 32)
        Me.FillInNoteLabel.TabIndex = 17
        Me.FillInNoteLabel.Text = Strings2.GetFillInNoteText()
        '
        'ColumnsSeparator
        '
        Me.ColumnsSeparator.Location = New System.Drawing.Point(280, 46)
        Me.ColumnsSeparator.Name = Strings2.GetActionSeparatorName()
        Me.ColumnsSeparator.Size = New System.Drawing.Size(10, 2)
        Me.ColumnsSeparator.TabIndex = 18
        Me.ColumnsSeparator.TabStop = False
        '
        'AppendSeparator
        '
        Me.AppendSeparator.Location = New System.Drawing.Point(279, 91)
        Me.AppendSeparator.Name = Strings2.GetBannerSeparatorName()
        Me.AppendSeparator.Size = New System.Drawing.Size(10, 2)
        Me.AppendSeparator.TabIndex = 19
        Me.AppendSeparator.TabStop = False
        '
        'TemplateSeparator
        '
        Me.TemplateSeparator.Location = New System.Drawing.Point(290, 70)
        Me.TemplateSeparator.Name = Strings2.GetTemplateSeparatorName()
        Me.TemplateSeparator.Size = New System.Drawing.Size(20, 2)
        Me.TemplateSeparator.TabIndex = 21
        Me.TemplateSeparator.TabStop = False
        '
        'VerticalSeparator
        '
        Me.VerticalSeparator.Location = New System.Drawing.Point(289, 43)
        Me.VerticalSeparator.Name = Strings2.GetVerticalSeparatorName()
        Me.VerticalSeparator.Size = New System.Drawing.Size(2, 50)
        Me.VerticalSeparator.TabIndex = 20
        Me.VerticalSeparator.TabStop = False
        '
        'SharePointColumnsPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TemplateSeparator)
        Me.Controls.Add(Me.VerticalSeparator)
        Me.Controls.Add(Me.AppendSeparator)
        Me.Controls.Add(Me.ColumnsSeparator)
        Me.Controls.Add(Me.FillInNoteLabel)
        Me.Controls.Add(Me.BottomPanel)
        Me.Controls.Add(Me.TemplateInfoIcon)
        Me.Controls.Add(Me.ColumnsInfoIcon)
        Me.Controls.Add(Me.CustomColumnsLabel)
        Me.Controls.Add(Me.ColumnsTextBox)
        Me.Controls.Add(Me.ColumnsHeaderLabel)
        Me.Controls.Add(Me.CustomColumnsRadio)
        Me.Controls.Add(Me.NoColumnsRadio)
        Me.Controls.Add(Me.AllColumnsRadio)
        Me.SetPageTitle(Strings2.GetPageTitle())
        Me.Name = Strings2.GetPageName()
        Me.Size = New System.Drawing.Size(694, 390)
        Me.SetPageDescription(Strings2.GetPageDescription())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ColumnsInfoIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TemplateInfoIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BottomPanel.ResumeLayout(False)
        Me.BottomPanel.PerformLayout()
        Me.TemplatePanel.ResumeLayout(False)
        Me.TemplatePanel.PerformLayout()
        Me.AppendModePanel.ResumeLayout(False)
        Me.AppendModePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderBrowser As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents NoColumnsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents CustomColumnsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents AllColumnsRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ColumnsHeaderLabel As System.Windows.Forms.Label
    Friend WithEvents CustomColumnsLabel As System.Windows.Forms.Label
    Friend WithEvents HelpToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ColumnsInfoIcon As System.Windows.Forms.PictureBox
    Friend WithEvents TemplateInfoIcon As System.Windows.Forms.PictureBox
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents AppendModeHeading As System.Windows.Forms.Label
    Friend WithEvents AppendModePanel As System.Windows.Forms.Panel
    Friend WithEvents SuffixAppendRadio As System.Windows.Forms.RadioButton
    Friend WithEvents PrefixAppendRadio As System.Windows.Forms.RadioButton
    Friend WithEvents OverwriteAppendRadio As System.Windows.Forms.RadioButton
    Friend WithEvents TemplateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents TemplateLabel As System.Windows.Forms.Label
    Friend WithEvents BrowseTemplateButton As System.Windows.Forms.Button
    Friend WithEvents AppendNoteLabel As System.Windows.Forms.Label
    Friend WithEvents TemplatePanel As System.Windows.Forms.Panel
    Friend WithEvents FillInNoteLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnsSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents AppendSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents TemplateSeparator As System.Windows.Forms.GroupBox
    Friend WithEvents VerticalSeparator As System.Windows.Forms.GroupBox

End Class
End Namespace
