' Lets a user build an ordered list of filter rules for a list or document library and writes them
' back into the task settings. Each rule is kept as a display text and an internal text. When the
' form is shown, the status updater starts the load process; its handler calls Reload, which fills
' the field combo from built-in fields plus the filterable fields of the connected list, fills the
' operator combo and copies the saved rules into RulesList. Picking a field decides which
' operators and which value control are offered; the And and Or buttons append a rule joined by
' that connector, and the bracket buttons edit the selected rule's text in place. OK runs the
' bracket balance check and, if it passes, SaveRules stores the rules as metadata rules or as
' delete rules, depending on listName.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports Pelvera.Windows.Application.UI

Imports Pelvera.DocKIT.AllList.Updating.Model

Imports Pelvera.SharePoint.Remoting.RequestManagement

Imports AllListUpdatingWizard

Imports System.Net

Namespace BdcRecordLookup
Partial Public Class RuleEditorForm

    ''' <summary>
    ''' Settings passed to the constructor; FillRules reads saved rules from it and SaveRules writes
    ''' the edited rules back into it.
    ''' </summary>
    Private currentTaskSettings As TaskSettings = Nothing
    ''' <summary>
    ''' Name given to the constructor; comparing it with LibraryListKey decides whether FillRules
    ''' and SaveRules use the metadata rule collections or the delete rule collections.
    ''' </summary>
    Private listName As String = Nothing
    ''' <summary>
    ''' Drives the load and connect processes; its ProcessStart event is handled by
    ''' processStatusUpdater_ProcessStart, which branches on the process name.
    ''' </summary>
    Private WithEvents processStatusUpdater As New ProcessStatusUpdater(False)

    ''' <summary>
    ''' Credentials handed to the SiteConnector when Refresh reconnects.
    ''' </summary>
    Private webCredentials As ICredentials = Nothing
    ''' <summary>
    ''' Site of the last connected list, captured before the old client is disposed so the new
    ''' connection can target the same site.
    ''' </summary>
    Private siteUrl As String = Nothing
    Private objectType As RemoteObjectType = Nothing
    ''' <summary>
    ''' Client returned by CreateOrganizeTacticClient; it becomes targetClient only when objectType
    ''' comes back as RemoteObject.
    ''' </summary>
    Private remoteClient As Object = Nothing
    ''' <summary>
    ''' Rule settings last read or written for the library case; SaveRules sets ApplyImportCondition
    ''' and ImportIfRuleSatisfied on it.
    ''' </summary>
    Private metadataRuleSettings As MetadataRuleSettings
    ''' <summary>
    ''' Same role as metadataRuleSettings, for the case where listName is not LibraryListKey.
    ''' </summary>
    Private deleteRuleSettings As DeleteRuleSettings
    ''' <summary>
    ''' Holds the metadata rule list read back from the settings during SaveRules; the rebuilt rules
    ''' are appended to it.
    ''' </summary>
    Private updateRuleslist As List(Of UpdateRules)
    ''' <summary>
    ''' Counterpart of updateRuleslist for delete rules.
    ''' </summary>
    Private deleteRuleslist As List(Of DeleteRules)
    Private FilingCurrentUser As DateTime
    Private FilingModifiedUser As DateTime
    Private viewContributorsOnly As Boolean
    Private userPermissionLevel As String

#Region "Constructor"

    ''' <summary>
    ''' Stores the settings, connected list, name and credentials for later loading and
    ''' reconnecting; nothing is loaded here, because Reload runs only once the form is shown. A
    ''' name equal to LibraryListName switches the caption, banner and import label to their library
    ''' wording; any other name changes only the import label.
    ''' </summary>
    Public Sub New(ByVal settings As TaskSettings, ByVal orgsTacticClient As ConnectedList, ByVal libraryName As String, ByVal credentials As ICredentials)
        InitializeComponent()

        Me.currentTaskSettings = settings
        Me.targetClient = orgsTacticClient
        Me.listName = libraryName
        Me.webCredentials = credentials

        If libraryName = ResourceStrings.LibraryListName Then
            Me.Text = ResourceStrings.LibraryFilterCaption
            BannerLabel.Text = ResourceStrings.LibraryBannerTitle
            ImportLabel.Text = ResourceStrings.LibraryImportLabel
        Else
            ImportLabel.Text = ResourceStrings.ListImportLabel
        End If
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Refills everything from currentTaskSettings in this order: fields, then operators, then
    ''' rules. The operator combo gets the full set of eleven entries from FillOperatorCombo because
    ''' no field is selected yet; choosing a field narrows it later.
    ''' </summary>
    Public Sub Reload()
        FillFieldCombo(currentTaskSettings)
        FillOperatorCombo(True, True, False)
        FillRules(currentTaskSettings)
    End Sub

    ''' <summary>
    ''' Copies RulesList back into the settings, replacing the rules stored there, in list order.
    ''' The condition flag is true exactly when at least one rule exists, so an empty list clears
    ''' the stored rules and turns the condition off. ImportIfRuleSatisfied follows the Import radio
    ''' button in either case. Exceptions are logged and not rethrown, so OK_Click still closes the
    ''' form after a failed save.
    ''' </summary>
    Public Sub SaveRules()
        Try
            ' Library case: rules go to metadataRules under UpdateRuleSettings. The Return keeps
            ' the delete-rule steps below from also running.
            If listName = ResourceStrings.LibraryListKey Then
                metadataRuleSettings = currentTaskSettings.UpdateRuleSettings
                ' The stored list is emptied before the loop so that saving twice does not store
                ' each rule twice.
                currentTaskSettings.metadataRules.Clear()
                updateRuleslist = currentTaskSettings.metadataRules
                If RulesList.Items.Count > 0 Then
                    metadataRuleSettings.ApplyImportCondition = True
                Else
                    metadataRuleSettings.ApplyImportCondition = False
                End If

                metadataRuleSettings.ImportIfRuleSatisfied = ImportRadioButton.Checked
                If metadataRuleSettings.ApplyImportCondition Then
                    For Each item As RuleItem In RulesList.Items
                        updateRuleslist.Add(New UpdateRules(item.DisplayRule, item.InternalRule))
                    Next
                End If
                Return
            End If
            ' Any other name stores into deleteRules under DeleteRuleSettings, following the same
            ' steps as the library branch.
            deleteRuleSettings = currentTaskSettings.DeleteRuleSettings

            currentTaskSettings.deleteRules.Clear()

            deleteRuleslist = currentTaskSettings.deleteRules
            If RulesList.Items.Count > 0 Then
                deleteRuleSettings.ApplyImportCondition = True
            Else
                deleteRuleSettings.ApplyImportCondition = False
            End If

            deleteRuleSettings.ImportIfRuleSatisfied = ImportRadioButton.Checked
            If deleteRuleSettings.ApplyImportCondition Then
                For Each item As RuleItem In RulesList.Items
                    deleteRuleslist.Add(New DeleteRules(item.DisplayRule, item.InternalRule))
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FormName, ResourceStrings.SaveRulesError, ex.Message)
        End Try
    End Sub

#End Region

#Region "Private Methods"

#Region "UI"
    ''' <summary>
    ''' Enables or disables, as one group, every button that acts on existing rules: bracket add and
    ''' remove, delete rule and clear all. Callers pass False whenever RulesList becomes empty, so
    ''' these buttons are available only while rules exist.
    ''' </summary>
    Private Sub SetButtonBracketState(Optional ByVal pblnEnabled As Boolean = True)
        OpenBracketButton.Enabled = pblnEnabled
        CloseBracketButton.Enabled = pblnEnabled
        DeleteOpenBracketButton.Enabled = pblnEnabled
        DeleteCloseBracketButton.Enabled = pblnEnabled
        DeleteRuleButton.Enabled = pblnEnabled
        ClearAllButton.Enabled = pblnEnabled
    End Sub

    Private Sub SetRulesPanelState(Optional ByVal pblnEnabled As Boolean = True)
        RulesPanel.Enabled = pblnEnabled
    End Sub

    ''' <summary>
    ''' The value inputs are disabled for the two operators that take no value and enabled for all
    ''' others. The If yields 0 or 1, which Visual Basic converts to False or True when assigning to
    ''' the Boolean.
    ''' </summary>
    Private Sub SetValueState()
        Dim blnEnabled As Boolean

        blnEnabled = If(OperatorCombo.Text = ResourceStrings.HasAnyValue OrElse OperatorCombo.Text = ResourceStrings.DoesNotHaveAnyValue, 0, 1)
        ValueText.Enabled = blnEnabled
        ValueDate.Enabled = blnEnabled
    End Sub

#End Region

#Region "Combos"

    ''' <summary>
    ''' Rebuilds the field list: a fixed set of built-in fields first, then each field of the
    ''' connected list that passes the filters below. Each FilterField carries a display name, the
    ''' internal name used in rules, a type string that FieldSelection and AddFilter branch on, and
    ''' the numeric and fixed-operator flags.
    ''' </summary>
    Private Sub FillFieldCombo(ByVal settings As TaskSettings)
        FieldCombo.Items.Clear()
        Dim propertyString As String
        Try
            FieldCombo.Items.Add(New FilterField(ResourceStrings.CreatedField, ResourceStrings.FieldSuffix, ResourceStrings.CreatedField, ResourceStrings.DateTimeFieldType, False, False))
            FieldCombo.Items.Add(New FilterField(ResourceStrings.AuthorField, ResourceStrings.FieldSuffix, ResourceStrings.AuthorField, ResourceStrings.DateTimeFieldType, False, False))
            FieldCombo.Items.Add(New FilterField(ResourceStrings.ModifiedField, ResourceStrings.FieldSuffix, ResourceStrings.ModifiedField, ResourceStrings.TextFieldType, False, False))
            ' If targetClient is Nothing, the legacy editor field is added and loading continues.
            If targetClient IsNot Nothing AndAlso targetClient.SharePointVersion = 1 Then
                ' Version 1 adds the location field, flagged as numeric so FilterEntriesSatisfied
                ' demands an integer value, and also adds the editor field.
                FieldCombo.Items.Add(New FilterField(ResourceStrings.LocationField, ResourceStrings.FieldSuffix, ResourceStrings.LocationField, ResourceStrings.NumberFieldType, True, False))
                FieldCombo.Items.Add(New FilterField(ResourceStrings.EditorField, ResourceStrings.FieldSuffix, ResourceStrings.EditorField, ResourceStrings.TextFieldType, False, False))
            Else
                FieldCombo.Items.Add(New FilterField(ResourceStrings.LegacyEditorField, ResourceStrings.FieldSuffix, ResourceStrings.LegacyEditorField, ResourceStrings.TextFieldType, False, False))
            End If
            FieldCombo.Items.Add(New FilterField(ResourceStrings.CreatedTimeField, ResourceStrings.FieldSuffix, ResourceStrings.CreatedTimeField, ResourceStrings.TextFieldType, False, False))
            FieldCombo.Items.Add(New FilterField(ResourceStrings.ModifiedTimeField, ResourceStrings.FieldSuffix, ResourceStrings.ModifiedTimeField, ResourceStrings.TextFieldType, False, False))
            FieldCombo.Items.Add(New FilterField(ResourceStrings.FilingDateTimeField, ResourceStrings.FieldSuffix, ResourceStrings.FilingDateTimeField, ResourceStrings.TextFieldType, False, False))
            FieldCombo.Items.Add(New FilterField(ResourceStrings.FileSizeField, ResourceStrings.FieldSuffix, ResourceStrings.FileSizeField, ResourceStrings.TextFieldType, False, False))

            If targetClient IsNot Nothing Then
                ' Each remote field gets its own Try. A field that fails is logged with its
                ' display name, which is captured in propertyString before anything else can
                ' throw, and the remaining fields still load.
                For Each field As FieldMapping In targetClient.SPSites_GetFieldDetails

                    propertyString = String.Empty
                    Try
                        propertyString = field.DisplayName
                        ' Hidden fields are skipped without logging.
                        If field.Hidden Then
                            Continue For
                        End If
                        ' A field is offered only if it can be filtered, is not the excluded field
                        ' name, and has none of the three excluded types. And here does not
                        ' short-circuit, so every comparison is evaluated.
                        If field.CanFilter And Not (field.FieldName = ResourceStrings.ExcludedFieldName) And Not (field.ShowFieldType = ResourceStrings.ExcludedFieldType) And Not (field.ShowFieldType = ResourceStrings.SecondExcludedFieldType) And Not (field.ShowFieldType = ResourceStrings.ThirdExcludedFieldType) Then
                            ' Number and Integer types are both stored as NumberFieldType with
                            ' RequiresNumericValue set, and both relative-date types are stored as
                            ' RelativeDateFieldType. Lookup fields keep their own type but get
                            ' HasFixedOperators, which makes FieldSelection offer only days from
                            ' now. The type tests come before the lookup test, so a lookup with a
                            ' numeric or date type is classified by its type.
                            If field.ShowFieldType = ResourceStrings.NumberFieldType Or field.ShowFieldType = ResourceStrings.IntegerFieldType Then
                                FieldCombo.Items.Add(New FilterField(field.DisplayName, ResourceStrings.FieldSuffix, field.FieldName, ResourceStrings.NumberFieldType, True, False))
                            ElseIf field.ShowFieldType = ResourceStrings.DateTimeFieldType Then
                                FieldCombo.Items.Add(New FilterField(field.DisplayName, ResourceStrings.FieldSuffix, field.FieldName, ResourceStrings.DateTimeFieldType, False, False))
                            ElseIf field.ShowFieldType = ResourceStrings.RelativeDateFieldType Or field.ShowFieldType = ResourceStrings.AlternateRelativeDateFieldType Then
                                FieldCombo.Items.Add(New FilterField(field.DisplayName, ResourceStrings.FieldSuffix, field.FieldName, ResourceStrings.RelativeDateFieldType, False, False))
                            ElseIf field.IsFieldLookup Then
                                FieldCombo.Items.Add(New FilterField(field.DisplayName, ResourceStrings.FieldSuffix, field.FieldName, field.ShowFieldType, False, True))
                            Else
                                FieldCombo.Items.Add(New FilterField(field.DisplayName, ResourceStrings.FieldSuffix, field.FieldName, field.ShowFieldType, False, False))
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FormName, ResourceStrings.FieldLoadErrorPattern, propertyString, ex.Message)
                    End Try
                Next
            End If
        Catch ex As Exception
            ' Reached only if adding the built-in fields or reading the remote field collection
            ' fails; fields already added stay in the combo.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FormName, ResourceStrings.FieldLoadErrorPattern, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the operator list from three switches. With DateOperators set, the only entry is
    ''' DaysFromNow and the other two switches are ignored. Otherwise the combo always holds &gt;=,
    ''' &lt;=, has any value and does not have any value; blnOther adds =, &lt;&gt;, &gt; and &lt;,
    ''' and blnEqual adds contains, begins with and ends with. For example, (False, True) gives 8
    ''' entries, used for date and number fields, and (True, False) gives 7, used for plain fields.
    ''' </summary>
    Private Sub FillOperatorCombo(Optional ByVal blnEqual As Boolean = True, Optional ByVal blnOther As Boolean = True, Optional ByVal DateOperators As Boolean = False)
        OperatorCombo.Items.Clear()

        If Not DateOperators Then
            If blnOther Then
                OperatorCombo.Items.Add(ResourceStrings.IsEqualTo)
                OperatorCombo.Items.Add(ResourceStrings.IsNotEqualTo)
                OperatorCombo.Items.Add(ResourceStrings.IsGreaterThan)
                OperatorCombo.Items.Add(ResourceStrings.IsLessThan)
            End If
            OperatorCombo.Items.Add(ResourceStrings.IsGreaterThanOrEqualTo)
            OperatorCombo.Items.Add(ResourceStrings.IsLessThanOrEqualTo)
            If blnEqual Then
                OperatorCombo.Items.Add(ResourceStrings.ContainsOperator)
                OperatorCombo.Items.Add(ResourceStrings.BeginsWithOperator)
                OperatorCombo.Items.Add(ResourceStrings.EndsWithOperator)
            End If
            OperatorCombo.Items.Add(ResourceStrings.HasAnyValue)
            OperatorCombo.Items.Add(ResourceStrings.DoesNotHaveAnyValue)
        Else
            OperatorCombo.Items.Add(ResourceStrings.DaysFromNow)
        End If
    End Sub

