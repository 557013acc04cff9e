' Builds the import conditions of an update task and writes them back into the task settings. Load
' fills the fields from the lookup table, twelve fixed system fields and named list fields, then
' the operators, then the saved rules. Choosing a field sets the operators and the visible value
' control, and choosing an operator fills the value combo. Each add turns field, operator and
' value into a display text and a stored text, with a join prefix on every rule after the first,
' which the parenthesis buttons rely on. Validate checks sub-rule types and parenthesis balance,
' and Save rebuilds the settings' rule list.
Imports Logging
Imports Formatting
Namespace App.MetadataPages
Friend Class MetadataRulesForm
    Implements IWizardPage

    ''' <summary>
    ''' Settings passed to the constructor. Load reads from them, and Save writes the condition
    ''' flags and the rebuilt rule list into their UpdateRuleSettings and metadataRules.
    ''' </summary>
    Private _mrsetRuleSettings As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings
    ''' <summary>
    ''' Taken from the settings' UpdateRuleSettings in LoadRules and again in Save, just before the
    ''' two radio choices are written through it.
    ''' </summary>
    Private _UpdateRuleSettings As Pelvera.DocKIT.AllList.Updating.Model.UpdateRulesSettings
    ''' <summary>
    ''' Set in Save right after the settings' rule list is cleared, and the rebuilt rules are added
    ''' through it. Check_ImportCondition also sets it before it compares the list box against the
    ''' saved rules.
    ''' </summary>
    Private _metadataRules As List(Of Pelvera.DocKIT.AllList.Updating.Model.UpdateRules)
    ''' <summary>
    ''' Result of the last TryParseDate call, also returned by it.
    ''' </summary>
    Private _DateTimeVal As Boolean
    ''' <summary>
    ''' Text left by the last TryParseDate call: the short date string when parsing worked, or the
    ''' input unchanged when it failed.
    ''' </summary>
    Private _DateVal As String


    ''' <summary>
    ''' The settings are only stored here. The controls are filled from them later, in Load.
    ''' </summary>
    Friend Sub New(ByVal name As String, ByVal mrsetSetting As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings)
        MyBase.New(name)
        Me._mrsetRuleSettings = mrsetSetting


        Call InitializeComponent()

    End Sub
    ''' <summary>
    ''' The order matters. LoadMetadataFields clears and refills FieldCombo before LoadOperators
    ''' reads its selection. After the clear no item is selected, so the relative operator is not
    ''' offered yet. LoadRules runs last and sets the button states from the saved rule count.
    ''' Setting the radios raises their CheckedChanged handler when the value changes, which enables
    ''' or disables ConditionPanel to match.
    ''' </summary>
    Public Overrides Sub Load()
        MyBase.Load()
        InfoLabel.Text = MessageText.RulesInfoText()
        ApplyConditionRadio.Checked = Me._mrsetRuleSettings.UpdateRuleSettings.ApplyImportCondition
        NoConditionRadio.Checked = Not Me._mrsetRuleSettings.UpdateRuleSettings.ApplyImportCondition
        LoadMetadataFields(Me._mrsetRuleSettings)
        LoadOperators(True, True, False)
        LoadRules(Me._mrsetRuleSettings)


    End Sub

    ''' <summary>
    ''' The settings' rule list is cleared first and refilled only when ApplyConditionRadio is
    ''' checked. So saving with no condition leaves the rule list empty, while both radio choices
    ''' are still stored. Each list box item becomes one UpdateRules built from its display text and
    ''' stored text.
    ''' </summary>
    Public Overrides Sub Save()
        MyBase.Save()
        Me._UpdateRuleSettings = Me._mrsetRuleSettings.UpdateRuleSettings
        Me._mrsetRuleSettings.metadataRules.Clear()
        Me._metadataRules = Me._mrsetRuleSettings.metadataRules
        Me._UpdateRuleSettings.ApplyImportCondition = Me.ApplyConditionRadio.Checked
        Me._UpdateRuleSettings.ImportIfRuleSatisfied = Me.ImportIfSatisfiedRadio.Checked
        If Me.ApplyConditionRadio.Checked Then
            For Each ruleInfo As RuleItem In Me.RuleList.Items
                ' For a sub-rule item the stored text is empty apart from any parentheses added
                ' later, so the condition travels in SubRules.
                Dim updateRule As New Pelvera.DocKIT.AllList.Updating.Model.UpdateRules(ruleInfo.DisplayRule, ruleInfo.InternalRule)
                If ruleInfo.SubRule IsNot Nothing Then
                    ' Value2 and Type2 fill the value and type positions of MetadataSubRules,
                    ' which LoadRules reads back as Value and Type, so a load and save round trip
                    ' keeps the same fields.
                    updateRule.SubRules = New Pelvera.DocKIT.AllList.Updating.Model.MetadataSubRules(ruleInfo.SubRule.DisplayName, ruleInfo.SubRule.InternalName, ruleInfo.SubRule.[Operator], ruleInfo.SubRule.Value2, ruleInfo.SubRule.Type2, ruleInfo.SubRule.Relation)
                End If
                Me._metadataRules.Add(updateRule)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Where a field item came from: a lookup table column, one of the fixed system fields, or a
    ''' named list field. LoadOperators offers the relative operator only to SystemField items.
    ''' </summary>
    Private Enum FieldKind
        LookupColumn = 0
        SystemField = 1
        ListField = 2
    End Enum

    ''' <summary>
    ''' One RuleList entry. DisplayRule is what the list box shows, through ToString, and
    ''' InternalRule is the stored condition text. For every rule after the first, both texts start
    ''' with the join text, which is why the parenthesis and removal code cut at character 4.
    ''' </summary>
    Private Class RuleItem
        Public DisplayRule As String
        Public InternalRule As String
        ''' <summary>
        ''' These four strings are filled only by the six-argument constructor. Save, LoadRules and
        ''' Check_ImportCondition read SubRule instead.
        ''' </summary>
        Public SubRuleOperator As String
        Public SubRuleValue As String
        Public SubRuleType As String
        Public SubRuleRelation As String
        ''' <summary>
        ''' Nothing for a plain rule. When it is set, InternalRule is empty apart from parentheses,
        ''' and the condition is kept here.
        ''' </summary>
        Public SubRule As SubRuleInfo = Nothing

        Public Sub New(ByVal DisplayRule As String, ByVal InternalRule As String)
            Me.DisplayRule = DisplayRule
            Me.InternalRule = InternalRule
        End Sub

        ''' <summary>
        ''' The sub-rule is built from the same arguments, so its DisplayName and InternalName are
        ''' the rule's display text and stored text.
        ''' </summary>
        Public Sub New(ByVal DisplayRule As String, ByVal InternalRule As String, ByVal subOperator As String, ByVal subValue As String, ByVal subType As String, ByVal subRelation As String)
            Me.DisplayRule = DisplayRule
            Me.InternalRule = InternalRule
            Me.SubRuleOperator = subOperator
            Me.SubRuleValue = subValue
            Me.SubRuleType = subType
            Me.SubRuleRelation = subRelation
            Me.SubRule = New SubRuleInfo(DisplayRule, InternalRule, subOperator, subValue, subType, Me.SubRuleRelation)
        End Sub

        Public Overrides Function ToString() As String
            Return DisplayRule
        End Function
    End Class

    ''' <summary>
    ''' Field values of a condition kept as a sub-rule instead of in InternalRule. Relation holds
    ''' the join text given to AddRuleInfo, which is blank for the first rule.
    ''' </summary>
    Private Class SubRuleInfo
        Public Sub New(ByVal DisplayName As String, ByVal InternalName As String, ByVal NewOperator As String, ByVal Value As String, ByVal subType As String, ByVal Relation As String)
            Me.DisplayName = DisplayName
            Me.InternalName = InternalName
            Me.Operator = NewOperator
            Me.Value2 = Value
            Me.Type2 = subType
            Me.Relation = Relation
        End Sub
        Public DisplayName As String
        Public InternalName As String
        Public [Operator] As String
        Public Value2 As String
        Public Type2 As String
        Public Relation As String
    End Class

    ''' <summary>
    ''' A FieldCombo entry. DataType is compared with the MessageText type names to choose the
    ''' operators, the value control and whether the value is quoted. Kind records which source
    ''' produced the item.
    ''' </summary>
    Private Class FieldItem
        Public Sub New(ByVal DisplayName As String, ByVal Group As String, ByVal InternalName As String, ByVal DataType As String, ByVal Kind As FieldKind)
            Me.DisplayName = DisplayName
            Me.Group = Group
            Me.InternalName = InternalName
            Me.DataType = DataType
            Me.Kind = Kind
        End Sub

        Public DisplayName As String
        Public Group As String
        Public InternalName As String
        Public DataType As String
        Public Kind As FieldKind = FieldKind.LookupColumn

        ''' <summary>
        ''' The combo shows the display name followed by the group inside GroupOpen and CloseParen.
        ''' AddRuleInfo puts this form into the display text of a rule.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.DisplayName & MessageText.GroupOpen() & Me.Group & MessageText.CloseParen()
        End Function

        ''' <summary>
        ''' Same layout as ToString but with the internal name; this form goes into the stored rule
        ''' text. ListField items have an empty internal name, so only the group part remains for
        ''' them.
        ''' </summary>
        Public Function InternalText() As String
            Return Me.InternalName & MessageText.GroupOpen() & Me.Group & MessageText.CloseParen()
        End Function
    End Class

    ''' <summary>
    ''' The six edit buttons act on existing rules. They are disabled whenever the list becomes
    ''' empty and enabled after a rule is added or loaded.
    ''' </summary>
    Private Sub SetEnable(Optional ByVal boolValue As Boolean = True)
        Me.AddPrefixButton.Enabled = boolValue
        Me.AddSuffixButton.Enabled = boolValue
        Me.RemovePrefixButton.Enabled = boolValue
        Me.RemoveSuffixButton.Enabled = boolValue
        Me.RemoveButton.Enabled = boolValue
        Me.ClearButton.Enabled = boolValue
    End Sub

    Private Sub SetPanelEnable(Optional ByVal boolValue As Boolean = True)
        Me.ConditionPanel.Enabled = boolValue
    End Sub

    Private Sub dtpValue_enable()
        ' The two no-value operators take no operand, so the text box and date picker are disabled
        ' for them. ValueCombo is left as it is.
        Dim boolData As Boolean = Not (Me.OperatorCombo.Text = MessageText.NoValueOperatorA() _
            OrElse Me.OperatorCombo.Text = MessageText.NoValueOperatorB())
        Me.ValueTextBox.Enabled = boolData
        Me.ValueDatePicker.Enabled = boolData
    End Sub

    ''' <summary>
    ''' The field list is filled only when a lookup file is named and its table is loaded. Otherwise
    ''' FieldCombo stays empty after the clear, and Check_ReplacementString rejects every add.
    ''' Lookup columns come first, then the fixed system fields, then the named list fields.
    ''' </summary>
    Private Sub LoadMetadataFields(ByVal metadatasetting As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings)
        Me.FieldCombo.Items.Clear()
        If Not metadatasetting.Lookup.MetadataFile = "" _
            AndAlso Not metadatasetting.Lookup.ContentTable Is Nothing Then


            For Each _column As DataColumn In metadatasetting.Lookup.ContentTable.Columns
                ' A lookup column uses its column name as both display name and internal name, and
                ' is always typed as text.
                Me.FieldCombo.Items.Add(New FieldItem(_column.ColumnName, MessageText.LookupGroup(), _column.ColumnName, MessageText.TextType(), FieldKind.LookupColumn))
            Next


            ' Each system field uses its name as both display name and internal name. The data
            ' type set here decides what FieldCombo_SelectionChangeCommitted offers; for example,
            ' the two DateType entries get the date picker.
            FieldCombo.Items.Add(New FieldItem(MessageText.SystemField01(), MessageText.SystemGroup(), MessageText.SystemField01(), MessageText.TextType(), FieldKind.SystemField))
            FieldCombo.Items.Add(New FieldItem(MessageText.SystemField02(), MessageText.SystemGroup(), MessageText.SystemField02(), MessageText.DateType(), FieldKind.SystemField))
            FieldCombo.Items.Add(New FieldItem(MessageText.SystemField03(), MessageText.SystemGroup(), MessageText.SystemField03(), MessageText.DateType(), FieldKind.SystemField))
            FieldCombo.Items.Add(New FieldItem(MessageText.SystemField04(), MessageText.SystemGroup(), MessageText.SystemField04(), MessageText.TextType(), FieldKind.SystemField))
            FieldCombo.Items.Add(New FieldItem(MessageText.SystemField05(), MessageText.SystemGroup(), MessageText.SystemField05(), MessageText.TextType(), FieldKind.SystemField))
            FieldCombo.Items.Add(New FieldItem(MessageText.SystemField06(), MessageText.SystemGroup(), MessageText.SystemField06(), MessageText.NumberType(), FieldKind.SystemField))
            FieldCombo.Items.Add(New FieldItem(MessageText.SystemField07(), MessageText.SystemGroup(), MessageText.SystemField07(), MessageText.TextType(), FieldKind.SystemField))
            FieldCombo.Items.Add(New FieldItem(MessageText.SystemField08(), MessageText.SystemGroup(), MessageText.SystemField08(), MessageText.TextType(), FieldKind.SystemField))
            FieldCombo.Items.Add(New FieldItem(MessageText.SystemField09(), MessageText.SystemGroup(), MessageText.SystemField09(), MessageText.TextType(), FieldKind.SystemField))
            FieldCombo.Items.Add(New FieldItem(MessageText.SystemField10(), MessageText.SystemGroup(), MessageText.SystemField10(), MessageText.TextType(), FieldKind.SystemField))
            FieldCombo.Items.Add(New FieldItem(MessageText.SystemField11(), MessageText.SystemGroup(), MessageText.SystemField11(), MessageText.TextType(), FieldKind.SystemField))
            FieldCombo.Items.Add(New FieldItem(MessageText.SystemField12(), MessageText.SystemGroup(), MessageText.SystemField12(), MessageText.TextType(), FieldKind.SystemField))

            ' A list field gets an empty internal name, which AddRuleInfo takes as the sign to
            ' build a sub-rule. Entries without a display name are skipped.
            For Each columnInfo As Pelvera.DocKIT.AllList.Updating.Model.FieldNameCollection In metadatasetting.FieldNameCollection
                If Not String.IsNullOrEmpty(columnInfo.DisplayName) Then
                    Me.FieldCombo.Items.Add(New FieldItem(columnInfo.DisplayName, MessageText.SystemGroup(), "", columnInfo.FieldType, FieldKind.ListField))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The list is rebuilt from scratch on each call, and permission True replaces everything with
    ''' the single permission operator. Otherwise boolList adds four list operators, the two
    ''' comparisons are always added, and the relative operator is added only for SystemField02 or
    ''' SystemField03. boolDate adds the three text matches, and the no-value pair is left out when
    ''' FieldCombo shows DateFieldText or ShortListFieldText. Example: a plain text field calls
    ''' (True, False, False) and gets seven operators: two comparisons, three text matches and two
    ''' no-value operators.
    ''' </summary>
    Private Sub LoadOperators(Optional ByVal boolDate As Boolean = True, Optional ByVal boolList As Boolean = True, Optional ByVal permission As Boolean = False)
        Me.OperatorCombo.Items.Clear()
        If Not permission Then
            If boolList Then
                Me.OperatorCombo.Items.Add(MessageText.ListOperator1())
                Me.OperatorCombo.Items.Add(MessageText.ListOperator2())
                Me.OperatorCombo.Items.Add(MessageText.ListOperator3())
                Me.OperatorCombo.Items.Add(MessageText.ListOperator4())
            End If
            Me.OperatorCombo.Items.Add(MessageText.CompareOperator1())
            Me.OperatorCombo.Items.Add(MessageText.CompareOperator2())
            Dim objCmbItem As FieldItem = CType(Me.FieldCombo.SelectedItem, FieldItem)
            ' Kind is checked as well as the name, so a lookup column or list field with the same
            ' name as a system field does not get the relative operator.
            If objCmbItem IsNot Nothing AndAlso objCmbItem.Kind = FieldKind.SystemField AndAlso (objCmbItem.DisplayName = MessageText.SystemField03() Or objCmbItem.DisplayName = MessageText.SystemField02()) Then
                Me.OperatorCombo.Items.Add(MessageText.RelativeOperator())
            End If
            If boolDate Then
                Me.OperatorCombo.Items.Add(MessageText.ContainsOperator())
                Me.OperatorCombo.Items.Add(MessageText.StartsWithOperator())
                Me.OperatorCombo.Items.Add(MessageText.EndsWithOperator())
            End If
            If Not (Me.FieldCombo.Text = MessageText.DateFieldText()) And Not (Me.FieldCombo.Text = MessageText.ShortListFieldText()) Then
                Me.OperatorCombo.Items.Add(MessageText.NoValueOperatorA())
                Me.OperatorCombo.Items.Add(MessageText.NoValueOperatorB())
            End If

        Else
            Me.OperatorCombo.Items.Add(MessageText.PermissionOperator())

        End If
    End Sub

    ''' <summary>
    ''' The saved rules are copied into RuleItems with the same display text and stored text. A rule
    ''' that has SubRules also gets a SubRuleInfo, so Save can write the same fields back.
    ''' </summary>
    Private Sub LoadRules(ByVal mrsetSetting As Pelvera.DocKIT.AllList.Updating.Model.TaskSettings)
        Me._UpdateRuleSettings = mrsetSetting.UpdateRuleSettings

        ' The import-if radios come from the settings only when the task already has a name. A
        ' task without a name defaults to importing when the rule is satisfied.
        If Not String.IsNullOrEmpty(CType(mrsetSetting, Pelvera.DocKIT.AllList.TaskBase).GetTaskName()) Then
            Me.ImportIfSatisfiedRadio.Checked = Me._UpdateRuleSettings.ImportIfRuleSatisfied
            Me.ImportIfNotSatisfiedRadio.Checked = Not Me._UpdateRuleSettings.ImportIfRuleSatisfied
        Else
            Me.ImportIfSatisfiedRadio.Checked = True
        End If
        Me.RuleList.Items.Clear()
        ' An empty list disables Add Condition, so the first rule comes from Add Rule. AddRuleInfo
        ' drops the join text of the first rule either way.
        If (Me._mrsetRuleSettings.metadataRules.Count = 0) Then
            Me.AddConditionButton.Enabled = False
            SetEnable(False)
        Else
            Dim i As Integer = 0
            Dim metadataRule As Pelvera.DocKIT.AllList.Updating.Model.UpdateRules
            Dim sIndexRuleItemInfo As RuleItem
            For Each metadataRule In Me._mrsetRuleSettings.metadataRules
                sIndexRuleItemInfo = New RuleItem(metadataRule.DisplayRule, metadataRule.InternalRule)

                If Not metadataRule.SubRules Is Nothing Then
                    sIndexRuleItemInfo.SubRule = New SubRuleInfo(metadataRule.SubRules.DisplayName, metadataRule.SubRules.InternalName, metadataRule.SubRules.Operator, metadataRule.SubRules.Value, metadataRule.SubRules.Type, metadataRule.SubRules.Relation)
                End If

                Me.RuleList.Items.Add(sIndexRuleItemInfo)
                i = (i + 1)
            Next
            ' With at least one rule, the add button switches to its alternate caption, as
            ' AddRuleInfo also does.
            Me.AddRuleButton.Text = MessageText.AddRuleButtonAltText()
            Me.AddConditionButton.Enabled = True
            SetEnable()
        End If
    End Sub

    ''' <summary>
    ''' Both add buttons share this handler, and the sender picks the join text that prefixes the
    ''' new rule. Check_ReplacementString returns an Object holding a Boolean, hence CBool. IsDirty
    ''' is set only when that check passed, even if AddRuleInfo then adds nothing.
    ''' </summary>
    Private Sub ButtonHandler(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddRuleButton.Click, AddConditionButton.Click
        If CBool(Check_ReplacementString()) Then
            If sender Is AddRuleButton Then
                AddRuleInfo(MessageText.JoinTextA())
            ElseIf sender Is AddConditionButton Then
                AddRuleInfo(MessageText.JoinTextB())
            End If
            IsDirty = True
        End If
    End Sub

    ''' <summary>
    ''' Handle the Click event of the button controls
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>Adds or removes parentheses, removes a rule or clears the list</remarks>
    Private Sub ButtonHandlerSet(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddPrefixButton.Click, AddSuffixButton.Click, RemovePrefixButton.Click, RemoveSuffixButton.Click, RemoveButton.Click, ClearButton.Click
        If sender Is AddPrefixButton Then
            MoveRules(True)
        ElseIf sender Is AddSuffixButton Then
            MoveRules(False)
        ElseIf sender Is RemovePrefixButton Then
            MoveLastRules(True)
        ElseIf sender Is RemoveSuffixButton Then
            MoveLastRules(False)
        ElseIf sender Is RemoveButton Then
            RemoveRules()
        ElseIf sender Is ClearButton Then
            Me.RuleList.Items.Clear()
            Me.AddRuleButton.Text = MessageText.AddRuleButtonText()
            Me.AddConditionButton.Enabled = False
            SetEnable(False)
        End If
        ' Set for every one of the six buttons, even when the action changed nothing, such as
        ' removing with no selection.
        IsDirty = True
    End Sub

    Private Sub ValueItemHandler(ByVal sender As Object, ByVal e As EventArgs) Handles ImportIfSatisfiedRadio.CheckedChanged, ImportIfNotSatisfiedRadio.CheckedChanged
        IsDirty = True
    End Sub

    ''' <summary>
    ''' Only the apply-condition choice enables ConditionPanel. The rules in the list are kept
    ''' either way and are dropped only at Save when no condition is chosen.
    ''' </summary>
    Private Sub TextHandler(ByVal sender As Object, ByVal e As EventArgs) Handles NoConditionRadio.CheckedChanged, ApplyConditionRadio.CheckedChanged
        IsDirty = True
        SetPanelEnable(Me.ApplyConditionRadio.Checked)
    End Sub

    ''' <summary>
    ''' Checks that the open and close parentheses across all stored texts balance. It counts
    ''' cumulatively in list order and stops as soon as closes outnumber opens. Example: '(A' then
    ''' 'B)' ends at one open and one close, giving True; 'A)' then '(B' stops after the first item
    ''' at zero opens and one close, giving False. Every OpenParen or CloseParen text inside a
    ''' stored text counts, including any in the group part or the value, and display texts are not
    ''' counted.
    ''' </summary>
    Private Function Check_Substitutionstring() As Boolean
        Dim intTextcount As Integer
        Dim intDateCount As Integer = 0
        intTextcount = 0
        Dim return_val As Boolean = False
        Try
            For Each LiteralInfo As RuleItem In Me.RuleList.Items
                intDateCount += CountOccurrences(LiteralInfo.InternalRule, MessageText.OpenParen())
                intTextcount += CountOccurrences(LiteralInfo.InternalRule, MessageText.CloseParen())
                If intTextcount > intDateCount Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            LogHost.GetLogger().WriteToLog(MessageText.LogFileName(), MessageText.LogSourceBalance(), ex.Message)
            Return False
        Finally
            ' The result is computed from the counts. After an exception, such as a Nothing
            ' InternalRule, the check fails.
            return_val = (intDateCount = intTextcount)
        End Try
        Return return_val
    End Function

    ''' <summary>
    ''' Counts the occurrences of sNOS in sString
    ''' </summary>
    ''' <param name="sString"></param>
    ''' <param name="sNOS"></param>
    ''' <returns></returns>
    Public Function CountOccurrences(ByVal sString As String, ByVal sNOS As String) As Integer
        ' Each IndexOf search restarts one character after the last match. The count also rises
        ' once for the final failed search, which the decrement removes. Example: '(' in 'a(b(c'
        ' is found at 1, then 3, then -1, giving 3 - 1 = 2. Because the search restarts only one
        ' character on, overlapping matches count: 'aa' in 'aaa' gives 2.
        Dim Iret As Integer = 0
        Dim startindex As Integer = -1

        Do
            startindex = sString.IndexOf(sNOS, startindex + 1)
            Iret += 1
        Loop While startindex <> -1
        Iret -= 1
        Return Iret
    End Function

    ''' <summary>
    ''' The base check runs first, and the rules are checked only when a condition is applied; with
    ''' no condition this returns True whatever the list holds. The checks run in this order: empty
    ''' list, conflicting sub-rule types, then parenthesis balance. Each failure returns False, and
    ''' any exception is logged and treated as a failure.
    ''' </summary>
    Public Overrides Function Validate() As Boolean

        Dim returnval As Boolean = False
        Try
            If Not MyBase.Validate() Then
                Return False
            End If

            If ApplyConditionRadio.Checked Then
                If Me.RuleList.Items.Count = 0 Then
                    MessageBox.Show(MessageText.NoRulesMessage(), MessageText.MessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    Call UpdateDirtyState()

                    Return False
                End If

                ' True means a conflict was found, and Check_ImportCondition has already shown its
                ' own message.
                If Check_ImportCondition() Then
                    Return False
                End If

                If Check_Substitutionstring() Then
                    Return True
                End If

                MessageBox.Show(MessageText.UnbalancedMessage(), MessageText.MessageCaption(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Call UpdateDirtyState()
                Return False
            End If
            returnval = True

        Catch ex As Exception
            returnval = False
            LogHost.GetLogger().WriteToLog(MessageText.LogFileName(), MessageText.LogSourceValidate(), ex.Message)
        End Try
        Return returnval
    End Function

    ''' <summary>
    ''' Each sub-rule in the list box is compared with every sub-rule in the settings' current rule
    ''' list. A conflict is one where the display names match but the types differ. That list holds
    ''' what was last loaded or saved, because Save clears and refills it. Exit For leaves only the
    ''' inner loop, so one message can appear for each conflicting list item.
    ''' </summary>
    Private Function Check_ImportCondition() As Boolean
        Dim bevalue As Boolean = False
        Me._metadataRules = Me._mrsetRuleSettings.metadataRules
        For Each LiteralInfo As RuleItem In Me.RuleList.Items
            For Each t_metadata As Pelvera.DocKIT.AllList.Updating.Model.UpdateRules In Me._metadataRules
                If Not (t_metadata.SubRules Is Nothing) And Not (LiteralInfo.SubRule Is Nothing) _
                    AndAlso t_metadata.SubRules.DisplayName = LiteralInfo.SubRule.DisplayName _
                    AndAlso t_metadata.SubRules.Type <> LiteralInfo.SubRule.Type2 Then
                    bevalue = True
                    MessageBox.Show(MessageText.ConflictMessageStart() & LiteralInfo.SubRule.DisplayName & MessageText.ConflictMessageEnd())
                    Exit For
                End If
            Next


        Next

        Return bevalue
    End Function

    ''' <summary>
    ''' A field and an operator must be chosen before a rule is added. For a NumberType field the
    ''' value must also parse as an Integer, unless a no-value operator is chosen. Other field types
    ''' pass without any look at the value, and an exception is logged and returns False.
    ''' </summary>
    Private Function Check_ReplacementString() As Object
        Dim objCmbItem As FieldItem = Nothing
        Dim bevalue As Boolean
        Dim idatecount As Integer = 0
        bevalue = False
        Try
            objCmbItem = CType(Me.FieldCombo.SelectedItem, FieldItem)
            If Me.FieldCombo.Text.Trim = String.Empty Then
                ShowValidationMessage(Me.FieldCombo, MessageText.SelectFieldMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' CanFocus is False for a hidden or disabled control, for example while
                ' ConditionPanel is disabled, so focus moves only when it can land.
                If Me.FieldCombo.CanFocus Then
                    Me.FieldCombo.Focus()
                End If

                Call UpdateDirtyState()

                Return False

            End If

            If Me.OperatorCombo.Text.Trim = String.Empty Then

                ShowValidationMessage(Me.OperatorCombo, MessageText.SelectOperatorMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If Me.OperatorCombo.CanFocus Then
                    Me.OperatorCombo.Focus()
                End If

                Call UpdateDirtyState()
                Return False
            End If


            If objCmbItem IsNot Nothing AndAlso objCmbItem.DataType = MessageText.NumberType() Then

                ' The no-value operators skip the Integer check, because AddRuleInfo ignores the
                ' value for them.
                If Me.OperatorCombo.Text.Trim = MessageText.NoValueOperatorA() _
                    Or Me.OperatorCombo.Text.Trim = MessageText.NoValueOperatorB() Then

                    Return True
                End If
                ' The parse uses the current culture. '42' and ' 42 ' pass, while '4.5' or a value
                ' outside the Int32 range fails.
                If Not Integer.TryParse(Me.ValueTextBox.Text, idatecount) Then

                    ShowValidationMessage(Me.ValueTextBox, MessageText.NumberValueMessage(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    If Me.ValueTextBox.CanFocus Then
                        Me.ValueTextBox.Focus()
                    End If

                    Call UpdateDirtyState()
                    Return False
                End If
                Return True
            End If
            bevalue = True
        Catch ex As Exception
            bevalue = False
            LogHost.GetLogger().WriteToLog(MessageText.LogFileName(), MessageText.LogSourceInput(), ex.Message)
        End Try
        Return bevalue
    End Function

    ''' <summary>
    ''' Add The content of the Rule 
    ''' </summary>
    ''' <param name="sImage"></param>
    ''' <remarks></remarks>
    Private Sub AddRuleInfo(ByVal sImage As String)
        ' Builds one rule from the selected field, operator and value as two texts: DisplayString
        ' for the list box and Quotationstring as the stored condition. Both start with sImage,
        ' then RuleStart, then the field. The operator, and for two system fields the field
        ' itself, picks the layout of the rest. Values go through ValueFormatter.Format except the
        ' no-quote number types and the date branch.
        Dim DisplayString As String
        Dim objCmbItem As FieldItem
        Dim Quotationstring As String
        Dim metadataRevision As RuleItem = Nothing
        Dim SubRuleSubstitutionInfo As SubRuleInfo = Nothing
        Try
            ' The join text is dropped for the first rule, so only later rules begin with it.
            ' MoveRules, MoveLastRules and RemoveRules take that prefix to be four characters
            ' wide.
            sImage = CStr(IIf(Me.RuleList.Items.Count > 0, sImage, ""))
            objCmbItem = CType(Me.FieldCombo.SelectedItem, FieldItem)
            Dim value1 As String

            ' The value comes from whichever value control is visible, so the visibility set by
            ' the two selection handlers decides the source. With the date picker, its display
            ' text is used.
            If ValueTextBox.Visible Then
                value1 = ValueTextBox.Text
            ElseIf ValueCombo.Visible Then
                value1 = ValueCombo.Text
            Else
                value1 = ValueDatePicker.Text
            End If

            ' A list field, which has an empty internal name, gets a sub-rule recording its name,
            ' operator, value, type and join text. Its stored text then stays empty, although the
            ' branches below still build a display text for it.
            If objCmbItem.Kind = FieldKind.ListField Then
                SubRuleSubstitutionInfo = Nothing
                If String.IsNullOrEmpty(objCmbItem.InternalName) Then

                    SubRuleSubstitutionInfo = New SubRuleInfo(objCmbItem.DisplayName, "", Me.OperatorCombo.Text, value1, objCmbItem.DataType, sImage)

                End If
            End If

            If Me.OperatorCombo.Text = MessageText.NoValueOperatorA() OrElse Me.OperatorCombo.Text = MessageText.NoValueOperatorB() Then
                ' The no-value operators end both texts at the operator text, and the value is
                ' ignored.
                Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text

                DisplayString = sImage & MessageText.RuleStart() & objCmbItem.ToString() & MessageText.RuleMiddle() & Me.OperatorCombo.Text
            ElseIf Me.OperatorCombo.Text = MessageText.StartsWithOperator() Then
                ' Only the stored text gets the wildcard; the display shows the plain value. For a
                ' value v, starts-with stores Format(v & Wildcard), ends-with stores
                ' Format(Wildcard & v) and contains stores Format(Wildcard & v & Wildcard). Each
                ' follows InternalOperatorText rather than the operator the user sees.
                Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.InternalOperatorText() & ValueFormatter.Format(value1 & MessageText.Wildcard())

                DisplayString = sImage & MessageText.RuleStart() & objCmbItem.ToString() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(value1)
            ElseIf Me.OperatorCombo.Text = MessageText.EndsWithOperator() Then
                Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.InternalOperatorText() & ValueFormatter.Format(MessageText.Wildcard() & value1)

                DisplayString = sImage & MessageText.RuleStart() & objCmbItem.ToString() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(value1)
            ElseIf Me.OperatorCombo.Text = MessageText.ContainsOperator() Then
                Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.InternalOperatorText() & ValueFormatter.Format(MessageText.Wildcard() & value1 & MessageText.Wildcard())

                DisplayString = sImage & MessageText.RuleStart() & objCmbItem.ToString() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(value1)
            ElseIf Me.OperatorCombo.Text = MessageText.PermissionOperator() Then
                ' The stored text tests the same field twice: once against the value wrapped in
                ' PermissionPrefix and PermissionSuffix, and once against the plain value after
                ' PermissionMiddle. The two tests are joined by PermissionJoin, and the text
                ' starts with PermissionRuleStart instead of RuleStart.
                Quotationstring = sImage & MessageText.PermissionRuleStart() & objCmbItem.InternalText() & MessageText.InternalOperatorText() & ValueFormatter.Format(MessageText.PermissionPrefix() & value1 & MessageText.PermissionSuffix()) _
                    & MessageText.PermissionJoin() & objCmbItem.InternalText() & MessageText.PermissionMiddle() & ValueFormatter.Format(value1) & MessageText.CloseParen()

                DisplayString = sImage & MessageText.RuleStart() & objCmbItem.ToString() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(value1)
            ElseIf Me.OperatorCombo.Text = MessageText.RelativeOperator() Then
                Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.ToString() & MessageText.RelativeSeparator() & ValueFormatter.Format(value1)

                DisplayString = sImage & MessageText.RuleStart() & objCmbItem.ToString() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(value1)
                SubRuleSubstitutionInfo = Nothing
                ' The relative operator always yields a sub-rule carrying RelativeOperatorText,
                ' the raw value and the field type. This replaces any list field sub-rule set
                ' above, and the item's stored text ends up empty.
                SubRuleSubstitutionInfo = New SubRuleInfo(objCmbItem.DisplayName, objCmbItem.InternalText(), MessageText.RelativeOperatorText(), value1, objCmbItem.DataType, sImage)
            ElseIf objCmbItem.DisplayName = MessageText.SystemField11() Then
                ' Keep these options in step with the ValueCombo lists filled in
                ' OperatorCombo_SelectedIndexChanged. An option listed there but missing here gets
                ' no stored number, and no rule is added.
                If value1 = MessageText.ValueOption01() Then
                    ' Each option text chosen in ValueCombo is stored as a fixed number passed to
                    ' ValueFormatter.Format, while the display text keeps the option text.
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(1200)
                ElseIf value1 = MessageText.ValueOption02() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(201)
                ElseIf value1 = MessageText.ValueOption03() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(104)
                ElseIf value1 = MessageText.ValueOption04() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(303)
                ElseIf value1 = MessageText.ValueOption05() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(302)
                ElseIf value1 = MessageText.ValueOption06() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(105)
                ElseIf value1 = MessageText.ValueOption07() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(120)
                ElseIf value1 = MessageText.ValueOption08() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(130)
                ElseIf value1 = MessageText.ValueOption09() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(110)
                ElseIf value1 = MessageText.ValueOption10() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(204)
                ElseIf value1 = MessageText.ValueOption11() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(108)
                ElseIf value1 = MessageText.ValueOption12() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(101)
                ElseIf value1 = MessageText.ValueOption13() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(106)
                ElseIf value1 = MessageText.ValueOption14() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(150)
                ElseIf value1 = MessageText.ValueOption15() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(100)
                ElseIf value1 = MessageText.ValueOption16() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(212)
                ElseIf value1 = MessageText.ValueOption17() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(-1)
                ElseIf value1 = MessageText.ValueOption18() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(1100)
                ElseIf value1 = MessageText.ValueOption19() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(103)
                ElseIf value1 = MessageText.ValueOption20() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(114)
                ElseIf value1 = MessageText.ValueOption21() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(116)
                ElseIf value1 = MessageText.ValueOption22() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(207)
                ElseIf value1 = MessageText.ValueOption23() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(200)
                ElseIf value1 = MessageText.ValueOption24() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(202)
                ElseIf value1 = MessageText.ValueOption25() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(117)
                ElseIf value1 = MessageText.ValueOption26() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(109)
                ElseIf value1 = MessageText.ValueOption27() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(301)
                ElseIf value1 = MessageText.ValueOption28() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(102)
                ElseIf value1 = MessageText.ValueOption29() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(107)
                ElseIf value1 = MessageText.ValueOption30() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(210)
                ElseIf value1 = MessageText.ValueOption31() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(211)
                ElseIf value1 = MessageText.ValueOption32() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(112)
                ElseIf value1 = MessageText.ValueOption33() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(119)
                ElseIf value1 = MessageText.ValueOption34() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(113)
                ElseIf value1 = MessageText.ValueOption35() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(111)
                ElseIf value1 = MessageText.ValueOption36() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(140)
                ElseIf value1 = MessageText.ValueOption37() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(118)
                ElseIf value1 = MessageText.ValueOption38() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(115)
                Else
                    ' Exit Sub leaves before any item is added, but the Finally block still calls
                    ' SetEnable.
                    Exit Sub
                End If

                DisplayString = sImage & MessageText.RuleStart() & objCmbItem.ToString() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(value1)

            ElseIf objCmbItem.DisplayName = MessageText.SystemField12() Then
                ' These five option texts are the ones OperatorCombo_SelectedIndexChanged lists
                ' for ShortListFieldText, each stored as its own number. Any other value adds no
                ' rule.
                If value1 = MessageText.ValueOption11() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(3)
                ElseIf value1 = MessageText.ValueOption18() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(5)
                ElseIf value1 = MessageText.ListOption() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(0)
                ElseIf value1 = MessageText.ValueOption12() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(1)
                ElseIf value1 = MessageText.ValueOption28() Then
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(4)
                Else
                    Exit Sub
                End If

                DisplayString = sImage & MessageText.RuleStart() & objCmbItem.ToString() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(value1)

            Else
                ' A date field's value (the fields that get the date picker) that Date.TryParse
                ' accepts under the current culture takes this date branch. The stored date uses
                ' DateFormat, while the display keeps the typed text.
                Dim _date_out As Date = Date.MinValue
                If (objCmbItem.DisplayName.ToLower() = MessageText.DateFieldKey1() OrElse objCmbItem.DisplayName.ToLower() = MessageText.DateFieldKey2() OrElse objCmbItem.DataType = MessageText.DateType()) AndAlso Date.TryParse(value1, _date_out) Then

                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.DateRuleStart() & _date_out.ToString(MessageText.DateFormat()) & MessageText.DateRuleEnd()

                    DisplayString = sImage & MessageText.RuleStart() & objCmbItem.ToString() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.DateRuleStart() & value1 & MessageText.DateRuleEnd()
                ElseIf objCmbItem.DisplayName = MessageText.SystemField06() Or objCmbItem.DataType = MessageText.NumberType() Or objCmbItem.DataType = MessageText.OtherNoQuoteType() Then

                    ' These values are kept exactly as typed in both texts, with no
                    ' ValueFormatter. Check_ReplacementString has already required an Integer for
                    ' NumberType fields, SystemField06 included, but not for OtherNoQuoteType.
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & value1

                    DisplayString = sImage & MessageText.RuleStart() & objCmbItem.ToString() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & value1

                Else
                    ' This branch is also reached by a date field whose value Date.TryParse
                    ' rejects, so that value is stored as formatted text like any other.
                    Quotationstring = sImage & MessageText.RuleStart() & objCmbItem.InternalText() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(value1)

                    DisplayString = sImage & MessageText.RuleStart() & objCmbItem.ToString() & MessageText.RuleMiddle() & Me.OperatorCombo.Text & MessageText.ValueSeparator() & ValueFormatter.Format(value1)

                End If

            End If

            ' A sub-rule item gets an empty stored text, so its condition is read only from
            ' SubRule. Check_Substitutionstring then counts only the parentheses added to it
            ' later.
            If Not SubRuleSubstitutionInfo Is Nothing Then
                metadataRevision = New RuleItem(DisplayString, "")
            Else
                metadataRevision = New RuleItem(DisplayString, Quotationstring)
            End If

            metadataRevision.SubRule = SubRuleSubstitutionInfo
            Me.RuleList.Items.Add(metadataRevision)
            ' Same caption and Add Condition state that LoadRules sets for a non-empty list.
            Me.AddRuleButton.Text = MessageText.AddRuleButtonAltText()
            Me.AddConditionButton.Enabled = True
        Catch ex As Exception
            ' A failure, such as a Nothing selected item, is logged and adds nothing. SetEnable
            ' still runs in Finally.
            LogHost.GetLogger().WriteToLog(MessageText.LogFileName(), MessageText.LogSourceAdd(), ex.Message)

        Finally
            SetEnable()
        End Try
    End Sub

    ''' <summary>
    ''' Adds an opening or closing parenthesis to the selected rule
    ''' </summary>
    ''' <param name="Istatus"></param>
    ''' <remarks></remarks>
    Private Sub MoveRules(ByVal Istatus As Boolean)
        ' Adds one parenthesis to the selected rule's display text and stored text. An open
        ' parenthesis goes at index 0 of the first rule, which has no join prefix, and at index 4
        ' of later rules. For a later rule shown as P + 'X', with P its four-character prefix, the
        ' display becomes P + '(' + 'X'. A close parenthesis is appended to both texts.
        Try

            Dim sDisplay, sQuotationstring As String

            Dim iSelectIndex As Integer = Me.RuleList.SelectedIndex
            Dim metadataRevision As RuleItem = CType(Me.RuleList.Items(iSelectIndex), RuleItem)
            If Me.RuleList.Items.Count > 0 And iSelectIndex >= 0 Then
                sDisplay = metadataRevision.DisplayRule
                sQuotationstring = metadataRevision.InternalRule
                If Istatus Then
                    If iSelectIndex = 0 Then
                        sDisplay = (MessageText.OpenParen() & sDisplay)
                        sQuotationstring = (MessageText.OpenParen() & sQuotationstring)
                    Else
                        sDisplay = sDisplay.Substring(0, 4) & MessageText.OpenParen() & sDisplay.Substring(4)
                        If Not String.IsNullOrEmpty(sQuotationstring) Then
                            sQuotationstring = sQuotationstring.Substring(0, 4) & MessageText.OpenParen() & sQuotationstring.Substring(4)
                        Else
                            ' An empty stored text belongs to a sub-rule item. There is no prefix
                            ' to insert after, so the parenthesis is appended, and MoveLastRules
                            ' and Check_Substitutionstring still see it.
                            sQuotationstring = sQuotationstring & MessageText.OpenParen()
                        End If
                    End If
                Else
                    sDisplay = sDisplay & MessageText.CloseParen()
                    sQuotationstring = sQuotationstring & MessageText.CloseParen()
                End If
                metadataRevision.DisplayRule = sDisplay
                metadataRevision.InternalRule = sQuotationstring

                ' Writing the item back to the same index makes the list box refresh the entry and
                ' show the new DisplayRule.
                Me.RuleList.Items(iSelectIndex) = metadataRevision
            End If
        Catch ex As Exception
            LogHost.GetLogger().WriteToLog(MessageText.LogFileName(), MessageText.LogSourceAddParen(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Removes an opening or closing parenthesis from the selected rule
    ''' </summary>
    ''' <param name="Istatus"></param>
    ''' <remarks></remarks>
    Private Sub MoveLastRules(ByVal Istatus As Boolean)
        ' Removes a parenthesis only where MoveRules puts one: position 0 of the first rule,
        ' position 4 of a later rule, or the last character. Display and stored text are cut at
        ' the same positions, so both must keep the same prefix layout. A stored text shorter than
        ' five characters has its first opening parenthesis removed instead of the position-4
        ' lookup.
        Try
            Dim sDisplay, sQuotationstring As String
            Dim iSelectIndex As Integer = Me.RuleList.SelectedIndex
            Dim metadataRevision As RuleItem = CType(Me.RuleList.Items(iSelectIndex), RuleItem)
            If Me.RuleList.Items.Count > 0 And iSelectIndex >= 0 Then
                sDisplay = metadataRevision.DisplayRule
                sQuotationstring = metadataRevision.InternalRule
                If Istatus Then
                    If iSelectIndex = 0 Then
                        ' For the first rule, only a leading parenthesis in the stored text is
                        ' checked. The display is cut at index 0 as well, so both texts must start
                        ' with it.
                        If sQuotationstring.StartsWith(MessageText.OpenParen()) Then
                            sDisplay = sDisplay.Substring(1)
                            sQuotationstring = sQuotationstring.Substring(1)
                        End If
                    ElseIf sQuotationstring.Length < 5 Then
                        ' A sub-rule item holds only its appended parentheses in the stored text.
                        If sQuotationstring.IndexOf(MessageText.OpenParen()) <> -1 Then
                            sDisplay = sDisplay.Substring(0, 4) & sDisplay.Substring(5)
                            sQuotationstring = sQuotationstring.Remove(sQuotationstring.IndexOf(MessageText.OpenParen()), MessageText.OpenParen().Length)
                        End If
                    ElseIf sQuotationstring.IndexOf(MessageText.OpenParen(), 4, 1) <> -1 Then
                        sDisplay = sDisplay.Substring(0, 4) & sDisplay.Substring(5)
                        sQuotationstring = sQuotationstring.Substring(0, 4) & sQuotationstring.Substring(5)
                    End If
                ElseIf sQuotationstring.EndsWith(MessageText.CloseParen()) AndAlso sDisplay.EndsWith(MessageText.CloseParen()) Then
                    sDisplay = sDisplay.Substring(0, sDisplay.Length - 1)
                    sQuotationstring = sQuotationstring.Substring(0, sQuotationstring.Length - 1)
                End If
                metadataRevision.DisplayRule = sDisplay
                metadataRevision.InternalRule = sQuotationstring
                Me.RuleList.Items(iSelectIndex) = metadataRevision
            End If
        Catch ex As Exception
            LogHost.GetLogger().WriteToLog(MessageText.OtherLogFileName(), MessageText.LogSourceRemoveParen(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Remove the selected Item
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RemoveRules()
        ' Removes the selected rule. If the stored text of the new first rule starts with either
        ' join text, four characters are cut from both its texts, because the first rule carries
        ' no join prefix. Only the stored text is tested, so an item with an empty stored text
        ' keeps its display prefix. When the list empties, the caption, Add Condition and the edit
        ' buttons return to their empty-list state.
        Try
            Dim iSelectedIndex As Integer = Me.RuleList.SelectedIndex

            If iSelectedIndex <> -1 Then
                Me.RuleList.Items.RemoveAt(iSelectedIndex)
            End If
            If Me.RuleList.Items.Count > 0 Then
                Dim metadataRevision As RuleItem = CType(Me.RuleList.Items(0), RuleItem)
                If metadataRevision.InternalRule.StartsWith(MessageText.JoinTextA()) Then
                    metadataRevision.InternalRule = metadataRevision.InternalRule.Substring(4)
                    metadataRevision.DisplayRule = metadataRevision.DisplayRule.Substring(4)
                ElseIf metadataRevision.InternalRule.StartsWith(MessageText.JoinTextB()) Then
                    metadataRevision.InternalRule = metadataRevision.InternalRule.Substring(4)
                    metadataRevision.DisplayRule = metadataRevision.DisplayRule.Substring(4)
                End If
                Me.RuleList.Items(0) = metadataRevision
                ' Selecting the first item keeps a selection for the edit buttons, which act on
                ' the selected rule.
                Me.RuleList.SelectedIndex = 0
                SetEnable()
            Else
                Me.AddRuleButton.Text = MessageText.AddRuleButtonText()
                Me.AddConditionButton.Enabled = False
                SetEnable(False)
            End If
        Catch ex As Exception
            LogHost.GetLogger().WriteToLog(MessageText.OtherLogFileName(), MessageText.LogSourceRemove(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires only when the user picks an item, not when LoadOperators
    ''' refills the list. So the value controls are enabled or disabled only on a user choice.
    ''' </summary>
    Private Sub OperatorCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperatorCombo.SelectionChangeCommitted
        dtpValue_enable()
    End Sub

    ''' <summary>
    ''' Sets the operators and the value control for the selected field
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FieldCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles FieldCombo.SelectionChangeCommitted
        ' Each branch loads a matching operator set and shows exactly one value control. The names
        ' are lowercased before they are compared with the key texts, so a key with upper-case
        ' letters never matches. Example: a DateType field calls LoadOperators(False, True,
        ' False). It gets the list operators and the comparisons, plus the relative operator only
        ' for the two date system fields, and uses the date picker.
        Dim objCmbItem As FieldItem = CType(Me.FieldCombo.SelectedItem, FieldItem)
        Dim i_cmbOperatorText As String = Nothing
        If Not objCmbItem Is Nothing Then

            i_cmbOperatorText = objCmbItem.DisplayName.ToLower()

            If i_cmbOperatorText = MessageText.DateFieldKey1() OrElse i_cmbOperatorText = MessageText.DateFieldKey2() OrElse objCmbItem.DataType = MessageText.DateType() Then
                LoadOperators(False, True, False)
                ValueTextBox.Visible = False
                ValueCombo.Visible = False
                ValueDatePicker.Visible = True
                ValueLabel.Text = MessageText.ValueLabelText()

            ElseIf i_cmbOperatorText = MessageText.ChoiceFieldKey1() Or i_cmbOperatorText = MessageText.ChoiceFieldKey2() Then
                ' Choice keys get no list or text-match operators, and the value combo is shown.
                LoadOperators(False, False, False)
                ValueDatePicker.Visible = False
                ValueCombo.Visible = True
                ValueTextBox.Visible = False
                ValueLabel.Text = MessageText.ValueLabelText()
            ElseIf i_cmbOperatorText = MessageText.NumberFieldKey() OrElse objCmbItem.DataType = MessageText.NumberType() Then
                LoadOperators(False, True, False)
                ValueDatePicker.Visible = False
                ValueCombo.Visible = False
                ValueTextBox.Visible = True
                ' The NumberFieldKey name gets its own label, and other number types get the
                ' general label. The value box is emptied so an earlier value is not reused.
                If i_cmbOperatorText = MessageText.NumberFieldKey() Then
                    ValueLabel.Text = MessageText.NumberValueLabel()
                Else
                    ValueLabel.Text = MessageText.ValueLabelText()
                End If
                ValueTextBox.Text = ""
            ElseIf objCmbItem.DataType = MessageText.PermissionType1() Or objCmbItem.DataType = MessageText.PermissionType2() Then
                ' Permission types replace all operators with the single permission operator, and
                ' the value is typed in the text box.
                LoadOperators(False, False, True)
                ValueDatePicker.Visible = False
                ValueCombo.Visible = False
                ValueTextBox.Visible = True
                ValueLabel.Text = MessageText.ValueLabelText()
                ValueTextBox.Text = ""
            Else
                ' Any other field is treated as text: text-match operators, no list operators, and
                ' the text box.
                LoadOperators(True, False, False)
                ValueDatePicker.Visible = False
                ValueCombo.Visible = False
                ValueTextBox.Visible = True
                ValueLabel.Text = MessageText.ValueLabelText()
                ValueTextBox.Text = ""
            End If

        End If
    End Sub

    ''' <summary>
    ''' Parses with DateTime.Parse under the current culture. On success _DateVal keeps the short
    ''' date string; on any exception it keeps the input text, and _DateTimeVal records which case
    ''' happened.
    ''' </summary>
    Public Function TryParseDate(ByVal sDate As String) As Boolean
        Try
            Me._DateVal = DateTime.Parse(sDate).ToShortDateString()
            Me._DateTimeVal = True
        Catch ex As Exception
            Me._DateTimeVal = False
            Me._DateVal = sDate
        End Try
        Return Me._DateTimeVal
    End Function

    ''' <summary>
    ''' Back is offered only when the navigator names a previous view.
    ''' </summary>
    Public ReadOnly Property SupportsBack() As Boolean Implements IWizardPage.SupportsBack
        Get
            Return Not (Navigator.PreviousViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Finish is offered only when no next view is named, and SupportsNext returns the opposite.
    ''' </summary>
    Public ReadOnly Property SupportsFinish() As Boolean Implements IWizardPage.SupportsFinish
        Get
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements IWizardPage.SupportsNext
        Get
            Return Not (Navigator.NextViewName = String.Empty)
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements IWizardPage.ValidateOnBack
        Get
            ' Always False, so this page reports that going back needs no validation.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Opens the sub-rules dialog on the same settings. The fields are reloaded only after OK,
    ''' which also clears the current field selection, while OperatorCombo keeps its operators. The
    ''' Using block disposes the dialog either way.
    ''' </summary>
    Private Sub BTN_IMPORT_RULE(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Using obj As New ExportTaskViews.SubRulesDialog(Me._mrsetRuleSettings)
            If obj.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                LoadMetadataFields(Me._mrsetRuleSettings)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Sets the value control and its items for the selected operator
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OperatorCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperatorCombo.SelectedIndexChanged
        ' The value combo is used for the relative operator and for the fields whose combo text is
        ' DateFieldText or ShortListFieldText, and its items are rebuilt each time. DateFieldText
        ' gets all 38 option texts that AddRuleInfo maps to numbers for SystemField11.
        ' ShortListFieldText gets the five texts mapped for SystemField12.
        If Me.OperatorCombo.Text = MessageText.RelativeOperator() Or Me.FieldCombo.Text.Equals(MessageText.DateFieldText()) Or Me.FieldCombo.Text.Equals(MessageText.ShortListFieldText()) Then
            Me.ValueCombo.Items.Clear()
            Me.ValueCombo.Visible = True
            Me.ValueTextBox.Visible = False
            Me.ValueDatePicker.Visible = False
            If Me.FieldCombo.Text.Equals(MessageText.DateFieldText()) Then
                Me.ValueCombo.Items.Add(MessageText.ValueOption01())
                Me.ValueCombo.Items.Add(MessageText.ValueOption02())
                Me.ValueCombo.Items.Add(MessageText.ValueOption03())
                Me.ValueCombo.Items.Add(MessageText.ValueOption04())
                Me.ValueCombo.Items.Add(MessageText.ValueOption05())
                Me.ValueCombo.Items.Add(MessageText.ValueOption06())
                Me.ValueCombo.Items.Add(MessageText.ValueOption07())
                Me.ValueCombo.Items.Add(MessageText.ValueOption08())
                Me.ValueCombo.Items.Add(MessageText.ValueOption09())
                Me.ValueCombo.Items.Add(MessageText.ValueOption10())
                Me.ValueCombo.Items.Add(MessageText.ValueOption11())
                Me.ValueCombo.Items.Add(MessageText.ValueOption12())
                Me.ValueCombo.Items.Add(MessageText.ValueOption13())
                Me.ValueCombo.Items.Add(MessageText.ValueOption14())
                Me.ValueCombo.Items.Add(MessageText.ValueOption15())
                Me.ValueCombo.Items.Add(MessageText.ValueOption16())
                Me.ValueCombo.Items.Add(MessageText.ValueOption17())
                Me.ValueCombo.Items.Add(MessageText.ValueOption18())
                Me.ValueCombo.Items.Add(MessageText.ValueOption19())
                Me.ValueCombo.Items.Add(MessageText.ValueOption20())
                Me.ValueCombo.Items.Add(MessageText.ValueOption21())
                Me.ValueCombo.Items.Add(MessageText.ValueOption22())
                Me.ValueCombo.Items.Add(MessageText.ValueOption23())
                Me.ValueCombo.Items.Add(MessageText.ValueOption24())
                Me.ValueCombo.Items.Add(MessageText.ValueOption25())
                Me.ValueCombo.Items.Add(MessageText.ValueOption26())
                Me.ValueCombo.Items.Add(MessageText.ValueOption27())
                Me.ValueCombo.Items.Add(MessageText.ValueOption28())
                Me.ValueCombo.Items.Add(MessageText.ValueOption29())
                Me.ValueCombo.Items.Add(MessageText.ValueOption30())
                Me.ValueCombo.Items.Add(MessageText.ValueOption31())
                Me.ValueCombo.Items.Add(MessageText.ValueOption32())
                Me.ValueCombo.Items.Add(MessageText.ValueOption33())
                Me.ValueCombo.Items.Add(MessageText.ValueOption34())
                Me.ValueCombo.Items.Add(MessageText.ValueOption35())
                Me.ValueCombo.Items.Add(MessageText.ValueOption36())
                Me.ValueCombo.Items.Add(MessageText.ValueOption37())
                Me.ValueCombo.Items.Add(MessageText.ValueOption38())
            ElseIf Me.FieldCombo.Text.Equals(MessageText.ShortListFieldText()) Then

                Me.ValueCombo.Items.Add(MessageText.ValueOption11())
                Me.ValueCombo.Items.Add(MessageText.ValueOption18())
                Me.ValueCombo.Items.Add(MessageText.ListOption())
                Me.ValueCombo.Items.Add(MessageText.ValueOption12())
                Me.ValueCombo.Items.Add(MessageText.ValueOption28())

            ElseIf Me.FieldCombo.Text.Equals(MessageText.LookupFieldText1()) Or Me.FieldCombo.Text.Equals(MessageText.LookupFieldText2()) Then
                Try

                    Dim all_List As DataTable
                    Dim liblLookup As Pelvera.DocKIT.AllList.Updating.Model.LookupDataFile = _mrsetRuleSettings.Lookup
                    Dim _mresetSection As Pelvera.DocKIT.AllList.Updating.Model.MetadataSettings = _mrsetRuleSettings.Metadata

                    Try

                        all_List = _mrsetRuleSettings.Lookup.ContentTable
                        ' The lookup column names are listed only when a lookup file is named and
                        ' its table is loaded, the same condition LoadMetadataFields uses.
                        If Not (liblLookup.MetadataFile = String.Empty) AndAlso all_List IsNot Nothing Then
                            For Each _column As DataColumn In all_List.Columns
                                ' Column names are lowercased before the comparison, so
                                ' SystemColumnName excludes a column only if it is itself
                                ' lowercase.
                                If _column.ColumnName.ToLower() <> MessageText.SystemColumnName() Then
                                    Me.ValueCombo.Items.Add(_column.ColumnName)
                                End If

                            Next

                        End If

                    Catch ex As Exception
                        LogHost.GetLogger().WriteToLog(MessageText.LogFileName(), MessageText.LogSourceLookup(), ex.Message)
                    End Try


                Catch ex As Exception
                    LogHost.GetLogger().WriteToLog(MessageText.LogFileName(), MessageText.LogSourceLookup(), ex.Message)
                End Try

            End If
        Else
            ' In every other case the value control follows the field's type: the date picker for
            ' DateType and the text box otherwise. The value combo is emptied.
            Dim metadataRevisioncombodata As FieldItem = CType(Me.FieldCombo.SelectedItem, FieldItem)
            If Not metadataRevisioncombodata Is Nothing Then
                If metadataRevisioncombodata.DataType = MessageText.DateType() Then
                    Me.ValueTextBox.Visible = False
                    Me.ValueCombo.Visible = False
                    Me.ValueDatePicker.Visible = True
                Else
                    Me.ValueDatePicker.Visible = False
                    Me.ValueCombo.Visible = False
                    Me.ValueTextBox.Visible = True
                End If

            End If
            Me.ValueCombo.Items.Clear()

        End If
    End Sub

End Class
End Namespace
