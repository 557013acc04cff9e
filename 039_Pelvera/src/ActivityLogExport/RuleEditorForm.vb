' Provides a dialog for building filter rules over a task's metadata fields and writing them back
' into a TaskSettings object. PopulateForm runs from the Shown handler and does three things: it
' fills the field list for the task type, sets a starting operator list, and loads the saved rules
' into RulesList, binding the rule settings object of each flagged task type. Picking a field
' reshapes the operator list and the value controls. The And and Or buttons validate the pending
' entry and let AddRule append a RuleItem that holds a display text, an internal expression text
' and, for user-defined fields, a SubRuleInfo. The bracket and delete buttons edit the RulesList
' items in place, and OK runs ValidateRules, which checks bracket balance, before SaveRules copies
' every item into the flagged task's rule list.
Imports ExportWizard
Imports Pelvera.XPlica.Exporting.Model

Namespace ActivityLogExport
Public Class RuleEditorForm

    ''' <summary>
    ''' Rule settings objects taken from the TaskSettings by InitializeCustomMetadata. SaveRules
    ''' writes ApplyMigrationCondition and MigrateIfRuleSatisfied into them, so only the object for
    ''' a flagged task type is bound, and only that one is written.
    ''' </summary>
    Private WebRuleSettings As WebRuleSettings
    Private ListRuleSettings As ListRuleSettings
    Private FolderRuleSettings As FolderRuleSettings
    Private ItemRuleSettings As ItemRuleSettings

    ''' <summary>
    ''' Set in InitializeCustomMetadata to the rule list of the task type handled last.
    ''' </summary>
    Private MetadataRules As List(Of MigrationRules)

    Private startConditionDate As DateTime
    Private endConditionDate As DateTime
    Private IsOpreatorSelectionChanged As Boolean

    Private FieldNameInfo As String

    ''' <summary>
    ''' Settings passed to the constructor. PopulateForm reads from them, and SaveRules clears and
    ''' refills the rule lists reached through them.
    ''' </summary>
    Private CurrentTaskSettings As TaskSettings = Nothing

    ''' <summary>
    ''' Task-type flags from the constructor. Each method tests them separately, so more than one
    ''' may be true. InitializeMetadataFields checks web first, then list, and treats every other
    ''' case as a folder or item task.
    ''' </summary>
    Private IsWebTask As Boolean = False
    Private IsListTask As Boolean = False
    Private IsFolderTask As Boolean = False
    Private IsItemTask As Boolean = False

    ''' <summary>
    ''' Names of the metadata-file columns and system fields offered for folder and item tasks. It
    ''' stays empty for web and list tasks and is handed to FieldNamesForm as ExistingNames.
    ''' </summary>
    Private Document_Columns As List(Of String) = Nothing

    ''' <summary>
    ''' Filled through the write-only properties. PopulateForm copies them into the title, the
    ''' banner and the import label when the form is shown, so they must be set before that.
    ''' </summary>
    Private _FormTitle As String = String.Empty
    Private _BannerText As String = String.Empty
    Private _ImportLabelText As String = String.Empty

    ''' <summary>
    ''' Shows a balloon tip beside TargetControl for 1000 milliseconds, with Title as the balloon
    ''' title and no forced display while the form is inactive.
    ''' </summary>
    Private Sub SetToolTip(ByVal message As String, ByRef TargetControl As System.Windows.Forms.IWin32Window, Optional ByVal Title As String = "", Optional ByRef Icon As ToolTipIcon = ToolTipIcon.None)
        With Me.ExportConditionToolTip
            .ToolTipTitle = Title
            .ShowAlways = False
            .IsBalloon = True
            .Show(message, TargetControl, 1000)
        End With
    End Sub

    ''' <summary>
    ''' One row of RulesList. DisplayRule is what the list shows through ToString, and InternalRule
    ''' is the expression text saved into MigrationRules. Both texts start with the relation text
    ''' AddRule received, unless the rule was added to an empty list, and both carry any bracket
    ''' markers. For conditions on user-defined fields, SubRules holds the condition and
    ''' InternalRule is empty.
    ''' </summary>
    Private Class RuleItem
        Public DisplayRule As String
        Public InternalRule As String
        Public [Operator] As String
        Public Value As String
        Public DataType As String
        Public Relation As String
        Public SubRules As SubRuleInfo

        ''' <summary>
        ''' Plain rule with no sub rule, used when a saved MigrationRules has no SubRules.
        ''' </summary>
        Public Sub New(ByVal display As String, ByVal internal As String)
            SubRules = Nothing
            DisplayRule = display
            InternalRule = internal
        End Sub

        ''' <summary>
        ''' Restores a saved rule together with its MetadataSubRules, copying each part into a new
        ''' SubRuleInfo so the form edits its own object.
        ''' </summary>
        Public Sub New(ByVal display As String, ByVal internal As String, ByVal advancedRules As MetadataSubRules)
            SubRules = Nothing
            DisplayRule = display
            InternalRule = internal
            SubRules = New SubRuleInfo(advancedRules.DisplayName, advancedRules.InternalName, advancedRules.Operator, advancedRules.Value, advancedRules.Type, advancedRules.Relation)
        End Sub

        ''' <summary>
        ''' Keeps the condition parts on the item itself and also builds a SubRuleInfo from the same
        ''' values.
        ''' </summary>
        Public Sub New(ByVal display As String, ByVal internal As String, ByVal operatorType As String, ByVal ruleValue As String, ByVal typeName As String, ByVal ruleRelation As String)
            SubRules = Nothing
            DisplayRule = display
            InternalRule = internal
            [Operator] = operatorType
            Value = ruleValue
            DataType = typeName
            Relation = ruleRelation

            SubRules = New SubRuleInfo(display, internal, operatorType, ruleValue, typeName, Relation)
        End Sub

        Public Overrides Function ToString() As String
            Return DisplayRule
        End Function
    End Class

    ''' <summary>
    ''' Form-side copy of a MetadataSubRules: the condition on a user-defined field, kept separately
    ''' because such a field has no internal name to build an expression from. SaveRules rebuilds a
    ''' MetadataSubRules from it for folder and item tasks, and ClearRule empties Relation when its
    ''' rule moves to the top.
    ''' </summary>
    Private Class SubRuleInfo
        Public DisplayName As String
        Public InternalName As String
        Public [Operator] As String
        Public Value As String
        Public [Type] As String
        Public Relation As String

        Public Sub New(ByVal ruleDisplayName As String, ByVal ruleInternalName As String, ByVal ruleOperator As String, ByVal ruleValue As String, ByVal ruleType As String, ByVal ruleRelation As String)
            DisplayName = ruleDisplayName
            InternalName = ruleInternalName
            [Operator] = ruleOperator
            Value = ruleValue
            [Type] = ruleType
            Relation = ruleRelation
        End Sub
    End Class

    ''' <summary>
    ''' Entry of FieldCombo, carrying its names, group, type and origin. Group is what separates
    ''' metadata-file columns (Strings2.djy()) from system and user-defined fields (Strings2.eur())
    ''' in the rule texts.
    ''' </summary>
    Private Class FieldItem

        Public DisplayName As String
        Public Group As String
        Public InternalName As String
        Public DataType As String
        ''' <summary>
        ''' The default is replaced by the constructor's argument on every construction.
        ''' </summary>
        Public Origin As FieldComeFrom = FieldComeFrom.MetadataFile

        Public Sub New(ByVal fieldDisplayName As String, ByVal fieldGroup As String, ByVal fieldInternalName As String, ByVal fieldType As String, ByVal Come As FieldComeFrom)
            DisplayName = fieldDisplayName
            Group = fieldGroup
            InternalName = fieldInternalName
            DataType = fieldType
            Origin = Come
        End Sub

        ''' <summary>
        ''' Display form, shown in the combo and placed in DisplayRule. AddRule's Strings2.epp()
        ''' branch also puts it into the internal text. It ends with Strings2.epo(), the same text
        ''' CheckRule counts as a closing marker.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return DisplayName & Strings2.epn() & Group & Strings2.epo()
        End Function

        ''' <summary>
        ''' Key form placed in InternalRule. A user-defined field has an empty InternalName, so its
        ''' key is only the group part, which is why AddRule stores such conditions as sub rules. It
        ''' also ends with Strings2.epo(), so every key adds to CheckRule's closing count.
        ''' </summary>
        Public Function ToFieldKey() As String
            Return InternalName & Strings2.epn() & Group & Strings2.epo()
        End Function
    End Class

    ''' <summary>
    ''' Origin of a FieldItem. AddRule checks UserDefinedFields to decide whether a condition
    ''' becomes a sub rule.
    ''' </summary>
    Private Enum FieldComeFrom As Integer
        MetadataFile = 0
        SharePointSystemFields = 1
        UserDefinedFields = 2
    End Enum