#End Region

#Region "Actions"

    ''' <summary>
    ''' Shows the stored rules for the current list kind and sets the radio buttons and rule buttons
    ''' to match. The radio state comes from the saved settings only when the settings report a
    ''' destination version; otherwise Import is selected. Rule settings are read from the argument
    ''' and rule lists from currentTaskSettings; Reload passes the same object for both.
    ''' </summary>
    Private Sub FillRules(ByVal settings As TaskSettings)
        Try
            If listName = ResourceStrings.LibraryListKey Then
                metadataRuleSettings = settings.UpdateRuleSettings
                If Not String.IsNullOrEmpty(settings.GetDestinationVersion) Then
                    ImportRadioButton.Checked = metadataRuleSettings.ImportIfRuleSatisfied
                    DontImportRadioButton.Checked = Not metadataRuleSettings.ImportIfRuleSatisfied
                Else
                    ImportRadioButton.Checked = True
                End If
                RulesList.Items.Clear()

                ' With no saved rules, Or and all rule-editing buttons are disabled and the And
                ' button keeps its current caption.
                If currentTaskSettings.metadataRules.Count = 0 Then
                    OrToFilterButton.Enabled = False
                    SetButtonBracketState(False)
                    Return
                Else
                    Dim count As Integer = 0
                    For Each item As UpdateRules In currentTaskSettings.metadataRules
                        ' Saved rules are shown exactly as stored, connectors and brackets
                        ' included, so the bracket and delete methods find the same text layout
                        ' that AddFilter produces.
                        RulesList.Items.Add(New RuleItem(item.DisplayRule, item.InternalRule))
                        count += 1
                    Next

                End If

                ' Once at least one rule exists, the And button takes its add-with-and caption and
                ' Or becomes available, matching the state AddFilter leaves after adding a rule.
                AndToFilterButton.Text = ResourceStrings.AddWithAndButtonText
                OrToFilterButton.Enabled = True
                SetButtonBracketState(True)
                Return
            End If
            ' Delete-rule case: the same steps as the library case, but reading deleteRules and
            ' DeleteRuleSettings.
            deleteRuleSettings = settings.DeleteRuleSettings
            If Not String.IsNullOrEmpty(settings.GetDestinationVersion) Then
                ImportRadioButton.Checked = deleteRuleSettings.ImportIfRuleSatisfied
                DontImportRadioButton.Checked = Not deleteRuleSettings.ImportIfRuleSatisfied
            Else
                ImportRadioButton.Checked = True
            End If
            RulesList.Items.Clear()

            If currentTaskSettings.deleteRules.Count = 0 Then
                OrToFilterButton.Enabled = False
                SetButtonBracketState(False)
            Else
                Dim count As Integer = 0
                For Each item As DeleteRules In currentTaskSettings.deleteRules
                    RulesList.Items.Add(New RuleItem(item.DisplayRule, item.InternalRule))
                    count += 1
                Next

                AndToFilterButton.Text = ResourceStrings.AddWithAndButtonText
                OrToFilterButton.Enabled = True
                SetButtonBracketState(True)
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FormName, ResourceStrings.FillRulesError, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shared Click handler for the And and Or buttons. The connector depends on which button
    ''' raised the event, and nothing is added unless FilterEntriesSatisfied accepts the current
    ''' field, operator and value; its Object result is converted with CBool.
    ''' </summary>
    Private Sub AddFilter(ByVal sender As Object, ByVal e As EventArgs) Handles OrToFilterButton.Click, AndToFilterButton.Click
        If CBool(FilterEntriesSatisfied()) Then
            If sender Is AndToFilterButton Then
                AddFilter(ResourceStrings.AndOperator)
            ElseIf sender Is OrToFilterButton Then
                AddFilter(ResourceStrings.OrOperator)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Routes the six rule-editing buttons by sender. Clear all empties RulesList and puts the
    ''' buttons in the same state as a form with no saved rules.
    ''' </summary>
    Private Sub AddFilterBrackets(ByVal sender As Object, ByVal e As EventArgs) Handles OpenBracketButton.Click, CloseBracketButton.Click, ClearAllButton.Click, DeleteRuleButton.Click, DeleteCloseBracketButton.Click, DeleteOpenBracketButton.Click
        If sender Is OpenBracketButton Then
            AddBeginingBracket(True)
        ElseIf sender Is CloseBracketButton Then
            AddBeginingBracket(False)
        ElseIf sender Is DeleteOpenBracketButton Then
            RemoveBeginingBracket(True)
        ElseIf sender Is DeleteCloseBracketButton Then
            RemoveBeginingBracket(False)
        ElseIf sender Is DeleteRuleButton Then
            DeleteFilter()
        ElseIf sender Is ClearAllButton Then
            RulesList.Items.Clear()
            AndToFilterButton.Text = ResourceStrings.AddButtonText
            OrToFilterButton.Enabled = False
            SetButtonBracketState(False)
        End If
    End Sub

    Private Sub ImportSelection(ByVal sender As Object, ByVal e As EventArgs) Handles ImportRadioButton.CheckedChanged, DontImportRadioButton.CheckedChanged
    End Sub

    Private Sub PanelTopSep_Click(ByVal sender As Object, ByVal e As EventArgs)
        SetRulesPanelState()
    End Sub

    ''' <summary>
    ''' Returns True only when open and close brackets across all InternalRule texts balance and the
    ''' running total of closes never exceeds the opens. Counting stops at the first rule where
    ''' closes exceed opens, and the Finally then compares totals that differ, giving False.
    ''' Example: one OpenBracket in rule one and one CloseBracket in rule two gives totals 1/0 then
    ''' 1/1, so True; the reverse order stops at 0/1, so False. Brackets inside typed values are
    ''' counted too.
    ''' </summary>
    Private Function IsOpenBracketLessThanCloseBracket() As Boolean
        Dim openBrackets As Integer = 0
        Dim closeBrackets As Integer = 0
        Dim retVal As Boolean = False

        Try
            For Each item As RuleItem In RulesList.Items
                openBrackets = openBrackets + CountOccurrences(item.InternalRule, ResourceStrings.OpenBracket)
                closeBrackets = closeBrackets + CountOccurrences(item.InternalRule, ResourceStrings.CloseBracket)
                If closeBrackets > openBrackets Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FormName, ResourceStrings.BracketCheckError, ex.Message)
        Finally
            retVal = openBrackets = closeBrackets
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Counts matches of subString by repeated IndexOf calls, each starting one character after the
    ''' previous hit, so overlapping matches are each counted. The loop body runs once more for the
    ''' final miss, which the subtraction after the loop removes. Example: three matches make four
    ''' passes, 4 - 1 = 3; no match makes one pass, 1 - 1 = 0. After a logged exception the function
    ''' returns 0, the default value of retValue.
    ''' </summary>
    Public Function CountOccurrences(ByVal stringToBeCounted As String, ByVal subString As String) As Integer
        Dim retValue As Integer
        Try
            Dim stringCount As Integer = 0
            Dim foundIndex As Integer = -1
            Do
                foundIndex = stringToBeCounted.IndexOf(subString, foundIndex + 1)
                stringCount = stringCount + 1
            Loop While foundIndex <> -1
            stringCount = stringCount - 1
            retValue = stringCount
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FormName, ResourceStrings.CountOccurrencesError, ex.Message)
        End Try
        Return retValue
    End Function

    ''' <summary>
    ''' Called by OK_Click before saving. Me.Validate first runs control validation and stops here
    ''' if it fails. The bracket check then decides: an imbalance shows a warning and returns False,
    ''' so the form stays open. An exception also returns False.
    ''' </summary>
    Public Function ValidateRules() As Boolean
        Dim retVal As Boolean = False

        Try
            If Not Me.Validate Then Return False
            If IsOpenBracketLessThanCloseBracket() Then
                retVal = True
                Return retVal
            End If
            MessageBox.Show(ResourceStrings.UnbalancedBracketsMessage, ResourceStrings.DialogCaption, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            retVal = False
        Catch ex As Exception
            retVal = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FormName, ResourceStrings.ValidateRulesError, ex.Message)
        End Try

        Return retVal
    End Function

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Checks the inputs before a rule is built and returns a Boolean boxed as Object. A blank
    ''' field or operator shows a message, moves focus to that combo when it can take focus, and
    ''' returns False. For fields flagged RequiresNumericValue the value must parse as an Integer
    ''' unless the operator needs no value: "12" passes, while "12.5" and "abc" fail. All other
    ''' fields pass, as does text typed into the field combo without a selected item.
    ''' </summary>
    Private Function FilterEntriesSatisfied() As Object
        Dim item As FilterField = Nothing
        Dim retVal As Boolean
        Dim Count As Integer = 0

        retVal = False

        Try
            item = CType(FieldCombo.SelectedItem, FilterField)

            If FieldCombo.Text.Trim = String.Empty Then
                MessageBox.Show(ResourceStrings.SelectFieldMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If FieldCombo.CanFocus Then FieldCombo.Focus()
                Return False
            End If

            If OperatorCombo.Text.Trim = String.Empty Then
                MessageBox.Show(ResourceStrings.SelectOperatorMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If OperatorCombo.CanFocus Then OperatorCombo.Focus()
                Return False
            End If

            If item IsNot Nothing Then

                If item.RequiresNumericValue Then

                    If OperatorCombo.Text.Trim = ResourceStrings.HasAnyValue Or OperatorCombo.Text.Trim = ResourceStrings.DoesNotHaveAnyValue Then Return True
                    If Not Integer.TryParse(ValueText.Text, Count) Then
                        MessageBox.Show(ResourceStrings.NumericValueMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        If ValueText.CanFocus Then ValueText.Focus()
                        Return False
                    End If
                    Return True
                End If
            End If
            Return True

        Catch ex As Exception
            retVal = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FormName, ResourceStrings.FilterEntriesError, ex.Message)
        End Try

        Return retVal
    End Function

#Region "Add"

    ''' <summary>
    ''' Builds one rule as two parallel strings and appends it to RulesList. The display text uses
    ''' the field's display name (FilterField.ToString) and the internal text uses its internal name
    ''' (ToFieldReference). Both texts begin with the connector, so every non-first rule has the
    ''' prefix layout that the bracket and delete methods rely on. The value is read from the text
    ''' box when it is visible, otherwise from the date picker.
    ''' </summary>
    Private Sub AddFilter(ByVal operationType As String)
        Try

            Dim itemInternalRule As String
            Dim itemDisplayRule As String
            Dim item As RuleItem
            Dim fieldItem As FilterField
            Dim value As String = String.Empty
            Dim date_time As DateTime

            ' The first rule gets no connector: with an empty list, operationType becomes an empty
            ' string, so only rules after the first begin with the And or Or text.
            operationType = IIf(RulesList.Items.Count > 0, operationType, "")
            fieldItem = CType(FieldCombo.SelectedItem, FilterField)
            If ValueText.Visible Then
                value = ValueText.Text
            Else
                value = ValueDate.Text
            End If

            ' The two value-less operators store only field and operator; any typed value is
            ' ignored.
            If OperatorCombo.Text = ResourceStrings.HasAnyValue OrElse OperatorCombo.Text = ResourceStrings.DoesNotHaveAnyValue Then
                itemInternalRule = operationType & ResourceStrings.RuleFieldPrefix & fieldItem.ToFieldReference() & ResourceStrings.RuleOperatorSeparator & OperatorCombo.Text
                itemDisplayRule = operationType & ResourceStrings.RuleFieldPrefix & fieldItem.ToString() & ResourceStrings.RuleOperatorSeparator & OperatorCombo.Text

            ElseIf OperatorCombo.Text = ResourceStrings.BeginsWithOperator Then
                ' Begins with, ends with and contains are stored internally as LikeOperator, with
                ' the wildcard after, before, or on both sides of the value; the display text
                ' keeps the chosen operator name and the bare quoted value.
                itemInternalRule = operationType & ResourceStrings.RuleFieldPrefix & fieldItem.ToFieldReference() & ResourceStrings.LikeOperator & StringFormat.Quotes(value & ResourceStrings.Wildcard)
                itemDisplayRule = operationType & ResourceStrings.RuleFieldPrefix & fieldItem.ToString() & ResourceStrings.RuleOperatorSeparator & OperatorCombo.Text & ResourceStrings.RuleValueSeparator & StringFormat.Quotes(value)
            ElseIf OperatorCombo.Text = ResourceStrings.EndsWithOperator Then
                itemInternalRule = operationType & ResourceStrings.RuleFieldPrefix & fieldItem.ToFieldReference() & ResourceStrings.LikeOperator & StringFormat.Quotes(ResourceStrings.Wildcard & value)
                itemDisplayRule = operationType & ResourceStrings.RuleFieldPrefix & fieldItem.ToString() & ResourceStrings.RuleOperatorSeparator & OperatorCombo.Text & ResourceStrings.RuleValueSeparator & StringFormat.Quotes(value)
            ElseIf OperatorCombo.Text = ResourceStrings.ContainsOperator Then
                itemInternalRule = operationType & ResourceStrings.RuleFieldPrefix & fieldItem.ToFieldReference() & ResourceStrings.LikeOperator & StringFormat.Quotes(ResourceStrings.Wildcard & value & ResourceStrings.Wildcard)
                itemDisplayRule = operationType & ResourceStrings.RuleFieldPrefix & fieldItem.ToString() & ResourceStrings.RuleOperatorSeparator & OperatorCombo.Text & ResourceStrings.RuleValueSeparator & StringFormat.Quotes(value)
            ElseIf OperatorCombo.Text = ResourceStrings.DaysFromNow Then
                ' Days from now expands internally into three alternatives on the same field: the
                ' value wrapped in the range markers, an exact match on the value, and a wildcard
                ' match on both sides, followed by CloseBracket. That CloseBracket is counted by
                ' the balance check like any user-added one. The display text shows only field,
                ' operator and value.
                itemInternalRule = operationType & ResourceStrings.DateRangeRulePrefix & fieldItem.ToFieldReference() & ResourceStrings.LikeOperator & StringFormat.Quotes(ResourceStrings.RangeStartMarker & value & ResourceStrings.RangeEndMarker) & ResourceStrings.RangeFieldSeparator & fieldItem.ToFieldReference() & ResourceStrings.RangeEqualsOperator & StringFormat.Quotes(value) & ResourceStrings.RangeOrSeparator & fieldItem.ToFieldReference() & ResourceStrings.LikeOperator & StringFormat.Quotes(ResourceStrings.Wildcard & value & ResourceStrings.Wildcard) & ResourceStrings.CloseBracket
                itemDisplayRule = operationType & ResourceStrings.RuleFieldPrefix & fieldItem.ToString() & ResourceStrings.RuleOperatorSeparator & OperatorCombo.Text & ResourceStrings.RuleValueSeparator & StringFormat.Quotes(value)
            Else
                ' Any other operator tries the value of a date field as a date first. A value that
                ' parses under the current culture is written in InternalDateFormat in the
                ' internal rule, while the display keeps the typed text.
                date_time = DateTime.MinValue
                ' A date field whose text does not parse falls through to the tests below and,
                ' unless it is the location field, is stored as a quoted string.
                If fieldItem.FieldType = ResourceStrings.DateTimeFieldType AndAlso DateTime.TryParse(value, date_time) Then
                    itemInternalRule = operationType & ResourceStrings.RuleFieldPrefix & fieldItem.ToFieldReference() & ResourceStrings.RuleOperatorSeparator & OperatorCombo.Text & ResourceStrings.DateValueOpen & date_time.ToString(ResourceStrings.InternalDateFormat) & ResourceStrings.DateValueClose
                    itemDisplayRule = operationType & ResourceStrings.RuleFieldPrefix & fieldItem.ToString() & ResourceStrings.RuleOperatorSeparator & OperatorCombo.Text & ResourceStrings.DateValueOpen & value & ResourceStrings.DateValueClose
                ElseIf fieldItem.DisplayName = ResourceStrings.LocationField Or fieldItem.FieldType = ResourceStrings.NumberFieldType Or fieldItem.FieldType = ResourceStrings.IntegerFieldType Then
                    itemInternalRule = operationType & ResourceStrings.RuleFieldPrefix & fieldItem.ToFieldReference() & ResourceStrings.RuleOperatorSeparator & OperatorCombo.Text & ResourceStrings.RuleValueSeparator & value
                    itemDisplayRule = operationType & ResourceStrings.RuleFieldPrefix & fieldItem.ToString() & ResourceStrings.RuleOperatorSeparator & OperatorCombo.Text & ResourceStrings.RuleValueSeparator & value
                Else
                    itemInternalRule = operationType & ResourceStrings.RuleFieldPrefix & fieldItem.ToFieldReference() & ResourceStrings.RuleOperatorSeparator & OperatorCombo.Text & ResourceStrings.RuleValueSeparator & StringFormat.Quotes(value)
                    itemDisplayRule = operationType & ResourceStrings.RuleFieldPrefix & fieldItem.ToString() & ResourceStrings.RuleOperatorSeparator & OperatorCombo.Text & ResourceStrings.RuleValueSeparator & StringFormat.Quotes(value)
                End If
            End If

            item = New RuleItem(itemDisplayRule, itemInternalRule)

            ' RulesList shows the new row through RuleItem.ToString; the And caption and the Or
            ' button then switch to their state for a non-empty list.
            RulesList.Items.Add(item)

            AndToFilterButton.Text = ResourceStrings.AddWithAndButtonText
            OrToFilterButton.Enabled = True

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FormName, ResourceStrings.AddFilterError, ex.Message)
        Finally
            ' Runs even when building the rule failed, so the bracket and delete buttons are
            ' enabled after any add attempt.
            SetButtonBracketState(True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a bracket to the selected rule, changing both texts the same way, and does nothing
    ''' without a selection. An open bracket goes at the very start of the first rule; on later
    ''' rules it is inserted after the first four characters, which the code treats as the connector
    ''' prefix, so it sits between the connector and the field. A close bracket is always appended
    ''' at the end. A string too short for Substring(4) raises an exception that is only logged.
    ''' </summary>
    Private Sub AddBeginingBracket(ByVal fblnAtBeginning As Boolean)
        Try
            Dim itemIndex As Integer = RulesList.SelectedIndex
            Dim item As RuleItem
            Dim ListItem As String
            Dim DisplayItem As String

            ' And does not short-circuit, so both comparisons run; with no selection SelectedIndex
            ' is -1 and the second test fails.
            If RulesList.Items.Count > 0 And itemIndex >= 0 Then
                item = CType(RulesList.Items(itemIndex), RuleItem)
                DisplayItem = item.DisplayRule
                ListItem = item.InternalRule

                If fblnAtBeginning Then
                    If itemIndex = 0 Then
                        DisplayItem = ResourceStrings.OpenBracket & DisplayItem
                        ListItem = ResourceStrings.OpenBracket & ListItem
                    Else
                        DisplayItem = DisplayItem.Substring(0, 4) & ResourceStrings.OpenBracket & DisplayItem.Substring(4)
                        ListItem = ListItem.Substring(0, 4) & ResourceStrings.OpenBracket & ListItem.Substring(4)
                    End If
                Else
                    DisplayItem = DisplayItem & ResourceStrings.CloseBracket
                    ListItem = ListItem & ResourceStrings.CloseBracket
                End If

                item.DisplayRule = DisplayItem
                item.InternalRule = ListItem
                ' The edited item is assigned back to its own slot so the row shows the new
                ' DisplayRule.
                RulesList.Items(itemIndex) = item
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FormName, ResourceStrings.AddBracketError, ex.Message)
        End Try
    End Sub

#End Region

#Region "Remove"

    ''' <summary>
    ''' Undoes AddBeginingBracket on the selected rule, one bracket at a time, only at the positions
    ''' where that method puts brackets. On the first rule, an open bracket is removed only if the
    ''' internal text starts with one. On later rules, the bracket is looked for in the internal
    ''' text at index 4, just after the connector prefix, and that character is cut from both texts.
    ''' A close bracket is removed only when both texts end with one.
    ''' </summary>
    Private Sub RemoveBeginingBracket(ByVal fblnAtBeginning As Boolean)
        Try
            Dim itemIndex As Integer = RulesList.SelectedIndex
            Dim item As RuleItem
            Dim ListItem As String
            Dim DisplayItem As String

            If RulesList.Items.Count > 0 And itemIndex >= 0 Then
                item = CType(RulesList.Items(itemIndex), RuleItem)
                DisplayItem = item.DisplayRule
                ListItem = item.InternalRule

                If fblnAtBeginning Then
                    If itemIndex = 0 Then
                        If ListItem.StartsWith(ResourceStrings.OpenBracket) Then
                            DisplayItem = DisplayItem.Substring(1)
                            ListItem = ListItem.Substring(1)
                        End If
                    Else
                        ' With start 4 and count 1, IndexOf checks only the single position at
                        ' index 4.
                        If ListItem.IndexOf(ResourceStrings.OpenBracket, 4, 1) <> -1 Then
                            DisplayItem = DisplayItem.Substring(0, 4) & DisplayItem.Substring(5)
                            ListItem = ListItem.Substring(0, 4) & ListItem.Substring(5)
                        End If
                    End If
                Else
                    If ListItem.EndsWith(ResourceStrings.CloseBracket) AndAlso DisplayItem.EndsWith(ResourceStrings.CloseBracket) Then
                        DisplayItem = DisplayItem.Substring(0, DisplayItem.Length - 1)
                        ListItem = ListItem.Substring(0, ListItem.Length - 1)
                    End If
                End If

                item.DisplayRule = DisplayItem
                item.InternalRule = ListItem
                RulesList.Items(itemIndex) = item
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FormName, ResourceStrings.RemoveBracketError, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected rule, then repairs the new first rule: if its internal text starts with
    ''' the And or Or connector, the first four characters are cut from both texts, so the first
    ''' rule never carries a connector. The first row is then selected and the rule buttons stay
    ''' enabled; an emptied list returns the buttons to their no-rules state. With no selection
    ''' nothing is removed, but the first-rule repair still runs.
    ''' </summary>
    Private Sub DeleteFilter()
        Try

            Dim itemIndex As Integer = RulesList.SelectedIndex
            Dim item As RuleItem
            If itemIndex <> -1 Then RulesList.Items.RemoveAt(itemIndex)

            If RulesList.Items.Count > 0 Then
                item = CType(RulesList.Items(0), RuleItem)
                If item.InternalRule.StartsWith(ResourceStrings.AndOperator) Then
                    item.InternalRule = item.InternalRule.Substring(4)
                    item.DisplayRule = item.DisplayRule.Substring(4)
                ElseIf item.InternalRule.StartsWith(ResourceStrings.OrOperator) Then
                    item.InternalRule = item.InternalRule.Substring(4)
                    item.DisplayRule = item.DisplayRule.Substring(4)
                End If
                RulesList.Items(0) = item
                RulesList.SelectedIndex = 0
                SetButtonBracketState(True)
            Else
                AndToFilterButton.Text = ResourceStrings.AddButtonText
                OrToFilterButton.Enabled = False
                SetButtonBracketState(False)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FormName, ResourceStrings.DeleteFilterError, ex.Message)
        End Try
    End Sub

