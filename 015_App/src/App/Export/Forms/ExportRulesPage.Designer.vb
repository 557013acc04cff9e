Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportRulesPage
    Inherits WizardViews.WizardPageBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If (disposing) Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Dim FieldLabel As System.Windows.Forms.Label
        Dim Label3 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportRulesPage))
        Me.NavigatorSeperatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.RulesList = New System.Windows.Forms.ListBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ClearAllButton = New System.Windows.Forms.Button()
        Me.AdvancedFilterImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.DeleteRuleButton = New System.Windows.Forms.Button()
        Me.DeleteCloseBracketButton = New System.Windows.Forms.Button()
        Me.DeleteOpenBracketButton = New System.Windows.Forms.Button()
        Me.ImportLabel = New System.Windows.Forms.Label()
        Me.CloseBracketButton = New System.Windows.Forms.Button()
        Me.OpenBracketButton = New System.Windows.Forms.Button()
        Me.OrToFilterButton = New System.Windows.Forms.Button()
        Me.AndToFilterButton = New System.Windows.Forms.Button()
        Me.FieldCombo = New System.Windows.Forms.ComboBox()
        Me.OperatorCombo = New System.Windows.Forms.ComboBox()
        Me.DontApplyRadioButton = New System.Windows.Forms.RadioButton()
        Me.ApplyRadioButton = New System.Windows.Forms.RadioButton()
        Me.ImportRadioButton = New System.Windows.Forms.RadioButton()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.RulesPanel = New System.Windows.Forms.Panel()
        Me.AddFieldsButton = New System.Windows.Forms.Button()
        Me.ValuePanel = New System.Windows.Forms.Panel()
        Me.ValueCombo = New System.Windows.Forms.ComboBox()
        Me.ValueText = New System.Windows.Forms.TextBox()
        Me.ValueDate = New System.Windows.Forms.DateTimePicker()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.DontImportRadioButton = New System.Windows.Forms.RadioButton()
        Label3 = New System.Windows.Forms.Label()
        FieldLabel = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RulesPanel.SuspendLayout()
        Me.ValuePanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        Label3.AutoSize = True
        Label3.Location = New System.Drawing.Point(240, 9)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(48, 13)
        Label3.TabIndex = 2
        Label3.Text = "Operator"
        '
        'FieldLabel
        '
        FieldLabel.AutoSize = True
        FieldLabel.Location = New System.Drawing.Point(3, 9)
        FieldLabel.Name = ReportStrings.fqz()
        FieldLabel.Size = New System.Drawing.Size(60, 13)
        FieldLabel.TabIndex = 1
        FieldLabel.Text = ReportStrings.etc()
        '
        'NavigatorSeperatorGroupBox
        '
        Me.NavigatorSeperatorGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigatorSeperatorGroupBox.Location = New System.Drawing.Point(5, 1)
        Me.NavigatorSeperatorGroupBox.Name = "NavigatorSeperatorGroupBox"
        Me.NavigatorSeperatorGroupBox.Size = New System.Drawing.Size(565, 3)
        Me.NavigatorSeperatorGroupBox.TabIndex = 0
        Me.NavigatorSeperatorGroupBox.TabStop = False
        '
        'RulesList
        '
        Me.RulesList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RulesList.FormattingEnabled = True
        Me.RulesList.IntegralHeight = False
        Me.RulesList.Location = New System.Drawing.Point(3, 102)
        Me.RulesList.Name = "RulesList"
        Me.RulesList.Size = New System.Drawing.Size(565, 137)
        Me.RulesList.TabIndex = 16
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 86)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Rule Items"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ClearAllButton
        '
        Me.ClearAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearAllButton.ImageIndex = 5
        Me.ClearAllButton.ImageList = Me.AdvancedFilterImageList
        Me.ClearAllButton.Location = New System.Drawing.Point(538, 76)
        Me.ClearAllButton.Name = "ClearAllButton"
        Me.ClearAllButton.Size = New System.Drawing.Size(32, 23)
        Me.ClearAllButton.TabIndex = 15
        Me.ClearAllButton.UseVisualStyleBackColor = True
        '
        'AdvancedFilterImageList
        '
        Me.AdvancedFilterImageList.ImageStream = CType(resources.GetObject("AdvancedFilterImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.AdvancedFilterImageList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.AdvancedFilterImageList.Images.SetKeyName(0, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(1, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(2, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(3, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(4, "")
        Me.AdvancedFilterImageList.Images.SetKeyName(5, "")
        '
        'DeleteRuleButton
        '
        Me.DeleteRuleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteRuleButton.ImageIndex = 3
        Me.DeleteRuleButton.ImageList = Me.AdvancedFilterImageList
        Me.DeleteRuleButton.Location = New System.Drawing.Point(507, 76)
        Me.DeleteRuleButton.Name = "DeleteRuleButton"
        Me.DeleteRuleButton.Size = New System.Drawing.Size(32, 23)
        Me.DeleteRuleButton.TabIndex = 14
        Me.DeleteRuleButton.UseVisualStyleBackColor = True
        '
        'DeleteCloseBracketButton
        '
        Me.DeleteCloseBracketButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteCloseBracketButton.ImageIndex = 2
        Me.DeleteCloseBracketButton.ImageList = Me.AdvancedFilterImageList
        Me.DeleteCloseBracketButton.Location = New System.Drawing.Point(476, 76)
        Me.DeleteCloseBracketButton.Name = "DeleteCloseBracketButton"
        Me.DeleteCloseBracketButton.Size = New System.Drawing.Size(32, 23)
        Me.DeleteCloseBracketButton.TabIndex = 13
        Me.DeleteCloseBracketButton.UseVisualStyleBackColor = True
        '
        'DeleteOpenBracketButton
        '
        Me.DeleteOpenBracketButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteOpenBracketButton.ImageIndex = 4
        Me.DeleteOpenBracketButton.ImageList = Me.AdvancedFilterImageList
        Me.DeleteOpenBracketButton.Location = New System.Drawing.Point(445, 76)
        Me.DeleteOpenBracketButton.Name = "DeleteOpenBracketButton"
        Me.DeleteOpenBracketButton.Size = New System.Drawing.Size(32, 23)
        Me.DeleteOpenBracketButton.TabIndex = 12
        Me.DeleteOpenBracketButton.UseVisualStyleBackColor = True
        '
        'ImportLabel
        '
        Me.ImportLabel.AutoSize = True
        Me.ImportLabel.Location = New System.Drawing.Point(5, 5)
        Me.ImportLabel.Name = "ImportLabel"
        Me.ImportLabel.Size = New System.Drawing.Size(229, 13)
        Me.ImportLabel.TabIndex = 0
        Me.ImportLabel.Text = "Import if the documents match the following rule"
        '
        'CloseBracketButton
        '
        Me.CloseBracketButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseBracketButton.ImageIndex = 1
        Me.CloseBracketButton.ImageList = Me.AdvancedFilterImageList
        Me.CloseBracketButton.Location = New System.Drawing.Point(414, 76)
        Me.CloseBracketButton.Name = "CloseBracketButton"
        Me.CloseBracketButton.Size = New System.Drawing.Size(32, 23)
        Me.CloseBracketButton.TabIndex = 11
        Me.CloseBracketButton.UseVisualStyleBackColor = True
        '
        'OpenBracketButton
        '
        Me.OpenBracketButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpenBracketButton.ImageIndex = 0
        Me.OpenBracketButton.ImageList = Me.AdvancedFilterImageList
        Me.OpenBracketButton.Location = New System.Drawing.Point(383, 76)
        Me.OpenBracketButton.Name = "OpenBracketButton"
        Me.OpenBracketButton.Size = New System.Drawing.Size(32, 23)
        Me.OpenBracketButton.TabIndex = 10
        Me.OpenBracketButton.UseVisualStyleBackColor = True
        '
        'OrToFilterButton
        '
        Me.OrToFilterButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OrToFilterButton.Location = New System.Drawing.Point(350, 50)
        Me.OrToFilterButton.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.OrToFilterButton.Name = "OrToFilterButton"
        Me.OrToFilterButton.Size = New System.Drawing.Size(221, 23)
        Me.OrToFilterButton.TabIndex = 8
        Me.OrToFilterButton.Text = "Add this rule item as an ""or"" condition"
        Me.OrToFilterButton.UseVisualStyleBackColor = True
        '
        'AndToFilterButton
        '
        Me.AndToFilterButton.Location = New System.Drawing.Point(3, 50)
        Me.AndToFilterButton.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.AndToFilterButton.Name = "AndToFilterButton"
        Me.AndToFilterButton.Size = New System.Drawing.Size(231, 23)
        Me.AndToFilterButton.TabIndex = 6
        Me.AndToFilterButton.Text = "Add this as the first rule item"
        Me.AndToFilterButton.UseVisualStyleBackColor = True
        '
        'FieldCombo
        '
        Me.FieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldCombo.FormattingEnabled = True
        Me.FieldCombo.Location = New System.Drawing.Point(3, 25)
        Me.FieldCombo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.FieldCombo.Name = "FieldCombo"
        Me.FieldCombo.Size = New System.Drawing.Size(231, 21)
        Me.FieldCombo.Sorted = True
        Me.FieldCombo.TabIndex = 4
        '
        'OperatorCombo
        '
        Me.OperatorCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperatorCombo.FormattingEnabled = True
        Me.OperatorCombo.Location = New System.Drawing.Point(240, 25)
        Me.OperatorCombo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.OperatorCombo.Name = "OperatorCombo"
        Me.OperatorCombo.Size = New System.Drawing.Size(104, 21)
        Me.OperatorCombo.TabIndex = 5
        '
        'DontApplyRadioButton
        '
        Me.DontApplyRadioButton.AutoSize = True
        Me.DontApplyRadioButton.Checked = True
        Me.DontApplyRadioButton.Location = New System.Drawing.Point(12, 3)
        Me.DontApplyRadioButton.Name = "DontApplyRadioButton"
        Me.DontApplyRadioButton.Size = New System.Drawing.Size(156, 17)
        Me.DontApplyRadioButton.TabIndex = 0
        Me.DontApplyRadioButton.TabStop = True
        Me.DontApplyRadioButton.Text = "Do not apply any condition"
        Me.DontApplyRadioButton.UseVisualStyleBackColor = True
        '
        'ApplyRadioButton
        '
        Me.ApplyRadioButton.AutoSize = True
        Me.ApplyRadioButton.Location = New System.Drawing.Point(195, 3)
        Me.ApplyRadioButton.Name = "ApplyRadioButton"
        Me.ApplyRadioButton.Size = New System.Drawing.Size(164, 17)
        Me.ApplyRadioButton.TabIndex = 1
        Me.ApplyRadioButton.Text = "Apply the following condition"
        Me.ApplyRadioButton.UseVisualStyleBackColor = True
        '
        'ImportRadioButton
        '
        Me.ImportRadioButton.AutoSize = True
        Me.ImportRadioButton.Checked = True
        Me.ImportRadioButton.Location = New System.Drawing.Point(267, 4)
        Me.ImportRadioButton.Name = "ImportRadioButton"
        Me.ImportRadioButton.Size = New System.Drawing.Size(63, 17)
        Me.ImportRadioButton.TabIndex = 1
        Me.ImportRadioButton.TabStop = True
        Me.ImportRadioButton.Text = "Import"
        Me.ImportRadioButton.UseVisualStyleBackColor = True
        '
        'ValueLabel
        '
        Me.ValueLabel.AutoSize = True
        Me.ValueLabel.Location = New System.Drawing.Point(347, 9)
        Me.ValueLabel.Name = "ValueLabel"
        Me.ValueLabel.Size = New System.Drawing.Size(34, 13)
        Me.ValueLabel.TabIndex = 3
        Me.ValueLabel.Text = "Value"
        '
        'RulesPanel
        '
        Me.RulesPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RulesPanel.Controls.Add(Me.AddFieldsButton)
        Me.RulesPanel.Controls.Add(Me.ValuePanel)
        Me.RulesPanel.Controls.Add(Me.Panel2)
        Me.RulesPanel.Controls.Add(Me.NavigatorSeperatorGroupBox)
        Me.RulesPanel.Controls.Add(Me.RulesList)
        Me.RulesPanel.Controls.Add(Me.Label5)
        Me.RulesPanel.Controls.Add(Me.ClearAllButton)
        Me.RulesPanel.Controls.Add(Me.DeleteRuleButton)
        Me.RulesPanel.Controls.Add(Me.DeleteCloseBracketButton)
        Me.RulesPanel.Controls.Add(Me.DeleteOpenBracketButton)
        Me.RulesPanel.Controls.Add(Me.CloseBracketButton)
        Me.RulesPanel.Controls.Add(Me.OpenBracketButton)
        Me.RulesPanel.Controls.Add(Me.OrToFilterButton)
        Me.RulesPanel.Controls.Add(Me.AndToFilterButton)
        Me.RulesPanel.Controls.Add(Me.FieldCombo)
        Me.RulesPanel.Controls.Add(Me.OperatorCombo)
        Me.RulesPanel.Controls.Add(Label3)
        Me.RulesPanel.Controls.Add(Me.ValueLabel)
        Me.RulesPanel.Controls.Add(FieldLabel)
        Me.RulesPanel.Location = New System.Drawing.Point(5, 20)
        Me.RulesPanel.Name = "RulesPanel"
        Me.RulesPanel.Size = New System.Drawing.Size(574, 270)
        Me.RulesPanel.TabIndex = 2
        '
        'AddFieldsButton
        '
        Me.AddFieldsButton.Location = New System.Drawing.Point(241, 50)
        Me.AddFieldsButton.Name = "AddFieldsButton"
        Me.AddFieldsButton.Size = New System.Drawing.Size(104, 23)
        Me.AddFieldsButton.TabIndex = 7
        Me.AddFieldsButton.Text = "Add Fields"
        Me.AddFieldsButton.UseVisualStyleBackColor = True
        '
        'ValuePanel
        '
        Me.ValuePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValuePanel.Controls.Add(Me.ValueCombo)
        Me.ValuePanel.Controls.Add(Me.ValueText)
        Me.ValuePanel.Controls.Add(Me.ValueDate)
        Me.ValuePanel.Location = New System.Drawing.Point(350, 25)
        Me.ValuePanel.Name = "ValuePanel"
        Me.ValuePanel.Size = New System.Drawing.Size(220, 21)
        Me.ValuePanel.TabIndex = 5
        '
        'ValueCombo
        '
        Me.ValueCombo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValueCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ValueCombo.FormattingEnabled = True
        Me.ValueCombo.Location = New System.Drawing.Point(0, 0)
        Me.ValueCombo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.ValueCombo.Name = "ValueCombo"
        Me.ValueCombo.Size = New System.Drawing.Size(220, 21)
        Me.ValueCombo.TabIndex = 0
        '
        'ValueText
        '
        Me.ValueText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValueText.Location = New System.Drawing.Point(0, 0)
        Me.ValueText.Margin = New System.Windows.Forms.Padding(0)
        Me.ValueText.Name = "ValueText"
        Me.ValueText.Size = New System.Drawing.Size(220, 20)
        Me.ValueText.TabIndex = 5
        '
        'ValueDate
        '
        Me.ValueDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValueDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.ValueDate.Location = New System.Drawing.Point(0, 0)
        Me.ValueDate.Name = "ValueDate"
        Me.ValueDate.Size = New System.Drawing.Size(220, 20)
        Me.ValueDate.TabIndex = 6
        Me.ValueDate.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ImportLabel)
        Me.Panel2.Controls.Add(Me.ImportRadioButton)
        Me.Panel2.Controls.Add(Me.DontImportRadioButton)
        Me.Panel2.Location = New System.Drawing.Point(1, 245)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(570, 22)
        Me.Panel2.TabIndex = 17
        '
        'DontImportRadioButton
        '
        Me.DontImportRadioButton.AutoSize = True
        Me.DontImportRadioButton.Location = New System.Drawing.Point(338, 3)
        Me.DontImportRadioButton.Name = "DontImportRadioButton"
        Me.DontImportRadioButton.Size = New System.Drawing.Size(81, 17)
        Me.DontImportRadioButton.TabIndex = 2
        Me.DontImportRadioButton.Text = "Don't Import"
        Me.DontImportRadioButton.UseVisualStyleBackColor = True
        '
        'ExportRulesPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DontApplyRadioButton)
        Me.Controls.Add(Me.ApplyRadioButton)
        Me.Controls.Add(Me.RulesPanel)
        Me.HeaderText = "Conditionally import the file in the list library"
        Me.Name = "AddFilledRuleView"
        Me.Size = New System.Drawing.Size(582, 300)
        Me.ViewTitle = "Conditionally import the file in the list library"
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RulesPanel.ResumeLayout(False)
        Me.RulesPanel.PerformLayout()
        Me.ValuePanel.ResumeLayout(False)
        Me.ValuePanel.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents NavigatorSeperatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents RulesList As System.Windows.Forms.ListBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ClearAllButton As System.Windows.Forms.Button
    Friend WithEvents AdvancedFilterImageList As System.Windows.Forms.ImageList
    Friend WithEvents DeleteRuleButton As System.Windows.Forms.Button
    Friend WithEvents DeleteCloseBracketButton As System.Windows.Forms.Button
    Friend WithEvents DeleteOpenBracketButton As System.Windows.Forms.Button
    Friend WithEvents ImportLabel As System.Windows.Forms.Label
    Friend WithEvents CloseBracketButton As System.Windows.Forms.Button
    Friend WithEvents OpenBracketButton As System.Windows.Forms.Button
    Friend WithEvents OrToFilterButton As System.Windows.Forms.Button
    Friend WithEvents AndToFilterButton As System.Windows.Forms.Button
    Friend WithEvents FieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents OperatorCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DontApplyRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ApplyRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ImportRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents ValueLabel As System.Windows.Forms.Label
    Friend WithEvents RulesPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents DontImportRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AddFieldsButton As System.Windows.Forms.Button
    Friend WithEvents ValuePanel As System.Windows.Forms.Panel
    Friend WithEvents ValueCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ValueText As System.Windows.Forms.TextBox
    Friend WithEvents ValueDate As System.Windows.Forms.DateTimePicker
End Class
End Namespace
