' Edits the search settings held in a TaskSettings object and turns them into a search query
' string. Saved keywords, scope, result type, AND/OR choice and rules are loaded into the
' controls. The user then adds rule items built from a property, an operator and a value, each
' prefixed with an AND or OR connector. On OK, worker_Complete creates a WithEvents
' ProcessStatusUpdater, and its StatusChanged handler runs CreateQueryString. That writes the
' screen back into the settings, loads server collections and assembles the clauses. ScopeCheck
' and GetRuleSettingsValue report problems through the shared mErrorMessage field, which
' OkButton_Click checks before closing the dialog.
Imports System.Text

Imports Pelvera.SPListX.Exporting.Model
Imports SearchRuleSettings = Pelvera.SharePoint.Remoting.UI.SearchRules
Imports ExportRules = Pelvera.SharePoint.Remoting.UI.Rules
Imports MetadataSubRules = Pelvera.SharePoint.Remoting.UI.SubRules

Namespace SearchRuleEditor
Partial Public Class SearchRuleForm

    ''' <summary>
    ''' Settings passed to the constructor; the column picker, search options form and
    ''' RefreshFilterforScreen all work on this same object.
    ''' </summary>
    Private mSearchToolSettings As TaskSettings
    ''' <summary>
    ''' Holds what SearchToolSettings.SearchRuleSettings returned at construction. Rules and keyword
    ''' fields are read and written through this field, while result type and AndFilter are written
    ''' through mSearchToolSettings.SearchRuleSettings.
    ''' </summary>
    Private mFilterInfo As SearchRuleSettings

    ''' <summary>
    ''' Backing field for the query property; it receives mSearchQuery only when OK finishes with no
    ''' error message.
    ''' </summary>
    Private mQueryString As String
    Private mResultType As Pelvera.SharePoint.Remoting.Search.SearchResultType
    ''' <summary>
    ''' Output of the most recent CreateQueryString call, made from the status handler during OK.
    ''' </summary>
    Private mSearchQuery As String
    ''' <summary>
    ''' Cleared at the start of each OK click and set by ScopeCheck or GetRuleSettingsValue; any
    ''' non-empty value keeps the dialog open and is shown to the user.
    ''' </summary>
    Private mErrorMessage As String = String.Empty
    ''' <summary>
    ''' Site name as listed by the server, stored by ScopeCheck on a match and inserted into the
    ''' scope clause instead of the typed text.
    ''' </summary>
    Private mScopeTextPath As String