#Region "Constructor"

    ''' <summary>
    ''' Stores the settings and the task flags only. No fields or rules are loaded until
    ''' PopulateForm runs from the Shown handler.
    ''' </summary>
    Public Sub New(ByVal settings As TaskSettings, ByVal listTask As Boolean, ByVal folderTask As Boolean, ByVal itemTask As Boolean, ByVal webTask As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.CurrentTaskSettings = settings
        Me.IsListTask = listTask
        Me.IsFolderTask = folderTask
        Me.IsItemTask = itemTask
        Me.IsWebTask = webTask
        ' The add-fields button is visible only when the task is neither a list task nor a web
        ' task, which are the cases where InitializeMetadataFields adds user-defined fields.
        Me.AddFieldsButton.Visible = Not (listTask OrElse webTask)
    End Sub

#End Region

#Region "Public Method"
    ''' <summary>
    ''' Fills the form from CurrentTaskSettings. Fields are loaded first because InitializeCondtions
    ''' reads FieldCombo.Text. InitializeCustomMetadata runs last because it sets the radio buttons,
    ''' the rule list and the rule panel, which the two earlier steps leave untouched.
    ''' </summary>
    Public Sub PopulateForm()

        Me.Text = _FormTitle
        Me.BannerLabel.Text = _BannerText
        Me.ImportLabel.Text = _ImportLabelText

        ' Initialise Metadata properties.
        InitializeMetadataFields(CurrentTaskSettings)

        ' Initialise combo operators
        InitializeCondtions(True, True, False, False)

        ' Initialise the rules and the import radio buttons
        InitializeCustomMetadata(CurrentTaskSettings)

    End Sub

    ''' <summary>
    ''' Copies RulesList into the rule list of each flagged task type, replacing the rules saved
    ''' before. For every flagged type, ApplyMigrationCondition becomes True exactly when RulesList
    ''' has items, and MigrateIfRuleSatisfied follows the import radio button. The rule settings
    ''' fields are bound only in InitializeCustomMetadata, so running this before PopulateForm meets
    ''' Nothing and ends in the Catch.
    ''' </summary>
    Public Sub SaveRules()
        Dim rule As MigrationRules = Nothing
        Try
            ' Save the rule for webMetadataRules

            If IsWebTask Then

                ' Clear the previous values from the current web
                Me.CurrentTaskSettings.WebMetadataRules.Clear()
                WebRuleSettings.ApplyMigrationCondition = (RulesList.Items.Count > 0)
                WebRuleSettings.MigrateIfRuleSatisfied = Me.ImportRadioButton.Checked

                ' This loop adds to the WebMetadataRules property after the Clear above. Sub
                ' rules are dropped for web and list tasks; the dialog offers user-defined fields,
                ' which create them, only for folder and item tasks.
                For Each _Rule As RuleItem In Me.RulesList.Items
                    CurrentTaskSettings.WebMetadataRules.Add(New MigrationRules(_Rule.DisplayRule, _Rule.InternalRule))
                Next
            End If

            ' List tasks store the two rule texts only, the same as web tasks.
            If IsListTask Then

                ' Clear the previous values from the current list
                CurrentTaskSettings.ListMetadataRules.Clear()

                ListRuleSettings.ApplyMigrationCondition = (Me.RulesList.Items.Count > 0)
                ListRuleSettings.MigrateIfRuleSatisfied = Me.ImportRadioButton.Checked

                For Each _Rule As RuleItem In Me.RulesList.Items
                    CurrentTaskSettings.ListMetadataRules.Add(New MigrationRules(_Rule.DisplayRule, _Rule.InternalRule))
                Next

            End If

            ' Folder and item tasks also save any sub rule, rebuilt as a new MetadataSubRules from
            ' the SubRuleInfo parts so the saved rule does not share the form's object.
            If IsFolderTask Then

                ' Clear the previous values from the current list
                CurrentTaskSettings.FolderMetadataRules.Clear()

                FolderRuleSettings.ApplyMigrationCondition = (Me.RulesList.Items.Count > 0)
                FolderRuleSettings.MigrateIfRuleSatisfied = Me.ImportRadioButton.Checked

                For Each _Rule As RuleItem In Me.RulesList.Items
                    ' A new MigrationRules for each item; the variable rule is reused only across
                    ' loop passes.
                    rule = New MigrationRules(_Rule.DisplayRule, _Rule.InternalRule)
                    If _Rule.SubRules IsNot Nothing Then
                        rule.SubRules = New MetadataSubRules(_Rule.SubRules.DisplayName, _Rule.SubRules.InternalName, _Rule.SubRules.Operator, _Rule.SubRules.Value, _Rule.SubRules.Type, _Rule.SubRules.Relation)
                    End If

                    CurrentTaskSettings.FolderMetadataRules.Add(rule)
                Next

            End If

            If IsItemTask Then

                ' Clear the previous values from the current list
                CurrentTaskSettings.ItemMetadataRules.Clear()

                ItemRuleSettings.ApplyMigrationCondition = (Me.RulesList.Items.Count > 0)
                ItemRuleSettings.MigrateIfRuleSatisfied = Me.ImportRadioButton.Checked

                For Each _Rule As RuleItem In Me.RulesList.Items
                    rule = New MigrationRules(_Rule.DisplayRule, _Rule.InternalRule)
                    If _Rule.SubRules IsNot Nothing Then
                        rule.SubRules = New MetadataSubRules(_Rule.SubRules.DisplayName, _Rule.SubRules.InternalName, _Rule.SubRules.Operator, _Rule.SubRules.Value, _Rule.SubRules.Type, _Rule.SubRules.Relation)
                    End If

                    CurrentTaskSettings.ItemMetadataRules.Add(rule)
                Next
            End If

        Catch ex As Exception
            ' An exception stops the copy partway: lists already cleared stay cleared and hold
            ' only the rules added before the failure. OkButton_Click still sets DialogResult to
            ' OK afterwards.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.jpd(), Strings2.ehz(), ex.Message)
        End Try
    End Sub

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Turns the bracket, delete and clear buttons on or off together. It is called with False
    ''' whenever RulesList has no rules to act on, and with True after rules are added or loaded.
    ''' </summary>
    Private Sub EnableDisableControlsInRulePanel(Optional ByVal flag As Boolean = True)
        Me.OpenBracketButton.Enabled = flag
        Me.CloseBracketButton.Enabled = flag
        Me.DeleteOpenBracketButton.Enabled = flag
        Me.DeleteCloseBracketButton.Enabled = flag
        Me.DeleteRuleButton.Enabled = flag
        Me.ClearAllButton.Enabled = flag
    End Sub

    ''' <summary>
    ''' The operators Strings2.esn() and Strings2.eso() take no value, so all three value controls
    ''' are disabled for them. AddRule then accepts an empty value because ValueText is disabled.
    ''' </summary>
    Private Sub EnableDisableColumnCondition()
        Dim IsEnabled As Boolean = Not (Me.OperatorCombo.Text = Strings2.esn() OrElse Me.OperatorCombo.Text = Strings2.eso())
        Me.ValueText.Enabled = IsEnabled
        Me.ValueDate.Enabled = IsEnabled
        Me.ValueCombo.Enabled = IsEnabled
    End Sub

    ''' <summary>
    ''' Rebuilds FieldCombo and Document_Columns for the task type. Web and list tasks get fixed
    ''' system fields only. Other tasks get the metadata-file columns, six shared system fields,
    ''' then three folder fields or five item fields, and finally the user-defined fields from
    ''' settings.FieldNameCollection. It is called again after FieldNamesForm closes with OK, and
    ''' clearing the items discards any current field selection.
    ''' </summary>
    Private Sub InitializeMetadataFields(ByVal settings As TaskSettings)
        Me.FieldCombo.Items.Clear()

        Try
            ' A new list on each call, so repeated calls do not collect duplicate names.
            Document_Columns = New List(Of String)()

            ' Adding System fields
            If Me.IsWebTask Then
                ' Web tasks get two system fields. Every system field uses its display name as its
                ' internal name and takes the Strings2.eur() group, which it shares with
                ' user-defined fields.
                Me.FieldCombo.Items.Add(New FieldItem(Strings2.euq(), Strings2.eur(), Strings2.euq(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))
                Me.FieldCombo.Items.Add(New FieldItem(Strings2.eus(), Strings2.eur(), Strings2.eus(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))
            ElseIf Me.IsListTask Then
                Me.FieldCombo.Items.Add(New FieldItem(Strings2.dih(), Strings2.eur(), Strings2.dih(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))
                Me.FieldCombo.Items.Add(New FieldItem(Strings2.eth(), Strings2.eur(), Strings2.eth(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))
                Me.FieldCombo.Items.Add(New FieldItem(Strings2.eut(), Strings2.eur(), Strings2.eut(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))
                Me.FieldCombo.Items.Add(New FieldItem(Strings2.eus(), Strings2.eur(), Strings2.eus(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))
            Else
                'If metadata file is enabled
                If settings.Lookup.MetadataFile <> "" AndAlso settings.Lookup.ContentTable IsNot Nothing Then
                    ' Metadata columns are offered only when a metadata file name is set and its
                    ' content table is loaded. Each column becomes a field whose display and
                    ' internal names are both the column name.
                    For Each column As DataColumn In settings.Lookup.ContentTable.Columns
                        Me.FieldCombo.Items.Add(New FieldItem(column.ColumnName, Strings2.djy(), column.ColumnName, Strings2.ets(), FieldComeFrom.MetadataFile))
                        Document_Columns.Add(column.ColumnName)
                    Next
                End If

                ' The first two shared fields take DataType Strings2.eqc(), which
                ' FieldCombo_SelectionChangeCommitted gives the date picker and AddRule parses
                ' with DateTime.TryParse.
                Me.FieldCombo.Items.Add(New FieldItem(Strings2.eoh(), Strings2.eur(), Strings2.eoh(), Strings2.eqc(), FieldComeFrom.SharePointSystemFields))
                Me.FieldCombo.Items.Add(New FieldItem(Strings2.eoi(), Strings2.eur(), Strings2.eoi(), Strings2.eqc(), FieldComeFrom.SharePointSystemFields))
                Me.FieldCombo.Items.Add(New FieldItem(Strings2.ekf(), Strings2.eur(), Strings2.ekf(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))
                Me.FieldCombo.Items.Add(New FieldItem(Strings2.ekc(), Strings2.eur(), Strings2.ekc(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))
                Me.FieldCombo.Items.Add(New FieldItem(Strings2.euu(), Strings2.eur(), Strings2.euu(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))
                Me.FieldCombo.Items.Add(New FieldItem(Strings2.euv(), Strings2.eur(), Strings2.euv(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))

                ' The shared system field names are recorded as well, so FieldNamesForm receives
                ' them together with the metadata columns.
                Document_Columns.Add(Strings2.eoh())
                Document_Columns.Add(Strings2.eoi())
                Document_Columns.Add(Strings2.ekf())
                Document_Columns.Add(Strings2.ekc())
                Document_Columns.Add(Strings2.euu())
                Document_Columns.Add(Strings2.euv())

                ' Any task that is not web or list and not a folder task gets the item set, even
                ' when no flag is set at all.
                If Me.IsFolderTask Then
                    Me.FieldCombo.Items.Add(New FieldItem(Strings2.euw(), Strings2.eur(), Strings2.euw(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))
                    Me.FieldCombo.Items.Add(New FieldItem(Strings2.eux(), Strings2.eur(), Strings2.eux(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))
                    Me.FieldCombo.Items.Add(New FieldItem(Strings2.euy(), Strings2.eur(), Strings2.euy(), Strings2.ert(), FieldComeFrom.SharePointSystemFields))

                    Document_Columns.Add(Strings2.euw())
                    Document_Columns.Add(Strings2.eux())
                    Document_Columns.Add(Strings2.euy())
                Else
                    Me.FieldCombo.Items.Add(New FieldItem(Strings2.euz(), Strings2.eur(), Strings2.euz(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))
                    Me.FieldCombo.Items.Add(New FieldItem(Strings2.etu(), Strings2.eur(), Strings2.etu(), Strings2.ert(), FieldComeFrom.SharePointSystemFields))
                    Me.FieldCombo.Items.Add(New FieldItem(Strings2.eva(), Strings2.eur(), Strings2.eva(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))
                    Me.FieldCombo.Items.Add(New FieldItem(Strings2.evb(), Strings2.eur(), Strings2.evb(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))
                    Me.FieldCombo.Items.Add(New FieldItem(Strings2.evc(), Strings2.eur(), Strings2.evc(), Strings2.ets(), FieldComeFrom.SharePointSystemFields))

                    Document_Columns.Add(Strings2.euz())
                    Document_Columns.Add(Strings2.etu())
                    Document_Columns.Add(Strings2.eva())
                    Document_Columns.Add(Strings2.evb())
                    Document_Columns.Add(Strings2.evc())
                End If
            End If

            ' Add the user defined fields
            If Not Me.IsListTask AndAlso Not Me.IsWebTask Then
                ' User-defined fields get an empty internal name and keep their own FieldType;
                ' entries with an empty display name are skipped. They are not added to
                ' Document_Columns.
                For Each fieldCollection As FieldNameCollection In settings.FieldNameCollection
                    If Not String.IsNullOrEmpty(fieldCollection.DisplayName) Then
                        Me.FieldCombo.Items.Add(New FieldItem(fieldCollection.DisplayName, Strings2.eur(), "", fieldCollection.FieldType, FieldComeFrom.UserDefinedFields))
                    End If
                Next
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.jpd(), Strings2.evd(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds OperatorCombo from the flags. With bIncludeListId the list holds only
    ''' Strings2.esv(). Otherwise it is built in a fixed order: the four text operators, the two
    ''' operators always present, the three compound operators, the two value-less operators, then
    ''' the boolean operator. For example, (False, False, False, False) yields the two operators
    ''' always present, plus the value-less pair for most fields.
    ''' </summary>
    Private Sub InitializeCondtions(Optional ByVal bIncludeCompound As Boolean = True, Optional ByVal bIncludeText As Boolean = True, Optional ByVal bIncludeListId As Boolean = False, Optional ByVal bIncludeBoolean As Boolean = False)
        Me.OperatorCombo.Items.Clear()
        If Not bIncludeListId Then

            If bIncludeText Then
                Me.OperatorCombo.Items.Add(Strings2.euh())
                Me.OperatorCombo.Items.Add(Strings2.eui())
                Me.OperatorCombo.Items.Add(Strings2.euj())
                Me.OperatorCombo.Items.Add(Strings2.euk())
            End If

            Me.OperatorCombo.Items.Add(Strings2.eul())
            Me.OperatorCombo.Items.Add(Strings2.eum())

            If bIncludeCompound Then
                Me.OperatorCombo.Items.Add(Strings2.esu())
                Me.OperatorCombo.Items.Add(Strings2.esq())
                Me.OperatorCombo.Items.Add(Strings2.est())
            End If

            ' The value-less operators are withheld when FieldCombo.Text is one of these three
            ' texts, so those fields always need a value. Every side here is a plain string
            ' comparison, so evaluating all of them with And gives the same result as
            ' short-circuiting.
            If Not (Me.FieldCombo.Text = Strings2.eun()) And Not (Me.FieldCombo.Text = Strings2.euo()) AndAlso Me.FieldCombo.Text <> Strings2.eup() Then
                Me.OperatorCombo.Items.Add(Strings2.esn())
                Me.OperatorCombo.Items.Add(Strings2.eso())
            End If

            If bIncludeBoolean Then
                Me.OperatorCombo.Items.Add(Strings2.epp())
            End If
        Else
            ' The list-id mode offers this single operator, which AddRule expands into a compound
            ' expression.
            Me.OperatorCombo.Items.Add(Strings2.esv())
        End If
    End Sub

    ''' <summary>
    ''' Loads each flagged task's rules into RulesList and restores the radio choice. It also binds
    ''' the rule settings objects that SaveRules writes to, and MetadataRules.
    ''' </summary>
    Private Sub InitializeCustomMetadata(ByVal settings As TaskSettings)
        Try
            ' Each flagged block binds its settings object, restores the radio choice, then
            ' refills RulesList. RulesList is cleared at the start of each block, so when several
            ' flags are set only the last block's rules stay listed, while SaveRules later writes
            ' that list to every flagged task.
            If IsWebTask Then
                WebRuleSettings = settings.WebRuleSettings
                MetadataRules = settings.WebMetadataRules

                ' The saved choice is restored only when CType(settings, TaskBase).GetTaskName()
                ' returns text and rules exist; otherwise Import is checked. And evaluates both
                ' sides.
                If Not String.IsNullOrEmpty(CType(settings, Pelvera.XPlica.TaskBase).GetTaskName()) And settings.WebMetadataRules.Count > 0 Then
                    Me.ImportRadioButton.Checked = WebRuleSettings.MigrateIfRuleSatisfied
                    Me.DontImportRadioButton.Checked = Not WebRuleSettings.MigrateIfRuleSatisfied
                Else
                    Me.ImportRadioButton.Checked = True
                End If

                Me.RulesList.Items.Clear()

                ' With no saved rules there is nothing to join to or bracket, so Or and the rule
                ' panel are disabled and And keeps its current text.
                If CurrentTaskSettings.WebMetadataRules.Count = 0 Then
                    Me.OrToFilterButton.Enabled = False
                    Me.EnableDisableControlsInRulePanel(False)
                Else
                    Dim index As Integer = 0
                    For Each _Rule As MigrationRules In CurrentTaskSettings.WebMetadataRules
                        If _Rule.SubRules Is Nothing Then
                            Me.RulesList.Items.Add(New RuleItem(_Rule.DisplayRule, _Rule.InternalRule))
                        Else
                            Me.RulesList.Items.Add(New RuleItem(_Rule.DisplayRule, _Rule.InternalRule, _Rule.SubRules))
                        End If
                        index = index + 1
                    Next

                    ' This is the same And text that AddRule sets once a rule exists. The Shown
                    ' handler disables both join buttons again right after PopulateForm returns.
                    Me.AndToFilterButton.Text = Strings2.etv()
                    Me.OrToFilterButton.Enabled = True
                    Me.EnableDisableControlsInRulePanel(True)
                End If
            End If

            ' Same steps as the web block, over the list settings and list rules.
            If IsListTask Then
                ListRuleSettings = settings.ListRuleSettings
                MetadataRules = settings.ListMetadataRules

                If Not String.IsNullOrEmpty(CType(settings, Pelvera.XPlica.TaskBase).GetTaskName()) And settings.ListMetadataRules.Count > 0 Then
                    Me.ImportRadioButton.Checked = ListRuleSettings.MigrateIfRuleSatisfied
                    Me.DontImportRadioButton.Checked = Not ListRuleSettings.MigrateIfRuleSatisfied
                Else
                    Me.ImportRadioButton.Checked = True
                End If

                Me.RulesList.Items.Clear()

                If CurrentTaskSettings.ListMetadataRules.Count = 0 Then
                    Me.OrToFilterButton.Enabled = False
                    Me.EnableDisableControlsInRulePanel(False)
                Else
                    Dim index As Integer = 0
                    For Each _Rule As MigrationRules In CurrentTaskSettings.ListMetadataRules
                        If _Rule.SubRules Is Nothing Then
                            Me.RulesList.Items.Add(New RuleItem(_Rule.DisplayRule, _Rule.InternalRule))
                        Else
                            Me.RulesList.Items.Add(New RuleItem(_Rule.DisplayRule, _Rule.InternalRule, _Rule.SubRules))
                        End If
                        index = index + 1
                    Next

                    Me.AndToFilterButton.Text = Strings2.etv()
                    Me.OrToFilterButton.Enabled = True
                    Me.EnableDisableControlsInRulePanel(True)
                End If
            End If

            ' Same steps again for folder tasks. Saved sub rules come back as SubRuleInfo, so
            ' SaveRules can write them back.
            If IsFolderTask Then
                FolderRuleSettings = settings.FolderRuleSettings
                MetadataRules = settings.FolderMetadataRules

                If Not String.IsNullOrEmpty(CType(settings, Pelvera.XPlica.TaskBase).GetTaskName()) And settings.FolderMetadataRules.Count > 0 Then
                    Me.ImportRadioButton.Checked = FolderRuleSettings.MigrateIfRuleSatisfied
                    Me.DontImportRadioButton.Checked = Not FolderRuleSettings.MigrateIfRuleSatisfied
                Else
                    Me.ImportRadioButton.Checked = True
                End If

                Me.RulesList.Items.Clear()
                If CurrentTaskSettings.FolderMetadataRules.Count = 0 Then
                    Me.OrToFilterButton.Enabled = False
                    Me.EnableDisableControlsInRulePanel(False)
                Else
                    Dim index As Integer = 0

                    For Each _Rule As MigrationRules In CurrentTaskSettings.FolderMetadataRules
                        If _Rule.SubRules Is Nothing Then
                            Me.RulesList.Items.Add(New RuleItem(_Rule.DisplayRule, _Rule.InternalRule))
                        Else
                            Me.RulesList.Items.Add(New RuleItem(_Rule.DisplayRule, _Rule.InternalRule, _Rule.SubRules))
                        End If

                        index = index + 1
                    Next

                    Me.AndToFilterButton.Text = Strings2.etv()
                    Me.OrToFilterButton.Enabled = True
                    Me.EnableDisableControlsInRulePanel(True)
                End If

            End If

            ' Same steps for item tasks. Running last, this block's rules are the ones left in
            ' RulesList when the item flag is set along with another.
            If IsItemTask Then
                ItemRuleSettings = settings.ItemRuleSettings
                MetadataRules = settings.ItemMetadataRules

                If Not String.IsNullOrEmpty(CType(settings, Pelvera.XPlica.TaskBase).GetTaskName()) And settings.ItemMetadataRules.Count > 0 Then
                    Me.ImportRadioButton.Checked = ItemRuleSettings.MigrateIfRuleSatisfied
                    Me.DontImportRadioButton.Checked = Not ItemRuleSettings.MigrateIfRuleSatisfied
                Else
                    Me.ImportRadioButton.Checked = True
                End If

                Me.RulesList.Items.Clear()
                If CurrentTaskSettings.ItemMetadataRules.Count = 0 Then
                    Me.OrToFilterButton.Enabled = False
                    EnableDisableControlsInRulePanel(False)
                Else
                    Dim index As Integer = 0

                    For Each _Rule As MigrationRules In CurrentTaskSettings.ItemMetadataRules
                        If _Rule.SubRules Is Nothing Then
                            Me.RulesList.Items.Add(New RuleItem(_Rule.DisplayRule, _Rule.InternalRule))
                        Else
                            Me.RulesList.Items.Add(New RuleItem(_Rule.DisplayRule, _Rule.InternalRule, _Rule.SubRules))
                        End If

                        index = index + 1
                    Next

                    Me.AndToFilterButton.Text = Strings2.etv()
                    Me.OrToFilterButton.Enabled = True
                    EnableDisableControlsInRulePanel(True)
                End If

            End If
        Catch ex As Exception
            ' A failure leaves the list partly filled and skips later blocks, whose rule settings
            ' fields stay Nothing for SaveRules.
            Logging.LogManager.GetLogger().WriteToLog(Strings2.jpd(), Strings2.eug(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the pending condition before AddRule. A field text and an operator text must be
    ''' present, and for a selected field whose DataType is Strings2.ert() the value must parse as a
    ''' number, unless the operator takes no value. On failure it shows a message and focuses the
    ''' control concerned. The result is a boxed Boolean that AddConditionButton_Click reads with
    ''' CBool.
    ''' </summary>
    Private Function ValidateInput() As Object
        Dim selectedField As FieldItem = Nothing
        Dim isValid As Boolean
        Dim numberValue As Integer = 0
        isValid = False
        Try
            If Me.FieldCombo.SelectedItem IsNot Nothing Then
                selectedField = DirectCast(Me.FieldCombo.SelectedItem, FieldItem)
            End If

            ' Tested on FieldCombo.Text rather than on the selection, so typed text that matches
            ' no item passes here with selectedField still Nothing.
            If Me.FieldCombo.Text.Trim() = String.Empty Then
                MessageBox.Show(Strings2.ety(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If Me.FieldCombo.CanFocus Then
                    Me.FieldCombo.Focus()
                End If
                isValid = False
            ElseIf Me.OperatorCombo.Text.Trim() = String.Empty Then
                MessageBox.Show(Strings2.etz(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If Me.OperatorCombo.CanFocus Then
                    Me.OperatorCombo.Focus()
                End If
                isValid = False
            ElseIf selectedField IsNot Nothing AndAlso selectedField.DataType = Strings2.ert() Then
                ' Value-less operators need no number, matching EnableDisableColumnCondition
                ' disabling the value controls for them.
                If Me.OperatorCombo.Text.Trim() = Strings2.esn() Or Me.OperatorCombo.Text.Trim() = Strings2.eso() Then
                    isValid = True
                Else
                    ' TryParse fills a Double that Visual Basic converts back into the Integer
                    ' numberValue on return. A parsable value outside the Integer range, such as
                    ' 1e20, throws during that conversion and reaches the Catch, so the method
                    ' returns False without a message.
                    Dim isNumber As Boolean = Double.TryParse(Me.ValueText.Text, numberValue)
                    If Not isNumber Then
                        MessageBox.Show(Strings2.dyq(), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        If Me.ValueText.CanFocus Then
                            Me.ValueText.Focus()
                        End If
                        isValid = False
                    Else
                        isValid = True
                    End If
                End If
            Else
                isValid = True
            End If
        Catch ex As Exception
            isValid = False
            Logging.LogManager.GetLogger().WriteToLog(Strings2.jpd(), Strings2.eua(), ex.Message)
        End Try

        Return isValid
    End Function

    ''' <summary>
    ''' Builds a RuleItem from the field, operator and value controls and appends it to RulesList.
    ''' The internal text combines the field key with an encoding of the value chosen by operator or
    ''' field. The display text combines the field's display form, the operator and the value as
    ''' entered. When the value is empty and value entry is enabled, nothing is added and a tooltip
    ''' asks for a value.
    ''' </summary>
    Private Sub AddRule(ByVal message As String)
        Dim columnDisplayName As String
        Dim fields As FieldItem
        Dim columnInternalName As String
        Dim newRule As RuleItem = Nothing
        Dim advanceRule As SubRuleInfo = Nothing
        Try
            Dim columnValue As String
            Dim dateValue As DateTime
            Dim extension As Integer

            ' The relation text is dropped for the first rule. For example, on an empty list
            ' AddRule(Strings2.esf()) stores a rule that begins with just Strings2.enn(). A
            ' following AddRule(Strings2.esg()) stores one that begins with Strings2.esg() then
            ' Strings2.enn(). ClearRule depends on this when a later rule moves to the top.
            message = CStr(IIf(Me.RulesList.Items.Count > 0, message, ""))
            fields = DirectCast(Me.FieldCombo.SelectedItem, FieldItem)

            ' The value is read from whichever control is visible. The field and operator handlers
            ' make one of the three visible for each choice.
            If Me.ValueText.Visible Then
                columnValue = Me.ValueText.Text
            ElseIf Me.ValueDate.Visible Then
                columnValue = Me.ValueDate.Text
            Else
                columnValue = Me.ValueCombo.Text
            End If

            ' Or evaluates both sides. A disabled ValueText means a value-less operator is chosen,
            ' so an empty value is allowed in that case.
            If Not String.IsNullOrEmpty(columnValue) Or Not Me.ValueText.Enabled Then

                ' User defined fields keep their condition as a sub rule.
                If fields.Origin = FieldComeFrom.UserDefinedFields Then
                    advanceRule = Nothing

                    ' Only user-defined fields with an empty InternalName get a sub rule. It keeps
                    ' the raw operator, value, type and relation text.
                    If String.IsNullOrEmpty(fields.InternalName) Then
                        advanceRule = New SubRuleInfo(fields.DisplayName, "", Me.OperatorCombo.Text, columnValue, fields.DataType, message)
                    End If
                End If

                ' For value-less operators the expression ends with the operator; no value part
                ' follows.
                If Me.OperatorCombo.Text = Strings2.esn() OrElse Me.OperatorCombo.Text = Strings2.eso() Then
                    columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text
                    columnDisplayName = message & Strings2.enn() & fields.ToString() & Strings2.esp() & Me.OperatorCombo.Text

                ElseIf Me.OperatorCombo.Text = Strings2.esq() Then
                    ' This operator, the next two and Strings2.esv() place Strings2.ess() before,
                    ' after or on both sides of the value in the internal text and join it with
                    ' Strings2.esr(). Their display text shows the operator and the plain quoted
                    ' value.
                    columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esr() & RemotingHelpers.CsvFormatter.Quotes(columnValue & Strings2.ess())
                    columnDisplayName = message & Strings2.enn() & fields.ToString() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(columnValue)
                ElseIf Me.OperatorCombo.Text = Strings2.est() Then
                    columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esr() & RemotingHelpers.CsvFormatter.Quotes(Strings2.ess() & columnValue)
                    columnDisplayName = message & Strings2.enn() & fields.ToString() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(columnValue)
                ElseIf Me.OperatorCombo.Text = Strings2.esu() Then
                    columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esr() & RemotingHelpers.CsvFormatter.Quotes(Strings2.ess() & columnValue & Strings2.ess())
                    columnDisplayName = message & Strings2.enn() & fields.ToString() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(columnValue)
                ElseIf Me.OperatorCombo.Text = Strings2.esv() Then
                    ' The internal text for Strings2.esv() starts with Strings2.esw() instead of
                    ' Strings2.enn(), refers to the field key three times with three encodings of
                    ' the value, and ends with Strings2.epo(), which CheckRule counts.
                    columnInternalName = message & Strings2.esw() & fields.ToFieldKey() & Strings2.esr() & RemotingHelpers.CsvFormatter.Quotes(Strings2.esx() & columnValue & Strings2.esy()) & Strings2.esz() & fields.ToFieldKey() & Strings2.eta() & RemotingHelpers.CsvFormatter.Quotes(columnValue) & Strings2.etb() & fields.ToFieldKey() & Strings2.esr() & RemotingHelpers.CsvFormatter.Quotes(Strings2.ess() & columnValue & Strings2.ess()) & Strings2.epo()
                    columnDisplayName = message & Strings2.enn() & fields.ToString() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(columnValue)

                ElseIf fields.DisplayName = Strings2.dih() Then

                    ' For the Strings2.dih() field, each offered text is written into the internal
                    ' rule as a fixed integer passed through CsvFormatter.Quotes. The display
                    ' keeps the chosen text. For example, choosing Strings2.eqy() stores 100.
                    If columnValue = Strings2.eql() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(1200)
                    ElseIf columnValue = Strings2.eqm() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(201)
                    ElseIf columnValue = Strings2.eqn() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(104)
                    ElseIf columnValue = Strings2.eqo() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(303)
                    ElseIf columnValue = Strings2.eqp() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(302)
                    ElseIf columnValue = Strings2.eqq() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(105)
                    ElseIf columnValue = Strings2.eqr() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(120)
                    ElseIf columnValue = Strings2.eqs() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(130)
                    ElseIf columnValue = Strings2.eqt() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(110)
                    ElseIf columnValue = Strings2.equ() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(204)
                    ElseIf columnValue = Strings2.eqv() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(108)
                    ElseIf columnValue = Strings2.eqj() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(101)
                    ElseIf columnValue = Strings2.eqw() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(106)
                    ElseIf columnValue = Strings2.eqx() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(150)
                    ElseIf columnValue = Strings2.eqy() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(100)
                    ElseIf columnValue = Strings2.eqz() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(212)
                    ElseIf columnValue = Strings2.etc() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(-1)
                    ElseIf columnValue = Strings2.eqh() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(1100)
                    ElseIf columnValue = Strings2.era() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(103)
                    ElseIf columnValue = Strings2.erb() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(114)
                    ElseIf columnValue = Strings2.erc() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(116)
                    ElseIf columnValue = Strings2.erd() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(207)
                    ElseIf columnValue = Strings2.ere() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(200)
                    ElseIf columnValue = Strings2.erf() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(202)
                    ElseIf columnValue = Strings2.etd() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(117)
                    ElseIf columnValue = Strings2.erg() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(109)
                    ElseIf columnValue = Strings2.erh() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(301)
                    ElseIf columnValue = Strings2.eqk() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(102)
                    ElseIf columnValue = Strings2.eri() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(107)
                    ElseIf columnValue = Strings2.erj() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(210)
                    ElseIf columnValue = Strings2.erk() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(211)
                    ElseIf columnValue = Strings2.ete() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(112)
                    ElseIf columnValue = Strings2.erl() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(119)
                    ElseIf columnValue = Strings2.erm() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(113)
                    ElseIf columnValue = Strings2.ern() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(111)
                    ElseIf columnValue = Strings2.etf() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(140)
                    ElseIf columnValue = Strings2.etg() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(118)
                    ElseIf columnValue = Strings2.ero() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(115)
                    End If

                    columnDisplayName = message & Strings2.enn() & fields.ToString() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(columnValue)

                ElseIf fields.DisplayName = Strings2.eth() Then

                    ' Same scheme for the Strings2.eth() field with five texts mapped to 0, 1, 3,
                    ' 4 and 5. For example, Strings2.eqi() stores 0 and Strings2.eqh() stores 5.
                    If columnValue = Strings2.eqv() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(3)
                    ElseIf columnValue = Strings2.eqh() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(5)
                    ElseIf columnValue = Strings2.eqi() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(0)
                    ElseIf columnValue = Strings2.eqj() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(1)
                    ElseIf columnValue = Strings2.eqk() Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(4)
                    End If

                    columnDisplayName = message & Strings2.enn() & fields.ToString() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(columnValue)

                ElseIf Me.OperatorCombo.Text = Strings2.epp() Then
                    ' The boolean operator reads ValueCombo directly and builds its internal text
                    ' from the field's display form instead of ToFieldKey. Six values share the
                    ' Strings2.eti() pattern, two share Strings2.etm(), and two stand alone with
                    ' Strings2.etk() or Strings2.etn(). These ten match the choices
                    ' OperatorCombo_SelectedIndexChanged offers.
                    If Me.ValueCombo.Text = Strings2.epq() Or Me.ValueCombo.Text = Strings2.eps() Or Me.ValueCombo.Text = Strings2.ept() Or Me.ValueCombo.Text = Strings2.epv() Or Me.ValueCombo.Text = Strings2.epr() Or Me.ValueCombo.Text = Strings2.epu() Then
                        columnInternalName = message & Strings2.enn() & fields.ToString() & Strings2.eti() & Me.ValueCombo.Text
                        columnDisplayName = message & Strings2.enn() & fields.ToString() & Strings2.etj() & Me.ValueCombo.Text & Strings2.eno()
                    ElseIf Me.ValueCombo.Text = Strings2.epy() Then
                        columnInternalName = message & Strings2.enn() & fields.ToString() & Strings2.etk()
                        columnDisplayName = message & Strings2.enn() & fields.ToString() & Strings2.etl() & Me.ValueCombo.Text
                    ElseIf Me.ValueCombo.Text = Strings2.epw() Or Me.ValueCombo.Text = Strings2.epx() Then
                        columnInternalName = message & Strings2.enn() & fields.ToString() & Strings2.etm() & Me.ValueCombo.Text
                        columnDisplayName = message & Strings2.enn() & fields.ToString() & Strings2.etj() & Me.ValueCombo.Text & Strings2.eno()
                    ElseIf Me.ValueCombo.Text = Strings2.epz() Then
                        columnInternalName = message & Strings2.enn() & fields.ToString() & Strings2.etn()
                        columnDisplayName = message & Strings2.enn() & fields.ToString() & Strings2.etl() & Me.ValueCombo.Text
                    End If

                ElseIf fields.DataType = Strings2.eqc() Then
                    ' The parsed date goes into the internal text in the Strings2.etp() format, so
                    ' the stored form does not depend on how it was typed; the display keeps the
                    ' typed text. A date that does not parse skips both assignments.
                    dateValue = DateTime.MinValue
                    If DateTime.TryParse(columnValue, dateValue) Then
                        columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.eto() & dateValue.ToString(Strings2.etp()) & Strings2.etq()
                        columnDisplayName = message & Strings2.enn() & fields.ToString() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.eto() & columnValue & Strings2.etq()
                    End If

                ElseIf fields.DisplayName.ToLower() = Strings2.etr() And fields.DataType = Strings2.ets() Then
                    ' A value with no dot after its first character gets Strings2.ett() appended.
                    ' For example, "report" gives -1 and ".cfg" gives 0, so both are extended,
                    ' while "a.b" gives 1 and stays as typed.
                    extension = columnValue.LastIndexOf("."c)
                    If extension <= 0 Then
                        columnValue &= Strings2.ett()
                    End If

                    columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(columnValue)
                    columnDisplayName = message & Strings2.enn() & fields.ToString() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(columnValue)

                ElseIf fields.DisplayName = Strings2.etu() Or fields.DataType = Strings2.ert() Or fields.DataType = Strings2.eru() Then
                    ' Values for these fields go into both texts unwrapped. Every other branch
                    ' passes the value through
                    ' RemotingHelpers.CsvFormatter.Quotes.
                    columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & columnValue
                    columnDisplayName = message & Strings2.enn() & fields.ToString() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & columnValue
                Else
                    columnInternalName = message & Strings2.enn() & fields.ToFieldKey() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(columnValue)
                    columnDisplayName = message & Strings2.enn() & fields.ToString() & Strings2.esp() & Me.OperatorCombo.Text & Strings2.dqx() & RemotingHelpers.CsvFormatter.Quotes(columnValue)
                End If

                ' A sub-rule condition saves an empty internal text, because its field key holds
                ' no internal name; its whole condition is kept in the SubRuleInfo.
                If advanceRule IsNot Nothing Then
                    newRule = New RuleItem(columnDisplayName, "")
                Else
                    newRule = New RuleItem(columnDisplayName, columnInternalName)
                End If

                ' Assigned after construction, so the Nothing set by the two-argument constructor
                ' is replaced only for sub-rule conditions.
                newRule.SubRules = advanceRule
                Me.RulesList.Items.Add(newRule)

                ' Once a rule exists, And gets its Strings2.etv() text and Or is enabled, since a
                ' later rule now has something to join to.
                Me.AndToFilterButton.Text = Strings2.etv()
                Me.OrToFilterButton.Enabled = True
                EnableDisableControlsInRulePanel(True)
            Else

                ' Shows the Strings2.etw() prompt beside ValueText and moves focus there;
                ' RulesList is left unchanged.
                SetToolTip(Strings2.etw(), Me.ValueText)
                SetToolTip(Strings2.etw(), Me.ValueText)
                Me.ValueText.Focus()
            End If

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.jpd(), Strings2.etx(), ex.Message)
        Finally
            ' Runs on every path, so the rule panel is enabled even when nothing was added,
            ' including when RulesList is still empty.
            EnableDisableControlsInRulePanel(True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a bracket marker to the selected rule. With flag True the Strings2.esk() marker goes
    ''' before the condition; otherwise Strings2.epo() is appended. The first rule gets the opening
    ''' marker at the very start. Later rules get it at index 4, after the part treated as the
    ''' relation prefix, the same width ClearRule strips. Both texts change together, so CheckRule,
    ''' which reads InternalRule, counts the brackets the user sees.
    ''' </summary>
    Private Sub AddOpenBracket(ByVal flag As Boolean)
        Try
            Dim selectedIndex As Integer
            Dim selectedItem As RuleItem
            Dim internalRuleName As String
            Dim displayRuleName As String

            selectedIndex = Me.RulesList.SelectedIndex
            ' Read before the count and index test, so with no selection the -1 index throws into
            ' the Catch and the rule is left unchanged.
            selectedItem = DirectCast(Me.RulesList.Items(selectedIndex), RuleItem)

            If Me.RulesList.Items.Count > 0 And selectedIndex >= 0 Then
                ' The locals are crossed: internalRuleName holds DisplayRule and displayRuleName
                ' holds InternalRule. Both are written back crosswise below, so each field
                ' receives its own edited text.
                internalRuleName = selectedItem.DisplayRule
                displayRuleName = selectedItem.InternalRule

                If (flag) Then
                    If selectedIndex = 0 Then
                        internalRuleName = Strings2.esk() & internalRuleName
                        displayRuleName = Strings2.esk() & displayRuleName
                    Else
                        ' Example: a later rule's text gets the marker inserted between its first
                        ' four characters and the rest.
                        internalRuleName = internalRuleName.Substring(0, 4) & Strings2.esk() & internalRuleName.Substring(4)

                        ' Sub-rule conditions have an empty internal text, so the marker is
                        ' appended to it instead, which still lets CheckRule count it.
                        If Not String.IsNullOrEmpty(displayRuleName) Then
                            displayRuleName = displayRuleName.Substring(0, 4) & Strings2.esk() & displayRuleName.Substring(4)
                        Else
                            displayRuleName = displayRuleName & Strings2.esk()
                        End If
                    End If
                Else
                    internalRuleName = internalRuleName & Strings2.epo()
                    displayRuleName = displayRuleName & Strings2.epo()
                End If

                selectedItem.DisplayRule = internalRuleName
                selectedItem.InternalRule = displayRuleName
                ' Writing the item back into Items updates the row to the edited DisplayRule.
                Me.RulesList.Items(selectedIndex) = selectedItem
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.jpd(), Strings2.esm(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reverses AddOpenBracket on the selected rule. With flag True it removes one character where
    ''' the opening marker was inserted: index 0 for the first rule, index 4 for later ones. With
    ''' flag False it removes the last character of both texts when the internal text ends with
    ''' Strings2.epo(). Each test reads the internal text, and the display text is cut at the
    ''' matching place. The locals are crossed as in AddOpenBracket.
    ''' </summary>
    Private Sub RemoveOpenBracket(ByVal flag As Boolean)
        Try
            Dim selectedIndex As Integer
            Dim selectedItem As RuleItem
            Dim internalRuleName As String
            Dim displayRuleName As String

            selectedIndex = Me.RulesList.SelectedIndex
            selectedItem = DirectCast(Me.RulesList.Items(selectedIndex), RuleItem)

            If Me.RulesList.Items.Count > 0 And selectedIndex >= 0 Then
                internalRuleName = selectedItem.DisplayRule
                displayRuleName = selectedItem.InternalRule

                If flag Then
                    If selectedIndex = 0 Then
                        If displayRuleName.StartsWith(Strings2.esk()) Then
                            internalRuleName = internalRuleName.Substring(1)
                            displayRuleName = displayRuleName.Substring(1)
                        End If
                    ElseIf displayRuleName.StartsWith(Strings2.esk()) And displayRuleName.Length < 4 Then
                        ' Covers a sub-rule condition whose internal text is shorter than four
                        ' characters and starts with the marker. The internal text loses its first
                        ' character and the display loses the one at index 4.
                        internalRuleName = internalRuleName.Substring(0, 4) & internalRuleName.Substring(5)
                        displayRuleName = displayRuleName.Substring(1)
                    ElseIf displayRuleName.IndexOf(Strings2.esk(), 4, 1) <> -1 Then
                        internalRuleName = internalRuleName.Substring(0, 4) & internalRuleName.Substring(5)
                        displayRuleName = displayRuleName.Substring(0, 4) & displayRuleName.Substring(5)
                    End If
                ElseIf displayRuleName.EndsWith(Strings2.epo()) Then
                    internalRuleName = internalRuleName.Substring(0, internalRuleName.Length - 1)
                    displayRuleName = displayRuleName.Substring(0, displayRuleName.Length - 1)
                End If

                selectedItem.DisplayRule = internalRuleName
                selectedItem.InternalRule = displayRuleName
                Me.RulesList.Items(selectedIndex) = selectedItem

            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.jpd(), Strings2.esl(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the selected rule, then makes sure the rule now first carries no relation. When its
    ''' internal text starts with Strings2.esf() or Strings2.esg(), four leading characters are cut
    ''' from both texts. For a sub-rule condition with an empty internal text, the display text is
    ''' cut and the sub rule's Relation is cleared. When the list becomes empty, the buttons return
    ''' to their no-rule state.
    ''' </summary>
    Private Sub ClearRule()
        Try
            Dim selectedIndex As Integer

            selectedIndex = Me.RulesList.SelectedIndex
            ' With no selection nothing is removed, but the first rule is still checked below.
            If selectedIndex <> -1 Then
                Me.RulesList.Items.RemoveAt(selectedIndex)
            End If

            ' Remove the relation from the new first rule.
            If Me.RulesList.Items.Count > 0 Then

                Dim selectedItem As RuleItem = DirectCast(Me.RulesList.Items(0), RuleItem)
                If selectedItem.InternalRule.StartsWith(Strings2.esf()) Then
                    selectedItem.InternalRule = selectedItem.InternalRule.Substring(4)
                    selectedItem.DisplayRule = selectedItem.DisplayRule.Substring(4)
                ElseIf selectedItem.InternalRule.StartsWith(Strings2.esg()) Then
                    selectedItem.InternalRule = selectedItem.InternalRule.Substring(4)
                    selectedItem.DisplayRule = selectedItem.DisplayRule.Substring(4)
                ElseIf selectedItem.DisplayRule.StartsWith(Strings2.esf()) Then
                    selectedItem.DisplayRule = selectedItem.DisplayRule.Substring(4)
                    selectedItem.SubRules.Relation = String.Empty
                ElseIf selectedItem.DisplayRule.StartsWith(Strings2.esg()) Then
                    selectedItem.DisplayRule = selectedItem.DisplayRule.Substring(4)
                    selectedItem.SubRules.Relation = String.Empty
                End If

                ' Writing the item back refreshes its row, and selecting it keeps a target for the
                ' bracket buttons.
                Me.RulesList.Items(0) = selectedItem
                Me.RulesList.SelectedIndex = 0
                EnableDisableControlsInRulePanel(True)
            Else
                ' With the list empty, And gets its Strings2.esh() text, used whenever RulesList
                ' is emptied, and Or is disabled.
                Me.AndToFilterButton.Text = Strings2.esh()
                Me.OrToFilterButton.Enabled = False
                EnableDisableControlsInRulePanel(False)
            End If
        Catch ex As System.Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.esi(), Strings2.esj(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Offers the 33 texts that AddRule's Strings2.dih() branch converts into integers. Sorted
    ''' orders the combo's items, so the order of these calls does not matter.
    ''' </summary>
    Private Sub FillListTemplateValues()
        Me.ValueCombo.Items.Clear()
        Me.ValueCombo.Items.Add(Strings2.eql())
        Me.ValueCombo.Items.Add(Strings2.eqm())
        Me.ValueCombo.Items.Add(Strings2.eqn())
        Me.ValueCombo.Items.Add(Strings2.eqo())
        Me.ValueCombo.Items.Add(Strings2.eqp())
        Me.ValueCombo.Items.Add(Strings2.eqq())
        Me.ValueCombo.Items.Add(Strings2.eqr())
        Me.ValueCombo.Items.Add(Strings2.eqs())
        Me.ValueCombo.Items.Add(Strings2.eqt())
        Me.ValueCombo.Items.Add(Strings2.equ())
        Me.ValueCombo.Items.Add(Strings2.eqv())
        Me.ValueCombo.Items.Add(Strings2.eqj())
        Me.ValueCombo.Items.Add(Strings2.eqw())
        Me.ValueCombo.Items.Add(Strings2.eqx())
        Me.ValueCombo.Items.Add(Strings2.eqy())
        Me.ValueCombo.Items.Add(Strings2.eqz())
        Me.ValueCombo.Items.Add(Strings2.eqh())
        Me.ValueCombo.Items.Add(Strings2.era())
        Me.ValueCombo.Items.Add(Strings2.erb())
        Me.ValueCombo.Items.Add(Strings2.erc())
        Me.ValueCombo.Items.Add(Strings2.erd())
        Me.ValueCombo.Items.Add(Strings2.ere())
        Me.ValueCombo.Items.Add(Strings2.erf())
        Me.ValueCombo.Items.Add(Strings2.erg())
        Me.ValueCombo.Items.Add(Strings2.erh())
        Me.ValueCombo.Items.Add(Strings2.eqk())
        Me.ValueCombo.Items.Add(Strings2.eri())
        Me.ValueCombo.Items.Add(Strings2.erj())
        Me.ValueCombo.Items.Add(Strings2.erk())
        Me.ValueCombo.Items.Add(Strings2.erl())
        Me.ValueCombo.Items.Add(Strings2.erm())
        Me.ValueCombo.Items.Add(Strings2.ern())
        Me.ValueCombo.Items.Add(Strings2.ero())
        Me.ValueCombo.Sorted = True
    End Sub

    ''' <summary>
    ''' Four of the texts that AddRule's Strings2.eth() branch converts into integers, shown sorted.
    ''' </summary>
    Private Sub FillBaseTypeValues()
        Me.ValueCombo.Items.Clear()
        Me.ValueCombo.Items.Add(Strings2.eqh())
        Me.ValueCombo.Items.Add(Strings2.eqi())
        Me.ValueCombo.Items.Add(Strings2.eqj())
        Me.ValueCombo.Items.Add(Strings2.eqk())
        Me.ValueCombo.Sorted = True
    End Sub

    ''' <summary>
    ''' Six fixed choices for fields whose DataType is Strings2.eqd(), shown sorted.
    ''' </summary>
    Private Sub FillOptionValues()
        Me.ValueCombo.Items.Clear()
        Me.ValueCombo.Items.Add(Strings2.eqf())
        Me.ValueCombo.Items.Add(Strings2.eak())
        Me.ValueCombo.Items.Add(Strings2.dts())
        Me.ValueCombo.Items.Add(Strings2.dtu())
        Me.ValueCombo.Items.Add(Strings2.eqg())
        Me.ValueCombo.Items.Add(Strings2.dsr())
        Me.ValueCombo.Sorted = True
    End Sub

#Region "Form Event (s)"

    ''' <summary>
    ''' Both join buttons share this handler. The sender decides the relation text passed to
    ''' AddRule, and nothing is added unless ValidateInput passes.
    ''' </summary>
    Private Sub AddConditionButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles OrToFilterButton.Click, AndToFilterButton.Click

        If CBool(ValidateInput()) Then
            If sender Is Me.AndToFilterButton Then
                AddRule(Strings2.esf())
            ElseIf sender Is Me.OrToFilterButton Then
                AddRule(Strings2.esg())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Routes the bracket, delete and clear buttons. Each of them enables OK, since the rule list
    ''' may now differ from what was saved.
    ''' </summary>
    Private Sub RuleButtons_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles OpenBracketButton.Click, CloseBracketButton.Click, ClearAllButton.Click, DeleteRuleButton.Click, DeleteCloseBracketButton.Click, DeleteOpenBracketButton.Click

        If sender Is Me.OpenBracketButton Then
            AddOpenBracket(True)
        ElseIf sender Is Me.CloseBracketButton Then
            AddOpenBracket(False)
        ElseIf sender Is Me.DeleteOpenBracketButton Then
            RemoveOpenBracket(True)
        ElseIf sender Is Me.DeleteCloseBracketButton Then
            RemoveOpenBracket(False)
        ElseIf sender Is Me.DeleteRuleButton Then
            ClearRule()
        ElseIf sender Is Me.ClearAllButton Then
            ' Clear all skips ClearRule and sets the no-rule button state directly.
            Me.RulesList.Items.Clear()
            Me.AndToFilterButton.Text = Strings2.esh()
            Me.OrToFilterButton.Enabled = False
            EnableDisableControlsInRulePanel(False)
        End If

        Me.OkButton.Enabled = True
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires when the user picks an operator, not when code changes the
    ''' selection.
    ''' </summary>
    Private Sub OperatorCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles OperatorCombo.SelectionChangeCommitted

        EnableDisableColumnCondition()

    End Sub

    ''' <summary>
    ''' Sets the operator list and value controls for the picked field. The tests run in order: two
    ''' date-like names, then a name and two types with free entry, four names with compound
    ''' operators only, three types using the list-id operator, the Strings2.eqd() type, two names
    ''' with fixed choice lists, date-typed fields, and a text default. The first match wins, so a
    ''' field meeting two tests takes the earlier branch.
    ''' </summary>
    Private Sub FieldCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles FieldCombo.SelectionChangeCommitted

        Dim _Fields As FieldItem

        OkButton.Enabled = True
        AndToFilterButton.Enabled = True
        ' Or needs an existing rule to join to; And is allowed once a field is picked.
        OrToFilterButton.Enabled = RulesList.Items.Count > 0

        ' Set the Operator combo content according to the fields data type
        _Fields = DirectCast(FieldCombo.SelectedItem, FieldItem)

        If Not (_Fields Is Nothing) Then
            Dim fieldName As String = _Fields.DisplayName.ToLower()

            ' These two names get the boolean operator with the date picker. Choosing that
            ' operator then switches to the choice list in OperatorCombo_SelectedIndexChanged.
            If fieldName = Strings2.erp() OrElse fieldName = Strings2.erq() Then
                InitializeCondtions(False, True, False, True)
                Me.ValueText.Visible = False
                Me.ValueCombo.Visible = False
                Me.ValueDate.Visible = True
                Me.ValueLabel.Text = Strings2.err()
            ElseIf fieldName = Strings2.ers() OrElse _Fields.DataType = Strings2.ert() OrElse _Fields.DataType = Strings2.eru() Then
                InitializeCondtions(False, True, False, False)
                Me.ValueDate.Visible = False
                Me.ValueCombo.Visible = False
                Me.ValueText.Visible = True

                If fieldName = Strings2.ers() Then
                    Me.ValueLabel.Text = Strings2.erv()
                Else
                    Me.ValueLabel.Text = Strings2.err()
                End If

                Me.ValueText.Text = ""
            ElseIf fieldName = Strings2.erw() Or fieldName = Strings2.erx() Or fieldName = Strings2.ery() Or fieldName = Strings2.erz() Then
                InitializeCondtions(True, False, False, False)
                Me.ValueDate.Visible = False
                Me.ValueCombo.Visible = False
                Me.ValueText.Visible = True
            ElseIf _Fields.DataType = Strings2.esa() Or _Fields.DataType = Strings2.esb() Or _Fields.DataType = Strings2.esc() Then
                InitializeCondtions(False, False, True, False)
                Me.ValueDate.Visible = False
                Me.ValueCombo.Visible = False
                Me.ValueText.Visible = True
                Me.ValueLabel.Text = Strings2.err()
                Me.ValueText.Text = ""
            ElseIf _Fields.DataType = Strings2.eqd() Then
                InitializeCondtions(False, False, False, False)
                Me.ValueText.Visible = False
                Me.ValueCombo.Visible = True
                Me.ValueDate.Visible = False
                FillOptionValues()
            ElseIf fieldName = Strings2.esd() Then
                InitializeCondtions(False, False, False, False)
                Me.ValueText.Visible = False
                Me.ValueCombo.Visible = True
                Me.ValueDate.Visible = False
                FillListTemplateValues()
            ElseIf fieldName = Strings2.ese() Then
                InitializeCondtions(False, False, False, False)
                Me.ValueText.Visible = False
                Me.ValueCombo.Visible = True
                Me.ValueDate.Visible = False
                FillBaseTypeValues()
            ElseIf _Fields.DataType = Strings2.eqc() Then
                InitializeCondtions(False, True, False, False)
                Me.ValueDate.Visible = True
                Me.ValueCombo.Visible = False
                Me.ValueText.Visible = False
                Me.ValueText.Text = ""
            Else
                InitializeCondtions(True, False, False, False)
                Me.ValueDate.Visible = False
                Me.ValueCombo.Visible = False
                Me.ValueText.Visible = True
                Me.ValueLabel.Text = Strings2.err()
                Me.ValueText.Text = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adjusts the value controls when the operator changes. The boolean operator loads ten choices
    ''' into ValueCombo, each handled by AddRule's Strings2.epp() branch. Two field texts keep
    ''' ValueCombo and select its first entry. Otherwise the field's DataType chooses date, choice
    ''' or text entry. Setting SelectedIndex to 0 on an empty ValueCombo throws, and the Catch logs
    ''' it.
    ''' </summary>
    Private Sub OperatorCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles OperatorCombo.SelectedIndexChanged
        Try
            If Me.OperatorCombo.Text = Strings2.epp() Then
                Me.ValueCombo.Items.Clear()
                Me.ValueCombo.Items.Add(Strings2.epq())
                Me.ValueCombo.Items.Add(Strings2.epr())
                Me.ValueCombo.Items.Add(Strings2.eps())
                Me.ValueCombo.Items.Add(Strings2.ept())
                Me.ValueCombo.Items.Add(Strings2.epu())
                Me.ValueCombo.Items.Add(Strings2.epv())
                Me.ValueCombo.Items.Add(Strings2.epw())
                Me.ValueCombo.Items.Add(Strings2.epx())
                Me.ValueCombo.Items.Add(Strings2.epy())
                Me.ValueCombo.Items.Add(Strings2.epz())
                Me.ValueCombo.Visible = True
                Me.ValueText.Visible = False
                Me.ValueDate.Visible = False
            ElseIf String.Equals(Me.FieldCombo.Text.Trim(), Strings2.eqa(), StringComparison.InvariantCultureIgnoreCase) Then
                Me.ValueCombo.Visible = True
                Me.ValueDate.Visible = False
                Me.ValueText.Visible = False
                Me.ValueCombo.SelectedIndex = 0
            ElseIf String.Equals(Me.FieldCombo.Text.Trim(), Strings2.eqb(), StringComparison.InvariantCultureIgnoreCase) Then
                Me.ValueCombo.Visible = True
                Me.ValueDate.Visible = False
                Me.ValueText.Visible = False
                Me.ValueCombo.SelectedIndex = 0
            Else
                Dim _Fields As FieldItem = DirectCast(Me.FieldCombo.SelectedItem, FieldItem)
                If _Fields IsNot Nothing Then
                    If _Fields.DataType = Strings2.eqc() Then
                        Me.ValueText.Visible = False
                        Me.ValueCombo.Visible = False
                        Me.ValueDate.Visible = True
                    ElseIf _Fields.DataType = Strings2.eqd() Then
                        Me.ValueText.Visible = False
                        Me.ValueCombo.Visible = True
                        Me.ValueDate.Visible = False
                        Me.ValueCombo.SelectedIndex = 0
                    Else
                        Me.ValueDate.Visible = False
                        Me.ValueCombo.Visible = False
                        Me.ValueText.Visible = True
                    End If
                End If
            End If
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.jpd(), Strings2.eqe(), ex.Message)
        End Try
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles OkButton.Click

        If Me.ValidateRules() Then
            SaveRules()
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Population runs on Shown rather than in the constructor, so callers can set FormTitle,
    ''' BannerText and ImportLabelText after construction. Both join buttons are then disabled until
    ''' a field is picked, overriding InitializeCustomMetadata, and OK starts enabled only when
    ''' saved rules exist.
    ''' </summary>
    Private Sub RuleEditorForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Me.Shown
        Me.PopulateForm()
        Me.OkButton.Enabled = RulesList.Items.Count > 0
        Me.AndToFilterButton.Enabled = False
        Me.OrToFilterButton.Enabled = False

    End Sub

    ''' <summary>
    ''' Opens FieldNamesForm with Document_Columns as its ExistingNames. On OK it rebuilds
    ''' FieldCombo so that newly defined user fields appear.
    ''' </summary>
    Private Sub AddFieldsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFieldsButton.Click
        Dim targetsearchForm As FieldNamesForm
        Dim ObjAddfields As New Pelvera.SharePoint.Remoting.UI.SearchRules
        targetsearchForm = New FieldNamesForm(CurrentTaskSettings)
        targetsearchForm.ExistingNames = Document_Columns
        If targetsearchForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            InitializeMetadataFields(CurrentTaskSettings)
        End If
        ' A form shown with ShowDialog is hidden rather than disposed when it closes, so it is
        ' disposed here.
        targetsearchForm.Dispose()

    End Sub

    ''' <summary>
    ''' A change to either radio button enables OK, because SaveRules stores MigrateIfRuleSatisfied
    ''' from this choice.
    ''' </summary>
    Private Sub ImportRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportRadioButton.CheckedChanged, DontImportRadioButton.CheckedChanged
        Me.OkButton.Enabled = True
    End Sub
#End Region

#End Region

#Region "Properties"
    ''' <summary>
    ''' Write-only; the value is applied when PopulateForm runs on Shown, so setting it later has no
    ''' visible effect.
    ''' </summary>
    Public WriteOnly Property FormTitle() As String
        Set(ByVal value As String)
            _FormTitle = value
        End Set
    End Property

    Public WriteOnly Property BannerText() As String
        Set(ByVal value As String)
            _BannerText = value
        End Set
    End Property

    Public WriteOnly Property ImportLabelText() As String
        Set(ByVal value As String)
            _ImportLabelText = value
        End Set
    End Property
#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Counts matches of c in s, restarting each search one character after the previous match, so
    ''' overlapping matches count. For example, s = "xyxx" with c = "x" finds 0, 2 and 3, then -1,
    ''' which returns 3. On an exception, such as s being Nothing, the error is logged and the
    ''' function returns 0, the default for an Integer function.
    ''' </summary>
    Public Function CountOccurrences(ByVal s As String, ByVal c As String) As Integer
        Try
            Dim i As Integer = 0
            Dim pos As Integer = -1
            Do
                pos = s.IndexOf(c, pos + 1)
                i = i + 1
            Loop Until pos = -1
            ' The loop counts one pass too many for the final search that returns -1; this takes
            ' it back.
            i = i - 1
            CountOccurrences = i
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.jpd(), Strings2.eue(), ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the form's Validate succeeds and CheckRule finds the markers
    ''' balanced. An unbalanced list shows the Strings2.eub() warning, while a failed Validate
    ''' returns False without a message.
    ''' </summary>
    Public Function ValidateRules() As Boolean
        Dim returnvalue As Boolean = False
        Try
            If Me.Validate() Then
                If CheckRule() Then
                    returnvalue = True
                Else
                    MessageBox.Show(Strings2.eub(), Strings2.euc(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    returnvalue = False
                End If
            Else
                returnvalue = False
            End If

        Catch ex As Exception
            returnvalue = False
            Logging.LogManager.GetLogger().WriteToLog(Strings2.jpd(), Strings2.eud(), ex.Message)
        End Try

        Return returnvalue
    End Function
#End Region

#Region "Readonly Methods"

    ''' <summary>
    ''' Runs through RulesList in order, adding up the Strings2.esk() and Strings2.epo() occurrences
    ''' in each InternalRule. It stops once the running close count exceeds the open count, since
    ''' balance cannot be restored after that. Every occurrence counts, including those inside field
    ''' keys and values, and display texts are ignored. For example, totals of 1 and 1 after the
    ''' last rule give True, while 0 and 1 after the first rule stop the loop and give False.
    ''' </summary>
    Private Function CheckRule() As Boolean
        Dim ruleCount As Integer = 0
        Dim ruleCount1 As Integer = 0
        Dim bFlag As Boolean = False
        Try
            For Each brule As RuleItem In Me.RulesList.Items
                ruleCount = ruleCount + CountOccurrences(brule.InternalRule, Strings2.esk())
                ruleCount1 = ruleCount1 + CountOccurrences(brule.InternalRule, Strings2.epo())
                If ruleCount1 > ruleCount Then
                    Exit For
                End If

            Next
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog(Strings2.jpd(), Strings2.euf(), ex.Message)

        Finally
            ' Runs even after an exception, so the result compares the counts reached before it.
            bFlag = (ruleCount = ruleCount1)
        End Try

        Return bFlag
    End Function

#End Region
End Class

End Namespace
