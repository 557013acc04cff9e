' Builds a search query from an advanced-search form and returns it to the caller. The user fills
' keyword boxes, a result type, a scope and a list of property rules. Each added rule is stored
' twice: as a RuleInfo shown in RulesList and as a PropertyCollection entry in
' _propertyCollection, and the add and remove handlers work on both lists together. On OK, a
' ProcessStatusUpdater raises ProcessStart, and its handler writes the controls back into
' _searchSettings, loads scopes and managed properties from the web's search service, and calls
' one of two shared query builders chosen by the web's version family. The query, the settings and
' any refinement text are then read through the query, SearchRules and RefinementQuery properties.
#Region "Namespace Reference"
Imports System.Text
Imports System.Text.RegularExpressions
Imports Pelvera.SharePoint.Remoting.Search
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Text
Imports Pelvera.Windows.Application.Logging

#End Region


Namespace Pelvera.SharePoint.Remoting.UI
Public Class AdvancedSearch

#Region "Global Variable"

    ''' <summary>
    ''' Scopes read from the associated search service by CollectPropertiesAndScope. The query
    ''' builders pass them to CheckScopeExists to look up the scope name typed by the user.
    ''' </summary>
    Dim _scope As ScopeCollection
    ''' <summary>
    ''' Search service taken from _web.AssociatedSearchService each time OK runs the Prepare step.
    ''' </summary>
    Dim _searchService As Pelvera.SharePoint.Remoting.Search.SearchService
    ''' <summary>
    ''' Every managed property known to the search service.
    ''' PrepareInternalRuleForUserDefinedProperty uses it to check that a custom-property rule names
    ''' an existing property with a matching data type.
    ''' </summary>
    Dim _allProperties As ManagedPropertyCollection
    ''' <summary>
    ''' Filled through ByRef parameters by the query builders and CheckScopeExists. OkButton_Click
    ''' clears it before each attempt and keeps the dialog open if it holds any text afterwards.
    ''' </summary>
    Private _errorMessage As String = String.Empty
    ''' <summary>
    ''' Backing field for the query property; written only when OK succeeds.
    ''' </summary>
    Dim _searchQuery As String
    Dim _resultType As Pelvera.SharePoint.Remoting.Search.SearchResultType
    ''' <summary>
    ''' Query text produced by the ProcessStart handler. OkButton_Click copies it into query only
    ''' when no error message was set.
    ''' </summary>
    Dim _sharePointQuery As String
    ''' <summary>
    ''' Settings given by the caller. Constructors read them to fill the form, the tuner dialog may
    ''' replace them, and CreateTaskTreeFromSearchRules overwrites their rules, property entries,
    ''' keywords, scope, result type and AND choice from the controls.
    ''' </summary>
    Private _searchSettings As SearchRules
    ''' <summary>
    ''' Web whose Version.Family picks the query builder and whose AssociatedSearchService and Url
    ''' feed the query.
    ''' </summary>
    Private _web As SPWeb
    ''' <summary>
    ''' When not empty, the tuner button opens SearchTunerDialog with this task type as well as the
    ''' settings.
    ''' </summary>
    Private _userTaskType As String = String.Empty
    ''' <summary>
    ''' Refinement text written ByRef by PrepareSearchQueryForSharePoint2013; it is only written
    ''' when rules exist, otherwise it keeps its previous value.
    ''' </summary>
    Private _refinementQuery As String = String.Empty
    ''' <summary>
    ''' One entry per rule, holding its logical operator, property, value and operator. The query
    ''' builders regenerate rule text from these entries rather than from the RuleInfo text shown in
    ''' RulesList.
    ''' </summary>
    Private _propertyCollection As List(Of PropertyCollection) = New List(Of PropertyCollection)

#End Region

    ''' <summary>
    ''' Only builds the designer controls. It does not call LoadPage, so the other constructors must
    ''' be used for a form that shows saved settings.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' SetRuleControls reads _searchSettings.Rules outside any Try, so passing Nothing for
    ''' searchRules makes this constructor throw.
    ''' </summary>
    Public Sub New(ByVal web As SPWeb, ByVal searchRules As SearchRules)
        Me.New()
        _web = web
        _searchSettings = searchRules
        LoadPage()
    End Sub

    ''' <summary>
    ''' Same loading as the other constructor, with the task type recorded first so the tuner dialog
    ''' can receive it later.
    ''' </summary>
    Public Sub New(ByVal taskType As String, ByVal web As SPWeb, ByRef searchRules As SearchRules)
        Me.New()
        _web = web
        _searchSettings = searchRules
        _userTaskType = taskType
        LoadPage()
    End Sub

    ''' <summary>
    ''' The property list and the full operator list are filled before the rules and text boxes are
    ''' restored. The Add button stays disabled until the user commits a property choice, which
    ''' enables it.
    ''' </summary>
    Private Sub LoadPage()
        LoadProperties(_searchSettings)
        SetRuleComparisionValues(True, True)
        SetRuleControls(_searchSettings)
        Try
            ' An empty saved value leaves the text box as the designer created it.
            If Not String.IsNullOrEmpty(_searchSettings.AllKeywords) Then
                Me.AllKeywordTextBox.Text = _searchSettings.AllKeywords
            End If
            If Not String.IsNullOrEmpty(_searchSettings.AnyKeyword) Then
                Me.AnyKeywordsTextBox.Text = _searchSettings.AnyKeyword
            End If
            If Not String.IsNullOrEmpty(_searchSettings.ExactPhrase) Then
                Me.ExactPhraseTextBox.Text = _searchSettings.ExactPhrase
            End If
            If Not String.IsNullOrEmpty(_searchSettings.NoneOfTheseWords) Then
                Me.NoneWordsTextBox.Text = _searchSettings.NoneOfTheseWords
            End If
            If Not String.IsNullOrEmpty(_searchSettings.Scope) Then
                Me.ScopeTextBox.Text = _searchSettings.Scope
            End If
            ' Selects the saved result type. Only enum values that have a matching case change the
            ' selection.
            LoadValuesAdvancedSearchControls(_searchSettings)
            Me.AddPropertyButton.Enabled = False
            ' Changing these radio buttons can raise LogicalOperatorChanged, which rewrites the
            ' connector of every listed rule after the first to match the saved choice.
            Me.AndFilterOption.Checked = _searchSettings.AndFilter
            Me.ORFilterOption.Checked = Not _searchSettings.AndFilter
        Catch ex As System.Exception
            ' An exception here is logged and the remaining restore steps are skipped; the form
            ' still opens.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedSearch", "Load", ex.Message)
        End Try

    End Sub

    '''<summary>
    ''' Select the saved result type in the result type list
    '''</summary>
    Private Sub LoadValuesAdvancedSearchControls(ByVal rulesSettings As SearchRules)
        ' Maps each result type to the exact text of a ResultTypeComboBox item. SelectedResultType
        ' does the reverse mapping, so a renamed item has to be changed in both methods.
        Select Case rulesSettings.SearchResultsType
            Case Search.SearchResultType.AllDocuments
                ResultTypeComboBox.SelectedItem = "All Documents"
            Case Search.SearchResultType.AllResults
                ResultTypeComboBox.SelectedItem = "All Results"
            Case Search.SearchResultType.Announcements
                ResultTypeComboBox.SelectedItem = "Announcements"
            Case Search.SearchResultType.Contacts
                ResultTypeComboBox.SelectedItem = "Contacts"
            Case Search.SearchResultType.DataConnectionLibrary
                ResultTypeComboBox.SelectedItem = "Data Connection Library"
            Case Search.SearchResultType.DiscussionBoard
                ResultTypeComboBox.SelectedItem = "Discussion Board"
            Case Search.SearchResultType.DocumentLibrary
                ResultTypeComboBox.SelectedItem = "Document Library"
            Case Search.SearchResultType.Events
                ResultTypeComboBox.SelectedItem = "Events"
            Case Search.SearchResultType.ExcelDocuments
                ResultTypeComboBox.SelectedItem = "Excel Documents"
            Case Search.SearchResultType.FormLibrary
                ResultTypeComboBox.SelectedItem = "Form Library"
            Case Search.SearchResultType.GenericList
                ResultTypeComboBox.SelectedItem = "Generic List"
            Case Search.SearchResultType.Issues
                ResultTypeComboBox.SelectedItem = "Issues"
            Case Search.SearchResultType.KPIList
                ResultTypeComboBox.SelectedItem = "KPIList"
            Case Search.SearchResultType.Links
                ResultTypeComboBox.SelectedItem = "Links"
            Case Search.SearchResultType.PictureLibrary
                ResultTypeComboBox.SelectedItem = "Picture Library"
            Case Search.SearchResultType.PowerPointPresentation
                ResultTypeComboBox.SelectedItem = "PowerPoint Presentation"
            Case Search.SearchResultType.ProjectTasks
                ResultTypeComboBox.SelectedItem = "Project Tasks"
            Case Search.SearchResultType.Report
                ResultTypeComboBox.SelectedItem = "Report"
            Case Search.SearchResultType.Survey
                ResultTypeComboBox.SelectedItem = "Survey"
            Case Search.SearchResultType.Tasks
                ResultTypeComboBox.SelectedItem = "Tasks"
            Case Search.SearchResultType.WikiPageLibrary
                ResultTypeComboBox.SelectedItem = "Wiki Page Library"
            Case Search.SearchResultType.WordDocuments
                ResultTypeComboBox.SelectedItem = "Word Documents"
        End Select
    End Sub

    'Load the available properties
    Private Sub LoadProperties(ByVal searchSettings As SearchRules)
        Try
            ' Clearing first keeps a reload after AddManagedPropertiesDialog from listing the
            ' built-in fields twice. Each entry carries a display name, a search property name and
            ' a type, and the type decides which value control and operators the selection handler
            ' shows.
            PropertiesComboBox.Items.Clear()
            PropertiesComboBox.Items.Add(New PropertyInfo("Author", "author", "String", PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyInfo("Created Date", "created", "DateTime", PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyInfo("Modified Date", "lastmodifiedtime", "DateTime", PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyInfo("Created By", "createdby", "String", PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyInfo("Modified By", "modifiedby", "String", PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyInfo("URL", "url", "String", PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyInfo("Description", "description", "String", PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyInfo("Title", "title", "String", PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyInfo("Size", "size", "Number", PropertyComeFrom.SharePointSystemFields))
            PropertiesComboBox.Items.Add(New PropertyInfo("Content Type", "contenttype", "String", PropertyComeFrom.SharePointSystemFields))
            ' Custom properties use their name as both display and internal name and are tagged as
            ' user-defined, so AddFilterwith and the builders attach a SubRuleInfo for them.
            ' Entries with an empty name are skipped.
            For Each customProperty As ManagedProperties In searchSettings.CustomProperties
                If Not String.IsNullOrEmpty(customProperty.PropertyName) Then
                    PropertiesComboBox.Items.Add(New PropertyInfo(customProperty.PropertyName, customProperty.PropertyName, customProperty.PropertyType, PropertyComeFrom.UserDefinedFields))
                End If
            Next

        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedSearch", "LoadProperties", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds RulesList from the saved rules, copying any sub-rule into a SubRuleInfo, and then
    ''' appends the saved property entries to _propertyCollection. Both loops read _searchSettings.
    ''' </summary>
    Private Sub SetRuleControls(ByVal rulesSettings As SearchRules)
        Dim rulesCount As Integer = 0
        RulesList.Items.Clear()
        ' The list was just cleared, so this always runs and the remove buttons start disabled.
        ' The loop enables them again as soon as one rule is added.
        If RulesList.Items.Count = 0 Then
            EnableOrDisable(False)
        End If
        Dim currentRule As RuleInfo
        For Each _rule As Rules In _searchSettings.Rules
            currentRule = New RuleInfo(_rule.DisplayRule, _rule.InternalRule)
            If Not _rule.subRules Is Nothing Then
                currentRule.SubRule = New SubRuleInfo(_rule.subRules.DisplayName, _rule.subRules.InternalName, _rule.subRules.RuleOperator, _rule.subRules.Value, _rule.subRules.type, _
                                      _rule.subRules.Relation)
            End If
            RulesList.Items.Add(currentRule)
            rulesCount += 1
            EnableOrDisable(True)
        Next
        ' Appends to _propertyCollection instead of replacing it. It is empty when LoadPage runs
        ' from a constructor.
        For Each pc As PropertyCollection In _searchSettings.PropertyCollection
            _propertyCollection.Add(pc)
        Next
    End Sub

    'Select available rule operator
    Private Sub SetRuleComparisionValues(Optional ByVal StringOperator As Boolean = True, Optional ByVal NumberOperator As Boolean = True)
        ' Builds the operator list from the two switches. Numeric operators come first, "=" and
        ' "!=" always appear, and the text operators come last. Example:
        ' SetRuleComparisionValues(False) gives <, >, <=, >=, =, !=, while (True, False) gives =,
        ' !=, Contains, Does not contain.
        OperatorComboBox.Items.Clear()

        If NumberOperator = True Then
            OperatorComboBox.Items.Add("<")
            OperatorComboBox.Items.Add(">")
            OperatorComboBox.Items.Add("<=")
            OperatorComboBox.Items.Add(">=")
        End If
        OperatorComboBox.Items.Add("=")
        OperatorComboBox.Items.Add("!=")
        If StringOperator = True Then
            OperatorComboBox.Items.Add("Contains")
            OperatorComboBox.Items.Add("Does not contain")
        End If
    End Sub

    ''' <summary>
    ''' If the tuner dialog returns OK, its rules replace _searchSettings. The form's controls are
    ''' not reloaded, and CreateTaskTreeFromSearchRules later overwrites the replaced settings'
    ''' rules and text fields from the controls.
    ''' </summary>
    Private Sub SearchTunerButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchTunerButton.Click
        Dim tunerDialog As SearchTunerDialog = Nothing
        Try
            If Not String.IsNullOrEmpty(_userTaskType) Then
                'call in task
                tunerDialog = New SearchTunerDialog(_userTaskType, _searchSettings)
            Else
                tunerDialog = New SearchTunerDialog(_searchSettings)
            End If
            If tunerDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                _searchSettings = tunerDialog.SearchRules
            End If
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedSearch", "SearchTunerButton_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The dialog receives the settings and the web's version family. On OK the property list is
    ''' rebuilt from _searchSettings.CustomProperties so that newly added properties can be chosen.
    ''' </summary>
    Private Sub AddFieldsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddManagedPropertiesButton.Click
        Dim addFieldsDialog As AddManagedPropertiesDialog = Nothing

        Try
            'Pass the SearchRules to the AddFieldsDialog and if OK returned reload the PropertyList
            addFieldsDialog = New AddManagedPropertiesDialog(_searchSettings, _web.Version.Family)
            If addFieldsDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                LoadProperties(_searchSettings)
            End If
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedSearch", "AddFieldsButton_Click", ex.Message)
        End Try
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        RemoveSelectedItem()
    End Sub

    ''' <summary>
    ''' Clears the display list and the property entries together so the two stay aligned by index.
    ''' </summary>
    Private Sub RemoveAllButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveAllButton.Click
        RulesList.Items.Clear()
        EnableOrDisable(False)
        _propertyCollection.Clear()
    End Sub

    ''' <summary>
    ''' Chooses the value control and operator list from the committed property. Example: "Created
    ''' Date" or any DateTime property shows the date picker with numeric operators plus = and !=.
    ''' "Size" is matched by display name and shows the text box with the same operators. Every
    ''' other property, including custom Number properties, shows the text box with =, !=, Contains
    ''' and Does not contain.
    ''' </summary>
    Private Sub PropertiesComboBox_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropertiesComboBox.SelectionChangeCommitted
        Dim selectedPropertyInfo As PropertyInfo = CType(PropertiesComboBox.SelectedItem, PropertyInfo)
        Dim displayName As String
        If Not selectedPropertyInfo Is Nothing Then
            AddPropertyButton.Enabled = True
            displayName = selectedPropertyInfo.PropertyDisplayName.ToLower()
            If displayName = "created date" Or displayName = "modified date" Or selectedPropertyInfo.PropertyType = "DateTime" Then
                ValueText.Visible = False
                ValueDate.Visible = True
                SetRuleComparisionValues(False)
            ElseIf displayName = "size" Then
                ValueDate.Visible = False
                ValueText.Visible = True
                SetRuleComparisionValues(False)
                ValueText.Text = ""
            Else
                ValueDate.Visible = False
                ValueText.Visible = True
                SetRuleComparisionValues(True, False)
                ValueText.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' After validation, the value comes from whichever control is visible. The RuleInfo and the
    ''' PropertyCollection entry are added with the same connector, so both lists grow by one and
    ''' keep matching indexes. AddFilterwith drops the connector from the display text of the first
    ''' rule; the entry keeps it, and the builders drop it by position.
    ''' </summary>
    Private Sub AddPropertyButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddPropertyButton.Click
        If ValidateControls() Then
            Dim value As String
            If ValueDate.Visible Then
                value = ValueDate.Text
            Else
                value = ValueText.Text
            End If
            If AndFilterOption.Checked Then
                Me.RulesList.Items.Add(AddFilterwith("AND"))
                _propertyCollection.Add(New PropertyCollection("AND", PropertiesComboBox.SelectedItem, value, OperatorComboBox.Text))
            Else
                Me.RulesList.Items.Add(AddFilterwith("OR"))
                _propertyCollection.Add(New PropertyCollection("OR", PropertiesComboBox.SelectedItem, value, OperatorComboBox.Text))
            End If
            EnableOrDisable(True)
        End If
    End Sub

    ''' <summary>
    ''' Rewrites the leading connector of each listed rule to the selected AND or OR. The loop
    ''' starts at index 1 because the first rule carries no connector.
    ''' </summary>
    Private Sub LogicalOperatorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles AndFilterOption.CheckedChanged, ORFilterOption.CheckedChanged
        Dim selectedOperator As String = "AND"
        Dim tempRuleInfo As Object
        Dim _InternalRule As String
        If ORFilterOption.Checked Then
            selectedOperator = "OR"
        End If
        For index As Integer = 1 To Me.RulesList.Items.Count - 1
            tempRuleInfo = CType(Me.RulesList.Items(index), RuleInfo)
            _InternalRule = CType(tempRuleInfo, RuleInfo).InternalRule.TrimStart
            ' TrimStart covers rules whose text begins with a space, as the Contains forms do. A
            ' rule with an empty internal text, such as one built by AddFilterwith, matches
            ' neither branch and is left unchanged.
            If _InternalRule.StartsWith("AND", StringComparison.InvariantCultureIgnoreCase) Then
                CType(tempRuleInfo, RuleInfo).InternalRule = CType(tempRuleInfo, RuleInfo).InternalRule.Replace("AND", selectedOperator)
                CType(tempRuleInfo, RuleInfo).DisplayRule = CType(tempRuleInfo, RuleInfo).DisplayRule.Replace("AND", selectedOperator)

            ElseIf _InternalRule.StartsWith("OR", StringComparison.InvariantCultureIgnoreCase) Then
                CType(tempRuleInfo, RuleInfo).InternalRule = CType(tempRuleInfo, RuleInfo).InternalRule.Replace("OR", selectedOperator)
                CType(tempRuleInfo, RuleInfo).DisplayRule = CType(tempRuleInfo, RuleInfo).DisplayRule.Replace("OR", selectedOperator)
            End If
            ' Removing and reinserting the same object makes the ListBox show the changed text.
            Me.RulesList.Items.RemoveAt(index)
            Me.RulesList.Items.Insert(index, tempRuleInfo)
        Next
    End Sub

    ''' <summary>
    ''' Runs the Prepare step, which fills _sharePointQuery and may set _errorMessage. On success
    ''' the query and settings are published and DialogResult OK closes the modal form. On failure
    ''' the message is shown and DialogResult None keeps the form open so the user can correct the
    ''' input.
    ''' </summary>
    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        _errorMessage = String.Empty
        LoadProcessStatus(Nothing, "Prepare")
        If String.IsNullOrEmpty(_errorMessage) Then
            Me.query = _sharePointQuery
            Me.SearchRules = _searchSettings
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MessageBox.Show(_errorMessage, "Advanced Search", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Me.DialogResult = System.Windows.Forms.DialogResult.None
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Created anew for each Prepare run; WithEvents lets statusUpdater_ProcessStart handle its
    ''' ProcessStart event.
    ''' </summary>
    Private WithEvents statusUpdater As ProcessStatusUpdater
    ''' <summary>
    ''' Handles ProcessStart; only the "Prepare" process name does any work.
    ''' </summary>
    Private Sub statusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles statusUpdater.ProcessStart
        statusUpdater.MarqueeStyle = True
        Dim processName As String = e.ProcessName
        Select Case processName
            Case "Prepare"
                statusUpdater.OnProcessStatusUpdate("Preparing your search query...", 0)
                ' Version family 2 or lower uses the SQL-style builder. Higher families use the
                ' REST builder, which first needs WebUrl for the site path filter. In both paths
                ' the controls are saved into the settings before properties and scopes are
                ' fetched, and the builder runs last because it reads both.
                If _web.Version.Family <= 2 Then
                    CreateTaskTreeFromSearchRules()
                    CollectPropertiesAndScope()
                    _sharePointQuery = PrepareSearchQuery(_searchSettings, _allProperties, _scope, _errorMessage, _propertyCollection)
                Else
                    _searchSettings.WebUrl = _web.Url
                    CreateTaskTreeFromSearchRules()
                    CollectPropertiesAndScope()
                    _sharePointQuery = PrepareSearchQueryForSharePoint2013(_searchSettings, _allProperties, _scope, _errorMessage, _refinementQuery, _propertyCollection)
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Refresh repaints the form before the work starts. OkButton_Click reads _errorMessage and
    ''' _sharePointQuery as soon as this returns. The updater is released after StartProcess.
    ''' </summary>
    Private Sub LoadProcessStatus(ByVal node As TreeNode, ByVal processName As String)
        statusUpdater = New ProcessStatusUpdater(False)
        Me.Refresh()
        statusUpdater.StartProcess(Me, processName, node)
        statusUpdater = Nothing
    End Sub

    ''' <summary>
    ''' Requires a property and an operator. For a property typed "Number" the value must also parse
    ''' as a 32-bit integer. Example: "42" passes, while "12.5", "1e3" and "3000000000" fail with
    ''' "Invalid number". Other types are not checked here. An exception is logged and the function
    ''' returns False.
    ''' </summary>
    Private Function ValidateControls() As Boolean
        Dim selectedPropertyInfo As PropertyInfo = Nothing
        Dim num As Integer = 0
        ValidateControls = False
        Try
            'Prepare rule and validate
            selectedPropertyInfo = PropertiesComboBox.SelectedItem
            If PropertiesComboBox.Text.Trim() = String.Empty Then
                MessageBox.Show("Select a field name", "Advanced Search", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If PropertiesComboBox.CanFocus Then PropertiesComboBox.Focus()
                Return False
            End If
            If OperatorComboBox.Text.Trim() = String.Empty Then
                MessageBox.Show("Select an operator", "Advanced Search", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If OperatorComboBox.CanFocus Then OperatorComboBox.Focus()
                Return False
            End If
            If (Not selectedPropertyInfo Is Nothing) AndAlso selectedPropertyInfo.PropertyType = "Number" Then
                If OperatorComboBox.Text.Trim() = "Is Null" Or OperatorComboBox.Text.Trim() = "Is Not Null" Then
                    Return True
                End If
                If Not Int32.TryParse(ValueText.Text, num) Then
                    MessageBox.Show("Invalid number", "Advanced Search", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    If ValueText.CanFocus Then ValueText.Focus()
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If

        Catch ex As System.Exception
            ValidateControls = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog("RulesPage", "ValidateControls", ex.Message)
        End Try
    End Function

    'Prepare the result type to display in the search result part
    Private Function SelectedResultType() As Search.SearchResultType
        ' Starts from AllResults, so empty or unknown combo text, such as an item missing from
        ' this Select Case, still yields a result type.
        SelectedResultType = Search.SearchResultType.AllResults
        Select Case Me.ResultTypeComboBox.Text
            Case "All Results"
                SelectedResultType = Search.SearchResultType.AllResults
            Case "All Documents"
                SelectedResultType = Search.SearchResultType.AllDocuments
            Case "Word Documents"
                SelectedResultType = Search.SearchResultType.WordDocuments
            Case "Excel Documents"
                SelectedResultType = Search.SearchResultType.ExcelDocuments
            Case "PowerPoint Presentation"
                SelectedResultType = Search.SearchResultType.PowerPointPresentation
            Case "Contacts"
                SelectedResultType = Search.SearchResultType.Contacts
            Case "Events"
                SelectedResultType = Search.SearchResultType.Events
            Case "Issues"
                SelectedResultType = Search.SearchResultType.Issues
            Case "Links"
                SelectedResultType = Search.SearchResultType.Links
            Case "Announcements"
                SelectedResultType = Search.SearchResultType.Announcements
            Case "Discussion Board"
                SelectedResultType = Search.SearchResultType.DiscussionBoard
            Case "Document Library"
                SelectedResultType = Search.SearchResultType.DocumentLibrary
            Case "Picture Library"
                SelectedResultType = Search.SearchResultType.PictureLibrary
            Case "Form Library"
                SelectedResultType = Search.SearchResultType.FormLibrary
            Case "Generic List"
                SelectedResultType = Search.SearchResultType.GenericList
            Case "KPIList"
                SelectedResultType = Search.SearchResultType.KPIList
            Case "Data Connection Library"
                SelectedResultType = Search.SearchResultType.DataConnectionLibrary
            Case "Report"
                SelectedResultType = Search.SearchResultType.Report
            Case "Wiki Page Library"
                SelectedResultType = Search.SearchResultType.WikiPageLibrary
            Case "Tasks"
                SelectedResultType = Search.SearchResultType.Tasks
            Case "Project Tasks"
                SelectedResultType = Search.SearchResultType.ProjectTasks
            Case "Survey"
                SelectedResultType = Search.SearchResultType.Survey
        End Select
    End Function

    ''' <summary>
    ''' Removes the selected rule and the property entry at the same index. The entry is removed
    ''' only when that index exists in _propertyCollection.
    ''' </summary>
    Private Sub RemoveSelectedItem()
        Try
            Dim objIndex As Integer
            Dim FirstRuleInfo As RuleInfo
            objIndex = RulesList.SelectedIndex
            'removing selected item from Listbox and from the ruleinfo collection 
            If Not objIndex = -1 Then
                RulesList.Items.RemoveAt(objIndex)
                If objIndex < _propertyCollection.Count Then
                    _propertyCollection.RemoveAt(objIndex)
                End If
            End If
            'If rule count >0 then Get first rule ,remove AND/OR condition from its InternalRule and displayrule
            '-now it will become first rule
            If RulesList.Items.Count > 0 Then
                FirstRuleInfo = RulesList.Items(0)
                Dim pos As Object = RulesList.SelectedItem
                If Not pos Is Nothing Then
                    _propertyCollection.RemoveAt(RulesList.Items(pos))
                End If
                ' When the new first rule's internal text begins with " AND " or " OR  ", the
                ' first four characters are cut from both its internal and display text so it no
                ' longer reads as joined to a rule before it.
                If FirstRuleInfo.InternalRule.StartsWith(" AND ") Then
                    FirstRuleInfo.InternalRule = FirstRuleInfo.InternalRule.Substring(4)
                    FirstRuleInfo.DisplayRule = FirstRuleInfo.DisplayRule.Substring(4)
                ElseIf FirstRuleInfo.InternalRule.StartsWith(" OR  ") Then
                    FirstRuleInfo.InternalRule = FirstRuleInfo.InternalRule.Substring(4)
                    FirstRuleInfo.DisplayRule = FirstRuleInfo.DisplayRule.Substring(4)
                End If
                ' Assigning the item back makes the ListBox redraw the first rule's changed text.
                ' Selecting it keeps a current item for the next Remove click.
                RulesList.Items(0) = FirstRuleInfo
                RulesList.SelectedIndex = 0
                EnableOrDisable(True)
            Else
                EnableOrDisable(False)
            End If

        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("RulesPage", "RemoveSelectedItem", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the RuleInfo shown in RulesList for the current control values. The first RuleInfo is
    ''' passed as display text, and the internal text stays empty because the query builders
    ''' regenerate rules from _propertyCollection. If nothing is selected or another exception
    ''' occurs, the error is logged and Nothing is returned.
    ''' </summary>
    Private Function AddFilterwith(ByVal andOr As String) As Object
        Dim strInternalQuery As String = String.Empty
        Dim selectedPropertyInfo As PropertyInfo
        Dim strInternalRule As String = String.Empty
        Dim returnObjRuleInfo As RuleInfo = Nothing
        Dim returnObjSubRuleInfo As SubRuleInfo = Nothing
        Dim _value As String
        Try
            ' The list is checked before the new item is added, so the first rule gets no
            ' connector. Example: a second rule "Title = abc" with AND selected gives text
            ' starting "AND[Title] =", and the first rule starts "[Title] =".
            andOr = IIf(RulesList.Items.Count > 0, andOr, "")
            selectedPropertyInfo = PropertiesComboBox.SelectedItem
            If ValueText.Visible = True Then
                _value = ValueText.Text
            Else
                _value = ValueDate.Text
            End If
            ' Only user-defined properties with an internal name get a SubRuleInfo. Rules without
            ' one are passed through by PrepareInternalRuleForUserDefinedProperty without the
            ' managed-property check.
            If selectedPropertyInfo.PropertyFrom = PropertyComeFrom.UserDefinedFields Then
                returnObjSubRuleInfo = Nothing
                If Not String.IsNullOrEmpty(selectedPropertyInfo.PropertyInternalName) Then
                    returnObjSubRuleInfo = New SubRuleInfo(selectedPropertyInfo.PropertyDisplayName, selectedPropertyInfo.PropertyInternalName, OperatorComboBox.Text, _value, selectedPropertyInfo.PropertyType, _
                                                                                              andOr)
                End If
            End If

            'Prepare rule and validate
            If OperatorComboBox.Text = "Like" Then
                strInternalQuery = andOr & "[ " & selectedPropertyInfo.ToString() & " ]" & OperatorComboBox.Text & " " & StringFormat.Quotes(_value)
            ElseIf OperatorComboBox.Text = "Contains" Then
                strInternalQuery = String.Format("{0} [{1}] {2} {3}", andOr, selectedPropertyInfo.ToString(), OperatorComboBox.Text, StringFormat.Quotes(_value))
            ElseIf OperatorComboBox.Text = "Does not contain" Then
                strInternalQuery = String.Format("{0} [{1}] {2} {3}", andOr, selectedPropertyInfo.ToString(), OperatorComboBox.Text, StringFormat.Quotes(_value))
            ElseIf selectedPropertyInfo.PropertyType = "Number" Then
                strInternalQuery = String.Format("{0}[{1}] {2} {3}", andOr, selectedPropertyInfo.ToString(), OperatorComboBox.Text, StringFormat.Quotes(_value))
            ElseIf selectedPropertyInfo.PropertyType = "DateTime" Then
                ' Date values are shown between # marks and are not quoted.
                strInternalQuery = String.Format("{0}[{1}] {2} #{3}#", andOr, selectedPropertyInfo.ToString(), OperatorComboBox.Text, _value)
            Else
                strInternalQuery = String.Format("{0}[{1}] {2} {3}", andOr, selectedPropertyInfo.ToString(), OperatorComboBox.Text, StringFormat.Quotes(_value))
            End If
            returnObjRuleInfo = New RuleInfo(strInternalQuery, strInternalRule)
            returnObjRuleInfo.SubRule = returnObjSubRuleInfo
            EnableOrDisable(True)
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchPageView", "AddFilterwith", ex.Message)
        End Try
        Return returnObjRuleInfo
    End Function

    'Enable or disable RemoveButton And RemoveAllButton
    Private Sub EnableOrDisable(Optional ByVal enabled As Boolean = True)
        Me.RemoveButton.Enabled = enabled
        Me.RemoveAllButton.Enabled = enabled
    End Sub

    ''' <summary>
    ''' Fetches scopes and managed properties fresh on each Prepare. If the service call throws, the
    ''' error is logged and the fields keep their earlier values, which are Nothing on the first
    ''' run.
    ''' </summary>
    Private Sub CollectPropertiesAndScope()
        Try
            '1.Get properties from servers
            '2.Scope from servers
            _searchService = _web.AssociatedSearchService
            _scope = _searchService.Scopes
            _allProperties = _searchService.AllManagedProperties
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedSearch", "CollectPropertiesAndScope", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the form's state into _searchSettings: each listed RuleInfo with its sub-rule, every
    ''' property entry, the trimmed keyword and scope boxes, the result type and the AND choice.
    ''' Both collections are cleared first, so pressing OK again after an error does not duplicate
    ''' rules.
    ''' </summary>
    Private Sub CreateTaskTreeFromSearchRules()
        _searchSettings.Rules.Clear()
        _searchSettings.PropertyCollection.Clear()
        For Each item As RuleInfo In RulesList.Items
            Dim iRules As New Rules(item.DisplayRule, item.InternalRule)
            If Not item.SubRule Is Nothing Then
                iRules.subRules = New SubRules(item.SubRule.DisplayName, item.SubRule.InternalName, item.SubRule.RuleOperator, item.SubRule.Value, item.SubRule.Type, item.SubRule.Relation)
            End If
            _searchSettings.Rules.Add(iRules)
        Next
        For Each pc As PropertyCollection In _propertyCollection
            _searchSettings.PropertyCollection.Add(pc)
        Next
        'add properties
        _searchSettings.Scope = ScopeTextBox.Text.Trim()
        _searchSettings.AllKeywords = AllKeywordTextBox.Text.Trim()
        _searchSettings.AnyKeyword = AnyKeywordsTextBox.Text.Trim()
        _searchSettings.NoneOfTheseWords = NoneWordsTextBox.Text.Trim()
        _searchSettings.ExactPhrase = ExactPhraseTextBox.Text.Trim()
        _searchSettings.SearchResultsType = SelectedResultType()
        _searchSettings.AndFilter = AndFilterOption.Checked
    End Sub

#Region "Public Methods"

    ''' <summary>
    ''' Maps the form's type names to CLR type names. Example: ("Number", "System.Double") gives
    ''' True, ("Number", "System.Int32") gives False, and any unlisted type name gives False.
    ''' </summary>
    Public Shared Function IsValidDataType(ByVal specifiedType As String, ByVal propertyType As String) As Boolean
        IsValidDataType = False
        Select Case specifiedType
            Case "Text"
                If propertyType = "System.String" Then
                    Return True
                End If
            Case "Boolean"
                If propertyType = "System.Boolean" Then
                    Return True
                End If
            Case "DateTime"
                If propertyType = "System.DateTime" Then
                    Return True
                End If
            Case "Number"
                If propertyType = "System.Int64" Or propertyType = "System.Double" Then
                    Return True
                End If
        End Select
    End Function

    ''' <summary>
    ''' Prepare sharepoint query for search
    ''' </summary>
    Public Shared Function PrepareSearchQuery(ByVal searchRulesSettings As SearchRules, _
        ByVal managedProperties As ManagedPropertyCollection, _
        ByVal scopes As ScopeCollection, _
        ByRef errorMessage As String, _
        ByVal propertyCollection As List(Of PropertyCollection)) As String
        ' Joins search clauses with " And " in a fixed order: FREETEXT for all keywords, contains
        ' for the exact phrase, or-ed contains for any keywords, NOT FREETEXT for excluded words,
        ' the rule text, and the Scope clause. Problems are reported through errorMessage. An
        ' exception is logged and the text built so far is returned.
        Dim _query As New StringBuilder
        ' Matches one quoted run on a single line with no quote inside it. Example: in "big data"
        ' cloud, the match is "big data" with its quotes.
        Dim _doubleQuotesRegex As New Regex("""[^""\r\n]*""")
        Try
            'Fire search option
            If Not String.IsNullOrEmpty(searchRulesSettings.AllKeywords) Then
                If Not String.IsNullOrEmpty(_query.ToString) Then _query.Append(" And ")
                _query.Append("FREETEXT(DefaultProperties," + StringFormat.Quotes(searchRulesSettings.AllKeywords) + ")")
            End If

            'Append exact phrase part in query.
            If Not String.IsNullOrEmpty(searchRulesSettings.ExactPhrase) Then
                If Not String.IsNullOrEmpty(_query.ToString) Then _query.Append(" And ")
                _query.Append("contains(" + StringFormat.Quotes(StringFormat.DoubleQuotes(searchRulesSettings.ExactPhrase)) + ")")
            End If

            'Make query and append it to FullTextQuery.
            If Not String.IsNullOrEmpty(searchRulesSettings.AnyKeyword) Then
                ' Single quotes are doubled because every term is placed inside contains('...').
                ' Example: O'Brien becomes O''Brien.
                Dim val As String = searchRulesSettings.AnyKeyword.Replace("'", "''")
                Dim tempQueryBuilder As New StringBuilder
                ' The connector is chosen once, before any term, from whether earlier clauses were
                ' written.
                Dim andConnector As String = IIf(_query.Length > 0, " And ", " ")
                Dim connectorBuilder As New StringBuilder
                'If val Contains double quotes text then first add that text to the query and if single word present in value then append it to the query.
                Dim allMatches As MatchCollection = _doubleQuotesRegex.Matches(val)

                ' Quoted phrases go first and are cut out of val, so only loose words remain.
                ' Trace with earlier clauses and val = "big data" cloud storage: one match gives "
                ' And  contains('"big data"')", val becomes " cloud storage", and the word loop
                ' adds " or contains('cloud') or contains('storage')".
                If allMatches.Count = 1 Then
                    connectorBuilder.AppendFormat("{0} contains('{1}')", andConnector, allMatches(0).ToString())
                    val = val.Replace(allMatches(0).ToString(), String.Empty)

                ElseIf allMatches.Count > 1 Then
                    connectorBuilder.AppendFormat("{0}(", andConnector)
                    For i As Integer = 0 To allMatches.Count - 1
                        connectorBuilder.AppendFormat("{0}contains('{1}')", IIf(i > 0, " or ", String.Empty), allMatches(i).ToString())
                        val = val.Replace(allMatches(i).ToString(), String.Empty)
                    Next
                    connectorBuilder.Append(")")
                End If

                ' The split runs only when a space remains after the phrases are removed. A single
                ' word with no space is handled by the Else branch with the connector in front.
                If val.Contains(" ") Then
                    Dim allWeords() As String = val.Split(New Char() {" "c}, System.StringSplitOptions.RemoveEmptyEntries)
                    Dim count As Integer = allWeords.Length
                    If count = 1 Then
                        If String.IsNullOrEmpty(connectorBuilder.ToString()) Then
                            connectorBuilder.AppendFormat("{0} contains('{1}')", andConnector, allWeords(0))
                        Else
                            connectorBuilder.AppendFormat(" or contains('{0}')", allWeords(0))
                        End If

                    ElseIf count > 1 Then
                        If Not String.IsNullOrEmpty(connectorBuilder.ToString()) Then
                            connectorBuilder.AppendFormat(" or ")
                        End If
                        For i As Integer = 0 To count - 1
                            connectorBuilder.AppendFormat("{0}contains('{1}')", IIf(i > 0, " or ", String.Empty), allWeords(i))
                        Next
                    End If
                Else
                    If Not String.IsNullOrEmpty(val) Then connectorBuilder.AppendFormat("{0}contains('{1}')", andConnector, val)
                End If

                _query.Append(connectorBuilder.ToString())
            End If

            If Not String.IsNullOrEmpty(searchRulesSettings.NoneOfTheseWords) Then
                If Not String.IsNullOrEmpty(_query.ToString) Then _query.Append(" And ")
                _query.Append(" NOT ( FREETEXT(DefaultProperties," + StringFormat.Quotes(searchRulesSettings.NoneOfTheseWords) + "))")
            End If

            ' The rule branch runs only when the settings already hold rules. Each property entry
            ' is rebuilt by AddFilterForSharePoint with a position starting at 1, so only the
            ' first loses its connector. Failed builds come back as Nothing and are dropped. When
            ' at least one succeeds, the settings' rules are replaced by the rebuilt ones;
            ' otherwise the old rules stay.
            If searchRulesSettings.Rules.Count > 0 Then
                Dim allRules As New List(Of RuleInfo)
                Dim index As Integer = 1
                For Each pc As PropertyCollection In propertyCollection
                    allRules.Add(AddFilterForSharePoint(pc.locgicalOpertor, pc.propertyInfo, pc.value, pc.operatorName, index))
                    index += 1
                Next
                allRules.RemoveAll(Function(item) item Is Nothing)
                If allRules.Count > 0 Then
                    searchRulesSettings.Rules.Clear()
                    For Each _rule As RuleInfo In allRules
                        Dim iRules As New Rules(_rule.DisplayRule, _rule.InternalRule)
                        If Not _rule.SubRule Is Nothing Then
                            iRules.subRules = New SubRules(_rule.SubRule.DisplayName, _rule.SubRule.InternalName, _rule.SubRule.RuleOperator, _rule.SubRule.Value, _rule.SubRule.Type, _rule.SubRule.Relation)
                        End If
                        searchRulesSettings.Rules.Add(iRules)
                    Next
                End If
                If Not String.IsNullOrEmpty(_query.ToString) Then _query.Append(" And ")
                ' Concatenates the rule texts and checks every custom-property rule against the
                ' managed properties, setting errorMessage when one fails.
                Dim ruleString As String = PrepareInternalRuleForUserDefinedProperty(searchRulesSettings, managedProperties, errorMessage)
                _query.Append(ruleString)
            End If

            ' A scope clause is added only when the name is found. Otherwise CheckScopeExists sets
            ' errorMessage and OkButton_Click refuses the query.
            If Not String.IsNullOrEmpty(searchRulesSettings.Scope) Then
                If CheckScopeExists(scopes, errorMessage, searchRulesSettings.Scope, String.Empty) Then
                    'Built scope query.
                    _query.Append(IIf(_query.Length > 0, " And (", "(") & StringFormat.DoubleQuotes("Scope") & " = " & StringFormat.Quotes(searchRulesSettings.Scope) & ")")
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("TrialSearchDialog", "PrepareSearchQuery", ex.Message)
        End Try
        Return _query.ToString()

    End Function

    ''' <summary>
    ''' Appends each rule's internal text followed by a space. A rule with a sub-rule is appended
    ''' only when a managed property has the same name, compared case-insensitively, and
    ''' IsValidDataType accepts its type. Example: sub-rule "Budget" typed "Number" against property
    ''' "budget" of type System.Int64 is appended. A failing rule is left out and sets errorMessage,
    ''' and the last failure's message is the one kept.
    ''' </summary>
    Public Shared Function PrepareInternalRuleForUserDefinedProperty(ByVal searchRulesSettings As SearchRules, ByVal managedProperties As ManagedPropertyCollection, _
                                                            ByRef errorMessage As String) As String
        Dim tempQuery As New StringBuilder()
        Dim isAvailable As Boolean = False
        Try
            For Each _rule As Rules In searchRulesSettings.Rules
                If Not _rule.subRules Is Nothing Then
                    isAvailable = False
                    For Each prop As ManagedProperty In managedProperties
                        If String.Compare(_rule.subRules.DisplayName, prop.PropertyName, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            isAvailable = True
                            If IsValidDataType(_rule.subRules.type, prop.Type.ToString()) Then
                                tempQuery.Append(_rule.InternalRule + " ")
                            Else
                                errorMessage = "DataType mismatch"
                            End If
                            Exit For
                        End If
                    Next
                    If Not isAvailable Then
                        errorMessage = "Specified property '" & _rule.subRules.DisplayName & "' does not exist in Shared Service Provider"
                    End If
                Else
                    tempQuery.Append(_rule.InternalRule + " ")
                End If
            Next

        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Advanced Search", "PrepareInternalRuleForUserDefinedColumn", ex.Message)
        End Try
        Return tempQuery.ToString()
    End Function

    ''' <summary>
    ''' Prepare sharepoint query for search
    ''' </summary>
    Public Shared Function PrepareSearchQueryForSharePoint2013(ByVal searchRulesSettings As SearchRules, _
        ByVal managedProperties As ManagedPropertyCollection, _
        ByVal scopes As ScopeCollection, _
        ByRef errorMessage As String, _
        ByRef refinementQuery As String, _
        ByVal propertyCollection As List(Of PropertyCollection)) As String
        ' Builds a REST search URL whose querytext holds keyword syntax. Rules are returned
        ' separately through refinementQuery, and a found scope is added as sourceID. An exception
        ' is logged and the partial URL is returned.
        Dim _query As New StringBuilder
        Dim _doubleQuotesRegex As New Regex("""[^""\r\n]*""")
        Try
            _query.Append("_api/search/query?querytext='")
            Dim queryText As New StringBuilder()
            'Fire search option
            If Not String.IsNullOrEmpty(searchRulesSettings.AllKeywords) Then
                ' All keywords are wrapped in parentheses exactly as typed.
                queryText.AppendFormat("({0})", searchRulesSettings.AllKeywords)
            End If

            'Append exact phrase part in query.
            If Not String.IsNullOrEmpty(searchRulesSettings.ExactPhrase) Then
                If Not String.IsNullOrEmpty(queryText.ToString()) Then
                    queryText.AppendFormat(" AND {0}", StringFormat.DoubleQuotes(searchRulesSettings.ExactPhrase))
                Else
                    queryText.Append(StringFormat.DoubleQuotes(searchRulesSettings.ExactPhrase))
                End If
            End If

            'Make query and append it to FullTextQuery.
            If Not String.IsNullOrEmpty(searchRulesSettings.AnyKeyword) Then
                ' Quoted phrases are or-ed inside an opening parenthesis, and each loose word is
                ' quoted with a trailing * for prefix matching. Trace with no other clauses and
                ' val = cloud storage: the result is ("cloud*" OR "storage*"), and with earlier
                ' text (x) the appended part is AND (("cloud*" OR "storage*")).
                Dim val As String = searchRulesSettings.AnyKeyword
                Dim connectorBuilder As New StringBuilder()
                Dim allMatches As MatchCollection = _doubleQuotesRegex.Matches(val)
                If allMatches.Count = 1 Then
                    connectorBuilder.AppendFormat("({0}", allMatches(0).ToString())
                    val = val.Replace(allMatches(0).ToString(), String.Empty)
                ElseIf allMatches.Count > 1 Then
                    connectorBuilder.AppendFormat("(")
                    For i As Integer = 0 To allMatches.Count - 1
                        connectorBuilder.AppendFormat("{0} {1}", IIf(i > 0, " OR ", String.Empty), allMatches(i).ToString())
                        val = val.Replace(allMatches(i).ToString(), String.Empty)
                    Next
                End If
                If val.Contains(" ") Then
                    Dim allWeords() As String = val.Split(New Char() {" "c}, System.StringSplitOptions.RemoveEmptyEntries)
                    Dim count As Integer = allWeords.Length
                    If count = 1 Then
                        If String.IsNullOrEmpty(connectorBuilder.ToString()) Then
                            connectorBuilder.AppendFormat("{0}", allWeords(0))
                        Else
                            connectorBuilder.AppendFormat(" OR {0}", allWeords(0))
                        End If
                    ElseIf count > 1 Then
                        If String.IsNullOrEmpty(connectorBuilder.ToString()) Then
                            connectorBuilder.AppendFormat("(")
                        Else
                            connectorBuilder.AppendFormat(" OR ")
                        End If
                        For i As Integer = 0 To count - 1
                            connectorBuilder.AppendFormat("{0}""{1}*""", IIf(i > 0, " OR ", String.Empty), allWeords(i))
                        Next
                    End If
                    If Not String.IsNullOrEmpty(queryText.ToString()) Then
                        queryText.AppendFormat(" AND ({0}))", connectorBuilder.ToString())
                    Else
                        queryText.Append(connectorBuilder.ToString() + ")")
                    End If
                Else
                    ' A single word without a space gets the * suffix without quotes. Example:
                    ' cloud alone becomes (cloud*).
                    If Not String.IsNullOrEmpty(val) Then connectorBuilder.AppendFormat("({0}*", val)
                    If Not String.IsNullOrEmpty(queryText.ToString()) Then
                        queryText.AppendFormat(" AND {0})", connectorBuilder.ToString())
                    Else
                        queryText.AppendFormat("{0})", connectorBuilder.ToString())
                    End If
                End If
            End If

            ' Excluded words go inside NOT(...) exactly as typed.
            If Not String.IsNullOrEmpty(searchRulesSettings.NoneOfTheseWords) Then
                If Not String.IsNullOrEmpty(queryText.ToString()) Then
                    queryText.AppendFormat(" AND NOT({0})", searchRulesSettings.NoneOfTheseWords)
                Else
                    queryText.AppendFormat("NOT({0})", searchRulesSettings.NoneOfTheseWords)
                End If
            End If
            ' For the current-site-and-subsites level, results are limited by a path restriction
            ' on WebUrl, which the ProcessStart handler sets before calling this method.
            If searchRulesSettings.searchScopeLevel = ScopeLevel.CurrentSiteAndSubSite Then
                queryText.AppendFormat("+path:""{0}""", searchRulesSettings.WebUrl)
            End If
            ' Closes the quoted querytext value that was opened when the URL was started.
            _query.AppendFormat("{0}'", queryText.ToString())
            ' Rules are rebuilt as refiner text by AddFilterForSharePoint2013 in the same way as
            ' the SQL path. PrepareInternalRuleForSharePoint2013 then nests them into one
            ' expression returned through refinementQuery, not into the URL.
            If searchRulesSettings.Rules.Count > 0 Then
                Dim tempRules As New List(Of RuleInfo)
                Dim index As Integer = 1
                For Each pc As PropertyCollection In propertyCollection
                    tempRules.Add(AddFilterForSharePoint2013(pc.locgicalOpertor, pc.propertyInfo, pc.value, pc.operatorName, index))
                    index += 1
                Next
                tempRules.RemoveAll(Function(item) item Is Nothing)
                If tempRules.Count > 0 Then
                    searchRulesSettings.Rules.Clear()
                    For Each _rule As RuleInfo In tempRules
                        Dim iRules As New Rules(_rule.DisplayRule, _rule.InternalRule)
                        If Not _rule.SubRule Is Nothing Then
                            iRules.subRules = New SubRules(_rule.SubRule.DisplayName, _rule.SubRule.InternalName, _rule.SubRule.RuleOperator, _rule.SubRule.Value, _rule.SubRule.Type, _rule.SubRule.Relation)
                        End If
                        searchRulesSettings.Rules.Add(iRules)
                    Next

                End If
                refinementQuery = PrepareInternalRuleForSharePoint2013(searchRulesSettings, managedProperties, errorMessage)
            End If
            ' The scope is passed by ID. scopeId is filled only when a scope with the typed
            ' display name exists.
            If Not String.IsNullOrEmpty(searchRulesSettings.Scope) Then
                Dim scopeId As String = String.Empty
                If CheckScopeExists(scopes, errorMessage, searchRulesSettings.Scope, scopeId) Then
                    'Built scope query.
                    _query.AppendFormat("&sourceID='{0}'", scopeId)
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedSearch", "PrepareSearchQueryForSharePoint2013", ex.Message)
        End Try
        ' Every built URL is written to the error log, whether or not an exception occurred.
        ErrorLog.ActiveErrorLogWriter.WriteToLog("TrialSearchDialog", "PrepareSearchQuery", _query.ToString())
        Return _query.ToString()

    End Function

    ''' <summary>
    ''' Looks for a scope whose display name equals scopeName, ignoring case. The first match's ID
    ''' goes to scopeID and the function returns True. With no match, errorMessage is set and False
    ''' is returned. An exception, for example from a Nothing collection, is logged and gives False
    ''' without setting errorMessage.
    ''' </summary>
    Public Shared Function CheckScopeExists(ByVal scopes As ScopeCollection, ByRef errorMessage As String, ByVal scopeName As String, ByRef scopeID As String) As Boolean
        'value for scopeId 
        CheckScopeExists = False
        Try
            Dim matchedScopes = From scp In scopes
                        Where String.Equals(scp.DisplayName, scopeName, StringComparison.InvariantCultureIgnoreCase)
                        Select scp

            If matchedScopes.Count = 0 Then
                errorMessage = "Specified scope '" & scopeName & "' does not exists"
            Else
                scopeID = matchedScopes.First.ID
                Return True
            End If
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Advanced Search", "CheckScopeExists", ex.Message)
        End Try
        Return CheckScopeExists
    End Function

    ''' <summary>
    ''' Builds the display text and the refiner text for one property entry. count is the 1-based
    ''' position, compared numerically, so the connector is kept only from the second entry on and
    ''' is written without a space. Example: Size &gt;= 100 at position 2 with AND gives
    ''' ANDsize:range(100,max). On an exception the error is logged and Nothing is returned, and
    ''' callers drop that entry.
    ''' </summary>
    Public Shared Function AddFilterForSharePoint2013(ByVal strAndOr As String, ByVal propertyInfo As PropertyInfo, ByVal value As String, ByVal operatorValue As String, ByVal count As String) As Object
        Dim _returnObjRuleInfo As RuleInfo = Nothing
        Dim _returnObjSubRuleInfo As SubRuleInfo = Nothing
        Dim _datetime As Object = Nothing
        Dim _displayQuery As String
        Dim _refinerQuery As String
        Try
            strAndOr = IIf(count > 1, strAndOr, "")
            If propertyInfo.PropertyFrom = PropertyComeFrom.UserDefinedFields Then
                _returnObjSubRuleInfo = Nothing
                If Not String.IsNullOrEmpty(propertyInfo.PropertyInternalName) Then
                    _returnObjSubRuleInfo = New SubRuleInfo(propertyInfo.PropertyDisplayName, propertyInfo.PropertyInternalName, operatorValue, value, propertyInfo.PropertyType, _
                                                                                              strAndOr)
                End If
            End If

            If operatorValue = "Like" Then
                _refinerQuery = String.Format("{0}{1}:{2}*", strAndOr, propertyInfo.PropertyInternalName, value)
                _displayQuery = strAndOr & "[ " & propertyInfo.PropertyDisplayName & " [" & operatorValue & " " & _
                             StringFormat.Quotes(value)
            ElseIf operatorValue = "Contains" Then
                _refinerQuery = String.Format("{0}{1}:{2}*", strAndOr, propertyInfo.PropertyInternalName, value)
                _displayQuery = String.Format("{0} [{1}] {2} {3}", strAndOr, propertyInfo.PropertyDisplayName, operatorValue, StringFormat.Quotes(value))
            ElseIf operatorValue = "Does not contain" Then
                _refinerQuery = String.Format("{0}{1}:NOT({2}*)", strAndOr, propertyInfo.PropertyInternalName, value)
                _displayQuery = String.Format("{0} [{1}] {2} {3}", strAndOr, propertyInfo.PropertyDisplayName, operatorValue, StringFormat.Quotes(value))
            ElseIf propertyInfo.PropertyType = "Number" Then
                ' "<" and "<=" both produce range(min,value), and ">" and ">=" both produce
                ' range(value,max), so the refiner text does not tell strict from inclusive
                ' bounds.
                If operatorValue = "<=" Or operatorValue = "<" Then
                    _refinerQuery = String.Format("{0}{1}:range(min,{2})", strAndOr, propertyInfo.PropertyInternalName, value)
                ElseIf operatorValue = ">=" Or operatorValue = ">" Then
                    _refinerQuery = String.Format("{0}{1}:range({2},max)", strAndOr, propertyInfo.PropertyInternalName, value)
                ElseIf operatorValue = "!=" Then
                    _refinerQuery = String.Format("{0}{1}:NOT({2})", strAndOr, propertyInfo.PropertyInternalName, value)
                Else
                    _refinerQuery = String.Format("{0}{1}:{2}", strAndOr, propertyInfo.PropertyInternalName, value)
                End If
                _displayQuery = String.Format("{0}[{1}] {2} {3}", strAndOr, propertyInfo.PropertyDisplayName, operatorValue, StringFormat.Quotes(value))
            ElseIf propertyInfo.PropertyType = "DateTime" Then
                _displayQuery = String.Format("{0}[{1}] {2} #{3}#", strAndOr, propertyInfo.PropertyDisplayName, operatorValue, value)
                Dim dateComparisionValue As String = String.Empty
                ' The value is parsed with the current culture and written as year-month-day. An
                ' unparsable value throws and takes the exception path described above.
                Dim selectedDate As Date = Convert.ToDateTime(value)
                _datetime = String.Format(selectedDate.ToString("yyyy-MM-dd"))
                Select Case operatorValue
                    Case "="
                        dateComparisionValue = String.Format("{0}:{1}", propertyInfo.PropertyInternalName, _datetime)
                    Case "<=", "<"
                        dateComparisionValue = String.Format("{0}:range(min,{1})", propertyInfo.PropertyInternalName, _datetime)
                    Case ">=", ">"
                        dateComparisionValue = String.Format("{0}:range({1},max)", propertyInfo.PropertyInternalName, _datetime)
                    Case "!="
                        dateComparisionValue = String.Format("{0}:NOT({1})", propertyInfo.PropertyInternalName, _datetime)
                End Select
                ' An operator outside the Select Case leaves the refiner text unset.
                If dateComparisionValue <> String.Empty Then
                    _refinerQuery = String.Format("{0}{1}", strAndOr, dateComparisionValue)
                End If
            Else
                ' For other property types, "=" yields equals(value) and "!=" yields NOT(value);
                ' any other operator leaves the refiner text unset.
                Select Case operatorValue
                    Case "="
                        _refinerQuery = String.Format("{0}{1}:equals({2})", strAndOr, propertyInfo.PropertyInternalName, value)
                    Case "Contains"
                        _refinerQuery = String.Format("{0}{1}:{2*}", strAndOr, propertyInfo.PropertyInternalName, value)
                    Case "!=", "Dose not contain"
                        _refinerQuery = String.Format("{0}{1}:NOT({2})", strAndOr, propertyInfo.PropertyInternalName, value)
                End Select
                _displayQuery = String.Format("{0}[{1}] {2} {3}", strAndOr, propertyInfo.PropertyDisplayName, operatorValue, StringFormat.Quotes(value))
            End If

            ' Display text goes first and refiner text second; they become DisplayRule and
            ' InternalRule when the caller copies them into Rules.
            _returnObjRuleInfo = New RuleInfo(_displayQuery, _refinerQuery)
            _returnObjRuleInfo.SubRule = _returnObjSubRuleInfo
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AdvancedSearch", "AddFilterForSharePoint2013", ex.Message)
        End Try
        Return _returnObjRuleInfo
    End Function

    ''' <summary>
    ''' Builds the display text and the SQL-style condition for one property entry; count is the
    ''' 1-based position, so the first entry has no connector. Example: Size = 100 at position 2
    ''' with AND gives the condition "AND size = 100", and at position 1 it gives " size = 100". On
    ''' an exception the error is logged and Nothing is returned.
    ''' </summary>
    Public Shared Function AddFilterForSharePoint(ByVal strAndOr As String, ByVal propertyInfo As PropertyInfo, ByVal value As String, ByVal operatorValue As String, ByVal count As Integer) As Object
        Dim strInternalQuery As String = String.Empty
        Dim strInternalRule As String = String.Empty
        Dim returnObjRuleInfo As RuleInfo = Nothing
        Dim returnObjSubRuleInfo As SubRuleInfo = Nothing
        Dim dateText As Object
        Try
            strAndOr = IIf(count > 1, strAndOr, "")

            If propertyInfo.PropertyFrom = PropertyComeFrom.UserDefinedFields Then
                returnObjSubRuleInfo = Nothing
                If Not String.IsNullOrEmpty(propertyInfo.PropertyInternalName) Then
                    returnObjSubRuleInfo = New SubRuleInfo(propertyInfo.PropertyDisplayName, propertyInfo.PropertyInternalName, operatorValue, value, propertyInfo.PropertyType, _
                                                                                              strAndOr)
                End If
            End If

            'Prepare rule and validate
            If operatorValue = "Like" Then
                strInternalRule = strAndOr + " " + propertyInfo.PropertyDisplayName + " Like " + StringFormat.Quotes("*" + value + "*")
                strInternalQuery = strAndOr & "[ " & propertyInfo.ToString() & " ]" & operatorValue & " " & StringFormat.Quotes(value)
            ElseIf operatorValue = "Contains" Then
                strInternalRule = strAndOr + "Contains(" & propertyInfo.PropertyInternalName & ",'" + StringFormat.DoubleQuotes(value + "*") + "')"
                strInternalQuery = String.Format("{0} [{1}] {2} {3}", strAndOr, propertyInfo.ToString(), operatorValue, StringFormat.Quotes(value))
            ElseIf operatorValue = "Does not contain" Then
                strInternalRule = strAndOr + " NOT Contains(" + propertyInfo.PropertyInternalName + ",'" + StringFormat.DoubleQuotes(value + "*") + "')"
                strInternalQuery = String.Format("{0} [{1}] {2} {3}", strAndOr, propertyInfo.ToString(), operatorValue, StringFormat.Quotes(value))
            ElseIf propertyInfo.PropertyType = "Number" Then

                ' "<" and "<=" are written as the negation of the opposite comparison on the
                ' internal name.
                If operatorValue = "<" Then
                    strInternalRule = strAndOr & "NOT " & propertyInfo.PropertyInternalName & " > " & value
                ElseIf operatorValue = "<=" Then
                    strInternalRule = strAndOr & "NOT " & propertyInfo.PropertyInternalName & " >= " & value
                Else
                    strInternalRule = String.Format("{0} {1} {2} {3}", strAndOr, propertyInfo.PropertyInternalName, operatorValue, value)
                End If
                strInternalQuery = String.Format("{0}[{1}] {2} {3}", strAndOr, propertyInfo.ToString(), operatorValue, StringFormat.Quotes(value))
            ElseIf propertyInfo.PropertyType = "DateTime" Then
                strInternalQuery = String.Format("{0}[{1}] {2} #{3}#", strAndOr, propertyInfo.ToString(), operatorValue, value)
                Dim tempInternalRule As String = String.Empty
                ' The value is parsed with the current culture, and an unparsable value leads to
                ' the Nothing return. The date is written as year/month/day inside quoted
                ' timestamps.
                Dim selectedDate As Date = Convert.ToDateTime(value)
                dateText = String.Format(selectedDate.ToString("yyyy/MM/dd"))
                Select Case operatorValue
                    ' Each date operator is expressed through whole-day bounds. "=" accepts from
                    ' 00:00:00 to 23:59:59 of that day, ">" starts after 23:59:59, "<" excludes
                    ' everything after 00:00:00, and "!=" negates the whole-day window.
                    Case "="
                        tempInternalRule = String.Format("{0} >= '{1} 00:00:00' AND ( NOT ( {0} > '{1} 23:59:59' ) )", propertyInfo.PropertyInternalName, dateText)
                    Case "<="
                        tempInternalRule = String.Format(" NOT {0} >= '{1} 23:59:59'", propertyInfo.PropertyInternalName, dateText)
                    Case ">="
                        tempInternalRule = String.Format(" {0} >= '{1} 00:00:00'", propertyInfo.PropertyInternalName, dateText)
                    Case ">"
                        tempInternalRule = String.Format(" {0} > '{1} 23:59:59'", propertyInfo.PropertyInternalName, dateText)
                    Case "<"
                        tempInternalRule = String.Format(" NOT {0} > '{1} 00:00:00'", propertyInfo.PropertyInternalName, dateText)
                    Case "!="
                        tempInternalRule = String.Format(" NOT ( {0} >= '{1} 00:00:00' AND ( NOT ( {0} > '{1} 23:59:59' ) ) )", propertyInfo.PropertyInternalName, dateText)
                End Select
                ' The condition is wrapped in parentheses after the connector, for example AND(
                ' created >= ...); an unlisted operator leaves the condition empty.
                If tempInternalRule <> String.Empty Then
                    strInternalRule = String.Format("{0}({1})", strAndOr, tempInternalRule)
                End If
            Else
                ' Other types compare the internal name with the quoted value using the chosen
                ' operator as written.
                strInternalQuery = String.Format("{0}[{1}] {2} {3}", strAndOr, propertyInfo.ToString(), operatorValue, StringFormat.Quotes(value))
                strInternalRule = String.Format("{0} {1} {2} {3}", strAndOr, propertyInfo.PropertyInternalName, operatorValue, StringFormat.Quotes(value))
            End If

            returnObjRuleInfo = New RuleInfo(strInternalQuery, strInternalRule)
            returnObjRuleInfo.SubRule = returnObjSubRuleInfo
        Catch ex As System.Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("SearchPageView", "AddFilterwith", ex.Message)
        End Try
        Return returnObjRuleInfo
    End Function

    ''' <summary>
    ''' Folds the rule texts, in order, into one nested expression. A rule starting with AND or OR
    ''' wraps everything built so far together with itself, and a rule without a connector is
    ''' appended. Trace: title:abc*, then ANDsize:range(100,max), then ORauthor:equals(x) gives
    ''' OR(author:equals(x),AND(title:abc*,size:range(100,max))). An exception is logged and the
    ''' text built so far is returned.
    ''' </summary>
    Public Shared Function PrepareInternalRuleForSharePoint2013(ByVal searchRulesSettings As SearchRules, ByVal managedProperties As ManagedPropertyCollection, _
                                                            ByRef errorMessage As String) As String
        Dim tempQuery As New StringBuilder()
        Dim isAvailable As Boolean = False
        Try
            For Each _rule As Rules In searchRulesSettings.Rules
                If _rule.InternalRule.StartsWith("AND") Then
                    Dim tempValue As String
                    ' Substring(3) removes the three letters of AND; the OR branch removes two.
                    tempValue = String.Format("AND({1},{0})", _rule.InternalRule.Substring(3), tempQuery.ToString())
                    tempQuery.Clear()
                    tempQuery.Append(tempValue)
                ElseIf _rule.InternalRule.StartsWith("OR") Then
                    Dim tempValue As String
                    tempValue = String.Format("OR({0},{1})", _rule.InternalRule.Substring(2), tempQuery.ToString())
                    tempQuery.Clear()
                    tempQuery.Append(tempValue)
                Else
                    tempQuery.Append(_rule.InternalRule)
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Advanced Search", "PrepareInternalRuleForUserDefinedColumn", ex.Message)
        End Try
        Return tempQuery.ToString()
    End Function

#End Region


    ''' <summary>
    ''' Set by OkButton_Click after a successful build. Assigning it from outside does not refresh
    ''' the form's controls.
    ''' </summary>
    Public Property SearchRules() As SearchRules
        Get
            Return Me._searchSettings
        End Get
        Set(ByVal value As SearchRules)
            Me._searchSettings = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the built query only after OK succeeds. For version family 2 or lower it is the
    ''' SQL-style condition text, and above that it is the REST search URL path.
    ''' </summary>
    Public Property query() As String
        Get
            Return Me._searchQuery
        End Get
        Set(ByVal value As String)
            Me._searchQuery = value
        End Set
    End Property

    ''' <summary>
    ''' Filled only on the REST path when rules exist; otherwise it keeps its earlier value, which
    ''' starts as an empty string.
    ''' </summary>
    Public Property RefinementQuery() As String
        Get
            Return Me._refinementQuery
        End Get
        Set(ByVal value As String)
            Me._refinementQuery = value
        End Set
    End Property


End Class
End Namespace