#Region " Class & region "

    ''' <summary>
    ''' InitializeComponent must run first so the controls exist. Both settings fields and the
    ''' search context are assigned before InitializeControls, because it reads mSearchToolSettings
    ''' and PopulateRuleListBox reads mFilterInfo.
    ''' </summary>
    Public Sub New(ByVal SearchToolSettings As TaskSettings, ByVal searchContext As ISearchContext)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.mSearchToolSettings = SearchToolSettings
        mFilterInfo = SearchToolSettings.SearchRuleSettings

        ' Kept for LoadCollection, which asks it for the metadata web services when the query is
        ' built.
        mSearchContext = searchContext

        InitializeControls()

    End Sub

    ''' <summary>
    ''' Fills the property and operator lists and the saved rules, then copies saved text values
    ''' into the boxes. Empty or null saved values leave the text boxes as the designer set them. An
    ''' exception at any step is logged and the remaining steps are skipped.
    ''' </summary>
    Private Sub InitializeControls()

        PopulatePropertiesComboBox(mSearchToolSettings)
        ' Starts with the full eight-operator list; a property selection later narrows it.
        PrepareLogicalCombobox(True, True)
        ' Rules are loaded before the radio buttons are set, so the CheckedChanged handler, if it
        ' fires below, works over these loaded rules.
        PopulateRuleListBox(mSearchToolSettings)

        Try
            If Not String.IsNullOrEmpty(mSearchToolSettings.SearchRuleSettings.AllKeywords) Then
                AllKeywordTextBox.Text = mSearchToolSettings.SearchRuleSettings.AllKeywords
            End If
            If Not String.IsNullOrEmpty(mSearchToolSettings.SearchRuleSettings.AnyKeyword) Then
                AnyKeywordsTextBox.Text = mSearchToolSettings.SearchRuleSettings.AnyKeyword
            End If
            If Not String.IsNullOrEmpty(mSearchToolSettings.SearchRuleSettings.ExactPhrase) Then
                ExactPhraseTextBox.Text = mSearchToolSettings.SearchRuleSettings.ExactPhrase
            End If
            If Not String.IsNullOrEmpty(mSearchToolSettings.SearchRuleSettings.NoneOfTheseWords) Then
                NoneWordsTextBox.Text = mSearchToolSettings.SearchRuleSettings.NoneOfTheseWords
            End If
            If Not String.IsNullOrEmpty(mSearchToolSettings.SearchRuleSettings.scope) Then
                ScopeTextBox.Text = mSearchToolSettings.SearchRuleSettings.scope
            End If

            ' Setting Result type
            SetResultType(mSearchToolSettings.SearchRuleSettings)
            ' Stays disabled until a property is picked in PropertiesComboBox, which enables it in
            ' the SelectionChangeCommitted handler.
            AddPropertyButton.Enabled = False
            ' Setting one radio button and its opposite keeps exactly one of them checked; a
            ' change in Checked raises ANDOREnabled_CheckedChanged.
            AndFilterOption.Checked = mSearchToolSettings.SearchRuleSettings.AndFilter
            ORFilterOption.Checked = Not mSearchToolSettings.SearchRuleSettings.AndFilter
        Catch ex As Exception
            Logging.LogProvider.GetInstance().WriteToLog("AdvancedFilterForm", "InitializeControls", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Setting Result type of search tuner
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetResultType(ByVal SearchRuleSettings As SearchRuleSettings)
        ' Maps the stored enum value to the display text of ResultTypeComboBox. It is the inverse
        ' of GetResultType, so each text here must match a case there exactly; for example,
        ' Document maps to "File Type" and Web to "Site Collection". With no Case Else, a value
        ' not listed leaves the current selection as it is.
        Select Case SearchRuleSettings.SearchResultsType
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.File
                ResultTypeComboBox.SelectedItem = "File"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Document
                ResultTypeComboBox.SelectedItem = "File Type"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Solution
                ResultTypeComboBox.SelectedItem = "Catalog Solution"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Web
                ResultTypeComboBox.SelectedItem = "Site Collection"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.DocumentCenter
                ResultTypeComboBox.SelectedItem = "Document Center"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Package
                ResultTypeComboBox.SelectedItem = "Catalog Package"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Assembly
                ResultTypeComboBox.SelectedItem = "Catalog Assembly"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.PersonalSite
                ResultTypeComboBox.SelectedItem = "Personal Site"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.ListItem
                ResultTypeComboBox.SelectedItem = "List Item"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Generic
                ResultTypeComboBox.SelectedItem = "Catalog Generic"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.PageLayout
                ResultTypeComboBox.SelectedItem = "Catalog Page Layout"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.SearchSite
                ResultTypeComboBox.SelectedItem = "Search Site"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.SiteDefinition
                ResultTypeComboBox.SelectedItem = "Catalog Site Definition"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.CatalogProduct
                ResultTypeComboBox.SelectedItem = "Catalog Product"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Resource
                ResultTypeComboBox.SelectedItem = "Catalog Resource"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.List
                ResultTypeComboBox.SelectedItem = "List"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.All
                ResultTypeComboBox.SelectedItem = "All Site Content"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.WorkspaceTemplate
                ResultTypeComboBox.SelectedItem = "Workspace Template"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.LinkResult
                ResultTypeComboBox.SelectedItem = "Issue Item"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.PeopleResult
                ResultTypeComboBox.SelectedItem = "User Profile or My Site"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.UserProfile
                ResultTypeComboBox.SelectedItem = "User Profile"
            Case Pelvera.SharePoint.Remoting.Search.SearchResultType.Folder
                ResultTypeComboBox.SelectedItem = "Folder"
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the property list from scratch: ten built-in fields first, then every user-defined
    ''' metadata property with a non-empty DisplayName. Any selection held before is lost because
    ''' Items is cleared. An exception is logged, and the list keeps whatever was added before the
    ''' failure.
    ''' </summary>
    Private Sub PopulatePropertiesComboBox(ByVal searchToolSettings As TaskSettings)

        Try
            PropertiesComboBox.Items.Clear()

            ' For built-in fields the same constant serves as both MapTitle and internal name. The
            ' third argument is the field type that later picks the operator list, validation and
            ' clause format.
            PropertiesComboBox.Items.Add(New PropertyItem(SPBuiltInFields.ContentType, SPBuiltInFields.ContentType, SPBuiltInFields.Choice, PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyItem(SPBuiltInFields.Created, SPBuiltInFields.Created, SPBuiltInFields.DateTime, PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyItem(SPBuiltInFields.Modified, SPBuiltInFields.Modified, SPBuiltInFields.DateTime, PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyItem(SPBuiltInFields.InternalName, SPBuiltInFields.InternalName, SPBuiltInFields.Choice, PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyItem(SPBuiltInFields.Title, SPBuiltInFields.Title, SPBuiltInFields.Choice, PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyItem(SPBuiltInFields.Path, SPBuiltInFields.Path, SPBuiltInFields.Choice, PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyItem(SPBuiltInFields.Author, SPBuiltInFields.Author, SPBuiltInFields.Choice, PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyItem(SPBuiltInFields.ModifiedBy, SPBuiltInFields.ModifiedBy, SPBuiltInFields.Choice, PropertyComeFrom.SharePointSystemFields))
            ' ItemType is the only built-in Number field, so ValidateFieldsProperty requires an
            ' integer value for it unless the operator is BeginsWith or EndsWith.
            PropertiesComboBox.Items.Add(New PropertyItem(SPBuiltInFields.ItemType, SPBuiltInFields.ItemType, SPBuiltInFields.Number, PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyItem(SPBuiltInFields.FileExtension, SPBuiltInFields.FileExtension, SPBuiltInFields.Choice, PropertyComeFrom.SharePointSystemFields))

            ' User-defined fields use DisplayName as both title and internal name and keep their
            ' own FieldType. They are tagged UserDefinedFields, which is what makes
            ' CreateQueryInfo attach a SubRule.
            For Each _Metadata As MetadataPropertyCollection In searchToolSettings.MetadataPropertyCollection
                If Not String.IsNullOrEmpty(_Metadata.DisplayName) Then
                    PropertiesComboBox.Items.Add(New PropertyItem(_Metadata.DisplayName, _Metadata.DisplayName, _Metadata.FieldType, PropertyComeFrom.UserDefinedFields))
                End If
            Next
        Catch ex As Exception
            Logging.LogProvider.GetInstance().WriteToLog("AdvancedFilterForm", "Panel2_Paint-PropertiesCombobox", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the list box from mFilterInfo.SearchRules rather than from the parameter. Each
    ''' stored rule becomes a RuleItem, and its SubRules, when present, is copied into a SubRule in
    ''' the same field order that RefreshFilterforScreen writes back. That round trip keeps the
    ''' metadata that GetRuleSettingsValue validates.
    ''' </summary>
    Private Sub PopulateRuleListBox(ByVal SearchToolSettings As TaskSettings)

        Dim RuleCount As Integer = 0

        RulesList.Items.Clear()
        ' Right after Clear the count is zero, so the remove buttons start disabled and stay that
        ' way when no rules are stored; each added rule enables them.
        If RulesList.Items.Count = 0 Then
            EnabledButtonwhileItemAddedInRuleListBox(False)
        End If
        Dim _RuleItem As RuleItem

        For Each SearchRule As ExportRules In mFilterInfo.SearchRules
            _RuleItem = New RuleItem(SearchRule.DisplayRule, SearchRule.InternalRule)
            If SearchRule.SubRules IsNot Nothing Then
                _RuleItem.SubRule = New SubRule(SearchRule.SubRules.DisplayName, SearchRule.SubRules.InternalName, SearchRule.SubRules.Operator, SearchRule.SubRules.Value, SearchRule.SubRules.Type, SearchRule.SubRules.Relation)
            End If
            RulesList.Items.Add(_RuleItem)
            RuleCount += 1
            EnabledButtonwhileItemAddedInRuleListBox(True)
        Next

    End Sub

    ''' <summary>
    ''' Builds the operator list in a fixed order. HasStartWith adds Is, IsNot, BeginsWith and
    ''' EndsWith; EqualTo and NotEqualTo are always added; HasContains adds Contains and
    ''' DoesNotContain. For example, (False, True) gives six items without the contains pair, and
    ''' (True, False) gives four: EqualTo, NotEqualTo, Contains and DoesNotContain.
    ''' </summary>
    Private Sub PrepareLogicalCombobox(Optional ByVal HasContains As Boolean = True, Optional ByVal HasStartWith As Boolean = True)
        OperatorComboBox.Items.Clear()

        If HasStartWith Then

            OperatorComboBox.Items.Add(My.Resources.DropdownIs)
            OperatorComboBox.Items.Add(My.Resources.DropdownIsNot)
            OperatorComboBox.Items.Add(My.Resources.DropdownBeginsWith)
            OperatorComboBox.Items.Add(My.Resources.DropdownEndsWith)

        End If

        OperatorComboBox.Items.Add(My.Resources.DropdownEqualTo)
        OperatorComboBox.Items.Add(My.Resources.DropdownNotEqualTo)

        If HasContains Then
            OperatorComboBox.Items.Add(My.Resources.DropdownContains)
            OperatorComboBox.Items.Add(My.Resources.DropdownDoesNotContain)
        End If
    End Sub

#End Region

#Region " Add Field Button "

    ''' <summary>
    ''' Clicking on Search tuner button will open search tuner form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SearchTunerButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SearchTunerButton.Click
        ' Opens the options dialog on the same settings object; its dialog result is not checked.
        Dim SearchTunerForm As New ActivityExport.SearchOptionsForm(mSearchToolSettings)
        SearchTunerForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Property combobox selectionchangecommited event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnFields_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles PropertiesComboBox.SelectionChangeCommitted
        ' Every item added to the list is a PropertyItem, so the cast holds. The branches choose
        ' the value control and operators. Created, Modified or any DateTime field shows the date
        ' picker without contains operators. ItemType shows a cleared text box without contains
        ' operators. Every other field, including user-defined Number fields, shows a cleared text
        ' box without the Is/BeginsWith group.
        Dim CurrentPropInfo As PropertyItem = PropertiesComboBox.SelectedItem
        If CurrentPropInfo IsNot Nothing Then
            AddPropertyButton.Enabled = True
            Dim propertyName As String = CurrentPropInfo.MapTitle.ToLower
            If propertyName = SPBuiltInFields.Created.ToLower Or propertyName = SPBuiltInFields.Modified.ToLower Or CurrentPropInfo.FieldType = SPBuiltInFields.DateTime Then
                ValueText.Visible = False
                ValueDate.Visible = True
                PrepareLogicalCombobox(False, True)
            ElseIf propertyName = SPBuiltInFields.ItemType.ToLower Then
                ValueDate.Visible = False
                ValueText.Visible = True
                PrepareLogicalCombobox(False, True)
                ValueText.Text = ""
            Else
                ValueDate.Visible = False
                ValueText.Visible = True
                PrepareLogicalCombobox(True, False)
                ValueText.Text = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns False and focuses the offending control when the property or operator text is blank.
    ''' For Number fields, BeginsWith and EndsWith pass without a value check; any other operator
    ''' needs a value that Integer.TryParse accepts, so "12" passes while "12.5", "" and "abc" fail.
    ''' Non-number fields pass once both selections exist. Any exception is logged and yields False.
    ''' </summary>
    Private Function ValidateFieldsProperty()

        Dim CurrentPropInfo As PropertyItem = Nothing
        Dim IntValue As Integer = 0
        Dim isValid As Boolean = False

        Try
            CurrentPropInfo = PropertiesComboBox.SelectedItem
            ' Tests the combo box text, not SelectedItem, so the later type check is guarded
            ' against CurrentPropInfo being Nothing.
            If PropertiesComboBox.Text.Trim() = String.Empty Then
                MessageBox.Show(My.Resources.errNoPropertySelected, "Search Tuner", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If PropertiesComboBox.CanFocus Then PropertiesComboBox.Focus()
                isValid = False
                Return isValid
            End If
            If OperatorComboBox.Text.Trim() = String.Empty Then
                MessageBox.Show(My.Resources.errNoLogicSelected, "Search Tuner", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If OperatorComboBox.CanFocus Then OperatorComboBox.Focus()
                isValid = False
                Return isValid
            End If

            If Not CurrentPropInfo Is Nothing AndAlso CurrentPropInfo.FieldType = SPBuiltInFields.Number Then

                ' These two operators return True before parsing, so a non-integer value is
                ' accepted for them.
                If OperatorComboBox.Text.Trim() = My.Resources.DropdownBeginsWith Or OperatorComboBox.Text.Trim() = My.Resources.DropdownEndsWith Then
                    isValid = True
                    Return isValid
                End If

                If Not Integer.TryParse(ValueText.Text, IntValue) Then
                    MessageBox.Show(My.Resources.errMustBeINT, My.Resources.msgNameRequired, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    If ValueText.CanFocus Then ValueText.Focus()
                    isValid = False
                    Return isValid
                End If

                isValid = True
                Return isValid
            End If
            isValid = True

        Catch ex As Exception
            isValid = False
            Logging.LogProvider.GetInstance().WriteToLog(My.Resources.msgValidateFieldProperty, My.Resources.msgErrValidateFieldProperty, ex.Message)
        End Try
        Return isValid
    End Function

    ''' <summary>
    ''' Clicking on '...' button will open the column selection form
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AddFieldsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddFieldsButton.Click
        ' Lets the user choose more metadata columns on the shared settings; on OK the property
        ' list is rebuilt so new user-defined fields appear.
        Dim ColumnSelectionForm As New ActivityReports.ColumnPickerDialog(mSearchToolSettings, True)
        If ColumnSelectionForm.ShowDialog() = DialogResult.OK Then
            PopulatePropertiesComboBox(mSearchToolSettings)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Builds one RuleItem from the selected property, operator and value and appends it to the
    ''' list. ClauseText is the text the user sees and ClauseName the internal query text, and both
    ''' start with the connector. The operator is tested first (Equal, Contains, DoesNotContain),
    ''' then the field type (Number, DateTime), and the rest fall to a generic format. On any
    ''' exception the failure is logged and no rule is added.
    ''' </summary>
    Private Sub CreateQueryInfo(ByVal SubQuery As String)
        Dim ClauseText As String
        Dim ClauseName As String = Nothing
        Dim InternalName As String

        Dim currItem As RuleItem = Nothing
        Dim subRuleItem As SubRule = Nothing

        Try
            ' The first rule in the list carries no connector. With an empty list the prefix
            ' becomes ""; with one or more rules it is the clauseAND or clauseOR text passed in by
            ' btnAdd_Click.
            SubQuery = IIf(RulesList.Items.Count > 0, SubQuery, "")

            Dim CurrentPropInfo As PropertyItem = PropertiesComboBox.SelectedItem
            Dim value As String

            ' Reads whichever value control the property selection made visible; the date picker's
            ' text is parsed later with Convert.ToDateTime.
            If Me.ValueText.Visible Then value = Me.ValueText.Text Else value = Me.ValueDate.Text

            ' Only user-defined fields with an internal name get a SubRule, which stores the
            ' operator, value, type and connector. GetRuleSettingsValue later checks its
            ' DisplayName and Type against the server metadata list.
            If CurrentPropInfo.PropertyComeFrom = PropertyComeFrom.UserDefinedFields Then
                subRuleItem = Nothing
                If Not String.IsNullOrEmpty(CurrentPropInfo.InterMetadataPropertyName) Then
                    subRuleItem = New SubRule(CurrentPropInfo.MapTitle, CurrentPropInfo.InterMetadataPropertyName, OperatorComboBox.Text, value, CurrentPropInfo.FieldType, SubQuery)
                End If
            End If

            ' The internal clause wraps the value in asterisks before formatting, while the
            ' display text uses the bare value. For example, "report" becomes "*report*"
            ' internally and stays "report" on screen.
            If OperatorComboBox.Text = My.Resources.DropdownEqual Then

                ClauseName = SubQuery & " " & CurrentPropInfo.MapTitle & My.Resources.clauseEqualto & StringHelpers.TextFormatter.CreateSearchQueryEQUALCondition("*" & value & "*")
                ClauseText = SubQuery & My.Resources.clauseDislay & CurrentPropInfo.ToString & My.Resources.clauseSeparator & OperatorComboBox.Text & " " & StringHelpers.TextFormatter.CreateSearchQueryEQUALCondition(value)
            ElseIf OperatorComboBox.Text = My.Resources.DropdownContains Then
                ' Contains and DoesNotContain build identical strings from the same two formats,
                ' differing only in the operator text shown. The internal value gets a trailing
                ' asterisk, so "rep" becomes "rep*".
                ClauseName = String.Format(My.Resources.clauseInternalAND, SubQuery, CurrentPropInfo.InterMetadataPropertyName, StringHelpers.TextFormatter.CreateSearchQueryContainCondition(value & "*"))
                ClauseText = String.Format(My.Resources.clauseClauseNameDisplayRule, SubQuery, CurrentPropInfo.ToString, OperatorComboBox.Text, StringHelpers.TextFormatter.CreateSearchQueryEQUALCondition(value))
            ElseIf OperatorComboBox.Text = My.Resources.DropdownDoesNotContain Then
                ClauseName = String.Format(My.Resources.clauseInternalAND, SubQuery, CurrentPropInfo.InterMetadataPropertyName, StringHelpers.TextFormatter.CreateSearchQueryContainCondition(value & "*"))
                ClauseText = String.Format(My.Resources.clauseClauseNameDisplayRule, SubQuery, CurrentPropInfo.ToString, OperatorComboBox.Text, StringHelpers.TextFormatter.CreateSearchQueryEQUALCondition(value))
            ElseIf CurrentPropInfo.FieldType = SPBuiltInFields.Number Then
                If OperatorComboBox.Text = My.Resources.DropdownIs Then
                    ClauseName = String.Format(My.Resources.clauseNumber, SubQuery, CurrentPropInfo.InterMetadataPropertyName, value)
                ElseIf OperatorComboBox.Text = My.Resources.DropdownBeginsWith Then
                    ClauseName = String.Format(My.Resources.clauseNumberIsNot, SubQuery, CurrentPropInfo.InterMetadataPropertyName, value)
                Else
                    ClauseName = String.Format(My.Resources.clauseNumberDefault, SubQuery, CurrentPropInfo.InterMetadataPropertyName, OperatorComboBox.Text, value)
                End If
                ClauseText = String.Format(My.Resources.clauseClauseNameDisplayRule, SubQuery, CurrentPropInfo.ToString, OperatorComboBox.Text, StringHelpers.TextFormatter.CreateSearchQueryEQUALCondition(value))
            ElseIf CurrentPropInfo.FieldType = SPBuiltInFields.DateTime Then

                ' The display text shows the date exactly as the picker gave it; the internal
                ' clause uses the reformatted date below.
                ClauseText = String.Format(My.Resources.clauseClauseNameDisplayRule, SubQuery, CurrentPropInfo.ToString, OperatorComboBox.Text, value)
                InternalName = String.Empty
                ' Parsing follows the current culture; text it cannot parse throws, and the catch
                ' logs the failure so no rule is added.
                Dim date1 As DateTime = Convert.ToDateTime(value)
                Dim tempDate As Object = String.Format(date1.ToString(My.Resources.dateformat))
                ' Each listed operator selects one resource format taking the internal property
                ' name and the formatted date. Operators not listed leave InternalName empty, so
                ' ClauseName remains Nothing for the new item.
                Select Case OperatorComboBox.Text
                    Case My.Resources.DropdownEqualTo
                        InternalName = String.Format(My.Resources.dropdownequal, CurrentPropInfo.InterMetadataPropertyName, tempDate)
                    Case My.Resources.DropdownBeginsWith
                        InternalName = String.Format(My.Resources.dropdownlessthan, CurrentPropInfo.InterMetadataPropertyName, tempDate)
                    Case My.Resources.DropdownEndsWith
                        InternalName = String.Format(My.Resources.dropdownnotequal, CurrentPropInfo.InterMetadataPropertyName, tempDate)
                    Case My.Resources.DropdownIsNot
                        InternalName = String.Format(My.Resources.dropdowngreaterthan, CurrentPropInfo.InterMetadataPropertyName, tempDate)
                    Case My.Resources.DropdownIs
                        InternalName = String.Format(My.Resources.dropdowngreaterequal, CurrentPropInfo.InterMetadataPropertyName, tempDate)
                    Case My.Resources.DropdownNotEqualTo
                        InternalName = String.Format(My.Resources.dropdownnullvalue, CurrentPropInfo.InterMetadataPropertyName, tempDate)
                End Select
                If InternalName <> String.Empty Then
                    ClauseName = SubQuery & " " & InternalName
                End If
            Else
                ' Text and choice fields with EqualTo, NotEqualTo, Is, IsNot, BeginsWith or
                ' EndsWith use the generic format, with the operator text and an EQUAL-formatted
                ' value.
                ClauseText = String.Format(My.Resources.clauseClauseNameDisplayRule, SubQuery, CurrentPropInfo.ToString, OperatorComboBox.Text, StringHelpers.TextFormatter.CreateSearchQueryEQUALCondition(value))

                ClauseName = String.Format(My.Resources.clauseNumberDefault, SubQuery, CurrentPropInfo.InterMetadataPropertyName, OperatorComboBox.Text, StringHelpers.TextFormatter.CreateSearchQueryEQUALCondition(value))
            End If

            ' SubRule is assigned after construction and is Nothing for built-in fields.
            currItem = New RuleItem(ClauseText, ClauseName)
            currItem.SubRule = subRuleItem


            ' The item goes to the end of the list; its ToString returns DisplayRule, which is
            ' what the list shows.
            RulesList.Items.Add(currItem)
            EnabledButtonwhileItemAddedInRuleListBox(True)

        Catch ex As Exception
            Logging.LogProvider.GetInstance().WriteToLog("AdvancedFilterForm", My.Resources.msgErrCreateQueryInfo, ex.Message)
        End Try

    End Sub

#Region " Remove Button "

    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        RemoveRuleList()
    End Sub


    ''' <summary>
    ''' Only the list box is cleared; the stored rules in mFilterInfo are replaced from the list
    ''' when OK runs RefreshFilterforScreen.
    ''' </summary>
    Private Sub btntRemoveAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveAllButton.Click
        RulesList.Items.Clear()
        EnabledButtonwhileItemAddedInRuleListBox(False)

    End Sub

    'Gets the resulttype
    Private Function GetResultType() As Pelvera.SharePoint.Remoting.Search.SearchResultType

        ' Document is the result when the combo text matches no case, for example when it is
        ' empty. Each text must equal the one SetResultType selects for the same value.
        Dim tempResultType As Pelvera.SharePoint.Remoting.Search.SearchResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Document
        Select Case ResultTypeComboBox.Text
            Case "File Type" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Document
            Case "File" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.File
            Case "Folder" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Folder
            Case "List Item" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.ListItem
            Case "List" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.List
            Case "Site Collection" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Web
            Case "Personal Site" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.PersonalSite
            Case "Search Site" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.SearchSite
            Case "Catalog Product" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.CatalogProduct
            Case "Catalog Solution" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Solution
            Case "Catalog Package" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Package
            Case "Catalog Assembly" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Assembly
            Case "Catalog Resource" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Resource
            Case "Catalog Generic" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.Generic
            Case "Catalog Page Layout" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.PageLayout
            Case "Catalog Site Definition" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.SiteDefinition
            Case "Document Center" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.DocumentCenter
            Case "Workspace Template" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.WorkspaceTemplate
            Case "User Profile" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.UserProfile
            Case "User Profile or My Site" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.PeopleResult
            Case "All Site Content" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.All
            Case "Issue Item" : tempResultType = Pelvera.SharePoint.Remoting.Search.SearchResultType.LinkResult
        End Select

        Return tempResultType

    End Function

    ''' <summary>
    ''' Removing item from rule list
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RemoveRuleList()
        ' Removes the selected rule; with no selection nothing is removed, but the first rule is
        ' still normalised. Whatever rule is now first must not start with a connector, so a
        ' leading clauseAND or clauseOR is cut off both rule strings. The cut is four characters,
        ' which assumes the connector fills the first four characters of each string.
        Try
            Dim SelectedIndex As Integer = RulesList.SelectedIndex
            If SelectedIndex <> -1 Then
                RulesList.Items.RemoveAt(SelectedIndex)
            End If
            If RulesList.Items.Count > 0 Then
                Dim currItem As RuleItem = CType(RulesList.Items(0), RuleItem)
                If currItem.InternalRule.StartsWith(My.Resources.clauseAND) Then
                    currItem.InternalRule = currItem.InternalRule.Substring(4)
                    currItem.DisplayRule = currItem.DisplayRule.Substring(4)
                ElseIf currItem.InternalRule.StartsWith(My.Resources.clauseOR) Then
                    currItem.InternalRule = currItem.InternalRule.Substring(4)
                    currItem.DisplayRule = currItem.DisplayRule.Substring(4)
                End If
                ' Writing the item back into its slot makes the list redraw the shortened
                ' DisplayRule.
                RulesList.Items(0) = currItem
                ' Selecting the first rule gives the next Remove click a target.
                RulesList.SelectedIndex = 0
                EnabledButtonwhileItemAddedInRuleListBox(True)
            Else
                EnabledButtonwhileItemAddedInRuleListBox(False)
            End If
        Catch ex As Exception
            Logging.LogProvider.GetInstance().WriteToLog(My.Resources.msgValidateFieldProperty, My.Resources.msgErrRemoveRule, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Remove all and remove button should be disabled if there is no any items in Rule list box
    ''' </summary>
    ''' <param name="blnAvailable"></param>
    ''' <remarks></remarks>
    Private Sub EnabledButtonwhileItemAddedInRuleListBox(Optional ByVal blnAvailable As Boolean = True)
        ' Both remove buttons follow the same flag; callers pass True whenever the list has at
        ' least one item.
        RemoveButton.Enabled = blnAvailable
        RemoveAllButton.Enabled = blnAvailable
    End Sub

#End Region

    ''' <summary>
    ''' Validation must pass first; the checked radio button decides which connector prefixes the
    ''' new rule.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddPropertyButton.Click
        If ValidateFieldsProperty() Then
            If AndFilterOption.Checked = True Then
                CreateQueryInfo(My.Resources.clauseAND)
            Else
                CreateQueryInfo(My.Resources.clauseOR)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Apply the filter with and/or option
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ANDOREnabled_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AndFilterOption.CheckedChanged, ORFilterOption.CheckedChanged
        ' Handles both radio buttons, so one toggle can run it twice; the connector always comes
        ' from ORFilterOption, so each run gives the same result. The loop starts at index 1
        ' because the first rule carries no connector. String.Replace swaps every occurrence of
        ' the old connector text in both rule strings, the leading one included.
        Dim tmpANDOR As String = My.Resources.clauseAND
        If ORFilterOption.Checked = True Then tmpANDOR = My.Resources.clauseOR

        Dim i As Integer = 1
        Dim currItem As RuleItem
        For i = 1 To RulesList.Items.Count - 1
            currItem = CType(RulesList.Items(i), RuleItem)
            Dim txt As String = currItem.InternalRule.TrimStart()

            If (txt.StartsWith(My.Resources.clauseAND, StringComparison.InvariantCultureIgnoreCase)) Then
                currItem.InternalRule = currItem.InternalRule.Replace(My.Resources.clauseAND, tmpANDOR)
                currItem.DisplayRule = currItem.DisplayRule.Replace(My.Resources.clauseAND, tmpANDOR)
            ElseIf (txt.StartsWith(My.Resources.clauseOR, StringComparison.InvariantCultureIgnoreCase)) Then
                currItem.InternalRule = currItem.InternalRule.Replace(My.Resources.clauseOR, tmpANDOR)
                currItem.DisplayRule = currItem.DisplayRule.Replace(My.Resources.clauseOR, tmpANDOR)
            End If

            ' Removing and reinserting at the same index makes the list show the new text and
            ' keeps i pointing at the next item.
            RulesList.Items.RemoveAt(i)
            RulesList.Items.Insert(i, currItem)

        Next

    End Sub


#Region "Create Query String"

    ''' <summary>
    ''' Declared WithEvents so that assigning an instance wires up StatusChanged, and setting it to
    ''' Nothing unwires it.
    ''' </summary>
    Private WithEvents mProcessStatusUpdater As ProcessStatusUpdater

    ''' <summary>
    ''' Only a message equal to the processing resource logs a status and rebuilds the query into
    ''' mSearchQuery; other messages just reach HandleLogout.
    ''' </summary>
    Private Sub processStatusUpdater_StatusChanged(ByVal sender As Object, ByVal e As ProcessStatusArgs) Handles mProcessStatusUpdater.StatusChanged
        mProcessStatusUpdater.HandleLogout(True)
        Dim msg As String = e.Message
        If msg = My.Resources.processing Then
            mProcessStatusUpdater.LogStatus(My.Resources.lableCreateQueryString, 0)
            mSearchQuery = CreateQueryString(mFilterInfo)
        End If
    End Sub

    ''' <summary>
    ''' Creates a fresh updater, repaints the form, and hands it the form, message and node; the
    ''' field is released afterwards. OK passes Nothing for the node and the processing message,
    ''' which is what the StatusChanged handler reacts to.
    ''' </summary>
    Private Sub worker_Complete(ByVal node As TreeNode, ByVal data As String)
        mProcessStatusUpdater = New ProcessStatusUpdater(False)
        Me.Refresh()
        mProcessStatusUpdater.UpdateLog(Me, data, node)
        mProcessStatusUpdater = Nothing
    End Sub

    ''' <summary>
    ''' Read by the caller after the dialog returns OK; only a successful OK sets it.
    ''' </summary>
    Public Property query() As String
        Get
            Return mQueryString
        End Get
        Set(ByVal value As String)
            mQueryString = value
        End Set
    End Property

    ''' <summary>
    ''' The error message is cleared before the run so that only problems found by this run count.
    ''' DialogResult OK closes the modal form; None keeps it open after the error box, so the user
    ''' can correct the scope or rules.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        mErrorMessage = String.Empty

        Dim status As String = My.Resources.processing
        worker_Complete(Nothing, status)

        If String.IsNullOrEmpty(mErrorMessage) Then
            mQueryString = mSearchQuery
            Me.DialogResult = DialogResult.OK
        Else
            MessageBox.Show(mErrorMessage, "Search Tuner", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.DialogResult = DialogResult.None
        End If
    End Sub

    ''' <summary>
    ''' Stores the screen values in the filter settings
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshFilterforScreen()

        ' Filling search rule with textbox data
        mFilterInfo.SearchRules.Clear()
        ' Replaces the stored rules with the list contents in display order. Each SubRule is
        ' copied into MetadataSubRules with the same argument order PopulateRuleListBox reads, so
        ' saved rules reload unchanged.
        Dim _rule As ExportRules
        For Each ruleitem As RuleItem In RulesList.Items
            _rule = New ExportRules(ruleitem.DisplayRule, ruleitem.InternalRule)
            If ruleitem.SubRule IsNot Nothing Then
                _rule.SubRules = New MetadataSubRules(ruleitem.SubRule.DisplayName, ruleitem.SubRule.InternalName, ruleitem.SubRule.Operator, ruleitem.SubRule.Value, ruleitem.SubRule.Type, ruleitem.SubRule.Relation)
            End If
            mFilterInfo.SearchRules.Add(_rule)
        Next

        ' Text values are trimmed, so a box holding only spaces is stored as an empty string and
        ' its query section is skipped.
        mFilterInfo.scope = ScopeTextBox.Text.Trim
        mFilterInfo.AllKeywords = AllKeywordTextBox.Text.Trim
        mFilterInfo.AnyKeyword = AnyKeywordsTextBox.Text.Trim
        mFilterInfo.NoneOfTheseWords = NoneWordsTextBox.Text.Trim
        mFilterInfo.ExactPhrase = ExactPhraseTextBox.Text.Trim

        ' Result type and AND/OR choice are written through mSearchToolSettings rather than
        ' mFilterInfo.
        mSearchToolSettings.SearchRuleSettings.SearchResultsType = GetResultType()
        mSearchToolSettings.SearchRuleSettings.AndFilter = AndFilterOption.Checked

    End Sub

    ''' <summary>
    ''' RefreshFilterforScreen runs first so the parameter, which is mFilterInfo, holds the current
    ''' screen values. LoadCollection must precede the rule and scope sections because they read the
    ''' server lists it fills. Sections follow a fixed order: all words, exact phrase, any words,
    ''' excluded words, rules, then scope. On an exception the failure is logged and the query built
    ''' so far is returned.
    ''' </summary>
    Private Function CreateQueryString(ByVal SearchRuleSettings As SearchRuleSettings) As String

        RefreshFilterforScreen()

        LoadCollection()
        ' Creating empty string
        Dim query As New StringBuilder()
        Dim RuleText As String

        Try
            'checking allword has data

            If Not String.IsNullOrEmpty(SearchRuleSettings.AllKeywords) Then

                ' Each section after the first is joined with the AND resource; an empty builder
                ' means this section opens the query.
                If Not String.IsNullOrEmpty(query.ToString()) Then query.Append(My.Resources.AND) ' AND condition between controls
                query.Append(My.Resources.LeftParenthese & StringHelpers.TextFormatter.CreateSearchQueryEQUALCondition(SearchRuleSettings.AllKeywords) & My.Resources.RightParenthese)
            End If

            '  checking Exact phrase has data start
            If Not String.IsNullOrEmpty(SearchRuleSettings.ExactPhrase) Then

                If Not String.IsNullOrEmpty(query.ToString()) Then query.Append(My.Resources.AND)
                ' The exact phrase goes through the contain formatting and then the EQUAL
                ' formatting, inside parentheses.
                query.Append(My.Resources.LeftParenthese & StringHelpers.TextFormatter.CreateSearchQueryEQUALCondition(StringHelpers.TextFormatter.CreateSearchQueryContainCondition(SearchRuleSettings.ExactPhrase)) & My.Resources.RightParenthese)
            End If
            '  checking Exact phrase has data end

            ' checking anyword has data start
            If Not String.IsNullOrEmpty(SearchRuleSettings.AnyKeyword) Then
                Dim words As String = SearchRuleSettings.AnyKeyword
                ' Joins with AND when text precedes; otherwise a single space fills the connector
                ' slot of the format.
                Dim orCondition As String = If(query.Length > 0, My.Resources.AND, " ")
                ' Splitting on spaces drops empty entries. "alpha beta" yields two words, giving
                ' the AnyWordsStart opening, then AnyWordFormat per word with a comma before every
                ' word but the first, then a right parenthesis. "alpha " contains a space but
                ' splits to one word, so it gets the single-word format, the same as a value
                ' without spaces.
                If words.Contains(" ") Then

                    Dim eachWord As String() = words.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim wordsCount As Integer = eachWord.Length
                    If wordsCount = 1 Then

                        query.AppendFormat(My.Resources.AnyWordFormat, orCondition, eachWord(0))
                    ElseIf wordsCount > 1 Then
                        query.AppendFormat(My.Resources.AnyWordsStart, orCondition)
                        For i As Integer = 0 To wordsCount - 1
                            query.AppendFormat(My.Resources.AnyWordFormat, If(i > 0, My.Resources.comma, String.Empty), eachWord(i))
                        Next i
                        query.Append(My.Resources.RightParenthese)
                    End If
                Else
                    query.AppendFormat(My.Resources.AnyWordFormat, orCondition, words)
                End If
            End If
            ' checking Anyword hasdata End

            ' checking None word has data  Start
            If Not String.IsNullOrEmpty(SearchRuleSettings.NoneOfTheseWords) Then

                If Not String.IsNullOrEmpty(query.ToString()) Then query.Append(My.Resources.AND)
                ' Excluded words are formatted like the all-words section but opened with
                ' NotLeftParenthese.
                query.Append(My.Resources.NotLeftParenthese & StringHelpers.TextFormatter.CreateSearchQueryEQUALCondition(SearchRuleSettings.NoneOfTheseWords) & My.Resources.RightParenthese)
            End If
            ' checking None word has data end

            'checking Rule added in listview start 
            If SearchRuleSettings.SearchRules.Count > 0 Then
                ' Rule text is appended as one block; each rule after the first carries its own
                ' AND or OR prefix from when it was created.
                If Not String.IsNullOrEmpty(query.ToString()) Then query.Append(My.Resources.AND)
                RuleText = GetRuleSettingsValue(SearchRuleSettings)
                query.Append(RuleText)
            End If
            'checking Rule add in listview end

            'Adding scope start
            If (Not String.IsNullOrEmpty(SearchRuleSettings.scope) AndAlso ScopeCheck()) Then
                query.Append(My.Resources.SiteQueryString & StringHelpers.TextFormatter.CreateSearchQueryContainCondition(My.Resources.SiteQueryValue) & My.Resources.OrQuery & StringHelpers.TextFormatter.CreateSearchQueryEQUALCondition(mScopeTextPath) & My.Resources.RightParenthese)
            End If
            ' Adding scope end

        Catch ex As Exception
            Logging.LogProvider.GetInstance().WriteToLog(My.Resources.msgCreateQueryString, My.Resources.msgErrCreateQueryString, ex.Message)
        End Try

        Return query.ToString()
    End Function

    ''' <summary>
    ''' Checking scope or site collection is valid and available from property selected from users
    ''' </summary>
    ''' <returns>Boolean(Validation)</returns>
    ''' <remarks>It will check scope or site collection is available or not</remarks>
    Private Function ScopeCheck() As Boolean
        ' Compares the stored scope with each site collection name ignoring case, and the first
        ' match wins. For example, a scope typed in lower case matches the server's entry, and
        ' that entry's own spelling is kept for the clause. With no match, the error text is built
        ' from ScopeTextBox.Text and False is returned.
        Dim Scopeavailable As Boolean = False
        Try
            For Each _SiteCollection As ScopeModels.ScopeEntry In SiteCollectionNames
                If String.Compare(_SiteCollection.SiteName, mSearchToolSettings.SearchRuleSettings.scope, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    Scopeavailable = True
                    mScopeTextPath = _SiteCollection.SiteName
                    Exit For
                End If
            Next
            If Not Scopeavailable Then
                mErrorMessage = My.Resources.msgInvalidScope & ScopeTextBox.Text & My.Resources.msgInvalidScopeIn
            End If
        Catch ex As Exception
            Logging.LogProvider.GetInstance().WriteToLog(My.Resources.msgCreateQueryString, My.Resources.msgErrScopeCheck, ex.Message)
        End Try

        Return Scopeavailable
    End Function

    ''' <summary>
    ''' adding rulelist clause and and or. 
    ''' </summary>
    ''' <param name="SearchRuleSettings">contain rule list clause</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetRuleSettingsValue(ByVal SearchRuleSettings As SearchRuleSettings) As String
        ' Rules without SubRules are appended as they are. A rule with SubRules is appended only
        ' when mMetaList has an entry whose MapTitle equals its DisplayName, ignoring case, and
        ' OperatorCheck accepts the pair. Failures set mErrorMessage but do not stop the loop, so
        ' a later failure overwrites an earlier message. Each appended rule is followed by a
        ' space.
        Dim RuleString As New StringBuilder()
        Dim Check As Boolean = False
        Try
            For Each SearchRule As ExportRules In SearchRuleSettings.SearchRules ' checking rulelist in search form 
                If SearchRule.SubRules IsNot Nothing Then
                    Check = False
                    For Each _MetadataProperty As ScopeModels.ScopeItem In mMetaList   'checking property is valid or avaiable or not from search form
                        If String.Compare(SearchRule.SubRules.DisplayName, _MetadataProperty.MapTitle, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            Check = True
                            ' The metadata entry's InternalName is passed as the second argument
                            ' and compared against field-type constants in OperatorCheck.
                            If OperatorCheck(SearchRule.SubRules.Type, _MetadataProperty.InternalName.ToString) Then
                                RuleString.Append(SearchRule.InternalRule & " ")
                            Else
                                mErrorMessage = My.Resources.errPropertyOperator
                            End If

                            Exit For
                        End If
                    Next
                    If Not Check Then
                        mErrorMessage = My.Resources.errProperty & SearchRule.SubRules.DisplayName & My.Resources.errPropertyCheck
                    End If
                Else
                    RuleString.Append(SearchRule.InternalRule & " ")
                End If
            Next
        Catch ex As Exception
            Logging.LogProvider.GetInstance().WriteToLog(My.Resources.msgCreateQueryString, My.Resources.msgErrGetRuleSettings, ex.Message)
        End Try
        Return RuleString.ToString
    End Function

    ''' <summary>
    ''' Compatibility table between a rule's field type and the metadata value. Text needs Choice,
    ''' Boolean needs Boolean, DateTime needs DateTime, and Number accepts Number or Choice. Any
    ''' other field type returns False; for example, Number with Choice is True and Text with Text
    ''' is False.
    ''' </summary>
    Private Function OperatorCheck(ByVal FieldType As String, ByVal [Operator] As String) As Boolean
        Dim Result As Boolean = False
        Select Case FieldType
            Case SPBuiltInFields.Text
                If [Operator] = SPBuiltInFields.Choice Then
                    Result = True
                End If
            Case SPBuiltInFields.[Boolean]
                If [Operator] = SPBuiltInFields.[Boolean] Then
                    Result = True
                End If
            Case SPBuiltInFields.DateTime
                If [Operator] = SPBuiltInFields.DateTime Then
                    Result = True
                End If
            Case SPBuiltInFields.Number
                If [Operator] = SPBuiltInFields.Number Or [Operator] = SPBuiltInFields.Choice Then
                    Result = True
                End If
        End Select
        Return Result

    End Function

    ''' <summary>
    ''' Fetches the site collection list used by ScopeCheck and the metadata list used by
    ''' GetRuleSettingsValue, in that order, from the context's web services. A failure is logged
    ''' and leaves the later fields as they were.
    ''' </summary>
    Private Sub LoadCollection()
        Try
            mISPFWebServices = mSearchContext.GetMetadataWebServices()

            SiteCollectionNames = mISPFWebServices.GetSiteCollectionPath

            mMetaList = mISPFWebServices.GetMetadataPropertyCollection
        Catch ex As Exception
            Logging.LogProvider.GetInstance().WriteToLog(My.Resources.msgCreateQueryString, My.Resources.msgErrLoadCollection, ex.Message)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' One entry of the property combo box; ToString returns MapTitle, so that title is both the
    ''' shown text and the property name in rule display text.
    ''' </summary>
    Private Class PropertyItem
        Public MapTitle As String
        Public InterMetadataPropertyName As String
        Public FieldType As String
        ''' <summary>
        ''' Defaults to the built-in tag; PopulatePropertiesComboBox always passes the tag
        ''' explicitly anyway.
        ''' </summary>
        Public PropertyComeFrom As PropertyComeFrom = PropertyComeFrom.SharePointSystemFields

        Public Sub New(ByVal mapTitle As String, ByVal interMetadataPropertyName As String, ByVal FieldType As String, ByVal PropertyComeFrom As PropertyComeFrom)
            Me.MapTitle = mapTitle
            Me.InterMetadataPropertyName = interMetadataPropertyName
            Me.FieldType = FieldType
            Me.PropertyComeFrom = PropertyComeFrom
        End Sub

        Public Overrides Function ToString() As String
            Return Me.MapTitle
        End Function
    End Class

    ''' <summary>
    ''' One entry of the rule list. DisplayRule is shown and InternalRule is the query text, and
    ''' both carry the same connector prefix, which RemoveRuleList and the AND/OR handler rewrite
    ''' together.
    ''' </summary>
    Private Class RuleItem
        Public DisplayRule As String
        Public InternalRule As String
        Public DisplayName As String
        Public InternalName As String
        Public FieldType As String
        Public ClauseName As String
        Public ClauseText As String
        Public SubRule As SubRule = Nothing

        Public Sub New(ByVal displayRule As String, ByVal internalRule As String)
            Me.DisplayRule = displayRule
            Me.InternalRule = internalRule
        End Sub

        ''' <summary>
        ''' Passes its arguments to SubRule by position: SubRule's name fields receive the two rule
        ''' strings, its operator and value fields receive displayName and internalName, and its
        ''' type and relation fields receive clauseName and ClauseText.
        ''' </summary>
        Public Sub New(ByVal displayRule As String, ByVal internalRule As String, ByVal displayName As String, ByVal internalName As String, ByVal fieldType As String, ByVal clauseName As String, ByVal clauseText As String)
            Me.DisplayRule = displayRule
            Me.InternalRule = internalRule
            Me.DisplayName = displayName
            Me.InternalName = internalName
            Me.FieldType = fieldType
            Me.ClauseName = clauseName
            Me.ClauseText = clauseText

            Me.SubRule = New SubRule(displayRule, internalRule, displayName, internalName, clauseName, Me.ClauseText)
        End Sub

        Public Overrides Function ToString() As String
            Return Me.DisplayRule
        End Function
    End Class


    ''' <summary>
    ''' Mirrors the fields of MetadataSubRules. Relation holds the connector the rule was added
    ''' with, Type holds the field type that OperatorCheck tests, and DisplayName is matched against
    ''' the metadata MapTitle.
    ''' </summary>
    Private Class SubRule
        Public DisplayName As String
        Public InternalName As String
        Public [Operator] As String
        Public Value As String
        Public Type As String
        Public Relation As String

        Public Sub New(ByVal displayName As String, ByVal internalName As String, ByVal [operator] As String, ByVal value As String, ByVal type As String, ByVal relation As String)
            Me.DisplayName = displayName
            Me.InternalName = internalName
            Me.Operator = [operator]
            Me.Value = value
            Me.Type = type
            Me.Relation = relation
        End Sub
    End Class


    ''' <summary>
    ''' Tags where a property came from; only UserDefinedFields entries get a SubRule when a rule is
    ''' created.
    ''' </summary>
    Private Enum PropertyComeFrom
        SharePointSystemFields
        UserDefinedFields
    End Enum

End Class
End Namespace
