' Lets the user build an ordered list of export conditions and stores it in the task settings.
' Load fills FieldCombo and OperatorCombo and copies any saved TaskSettings.MetadataRules into
' RulesList as RuleItem objects. The And and Or buttons run Validation and then ListRule, which
' appends a RuleItem holding a display string and an internal string. The bracket and delete
' buttons rewrite the selected RuleItem in place. Validate checks the list before the wizard moves
' on, and Save clears MetadataRules and, when Apply is checked, rebuilds it from RulesList as
' ExportRules.
Imports Pelvera.SPListX.Exporting.Model

Namespace App.Export.Forms
Friend Class ExportRulesPage
    Inherits WizardViews.WizardPageBase
    Implements WizardViews.IWizardPage

    ''' <summary>
    ''' The settings object passed to the constructor. Load reads fields and saved rules from it,
    ''' and Save writes the radio flags into its ListRuleSettings and the rebuilt rules into its
    ''' MetadataRules.
    ''' </summary>
    Private taskSettings As TaskSettings
    ''' <summary>
    ''' Set to taskSettings.ListRuleSettings by LoadConfig and again by Save, just before Save
    ''' writes the ApplyExportCondition and ExportIfRuleSatisfied flags through it.
    ''' </summary>
    Private listRuleSettings As ListRuleSettings
    ''' <summary>
    ''' Points at taskSettings.MetadataRules once Save or CheckCondition has run. Save clears that
    ''' list before refilling it, so both names see the same contents.
    ''' </summary>
    Private metadataRules As List(Of ExportRules)
    ''' <summary>
    ''' Written only by TryParseDate: whether its last parse succeeded.
    ''' </summary>
    Private dateParsed As Boolean
    ''' <summary>
    ''' Also written only by TryParseDate: the short date string on success, or the input unchanged
    ''' on failure.
    ''' </summary>
    Private parsedDate As String

    ''' <summary>
    ''' One entry of FieldCombo. DisplayName is what the user picks. Prefix and InternalName build
    ''' the qualified name used in a rule's internal text. FieldType chooses the operators and value
    ''' control, and Origin tells ListRule whether to record a sub-rule.
    ''' </summary>
    Private Class FieldItem
        Public DisplayName As String
        Public InternalName As String
        Public Prefix As String
        Public FieldType As String
        ''' <summary>
        ''' The single constructor assigns Origin, so this default is overwritten for every
        ''' FieldItem built through it.
        ''' </summary>
        Public Origin As FieldComeFrom = FieldComeFrom.MetadataFile

        Public Sub New(ByVal displayValue As String, ByVal internalValue As String, ByVal prefixValue As String, ByVal fieldTypeValue As String, ByVal originValue As FieldComeFrom)
            DisplayName = displayValue
            InternalName = internalValue
            Prefix = prefixValue
            FieldType = fieldTypeValue
            Origin = originValue
        End Sub

        ''' <summary>
        ''' FieldCombo shows this text, and ListRule builds a rule's display text from it:
        ''' DisplayName, then fqq, InternalName and ehq. Because FieldCombo.Text is this string, the
        ''' comparisons with fqt and fqu elsewhere match only a field whose ToString gives that
        ''' exact text.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Concat(DisplayName, ReportStrings.fqq(), InternalName, ReportStrings.ehq())
        End Function

        ''' <summary>
        ''' Same shape as ToString but with Prefix instead of DisplayName; ListRule uses it for most
        ''' internal texts. AddFields gives system fields a Prefix equal to DisplayName, so for them
        ''' both strings match. User-defined fields get an empty Prefix, so the result starts with
        ''' fqq.
        ''' </summary>
        Public Function ToQualifiedName() As String
            Return String.Concat(Prefix, ReportStrings.fqq(), InternalName, ReportStrings.ehq())
        End Function
    End Class

    ''' <summary>
    ''' One line of RulesList. DisplayText is shown through ToString, InternalText becomes
    ''' ExportRules.InternalRule on Save, and SubRules carries the structured condition for rules on
    ''' user-defined fields, whose InternalText ListRule leaves empty.
    ''' </summary>
    Private Class RuleItem
        Public DisplayText As String
        Public InternalText As String
        Public [Operator] As String
        Public Value2 As String
        Public FieldType As String
        Public Relation As String
        ''' <summary>
        ''' Stays Nothing after the two-argument constructor. Callers that need a sub-rule set it
        ''' afterwards.
        ''' </summary>
        Public SubRules As SubRuleInfo = Nothing

        Public Sub New(ByVal displayValue As String, ByVal internalValue As String)
            DisplayText = displayValue
            InternalText = internalValue
        End Sub

        ''' <summary>
        ''' Besides setting the fields, this overload builds SubRules from the same six values. The
        ''' sub-rule's DisplayName and InternalName therefore equal DisplayText and InternalText.
        ''' </summary>
        Public Sub New(ByVal displayValue As String, ByVal internalValue As String, ByVal operatorValue As String, ByVal value As String,
                        ByVal fieldTypeValue As String, ByVal relationValue As String)

            DisplayText = displayValue
            InternalText = internalValue
            Me.[Operator] = operatorValue
            Value2 = value
            FieldType = fieldTypeValue
            Relation = relationValue
            SubRules = New SubRuleInfo(displayValue, internalValue, operatorValue, value, fieldTypeValue, Relation)

        End Sub

        Public Overrides Function ToString() As String
            Return DisplayText
        End Function
    End Class

    ''' <summary>
    ''' Page-side form of MetadataSubRules. LoadConfig reads a saved sub-rule's Value and Type into
    ''' Value2 and Type2. Save passes all six fields back, in the same order, to the
    ''' MetadataSubRules constructor.
    ''' </summary>
    Private Class SubRuleInfo
        Public DisplayName As String
        Public InternalName As String
        Public [Operator] As String
        Public Value2 As String
        Public Type2 As String
        ''' <summary>
        ''' The connector that ListRule received as eArg. It is empty for the first rule, and
        ''' DeleteRule clears it when a rule becomes first.
        ''' </summary>
        Public Relation As String

        Public Sub New(ByVal displayValue As String, ByVal internalValue As String, ByVal operatorValue As String, ByVal value As String, ByVal typeValue As String, ByVal relationValue As String)
            DisplayName = displayValue
            InternalName = internalValue
            Me.[Operator] = operatorValue
            Value2 = value
            Type2 = typeValue
            Relation = relationValue
        End Sub
    End Class

    ''' <summary>
    ''' Where a FieldItem came from. AddFields tags its fixed entries SharePointSystemFields and the
    ''' entries from settings.FieldNameCollection UserDefinedFields. MetadataFile appears only as
    ''' the FieldItem field default.
    ''' </summary>
    Private Enum FieldComeFrom
        SharePointSystemFields
        UserDefinedFields
        MetadataFile
    End Enum
    ''' <summary>
    ''' Only stores the settings and builds the controls. Filling them is left to Load.
    ''' </summary>
    Friend Sub New(ByVal name As String, ByVal settings As TaskSettings)
        MyBase.New(name)
        taskSettings = settings
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Order matters. AddFields must fill FieldCombo before AlterOperatorCombo, which reads
    ''' FieldCombo.Text. LoadConfig runs last so that it restores saved rules and sets the button
    ''' states for them. Setting the Apply radio buttons raises GroupBox_CheckedChanged, which marks
    ''' the page dirty and enables or disables RulesPanel.
    ''' </summary>
    Public Overrides Sub Load()
        MyBase.Load()
        ImportLabel.Text = ReportStrings.fqx()
        ApplyRadioButton.Checked = taskSettings.ListRuleSettings.ApplyExportCondition
        DontApplyRadioButton.Checked = Not (taskSettings.ListRuleSettings.ApplyExportCondition)
        AddFields(taskSettings)
        AlterOperatorCombo()
        LoadConfig(taskSettings)
    End Sub
    ''' <summary>
    ''' Rebuilds MetadataRules from scratch. The list is cleared first, so with Don't Apply chosen
    ''' the task keeps no rules, while both radio flags are still written.
    ''' </summary>
    Public Overrides Sub Save()
        MyBase.Save()
        listRuleSettings = taskSettings.ListRuleSettings
        taskSettings.MetadataRules.Clear()
        metadataRules = taskSettings.MetadataRules

        listRuleSettings.ApplyExportCondition = ApplyRadioButton.Checked
        listRuleSettings.ExportIfRuleSatisfied = ImportRadioButton.Checked

        Dim eRuleItem As RuleItem
        Dim item As ExportRules
        If ApplyRadioButton.Checked Then
            ' Each RuleItem becomes an ExportRules in list order, so the connectors and brackets
            ' embedded in each text keep their sequence.
            For Each eRuleItem In RulesList.Items
                item = New ExportRules(eRuleItem.DisplayText, eRuleItem.InternalText)
                ' Only rules on user-defined fields carry SubRules here. They are copied into a
                ' new MetadataSubRules so that the saved rule keeps its field, operator, value,
                ' type and relation next to its possibly empty internal text.
                If eRuleItem.SubRules IsNot Nothing Then
                    item.SubRules = New MetadataSubRules(eRuleItem.SubRules.DisplayName, eRuleItem.SubRules.InternalName, eRuleItem.SubRules.[Operator], eRuleItem.SubRules.Value2, eRuleItem.SubRules.Type2, eRuleItem.SubRules.Relation)
                End If
                metadataRules.Add(item)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Enables or disables every button that edits existing rules. Callers pass False when
    ''' RulesList becomes empty and the default True when it has items.
    ''' </summary>
    Private Sub AlterOptionsArg(Optional ByVal eArg As Boolean = True)
        OpenBracketButton.Enabled = eArg
        CloseBracketButton.Enabled = eArg
        DeleteOpenBracketButton.Enabled = eArg
        DeleteCloseBracketButton.Enabled = eArg
        DeleteRuleButton.Enabled = eArg
        ClearAllButton.Enabled = eArg
    End Sub
    ''' <summary>
    ''' Driven by GroupBox_CheckedChanged, so the rule editor is usable only while Apply is checked.
    ''' </summary>
    Private Sub AlterCombo(Optional ByVal eArg As Boolean = True)
        RulesPanel.Enabled = eArg
    End Sub
    ''' <summary>
    ''' The operators ehe and ehf take no value, so both value inputs are disabled for them. Any
    ''' other operator text, including an empty one, enables them. ValueCombo is not touched here.
    ''' </summary>
    Private Sub AlterValueTextBox()
        Dim eArg As Boolean
        If (OperatorCombo.Text = ReportStrings.ehe()) OrElse (OperatorCombo.Text = ReportStrings.ehf()) Then
            eArg = False
        Else
            eArg = True
        End If
        ValueText.Enabled = eArg
        ValueDate.Enabled = eArg
    End Sub
    ''' <summary>
    ''' Clears FieldCombo first, so calling this again after the column picker does not duplicate
    ''' entries.
    ''' </summary>
    Private Sub AddFields(ByVal settings As TaskSettings)
        Dim eFieldItem As FieldItem

        FieldCombo.Items.Clear()
        ' Fixed entries come first. Each uses the same string for DisplayName and Prefix, eke as
        ' InternalName, and one of the types efv, ebh or ebi. The type later chooses the operators
        ' and value control.
        eFieldItem = New FieldItem(ReportStrings.dkx(), ReportStrings.eke(), ReportStrings.dkx(), ReportStrings.efv(), FieldComeFrom.SharePointSystemFields)
        FieldCombo.Items.Add(eFieldItem)
        eFieldItem = New FieldItem(ReportStrings.dkw(), ReportStrings.eke(), ReportStrings.dkw(), ReportStrings.efv(), FieldComeFrom.SharePointSystemFields)
        FieldCombo.Items.Add(eFieldItem)
        eFieldItem = New FieldItem(ReportStrings.esq(), ReportStrings.eke(), ReportStrings.esq(), ReportStrings.ebh(), FieldComeFrom.SharePointSystemFields)
        FieldCombo.Items.Add(eFieldItem)
        eFieldItem = New FieldItem(ReportStrings.esr(), ReportStrings.eke(), ReportStrings.esr(), ReportStrings.ebh(), FieldComeFrom.SharePointSystemFields)
        FieldCombo.Items.Add(eFieldItem)
        eFieldItem = New FieldItem(ReportStrings.esc(), ReportStrings.eke(), ReportStrings.esc(), ReportStrings.ebi(), FieldComeFrom.SharePointSystemFields)
        FieldCombo.Items.Add(eFieldItem)
        eFieldItem = New FieldItem(ReportStrings.esw(), ReportStrings.eke(), ReportStrings.esw(), ReportStrings.ebh(), FieldComeFrom.SharePointSystemFields)
        FieldCombo.Items.Add(eFieldItem)
        eFieldItem = New FieldItem(ReportStrings.crk(), ReportStrings.eke(), ReportStrings.crk(), ReportStrings.ebh(), FieldComeFrom.SharePointSystemFields)
        FieldCombo.Items.Add(eFieldItem)
        eFieldItem = New FieldItem(ReportStrings.est(), ReportStrings.eke(), ReportStrings.est(), ReportStrings.ebh(), FieldComeFrom.SharePointSystemFields)
        FieldCombo.Items.Add(eFieldItem)

        eFieldItem = New FieldItem(ReportStrings.dck(), ReportStrings.eke(), ReportStrings.dck(), ReportStrings.ebh(), FieldComeFrom.SharePointSystemFields)
        FieldCombo.Items.Add(eFieldItem)
        eFieldItem = New FieldItem(ReportStrings.ehr(), ReportStrings.eke(), ReportStrings.ehr(), ReportStrings.ebh(), FieldComeFrom.SharePointSystemFields)
        FieldCombo.Items.Add(eFieldItem)
        eFieldItem = New FieldItem(ReportStrings.eru(), ReportStrings.eke(), ReportStrings.eru(), ReportStrings.ebh(), FieldComeFrom.SharePointSystemFields)
        FieldCombo.Items.Add(eFieldItem)

        Dim eFieldNameCollection As FieldNameCollection
        ' Entries with an empty DisplayName are skipped. User-defined entries get an empty Prefix,
        ' which together with their Origin makes ListRule record a SubRuleInfo for them.
        For Each eFieldNameCollection In settings.FieldNameCollection
            If Not String.IsNullOrEmpty(eFieldNameCollection.DisplayName) Then
                eFieldItem = New FieldItem(eFieldNameCollection.DisplayName, ReportStrings.eke(), "", eFieldNameCollection.FieldType, FieldComeFrom.UserDefinedFields)
                FieldCombo.Items.Add(eFieldItem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Refills OperatorCombo from the flags. rArg replaces the whole list with cvq. Otherwise eArg
    ''' adds cpo, cpq, ejm and ejk; dnf and ejp are always added; sArg adds ehj, ehh and gic; and
    ''' pArg adds eqm. Example: the defaults used by Load (sArg and eArg True, rArg and pArg False)
    ''' give 4 + 2 + 3 = 9 operators, plus ehe and ehf unless the field text is fqt or fqu.
    ''' </summary>
    Private Sub AlterOperatorCombo(Optional ByVal sArg As Boolean = True, Optional ByVal eArg As Boolean = True, Optional ByVal rArg As Boolean = False, Optional ByVal pArg As Boolean = False)
        OperatorCombo.Items.Clear()

        If Not (rArg) Then
            If eArg Then
                OperatorCombo.Items.Add(ReportStrings.cpo())
                OperatorCombo.Items.Add(ReportStrings.cpq())
                OperatorCombo.Items.Add(ReportStrings.ejm())
                OperatorCombo.Items.Add(ReportStrings.ejk())
            End If

            OperatorCombo.Items.Add(ReportStrings.dnf())
            OperatorCombo.Items.Add(ReportStrings.ejp())
            If sArg Then
                OperatorCombo.Items.Add(ReportStrings.ehj())
                OperatorCombo.Items.Add(ReportStrings.ehh())
                OperatorCombo.Items.Add(ReportStrings.gic())
            End If

            ' Leaves out the value-less operators ehe and ehf when the field text is fqt or fqu.
            ' OperatorCombo_SelectedIndexChanged fills ValueCombo with fixed choices for those two
            ' fields.
            If Not (FieldCombo.Text = ReportStrings.fqt()) And Not (FieldCombo.Text = ReportStrings.fqu()) Then
                OperatorCombo.Items.Add(ReportStrings.ehe())
                OperatorCombo.Items.Add(ReportStrings.ehf())
            End If

            ' Only the date-like branch of FieldCombo_SelectionChangeCommitted passes pArg, so eqm
            ' appears only for those fields.
            If (pArg) Then
                OperatorCombo.Items.Add(ReportStrings.eqm())
            End If
        Else
            ' FieldCombo_SelectionChangeCommitted passes rArg for fields of type ebp or ebs. For
            ' cvq, ListRule builds a two-part internal condition.
            OperatorCombo.Items.Add(ReportStrings.cvq())
        End If
    End Sub
    ''' <summary>
    ''' Copies the saved rules into RulesList and sets the connector and edit buttons to match how
    ''' many there are.
    ''' </summary>
    Private Sub LoadConfig(ByVal settings As TaskSettings)
        Dim subRules As MetadataSubRules = Nothing
        listRuleSettings = settings.ListRuleSettings
        ' When settings.GetTaskName() is empty, Import is forced on instead of reading
        ' ExportIfRuleSatisfied.
        If Not String.IsNullOrEmpty(settings.GetTaskName()) Then
            ImportRadioButton.Checked = listRuleSettings.ExportIfRuleSatisfied
            DontImportRadioButton.Checked = Not listRuleSettings.ExportIfRuleSatisfied
        Else
            ImportRadioButton.Checked = True
        End If

        ' Cleared first so that a repeated Load does not duplicate the saved rules.
        RulesList.Items.Clear()

        ' With no saved rules, the Or button and every edit button are disabled. ListRule drops
        ' the connector on a first rule, so the And button alone is enough to start the list.
        If taskSettings.MetadataRules.Count = 0 Then
            OrToFilterButton.Enabled = False
            AlterOptionsArg(False)
        Else
            Dim j As Integer = 0
            Dim exportRule As ExportRules
            Dim objRuleItem As RuleItem
            For Each exportRule In taskSettings.MetadataRules
                ' Saved rules come back through the two-argument constructor, so SubRules is set
                ' only when the saved rule has one.
                objRuleItem = New RuleItem(exportRule.DisplayRule, exportRule.InternalRule)
                If exportRule.SubRules IsNot Nothing Then
                    objRuleItem.SubRules = New SubRuleInfo(exportRule.SubRules.DisplayName, exportRule.SubRules.InternalName, exportRule.SubRules.[Operator], exportRule.SubRules.Value, exportRule.SubRules.Type, exportRule.SubRules.Relation)
                End If
                RulesList.Items.Add(objRuleItem)
                j += 1
            Next

            ' esf becomes the And button's caption once rules exist. ClearAllButton and DeleteRule
            ' set it back to ero when the list empties.
            AndToFilterButton.Text = ReportStrings.esf()
            OrToFilterButton.Enabled = True
            AlterOptionsArg()
        End If
    End Sub

    ''' <summary>
    ''' Both connector buttons share this handler, and the sender chooses erm or ern as the
    ''' connector. ListRule drops the connector when the list is still empty. If Validation fails,
    ''' nothing is added and IsDirty is left alone.
    ''' </summary>
    Private Sub RulesTypeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AndToFilterButton.Click, OrToFilterButton.Click
        If Validation() Then
            If sender Is AndToFilterButton Then
                ListRule(ReportStrings.erm())
            ElseIf sender Is OrToFilterButton Then
                ListRule(ReportStrings.ern())
            End If

            ' Set even when ListRule adds nothing, for example when it returns early on a value it
            ' does not map.
            MyBase.IsDirty = True


        End If
    End Sub
    ''' <summary>
    ''' Dispatches every edit button by sender. Each branch works on the selected item or on the
    ''' whole list, and the page is marked dirty whichever button was pressed.
    ''' </summary>
    Private Sub RulesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenBracketButton.Click, CloseBracketButton.Click, DeleteOpenBracketButton.Click, DeleteCloseBracketButton.Click, DeleteRuleButton.Click, ClearAllButton.Click
        If sender Is OpenBracketButton Then
            BracketRule(True)
        ElseIf sender Is CloseBracketButton Then
            BracketRule(False)
        ElseIf sender Is DeleteOpenBracketButton Then
            DeleteBracketRule(True)
        ElseIf sender Is DeleteCloseBracketButton Then
            DeleteBracketRule(False)
        ElseIf sender Is DeleteRuleButton Then
            DeleteRule()
        ElseIf sender Is ClearAllButton Then
            ' Clearing everything restores the same state that LoadConfig sets for an empty rule
            ' list.
            RulesList.Items.Clear()
            AndToFilterButton.Text = ReportStrings.ero()
            OrToFilterButton.Enabled = False
            AlterOptionsArg(False)
        End If

        MyBase.IsDirty = True
    End Sub
    Private Sub ImportRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportRadioButton.CheckedChanged, DontImportRadioButton.CheckedChanged
        MyBase.IsDirty = True
    End Sub
    Private Sub GroupBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles DontApplyRadioButton.CheckedChanged, ApplyRadioButton.CheckedChanged
        MyBase.IsDirty = True
        ' RulesPanel follows the Apply choice. This also runs when Load sets the radio buttons.
        AlterCombo(ApplyRadioButton.Checked)
    End Sub
    ''' <summary>
    ''' SelectionChangeCommitted fires only for user changes, so setting OperatorCombo from code
    ''' does not update the value inputs through this handler.
    ''' </summary>
    Private Sub OperatorCombo_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OperatorCombo.SelectionChangeCommitted
        AlterValueTextBox()
    End Sub
    ''' <summary>
    ''' Chooses the operator set and which value input is shown, based on the picked field. The
    ''' lower-cased DisplayName is compared with fqv, fqw, eqw, eqx and erg, and FieldType with efv,
    ''' ebi, ebp and ebs. The first matching branch wins.
    ''' </summary>
    Private Sub FieldCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldCombo.SelectionChangeCommitted
        Dim fieldName As String
        Dim ObjTaskField As FieldItem = CType(FieldCombo.SelectedItem, FieldItem)
        fieldName = ObjTaskField.DisplayName.ToLower()

        ' Date-like fields offer the eArg operators plus eqm from pArg, with no sArg operators,
        ' and use the date picker for the value.
        If fieldName = ReportStrings.fqv() OrElse fieldName = ReportStrings.fqw() OrElse ObjTaskField.FieldType = ReportStrings.efv() Then
            AlterOperatorCombo(False, True, False, True)
            ValueText.Visible = False
            ValueCombo.Visible = False
            ValueDate.Visible = True
            ValueLabel.Text = ReportStrings.erf()
        ElseIf fieldName = ReportStrings.eqw() Or fieldName = ReportStrings.eqx() Then
            AlterOperatorCombo(False, False, False, False)
            ValueDate.Visible = False
            ValueCombo.Visible = True
            ValueText.Visible = False
            ValueLabel.Text = ReportStrings.erf()
        ElseIf fieldName = ReportStrings.erg() OrElse ObjTaskField.FieldType = ReportStrings.ebi() Then
            AlterOperatorCombo(False, True, False, False)
            ValueDate.Visible = False
            ValueCombo.Visible = False
            ValueText.Visible = True
            ' Only erg gets the erh label; other fields in this branch use the common erf label.
            If fieldName = ReportStrings.erg() Then
                ValueLabel.Text = ReportStrings.erh()
            Else
                ValueLabel.Text = ReportStrings.erf()
            End If

            ValueText.Text = ""
        ElseIf ObjTaskField.FieldType = ReportStrings.ebp() Or ObjTaskField.FieldType = ReportStrings.ebs() Then
            AlterOperatorCombo(False, False, True, False)
            ValueDate.Visible = False
            ValueCombo.Visible = False
            ValueText.Visible = True
            ValueLabel.Text = ReportStrings.erf()
            ValueText.Text = ""

        ElseIf ObjTaskField.FieldType = ReportStrings.efv() Then
            AlterOperatorCombo(False, True, False, False)
            ValueDate.Visible = True
            ValueCombo.Visible = False
            ValueLabel.Visible = False
            ValueText.Text = ""
        Else
            ' Any other field gets the sArg operators without the eArg set, and a free text value.
            AlterOperatorCombo(True, False, False, False)
            ValueDate.Visible = False
            ValueCombo.Visible = False
            ValueText.Visible = True
            ValueLabel.Text = ReportStrings.erf()
            ValueText.Text = ""
        End If
    End Sub


    ''' <summary>
    ''' After the column picker closes with OK, FieldCombo is rebuilt from taskSettings so that
    ''' newly chosen fields appear. Clearing the items also drops the current field selection.
    ''' </summary>
    Private Sub AddFieldsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFieldsButton.Click
        Using eFieldPicker As New ActivityReports.ColumnPickerDialog(taskSettings, False)
            If (eFieldPicker.ShowDialog() = DialogResult.OK) Then
                AddFields(taskSettings)
            End If
        End Using

    End Sub
    ''' <summary>
    ''' Unlike the committed handlers, this one also runs when code changes the selected index. The
    ''' field text fqt or fqu, or the operator eqm, each load a fixed list into ValueCombo.
    ''' Otherwise the value input is chosen from the field type and ValueCombo is emptied.
    ''' </summary>
    Private Sub OperatorCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperatorCombo.SelectedIndexChanged
        If (FieldCombo.Text.Equals(ReportStrings.fqt()) = True) Then
            ValueCombo.Items.Clear()
            ValueCombo.Visible = True
            ValueText.Visible = False
            ValueDate.Visible = False
            ' 38 fixed choices. For the field whose DisplayName is ehr, ListRule maps each of
            ' these same strings to its own number.
            ValueCombo.Items.Add(ReportStrings.ehs())
            ValueCombo.Items.Add(ReportStrings.eht())
            ValueCombo.Items.Add(ReportStrings.ehu())
            ValueCombo.Items.Add(ReportStrings.ehv())
            ValueCombo.Items.Add(ReportStrings.ehw())
            ValueCombo.Items.Add(ReportStrings.ehx())
            ValueCombo.Items.Add(ReportStrings.ehy())
            ValueCombo.Items.Add(ReportStrings.ehz())
            ValueCombo.Items.Add(ReportStrings.eia())
            ValueCombo.Items.Add(ReportStrings.eib())
            ValueCombo.Items.Add(ReportStrings.eic())
            ValueCombo.Items.Add(ReportStrings.eid())
            ValueCombo.Items.Add(ReportStrings.eie())
            ValueCombo.Items.Add(ReportStrings.eif())
            ValueCombo.Items.Add(ReportStrings.eig())
            ValueCombo.Items.Add(ReportStrings.eih())
            ValueCombo.Items.Add(ReportStrings.eii())
            ValueCombo.Items.Add(ReportStrings.eij())
            ValueCombo.Items.Add(ReportStrings.eik())
            ValueCombo.Items.Add(ReportStrings.eil())
            ValueCombo.Items.Add(ReportStrings.eim())
            ValueCombo.Items.Add(ReportStrings.ein())
            ValueCombo.Items.Add(ReportStrings.eio())
            ValueCombo.Items.Add(ReportStrings.eip())
            ValueCombo.Items.Add(ReportStrings.eiq())
            ValueCombo.Items.Add(ReportStrings.eir())
            ValueCombo.Items.Add(ReportStrings.eis())
            ValueCombo.Items.Add(ReportStrings.eit())
            ValueCombo.Items.Add(ReportStrings.eiu())
            ValueCombo.Items.Add(ReportStrings.eiv())
            ValueCombo.Items.Add(ReportStrings.eiw())
            ValueCombo.Items.Add(ReportStrings.eix())
            ValueCombo.Items.Add(ReportStrings.eiy())
            ValueCombo.Items.Add(ReportStrings.eiz())
            ValueCombo.Items.Add(ReportStrings.eja())
            ValueCombo.Items.Add(ReportStrings.ejb())
            ValueCombo.Items.Add(ReportStrings.ejc())
            ValueCombo.Items.Add(ReportStrings.ejd())

        ElseIf FieldCombo.Text.Equals(ReportStrings.fqu()) Then
            ValueCombo.Items.Clear()
            ValueCombo.Visible = True
            ValueText.Visible = False
            ValueDate.Visible = False
            ' Five choices: the same strings that ListRule maps to numbers for the eru field.
            ValueCombo.Items.Add(ReportStrings.eic())
            ValueCombo.Items.Add(ReportStrings.eij())
            ValueCombo.Items.Add(ReportStrings.erc())
            ValueCombo.Items.Add(ReportStrings.eid())
            ValueCombo.Items.Add(ReportStrings.eit())
        ElseIf OperatorCombo.Text = ReportStrings.eqm() Then
            ValueCombo.Items.Clear()
            ValueCombo.Visible = True
            ValueText.Visible = False
            ValueDate.Visible = False
            ' Nine choices for the eqm operator. ListRule sorts them into three groups with
            ' different internal forms.
            ValueCombo.Items.Add(ReportStrings.eqn())
            ValueCombo.Items.Add(ReportStrings.eqo())
            ValueCombo.Items.Add(ReportStrings.eqp())
            ValueCombo.Items.Add(ReportStrings.eqq())
            ValueCombo.Items.Add(ReportStrings.eqr())
            ValueCombo.Items.Add(ReportStrings.eqs())
            ValueCombo.Items.Add(ReportStrings.eqt())
            ValueCombo.Items.Add(ReportStrings.equ())
            ValueCombo.Items.Add(ReportStrings.eqv())
        Else
            Dim ObjTaskField As FieldItem = CType(FieldCombo.SelectedItem, FieldItem)

            ' SelectedItem is Nothing when no field is picked. The visible input is then left as
            ' it is, but ValueCombo is still emptied below.
            If Not (ObjTaskField Is Nothing) Then
                If ObjTaskField.FieldType = ReportStrings.efv() Then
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
    ''' <summary>
    ''' Adds up err and ehq occurrences in each rule's internal text, in list order, and stops at
    ''' the first rule where the running ehq count passes the err count. A closing marker before its
    ''' opener therefore leaves i and j unequal. Example: counts (1,0) then (0,2) stop with i=1, j=2
    ''' and give False; (1,0) then (0,1) give i=j=1 and True.
    ''' </summary>
    Private Function BracketsBalanced() As Boolean
        Dim j As Integer
        Dim i As Integer = 0
        j = 0
        Dim result As Boolean = False
        Try
            For Each objRuleItem As RuleItem In RulesList.Items
                i += CountOccurrences(objRuleItem.InternalText, ReportStrings.err())
                j += CountOccurrences(objRuleItem.InternalText, ReportStrings.ehq())
                If j > i Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Any exception, such as an internal text that is Nothing, is logged and counts as
            ' unbalanced.
            Logging.LogManager.Instance().WriteToLog(ReportStrings.erp(), ReportStrings.esn(), ex.Message)
            Return False
        Finally
            ' Runs after an exception too, but then the result is not used and False is returned.
            result = (i = j)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Counts matches that may overlap by restarting IndexOf one position after each hit. The loop
    ''' runs once more than there are matches, hence the final subtraction. Example: "a(b(" searched
    ''' for "(" finds 1, then 3, then -1: three passes, so the result is 2.
    ''' </summary>
    Public Function CountOccurrences(ByVal strsource As String, ByVal strFind As String) As Integer
        Dim Cont As Integer = 0
        Dim sfind As Integer = -1
        Do
            sfind = strsource.IndexOf(strFind, sfind + 1)
            Cont = Cont + 1
        Loop Until sfind = -1

        Cont = Cont - 1
        CountOccurrences = Cont

    End Function

    ''' <summary>
    ''' Runs the base check first. When Apply is checked, it then requires, in order, at least one
    ''' rule, no type conflict from CheckCondition, and balanced markers. Each failure shows a
    ''' message (CheckCondition shows its own), brings the page forward, and returns False. With
    ''' Don't Apply checked, no rule checks run.
    ''' </summary>
    Public Overrides Function Validate() As Boolean
        Validate = False
        Try

            If Not MyBase.Validate() Then Return False

            If ApplyRadioButton.Checked Then
                If RulesList.Items.Count = 0 Then
                    MessageBox.Show(ReportStrings.fqs(), ReportStrings.esl(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ActivateView()

                    Return False

                ElseIf CheckCondition() Then
                    Return False
                ElseIf Not (BracketsBalanced()) Then
                    MessageBox.Show(ReportStrings.esk(), ReportStrings.esl(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ActivateView()

                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If

        Catch ex As Exception
            ' Any exception makes the page invalid and is logged rather than shown.
            Validate = False
            Logging.LogManager.Instance().WriteToLog(ReportStrings.erp(), ReportStrings.eew(), ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' For each listed rule with a sub-rule, looks for a saved rule whose sub-rule has the same
    ''' DisplayName but a different type. On a match it shows a message naming the field and returns
    ''' True. Exit For leaves only the inner loop, so each conflicting listed rule can raise its own
    ''' message.
    ''' </summary>
    Private Function CheckCondition() As Boolean
        CheckCondition = False

        ' The comparison is against whatever taskSettings.MetadataRules holds at this moment, not
        ' between entries of RulesList.
        metadataRules = taskSettings.MetadataRules

        For Each objRuleItem As RuleItem In RulesList.Items
            For Each eExportRule As ExportRules In metadataRules
                If Not (eExportRule.SubRules Is Nothing) And Not (objRuleItem.SubRules Is Nothing) Then
                    If eExportRule.SubRules.DisplayName = objRuleItem.SubRules.DisplayName Then
                        If Not eExportRule.SubRules.Type = objRuleItem.SubRules.Type2 Then
                            CheckCondition = True
                            MessageBox.Show(ReportStrings.fqr() & objRuleItem.SubRules.DisplayName & ReportStrings.μ())
                            Exit For

                        End If
                    End If
                End If
            Next
        Next

    End Function
    ''' <summary>
    ''' Checks the inputs before a rule is added. A field and an operator must be chosen, and for an
    ''' ebi field the value must parse as an Integer unless the operator is ehe or ehf. Other field
    ''' types accept any value, including an empty one. Each failure shows a message next to its
    ''' control, focuses it if possible, and returns False.
    ''' </summary>
    Private Function Validation()
        Dim ObjTaskField As FieldItem = Nothing
        Dim returnValue As Boolean
        Dim number As Integer = 0
        returnValue = False

        Try
            ObjTaskField = CType(FieldCombo.SelectedItem, FieldItem)

            ' Tests the combo text, not SelectedItem. When SelectedItem is Nothing, the IsNot
            ' Nothing test below skips the integer check.
            If FieldCombo.Text.Trim() = String.Empty Then
                ShowMessage(FieldCombo, ReportStrings.foc(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If (FieldCombo.CanFocus) Then
                    FieldCombo.Focus()
                End If
                ActivateView()

                Return False

            ElseIf OperatorCombo.Text.Trim() = String.Empty Then
                ShowMessage(OperatorCombo, ReportStrings.fod(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If OperatorCombo.CanFocus Then OperatorCombo.Focus()
                ActivateView()

                Return False

            ElseIf ObjTaskField IsNot Nothing AndAlso ObjTaskField.FieldType = ReportStrings.ebi() Then
                If (OperatorCombo.Text.Trim = ReportStrings.ehe()) Or (OperatorCombo.Text.Trim = ReportStrings.ehf()) Then
                    Return True
                Else
                    ' Integer.TryParse uses the current culture and rejects anything outside the
                    ' Int32 range, so 3000000000 fails here.
                    If Not Integer.TryParse(ValueText.Text, number) Then
                        ShowMessage(ValueText, ReportStrings.dll(), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        If ValueText.CanFocus() Then ValueText.Focus()
                        ActivateView()

                        Return False

                    Else
                        Return True
                    End If
                End If

            Else
                Return True
            End If
        Catch ex As Exception
            returnValue = False
            Logging.LogManager.Instance().WriteToLog(ReportStrings.erp(), ReportStrings.esj(), ex.Message)
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Builds one rule from the current field, operator and value and appends it to RulesList. Two
    ''' strings are produced: valuerule for display, from FieldItem.ToString, and Fieldvalue for
    ''' internal use, mostly from ToQualifiedName. The branch is chosen by operator first, then by
    ''' the field's DisplayName, then by its type.
    ''' </summary>
    Private Sub ListRule(ByVal eArg As String)
        Dim valuerule As String
        Dim ObjTaskField As FieldItem
        Dim Fieldvalue As String
        Dim eRuleItem1 As RuleItem = Nothing
        Dim objSubRuleItem As SubRuleInfo = Nothing
        Try
            Dim sValue As String
            Dim datefromstr As System.DateTime
            ' The connector is dropped for the first rule, so the list does not start with erm or
            ' ern.
            eArg = IIf(RulesList.Items.Count > 0, eArg, "")

            ObjTaskField = CType(FieldCombo.SelectedItem, FieldItem)
            ' The value comes from whichever input is visible, checked in the order text box,
            ' combo, date picker. The date picker's text is used when neither of the others is
            ' visible.
            If ValueText.Visible Then
                sValue = ValueText.Text
            ElseIf ValueCombo.Visible Then
                sValue = ValueCombo.Text
            Else
                sValue = ValueDate.Text
            End If

            ' A user-defined field with an empty Prefix gets a SubRuleInfo holding the field,
            ' operator, value, type and connector. Its internal text is then left empty further
            ' down.
            If ObjTaskField.Origin = FieldComeFrom.UserDefinedFields Then
                objSubRuleItem = Nothing
                If String.IsNullOrEmpty(ObjTaskField.Prefix) Then
                    objSubRuleItem = New SubRuleInfo(ObjTaskField.DisplayName, "", OperatorCombo.Text, sValue, ObjTaskField.FieldType, eArg)

                End If
            End If
            ' ehe and ehf end with the operator itself and carry no value.
            If OperatorCombo.Text = ReportStrings.ehe() OrElse OperatorCombo.Text = ReportStrings.ehf() Then
                Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text)
                valuerule = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.ehg(), OperatorCombo.Text)
            ElseIf OperatorCombo.Text = ReportStrings.ehh() Then
                Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehi(), Formatting.ValueFormatter.Quote(String.Concat(sValue, ReportStrings.dcl())))
                valuerule = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(sValue))

            ElseIf OperatorCombo.Text = ReportStrings.gic() Then
                Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehi(), Formatting.ValueFormatter.Quote(String.Concat(ReportStrings.dcl(), sValue)))
                valuerule = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(sValue))
            ElseIf OperatorCombo.Text = ReportStrings.ehj() Then
                Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehi(), Formatting.ValueFormatter.Quote(String.Concat(ReportStrings.dcl(), sValue, ReportStrings.dcl())))
                valuerule = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(sValue))
            ElseIf OperatorCombo.Text = ReportStrings.cvq() Then

                ' cvq builds two conditions on the same field in the internal text: one on the
                ' value wrapped in ehl and ehm, and one using eho on the plain value. They are
                ' joined by ehn, with ehk at the start and ehq at the end.
                Fieldvalue = String.Concat(eArg, ReportStrings.ehk(), ObjTaskField.ToQualifiedName(), ReportStrings.ehi(),
                    Formatting.ValueFormatter.Quote(String.Concat(ReportStrings.ehl(), sValue, ReportStrings.ehm())),
                    ReportStrings.ehn(), ObjTaskField.ToQualifiedName(), ReportStrings.eho(),
                    Formatting.ValueFormatter.Quote(sValue), ReportStrings.ehq())
                valuerule = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(sValue))
            ElseIf OperatorCombo.Text = ReportStrings.eqm() Then
                If ValueCombo.Text = ReportStrings.eqn() Or ValueCombo.Text = ReportStrings.eqp() Or ValueCombo.Text = ReportStrings.eqq() Or ValueCombo.Text = ReportStrings.eqs() Or ValueCombo.Text = ReportStrings.eqo() Or ValueCombo.Text = ReportStrings.eqr() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.erv(), ValueCombo.Text)
                    valuerule = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.erw(), ValueCombo.Text, ReportStrings.ι())
                ElseIf ValueCombo.Text = ReportStrings.eqt() Or ValueCombo.Text = ReportStrings.equ() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.erx(), ValueCombo.Text)
                    valuerule = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.erw(), ValueCombo.Text, ReportStrings.ι())
                ElseIf ValueCombo.Text = ReportStrings.eqv() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.ery())
                    valuerule = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.erz(), ValueCombo.Text)
                End If
            ElseIf ObjTaskField.DisplayName = ReportStrings.ehr() Then
                If sValue = ReportStrings.ehs() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(1200))
                ElseIf sValue = ReportStrings.eht() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(201))
                ElseIf sValue = ReportStrings.ehu() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(104))
                ElseIf sValue = ReportStrings.ehv() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(303))
                ElseIf sValue = ReportStrings.ehw() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(302))
                ElseIf sValue = ReportStrings.ehx() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(105))
                ElseIf sValue = ReportStrings.ehy() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(120))
                ElseIf sValue = ReportStrings.ehz() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(130))
                ElseIf sValue = ReportStrings.eia() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(110))
                ElseIf sValue = ReportStrings.eib() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(204))
                ElseIf sValue = ReportStrings.eic() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(108))
                ElseIf sValue = ReportStrings.eid() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(101))
                ElseIf sValue = ReportStrings.eie() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(106))
                ElseIf sValue = ReportStrings.eif() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(150))
                ElseIf sValue = ReportStrings.eig() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(100))
                ElseIf sValue = ReportStrings.eih() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(212))
                ElseIf sValue = ReportStrings.eii() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(-1))
                ElseIf sValue = ReportStrings.eij() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(1100))
                ElseIf sValue = ReportStrings.eik() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(103))
                ElseIf sValue = ReportStrings.eil() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(114))
                ElseIf sValue = ReportStrings.eim() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(116))
                ElseIf sValue = ReportStrings.ein() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(207))
                ElseIf sValue = ReportStrings.eio() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(200))
                ElseIf sValue = ReportStrings.eip() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(202))
                ElseIf sValue = ReportStrings.eiq() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(117))
                ElseIf sValue = ReportStrings.eir() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(109))
                ElseIf sValue = ReportStrings.eis() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(301))
                ElseIf sValue = ReportStrings.eit() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(102))
                ElseIf sValue = ReportStrings.eiu() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(107))
                ElseIf sValue = ReportStrings.eiv() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(210))
                ElseIf sValue = ReportStrings.eiw() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(211))
                ElseIf sValue = ReportStrings.eix() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(112))
                ElseIf sValue = ReportStrings.eiy() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(119))
                ElseIf sValue = ReportStrings.eiz() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(113))
                ElseIf sValue = ReportStrings.eja() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(111))
                ElseIf sValue = ReportStrings.ejb() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(140))
                ElseIf sValue = ReportStrings.ejc() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(118))
                ElseIf sValue = ReportStrings.ejd() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(115))
                Else
                    Return
                End If

                valuerule = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(sValue))

            ElseIf ObjTaskField.DisplayName = ReportStrings.eru() Then
                If sValue = ReportStrings.eic() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(3))
                ElseIf sValue = ReportStrings.eij() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(5))
                ElseIf sValue = ReportStrings.erc() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(0))
                ElseIf sValue = ReportStrings.eid() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(1))
                ElseIf sValue = ReportStrings.eit() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(4))
                Else
                    Return
                End If

                valuerule = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(sValue))

            Else
                datefromstr = Nothing
                ' A value of a date field (type efv) that DateTime.TryParse accepts takes this
                ' branch. The internal text uses the esb format, while the display text keeps the
                ' text as typed.
                If ObjTaskField.FieldType = ReportStrings.efv() AndAlso DateTime.TryParse(sValue, datefromstr) Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.esa(), datefromstr.ToString(ReportStrings.esb()), ReportStrings.eda())
                    valuerule = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.esa(), sValue, ReportStrings.eda())
                ElseIf ObjTaskField.DisplayName = ReportStrings.esc() Or ObjTaskField.FieldType = ReportStrings.ebi() Or ObjTaskField.FieldType = ReportStrings.ebj() Then
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), sValue)
                    valuerule = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), sValue)
                Else
                    Fieldvalue = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToQualifiedName(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(sValue))
                    valuerule = String.Concat(eArg, ReportStrings.dbp(), ObjTaskField.ToString(), ReportStrings.ehg(), OperatorCombo.Text, ReportStrings.dtm(), Formatting.ValueFormatter.Quote(sValue))
                End If
            End If
            ' A rule with a sub-rule gets an empty internal text, so Save stores an ExportRules
            ' with empty InternalRule plus its MetadataSubRules.
            If objSubRuleItem IsNot Nothing Then
                eRuleItem1 = New RuleItem(valuerule, "")
            Else
                eRuleItem1 = New RuleItem(valuerule, Fieldvalue)
            End If
            eRuleItem1.SubRules = objSubRuleItem
            RulesList.Items.Add(eRuleItem1)
            ' Once a rule is added the list is not empty, so the And caption changes and Or
            ' becomes usable.
            AndToFilterButton.Text = ReportStrings.esf()
            OrToFilterButton.Enabled = True

        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(ReportStrings.erp(), ReportStrings.ejf(), ex.Message)
        Finally
            ' Runs after the early Returns and after exceptions too, enabling the edit buttons
            ' whatever RulesList holds.
            AlterOptionsArg()
        End Try
    End Sub
    ''' <summary>
    ''' Adds a marker to the selected rule in place: True adds err, False adds ehq. ehq always goes
    ''' at the end of both texts. err goes at the very start of the first rule, but after the first
    ''' four characters of a later rule, the same length DeleteRule strips as the connector.
    ''' Example: a 20-character display text on the third rule becomes its first 4 characters, err,
    ''' then the other 16.
    ''' </summary>
    Private Sub BracketRule(ByVal eArg As Boolean)
        Try

            Dim valuerule As String
            Dim Fieldvalue As String

            Dim index As Integer = RulesList.SelectedIndex

            If (RulesList.Items.Count > 0 And index >= 0) Then
                Dim objRuleItem As RuleItem = CType(RulesList.Items(index), RuleItem)
                valuerule = objRuleItem.DisplayText
                Fieldvalue = objRuleItem.InternalText
                If eArg = True Then
                    If index = 0 Then
                        valuerule = String.Concat(ReportStrings.err(), valuerule)
                        Fieldvalue = String.Concat(ReportStrings.err(), Fieldvalue)
                    Else
                        valuerule = String.Concat(valuerule.Substring(0, 4), ReportStrings.err(), valuerule.Substring(4))
                        ' A rule with an empty internal text, which is one with a sub-rule, just
                        ' gets err appended, because Substring(0, 4) would throw on it.
                        If Not String.IsNullOrEmpty(Fieldvalue) Then
                            Fieldvalue = String.Concat(Fieldvalue.Substring(0, 4), ReportStrings.err(), Fieldvalue.Substring(4))
                        Else
                            Fieldvalue = String.Concat(Fieldvalue, ReportStrings.err())
                        End If
                    End If
                Else
                    valuerule = String.Concat(valuerule, ReportStrings.ehq())
                    Fieldvalue = String.Concat(Fieldvalue, ReportStrings.ehq())
                End If

                objRuleItem.DisplayText = valuerule
                objRuleItem.InternalText = Fieldvalue

                ' Writing the item back through Items.Item makes the list show the changed text.
                RulesList.Items.Item(index) = objRuleItem
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(ReportStrings.erp(), ReportStrings.ert(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Undoes BracketRule on the selected rule. For err, it removes one character at the start of
    ''' the first rule, or at position 4 of a later rule, only when err is found there. For ehq, it
    ''' removes the last character of both texts when the internal text ends with ehq.
    ''' </summary>
    Private Sub DeleteBracketRule(ByVal eArg As Boolean)
        Try

            Dim valuerule As String
            Dim Fieldvalue As String

            Dim index As Integer = RulesList.SelectedIndex
            If (RulesList.Items.Count > 0 And index >= 0) Then
                Dim objRuleItem As RuleItem = CType(RulesList.Items(index), RuleItem)
                valuerule = objRuleItem.DisplayText
                Fieldvalue = objRuleItem.InternalText

                If eArg = True Then
                    If index = 0 Then
                        If Fieldvalue.StartsWith(ReportStrings.err()) Then
                            valuerule = valuerule.Substring(1)
                            Fieldvalue = Fieldvalue.Substring(1)
                        End If
                    ElseIf Fieldvalue.Length < 5 Then
                        If Fieldvalue.IndexOf(ReportStrings.err()) <> -1 Then
                            valuerule = String.Concat(valuerule.Substring(0, 4), valuerule.Substring(5))
                            Fieldvalue = Fieldvalue.Remove(Fieldvalue.IndexOf(ReportStrings.err()), 1)
                        End If
                    ElseIf Fieldvalue.IndexOf(ReportStrings.err(), 4, 1) <> -1 Then
                        valuerule = String.Concat(valuerule.Substring(0, 4), valuerule.Substring(5))
                        Fieldvalue = String.Concat(Fieldvalue.Substring(0, 4), Fieldvalue.Substring(5))
                    End If
                ElseIf Fieldvalue.EndsWith(ReportStrings.ehq()) Then
                    valuerule = valuerule.Substring(0, valuerule.Length - 1)
                    Fieldvalue = Fieldvalue.Substring(0, Fieldvalue.Length - 1)
                End If

                objRuleItem.DisplayText = valuerule
                objRuleItem.InternalText = Fieldvalue

                RulesList.Items.Item(index) = objRuleItem
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(ReportStrings.erp(), ReportStrings.ers(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Removes the selected rule, or nothing when none is selected. It then strips a leading erm or
    ''' ern, four characters, from whichever rule is now first, so the list still starts without a
    ''' connector. When the list empties, the buttons return to the empty state. Example: deleting
    ''' the first of rules A and erm+B leaves B first, without its erm prefix.
    ''' </summary>
    Private Sub DeleteRule()
        Try
            Dim j As Integer = RulesList.SelectedIndex
            If Not j = -1 Then
                RulesList.Items.RemoveAt(j)
            End If
            If RulesList.Items.Count > 0 Then


                Dim objRuleItem1 As RuleItem = CType(RulesList.Items(0), RuleItem)

                If objRuleItem1.InternalText.StartsWith(ReportStrings.erm()) = True Then
                    objRuleItem1.InternalText = objRuleItem1.InternalText.Substring(4)
                    objRuleItem1.DisplayText = objRuleItem1.DisplayText.Substring(4)
                ElseIf objRuleItem1.InternalText.StartsWith(ReportStrings.ern()) = True Then
                    objRuleItem1.InternalText = objRuleItem1.InternalText.Substring(4)
                    objRuleItem1.DisplayText = objRuleItem1.DisplayText.Substring(4)
                ElseIf objRuleItem1.SubRules IsNot Nothing AndAlso (objRuleItem1.DisplayText.StartsWith(ReportStrings.erm()) OrElse objRuleItem1.DisplayText.StartsWith(ReportStrings.ern())) Then
                    objRuleItem1.DisplayText = objRuleItem1.DisplayText.Substring(4)
                    objRuleItem1.SubRules.Relation = ""
                End If

                RulesList.Items.Item(0) = objRuleItem1

                ' Selecting the first rule keeps a valid selection for the edit buttons enabled
                ' next.
                RulesList.SelectedIndex = 0

                AlterOptionsArg()
            Else
                AndToFilterButton.Text = ReportStrings.ero()
                OrToFilterButton.Enabled = False
                AlterOptionsArg(False)
            End If
        Catch ex As Exception
            Logging.LogManager.Instance().WriteToLog(ReportStrings.erp(), ReportStrings.erq(), ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Date.Parse uses the current culture. Both outcomes set parsedDate, to the short date string
    ''' or to the input as given, and the success flag is kept in dateParsed as well as returned.
    ''' </summary>
    Public Function TryParseDate(ByVal value1 As String) As Boolean
        Try
            parsedDate = Date.Parse(value1).ToShortDateString
            dateParsed = True
        Catch ex As Exception
            dateParsed = False
            parsedDate = value1
        End Try
        Return dateParsed
    End Function
    Public ReadOnly Property SupportsBack() As Boolean Implements WizardViews.IWizardPage.SupportsBack
        Get
            ' Back is offered whenever the navigator names a previous view.
            Return Not Navigator.PreviousViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsCancel() As Boolean Implements WizardViews.IWizardPage.SupportsCancel
        Get
            Return True
        End Get
    End Property

    Public ReadOnly Property SupportsFinish() As Boolean Implements WizardViews.IWizardPage.SupportsFinish
        Get
            ' Finish is offered only when no next view is named. SupportsNext below returns the
            ' exact opposite.
            Return Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property SupportsNext() As Boolean Implements WizardViews.IWizardPage.SupportsNext
        Get
            Return Not Navigator.NextViewName = String.Empty
        End Get
    End Property

    Public ReadOnly Property ValidateOnBack() As Boolean Implements WizardViews.IWizardPage.ValidateOnBack
        Get
            Return False
        End Get
    End Property
End Class
End Namespace
