' Runs a dialog in which the user builds an ordered list of filter rules for documents or folders,
' each kept as a RuleInfo that pairs display text with internal expression text. The constructor
' fills the field combo from the task's file properties and metadata columns, loads the operators
' and copies in the caller's existing rules. The caller's property values are pushed into the
' radio buttons and level box when the form is shown. The add buttons validate the field, operator
' and value, then build both texts in AddFilterwith, which puts a connector before every rule but
' the first. The bracket buttons edit the selected rule's text in place, and OK checks that
' brackets balance before publishing RulesList.Items, ImportIfSatisfied, ApplyForAll and Level.
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports Pelvera.Windows.Application.Text.StringFormat
Imports Pelvera.Dockit.Importing.Views.Types
Imports Pelvera.DMS
Imports Pelvera.DMS.Controls
Imports System.Collections.ObjectModel
Imports Pelvera.Dockit.Importing.Model
Imports Pelvera.Dockit.Importing
Imports Pelvera.XPlica.Exporting
Imports System.Web

Namespace Pelvera.Dockit.UIManagement.Dialogs
Public Class ImportConditionDialog
    ''' <summary>
    ''' Set once by the constructor before LoadFields runs. It picks the file property list, the
    ''' dialog title and banner, and whether OK checks the level box.
    ''' </summary>
    Private _isFolderRule As Boolean = False
    ''' <summary>
    ''' Group names shown in the field combo. Validate, AddFilterwith and the selection handlers
    ''' compare GroupingColumns.Group against these to tell file properties from metadata columns.
    ''' </summary>
    Private Const FILE_PROPERTIES As String = "File Properties"
    Private Const METADATA_FILE As String = "Metadata File"
    Private _MetadataColumns As New List(Of String)
    Private _FileProperties As New List(Of String)
    ''' <summary>
    ''' Filled only for document rules. Validate uses it to demand an integer value for these file
    ''' properties unless the operator is an empty test.
    ''' </summary>
    Private _numericFields As New List(Of String)
    ''' <summary>
    ''' Bound to the field combo. Each item's Value is its own index in this collection, as set by
    ''' SetGroupingColumns.
    ''' </summary>
    Private _columnCollection As New ObservableCollection(Of GroupingColumns)
    Private _ImportIfSatisfied As Boolean
    ''' <summary>
    ''' Holds the caller's rules only during construction, then holds RulesList.Items once OK
    ''' succeeds.
    ''' </summary>
    Private _rules As ListBox.ObjectCollection
    ''' <summary>
    ''' Defaults to True, so the Shown handler checks the all-folders button unless the caller
    ''' changes it.
    ''' </summary>
    Private _ApplyForAll As Boolean = True
    Private _level As Integer = 1
    ''' <summary>
    ''' Lower-case names matched against lowercased field text to decide when the date picker is
    ''' shown and when a value is rewritten as a date.
    ''' </summary>
    Private dateFields As List(Of String) = New List(Of String) From {"created", "modified", "u_fromdate", "u_todate", "effectivedate", "publisheddate", "expirationdate"}
    Private _metadataRuleSettings As MetadataRuleSettings
    Private _folderMetadataRuleSettings As FolderMetadataRuleSettings

    ''' <summary>
    ''' Order matters here: the folder flag must be set before LoadFields reads it, and _rules must
    ''' be set before LoadRules copies from it. The panel with import and level options appears only
    ''' for folder rules in tasks other than NODEFILTERTASK.
    ''' </summary>
    Public Sub New(ByVal settings As Pelvera.Dockit.Importing.Model.TaskSettings, ByVal rules As ListBox.ObjectCollection, ByVal isFolderRule As Boolean)

        'This call is required by the designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me._isFolderRule = isFolderRule
        _rules = rules
        LoadFields(settings)
        LoadOperators()
        LoadRules()

        If isFolderRule Then
            Me.Text = "Apply Rules for Folder(s)"
            Me.BannerLabel.Text = "Select the metadata field, value, operator and then click on the ADD RULE button to add a new rule."
            If settings.TaskType <> NODEFILTERTASK Then
                Me.PanelApplyCondition.Visible = True
            Else
                Me.PanelApplyCondition.Visible = False
            End If
        Else
            Me.Text = "Apply Rules for Document(s)"
            Me.BannerLabel.Text = Strings.APPLY_IMPORT_CONDITION_RULES_TOOLTIP
            Me.PanelApplyCondition.Visible = False
        End If
        ' From here Rules returns Nothing until OK assigns the list box items, so a caller that
        ' reads Rules after Cancel gets Nothing.
        _rules = Nothing
    End Sub

    ''' <summary>
    ''' Disables all filter opetations buttons
    ''' </summary>
    ''' <param name="enabled"></param>
    ''' <remarks></remarks>
    Private Sub InvalidateFilterOperators(Optional ByVal enabled As Boolean = True)
        ' Called with False whenever the list is empty, since there is no rule to bracket, delete
        ' or clear, and with True once any rule exists.
        OpenBracketButton.Enabled = enabled
        CloseBracketButton.Enabled = enabled
        DeleteOpenBracketButton.Enabled = enabled
        DeleteCloseBracketButton.Enabled = enabled
        DeleteRuleButton.Enabled = enabled
        ClearAllButton.Enabled = enabled
    End Sub

    ''' <summary>
    ''' Disables all filter contents group
    ''' </summary>
    ''' <param name="enabled"></param>
    ''' <remarks></remarks>
    Private Sub InvalidateImportConditions(Optional ByVal enabled As Boolean = True)
        RulesPanel.Enabled = enabled
    End Sub

    ''' <summary>
    ''' Disables value text box based search criteria
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InvalidateValueText()
        ' Empty tests take no operand, so both value inputs are disabled for them; any other
        ' operator text, including none, enables them.
        Dim enabled As Boolean = (OperatorCombo.Text <> Strings.IS_EMPTY AndAlso OperatorCombo.Text <> Strings.IS_NOT_EMPTY)
        ValueText.Enabled = enabled
        ValueDate.Enabled = enabled
    End Sub

    ''' <summary>
    ''' Loads all the available fields to the available list
    ''' </summary>
    ''' <param name="settings"></param>
    ''' <remarks></remarks>
    Private Sub LoadFields(ByVal settings As TaskSettings)

        ' Metadata columns are offered only when a metadata file is mapped and its table is
        ' loaded; otherwise the Metadata File group stays empty.
        If settings.MappingMetadata.MetadataFile <> "" Then
            If settings.MetadataTable IsNot Nothing Then
                For Each Column As DataColumn In settings.MetadataTable.Columns
                    _MetadataColumns.Add(Column.ColumnName)
                Next
            End If

        End If

        ' For NODEFILTERTASK no file properties are loaded, so the combo lists only metadata
        ' columns besides the blank entry.
        If settings.TaskType <> NODEFILTERTASK Then
            'loading file properties
            If Me._isFolderRule Then
                ' Folder rules get a short property list and no numeric fields, so Validate never
                ' checks integer input for them.
                _FileProperties.AddRange(New String() {Strings.FileProperty_FileSize, Strings.FileProperty_Name_Column, Strings.FileProperty_Path_Column, Strings.FileProperty_FileTitle})
            Else
                _FileProperties.AddRange(New String() {Strings.FileProperty_Directory_Column, Strings.FileProperty_Extension_Column, Strings.LOCALPATH, Strings.UNCPATH, Strings.SERVER_URL, Strings.FileProperty_Versioning, Strings.FileProperty_Creation_Column, Strings.FileProperty_Modified_Column, _
                                               Strings.MajorVersion_Column, Strings.MINORVERSION, Strings.CHECKEDOUTUSERID, Strings.FileProperty_Hash_Column, _
                                               Strings.FileProperty_FileSize, Strings.FileProperty_Name_Column, Strings.TITLE, Strings.Crawled, Strings.PARENTID, Strings.CREATOR, Strings.CREATORID, Strings.AUTHOR, Strings.AUTHORID, _
                                               Strings.OWNERID, Strings.CHECKEDOUTID, Strings.COMPANYID, Strings.CREATED, Strings.MODIFIER, Strings.MODIFIED, Strings.INFORMATIONOWNER, Strings.MimeType_Column, Strings.CHECKEDOUTDATE, _
                                               Strings.BIRTHLOCATIONID, Strings.URL, Strings.MIMEID, Strings.FileId_Column, Strings.ViewURL, Strings.VERSIONCOMMENT, Strings.ID})
                ' These properties must get an integer value in Validate, and AddFilterwith writes
                ' the same set of names without quotes.
                _numericFields.AddRange(New String() {Strings.ID, Strings.MajorVersion_Column, Strings.MINORVERSION, Strings.CHECKEDOUTUSERID, Strings.PARENTID, Strings.CREATORID, Strings.AUTHORID, Strings.OWNERID, Strings.CHECKEDOUTID, Strings.COMPANYID, Strings.INFORMATIONOWNER, Strings.BIRTHLOCATIONID, Strings.MIMEID})
            End If

        End If
        ' Runs last so the combo is rebuilt from both lists just filled.
        GroupingComboInitialization()
    End Sub

    ''' <summary>
    ''' Rebuilds the field combo's data: a blank entry, then file properties, then metadata columns,
    ''' each tagged with the group name that the combo's GroupMember reads.
    ''' </summary>
    Private Function GroupingComboInitialization()
        Try
            ' Clearing first keeps the Value numbering starting at zero if this runs again.
            _columnCollection.Clear()
            ' The blank entry lets the combo show no field. Validate rejects it because its text
            ' trims to empty.
            _columnCollection.Add(SetGroupingColumns("", ""))

            For Each Property_ As String In _FileProperties
                _columnCollection.Add(SetGroupingColumns(FILE_PROPERTIES, Property_))
            Next

            For Each Column As String In _MetadataColumns
                _columnCollection.Add(SetGroupingColumns(METADATA_FILE, Column))
            Next

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.ERROR_IMPORT_EXPORT_LOG, Strings.ERROR_GETTING_COLUMN_IN_IMPORTCONDITION, ex.Message)
        End Try
        ' The binding is set outside the Try, so the combo is bound to whatever entries were added
        ' even if filling failed part way.
        gcbFieldcombo.ValueMember = Strings.TargetColumn
        gcbFieldcombo.DisplayMember = Strings.DISPLAY_MEMBER
        gcbFieldcombo.GroupMember = Strings.COMBO_SOURCE_GROUP
        gcbFieldcombo.DataSource = New BindingSource(_columnCollection, String.Empty)

    End Function

    Private Function SetGroupingColumns(ByVal group As String, ByVal value As String) As GroupingColumns
        Dim GroupingColumn As New GroupingColumns
        GroupingColumn.Display = value
        GroupingColumn.Group = group
        ' Count is read before the caller adds the item, so Value equals the item's index. The
        ' blank entry gets 0 and the first file property gets 1; with four file properties, the
        ' first metadata column gets 5.
        GroupingColumn.Value = _columnCollection.Count
        Return GroupingColumn
    End Function

    ''' <summary>
    ''' Loads all the available operators
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadOperators(Optional ByVal isLikeRequired As Boolean = True)

        ' Clearing drops any current selection, so after a field change the user must pick an
        ' operator again.
        OperatorCombo.Items.Clear()
        OperatorCombo.Items.Add(Strings.IS_EQUAL_TO)
        OperatorCombo.Items.Add(Strings.IS_NOT_EQUAL_TO)
        OperatorCombo.Items.Add(Strings.IS_GREATER_THAN)
        OperatorCombo.Items.Add(Strings.IS_LESSER_THAN)
        OperatorCombo.Items.Add(Strings.IS_GREATER_THAN_OR_EQUAL_TO)
        OperatorCombo.Items.Add(Strings.IS_LESSER_THAN_OR_EQUAL_TO)
        ' Date, partition path and listed numeric fields pass False, which leaves out the five
        ' pattern operators, so pattern matching is offered only for other fields.
        If isLikeRequired Then
            OperatorCombo.Items.Add(Strings.CONTAINS_FOLLOWING)
            OperatorCombo.Items.Add(Strings.BEGIN_WITH)
            OperatorCombo.Items.Add(Strings.ENDS_WITH)
            OperatorCombo.Items.Add(Strings.DOESNOT_BEGINWITH)
            OperatorCombo.Items.Add(Strings.DOESNOT_ENDSWITH)
        End If
        OperatorCombo.Items.Add(Strings.IS_EMPTY)
        OperatorCombo.Items.Add(Strings.IS_NOT_EMPTY)

    End Sub

    ''' <summary>
    ''' Loads all the rules
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadRules()
        'Load the already available rules
        RulesList.Items.Clear()
        ' With no rules, the Or button and the bracket buttons are disabled, and the And button
        ' keeps its designer text.
        If _rules.Count = 0 Then
            'Disable or remove filter contents group 
            OrToFilterButton.Enabled = False
            InvalidateFilterOperators(False)
        Else
            Dim count As Integer = 0
            ' Leading rules whose internal text equals FILE_NOT_IMPORTED, ignoring case, are
            ' skipped. Because count grows only when a rule is added, every such rule before the
            ' first kept one is dropped and later ones are kept. Example: FILE_NOT_IMPORTED, A,
            ' FILE_NOT_IMPORTED loads as A, FILE_NOT_IMPORTED.
            For Each conditionRule As RuleInfo In _rules
                If count = 0 AndAlso String.Equals(conditionRule.InternalRule, Strings.FILE_NOT_IMPORTED, StringComparison.InvariantCultureIgnoreCase) Then
                Else
                    RulesList.Items.Add(conditionRule)
                    count += 1
                End If
            Next

            ' Once a rule exists, the add button reads as an And button and Or becomes available,
            ' the same state AddFilterwith leaves.
            AndToFilterButton.Text = Strings.AND_CONDITION
            OrToFilterButton.Enabled = True
            InvalidateFilterOperators(True)
        End If
    End Sub

    ''' <summary>
    ''' Determine whether or not given import condition is to be applied for all case or not 
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ApplyForAll() As Boolean
        Get
            Return _ApplyForAll
        End Get
        Set(ByVal value As Boolean)
            _ApplyForAll = value
        End Set
    End Property

    ''' <summary>
    ''' Level indicates the sub folders levels the rule it to be applied, 
    ''' by default it has value 1, it mean only sub folders are examined 
    ''' if user sepcify value 2 then sub folders and their sub folders are also 
    ''' get examined for the rule
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Level() As Integer
        Get
            ' Read by the Shown handler into the level box. OK writes it back; for selected
            ' folders this happens only after a positive integer check.
            Return _level
        End Get
        Set(ByVal value As Integer)
            _level = value
        End Set
    End Property

    ''' <summary>
    ''' Whether to import the specified folder or not based on satisfaction of rule
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ImportIfSatisfied() As Boolean
        Get
            ' Defaults to False, so unless the caller sets it, the Shown handler checks the
            ' don't-import button.
            Return _ImportIfSatisfied
        End Get

        Set(ByVal Value As Boolean)
            _ImportIfSatisfied = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the rule specified by the user
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Rules() As ListBox.ObjectCollection
        Get
            ' Nothing after construction until OK succeeds; then it is the list box's own item
            ' collection.
            Return _rules
        End Get

        Set(ByVal value As ListBox.ObjectCollection)
            _rules = value
        End Set

    End Property

#Region "Control Events"

    ''' <summary>
    ''' Handles click event of AndToFilterButton and OrToFilterButton controls
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FilterButtonAction(ByVal sender As Object, ByVal e As System.EventArgs) Handles AndToFilterButton.Click, OrToFilterButton.Click
        ' Calls the dialog's own Validate function, so a rule is added only when a field and an
        ' operator are chosen and any required integer value parses.
        If Me.Validate Then
            If sender Is AndToFilterButton Then
                AddFilterwith(Strings.ANDOp)
            ElseIf sender Is OrToFilterButton Then
                AddFilterwith(Strings.OROp)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Handless click event of OpenBracketButton, CloseBracketButton, DeleteOpenBracketButton
    ''' DeleteCloseBracketButton, DeleteRuleButton and ClearAll  controls
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BracketButtonAction(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenBracketButton.Click, CloseBracketButton.Click, DeleteOpenBracketButton.Click, DeleteCloseBracketButton.Click, DeleteRuleButton.Click, ClearAllButton.Click
        ' One handler serves six buttons, and the sender picks the action.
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
            ' Clear all returns the controls to the same empty-list state that RemoveSelectedItem
            ' uses.
            RulesList.Items.Clear()
            AndToFilterButton.Text = Strings.ADD_CONDITION

            OrToFilterButton.Enabled = False
            InvalidateFilterOperators(False)
        End If
    End Sub

    ''' <summary>
    ''' Validates criterias, every add criteria methods call check with this method
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidateCriteria() As Boolean
        Dim rule As RuleInfo
        Dim openCount As Integer = 0
        Dim closeCount As Integer = 0
        Dim isValid As Boolean = True

        Try
            ' Counts brackets cumulatively in list order. Once closers outnumber openers the loop
            ' stops, and since the totals then differ, the result is False. Example: rules "(a"
            ' then "b)" give 1 and 1, which is valid; rules "a)" then "(b" stop after the first
            ' with 0 open and 1 close, which is invalid.
            If Not RulesList.Items Is Nothing AndAlso RulesList.Items.Count > 0 Then
                For Each rule In RulesList.Items
                    ' Occurrence is applied to the whole internal text, so brackets from any part
                    ' of the rule count, including the close bracket that FieldInfo.ToString
                    ' appends.
                    openCount += RuleBase.Occurrence(rule.InternalRule, Strings.Open_Bracket)
                    closeCount += RuleBase.Occurrence(rule.InternalRule, Strings.Close_Bracket)

                    If closeCount > openCount Then
                        Exit For
                    End If
                Next
                ' An empty list skips the loop and stays valid.
                isValid = (openCount = closeCount)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.ERROR_IMPORT_EXPORT_LOG, Strings.ERROR_VALIDATING_CRITERIA, ex.Message)
            ' Any failure while counting blocks OK, since the caller then shows the filter rules
            ' alert.
            isValid = False
        End Try

        Return isValid
    End Function

