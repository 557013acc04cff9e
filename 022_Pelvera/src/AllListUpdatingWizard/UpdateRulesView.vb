' Turns the user's choice of field, operator and value into a list of filter rules, and stores
' that list in the task settings that drive list updating. Load fills FieldCombo from the lookup
' table, the fixed system fields and the user-defined fields, then rebuilds RulesList from the
' saved metadataRules. The And/Or buttons call ValidateCurrentRule and AddRuleToFilter to append
' rules, and the bracket and delete buttons edit the selected entry in place. When the step is
' left, Validate checks the rule count, sub-rule types and bracket balance, and Save clears
' metadataRules and refills it from RulesList. All of these share the TaskSettings instance passed
' to the constructor, which Load, Save, the validation methods and the field editor handler read
' or change directly.
Imports Pelvera.Windows.Application.UI
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.Windows.Application.Text

Namespace AllListUpdatingWizard
''' <summary>
''' This view should be always used as wizard step so it implements IWizardViewTransition.
''' </summary>
Friend Class UpdateRulesView
    Implements IWizardViewTransition
    ''' <summary>
    ''' Set only in the constructor. Load and Save go through it to read and write
    ''' UpdateRuleSettings and metadataRules, and AddFieldsButton_Click hands it to the field editor
    ''' dialog.
    ''' </summary>
    Dim oTaskSettings As TaskSettings
    ''' <summary>
    ''' Cached UpdateRuleSettings of oTaskSettings. DisplayFilterRules and Save each reassign it
    ''' before use, so its value is current only after one of them has run.
    ''' </summary>
    Dim oMetadataRuleSettings As MetadataRuleSettings
    ''' <summary>
    ''' Assigned from oTaskSettings.metadataRules in Save and IsSubRulesEnabled. Save adds the
    ''' rebuilt rules through this reference after clearing oTaskSettings.metadataRules.
    ''' </summary>
    Dim oMetadataRule As List(Of UpdateRules)
    Dim mdt1 As DateTime
    Dim mdt2 As DateTime
    ''' <summary>
    ''' Result flag of the last TryParseDate call. It is True when DateTime.Parse succeeded.
    ''' </summary>
    Dim blate As Boolean
    ''' <summary>
    ''' Written by TryParseDate. It holds the short-date text when parsing succeeds, or the
    ''' unchanged input when it fails.
    ''' </summary>
    Dim sDate As String

    ''' <summary>
    ''' Load later dereferences oTaskSettings, including Lookup and UpdateRuleSettings, without null
    ''' checks. A Nothing settings argument therefore fails when the step loads, not here.
    ''' </summary>
    Friend Sub New(ByVal title As String, ByVal oTaskSettingss As TaskSettings)
        MyBase.New(title)
        oTaskSettings = oTaskSettingss
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' The order of calls matters. HandleOperatorCombo reads FieldCombo.SelectedItem and
    ''' FieldCombo.Text, so DisplayFields must fill FieldCombo first. Because DisplayFields clears
    ''' the selection, the in-list operator is not offered on the first load.
    ''' </summary>
    Public Overrides Sub Load()
        MyBase.Load()
        ImportLabel.Text = My.Resources.ImportItemBasedOnCondition
        ' The two apply radio buttons are set to opposite states from a single flag. Each
        ' assignment can raise the shared CheckedChanged handler, which marks the view dirty and
        ' enables or disables RulesPanel.
        ApplyRadioButton.Checked = oTaskSettings.UpdateRuleSettings.ApplyImportCondition
        DontApplyRadioButton.Checked = Not oTaskSettings.UpdateRuleSettings.ApplyImportCondition
        DisplayFields(oTaskSettings)
        ' With string and multi-line enabled and range disabled, this gives the fullest operator
        ' set: the four comparisons, equal and not-equal, the three like-style operators, and the
        ' null tests unless the field text is the creator or modifier display.
        HandleOperatorCombo(True, True, False)
        ' Runs last because it sets the import radio buttons and the And/Or button state from the
        ' saved rules, after the apply buttons are already set.
        DisplayFilterRules(oTaskSettings)
    End Sub
    ''' <summary>
    ''' Writes the step's state back into oTaskSettings. The radio choices go into
    ''' UpdateRuleSettings, and metadataRules is rebuilt from the list box only when the apply
    ''' option is checked.
    ''' </summary>
    Public Overrides Sub Save()
        MyBase.Save()

        oMetadataRuleSettings = oTaskSettings.UpdateRuleSettings
        ' Clearing first means a repeated Save does not duplicate rules. It also means that with
        ' the apply option off, metadataRules ends up empty while ApplyImportCondition records
        ' False.
        oTaskSettings.metadataRules.Clear()
        oMetadataRule = oTaskSettings.metadataRules
        oMetadataRuleSettings.ApplyImportCondition = ApplyRadioButton.Checked
        ' Only ImportRadioButton's state is stored. DontImportRadioButton is treated as its
        ' negation, and DisplayFilterRules restores the pair that way.
        oMetadataRuleSettings.ImportIfRuleSatisfied = ImportRadioButton.Checked

        Dim addrules As UpdateRules
        If ApplyRadioButton.Checked Then
            For Each newItem As RuleItem In RulesList.Items
                ' DisplayRule and InternalRule of the list entry become the UpdateRules' two
                ' strings in that order. DisplayFilterRules reads them back in the same order.
                addrules = New UpdateRules(newItem.DisplayRule, newItem.InternalRule)
                If Not newItem.SubRule Is Nothing Then
                    ' The sub-rule is copied field by field into a MetadataSubRules, so the stored
                    ' rule holds no reference to the view-private SubRuleItem.
                    addrules.SubRules = New MetadataSubRules(newItem.SubRule.DisplayName, _
                                                             newItem.SubRule.InternalName, _
                                                             newItem.SubRule.Operator, _
                                                             newItem.SubRule.Value, _
                                                             newItem.SubRule.Type, _
                                                             newItem.SubRule.Relation)
                End If
                oMetadataRule.Add(addrules)
            Next
        End If
    End Sub
#Region "Sub Routines"
    ''' <summary>
    ''' This Sub used to set the Enable in the rule list buttons
    ''' </summary>
    ''' <param name="bEnable"></param>
    ''' <remarks></remarks>
    Private Sub ApplyRulesPanels(Optional ByVal bEnable As Boolean = True)
        ' All six buttons act on existing list entries. Callers pass False when the list becomes
        ' empty and True after a rule is added or the saved rules are shown.
        OpenBracketButton.Enabled = bEnable
        CloseBracketButton.Enabled = bEnable
        DeleteOpenBracketButton.Enabled = bEnable
        DeleteCloseBracketButton.Enabled = bEnable
        DeleteRuleButton.Enabled = bEnable
        ClearAllButton.Enabled = bEnable
    End Sub
    ''' <summary>
    ''' set the rules panel enable,disable
    ''' </summary>
    ''' <param name="bEnable"></param>
    ''' <remarks></remarks>
    Private Sub ApplyRulesPanels1(Optional ByVal bEnable As Boolean = True)
        ' Called from the apply radio handler, so the whole rule editor is disabled while the
        ' condition is not applied.
        RulesPanel.Enabled = bEnable
    End Sub
    ''' <summary>
    ''' This Sub used to set the Enable in Value Control based on Operator Selected
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OperatorSelect()
        ' Enables or disables the value controls for the chosen operator. The null tests take no
        ' value, so the text box and date picker are both disabled for them. Any other operator,
        ' including empty text, enables them.
        Dim bEnable As Boolean
        Dim irEnable As Integer
        If OperatorCombo.Text = My.Resources.IsNull _
            OrElse OperatorCombo.Text = My.Resources.IsNotNull Then
            irEnable = 0
        Else
            irEnable = 1
        End If
        ' CBool maps the 0 from the null-test branch to False and the 1 from the other branch to
        ' True.
        bEnable = CBool(irEnable)
        ValueText.Enabled = bEnable
        ValueDate.Enabled = bEnable
    End Sub
    ''' <summary>
    ''' This Sub used to Set the Field in the Field Combo Based on source file
    ''' </summary>
    ''' <param name="oTaskSettings"></param>
    ''' <remarks></remarks>
    Private Sub DisplayFields(ByVal oTaskSettings As TaskSettings)
        ' Cleared first, so calling this again after the field editor dialog rebuilds the list
        ' without duplicate entries. Clearing also drops the current selection.
        FieldCombo.Items.Clear()
        ' Fields are added only when a metadata file name is set and its ContentTable is loaded.
        ' Otherwise the combo stays empty, and ValidateCurrentRule then rejects every rule for
        ' lack of a field.
        If oTaskSettings.Lookup.MetadataFile <> "" Then
            If Not oTaskSettings.Lookup.ContentTable Is Nothing Then
                ' Adding  the library fields into Field Combo
                For Each Detail As DataColumn In oTaskSettings.Lookup.ContentTable.Columns
                    ' Each lookup column becomes a string field whose display and internal names
                    ' are both the column name, grouped under the metadata resource.
                    FieldCombo.Items.Add(New FieldItem(Detail.ColumnName, My.Resources.Metadata, _
                                                       Detail.ColumnName, My.Resources.String, FieldComeFrom.MetadataFile))
                Next
                ' Adding  the Sharepoint System Fields into Field Combo
                FieldCombo.Items.Add(New FieldItem(My.Resources.Created, _
                                       My.Resources.SystemFields, My.Resources.Created, My.Resources.String, FieldComeFrom.SharePointSystemFields))
                ' The system fields are added in a fixed order with fixed data types: Modified is
                ' DateTime, ApprovalStatus is Number and the rest are String. That data type later
                ' decides the operators and value control chosen in
                ' FieldCombo_SelectionChangeCommitted.
                FieldCombo.Items.Add(New FieldItem(My.Resources.Modified, _
                                       My.Resources.SystemFields, My.Resources.Modified, My.Resources.DateTime, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldItem(My.Resources.Type, _
                                       My.Resources.SystemFields, My.Resources.Type, My.Resources.String, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldItem(My.Resources.CreatedBy, _
                                       My.Resources.SystemFields, My.Resources.CreatedBy, My.Resources.String, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldItem(My.Resources.ModifiedBy, _
                                       My.Resources.SystemFields, My.Resources.ModifiedBy, My.Resources.String, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldItem(My.Resources.ApprovalStatus, _
                                       My.Resources.SystemFields, My.Resources.ApprovalStatus, My.Resources.Number, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldItem(My.Resources.ContentType, _
                                      My.Resources.SystemFields, My.Resources.ContentType, My.Resources.String, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldItem(My.Resources.HasCopyDestinations, _
                                       My.Resources.SystemFields, My.Resources.HasCopyDestinations, My.Resources.String, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldItem(My.Resources.CheckoutUser, _
                                       My.Resources.SystemFields, My.Resources.CheckoutUser, My.Resources.String, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldItem(My.Resources.ID, _
                                       My.Resources.SystemFields, My.Resources.ID, My.Resources.String, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldItem(My.Resources.FileSize, _
                                       My.Resources.SystemFields, My.Resources.FileSize, My.Resources.String, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldItem(My.Resources.Title, _
                                       My.Resources.SystemFields, My.Resources.Title, My.Resources.String, FieldComeFrom.SharePointSystemFields))
                ' Adding  the UserDefined Fields into Field Combo
                For Each Entry As FieldNameCollection In oTaskSettings.FieldNameCollection
                    ' User-defined entries without a display name are skipped. The rest get an
                    ' empty internal name, which AddRuleToFilter checks to decide that the rule
                    ' needs a SubRuleItem.
                    If Not String.IsNullOrEmpty(Entry.DisplayName) Then
                        FieldCombo.Items.Add(New FieldItem(Entry.DisplayName, My.Resources.SystemFields, _
                                                           "", Entry.FieldType, FieldComeFrom.UserDefinedFields))
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' This Sub used to set the Operator in the Operator Combo Object
    ''' </summary>
    ''' <param name="bStringEnable"></param>
    ''' <param name="bMutilineEnable"></param>
    ''' <param name="bRangeEnable"></param>
    ''' <remarks></remarks>
    Private Sub HandleOperatorCombo(Optional ByVal bStringEnable As Boolean = True, _
                                    Optional ByVal bMutilineEnable As Boolean = True, _
                                    Optional ByVal bRangeEnable As Boolean = False)
        ' Clear the Operator Combo item
        OperatorCombo.Items.Clear()
        ' Rebuilds OperatorCombo from three flags. With bRangeEnable True the list holds Between
        ' alone. Otherwise the list is assembled in order: comparisons if multi-line, then equal
        ' and not-equal, the in-list operator for two system fields, the like-style operators if
        ' string, and the null tests. Example: the date call (False, True, False) for Modified
        ' gives the four comparisons, equal, not-equal, in-list and the two null tests.
        If Not bRangeEnable Then
            If bMutilineEnable Then
                OperatorCombo.Items.Add(My.Resources.LessThan)
                OperatorCombo.Items.Add(My.Resources.LessThanOrEqualTo)
                OperatorCombo.Items.Add(My.Resources.GreaterThan)
                OperatorCombo.Items.Add(My.Resources.GreaterThanOrEqualTo)
            End If
            OperatorCombo.Items.Add(My.Resources.EqualTo)
            OperatorCombo.Items.Add(My.Resources.NotEqualTo)
            Dim derivedLookupValueFromProperty As FieldItem = CType(FieldCombo.SelectedItem, FieldItem)
            ' The in-list operator depends on the FieldCombo selection at call time. It is added
            ' only for the Type and Modified system fields, so this must run after the field
            ' selection has changed.
            If derivedLookupValueFromProperty IsNot Nothing _
                AndAlso derivedLookupValueFromProperty.Source = FieldComeFrom.SharePointSystemFields _
                AndAlso (derivedLookupValueFromProperty.DisplayName = My.Resources.Type Or derivedLookupValueFromProperty.DisplayName = My.Resources.Modified) Then
                ' Adding the in list operator to Operator Combo
                OperatorCombo.Items.Add(My.Resources.IsInList)
            End If
            If bStringEnable Then
                OperatorCombo.Items.Add(My.Resources.InBetween)
                OperatorCombo.Items.Add(My.Resources.LikeAtTheBeginningOf)
                OperatorCombo.Items.Add(My.Resources.LikeAtTheEndOf)
            End If
            ' The null tests are left out for the creator and modifier display fields. For those
            ' fields OperatorCombo_SelectedIndexChanged offers the values from fixed lists in
            ' ValueCombo.
            If Not (FieldCombo.Text = My.Resources.CreatorDisplay) And _
               Not (FieldCombo.Text = My.Resources.ModifierDisplay) Then
                ' Adding  the isnull,isnotnull to the Operator Combo
                OperatorCombo.Items.Add(My.Resources.IsNull)
                OperatorCombo.Items.Add(My.Resources.IsNotNull)
            End If
        Else
            ' Adding  the between to the Operator Combo
            OperatorCombo.Items.Add(My.Resources.Between)
        End If

    End Sub
    ''' <summary>
    ''' This Sub used to display the saved rules in the Rules List
    ''' </summary>
    ''' <param name="oTaskSettings"></param>
    ''' <remarks></remarks>
    Private Sub DisplayFilterRules(ByVal oTaskSettings As TaskSettings)
        ' Restores the import choice and fills RulesList from oTaskSettings.metadataRules. It also
        ' sets the And/Or buttons and list-edit buttons to match whether any rule exists.
        oMetadataRuleSettings = oTaskSettings.UpdateRuleSettings
        ' When the task has a configuration file, the saved import choice is restored. Otherwise
        ' the import option is checked by default and DontImportRadioButton is left as designed.
        If Not String.IsNullOrEmpty(CType(oTaskSettings, Pelvera.DocKIT.AllList.TaskBase).ConfigurationFile) Then
            'Selecting the UpdateifRule or DontUpdateifRule is Based On the Setting 
            ImportRadioButton.Checked = oMetadataRuleSettings.ImportIfRuleSatisfied
            DontImportRadioButton.Checked = Not oMetadataRuleSettings.ImportIfRuleSatisfied
        Else
            ImportRadioButton.Checked = True
        End If
        ' Clear the rules  item in the Rules List
        RulesList.Items.Clear()
        ' If No Rules is present
        If Me.oTaskSettings.metadataRules.Count = 0 Then
            ' With no rules, only the And button stays enabled and all list-edit buttons are off.
            ' AddRuleToFilter drops the connector for the first rule anyway, so the And/Or choice
            ' has no effect there.
            OrToFilterButton.Enabled = False
            ApplyRulesPanels(False)
        Else
            Dim index As Integer = 0
            For Each newItem As UpdateRules In Me.oTaskSettings.metadataRules
                ' The saved DisplayRule and InternalRule are put back into a list entry in the
                ' same order Save wrote them. A saved sub-rule is turned back into a SubRuleItem
                ' with the same six parts.
                Dim oCondTuple As New RuleItem(newItem.DisplayRule, newItem.InternalRule)
                If Not newItem.SubRules Is Nothing Then
                    oCondTuple.SubRule = New SubRuleItem _
                                        (newItem.SubRules.DisplayName, newItem.SubRules.InternalName, _
                                        newItem.SubRules.Operator, newItem.SubRules.Value, newItem.SubRules.Type, newItem.SubRules.Relation)
                End If
                ' Adding  the rule items in the rule list 
                RulesList.Items.Add(oCondTuple)
                index += 1
            Next
            ' The And button shows its replacement text once the list has rules. ClearAll and
            ' DeleteRuleFromList restore the original text when the list empties.
            AndToFilterButton.Text = My.Resources.AndButtonTextReplace
            OrToFilterButton.Enabled = True
            ApplyRulesPanels(True)
        End If
    End Sub
#End Region
#Region "Control Events"
    ''' <summary>
    ''' Both connector buttons share this handler, and the sender decides whether the new rule is
    ''' prefixed with the And or the Or connector.
    ''' </summary>
    Private Sub FromViewRulesControls_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles OrToFilterButton.Click, AndToFilterButton.Click
        ' ValidateCurrentRule returns a boxed Boolean, hence the CBool. On any failure it has
        ' already shown a message, and no rule is added and the view is not marked dirty.
        If CBool(ValidateCurrentRule()) Then
            If sender Is AndToFilterButton Then
                AddRuleToFilter(My.Resources.AndOpreationUse)
            ElseIf sender Is OrToFilterButton Then
                AddRuleToFilter(My.Resources.OrOpreationUse)
            End If
            IsDirty = True
        End If
    End Sub

    ''' <summary>
    ''' All list-edit buttons share this handler and dispatch on the sender. IsDirty is set after
    ''' every click, even when no item is selected and nothing changes.
    ''' </summary>
    Private Sub FromViewRulesListControls_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles OpenBracketButton.Click, CloseBracketButton.Click, _
                DeleteOpenBracketButton.Click, DeleteCloseBracketButton.Click, _
                DeleteRuleButton.Click, ClearAllButton.Click
        If sender Is OpenBracketButton Then
            AddBracketToSelectedItem(True)
        ElseIf sender Is CloseBracketButton Then
            AddBracketToSelectedItem(False)
        ElseIf sender Is DeleteOpenBracketButton Then
            DeleteBracketFromSelectedItem(True)
        ElseIf sender Is DeleteCloseBracketButton Then
            DeleteBracketFromSelectedItem(False)
        ElseIf sender Is DeleteRuleButton Then
            ' Deleting the selected rules from rule list
            DeleteRuleFromList()
        ElseIf sender Is ClearAllButton Then
            'clear all the Rules List   
            RulesList.Items.Clear()
            ' Clearing the list puts the buttons into the same empty-list state that
            ' DisplayFilterRules and DeleteRuleFromList use.
            AndToFilterButton.Text = My.Resources.AndButtonText
            OrToFilterButton.Enabled = False
            ApplyRulesPanels(False)
        End If
        IsDirty = True
    End Sub
    Private Sub ImportRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
       Handles ImportRadioButton.CheckedChanged, DontImportRadioButton.CheckedChanged
        ' Both import radio buttons share this handler. Unlike the apply buttons, they change only
        ' the dirty flag and not the state of any control.
        IsDirty = True
    End Sub
    Private Sub ApplyRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) _
        Handles ApplyRadioButton.CheckedChanged, DontApplyRadioButton.CheckedChanged
        IsDirty = True
        ' RulesPanel follows the apply option, so rules can be edited only while the condition is
        ' applied.
        ApplyRulesPanels1(ApplyRadioButton.Checked)
    End Sub
    ''' <summary>
    ''' Checks bracket balance over all entries, using their InternalRule strings in list order.
    ''' Open and close counts accumulate entry by entry, and the scan stops once the running close
    ''' count passes the open count, which leaves the totals unequal and returns False. Example:
    ''' entries containing "(" then ")" give 1 and 1, so True. An entry with ")" before any "("
    ''' stops at 0 open and 1 close, so False.
    ''' </summary>
    Private Function ValidateInput() As Boolean
        Dim icloseBracket As Integer
        Dim iopenBracket As Integer = 0
        icloseBracket = 0
        Dim bReturn As Boolean = False
        Try
            For Each selectedItem As RuleItem In RulesList.Items
                ' Because InternalRule embeds FieldItem.ToInternalExpression, which ends with the
                ' close bracket resource, the brackets inside each field expression are counted as
                ' well as those the user added.
                iopenBracket = iopenBracket + CountOccurrences(selectedItem.InternalRule, My.Resources.OpenBracket)
                icloseBracket = icloseBracket + CountOccurrences(selectedItem.InternalRule, My.Resources.CloseBracket)
                If icloseBracket > iopenBracket Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' If an InternalRule is Nothing, IndexOf throws inside CountOccurrences. The error is
            ' logged here and the result compares only the counts gathered so far.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrorLogAppName, _
                                                     My.Resources.ValidateInputError, _
                                                     ex.Message)
        Finally
            ' Runs in Finally, so a result is computed even after an exception, and this
            ' comparison alone decides the return value.
            bReturn = (iopenBracket = icloseBracket)
        End Try
        Return bReturn
    End Function
    ''' <summary>
    ''' Each pass searches from one character past the previous match and adds one. The last pass is
    ''' the miss that returns -1, which is why one is subtracted at the end. Example: "a(b(c" with
    ''' "(" matches at 1 and 3, then misses, so three passes give a count of 2. Empty text gives 0.
    ''' An empty search string matches at each position until the start index passes the end, where
    ''' IndexOf throws.
    ''' </summary>
    Public Function CountOccurrences(ByVal text As String, ByVal toBeFound As String) As Integer
        Dim iCount As Integer = 0
        Dim index As Integer = -1
        Do
            index = text.IndexOf(toBeFound, index + 1)
            iCount = iCount + 1
        Loop Until index = -1
        iCount = iCount - 1
        Return iCount
    End Function
#Region "Validate"
    ''' <summary>
    ''' Runs the base validation first. Only when the apply option is checked does it then require
    ''' at least one rule, matching sub-rule types and balanced brackets. Each failed check shows
    ''' its own message and returns False, and any exception is logged and reported as not valid.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Dim bValidate As Boolean = False
        Try
            If Not MyBase.Validate() Then
                Return False
            End If

            If ApplyRadioButton.Checked Then
                ' An applied condition with no rules is rejected before the other checks, which
                ' would otherwise pass on an empty list.
                If RulesList.Items.Count = 0 Then
                    MessageBox.Show(My.Resources.ApplyRuleZeroError, _
                           My.Resources.AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.SetFocus()
                    Return False
                End If

                ' A True result from IsSubRulesEnabled means a mismatch was found and its message
                ' has already been shown, so True here means the step is invalid.
                If IsSubRulesEnabled() Then
                    Return False
                End If
                If ValidateInput() Then
                    bValidate = True
                    Return bValidate
                Else
                    MessageBox.Show(My.Resources.EqualOpenBracketAndClosedBracket, _
                            My.Resources.AppName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.SetFocus()
                    Return False
                End If
            Else
                ' With the condition not applied, Save ignores the list, so the rules are not
                ' checked.
                bValidate = True
            End If
        Catch ex As Exception
            bValidate = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrorLogAppName, _
                                                My.Resources.ValidateError, _
                                               ex.Message)
        End Try
        Return bValidate
    End Function
    ''' <summary>
    ''' Compares each sub-rule in RulesList with the sub-rules stored in
    ''' oTaskSettings.metadataRules, which reflect the last Save or the loaded settings. A stored
    ''' sub-rule with the same display name but a different Type triggers the reconfigure message
    ''' and makes the result True.
    ''' </summary>
    Private Function IsSubRulesEnabled() As Boolean
        Dim flag As Boolean = False
        oMetadataRule = oTaskSettings.metadataRules
        For Each newItem As RuleItem In RulesList.Items
            For Each Entry As UpdateRules In oMetadataRule
                ' The plain And evaluates both Nothing tests, which is harmless here because
                ' neither side dereferences anything.
                If Not Entry.SubRules Is Nothing And Not newItem.SubRule Is Nothing Then
                    If Entry.SubRules.DisplayName = newItem.SubRule.DisplayName Then
                        If Entry.SubRules.Type <> newItem.SubRule.Type Then
                            flag = True
                            MessageBox.Show(My.Resources.FilterRuleReconfigure + newItem.SubRule.DisplayName + My.Resources.PleaseReconfigure)
                            ' Exit For leaves only the inner loop, and the outer loop moves on to
                            ' the next list entry. One message can therefore appear for each
                            ' mismatching entry.
                            Exit For
                        End If
                    End If
                End If
            Next
        Next
        Return flag
    End Function
#End Region
    ''' <summary>
    ''' Checks the editor controls before a rule is added: a field and an operator must be chosen.
    ''' For a Number field, any operator other than the two null tests also needs a value that
    ''' Int32.TryParse accepts. Each failure shows a control error, focuses that control when it can
    ''' take focus, and returns False. Exceptions are logged and count as invalid.
    ''' </summary>
    Private Function ValidateCurrentRule() As Object
        Dim itemMatch As FieldItem = Nothing
        Dim firstChar As Integer = 0
        Dim bisValue As Boolean = False
        Try
            ' When nothing is selected, itemMatch is Nothing and the number check is skipped. Only
            ' the text checks below then apply.
            itemMatch = CType(FieldCombo.SelectedItem, FieldItem)
            If FieldCombo.Text.Trim = String.Empty Then
                ShowControlError(FieldCombo, My.Resources.RuleError, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If FieldCombo.CanFocus Then
                    FieldCombo.Focus()
                End If
                Me.SetFocus()
                Return False
            End If
            If OperatorCombo.Text.Trim = String.Empty Then
                ShowControlError(OperatorCombo, My.Resources.OperatorNoneSelected, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If OperatorCombo.CanFocus Then
                    OperatorCombo.Focus()
                End If
                Me.SetFocus()
                Return False
            End If
            If itemMatch IsNot Nothing AndAlso itemMatch.DataType = My.Resources.Number Then
                If OperatorCombo.Text.Trim <> My.Resources.IsNull AndAlso OperatorCombo.Text.Trim <> My.Resources.IsNotNull Then
                    ' Example: "42" passes, while "4.2", an empty box and "99999999999" fail,
                    ' because only whole numbers in the 32-bit range parse.
                    If Int32.TryParse(ValueText.Text, firstChar) Then
                        bisValue = True
                    Else
                        ShowControlError(ValueText, My.Resources.InvalidIntegerText, "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        If ValueText.CanFocus Then
                            ValueText.Focus()
                        End If
                        Me.SetFocus()
                        Return False
                    End If
                Else
                    bisValue = True
                End If
            Else
                bisValue = True
            End If
        Catch ex As Exception
            bisValue = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrorLogAppName, _
                                                My.Resources.ValidateCurrentRuleError, _
                                              ex.Message)
        End Try
        Return bisValue
    End Function

#End Region
#Region "Add Rules"
    ''' <summary>
    ''' Builds one rule from the editor controls and appends it to RulesList. internalString uses
    ''' the field's display form (ToString) with the typed value and becomes the entry's
    ''' DisplayRule. valuesString uses ToInternalExpression with an operator-specific encoding of
    ''' the value and becomes the InternalRule. Both start with the connector literal. Exceptions,
    ''' such as a Nothing field selection at the Source check, are logged and no rule is added.
    ''' </summary>
    Private Sub AddRuleToFilter(ByVal literal As String)
        Dim internalString As String
        Dim selectedItem As FieldItem
        Dim valuesString As String = Nothing
        Dim oMetadataRuleItem As RuleItem = Nothing
        Dim oCondValueTuple As SubRuleItem = Nothing
        Try
            Dim sValue As String
            Dim parsedDate As DateTime
            ' The connector is emptied when the list is empty, so the first rule never starts with
            ' And or Or and every later one does. DeleteRuleFromList keeps that rule when the
            ' first entry is removed.
            literal = CStr(IIf(RulesList.Items.Count > 0, literal, ""))
            selectedItem = CType(FieldCombo.SelectedItem, FieldItem)
            ' The value is taken from whichever control is visible, tested in the order text box,
            ' combo, date picker. FieldCombo_SelectionChangeCommitted and
            ' OperatorCombo_SelectedIndexChanged decide which one that is.
            If ValueText.Visible Then
                sValue = ValueText.Text
            ElseIf ValueCombo.Visible Then
                sValue = ValueCombo.Text
            Else
                sValue = ValueDate.Text
            End If

            ' User-defined fields with an empty internal name, as DisplayFields creates them, get
            ' a SubRuleItem that holds the field, operator, value, type and connector separately.
            If selectedItem.Source = FieldComeFrom.UserDefinedFields Then
                oCondValueTuple = Nothing
                If String.IsNullOrEmpty(selectedItem.InternalName) Then
                    oCondValueTuple = New SubRuleItem(selectedItem.DisplayName, _
                                    "", _
                                    OperatorCombo.Text, _
                                    sValue, _
                                    selectedItem.DataType, _
                                    literal)
                End If
            End If

            ' The null tests take no value, so both strings end with the operator text.
            If OperatorCombo.Text = My.Resources.IsNull OrElse OperatorCombo.Text = My.Resources.IsNotNull Then
                valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() _
                    + My.Resources.afterSource + OperatorCombo.Text
                internalString = literal + My.Resources.beforesource + selectedItem.ToString() _
                    + My.Resources.afterSource + OperatorCombo.Text
            ElseIf OperatorCombo.Text = My.Resources.LikeAtTheBeginningOf Then
                ' For a match at the beginning, the wildcard goes after the value in the internal
                ' string, while the display string shows the plain quoted value.
                valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() _
                    + My.Resources.beforeValue + StringFormat.Quotes(sValue + My.Resources.Wildcard)
                internalString = literal + My.Resources.beforesource + selectedItem.ToString() + My.Resources.afterSource _
                    + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(sValue)
            ElseIf OperatorCombo.Text = My.Resources.LikeAtTheEndOf Then
                ' For a match at the end, the wildcard goes before the value in the internal
                ' string.
                valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() _
                    + My.Resources.beforeValue + StringFormat.Quotes(My.Resources.Wildcard + sValue)
                internalString = literal + My.Resources.beforesource + selectedItem.ToString() + My.Resources.afterSource _
                    + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(sValue)
            ElseIf OperatorCombo.Text = My.Resources.InBetween Then
                ' For the in-between match, the value is wrapped in wildcards on both sides in the
                ' internal string.
                valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() _
                    + My.Resources.beforeValue + StringFormat.Quotes(My.Resources.Wildcard + sValue + My.Resources.Wildcard)
                internalString = literal + My.Resources.beforesource + selectedItem.ToString() + My.Resources.afterSource _
                    + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(sValue)
            ElseIf OperatorCombo.Text = My.Resources.Between Then
                ' The range form writes the internal field expression twice: once with the value
                ' wrapped in the two Inbetween resources, and once with the plain value. It then
                ' ends with a close bracket. There is one value control, so both parts use the
                ' same sValue.
                valuesString = literal + My.Resources.beforeRangeSource + selectedItem.ToInternalExpression() _
                    + My.Resources.beforeValue + StringFormat.Quotes(My.Resources.Inbetween + sValue + My.Resources.Inbetween1) _
                    + My.Resources.beforeSecondSource + selectedItem.ToInternalExpression() + My.Resources.beforeSecondValue _
                    + StringFormat.Quotes(sValue) + My.Resources.CloseBracket
                internalString = literal + My.Resources.beforesource + selectedItem.ToString() + My.Resources.afterSource _
                    + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(sValue)
            ElseIf OperatorCombo.Text = My.Resources.IsInList Then
                ' This branch always creates a SubRuleItem carrying the internal field expression
                ' and the internal in-list operator. It replaces any SubRuleItem made above for
                ' user-defined fields.
                valuesString = literal + My.Resources.beforesource + selectedItem.ToString() _
                    + My.Resources.InListSeparator + StringFormat.Quotes(sValue)
                internalString = literal + My.Resources.beforesource + selectedItem.ToString() + My.Resources.afterSource _
                    + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(sValue)
                oCondValueTuple = Nothing
                oCondValueTuple = New SubRuleItem(selectedItem.DisplayName, _
                                selectedItem.ToInternalExpression(), _
                                My.Resources.IsInListInternal, _
                                sValue, _
                                selectedItem.DataType, _
                                literal)
            ElseIf selectedItem.DisplayName = My.Resources.FileSize Then
                ' For the FileSize field, the value is compared with a series of unit resource
                ' strings, and each match writes its own fixed numeric literal into the internal
                ' string. A value that matches none of them leaves valuesString as Nothing.
                If sValue = My.Resources.Byte Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(1200)
                ElseIf sValue = My.Resources.KB Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(201)
                ElseIf sValue = My.Resources.MB Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(104)
                ElseIf sValue = My.Resources.GB Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(303)
                ElseIf sValue = My.Resources.TB Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(302)
                ElseIf sValue = My.Resources.PB Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(105)
                ElseIf sValue = My.Resources.EB Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(120)
                ElseIf sValue = My.Resources.ZB Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(130)
                ElseIf sValue = My.Resources.YB Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(110)
                ElseIf sValue = My.Resources.MillionBytes Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(204)
                ElseIf sValue = My.Resources.MicroSeconds Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(108)
                ElseIf sValue = My.Resources.Exa Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(101)
                ElseIf sValue = My.Resources.MicroMeters Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(106)
                ElseIf sValue = My.Resources.NanoMeters Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(150)
                ElseIf sValue = My.Resources.mol Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(100)
                ElseIf sValue = My.Resources.BNA Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(212)
                ElseIf sValue = My.Resources.NO Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(-1)
                ElseIf sValue = My.Resources.Deca Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(1100)
                ElseIf sValue = My.Resources.Hecto Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(103)
                ElseIf sValue = My.Resources.joule Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(114)
                ElseIf sValue = My.Resources.term Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(116)
                ElseIf sValue = My.Resources.hertz Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(207)
                ElseIf sValue = My.Resources.Rad Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(200)
                ElseIf sValue = My.Resources.gram Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(202)
                ElseIf sValue = My.Resources.tex Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(117)
                ElseIf sValue = My.Resources.liter Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(109)
                ElseIf sValue = My.Resources.minute Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(301)
                ElseIf sValue = My.Resources.centiframe Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(102)
                ElseIf sValue = My.Resources.dekatem Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(107)
                ElseIf sValue = My.Resources.gigadiopter Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(210)
                ElseIf sValue = My.Resources.gilote Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(211)
                ElseIf sValue = My.Resources.kilocaloric Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(112)
                ElseIf sValue = My.Resources.megavector Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(119)
                ElseIf sValue = My.Resources.nanolumen Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(113)
                ElseIf sValue = My.Resources.mikroli Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(111)
                ElseIf sValue = My.Resources.nanompere Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(140)
                ElseIf sValue = My.Resources.oltulping Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(118)
                ElseIf sValue = My.Resources.pentagram Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(115)
                End If
                ' The display string here always shows the raw value in quotes, whichever unit
                ' branch set the internal string.
                internalString = literal + My.Resources.beforesource + selectedItem.ToString() + My.Resources.afterSource _
                    + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(sValue)
            ElseIf selectedItem.DisplayName = My.Resources.Title Then
                ' The Title field has its own five recognised values, each mapped to a different
                ' fixed literal in the internal string. Any other value leaves valuesString as
                ' Nothing.
                If sValue = My.Resources.MicroSeconds Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(3)
                ElseIf sValue = My.Resources.Deca Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(5)
                ElseIf sValue = My.Resources.Default3Display Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(0)
                ElseIf sValue = My.Resources.Exa Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(1)
                ElseIf sValue = My.Resources.centiframe Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(4)
                End If
                internalString = literal + My.Resources.beforesource + selectedItem.ToString() + My.Resources.afterSource _
                    + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(sValue)
            Else
                ' The date test runs first for the date fields (those that get the date picker).
                ' A value DateTime.TryParse accepts under the current culture is written as a date.
                parsedDate = DateTime.MinValue
                ' On success the internal string gets the parsed date reformatted with the
                ' DateFormat resource, while the display string keeps the text as entered. If
                ' parsing fails, for example on plain words in a Modified rule, the rule falls
                ' through to the number or quoted-string form below.
                If (selectedItem.DisplayName.ToLower = My.Resources.ModifiedDisplay OrElse selectedItem.DisplayName.ToLower = My.Resources.CreatedDisplay OrElse selectedItem.DataType = My.Resources.DateTime) _
                        AndAlso DateTime.TryParse(sValue, parsedDate) Then
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.beforeDateTime + parsedDate.ToString(My.Resources.DateFormat) + My.Resources.afterDateTime
                    internalString = literal + My.Resources.beforesource + selectedItem.ToString() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.beforeDateTime + sValue + My.Resources.afterDateTime
                ElseIf selectedItem.DisplayName = My.Resources.ApprovalStatus Or selectedItem.DataType = My.Resources.Number Or selectedItem.DataType = My.Resources.IntegerType Then
                    ' Approval status, Number and IntegerType fields are written unquoted in both
                    ' strings, with the value inserted exactly as entered.
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + sValue
                    internalString = literal + My.Resources.beforesource + selectedItem.ToString() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + sValue
                Else
                    ' All other fields use a quoted string comparison in both strings.
                    valuesString = literal + My.Resources.beforesource + selectedItem.ToInternalExpression() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(sValue)
                    internalString = literal + My.Resources.beforesource + selectedItem.ToString() + My.Resources.afterSource _
                        + OperatorCombo.Text + My.Resources.argumentsplitter + StringFormat.Quotes(sValue)
                End If
            End If

            ' When a SubRuleItem exists, the entry keeps only its display string and an empty
            ' InternalRule. The SubRuleItem then carries the filter for Save to copy into
            ' MetadataSubRules.
            If Not oCondValueTuple Is Nothing Then
                oMetadataRuleItem = New RuleItem(internalString, "")
            Else
                oMetadataRuleItem = New RuleItem(internalString, valuesString)
            End If

            oMetadataRuleItem.SubRule = oCondValueTuple
            RulesList.Items.Add(oMetadataRuleItem)
            ' Once any rule exists, the Or button is enabled and the And button shows its
            ' replacement text, matching what DisplayFilterRules sets for a non-empty list.
            AndToFilterButton.Text = My.Resources.AndButtonTextReplace
            OrToFilterButton.Enabled = True
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrorLogAppName, _
                                                 My.Resources.AddRuleToFilterError, _
                                                 ex.Message)
        Finally
            ' Runs in Finally, so the list-edit buttons are enabled even when building the rule
            ' threw and nothing was added.
            ApplyRulesPanels(True)
        End Try
    End Sub
#End Region
#Region "Add Brackets "
    ''' <summary>
    ''' Adds an open or close bracket to the selected entry, in both its display and internal
    ''' strings. Nothing happens when no entry is selected.
    ''' </summary>
    Private Sub AddBracketToSelectedItem(ByVal bFrontBracket As Boolean)
        Try
            Dim sBackupValueList As String
            Dim sBackupInternalList As String
            Dim index As Integer = RulesList.SelectedIndex
            If RulesList.Items.Count > 0 And index >= 0 Then
                Dim selectedItem As RuleItem = CType(RulesList.Items(index), RuleItem)
                sBackupValueList = selectedItem.DisplayRule
                sBackupInternalList = selectedItem.InternalRule

                If bFrontBracket Then
                    ' The first entry has no connector prefix, so its open bracket goes at the
                    ' very start of both strings.
                    If index = 0 Then
                        sBackupValueList = My.Resources.OpenBracket + sBackupValueList
                        sBackupInternalList = My.Resources.OpenBracket + sBackupInternalList
                    Else
                        ' Later entries begin with a connector occupying the first four
                        ' characters, which DeleteRuleFromList also cuts by four. The open bracket
                        ' is inserted at index 4, after that prefix. A display string shorter than
                        ' four characters would throw, and the error would be logged.
                        sBackupValueList = sBackupValueList.Substring(0, 4) + My.Resources.OpenBracket + sBackupValueList.Substring(4)
                        If Not String.IsNullOrEmpty(sBackupInternalList) Then
                            ' The internal string gets its bracket at the same index 4 whenever it
                            ' is non-empty.
                            sBackupInternalList = sBackupInternalList.Substring(0, 4) + My.Resources.OpenBracket + sBackupInternalList.Substring(4)
                        Else
                            ' A sub-rule entry has an empty InternalRule, so its open bracket is
                            ' appended there. DeleteBracketFromSelectedItem relies on this
                            ' placement.
                            sBackupInternalList = sBackupInternalList + My.Resources.OpenBracket
                        End If
                    End If
                Else
                    ' Close brackets are always appended to the end of both strings, whatever the
                    ' entry's position.
                    sBackupValueList = sBackupValueList + My.Resources.CloseBracket
                    sBackupInternalList = sBackupInternalList + My.Resources.CloseBracket
                End If

                selectedItem.DisplayRule = sBackupValueList
                selectedItem.InternalRule = sBackupInternalList
                ' Reassigning the entry at its index makes the ListBox show the changed
                ' DisplayRule, because editing the fields alone does not refresh the shown text.
                RulesList.Items(index) = selectedItem
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrorLogAppName, _
                                                 My.Resources.AddBracketToSelectedItemError, _
                                                 ex.Message)
        End Try
    End Sub
#End Region
#Region "Delete Brackets "
    ''' <summary>
    ''' Removes one bracket from the selected entry, but only when InternalRule shows one at the
    ''' expected place. The display string loses the character at the matching position.
    ''' </summary>
    Private Sub DeleteBracketFromSelectedItem(ByVal bFrontBracket As Boolean)
        Try
            Dim sBackupValueList As String
            Dim sBackupInternalList As String
            Dim index As Integer = RulesList.SelectedIndex
            If RulesList.Items.Count > 0 And index >= 0 Then
                Dim selectedItem As RuleItem = CType(RulesList.Items(index), RuleItem)
                sBackupValueList = selectedItem.DisplayRule
                sBackupInternalList = selectedItem.InternalRule

                If bFrontBracket Then
                    If index = 0 Then
                        ' For the first entry, the bracket must be the first character of
                        ' InternalRule, and the first character of both strings is dropped.
                        If sBackupInternalList.StartsWith(My.Resources.OpenBracket) Then
                            sBackupValueList = sBackupValueList.Substring(1)
                            sBackupInternalList = sBackupInternalList.Substring(1)
                        End If
                    Else
                        ' A sub-rule rule has its open brackets appended to an empty
                        ' InternalRule, so they sit at the start of it.
                        If Not selectedItem.SubRule Is Nothing Then
                            If sBackupInternalList.StartsWith(My.Resources.OpenBracket) Then
                                ' The display string loses the character after its four-character
                                ' connector, and the internal string loses its first character.
                                sBackupValueList = sBackupValueList.Substring(0, 4) + sBackupValueList.Substring(5)
                                sBackupInternalList = sBackupInternalList.Substring(1)
                            End If
                        ElseIf sBackupInternalList.IndexOf(My.Resources.OpenBracket, 4, 1) <> -1 Then
                            ' IndexOf with start 4 and count 1 tests only the character at index
                            ' 4, right after the connector. An InternalRule shorter than five
                            ' characters makes IndexOf throw, and the error is logged.
                            sBackupValueList = sBackupValueList.Substring(0, 4) + sBackupValueList.Substring(5)
                            sBackupInternalList = sBackupInternalList.Substring(0, 4) + sBackupInternalList.Substring(5)
                        End If
                    End If
                Else
                    ' Only a close bracket at the very end of InternalRule is removed, together
                    ' with the last character of the display string.
                    If sBackupInternalList.EndsWith(My.Resources.CloseBracket) Then
                        sBackupValueList = sBackupValueList.Substring(0, sBackupValueList.Length - 1)
                        sBackupInternalList = sBackupInternalList.Substring(0, sBackupInternalList.Length - 1)
                    End If
                End If

                selectedItem.DisplayRule = sBackupValueList
                selectedItem.InternalRule = sBackupInternalList
                RulesList.Items(index) = selectedItem

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrorLogAppNameDoc, _
                                                        My.Resources.DelBracketFromSelectedItemError, _
                                                         ex.Message)
        End Try
    End Sub
#End Region

#Region "Delete Rule "
    ''' <summary>
    ''' Removes the selected entry, then makes sure the new first entry has no connector. If its
    ''' InternalRule starts with the And or Or resource, four characters are cut from both strings.
    ''' Example: with two rules, deleting the first leaves the second without its leading connector.
    ''' </summary>
    Private Sub DeleteRuleFromList()
        Try
            Dim index As Integer = RulesList.SelectedIndex
            If index <> -1 Then
                RulesList.Items.RemoveAt(index)
            End If
            If RulesList.Items.Count > 0 Then
                Dim selectedItem As RuleItem = CType(RulesList.Items(0), RuleItem)
                ' The test reads InternalRule, so an entry whose InternalRule is empty, as with a
                ' sub-rule, keeps the connector in its display string.
                If selectedItem.InternalRule.StartsWith(My.Resources.AndOpreationUse) Then
                    selectedItem.InternalRule = selectedItem.InternalRule.Substring(4)
                    selectedItem.DisplayRule = selectedItem.DisplayRule.Substring(4)
                ElseIf selectedItem.InternalRule.StartsWith(My.Resources.OrOpreationUse) Then
                    selectedItem.InternalRule = selectedItem.InternalRule.Substring(4)
                    selectedItem.DisplayRule = selectedItem.DisplayRule.Substring(4)
                End If
                RulesList.Items(0) = selectedItem
                ' Selecting the first entry keeps a target selected for the bracket and delete
                ' buttons.
                RulesList.SelectedIndex = 0
                ApplyRulesPanels(True)
            Else
                ' An empty list returns the buttons to the state DisplayFilterRules uses when no
                ' rules exist.
                AndToFilterButton.Text = My.Resources.AndButtonText
                OrToFilterButton.Enabled = False
                ApplyRulesPanels(False)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrorLogAppNameDoc, _
                                                     My.Resources.DeleteRuleFromListError, _
                                                     ex.Message)
        End Try
    End Sub
    Private Sub OperatorCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) _
       Handles OperatorCombo.SelectionChangeCommitted
        ' Runs only on a user-committed choice, so operator changes made in code, such as by
        ' HandleOperatorCombo, leave the value controls' enabled state as it was.
        OperatorSelect()
    End Sub
#End Region
#Region "handlers"
    ''' <summary>
    ''' Rebuilds the operator list and picks the value control for the chosen field. Date fields get
    ''' the comparisons and the date picker. Type fields get equal and not-equal with ValueCombo.
    ''' File size and Number fields get the comparisons and the text box. Boolean and bytes fields
    ''' get Between only, and anything else gets the string operators with the text box.
    ''' </summary>
    Private Sub FieldCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) _
        Handles FieldCombo.SelectionChangeCommitted
        Dim idinSource As String
        Dim selectedItem As FieldItem
        selectedItem = CType(FieldCombo.SelectedItem, FieldItem)
        idinSource = Nothing
        If selectedItem IsNot Nothing Then
            ' The display name is lower-cased before being compared with the display resources.
            ' The DateTime, Number, Boolean and bytes checks use DataType as it is.
            idinSource = selectedItem.DisplayName.ToLower
            If idinSource = My.Resources.ModifiedDisplay OrElse _
                    idinSource = My.Resources.CreatedDisplay OrElse _
                    selectedItem.DataType = My.Resources.DateTime Then
                HandleOperatorCombo(False, True, False)
                ValueText.Visible = False
                ValueCombo.Visible = False
                ValueDate.Visible = True
                Label3.Text = My.Resources.Label22
            ElseIf idinSource = My.Resources.TypeDisplay Or idinSource = My.Resources.FileTypeDisplay Then
                ' The type fields get neither comparisons nor like-style operators. Their values
                ' are chosen from ValueCombo.
                HandleOperatorCombo(False, False, False)
                ValueDate.Visible = False
                ValueCombo.Visible = True
                ValueText.Visible = False
                Label3.Text = My.Resources.Label22
            ElseIf idinSource = My.Resources.FileSizeDisplay OrElse _
                selectedItem.DataType = My.Resources.Number Then
                ' The file size label resource differs from the one used for plain numbers. The
                ' text box is emptied so a value from the previous field is not reused.
                HandleOperatorCombo(False, True, False)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                If idinSource = My.Resources.FileSizeDisplay Then
                    Label3.Text = My.Resources.Labelsi
                Else
                    Label3.Text = My.Resources.Label22
                End If
                ValueText.Text = ""
            ElseIf selectedItem.DataType = My.Resources.Boolean _
                     Or selectedItem.DataType = My.Resources.bytes Then
                ' Range mode leaves Between as the only operator.
                HandleOperatorCombo(False, False, True)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                Label3.Text = My.Resources.Label22
                ValueText.Text = ""
            Else
                HandleOperatorCombo(True, False, False)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                Label3.Text = My.Resources.Label22
                ValueText.Text = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Parses under the current culture. On success, sDate holds the short date text and blate is
    ''' True. On any exception, sDate keeps the input unchanged and blate is False. The same flag is
    ''' returned.
    ''' </summary>
    Public Function TryParseDate(ByVal dateString As String) As Boolean
        Try
            sDate = DateTime.Parse(dateString).ToShortDateString
            blate = True
        Catch ex As Exception
            blate = False
            sDate = dateString
        End Try

        Return blate

    End Function
    ''' <summary>
    ''' Back is offered when the navigator names a previous view. An empty name is treated as being
    ''' the first step.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardViewTransition.SupportsBack
        Get
            Dim backView As String = Navigator.PreviousViewName
            Return If(backView = String.Empty, False, True)
        End Get
    End Property
    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardViewTransition.SupportsCancel
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Finish is offered only when there is no next view, so it is exactly the inverse of
    ''' SupportsNext.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardViewTransition.SupportsFinish
        Get
            Dim supportsnext As String = Navigator.NextViewName
            Return If(supportsnext = String.Empty, True, False)
        End Get
    End Property
    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardViewTransition.SupportsNext
        Get
            Dim nextView As String = Navigator.NextViewName
            Return If(nextView = String.Empty, False, True)
        End Get
    End Property
    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardViewTransition.ValidateOnBack
        Get
            ' Reports that the step does not need validating when moving back.
            Return False
        End Get
    End Property
#End Region
    ''' <summary>
    ''' After the field editor dialog returns OK, the field combo is rebuilt from the same settings
    ''' so new user-defined fields appear. The operator list is not rebuilt here.
    ''' </summary>
    Private Sub AddFieldsButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddFieldsButton.Click
        Dim editorDialog As New BdcRecordLookup.FieldNameEditorDialog(oTaskSettings)
        If (editorDialog.ShowDialog() = DialogResult.OK) Then
            DisplayFields(oTaskSettings)
        End If

    End Sub

    ''' <summary>
    ''' Switches to ValueCombo and fills it when the operator is the in-list one or the field is the
    ''' creator or modifier display field. Otherwise it shows the date picker or text box by the
    ''' field's data type and empties ValueCombo.
    ''' </summary>
    Private Sub OperatorCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OperatorCombo.SelectedIndexChanged
        If OperatorCombo.Text = My.Resources.IsInList Or FieldCombo.Text.Equals(My.Resources.CreatorDisplay) Or FieldCombo.Text.Equals(My.Resources.ModifierDisplay) Then
            ValueCombo.Items.Clear()
            ValueCombo.Visible = True
            ValueText.Visible = False
            ValueDate.Visible = False
            ' The creator display field is offered a long fixed list of value resources.
            ' AddRuleToFilter recognises each of them in its FileSize branch.
            If FieldCombo.Text.Equals(My.Resources.CreatorDisplay) Then
                ValueCombo.Items.Add(My.Resources.Byte)
                ValueCombo.Items.Add(My.Resources.KB)
                ValueCombo.Items.Add(My.Resources.MB)
                ValueCombo.Items.Add(My.Resources.GB)
                ValueCombo.Items.Add(My.Resources.TB)
                ValueCombo.Items.Add(My.Resources.PB)
                ValueCombo.Items.Add(My.Resources.EB)
                ValueCombo.Items.Add(My.Resources.ZB)
                ValueCombo.Items.Add(My.Resources.YB)
                ValueCombo.Items.Add(My.Resources.MillionBytes)
                ValueCombo.Items.Add(My.Resources.MicroSeconds)
                ValueCombo.Items.Add(My.Resources.Exa)
                ValueCombo.Items.Add(My.Resources.MicroMeters)
                ValueCombo.Items.Add(My.Resources.NanoMeters)
                ValueCombo.Items.Add(My.Resources.mol)
                ValueCombo.Items.Add(My.Resources.BNA)
                ValueCombo.Items.Add(My.Resources.NO)
                ValueCombo.Items.Add(My.Resources.Deca)
                ValueCombo.Items.Add(My.Resources.Hecto)
                ValueCombo.Items.Add(My.Resources.joule)
                ValueCombo.Items.Add(My.Resources.term)
                ValueCombo.Items.Add(My.Resources.hertz)
                ValueCombo.Items.Add(My.Resources.Rad)
                ValueCombo.Items.Add(My.Resources.gram)
                ValueCombo.Items.Add(My.Resources.tex)
                ValueCombo.Items.Add(My.Resources.liter)
                ValueCombo.Items.Add(My.Resources.minute)
                ValueCombo.Items.Add(My.Resources.centiframe)
                ValueCombo.Items.Add(My.Resources.dekatem)
                ValueCombo.Items.Add(My.Resources.gigadiopter)
                ValueCombo.Items.Add(My.Resources.gilote)
                ValueCombo.Items.Add(My.Resources.kilocaloric)
                ValueCombo.Items.Add(My.Resources.megavector)
                ValueCombo.Items.Add(My.Resources.nanolumen)
                ValueCombo.Items.Add(My.Resources.mikroli)
                ValueCombo.Items.Add(My.Resources.nanompere)
                ValueCombo.Items.Add(My.Resources.oltulping)
                ValueCombo.Items.Add(My.Resources.pentagram)
            ElseIf FieldCombo.Text.Equals(My.Resources.ModifierDisplay) Then
                ' The modifier display field is offered five fixed values. These are the same five
                ' that AddRuleToFilter recognises in its Title branch.
                ValueCombo.Items.Add(My.Resources.MicroSeconds)
                ValueCombo.Items.Add(My.Resources.Deca)
                ValueCombo.Items.Add(My.Resources.Default3Display)
                ValueCombo.Items.Add(My.Resources.Exa)
                ValueCombo.Items.Add(My.Resources.centiframe)
            ElseIf FieldCombo.Text.Equals(My.Resources.SharepointsiteDisplay) Or FieldCombo.Text.Equals(My.Resources.FolderNameDisplay) Then
                ' The outer Try also covers reading Lookup and Metadata before the inner Try
                ' starts. Both handlers log the same message.
                Try
                    Dim oldataTablelookup As DataTable
                    Dim olookupSettings As LookupDataFile = oTaskSettings.Lookup
                    Dim oMetadataSettings As MetadataSettings = oTaskSettings.Metadata
                    Try
                        oldataTablelookup = oTaskSettings.Lookup.ContentTable
                        If olookupSettings.MetadataFile <> String.Empty Then
                            If oldataTablelookup IsNot Nothing Then
                                For Each olookupColumn As DataColumn In oldataTablelookup.Columns
                                    ' The site and folder display fields are offered every lookup
                                    ' column except the one whose lower-cased name equals the
                                    ' TitleColumn resource. Nothing is added when no metadata file
                                    ' name or table is present.
                                    If olookupColumn.ColumnName.ToLower <> My.Resources.TitleColumn Then
                                        ValueCombo.Items.Add(olookupColumn.ColumnName)
                                    End If
                                Next olookupColumn
                            End If
                        End If
                    Catch ex As Exception
                        ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrorLogAppName, _
                                                                    My.Resources.LoadLookupError, _
                                                                    ex.Message)
                    End Try
                Catch ex As Exception
                    ErrorLog.ActiveErrorLogWriter.WriteToLog(My.Resources.ErrorLogAppName, _
                                                                    My.Resources.LoadLookupError, _
                                                                    ex.Message)
                End Try
            End If
        Else
            ' With no field selected, the visible value control is left unchanged and only the
            ' combo items are cleared.
            Dim oComboBoxItem As FieldItem = CType(FieldCombo.SelectedItem, FieldItem)
            If oComboBoxItem IsNot Nothing Then
                If oComboBoxItem.DataType = My.Resources.DateTime Then
                    ValueText.Visible = False
                    ValueCombo.Visible = False
                    ValueDate.Visible = True
                Else
                    ValueDate.Visible = False
                    ValueCombo.Visible = False
                    ValueText.Visible = True
                End If
            End If
            ' Emptied after the switch, so stale values are not left for a later in-list
            ' selection.
            ValueCombo.Items.Clear()
        End If

    End Sub
    ''' <summary>
    ''' One entry of RulesList. DisplayRule is what the box shows through ToString, and InternalRule
    ''' is the expression that Save persists and ValidateInput scans for brackets. SubRule, when
    ''' set, holds the parts of a user-defined or in-list rule, and InternalRule is then empty.
    ''' </summary>
    Private Class RuleItem

        Public DisplayRule As String

        Public InternalRule As String

        ''' <summary>
        ''' These display parts are set only by the six-argument constructor.
        ''' </summary>
        Public DisplayOperator As String

        Public DisplayValue As String

        Public DataType As String

        Public Relation As String

        Public SubRule As SubRuleItem = Nothing

        Public Sub New(ByVal mdlit As String, ByVal mdvalues As String)
            DisplayRule = mdlit
            InternalRule = mdvalues
        End Sub

        Public Sub New(ByVal mdlit As String, ByVal mdvalues As String, ByVal mdtext As String, ByVal mdvalue As String, ByVal mddatatype As String, ByVal mdrelation As String)
            DisplayRule = mdlit
            InternalRule = mdvalues
            DisplayOperator = mdtext
            DisplayValue = mdvalue
            DataType = mddatatype
            Relation = mdrelation

            ' This constructor also builds a SubRuleItem from the same six values, using the
            ' Relation field it has just set.
            SubRule = New SubRuleItem(mdlit, mdvalues, mdtext, mdvalue, mddatatype, Relation)
        End Sub
        ''' <summary>
        ''' The ListBox shows this text, which is why the bracket and delete code reassigns entries
        ''' after changing DisplayRule.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return DisplayRule
        End Function
    End Class
    ''' <summary>
    ''' Holds the parts of a rule whose filter is kept apart from the InternalRule string: field
    ''' display and internal names, operator, value, data type and the connector to the previous
    ''' rule. Save copies it into MetadataSubRules field for field, and DisplayFilterRules copies it
    ''' back. IsSubRulesEnabled compares entries by DisplayName and Type.
    ''' </summary>
    Private Class SubRuleItem
        ''' <summary>
        ''' Display of field Name
        ''' </summary>
        ''' <remarks></remarks>
        Public DisplayName As String
        ''' <summary>
        ''' Internal Name of Field
        ''' </summary>
        ''' <remarks></remarks>
        Public InternalName As String
        ''' <summary> 
        ''' Holds the Operator 
        ''' </summary>
        ''' <remarks></remarks>
        Public [Operator] As String
        ''' <summary>
        ''' Holds the value To be Checked
        ''' </summary>
        ''' <remarks></remarks>
        Public Value As String
        ''' <summary>
        ''' Holds the Data Type
        ''' </summary>
        ''' <remarks></remarks>
        Public [Type] As String
        ''' <summary>
        ''' Holds the relation to the previous rule
        ''' </summary>
        ''' <remarks></remarks>
        Public Relation As String


        ''' <summary>
        ''' The argument order matches the MetadataSubRules constructor call in Save and the
        ''' SubRuleItem call in DisplayFilterRules, so the two stay aligned.
        ''' </summary>
        Public Sub New(ByVal sdisplayName As String, ByVal sinternalName As String, ByVal soperator As String, ByVal svalue As String, ByVal stype As String, ByVal srelation As String)
            DisplayName = sdisplayName
            InternalName = sinternalName
            [Operator] = soperator
            Value = svalue
            [Type] = stype
            Relation = srelation
        End Sub
    End Class
    ''' <summary>
    ''' An entry of FieldCombo. DisplayName and InternalName give the two forms used in the rule
    ''' strings, Group labels where the field came from, DataType steers the operators and value
    ''' controls, and Source tells metadata columns, system fields and user-defined fields apart.
    ''' </summary>
    Private Class FieldItem
        Public DisplayName As String
        Public Group As String
        Public InternalName As String
        Public DataType As String
        ''' <summary>
        ''' The default is always overwritten by the constructor.
        ''' </summary>
        Public Source As FieldComeFrom = FieldComeFrom.MetadataFile

        Public Sub New(ByVal displayName As String, ByVal group As String, ByVal internalName As String, ByVal dataType As String, ByVal source As FieldComeFrom)
            Me.DisplayName = displayName
            Me.Group = group
            Me.InternalName = internalName
            Me.DataType = dataType
            Me.Source = source
        End Sub
        ''' <summary>
        ''' The combo shows this form, and the display strings embed it: the display name, the
        ''' conditionPaste resource, the group and a close bracket.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return DisplayName + My.Resources.conditionPaste + Group + My.Resources.CloseBracket
        End Function
        ''' <summary>
        ''' Same layout as ToString but with the internal name. A user-defined field has an empty
        ''' InternalName, so its expression starts directly with conditionPaste. The close bracket
        ''' here is also counted by ValidateInput.
        ''' </summary>
        Public Function ToInternalExpression() As String
            Return InternalName + My.Resources.conditionPaste + Group + My.Resources.CloseBracket
        End Function
    End Class
    ''' <summary>
    ''' Stored in FieldItem.Source. AddRuleToFilter tests for UserDefinedFields, and
    ''' HandleOperatorCombo tests for SharePointSystemFields.
    ''' </summary>
    Private Enum FieldComeFrom As Integer
        MetadataFile = 0
        SharePointSystemFields = 1
        UserDefinedFields = 2
    End Enum
    Private Enum ListType As Integer
        Announcements = 0
        Contacts = 1
        DiscussionBoard = 2
        Calendar = 3
        CustomList = 4
        IssueTracking = 5
        Links = 6
        DocumentLibrary = 7
        PictureLibrary = 8
        Survey = 9
        Tasks = 10
    End Enum
End Class
End Namespace
