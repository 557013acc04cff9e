Namespace AllListUpdatingWizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateRulesView
    Inherits Pelvera.Windows.Application.UI.FormView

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
        Dim SecondListItemDescriptionLabel As System.Windows.Forms.Label
        Dim CountryListItemDescriptionLabel As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdateRulesView))
        Me.NavigatorSeperatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.RulesList = New System.Windows.Forms.ListBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ClearAllButton = New System.Windows.Forms.Button()
        Me.components = New System.ComponentModel.Container()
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
        Me.Label3 = New System.Windows.Forms.Label()
        Me.RulesPanel = New System.Windows.Forms.Panel()
        Me.AddFieldsButton = New System.Windows.Forms.Button()
        Me.ValuePanel = New System.Windows.Forms.Panel()
        Me.ValueCombo = New System.Windows.Forms.ComboBox()
        Me.ValueText = New System.Windows.Forms.TextBox()
        Me.ValueDate = New System.Windows.Forms.DateTimePicker()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.DontImportRadioButton = New System.Windows.Forms.RadioButton()
        SecondListItemDescriptionLabel = New System.Windows.Forms.Label()
        CountryListItemDescriptionLabel = New System.Windows.Forms.Label()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RulesPanel.SuspendLayout()
        Me.ValuePanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SecondListItemDescriptionLabel
        '
        SecondListItemDescriptionLabel.AutoSize = True
        SecondListItemDescriptionLabel.Location = New System.Drawing.Point(229, 9)
        SecondListItemDescriptionLabel.Name = "SecondListItemDescriptionLabel"
        SecondListItemDescriptionLabel.Size = New System.Drawing.Size(48, 13)
        SecondListItemDescriptionLabel.TabIndex = 2
        SecondListItemDescriptionLabel.Text = "Operator"
        '
        'CountryListItemDescriptionLabel
        '
        CountryListItemDescriptionLabel.AutoSize = True
        CountryListItemDescriptionLabel.Location = New System.Drawing.Point(3, 9)
        CountryListItemDescriptionLabel.Name = "CountryListItemDescriptionLabel"
        CountryListItemDescriptionLabel.Size = New System.Drawing.Size(60, 13)
        CountryListItemDescriptionLabel.TabIndex = 0
        CountryListItemDescriptionLabel.Text = "Field Name"
        '
        'NavigatorSeperatorGroupBox
        '
        Me.NavigatorSeperatorGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigatorSeperatorGroupBox.Location = New System.Drawing.Point(5, 1)
        Me.NavigatorSeperatorGroupBox.Name = "NavigatorSeperatorGroupBox"
        Me.NavigatorSeperatorGroupBox.Size = New System.Drawing.Size(626, 3)
        Me.NavigatorSeperatorGroupBox.TabIndex = 56
        Me.NavigatorSeperatorGroupBox.TabStop = False
        '
        'RulesList
        '
        Me.RulesList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RulesList.FormattingEnabled = True
        Me.RulesList.IntegralHeight = False
        Me.RulesList.Location = New System.Drawing.Point(5, 98)
        Me.RulesList.Name = "RulesList"
        Me.RulesList.Size = New System.Drawing.Size(626, 157)
        Me.RulesList.TabIndex = 55
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 84)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 13)
        Me.Label5.TabIndex = 54
        Me.Label5.Text = "Filter Rules"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ClearAllButton
        '
        Me.ClearAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearAllButton.ImageIndex = 5
        Me.ClearAllButton.ImageList = Me.AdvancedFilterImageList
        Me.ClearAllButton.Location = New System.Drawing.Point(600, 72)
        Me.ClearAllButton.Name = "ClearAllButton"
        Me.ClearAllButton.Size = New System.Drawing.Size(32, 23)
        Me.ClearAllButton.TabIndex = 53
        Me.ClearAllButton.UseVisualStyleBackColor = True
        '
        'AdvancedFilterImageList
        '
        Me.AdvancedFilterImageList.ImageStream = CType(resources.GetObject("AdvancedFilterImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.AdvancedFilterImageList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.AdvancedFilterImageList.Images.SetKeyName(0, "IconListOpenBracket.png")
        Me.AdvancedFilterImageList.Images.SetKeyName(1, "IconListCloseBracket.png")
        Me.AdvancedFilterImageList.Images.SetKeyName(2, "IconListDeleteCloseBracket.png")
        Me.AdvancedFilterImageList.Images.SetKeyName(3, "IconListDelete.png")
        Me.AdvancedFilterImageList.Images.SetKeyName(4, "IconListDeleteOpenBracket.png")
        Me.AdvancedFilterImageList.Images.SetKeyName(5, "IconListClearAll.png")
        '
        'DeleteRuleButton
        '
        Me.DeleteRuleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteRuleButton.ImageIndex = 3
        Me.DeleteRuleButton.ImageList = Me.AdvancedFilterImageList
        Me.DeleteRuleButton.Location = New System.Drawing.Point(569, 72)
        Me.DeleteRuleButton.Name = "DeleteRuleButton"
        Me.DeleteRuleButton.Size = New System.Drawing.Size(32, 23)
        Me.DeleteRuleButton.TabIndex = 52
        Me.DeleteRuleButton.UseVisualStyleBackColor = True
        '
        'DeleteCloseBracketButton
        '
        Me.DeleteCloseBracketButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteCloseBracketButton.ImageIndex = 2
        Me.DeleteCloseBracketButton.ImageList = Me.AdvancedFilterImageList
        Me.DeleteCloseBracketButton.Location = New System.Drawing.Point(538, 72)
        Me.DeleteCloseBracketButton.Name = "DeleteCloseBracketButton"
        Me.DeleteCloseBracketButton.Size = New System.Drawing.Size(32, 23)
        Me.DeleteCloseBracketButton.TabIndex = 51
        Me.DeleteCloseBracketButton.UseVisualStyleBackColor = True
        '
        'DeleteOpenBracketButton
        '
        Me.DeleteOpenBracketButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteOpenBracketButton.ImageIndex = 4
        Me.DeleteOpenBracketButton.ImageList = Me.AdvancedFilterImageList
        Me.DeleteOpenBracketButton.Location = New System.Drawing.Point(507, 72)
        Me.DeleteOpenBracketButton.Name = "DeleteOpenBracketButton"
        Me.DeleteOpenBracketButton.Size = New System.Drawing.Size(32, 23)
        Me.DeleteOpenBracketButton.TabIndex = 50
        Me.DeleteOpenBracketButton.UseVisualStyleBackColor = True
        '
        'ImportLabel
        '
        Me.ImportLabel.AutoSize = True
        Me.ImportLabel.Location = New System.Drawing.Point(4, 5)
        Me.ImportLabel.Name = "ImportLabel"
        Me.ImportLabel.Size = New System.Drawing.Size(325, 13)
        Me.ImportLabel.TabIndex = 24
        Me.ImportLabel.Text = "Select Items Based On Condition When Updating The Site / List"
        '
        'CloseBracketButton
        '
        Me.CloseBracketButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseBracketButton.ImageIndex = 1
        Me.CloseBracketButton.ImageList = Me.AdvancedFilterImageList
        Me.CloseBracketButton.Location = New System.Drawing.Point(476, 72)
        Me.CloseBracketButton.Name = "CloseBracketButton"
        Me.CloseBracketButton.Size = New System.Drawing.Size(32, 23)
        Me.CloseBracketButton.TabIndex = 49
        Me.CloseBracketButton.UseVisualStyleBackColor = True
        '
        'OpenBracketButton
        '
        Me.OpenBracketButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpenBracketButton.ImageIndex = 0
        Me.OpenBracketButton.ImageList = Me.AdvancedFilterImageList
        Me.OpenBracketButton.Location = New System.Drawing.Point(445, 72)
        Me.OpenBracketButton.Name = "OpenBracketButton"
        Me.OpenBracketButton.Size = New System.Drawing.Size(32, 23)
        Me.OpenBracketButton.TabIndex = 48
        Me.OpenBracketButton.UseVisualStyleBackColor = True
        '
        'OrToFilterButton
        '
        Me.OrToFilterButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OrToFilterButton.Location = New System.Drawing.Point(341, 48)
        Me.OrToFilterButton.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.OrToFilterButton.Name = "OrToFilterButton"
        Me.OrToFilterButton.Size = New System.Drawing.Size(291, 23)
        Me.OrToFilterButton.TabIndex = 47
        Me.OrToFilterButton.Text = "Or"
        Me.OrToFilterButton.UseVisualStyleBackColor = True
        '
        'AndToFilterButton
        '
        Me.AndToFilterButton.Location = New System.Drawing.Point(6, 48)
        Me.AndToFilterButton.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.AndToFilterButton.Name = "AndToFilterButton"
        Me.AndToFilterButton.Size = New System.Drawing.Size(221, 23)
        Me.AndToFilterButton.TabIndex = 46
        Me.AndToFilterButton.Text = "And"
        Me.AndToFilterButton.UseVisualStyleBackColor = True
        '
        'FieldCombo
        '
        Me.FieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldCombo.FormattingEnabled = True
        Me.FieldCombo.Location = New System.Drawing.Point(6, 25)
        Me.FieldCombo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.FieldCombo.Name = "FieldCombo"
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
        Me.OperatorCombo.Name = "OperatorCombo"
        Me.OperatorCombo.Size = New System.Drawing.Size(104, 21)
        Me.OperatorCombo.TabIndex = 3
        '
        'DontApplyRadioButton
        '
        Me.DontApplyRadioButton.AutoSize = True
        Me.DontApplyRadioButton.Checked = True
        Me.DontApplyRadioButton.Location = New System.Drawing.Point(10, 0)
        Me.DontApplyRadioButton.Name = "DontApplyRadioButton"
        Me.DontApplyRadioButton.Size = New System.Drawing.Size(156, 17)
        Me.DontApplyRadioButton.TabIndex = 3
        Me.DontApplyRadioButton.TabStop = True
        Me.DontApplyRadioButton.Text = "Don't Apply Import Filter"
        Me.DontApplyRadioButton.UseVisualStyleBackColor = True
        '
        'ApplyRadioButton
        '
        Me.ApplyRadioButton.AutoSize = True
        Me.ApplyRadioButton.Location = New System.Drawing.Point(195, 0)
        Me.ApplyRadioButton.Name = "ApplyRadioButton"
        Me.ApplyRadioButton.Size = New System.Drawing.Size(164, 17)
        Me.ApplyRadioButton.TabIndex = 4
        Me.ApplyRadioButton.Text = "Apply and/or Operator Based"
        Me.ApplyRadioButton.UseVisualStyleBackColor = True
        '
        'ImportRadioButton
        '
        Me.ImportRadioButton.AutoSize = True
        Me.ImportRadioButton.Checked = True
        Me.ImportRadioButton.Location = New System.Drawing.Point(346, 3)
        Me.ImportRadioButton.Name = "ImportRadioButton"
        Me.ImportRadioButton.Size = New System.Drawing.Size(63, 17)
        Me.ImportRadioButton.TabIndex = 22
        Me.ImportRadioButton.TabStop = True
        Me.ImportRadioButton.Text = "Import"
        Me.ImportRadioButton.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(343, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Value"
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
        Me.RulesPanel.Controls.Add(SecondListItemDescriptionLabel)
        Me.RulesPanel.Controls.Add(Me.Label3)
        Me.RulesPanel.Controls.Add(CountryListItemDescriptionLabel)
        Me.RulesPanel.Location = New System.Drawing.Point(5, 23)
        Me.RulesPanel.Name = "RulesPanel"
        Me.RulesPanel.Size = New System.Drawing.Size(635, 282)
        Me.RulesPanel.TabIndex = 5
        '
        'AddFieldsButton
        '
        Me.AddFieldsButton.Location = New System.Drawing.Point(232, 48)
        Me.AddFieldsButton.Name = "AddFieldsButton"
        Me.AddFieldsButton.Size = New System.Drawing.Size(104, 23)
        Me.AddFieldsButton.TabIndex = 58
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
        Me.ValuePanel.Location = New System.Drawing.Point(341, 25)
        Me.ValuePanel.Name = "ValuePanel"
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
        Me.ValueCombo.Name = "ValueCombo"
        Me.ValueCombo.Size = New System.Drawing.Size(290, 21)
        Me.ValueCombo.TabIndex = 58
        '
        'ValueText
        '
        Me.ValueText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValueText.Location = New System.Drawing.Point(0, 0)
        Me.ValueText.Margin = New System.Windows.Forms.Padding(0)
        Me.ValueText.Name = "ValueText"
        Me.ValueText.Size = New System.Drawing.Size(290, 20)
        Me.ValueText.TabIndex = 5
        '
        'ValueDate
        '
        Me.ValueDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValueDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.ValueDate.Location = New System.Drawing.Point(0, 0)
        Me.ValueDate.Name = "ValueDate"
        Me.ValueDate.Size = New System.Drawing.Size(290, 20)
        Me.ValueDate.TabIndex = 6
        Me.ValueDate.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ImportLabel)
        Me.Panel2.Controls.Add(Me.ImportRadioButton)
        Me.Panel2.Controls.Add(Me.DontImportRadioButton)
        Me.Panel2.Location = New System.Drawing.Point(0, 258)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(631, 22)
        Me.Panel2.TabIndex = 57
        '
        'DontImportRadioButton
        '
        Me.DontImportRadioButton.AutoSize = True
        Me.DontImportRadioButton.Location = New System.Drawing.Point(424, 3)
        Me.DontImportRadioButton.Name = "DontImportRadioButton"
        Me.DontImportRadioButton.Size = New System.Drawing.Size(81, 17)
        Me.DontImportRadioButton.TabIndex = 23
        Me.DontImportRadioButton.Text = "Don't Import"
        Me.DontImportRadioButton.UseVisualStyleBackColor = True
        '
        'Filter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DontApplyRadioButton)
        Me.Controls.Add(Me.ApplyRadioButton)
        Me.Controls.Add(Me.RulesPanel)
        Me.Description = "Import only list items that match your criteria"
        Me.Name = "Filter"
        Me.Size = New System.Drawing.Size(643, 308)
        Me.Title = "Import Filter"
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
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RulesPanel As System.Windows.Forms.Panel
    Friend WithEvents ValuePanel As System.Windows.Forms.Panel
    Friend WithEvents ValueCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ValueText As System.Windows.Forms.TextBox
    Friend WithEvents ValueDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents DontImportRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents AddFieldsButton As System.Windows.Forms.Button

End Class
End Namespace
