Namespace App.Export.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class SearchRulePage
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SearchRulePage))
        Me.ResultTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.ResultTypeLabel = New System.Windows.Forms.Label()
        Me.NoneWordsTextBox = New System.Windows.Forms.TextBox()
        Me.ExactPhraseTextBox = New System.Windows.Forms.TextBox()
        Me.AnyKeyWordsTextBox = New System.Windows.Forms.TextBox()
        Me.AllKeywordTextBox = New System.Windows.Forms.TextBox()
        Me.NoneOfTheseWordsLabel = New System.Windows.Forms.Label()
        Me.ExactPhraseLabel = New System.Windows.Forms.Label()
        Me.AnyKeyWordsLabel = New System.Windows.Forms.Label()
        Me.AllKeyWordsLabel = New System.Windows.Forms.Label()
        Me.ScopeLabel = New System.Windows.Forms.Label()
        Me.AdvancedFilterImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.SearchKeywordPanel = New System.Windows.Forms.Panel()
        Me.SearchPropertiesPanel = New System.Windows.Forms.Panel()
        Me.ORFilterOption = New System.Windows.Forms.RadioButton()
        Me.AndFilterOption = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.RulesList = New System.Windows.Forms.ListBox()
        Me.RemoveRuleButton = New System.Windows.Forms.Button()
        Me.RemoveAllButton = New System.Windows.Forms.Button()
        Me.TrialSearchButton = New System.Windows.Forms.Button()
        Me.OptionsButton = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.AddPropertyButton = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AddFieldsButton = New System.Windows.Forms.Button()
        Me.PropertiesComboBox = New System.Windows.Forms.ComboBox()
        Me.OperatorComboBox = New System.Windows.Forms.ComboBox()
        Me.ValueText = New System.Windows.Forms.TextBox()
        Me.PropertyLabel = New System.Windows.Forms.Label()
        Me.ValueDate = New System.Windows.Forms.DateTimePicker()
        Me.KeywordPanel = New System.Windows.Forms.Panel()
        Me.ScopeTextBox = New System.Windows.Forms.TextBox()
        Me.lblSearchType = New System.Windows.Forms.Label()
        Me.btnNormalSearch = New System.Windows.Forms.RadioButton()
        Me.btnFastSearch = New System.Windows.Forms.RadioButton()
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SearchKeywordPanel.SuspendLayout()
        Me.SearchPropertiesPanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.KeywordPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ResultTypeComboBox
        '
        Me.ResultTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ResultTypeComboBox.FormattingEnabled = True
        Me.ResultTypeComboBox.Items.AddRange(New Object() {FinalStr.strCrawl, FinalStr.strGouped, FinalStr.strHigh, FinalStr.strSponsor, FinalStr.strTop, FinalStr.strArticle, FinalStr.Strdocument, FinalStr.StrFile, FinalStr.strExcel, FinalStr.strWord, FinalStr.strPowerPoint, FinalStr.strVisio, FinalStr.strOneNote, FinalStr.StrImage, FinalStr.strVideos, FinalStr.StrText, FinalStr.StrJson, FinalStr.StrPdf, FinalStr.CSV, FinalStr.XML, FinalStr.StrTiff, FinalStr.strMypage})
        Me.ResultTypeComboBox.Location = New System.Drawing.Point(124, 88)
        Me.ResultTypeComboBox.Name = "ResultTypeComboBox"
        Me.ResultTypeComboBox.Size = New System.Drawing.Size(167, 21)
        Me.ResultTypeComboBox.TabIndex = 9
        '
        'ResultTypeLabel
        '
        Me.ResultTypeLabel.AutoSize = True
        Me.ResultTypeLabel.Location = New System.Drawing.Point(6, 91)
        Me.ResultTypeLabel.Name = "ResultTypeLabel"
        Me.ResultTypeLabel.Size = New System.Drawing.Size(67, 13)
        Me.ResultTypeLabel.TabIndex = 8
        Me.ResultTypeLabel.Text = FinalStr.FileType
        '
        'NoneWordsTextBox
        '
        Me.NoneWordsTextBox.Location = New System.Drawing.Point(414, 63)
        Me.NoneWordsTextBox.Name = "NoneWordsTextBox"
        Me.NoneWordsTextBox.Size = New System.Drawing.Size(167, 20)
        Me.NoneWordsTextBox.TabIndex = 7
        '
        'ExactPhraseTextBox
        '
        Me.ExactPhraseTextBox.Location = New System.Drawing.Point(124, 62)
        Me.ExactPhraseTextBox.Name = "ExactPhraseTextBox"
        Me.ExactPhraseTextBox.Size = New System.Drawing.Size(167, 20)
        Me.ExactPhraseTextBox.TabIndex = 5
        '
        'AnyKeyWordsTextBox
        '
        Me.AnyKeyWordsTextBox.Location = New System.Drawing.Point(414, 37)
        Me.AnyKeyWordsTextBox.Name = "AnyKeyWordsTextBox"
        Me.AnyKeyWordsTextBox.Size = New System.Drawing.Size(167, 20)
        Me.AnyKeyWordsTextBox.TabIndex = 3
        '
        'AllKeywordTextBox
        '
        Me.AllKeywordTextBox.Location = New System.Drawing.Point(124, 36)
        Me.AllKeywordTextBox.Name = "AllKeywordTextBox"
        Me.AllKeywordTextBox.Size = New System.Drawing.Size(167, 20)
        Me.AllKeywordTextBox.TabIndex = 1
        '
        'NoneOfTheseWordsLabel
        '
        Me.NoneOfTheseWordsLabel.AutoSize = True
        Me.NoneOfTheseWordsLabel.Location = New System.Drawing.Point(297, 66)
        Me.NoneOfTheseWordsLabel.Name = "NoneOfTheseWordsLabel"
        Me.NoneOfTheseWordsLabel.Size = New System.Drawing.Size(108, 13)
        Me.NoneOfTheseWordsLabel.TabIndex = 6
        Me.NoneOfTheseWordsLabel.Text = FinalStr.NoneOfTheseWords
        '
        'ExactPhraseLabel
        '
        Me.ExactPhraseLabel.AutoSize = True
        Me.ExactPhraseLabel.Location = New System.Drawing.Point(6, 65)
        Me.ExactPhraseLabel.Name = "ExactPhraseLabel"
        Me.ExactPhraseLabel.Size = New System.Drawing.Size(94, 13)
        Me.ExactPhraseLabel.TabIndex = 4
        Me.ExactPhraseLabel.Text = FinalStr.ExactPhrase
        '
        'AnyKeyWordsLabel
        '
        Me.AnyKeyWordsLabel.AutoSize = True
        Me.AnyKeyWordsLabel.Location = New System.Drawing.Point(297, 40)
        Me.AnyKeyWordsLabel.Name = "AnyKeyWordsLabel"
        Me.AnyKeyWordsLabel.Size = New System.Drawing.Size(100, 13)
        Me.AnyKeyWordsLabel.TabIndex = 2
        Me.AnyKeyWordsLabel.Text = FinalStr.AnyKeywords
        '
        'AllKeyWordsLabel
        '
        Me.AllKeyWordsLabel.AutoSize = True
        Me.AllKeyWordsLabel.Location = New System.Drawing.Point(6, 39)
        Me.AllKeyWordsLabel.Name = "AllKeyWordsLabel"
        Me.AllKeyWordsLabel.Size = New System.Drawing.Size(93, 13)
        Me.AllKeyWordsLabel.TabIndex = 0
        Me.AllKeyWordsLabel.Text = FinalStr.AllKeywords
        '
        'ScopeLabel
        '
        Me.ScopeLabel.AutoSize = True
        Me.ScopeLabel.Location = New System.Drawing.Point(297, 92)
        Me.ScopeLabel.Name = "ScopeLabel"
        Me.ScopeLabel.Size = New System.Drawing.Size(41, 13)
        Me.ScopeLabel.TabIndex = 10
        Me.ScopeLabel.Text = FinalStr.Scope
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
        'SearchKeywordPanel
        '
        Me.SearchKeywordPanel.Controls.Add(Me.SearchPropertiesPanel)
        Me.SearchKeywordPanel.Controls.Add(Me.KeywordPanel)
        Me.SearchKeywordPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SearchKeywordPanel.Location = New System.Drawing.Point(0, 0)
        Me.SearchKeywordPanel.Name = "SearchKeywordPanel"
        Me.SearchKeywordPanel.Size = New System.Drawing.Size(689, 330)
        Me.SearchKeywordPanel.TabIndex = 1
        '
        'SearchPropertiesPanel
        '
        Me.SearchPropertiesPanel.Controls.Add(Me.ORFilterOption)
        Me.SearchPropertiesPanel.Controls.Add(Me.AndFilterOption)
        Me.SearchPropertiesPanel.Controls.Add(Me.Label1)
        Me.SearchPropertiesPanel.Controls.Add(Me.Panel2)
        Me.SearchPropertiesPanel.Controls.Add(Me.Label4)
        Me.SearchPropertiesPanel.Controls.Add(Me.Label3)
        Me.SearchPropertiesPanel.Controls.Add(Me.AddPropertyButton)
        Me.SearchPropertiesPanel.Controls.Add(Me.Label2)
        Me.SearchPropertiesPanel.Controls.Add(Me.AddFieldsButton)
        Me.SearchPropertiesPanel.Controls.Add(Me.PropertiesComboBox)
        Me.SearchPropertiesPanel.Controls.Add(Me.OperatorComboBox)
        Me.SearchPropertiesPanel.Controls.Add(Me.ValueText)
        Me.SearchPropertiesPanel.Controls.Add(Me.PropertyLabel)
        Me.SearchPropertiesPanel.Controls.Add(Me.ValueDate)
        Me.SearchPropertiesPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SearchPropertiesPanel.Location = New System.Drawing.Point(0, 115)
        Me.SearchPropertiesPanel.Name = "SearchPropertiesPanel"
        Me.SearchPropertiesPanel.Size = New System.Drawing.Size(689, 215)
        Me.SearchPropertiesPanel.TabIndex = 1
        '
        'ORFilterOption
        '
        Me.ORFilterOption.AutoSize = True
        Me.ORFilterOption.Location = New System.Drawing.Point(414, 45)
        Me.ORFilterOption.Name = "ORFilterOption"
        Me.ORFilterOption.Size = New System.Drawing.Size(36, 17)
        Me.ORFilterOption.TabIndex = 8
        Me.ORFilterOption.Text = FinalStr.OrOption
        Me.ORFilterOption.UseVisualStyleBackColor = True
        '
        'AndFilterOption
        '
        Me.AndFilterOption.AutoSize = True
        Me.AndFilterOption.Location = New System.Drawing.Point(364, 45)
        Me.AndFilterOption.Name = "AndFilterOption"
        Me.AndFilterOption.Size = New System.Drawing.Size(44, 17)
        Me.AndFilterOption.TabIndex = 7
        Me.AndFilterOption.Text = FinalStr.StrAnd
        Me.AndFilterOption.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(250, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = FinalStr.ListDefination
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label5)
        Me.Panel2.Controls.Add(Me.RulesList)
        Me.Panel2.Controls.Add(Me.RemoveRuleButton)
        Me.Panel2.Controls.Add(Me.RemoveAllButton)
        Me.Panel2.Controls.Add(Me.TrialSearchButton)
        Me.Panel2.Controls.Add(Me.OptionsButton)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 94)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(689, 121)
        Me.Panel2.TabIndex = 12
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(6, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(78, 31)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = FinalStr.Rules
        '
        'RulesList
        '
        Me.RulesList.FormattingEnabled = True
        Me.RulesList.IntegralHeight = False
        Me.RulesList.Location = New System.Drawing.Point(123, 3)
        Me.RulesList.Name = "RulesList"
        Me.RulesList.Size = New System.Drawing.Size(322, 79)
        Me.RulesList.TabIndex = 1
        '
        'RemoveRuleButton
        '
        Me.RemoveRuleButton.ImageIndex = 3
        Me.RemoveRuleButton.ImageList = Me.AdvancedFilterImageList
        Me.RemoveRuleButton.Location = New System.Drawing.Point(449, 3)
        Me.RemoveRuleButton.Name = "RemoveRuleButton"
        Me.RemoveRuleButton.Size = New System.Drawing.Size(28, 23)
        Me.RemoveRuleButton.TabIndex = 2
        Me.RemoveRuleButton.UseVisualStyleBackColor = True
        '
        'RemoveAllButton
        '
        Me.RemoveAllButton.ImageIndex = 5
        Me.RemoveAllButton.ImageList = Me.AdvancedFilterImageList
        Me.RemoveAllButton.Location = New System.Drawing.Point(449, 27)
        Me.RemoveAllButton.Name = "RemoveAllButton"
        Me.RemoveAllButton.Size = New System.Drawing.Size(28, 23)
        Me.RemoveAllButton.TabIndex = 3
        Me.RemoveAllButton.UseVisualStyleBackColor = True
        '
        'TrialSearchButton
        '
        Me.TrialSearchButton.Location = New System.Drawing.Point(352, 84)
        Me.TrialSearchButton.Name = "TrialSearchButton"
        Me.TrialSearchButton.Size = New System.Drawing.Size(93, 23)
        Me.TrialSearchButton.TabIndex = 5
        Me.TrialSearchButton.Text = FinalStr.Search
        Me.TrialSearchButton.UseVisualStyleBackColor = True
        '
        'OptionsButton
        '
        Me.OptionsButton.Location = New System.Drawing.Point(123, 84)
        Me.OptionsButton.Name = "OptionsButton"
        Me.OptionsButton.Size = New System.Drawing.Size(93, 23)
        Me.OptionsButton.TabIndex = 4
        Me.OptionsButton.Text = FinalStr.Options
        Me.OptionsButton.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 13)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = FinalStr.Value
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(51, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = FinalStr.Operator1
        '
        'AddPropertyButton
        '
        Me.AddPropertyButton.Location = New System.Drawing.Point(364, 65)
        Me.AddPropertyButton.Name = "AddPropertyButton"
        Me.AddPropertyButton.Size = New System.Drawing.Size(81, 23)
        Me.AddPropertyButton.TabIndex = 11
        Me.AddPropertyButton.Text = FinalStr.AddProperty
        Me.AddPropertyButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = FinalStr.Property
        '
        'AddFieldsButton
        '
        Me.AddFieldsButton.Location = New System.Drawing.Point(364, 14)
        Me.AddFieldsButton.Name = "AddFieldsButton"
        Me.AddFieldsButton.Size = New System.Drawing.Size(27, 23)
        Me.AddFieldsButton.TabIndex = 3
        Me.AddFieldsButton.Text = FinalStr.MorePrptiesintCMS
        Me.AddFieldsButton.UseVisualStyleBackColor = True
        '
        'PropertiesComboBox
        '
        Me.PropertiesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PropertiesComboBox.FormattingEnabled = True
        Me.PropertiesComboBox.Location = New System.Drawing.Point(123, 16)
        Me.PropertiesComboBox.Name = "PropertiesComboBox"
        Me.PropertiesComboBox.Size = New System.Drawing.Size(234, 21)
        Me.PropertiesComboBox.Sorted = True
        Me.PropertiesComboBox.TabIndex = 2
        '
        'OperatorComboBox
        '
        Me.OperatorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.OperatorComboBox.FormattingEnabled = True
        Me.OperatorComboBox.Location = New System.Drawing.Point(123, 41)
        Me.OperatorComboBox.Name = "OperatorComboBox"
        Me.OperatorComboBox.Size = New System.Drawing.Size(116, 21)
        Me.OperatorComboBox.TabIndex = 5
        '
        'ValueText
        '
        Me.ValueText.Location = New System.Drawing.Point(123, 66)
        Me.ValueText.Name = "ValueText"
        Me.ValueText.Size = New System.Drawing.Size(234, 20)
        Me.ValueText.TabIndex = 10
        '
        'PropertyLabel
        '
        Me.PropertyLabel.AutoSize = True
        Me.PropertyLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PropertyLabel.Location = New System.Drawing.Point(6, 3)
        Me.PropertyLabel.Name = "PropertyLabel"
        Me.PropertyLabel.Size = New System.Drawing.Size(110, 13)
        Me.PropertyLabel.TabIndex = 0
        Me.PropertyLabel.Text = FinalStr.Criteria
        '
        'ValueDate
        '
        Me.ValueDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.ValueDate.Location = New System.Drawing.Point(123, 66)
        Me.ValueDate.Name = "ValueDate"
        Me.ValueDate.Size = New System.Drawing.Size(234, 20)
        Me.ValueDate.TabIndex = 19
        Me.ValueDate.Visible = False
        '
        'KeywordPanel
        '
        Me.KeywordPanel.Controls.Add(Me.btnFastSearch)
        Me.KeywordPanel.Controls.Add(Me.btnNormalSearch)
        Me.KeywordPanel.Controls.Add(Me.lblSearchType)
        Me.KeywordPanel.Controls.Add(Me.ScopeTextBox)
        Me.KeywordPanel.Controls.Add(Me.AllKeyWordsLabel)
        Me.KeywordPanel.Controls.Add(Me.ExactPhraseLabel)
        Me.KeywordPanel.Controls.Add(Me.AnyKeyWordsLabel)
        Me.KeywordPanel.Controls.Add(Me.NoneWordsTextBox)
        Me.KeywordPanel.Controls.Add(Me.ResultTypeLabel)
        Me.KeywordPanel.Controls.Add(Me.ResultTypeComboBox)
        Me.KeywordPanel.Controls.Add(Me.AllKeywordTextBox)
        Me.KeywordPanel.Controls.Add(Me.ExactPhraseTextBox)
        Me.KeywordPanel.Controls.Add(Me.NoneOfTheseWordsLabel)
        Me.KeywordPanel.Controls.Add(Me.ScopeLabel)
        Me.KeywordPanel.Controls.Add(Me.AnyKeyWordsTextBox)
        Me.KeywordPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.KeywordPanel.Location = New System.Drawing.Point(0, 0)
        Me.KeywordPanel.Name = "KeywordPanel"
        Me.KeywordPanel.Size = New System.Drawing.Size(689, 115)
        Me.KeywordPanel.TabIndex = 0
        '
        'ScopeTextBox
        '
        Me.ScopeTextBox.Location = New System.Drawing.Point(414, 89)
        Me.ScopeTextBox.Name = "ScopeTextBox"
        Me.ScopeTextBox.Size = New System.Drawing.Size(167, 20)
        Me.ScopeTextBox.TabIndex = 11
        '
        'lblSearchType
        '
        Me.lblSearchType.AutoSize = True
        Me.lblSearchType.Location = New System.Drawing.Point(6, 12)
        Me.lblSearchType.Name = "lblSearchType"
        Me.lblSearchType.Size = New System.Drawing.Size(111, 13)
        Me.lblSearchType.TabIndex = 12
        Me.lblSearchType.Text = FinalStr.SearchType
        '
        'btnNormalSearch
        '
        Me.btnNormalSearch.AutoSize = True
        Me.btnNormalSearch.Checked = True
        Me.btnNormalSearch.Location = New System.Drawing.Point(123, 10)
        Me.btnNormalSearch.Name = "btnNormalSearch"
        Me.btnNormalSearch.Size = New System.Drawing.Size(99, 17)
        Me.btnNormalSearch.TabIndex = 13
        Me.btnNormalSearch.TabStop = True
        Me.btnNormalSearch.Text = FinalStr.Normal
        Me.btnNormalSearch.UseVisualStyleBackColor = True
        '
        'btnFastSearch
        '
        Me.btnFastSearch.AutoSize = True
        Me.btnFastSearch.Location = New System.Drawing.Point(228, 10)
        Me.btnFastSearch.Name = "btnFastSearch"
        Me.btnFastSearch.Size = New System.Drawing.Size(89, 17)
        Me.btnFastSearch.TabIndex = 14
        Me.btnFastSearch.Text = FinalStr.Fast
        Me.btnFastSearch.UseVisualStyleBackColor = True
        '
        'SearchRulePage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SearchKeywordPanel)
        Me.Description = FinalStr.Searchrulemsg
        Me.Name = FinalStr.Rule
        Me.Size = New System.Drawing.Size(689, 330)
        Me.Title = FinalStr.AddSearchRule
        CType(Me.FormViewError, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SearchKeywordPanel.ResumeLayout(False)
        Me.SearchPropertiesPanel.ResumeLayout(False)
        Me.SearchPropertiesPanel.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.KeywordPanel.ResumeLayout(False)
        Me.KeywordPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ResultTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ResultTypeLabel As System.Windows.Forms.Label
    Friend WithEvents NoneWordsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ExactPhraseTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AnyKeyWordsTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AllKeywordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NoneOfTheseWordsLabel As System.Windows.Forms.Label
    Friend WithEvents ExactPhraseLabel As System.Windows.Forms.Label
    Friend WithEvents AnyKeyWordsLabel As System.Windows.Forms.Label
    Friend WithEvents AllKeyWordsLabel As System.Windows.Forms.Label
    Friend WithEvents ScopeLabel As System.Windows.Forms.Label
    Friend WithEvents AdvancedFilterImageList As System.Windows.Forms.ImageList
    Friend WithEvents SearchKeywordPanel As System.Windows.Forms.Panel
    Friend WithEvents KeywordPanel As System.Windows.Forms.Panel
    Friend WithEvents SearchPropertiesPanel As System.Windows.Forms.Panel
    Friend WithEvents ORFilterOption As System.Windows.Forms.RadioButton
    Friend WithEvents AndFilterOption As System.Windows.Forms.RadioButton
    Friend WithEvents OptionsButton As System.Windows.Forms.Button
    Friend WithEvents RulesList As System.Windows.Forms.ListBox
    Friend WithEvents TrialSearchButton As System.Windows.Forms.Button
    Friend WithEvents AddFieldsButton As System.Windows.Forms.Button
    Friend WithEvents PropertiesComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents OperatorComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents RemoveAllButton As System.Windows.Forms.Button
    Friend WithEvents ValueText As System.Windows.Forms.TextBox
    Friend WithEvents RemoveRuleButton As System.Windows.Forms.Button
    Friend WithEvents PropertyLabel As System.Windows.Forms.Label
    Friend WithEvents ValueDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents AddPropertyButton As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ScopeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents btnFastSearch As System.Windows.Forms.RadioButton
    Friend WithEvents btnNormalSearch As System.Windows.Forms.RadioButton
    Friend WithEvents lblSearchType As System.Windows.Forms.Label
End Class
End Namespace
