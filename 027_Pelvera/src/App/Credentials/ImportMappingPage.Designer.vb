Imports App.Wizard

Namespace App.Credentials
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ImportMappingPage
    Inherits ReportData.WizardPageBase
    'UserControl overrides dispose to clean up the component list.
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
        Me.MappingSettingsButton = New System.Windows.Forms.Button
        Me.ButtonPanel = New System.Windows.Forms.Panel
        Me.ContentPanel = New System.Windows.Forms.Panel
        Me.OptionsPanel = New System.Windows.Forms.Panel
        Me.FirstRowPanel = New System.Windows.Forms.Panel
        Me.FirstRowLabel = New System.Windows.Forms.Label
        Me.FirstRowTextBox = New System.Windows.Forms.TextBox
        Me.FirstRowCheckBox = New System.Windows.Forms.CheckBox
        Me.FirstRowComboBox = New System.Windows.Forms.ComboBox
        Me.SecondRowTextBox = New System.Windows.Forms.TextBox
        Me.SecondRowCheckBox = New System.Windows.Forms.CheckBox
        Me.SecondRowComboBox = New System.Windows.Forms.ComboBox
        Me.SecondRowLabel = New System.Windows.Forms.Label
        Me.FolderRowPanel = New System.Windows.Forms.Panel
        Me.FolderHintLabel = New System.Windows.Forms.Label
        Me.FolderLabel = New System.Windows.Forms.Label
        Me.FolderComboBox = New System.Windows.Forms.ComboBox
        Me.NameRowPanel = New System.Windows.Forms.Panel
        Me.NameHintLabel = New System.Windows.Forms.Label
        Me.NameLabel = New System.Windows.Forms.Label
        Me.NameComboBox = New System.Windows.Forms.ComboBox
        Me.DateRowPanel = New System.Windows.Forms.Panel
        Me.DateHintLabel = New System.Windows.Forms.Label
        Me.DateLabel = New System.Windows.Forms.Label
        Me.DateComboBox = New System.Windows.Forms.ComboBox
        Me.MappingSelectionPanel = New System.Windows.Forms.Panel
        Me.MappingLabel = New System.Windows.Forms.Label
        Me.MappingHintLabel = New System.Windows.Forms.Label
        Me.ModeRadioPanel = New System.Windows.Forms.Panel
        Me.AdvancedModeRadio = New System.Windows.Forms.RadioButton
        Me.StandardModeRadio = New System.Windows.Forms.RadioButton
        Me.PreviewButton = New System.Windows.Forms.Button
        Me.MappingComboBox = New System.Windows.Forms.ComboBox
        Me.Validator = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ButtonPanel.SuspendLayout()
        Me.ContentPanel.SuspendLayout()
        Me.OptionsPanel.SuspendLayout()
        Me.FirstRowPanel.SuspendLayout()
        Me.FolderRowPanel.SuspendLayout()
        Me.NameRowPanel.SuspendLayout()
        Me.DateRowPanel.SuspendLayout()
        Me.MappingSelectionPanel.SuspendLayout()
        Me.ModeRadioPanel.SuspendLayout()
        CType(Me.Validator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MappingSettingsButton
        '
        Me.MappingSettingsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MappingSettingsButton.Location = New System.Drawing.Point(572, 2)
        Me.MappingSettingsButton.Name = Strings2.MappingSettingsButtonName
        Me.MappingSettingsButton.Size = New System.Drawing.Size(119, 25)
        Me.MappingSettingsButton.TabIndex = 64
        Me.MappingSettingsButton.Text = Strings2.MappingSettingsButtonText
        Me.MappingSettingsButton.UseVisualStyleBackColor = True
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.MappingSettingsButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 317)
        Me.ButtonPanel.Name = Strings2.ButtonPanelName
        Me.ButtonPanel.Size = New System.Drawing.Size(694, 27)
        Me.ButtonPanel.TabIndex = 66
        '
        'ContentPanel
        '
        Me.ContentPanel.Controls.Add(Me.OptionsPanel)
        Me.ContentPanel.Controls.Add(Me.FolderRowPanel)
        Me.ContentPanel.Controls.Add(Me.NameRowPanel)
        Me.ContentPanel.Controls.Add(Me.DateRowPanel)
        Me.ContentPanel.Controls.Add(Me.MappingSelectionPanel)
        Me.ContentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContentPanel.Name = Strings2.ContentPanelName
        Me.ContentPanel.Size = New System.Drawing.Size(694, 317)
        Me.ContentPanel.TabIndex = 67
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Controls.Add(Me.FirstRowPanel)
        Me.OptionsPanel.Controls.Add(Me.SecondRowTextBox)
        Me.OptionsPanel.Controls.Add(Me.SecondRowCheckBox)
        Me.OptionsPanel.Controls.Add(Me.SecondRowComboBox)
        Me.OptionsPanel.Controls.Add(Me.SecondRowLabel)
        Me.OptionsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.OptionsPanel.Location = New System.Drawing.Point(0, 156)
        Me.OptionsPanel.Name = Strings2.OptionsPanelName
        Me.OptionsPanel.Size = New System.Drawing.Size(694, 66)
        Me.OptionsPanel.TabIndex = 84
        '
        'FirstRowPanel
        '
        Me.FirstRowPanel.Controls.Add(Me.FirstRowLabel)
        Me.FirstRowPanel.Controls.Add(Me.FirstRowTextBox)
        Me.FirstRowPanel.Controls.Add(Me.FirstRowCheckBox)
        Me.FirstRowPanel.Controls.Add(Me.FirstRowComboBox)
        Me.FirstRowPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FirstRowPanel.Location = New System.Drawing.Point(0, 36)
        Me.FirstRowPanel.Name = Strings2.FirstRowPanelName
        Me.FirstRowPanel.Size = New System.Drawing.Size(694, 30)
        Me.FirstRowPanel.TabIndex = 59
        '
        'FirstRowLabel
        '
        Me.FirstRowLabel.AutoSize = True
        Me.FirstRowLabel.Font = New System.Drawing.Font(Strings2.LabelFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FirstRowLabel.Location = New System.Drawing.Point(69, 9)
        Me.FirstRowLabel.Name = Strings2.FirstRowLabelName
        Me.FirstRowLabel.Size = New System.Drawing.Size(104, 13)
        Me.FirstRowLabel.TabIndex = 62
        Me.FirstRowLabel.Text = Strings2.FirstRowLabelText
        '
        'FirstRowTextBox
        '
        Me.FirstRowTextBox.Enabled = False
        Me.FirstRowTextBox.Location = New System.Drawing.Point(545, 5)
        Me.FirstRowTextBox.Name = Strings2.FirstRowTextBoxName
        Me.FirstRowTextBox.Size = New System.Drawing.Size(75, 21)
        Me.FirstRowTextBox.TabIndex = 61
        Me.FirstRowTextBox.Text = Strings2.DefaultCountText
        '
        'FirstRowCheckBox
        '
        Me.FirstRowCheckBox.AutoSize = True
        Me.FirstRowCheckBox.Location = New System.Drawing.Point(349, 8)
        Me.FirstRowCheckBox.Name = Strings2.FirstRowCheckBoxName
        Me.FirstRowCheckBox.Size = New System.Drawing.Size(180, 17)
        Me.FirstRowCheckBox.TabIndex = 63
        Me.FirstRowCheckBox.Text = Strings2.FirstRowCheckBoxText
        Me.FirstRowCheckBox.UseVisualStyleBackColor = True
        '
        'FirstRowComboBox
        '
        Me.FirstRowComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FirstRowComboBox.FormattingEnabled = True
        Me.FirstRowComboBox.Location = New System.Drawing.Point(177, 5)
        Me.FirstRowComboBox.Name = Strings2.FirstRowComboBoxName
        Me.FirstRowComboBox.Size = New System.Drawing.Size(162, 21)
        Me.FirstRowComboBox.TabIndex = 60
        '
        'SecondRowTextBox
        '
        Me.SecondRowTextBox.Enabled = False
        Me.SecondRowTextBox.Location = New System.Drawing.Point(545, 9)
        Me.SecondRowTextBox.Name = Strings2.SecondRowTextBoxName
        Me.SecondRowTextBox.Size = New System.Drawing.Size(75, 21)
        Me.SecondRowTextBox.TabIndex = 54
        Me.SecondRowTextBox.Text = Strings2.DefaultCountText
        '
        'SecondRowCheckBox
        '
        Me.SecondRowCheckBox.AutoSize = True
        Me.SecondRowCheckBox.Location = New System.Drawing.Point(349, 11)
        Me.SecondRowCheckBox.Name = Strings2.SecondRowCheckBoxName
        Me.SecondRowCheckBox.Size = New System.Drawing.Size(194, 17)
        Me.SecondRowCheckBox.TabIndex = 60
        Me.SecondRowCheckBox.Text = Strings2.SecondRowCheckBoxText
        Me.SecondRowCheckBox.UseVisualStyleBackColor = True
        '
        'SecondRowComboBox
        '
        Me.SecondRowComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SecondRowComboBox.FormattingEnabled = True
        Me.SecondRowComboBox.Location = New System.Drawing.Point(177, 9)
        Me.SecondRowComboBox.Name = Strings2.SecondRowComboBoxName
        Me.SecondRowComboBox.Size = New System.Drawing.Size(162, 21)
        Me.SecondRowComboBox.TabIndex = 49
        '
        'SecondRowLabel
        '
        Me.SecondRowLabel.AutoSize = True
        Me.SecondRowLabel.Font = New System.Drawing.Font(Strings2.LabelFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecondRowLabel.Location = New System.Drawing.Point(55, 12)
        Me.SecondRowLabel.Name = Strings2.SecondRowLabelName
        Me.SecondRowLabel.Size = New System.Drawing.Size(118, 13)
        Me.SecondRowLabel.TabIndex = 0
        Me.SecondRowLabel.Text = Strings2.SecondRowLabelText
        '
        'FolderRowPanel
        '
        Me.FolderRowPanel.Controls.Add(Me.FolderHintLabel)
        Me.FolderRowPanel.Controls.Add(Me.FolderLabel)
        Me.FolderRowPanel.Controls.Add(Me.FolderComboBox)
        Me.FolderRowPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FolderRowPanel.Location = New System.Drawing.Point(0, 126)
        Me.FolderRowPanel.Name = Strings2.FolderRowPanelName
        Me.FolderRowPanel.Size = New System.Drawing.Size(694, 30)
        Me.FolderRowPanel.TabIndex = 83
        '
        'FolderHintLabel
        '
        Me.FolderHintLabel.AutoSize = True
        Me.FolderHintLabel.Font = New System.Drawing.Font(Strings2.LabelFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FolderHintLabel.Location = New System.Drawing.Point(347, 8)
        Me.FolderHintLabel.Name = Strings2.FolderHintLabelName
        Me.FolderHintLabel.Size = New System.Drawing.Size(168, 13)
        Me.FolderHintLabel.TabIndex = 52
        Me.FolderHintLabel.Text = Strings2.FolderHintLabelText
        '
        'FolderLabel
        '
        Me.FolderLabel.AutoSize = True
        Me.FolderLabel.Font = New System.Drawing.Font(Strings2.LabelFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FolderLabel.Location = New System.Drawing.Point(19, 8)
        Me.FolderLabel.Name = Strings2.FolderLabelName
        Me.FolderLabel.Size = New System.Drawing.Size(154, 13)
        Me.FolderLabel.TabIndex = 2
        Me.FolderLabel.Text = Strings2.FolderLabelText
        '
        'FolderComboBox
        '
        Me.FolderComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FolderComboBox.FormattingEnabled = True
        Me.FolderComboBox.Location = New System.Drawing.Point(177, 5)
        Me.FolderComboBox.Name = Strings2.FolderComboBoxName
        Me.FolderComboBox.Size = New System.Drawing.Size(162, 21)
        Me.FolderComboBox.TabIndex = 3
        '
        'NameRowPanel
        '
        Me.NameRowPanel.Controls.Add(Me.NameHintLabel)
        Me.NameRowPanel.Controls.Add(Me.NameLabel)
        Me.NameRowPanel.Controls.Add(Me.NameComboBox)
        Me.NameRowPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.NameRowPanel.Location = New System.Drawing.Point(0, 96)
        Me.NameRowPanel.Name = Strings2.NameRowPanelName
        Me.NameRowPanel.Size = New System.Drawing.Size(694, 30)
        Me.NameRowPanel.TabIndex = 82
        '
        'NameHintLabel
        '
        Me.NameHintLabel.AutoSize = True
        Me.NameHintLabel.Font = New System.Drawing.Font(Strings2.LabelFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameHintLabel.Location = New System.Drawing.Point(347, 6)
        Me.NameHintLabel.Name = Strings2.NameHintLabelName
        Me.NameHintLabel.Size = New System.Drawing.Size(274, 13)
        Me.NameHintLabel.TabIndex = 51
        Me.NameHintLabel.Text = Strings2.ListHintText
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = True
        Me.NameLabel.Font = New System.Drawing.Font(Strings2.LabelFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NameLabel.Location = New System.Drawing.Point(9, 6)
        Me.NameLabel.Name = Strings2.NameLabelName
        Me.NameLabel.Size = New System.Drawing.Size(164, 13)
        Me.NameLabel.TabIndex = 50
        Me.NameLabel.Text = Strings2.NameLabelText
        '
        'NameComboBox
        '
        Me.NameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.NameComboBox.FormattingEnabled = True
        Me.NameComboBox.Location = New System.Drawing.Point(177, 3)
        Me.NameComboBox.Name = Strings2.NameComboBoxName
        Me.NameComboBox.Size = New System.Drawing.Size(162, 21)
        Me.NameComboBox.TabIndex = 49
        '
        'DateRowPanel
        '
        Me.DateRowPanel.Controls.Add(Me.DateHintLabel)
        Me.DateRowPanel.Controls.Add(Me.DateLabel)
        Me.DateRowPanel.Controls.Add(Me.DateComboBox)
        Me.DateRowPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DateRowPanel.Location = New System.Drawing.Point(0, 65)
        Me.DateRowPanel.Name = Strings2.DateRowPanelName
        Me.DateRowPanel.Size = New System.Drawing.Size(694, 31)
        Me.DateRowPanel.TabIndex = 81
        '
        'DateHintLabel
        '
        Me.DateHintLabel.AutoSize = True
        Me.DateHintLabel.Font = New System.Drawing.Font(Strings2.LabelFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateHintLabel.Location = New System.Drawing.Point(347, 7)
        Me.DateHintLabel.Name = Strings2.DateHintLabelName
        Me.DateHintLabel.Size = New System.Drawing.Size(274, 13)
        Me.DateHintLabel.TabIndex = 53
        Me.DateHintLabel.Text = Strings2.ListHintText
        '
        'DateLabel
        '
        Me.DateLabel.AutoSize = True
        Me.DateLabel.Font = New System.Drawing.Font(Strings2.LabelFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateLabel.Location = New System.Drawing.Point(34, 7)
        Me.DateLabel.Name = Strings2.DateLabelName
        Me.DateLabel.Size = New System.Drawing.Size(139, 13)
        Me.DateLabel.TabIndex = 48
        Me.DateLabel.Text = Strings2.DateLabelText
        '
        'DateComboBox
        '
        Me.DateComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DateComboBox.FormattingEnabled = True
        Me.DateComboBox.Location = New System.Drawing.Point(177, 4)
        Me.DateComboBox.Name = Strings2.DateComboBoxName
        Me.DateComboBox.Size = New System.Drawing.Size(162, 21)
        Me.DateComboBox.TabIndex = 1
        '
        'MappingSelectionPanel
        '
        Me.MappingSelectionPanel.Controls.Add(Me.MappingLabel)
        Me.MappingSelectionPanel.Controls.Add(Me.MappingHintLabel)
        Me.MappingSelectionPanel.Controls.Add(Me.ModeRadioPanel)
        Me.MappingSelectionPanel.Controls.Add(Me.PreviewButton)
        Me.MappingSelectionPanel.Controls.Add(Me.MappingComboBox)
        Me.MappingSelectionPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MappingSelectionPanel.Location = New System.Drawing.Point(0, 0)
        Me.MappingSelectionPanel.Name = Strings2.MappingSelectionPanelName
        Me.MappingSelectionPanel.Size = New System.Drawing.Size(694, 65)
        Me.MappingSelectionPanel.TabIndex = 66
        '
        'MappingLabel
        '
        Me.MappingLabel.AutoSize = True
        Me.MappingLabel.Location = New System.Drawing.Point(174, 42)
        Me.MappingLabel.Name = Strings2.MappingLabelName
        Me.MappingLabel.Size = New System.Drawing.Size(244, 13)
        Me.MappingLabel.TabIndex = 55
        Me.MappingLabel.Text = Strings2.MappingLabelText
        '
        'MappingHintLabel
        '
        Me.MappingHintLabel.AutoSize = True
        Me.MappingHintLabel.Font = New System.Drawing.Font(Strings2.LabelFontName, 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MappingHintLabel.Location = New System.Drawing.Point(35, 15)
        Me.MappingHintLabel.Name = Strings2.MappingHintLabelName
        Me.MappingHintLabel.Size = New System.Drawing.Size(136, 13)
        Me.MappingHintLabel.TabIndex = 53
        Me.MappingHintLabel.Text = Strings2.MappingHintLabelText
        '
        'ModeRadioPanel
        '
        Me.ModeRadioPanel.Controls.Add(Me.AdvancedModeRadio)
        Me.ModeRadioPanel.Controls.Add(Me.StandardModeRadio)
        Me.ModeRadioPanel.Location = New System.Drawing.Point(421, 38)
        Me.ModeRadioPanel.Name = Strings2.ModeRadioPanelName
        Me.ModeRadioPanel.Size = New System.Drawing.Size(91, 23)
        Me.ModeRadioPanel.TabIndex = 52
        '
        'AdvancedModeRadio
        '
        Me.AdvancedModeRadio.AutoSize = True
        Me.AdvancedModeRadio.Location = New System.Drawing.Point(51, 3)
        Me.AdvancedModeRadio.Name = Strings2.AdvancedModeRadioName
        Me.AdvancedModeRadio.Size = New System.Drawing.Size(38, 17)
        Me.AdvancedModeRadio.TabIndex = 52
        Me.AdvancedModeRadio.Text = Strings2.AdvancedModeRadioText
        Me.AdvancedModeRadio.UseVisualStyleBackColor = True
        '
        'StandardModeRadio
        '
        Me.StandardModeRadio.AutoSize = True
        Me.StandardModeRadio.Checked = True
        Me.StandardModeRadio.Location = New System.Drawing.Point(3, 3)
        Me.StandardModeRadio.Name = Strings2.StandardModeRadioName
        Me.StandardModeRadio.Size = New System.Drawing.Size(42, 17)
        Me.StandardModeRadio.TabIndex = 51
        Me.StandardModeRadio.TabStop = True
        Me.StandardModeRadio.Text = Strings2.StandardModeRadioText
        Me.StandardModeRadio.UseVisualStyleBackColor = True
        '
        'PreviewButton
        '
        Me.PreviewButton.Location = New System.Drawing.Point(359, 9)
        Me.PreviewButton.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.PreviewButton.Name = Strings2.PreviewButtonName
        Me.PreviewButton.Size = New System.Drawing.Size(119, 25)
        Me.PreviewButton.TabIndex = 54
        Me.PreviewButton.Text = Strings2.PreviewButtonText
        Me.PreviewButton.UseVisualStyleBackColor = True
        Me.PreviewButton.Visible = False
        '
        'MappingComboBox
        '
        Me.MappingComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.MappingComboBox.FormattingEnabled = True
        Me.MappingComboBox.Location = New System.Drawing.Point(177, 12)
        Me.MappingComboBox.Name = Strings2.MappingComboBoxName
        Me.MappingComboBox.Size = New System.Drawing.Size(162, 21)
        Me.MappingComboBox.TabIndex = 51
        '
        'Validator
        '
        Me.Validator.ContainerControl = Me
        '
        'ImportMappingPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.ContentPanel)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Documentation = New Pelvera.Utilities.Controls.UserDocumentation(Strings2.ImportMappingHelpTopic)
        Me.Name = Strings2.ImportMappingPageName
        Me.Size = New System.Drawing.Size(694, 344)
        Me.TabText = Strings2.ImportMappingPageTitle
        Me.ButtonPanel.ResumeLayout(False)
        Me.ContentPanel.ResumeLayout(False)
        Me.OptionsPanel.ResumeLayout(False)
        Me.OptionsPanel.PerformLayout()
        Me.FirstRowPanel.ResumeLayout(False)
        Me.FirstRowPanel.PerformLayout()
        Me.FolderRowPanel.ResumeLayout(False)
        Me.FolderRowPanel.PerformLayout()
        Me.NameRowPanel.ResumeLayout(False)
        Me.NameRowPanel.PerformLayout()
        Me.DateRowPanel.ResumeLayout(False)
        Me.DateRowPanel.PerformLayout()
        Me.MappingSelectionPanel.ResumeLayout(False)
        Me.MappingSelectionPanel.PerformLayout()
        Me.ModeRadioPanel.ResumeLayout(False)
        Me.ModeRadioPanel.PerformLayout()
        CType(Me.Validator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MappingSettingsButton As System.Windows.Forms.Button
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents MappingSelectionPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderRowPanel As System.Windows.Forms.Panel
    Friend WithEvents FolderLabel As System.Windows.Forms.Label
    Friend WithEvents FolderComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents NameRowPanel As System.Windows.Forms.Panel
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents NameComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DateRowPanel As System.Windows.Forms.Panel
    Friend WithEvents DateLabel As System.Windows.Forms.Label
    Friend WithEvents DateComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents FirstRowPanel As System.Windows.Forms.Panel
    Friend WithEvents FirstRowLabel As System.Windows.Forms.Label
    Friend WithEvents FirstRowTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FirstRowCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FirstRowComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SecondRowTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SecondRowCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SecondRowComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents SecondRowLabel As System.Windows.Forms.Label
    Friend WithEvents MappingLabel As System.Windows.Forms.Label
    Friend WithEvents MappingHintLabel As System.Windows.Forms.Label
    Friend WithEvents ModeRadioPanel As System.Windows.Forms.Panel
    Friend WithEvents AdvancedModeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents StandardModeRadio As System.Windows.Forms.RadioButton
    Friend WithEvents PreviewButton As System.Windows.Forms.Button
    Friend WithEvents MappingComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents NameHintLabel As System.Windows.Forms.Label
    Friend WithEvents FolderHintLabel As System.Windows.Forms.Label
    Friend WithEvents DateHintLabel As System.Windows.Forms.Label
    Friend WithEvents Validator As System.Windows.Forms.ErrorProvider

End Class
End Namespace