#End Region

#End Region

#End Region

#Region "Events"

    ''' <summary>
    ''' SelectionChangeCommitted fires only when the user commits a choice; SelectedIndexChanged,
    ''' handled by ValueChanged, fires for changes made in code as well.
    ''' </summary>
    Private Sub OperatorCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OperatorCombo.SelectionChangeCommitted
        SetValueState()
    End Sub

    ''' <summary>
    ''' Adapts the operator list and value control to the field the user picked. Date fields (the
    ''' created and modified names, compared in lower case, or the DateTime type) get the 8-entry
    ''' set and the date picker. Size and numeric fields get the same set with a cleared text box,
    ''' and the size field gets its own label. Relative-date and lookup fields get only days from
    ''' now, and all other fields get the 7 other operators.
    ''' </summary>
    Private Sub FieldSelection(ByVal sender As Object, ByVal e As EventArgs) Handles FieldCombo.SelectionChangeCommitted
        Dim sDisplayName As String
        Dim item As FilterField = CType(FieldCombo.SelectedItem, FilterField)
        sDisplayName = item.DisplayName.ToLower
        If sDisplayName = ResourceStrings.CreatedInternalName OrElse sDisplayName = ResourceStrings.ModifiedInternalName OrElse item.FieldType = ResourceStrings.DateTimeFieldType Then
            FillOperatorCombo(False, True)
            ValueText.Visible = False
            ValueCombo.Visible = False
            ValueDate.Visible = True
            Label3.Text = ResourceStrings.ValueLabel
        ElseIf sDisplayName = ResourceStrings.SizeInternalName OrElse item.FieldType = ResourceStrings.NumberFieldType Then
            FillOperatorCombo(False, True)
            ValueDate.Visible = False
            ValueCombo.Visible = False
            ValueText.Visible = True
            If sDisplayName = ResourceStrings.SizeInternalName Then
                Label3.Text = ResourceStrings.SizeValueLabel
            Else
                Label3.Text = ResourceStrings.ValueLabel
            End If
            ValueText.Text = ""
        ElseIf item.FieldType = ResourceStrings.RelativeDateFieldType Or item.FieldType = ResourceStrings.AlternateRelativeDateFieldType Then
            FillOperatorCombo(False, False, True)
            ValueDate.Visible = False
            ValueCombo.Visible = False
            ValueText.Visible = True
            Label3.Text = ResourceStrings.ValueLabel
            ValueText.Text = ""
        Else
            If item.HasFixedOperators Then
                FillOperatorCombo(False, False, True)
            Else
                FillOperatorCombo(True, False, False)
            End If
            ValueDate.Visible = False
            ValueCombo.Visible = False
            ValueText.Visible = True
            Label3.Text = ResourceStrings.ValueLabel
            ValueText.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Runs on every change of the operator index, including changes made in code.
    ''' ValueListOperator swaps in an emptied value combo. Any other operator shows the date picker
    ''' for DateTime fields and the text box otherwise, and empties the value combo. With no field
    ''' selected, the visible control is left as it is.
    ''' </summary>
    Private Sub ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OperatorCombo.SelectedIndexChanged
        Try
            If OperatorCombo.Text = ResourceStrings.ValueListOperator Then
                ValueCombo.Items.Clear()
                ValueCombo.Visible = True
                ValueText.Visible = False
                ValueDate.Visible = False
            Else
                Dim item As FilterField = CType(FieldCombo.SelectedItem, FilterField)
                If item IsNot Nothing Then
                    If item.FieldType = ResourceStrings.DateTimeFieldType Then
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
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.FormName, ResourceStrings.ValueChangedError, ex.Message)
        End Try
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves and closes only when ValidateRules passes; otherwise the form stays open and the
    ''' stored rules are unchanged.
    ''' </summary>
    Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        If ValidateRules() = True Then
            SaveRules()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Loading starts once the form is displayed. The ProcessStart handler reacts to
    ''' LoadRulesProcessName by calling Reload.
    ''' </summary>
    Private Sub frmRule_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        processStatusUpdater.StartProcess(Me, ResourceStrings.LoadRulesProcessName, Nothing)
    End Sub

    ''' <summary>
    ''' Branches on the process name. Connect replaces the connection: the old client's SiteUrl is
    ''' kept before the client is disposed and cleared, and a new SiteConnector is built from the
    ''' stored credentials and the destination site's authentication and provider. The new client
    ''' targets siteUrl when the settings have no destination version, and the destination's
    ''' TargetLibraryUrl otherwise. Load shows a loading status and calls Reload. Finally turns off
    ''' the marquee, even after a logged exception.
    ''' </summary>
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        Try
            Dim actionName As String = e.ProcessName

            If actionName = ResourceStrings.ConnectProcessName Then
                processStatusUpdater.MarqueeStyle = True
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.ConnectingStatus)

                If targetClient IsNot Nothing Then
                    siteUrl = targetClient.SiteUrl
                    targetClient.Dispose()
                    ' When no client existed, siteUrl keeps its previous value, which is Nothing
                    ' on first use.
                    targetClient = Nothing
                End If

                Me.remoteClient = Nothing
                Me.spSiteRemote = New Connections.SiteConnector(Me.webCredentials, RequestEncryptor.EncryptPayload(), currentTaskSettings.DestinationSite.Authentication, currentTaskSettings.DestinationSite.Provider, Nothing)
                Me.remoteUserCredReturn = Me.spSiteRemote.GetRemoteUserCredentialsReturn(siteUrl, "", Nothing)
                If remoteUserCredReturn IsNot Nothing Then
                    If String.IsNullOrEmpty(currentTaskSettings.GetDestinationVersion) Then
                        Me.remoteClient = remoteUserCredReturn.CreateOrganizeTacticClient(Me.siteUrl, Me.objectType)
                    Else
                        Me.remoteClient = remoteUserCredReturn.CreateOrganizeTacticClient(Me.currentTaskSettings.DestinationSite.TargetLibraryUrl, Me.objectType)
                    End If
                End If
                ' Only a RemoteObject result becomes the new targetClient; in every other case
                ' targetClient stays Nothing, so FillFieldCombo lists only the built-in fields
                ' with the legacy editor entry.
                If Me.objectType <> RemoteObjectType.RemoteObject Then
                    Return
                End If
                targetClient = CType(Me.remoteClient, ConnectedList)
                Return
            End If

            If actionName = ResourceStrings.LoadRulesProcessName Then
                processStatusUpdater.MarqueeStyle = True
                processStatusUpdater.OnProcessStatusUpdate(ResourceStrings.LoadingRulesStatus)
                Reload()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.ProcessLogSource, ResourceStrings.ProcessStartError, ex.Message)
        Finally
            processStatusUpdater.MarqueeStyle = False
        End Try
    End Sub

    Private Sub RefreshButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RefreshButton.Click
        ' Reconnects, then refills the field combo from whatever targetClient holds once
        ' StartProcess returns; rules already in RulesList are kept.
        processStatusUpdater.StartProcess(Me, ResourceStrings.ConnectProcessName, Nothing)
        FillFieldCombo(currentTaskSettings)
    End Sub

#End Region

#Region "Nested Types"

    ''' <summary>
    ''' One row of RulesList. DisplayRule is what the user sees, through ToString; InternalRule is
    ''' the text that the bracket check counts and that SaveRules stores. The bracket and delete
    ''' methods edit both fields together.
    ''' </summary>
    Private Class RuleItem

        Public DisplayRule As String
        Public InternalRule As String

        Public Sub New(ByVal displayText As String, ByVal internalText As String)
            Me.DisplayRule = displayText
            Me.InternalRule = internalText
        End Sub

        Public Overrides Function ToString() As String
            Return DisplayRule
        End Function
    End Class

    ''' <summary>
    ''' An entry in FieldCombo. AddFilter uses ToString for display rules and ToFieldReference for
    ''' internal rules. RequiresNumericValue makes FilterEntriesSatisfied demand an integer value,
    ''' and HasFixedOperators limits FieldSelection to days from now.
    ''' </summary>
    Private Class FilterField

        Public DisplayName As String
        Public FieldName As String
        Public Suffix As String
        Public FieldType As String
        Public RequiresNumericValue As Boolean = False
        Public HasFixedOperators As Boolean = False

        Public Sub New(ByVal displayText As String, ByVal suffixText As String, ByVal internalName As String, ByVal typeName As String, Optional ByVal numericValue As Boolean = False, Optional ByVal fixedOperators As Boolean = False)
            Me.DisplayName = displayText
            Me.Suffix = suffixText
            Me.FieldName = internalName
            Me.FieldType = typeName
            Me.RequiresNumericValue = numericValue
            Me.HasFixedOperators = fixedOperators
        End Sub

        Public Overrides Function ToString() As String
            Return Me.DisplayName & ResourceStrings.FieldSuffixSeparator & Me.Suffix & ResourceStrings.CloseBracket
        End Function

        Public Function ToFieldReference() As String
            ' Because this ends in CloseBracket, every internal rule holds at least one
            ' CloseBracket from its field reference, and IsOpenBracketLessThanCloseBracket counts
            ' it along with user-added brackets.
            Return Me.FieldName & ResourceStrings.FieldSuffixSeparator & Me.Suffix & ResourceStrings.CloseBracket
        End Function
    End Class

#End Region

End Class
End Namespace
