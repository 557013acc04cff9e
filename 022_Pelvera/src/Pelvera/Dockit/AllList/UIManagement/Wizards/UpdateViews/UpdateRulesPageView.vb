' Implements a task-wizard page where the user builds an ordered list of update conditions and
' stores them in the task settings. Each condition is made of a field, an operator, a value, an
' And/Or connective and optional brackets. Load fills the grouped field combo, the operator list
' and the rule list from TaskSettings, in that order. Field and operator selection events then
' reshape the operator choices and switch between text, combo and date value inputs. Each added
' row keeps a display string and an internal string, or a sub-rule object for user-defined fields.
' Validate checks row count, sub-rule field types and bracket balance, and Save then rewrites
' TaskSettings.metadataRules from the list.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Extensions
Imports Pelvera.DMS.MetadataFilterControl.FilterBuilder
Imports Pelvera.DMS.MetadataFilterControl
Imports Pelvera.DMS
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Dockit.AllList.UIManagement.Wizards
Imports System.Collections.ObjectModel
Imports Pelvera.Windows.Application.Logging
Imports System.Globalization
Imports StringFormat = Pelvera.Windows.Application.Text.StringFormat

Namespace Pelvera.Dockit.AllList.UIManagement.Wizards.UpdateViews

    ''' <summary>
    ''' Wizard page view whose only link to the other pages is _taskSettings. Load reads the saved
    ''' rule settings from it and Save writes the edited rules back to it.
    ''' </summary>
    Friend Class UpdateRulesPageView
        Inherits FormView
        Implements IWizardViewTransition

#Region "Private Members"
        ''' <summary>
        ''' Settings object passed in by the wizard. Its UpdateRuleSettings and metadataRules are
        ''' both the source read by Load and LoadRules and the target written by Save.
        ''' </summary>
        Private _taskSettings As TaskSettings
        ''' <summary>
        ''' Taken from _taskSettings.UpdateRuleSettings in LoadRules and Save. It carries the Apply
        ''' and Import radio choices.
        ''' </summary>
        Private _metadataRuleSettings As MetadataRuleSettings
        ''' <summary>
        ''' Working reference to the saved rule list, fetched from _taskSettings in Save and in
        ''' ValidateFieldType before use.
        ''' </summary>
        Private _metadataRules As List(Of UpdateRules)
        Private _startDate As Date
        Private _endDate As Date
        ''' <summary>
        ''' _isDate and dateString hold the outcome of the most recent IsDateValue call: the parse
        ''' result and either the short date text or the raw input.
        ''' </summary>
        Private _isDate As Boolean
        Private dateString As String
        Private Const SHAREPOINT As String = "SharePoint"
        Private Const METADATA_File As String = "Metadata File"
        ''TASK-4828
        Private _columnCollection As New ObservableCollection(Of RuleFieldInfo)
#End Region

#Region "Constructor"
        ''' <summary>
        ''' The settings are kept by reference for Load and Save. InitializeComponent runs after the
        ''' base constructor so the designer controls exist before any page method uses them.
        ''' </summary>
        Friend Sub New(ByVal viewName As String, ByVal settings As TaskSettings)
            MyBase.New(viewName)
            _taskSettings = settings
            ' Form View Initialization
            InitializeComponent()
        End Sub
#End Region
#Region "Method Overrides"
        ''' <summary>
        ''' Restores the page from _taskSettings each time the view loads. The Apply and Don't Apply
        ''' radios are set as exact opposites of ApplyImportCondition.
        ''' </summary>
        Public Overrides Sub Load()
            MyBase.Load()
            ImportLabel.Text = Resources.FieldMappingText
            ApplyRadioButton.Checked = _taskSettings.UpdateRuleSettings.ApplyImportCondition
            DontApplyRadioButton.Checked = Not _taskSettings.UpdateRuleSettings.ApplyImportCondition
            ' The field combo must be bound before LoadOperators runs, because LoadOperators reads
            ' gcbFieldcombo.SelectedItem and its FieldCategory to decide whether Contains, Empty
            ' and IsNull are offered.
            GroupingComboInitialization(_taskSettings)
            LoadOperators()
            LoadRules(_taskSettings)
        End Sub
        ''' <summary>
        ''' Writes the page back into _taskSettings. The saved rule list is cleared first, so it
        ''' ends up empty whenever Don't Apply is selected.
        ''' </summary>
        Public Overrides Sub Save()
            MyBase.Save()
            ' Set the TaskSettings settings
            _metadataRuleSettings = _taskSettings.UpdateRuleSettings
            ' Clearing before refilling keeps rows from an earlier Save from being duplicated when
            ' the page is saved again.
            _taskSettings.metadataRules.Clear()
            _metadataRules = _taskSettings.metadataRules
            _metadataRuleSettings.ApplyImportCondition = ApplyRadioButton.Checked
            _metadataRuleSettings.ImportIfRuleSatisfied = ImportRadioButton.Checked
            ' Each list row becomes an UpdateRules with the same display and internal text. Rows
            ' are added in list order, which matters because connectives and brackets live inside
            ' the strings themselves.
            If ApplyRadioButton.Checked Then
                For Each ruleInfo As RuleInfo In RulesList.Items
                    Dim updateRule As New UpdateRules(ruleInfo.DisplayRule, ruleInfo.InternalRule)
                    If (ruleInfo.SubRule IsNot Nothing) Then
                        ' The SubRuleInfo fields are copied one by one into MetadataSubRules.
                        ' LoadRules performs the reverse copy, so both sides must keep the same
                        ' field order and meaning.
                        updateRule.SubRules = New MetadataSubRules(ruleInfo.SubRule.DisplayName, ruleInfo.SubRule.InternalName, ruleInfo.SubRule.RuleOperator, ruleInfo.SubRule.Value, ruleInfo.SubRule.Type, ruleInfo.SubRule.Relation)
                    End If
                    _metadataRules.Add(updateRule)
                Next
            End If
        End Sub
#End Region

