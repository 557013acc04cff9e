Namespace Pelvera.Dockit.AllList.UIManagement
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateConditionsDialog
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
        Dim ValueLabel As System.Windows.Forms.Label
        Dim FieldLabel As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UpdateConditionsDialog))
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
        Me.gcbFieldcombo = New Pelvera.DMS.Controls.GroupingCombobox()
        Me.RefreshButton = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.ImportLabel = New System.Windows.Forms.Label
        Me.ImportRadioButton = New System.Windows.Forms.RadioButton
        Me.DontImportRadioButton = New System.Windows.Forms.RadioButton
        Me.NavigatorSeperatorGroupBox = New System.Windows.Forms.GroupBox
        Me.RulesList = New System.Windows.Forms.ListBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.ClearAllButton = New System.Windows.Forms.Button
        Me.DeleteRuleButton = New System.Windows.Forms.Button
        Me.DeleteCloseBracketButton = New System.Windows.Forms.Button
        Me.DeleteOpenBracketButton = New System.Windows.Forms.Button
        Me.OperatorCombo = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.OKButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.Sep1 = New System.Windows.Forms.GroupBox
        ValueLabel = New System.Windows.Forms.Label
        FieldLabel = New System.Windows.Forms.Label
        Me.ValuePanel.SuspendLayout()
        Me.RulesPanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.BannerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ValueLabel
        '
        ValueLabel.AutoSize = True
        ValueLabel.Location = New System.Drawing.Point(3, 42)
        ValueLabel.Name = "ValueLabel"
        ValueLabel.Size = New System.Drawing.Size(51, 13)
        ValueLabel.TabIndex = 2
        ValueLabel.Text = "&Operator"
        '
        'FieldLabel
        '
        FieldLabel.AutoSize = True
        FieldLabel.Location = New System.Drawing.Point(4, 13)
        FieldLabel.Name = "FieldLabel"
        FieldLabel.Size = New System.Drawing.Size(79, 13)
        FieldLabel.TabIndex = 0
        FieldLabel.Text = "&Containing the"
        '
        'OrToFilterButton
        '
        Me.OrToFilterButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OrToFilterButton.Location = New System.Drawing.Point(203, 95)
        Me.OrToFilterButton.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.OrToFilterButton.Name = "OrToFilterButton"
        Me.OrToFilterButton.Size = New System.Drawing.Size(111, 23)
        Me.OrToFilterButton.TabIndex = 47
        Me.OrToFilterButton.Text = "Or"
        Me.OrToFilterButton.UseVisualStyleBackColor = True
        '
        'AndToFilterButton
        '
        Me.AndToFilterButton.Location = New System.Drawing.Point(86, 95)
        Me.AndToFilterButton.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.AndToFilterButton.Name = "AndToFilterButton"
        Me.AndToFilterButton.Size = New System.Drawing.Size(111, 23)
        Me.AndToFilterButton.TabIndex = 46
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
        Me.OpenBracketButton.TabIndex = 48
        Me.OpenBracketButton.UseVisualStyleBackColor = True
        '
        'AdvancedFilterImageList
        '
        Me.AdvancedFilterImageList.ImageStream = CType(resources.GetObject("AdvancedFilterImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.AdvancedFilterImageList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.AdvancedFilterImageList.Images.SetKeyName(0, "OpenBracket.bmp")
        Me.AdvancedFilterImageList.Images.SetKeyName(1, "CloseBracket.bmp")
        Me.AdvancedFilterImageList.Images.SetKeyName(2, "DeleteClosedBracket.bmp")
        Me.AdvancedFilterImageList.Images.SetKeyName(3, "DeleteRule.bmp")
        Me.AdvancedFilterImageList.Images.SetKeyName(4, "DeleteOpeningBracket.bmp")
        Me.AdvancedFilterImageList.Images.SetKeyName(5, "ClearAll.bmp")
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
        Me.CloseBracketButton.TabIndex = 49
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
        Me.ValueCombo.TabIndex = 58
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
        Me.RulesPanel.Controls.Add(Me.gcbFieldcombo)
        Me.RulesPanel.Controls.Add(Me.RefreshButton)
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
        Me.RulesPanel.Controls.Add(Me.OperatorCombo)
        Me.RulesPanel.Controls.Add(ValueLabel)
        Me.RulesPanel.Controls.Add(Me.Label3)
        Me.RulesPanel.Controls.Add(FieldLabel)
        Me.RulesPanel.Location = New System.Drawing.Point(8, 39)
        Me.RulesPanel.Name = "RulesPanel"
        Me.RulesPanel.Size = New System.Drawing.Size(422, 423)
        Me.RulesPanel.TabIndex = 8
        '
        'gcbFieldcombo
        '
        Me.gcbFieldcombo.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.gcbFieldcombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.gcbFieldcombo.FormattingEnabled = True
        Me.gcbFieldcombo.GroupMember = ""
        Me.gcbFieldcombo.HighlightIndex = 0
        Me.gcbFieldcombo.Location = New System.Drawing.Point(85, 10)
        Me.gcbFieldcombo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.gcbFieldcombo.Name = "gcbFieldcombo"
        Me.gcbFieldcombo.Size = New System.Drawing.Size(229, 22)
        Me.gcbFieldcombo.TabIndex = 77
        '
        'RefreshButton
        '
        Me.RefreshButton.Image = CType(resources.GetObject("RefreshButton.Image"), System.Drawing.Image)
        Me.RefreshButton.Location = New System.Drawing.Point(319, 9)
        Me.RefreshButton.Name = "RefreshButton"
        Me.RefreshButton.Size = New System.Drawing.Size(29, 23)
        Me.RefreshButton.TabIndex = 76
        Me.RefreshButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.RefreshButton.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ImportLabel)
        Me.Panel2.Controls.Add(Me.ImportRadioButton)
        Me.Panel2.Controls.Add(Me.DontImportRadioButton)
        Me.Panel2.Location = New System.Drawing.Point(0, 396)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(422, 24)
        Me.Panel2.TabIndex = 57
        '
        'ImportLabel
        '
        Me.ImportLabel.AutoSize = True
        Me.ImportLabel.Location = New System.Drawing.Point(4, 5)
        Me.ImportLabel.Name = "ImportLabel"
        Me.ImportLabel.Size = New System.Drawing.Size(204, 13)
        Me.ImportLabel.TabIndex = 24
        Me.ImportLabel.Text = "&Import this item if these conditions are:"
        '
        'ImportRadioButton
        '
        Me.ImportRadioButton.AutoSize = True
        Me.ImportRadioButton.Checked = True
        Me.ImportRadioButton.Location = New System.Drawing.Point(243, 3)
        Me.ImportRadioButton.Name = "ImportRadioButton"
        Me.ImportRadioButton.Size = New System.Drawing.Size(65, 17)
        Me.ImportRadioButton.TabIndex = 22
        Me.ImportRadioButton.TabStop = True
        Me.ImportRadioButton.Text = "&Satisfied"
        Me.ImportRadioButton.UseVisualStyleBackColor = True
        '
        'DontImportRadioButton
        '
        Me.DontImportRadioButton.AutoSize = True
        Me.DontImportRadioButton.Location = New System.Drawing.Point(312, 3)
        Me.DontImportRadioButton.Name = "DontImportRadioButton"
        Me.DontImportRadioButton.Size = New System.Drawing.Size(84, 17)
        Me.DontImportRadioButton.TabIndex = 23
        Me.DontImportRadioButton.Text = "N&ot Satisfied"
        Me.DontImportRadioButton.UseVisualStyleBackColor = True
        '
        'NavigatorSeperatorGroupBox
        '
        Me.NavigatorSeperatorGroupBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NavigatorSeperatorGroupBox.Location = New System.Drawing.Point(6, 123)
        Me.NavigatorSeperatorGroupBox.Name = "NavigatorSeperatorGroupBox"
        Me.NavigatorSeperatorGroupBox.Size = New System.Drawing.Size(413, 3)
        Me.NavigatorSeperatorGroupBox.TabIndex = 56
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
        Me.RulesList.TabIndex = 55
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(4, 143)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(61, 13)
        Me.Label5.TabIndex = 54
        Me.Label5.Text = "Rules && &if"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ClearAllButton
        '
        Me.ClearAllButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearAllButton.ImageIndex = 5
        Me.ClearAllButton.ImageList = Me.AdvancedFilterImageList
        Me.ClearAllButton.Location = New System.Drawing.Point(382, 133)
        Me.ClearAllButton.Name = "ClearAllButton"
        Me.ClearAllButton.Size = New System.Drawing.Size(32, 23)
        Me.ClearAllButton.TabIndex = 53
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
        Me.DeleteRuleButton.TabIndex = 52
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
        Me.DeleteCloseBracketButton.TabIndex = 51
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
        Me.DeleteOpenBracketButton.TabIndex = 50
        Me.DeleteOpenBracketButton.UseVisualStyleBackColor = True
        '
        'OperatorCombo
        '
        Me.OperatorCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperatorCombo.FormattingEnabled = True
        Me.OperatorCombo.Location = New System.Drawing.Point(85, 39)
        Me.OperatorCombo.Margin = New System.Windows.Forms.Padding(3, 3, 3, 1)
        Me.OperatorCombo.Name = "OperatorCombo"
        Me.OperatorCombo.Size = New System.Drawing.Size(112, 21)
        Me.OperatorCombo.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(4, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Value"
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(274, 468)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 10
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CancelButton
        '
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Location = New System.Drawing.Point(355, 468)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(75, 23)
        Me.CancelButton.TabIndex = 11
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(439, 37)
        Me.BannerPanel.TabIndex = 75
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
        Me.BannerLabel.Text = "Import Condition"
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
        'UpdateConditionsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(439, 501)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.BannerPanel)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.RulesPanel)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UpdateConditionsDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Filter Items"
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
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ClearAllButton As System.Windows.Forms.Button
    Friend WithEvents DeleteRuleButton As System.Windows.Forms.Button
    Friend WithEvents DeleteCloseBracketButton As System.Windows.Forms.Button
    Friend WithEvents DeleteOpenBracketButton As System.Windows.Forms.Button
    Friend WithEvents OperatorCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents gcbFieldcombo As Pelvera.DMS.Controls.GroupingCombobox
End Class
End Namespace
