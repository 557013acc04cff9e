' Wizard page that edits an export task's search criteria: keyword boxes, a scope, a result type,
' AND/OR property rules and the content or fast search method. Load fills the property and
' operator lists, rebuilds the rule list from the saved search settings and copies saved text into
' the boxes. Save clears the saved rules and property collection and rewrites them from the
' controls. The visible RulesList and the private rules list are filled side by side, and removal
' works by index on both, so their indexes must stay aligned. The first rule is kept free of an
' AND/OR connector by CreateFilterItem, RemoveSelectedRule and the AND/OR option handler.
Imports WizardViews

Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.SPListX.Exporting.Model
Imports SearchResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType
Imports PropertyComeFrom = Pelvera.SharePoint.Remoting.UI.PropertyComeFrom


Namespace App.Export.Forms
Friend Class SearchRulePage
    Implements IWizardPage
#Region "Declaration"

    ''' <summary>
    ''' One PropertyCollection per added property rule, in the same order as RulesList.
    ''' RemoveSelectedRule removes from both lists at the same index, and Save copies this list into
    ''' the search settings.
    ''' </summary>
    Private rules As New List(Of PropertyCollection)
    ''' <summary>
    ''' Search settings object that Load reads, Save writes into and the Options dialog may replace
    ''' with the object it returns.
    ''' </summary>
    Private objSearchParams As SearchParams
    Private objTaskSettings As TaskSettings


#End Region

#Region "CONSTRUCTOR"
    ''' <summary>
    ''' Stores the task settings and caches its SearchRuleSettings so that Load and Save work on the
    ''' same search settings object without fetching it again.
    ''' </summary>
    Friend Sub New(ByVal heading As String, ByVal TaskSettings As TaskSettings)
        MyBase.New(heading)
        InitializeComponent()
        objTaskSettings = TaskSettings
        objSearchParams = TaskSettings.SearchRuleSettings
    End Sub
#End Region

#Region "Overrides"

#Region "Enable Navigator Options"
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardPage.SupportsBack
        Get
            ' Back is offered only when the navigator names a previous view.
            Return (Not (Me.Navigator.PreviousViewName = String.Empty))
        End Get
    End Property
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardPage.SupportsFinish
        Get
            ' Finish is offered only on the last page, when there is no next view name.
            ' SupportsNext returns the opposite condition, so exactly one of Next and Finish is
            ' true.
            Return (Me.Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardPage.SupportsNext
        Get
            Return (Not (Me.Navigator.NextViewName = String.Empty))
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPage.ValidateOnBack
        Get

            ' Returns False, so moving back does not depend on the rule checks in Validate.
            Return False
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Order matters here. The property list and the full operator list must exist before LoadRules
    ''' and the text boxes are filled. Saved text replaces a box only when it is non-empty, so an
    ''' empty setting leaves whatever the designer put there. Any exception after LoadRules is
    ''' logged and ends the rest of the load.
    ''' </summary>
    Public Overrides Sub Load()

        MyBase.Load()

        LoadProps(objTaskSettings)

        FillOperators()

        LoadRules(objTaskSettings)

        Try

            If Not String.IsNullOrEmpty(objTaskSettings.SearchRuleSettings.AllKeywords) Then
                AllKeywordTextBox.Text = objTaskSettings.SearchRuleSettings.AllKeywords
            End If
            If Not String.IsNullOrEmpty(objTaskSettings.SearchRuleSettings.AnyKeyword) Then
                AnyKeyWordsTextBox.Text = objTaskSettings.SearchRuleSettings.AnyKeyword
            End If
            If Not String.IsNullOrEmpty(objTaskSettings.SearchRuleSettings.ExactPhrase) Then
                ExactPhraseTextBox.Text = objTaskSettings.SearchRuleSettings.ExactPhrase
            End If
            If Not String.IsNullOrEmpty(objTaskSettings.SearchRuleSettings.NoneOfTheseWords) Then
                NoneWordsTextBox.Text = objTaskSettings.SearchRuleSettings.NoneOfTheseWords
            End If

            If Not String.IsNullOrEmpty(objTaskSettings.SearchRuleSettings.Scope) Then
                ScopeTextBox.Text = objTaskSettings.SearchRuleSettings.Scope
            End If
            SetResultType(objTaskSettings.SearchRuleSettings.SearchResultsType)
            ' Add stays disabled until a property is picked in
            ' PropertiesComboBox_SelectionChangeCommitted.
            AddPropertyButton.Enabled = False

            ' The two radio buttons are always set as a pair from the one AndFilter flag.
            AndFilterOption.Checked = objTaskSettings.SearchRuleSettings.AndFilter
            ORFilterOption.Checked = Not objTaskSettings.SearchRuleSettings.AndFilter
            ' A search type other than the two handled values leaves both search buttons as the
            ' designer set them.
            Select Case objTaskSettings.SearchRuleSettings.SearchType
                Case SearchMethod.ContentSearch
                    btnNormalSearch.Checked = True
                Case SearchMethod.FastSearch
                    btnFastSearch.Checked = True
            End Select
        Catch ex As Exception
            Logging.LogManager.Instance.WriteToLog(FinalStr.Rule, FinalStr.LoadSearchRule, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Passes when there is at least one rule or one positive keyword box. The first branch rejects
    ''' a page with no rules and no text in any of the four boxes. The second rejects a page that
    ''' has only "none of these words" filled in, because exclusions need something to exclude from.
    ''' For example, no rules, empty All/Any/Exact and "draft" in None gives the keyword-only
    ''' warning. A rule list with text only in None passes the first test, fails the second, and is
    ''' rejected. And evaluates every operand, which is harmless here since none has side effects.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        If RulesList.Items.Count = 0 And String.IsNullOrEmpty(AllKeywordTextBox.Text.Trim) And String.IsNullOrEmpty(AnyKeyWordsTextBox.Text.Trim) And String.IsNullOrEmpty(ExactPhraseTextBox.Text.Trim) And String.IsNullOrEmpty(NoneWordsTextBox.Text.Trim) Then
            ShowValidationMessage(RulesList, FinalStr.Addsearchrule_searchproperitiesclse, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        ElseIf String.IsNullOrEmpty(AllKeywordTextBox.Text.Trim) And String.IsNullOrEmpty(AnyKeyWordsTextBox.Text.Trim) And String.IsNullOrEmpty(ExactPhraseTextBox.Text.Trim) And Not (String.IsNullOrEmpty(NoneWordsTextBox.Text.Trim)) Then
            ShowValidationMessage(NoneWordsTextBox, FinalStr.Addsearchrule_searchkeywordonly, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the saved rules from scratch. Rules and PropertyCollection are cleared first, so
    ''' rules removed on this page do not survive a save. Each RulesList entry becomes a Rules
    ''' object, carrying its SubRules only when the entry has one.
    ''' </summary>
    Public Overrides Sub Save()

        MyBase.Save()
        objSearchParams.Rules.Clear()
        objSearchParams.PropertyCollection.Clear()
        For Each item As RuleInfo In RulesList.Items
            Dim rule As New Pelvera.SharePoint.Remoting.UI.Rules(item.DisplayRule, item.InternalRule)
            If item.SubRule IsNot Nothing Then
                rule.subRules = New SubRules(item.SubRule.DisplayName, item.SubRule.InternalName, item.SubRule.RuleOperator, item.SubRule.Value, item.SubRule.PropertyType, item.SubRule.Relation)
            End If

            objSearchParams.Rules.Add(rule)
        Next
        ' The normal search button selects content search. Any other state, including neither
        ' button checked, saves fast search.
        objSearchParams.SearchType = IIf(btnNormalSearch.Checked, SearchMethod.ContentSearch, SearchMethod.FastSearch)
        ''Scope
        objSearchParams.Scope = ScopeTextBox.Text.Trim()
        ''Allkeyword
        objSearchParams.AllKeywords = AllKeywordTextBox.Text.Trim()
        ' All keyword fields are stored trimmed. Validate trims the same way, so whitespace-only
        ' input counts as empty in both places.
        objSearchParams.AnyKeyword = AnyKeyWordsTextBox.Text.Trim()
        objSearchParams.NoneOfTheseWords = NoneWordsTextBox.Text.Trim()
        objSearchParams.ExactPhrase = ExactPhraseTextBox.Text.Trim()
        ''ResultType
        objTaskSettings.SearchRuleSettings.SearchResultsType = ResultType
        ''AndFilter
        objSearchParams.AndFilter = AndFilterOption.Checked

        ' Appends the page's property rules in list order, keeping them aligned with the Rules
        ' just written.
        For Each propCollItem As PropertyCollection In rules
            objSearchParams.PropertyCollection.Add(propCollItem)
        Next

    End Sub



#End Region


#Region "Methods"


    ''' <summary>
    ''' Maps a stored SearchResultType onto the matching display string in ResultTypeComboBox. A
    ''' value with no case leaves the current selection unchanged. ResultType performs the reverse
    ''' mapping, so a new result type must be added to both methods.
    ''' </summary>
    Private Sub SetResultType(ByVal resultType As SearchResultType)
        Select Case resultType
            Case SearchResultType.Grouped
                ResultTypeComboBox.SelectedItem = FinalStr.strGouped
            Case SearchResultType.Crawl
                ResultTypeComboBox.SelectedItem = FinalStr.strCrawl
            Case SearchResultType.Word
                ResultTypeComboBox.SelectedItem = FinalStr.strWord
            Case SearchResultType.Article
                ResultTypeComboBox.SelectedItem = FinalStr.strArticle
            Case SearchResultType.Json
                ResultTypeComboBox.SelectedItem = FinalStr.StrJson
            Case SearchResultType.PowerPoint
                ResultTypeComboBox.SelectedItem = FinalStr.strPowerPoint
            Case SearchResultType.Visio
                ResultTypeComboBox.SelectedItem = FinalStr.strVisio
            Case SearchResultType.Document
                ResultTypeComboBox.SelectedItem = FinalStr.Strdocument
            Case SearchResultType.Sponsored
                ResultTypeComboBox.SelectedItem = FinalStr.strSponsor
            Case SearchResultType.Image
                ResultTypeComboBox.SelectedItem = FinalStr.StrImage
            Case SearchResultType.Video
                ResultTypeComboBox.SelectedItem = FinalStr.strVideos
            Case SearchResultType.File
                ResultTypeComboBox.SelectedItem = FinalStr.StrFile
            Case SearchResultType.Text
                ResultTypeComboBox.SelectedItem = FinalStr.StrText
            Case SearchResultType.Excel
                ResultTypeComboBox.SelectedItem = FinalStr.strExcel
            Case SearchResultType.OneNote
                ResultTypeComboBox.SelectedItem = FinalStr.strOneNote
            Case SearchResultType.Top
                ResultTypeComboBox.SelectedItem = FinalStr.strTop
            Case SearchResultType.TIFF
                ResultTypeComboBox.SelectedItem = FinalStr.StrTiff
            Case SearchResultType.pdf
                ResultTypeComboBox.SelectedItem = FinalStr.StrPdf
            Case SearchResultType.Mypage
                ResultTypeComboBox.SelectedItem = FinalStr.strMypage
            Case SearchResultType.xml
                ResultTypeComboBox.SelectedItem = FinalStr.XML
            Case SearchResultType.Data
                ResultTypeComboBox.SelectedItem = FinalStr.CSV
            Case SearchResultType.High
                ResultTypeComboBox.SelectedItem = FinalStr.strHigh
        End Select

    End Sub
#Region "Old code"
    ''' <summary>
    ''' Fills the property drop-down with ten fixed SharePoint properties, then one entry per
    ''' metadata column that has a display name. The combo is cleared first, so a second call after
    ''' the column picker does not duplicate entries. Each metadata entry uses its display name as
    ''' both display and internal name and its field type as the property type. An exception is
    ''' logged and leaves the list as far as it had been filled.
    ''' </summary>
    Private Sub LoadProps(ByVal TaskSettings As TaskSettings)
        Try

            'Get all properties and fill in the Collection
            PropertiesComboBox.Items.Clear()

            PropertiesComboBox.Items.Add(New PropertyInfo(FinalStr.Path, FinalStr.Path1, FinalStr.freestring, PropertyComeFrom.SharePointProperty))
            PropertiesComboBox.Items.Add(New PropertyInfo(FinalStr.ContentType, FinalStr.Contenttypehierarchy, FinalStr.Visibleinboth, PropertyComeFrom.SharePointProperty))
            PropertiesComboBox.Items.Add(New PropertyInfo(FinalStr.DocumentType, FinalStr.ContentType1, FinalStr.Visibleinboth, PropertyComeFrom.SharePointProperty))
            PropertiesComboBox.Items.Add(New PropertyInfo(FinalStr.FileExtension, FinalStr.FileExtension1, FinalStr.freestring, PropertyComeFrom.SharePointProperty))
            PropertiesComboBox.Items.Add(New PropertyInfo(FinalStr.FileName, FinalStr.StrFileName, FinalStr.freestring, PropertyComeFrom.SharePointProperty))
            PropertiesComboBox.Items.Add(New PropertyInfo(FinalStr.Title, FinalStr.Title1, FinalStr.freestring, PropertyComeFrom.SharePointProperty))
            PropertiesComboBox.Items.Add(New PropertyInfo(FinalStr.Author, FinalStr.StrAuthor, FinalStr.freestring, PropertyComeFrom.SharePointProperty))
            PropertiesComboBox.Items.Add(New PropertyInfo(FinalStr.LastModifiedTime, FinalStr.LastModifiedTime1, FinalStr.freestring, PropertyComeFrom.SharePointProperty))
            PropertiesComboBox.Items.Add(New PropertyInfo(FinalStr.sname, FinalStr.existInSite, FinalStr.first, PropertyComeFrom.SharePointProperty))
            PropertiesComboBox.Items.Add(New PropertyInfo(FinalStr.FileSize, FinalStr.StrFileSize, FinalStr.freestring, PropertyComeFrom.SharePointProperty))

            ' Metadata columns with an empty display name are skipped because they would show as
            ' blank entries.
            For Each mdp As Pelvera.SPListX.Exporting.Model.MetadataPropertyCollection In TaskSettings.MetadataPropertyCollection
                If Not String.IsNullOrEmpty(mdp.DisplayName) Then
                    PropertiesComboBox.Items.Add(New PropertyInfo(mdp.DisplayName, mdp.DisplayName, mdp.FieldType, PropertyComeFrom.MetadataColumn))
                End If
            Next

        Catch ex As Exception
            Logging.LogManager.Instance.WriteToLog(FinalStr.Rule, FinalStr.LoadProperties, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds RulesList from the saved Rules, re-creating a SubRuleInfo wherever a saved rule has
    ''' sub-rules. The remove buttons start disabled and are enabled once any rule has been loaded.
    ''' The saved PropertyCollection entries are appended to the private rules list so that both
    ''' lists line up for index-based removal.
    ''' </summary>
    Private Sub LoadRules(ByVal TaskSettings As TaskSettings)
        Dim index As Integer = 0
        'Fill the list having the Rules
        RulesList.Items.Clear()
        If (RulesList.Items.Count = 0) Then
            SwitchControls(False)
        End If
        Dim IterationRule As RuleInfo

        For Each objrule As Pelvera.SharePoint.Remoting.UI.Rules In objSearchParams.Rules
            IterationRule = New RuleInfo(objrule.DisplayRule, objrule.InternalRule)
            If objrule.subRules IsNot Nothing Then
                IterationRule.SubRule = New SubRuleInfo(objrule.subRules.DisplayName, objrule.subRules.InternalName, objrule.subRules.RuleOperator, objrule.subRules.Value, objrule.subRules.type, objrule.subRules.Relation)
            End If
            RulesList.Items.Add(IterationRule)
            index += 1
            SwitchControls(True)
        Next


        For Each prpColl As PropertyCollection In objSearchParams.PropertyCollection
            rules.Add(prpColl)
        Next

    End Sub
#End Region


    ''' <summary>
    ''' Rebuilds the operator list. The equality group of four is added when Equal is True, greater
    ''' and less are always added, and the two contains operators are added when
    ''' allOperatorsExeptContains is True. With the defaults that gives all eight.
    ''' FillOperators(False) gives six with no contains operators, and FillOperators(True, False)
    ''' gives four: greater, less and the two contains operators.
    ''' </summary>
    Private Sub FillOperators(Optional ByVal allOperatorsExeptContains As Boolean = True, Optional ByVal Equal As Boolean = True)
        OperatorComboBox.Items.Clear()

        If Equal Then
            OperatorComboBox.Items.Add(FinalStr.IsEqualTo)
            OperatorComboBox.Items.Add(FinalStr.IsNotEqualTo)
            OperatorComboBox.Items.Add(FinalStr.begin)
            OperatorComboBox.Items.Add(FinalStr.ends)
        End If
        OperatorComboBox.Items.Add(FinalStr.greater)
        OperatorComboBox.Items.Add(FinalStr.less)
        If allOperatorsExeptContains Then
            OperatorComboBox.Items.Add(FinalStr.notcontain)
            OperatorComboBox.Items.Add(FinalStr.contain)
        End If
    End Sub

    ''' <summary>
    ''' Chooses the value editor and the allowed operators for the chosen property. Date-like
    ''' properties, matched by display name or by a datetime type, get the date picker and no
    ''' contains operators. The existInSite property gets the text box and no contains operators.
    ''' Every other property gets the text box and loses the equality group. The text value is
    ''' cleared in the text-box cases so a stale value is not reused.
    ''' </summary>
    Private Sub PropertiesComboBox_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles PropertiesComboBox.SelectionChangeCommitted
        ScheduleRecurrenceValue()
        Dim pInfo As PropertyInfo = CType(PropertiesComboBox.SelectedItem, PropertyInfo)
        If pInfo IsNot Nothing Then
            AddPropertyButton.Enabled = True
            Dim displayName As String = pInfo.PropertyDisplayName.ToLower
            If displayName = FinalStr.ModifiedOn Or displayName = FinalStr.ModifiedOn1 Or pInfo.PropertyType.ToLower = FinalStr.datetime Then
                ValueText.Visible = False
                ValueDate.Visible = True
                FillOperators(False)
            ElseIf displayName = FinalStr.existInSite Then
                ValueDate.Visible = False
                ValueText.Visible = True
                FillOperators(False)
                ValueText.Text = ""
            Else
                ValueDate.Visible = False
                ValueText.Visible = True
                FillOperators(True, False)
                ValueText.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns a Boolean as Object. It checks that a property and an operator are chosen, then, for
    ''' properties whose type equals FinalStr.first, requires a whole-number value unless the
    ''' operator is one of the two word operators. A failed check warns, moves focus to the control
    ''' at fault and returns False. An exception is logged and also gives False.
    ''' </summary>
    Private Function ValidatePropertyCriteria()
        Dim pInfo As PropertyInfo = Nothing

        Dim result As Integer = 0
        Dim validCriteria As Boolean = False
        Try
            pInfo = CType(PropertiesComboBox.SelectedItem, PropertyInfo)
            If PropertiesComboBox.Text.Trim = String.Empty Then
                ShowValidationMessage(PropertiesComboBox, FinalStr.Addsearchrule_Properties1, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                If PropertiesComboBox.CanFocus Then
                    PropertiesComboBox.Focus()
                End If
                ScheduleRecurrenceValue()
                validCriteria = False
                Return validCriteria
            ElseIf (OperatorComboBox.Text.Trim = String.Empty) Then
                ShowValidationMessage(OperatorComboBox, FinalStr.Addsearchrule_opertor1, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                If OperatorComboBox.CanFocus Then
                    OperatorComboBox.Focus()
                End If
                ScheduleRecurrenceValue()
                validCriteria = False
                Return validCriteria
            ElseIf (pInfo IsNot Nothing AndAlso pInfo.PropertyType = FinalStr.first) Then
                If (OperatorComboBox.Text.Trim = FinalStr.wordequal) Or (OperatorComboBox.Text.Trim = FinalStr.wordbegin) Then
                    validCriteria = True
                    Return validCriteria
                ElseIf (Int32.TryParse(ValueText.Text, result) = False) Then
                    ShowValidationMessage(ValueText, FinalStr.Addsearchrule_integerText, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    If ValueText.CanFocus Then
                        ValueText.Focus()
                    End If
                    ScheduleRecurrenceValue()
                    validCriteria = False
                    Return validCriteria
                Else
                    validCriteria = True
                    Return validCriteria
                End If
            Else
                validCriteria = True
            End If
        Catch ex As Exception
            validCriteria = False
            Logging.LogManager.Instance.WriteToLog(FinalStr.RuleSource, FinalStr.ValidateCriteria, ex.Message)
        End Try
        Return validCriteria
    End Function
#Region "Old code"
    ''' <summary>
    ''' Opens the column picker with the fixed property names as default columns. On OK the property
    ''' drop-down is reloaded so that newly chosen metadata columns can be picked for rules. The
    ''' dialog is disposed on both outcomes.
    ''' </summary>
    Private Sub AddPropRuleButton_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFieldsButton.Click
        Dim frm As New ActivityReports.ColumnPickerDialog(objTaskSettings, True)


        Dim tmpList As New List(Of String)
        tmpList.Add(FinalStr.LastModifiedTime)
        tmpList.Add(FinalStr.Author)
        tmpList.Add(FinalStr.ContentType)
        tmpList.Add(FinalStr.DocumentType)
        tmpList.Add(FinalStr.FileExtension)
        tmpList.Add(FinalStr.FileName)
        tmpList.Add(FinalStr.Title)
        tmpList.Add(FinalStr.sname)
        tmpList.Add(FinalStr.FileSize)

        frm.DefaultColumns = tmpList
        Dim result As DialogResult = frm.ShowDialog

        If result = Windows.Forms.DialogResult.OK Then
            LoadProps(objTaskSettings)
        End If
        frm.Dispose()
    End Sub
#End Region
    Private Sub RemoveRuleButton_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveRuleButton.Click
        RemoveSelectedRule()
    End Sub
    ''' <summary>
    ''' Empties both the visible list and the parallel rules list together so their indexes stay
    ''' aligned, then disables the remove buttons.
    ''' </summary>
    Private Sub RemoveAllButton_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveAllButton.Click
        RulesList.Items.Clear()
        SwitchControls(False)
        rules.Clear()
    End Sub


    ''' <summary>
    ''' Save runs before Validate so the trial search form is built from the current page values.
    ''' Save runs even when validation then fails, so the task settings already hold the edited
    ''' values.
    ''' </summary>
    Private Sub SearchButton_Clicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrialSearchButton.Click
        Me.Save()
        If Me.Validate() Then
            Dim TrialSearchresultform As New SearchResultsUI.SearchResultForm(objTaskSettings)
            TrialSearchresultform.ShowDialog()
            TrialSearchresultform.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Reads the combo's text and returns the matching result type. Text that matches no case, such
    ''' as an empty combo, falls back to Crawl.
    ''' </summary>
    Private Function ResultType() As SearchResultType
        Dim selectedType As SearchResultType = SearchResultType.Crawl
        Select Case ResultTypeComboBox.Text
            Case FinalStr.strCrawl
                selectedType = SearchResultType.Crawl
            Case FinalStr.strGouped
                selectedType = SearchResultType.Grouped
            Case FinalStr.strHigh
                selectedType = SearchResultType.High
            Case FinalStr.strSponsor
                selectedType = SearchResultType.Sponsored
            Case FinalStr.strTop
                selectedType = SearchResultType.Top
            Case FinalStr.strArticle
                selectedType = SearchResultType.Article
            Case FinalStr.Strdocument
                selectedType = SearchResultType.Document
            Case FinalStr.StrFile
                selectedType = SearchResultType.File
            Case FinalStr.strExcel
                selectedType = SearchResultType.Excel
            Case FinalStr.strWord
                selectedType = SearchResultType.Word
            Case FinalStr.strPowerPoint
                selectedType = SearchResultType.PowerPoint
            Case FinalStr.strVisio
                selectedType = SearchResultType.Visio
            Case FinalStr.strOneNote
                selectedType = SearchResultType.OneNote
            Case FinalStr.StrImage
                selectedType = SearchResultType.Image
            Case FinalStr.strVideos
                selectedType = SearchResultType.Video
            Case FinalStr.StrText
                selectedType = SearchResultType.Text
            Case FinalStr.StrJson
                selectedType = SearchResultType.Json
            Case FinalStr.StrPdf
                selectedType = SearchResultType.pdf
            Case FinalStr.CSV
                selectedType = SearchResultType.Data
            Case FinalStr.XML
                selectedType = SearchResultType.xml
            Case FinalStr.StrTiff
                selectedType = SearchResultType.TIFF
            Case FinalStr.strMypage
                selectedType = SearchResultType.Mypage
        End Select
        Return selectedType
    End Function

    ''' <summary>
    ''' Any change to the four keyword boxes calls ScheduleRecurrenceValue.
    ''' </summary>
    Private Sub Combo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoneWordsTextBox.TextChanged, ExactPhraseTextBox.TextChanged, AnyKeyWordsTextBox.TextChanged, AllKeywordTextBox.TextChanged
        ScheduleRecurrenceValue()
    End Sub

    ''' <summary>
    ''' Removes the selected rule from both lists at the same index, then makes sure the new first
    ''' rule has no leading connector. Depending on which prefix the first rule starts with, a fixed
    ''' number of leading characters is cut: four from both texts for the strNot and stror prefixes,
    ''' and three or two from the display text only for the strand1 and stror1 prefixes. With no
    ''' rules left, the remove buttons are disabled. Any exception is logged.
    ''' </summary>
    Private Sub RemoveSelectedRule()

        Try
            Dim selectedItemIndex As Integer = RulesList.SelectedIndex
            If selectedItemIndex <> -1 Then
                'Remove selected items from backend collection
                rules.RemoveAt(selectedItemIndex)
                RulesList.Items.RemoveAt(selectedItemIndex)
            End If
            If RulesList.Items.Count > 0 Then
                Dim rule As RuleInfo
                Dim selectedIndex = RulesList.SelectedItem
                If selectedIndex IsNot Nothing Then
                    rules.RemoveAt(RulesList.Items(selectedIndex))
                End If

                'set second(first) rule  to first item in the list
                rule = CType(RulesList.Items(0), RuleInfo)
                If rule.InternalRule.StartsWith(FinalStr.strNot) Then
                    rule.InternalRule = rule.InternalRule.Substring(4)
                    rule.DisplayRule = rule.DisplayRule.Substring(4)
                ElseIf rule.InternalRule.StartsWith(FinalStr.stror) Then
                    rule.InternalRule = rule.InternalRule.Substring(4)
                    rule.DisplayRule = rule.DisplayRule.Substring(4)

                ElseIf rule.DisplayRule.StartsWith(FinalStr.strand1) Then
                    rule.DisplayRule = rule.DisplayRule.Substring(3)
                ElseIf rule.DisplayRule.StartsWith(FinalStr.stror1) Then
                    rule.DisplayRule = rule.DisplayRule.Substring(2)
                End If

                ' Assigning the changed rule back to the list makes it show the shortened text.
                RulesList.Items(0) = rule

                RulesList.SelectedIndex = 0
                SwitchControls(True)
            Else
                SwitchControls(False)
            End If

        Catch ex As Exception
            Logging.LogManager.Instance.WriteToLog(FinalStr.RuleSource, FinalStr.Removingruleoperatios, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables both remove buttons together. Callers pass True whenever at least one
    ''' rule exists.
    ''' </summary>
    Private Sub SwitchControls(Optional ByVal enable As Boolean = True)
        RemoveRuleButton.Enabled = enable
        RemoveAllButton.Enabled = enable
    End Sub

    ''' <summary>
    ''' On OK the page switches to the search settings returned by the dialog, and later saves write
    ''' into that object. On Cancel the current settings are kept. The dialog is disposed either
    ''' way.
    ''' </summary>
    Private Sub OptionsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OptionsButton.Click
        Dim options As New SearchTunerDialog(FinalStr.Options_D, objSearchParams)
        If options.ShowDialog = Windows.Forms.DialogResult.OK Then
            objSearchParams = options.GetSearchParams()
        End If
        options.Dispose()
    End Sub

    ''' <summary>
    ''' Adds one property rule when a property and an operator are chosen, otherwise shows a prompt
    ''' and focuses the empty control. The value comes from whichever editor is visible. The
    ''' connector word follows the AND/OR option, and the same connector, property, value and
    ''' operator go into the parallel rules list, so the two lists grow together.
    ''' </summary>
    Private Sub AddPropertyButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddPropertyButton.Click
        If PropertiesComboBox.Text.Trim = String.Empty Then
            MessageBox.Show(FinalStr.Addsearchrule_Properties, FinalStr.Information, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If PropertiesComboBox.CanFocus Then
                PropertiesComboBox.Focus()
            End If
        ElseIf (OperatorComboBox.Text.Trim = String.Empty) Then
            MessageBox.Show(FinalStr.Addsearchrule_opertor, FinalStr.Information, MessageBoxButtons.OK, MessageBoxIcon.Information)
            If OperatorComboBox.CanFocus Then
                OperatorComboBox.Focus()
            End If
        Else
            ScheduleRecurrenceValue()
            Dim criteriavalue As String
            If ValueDate.Visible Then
                criteriavalue = ValueDate.Text
            Else
                criteriavalue = ValueText.Text
            End If

            'e.g. AND : "Modified" Is equal to  "11/26/2011 12:00 AM"
            If AndFilterOption.Checked Then
                RulesList.Items.Add(CreateFilterItem(FinalStr.strand1))
                rules.Add(New PropertyCollection(FinalStr.strand1, CType(PropertiesComboBox.SelectedItem, PropertyInfo), criteriavalue, OperatorComboBox.Text))
            Else 'e.g. OR : "Modified" Is equal to  "11/26/2011 12:00 AM"
                RulesList.Items.Add(CreateFilterItem(FinalStr.stror1))
                rules.Add(New PropertyCollection(FinalStr.stror1, CType(PropertiesComboBox.SelectedItem, PropertyInfo), criteriavalue, OperatorComboBox.Text))
            End If
            SwitchControls(True)
        End If

    End Sub

    ''' <summary>
    ''' Rewrites the connector of every rule after the first to match the AND/OR option that is now
    ''' checked. Index 0 is skipped because the first rule carries no connector. A rule is only
    ''' changed when its internal text, after leading spaces, starts with either connector, compared
    ''' without regard to case. Each item is removed and re-inserted at the same index so the list
    ''' shows the new text.
    ''' </summary>
    Private Sub AndOrFilterOption_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ORFilterOption.CheckedChanged, AndFilterOption.CheckedChanged

        Dim op As String = FinalStr.strand1
        If ORFilterOption.Checked Then
            op = FinalStr.stror1
        End If

        For loopIndex As Integer = 1 To RulesList.Items.Count - 1
            Dim rule As RuleInfo = CType(RulesList.Items(loopIndex), RuleInfo)
            Dim strRuleCriteria = rule.InternalRule.TrimStart
            If strRuleCriteria.StartsWith(FinalStr.strand1, StringComparison.InvariantCultureIgnoreCase) Then
                rule.InternalRule = ReplaceLeadingWord(rule.InternalRule, FinalStr.strand1, op)
                rule.DisplayRule = ReplaceLeadingWord(rule.DisplayRule, FinalStr.strand1, op)

            ElseIf strRuleCriteria.StartsWith(FinalStr.stror1, StringComparison.InvariantCultureIgnoreCase) Then
                rule.InternalRule = ReplaceLeadingWord(rule.InternalRule, FinalStr.stror1, op)
                rule.DisplayRule = ReplaceLeadingWord(rule.DisplayRule, FinalStr.stror1, op)
            End If
            RulesList.Items.RemoveAt(loopIndex)
            RulesList.Items.Insert(loopIndex, rule)

        Next
    End Sub

    ''' <summary>
    ''' Swaps a leading word while keeping any indentation. For example, text "  AND x" with old
    ''' word "AND" and new word "OR" gives start = 7 - 5 = 2, and the result is "  " &amp; "OR"
    ''' &amp; " x" = "  OR x". If the text after the spaces does not start with oldWord, ignoring
    ''' case, the text is returned unchanged.
    ''' </summary>
    Private Shared Function ReplaceLeadingWord(ByVal text As String, ByVal oldWord As String, ByVal newWord As String) As String
        Dim start As Integer = text.Length - text.TrimStart().Length
        If text.Substring(start).StartsWith(oldWord, StringComparison.InvariantCultureIgnoreCase) Then
            Return text.Substring(0, start) & newWord & text.Substring(start + oldWord.Length)
        End If
        Return text
    End Function
    ''' <summary>
    ''' Builds the RuleInfo for the current property, operator and value. The criteria text becomes
    ''' the display rule and the internal rule is left empty. Metadata columns with an internal name
    ''' also get a SubRuleInfo carrying the raw operator, value, type and connector. If anything
    ''' throws, for example when no property is selected, the error is logged and Nothing is
    ''' returned.
    ''' </summary>
    Private Function CreateFilterItem(ByVal ConStr As String)


        Dim name As String = String.Empty
        Dim pInfo As PropertyInfo
        Dim Criteria As String = String.Empty
        Dim FilterItem As RuleInfo = Nothing
        Dim searchrule As SubRuleInfo = Nothing
        Dim criteria1 As String

        Try
            ' The connector is used only when rules already exist, so the first rule in the list
            ' starts without AND/OR.
            ConStr = CType(IIf((RulesList.Items.Count > 0), ConStr, String.Empty), String)
            pInfo = CType(PropertiesComboBox.SelectedItem, PropertyInfo)
            If ValueText.Visible Then
                criteria1 = ValueText.Text
            Else
                criteria1 = ValueDate.Text
            End If
            If pInfo.PropertyFrom = PropertyComeFrom.MetadataColumn Then
                searchrule = Nothing
                If Not String.IsNullOrEmpty(pInfo.PropertyInternalName) Then
                    searchrule = New SubRuleInfo(pInfo.PropertyDisplayName, pInfo.PropertyInternalName, OperatorComboBox.Text, criteria1, pInfo.PropertyType, ConStr)
                End If
            End If
            'condition if operator isequal to
            If OperatorComboBox.Text = FinalStr.wordequal1 Then
                ' Equality, the two contains operators, integer-typed properties, Visibleinboth
                ' properties and all others each pick a criteria format. Only the Visibleinboth
                ' case inserts the raw value. Every other case passes the value through
                ' ValueFormatter.FormatValue first.
                Criteria = ConStr & FinalStr.CriteriaPrefix & pInfo.ToString() & FinalStr.CriteriaSeparator & OperatorComboBox.Text & FinalStr.CriteriaSeparator1 & Formatting.ValueFormatter.FormatValue(criteria1)
            ElseIf OperatorComboBox.Text = FinalStr.notcontain Then
                'condition if operator is does not contain
                Criteria = String.Format(FinalStr.ContainsCriteria, ConStr, pInfo.ToString(), OperatorComboBox.Text, Formatting.ValueFormatter.FormatValue(criteria1))
            ElseIf OperatorComboBox.Text = FinalStr.contain Then
                'condition if operator is contains
                Criteria = String.Format(FinalStr.ContainsCriteria, ConStr, pInfo.ToString(), OperatorComboBox.Text, Formatting.ValueFormatter.FormatValue(criteria1))
            ElseIf pInfo.PropertyType = FinalStr.first Then
                Criteria = String.Format(FinalStr.CriteriaFormat, ConStr, pInfo.ToString(), OperatorComboBox.Text, Formatting.ValueFormatter.FormatValue(criteria1))
            ElseIf pInfo.PropertyType = FinalStr.Visibleinboth Then
                Criteria = String.Format(FinalStr.Criteria1, ConStr, pInfo.ToString(), OperatorComboBox.Text, criteria1)
            Else
                Criteria = String.Format(FinalStr.CriteriaFormat, ConStr, pInfo.ToString(), OperatorComboBox.Text, Formatting.ValueFormatter.FormatValue(criteria1))
            End If

            FilterItem = New RuleInfo(Criteria, name)
            FilterItem.SubRule = searchrule
            SwitchControls(True)

        Catch ex As Exception
            Logging.LogManager.Instance.WriteToLog(FinalStr.Rule, FinalStr.CreateRuleItem, ex.Message)

        End Try

        Return FilterItem
    End Function
#End Region

End Class
End Namespace