#Region "Private Methods"
        ''' <summary>
        ''' Enables or disables the bracket, delete-row and clear-all buttons together. Callers pass
        ''' False whenever the rule list becomes empty, since those buttons only act on existing
        ''' rows.
        ''' </summary>
        Private Sub InvalidateFilterOperators(Optional ByVal enabled As Boolean = True)
            OpenBracketButton.Enabled = enabled
            CloseBracketButton.Enabled = enabled
            DeleteOpenBracketButton.Enabled = enabled
            DeleteCloseBracketButton.Enabled = enabled
            DeleteRuleButton.Enabled = enabled
            ClearAllButton.Enabled = enabled
        End Sub

        ''' <summary>
        ''' Enables the whole rules panel only while Apply is selected, so the conditions cannot be
        ''' edited when they will not be saved.
        ''' </summary>
        Private Sub InvalidateImportConditions(Optional ByVal enabled As Boolean = True)
            RulesPanel.Enabled = enabled
        End Sub

        ''' <summary>
        ''' The value inputs are disabled for the Empty and IsNull operators. AddFilterwith builds
        ''' those two rule forms without any value text.
        ''' </summary>
        Private Sub InvalidateValueText()
            Dim isEnabled As Boolean = (Not OperatorCombo.Text = Resources.EmptyText AndAlso Not OperatorCombo.Text = Resources.IsNullOperator)
            ValueText.Enabled = isEnabled
            ValueDate.Enabled = isEnabled
        End Sub
        'TASK-4828 Code Review Defect 10 - Grouping combo not load properly for poor network
        Private Function GroupingComboInitialization(settings As TaskSettings)
            ' The first try block builds the field list and the second binds it. A failure while
            ' reading the lookup table is only logged, and the combo is still bound to whatever
            ' entries were added before the failure.
            Try
                _columnCollection.Clear()
                ' A blank first entry with the UserDefinedFields origin is always present. With no
                ' metadata file or no content table it is the only entry in the combo.
                _columnCollection.Add(New RuleFieldInfo("", "", "", "", FieldComeFrom.UserDefinedFields))
                ' Field entries are listed only when the lookup has a metadata file name and a
                ' loaded content table. Each table column becomes an entry grouped under
                ' MetadataFile.
                If settings.Lookup.MetadataFile <> "" AndAlso settings.Lookup.ContentTable IsNot Nothing Then
                    For Each col As DataColumn In settings.Lookup.ContentTable.Columns
                        _columnCollection.Add(New RuleFieldInfo(col.ColumnName, MetadataFile, col.ColumnName, Resources.Singleline, FieldComeFrom.MetadataFile))
                    Next
                    ' System field entries are grouped under CommonText. LoadOperators and
                    ' OperatorCombo_SelectedIndexChanged test this category together with the
                    ' field name to pick operators and value inputs.
                    _columnCollection.Add(New RuleFieldInfo(FileName, CommonText, FileName, Resources.Singleline, FieldComeFrom.SharePointSystemFields))
                    _columnCollection.Add(New RuleFieldInfo(ModifiedBy, CommonText, ModifiedBy, DateAndTimeType, FieldComeFrom.SharePointSystemFields))
                    _columnCollection.Add(New RuleFieldInfo(FolderPath, CommonText, FolderPath, DateAndTimeType, FieldComeFrom.SharePointSystemFields))
                    _columnCollection.Add(New RuleFieldInfo(MetadataConstants.CreatedByField, CommonText, MetadataConstants.CreatedByField, Resources.Singleline, FieldComeFrom.SharePointSystemFields))
                    _columnCollection.Add(New RuleFieldInfo(MetadataConstants.CreatedField, CommonText, MetadataConstants.CreatedField, Resources.Singleline, FieldComeFrom.SharePointSystemFields))
                    _columnCollection.Add(New RuleFieldInfo(Modified, CommonText, Modified, TextType, FieldComeFrom.SharePointSystemFields))
                    _columnCollection.Add(New RuleFieldInfo(MetadataConstants.ModifiedByField, CommonText, MetadataConstants.ModifiedByField, Resources.Singleline, FieldComeFrom.SharePointSystemFields))
                    _columnCollection.Add(New RuleFieldInfo(ContentTypeColumn, CommonText, ContentTypeColumn, Resources.Singleline, FieldComeFrom.SharePointSystemFields))
                    _columnCollection.Add(New RuleFieldInfo(UpdatedStatusColumn, CommonText, UpdatedStatusColumn, Resources.Singleline, FieldComeFrom.SharePointSystemFields))
                    _columnCollection.Add(New RuleFieldInfo(UpdatedOn, CommonText, UpdatedOn, Resources.Singleline, FieldComeFrom.SharePointSystemFields))
                    _columnCollection.Add(New RuleFieldInfo(ContentType, CommonText, ContentType, Resources.Singleline, FieldComeFrom.SharePointSystemFields))
                    _columnCollection.Add(New RuleFieldInfo(UpdatedStatus, CommonText, UpdatedStatus, Resources.Singleline, FieldComeFrom.SharePointSystemFields))

                    ' User-defined fields are added with an empty internal name. That empty name
                    ' is what makes AddFilterwith store such a row as a sub-rule instead of an
                    ' internal rule string.
                    For Each field As FieldNameCollection In settings.FieldNameCollection
                        If Not String.IsNullOrEmpty(field.DisplayName) Then
                            _columnCollection.Add(New RuleFieldInfo(field.DisplayName, CommonText, "", field.FieldType, FieldComeFrom.UserDefinedFields))
                        End If
                    Next
                End If
            Catch ex As Exception
                ' Errors are logged and not rethrown, so Load continues with a partially filled
                ' list.
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.TaskErrorCategory, Resources.ReadLookUpValuesText, ex.Message)
            End Try
            Try
                'TASK-4828 Code Review Defect 14 - Unable to open empty Update task in list view - Exception Handled
                gcbFieldcombo.ValueMember = Resources.Value
                gcbFieldcombo.DisplayMember = Resources.DisplayMember
                gcbFieldcombo.GroupMember = Resources.GroupMember
                ' Member names are set before DataSource, so the binding uses the value, display
                ' and group members from the start.
                gcbFieldcombo.DataSource = New BindingSource(_columnCollection, String.Empty)
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.TaskErrorCategory, Resources.ReadLookUpValuesText, New Object() {Resources.GroupingCombo, ex.Message})
            End Try
        End Function
        ''' <summary>
        ''' When isContainsRequired is True, only the multiline Contains operator is offered. When
        ''' isRelationalOperatorsRequired is False, &lt; and &gt; are dropped, but =, &lt;&gt;,
        ''' &lt;= and &gt;= are still offered.
        ''' </summary>
        Private Sub LoadOperators(Optional ByVal isLikeRequired As Boolean = True, Optional ByVal isRelationalOperatorsRequired As Boolean = True, Optional ByVal isContainsRequired As Boolean = False)
            ' Items are rebuilt from scratch on every call, which also drops any previous operator
            ' selection. The order of additions is the order shown to the user.
            OperatorCombo.Items.Clear()
            If Not isContainsRequired Then
                OperatorCombo.Items.Add(Resources.EqualToOperator)
                OperatorCombo.Items.Add(Resources.IsNotequalToOperator)
                If isRelationalOperatorsRequired Then
                    OperatorCombo.Items.Add(Resources.LessthanOperator)
                    OperatorCombo.Items.Add(Resources.GreaterthanOperator)
                End If
                OperatorCombo.Items.Add(Resources.LessthanAndEqualToOperator)
                OperatorCombo.Items.Add(Resources.GreaterthanAndEqualToOperator)

                ' Uses the field currently selected in the grouped combo. This is why Load binds
                ' the combo first and why the field selection handler calls this method after a
                ' field is chosen.
                Dim currentfield As RuleFieldInfo = gcbFieldcombo.SelectedItem

                ' The plain Contains operator is offered only for the FolderPath and ModifiedBy
                ' system fields. OperatorCombo_SelectedIndexChanged then fills the value combo
                ' with metadata file column names for it.
                If currentfield IsNot Nothing AndAlso currentfield.FieldFrom = FieldComeFrom.SharePointSystemFields AndAlso (currentfield.FieldName = FolderPath Or currentfield.FieldName = ModifiedBy) Then
                    OperatorCombo.Items.Add(Resources.ContainsOperator)
                End If
                ' The five pattern operators are added only when isLikeRequired is True.
                ' AddFilterwith turns them into like or not-like comparisons with
                ' Resources.Percentage placed before, after or around the value.
                If (isLikeRequired) Then
                    OperatorCombo.Items.Add(Resources.ContainsTextOperator)
                    OperatorCombo.Items.Add(Resources.StartsWithOperator)
                    OperatorCombo.Items.Add(Resources.EndsWithOperator)
                    OperatorCombo.Items.Add(Resources.DoesNotStartWithOperator)
                    OperatorCombo.Items.Add(Resources.DoesNotEndWithOperator)
                End If
                ''TASK-4828
                If gcbFieldcombo.Text <> ContentType And gcbFieldcombo.Text <> UpdatedStatus And currentfield.FieldCategory = CommonText Then
                    OperatorCombo.Items.Add(Resources.EmptyText)
                    OperatorCombo.Items.Add(Resources.IsNullOperator)
                End If
            Else
                ''TASK-4828
                OperatorCombo.Items.Add(Resources.MultilineContainsOperator)
            End If
        End Sub
        ''' <summary>
        ''' Rebuilds the radio state and the rule list from saved settings. For a task with no name
        ''' yet, Import is preselected regardless of the stored value.
        ''' </summary>
        Private Sub LoadRules(ByVal settings As TaskSettings)
            _metadataRuleSettings = settings.UpdateRuleSettings
            If Not String.IsNullOrEmpty(settings.TaskName) Then
                ImportRadioButton.Checked = _metadataRuleSettings.ImportIfRuleSatisfied
                DontImportRadioButton.Checked = Not _metadataRuleSettings.ImportIfRuleSatisfied
            Else
                ImportRadioButton.Checked = True
            End If

            RulesList.Items.Clear()
            ' With no saved rules the page stays in its empty state: Or is disabled and the
            ' bracket and delete buttons are off. Only And can start the first rule.
            If _taskSettings.metadataRules.Count = 0 Then
                OrToFilterButton.Enabled = False
                Me.InvalidateFilterOperators(False)
                Exit Sub
            End If
            Dim filters As Integer = 0
            ' Each saved rule becomes a RuleInfo with the same display and internal text. Its
            ' sub-rule, if present, is copied field by field into a SubRuleInfo.
            For Each updateRule As UpdateRules In _taskSettings.metadataRules
                Dim ruleInfo As New RuleInfo(updateRule.DisplayRule, updateRule.InternalRule)
                If (updateRule.SubRules IsNot Nothing) Then
                    ruleInfo.SubRule = New SubRuleInfo(updateRule.SubRules.DisplayName, updateRule.SubRules.InternalName, updateRule.SubRules.[Operator], updateRule.SubRules.Value, updateRule.SubRules.Type, updateRule.SubRules.Relation)
                End If
                RulesList.Items.Add(ruleInfo)
                filters += 1
            Next
            ' Once at least one row exists the first button reads as And and Or becomes available,
            ' matching the state AddFilterwith leaves behind.
            AndToFilterButton.Text = Resources.AndButtonText

            OrToFilterButton.Enabled = True
            Me.InvalidateFilterOperators(True)
        End Sub

        ''' <summary>
        ''' Adds a row only when ValidateControls accepts the field, operator and value. The clicked
        ''' button picks the connective, and IsDirty is set only when a row was actually attempted.
        ''' </summary>
        Private Sub FilterButtonAction(ByVal sender As Object, ByVal e As System.EventArgs) Handles AndToFilterButton.Click, OrToFilterButton.Click
            If ValidateControls() Then
                If sender Is AndToFilterButton Then
                    Me.AddFilterwith(Resources.AndText)
                ElseIf sender Is OrToFilterButton Then
                    Me.AddFilterwith(Resources.OrText)
                End If
                Me.IsDirty = True
            End If
        End Sub
        ''' <summary>
        ''' One handler serves all six list-editing buttons, dispatching on the sender. IsDirty is
        ''' set after any of them, even when the action changes nothing.
        ''' </summary>
        Private Sub BracketButtonAction(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenBracketButton.Click, CloseBracketButton.Click, DeleteOpenBracketButton.Click, DeleteCloseBracketButton.Click, DeleteRuleButton.Click, ClearAllButton.Click
            If sender Is OpenBracketButton Then
                Me.AddLeftRightParan(True)
            ElseIf sender Is CloseBracketButton Then
                Me.AddLeftRightParan(False)
            ElseIf sender Is DeleteOpenBracketButton Then
                Me.RemoveLeftRightParan(True)
            ElseIf sender Is DeleteCloseBracketButton Then
                Me.RemoveLeftRightParan(False)
            ElseIf sender Is DeleteRuleButton Then
                Me.RemoveSelectedItem()
            ElseIf sender Is ClearAllButton Then
                RulesList.Items.Clear()
                ' Clearing all rows restores the empty state that LoadRules sets up, with the
                ' first button relabelled with the Where text and Or disabled.
                AndToFilterButton.Text = Resources.WhereText
                OrToFilterButton.Enabled = False
                Me.InvalidateFilterOperators(False)
            End If
            Me.IsDirty = True
        End Sub
        ''' <summary>
        ''' Any change of the Import or Don't Import choice marks the page dirty so the wizard knows
        ''' Save has something to write.
        ''' </summary>
        Private Sub ImportRadioButtonAction(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportRadioButton.CheckedChanged, DontImportRadioButton.CheckedChanged
            Me.IsDirty = True
        End Sub
        ''' <summary>
        ''' CheckedChanged fires for both radios of the pair. The panel state always follows
        ''' ApplyRadioButton.Checked, whichever radio raised the event.
        ''' </summary>
        Private Sub ApplyRadioButtonAction(ByVal sender As Object, ByVal e As System.EventArgs) Handles DontApplyRadioButton.CheckedChanged, ApplyRadioButton.CheckedChanged
            Me.IsDirty = True
            Me.InvalidateImportConditions(ApplyRadioButton.Checked)
        End Sub

        'Validate Criteria
        Private Function ValidateCriteria() As Boolean
            ' Counts open and close brackets across the internal rules, row by row. For example,
            ' rows "(a" and "b)" give 1 and 1 and pass, while ")a" then "(b" stops after the first
            ' row with 0 open and 1 close and fails.
            Dim openbracket As Integer = 0
            Dim closebracket As Integer = 0
            Dim isValid As Boolean = False
            Try
                For Each ruleInfo As RuleInfo In RulesList.Items
                    openbracket += Occurrence(ruleInfo.InternalRule, Resources.BracketStartText)
                    closebracket += Occurrence(ruleInfo.InternalRule, Resources.BracketEndText)
                    ' Stopping as soon as closes outnumber opens leaves the two counts unequal, so
                    ' a close bracket that comes before its opener makes the criteria invalid.
                    If (closebracket > openbracket) Then
                        Exit For
                    End If
                Next
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.TaskErrorCategory, Resources.ValidateCriteria, ex.Message)
            Finally
                ' The result is set in Finally, so after a logged exception it still reflects the
                ' counts gathered up to the failing row.
                isValid = (openbracket = closebracket)
            End Try
            Return isValid
        End Function

        ''' <summary>
        ''' Counts occurrences of keyword in source by repeated IndexOf, starting one character past
        ''' the previous hit, so overlapping matches are counted too. For "((a" with "(", hits at 0
        ''' and 1 then -1 give three passes, and the final decrement returns 2.
        ''' </summary>
        Public Function Occurrence(ByVal source As String, ByVal keyword As String) As Integer
            Dim occur As Integer = 0
            Dim index As Integer = -1
            Do
                index = source.IndexOf(keyword, index + 1)
                occur += 1
            Loop While index <> -1
            ' The loop counts one extra pass for the final IndexOf that returns -1, and this
            ' decrement removes it. A source with no match therefore returns 0.
            occur -= 1
            Return occur
        End Function

        ''' <summary>
        ''' Returns True only when the base view validates and, if Apply is selected, the rule list
        ''' is non-empty, passes ValidateFieldType and has balanced brackets. With Don't Apply the
        ''' rules are not checked at all.
        ''' </summary>
        Public Overrides Function Validate() As Boolean
            Dim series As Boolean = False
            Try
                If Not MyBase.Validate() Then Return False
                ' The checks run in order: an empty list shows a message, a field type mismatch
                ' fails quietly here because ValidateFieldType shows its own message, and
                ' unbalanced brackets show the invalid-criteria message.
                If ApplyRadioButton.Checked Then
                    'TASK-12669 fix
                    If (0 = RulesList.Items.Count) Then
                        MessageBox.Show(Resources.AddCriteriaForEditTask, Resources.DockitText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        MyBase.ClearError()
                        series = False
                    ElseIf (ValidateFieldType()) Then
                        series = False
                    ElseIf (ValidateCriteria()) Then
                        series = True
                    Else
                        MessageBox.Show(Resources.FilterCriteriaInvalidText, Resources.DockitText, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        MyBase.ClearError()
                        series = False
                    End If
                Else
                    series = True
                End If
            Catch ex As Exception
                series = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.TaskErrorCategory, Resources.ValidateErrorText, ex.Message)
            End Try
            Return series
        End Function

        ''' <summary>
        ''' Compares each sub-rule in the list with the saved sub-rules of the same display name. A
        ''' different Type means the field's type changed since the rule was saved, so a message is
        ''' shown and True is returned.
        ''' </summary>
        Private Function ValidateFieldType() As Boolean
            Dim isErrorInMetadata As Boolean = False
            _metadataRules = _taskSettings.metadataRules
            'TASK-5595
            For Each ruleInfo As RuleInfo In RulesList.Items
                ' The rules are compared against _taskSettings.metadataRules as last saved, not
                ' against other rows in the list. A newly added sub-rule whose name matches no
                ' saved rule is not checked.
                For Each rules As UpdateRules In _metadataRules
                    If ((rules.SubRules IsNot Nothing) And (ruleInfo.SubRule IsNot Nothing)) Then
                        If (rules.SubRules.DisplayName = ruleInfo.SubRule.DisplayName) Then
                            If rules.SubRules.Type <> ruleInfo.SubRule.Type Then
                                isErrorInMetadata = True
                                ' The jump leaves only the inner loop. The outer loop goes on, so
                                ' each list row with a mismatch shows its own message.
                                MessageBox.Show(Resources.FieldTypeValueErrroText + ruleInfo.SubRule.DisplayName + Resources.ErrorAddText)
                                'TASK-11097
                                GoTo exitloop
                            End If
                        End If
                    End If
                Next
exitloop:
            Next
            Return isErrorInMetadata
        End Function
        ''' <summary>
        ''' Checks the inputs before a row is added. Field text and operator text must be non-blank;
        ''' the first failure shows a message, focuses the control if it can take focus and returns
        ''' False.
        ''' </summary>
        Private Function ValidateControls()
            Dim updateColumn As RuleFieldInfo = Nothing
            Dim value As Integer = 0
            Dim isValid As Boolean = False
            Try
                updateColumn = gcbFieldcombo.SelectedItem
                If gcbFieldcombo.Text.Trim = String.Empty Then
                    ShowErrorMessage(gcbFieldcombo, Resources.EmptyFieldNameError, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    If gcbFieldcombo.CanFocus Then
                        gcbFieldcombo.Focus()
                    End If
                    MyBase.ClearError()
                    isValid = False
                ElseIf OperatorCombo.Text.Trim = String.Empty Then
                    ShowErrorMessage(OperatorCombo, Resources.EmptyOperatorError, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    If OperatorCombo.CanFocus Then
                        OperatorCombo.Focus()
                    End If
                    MyBase.ClearError()
                    isValid = False
                ElseIf updateColumn IsNot Nothing Then
                    ' For fields of type TextType the value must parse as an Integer unless the
                    ' operator is Empty or IsNull. For example, "42" passes, while "4.2" or "abc"
                    ' shows IntegerRequiredText.
                    If updateColumn.FieldType = TextType Then
                        If OperatorCombo.Text.Trim() = Resources.EmptyText Or OperatorCombo.Text.Trim() = Resources.IsNullOperator Then
                            isValid = True
                        ElseIf Not Integer.TryParse(ValueText.Text, value) Then
                            ShowErrorMessage(ValueText, Resources.IntegerRequiredText, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            If ValueText.CanFocus Then
                                ValueText.Focus()
                            End If
                            MyBase.ClearError()
                            isValid = False
                        Else
                            isValid = True
                        End If
                    Else
                        isValid = True
                    End If
                Else
                    isValid = True
                End If
            Catch ex As Exception
                isValid = False
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.TaskErrorCategory, Resources.SubmitTestRunErrorText, ex.Message)
            End Try
            Return isValid
        End Function
        ''' <summary>
        ''' Builds one rule row from the selected field, the operator and the visible value control.
        ''' It produces a display string for the list and an internal string for the saved filter,
        ''' or a sub-rule instead of the internal string.
        ''' </summary>
        Private Sub AddFilterwith(ByVal strAndOr As String)
            Dim displayValue As String
            Dim internalValue As String
            Dim columnName As RuleFieldInfo
            Dim strValue As String
            Dim newRuleInfo As RuleInfo = Nothing
            Dim subRuleInfo As SubRuleInfo = Nothing

            Try
                ' The first row gets no connective, so whichever button adds it, the stored text
                ' starts directly with the field.
                strAndOr = IIf(RulesList.Items.Count > 0, strAndOr, "")
                columnName = gcbFieldcombo.SelectedItem
                ' The value comes from whichever input the selection handlers made visible: the
                ' text box, then the value combo, otherwise the date picker.
                If ValueText.Visible Then
                    strValue = ValueText.Text
                ElseIf ValueCombo.Visible Then
                    strValue = ValueCombo.Text
                Else
                    strValue = ValueDate.Text
                End If
                ' Only user-defined fields with no internal name get a sub-rule, which holds the
                ' field name, operator text, value, type and connective separately instead of as
                ' one filter string.
                If columnName.FieldFrom = FieldComeFrom.UserDefinedFields Then
                    subRuleInfo = Nothing
                    If String.IsNullOrEmpty(columnName.FieldInternalName) Then
                        subRuleInfo = New SubRuleInfo(columnName.FieldName, "", OperatorCombo.Text, strValue, columnName.FieldType, strAndOr)
                    End If
                End If
                ' Empty and IsNull rows carry no value, matching InvalidateValueText, which
                ' disables the value inputs for these operators.
                If OperatorCombo.Text = Resources.EmptyText OrElse OperatorCombo.Text = Resources.IsNullOperator Then
                    internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text

                    displayValue = strAndOr & Resources.WhiteSpace & columnName.ToString & Resources.OperatorWhiteSpace & OperatorCombo.Text
                ElseIf OperatorCombo.Text = Resources.StartsWithOperator Then
                    ' Pattern operators differ only in where Resources.Percentage goes. With value
                    ' abc, StartsWith quotes abc then Percentage, EndsWith quotes Percentage then
                    ' abc, and the Contains text operator puts Percentage on both sides. The
                    ' display string always shows the operator name and the plain quoted value.
                    internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.LikeOperator & StringFormat.Quotes(strValue & Resources.Percentage)

                    displayValue = strAndOr & Resources.WhiteSpace & columnName.ToString() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(strValue)

                ElseIf OperatorCombo.Text = Resources.EndsWithOperator Then
                    internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.LikeOperator & StringFormat.Quotes(Resources.Percentage & strValue)

                    displayValue = strAndOr & Resources.WhiteSpace & columnName.ToString() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(strValue)

                ElseIf OperatorCombo.Text = Resources.DoesNotStartWithOperator Then
                    ' The two negated pattern operators use Resources.NotLikeOperator with the
                    ' same Percentage placement as StartsWith and EndsWith.
                    internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.NotLikeOperator & StringFormat.Quotes(strValue & Resources.Percentage)

                    displayValue = strAndOr & Resources.WhiteSpace & columnName.ToString() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(strValue)

                ElseIf OperatorCombo.Text = Resources.DoesNotEndWithOperator Then
                    internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.NotLikeOperator & StringFormat.Quotes(Resources.Percentage & strValue)

                    displayValue = strAndOr & Resources.WhiteSpace & columnName.ToString() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(strValue)

                ElseIf OperatorCombo.Text = Resources.ContainsTextOperator Then
                    internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.LikeOperator & StringFormat.Quotes(Resources.Percentage & strValue & Resources.Percentage)

                    displayValue = strAndOr & Resources.WhiteSpace & columnName.ToString() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(strValue)

                ElseIf OperatorCombo.Text = Resources.MultilineContainsOperator Then
                    ' The multiline form combines a like test on the value wrapped in
                    ' ContainsStartText and ContainsEndText with a FilterControlLike test on the
                    ' bare value, joined by FilterControlOr. ValidateCriteria counts its trailing
                    ' BracketEndText like any close bracket.
                    internalValue = strAndOr & Resources.FilterControlWhiteSpace & columnName.InternalName() & Resources.LikeOperator & StringFormat.Quotes(Resources.ContainsStartText & strValue & Resources.ContainsEndText) & Resources.FilterControlOr & columnName.InternalName() & Resources.FilterControlLike & StringFormat.Quotes(strValue) & Resources.BracketEndText

                    displayValue = strAndOr & Resources.WhiteSpace & columnName.ToString() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(strValue)

                ElseIf OperatorCombo.Text = Resources.ContainsOperator Then
                    ' The plain Contains operator uses the field's display text rather than its
                    ' internal name in the internal string.
                    internalValue = strAndOr & Resources.WhiteSpace & columnName.ToString() & Resources.FilterControlContains & StringFormat.Quotes(strValue)

                    displayValue = strAndOr & Resources.WhiteSpace & columnName.ToString() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(strValue)
                    ''TASK-12405-Update task while importing the File from Document Library - Defect 3
                    subRuleInfo = Nothing
                    ' A sub-rule is always made for Contains, so at the end the row is stored with
                    ' an empty internal rule and this sub-rule carries the condition with
                    ' Resources.ContainsRuleOperator.
                    subRuleInfo = New SubRuleInfo(columnName.FieldName, columnName.InternalName(), Resources.ContainsRuleOperator, strValue, columnName.FieldType, strAndOr)
                ElseIf columnName.FieldName = ContentType Then
                    If (strValue = Resources.Empty) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(1200)
                    ElseIf (strValue = Resources.Folder) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(201)
                    ElseIf (strValue = Resources.CalendarContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(104)
                    ElseIf (strValue = Resources.DocumentContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(303)
                    ElseIf (strValue = Resources.DocumentSetContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(302)
                    ElseIf (strValue = Resources.LinkToDocumentContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(105)
                    ElseIf (strValue = Resources.AnnouncementContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(120)
                    ElseIf (strValue = Resources.ContactContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(130)
                    ElseIf (strValue = Resources.DiscusionBoardTypeMessage) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(110)
                    ElseIf (strValue = Resources.ExportWebContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(204)
                    ElseIf (strValue = Resources.IssueListContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(108)
                    ElseIf (strValue = Resources.ItemContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(101)
                    ElseIf (strValue = Resources.LinkListContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(106)
                    ElseIf (strValue = Resources.MassegeContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(150)
                    ElseIf (strValue = Resources.ListContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(100)
                    ElseIf (strValue = Resources.PictureContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(212)
                    ElseIf (strValue = Resources.FileContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(-1)
                    ElseIf (strValue = Resources.SharePointListContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(1100)
                    ElseIf (strValue = Resources.MeetingAgendaContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(103)
                    ElseIf (strValue = Resources.MeetingAttendeesContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(114)
                    ElseIf (strValue = Resources.MeetingContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(116)
                    ElseIf (strValue = Resources.OutcomeContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(207)
                    ElseIf (strValue = Resources.RssFeedContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(200)
                    ElseIf (strValue = Resources.ResponseTypeMessage) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(202)
                    ElseIf (strValue = Resources.TaskContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(117)
                    ElseIf (strValue = Resources.ToDoContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(109)
                    ElseIf (strValue = Resources.SlideInContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(301)
                    ElseIf (strValue = Resources.SurveyContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(102)
                    ElseIf (strValue = Resources.WorkflowHistoryContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(107)
                    ElseIf (strValue = Resources.DocumentLibraryContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(210)
                    ElseIf (strValue = Resources.PictureLibraryContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(211)
                    ElseIf (strValue = Resources.GroupWorkRoomContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(112)
                    ElseIf (strValue = Resources.SharedServicesColumnText) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(119)
                    ElseIf (strValue = Resources.IPatternsContentTypeDocumentMapDetail) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(113)
                    ElseIf (strValue = Resources.IPatternsContentTypeSurveyDetail) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(111)
                    ElseIf (strValue = Resources.THOHaasContentTypeStartDocumentProcessingInstance) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(140)
                    ElseIf (strValue = Resources.MetaMinersCMSContentTypeWebPage) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(118)
                    ElseIf (strValue = Resources.RoutingResponseContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(115)
                    End If

                    displayValue = strAndOr & Resources.WhiteSpace & columnName.ToString() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(strValue)
                ElseIf columnName.FieldName = UpdatedStatus Then
                    If (strValue = Resources.IssueListContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(3)
                    ElseIf (strValue = Resources.SharePointListContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(5)
                    ElseIf (strValue = Resources.NotAvailableText) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(0)
                    ElseIf (strValue = Resources.ItemContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(1)
                    ElseIf (strValue = Resources.SurveyContentType) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(4)
                    End If

                    displayValue = strAndOr & Resources.WhiteSpace & columnName.ToString() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(strValue)
                Else
                    Dim dateValue As DateTime = Nothing
                    ' A date field's value (the fields that get the date picker) that parses as a
                    ' date under the current culture becomes a date literal. The internal text uses
                    ' Resources.DateFormat and the display keeps the value as typed.
                    If (columnName.FieldName.ToLower() = LastModifiedDate OrElse columnName.FieldName.ToLower() = CreatedOn OrElse columnName.FieldType = DateAndTimeType) AndAlso DateTime.TryParse(strValue, dateValue) Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.HashOperator & dateValue.ToString(Resources.DateFormat) & Resources.HashEndOperator
                        displayValue = strAndOr & Resources.WhiteSpace & columnName.ToString() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.HashOperator & strValue & Resources.HashEndOperator

                    ElseIf columnName.FieldName = Modified Or columnName.FieldType = TextType Or columnName.FieldType = lookupType Then
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & strValue
                        displayValue = strAndOr & Resources.WhiteSpace & columnName.ToString() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & strValue
                    Else
                        internalValue = strAndOr & Resources.WhiteSpace & columnName.InternalName() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(strValue)
                        displayValue = strAndOr & Resources.WhiteSpace & columnName.ToString() & Resources.OperatorWhiteSpace & OperatorCombo.Text & Resources.ValueWhiteSpace & StringFormat.Quotes(strValue)
                    End If
                End If
                ' A row with a sub-rule keeps an empty internal rule. The bracket code and
                ' RemoveSelectedItem rely on this to handle such rows through DisplayRule and
                ' SubRule.Relation.
                If (subRuleInfo IsNot Nothing) Then
                    newRuleInfo = New RuleInfo(displayValue, "")
                Else
                    newRuleInfo = New RuleInfo(displayValue, internalValue)
                End If
                newRuleInfo.SubRule = subRuleInfo
                RulesList.Items.Add(newRuleInfo)

                ' After any add the list is non-empty, so the button state matches what LoadRules
                ' sets when rules exist.
                AndToFilterButton.Text = Resources.AndButtonText
                OrToFilterButton.Enabled = True

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.TaskErrorCategory, Resources.AddCriteriaText, ex.Message)
            Finally
                ' Runs in Finally, so the bracket and delete buttons are enabled even if building
                ' the row failed and nothing was added.
                Me.InvalidateFilterOperators(True)
            End Try
        End Sub

        ''' <summary>
        ''' Adds a bracket to the selected row's display and internal text. An open bracket goes at
        ''' index 0 on the first row and at index 4 on later rows, after the connective part the
        ''' page strips in RemoveSelectedItem; a close bracket is appended.
        ''' </summary>
        Private Sub AddLeftRightParan(ByVal operateLeftParan As Boolean)
            Try
                Dim selectedIndex As Integer = RulesList.SelectedIndex
                Dim ruleInfo As RuleInfo = RulesList.Items(selectedIndex)
                If RulesList.Items.Count > 0 And selectedIndex >= 0 Then
                    Dim displayValue As String = ruleInfo.DisplayRule
                    Dim internalValue As String = ruleInfo.InternalRule
                    If operateLeftParan Then
                        If selectedIndex = 0 Then
                            displayValue = Resources.BracketStartText & displayValue
                            internalValue = Resources.BracketStartText & internalValue
                        Else
                            ' For a later row whose text is P followed by its condition, where P
                            ' is its first four characters, the result is P, then
                            ' BracketStartText, then the condition, in both strings.
                            displayValue = displayValue.Substring(0, 4) & Resources.BracketStartText & displayValue.Substring(4)
                            If Not String.IsNullOrEmpty(internalValue) Then
                                internalValue = internalValue.Substring(0, 4) & Resources.BracketStartText & internalValue.Substring(4)
                            Else
                                ' A sub-rule row has an empty internal rule, so the open bracket
                                ' is simply appended there. Its internal rule then holds only
                                ' brackets, which is what ValidateCriteria counts.
                                internalValue += Resources.BracketStartText
                            End If
                        End If
                    Else
                        displayValue += Resources.BracketEndText
                        internalValue += Resources.BracketEndText
                    End If
                    ruleInfo.DisplayRule = displayValue
                    ruleInfo.InternalRule = internalValue
                    ' The edited row object is stored back into the list so the list shows the
                    ' changed display text.
                    RulesList.Items(selectedIndex) = ruleInfo
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.TaskErrorCategory, Resources.ParenthesisText, ex.Message)
            End Try
        End Sub

        Private Sub RemoveLeftRightParan(ByVal operateLeftParan As Boolean)
            Try
                Dim selectedIndex As Integer = RulesList.SelectedIndex
                Dim ruleInfo As RuleInfo = RulesList.Items(selectedIndex)
                If RulesList.Items.Count > 0 And selectedIndex >= 0 Then
                    Dim displayValue As String = ruleInfo.DisplayRule
                    Dim internalValue As String = ruleInfo.InternalRule
                    ' A bracket is removed only from the position AddLeftRightParan puts one:
                    ' index 0 for the first row, index 4 for later rows, or the final character
                    ' for a close bracket. The check is made on InternalRule, where a sub-rule row
                    ' holds only its brackets, and the matching position is cut from DisplayRule.
                    If operateLeftParan Then
                        If selectedIndex = 0 Then
                            If (internalValue.StartsWith(Resources.BracketStartText)) Then
                                displayValue = displayValue.Substring(1)
                                internalValue = internalValue.Substring(1)
                            End If
                        Else
                            ' For sub-rule rows the internal rule holds only brackets, so the
                            ' first open bracket found anywhere is removed there. The display
                            ' loses the character at index 4.
                            If ruleInfo.SubRule IsNot Nothing Then
                                If internalValue.Contains(Resources.BracketStartText) Then
                                    displayValue = displayValue.Substring(0, 4) + displayValue.Substring(5)
                                    internalValue = internalValue.Remove(internalValue.IndexOf(Resources.BracketStartText), 1)
                                End If
                            ElseIf (internalValue.IndexOf(Resources.BracketStartText, 4, 1) <> -1) Then
                                displayValue = displayValue.Substring(0, 4) + displayValue.Substring(5)
                                internalValue = internalValue.Substring(0, 4) + internalValue.Substring(5)
                            End If
                        End If
                    Else
                        ' A close bracket is removed only when both strings end with one, so the
                        ' display and internal text stay in step.
                        If internalValue.EndsWith(Resources.BracketEndText) AndAlso displayValue.EndsWith(Resources.BracketEndText) Then
                            displayValue = displayValue.Substring(0, displayValue.Length - 1)
                            internalValue = internalValue.Substring(0, internalValue.Length - 1)
                        End If
                    End If
                    ruleInfo.DisplayRule = displayValue
                    ruleInfo.InternalRule = internalValue
                    RulesList.Items(selectedIndex) = ruleInfo
                End If
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.GeneralErrorCategory, Resources.LeftParenthesisText, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Deletes the selected row, if any. The new first row then must not start with a
        ''' connective, so it is rewritten as a first row before being reselected.
        ''' </summary>
        Private Sub RemoveSelectedItem()
            Try
                Dim selectedIndex As Integer = RulesList.SelectedIndex
                If selectedIndex <> -1 Then
                    RulesList.Items.RemoveAt(selectedIndex)
                End If
                If RulesList.Items.Count > 0 Then
                    Dim rulInfo As RuleInfo = RulesList.Items(0)
                    ' A first row starting with the And or Or text loses its first four characters
                    ' in both strings. This undoes the prefix AddFilterwith put on rows after the
                    ' first.
                    If rulInfo.InternalRule.StartsWith(Resources.AndText) Then
                        rulInfo.InternalRule = rulInfo.InternalRule.Substring(4)
                        rulInfo.DisplayRule = rulInfo.DisplayRule.Substring(4)
                    ElseIf rulInfo.InternalRule.StartsWith(Resources.OrText) Then
                        rulInfo.InternalRule = rulInfo.InternalRule.Substring(4)
                        rulInfo.DisplayRule = rulInfo.DisplayRule.Substring(4)
                    ElseIf rulInfo.SubRule IsNot Nothing AndAlso Not String.IsNullOrEmpty(rulInfo.SubRule.Relation) Then
                        rulInfo.DisplayRule = rulInfo.DisplayRule.Substring(4)
                        rulInfo.SubRule.Relation = ""
                    End If
                    'by default select the first item
                    RulesList.Items.Item(0) = rulInfo
                    ' Selecting row 0 keeps the bracket and delete buttons targeting a valid row
                    ' after the removal.
                    RulesList.SelectedIndex = 0
                    Me.InvalidateFilterOperators(True)
                Else
                    ' With no rows left the page returns to the same empty state as
                    ' ClearAllButton.
                    AndToFilterButton.Text = Resources.WhereText
                    OrToFilterButton.Enabled = False
                    Me.InvalidateFilterOperators(False)
                End If

            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.GeneralErrorCategory, Resources.RightParenthesisText, ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Committing an operator choice re-evaluates whether the value inputs take input, since
        ''' Empty and IsNull use no value.
        ''' </summary>
        Private Sub OperatorCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles OperatorCombo.SelectionChangeCommitted
            Me.InvalidateValueText()
        End Sub

        ''' <summary>
        ''' Parses the value as a date under the current culture. On success it stores the short
        ''' date text; on failure the raw input is kept in dateString and False is returned.
        ''' </summary>
        Public Function IsDateValue(ByVal value As String) As Boolean
            Try
                Me.dateString = Date.Parse(value).ToShortDateString()
                _isDate = True
            Catch ex As Exception
                _isDate = False
                Me.dateString = value
            End Try
            Return _isDate
        End Function

#End Region

#Region "IWizardViewTransition Members"

        Public ReadOnly Property SupportsBack() As Boolean Implements UI.IWizardViewTransition.SupportsBack
            Get
                ' Back is offered only when the navigator names a previous view.
                Return Not (Me.Navigator.PreviousViewName = String.Empty)
            End Get
        End Property

        Public ReadOnly Property SupportsCancel() As Boolean Implements UI.IWizardViewTransition.SupportsCancel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property SupportsFinish() As Boolean Implements UI.IWizardViewTransition.SupportsFinish
            Get
                ' Finish is offered on the last view, or on any view when TaskWizardManager
                ' reports the wizard object of the parent form as not new.
                Return Me.Navigator.NextViewName = String.Empty Or (Not TaskWizardManager.GetWizardObjectIsNewValue(Me.ParentForm))
            End Get
        End Property

        Public ReadOnly Property SupportsNext() As Boolean Implements UI.IWizardViewTransition.SupportsNext
            Get
                Return Not (Me.Navigator.NextViewName = String.Empty)
            End Get
        End Property

        ''' <summary>
        ''' The page reports that it needs no validation when moving back.
        ''' </summary>
        Public ReadOnly Property ValidateOnBack() As Boolean Implements UI.IWizardViewTransition.ValidateOnBack
            Get
                Return False
            End Get
        End Property

#End Region

        ''' <summary>
        ''' One row of the rule list. ToString returns DisplayRule, so the list shows the display
        ''' text while InternalRule and SubRule travel with the row for Save and the bracket edits.
        ''' </summary>
        Private Class RuleInfo
            Public DisplayRule As String
            Public InternalRule As String
            Public RuleOperator As String
            Public FieldValue As String
            Public FieldType As String
            Public Relation As String
            ''' <summary>
            ''' Set only for rows of user-defined fields without an internal name and for Contains
            ''' rows. Those rows keep an empty or bracket-only InternalRule.
            ''' </summary>
            Public SubRule As SubRuleInfo = Nothing
            Public Sub New(ByVal displayName As String, ByVal internalName As String)
                Me.DisplayRule = displayName
                Me.InternalRule = internalName

            End Sub
            ''' <summary>
            ''' This six-argument form also builds a SubRuleInfo from the same values, using the
            ''' Relation field just assigned. The page itself creates rows only through the
            ''' two-argument form.
            ''' </summary>
            Public Sub New(ByVal displayName As String, ByVal internalName As String, ByVal ruleOperator As String, ByVal fieldValue As String, ByVal fieldType As String, ByVal relationalOperator As String)
                Me.DisplayRule = displayName
                Me.InternalRule = internalName
                Me.RuleOperator = ruleOperator
                Me.FieldValue = fieldValue
                Me.FieldType = fieldType
                Me.Relation = relationalOperator
                Me.SubRule = New SubRuleInfo(displayName, internalName, ruleOperator, fieldValue, fieldType, Relation)
            End Sub

            Public Overrides Function ToString() As String
                Return DisplayRule
            End Function
        End Class

        ''' <summary>
        ''' Page-side copy of a saved MetadataSubRules. Its fields map one to one onto the
        ''' constructor arguments used in LoadRules and Save.
        ''' </summary>
        Private Class SubRuleInfo
            Public DisplayName As String
            Public InternalName As String
            Public RuleOperator As String
            Public Value As String
            Public Type As String
            Public Relation As String
            Public Sub New(ByVal displayName As String, ByVal internalName As String, ByVal ruleOperator As String, ByVal fieldValue As String, ByVal fieldType As String, ByVal relationalOperator As String)
                Me.DisplayName = displayName
                Me.InternalName = internalName
                Me.RuleOperator = ruleOperator
                Me.Value = fieldValue
                Me.Type = fieldType
                Me.Relation = relationalOperator
            End Sub

        End Class
        Private Enum ListType
            Announcements
            Contacts
            DiscussionBoard
            Calendar
            CustomList
            IssueTracking
            Links
            DocumentLibrary
            PictureLibrary
            Survey
            Tasks
        End Enum

        ''' <summary>
        ''' After the add-fields dialog closes with OK, the field combo is rebuilt from the settings
        ''' so any new fields appear. The dialog is disposed by the Using block either way.
        ''' </summary>
        Private Sub AddFieldsButton_Click(sender As Object, e As EventArgs) Handles AddFieldsButton.Click
            Using dialog As New AddFieldsDialog(_taskSettings)
                If dialog.ShowDialog() = DialogResult.OK Then
                    GroupingComboInitialization(_taskSettings)
                End If
            End Using
        End Sub
        ''TASK-12879-issue 8
        Private Sub OperatorCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles OperatorCombo.SelectedIndexChanged
            ' Runs on every operator change. It chooses the value control from the operator and
            ' the selected field, and fills the value combo when a fixed or looked-up value list
            ' applies.
            Dim item As RuleFieldInfo = gcbFieldcombo.SelectedItem
            ' The value combo is used for the Contains operator and for the ContentType and
            ' UpdatedStatus system fields. The CommonText check keeps same-named metadata file
            ' columns on the normal inputs.
            If OperatorCombo.Text = Resources.ContainsOperator Or (gcbFieldcombo.Text.Equals(ContentType) And item.FieldCategory = CommonText) Or (gcbFieldcombo.Text.Equals(UpdatedStatus) And item.FieldCategory = CommonText) Then
                ValueCombo.Items.Clear()
                ValueCombo.Visible = True
                ValueText.Visible = False
                ValueDate.Visible = False
                ' These choices must match the ContentType branch of AddFilterwith. A choice
                ' missing from that branch gets no numeric code there.
                If gcbFieldcombo.Text.Equals(ContentType) And item.FieldCategory = CommonText Then
                    ValueCombo.Items.Add(Resources.Empty)
                    ValueCombo.Items.Add(Resources.Folder)
                    ValueCombo.Items.Add(Resources.CalendarContentType)
                    ValueCombo.Items.Add(Resources.DocumentContentType)
                    ValueCombo.Items.Add(Resources.DocumentSetContentType)
                    ValueCombo.Items.Add(Resources.LinkToDocumentContentType)
                    ValueCombo.Items.Add(Resources.AnnouncementContentType)
                    ValueCombo.Items.Add(Resources.ContactContentType)
                    ValueCombo.Items.Add(Resources.DiscusionBoardTypeMessage)
                    ValueCombo.Items.Add(Resources.ExportWebContentType)
                    ValueCombo.Items.Add(Resources.IssueListContentType)
                    ValueCombo.Items.Add(Resources.ItemContentType)
                    ValueCombo.Items.Add(Resources.LinkListContentType)
                    ValueCombo.Items.Add(Resources.MassegeContentType)
                    ValueCombo.Items.Add(Resources.ListContentType)
                    ValueCombo.Items.Add(Resources.PictureContentType)
                    ValueCombo.Items.Add(Resources.FileContentType)
                    ValueCombo.Items.Add(Resources.SharePointListContentType)
                    ValueCombo.Items.Add(Resources.MeetingAgendaContentType)
                    ValueCombo.Items.Add(Resources.MeetingAttendeesContentType)
                    ValueCombo.Items.Add(Resources.MeetingContentType)
                    ValueCombo.Items.Add(Resources.OutcomeContentType)
                    ValueCombo.Items.Add(Resources.RssFeedContentType)
                    ValueCombo.Items.Add(Resources.ResponseTypeMessage)
                    ValueCombo.Items.Add(Resources.TaskContentType)
                    ValueCombo.Items.Add(Resources.ToDoContentType)
                    ValueCombo.Items.Add(Resources.SlideInContentType)
                    ValueCombo.Items.Add(Resources.SurveyContentType)
                    ValueCombo.Items.Add(Resources.WorkflowHistoryContentType)
                    ValueCombo.Items.Add(Resources.DocumentLibraryContentType)
                    ValueCombo.Items.Add(Resources.PictureLibraryContentType)
                    ValueCombo.Items.Add(Resources.GroupWorkRoomContentType)
                    ValueCombo.Items.Add(Resources.SharedServicesColumnText)
                    ValueCombo.Items.Add(Resources.IPatternsContentTypeDocumentMapDetail)
                    ValueCombo.Items.Add(Resources.IPatternsContentTypeSurveyDetail)
                    ValueCombo.Items.Add(Resources.THOHaasContentTypeStartDocumentProcessingInstance)
                    ValueCombo.Items.Add(Resources.MetaMinersCMSContentTypeWebPage)
                    ValueCombo.Items.Add(Resources.RoutingResponseContentType)
                ElseIf gcbFieldcombo.Text.Equals(UpdatedStatus) And item.FieldCategory = CommonText Then
                    ValueCombo.Items.Add(Resources.IssueListContentType)
                    ValueCombo.Items.Add(Resources.SharePointListContentType)
                    ValueCombo.Items.Add(Resources.NotAvailableText)
                    ValueCombo.Items.Add(Resources.ItemContentType)
                    ValueCombo.Items.Add(Resources.SurveyContentType)
                ElseIf (gcbFieldcombo.Text.Equals(ModifiedBy)) Or (gcbFieldcombo.Text.Equals(FolderPath) And item.FieldCategory = CommonText) Then
                    ' For Contains on ModifiedBy or FolderPath, the choices are the metadata file
                    ' column names, leaving out the SourceUrl column, which is compared in lower
                    ' case.
                    Try
                        Dim lookupFile As LookupDataFile = _taskSettings.Lookup, _
                        metadataFile = _taskSettings.Metadata
                        Try
                            Dim ContentTable As DataTable
                            ContentTable = _taskSettings.Lookup.ContentTable
                            If lookupFile.MetadataFile <> String.Empty AndAlso ContentTable IsNot Nothing Then
                                For Each col As DataColumn In ContentTable.Columns
                                    If col.ColumnName.ToLower() <> Resources.SourceUrl Then
                                        ValueCombo.Items.Add(col.ColumnName)
                                    End If
                                Next
                            End If
                        Catch ex As Exception
                            ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.TaskErrorCategory, Resources.ReadLookUpColumnsText, ex.Message)
                        End Try
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(LogCategory.TaskErrorCategory, Resources.ReadLookUpColumnsText, ex.Message)
                    End Try
                End If
            Else
                ' For every other case the field type decides the control: a date picker for
                ' DateAndTimeType, otherwise the text box. The value combo is emptied so it keeps
                ' no stale choices.
                Dim column As RuleFieldInfo = gcbFieldcombo.SelectedItem
                If column IsNot Nothing Then
                    If column.FieldType = DateAndTimeType Then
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
        End Sub
        ''TASK-4828 Updating issue 27 - Unable to see system fields in last option of Update Task
        Private Sub gcbFieldcombo_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles gcbFieldcombo.SelectionChangeCommitted
            ' When a field is committed, the operator set, the visible value input and the caption
            ' are reset to suit it. Field name checks use the lower-cased FieldName.
            Dim column As RuleFieldInfo = gcbFieldcombo.SelectedItem
            Dim columnDisplayname As String = Nothing
            If column IsNot Nothing Then
                columnDisplayname = column.FieldName.ToLower()
            End If

            If column IsNot Nothing Then
                ' Date fields get no pattern operators but keep the relational ones, and take
                ' their value from the date picker. AddFilterwith turns that value into a date
                ' literal.
                If columnDisplayname = LastModifiedDate OrElse columnDisplayname = CreatedOn OrElse column.FieldType = DateAndTimeType Then
                    LoadOperators(False, True)
                    ValueText.Visible = False
                    ValueCombo.Visible = False
                    ValueDate.Visible = True
                    Label3.Text = Resources.CriteriaOptionText
                ElseIf columnDisplayname = ContentTypeKey Or columnDisplayname = UpdatedStatusKey Then
                    ' With both flags False, LoadOperators leaves only =, <>, <= and >= for these fields,
                    ' since the Empty/IsNull pair is excluded for them by name.
                    LoadOperators(False, False)
                    ValueDate.Visible = False
                    ValueCombo.Visible = True
                    ValueText.Visible = False
                    Label3.Text = Resources.CriteriaOptionText
                ElseIf columnDisplayname = LastModifiedBy OrElse column.FieldType = TextType Then
                    ' LastModifiedBy and TextType fields get the same operators as dates but use
                    ' the text box, cleared of any previous value. Only LastModifiedBy changes the
                    ' caption text.
                    LoadOperators(False, True)
                    ValueDate.Visible = False
                    ValueCombo.Visible = False
                    ValueText.Visible = True
                    If columnDisplayname = LastModifiedBy Then
                        Label3.Text = Resources.LastModifiedByText
                    Else
                        Label3.Text = Resources.CriteriaOptionText
                    End If
                    ValueText.Text = ""
                ElseIf column.FieldType = RichTextBoxType Or column.FieldType = MultilinecolumnText Then
                    LoadOperators(False, False, True)
                    ValueDate.Visible = False
                    ValueCombo.Visible = False
                    ValueText.Visible = True
                    Label3.Text = Resources.CriteriaOptionText
                    ValueText.Text = ""
                Else
                    ' All remaining fields keep the pattern operators but drop less-than and
                    ' greater-than, and use an empty text box.
                    LoadOperators(True, False)
                    ValueDate.Visible = False
                    ValueCombo.Visible = False
                    ValueText.Visible = True
                    Label3.Text = Resources.CriteriaOptionText
                    ValueText.Text = ""
                End If
            End If
        End Sub

        Private Sub gcbFieldcombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles gcbFieldcombo.SelectedIndexChanged
        End Sub
    End Class
End Namespace
