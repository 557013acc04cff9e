Namespace Pelvera.Dockit.UIManagement.Dialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportConditionDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim Label2 As System.Windows.Forms.Label
        Dim Label1 As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportConditionDialog))
        Me.TitlePanel = New System.Windows.Forms.Panel()
        Me.BannerLabel = New System.Windows.Forms.Label()
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RulesPanel = New System.Windows.Forms.Panel()
        Me.PanelApplyCondition = New System.Windows.Forms.Panel()
        Me.LevelTextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.AllFoldersRadioButton = New System.Windows.Forms.RadioButton()
        Me.SelectedFoldersRadioButton = New System.Windows.Forms.RadioButton()
        Me.gcbFieldcombo = New Pelvera.DocKIT.Controls.GroupingCombobox()
        Me.ValuePanel = New System.Windows.Forms.Panel()
        Me.ValueCombo = New System.Windows.Forms.ComboBox()
        Me.ValueText = New System.Windows.Forms.TextBox()
        Me.ValueDate = New System.Windows.Forms.DateTimePicker()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ImportLabel = New System.Windows.Forms.Label()
        Me.ImportRadioButton = New System.Windows.Forms.RadioButton()
        Me.DontImportRadioButton = New System.Windows.Forms.RadioButton()
        Me.NavigatorSeperatorGroupBox = New System.Windows.Forms.GroupBox()
        Me.RulesList = New System.Windows.Forms.ListBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ClearAllButton = New System.Windows.Forms.Button()
        Me.AdvancedFilterImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.DeleteRuleButton = New System.Windows.Forms.Button()
        Me.DeleteCloseBracketButton = New System.Windows.Forms.Button()
        Me.DeleteOpenBracketButton = New System.Windows.Forms.Button()
        Me.CloseBracketButton = New System.Windows.Forms.Button()
        Me.OpenBracketButton = New System.Windows.Forms.Button()
        Me.OrToFilterButton = New System.Windows.Forms.Button()
        Me.AndToFilterButton = New System.Windows.Forms.Button()
        Me.OperatorCombo = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Label2 = New System.Windows.Forms.Label()
        Label1 = New System.Windows.Forms.Label()
        Me.TitlePanel.SuspendLayout()
        Me.RulesPanel.SuspendLayout()
        Me.PanelApplyCondition.SuspendLayout()
        Me.ValuePanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Label2.AutoSize = True
        Label2.Location = New System.Drawing.Point(3, 42)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(51, 13)
        Label2.TabIndex = 2
        Label2.Text = "Operator"
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.Location = New System.Drawing.Point(4, 13)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(59, 13)
        Label1.TabIndex = 0
        Label1.Text = "Metadata :"
        '
        'TitlePanel
        '
        Me.TitlePanel.BackColor = System.Drawing.Color.White
        Me.TitlePanel.Controls.Add(Me.BannerLabel)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Name = "TitlePanel"
        Me.TitlePanel.Size = New System.Drawing.Size(442, 43)
        Me.TitlePanel.TabIndex = 9
        '
        'BannerLabel
        '
        Me.BannerLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BannerLabel.Location = New System.Drawing.Point(3, 5)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(439, 31)
        Me.BannerLabel.TabIndex = 1
        Me.BannerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(280, 511)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(75, 23)
        Me.OKButton.TabIndex = 4
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(361, 511)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 5
        Me.CloseButton.Text = "Cancel"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(-2, 44)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(450, 3)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        '
        'RulesPanel
        '
        Me.RulesPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RulesPanel.Controls.Add(Me.PanelApplyCondition)
        Me.RulesPanel.Controls.Add(Me.gcbFieldcombo)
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
        Me.RulesPanel.Controls.Add(Label2)
        Me.RulesPanel.Controls.Add(Me.Label3)
        Me.RulesPanel.Controls.Add(Label1)
        Me.RulesPanel.Location = New System.Drawing.Point(10, 52)
        Me.RulesPanel.Name = "RulesPanel"
        Me.RulesPanel.Size = New System.Drawing.Size(422, 453)
        Me.RulesPanel.TabIndex = 16
        '
        'PanelApplyCondition
        '
        Me.PanelApplyCondition.Controls.Add(Me.LevelTextBox)
        Me.PanelApplyCondition.Controls.Add(Me.Label4)
        Me.PanelApplyCondition.Controls.Add(Me.AllFoldersRadioButton)
        Me.PanelApplyCondition.Controls.Add(Me.SelectedFoldersRadioButton)
        Me.PanelApplyCondition.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelApplyCondition.Location = New System.Drawing.Point(0, 429)
        Me.PanelApplyCondition.Name = "PanelApplyCondition"
        Me.PanelApplyCondition.Size = New System.Drawing.Size(422, 24)
        Me.PanelApplyCondition.TabIndex = 59
        '
        'LevelTextBox
        '
        Me.LevelTextBox.Enabled = False
        Me.LevelTextBox.Location = New System.Drawing.Point(370, 2)
        Me.LevelTextBox.Name = "LevelTextBox"
        Me.LevelTextBox.Size = New System.Drawing.Size(37, 21)
        Me.LevelTextBox.TabIndex = 25
        Me.LevelTextBox.Text = "ALL"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(4, 5)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(153, 13)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Apply these rules for subfolder(s) :"
        '
        'AllFoldersRadioButton
        '
        Me.AllFoldersRadioButton.AutoSize = True
        Me.AllFoldersRadioButton.Location = New System.Drawing.Point(170, 4)
        Me.AllFoldersRadioButton.Name = "AllFoldersRadioButton"
        Me.AllFoldersRadioButton.Size = New System.Drawing.Size(74, 17)
        Me.AllFoldersRadioButton.TabIndex = 22
        Me.AllFoldersRadioButton.Text = "All Levels"
        Me.AllFoldersRadioButton.UseVisualStyleBackColor = True
        '
        'SelectedFoldersRadioButton
        '
        Me.SelectedFoldersRadioButton.AutoSize = True
        Me.SelectedFoldersRadioButton.Location = New System.Drawing.Point(247, 4)
        Me.SelectedFoldersRadioButton.Name = "SelectedFoldersRadioButton"
        Me.SelectedFoldersRadioButton.Size = New System.Drawing.Size(117, 17)
        Me.SelectedFoldersRadioButton.TabIndex = 23
        Me.SelectedFoldersRadioButton.Text = "First Selected Level"
        Me.SelectedFoldersRadioButton.UseVisualStyleBackColor = True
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
        Me.gcbFieldcombo.TabIndex = 58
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
        'ValueText
        '
        Me.ValueText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValueText.Location = New System.Drawing.Point(0, 0)
        Me.ValueText.Margin = New System.Windows.Forms.Padding(0)
        Me.ValueText.Name = "ValueText"
        Me.ValueText.Size = New System.Drawing.Size(229, 21)
        Me.ValueText.TabIndex = 5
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
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ImportLabel)
        Me.Panel2.Controls.Add(Me.ImportRadioButton)
        Me.Panel2.Controls.Add(Me.DontImportRadioButton)
        Me.Panel2.Location = New System.Drawing.Point(0, 397)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(422, 24)
        Me.Panel2.TabIndex = 57
        '
        'ImportLabel
        '
        Me.ImportLabel.AutoSize = True
        Me.ImportLabel.Location = New System.Drawing.Point(4, 5)
        Me.ImportLabel.Name = "ImportLabel"
        Me.ImportLabel.Size = New System.Drawing.Size(160, 13)
        Me.ImportLabel.TabIndex = 24
        Me.ImportLabel.Text = "Choose how to proceed file(s) :"
        '
        'ImportRadioButton
        '
        Me.ImportRadioButton.AutoSize = True
        Me.ImportRadioButton.Location = New System.Drawing.Point(170, 3)
        Me.ImportRadioButton.Name = "ImportRadioButton"
        Me.ImportRadioButton.Size = New System.Drawing.Size(65, 17)
        Me.ImportRadioButton.TabIndex = 22
        Me.ImportRadioButton.Text = "Import"
        Me.ImportRadioButton.UseVisualStyleBackColor = True
        '
        'DontImportRadioButton
        '
        Me.DontImportRadioButton.AutoSize = True
        Me.DontImportRadioButton.Location = New System.Drawing.Point(239, 3)
        Me.DontImportRadioButton.Name = "DontImportRadioButton"
        Me.DontImportRadioButton.Size = New System.Drawing.Size(84, 17)
        Me.DontImportRadioButton.TabIndex = 23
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
        Me.Label5.Text = "Conditions"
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
        'AdvancedFilterImageList
        '
        Me.AdvancedFilterImageList.ImageStream = CType(resources.GetObject("AdvancedFilterImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.AdvancedFilterImageList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.AdvancedFilterImageList.Images.SetKeyName(0, "Open.bmp")
        Me.AdvancedFilterImageList.Images.SetKeyName(1, "Closed.bmp")
        Me.AdvancedFilterImageList.Images.SetKeyName(2, "CloseRemove.bmp")
        Me.AdvancedFilterImageList.Images.SetKeyName(3, "RuleRemove.bmp")
        Me.AdvancedFilterImageList.Images.SetKeyName(4, "OpenRemove.bmp")
        Me.AdvancedFilterImageList.Images.SetKeyName(5, "ClearAll.bmp")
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
        'OrToFilterButton
        '
        Me.OrToFilterButton.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OrToFilterButton.Location = New System.Drawing.Point(203, 95)
        Me.OrToFilterButton.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.OrToFilterButton.Name = "OrToFilterButton"
        Me.OrToFilterButton.Size = New System.Drawing.Size(111, 23)
        Me.OrToFilterButton.TabIndex = 47
        Me.OrToFilterButton.Text = "OR"
        Me.OrToFilterButton.UseVisualStyleBackColor = True
        '
        'AndToFilterButton
        '
        Me.AndToFilterButton.Location = New System.Drawing.Point(86, 95)
        Me.AndToFilterButton.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.AndToFilterButton.Name = "AndToFilterButton"
        Me.AndToFilterButton.Size = New System.Drawing.Size(111, 23)
        Me.AndToFilterButton.TabIndex = 46
        Me.AndToFilterButton.Text = "ADD CONDITION"
        Me.AndToFilterButton.UseVisualStyleBackColor = True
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
        'ErrorProvider1
        '
        Me.ErrorProvider1.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
        Me.ErrorProvider1.ContainerControl = Me
        '
        'ImportConditionDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(442, 542)
        Me.Controls.Add(Me.RulesPanel)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.TitlePanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ImportConditionDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Import Condition"
        Me.TitlePanel.ResumeLayout(False)
        Me.RulesPanel.ResumeLayout(False)
        Me.RulesPanel.PerformLayout()
        Me.PanelApplyCondition.ResumeLayout(False)
        Me.PanelApplyCondition.PerformLayout()
        Me.ValuePanel.ResumeLayout(False)
        Me.ValuePanel.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents TitlePanel As System.Windows.Forms.Panel
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents RulesPanel As System.Windows.Forms.Panel
    Friend WithEvents ValuePanel As System.Windows.Forms.Panel
    Friend WithEvents ValueCombo As System.Windows.Forms.ComboBox
    Friend WithEvents ValueText As System.Windows.Forms.TextBox
    Friend WithEvents ValueDate As System.Windows.Forms.DateTimePicker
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
    Friend WithEvents CloseBracketButton As System.Windows.Forms.Button
    Friend WithEvents OpenBracketButton As System.Windows.Forms.Button
    Friend WithEvents OrToFilterButton As System.Windows.Forms.Button
    Friend WithEvents AndToFilterButton As System.Windows.Forms.Button
    Friend WithEvents OperatorCombo As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents AdvancedFilterImageList As System.Windows.Forms.ImageList
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents gcbFieldcombo As Pelvera.DocKIT.Controls.GroupingCombobox
    Friend WithEvents PanelApplyCondition As System.Windows.Forms.Panel
    Friend WithEvents LevelTextBox As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents AllFoldersRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents SelectedFoldersRadioButton As System.Windows.Forms.RadioButton
End Class
End Namespace
