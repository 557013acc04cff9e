Namespace App.MetadataPages
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MetadataRulesForm
    Inherits WizardPageBase

    '''<summary>
    '''Dispose overridden to clean up the component-list.
    '''</summary>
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

    'REQUIRED BY THE DOCUMENT DESIGNER
    Private components As System.ComponentModel.IContainer

    'NOTE: The designer requires the following method, it can be modified using the document designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim fieldLabel2 As System.Windows.Forms.Label
        Dim fieldLabel1 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MetadataRulesForm))
        Me.SeparatorBox = New System.Windows.Forms.GroupBox
        Me.RuleList = New System.Windows.Forms.ListBox
        Me.RuleListLabel = New System.Windows.Forms.Label
        Me.ClearButton = New System.Windows.Forms.Button
        Me.ButtonImages = New System.Windows.Forms.ImageList(Me.components)
        Me.RemoveButton = New System.Windows.Forms.Button
        Me.RemoveSuffixButton = New System.Windows.Forms.Button
        Me.RemovePrefixButton = New System.Windows.Forms.Button
        Me.InfoLabel = New System.Windows.Forms.Label
        Me.AddSuffixButton = New System.Windows.Forms.Button
        Me.AddPrefixButton = New System.Windows.Forms.Button
        Me.AddConditionButton = New System.Windows.Forms.Button
        Me.AddRuleButton = New System.Windows.Forms.Button
        Me.FieldCombo = New System.Windows.Forms.ComboBox
        Me.OperatorCombo = New System.Windows.Forms.ComboBox
        Me.NoConditionRadio = New System.Windows.Forms.RadioButton
        Me.ApplyConditionRadio = New System.Windows.Forms.RadioButton
        Me.ImportIfSatisfiedRadio = New System.Windows.Forms.RadioButton
        Me.ValueLabel = New System.Windows.Forms.Label
        Me.ConditionPanel = New System.Windows.Forms.Panel
        Me.BrowseButton = New System.Windows.Forms.Button
        Me.ValuePanel = New System.Windows.Forms.Panel
        Me.ValueCombo = New System.Windows.Forms.ComboBox
        Me.ValueTextBox = New System.Windows.Forms.TextBox
        Me.ValueDatePicker = New System.Windows.Forms.DateTimePicker
        Me.ImportModePanel = New System.Windows.Forms.Panel
        Me.ImportIfNotSatisfiedRadio = New System.Windows.Forms.RadioButton
        fieldLabel1 = New System.Windows.Forms.Label
        fieldLabel2 = New System.Windows.Forms.Label
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ConditionPanel.SuspendLayout()
        Me.ValuePanel.SuspendLayout()
        Me.ImportModePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'fieldLabel1
        '
        fieldLabel1.AutoSize = True
        fieldLabel1.Location = New System.Drawing.Point(229, 9)
        fieldLabel1.Name = MessageText.OperatorLabelName()
        fieldLabel1.Size = New System.Drawing.Size(48, 13)
        fieldLabel1.TabIndex = 2
        fieldLabel1.Text = MessageText.OperatorLabelText()
        '
        'fieldLabel2
        '
        fieldLabel2.AutoSize = True
        fieldLabel2.Location = New System.Drawing.Point(3, 9)
        fieldLabel2.Name = MessageText.FieldLabelName()
        fieldLabel2.Size = New System.Drawing.Size(60, 13)
        fieldLabel2.TabIndex = 0
        fieldLabel2.Text = MessageText.FieldLabelText()
        '
        'SeparatorBox
        '
        Me.SeparatorBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SeparatorBox.Location = New System.Drawing.Point(5, 1)
        Me.SeparatorBox.Name = MessageText.SeparatorBoxName()
        Me.SeparatorBox.Size = New System.Drawing.Size(626, 3)
        Me.SeparatorBox.TabIndex = 56
        Me.SeparatorBox.TabStop = False
        '
        'RuleList
        '
        Me.RuleList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RuleList.FormattingEnabled = True
        Me.RuleList.IntegralHeight = False
        Me.RuleList.Location = New System.Drawing.Point(5, 98)
        Me.RuleList.Name = MessageText.RuleListName()
        Me.RuleList.Size = New System.Drawing.Size(626, 157)
        Me.RuleList.TabIndex = 55
        '
        'RuleListLabel
        '
        Me.RuleListLabel.AutoSize = True
        Me.RuleListLabel.Location = New System.Drawing.Point(3, 84)
        Me.RuleListLabel.Name = MessageText.RuleListLabelName()
        Me.RuleListLabel.Size = New System.Drawing.Size(59, 13)
        Me.RuleListLabel.TabIndex = 54
        Me.RuleListLabel.Text = MessageText.RuleListLabelText()
        Me.RuleListLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ClearButton
        '
        Me.ClearButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearButton.ImageIndex = 5
        Me.ClearButton.ImageList = Me.ButtonImages
        Me.ClearButton.Location = New System.Drawing.Point(600, 72)
        Me.ClearButton.Name = MessageText.ClearButtonName()
        Me.ClearButton.Size = New System.Drawing.Size(32, 23)
        Me.ClearButton.TabIndex = 53
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'ButtonImages
        '
        Me.ButtonImages.ImageStream = CType(resources.GetObject(MessageText.ButtonImagesStream()), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImages.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ButtonImages.Images.SetKeyName(0, MessageText.ButtonImageKey0())
        Me.ButtonImages.Images.SetKeyName(1, MessageText.ButtonImageKey1())
        Me.ButtonImages.Images.SetKeyName(2, MessageText.ButtonImageKey2())
        Me.ButtonImages.Images.SetKeyName(3, MessageText.ButtonImageKey3())
        Me.ButtonImages.Images.SetKeyName(4, MessageText.ButtonImageKey4())
        Me.ButtonImages.Images.SetKeyName(5, MessageText.ButtonImageKey5())
        '
        'RemoveButton
        '
        Me.RemoveButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveButton.ImageIndex = 3
        Me.RemoveButton.ImageList = Me.ButtonImages
        Me.RemoveButton.Location = New System.Drawing.Point(569, 72)
        Me.RemoveButton.Name = MessageText.RemoveButtonName()
        Me.RemoveButton.Size = New System.Drawing.Size(32, 23)
        Me.RemoveButton.TabIndex = 52
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'RemoveSuffixButton
        '
        Me.RemoveSuffixButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemoveSuffixButton.ImageIndex = 2
        Me.RemoveSuffixButton.ImageList = Me.ButtonImages
        Me.RemoveSuffixButton.Location = New System.Drawing.Point(538, 72)
        Me.RemoveSuffixButton.Name = MessageText.RemoveSuffixButtonName()
        Me.RemoveSuffixButton.Size = New System.Drawing.Size(32, 23)
        Me.RemoveSuffixButton.TabIndex = 51
        Me.RemoveSuffixButton.UseVisualStyleBackColor = True
        '
        'RemovePrefixButton
        '
        Me.RemovePrefixButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RemovePrefixButton.ImageIndex = 4
        Me.RemovePrefixButton.ImageList = Me.ButtonImages
        Me.RemovePrefixButton.Location = New System.Drawing.Point(507, 72)
        Me.RemovePrefixButton.Name = MessageText.RemovePrefixButtonName()
        Me.RemovePrefixButton.Size = New System.Drawing.Size(32, 23)
        Me.RemovePrefixButton.TabIndex = 50
        Me.RemovePrefixButton.UseVisualStyleBackColor = True
        '
        'InfoLabel
        '
        Me.InfoLabel.AutoSize = True
        Me.InfoLabel.Location = New System.Drawing.Point(4, 5)
        Me.InfoLabel.Name = MessageText.InfoLabelName()
        Me.InfoLabel.Size = New System.Drawing.Size(325, 13)
        Me.InfoLabel.TabIndex = 24
        Me.InfoLabel.Text = MessageText.InfoLabelText()
        '
        'AddSuffixButton
        '
        Me.AddSuffixButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddSuffixButton.ImageIndex = 1
        Me.AddSuffixButton.ImageList = Me.ButtonImages
        Me.AddSuffixButton.Location = New System.Drawing.Point(476, 72)
        Me.AddSuffixButton.Name = MessageText.AddSuffixButtonName()
        Me.AddSuffixButton.Size = New System.Drawing.Size(32, 23)
        Me.AddSuffixButton.TabIndex = 49
        Me.AddSuffixButton.UseVisualStyleBackColor = True
        '
        'AddPrefixButton
        '
        Me.AddPrefixButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddPrefixButton.ImageIndex = 0
        Me.AddPrefixButton.ImageList = Me.ButtonImages
        Me.AddPrefixButton.Location = New System.Drawing.Point(445, 72)
        Me.AddPrefixButton.Name = MessageText.AddPrefixButtonName()
        Me.AddPrefixButton.Size = New System.Drawing.Size(32, 23)
        Me.AddPrefixButton.TabIndex = 48
        Me.AddPrefixButton.UseVisualStyleBackColor = True
        '
        'AddConditionButton
        '
        Me.AddConditionButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddConditionButton.Location = New System.Drawing.Point(341, 48)
        Me.AddConditionButton.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.AddConditionButton.Name = MessageText.AddConditionButtonName()
        Me.AddConditionButton.Size = New System.Drawing.Size(291, 23)
        Me.AddConditionButton.TabIndex = 47
        Me.AddConditionButton.Text = MessageText.AddConditionButtonText()
        Me.AddConditionButton.UseVisualStyleBackColor = True
        '
        'AddRuleButton
        '
        Me.AddRuleButton.Location = New System.Drawing.Point(6, 48)
        Me.AddRuleButton.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.AddRuleButton.Name = MessageText.AddRuleButtonName()
        Me.AddRuleButton.Size = New System.Drawing.Size(221, 23)
        Me.AddRuleButton.TabIndex = 46
        Me.AddRuleButton.Text = MessageText.AddRuleButtonText()
        Me.AddRuleButton.UseVisualStyleBackColor = True
        '
        'FieldCombo
        '
        Me.FieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldCombo.FormattingEnabled = True
        Me.FieldCombo.Location = New System.Drawing.Point(6, 25)
        Me.FieldCombo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.FieldCombo.Name = MessageText.FieldComboName()
        Me.FieldCombo.Size = New System.Drawing.Size(221, 21)
        Me.FieldCombo.Sorted = True
        Me.FieldCombo.TabIndex = 1
        '
        'OperatorCombo
        '
        Me.OperatorCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperatorCombo.FormattingEnabled = True
        Me.OperatorCombo.Location = New System.Drawing.Point(232, 25)
        Me.OperatorCombo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.OperatorCombo.Name = MessageText.OperatorComboName()
        Me.OperatorCombo.Size = New System.Drawing.Size(104, 21)
        Me.OperatorCombo.TabIndex = 3
        '
        'NoConditionRadio
        '
        Me.NoConditionRadio.AutoSize = True
        Me.NoConditionRadio.Checked = True
        Me.NoConditionRadio.Location = New System.Drawing.Point(10, 0)
        Me.NoConditionRadio.Name = MessageText.NoConditionRadioName()
        Me.NoConditionRadio.Size = New System.Drawing.Size(156, 17)
        Me.NoConditionRadio.TabIndex = 3
        Me.NoConditionRadio.TabStop = True
        Me.NoConditionRadio.Text = MessageText.NoConditionRadioText()
        Me.NoConditionRadio.UseVisualStyleBackColor = True
        '
        'ApplyConditionRadio
        '
        Me.ApplyConditionRadio.AutoSize = True
        Me.ApplyConditionRadio.Location = New System.Drawing.Point(195, 0)
        Me.ApplyConditionRadio.Name = MessageText.ApplyConditionRadioName()
        Me.ApplyConditionRadio.Size = New System.Drawing.Size(164, 17)
        Me.ApplyConditionRadio.TabIndex = 4
        Me.ApplyConditionRadio.Text = MessageText.ApplyConditionRadioText()
        Me.ApplyConditionRadio.UseVisualStyleBackColor = True
        '
        'ImportIfSatisfiedRadio
        '
        Me.ImportIfSatisfiedRadio.AutoSize = True
        Me.ImportIfSatisfiedRadio.Checked = True
        Me.ImportIfSatisfiedRadio.Location = New System.Drawing.Point(346, 3)
        Me.ImportIfSatisfiedRadio.Name = MessageText.ImportIfSatisfiedRadioName()
        Me.ImportIfSatisfiedRadio.Size = New System.Drawing.Size(63, 17)
        Me.ImportIfSatisfiedRadio.TabIndex = 22
        Me.ImportIfSatisfiedRadio.TabStop = True
        Me.ImportIfSatisfiedRadio.Text = MessageText.ImportIfSatisfiedRadioText()
        Me.ImportIfSatisfiedRadio.UseVisualStyleBackColor = True
        '
        'ValueLabel
        '
        Me.ValueLabel.AutoSize = True
        Me.ValueLabel.Location = New System.Drawing.Point(343, 9)
        Me.ValueLabel.Name = MessageText.ValueLabelName()
        Me.ValueLabel.Size = New System.Drawing.Size(34, 13)
        Me.ValueLabel.TabIndex = 4
        Me.ValueLabel.Text = MessageText.ValueLabelText()
        '
        'ConditionPanel
        '
        Me.ConditionPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ConditionPanel.Controls.Add(Me.BrowseButton)
        Me.ConditionPanel.Controls.Add(Me.ValuePanel)
        Me.ConditionPanel.Controls.Add(Me.ImportModePanel)
        Me.ConditionPanel.Controls.Add(Me.SeparatorBox)
        Me.ConditionPanel.Controls.Add(Me.RuleList)
        Me.ConditionPanel.Controls.Add(Me.RuleListLabel)
        Me.ConditionPanel.Controls.Add(Me.ClearButton)
        Me.ConditionPanel.Controls.Add(Me.RemoveButton)
        Me.ConditionPanel.Controls.Add(Me.RemoveSuffixButton)
        Me.ConditionPanel.Controls.Add(Me.RemovePrefixButton)
        Me.ConditionPanel.Controls.Add(Me.AddSuffixButton)
        Me.ConditionPanel.Controls.Add(Me.AddPrefixButton)
        Me.ConditionPanel.Controls.Add(Me.AddConditionButton)
        Me.ConditionPanel.Controls.Add(Me.AddRuleButton)
        Me.ConditionPanel.Controls.Add(Me.FieldCombo)
        Me.ConditionPanel.Controls.Add(Me.OperatorCombo)
        Me.ConditionPanel.Controls.Add(fieldLabel1)
        Me.ConditionPanel.Controls.Add(Me.ValueLabel)
        Me.ConditionPanel.Controls.Add(fieldLabel2)
        Me.ConditionPanel.Location = New System.Drawing.Point(5, 23)
        Me.ConditionPanel.Name = MessageText.ConditionPanelName()
        Me.ConditionPanel.Size = New System.Drawing.Size(635, 282)
        Me.ConditionPanel.TabIndex = 5
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(232, 48)
        Me.BrowseButton.Name = MessageText.BrowseButtonName()
        Me.BrowseButton.Size = New System.Drawing.Size(104, 23)
        Me.BrowseButton.TabIndex = 58
        Me.BrowseButton.Text = MessageText.BrowseButtonText()
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'ValuePanel
        '
        Me.ValuePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValuePanel.Controls.Add(Me.ValueCombo)
        Me.ValuePanel.Controls.Add(Me.ValueTextBox)
        Me.ValuePanel.Controls.Add(Me.ValueDatePicker)
        Me.ValuePanel.Location = New System.Drawing.Point(341, 25)
        Me.ValuePanel.Name = MessageText.ValuePanelName()
        Me.ValuePanel.Size = New System.Drawing.Size(290, 21)
        Me.ValuePanel.TabIndex = 5
        '
        'ValueCombo
        '
        Me.ValueCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValueCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ValueCombo.FormattingEnabled = True
        Me.ValueCombo.Location = New System.Drawing.Point(0, 0)
        Me.ValueCombo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.ValueCombo.Name = MessageText.ValueComboName()
        Me.ValueCombo.Size = New System.Drawing.Size(290, 21)
        Me.ValueCombo.TabIndex = 58
        '
        'ValueTextBox
        '
        Me.ValueTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValueTextBox.Location = New System.Drawing.Point(0, 0)
        Me.ValueTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.ValueTextBox.Name = MessageText.ValueTextBoxName()
        Me.ValueTextBox.Size = New System.Drawing.Size(290, 20)
        Me.ValueTextBox.TabIndex = 5
        '
        'ValueDatePicker
        '
        Me.ValueDatePicker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValueDatePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.ValueDatePicker.Location = New System.Drawing.Point(0, 0)
        Me.ValueDatePicker.Name = MessageText.ValueDatePickerName()
        Me.ValueDatePicker.Size = New System.Drawing.Size(290, 20)
        Me.ValueDatePicker.TabIndex = 6
        Me.ValueDatePicker.Visible = False
        '
        'ImportModePanel
        '
        Me.ImportModePanel.Controls.Add(Me.InfoLabel)
        Me.ImportModePanel.Controls.Add(Me.ImportIfSatisfiedRadio)
        Me.ImportModePanel.Controls.Add(Me.ImportIfNotSatisfiedRadio)
        Me.ImportModePanel.Location = New System.Drawing.Point(0, 258)
        Me.ImportModePanel.Name = MessageText.ImportModePanelName()
        Me.ImportModePanel.Size = New System.Drawing.Size(631, 22)
        Me.ImportModePanel.TabIndex = 57
        '
        'ImportIfNotSatisfiedRadio
        '
        Me.ImportIfNotSatisfiedRadio.AutoSize = True
        Me.ImportIfNotSatisfiedRadio.Location = New System.Drawing.Point(424, 3)
        Me.ImportIfNotSatisfiedRadio.Name = MessageText.ImportIfNotSatisfiedRadioName()
        Me.ImportIfNotSatisfiedRadio.Size = New System.Drawing.Size(81, 17)
        Me.ImportIfNotSatisfiedRadio.TabIndex = 23
        Me.ImportIfNotSatisfiedRadio.Text = MessageText.ImportIfNotSatisfiedRadioText()
        Me.ImportIfNotSatisfiedRadio.UseVisualStyleBackColor = True
        '
        'MetadataRulesForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.NoConditionRadio)
        Me.Controls.Add(Me.ApplyConditionRadio)
        Me.Controls.Add(Me.ConditionPanel)
        Me.SetLabelName(MessageText.PageLabel())
        Me.Name = MessageText.PageName()
        Me.Size = New System.Drawing.Size(643, 308)
        Me.SetViewMode(MessageText.PageViewMode())
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ConditionPanel.ResumeLayout(False)
        Me.ConditionPanel.PerformLayout()
        Me.ValuePanel.ResumeLayout(False)
        Me.ValuePanel.PerformLayout()
        Me.ImportModePanel.ResumeLayout(False)
        Me.ImportModePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents SeparatorBox As System.Windows.Forms.GroupBox
    Friend WithEvents RuleList As System.Windows.Forms.ListBox
    Friend WithEvents RuleListLabel As System.Windows.Forms.Label
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents ButtonImages As System.Windows.Forms.ImageList
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents RemoveSuffixButton As System.Windows.Forms.Button
    Friend WithEvents RemovePrefixButton As System.Windows.Forms.Button
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents AddSuffixButton As System.Windows.Forms.Button
    Friend WithEvents AddPrefixButton As System.Windows.Forms.Button
    Friend WithEvents AddConditionButton As System.Windows.Forms.Button
    Friend WithEvents AddRuleButton As System.Windows.Forms.Button
    Friend WithEvents FieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents OperatorCombo As System.Windows.Forms.ComboBox
    Friend WithEvents NoConditionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ApplyConditionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ImportIfSatisfiedRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ValueLabel As System.Windows.Forms.Label
    Friend WithEvents ConditionPanel As System.Windows.Forms.Panel
    Friend WithEvents ValuePanel As System.Windows.Forms.Panel
    Friend WithEvents ValueCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ValueTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ValueDatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents ImportModePanel As System.Windows.Forms.Panel
    Friend WithEvents ImportIfNotSatisfiedRadio As System.Windows.Forms.RadioButton
    Friend WithEvents BrowseButton As System.Windows.Forms.Button

End Class
End Namespace
