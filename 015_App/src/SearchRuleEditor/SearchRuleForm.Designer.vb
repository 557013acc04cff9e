Imports System.ComponentModel

Namespace SearchRuleEditor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchRuleForm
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

    'NOTE: The following procedure is Required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As ComponentResourceManager = New ComponentResourceManager(GetType(SearchRuleForm))
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.UserContextMenu = New ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.AllofTheseWordsLabel = New System.Windows.Forms.Label
        Me.AnyOfTheseWordsLabel = New System.Windows.Forms.Label
        Me.ExactPhraseLabel = New System.Windows.Forms.Label
        Me.NoneOfTheseWordsLabel = New System.Windows.Forms.Label
        Me.AllKeywordTextBox = New System.Windows.Forms.TextBox
        Me.AnyKeywordsTextBox = New System.Windows.Forms.TextBox
        Me.ExactPhraseTextBox = New System.Windows.Forms.TextBox
        Me.NoneWordsTextBox = New System.Windows.Forms.TextBox
        Me.AdvancedFilterImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.KeyWordPanel = New System.Windows.Forms.Panel
        Me.ResultTypePanel = New System.Windows.Forms.Panel
        Me.ScopeTextBox = New System.Windows.Forms.TextBox
        Me.ResultTypeLabel = New System.Windows.Forms.Label
        Me.ScopeLabel = New System.Windows.Forms.Label
        Me.ResultTypeComboBox = New System.Windows.Forms.ComboBox
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.OkButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.SearchTunerButton = New System.Windows.Forms.Button
        Me.ValueDate = New System.Windows.Forms.DateTimePicker
        Me.ValueText = New System.Windows.Forms.TextBox
        Me.AddPropertyButton = New System.Windows.Forms.Button
        Me.AddFieldsButton = New System.Windows.Forms.Button
        Me.AndFilterOption = New System.Windows.Forms.RadioButton
        Me.ORFilterOption = New System.Windows.Forms.RadioButton
        Me.ValueLabel = New System.Windows.Forms.Label
        Me.OperatorLabel = New System.Windows.Forms.Label
        Me.PropertiesLabel = New System.Windows.Forms.Label
        Me.RulesList = New System.Windows.Forms.ListBox
        Me.OperatorComboBox = New System.Windows.Forms.ComboBox
        Me.PropertiesComboBox = New System.Windows.Forms.ComboBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.RemoveAllButton = New System.Windows.Forms.Button
        Me.RemoveButton = New System.Windows.Forms.Button
        Me.LogicalOperatorLabel = New System.Windows.Forms.Label
        Me.NarrowSearchLabel = New System.Windows.Forms.Label
        Me.BannerPanel.SuspendLayout()
        Me.UserContextMenu.SuspendLayout()
        Me.KeyWordPanel.SuspendLayout()
        Me.ResultTypePanel.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerLabel
        '
        Me.BannerLabel.Location = New System.Drawing.Point(12, 9)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(420, 20)
        Me.BannerLabel.TabIndex = 1
        Me.BannerLabel.Text = "Perform an advanced search based on various metadata."
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(446, 37)
        Me.BannerPanel.TabIndex = 0
        '
        'UserContextMenu
        '
        Me.UserContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2})
        Me.UserContextMenu.Name = "ContextMenuRules"
        Me.UserContextMenu.Size = New System.Drawing.Size(251, 48)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(250, 22)
        Me.ToolStripMenuItem1.Text = "Generate AND clause"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(250, 22)
        Me.ToolStripMenuItem2.Text = "Generate OR clause"
        '
        'AllofTheseWordsLabel
        '
        Me.AllofTheseWordsLabel.AutoSize = True
        Me.AllofTheseWordsLabel.Location = New System.Drawing.Point(12, 8)
        Me.AllofTheseWordsLabel.Name = "AllofTheseWordsLabel"
        Me.AllofTheseWordsLabel.Size = New System.Drawing.Size(97, 13)
        Me.AllofTheseWordsLabel.TabIndex = 0
        Me.AllofTheseWordsLabel.Text = "All of these words :"
        '
        'AnyOfTheseWordsLabel
        '
        Me.AnyOfTheseWordsLabel.AutoSize = True
        Me.AnyOfTheseWordsLabel.Location = New System.Drawing.Point(12, 32)
        Me.AnyOfTheseWordsLabel.Name = "AnyOfTheseWordsLabel"
        Me.AnyOfTheseWordsLabel.Size = New System.Drawing.Size(105, 13)
        Me.AnyOfTheseWordsLabel.TabIndex = 2
        Me.AnyOfTheseWordsLabel.Text = "Any of these words :"
        '
        'ExactPhraseLabel
        '
        Me.ExactPhraseLabel.AutoSize = True
        Me.ExactPhraseLabel.Location = New System.Drawing.Point(12, 56)
        Me.ExactPhraseLabel.Name = "ExactPhraseLabel"
        Me.ExactPhraseLabel.Size = New System.Drawing.Size(74, 13)
        Me.ExactPhraseLabel.TabIndex = 4
        Me.ExactPhraseLabel.Text = "Exact phrase :"
        '
        'NoneOfTheseWordsLabel
        '
        Me.NoneOfTheseWordsLabel.AutoSize = True
        Me.NoneOfTheseWordsLabel.Location = New System.Drawing.Point(12, 80)
        Me.NoneOfTheseWordsLabel.Name = "NoneOfTheseWordsLabel"
        Me.NoneOfTheseWordsLabel.Size = New System.Drawing.Size(111, 13)
        Me.NoneOfTheseWordsLabel.TabIndex = 6
        Me.NoneOfTheseWordsLabel.Text = "None of these words :"
        '
        'AllKeywordTextBox
        '
        Me.AllKeywordTextBox.Location = New System.Drawing.Point(125, 5)
        Me.AllKeywordTextBox.Name = "AllKeywordTextBox"
        Me.AllKeywordTextBox.Size = New System.Drawing.Size(309, 21)
        Me.AllKeywordTextBox.TabIndex = 1
        '
        'AnyKeywordsTextBox
        '
        Me.AnyKeywordsTextBox.Location = New System.Drawing.Point(125, 29)
        Me.AnyKeywordsTextBox.Name = "AnyKeywordsTextBox"
        Me.AnyKeywordsTextBox.Size = New System.Drawing.Size(309, 21)
        Me.AnyKeywordsTextBox.TabIndex = 3
        '
        'ExactPhraseTextBox
        '
        Me.ExactPhraseTextBox.Location = New System.Drawing.Point(125, 53)
        Me.ExactPhraseTextBox.Name = "ExactPhraseTextBox"
        Me.ExactPhraseTextBox.Size = New System.Drawing.Size(309, 21)
        Me.ExactPhraseTextBox.TabIndex = 5
        '
        'NoneWordsTextBox
        '
        Me.NoneWordsTextBox.Location = New System.Drawing.Point(125, 77)
        Me.NoneWordsTextBox.Name = "NoneWordsTextBox"
        Me.NoneWordsTextBox.Size = New System.Drawing.Size(309, 21)
        Me.NoneWordsTextBox.TabIndex = 7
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
        'KeyWordPanel
        '
        Me.KeyWordPanel.Controls.Add(Me.AllofTheseWordsLabel)
        Me.KeyWordPanel.Controls.Add(Me.NoneWordsTextBox)
        Me.KeyWordPanel.Controls.Add(Me.AnyKeywordsTextBox)
        Me.KeyWordPanel.Controls.Add(Me.AnyOfTheseWordsLabel)
        Me.KeyWordPanel.Controls.Add(Me.AllKeywordTextBox)
        Me.KeyWordPanel.Controls.Add(Me.NoneOfTheseWordsLabel)
        Me.KeyWordPanel.Controls.Add(Me.ExactPhraseTextBox)
        Me.KeyWordPanel.Controls.Add(Me.ExactPhraseLabel)
        Me.KeyWordPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.KeyWordPanel.Location = New System.Drawing.Point(0, 37)
        Me.KeyWordPanel.Name = "KeyWordPanel"
        Me.KeyWordPanel.Size = New System.Drawing.Size(446, 104)
        Me.KeyWordPanel.TabIndex = 1
        '
        'ResultTypePanel
        '
        Me.ResultTypePanel.Controls.Add(Me.ScopeTextBox)
        Me.ResultTypePanel.Controls.Add(Me.ResultTypeLabel)
        Me.ResultTypePanel.Controls.Add(Me.ScopeLabel)
        Me.ResultTypePanel.Controls.Add(Me.ResultTypeComboBox)
        Me.ResultTypePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ResultTypePanel.Location = New System.Drawing.Point(0, 141)
        Me.ResultTypePanel.Name = "ResultTypePanel"
        Me.ResultTypePanel.Size = New System.Drawing.Size(446, 57)
        Me.ResultTypePanel.TabIndex = 2
        '
        'ScopeTextBox
        '
        Me.ScopeTextBox.Location = New System.Drawing.Point(125, 29)
        Me.ScopeTextBox.Name = "ScopeTextBox"
        Me.ScopeTextBox.Size = New System.Drawing.Size(309, 21)
        Me.ScopeTextBox.TabIndex = 3
        '
        'ResultTypeLabel
        '
        Me.ResultTypeLabel.AutoSize = True
        Me.ResultTypeLabel.Location = New System.Drawing.Point(12, 6)
        Me.ResultTypeLabel.Name = "ResultTypeLabel"
        Me.ResultTypeLabel.Size = New System.Drawing.Size(68, 13)
        Me.ResultTypeLabel.TabIndex = 0
        Me.ResultTypeLabel.Text = "Result type :"
        '
        'ScopeLabel
        '
        Me.ScopeLabel.AutoSize = True
        Me.ScopeLabel.Location = New System.Drawing.Point(12, 31)
        Me.ScopeLabel.Name = "ScopeLabel"
        Me.ScopeLabel.Size = New System.Drawing.Size(40, 13)
        Me.ScopeLabel.TabIndex = 2
        Me.ScopeLabel.Text = "Scope :"
        '
        'ResultTypeComboBox
        '
        Me.ResultTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ResultTypeComboBox.FormattingEnabled = True
        Me.ResultTypeComboBox.Items.AddRange(New Object() {"File Type", "File", "Folder", "List Item", "List", "Site Collection", "Personal Site", "Search Site", "Catalog Product", "Catalog Solution", "Catalog Package", "Catalog Assembly", "Catalog Resource", "Catalog Generic", "Catalog Page Layout", "Catalog Site Definition", "Document Center", "Workspace Template", "User Profile", "User Profile or My Site", "All Site Content", "Issue Item"})
        Me.ResultTypeComboBox.Location = New System.Drawing.Point(125, 3)
        Me.ResultTypeComboBox.Name = "ResultTypeComboBox"
        Me.ResultTypeComboBox.Size = New System.Drawing.Size(309, 21)
        Me.ResultTypeComboBox.TabIndex = 1
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.OkButton)
        Me.Panel4.Controls.Add(Me.CloseButton)
        Me.Panel4.Controls.Add(Me.SearchTunerButton)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 434)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(446, 36)
        Me.Panel4.TabIndex = 4
        '
        'OkButton
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(281, 4)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(75, 23)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(362, 4)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 1
        Me.CloseButton.Text = "Cancel"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'SearchTunerButton
        '
        Me.SearchTunerButton.Location = New System.Drawing.Point(14, 6)
        Me.SearchTunerButton.Name = "SearchTunerButton"
        Me.SearchTunerButton.Size = New System.Drawing.Size(109, 23)
        Me.SearchTunerButton.TabIndex = 3
        Me.SearchTunerButton.Text = "Search tuner"
        Me.SearchTunerButton.UseVisualStyleBackColor = True
        '
        'ValueDate
        '
        Me.ValueDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.ValueDate.Location = New System.Drawing.Point(125, 75)
        Me.ValueDate.Name = "ValueDate"
        Me.ValueDate.Size = New System.Drawing.Size(218, 21)
        Me.ValueDate.TabIndex = 9
        '
        'ValueText
        '
        Me.ValueText.Location = New System.Drawing.Point(125, 75)
        Me.ValueText.Name = "ValueText"
        Me.ValueText.Size = New System.Drawing.Size(218, 21)
        Me.ValueText.TabIndex = 5
        '
        'AddPropertyButton
        '
        Me.AddPropertyButton.Location = New System.Drawing.Point(347, 74)
        Me.AddPropertyButton.Name = "AddPropertyButton"
        Me.AddPropertyButton.Size = New System.Drawing.Size(65, 23)
        Me.AddPropertyButton.TabIndex = 11
        Me.AddPropertyButton.Text = "Add"
        Me.AddPropertyButton.UseVisualStyleBackColor = True
        '
        'AddFieldsButton
        '
        Me.AddFieldsButton.Location = New System.Drawing.Point(347, 23)
        Me.AddFieldsButton.Name = "AddFieldsButton"
        Me.AddFieldsButton.Size = New System.Drawing.Size(30, 23)
        Me.AddFieldsButton.TabIndex = 2
        Me.AddFieldsButton.Text = "..."
        Me.AddFieldsButton.UseVisualStyleBackColor = True
        '
        'AndFilterOption
        '
        Me.AndFilterOption.AutoSize = True
        Me.AndFilterOption.Location = New System.Drawing.Point(349, 51)
        Me.AndFilterOption.Name = "AndFilterOption"
        Me.AndFilterOption.Size = New System.Drawing.Size(44, 17)
        Me.AndFilterOption.TabIndex = 6
        Me.AndFilterOption.Text = "And"
        Me.AndFilterOption.UseVisualStyleBackColor = True
        '
        'ORFilterOption
        '
        Me.ORFilterOption.AutoSize = True
        Me.ORFilterOption.Location = New System.Drawing.Point(399, 51)
        Me.ORFilterOption.Name = "ORFilterOption"
        Me.ORFilterOption.Size = New System.Drawing.Size(37, 17)
        Me.ORFilterOption.TabIndex = 7
        Me.ORFilterOption.Text = "Or"
        Me.ORFilterOption.UseVisualStyleBackColor = True
        '
        'ValueLabel
        '
        Me.ValueLabel.AutoSize = True
        Me.ValueLabel.Location = New System.Drawing.Point(11, 79)
        Me.ValueLabel.Name = "ValueLabel"
        Me.ValueLabel.Size = New System.Drawing.Size(37, 13)
        Me.ValueLabel.TabIndex = 8
        Me.ValueLabel.Text = "Value"
        '
        'OperatorLabel
        '
        Me.OperatorLabel.AutoSize = True
        Me.OperatorLabel.Location = New System.Drawing.Point(11, 53)
        Me.OperatorLabel.Name = "OperatorLabel"
        Me.OperatorLabel.Size = New System.Drawing.Size(55, 13)
        Me.OperatorLabel.TabIndex = 3
        Me.OperatorLabel.Text = "Operator :"
        '
        'PropertiesLabel
        '
        Me.PropertiesLabel.AutoSize = True
        Me.PropertiesLabel.Location = New System.Drawing.Point(12, 27)
        Me.PropertiesLabel.Name = "PropertiesLabel"
        Me.PropertiesLabel.Size = New System.Drawing.Size(60, 13)
        Me.PropertiesLabel.TabIndex = 0
        Me.PropertiesLabel.Text = "Properties :"
        '
        'RulesList
        '
        Me.RulesList.FormattingEnabled = True
        Me.RulesList.IntegralHeight = False
        Me.RulesList.Location = New System.Drawing.Point(16, 22)
        Me.RulesList.Name = "RulesList"
        Me.RulesList.Size = New System.Drawing.Size(385, 104)
        Me.RulesList.TabIndex = 2
        '
        'OperatorComboBox
        '
        Me.OperatorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperatorComboBox.FormattingEnabled = True
        Me.OperatorComboBox.Location = New System.Drawing.Point(125, 50)
        Me.OperatorComboBox.Name = "OperatorComboBox"
        Me.OperatorComboBox.Size = New System.Drawing.Size(122, 21)
        Me.OperatorComboBox.TabIndex = 4
        '
        'PropertiesComboBox
        '
        Me.PropertiesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PropertiesComboBox.FormattingEnabled = True
        Me.PropertiesComboBox.Location = New System.Drawing.Point(125, 24)
        Me.PropertiesComboBox.Name = "PropertiesComboBox"
        Me.PropertiesComboBox.Size = New System.Drawing.Size(218, 21)
        Me.PropertiesComboBox.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ORFilterOption)
        Me.Panel2.Controls.Add(Me.Panel3)
        Me.Panel2.Controls.Add(Me.AndFilterOption)
        Me.Panel2.Controls.Add(Me.LogicalOperatorLabel)
        Me.Panel2.Controls.Add(Me.ValueDate)
        Me.Panel2.Controls.Add(Me.AddPropertyButton)
        Me.Panel2.Controls.Add(Me.ValueText)
        Me.Panel2.Controls.Add(Me.AddFieldsButton)
        Me.Panel2.Controls.Add(Me.NarrowSearchLabel)
        Me.Panel2.Controls.Add(Me.PropertiesLabel)
        Me.Panel2.Controls.Add(Me.PropertiesComboBox)
        Me.Panel2.Controls.Add(Me.ValueLabel)
        Me.Panel2.Controls.Add(Me.OperatorLabel)
        Me.Panel2.Controls.Add(Me.OperatorComboBox)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 198)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(446, 236)
        Me.Panel2.TabIndex = 3
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label3)
        Me.Panel3.Controls.Add(Me.Panel5)
        Me.Panel3.Controls.Add(Me.RulesList)
        Me.Panel3.Location = New System.Drawing.Point(0, 104)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(446, 130)
        Me.Panel3.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(13, 5)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Query Modification Rules:"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.RemoveAllButton)
        Me.Panel5.Controls.Add(Me.RemoveButton)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel5.Location = New System.Drawing.Point(404, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(42, 130)
        Me.Panel5.TabIndex = 3
        '
        'RemoveAllButton
        '
        Me.RemoveAllButton.ImageIndex = 5
        Me.RemoveAllButton.ImageList = Me.AdvancedFilterImageList
        Me.RemoveAllButton.Location = New System.Drawing.Point(4, 48)
        Me.RemoveAllButton.Name = "RemoveAllButton"
        Me.RemoveAllButton.Size = New System.Drawing.Size(29, 23)
        Me.RemoveAllButton.TabIndex = 0
        Me.RemoveAllButton.UseVisualStyleBackColor = True
        '
        'RemoveButton
        '
        Me.RemoveButton.ImageIndex = 3
        Me.RemoveButton.ImageList = Me.AdvancedFilterImageList
        Me.RemoveButton.Location = New System.Drawing.Point(3, 22)
        Me.RemoveButton.Name = "RemoveButton"
        Me.RemoveButton.Size = New System.Drawing.Size(30, 23)
        Me.RemoveButton.TabIndex = 1
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'LogicalOperatorLabel
        '
        Me.LogicalOperatorLabel.AutoSize = True
        Me.LogicalOperatorLabel.Location = New System.Drawing.Point(257, 53)
        Me.LogicalOperatorLabel.Name = "LogicalOperatorLabel"
        Me.LogicalOperatorLabel.Size = New System.Drawing.Size(88, 13)
        Me.LogicalOperatorLabel.TabIndex = 5
        Me.LogicalOperatorLabel.Text = "Logical operator :"
        '
        'NarrowSearchLabel
        '
        Me.NarrowSearchLabel.AutoSize = True
        Me.NarrowSearchLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NarrowSearchLabel.Location = New System.Drawing.Point(11, 3)
        Me.NarrowSearchLabel.Name = "NarrowSearchLabel"
        Me.NarrowSearchLabel.Size = New System.Drawing.Size(88, 13)
        Me.NarrowSearchLabel.TabIndex = 1
        Me.NarrowSearchLabel.Text = "Narrow search :"
        '
        'SearchRuleForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(446, 471)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.ResultTypePanel)
        Me.Controls.Add(Me.KeyWordPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AdvancedFilterForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Search Tuner"
        Me.BannerPanel.ResumeLayout(False)
        Me.UserContextMenu.ResumeLayout(False)
        Me.KeyWordPanel.ResumeLayout(False)
        Me.KeyWordPanel.PerformLayout()
        Me.ResultTypePanel.ResumeLayout(False)
        Me.ResultTypePanel.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents BannerPanel As Panel
    Friend WithEvents UserContextMenu As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents AllofTheseWordsLabel As Label
    Friend WithEvents AnyOfTheseWordsLabel As Label
    Friend WithEvents ExactPhraseLabel As Label
    Friend WithEvents NoneOfTheseWordsLabel As Label
    Friend WithEvents AllKeywordTextBox As TextBox
    Friend WithEvents AnyKeywordsTextBox As TextBox
    Friend WithEvents ExactPhraseTextBox As TextBox
    Friend WithEvents NoneWordsTextBox As TextBox
    Friend WithEvents AdvancedFilterImageList As ImageList
    Friend WithEvents KeyWordPanel As Panel
    Friend WithEvents ResultTypePanel As Panel
    Friend WithEvents ScopeTextBox As TextBox
    Friend WithEvents ScopeLabel As Label
    Friend WithEvents ResultTypeComboBox As ComboBox
    Friend WithEvents ResultTypeLabel As Label
    Friend WithEvents Panel4 As Panel
    Friend WithEvents OkButton As Button
    Friend WithEvents CloseButton As Button
    Friend WithEvents RulesList As ListBox
    Friend WithEvents OperatorComboBox As ComboBox
    Friend WithEvents PropertiesComboBox As ComboBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents AddPropertyButton As Button
    Friend WithEvents AddFieldsButton As Button
    Friend WithEvents AndFilterOption As RadioButton
    Friend WithEvents ORFilterOption As RadioButton
    Friend WithEvents ValueLabel As Label
    Friend WithEvents OperatorLabel As Label
    Friend WithEvents PropertiesLabel As Label
    Friend WithEvents SearchTunerButton As Button
    Friend WithEvents ValueDate As DateTimePicker
    Friend WithEvents ValueText As TextBox
    Friend WithEvents NarrowSearchLabel As Label
    Friend WithEvents LogicalOperatorLabel As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Panel5 As Panel
    Friend WithEvents RemoveAllButton As Button
    Friend WithEvents RemoveButton As Button
    Friend WithEvents Label3 As Label

End Class
End Namespace