#End Region

#Region "Utility Functions"

    ''' <summary>
    ''' Validate the Filter criteria,
    ''' For example Field should value other than DEFAULT 
    ''' Operator shoud be selected,
    ''' Value should provided in valid format
    ''' </summary>
    ''' <returns>True if Dialog should be maintained or close else returns false</returns>
    ''' <remarks></remarks>
    Private Function Validate() As Boolean
        ' Column is Nothing when no item is selected, and the numeric check below is then skipped.
        Dim Column As GroupingColumns = Nothing
        Dim numericValue As Integer = 0
        Dim blnResult As Boolean = False

        Try
            Column = CType(gcbFieldcombo.SelectedItem, GroupingColumns)

            ' Checks run in order: field, then operator, then integer value for numeric file
            ' properties. The first failure shows a message and returns False.
            If gcbFieldcombo.Text.Trim() = String.Empty Then
                MessageBox.Show(Strings.FIELD_IS_REQUIRED, Strings.ImportCondition_FormTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If gcbFieldcombo.CanFocus Then
                    gcbFieldcombo.Focus()
                End If

                ErrorProvider1.Clear()
                blnResult = False

            ElseIf OperatorCombo.Text.Trim = String.Empty Then
                MessageBox.Show(Strings.OPERATOR_IS_REQUIRED, Strings.ImportCondition_FormTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If OperatorCombo.CanFocus Then
                    OperatorCombo.Focus()
                End If

                ErrorProvider1.Clear()
                blnResult = False

            ElseIf Not (Column Is Nothing) AndAlso Column.Group = FILE_PROPERTIES AndAlso Me._numericFields.Contains(Column.Display) Then
                ' Empty tests ignore the value box, so its contents are not parsed. Example: an ID
                ' field with IS_EMPTY and the text "abc" passes, while IS_EQUAL_TO with "abc"
                ' fails.
                If OperatorCombo.Text.Trim() = Strings.IS_EMPTY Or OperatorCombo.Text.Trim() = Strings.IS_NOT_EMPTY Then
                    blnResult = True
                ElseIf Not Integer.TryParse(ValueText.Text, numericValue) Then
                    MessageBox.Show(Strings.ERRORMSG_ENTERINVALIDSIZE, Strings.ImportCondition_FormTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    blnResult = False
                Else
                    blnResult = True
                End If
            Else
                blnResult = True
            End If
        Catch exp As Exception
            blnResult = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.ERROR_IMPORT_EXPORT_LOG, Strings.ERROR_VALIDATING_FILETER_CRITERIA, exp.Message)
        Finally
            Column = Nothing
        End Try

        Return blnResult
    End Function

#Region "Filter Buttons "

    ''' <summary>
    ''' Adds filter criteria based on the And-Or operator
    ''' </summary>
    ''' <param name="strAndOr"></param>
    ''' <remarks></remarks>
    Private Sub AddFilterwith(ByVal strAndOr As String)
        Dim Displayrule As String
        Dim Internalrule As String
        Dim groupName As String = String.Empty
        Try
            'Select the fields  
            strAndOr = IIf(RulesList.Items.Count > 0, strAndOr, "")
            Dim Column As GroupingColumns = CType(gcbFieldcombo.SelectedItem, GroupingColumns)
            ' The group text maps to the category that FieldInfo.ToString writes after the field
            ' name; any other group leaves the category empty.
            If Not Column Is Nothing Then
                If Column.Group = FILE_PROPERTIES Then
                    groupName = FILEPROPERTIESGROUP
                ElseIf Column.Group = METADATA_FILE Then
                    groupName = METADATA_FILE
                End If
            End If
            Dim fieldItem As New FieldInfo(Column.Display, groupName)
            Dim ValueString As String
            ' The value comes from whichever input the operator and field handlers left visible.
            ' The date picker's text is used as shown.
            If ValueText.Visible Then
                ValueString = ValueText.Text
            Else
                ValueString = ValueDate.Text
            End If

            ' Each branch builds two texts: an internal one in query form, and a display one that
            ' repeats the operator words and quotes the raw value.
            If OperatorCombo.Text = Strings.IS_EMPTY OrElse OperatorCombo.Text = Strings.IS_NOT_EMPTY Then

                ' Empty tests carry no value, so the display text and the internal text are
                ' identical.
                Internalrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.SpaceBeforeOperator & OperatorCombo.Text
                Displayrule = Internalrule

            ElseIf (OperatorCombo.Text = Strings.BEGIN_WITH) Then

                ' Pattern operators escape wildcards in the user's value before the wildcard
                ' character is added, so the value matches literally. Begins-with puts the
                ' wildcard after the value, ends-with before it, and contains on both sides.
                Internalrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString & Strings.SpaceLike & Quotes(SqlText.EscapeWildcardUnquoted(ValueString) & Strings.WADCARDCHARACTER)
                Displayrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.SpaceBeforeOperator & OperatorCombo.Text & Strings.Space & Quotes(ValueString)

            ElseIf (OperatorCombo.Text = Strings.ENDS_WITH) Then

                Internalrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString & Strings.SpaceLike & Quotes(Strings.WADCARDCHARACTER & SqlText.EscapeWildcardUnquoted(ValueString))
                Displayrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.SpaceBeforeOperator & OperatorCombo.Text & Strings.Space & Quotes(ValueString)

            ElseIf (OperatorCombo.Text = Strings.DOESNOT_BEGINWITH) Then

                ' Negated patterns use the same wildcard placement, with SpaceNotLike in place of
                ' SpaceLike.
                Internalrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString & Strings.SpaceNotLike & Quotes(SqlText.EscapeWildcardUnquoted(ValueString) & Strings.WADCARDCHARACTER)
                Displayrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.SpaceBeforeOperator & OperatorCombo.Text & Strings.Space & Quotes(ValueString)

            ElseIf (OperatorCombo.Text = Strings.DOESNOT_ENDSWITH) Then

                Internalrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString & Strings.SpaceNotLike & Quotes(Strings.WADCARDCHARACTER & SqlText.EscapeWildcardUnquoted(ValueString))
                Displayrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.SpaceBeforeOperator & OperatorCombo.Text & Strings.Space & Quotes(ValueString)

            ElseIf (OperatorCombo.Text = Strings.CONTAINS_FOLLOWING) Then

                Internalrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString & Strings.SpaceLike & Quotes(Strings.WADCARDCHARACTER & SqlText.EscapeWildcardUnquoted(ValueString) & Strings.WADCARDCHARACTER)
                Displayrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.SpaceBeforeOperator & OperatorCombo.Text & Strings.Space & Quotes(ValueString)

            ElseIf OperatorCombo.Text = Strings.IS Then
                If ValueCombo.Text = Strings.NULL Or ValueCombo.Text = Strings.Boolean.TRUE Or ValueCombo.Text = Strings.Boolean.NO Or ValueCombo.Text = Strings.NOT Or ValueCombo.Text = Strings.Boolean.FALSE Or ValueCombo.Text = Strings.Boolean.YES Then
                    Internalrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.IsEqual & ValueCombo.Text
                    Displayrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.DisplayIsEqualStart & ValueCombo.Text & Strings.DisplayIsEqualEnd
                ElseIf ValueCombo.Text = Strings.RANGE Then
                    Internalrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.SpaceIs
                    Displayrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.DisplayIsNot & ValueCombo.Text
                ElseIf ValueCombo.Text = Strings.FOR_YES Or ValueCombo.Text = Strings.FOR Then
                    Internalrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.IsFor & ValueCombo.Text
                    Displayrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.DisplayIsEqualStart & ValueCombo.Text & Strings.DisplayIsEqualEnd
                ElseIf ValueCombo.Text = Strings.NOT_FOR Then
                    Internalrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.SpaceIsNOT
                    Displayrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.DisplayIsNot & ValueCombo.Text
                End If
            Else
                Dim dateValue As Date = Date.MinValue
                ' Any value that parses as a date is stored in the internal rule in the
                ' DateFormatString_yyyyMMdd format, while the display keeps what the user typed.
                ' This test runs before the field-name test below and applies only to date fields.
                If dateFields.Contains(fieldItem.FieldName.ToLower) AndAlso Date.TryParse(ValueString, dateValue) Then
                    Internalrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.SpaceBeforeOperator & OperatorCombo.Text & Strings.SpaceQuote & dateValue.ToString(Strings.DateFormatString_yyyyMMdd) & Strings.Quote_Character
                    Displayrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.SpaceBeforeOperator & OperatorCombo.Text & Strings.SpaceQuote & ValueString & Strings.Quote_Character
                ElseIf fieldItem.FieldName = Strings.ID _
                   Or fieldItem.FieldName = Strings.MajorVersion_Column _
                   Or fieldItem.FieldName = Strings.MINORVERSION _
                   Or fieldItem.FieldName = Strings.CHECKEDOUTUSERID _
                   Or fieldItem.FieldName = Strings.PARENTID _
                   Or fieldItem.FieldName = Strings.CREATORID _
                   Or fieldItem.FieldName = Strings.AUTHORID _
                   Or fieldItem.FieldName = Strings.OWNERID _
                   Or fieldItem.FieldName = Strings.CHECKEDOUTID _
                   Or fieldItem.FieldName = Strings.COMPANYID _
                   Or fieldItem.FieldName = Strings.INFORMATIONOWNER _
                   Or fieldItem.FieldName = Strings.BIRTHLOCATIONID _
                   Or fieldItem.FieldName = Strings.MIMEID _
                      Then
                    ' These fields are written without quotes; for file properties, Validate has
                    ' already required an integer.
                    Internalrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.SpaceBeforeOperator & OperatorCombo.Text & Strings.Space & ValueString
                    Displayrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.SpaceBeforeOperator & OperatorCombo.Text & Strings.Space & ValueString
                Else
                    ' Every other value is quoted in both texts.
                    Internalrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.SpaceBeforeOperator & OperatorCombo.Text & Strings.Space & Quotes(ValueString)
                    Displayrule = strAndOr & Strings.SpaceBeforeField & fieldItem.ToString() & Strings.SpaceBeforeOperator & OperatorCombo.Text & Strings.Space & Quotes(ValueString)
                End If
            End If

            'Add items
            Dim newRule As New RuleInfo(Displayrule, Internalrule)
            ' Rules are appended at the end, so list order is the order of the expression.
            RulesList.Items.Add(newRule)

            AndToFilterButton.Text = Strings.AND_CONDITION
            OrToFilterButton.Enabled = True

        Catch exp As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.ERROR_IMPORT_EXPORT_LOG, Strings.Error_Add_Filter_operator, exp.Message)
        Finally
            ' This runs in Finally, so the bracket and delete buttons are enabled after every add
            ' attempt.
            InvalidateFilterOperators(True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds open and close bracket to the current List of filter criteria
    ''' </summary>
    ''' <param name="operateLeftParan"></param>
    ''' <remarks></remarks>
    Private Sub AddLeftRightParan(ByVal operateLeftParan As Boolean)
        Try
            ' Acts on the selected rule only; with no selection, nothing changes.
            Dim i As Integer = RulesList.SelectedIndex

            If (RulesList.Items.Count > 0) And (i >= 0) Then
                Dim item As RuleInfo = CType(RulesList.Items.Item(i), RuleInfo)
                Dim displayRule As String = item.DisplayRule
                Dim internalRule As String = item.InternalRule

                If operateLeftParan = True Then
                    ' The first rule has no connector, so its bracket goes at the very start.
                    ' Later rules keep their first four characters, the connector prefix from
                    ' AddFilterwith, and the bracket goes after them. Example: internal text
                    ' "XXXXfield" becomes "XXXX" plus an open bracket plus "field".
                    If i = 0 Then
                        displayRule = Strings.Open_Bracket & displayRule
                        internalRule = Strings.Open_Bracket & internalRule
                    Else
                        displayRule = displayRule.Substring(0, 4) & Strings.Open_Bracket & displayRule.Substring(4)
                        internalRule = internalRule.Substring(0, 4) & Strings.Open_Bracket & internalRule.Substring(4)

                    End If
                Else
                    ' Close brackets are always appended at the end, after any value.
                    displayRule = displayRule & Strings.Close_Bracket
                    internalRule = internalRule & Strings.Close_Bracket

                End If

                ' Both texts change together so that display brackets and internal brackets stay
                ' in step.
                item.DisplayRule = displayRule
                item.InternalRule = internalRule
                ' Reassigning the item at the same index lets the list box show the changed text.
                RulesList.Items.Item(i) = item
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.ERROR_IMPORT_EXPORT_LOG, Strings.Error_While_Adding_LeftRightParaenthesis, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes open and close bracket to the current List of filter criteria
    ''' </summary>
    ''' <param name="operateLeftParan"></param>
    ''' <remarks></remarks>
    Private Sub RemoveLeftRightParan(ByVal operateLeftParan As Boolean)
        Try
            Dim i As Integer = RulesList.SelectedIndex

            If (RulesList.Items.Count > 0) And (i >= 0) Then
                Dim item As RuleInfo = CType(RulesList.Items.Item(i), RuleInfo)
                Dim displayRule As String = item.DisplayRule
                Dim internalRule As String = item.InternalRule

                If operateLeftParan = True Then
                    ' Removal mirrors the positions used by AddLeftRightParan: index zero for the
                    ' first rule, index four after the connector otherwise. Nothing is removed
                    ' when no open bracket sits at that position.
                    If i = 0 Then
                        If internalRule.StartsWith(Strings.Open_Bracket) Then
                            displayRule = displayRule.Substring(1)
                            internalRule = internalRule.Substring(1)
                        End If
                    Else
                        ' IndexOf with a count of 1 looks only at position four. Example: "XXXX"
                        ' plus an open bracket plus "a" becomes "XXXXa", while "XXXXa" followed by
                        ' an open bracket is left unchanged.
                        If internalRule.IndexOf(Strings.Open_Bracket, 4, 1) <> -1 Then
                            displayRule = displayRule.Substring(0, 4) & displayRule.Substring(5)
                            internalRule = internalRule.Substring(0, 4) & internalRule.Substring(5)
                        End If
                    End If
                Else
                    ' Only a trailing close bracket is removed, one per click.
                    If internalRule.EndsWith(Strings.Close_Bracket) Then
                        displayRule = displayRule.Substring(0, displayRule.Length - 1)
                        internalRule = internalRule.Substring(0, internalRule.Length - 1)
                    End If
                End If

                item.DisplayRule = displayRule
                item.InternalRule = internalRule
                RulesList.Items.Item(i) = item
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.ERROR_IMPORT_EXPORT_LOG, Strings.ERROR_WHILE_REMOVING_LEFTRIGHTPARENTHESIS, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the selected item from the list and based on the rule set all the remaining 
    ''' Rules will be updated
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RemoveSelectedItem()
        Try
            Dim i As Integer = RulesList.SelectedIndex

            ' With no selection nothing is removed, but the first-rule cleanup below still runs.
            If i <> -1 Then
                RulesList.Items.RemoveAt(i)
            End If

            If RulesList.Items.Count > 0 Then
                Dim firstRule As RuleInfo = CType(RulesList.Items.Item(0), RuleInfo)

                ' When the old first rule is removed, the new first rule still carries its
                ' connector. Cutting four characters from both texts keeps the expression from
                ' starting with a connector, and any open bracket after the connector then sits at
                ' index zero, where AddLeftRightParan puts brackets for the first rule.
                If firstRule.InternalRule.StartsWith(Strings.ANDOp) Then
                    firstRule.InternalRule = firstRule.InternalRule.Substring(4)
                    firstRule.DisplayRule = firstRule.DisplayRule.Substring(4)
                ElseIf firstRule.InternalRule.StartsWith(Strings.OROp) Then
                    firstRule.InternalRule = firstRule.InternalRule.Substring(4)
                    firstRule.DisplayRule = firstRule.DisplayRule.Substring(4)
                End If

                RulesList.Items.Item(0) = firstRule
                ' Selecting the first rule gives the bracket and delete buttons a known item to
                ' act on.
                RulesList.SelectedIndex = 0
                InvalidateFilterOperators()
            Else
                AndToFilterButton.Text = Strings.ADD_CONDITION
                OrToFilterButton.Enabled = False
                InvalidateFilterOperators(False)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.ERROR_IMPORT_EXPORT_LOG, Strings.ERROR_REMOVING_SELECTED_ITEMS, ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Handles selection changed committend event in operator combo 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OperatorCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperatorCombo.SelectionChangeCommitted
        'If Dialog already loaded with value for update operation
        'then enable the value, operators so that user can modify the values
        InvalidateValueText()
    End Sub

    ''' <summary>
    ''' Handles selected index changed event of the OperatorCombo Control
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OperatorCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OperatorCombo.SelectedIndexChanged
        ' Strings.IS switches to a fixed list of value words in ValueCombo, which AddFilterwith
        ' reads in its IS branch.
        If OperatorCombo.Text = Strings.IS Then
            ValueCombo.Items.Clear()
            ValueCombo.Visible = True
            ValueText.Visible = False
            ValueDate.Visible = False

            ValueCombo.Items.Add(Strings.NULL)
            ValueCombo.Items.Add(Strings.Boolean.FALSE)
            ValueCombo.Items.Add(Strings.Boolean.TRUE)
            ValueCombo.Items.Add(Strings.Boolean.NO)
            ValueCombo.Items.Add(Strings.Boolean.YES)
            ValueCombo.Items.Add(Strings.NOT)
            ValueCombo.Items.Add(Strings.FOR_YES)
            ValueCombo.Items.Add(Strings.FOR)
            ValueCombo.Items.Add(Strings.RANGE)
            ValueCombo.Items.Add(Strings.NOT_FOR)
        Else
            Dim selectedField As String = gcbFieldcombo.Text.ToLower
            Dim Columinfo As GroupingColumns = CType(gcbFieldcombo.SelectedItem, GroupingColumns)
            ' For file-property date fields the date picker is shown, and for everything else the
            ' text box is shown. ValueCombo is emptied in both cases.
            If Not Columinfo Is Nothing AndAlso Columinfo.Group = FILE_PROPERTIES AndAlso dateFields.Contains(Columinfo.Display.ToLower) Then
                ValueText.Visible = False
                ValueCombo.Visible = False
                ValueDate.Visible = True
            Else
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
            End If
            ValueCombo.Items.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Parses with Date.Parse inside a Try. On success it stores the short date text and sets
    ''' _isDate; on failure it keeps the original text and clears _isDate. The same flag is
    ''' returned.
    ''' </summary>
    Public Function IsDateValue(ByVal value As String) As Boolean
        Try
            Dim date1 As New Date
            date1 = Date.Parse(value)
            dateString = date1.ToShortDateString
            _isDate = True
        Catch ex As Exception
            _isDate = False
            dateString = value
        End Try
        Return _isDate
    End Function

#End Region

    Private _startDate As Date
    Private _endDate As Date
    Private _isDate As Boolean
    Private dateString As String
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        ' Folder rules limited to selected folders require a positive whole-number level before
        ' anything else. Setting DialogResult to None keeps the dialog open.
        If _isFolderRule AndAlso Me.SelectedFoldersRadioButton.Checked Then
            Dim Level As Integer
            If Not Integer.TryParse(Me.LevelTextBox.Text, Level) Then
                Me.DialogResult = DialogResult.None
                MessageBox.Show(Strings.LEVELALERT, Strings.LEVELTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.LevelTextBox.Focus()
                Return
            End If
            If Int32.MaxValue < Level OrElse Level <= 0 Then
                Me.DialogResult = DialogResult.None
                MessageBox.Show(Strings.LEVELALERT, Strings.LEVELTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.LevelTextBox.Focus()
                Return
            End If
            ' Properties are written only when brackets balance; otherwise they keep their earlier
            ' values and the dialog stays open.
            If ValidateCriteria() Then
                Me.DialogResult = DialogResult.OK
                Me._ImportIfSatisfied = ImportRadioButton.Checked
                Me._rules = RulesList.Items
                Me._ApplyForAll = Me.AllFoldersRadioButton.Checked
                ' The level text already parsed above, so this conversion succeeds.
                Me._level = CInt(Me.LevelTextBox.Text)
            Else
                Me.DialogResult = DialogResult.None
                MessageBox.Show(Strings.FILTER_RULES_ALERT, Strings.LEVELTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Else
            If ValidateCriteria() Then
                Me.DialogResult = DialogResult.OK
                Me._ImportIfSatisfied = ImportRadioButton.Checked
                Me._rules = RulesList.Items
                Me._ApplyForAll = Me.AllFoldersRadioButton.Checked
                Dim levelValue As Integer
                ' Here the level is optional: text that does not parse leaves Level at its earlier
                ' value.
                If Integer.TryParse(Me.LevelTextBox.Text, levelValue) Then
                    Me._level = levelValue
                End If
            Else
                Me.DialogResult = DialogResult.None
                MessageBox.Show(Strings.FILTER_RULES_ALERT, Strings.LEVELTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If

    End Sub

    Private Sub ImportConditionDialog_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' Pushes the caller's property values into the controls. Callers must set
        ' ImportIfSatisfied, ApplyForAll and Level before showing the form, since Shown is raised
        ' on first display.
        Me.ImportRadioButton.Checked = ImportIfSatisfied
        Me.DontImportRadioButton.Checked = Not ImportIfSatisfied
        Me.AllFoldersRadioButton.Checked = Me.ApplyForAll
        Me.SelectedFoldersRadioButton.Checked = Not Me.ApplyForAll
        ' Checking SelectedFoldersRadioButton raises CheckedChanged, which enables the level box
        ' to match.
        Me.LevelTextBox.Text = Me.Level.ToString
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        ' Closes without writing any property, so Rules stays Nothing.
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Handle the selection changed event of gcbFieldcombo control. 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub gcbFieldcombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles gcbFieldcombo.SelectionChangeCommitted
        Try
            ' Matching uses the lowercased combo text, so each list entry matches only when its
            ' own text is lower case. Only file properties are examined, so metadata columns
            ' always get the full operator list.
            Dim Fieldname As String = gcbFieldcombo.Text.ToLower
            Dim Columinfo As GroupingColumns = CType(gcbFieldcombo.SelectedItem, GroupingColumns)
            ' This local list decides the operators offered and is separate from _numericFields,
            ' which decides what Validate checks.
            Dim numericField As New List(Of String)(New String() {Strings.ID, Strings.MajorVersion_Column, Strings.MINORVERSION, Strings.CHECKEDOUTUSERID, Strings.InformationOwner_DisplayName_Column, Strings.CREATOR, Strings.MODIFIER, Strings.FileProperty_FileSize, Strings.PARENTID, Strings.FileId_Column, Strings.FileProperty_Versioning, Strings.CompanyId_Column})
            If Not Columinfo Is Nothing AndAlso Columinfo.Group = FILE_PROPERTIES AndAlso dateFields.Contains(Fieldname) Then
                ' Date fields lose the pattern operators and switch to the date picker.
                LoadOperators(False)
                ValueText.Visible = False
                ValueCombo.Visible = False
                ValueDate.Visible = True
                Label3.Text = Strings.LBLVALUE
            ElseIf Not Columinfo Is Nothing AndAlso Columinfo.Group = FILE_PROPERTIES AndAlso Fieldname = Strings.FileProperty_PartitionPath Then
                LoadOperators(False)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                Label3.Text = Strings.LBLENTERVALUE
                ' Each non-date branch clears the value box so that a value typed for the old
                ' field is not carried over.
                ValueText.Text = ""
            ElseIf Not Columinfo Is Nothing AndAlso Columinfo.Group = FILE_PROPERTIES AndAlso numericField.Contains(Fieldname) Then
                LoadOperators(False)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                Label3.Text = Strings.LBLVALUE
                ValueText.Text = ""
            Else
                ' Everything else, including every metadata column, gets the full operator list.
                LoadOperators(True)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                Label3.Text = Strings.LBLVALUE
                ValueText.Text = ""
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Strings.ERROR_IMPORT_EXPORT_LOG, Strings.ERROR_DISPLAYING_VALUECOMBO, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles ChekedChanged event of SelectedFoldersRadioButton. The Level TextBox will be enabled if SelectedFoldersRadioButton is checked. 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub SelectedFoldersRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectedFoldersRadioButton.CheckedChanged, AllFoldersRadioButton.CheckedChanged
        ' Handles both folder radio buttons, so the level box is enabled exactly while selected
        ' folders is checked.
        If Me.SelectedFoldersRadioButton.Checked Then
            Me.LevelTextBox.Enabled = True
        Else
            Me.LevelTextBox.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Handles TextChanged event of LevelTextBox
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LevelTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LevelTextBox.TextChanged
    End Sub

    Private Sub LevelTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles LevelTextBox.KeyPress
        ' Blocks keys other than digits and control keys such as Backspace, so typed input stays
        ' numeric.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets the value for LevelTextBox if AllFoldersRadioButton is checked
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AllFoldersRadioButton_Click(sender As Object, e As EventArgs) Handles AllFoldersRadioButton.Click
        If Me.AllFoldersRadioButton.Checked Then
            ' Writes the ALL_LEVEL text. OK takes it into Level only when it parses as an integer.
            Me.LevelTextBox.Text = Strings.ALL_LEVEL
        End If
    End Sub

    ''' <summary>
    ''' A field reference used when building rule text. ToString gives the field name, a comma, the
    ''' category and a close bracket, and that text is embedded in both the display rule and the
    ''' internal rule.
    ''' </summary>
    Private Class FieldInfo
        Public FieldName As String
        Public FieldCategory As String
        Public IsNumericField As Boolean = False
        ''' <summary>
        ''' AddFilterwith passes only a name and a category, so IsNumericField keeps its default of
        ''' False there.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal category As String, Optional ByVal isNumeric As Boolean = False)
            Me.FieldName = name
            Me.FieldCategory = category
            Me.IsNumericField = isNumeric
        End Sub

        Public Overrides Function ToString() As String
            Return Me.FieldName & Strings.Comma & Me.FieldCategory & Strings.Close_Bracket
        End Function
    End Class
End Class
End Namespace
