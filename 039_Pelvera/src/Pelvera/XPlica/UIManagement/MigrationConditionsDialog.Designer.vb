Namespace Pelvera.XPlica.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MigrationConditionsDialog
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
        Me.components = New System.ComponentModel.Container
        Dim FieldLabel As System.Windows.Forms.Label
        Dim OperatorLabel As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MigrationConditionsDialog))
        Me.OrToFilterButton = New System.Windows.Forms.Button
        Me.AndToFilterButton = New System.Windows.Forms.Button
        Me.OpenBracketButton = New System.Windows.Forms.Button
        Me.AdvancedFilterImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ValueText = New System.Windows.Forms.TextBox
        Me.CloseBracketButton = New System.Windows.Forms.Button
        Me.ValuePanel = New System.Windows.Forms.Panel
        Me.ValueCombo = New System.Windows.Forms.ComboBox
        Me.ValueDate = New System.Windows.Forms.DateTimePicker
        Me.RulesPanel = New System.Windows.Forms.Panel
        Me.AddFieldsButton = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.ImportLabel = New System.Windows.Forms.Label
        Me.ImportRadioButton = New System.Windows.Forms.RadioButton
        Me.DontImportRadioButton = New System.Windows.Forms.RadioButton
        Me.NavigatorSeperatorGroupBox = New System.Windows.Forms.GroupBox
        Me.RulesList = New System.Windows.Forms.ListBox
        Me.lblConditions = New System.Windows.Forms.Label
        Me.ClearAllButton = New System.Windows.Forms.Button
        Me.DeleteRuleButton = New System.Windows.Forms.Button
        Me.DeleteCloseBracketButton = New System.Windows.Forms.Button
        Me.DeleteOpenBracketButton = New System.Windows.Forms.Button
        Me.FieldCombo = New System.Windows.Forms.ComboBox
        Me.OperatorCombo = New System.Windows.Forms.ComboBox
        Me.lblValue = New System.Windows.Forms.Label
        Me.OKButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Me.ExportConditionToolTip = New System.Windows.Forms.ToolTip(Me.components)
        FieldLabel = New System.Windows.Forms.Label
        OperatorLabel = New System.Windows.Forms.Label
        Me.ValuePanel.SuspendLayout()
        Me.RulesPanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.BannerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'FieldLabel
        '
        FieldLabel.AutoSize = True
        FieldLabel.Location = New System.Drawing.Point(3, 42)
        FieldLabel.Name = "FieldLabel"
        FieldLabel.Size = New System.Drawing.Size(51, 13)
        FieldLabel.TabIndex = 3
        FieldLabel.Text = "&Operator:"
        '
        'OperatorLabel
        '
        OperatorLabel.AutoSize = True
        OperatorLabel.Location = New System.Drawing.Point(4, 13)
        OperatorLabel.Name = "OperatorLabel"
        OperatorLabel.Size = New System.Drawing.Size(59, 13)
        OperatorLabel.TabIndex = 0
        OperatorLabel.Text = "Field &Name:"
        '
        'OrToFilterButton
        '
        Me.OrToFilterButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OrToFilterButton.Location = New System.Drawing.Point(203, 95)
        Me.OrToFilterButton.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.OrToFilterButton.Name = "OrToFilterButton"
        Me.OrToFilterButton.Size = New System.Drawing.Size(111, 23)
        Me.OrToFilterButton.TabIndex = 7
        Me.OrToFilterButton.Text = "Or"
        Me.OrToFilterButton.UseVisualStyleBackColor = True
        '
        'AndToFilterButton
        '
        Me.AndToFilterButton.Location = New System.Drawing.Point(86, 95)
        Me.AndToFilterButton.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.AndToFilterButton.Name = "AndToFilterButton"
        Me.AndToFilterButton.Size = New System.Drawing.Size(111, 23)
        Me.AndToFilterButton.TabIndex = 6
        Me.AndToFilterButton.Text = "And"
        Me.AndToFilterButton.UseVisualStyleBackColor = True
        '
        'OpenBracketButton
        '
        Me.OpenBracketButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OpenBracketButton.ImageIndex = 0
        Me.OpenBracketButton.ImageList = Me.AdvancedFilterImageList
        Me.OpenBracketButton.Location = New System.Drawing.Point(226, 133)
        Me.OpenBracketButton.Name = "OpenBracketButton"
        Me.OpenBracketButton.Size = New System.Drawing.Size(32, 23)
        Me.OpenBracketButton.TabIndex = 10
        Me.OpenBracketButton.UseVisualStyleBackColor = True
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
        'ValueText
        '
        Me.ValueText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValueText.Location = New System.Drawing.Point(0, 0)
        Me.ValueText.Margin = New System.Windows.Forms.Padding(0)
        Me.ValueText.Name = "ValueText"
        Me.ValueText.Size = New System.Drawing.Size(229, 21)
        Me.ValueText.TabIndex = 5
        '
        'CloseBracketButton
        '
        Me.CloseBracketButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseBracketButton.ImageIndex = 1
        Me.CloseBracketButton.ImageList = Me.AdvancedFilterImageList
        Me.CloseBracketButton.Location = New System.Drawing.Point(257, 133)
        Me.CloseBracketButton.Name = "CloseBracketButton"
        Me.CloseBracketButton.Size = New System.Drawing.Size(32, 23)
        Me.CloseBracketButton.TabIndex = 11
        Me.CloseBracketButton.UseVisualStyleBackColor = True
        '
        'ValuePanel
        '
        Me.ValuePanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ValuePanel.Controls.Add(Me.ValueCombo)
        Me.ValuePanel.Controls.Add(Me.ValueText)
        Me.ValuePanel.Controls.Add(Me.ValueDate)
        Me.ValuePanel.Location = New System.Drawing.Point(85, 68)
        Me.ValuePanel.Name = "ValuePanel"
        Me.ValuePanel.Size = New System.Drawing.Size(229, 21)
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
        Me.ValueCombo.Size = New System.Drawing.Size(229, 21)
        Me.ValueCombo.TabIndex = 0
        '
        'ValueDate
        '
        Me.ValueDate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValueDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.ValueDate.Location = New System.Drawing.Point(0, 0)
        Me.ValueDate.Name = "ValueDate"
        Me.ValueDate.Size = New System.Drawing.Size(229, 21)
        Me.ValueDate.TabIndex = 6
        Me.ValueDate.Visible = False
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
        Me.RulesPanel.Controls.Add(Me.lblConditions)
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
        Me.RulesPanel.Controls.Add(FieldLabel)
        Me.RulesPanel.Controls.Add(Me.lblValue)
        Me.RulesPanel.Controls.Add(OperatorLabel)
        Me.RulesPanel.Location = New System.Drawing.Point(8, 39)
        Me.RulesPanel.Name = "RulesPanel"
        Me.RulesPanel.Size = New System.Drawing.Size(422, 423)
        Me.RulesPanel.TabIndex = 1
        '
        'AddFieldsButton
        '
        Me.AddFieldsButton.Location = New System.Drawing.Point(319, 8)
        Me.AddFieldsButton.Name = "AddFieldsButton"
        Me.AddFieldsButton.Size = New System.Drawing.Size(32, 23)
        Me.AddFieldsButton.TabIndex = 2
        Me.AddFieldsButton.Text = "..."
        Me.AddFieldsButton.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ImportLabel)
        Me.Panel2.Controls.Add(Me.ImportRadioButton)
        Me.Panel2.Controls.Add(Me.DontImportRadioButton)
        Me.Panel2.Location = New System.Drawing.Point(0, 396)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(422, 24)
        Me.Panel2.TabIndex = 17
        '
        'ImportLabel
        '
        Me.ImportLabel.AutoSize = True
        Me.ImportLabel.Location = New System.Drawing.Point(4, 5)
        Me.ImportLabel.Name = "ImportLabel"
        Me.ImportLabel.Size = New System.Drawing.Size(197, 13)
        Me.ImportLabel.TabIndex = 0
        Me.ImportLabel.Text = "If document meets the condition(s) then"
        '
        'ImportRadioButton
        '
        Me.ImportRadioButton.AutoSize = True
        Me.ImportRadioButton.Checked = True
        Me.ImportRadioButton.Location = New System.Drawing.Point(243, 3)
        Me.ImportRadioButton.Name = "ImportRadioButton"
        Me.ImportRadioButton.Size = New System.Drawing.Size(65, 17)
        Me.ImportRadioButton.TabIndex = 1
        Me.ImportRadioButton.TabStop = True
        Me.ImportRadioButton.Text = "Import"
        Me.ImportRadioButton.UseVisualStyleBackColor = True
        '
        'DontImportRadioButton
        '
        Me.DontImportRadioButton.AutoSize = True
        Me.DontImportRadioButton.Location = New System.Drawing.Point(312, 3)
        Me.DontImportRadioButton.Name = "DontImportRadioButton"
        Me.DontImportRadioButton.Size = New System.Drawing.Size(84, 17)
        Me.DontImportRadioButton.TabIndex = 2
        Me.DontImportRadioButton.Text = "Don't Import"
        Me.DontImportRadioButton.UseVisualStyleBackColor = True
        '
        'NavigatorSeperatorGroupBox
        '
        Me.NavigatorSeperatorGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigatorSeperatorGroupBox.Location = New System.Drawing.Point(6, 123)
        Me.NavigatorSeperatorGroupBox.Name = "NavigatorSeperatorGroupBox"
        Me.NavigatorSeperatorGroupBox.Size = New System.Drawing.Size(413, 3)
        Me.NavigatorSeperatorGroupBox.TabIndex = 8
        Me.NavigatorSeperatorGroupBox.TabStop = False
        '
        'RulesList
        '
        Me.RulesList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RulesList.FormattingEnabled = True
        Me.RulesList.IntegralHeight = False
        Me.RulesList.Location = New System.Drawing.Point(7, 159)
        Me.RulesList.Name = "RulesList"
        Me.RulesList.Size = New System.Drawing.Size(408, 231)
        Me.RulesList.TabIndex = 16
        '
        'lblConditions
        '
        Me.lblConditions.AutoSize = True
        Me.lblConditions.Location = New System.Drawing.Point(4, 143)
        Me.lblConditions.Name = "lblConditions"
        Me.lblConditions.Size = New System.Drawing.Size(61, 13)
        Me.lblConditions.TabIndex = 9
        Me.lblConditions.Text = "Conditions:"
        Me.lblConditions.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ClearAllButton
        '
        Me.ClearAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearAllButton.ImageIndex = 5
        Me.ClearAllButton.ImageList = Me.AdvancedFilterImageList
        Me.ClearAllButton.Location = New System.Drawing.Point(382, 133)
        Me.ClearAllButton.Name = "ClearAllButton"
        Me.ClearAllButton.Size = New System.Drawing.Size(32, 23)
        Me.ClearAllButton.TabIndex = 15
        Me.ClearAllButton.UseVisualStyleBackColor = True
        '
        'DeleteRuleButton
        '
        Me.DeleteRuleButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteRuleButton.ImageIndex = 3
        Me.DeleteRuleButton.ImageList = Me.AdvancedFilterImageList
        Me.DeleteRuleButton.Location = New System.Drawing.Point(351, 133)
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
        Me.DeleteCloseBracketButton.Location = New System.Drawing.Point(319, 133)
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
        Me.DeleteOpenBracketButton.Location = New System.Drawing.Point(288, 133)
        Me.DeleteOpenBracketButton.Name = "DeleteOpenBracketButton"
        Me.DeleteOpenBracketButton.Size = New System.Drawing.Size(32, 23)
        Me.DeleteOpenBracketButton.TabIndex = 12
        Me.DeleteOpenBracketButton.UseVisualStyleBackColor = True
        '
        'FieldCombo
        '
        Me.FieldCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FieldCombo.FormattingEnabled = True
        Me.FieldCombo.Location = New System.Drawing.Point(85, 10)
        Me.FieldCombo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.FieldCombo.Name = "FieldCombo"
        Me.FieldCombo.Size = New System.Drawing.Size(229, 21)
        Me.FieldCombo.Sorted = True
        Me.FieldCombo.TabIndex = 1
        '
        'OperatorCombo
        '
        Me.OperatorCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperatorCombo.FormattingEnabled = True
        Me.OperatorCombo.Location = New System.Drawing.Point(85, 39)
        Me.OperatorCombo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.OperatorCombo.Name = "OperatorCombo"
        Me.OperatorCombo.Size = New System.Drawing.Size(112, 21)
        Me.OperatorCombo.TabIndex = 4
        '
        'lblValue
        '
        Me.lblValue.AutoSize = True
        Me.lblValue.Location = New System.Drawing.Point(4, 71)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(33, 13)
        Me.lblValue.TabIndex = 5
        Me.lblValue.Text = "&Value:"
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(274, 468)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 2
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(355, 468)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 3
        Me.CloseButton.Text = "Cancel"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(439, 37)
        Me.BannerPanel.TabIndex = 0
        '
        'BannerLabel
        '
        Me.BannerLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BannerLabel.Location = New System.Drawing.Point(6, 0)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(422, 31)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Create conditions that will by satisfied, if true the item will be added the task" & _
            "."
        Me.BannerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 33)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(439, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = "GroupBox1"
        '
        'MigrationConditionsDialog
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(439, 501)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.RulesPanel)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MigrationConditionsDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Migration Conditions"
        Me.ValuePanel.ResumeLayout(False)
        Me.ValuePanel.PerformLayout()
        Me.RulesPanel.ResumeLayout(False)
        Me.RulesPanel.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.BannerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OrToFilterButton As System.Windows.Forms.Button
    Friend WithEvents AndToFilterButton As System.Windows.Forms.Button
    Friend WithEvents OpenBracketButton As System.Windows.Forms.Button
    Friend WithEvents AdvancedFilterImageList As System.Windows.Forms.ImageList
    Friend WithEvents ValueText As System.Windows.Forms.TextBox
    Friend WithEvents CloseBracketButton As System.Windows.Forms.Button
    Friend WithEvents ValuePanel As System.Windows.Forms.Panel
    Friend WithEvents ValueCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ValueDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents RulesPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ImportLabel As System.Windows.Forms.Label
    Friend WithEvents ImportRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents DontImportRadioButton As System.Windows.Forms.RadioButton
    Private WithEvents NavigatorSeperatorGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents RulesList As System.Windows.Forms.ListBox
    Friend WithEvents lblConditions As System.Windows.Forms.Label
    Friend WithEvents ClearAllButton As System.Windows.Forms.Button
    Friend WithEvents DeleteRuleButton As System.Windows.Forms.Button
    Friend WithEvents DeleteCloseBracketButton As System.Windows.Forms.Button
    Friend WithEvents DeleteOpenBracketButton As System.Windows.Forms.Button
    Friend WithEvents FieldCombo As System.Windows.Forms.ComboBox
    Friend WithEvents OperatorCombo As System.Windows.Forms.ComboBox
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Friend WithEvents AddFieldsButton As System.Windows.Forms.Button
    Friend WithEvents ExportConditionToolTip As System.Windows.Forms.ToolTip
End Class
End Namespace
