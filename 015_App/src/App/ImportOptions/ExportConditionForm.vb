' Dialog for building an export condition as an ordered list of rules, for a list, folder or item
' scope chosen by constructor flags. Each rule is held as a display text and an internal query
' text. When the form is shown it fills the field choices, the operator choices and the saved
' rules from the task settings. Picking a field changes the operators and which value control is
' visible, and the And/Or buttons check the input and append a rule that starts with its
' connector. The bracket buttons edit the selected rule's text, and OK checks that brackets
' balance before writing the rules back into the settings collections for the set flags. Rules on
' mapped fields with no internal name are carried as sub-rule objects instead of internal text.
Imports Pelvera.SPListX.Exporting.Model
Imports App.Strings
Imports Logging
Imports SecureStrings

Namespace App.ImportOptions
''' <summary>
''' ExportConditionForm for creating and maintaining the Export condition.
''' </summary>
Public Class ExportConditionForm

    ''' <summary>
    ''' Caption texts supplied through the write-only Title, BannerText and FooterText properties.
    ''' They reach the controls only in ApplyFormSettings, so they must be set before the form is
    ''' shown.
    ''' </summary>
    Private _footerText As String
    Private _title As String
    Private _bannerText As String

    ''' <summary>
    ''' Settings object that both the load and the save paths read and write; every rule collection
    ''' and rule-settings object comes from it.
    ''' </summary>
    Dim _taskSettings As TaskSettings = Nothing
    ''' <summary>
    ''' Scope flags from the constructor. They are tested independently, so if more than one is set,
    ''' the load and save paths each run one branch per set flag against the same RulesList.
    ''' </summary>
    Dim list As Boolean = False
    Dim folder As Boolean = False
    Dim isItem As Boolean = False
    Private _tag As Object
    Private _fieldName As String
    Private _fieldValue As String
    ''' <summary>
    ''' References taken from _taskSettings at load and again at save, so writes to
    ''' ApplyExportCondition and ExportIfRuleSatisfied land on the settings objects themselves.
    ''' </summary>
    Private _listRuleSettings As MetadataRuleSettings
    Private _folderRuleSettings As FolderRuleSettings
    Private _itemRuleSettings As ItemRuleSettings
    ''' <summary>
    ''' Points at whichever settings collection the current save branch is rebuilding, after it has
    ''' been cleared.
    ''' </summary>
    Private _exportRules As List(Of ExportRules)
    Private _fromDate As DateTime
    Private _toDate As DateTime
    Private DateFilter As Boolean
    Private _filterText As String
    ''' <summary>
    ''' Names of the fixed system fields that BuildFieldCollection adds in folder and item mode;
    ''' they are handed to FieldMappingForm as its default columns. The list stays empty in list
    ''' mode, where the button that uses it is hidden.
    ''' </summary>
    Dim sPath As New List(Of String)

    Public Sub New(ByVal taskSettings As TaskSettings, ByVal vIsList As Boolean, ByVal vIsFolder As Boolean, ByVal vIsItem As Boolean)
        MyBase.New()
        InitializeComponent()
        _taskSettings = taskSettings
        list = vIsList
        folder = vIsFolder
        isItem = vIsItem
        ' Hidden in list mode because BuildFieldCollection offers only fixed fields there and
        ' never reads taskSettings.FieldNameCollection, so mapped fields would not appear in the
        ' list anyway.
        AddFieldsButton.Visible = Not (vIsList)

    End Sub

#Region "Private Methods"

    ''' <summary>
    ''' Called from the Shown handler. Order matters: fields must exist before operators are built,
    ''' since PopulateTypeComboBoxValues reads FieldCombo.Text. LoadAdvancedFilters runs last, so
    ''' its radio and button states are set after the lists are ready.
    ''' </summary>
    Public Sub ApplyFormSettings()
        Me.Text = _title
        BannerLabel.Text = _bannerText
        ImportLabel.Text = _footerText
        BuildFieldCollection(_taskSettings)
        ' Before any field is picked, the operator list holds the numeric and date operators plus
        ' the null pair.
        PopulateTypeComboBoxValues(True, True, False, False, False)
        LoadAdvancedFilters(_taskSettings)
    End Sub

    ''' <summary>
    ''' Writes the rule list back into the task settings for each set scope flag. Each branch clears
    ''' its target collection and rebuilds it from RulesList in the displayed order, so the saved
    ''' order is the order the user sees. Exceptions are logged and swallowed, so OKButton_Click
    ''' still sets DialogResult.OK after a save that stopped partway.
    ''' </summary>
    Public Sub SaveRulesToSettings()
        Try
            If list Then
                _listRuleSettings = _taskSettings.ListRuleSettings
                ' Clearing before refilling makes the collection hold only the current rules;
                ' without it, each reopen and save would append duplicates of the earlier rules.
                _taskSettings.MetadataRules.Clear()
                _exportRules = _taskSettings.MetadataRules
                If RulesList.Items.Count > 0 Then
                    ' Example: Import checked with three rules gives ApplyExportCondition = True
                    ' and ExportIfRuleSatisfied = True. With zero rules ApplyExportCondition
                    ' becomes False, but the radio choice is still stored.
                    _listRuleSettings.ApplyExportCondition = True
                Else
                    _listRuleSettings.ApplyExportCondition = False
                End If
                _listRuleSettings.ExportIfRuleSatisfied = ImportRadioButton.Checked
                Dim ruleItem As RuleListItem
                ' This branch stores only the display and internal texts and copies no _subRules.
                ' List-mode fields are all built with an internal-name argument, so
                ' AddQueryCriteria does not take its sub-rule path for them.
                For Each ruleItem In RulesList.Items
                    _exportRules.Add(New ExportRules(ruleItem._displayRule, ruleItem._internalRule))
                Next
            End If

            If folder Then
                _folderRuleSettings = _taskSettings.FolderRuleSettings
                _taskSettings.FolderMetadataRules.Clear()
                _exportRules = _taskSettings.FolderMetadataRules
                If RulesList.Items.Count > 0 Then
                    _folderRuleSettings.ApplyExportCondition = True
                Else
                    _folderRuleSettings.ApplyExportCondition = False
                End If
                _folderRuleSettings.ExportIfRuleSatisfied = ImportRadioButton.Checked

                Dim ruleItem As RuleListItem
                Dim rule As ExportRules
                For Each ruleItem In RulesList.Items
                    rule = New ExportRules(ruleItem._displayRule, ruleItem._internalRule)
                    ' Rules built on mapped fields with no internal name carry their condition in
                    ' _subRules and have empty internal text. The sub-rule is copied value by
                    ' value into the persisted MetadataSubRules type so that LoadAdvancedFilters
                    ' can rebuild it.
                    If ruleItem._subRules IsNot Nothing Then
                        rule.SubRules = New MetadataSubRules(ruleItem._subRules._displayName, ruleItem._subRules._internalName, _
                            ruleItem._subRules._subOperator, ruleItem._subRules._subValue, ruleItem._subRules._subType, ruleItem._subRules._subRelation)
                    End If
                    _exportRules.Add(rule)
                Next
            End If

            If isItem Then
                _itemRuleSettings = _taskSettings.ItemRuleSettings
                _taskSettings.ItemMetadataRules.Clear()
                ' Same pattern as the folder branch, writing to the item collection and item rule
                ' settings.
                _exportRules = _taskSettings.ItemMetadataRules
                If RulesList.Items.Count > 0 Then
                    _itemRuleSettings.ApplyExportCondition = True
                Else
                    _itemRuleSettings.ApplyExportCondition = False
                End If
                _itemRuleSettings.ExportIfRuleSatisfied = ImportRadioButton.Checked

                Dim ruleItem As RuleListItem
                Dim rule As ExportRules
                For Each ruleItem In RulesList.Items
                    rule = New ExportRules(ruleItem._displayRule, ruleItem._internalRule)
                    If ruleItem._subRules IsNot Nothing Then
                        rule.SubRules = New MetadataSubRules(ruleItem._subRules._displayName, ruleItem._subRules._internalName, _
                            ruleItem._subRules._subOperator, ruleItem._subRules._subValue, ruleItem._subRules._subType, ruleItem._subRules._subRelation)
                    End If
                    _exportRules.Add(rule)
                Next
            End If
        Catch ex As Exception
            ' Logged, not rethrown, so the caller cannot tell that the save failed.
            ErrorLogger.GetErrorLogWriter().WriteToLog(StringTable.ern(), StringTable.erp(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the enabled state of the six rule-editing buttons to the argument, with True as the
    ''' default. Callers pass False whenever RulesList becomes empty, since each of these buttons
    ''' works on existing rules.
    ''' </summary>
    Private Sub DisableCondition(Optional ByVal vBoolen As Boolean = True)

        OpenBracketButton.Enabled = vBoolen
        CloseBracketButton.Enabled = vBoolen
        DeleteOpenBracketButton.Enabled = vBoolen
        DeleteCloseBracketButton.Enabled = vBoolen
        DeleteRuleButton.Enabled = vBoolen
        ClearAllButton.Enabled = vBoolen
    End Sub

    Private Sub EnableDisableTypeAndValue()
        Dim state As Integer
        ' The two operators added under the Null/NotNull step of PopulateTypeComboBoxValues need
        ' no value. For them all three value inputs are disabled; any other operator enables them.
        ' AddQueryCriteria relies on this: it accepts an empty value only while ValueText is
        ' disabled.
        If OperatorCombo.Text = StringTable.DecodeAt4290Len14() OrElse OperatorCombo.Text = StringTable.DecodeAt11316Len22() Then
            state = 0
        Else
            state = 1
        End If
        ' Integer-to-Boolean conversion: state 0 gives False and state 1 gives True.
        Dim flagSet As Boolean = CType(state, Boolean)
        ValueText.Enabled = flagSet
        ValueDate.Enabled = flagSet
        ValueCombo.Enabled = flagSet
    End Sub

    ''' <summary>
    ''' Rebuilds the field drop-down and sPath from scratch, so it can run again after the mapping
    ''' dialog closes without duplicating entries. List mode offers four fixed fields. Folder and
    ''' item modes share six fixed system fields, then add three folder-only or five item-only
    ''' fields, and finally every mapped field that has a display name.
    ''' </summary>
    Private Sub BuildFieldCollection(ByVal taskSettings As TaskSettings)

        FieldCombo.Items.Clear()
        sPath.Clear()
        Dim fieldname As FieldNameCollection
        Try
            If list Then
                ' FieldItem takes display name, group, internal name, field type and origin. Fixed
                ' fields reuse the display text as their internal name, so GetInternalName has a
                ' value for the internal rule.
                FieldCombo.Items.Add(New FieldItem(StringTable.DecodeAt16198Len18(), StringTable.DecodeAt2064Len20(), StringTable.DecodeAt16198Len18(), StringTable.DecodeAt3664Len8(), FieldComeFrom.UserDefinedFields))
                FieldCombo.Items.Add(New FieldItem(StringTable.eqi(), StringTable.DecodeAt2064Len20(), StringTable.eqi(), StringTable.DecodeAt3664Len8(), FieldComeFrom.UserDefinedFields))
                FieldCombo.Items.Add(New FieldItem(StringTable.DecodeAt24260Len18(), StringTable.DecodeAt2064Len20(), StringTable.DecodeAt24260Len18(), StringTable.DecodeAt3664Len8(), FieldComeFrom.UserDefinedFields))
                FieldCombo.Items.Add(New FieldItem(StringTable.erd(), StringTable.DecodeAt2064Len20(), StringTable.erd(), StringTable.DecodeAt3664Len8(), FieldComeFrom.UserDefinedFields))
            Else
                FieldCombo.Items.Add(New FieldItem(StringTable.DecodeAt282Len14(), StringTable.DecodeAt2064Len20(), StringTable.DecodeAt282Len14(), StringTable.DecodeAt34730Len16(), FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldItem(StringTable.DecodeAt42Len16(), StringTable.DecodeAt2064Len20(), StringTable.DecodeAt42Len16(), StringTable.DecodeAt34730Len16(), FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldItem(StringTable.ere(), StringTable.DecodeAt2064Len20(), StringTable.ere(), StringTable.GetTableText314(), FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldItem(StringTable.erf(), StringTable.DecodeAt2064Len20(), StringTable.erf(), StringTable.GetTableText314(), FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldItem(StringTable.GetTableText223(), StringTable.DecodeAt2064Len20(), StringTable.GetTableText223(), StringTable.DecodeAt3664Len8(), FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldItem(StringTable.erg(), StringTable.DecodeAt2064Len20(), StringTable.erg(), StringTable.DecodeAt3664Len8(), FieldComeFrom.SharePointSystemFields))
                ' sPath receives the same names, in the same order, as the system fields added
                ' just above; keep the two in step when a field is added or removed.
                sPath.Add(StringTable.DecodeAt282Len14())
                sPath.Add(StringTable.DecodeAt42Len16())
                sPath.Add(StringTable.ere())
                sPath.Add(StringTable.erf())
                sPath.Add(StringTable.GetTableText223())
                sPath.Add(StringTable.erg())
                If folder Then
                    FieldCombo.Items.Add(New FieldItem(StringTable.erh(), StringTable.DecodeAt2064Len20(), StringTable.erh(), StringTable.DecodeAt3664Len8(), FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldItem(StringTable.eri(), StringTable.DecodeAt2064Len20(), StringTable.eri(), StringTable.DecodeAt3664Len8(), FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldItem(StringTable.erj(), StringTable.DecodeAt2064Len20(), StringTable.erj(), StringTable.DecodeAt14928Len12(), FieldComeFrom.SharePointSystemFields))
                    sPath.Add(StringTable.erh())
                    sPath.Add(StringTable.eri())
                    sPath.Add(StringTable.erj())
                Else
                    FieldCombo.Items.Add(New FieldItem(StringTable.DecodeAt20108Len18(), StringTable.DecodeAt2064Len20(), StringTable.DecodeAt20108Len18(), StringTable.DecodeAt3664Len8(), FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldItem(StringTable.eqq(), StringTable.DecodeAt2064Len20(), StringTable.eqq(), StringTable.DecodeAt14928Len12(), FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldItem(StringTable.erk(), StringTable.DecodeAt2064Len20(), StringTable.erk(), StringTable.DecodeAt3664Len8(), FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldItem(StringTable.erl(), StringTable.DecodeAt2064Len20(), StringTable.erl(), StringTable.DecodeAt3664Len8(), FieldComeFrom.SharePointSystemFields))
                    ' This item-mode entry is tagged UserDefinedFields although it sits among the
                    ' system fields. Because it gets an internal-name argument, AddQueryCriteria
                    ' takes its sub-rule path for it only if that name is empty.
                    FieldCombo.Items.Add(New FieldItem(StringTable.erm(), StringTable.DecodeAt2064Len20(), StringTable.erm(), StringTable.DecodeAt3664Len8(), FieldComeFrom.UserDefinedFields))
                    sPath.Add(StringTable.DecodeAt20108Len18())
                    sPath.Add(StringTable.eqq())
                    sPath.Add(StringTable.erk())
                    sPath.Add(StringTable.erl())
                    sPath.Add(StringTable.erm())
                End If
            End If
            ' Mapped fields are added only outside list mode, and entries with a null or empty
            ' display name are skipped.
            If Not list Then
                For Each fieldname In taskSettings.FieldNameCollection
                    If Not String.IsNullOrEmpty(fieldname.DisplayName) Then
                        ' Mapped fields get an empty internal name. AddQueryCriteria keys on this:
                        ' for a user-defined field without an internal name, it stores the rule as
                        ' a MetadataSubRule with empty internal text.
                        FieldCombo.Items.Add(New FieldItem(fieldname.DisplayName, StringTable.DecodeAt2064Len20(), "", fieldname.FieldType, FieldComeFrom.UserDefinedFields))
                    End If
                Next
            End If
        Catch ex As Exception
            ' Logged and swallowed; the combo keeps whatever entries were added before the
            ' failure.
            ErrorLogger.GetErrorLogWriter().WriteToLog(StringTable.ern(), StringTable.ero(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Refills the operator list. A boolean field gets the single boolean operator and nothing
    ''' else. Otherwise, numeric adds four operators and two are always added. Date adds three
    ''' text-match operators and user picker adds two of those same three. The null pair is added
    ''' unless the current field text is one of two list fields, and lookup adds one. Example: a
    ''' GetTableText314() field calls (False, False, False, False, True) and gets 2 + 2 + 2 = 6
    ''' operators. No shown call sets both IsDateType and IsUserPicker.
    ''' </summary>
    Private Sub PopulateTypeComboBoxValues(Optional ByVal IsDateType As Boolean = True, Optional ByVal IsNumeric As Boolean = True, Optional ByVal IsBoolean As Boolean = False, Optional ByVal IsLookUpType As Boolean = False, Optional ByVal IsUserPicker As Boolean = False)

        OperatorCombo.Items.Clear()
        If Not IsBoolean Then
            If IsNumeric Then
                OperatorCombo.Items.Add(StringTable.DecodeAt40Len2())
                OperatorCombo.Items.Add(StringTable.DecodeAt62Len2())
                OperatorCombo.Items.Add(StringTable.DecodeAt29430Len4())
                OperatorCombo.Items.Add(StringTable.DecodeAt11388Len4())
            End If
            OperatorCombo.Items.Add(StringTable.DecodeAt5580Len2())
            OperatorCombo.Items.Add(StringTable.DecodeAt29406Len4())
            If IsDateType Then
                OperatorCombo.Items.Add(StringTable.DecodeAt1802Len8())
                OperatorCombo.Items.Add(StringTable.DecodeAt28882Len22())
                OperatorCombo.Items.Add(StringTable.DecodeAt1482Len18())
            End If
            If IsUserPicker Then
                OperatorCombo.Items.Add(StringTable.DecodeAt28882Len22())
                OperatorCombo.Items.Add(StringTable.DecodeAt1482Len18())
            End If

            ''Null/NotNull
            If Not FieldCombo.Text = StringTable.DecodeAt16198Len18() And Not FieldCombo.Text = StringTable.eqi() Then
                OperatorCombo.Items.Add(StringTable.DecodeAt4290Len14())
                OperatorCombo.Items.Add(StringTable.DecodeAt11316Len22())
            End If
            If IsLookUpType Then
                OperatorCombo.Items.Add(StringTable.DecodeAt398Len14())
            End If
        Else
            ' Boolean fields get only this operator, for which AddQueryCriteria builds its own
            ' compound internal text.
            OperatorCombo.Items.Add(StringTable.GetTableText045())
        End If
    End Sub

    ''' <summary>
    ''' Restores the rules and the Import/Don't Import choice for each flag that is set. The saved
    ''' choice is used only when GetTaskName() is non-empty and the collection has rules; otherwise
    ''' Import is selected. With several flags set, each later branch clears RulesList and replaces
    ''' the earlier rules.
    ''' </summary>
    Private Sub LoadAdvancedFilters(ByVal taskSettings As TaskSettings)
        Try
            If list Then
                _listRuleSettings = taskSettings.ListRuleSettings
                ' The non-short-circuit And evaluates both sides, so GetTaskName() is called even
                ' when the collection is empty.
                If Not String.IsNullOrEmpty(taskSettings.GetTaskName()) And taskSettings.MetadataRules.Count > 0 Then
                    ImportRadioButton.Checked = _listRuleSettings.ExportIfRuleSatisfied
                    DontImportRadioButton.Checked = Not _listRuleSettings.ExportIfRuleSatisfied
                Else
                    ImportRadioButton.Checked = True
                End If
                RulesList.Items.Clear()
                ' The rule collection is read from _taskSettings while the radio choice above
                ' comes from the parameter; ApplyFormSettings passes _taskSettings, so both refer
                ' to the same object.
                If _taskSettings.MetadataRules.Count = 0 Then
                    OrToFilterButton.Enabled = False
                    ' With nothing saved, Or and the editing buttons are disabled, since there is
                    ' no rule to join or edit.
                    DisableCondition(False)
                Else
                    Dim ruleIndex As Integer = 0
                    For Each rule As ExportRules In _taskSettings.MetadataRules
                        ' List rules are restored without sub-rules, matching SaveRulesToSettings,
                        ' which stores none for this scope.
                        RulesList.Items.Add(New RuleListItem(rule.DisplayRule, rule.InternalRule))
                        ruleIndex += 1
                    Next
                    ' eqt() is the caption AddQueryCriteria sets once a rule exists; eqc() is set
                    ' when the list becomes empty again.
                    AndToFilterButton.Text = StringTable.eqt()
                    OrToFilterButton.Enabled = True
                    DisableCondition(True)
                End If
            End If

            If folder Then
                _folderRuleSettings = taskSettings.FolderRuleSettings
                If Not String.IsNullOrEmpty(taskSettings.GetTaskName()) And taskSettings.FolderMetadataRules.Count > 0 Then
                    ImportRadioButton.Checked = _folderRuleSettings.ExportIfRuleSatisfied
                    DontImportRadioButton.Checked = Not _folderRuleSettings.ExportIfRuleSatisfied
                Else
                    ImportRadioButton.Checked = True
                End If
                RulesList.Items.Clear()
                If _taskSettings.FolderMetadataRules.Count = 0 Then
                    OrToFilterButton.Enabled = False
                    DisableCondition(False)
                Else
                    Dim ruleIndex As Integer = 0
                    For Each rule As ExportRules In _taskSettings.FolderMetadataRules
                        ' Rules saved with a sub-rule are rebuilt through the RuleListItem
                        ' constructor that converts MetadataSubRules back into the form's
                        ' MetadataSubRule.
                        If rule.SubRules Is Nothing Then
                            RulesList.Items.Add(New RuleListItem(rule.DisplayRule, rule.InternalRule))
                        Else
                            RulesList.Items.Add(New RuleListItem(rule.DisplayRule, rule.InternalRule, rule.SubRules))
                        End If
                        ruleIndex += 1
                    Next
                    AndToFilterButton.Text = StringTable.eqt()
                    OrToFilterButton.Enabled = True
                    DisableCondition(True)
                End If
            End If

            If isItem Then
                _itemRuleSettings = taskSettings.ItemRuleSettings
                ' Same restore as the folder branch, reading the item collection and item rule
                ' settings.
                If Not String.IsNullOrEmpty(taskSettings.GetTaskName()) And taskSettings.ItemMetadataRules.Count > 0 Then
                    ImportRadioButton.Checked = _itemRuleSettings.ExportIfRuleSatisfied
                    DontImportRadioButton.Checked = Not _itemRuleSettings.ExportIfRuleSatisfied
                Else
                    ImportRadioButton.Checked = True
                End If
                RulesList.Items.Clear()
                If _taskSettings.ItemMetadataRules.Count = 0 Then
                    OrToFilterButton.Enabled = False
                    DisableCondition(False)
                Else
                    Dim ruleIndex As Integer = 0
                    For Each rule As ExportRules In _taskSettings.ItemMetadataRules
                        If rule.SubRules Is Nothing Then
                            RulesList.Items.Add(New RuleListItem(rule.DisplayRule, rule.InternalRule))
                        Else
                            RulesList.Items.Add(New RuleListItem(rule.DisplayRule, rule.InternalRule, rule.SubRules))
                        End If
                        ruleIndex += 1
                    Next
                    AndToFilterButton.Text = StringTable.eqt()
                    OrToFilterButton.Enabled = True
                    DisableCondition(True)
                End If
            End If
        Catch ex As Exception
            ' Logged and swallowed; the form opens with whatever rules were loaded before the
            ' failure.
            ErrorLogger.GetErrorLogWriter().WriteToLog(StringTable.epm(), StringTable.erc(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the value drop-down with six fixed choices for user-picker fields, then sorts them, so
    ''' the shown order is alphabetical rather than the order added.
    ''' </summary>
    Private Sub UserPickerValues()
        ValueCombo.Items.Clear()
        ValueCombo.Items.Add(StringTable.epo())
        ValueCombo.Items.Add(StringTable.epp())
        ValueCombo.Items.Add(StringTable.DecodeAt25292Len6())
        ValueCombo.Items.Add(StringTable.Ш())
        ValueCombo.Items.Add(StringTable.GetTableText133())
        ValueCombo.Items.Add(StringTable.ΐ())
        ValueCombo.Sorted = True

    End Sub

#End Region

#Region "Form Events"

    ''' <summary>
    ''' Runs when the form first appears. After ApplyFormSettings, OK, And and Or are disabled. This
    ''' overrides the Or state that LoadAdvancedFilters set and the OK enabling caused by its radio
    ''' changes. FieldComboChanged enables And and Or again once a field is picked.
    ''' </summary>
    Private Sub SelectFilterCondnadition_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ApplyFormSettings()
        OKButton.Enabled = False
        AndToFilterButton.Enabled = False
        OrToFilterButton.Enabled = False
    End Sub


#End Region

#Region "Public Property"

    ''' <summary>
    ''' Write-only. The three caption properties only store their value; ApplyFormSettings copies
    ''' them to the form title, banner label and footer label.
    ''' </summary>
    Public WriteOnly Property Title() As String
        Set(ByVal Value As String)
            _title = Value
        End Set
    End Property
    Public WriteOnly Property BannerText() As String
        Set(ByVal Value As String)
            _bannerText = Value
        End Set
    End Property
    Public WriteOnly Property FooterText() As String
        Set(ByVal Value As String)
            _footerText = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Shows a balloon tip on the given control for 1000 milliseconds under the given title.
    ''' ValueText_TextChanged removes it as soon as the user types.
    ''' </summary>
    Private Sub ShowAdvanceToolTip(ByVal message As String, ByRef controlValue As IWin32Window, Optional ByVal title As String = "", Optional ByRef iconType As ToolTipIcon = ToolTipIcon.None)
        With ExportConditionToolTip
            .ToolTipTitle = title
            .ShowAlways = False
            .IsBalloon = True
            .Show(message, controlValue, 1000)
        End With
    End Sub

    ''' <summary>
    ''' Shared by And and Or. Nothing is added unless ValidateRuleInput passes. The sender decides
    ''' which connector text goes to AddQueryCriteria, which drops it for the first rule.
    ''' </summary>
    Private Sub AddRuleButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrToFilterButton.Click, AndToFilterButton.Click
        If ValidateRuleInput() Then
            If sender Is AndToFilterButton Then
                AddQueryCriteria(StringTable.eqa())
            ElseIf sender Is OrToFilterButton Then
                AddQueryCriteria(StringTable.eqb())
            End If
        End If
    End Sub

    ''' <summary>
    ''' One handler for the six editing buttons. Each acts on the selected rule, except ClearAll.
    ''' Every edit enables OK so the change can be saved.
    ''' </summary>
    Private Sub OpenOrCloseBracket(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenBracketButton.Click, CloseBracketButton.Click, DeleteOpenBracketButton.Click, DeleteCloseBracketButton.Click, DeleteRuleButton.Click, ClearAllButton.Click
        If sender Is OpenBracketButton Then
            OpenCloseBracket(True)
        ElseIf sender Is CloseBracketButton Then
            OpenCloseBracket(False)
        ElseIf sender Is DeleteOpenBracketButton Then
            DeleteBracket(True)
        ElseIf sender Is DeleteCloseBracketButton Then
            DeleteBracket(False)
        ElseIf sender Is DeleteRuleButton Then
            DeleteRuleButtonLogic()
        ElseIf sender Is ClearAllButton Then
            ' Clear all returns the buttons to the empty-list state: And gets its starting
            ' caption, and Or and the editing buttons are disabled.
            RulesList.Items.Clear()
            AndToFilterButton.Text = StringTable.eqc()
            OrToFilterButton.Enabled = False
            DisableCondition(False)
        End If
        OKButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Counts open marks (eqf()) and close marks (DecodeAt428Len2()) in the internal text of each
    ''' rule in list order, and returns True only when the totals match. The loop stops as soon as
    ''' closes outnumber opens, so a close before its open fails. Example: a first rule with one
    ''' close and a second with one open stops after the first at 0 opens and 1 close and returns
    ''' False, although the full totals would be 1 and 1. Rules with empty internal text add nothing
    ''' unless a mark was appended to them.
    ''' </summary>
    Private Function AreBracketsBalanced() As Boolean
        Dim ruleCountIncludingOpenBrackets As Integer = 0
        Dim ruleCountIncludingCloseBrackets As Integer = 0
        Dim retval As Boolean = False
        Try
            For Each item As RuleListItem In RulesList.Items
                ruleCountIncludingOpenBrackets = ruleCountIncludingOpenBrackets + CountOccurrences(item._internalRule, StringTable.eqf())
                ruleCountIncludingCloseBrackets = ruleCountIncludingCloseBrackets + CountOccurrences(item._internalRule, StringTable.DecodeAt428Len2())
                If ruleCountIncludingCloseBrackets > ruleCountIncludingOpenBrackets Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorLogger.GetErrorLogWriter().WriteToLog(StringTable.epm(), StringTable.erb(), ex.Message)
        Finally
            ' Computed in Finally so a result exists even when counting throws; it then reflects
            ' the counts reached before the failure.
            retval = If(ruleCountIncludingOpenBrackets = ruleCountIncludingCloseBrackets, True, False)
        End Try

        Return retval
    End Function

    ''' <summary>
    ''' Counts matches by repeated IndexOf, each search starting one past the previous hit, so
    ''' overlapping matches count. Example: "xabyab" with "ab" finds 1, then 4, then -1, giving 3
    ''' passes minus 1 = 2; "aaa" with "aa" finds 0 and 1, giving 2. On an exception the error is
    ''' logged and the function returns the Integer default, 0.
    ''' </summary>
    Public Function CountOccurrences(ByVal srcStr As String, ByVal searchStr As String) As Integer
        Try
            Dim retVal As Integer = 0
            Dim chkVal As Integer = -1
            Do
                chkVal = srcStr.IndexOf(searchStr, chkVal + 1)
                retVal += 1
            Loop While chkVal <> -1
            ' The loop counts one pass too many, for the final IndexOf that returns -1; this
            ' removes it. A source with no match gives 1 - 1 = 0.
            retVal -= 1
            Return retVal
        Catch ex As Exception
            ErrorLogger.GetErrorLogWriter().WriteToLog(StringTable.epm(), StringTable.era(), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Gate for the OK button. Form.Validate must succeed for the focused control, then the
    ''' brackets must balance. An unbalanced list shows a warning and keeps the dialog open, and any
    ''' exception yields False.
    ''' </summary>
    Public Function ValidateAndAccept() As Boolean
        Dim retval As Boolean = False
        Try

            Dim result As Boolean = Me.Validate()
            If result Then
                If AreBracketsBalanced() Then
                    retval = True
                Else
                    ' The dialog stays open after this warning, so the user can adjust the
                    ' brackets and press OK again.
                    MessageBox.Show(StringTable.eqy(), StringTable.eqz(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    retval = False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            retval = False
            ErrorLogger.GetErrorLogWriter().WriteToLog(StringTable.epm(), StringTable.DecodeAt10480Len16(), ex.Message)
        End Try
        Return retval
    End Function


    ''' <summary>
    ''' Returns a Boolean boxed as Object. It first checks that a field text and an operator text
    ''' are present, showing a message and focusing the control when one is blank. For a field of
    ''' type DecodeAt14928Len12(), the value must parse as a Double unless a null-check operator is
    ''' chosen. Every other field passes without its value being examined.
    ''' </summary>
    Private Function ValidateRuleInput() As Object
        Dim selectedField As FieldItem = Nothing
        Dim i As Double = 0
        Dim isValid As Boolean = False
        Try
            ' SelectedItem is Nothing when no item is selected; the type check below then treats
            ' the field as non-numeric and accepts it.
            If FieldCombo.SelectedItem IsNot Nothing Then selectedField = FieldCombo.SelectedItem
            If FieldCombo.Text.Trim() = String.Empty Then
                MessageBox.Show(StringTable.eqv(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If FieldCombo.CanFocus Then FieldCombo.Focus()
                isValid = False

            ElseIf OperatorCombo.Text.Trim() = String.Empty Then
                MessageBox.Show(StringTable.eqw(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If OperatorCombo.CanFocus Then OperatorCombo.Focus()
                isValid = False
            Else
                If selectedField IsNot Nothing AndAlso selectedField._fieldType = StringTable.DecodeAt14928Len12() Then
                    If OperatorCombo.Text.Trim() = StringTable.DecodeAt4290Len14() Or OperatorCombo.Text.Trim() = StringTable.DecodeAt11316Len22() Then
                        isValid = True
                        Return isValid
                    Else
                        Dim enteredValue As String = ValueText.Text
                        ' Double.TryParse uses the current culture's number format, so the
                        ' accepted decimal and group separators follow the user's regional
                        ' settings.
                        If Double.TryParse(enteredValue, i) Then
                            isValid = True
                            Return isValid
                        Else
                            MessageBox.Show(StringTable.DecodeAt16926Len50(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            If ValueText.CanFocus Then ValueText.Focus()
                            isValid = False
                            Return isValid
                        End If
                    End If
                Else
                    isValid = True
                End If
            End If
        Catch ex As Exception
            isValid = False
            ErrorLogger.GetErrorLogWriter().WriteToLog(StringTable.epm(), StringTable.eqx(), ex.Message)
        End Try
        Return isValid
    End Function

    ''' <summary>
    ''' Builds one rule from the selected field, operator and value, and appends it to RulesList.
    ''' Operator branches are tested before field branches, so a null-check operator on any field
    ''' gives the short field-plus-operator form. Each branch produces two texts: displayRule uses
    ''' the field's display name for the list, and internalRule mostly uses GetInternalName() for
    ''' the query. Most branches start both texts with the connector followed by GetTableText202().
    ''' </summary>
    Private Sub AddQueryCriteria(ByVal oper As String)
        Dim displayRule As String
        Dim internalRule As String
        Dim selectedField As FieldItem
        Dim ruleItem As RuleListItem = Nothing
        Dim userPickerRule As MetadataSubRule = Nothing

        Try
            ' The first rule gets no connector, so the bracket and delete code can treat rule 0 as
            ' having no leading connector text.
            oper = IIf(RulesList.Items.Count > 0, oper, "")
            selectedField = FieldCombo.SelectedItem
            Dim fieldValue As String


            ' The value comes from whichever input FieldComboChanged or
            ' OperatorComboSelectedIndexChanged made visible, checked in the order text box, date
            ' picker, drop-down.
            If ValueText.Visible Then
                fieldValue = ValueText.Text
            ElseIf ValueDate.Visible Then
                fieldValue = ValueDate.Text
            Else
                fieldValue = ValueCombo.Text()
            End If

            ' An empty value is accepted only while ValueText is disabled, which
            ' EnableDisableTypeAndValue does for the null-check operators. Example: a field and a
            ' null-check operator with nothing typed still produces a rule. Otherwise the tooltip
            ' branch at the end runs.
            If Not String.IsNullOrEmpty(fieldValue) Or Not ValueText.Enabled Then
                ' Rules on mapped fields, which BuildFieldCollection adds with an empty internal
                ' name, are captured as a MetadataSubRule. It holds display name, operator, value,
                ' type and connector, and the rule is later stored with empty internal text.
                If selectedField._origin = FieldComeFrom.UserDefinedFields Then
                    userPickerRule = Nothing
                    If String.IsNullOrEmpty(selectedField._fieldInternalName) Then
                        userPickerRule = New MetadataSubRule(selectedField._displayName, "", OperatorCombo.Text, fieldValue, selectedField._fieldType, oper)
                    End If
                End If

                ' Null-check operators append no value to either text.
                If OperatorCombo.Text = StringTable.DecodeAt4290Len14() OrElse OperatorCombo.Text = StringTable.DecodeAt11316Len22() Then
                    internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text
                    displayRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.DecodeAt394Len4() & OperatorCombo.Text
                ElseIf OperatorCombo.Text = StringTable.DecodeAt28882Len22() Then
                    internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt1798Len14() & ServerNameFormatter.Quotes(fieldValue & StringTable.GetTableText224())
                    displayRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(fieldValue)
                ElseIf OperatorCombo.Text = StringTable.DecodeAt1482Len18() Then
                    internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt1798Len14() & ServerNameFormatter.Quotes(StringTable.GetTableText224() & fieldValue)
                    displayRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(fieldValue)
                ElseIf OperatorCombo.Text = StringTable.DecodeAt1802Len8() Then
                    internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt1798Len14() & ServerNameFormatter.Quotes(StringTable.GetTableText224() & fieldValue & StringTable.GetTableText224())
                    displayRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(fieldValue)
                ElseIf OperatorCombo.Text = StringTable.GetTableText045() Then
                    ' Boolean operator: the internal text names the field three times, each with
                    ' the value wrapped differently. It ends with DecodeAt428Len2(), the text
                    ' AreBracketsBalanced counts as a close mark, so changes to this string affect
                    ' the balance check.
                    internalRule = oper & StringTable.DecodeAt1142Len4() & selectedField.GetInternalName() & StringTable.DecodeAt1798Len14() & ServerNameFormatter.Quotes(StringTable.DecodeAt1062Len6() & fieldValue & StringTable.DecodeAt884Len6()) & StringTable.DecodeAt628Len8() & selectedField.GetInternalName() & StringTable.DecodeAt51842Len6() & ServerNameFormatter.Quotes(fieldValue) & StringTable.DecodeAt626Len10() & selectedField.GetInternalName() & StringTable.DecodeAt1798Len14() & ServerNameFormatter.Quotes(StringTable.GetTableText224() & fieldValue & StringTable.GetTableText224()) & StringTable.DecodeAt428Len2()
                    displayRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(fieldValue)
                ElseIf selectedField._displayName = StringTable.DecodeAt16198Len18() Then
                    If fieldValue = StringTable.DecodeAt16376Len22() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(1200)
                    ElseIf fieldValue = StringTable.DecodeAt15672Len28() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(201)
                    ElseIf fieldValue = StringTable.DecodeAt15088Len26() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(104)
                    ElseIf fieldValue = StringTable.DecodeAt29314Len20() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(303)
                    ElseIf fieldValue = StringTable.DecodeAt14698Len16() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(302)
                    ElseIf fieldValue = StringTable.DecodeAt62660Len16() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(105)
                    ElseIf fieldValue = StringTable.DecodeAt14290Len20() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(120)
                    ElseIf fieldValue = StringTable.DecodeAt14010Len46() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(130)
                    ElseIf fieldValue = StringTable.DecodeAt13318Len22() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(110)
                    ElseIf fieldValue = StringTable.DecodeAt12986Len32() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(204)
                    ElseIf fieldValue = StringTable.DecodeAt12402Len32() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(108)
                    ElseIf fieldValue = StringTable.DecodeAt12090Len32() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(101)
                    ElseIf fieldValue = StringTable.DecodeAt11714Len16() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(106)
                    ElseIf fieldValue = StringTable.DecodeAt11438Len26() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(150)
                    ElseIf fieldValue = StringTable.DecodeAt10526Len22() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(100)
                    ElseIf fieldValue = StringTable.DecodeAt10312Len34() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(212)
                    ElseIf fieldValue = StringTable.DecodeAt9644Len24() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(-1)
                    ElseIf fieldValue = StringTable.DecodeAt9292Len28() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(1100)
                    ElseIf fieldValue = StringTable.DecodeAt8838Len10() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(103)
                    ElseIf fieldValue = StringTable.DecodeAt8570Len42() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(114)
                    ElseIf fieldValue = StringTable.DecodeAt8126Len38() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(116)
                    ElseIf fieldValue = StringTable.DecodeAt7246Len36() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(207)
                    ElseIf fieldValue = StringTable.DecodeAt6224Len16() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(200)
                    ElseIf fieldValue = StringTable.DecodeAt5886Len34() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(202)
                    ElseIf fieldValue = StringTable.DecodeAt5286Len34() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(117)
                    ElseIf fieldValue = StringTable.DecodeAt4628Len30() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(109)
                    ElseIf fieldValue = StringTable.DecodeAt4022Len10() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(301)
                    ElseIf fieldValue = StringTable.DecodeAt3962Len12() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(102)
                    ElseIf fieldValue = StringTable.DecodeAt3820Len10() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(107)
                    ElseIf fieldValue = StringTable.DecodeAt3664Len30() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(210)
                    ElseIf fieldValue = StringTable.DecodeAt51010Len46() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(211)
                    ElseIf fieldValue = StringTable.DecodeAt50386Len32() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(112)
                    ElseIf fieldValue = StringTable.DecodeAt2408Len34() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(119)
                    ElseIf fieldValue = StringTable.DecodeAt48948Len32() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(113)
                    ElseIf fieldValue = StringTable.DecodeAt1554Len42() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(111)
                    ElseIf fieldValue = StringTable.DecodeAt890Len32() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(140)
                    ElseIf fieldValue = StringTable.DecodeAt548Len32() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(118)
                    ElseIf fieldValue = StringTable.DecodeAt74Len32() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(115)
                    End If

                    ' The display text keeps the chosen value text; only the internal text carries
                    ' the number.
                    displayRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(fieldValue)

                ElseIf selectedField._displayName = StringTable.eqi() Then
                    ' Same approach for the second list field, with five value texts mapped to 3,
                    ' 5, 0, 1 and 4. The four values ShowBaseTypeValues offers all have an entry
                    ' here.
                    If fieldValue = StringTable.DecodeAt12402Len32() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(3)
                    ElseIf fieldValue = StringTable.DecodeAt9292Len28() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(5)
                    ElseIf fieldValue = StringTable.epq() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(0)
                    ElseIf fieldValue = StringTable.DecodeAt12090Len32() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(1)
                    ElseIf fieldValue = StringTable.DecodeAt3962Len12() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(4)
                    End If
                    displayRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(fieldValue)
                ElseIf OperatorCombo.Text = StringTable.DecodeAt398Len14() Then
                    If ValueCombo.Text = StringTable.DecodeAt27944Len18() Or ValueCombo.Text = StringTable.DecodeAt27348Len20() Or ValueCombo.Text = StringTable.epe() Or ValueCombo.Text = StringTable.epg() Or ValueCombo.Text = StringTable.DecodeAt26442Len22() Or ValueCombo.Text = StringTable.epf() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.eqj() & ValueCombo.Text
                        displayRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.eqk() & ValueCombo.Text & StringTable.ι()
                    ElseIf ValueCombo.Text = StringTable.eph() Or ValueCombo.Text = StringTable.epi() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.eql() & ValueCombo.Text
                        displayRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.eqk() & ValueCombo.Text & StringTable.ι()
                    ElseIf ValueCombo.Text = StringTable.epj() Then
                        internalRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.eqm()
                        displayRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.eqn() & ValueCombo.Text
                    End If
                ElseIf selectedField._fieldType = StringTable.DecodeAt34730Len16() Then
                    ' Date fields: the value is parsed and then formatted with the pattern from
                    ' eqp() for the internal text. If parsing fails, TryParse leaves
                    ' DateTime.MinValue, and that is what gets formatted. The display keeps the
                    ' raw text.
                    Dim dateValue As DateTime = DateTime.MinValue

                    DateTime.TryParse(fieldValue, dateValue)
                    internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.eqo() & dateValue.ToString(StringTable.eqp()) & StringTable.DecodeAt886Len2()
                    displayRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.eqo() & fieldValue & StringTable.DecodeAt886Len2()
                ElseIf selectedField._displayName = StringTable.eqq() Or selectedField._fieldType = StringTable.DecodeAt14928Len12() Or selectedField._fieldType = StringTable.DecodeAt62742Len16() Then
                    If selectedField._displayName = StringTable.eqq() Then
                        ' eqq() values are multiplied by 1024 for the internal text, so "3"
                        ' becomes 3072 and "10" becomes 10240, while an unparsable entry gives 0.
                        ' That field has type DecodeAt14928Len12(), so ValidateRuleInput has
                        ' already required a parsable number. The display keeps the entered text.
                        Dim retValDouble As Double = 0.0F
                        Double.TryParse(fieldValue, retValDouble)
                        Dim value As Double = retValDouble * 1024
                        Dim sizeValue As String = value.ToString()
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & sizeValue
                        displayRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & fieldValue
                    Else
                        internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & fieldValue
                        displayRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & fieldValue
                    End If
                ElseIf selectedField._displayName.ToLower() = StringTable.eqr() And selectedField._fieldType = StringTable.DecodeAt3664Len8() Then
                    ' For the eqr() field of type DecodeAt3664Len8(), a value with no dot after
                    ' its first character gets eqs() appended. Example: "abc" (index -1) and ".x"
                    ' (index 0) are extended, while "a.b" (index 1) is kept. The adjusted value is
                    ' used in both texts.
                    Dim dotIndex As Integer = fieldValue.LastIndexOf("."c)

                    If dotIndex <= 0 Then
                        fieldValue = fieldValue + StringTable.eqs()
                    End If

                    internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(fieldValue)
                    displayRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(fieldValue)

                Else
                    ' Default for every other field and operator: the value is quoted in both
                    ' texts.
                    internalRule = oper & StringTable.GetTableText202() & selectedField.GetInternalName() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(fieldValue)
                    displayRule = oper & StringTable.GetTableText202() & selectedField.ToString() & StringTable.DecodeAt394Len4() & OperatorCombo.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.Quotes(fieldValue)
                End If

                If userPickerRule IsNot Nothing Then
                    ' A sub-rule item stores empty internal text, so AreBracketsBalanced and the
                    ' saved internal rule see nothing of this condition; it survives only through
                    ' _subRules.
                    ruleItem = New RuleListItem(displayRule, "")
                Else
                    ruleItem = New RuleListItem(displayRule, internalRule)
                End If
                ruleItem._subRules = userPickerRule
                RulesList.Items.Add(ruleItem)

                ' Once a rule exists, the And button takes its second caption, Or becomes usable,
                ' and the editing buttons are enabled.
                AndToFilterButton.Text = StringTable.eqt()
                OrToFilterButton.Enabled = True
                DisableCondition()
            Else
                ' Reached when a value is required but empty: a balloon prompts on ValueText and
                ' focus moves there.
                ShowAdvanceToolTip(StringTable.equ(), ValueText, "")
                ShowAdvanceToolTip(StringTable.equ(), ValueText, "")
                ValueText.Focus()
            End If
        Catch ex As Exception
            ErrorLogger.GetErrorLogWriter().WriteToLog(StringTable.epm(), StringTable.DecodeAt124972Len26(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a bracket mark to the selected rule. An open mark goes at the very start of rule 0,
    ''' which has no connector. For any later rule it goes after the first four characters, which
    ''' the code treats as the connector prefix. A close mark is appended to the end of both texts.
    ''' </summary>
    Private Sub OpenCloseBracket(ByVal isOpenBracket As Boolean)
        Try
            Dim index As Integer = RulesList.SelectedIndex
            Dim selectedText As RuleListItem = RulesList.Items(index)
            Dim displayText, internalText As String
            If RulesList.Items.Count > 0 And index >= 0 Then
                displayText = selectedText._displayRule
                internalText = selectedText._internalRule
                If isOpenBracket Then
                    If index = 0 Then ''Starting bracket
                        displayText = StringTable.eqf() & displayText
                        internalText = StringTable.eqf() & internalText
                    Else
                        displayText = displayText.Substring(0, 4) & StringTable.eqf() & displayText.Substring(4)
                        ' Internal texts that are empty or already start with an open mark get the
                        ' mark appended rather than inserted at index 4. Sub-rule rules have empty
                        ' internal text, so they never need a four-character prefix.
                        If Not String.IsNullOrEmpty(internalText) AndAlso Not internalText.StartsWith(StringTable.eqf()) Then
                            internalText = internalText.Substring(0, 4) & StringTable.eqf() & internalText.Substring(4)
                        Else
                            internalText = internalText & StringTable.eqf()
                        End If
                    End If
                Else
                    displayText = displayText + StringTable.DecodeAt428Len2()
                    internalText = internalText + StringTable.DecodeAt428Len2()
                End If
                selectedText._displayRule = displayText
                selectedText._internalRule = internalText
                ' Assigning the item back to its own slot makes the ListBox refresh the shown
                ' text, which comes from RuleListItem.ToString.
                RulesList.Items(index) = selectedText
            End If
        Catch ex As Exception
            ErrorLogger.GetErrorLogWriter().WriteToLog(StringTable.epm(), StringTable.eqh(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reverses OpenCloseBracket on the selected rule. For rule 0, one leading character is removed
    ''' when the internal text starts with eqf(). For a later rule, the display character at index 4
    ''' is removed in two cases: the internal text is shorter than four characters and starts with
    ''' the mark (the sub-rule case, where marks were appended), or the mark sits at index 4.
    ''' </summary>
    Private Sub DeleteBracket(ByVal isOpenBracket As Boolean)
        Try
            Dim index As Integer = RulesList.SelectedIndex
            Dim selectedText As RuleListItem = RulesList.Items(index)
            Dim displayText, internalText As String
            If RulesList.Items.Count > 0 And index >= 0 Then
                displayText = selectedText._displayRule
                internalText = selectedText._internalRule
                If isOpenBracket Then
                    If index = 0 Then
                        If internalText.StartsWith(StringTable.eqf()) Then
                            displayText = displayText.Substring(1)
                            internalText = internalText.Substring(1)
                        End If
                    Else
                        If internalText.StartsWith(StringTable.eqf()) And internalText.Length < 4 Then
                            displayText = displayText.Substring(0, 4) & displayText.Substring(5)
                            internalText = internalText.Substring(1)
                        ElseIf internalText.IndexOf(StringTable.eqf(), 4, 1) <> -1 Then
                            displayText = displayText.Substring(0, 4) & displayText.Substring(5)
                            internalText = internalText.Substring(0, 4) & internalText.Substring(5)
                        End If
                    End If
                Else
                    ' A close mark is removed only when it is the last character, taking one
                    ' character off the end of both texts.
                    If internalText.EndsWith(StringTable.DecodeAt428Len2()) Then
                        displayText = displayText.Substring(0, displayText.Length - 1)
                        internalText = internalText.Substring(0, internalText.Length - 1)
                    End If
                End If
                selectedText._displayRule = displayText
                selectedText._internalRule = internalText
                RulesList.Items(index) = selectedText
            End If
        Catch ex As Exception
            ErrorLogger.GetErrorLogWriter().WriteToLog(StringTable.epm(), StringTable.eqg(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected rule, then strips the connector from whichever rule is now first, so
    ''' rule 0 never starts with eqa() or eqb(). An empty list afterwards resets the buttons the
    ''' same way ClearAll does.
    ''' </summary>
    Private Sub DeleteRuleButtonLogic()

        Try
            Dim index As Integer = RulesList.SelectedIndex

            If index <> -1 Then
                RulesList.Items.RemoveAt(index)
            End If
            If RulesList.Items.Count > 0 Then
                Dim lastRule As RuleListItem = RulesList.Items.Item(0)
                ' Ordinary rules lose their first four characters in both texts. Sub-rule rules
                ' have empty internal text, so they fall through to the display checks below,
                ' which trim only the display text and clear the sub-rule's relation so it carries
                ' no connector. A first rule with no connector matches no branch and is left as
                ' is.
                If lastRule._internalRule.StartsWith(StringTable.eqa()) Then
                    lastRule._internalRule = lastRule._internalRule.Substring(4)
                    lastRule._displayRule = lastRule._displayRule.Substring(4)
                ElseIf lastRule._internalRule.StartsWith(StringTable.eqb()) Then
                    lastRule._internalRule = lastRule._internalRule.Substring(4)
                    lastRule._displayRule = lastRule._displayRule.Substring(4)
                ElseIf lastRule._displayRule.StartsWith(StringTable.eqa()) Then
                    lastRule._displayRule = lastRule._displayRule.Substring(4)
                    lastRule._subRules._subRelation = String.Empty
                ElseIf lastRule._displayRule.StartsWith(StringTable.eqb()) Then
                    lastRule._displayRule = lastRule._displayRule.Substring(4)
                    lastRule._subRules._subRelation = String.Empty
                End If
                RulesList.Items.Item(0) = lastRule
                ' Selecting rule 0 keeps a selection, so the enabled editing buttons have a
                ' target.
                RulesList.SelectedIndex = 0
                DisableCondition()
            Else
                AndToFilterButton.Text = StringTable.eqc()
                OrToFilterButton.Enabled = False
                DisableCondition(False)
            End If
        Catch ex As Exception
            ErrorLogger.GetErrorLogWriter().WriteToLog(StringTable.eqd(), StringTable.eqe(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' An operator was committed, so the value inputs are enabled or disabled to match it.
    ''' </summary>
    Private Sub TypeComboChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperatorCombo.SelectionChangeCommitted
        EnableDisableTypeAndValue()
    End Sub

    ''' <summary>
    ''' Sets the form up for the newly committed field. It enables OK and And, and enables Or only
    ''' when a rule already exists to join. It then picks the operator set, which value control is
    ''' visible, the value label and the value choices. Tests run in order and the first match wins;
    ''' name tests on the lower-cased display name are mixed with type tests.
    ''' </summary>
    Private Sub FieldComboChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldCombo.SelectionChangeCommitted
        ''Enable Value 
        OKButton.Enabled = True 'If changes are done

        AndToFilterButton.Enabled = True
        OrToFilterButton.Enabled = RulesList.Items.Count > 0

        Dim selectedField As FieldItem = FieldCombo.SelectedItem
        If selectedField IsNot Nothing Then
            Dim fieldName As String = selectedField._displayName.ToLower()
            ' These two names get the date picker with numeric and lookup operators, but without
            ' the date text-match operators.
            If fieldName = StringTable.epr() OrElse fieldName = StringTable.eps() Then
                PopulateTypeComboBoxValues(False, True, False, True, False)
                ValueText.Visible = False
                ValueCombo.Visible = False
                ValueDate.Visible = True
                Label3.Text = StringTable.ept()
            ElseIf fieldName = StringTable.epu() OrElse selectedField._fieldType = StringTable.DecodeAt14928Len12() OrElse selectedField._fieldType = StringTable.DecodeAt62742Len16() Then
                PopulateTypeComboBoxValues(False, True, False, False, False)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                If fieldName = StringTable.epu() Then
                    Label3.Text = StringTable.epv()
                Else
                    Label3.Text = StringTable.ept()
                End If
                ValueText.Text = ""
            ElseIf selectedField._fieldType = StringTable.DecodeAt7222Len14() Then
                PopulateTypeComboBoxValues(False, False, False, False, False)
                ValueText.Visible = False
                ValueCombo.Visible = True
                ValueDate.Visible = False
                UserPickerValues()
            ElseIf fieldName = StringTable.epw() Or fieldName = StringTable.epx() Or fieldName = StringTable.epy() Or fieldName = StringTable.epz() Then
                PopulateTypeComboBoxValues(True, False, False, False, False)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
            ElseIf selectedField._fieldType = StringTable.DecodeAt121878Len22() Or selectedField._fieldType = StringTable.DecodeAt84680Len22() Then
                PopulateTypeComboBoxValues(False, False, True, False, False)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                Label3.Text = StringTable.ept()
                ValueText.Text = ""
            ElseIf fieldName = StringTable.epk() Then
                PopulateTypeComboBoxValues(False, False, False, False, False)
                ValueText.Visible = False
                ValueCombo.Visible = True
                ValueDate.Visible = False
                ShowListTemplateValues()
            ElseIf fieldName = StringTable.epl() Then
                PopulateTypeComboBoxValues(False, False, False, False, False)
                ValueText.Visible = False
                ValueCombo.Visible = True
                ValueDate.Visible = False
                ShowBaseTypeValues()
            ElseIf selectedField._fieldType = StringTable.DecodeAt34730Len16() Then
                PopulateTypeComboBoxValues(False, True, False, False, False)
                ValueDate.Visible = True
                ValueCombo.Visible = False
                ValueText.Visible = False
                ValueText.Text = ""
            ElseIf selectedField._fieldType = StringTable.GetTableText314() Then
                PopulateTypeComboBoxValues(False, False, False, False, True)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                Label3.Text = StringTable.ept()
                ValueText.Text = ""
            Else
                PopulateTypeComboBoxValues(True, False, False, False, False)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                Label3.Text = StringTable.ept()
                ValueText.Text = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Offers the value texts that AddQueryCriteria maps to numbers for the first list field; an
    ''' entry added here needs a matching branch there to produce internal text. The list is sorted,
    ''' so the shown order is alphabetical rather than the order added.
    ''' </summary>
    Private Sub ShowListTemplateValues()
        ValueCombo.Items.Clear()
        ValueCombo.Items.Add(StringTable.DecodeAt16376Len22())
        ValueCombo.Items.Add(StringTable.DecodeAt15672Len28())
        ValueCombo.Items.Add(StringTable.DecodeAt15088Len26())
        ValueCombo.Items.Add(StringTable.DecodeAt29314Len20())
        ValueCombo.Items.Add(StringTable.DecodeAt14698Len16())
        ValueCombo.Items.Add(StringTable.DecodeAt62660Len16())
        ValueCombo.Items.Add(StringTable.DecodeAt14290Len20())
        ValueCombo.Items.Add(StringTable.DecodeAt14010Len46())
        ValueCombo.Items.Add(StringTable.DecodeAt13318Len22())
        ValueCombo.Items.Add(StringTable.DecodeAt12986Len32())
        ValueCombo.Items.Add(StringTable.DecodeAt12402Len32())
        ValueCombo.Items.Add(StringTable.DecodeAt12090Len32())
        ValueCombo.Items.Add(StringTable.DecodeAt11714Len16())
        ValueCombo.Items.Add(StringTable.DecodeAt11438Len26())
        ValueCombo.Items.Add(StringTable.DecodeAt10526Len22())
        ValueCombo.Items.Add(StringTable.DecodeAt10312Len34())
        ValueCombo.Items.Add(StringTable.DecodeAt9292Len28())
        ValueCombo.Items.Add(StringTable.DecodeAt8838Len10())
        ValueCombo.Items.Add(StringTable.DecodeAt8570Len42())
        ValueCombo.Items.Add(StringTable.DecodeAt8126Len38())
        ValueCombo.Items.Add(StringTable.DecodeAt7246Len36())
        ValueCombo.Items.Add(StringTable.DecodeAt6224Len16())
        ValueCombo.Items.Add(StringTable.DecodeAt5886Len34())
        ValueCombo.Items.Add(StringTable.DecodeAt4628Len30())
        ValueCombo.Items.Add(StringTable.DecodeAt4022Len10())
        ValueCombo.Items.Add(StringTable.DecodeAt3962Len12())
        ValueCombo.Items.Add(StringTable.DecodeAt3820Len10())
        ValueCombo.Items.Add(StringTable.DecodeAt3664Len30())
        ValueCombo.Items.Add(StringTable.DecodeAt51010Len46())
        ValueCombo.Items.Add(StringTable.DecodeAt2408Len34())
        ValueCombo.Items.Add(StringTable.DecodeAt48948Len32())
        ValueCombo.Items.Add(StringTable.DecodeAt1554Len42())
        ValueCombo.Items.Add(StringTable.DecodeAt74Len32())
        ValueCombo.Sorted = True
    End Sub

    ''' <summary>
    ''' Value texts for the second list field, each with a number branch in AddQueryCriteria, shown
    ''' in sorted order.
    ''' </summary>
    Private Sub ShowBaseTypeValues()
        ValueCombo.Items.Clear()
        ValueCombo.Items.Add(StringTable.DecodeAt9292Len28())
        ValueCombo.Items.Add(StringTable.epq())
        ValueCombo.Items.Add(StringTable.DecodeAt12090Len32())
        ValueCombo.Items.Add(StringTable.DecodeAt3962Len12())
        ValueCombo.Sorted = True
    End Sub

    ''' <summary>
    ''' For the lookup operator, the value drop-down is refilled with the nine choices
    ''' AddQueryCriteria recognises and is shown. For the two list fields, the existing value list
    ''' is shown with its first entry selected. Otherwise the visible control follows the field
    ''' type: date picker, user-picker drop-down with its first entry selected, or text box.
    ''' </summary>
    Private Sub OperatorComboSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperatorCombo.SelectedIndexChanged
        Try
            If OperatorCombo.Text = StringTable.DecodeAt398Len14() Then

                ValueCombo.Items.Clear()

                ValueCombo.Items.Add(StringTable.DecodeAt27944Len18())
                ValueCombo.Items.Add(StringTable.DecodeAt26442Len22())
                ValueCombo.Items.Add(StringTable.DecodeAt27348Len20())
                ValueCombo.Items.Add(StringTable.epe())
                ValueCombo.Items.Add(StringTable.epf())
                ValueCombo.Items.Add(StringTable.epg())
                ValueCombo.Items.Add(StringTable.eph())
                ValueCombo.Items.Add(StringTable.epi())
                ValueCombo.Items.Add(StringTable.epj())

                ValueCombo.Visible = True
                ValueText.Visible = False
                ValueDate.Visible = False
            ElseIf String.Equals(FieldCombo.Text.Trim(), StringTable.epk(), StringComparison.InvariantCultureIgnoreCase) Then
                ValueCombo.Visible = True
                ValueDate.Visible = False
                ValueText.Visible = False
                ' Selecting the first entry means a rule on these fields does not start from a
                ' blank drop-down value.
                ValueCombo.SelectedIndex = 0
            ElseIf String.Equals(FieldCombo.Text.Trim(), StringTable.epl(), StringComparison.InvariantCultureIgnoreCase) Then
                ValueCombo.Visible = True
                ValueDate.Visible = False
                ValueText.Visible = False
                ValueCombo.SelectedIndex = 0
            Else
                Dim selectedField As FieldItem = FieldCombo.SelectedItem
                If selectedField IsNot Nothing Then
                    If selectedField._fieldType = StringTable.DecodeAt34730Len16() Then
                        ValueText.Visible = False
                        ValueCombo.Visible = False
                        ValueDate.Visible = True
                    ElseIf selectedField._fieldType = StringTable.DecodeAt7222Len14() Then
                        ValueText.Visible = False
                        ValueCombo.Visible = True
                        ValueDate.Visible = False
                        ValueCombo.SelectedIndex = 0
                    Else
                        ValueDate.Visible = False
                        ValueCombo.Visible = False
                        ValueText.Visible = True
                    End If
                End If


            End If
        Catch ex As Exception
            ErrorLogger.GetErrorLogWriter().WriteToLog(StringTable.epm(), StringTable.epn(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without saving; settings are written only in OKButton_Click.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Close()
    End Sub

    ''' <summary>
    ''' Saves only after validation passes, then sets DialogResult so a modal caller receives OK and
    ''' the form closes. When validation fails the dialog stays open.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click
        If ValidateAndAccept() Then
            SaveRulesToSettings()
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Opens the field-mapping dialog with the fixed system field names as defaults. On OK, the
    ''' field list is rebuilt so newly mapped fields appear. The mapping form is disposed whichever
    ''' way it closed.
    ''' </summary>
    Private Sub AddFieldsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddFieldsButton.Click
        Dim frmList As New FieldMappingForm(_taskSettings, False)
        frmList.DefaultColumns = sPath
        If frmList.ShowDialog() = DialogResult.OK Then
            BuildFieldCollection(_taskSettings)
        End If
        frmList.Dispose()

    End Sub

    ''' <summary>
    ''' List entry that pairs a rule's display text with its internal text, plus an optional
    ''' sub-rule for mapped fields. ToString returns the display text, which is what the ListBox
    ''' shows. Its fields are public and are changed in place by the bracket and delete code.
    ''' </summary>
    Private Class RuleListItem

        Public _displayRule As String
        Public _internalRule As String
        ''' <summary>
        ''' These four values are set only by the six-argument constructor.
        ''' </summary>
        Public _subOperator As String
        Public _subValue As String
        Public _subType As String
        Public _subRelation As String

        Public _subRules As MetadataSubRule = Nothing

        Public Sub New(ByVal displayRule As String, ByVal internalRule As String)
            MyBase.New()
            _displayRule = displayRule
            _internalRule = internalRule
        End Sub

        ''' <summary>
        ''' Converts a persisted MetadataSubRules into the form's MetadataSubRule, copying six
        ''' values in the same order that SaveRulesToSettings uses for the reverse copy.
        ''' </summary>
        Public Sub New(ByVal displayRule As String, ByVal internalRule As String, ByVal subRule As MetadataSubRules)
            MyBase.New()
            _displayRule = displayRule
            _internalRule = internalRule
            _subRules = New MetadataSubRule(subRule.DisplayName, subRule.InternalName, subRule.Operator, subRule.Value, subRule.Type, subRule.Relation)
        End Sub

        ''' <summary>
        ''' Builds the sub-rule from the display and internal rule texts plus the four extra values,
        ''' which are also kept on the item.
        ''' </summary>
        Public Sub New(ByVal displayRule As String, ByVal internalRule As String, ByVal subOperator As String, ByVal subValue As String, ByVal subType As String, ByVal subRelation As String)
            MyBase.New()
            _displayRule = displayRule
            _internalRule = internalRule
            _subOperator = subOperator
            _subValue = subValue
            _subType = subType
            _subRelation = subRelation
            _subRules = New MetadataSubRule(displayRule, internalRule, subOperator, subValue, subType, _subRelation)
        End Sub
        Public Overrides Function ToString() As String
            Return _displayRule
        End Function
    End Class

    ''' <summary>
    ''' In-form holder for a condition on a mapped field: display name, internal name, operator,
    ''' value, type and the connector stored as the relation. DeleteRuleButtonLogic clears the
    ''' relation when the rule becomes first.
    ''' </summary>
    Private Class MetadataSubRule
        Public _displayName As String
        Public _internalName As String
        Public _subOperator As String
        Public _subValue As String
        Public _subType As String
        Public _subRelation As String

        Public Sub New(ByVal displayName As String, ByVal internalName As String, ByVal oper As String, ByVal value As String, ByVal type As String, ByVal relation As String)
            MyBase.New()
            _displayName = displayName
            Me._internalName = internalName
            _subOperator = oper
            Me._subValue = value
            _subType = type
            _subRelation = relation
        End Sub

    End Class

    ''' <summary>
    ''' Entry in the field drop-down. The display name is shown through ToString, the internal name
    ''' goes into internal rule text, the type text drives the operator and value choices, and the
    ''' origin records where the field came from.
    ''' </summary>
    Private Class FieldItem

        Public _displayName As String
        Public _fieldGroup As String
        Public _fieldInternalName As String
        Public _fieldType As String
        ''' <summary>
        ''' Every constructor call sets the origin, so this starting value is replaced.
        ''' </summary>
        Public _origin As FieldComeFrom = FieldComeFrom.MetadataFile

        Public Sub New(ByVal vDisplayName As String, ByVal fieldGroup As String, ByVal internalName As String, ByVal vFieldType As String, ByVal vFieldComeFrom As FieldComeFrom)
            MyBase.New()
            _displayName = vDisplayName
            _fieldGroup = fieldGroup
            _fieldInternalName = internalName ''Field name used in the query
            _fieldType = vFieldType
            _origin = vFieldComeFrom
        End Sub

        Public Overrides Function ToString() As String
            Return _displayName
        End Function

        Public Function GetInternalName() As String
            Return _fieldInternalName
        End Function

    End Class

    ''' <summary>
    ''' Origin of a field. AddQueryCriteria treats a UserDefinedFields entry with an empty internal
    ''' name as a sub-rule condition.
    ''' </summary>
    Private Enum FieldComeFrom

        MetadataFile = 0
        SharePointSystemFields = 1
        UserDefinedFields = 2
    End Enum

    ''' <summary>
    ''' Any change of the Import choice enables OK, so the choice can be saved even when the rules
    ''' are unchanged.
    ''' </summary>
    Private Sub SelectOperator(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportRadioButton.CheckedChanged, DontImportRadioButton.CheckedChanged
        OKButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Typing removes the balloon shown when a required value was missing.
    ''' </summary>
    Private Sub ValueText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ValueText.TextChanged
        ExportConditionToolTip.RemoveAll()
        ExportConditionToolTip.Hide(ValueText)
    End Sub

End Class
End Namespace
