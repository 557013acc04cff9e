' Provides a Windows Forms dialog where the user builds an ordered list of filter conditions for a
' task. The conditions are metadata update rules or delete rules, depending on the view name the
' dialog was opened with. Each condition is a pair of strings: a readable one shown in the list
' box and an internal one saved to the task settings. Both strings are built together from the
' chosen field, operator and value, and later bracket or connective edits change both in step.
' When the form is shown, a status updater raises a start event that fills the field combo, loads
' the operators and restores the saved rules. OK runs the base validation and a bracket balance
' check and only then writes the rules back, while Refresh fetches the list again from the server
' and rebuilds the field choices.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports System.Collections.ObjectModel
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.DMS
Imports System.IO
Imports System.Net

Namespace Pelvera.Dockit.AllList.UIManagement
''' <summary>
''' Callers build this dialog with the task settings, the connected list, a view name and
''' credentials. It reads the task's rule lists and rule settings and rewrites them when OK passes
''' validation.
''' </summary>
Public Class UpdateConditionsDialog
    ''' <summary>
    ''' LoadRules and the refresh process read these settings, and Save clears and refills the rule
    ''' list and rule settings held in them.
    ''' </summary>
    Private _taskSettings As TaskSettings = Nothing
    ''' <summary>
    ''' Supplies the list fields for the field combo. The refresh process disposes it and replaces
    ''' it with the list fetched from the server, or leaves it Nothing if the fetched object is not
    ''' a list.
    ''' </summary>
    Private _connectedList As ConnectedList = Nothing
    ''' <summary>
    ''' Compared with Constants.MappingView to choose update rules over delete rules, and with
    ''' Constants.AllItemsListView in the constructor to choose captions.
    ''' </summary>
    Private _viewName As String = Nothing
    ''' <summary>
    ''' Declared WithEvents so that StartProcess calls reach processStatusUpdater_ProcessStart,
    ''' where the loading and refreshing work runs.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)
    Private _credentials As ICredentials = Nothing
    ''' <summary>
    ''' Holds the list URL read from the connected list before the refresh disposes it. The value is
    ''' kept across refreshes, so a later refresh with no connected list reuses the last URL read.
    ''' </summary>
    Private _listURL As String = Nothing

    Private _requestManager As RequestManager = Nothing
    ''' <summary>
    ''' Passed to GetRemoteObject and tested afterwards. Only RemoteObjectType.ListObject leads to
    ''' the fetched object being used as the connected list.
    ''' </summary>
    Private _objectType As RemoteObjectType = Nothing
    Private _remoteObject As Object = Nothing
    Private _destinationWeb As ServerWeb = Nothing

    ''' <summary>
    ''' LoadRules and Save take the metadata pair from the task settings when the view is the
    ''' mapping view. The delete pair below serves every other view.
    ''' </summary>
    Private _metadataRuleSettings As MetadataRuleSettings
    Private _deleteRuleSettings As DeleteRuleSettings
    Private _metadataRules As List(Of UpdateRules)
    Private _deleteRules As List(Of DeleteRules)

    ''' <summary>
    ''' Holds one condition as a pair. DisplayRule is what the list box shows, because ToString
    ''' returns it, and InternalRule is the form that is saved and scanned for bracket balance. Both
    ''' fields are public and writable so the bracket and delete handlers can rewrite them in place.
    ''' </summary>
    Private Class RuleInfo
        Public DisplayRule As String
        Public InternalRule As String
        Sub New(ByVal displayName As String, ByVal internalName As String)
            Me.DisplayRule = displayName
            Me.InternalRule = internalName
        End Sub
        Public Overrides Function ToString() As String
            Return Me.DisplayRule
        End Function
    End Class

    Private _startDate As DateTime
    Private _endDate As DateTime
    Private _isDate As Boolean
    Private dateString As String
    Const SHAREPOINT As String = "SharePoint"
    ''' <summary>
    ''' Data source of the grouped field combo. GroupingComboInitialization clears and refills it on
    ''' load and after each refresh, so entries do not pile up.
    ''' </summary>
    Dim _columnCollection As New ObservableCollection(Of FieldInfo)

    ''' <summary>
    ''' Stores the inputs and sets captions only. The field combo, operators and rules are filled
    ''' later, when the form is shown. The all-items view gets its own title, banner and label text,
    ''' and every other view changes only the label.
    ''' </summary>
    Sub New(ByVal settings As TaskSettings, ByVal connectedList As ConnectedList, ByVal viewName As String, ByVal credential As ICredentials)
        ' Cette méthode d'appel est requise par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _taskSettings = settings
        _connectedList = connectedList
        _viewName = viewName
        _credentials = credential
        If viewName = Constants.AllItemsListView Then
            Me.Text = ControlTexts.UOLFilterItems
            Me.BannerLabel.Text = ControlTexts.ImportToMetadata
            ImportLabel.Text = ControlTexts.ConditionsToMetadata
        Else
            ImportLabel.Text = ControlTexts.Conditions

        End If
    End Sub

    ''' <summary>
    ''' Fills the dialog in a fixed order: the field combo first, then the full operator list (text
    ''' matching and relational operators, no URL mapping), then the saved rules for the current
    ''' view. The load process calls this once the form is shown.
    ''' </summary>
    Sub Load()
        GroupingComboInitialization()
        LoadOperators(True, True, False)
        LoadRules(_taskSettings)
    End Sub

    ''' <summary>
    ''' Writes the dialog's rules back into the task settings. The target list is cleared first and
    ''' rebuilt from the list box in display order, so rules deleted in the dialog also leave the
    ''' settings. ApplyImportCondition is true exactly when at least one rule is listed, and
    ''' ImportIfRuleSatisfied follows the Import radio button. Any exception is logged and
    ''' swallowed, and OKButton_Click closes the dialog either way.
    ''' </summary>
    Sub Save()
        Try
            ' The mapping view saves update rules, and every other view saves delete rules through
            ' the same steps.
            If _viewName = Constants.MappingView Then
                _metadataRuleSettings = _taskSettings.UpdateRuleSettings
                _taskSettings.metadataRules.Clear()
                _metadataRules = _taskSettings.metadataRules
                If RulesList.Items.Count > 0 Then
                    _metadataRuleSettings.ApplyImportCondition = True
                Else
                    _metadataRuleSettings.ApplyImportCondition = False
                End If
                _metadataRuleSettings.ImportIfRuleSatisfied = ImportRadioButton.Checked
                If _metadataRuleSettings.ApplyImportCondition = True Then
                    ' Both strings of each RuleInfo are stored, so LoadRules can later restore
                    ' exactly what was shown along with its internal form.
                    For Each ruleInfo As RuleInfo In RulesList.Items
                        _metadataRules.Add(New UpdateRules(ruleInfo.DisplayRule, ruleInfo.InternalRule))
                    Next
                End If
            Else

                _deleteRuleSettings = _taskSettings.DeleteRuleSettings
                _taskSettings.deleteRules.Clear()
                _deleteRules = _taskSettings.deleteRules
                If RulesList.Items.Count > 0 Then
                    _deleteRuleSettings.ApplyImportCondition = True
                Else
                    _deleteRuleSettings.ApplyImportCondition = False
                End If
                _deleteRuleSettings.ImportIfRuleSatisfied = ImportRadioButton.Checked
                If _deleteRuleSettings.ApplyImportCondition = True Then
                    For Each ruleInfo As RuleInfo In RulesList.Items
                        _deleteRules.Add(New DeleteRules(ruleInfo.DisplayRule, ruleInfo.InternalRule))
                    Next
                End If
            End If


        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(UpdateConditionsDialog).Name, "Save()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables the bracket, delete and clear buttons together. Callers disable them
    ''' whenever the rule list becomes empty, because each of them acts on existing rules.
    ''' </summary>
    Private Sub InvalidateFilterOperators(Optional ByVal enabled As Boolean = True)
        OpenBracketButton.Enabled = enabled
        CloseBracketButton.Enabled = enabled
        DeleteOpenBracketButton.Enabled = enabled
        DeleteCloseBracketButton.Enabled = enabled
        DeleteRuleButton.Enabled = enabled
        ClearAllButton.Enabled = enabled
    End Sub

    Private Sub InvalidateImportConditions(Optional ByVal enabled As Boolean = True)
        RulesPanel.Enabled = enabled
    End Sub

    ''' <summary>
    ''' Blank and Not blank compare against no value, so both value inputs are disabled for them and
    ''' enabled for every other operator.
    ''' </summary>
    Private Sub InvalidateValueText()
        Dim isEnabled As Boolean = OperatorCombo.Text <> OperatorText.Blank AndAlso OperatorCombo.Text <> OperatorText.Notblank
        ValueText.Enabled = isEnabled
        ValueDate.Enabled = isEnabled
    End Sub

    ''' <summary>
    ''' Rebuilds the field choices from scratch in this order: an empty first entry, three built-in
    ''' fields, a fixed set of Xplica entries, then each usable column of the connected list. A
    ''' failure on one list field is logged and only that field is skipped. The binding step has its
    ''' own Try, so it still runs if building the collection stopped part way.
    ''' </summary>
    Private Function GroupingComboInitialization()
        Try
            _columnCollection.Clear()
            ' The empty entry gives the combo a blank choice, and ValidateControls rejects blank
            ' field text until a real field is picked.
            _columnCollection.Add(New FieldInfo("", "", "", ""))
            'Identifying SharePoint built in fields
            _columnCollection.Add(New FieldInfo(DisplayText.Modified, DisplayText.BuiltIn, DisplayText.Modified, FieldType.DisplayDateTime))
            _columnCollection.Add(New FieldInfo(DisplayText.Created, DisplayText.BuiltIn, DisplayText.Created, FieldType.DisplayDateTime))
            _columnCollection.Add(New FieldInfo(DisplayText.HasCopySource, DisplayText.BuiltIn, DisplayText.HasCopySource, FieldType.DisplayBoolean))
            'Identifying XPlica metadata
            If _connectedList IsNot Nothing AndAlso _connectedList.XplicaFieldExists = 1 Then
                _columnCollection.Add(New FieldInfo(DisplayText.Name, DisplayText.Xplica, DisplayText.Name, FieldType.SingleLineText, True, False))
                _columnCollection.Add(New FieldInfo(DisplayText.CheckedOut, DisplayText.Xplica, DisplayText.CheckedOut, FieldType.DisplayBoolean))
            Else
                _columnCollection.Add(New FieldInfo(DisplayText.NameExe, DisplayText.Xplica, DisplayText.Name, FieldType.DisplayBoolean))
            End If
            _columnCollection.Add(New FieldInfo(DisplayText.Description, DisplayText.Xplica, DisplayText.Description, FieldType.DisplayBoolean))
            _columnCollection.Add(New FieldInfo(DisplayText.FileType, DisplayText.Xplica, DisplayText.FileType, FieldType.DisplayBoolean))
            _columnCollection.Add(New FieldInfo(DisplayText.Size, DisplayText.Xplica, DisplayText.Size, FieldType.DisplayBoolean))
            _columnCollection.Add(New FieldInfo(DisplayText.Location, DisplayText.Xplica, DisplayText.Location, FieldType.DisplayBoolean))
            ' Without a connected list, only the built-in and fixed Xplica entries above are
            ' offered.
            If _connectedList IsNot Nothing Then
                For Each listField As ListField In _connectedList.FieldInfoCollection
                    Dim listFieldDisplayName As String = String.Empty

                    Try
                        listFieldDisplayName = listField.DisplayName
                        ' Read-only columns are skipped before any type test is made.
                        If listField.Readonly = True Then Continue For
                        ' Only editable columns whose type is not External, the taxonomy type,
                        ' Counter or User pass. The test uses And rather than AndAlso, so every
                        ' property is read, and an exception from any of them is caught by the
                        ' per-field Try.
                        If listField.FieldEditable = True And listField.TypeAsString <> FieldTypes.External And listField.FieldTypeAsString <> ContentTypeText.TaxonomyContentField And listField.FieldTypeAsString <> FieldTypes.Counter And listField.FieldTypeAsString <> FieldTypes.User Then
                            ' Type mapping: Calculated and rich text columns become single line
                            ' text entries, DateTime stays DateTime, and Choice and MultiChoice
                            ' become Choice. Any other type keeps its own type string.
                            If listField.FieldTypeAsString = FieldTypes.Calculated Or listField.FieldTypeAsString = ContentTypeText.RichText Then
                                _columnCollection.Add(New FieldInfo(listField.DisplayName, DisplayText.Xplica, listField.Name, FieldType.SingleLineText, True, False))
                            ElseIf listField.FieldTypeAsString = FieldTypes.DateTime Then
                                _columnCollection.Add(New FieldInfo(listField.DisplayName, DisplayText.Xplica, listField.Name, FieldType.DateTime, False, False))
                            ElseIf listField.FieldTypeAsString = FieldTypes.Choice Or listField.FieldTypeAsString = FieldTypes.MultiChoice Then
                                _columnCollection.Add(New FieldInfo(listField.DisplayName, DisplayText.Xplica, listField.Name, FieldType.Choice, False, False))
                            Else
                                ' Only the last FieldInfo argument differs between these two
                                ' calls, and it follows listField.IsRichText.
                                If listField.IsRichText = True Then
                                    _columnCollection.Add(New FieldInfo(listField.DisplayName, DisplayText.Xplica, listField.Name, listField.FieldTypeAsString, False, True))
                                Else
                                    _columnCollection.Add(New FieldInfo(listField.DisplayName, DisplayText.Xplica, listField.Name, listField.FieldTypeAsString, False, False))
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ' The display name is captured before any other property is read, so the
                        ' log entry names the column that failed.
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(UpdateConditionsDialog).Name, "GroupingCombo(), foreach,listField: ", listFieldDisplayName, ex.Message)
                    End Try
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(DisplayText.OleDbConnection, DisplayErrors.ErrorLoadDocumentLibrary, ex.Message)
        End Try

        Try

            ' The combo binds to FieldInfo property names given as strings: FieldInternalName as
            ' the value, FieldName as the display text and FieldCategory as the grouping key. A
            ' new BindingSource is made on each call, so the combo shows the rebuilt collection.
            With Me.gcbFieldcombo
                .ValueMember = "FieldInternalName"
                .DisplayMember = "FieldName"
                .GroupMember = "FieldCategory"
                .DataSource = New BindingSource(_columnCollection, String.Empty)
            End With
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(DisplayText.OleDbConnection, DisplayErrors.ErrorLoadDocumentLibrary, DisplayErrors.ComboInitializationError, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the operator list from three flags. If isContainsRequired is set, the only choice is
    ''' the URL mapping operator. Otherwise the two range operators and Blank and Not blank are
    ''' always present, the four relational operators are added when isRelationalOperatorsRequired
    ''' is set, and the five text-match operators when isLikeRequired is set. Example: (True, True,
    ''' False) gives 13 items, (True, False, False) gives 9 and (False, True, False) gives 8.
    ''' </summary>
    Private Sub LoadOperators(Optional ByVal isLikeRequired As Boolean = True, Optional ByVal isRelationalOperatorsRequired As Boolean = True, Optional ByVal isContainsRequired As Boolean = False)
        ' Clearing first makes each call replace the list rather than add to it.
        OperatorCombo.Items.Clear()
        If Not isContainsRequired Then
            If isRelationalOperatorsRequired Then
                OperatorCombo.Items.Add(OperatorText.Equals)
                OperatorCombo.Items.Add(OperatorText.NotEquals)
                OperatorCombo.Items.Add(OperatorText.LessThan)
                OperatorCombo.Items.Add(OperatorText.GreaterThan)
            End If
            OperatorCombo.Items.Add(OperatorText.SmallerThanOrEquals)
            OperatorCombo.Items.Add(OperatorText.GreaterThanOrEquals)
            If isLikeRequired Then
                OperatorCombo.Items.Add(OperatorText.Contains)
                OperatorCombo.Items.Add(OperatorText.Begins)
                OperatorCombo.Items.Add(OperatorText.Ends)
                OperatorCombo.Items.Add(OperatorText.NotContains)
                OperatorCombo.Items.Add(OperatorText.NotEvos)
            End If
            OperatorCombo.Items.Add(OperatorText.Blank)
            OperatorCombo.Items.Add(OperatorText.Notblank)
        Else
            OperatorCombo.Items.Add(Constants.UrlMapping)
        End If
    End Sub

    ''' <summary>
    ''' Restores the saved rules for the current view into the list box. A task with a name counts
    ''' as existing, and its ImportIfRuleSatisfied setting decides which radio button is checked; an
    ''' unnamed task defaults to Import. With no saved rules, the Or button and the rule editing
    ''' buttons are disabled. With rules present, they are enabled.
    ''' </summary>
    Private Sub LoadRules(ByVal settings As TaskSettings)
        Try
            If _viewName = Constants.MappingView Then
                _metadataRuleSettings = settings.UpdateRuleSettings
                If Not String.IsNullOrEmpty(settings.TaskName) Then
                    ImportRadioButton.Checked = _metadataRuleSettings.ImportIfRuleSatisfied
                    DontImportRadioButton.Checked = Not _metadataRuleSettings.ImportIfRuleSatisfied
                Else
                    ImportRadioButton.Checked = True
                End If
                RulesList.Items.Clear()
                If _taskSettings.metadataRules.Count = 0 Then
                    OrToFilterButton.Enabled = False
                    InvalidateFilterOperators(False)
                Else
                    Dim updateRules As Integer = 0
                    For Each rule As UpdateRules In _taskSettings.metadataRules
                        RulesList.Items.Add(New RuleInfo(rule.DisplayRule, rule.InternalRule))
                        updateRules += 1
                    Next
                    ' Once rules exist, the And button shows the And caption. Clear All and
                    ' RemoveSelectedItem put the open-bracket caption back when the list empties.
                    AndToFilterButton.Text = Constants.ContextAnd
                    OrToFilterButton.Enabled = True
                    InvalidateFilterOperators(True)
                End If
            Else
                _deleteRuleSettings = settings.DeleteRuleSettings
                If Not String.IsNullOrEmpty(settings.TaskName) Then
                    ImportRadioButton.Checked = _deleteRuleSettings.ImportIfRuleSatisfied
                    DontImportRadioButton.Checked = Not _deleteRuleSettings.ImportIfRuleSatisfied
                Else
                    ImportRadioButton.Checked = True
                End If
                RulesList.Items.Clear()
                If _taskSettings.deleteRules.Count = 0 Then
                    OrToFilterButton.Enabled = False
                    InvalidateFilterOperators(False)
                Else
                    Dim updateRules As Integer = 0
                    For Each rule As DeleteRules In _taskSettings.deleteRules
                        RulesList.Items.Add(New RuleInfo(rule.DisplayRule, rule.InternalRule))
                        updateRules += 1
                    Next
                    AndToFilterButton.Text = Constants.ContextAnd
                    OrToFilterButton.Enabled = True
                    InvalidateFilterOperators(True)
                End If

            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(UpdateConditionsDialog).Name, "LoadRules()", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both connective buttons. A rule is added only if the field, operator and value pass
    ''' ValidateControls, whose untyped result is converted with CBool.
    ''' </summary>
    Private Sub FilterButtonAction(ByVal sender As Object, ByVal e As System.EventArgs) Handles AndToFilterButton.Click, OrToFilterButton.Click
        If CBool(ValidateControls()) Then
            If sender Is AndToFilterButton Then
                AddFilterwith(Constants.ContextAnd)
            ElseIf sender Is OrToFilterButton Then
                AddFilterwith(Constants.ContextOr)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dispatches the bracket, delete and clear buttons by comparing sender. Clear All empties the
    ''' list and resets the buttons to the same state RemoveSelectedItem leaves after the last rule
    ''' is deleted.
    ''' </summary>
    Private Sub BracketButtonAction(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenBracketButton.Click, CloseBracketButton.Click, DeleteOpenBracketButton.Click, DeleteCloseBracketButton.Click, DeleteRuleButton.Click, ClearAllButton.Click
        If sender Is OpenBracketButton Then
            AddLeftRightParan(True)
        ElseIf sender Is CloseBracketButton Then
            AddLeftRightParan(False)
        ElseIf sender Is DeleteOpenBracketButton Then
            RemoveLeftRightParan(True)
        ElseIf sender Is DeleteCloseBracketButton Then
            RemoveLeftRightParan(False)
        ElseIf sender Is DeleteRuleButton Then
            RemoveSelectedItem()
        ElseIf sender Is ClearAllButton Then
            RulesList.Items.Clear()
            AndToFilterButton.Text = Constants.ContextOpenBracketASText
            OrToFilterButton.Enabled = False
            InvalidateFilterOperators(False)
        End If
    End Sub

    Private Sub ImportRadioButtonAction(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportRadioButton.CheckedChanged, DontImportRadioButton.CheckedChanged

    End Sub

    Private Sub ApplyRadioButtonAction(ByVal sender As Object, ByVal e As System.EventArgs)
        InvalidateImportConditions(True)
    End Sub

#Region "Validate rules"

    ''' <summary>
    ''' Checks bracket balance across the rules in list order, using the internal strings. Running
    ''' totals of open and close brackets are kept, and the scan stops as soon as closes outnumber
    ''' opens, so a close before its open fails. Example: rules with (2 open, 1 close) then (0 open,
    ''' 1 close) end at 2 and 2 and pass; a first rule with one close and no open stops at 0 and 1
    ''' and fails. An empty list passes.
    ''' </summary>
    Private Function ValidateCriteria() As Boolean
        Dim openBracketCount As Integer = 0
        Dim closeBracketCount As Integer = 0
        Dim hasCriteria As Boolean = False
        Try
            For Each ruleInfo As RuleInfo In RulesList.Items
                ' Every occurrence in the internal text is counted, including any inside typed
                ' values.
                openBracketCount += Occurrence(ruleInfo.InternalRule, Constants.ContextOpenBracket)
                closeBracketCount += Occurrence(ruleInfo.InternalRule, Constants.ContextCloseBracket)
                If closeBracketCount > openBracketCount Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(UpdateConditionsDialog).Name, DisplayText.Validation, ex.Message)
        Finally
            ' The Finally sets the result even after an exception, using whatever counts had been
            ' reached.
            hasCriteria = openBracketCount = closeBracketCount
        End Try

        Return hasCriteria
    End Function

    ''' <summary>
    ''' Counts occurrences of keyword in source. Each new search starts one character after the
    ''' previous match, so overlapping matches count too: "aaa" with keyword "aa" gives 2. The loop
    ''' runs once more than the number of matches and ends when IndexOf returns -1, hence the final
    ''' decrement. Example: "abab" with keyword "ab" finds 0, then 2, then -1, which is three passes
    ''' and a result of 2.
    ''' </summary>
    Public Function Occurrence(ByVal source As String, ByVal keyword As String) As Integer
        Try
            Dim occurs As Integer = 0
            Dim index As Integer = -1
            Do
                index = source.IndexOf(keyword, index + 1)
                occurs += 1
            Loop While index <> -1
            occurs = occurs - 1
            Return occurs
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(UpdateConditionsDialog).Name, DisplayText.Occurrence, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' OKButton_Click calls this in place of the form's own Validate. The base validation of the
    ''' form's controls runs first, and only if it passes is the rule list checked for balanced
    ''' brackets. An unbalanced list shows a warning and returns False, which keeps the dialog open
    ''' and leaves the task settings unsaved.
    ''' </summary>
    Overloads Function Validate() As Boolean
        Dim validated As Boolean = False
        Try
            If Not MyBase.Validate() Then
                Return False
            Else
                If ValidateCriteria() Then
                    validated = True
                Else
                    MessageBox.Show(Warnings.InvalidBrackets, Warnings.InvalidSort, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    validated = False
                End If
            End If
        Catch ex As Exception
            validated = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(UpdateConditionsDialog).Name, DisplayText.Validation, ex.Message)
        End Try
        Return validated
    End Function

#End Region

    ''' <summary>
    ''' Checks the inputs before a rule is added. It stops at the first problem, tells the user, and
    ''' focuses the control that needs attention. A field and an operator must be chosen, and for a
    ''' numeric field the value must parse as an Integer unless the operator is Blank or Not blank.
    ''' Example: 12 passes, while 1.5 or an empty box fails. Non-numeric fields accept any value,
    ''' including an empty one. It has no declared return type, so it returns an Object.
    ''' </summary>
    Private Function ValidateControls()
        Dim _fieldinfo As FieldInfo = Nothing
        Dim result As Boolean = False
        Dim fieldValue As Integer = 0
        Try
            ' If no FieldInfo is selected, _fieldinfo is Nothing and the numeric check below is
            ' skipped.
            _fieldinfo = DirectCast(gcbFieldcombo.SelectedItem, FieldInfo)
            If gcbFieldcombo.Text.Trim = String.Empty Then
                MessageBox.Show(Warnings.Field, Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If gcbFieldcombo.CanFocus Then gcbFieldcombo.Focus()
                result = False
            ElseIf OperatorCombo.Text.Trim = String.Empty Then
                MessageBox.Show(Warnings.Operator, Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If OperatorCombo.CanFocus Then OperatorCombo.Focus()
                result = False
            ElseIf (_fieldinfo IsNot Nothing AndAlso _fieldinfo.IsNumericField) Then
                If OperatorCombo.Text.Trim = OperatorText.Blank Or OperatorCombo.Text.Trim = OperatorText.Notblank Then
                    result = True
                ElseIf Not Integer.TryParse(ValueText.Text, fieldValue) Then
                    MessageBox.Show(Warnings.InvalidNumericValue, Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If ValueText.CanFocus Then ValueText.Focus()
                    result = False
                Else
                    result = True
                End If
            Else
                result = True
            End If
        Catch ex As Exception
            result = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(UpdateConditionsDialog).Name, DisplayText.ControlValidation, ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Builds one rule from the current field, operator and value and appends it to the list. The
    ''' connective is kept only when the list already has rules, so the first rule never starts with
    ''' And or Or. The display string uses the field's ToString and the typed text, and the internal
    ''' string uses the field's InternalName. The Finally re-enables the rule editing buttons even
    ''' if building the rule failed.
    ''' </summary>
    Private Sub AddFilterwith(ByVal strAndOr As String)
        Try
            Dim displayString As String
            Dim internalString As String
            strAndOr = CStr(IIf(RulesList.Items.Count > 0, strAndOr, ""))
            Dim fieldInfo As FieldInfo = DirectCast(gcbFieldcombo.SelectedItem, FieldInfo)
            Dim displayValueString As String
            ' The value comes from whichever input is visible, so the visibility set by the combo
            ' handlers decides between the text box and the date picker's text.
            If ValueText.Visible = True Then displayValueString = ValueText.Text Else displayValueString = ValueDate.Text
            ' Blank and Not blank carry no value, only the field and the operator text.
            If OperatorCombo.Text = OperatorText.Blank OrElse OperatorCombo.Text = OperatorText.Notblank Then
                internalString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.InternalName & Constants.ContextRightBrackets & OperatorCombo.Text
                displayString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.ToString() & Constants.ContextRightBrackets & OperatorCombo.Text
            ElseIf OperatorCombo.Text = OperatorText.Begins Then
                internalString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.InternalName & Constants.ContextContains & StringFormat.Quotes(displayValueString & Constants.WildChar)
                displayString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.ToString & Constants.ContextRightBrackets & OperatorCombo.Text & Constants.ContextSingleQuote & StringFormat.Quotes(displayValueString)
            ElseIf OperatorCombo.Text = OperatorText.Ends Then
                internalString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.InternalName & Constants.ContextContains & StringFormat.Quotes(Constants.WildChar & displayValueString)
                displayString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.ToString & Constants.ContextRightBrackets & OperatorCombo.Text & Constants.ContextSingleQuote & StringFormat.Quotes(displayValueString)
            ElseIf OperatorCombo.Text = OperatorText.NotContains Then
                internalString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.InternalName & Constants.ContextEvos & StringFormat.Quotes(displayValueString & Constants.WildChar)
                displayString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.ToString & Constants.ContextRightBrackets & OperatorCombo.Text & Constants.ContextSingleQuote & StringFormat.Quotes(displayValueString)
            ElseIf OperatorCombo.Text = OperatorText.NotEvos Then
                internalString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.InternalName & Constants.ContextEvos & StringFormat.Quotes(Constants.WildChar & displayValueString)
                displayString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.ToString & Constants.ContextRightBrackets & OperatorCombo.Text & Constants.ContextSingleQuote & StringFormat.Quotes(displayValueString)
            ElseIf OperatorCombo.Text = OperatorText.Contains Then
                internalString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.InternalName & Constants.ContextContains & StringFormat.Quotes(Constants.WildChar & displayValueString & Constants.WildChar)
                displayString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.ToString & Constants.ContextRightBrackets & OperatorCombo.Text & Constants.ContextSingleQuote & StringFormat.Quotes(displayValueString)
            ElseIf OperatorCombo.Text = Constants.UrlMapping Then
                internalString = strAndOr & Constants.WebLink & fieldInfo.InternalName & Constants.ContextContains & StringFormat.Quotes(Constants.WebLinkUrlLike & displayValueString & Constants.WebLinkDescSingleQuote) _
                                & Constants.WebLinkOr & fieldInfo.InternalName & Constants.WebLinkUrlDescription & StringFormat.Quotes(displayValueString) _
                                & Constants.WebLinkAnd & fieldInfo.InternalName & Constants.ContextContains & StringFormat.Quotes(Constants.WildChar & displayValueString & Constants.WildChar) _
                                & Constants.ContextCloseBracket
                displayString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.ToString() & Constants.ContextRightBrackets & OperatorCombo.Text & Constants.ContextSingleQuote & StringFormat.Quotes(displayValueString)
            Else
                Dim parsedDate As DateTime = DateTime.MinValue
                ' A date field's value that parses as a date is stored in
                ' Constants.ISO8601DateFormat, while the display keeps the typed text. The text
                ' and quoting branches below apply to every other value.
                If (fieldInfo.FieldType = FieldType.DateTime OrElse fieldInfo.FieldType = FieldType.DisplayDateTime) AndAlso DateTime.TryParse(displayValueString, parsedDate) Then
                    internalString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.InternalName & Constants.ContextRightBrackets & OperatorCombo.Text & Constants.ContextStartQuote & parsedDate.ToString(Constants.ISO8601DateFormat) & Constants.ContextEndQuote
                    displayString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.ToString & Constants.ContextRightBrackets & OperatorCombo.Text & Constants.ContextStartQuote & displayValueString & Constants.ContextEndQuote
                ElseIf fieldInfo.FieldName = DisplayText.Name Or fieldInfo.FieldType = FieldType.SingleLineText Or fieldInfo.FieldType = ContentTypeText.RichText Then
                    internalString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.InternalName & Constants.ContextRightBrackets & OperatorCombo.Text & Constants.ContextSingleQuote & displayValueString
                    displayString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.ToString & Constants.ContextRightBrackets & OperatorCombo.Text & Constants.ContextSingleQuote & displayValueString
                Else
                    internalString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.InternalName & Constants.ContextRightBrackets & OperatorCombo.Text & Constants.ContextSingleQuote & StringFormat.Quotes(displayValueString)
                    displayString = strAndOr & Constants.ContextLeftBrackets & fieldInfo.ToString & Constants.ContextRightBrackets & OperatorCombo.Text & Constants.ContextSingleQuote & StringFormat.Quotes(displayValueString)
                End If
            End If
            ' Rules are appended, so the list order is the order in which rules were added.
            Dim ruleInfo As New RuleInfo(displayString, internalString)
            RulesList.Items.Add(ruleInfo)
            AndToFilterButton.Text = Constants.ContextAnd
            OrToFilterButton.Enabled = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(UpdateConditionsDialog).Name, DisplayText.AddFilters, ex.Message)
        Finally
            InvalidateFilterOperators()
        End Try
    End Sub

    ''' <summary>
    ''' Adds an open bracket to the selected rule, or a close bracket at its end, editing the
    ''' display and internal strings the same way so they stay in step. On the first rule, which has
    ''' no connective, the open bracket goes at the very start. On later rules it is inserted after
    ''' the first four characters, the span the code treats as the leading connective. Repeated
    ''' clicks nest brackets, and ValidateCriteria later counts them.
    ''' </summary>
    Private Sub AddLeftRightParan(ByVal operateLeftParan As Boolean)
        Try
            Dim selectedIndex As Integer = RulesList.SelectedIndex
            Dim currentRule As RuleInfo = DirectCast(RulesList.Items(selectedIndex), RuleInfo)
            If RulesList.Items.Count > 0 And selectedIndex >= 0 Then
                Dim displayString As String = currentRule.DisplayRule
                Dim internalString As String = currentRule.InternalRule
                If operateLeftParan Then
                    If selectedIndex = 0 Then
                        displayString = Constants.ContextOpenBracket & displayString
                        internalString = Constants.ContextOpenBracket & internalString
                    Else
                        displayString = displayString.Substring(0, 4) & Constants.ContextOpenBracket & displayString.Substring(4)
                        internalString = internalString.Substring(0, 4) & Constants.ContextOpenBracket & internalString.Substring(4)
                    End If
                Else
                    displayString = displayString & Constants.ContextCloseBracket
                    internalString = internalString & Constants.ContextCloseBracket
                End If
                currentRule.DisplayRule = displayString
                currentRule.InternalRule = internalString
                ' Assigning the item back makes the list box redraw it with the new text.
                RulesList.Items(selectedIndex) = currentRule
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(UpdateConditionsDialog).Name, DisplayText.OperatorSelectedIndexChanged, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Undoes AddLeftRightParan on the selected rule, removing a bracket only where that method
    ''' puts one: the first character of the first rule, the character at index 4 of a later rule,
    ''' or the last character. Only the internal string is tested. The same position is then removed
    ''' from the display string, which relies on both strings having been edited together.
    ''' </summary>
    Private Sub RemoveLeftRightParan(ByVal operateLeftParan As Boolean)
        Try
            Dim selectedIndex As Integer = RulesList.SelectedIndex
            Dim currentRule As RuleInfo = DirectCast(RulesList.Items(selectedIndex), RuleInfo)
            If RulesList.Items.Count > 0 And selectedIndex >= 0 Then
                Dim displayString As String = currentRule.DisplayRule
                Dim internalString As String = currentRule.InternalRule
                If operateLeftParan Then
                    If selectedIndex = 0 Then
                        If internalString.StartsWith(Constants.ContextOpenBracket) Then
                            displayString = displayString.Substring(1)
                            internalString = internalString.Substring(1)
                        End If
                    Else
                        ' IndexOf with start 4 and count 1 looks only at the single character at
                        ' index 4, so brackets elsewhere in the rule are left alone.
                        If internalString.IndexOf(Constants.ContextOpenBracket, 4, 1) <> -1 Then
                            displayString = displayString.Substring(0, 4) & displayString.Substring(5)
                            internalString = internalString.Substring(0, 4) & internalString.Substring(5)
                        End If
                    End If
                Else
                    If internalString.EndsWith(Constants.ContextCloseBracket) Then
                        displayString = displayString.Substring(0, displayString.Length - 1)
                        internalString = internalString.Substring(0, internalString.Length - 1)
                    End If
                End If
                currentRule.DisplayRule = displayString
                currentRule.InternalRule = internalString
                RulesList.Items(selectedIndex) = currentRule
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(UpdateConditionsDialog).Name, DisplayText.OperatorSelectedIndexChanged, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected rule, then strips a leading And or Or from whatever rule is now first.
    ''' This keeps the head of the list in the same connective-free form that AddFilterwith gives a
    ''' first rule. The first rule is then selected so the bracket buttons have a target. When
    ''' nothing remains, the buttons return to the empty-list state that Clear All also sets.
    ''' </summary>
    Private Sub RemoveSelectedItem()
        Try
            Dim selectedItemIndex As Integer = RulesList.SelectedIndex
            If selectedItemIndex <> -1 Then
                RulesList.Items.RemoveAt(selectedItemIndex)
            End If
            If RulesList.Items.Count > 0 Then
                Dim currentRule As RuleInfo = DirectCast(RulesList.Items(0), RuleInfo)
                ' Four characters are removed from both strings, the same prefix span
                ' AddLeftRightParan skips over; only the internal string is tested.
                If currentRule.InternalRule.StartsWith(Constants.ContextAnd) Then
                    currentRule.InternalRule = currentRule.InternalRule.Substring(4)
                    currentRule.DisplayRule = currentRule.DisplayRule.Substring(4)
                ElseIf currentRule.InternalRule.StartsWith(Constants.ContextOr) Then
                    currentRule.InternalRule = currentRule.InternalRule.Substring(4)
                    currentRule.DisplayRule = currentRule.DisplayRule.Substring(4)
                End If
                RulesList.Items(0) = currentRule
                RulesList.SelectedIndex = 0
                InvalidateFilterOperators()
            Else
                AndToFilterButton.Text = Constants.ContextOpenBracketASText
                OrToFilterButton.Enabled = False
                InvalidateFilterOperators(False)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(UpdateConditionsDialog).Name, DisplayText.RemoveItem, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Re-evaluates whether a value input is needed each time the user commits an operator choice.
    ''' </summary>
    Private Sub OperatorCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperatorCombo.SelectionChangeCommitted
        InvalidateValueText()
    End Sub

    ''' <summary>
    ''' Adapts the operator list and the value input to the chosen field. A field whose lowercased
    ''' name matches DateTime1 or DateTime2, or whose type is DateTime, gets the date picker with
    ''' relational, range and blank operators. A field named Choice, or of single line text type,
    ''' gets the same operators with a text box. Choice, MultiChoice and rich text fields get only
    ''' URL mapping, and every other field gets range, text-match and blank operators.
    ''' </summary>
    Private Sub gcbFieldcombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles gcbFieldcombo.SelectionChangeCommitted
        Dim _fieldinfo As FieldInfo = DirectCast(gcbFieldcombo.SelectedItem, FieldInfo)
        Dim fieldName As String = _fieldinfo.FieldName.ToLower
        If fieldName = DisplayText.DateTime1 OrElse fieldName = DisplayText.DateTime2 OrElse _fieldinfo.FieldType = FieldType.DateTime Then
            LoadOperators(False, True, False)
            ValueText.Visible = False
            ValueCombo.Visible = False
            ValueDate.Visible = True
            Label3.Text = ControlTexts.FilterTo
        ElseIf fieldName = DisplayText.Choice OrElse _fieldinfo.FieldType = FieldType.SingleLineText Then
            LoadOperators(False, True, False)
            ValueDate.Visible = False
            ValueCombo.Visible = False
            ValueText.Visible = True
            ' The label reads UrlLinkTo only for the field named Choice; every other branch uses
            ' FilterTo.
            If fieldName = DisplayText.Choice Then
                Label3.Text = ControlTexts.UrlLinkTo
            Else
                Label3.Text = ControlTexts.FilterTo
            End If
            ValueText.Text = ""
        ElseIf _fieldinfo.FieldType = FieldType.Choice Or _fieldinfo.FieldType = FieldTypes.MultiChoice Then
            LoadOperators(False, False, True)
            ValueDate.Visible = False
            ValueCombo.Visible = False
            ValueText.Visible = True
            Label3.Text = ControlTexts.FilterTo
            ValueText.Text = ""
        Else
            If _fieldinfo.IsRichText Then
                LoadOperators(False, False, True)
            Else
                LoadOperators(True, False, False)
            End If
            ValueDate.Visible = False
            ValueCombo.Visible = False
            ValueText.Visible = True
            Label3.Text = ControlTexts.FilterTo
            ValueText.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Sets which value input is visible whenever the operator index changes. ActionBlank shows an
    ''' emptied ValueCombo; otherwise DateTime fields show the date picker and all other fields show
    ''' the text box. AddFilterwith reads the text box when it is visible and the date picker
    ''' otherwise, so this choice decides which value ends up in the rule.
    ''' </summary>
    Private Sub OperatorCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OperatorCombo.SelectedIndexChanged
        Try
            'added for removing blanks
            If OperatorCombo.Text = Constants.ActionBlank Then
                ValueCombo.Items.Clear()
                ValueCombo.Visible = True
                ValueText.Visible = False
                ValueDate.Visible = False
            Else
                Dim currentItem As FieldInfo = DirectCast(gcbFieldcombo.SelectedItem, FieldInfo)
                ' With no field chosen, visibility is left unchanged and only the combo items are
                ' cleared.
                If currentItem IsNot Nothing Then
                    If currentItem.FieldType = FieldType.DateTime Then
                        ValueText.Visible = False
                        ValueCombo.Visible = False
                        ValueDate.Visible = True
                    Else
                        ValueDate.Visible = False
                        ValueCombo.Visible = False
                        ValueText.Visible = True
                    End If
                End If
                ValueCombo.Items.Clear()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(GetType(UpdateConditionsDialog).Name, DisplayText.OperatorSelectedIndexChanged, ex.Message)
        End Try
    End Sub

#Region "Save/Cancel"

    ''' <summary>
    ''' Closes without calling Save, so the task settings keep the rules they held when the dialog
    ''' opened.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Save runs only after Validate passes, and the dialog closes right after; a failed validation
    ''' leaves it open for correction.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click
        If Me.Validate Then
            Save()
            Me.Close()
        End If
    End Sub

#End Region

#Region "Form activate"

    ''' <summary>
    ''' Loading starts from Shown, which fires after the form is first displayed, so the status
    ''' updater can report progress on a visible form. The work itself runs in
    ''' processStatusUpdater_ProcessStart under Constants.LoadDialogProcess.
    ''' </summary>
    Private Sub UpdateConditionsDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        processStatusUpdater.StartProcess(Me, Constants.LoadDialogProcess, Nothing)
    End Sub

    ''' <summary>
    ''' Carries out the named process raised by the status updater. The refresh process disposes the
    ''' current connected list and opens a new RequestManager with the destination site's
    ''' authentication and provider. It then makes sure the temp folder exists and fetches the web
    ''' and then the remote object. The load process fills the dialog. Errors are logged, and the
    ''' Finally always turns the marquee off.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Windows.Application.UI.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Try
            Select Case e.ProcessName
                Case Constants.RefreshListProcess
                    processStatusUpdater.MarqueeStyle = True
                    processStatusUpdater.OnProcessStatusUpdate("Opening Dialog...")
                    If _connectedList IsNot Nothing Then
                        ' The URL is read before Dispose because the object is released and set to
                        ' Nothing right after.
                        _listURL = _connectedList.ListSPUrl
                        _connectedList.Dispose()
                        _connectedList = Nothing
                    End If
                    _remoteObject = Nothing
                    Dim switchMessage As String = ""
                    _requestManager = New RequestManager(_credentials, RequestParityProvider.GetRequestParity(), _taskSettings.DestinationSite.Authentication, _taskSettings.DestinationSite.Provider)

                    ' The request manager is given this folder as its local storage, so the folder
                    ' is created first if it is missing.
                    If Not Directory.Exists(TaskManager.TempFolderPath) Then
                        Directory.CreateDirectory(TaskManager.TempFolderPath)
                    End If
                    _requestManager.LocalTempStoragePath = TaskManager.TempFolderPath
                    _destinationWeb = _requestManager.GetOfficialWebWithFileSize(_listURL, switchMessage)
                    If _destinationWeb IsNot Nothing Then
                        ' An unnamed task is treated as new, so the list's URL is used; a named
                        ' task uses TargetLibraryUrl from its destination site.
                        If String.IsNullOrEmpty(_taskSettings.TaskName) Then
                            _remoteObject = _destinationWeb.GetRemoteObject(_listURL, _objectType)
                        Else
                            _remoteObject = _destinationWeb.GetRemoteObject(_taskSettings.DestinationSite.TargetLibraryUrl, _objectType)
                        End If
                    End If
                    ' If the fetched object is not a list, _connectedList stays Nothing, and the
                    ' field combo then offers only the built-in and fixed entries.
                    If _objectType = RemoteObjectType.ListObject Then
                        _connectedList = CType(_remoteObject, ConnectedList)
                    End If
                Case Constants.LoadDialogProcess
                    processStatusUpdater.MarqueeStyle = True
                    processStatusUpdater.OnProcessStatusUpdate("Loading Dialog...")
                    Load()
            End Select
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Name, ProcessText.LoadDialogProcess, ex.Message)
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Starts the refresh process, then rebuilds the field combo from whatever _connectedList holds
    ''' once StartProcess returns.
    ''' </summary>
    Private Sub RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click
        processStatusUpdater.StartProcess(Me, Constants.RefreshListProcess, Nothing)
        GroupingComboInitialization()
    End Sub

End Class
End Namespace
