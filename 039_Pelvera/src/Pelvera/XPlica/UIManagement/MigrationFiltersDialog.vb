' A WinForms dialog that lets a user build an ordered list of migration filter conditions for one
' scope (web, list, folder or item, chosen by flags passed to the constructor) and write them back
' into a RulePair. When the form is shown, Load fills the field and operator combos and reads any
' stored rules and their import or skip choice into RulesList. Picking a field rebuilds the
' operator list and decides which value control is visible. The And and Or buttons validate those
' inputs and append a RuleInfo row holding a display string and an internal string built from the
' field, operator and value. Bracket and delete buttons edit the selected row's strings in place,
' and OK checks that the brackets balance before Save replaces the scope's rule collection with
' the rows in list order.
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.Windows.Application.Text
Imports Pelvera.XPlica
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.XPlica.Utils

Namespace Pelvera.XPlica.UIManagement
Public Class MigrationFiltersDialog
    ''' <summary>
    ''' One row of RulesList. DisplayRule is what the list box shows through ToString, and
    ''' InternalRule is the string Save writes into MigrationRules. Rows built from a user-defined
    ''' field keep an empty InternalRule and carry their condition in subRuleInfo instead. The
    ''' bracket and delete handlers change these objects in place and then put them back into the
    ''' list.
    ''' </summary>
    Private Class RuleInfo
        Public DisplayRule As String
        Public InternalRule As String
        Public RuleOperator As String
        Public FieldValue As String
        Public FieldType As String
        Public Relation As String
        ''' <summary>
        ''' Stays Nothing for rows built from plain rule strings. The folder and item branches of
        ''' Save turn a non-null value into MetadataSubRules on the saved rule, and
        ''' RemoveSelectedItem may clear its Relation when the row becomes the first one.
        ''' </summary>
        Public subRuleInfo As SubRuleDetail = Nothing
        Public Sub New(displayName As String, internalName As String)
            DisplayRule = displayName
            InternalRule = internalName
        End Sub
        ''' <summary>
        ''' Used by LoadRules when a stored rule already has sub-rules. It copies all six sub-rule
        ''' values so that a later Save can rebuild the same MetadataSubRules.
        ''' </summary>
        Public Sub New(displayName As String, internalName As String, subRules As MetadataSubRules)
            Me.DisplayRule = displayName
            Me.InternalRule = internalName
            ' The sub-rule values are copied into a new SubRuleDetail rather than keeping the
            ' MetadataSubRules object, so later edits to the row's Relation do not touch the
            ' loaded rule set.
            Me.subRuleInfo = New SubRuleDetail(subRules.DisplayName, subRules.InternalName, subRules.[Operator], subRules.Value, subRules.Type, subRules.Relation)
        End Sub
        ''' <summary>
        ''' Keeps the six values on the row and also builds a SubRuleDetail from the same arguments,
        ''' so subRuleInfo is set after this constructor runs.
        ''' </summary>
        Public Sub New(displayName As String, internalName As String, ruleOp As String, valueString As String, typeName As String, relationalOperator As String)
            DisplayRule = displayName
            InternalRule = internalName
            Me.RuleOperator = ruleOp
            Me.FieldValue = valueString
            Me.FieldType = typeName
            Me.Relation = relationalOperator
            Me.subRuleInfo = New SubRuleDetail(displayName, internalName, ruleOp, valueString, typeName, Me.Relation)
        End Sub
        ''' <summary>
        ''' The list box displays rows through ToString, so the shown text follows DisplayRule once
        ''' an edited row is reassigned into RulesList.Items.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.DisplayRule
        End Function
    End Class
    ''' <summary>
    ''' Plain holder for one sub-rule condition. AddFilterwith fills it for user-defined fields with
    ''' the field name, an empty internal name, the operator text, the entered value, the field type
    ''' and the connective for the row, which is empty for the first row.
    ''' </summary>
    Private Class SubRuleDetail
        Public DisplayName, InternalName, RuleOperator, Value, Type, Relation As String
        Public Sub New(displayText As String, internalText As String, ruleOp As String, valueString As String, typeName As String, relationalOperator As String)
            Me.DisplayName = displayText
            Me.InternalName = internalText
            Me.RuleOperator = ruleOp
            Me.Value = valueString
            Me.Type = typeName
            Me.Relation = relationalOperator
        End Sub
    End Class
    ''' <summary>
    ''' Records where a field in FieldCombo came from. LoadFields passes SharePointSystemFields for
    ''' the fixed fields and UserDefinedFields for the task's named fields. AddFilterwith checks for
    ''' UserDefinedFields to decide whether a sub-rule is needed.
    ''' </summary>
    Private Enum FieldComeFrom
        MetadataFile = 0
        SharePointSystemFields = 1
        UserDefinedFields = 2
    End Enum
    ''' <summary>
    ''' class where declare the field info , there are three type of field info available sharepoint metadata fields , sharepoint system files and user defined files 
    ''' </summary>
    ''' <remarks>ONLY nondefaultfields are come under the usedefined fields , other all not .</remarks>
    Private Class FieldInfo
        ''' <summary>
        ''' FieldName is the text shown in the combo. FieldCombo_SelectionChangeCommitted and
        ''' AddFilterwith also compare it against ColumnNames constants, sometimes after
        ''' lower-casing it.
        ''' </summary>
        Public FieldName As String
        Public FieldCategory As String

        ''' <summary>
        ''' Empty for user-defined fields. That empty value is what makes AddFilterwith store the
        ''' condition as a sub-rule instead of as an internal rule string.
        ''' </summary>
        Public FieldInternalName As String
        Public FieldType As String

        Public FieldFrom As FieldComeFrom = FieldComeFrom.MetadataFile
        Public Sub New(nameText As String, categoryText As String, internalFieldName As String, typeName As String, comeFrom As FieldComeFrom)
            Me.FieldName = nameText
            Me.FieldCategory = categoryText

            Me.FieldInternalName = internalFieldName
            Me.FieldType = typeName
            Me.FieldFrom = comeFrom
        End Sub
        ''' <summary>
        ''' Builds the field token used in display rules: name, VERTICAL_BAR, category and RBRACKET,
        ''' in that order. It is both the combo text and the field part of every DisplayRule.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.FieldName & ReplacedCharacters.VERTICAL_BAR & Me.FieldCategory & ReplacedCharacters.RBRACKET
        End Function
        ''' <summary>
        ''' Same layout as ToString but with FieldInternalName, giving the field token of
        ''' InternalRule. For user-defined fields the name part is empty, so only the separator, the
        ''' category and the closing bracket remain.
        ''' </summary>
        Public Function InternalName() As String
            Return Me.FieldInternalName & ReplacedCharacters.VERTICAL_BAR & Me.FieldCategory & ReplacedCharacters.RBRACKET
        End Function
    End Class
    ''' <summary>
    ''' LoadRules sets the settings object for the active scope, and Save writes
    ''' ApplyMigrationCondition and MigrateIfRuleSatisfied through it. Load must therefore run
    ''' before Save, or the write fails and the failure is only logged.
    ''' </summary>
    Private _webRuleSettings As WebRuleSettings
    Private _listRuleSettings As ListRuleSettings
    Private _folderRuleSettings As FolderRuleSettings

    Private _itemRuleSettings As ItemRuleSettings

    Private _metadataRules As List(Of MigrationRules)
    Private _startDate, _endDate As DateTime
    Private _isDate As Boolean
    Private dateString As String

    ''' <summary>
    ''' Despite the names, _taskSettings holds the RulePair passed as settings and _settings holds
    ''' the TaskSettings. LoadRules and Save use the RulePair, while LoadFields and AddFieldsDialog
    ''' use the TaskSettings.
    ''' </summary>
    Private _taskSettings As RulePair = Nothing
    Private _settings As TaskSettings = Nothing
    ''' <summary>
    ''' Scope flags from the constructor. LoadFields and the first stage of LoadRules test them in
    ''' web, list, folder, item order and act only on the first one that is set. Save and the second
    ''' stage of LoadRules handle every set flag independently.
    ''' </summary>
    Private _isWebCondition As Boolean = False
    Private _isListCondition As Boolean = False
    Private _isFolderCondition As Boolean = False
    Private _isItemCondition As Boolean = False

    ''' <summary>
    ''' System field names offered for folder or item scopes. The list is rebuilt on every
    ''' LoadFields call and passed to AddFieldsDialog as DefaultColumns. It stays empty for web and
    ''' list scopes.
    ''' </summary>
    Private _defaultFields As List(Of String) = Nothing

    ''' <summary>
    ''' Stored by the write-only properties and applied only in Load, so they must be set before the
    ''' form is shown.
    ''' </summary>
    Private _title, _bannerText, _footerText As String
    ''' <summary>
    ''' Only stores its arguments and toggles AddFieldsButton. No data is loaded until the Shown
    ''' event runs Load, by which time the caller can have set Title, BannerText and FooterText.
    ''' </summary>
    Public Sub New(taskSettings As TaskSettings, settings As RulePair, isListCondition As Boolean, isFolderCondition As Boolean, isItemCondition As Boolean, isWebCondition As Boolean)
        Me._title = String.Empty
        Me._bannerText = String.Empty
        Me._footerText = String.Empty
        Me.InitializeComponent()
        Me._taskSettings = settings
        Me._settings = taskSettings

        Me._isListCondition = isListCondition
        Me._isFolderCondition = isFolderCondition

        Me._isItemCondition = isItemCondition
        Me._isWebCondition = isWebCondition

        ' Extra fields can be added only for folder and item scopes, which are also the scopes
        ' where LoadFields lists user-defined fields. Example: with isListCondition True and
        ' isWebCondition False, Not (True Or False) gives False and the button is hidden.
        Me.AddFieldsButton.Visible = Not (isListCondition Or isWebCondition)

    End Sub
    ''' <summary>
    ''' Runs from the Shown handler. It applies the captions first, then builds the field list.
    ''' LoadOperators reads FieldCombo.Text, so it runs after that list exists. LoadRules comes last
    ''' and fills the rows and radio buttons.
    ''' </summary>
    Public Sub Load()

        Me.Text = Me._title

        Me.BannerLabel.Text = Me._bannerText
        Me.ImportLabel.Text = Me._footerText
        Me.LoadFields(Me._taskSettings, Me._settings)
        ' Starts with the relational, equality, LIKE and null operators but without CONTAINS or
        ' HAS_CHANGED. The list is rebuilt whenever the user commits a field choice.
        Me.LoadOperators(True, True, False, False)
        Me.LoadRules(Me._taskSettings)
    End Sub
    ''' <summary>
    ''' Writes the list back into the rule set chosen by the condition flags. Each flagged block is
    ''' independent, so every flag that is True has its own collection rewritten. New rules are
    ''' added to the RulePair collection that is cleared here, and Load must have run before Save. ApplyMigrationCondition is on only when at
    ''' least one row exists, and MigrateIfRuleSatisfied follows the Import radio button. Exceptions
    ''' are only logged, and the caller still sets DialogResult.OK afterwards.
    ''' </summary>
    Public Sub Save()
        ' Reused across loop iterations; each pass assigns a fresh MigrationRules before adding
        ' it.
        Dim rule As MigrationRules = Nothing
        Try
            If Me._isWebCondition Then
                ' The web and list branches copy only the two rule strings of each row into the
                ' new MigrationRules.
                Me._taskSettings.WebMetadataRules.Clear()
                ' An empty list switches the condition off for the scope, so saving after Clear
                ' All turns filtering off rather than leaving the old rules active.
                Me._webRuleSettings.ApplyMigrationCondition = (Me.RulesList.Items.Count > 0)
                Me._webRuleSettings.MigrateIfRuleSatisfied = Me.ImportRadioButton.Checked
                For Each item As RuleInfo In Me.RulesList.Items
                    Me._taskSettings.WebMetadataRules.Add(New MigrationRules(item.DisplayRule, item.InternalRule))
                Next
            End If

            If Me._isListCondition Then
                Me._taskSettings.ListMetadataRules.Clear()
                Me._listRuleSettings.ApplyMigrationCondition = (Me.RulesList.Items.Count > 0)
                Me._listRuleSettings.MigrateIfRuleSatisfied = Me.ImportRadioButton.Checked
                For Each item As RuleInfo In Me.RulesList.Items
                    Me._taskSettings.ListMetadataRules.Add(New MigrationRules(item.DisplayRule, item.InternalRule))
                Next
            End If
            If Me._isFolderCondition Then
                Me._taskSettings.FolderMetadataRules.Clear()
                Me._folderRuleSettings.ApplyMigrationCondition = (Me.RulesList.Items.Count > 0)
                Me._folderRuleSettings.MigrateIfRuleSatisfied = Me.ImportRadioButton.Checked
                For Each item As RuleInfo In Me.RulesList.Items
                    rule = New MigrationRules(item.DisplayRule, item.InternalRule)
                    ' Rows from user-defined fields have an empty InternalRule, so their condition
                    ' reaches the saved rule only through this MetadataSubRules copy.
                    If item.subRuleInfo IsNot Nothing Then
                        rule.SubRules = New MetadataSubRules(item.subRuleInfo.DisplayName, item.subRuleInfo.InternalName, item.subRuleInfo.RuleOperator, item.subRuleInfo.Value, item.subRuleInfo.Type, item.subRuleInfo.Relation)
                    End If
                    Me._taskSettings.FolderMetadataRules.Add(rule)
                Next
            End If
            If Me._isItemCondition Then
                Me._taskSettings.ItemMetadataRules.Clear()
                Me._itemRuleSettings.ApplyMigrationCondition = (Me.RulesList.Items.Count > 0)
                Me._itemRuleSettings.MigrateIfRuleSatisfied = Me.ImportRadioButton.Checked
                For Each item As RuleInfo In Me.RulesList.Items
                    rule = New MigrationRules(item.DisplayRule, item.InternalRule)
                    If item.subRuleInfo IsNot Nothing Then
                        rule.SubRules = New MetadataSubRules(item.subRuleInfo.DisplayName, item.subRuleInfo.InternalName, item.subRuleInfo.RuleOperator, item.subRuleInfo.Value, item.subRuleInfo.Type, item.subRuleInfo.Relation)
                    End If
                    Me._taskSettings.ItemMetadataRules.Add(rule)
                Next
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileName.EXPORT_CONDITIONS_DIALOG, MethodName.SAVE_FILTER_DATA_IN_OUTPUT_XML, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shows TipString as a balloon over the given window for 1000 milliseconds using the form's
    ''' ExportConditionToolTip. The caption becomes the tooltip title.
    ''' </summary>
    Private Sub ShowBaloonTooltip(ByVal TipString As String, ByRef Parent As IWin32Window, Optional ByVal TipCaption As String = "", Optional ByRef Tipicon As ToolTipIcon = ToolTipIcon.None)
        With ExportConditionToolTip
            .ToolTipTitle = TipCaption
            .ShowAlways = False
            .IsBalloon = True
            .Show(TipString, Parent, 1000)
        End With
    End Sub
    ''' <summary>
    ''' Enables or disables together every button that edits existing rows. Callers pass False when
    ''' RulesList is empty, so bracket and delete actions cannot run without a row.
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
    ''' IS NULL and IS NOT NULL take no value, so all three value controls are disabled for them.
    ''' AddFilterwith treats a disabled ValueText as permission to add a rule with an empty value.
    ''' </summary>
    Private Sub InvalidateValueText()
        Dim b As Boolean = OperatorCombo.Text <> ComparisonOperators.IS_NULL AndAlso OperatorCombo.Text <> ComparisonOperators.IS_NOT_NULL
        ValueText.Enabled = b
        ValueDate.Enabled = b
        ValueCombo.Enabled = b
    End Sub

    ''' <summary>
    ''' Rebuilds FieldCombo for the active scope. Web gets two system fields and list gets four.
    ''' Folder and item share six system fields, plus three folder-only or five item-only fields.
    ''' Clearing first lets AddFieldsButton_Click call this again after fields are added without
    ''' duplicating entries.
    ''' </summary>
    Private Sub LoadFields(settings As RulePair, taskConfig As TaskSettings)
        FieldCombo.Items.Clear()
        Try
            ' Recreated on every call so the defaults match the fields just added. Only the folder
            ' and item branches fill it.
            _defaultFields = New List(Of String)()
            If Me._isWebCondition Then
                ' Web and list fields are all typed MULTIVALUELOOKUP, so AddFilterwith writes
                ' their values unquoted unless a special branch such as the status-code tables
                ' applies.
                FieldCombo.Items.Add(New FieldInfo(ColumnNames.AUDIENCE, StandardFields.SYSTEM, ColumnNames.AUDIENCE, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldInfo(ColumnNames.WEB_ID, StandardFields.SYSTEM, ColumnNames.WEB_ID, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))
            Else
                If Me._isListCondition Then
                    FieldCombo.Items.Add(New FieldInfo(ColumnNames.DOCUMENT_TEMPLATE_URL, StandardFields.SYSTEM, ColumnNames.DOCUMENT_TEMPLATE_URL, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldInfo(ColumnNames.READ_SECURITY, StandardFields.SYSTEM, ColumnNames.READ_SECURITY, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldInfo(ColumnNames.FILE_TYPE, StandardFields.SYSTEM, ColumnNames.FILE_TYPE, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldInfo(ColumnNames.WEB_ID, StandardFields.SYSTEM, ColumnNames.WEB_ID, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))

                Else
                    ' ID is typed NUMBER, so ValidateControls requires a numeric value for it.
                    ' With the plain operators, AddFilterwith writes that value unquoted.
                    FieldCombo.Items.Add(New FieldInfo(ColumnNames.ID, StandardFields.SYSTEM, ColumnNames.ID, FieldTypes.NUMBER, FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldInfo(ColumnNames.CREATED, StandardFields.SYSTEM, ColumnNames.CREATED, FieldTypes.DATETIME, FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldInfo(ColumnNames.CREATED_BY, StandardFields.SYSTEM, ColumnNames.CREATED_BY, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldInfo(ColumnNames.MODIFIED_BY, StandardFields.SYSTEM, ColumnNames.MODIFIED_BY, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldInfo(ColumnNames.MODIFIED, StandardFields.SYSTEM, ColumnNames.MODIFIED, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldInfo(ColumnNames.FILE_NAME, StandardFields.SYSTEM, ColumnNames.FILE_NAME, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))

                    _defaultFields.Add(ColumnNames.ID)
                    _defaultFields.Add(ColumnNames.CREATED)
                    _defaultFields.Add(ColumnNames.CREATED_BY)
                    _defaultFields.Add(ColumnNames.MODIFIED_BY)
                    _defaultFields.Add(ColumnNames.MODIFIED)
                    _defaultFields.Add(ColumnNames.FILE_NAME)
                    If Me._isFolderCondition Then
                        FieldCombo.Items.Add(New FieldInfo(ColumnNames.FILE_DIRECTORY, StandardFields.SYSTEM, ColumnNames.FILE_DIRECTORY, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))
                        FieldCombo.Items.Add(New FieldInfo(ColumnNames.DIR_LEAF_NAME, StandardFields.SYSTEM, ColumnNames.DIR_LEAF_NAME, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))
                        ' FileRef is also typed NUMBER here and in the item branch, so it gets the
                        ' same numeric validation as ID.
                        FieldCombo.Items.Add(New FieldInfo(ColumnNames.FileRef, StandardFields.SYSTEM, ColumnNames.FileRef, FieldTypes.NUMBER, FieldComeFrom.SharePointSystemFields))

                        _defaultFields.Add(ColumnNames.FILE_DIRECTORY)
                        _defaultFields.Add(ColumnNames.DIR_LEAF_NAME)
                        _defaultFields.Add(ColumnNames.FileRef)

                    Else
                        ' The item scope (any scope that reaches here without the folder flag)
                        ' gets folder id, file reference and record fields instead of the
                        ' directory fields.
                        FieldCombo.Items.Add(New FieldInfo(ColumnNames.FOLDER_ID, StandardFields.SYSTEM, ColumnNames.FOLDER_ID, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))
                        FieldCombo.Items.Add(New FieldInfo(ColumnNames.FileRef, StandardFields.SYSTEM, ColumnNames.FileRef, FieldTypes.NUMBER, FieldComeFrom.SharePointSystemFields))
                        FieldCombo.Items.Add(New FieldInfo(ColumnNames.REPOSITORY_FILE_DOCUMENT_IDENTITY, StandardFields.SYSTEM, ColumnNames.REPOSITORY_FILE_DOCUMENT_IDENTITY, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))
                        FieldCombo.Items.Add(New FieldInfo(ColumnNames.RECORD_DECLARED_BY, StandardFields.SYSTEM, ColumnNames.RECORD_DECLARED_BY, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))
                        FieldCombo.Items.Add(New FieldInfo(ColumnNames.RECORD_DECLARED_DATE, StandardFields.SYSTEM, ColumnNames.RECORD_DECLARED_DATE, FieldTypes.MULTIVALUELOOKUP, FieldComeFrom.SharePointSystemFields))
                        _defaultFields.Add(ColumnNames.FOLDER_ID)
                        _defaultFields.Add(ColumnNames.FileRef)
                        _defaultFields.Add(ColumnNames.REPOSITORY_FILE_DOCUMENT_IDENTITY)
                        _defaultFields.Add(ColumnNames.RECORD_DECLARED_BY)
                        _defaultFields.Add(ColumnNames.RECORD_DECLARED_DATE)

                    End If
                End If

            End If


            ' User-defined fields are offered only outside web and list scopes, and entries with
            ' an empty display name are skipped. Their category is always StandardFields.SYSTEM,
            ' so ToString shows them in the same format as system fields.
            If Not Me._isListCondition AndAlso Not Me._isWebCondition Then
                For Each item As FieldNameCollection In taskConfig.FieldNameCollection
                    If Not String.IsNullOrEmpty(item.DisplayName) Then
                        ' The empty internal name is what later routes conditions on this field
                        ' into a SubRuleDetail.
                        FieldCombo.Items.Add(New FieldInfo(item.DisplayName, StandardFields.SYSTEM, "", item.FieldType, FieldComeFrom.UserDefinedFields))
                    End If
                Next

            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileName.EXPORT_CONDITIONS_DIALOG, MethodName.LOADOPERATOR, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds OperatorCombo from four switches. When isContainsRequired is True, the list holds
    ''' only CONTAINS. Otherwise it holds IS and IS NOT, adds the four relational operators and the
    ''' three LIKE operators when their flags are set, adds the two null tests unless the current
    ''' field text is one of three excluded columns, and adds HAS_CHANGED last when asked. Example:
    ''' LoadOperators(False, True) for a date field gives the four relational operators, IS, IS NOT
    ''' and the two null tests.
    ''' </summary>
    Private Sub LoadOperators(Optional ByVal isLikeRequired As Boolean = True, Optional ByVal isRelationalOperatorsRequired As Boolean = True, Optional ByVal isContainsRequired As Boolean = False, Optional isChangedRequired As Boolean = False)
        OperatorCombo.Items.Clear()
        If Not isContainsRequired Then
            If isRelationalOperatorsRequired Then
                OperatorCombo.Items.Add(ComparisonOperators.GREATER_THAN_OR_EQUALS)
                OperatorCombo.Items.Add(ComparisonOperators.GREATER_THAN)
                OperatorCombo.Items.Add(ComparisonOperators.LESS_THAN_OR_EQUALS)
                OperatorCombo.Items.Add(ComparisonOperators.LESS_THAN)
            End If
            OperatorCombo.Items.Add(ComparisonOperators.[IS])
            OperatorCombo.Items.Add(ComparisonOperators.IS_NOT)
            If isLikeRequired Then
                OperatorCombo.Items.Add(ComparisonOperators.LIKE_AFTER)
                OperatorCombo.Items.Add(ComparisonOperators.LIKE_AT)
                OperatorCombo.Items.Add(ComparisonOperators.LIKE_BEFORE)
            End If
            ' Reads FieldCombo.Text at call time, so whether the null tests appear depends on
            ' which field is showing when the list is rebuilt.
            If (FieldCombo.Text <> ColumnNames.RECORD_DECLARED_BY And FieldCombo.Text <> ColumnNames.STATUS_FILE AndAlso FieldCombo.Text <> ColumnNames.REASON_FILE_REMOVED) Then
                OperatorCombo.Items.Add(ComparisonOperators.IS_NULL)
                OperatorCombo.Items.Add(ComparisonOperators.IS_NOT_NULL)
            End If
            If isChangedRequired Then
                OperatorCombo.Items.Add(ComparisonOperators.HAS_CHANGED)
            End If
        Else
            OperatorCombo.Items.Add(ComparisonOperators.CONTAINS)
        End If
    End Sub

    ''' <summary>
    ''' Runs in two stages. The first stage picks the rule-settings object and rule collection for
    ''' the first set scope flag, whatever the filter mode, so Save has a settings object to write
    ''' through even for a basic filter. The second stage runs only for advanced filters: it repeats
    ''' that choice for each set flag and also fills RulesList and the radio buttons from the stored
    ''' rules.
    ''' </summary>
    Private Sub LoadRules(settings As RulePair)
        Try
            If Me._isWebCondition Then
                _webRuleSettings = settings.WebRuleSettings
                _metadataRules = settings.WebMetadataRules
            Else
                If Me._isListCondition Then
                    _listRuleSettings = settings.ListRuleSettings
                    _metadataRules = settings.ListMetadataRules
                Else
                    If Me._isFolderCondition Then
                        _folderRuleSettings = settings.FolderRuleSettings
                        _metadataRules = settings.FolderMetadataRules
                    Else
                        If (Me._isItemCondition) Then
                            _itemRuleSettings = settings.ItemRuleSettings
                            _metadataRules = settings.ItemMetadataRules
                        End If
                    End If

                End If
            End If

            If Not settings.IsBasicFilter Then
                If Me._isWebCondition Then
                    _webRuleSettings = settings.WebRuleSettings
                    _metadataRules = settings.WebMetadataRules
                    ' With stored rules, the radio buttons mirror MigrateIfRuleSatisfied. With
                    ' none, Import is checked as the default, and Save writes that choice back if
                    ' the user leaves it.
                    If settings.WebMetadataRules.Count > 0 Then
                        Me.ImportRadioButton.Checked = _webRuleSettings.MigrateIfRuleSatisfied
                        Me.DontImportRadioButton.Checked = Not _webRuleSettings.MigrateIfRuleSatisfied
                    Else
                        Me.ImportRadioButton.Checked = True
                    End If

                    ' The list is cleared inside each scope block, so if several flags are set,
                    ' the rows shown are those of the last matching block.
                    Me.RulesList.Items.Clear()
                    ' An empty collection disables Or and every row-editing button because there
                    ' is nothing to join or bracket. Otherwise the And button switches to its
                    ' AND_OPERATOR caption and the buttons are enabled.
                    If _taskSettings.WebMetadataRules.Count = 0 Then
                        OrToFilterButton.Enabled = False
                        InvalidateFilterOperators(False)
                    Else
                        Dim count As Integer = 0
                        For Each rule As MigrationRules In _taskSettings.WebMetadataRules
                            ' Rules saved with sub-rules are reloaded through the three-argument
                            ' constructor, so the sub-rule survives another Save.
                            If rule.SubRules Is Nothing Then
                                Me.RulesList.Items.Add(New RuleInfo(rule.DisplayRule, rule.InternalRule))
                            Else
                                Me.RulesList.Items.Add(New RuleInfo(rule.DisplayRule, rule.InternalRule, rule.SubRules))
                            End If
                            count += 1
                        Next
                        AndToFilterButton.Text = AdvFilter.AND_OPERATOR
                        OrToFilterButton.Enabled = True
                        InvalidateFilterOperators(True)
                    End If
                End If
                ' Same steps as the web block, reading the list settings and list rule collection.
                If Me._isListCondition Then
                    _listRuleSettings = settings.ListRuleSettings
                    _metadataRules = settings.ListMetadataRules
                    If settings.ListMetadataRules.Count > 0 Then
                        Me.ImportRadioButton.Checked = _listRuleSettings.MigrateIfRuleSatisfied
                        Me.DontImportRadioButton.Checked = Not _listRuleSettings.MigrateIfRuleSatisfied

                    Else
                        Me.ImportRadioButton.Checked = True

                    End If

                    Me.RulesList.Items.Clear()
                    If _taskSettings.ListMetadataRules.Count = 0 Then
                        OrToFilterButton.Enabled = False
                        InvalidateFilterOperators(False)
                    Else
                        Dim count As Integer = 0
                        For Each rule As MigrationRules In _taskSettings.ListMetadataRules
                            If rule.SubRules Is Nothing Then
                                Me.RulesList.Items.Add(New RuleInfo(rule.DisplayRule, rule.InternalRule))
                            Else
                                Me.RulesList.Items.Add(New RuleInfo(rule.DisplayRule, rule.InternalRule, rule.SubRules))
                            End If
                            count += 1
                        Next
                        AndToFilterButton.Text = AdvFilter.AND_OPERATOR
                        OrToFilterButton.Enabled = True
                        InvalidateFilterOperators(True)
                    End If
                End If
                ' Same steps as the web block for folder rules. These rows can carry sub-rules,
                ' and the folder branch of Save writes them back.
                If Me._isFolderCondition Then

                    _folderRuleSettings = settings.FolderRuleSettings
                    _metadataRules = settings.FolderMetadataRules
                    If settings.FolderMetadataRules.Count > 0 Then
                        Me.ImportRadioButton.Checked = _folderRuleSettings.MigrateIfRuleSatisfied
                        Me.DontImportRadioButton.Checked = Not _folderRuleSettings.MigrateIfRuleSatisfied
                    Else
                        Me.ImportRadioButton.Checked = True
                    End If
                    Me.RulesList.Items.Clear()
                    If _taskSettings.FolderMetadataRules.Count = 0 Then
                        OrToFilterButton.Enabled = False
                        InvalidateFilterOperators(False)
                    Else
                        Dim count As Integer = 0
                        For Each rule As MigrationRules In _taskSettings.FolderMetadataRules
                            If rule.SubRules Is Nothing Then
                                Me.RulesList.Items.Add(New RuleInfo(rule.DisplayRule, rule.InternalRule))
                            Else
                                Me.RulesList.Items.Add(New RuleInfo(rule.DisplayRule, rule.InternalRule, rule.SubRules))
                            End If
                            count += 1
                        Next
                        AndToFilterButton.Text = AdvFilter.AND_OPERATOR
                        OrToFilterButton.Enabled = True
                        InvalidateFilterOperators(True)
                    End If
                End If
                ' Same steps again for item rules, which can also carry sub-rules through to Save.
                If (Me._isItemCondition) Then

                    _itemRuleSettings = settings.ItemRuleSettings
                    _metadataRules = settings.ItemMetadataRules
                    If settings.ItemMetadataRules.Count > 0 Then
                        Me.ImportRadioButton.Checked = _itemRuleSettings.MigrateIfRuleSatisfied
                        Me.DontImportRadioButton.Checked = Not _itemRuleSettings.MigrateIfRuleSatisfied
                    Else
                        Me.ImportRadioButton.Checked = True
                    End If
                    Me.RulesList.Items.Clear()
                    If _taskSettings.ItemMetadataRules.Count = 0 Then
                        OrToFilterButton.Enabled = False
                        InvalidateFilterOperators(False)
                    Else
                        Dim count As Integer = 0
                        For Each rule As MigrationRules In _taskSettings.ItemMetadataRules
                            If rule.SubRules Is Nothing Then
                                Me.RulesList.Items.Add(New RuleInfo(rule.DisplayRule, rule.InternalRule))
                            Else
                                Me.RulesList.Items.Add(New RuleInfo(rule.DisplayRule, rule.InternalRule, rule.SubRules))
                            End If
                            count += 1
                        Next
                        AndToFilterButton.Text = AdvFilter.AND_OPERATOR
                        OrToFilterButton.Enabled = True
                        InvalidateFilterOperators(True)
                    End If
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileName.EXPORT_CONDITIONS_DIALOG, MethodName.LOADRULES, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Both join buttons share this handler. ValidateControls must pass first, and then the sender
    ''' decides whether the new row is joined with AND_OPERATOR or OR_OPERATOR. AddFilterwith drops
    ''' the connective for the first row.
    ''' </summary>
    Private Sub FilterButtonAction(sender As Object, e As EventArgs) Handles AndToFilterButton.Click, OrToFilterButton.Click
        ' ValidateControls is declared without a return type, so its Boolean result arrives as
        ' Object and is converted here.
        If (CBool(ValidateControls())) Then
            If sender Is AndToFilterButton Then
                AddFilterwith(AdvFilter.AND_OPERATOR)
            ElseIf sender Is OrToFilterButton Then
                AddFilterwith(AdvFilter.OR_OPERATOR)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Dispatches the six row-editing buttons by sender. Every action, including Clear All, enables
    ''' OK afterwards, so an emptied list can also be saved; Save then turns ApplyMigrationCondition
    ''' off.
    ''' </summary>
    Private Sub BracketButtonAction(sender As Object, e As EventArgs) Handles OpenBracketButton.Click, CloseBracketButton.Click, DeleteOpenBracketButton.Click, DeleteCloseBracketButton.Click, DeleteRuleButton.Click, ClearAllButton.Click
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
            ' AND is the caption used while the list is empty. AddFilterwith and LoadRules switch
            ' it to AND_OPERATOR once rows exist.
            AndToFilterButton.Text = AdvFilter.AND
            OrToFilterButton.Enabled = False
            InvalidateFilterOperators(False)
        End If
        OKButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Checks bracket balance across all rows by summing bracket occurrences in each InternalRule
    ''' in list order. It stops as soon as closing brackets outnumber opening ones so far, and the
    ''' Finally block then reports success only when the two totals are equal. Example: a row with
    ''' one LEFT_PARAN followed by a row with one RIGHT_PARAN passes, but the same two rows in
    ''' reverse order stop at the first row with 0 against 1 and fail.
    ''' </summary>
    Private Function ValidateCriteria() As Boolean
        Dim openCount As Integer = 0
        Dim closeCount As Integer = 0
        Dim isValidate As Boolean = False
        Try
            For Each item As RuleInfo In Me.RulesList.Items
                openCount += Occurrence(item.InternalRule, AdvFilter.LEFT_PARAN)
                closeCount += Occurrence(item.InternalRule, AdvFilter.RIGHT_PARAN)
                If closeCount > openCount Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileName.EXPORT_CONDITIONS_DIALOG, MethodName.VALIDATE_CRITERIA, ex.Message)
        Finally
            ' Runs even after an exception, so a failure during the scan is judged on the counts
            ' gathered so far.
            isValidate = (openCount = closeCount)
        End Try
        Return isValidate
    End Function

    ''' <summary>
    ''' Counts matches of keyword in source by calling IndexOf repeatedly, restarting one character
    ''' after each hit, then subtracts the final miss. Example: source x(( with keyword ( finds
    ''' positions 1 and 2, then -1, so retVal reaches 3 and 2 is returned. Because each search
    ''' resumes one position after the previous hit, overlapping matches of a longer keyword are
    ''' each counted.
    ''' </summary>
    Public Function Occurrence(source As String, keyword As String) As Integer
        Try
            Dim retVal As Integer = 0
            Dim loc As Integer = -1
            Do
                loc = source.IndexOf(keyword, loc + 1)
                retVal += 1
            Loop While loc <> -1
            retVal -= 1
            Return retVal
        Catch ex As Exception
            ' After logging, control falls out of the function without a Return, so the Integer
            ' default of 0 is returned.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileName.EXPORT_CONDITIONS_DIALOG, MethodName.OCCURENCE, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Hides Form.Validate with a version that first runs the base control validation and then
    ''' requires balanced brackets, showing a warning when they do not balance. OKButton_Click saves
    ''' and sets the OK result only when this returns True.
    ''' </summary>
    Public Overloads Function Validate() As Boolean
        Dim retVal As Boolean = False
        Try
            If Not MyBase.Validate() Then
                Return False
            End If
            If (ValidateCriteria()) Then
                retVal = True
            Else
                MessageBox.Show(MsgText.ENSURE_BRACKETS_ARE_PLACED_PROPERLY, Xplica.XPLICA_CONVERSION_STRING, MessageBoxButtons.OK, MessageBoxIcon.[Exclamation])
                retVal = False
            End If

        Catch ex As Exception
            retVal = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileName.EXPORT_CONDITIONS_DIALOG, MethodName.VALIDATE, ex.Message)
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Checks the pending condition before a row is added, in this order: a field must be chosen,
    ''' an operator must be chosen, and for NUMBER fields the value must parse as Double unless the
    ''' operator is a null test. The first failure shows a message and moves focus to the offending
    ''' control. Example: field ID, operator IS and value 12.5 pass; value abc shows
    ''' CHECK_THE_VALUE_TYPE and focuses ValueText.
    ''' </summary>
    Private Function ValidateControls()
        Dim selectedField As FieldInfo = Nothing
        Dim value As Double = 0
        Dim isValid As Boolean = False
        Try
            ' SelectedItem can be Nothing even when FieldCombo.Text is not empty. In that case the
            ' numeric check does not run and the inputs are accepted.
            If (FieldCombo.SelectedItem IsNot Nothing) Then
                selectedField = DirectCast(FieldCombo.SelectedItem, FieldInfo)

            End If
            If (FieldCombo.Text.Trim() = String.Empty) Then

                MessageBox.Show(MsgText.SELECT_THE_FIELD, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                If (FieldCombo.CanFocus) Then

                    FieldCombo.Focus()

                End If
                isValid = False
            Else
                If (Me.OperatorCombo.Text.Trim() = String.Empty) Then

                    MessageBox.Show(MsgText.SELECT_THE_OPERATOR, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If (Me.OperatorCombo.CanFocus) Then

                        Me.OperatorCombo.Focus()

                    End If
                    isValid = False
                Else
                    ' Only NUMBER fields have their value type checked here. Date values are
                    ' checked later in AddFilterwith, and other values are not checked.
                    If (selectedField IsNot Nothing AndAlso selectedField.FieldType = FieldTypes.[NUMBER]) Then
                        If (Me.OperatorCombo.Text.Trim() = ComparisonOperators.IS_NULL _
                            Or Me.OperatorCombo.Text.Trim() = ComparisonOperators.IS_NOT_NULL) Then
                            isValid = True

                        Else

                            If Not Double.TryParse(Me.ValueText.Text, value) Then
                                MessageBox.Show(MsgText.CHECK_THE_VALUE_TYPE, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)

                                If (Me.ValueText.CanFocus) Then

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
                End If
            End If
        Catch ex As Exception
            isValid = False
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileName.EXPORT_CONDITIONS_DIALOG, MethodName.VALIDATE_CONTROLS, ex.Message)
        End Try
        Return (isValid)
    End Function

    ''' <summary>
    ''' Builds a new row from the field, operator and value controls and appends it to RulesList.
    ''' Both strings follow the layout connective, SPACE, field token, operator, value. The internal
    ''' string uses InternalName, transforms the value for certain operators or fields, and is left
    ''' empty when a sub-rule carries the condition. The Finally block re-enables the row-editing
    ''' buttons whether or not a row was added.
    ''' </summary>
    Private Sub AddFilterwith(strAndOr As String)
        Dim displayRule As String
        Dim internalRule As String
        Dim newRule As RuleInfo = Nothing
        Dim metadataSubRule As SubRuleDetail = Nothing
        Dim displayFieldValue As String
        Try
            ' The first row gets no connective, so the list reads as condition, then connective
            ' and condition for each following row. IIf evaluates both branches, which does no
            ' harm here because both are plain strings.
            strAndOr = CStr(IIf(RulesList.Items.Count > 0, strAndOr, ""))
            ' FilterButtonAction calls this only after ValidateControls, which requires a
            ' non-empty field text.
            Dim field As FieldInfo = DirectCast(FieldCombo.SelectedItem, FieldInfo)
            ' The visible value control supplies the value; the field and operator handlers set
            ' which control is visible.
            If ValueText.Visible Then
                displayFieldValue = ValueText.Text
            ElseIf ValueDate.Visible Then
                displayFieldValue = ValueDate.Text
            Else
                displayFieldValue = ValueCombo.Text
            End If
            ' An empty value is accepted only when ValueText is disabled, which
            ' InvalidateValueText does for the null tests. Otherwise a balloon tip asks for a
            ' value.
            If (Not String.IsNullOrEmpty(displayFieldValue)) Or (Not ValueText.Enabled) Then
                ' User-defined fields have no internal name, so the condition is captured as a
                ' SubRuleDetail with the raw operator text and value. The row's InternalRule is
                ' then left empty.
                If (field.FieldFrom = FieldComeFrom.UserDefinedFields) AndAlso String.IsNullOrEmpty(field.FieldInternalName) Then
                    metadataSubRule = New SubRuleDetail(field.FieldName, String.Empty, OperatorCombo.Text, displayFieldValue, field.FieldType, strAndOr)
                End If

                ' The null tests carry no value part in either string.
                If OperatorCombo.Text = ComparisonOperators.IS_NULL OrElse OperatorCombo.Text = ComparisonOperators.IS_NOT_NULL Then
                    internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text
                    displayRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.SPACE & OperatorCombo.Text
                ElseIf (OperatorCombo.Text = ComparisonOperators.LIKE_AT) Then
                    internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & ReplacedCharacters.SPACE_WITH_COMMA_CHAR & StringFormat.Quotes(displayFieldValue & ReplacedCharacters.PERCENT)
                    displayRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(displayFieldValue)
                ElseIf (OperatorCombo.Text = ComparisonOperators.LIKE_BEFORE) Then
                    internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & ReplacedCharacters.SPACE_WITH_COMMA_CHAR & StringFormat.Quotes(ReplacedCharacters.PERCENT & displayFieldValue)
                    displayRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(displayFieldValue)
                ElseIf (OperatorCombo.Text = ComparisonOperators.LIKE_AFTER) Then
                    internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & ReplacedCharacters.SPACE_WITH_COMMA_CHAR & StringFormat.Quotes(ReplacedCharacters.PERCENT & displayFieldValue & ReplacedCharacters.PERCENT)
                    displayRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(displayFieldValue)
                ElseIf (OperatorCombo.Text = ComparisonOperators.CONTAINS) Then

                    ' CONTAINS expands into three alternatives on the same field inside one
                    ' internal rule: the value between BEGIN_CONTAINS and END_CONTAINS, the exact
                    ' value, and the value between PERCENT markers, closed with RPARAN. The
                    ' display shows a single CONTAINS condition.
                    internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & ReplacedCharacters.SPACE_WITH_COMMA_CHAR & StringFormat.Quotes(ReplacedCharacters.BEGIN_CONTAINS & displayFieldValue & ReplacedCharacters.END_CONTAINS) & AdvFilter.OR & field.InternalName() & ReplacedCharacters.SPACE_WITH_COMMA_CHAR & StringFormat.Quotes(displayFieldValue) & ReplacedCharacters.OR_WITH_COMMA_CHAR & field.InternalName() & ReplacedCharacters.SPACE_WITH_COMMA_CHAR & StringFormat.Quotes(ReplacedCharacters.PERCENT & displayFieldValue & ReplacedCharacters.PERCENT) & ReplacedCharacters.RPARAN

                    displayRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(displayFieldValue)

                ElseIf field.FieldName = ColumnNames.DOCUMENT_TEMPLATE_URL Then
                    ' For this field, each recognised ColumnParameters status text is replaced in
                    ' the internal rule by a fixed numeric code passed through
                    ' StringFormat.Quotes, while the display keeps the text. A new status text
                    ' needs its own branch here to get a code.
                    If displayFieldValue = ColumnParameters.AVAILABLE Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(1200)
                    ElseIf displayFieldValue = ColumnParameters.DECLARED Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(201)
                    ElseIf displayFieldValue = ColumnParameters.FILE_DELETED Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(104)
                    ElseIf displayFieldValue = ColumnParameters.RECORD_DELETED Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(303)
                    ElseIf displayFieldValue = ColumnParameters.ADDED_IN_RECYCLE_BIN Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(302)
                    ElseIf displayFieldValue = ColumnParameters.FAILED Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(105)
                    ElseIf displayFieldValue = ColumnParameters.CONTAINS_CONFLICTED_RECORD Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(120)
                    ElseIf displayFieldValue = ColumnParameters.CONTAINS_CONFLICTED_FILE Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(130)
                    ElseIf displayFieldValue = ColumnParameters.PART_DOWNLOADED Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(110)
                    ElseIf displayFieldValue = ColumnParameters.DOWNLOADED Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(204)
                    ElseIf displayFieldValue = ColumnParameters.FILE_CHECKED_IN Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(108)
                    ElseIf displayFieldValue = ColumnParameters.FILE_CHECKED_OUT Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(101)
                    ElseIf displayFieldValue = ColumnParameters.CONTAINS_CONFLICTED_FOLDER Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(106)
                    ElseIf displayFieldValue = ColumnParameters.CONTAINS_CONFLICTED_FILE_ITEM Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(150)
                    ElseIf displayFieldValue = ColumnParameters.FOLDER_DOWNLOADED Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(100)
                    ElseIf displayFieldValue = ColumnParameters.FILE_DELETING Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(212)
                    ElseIf displayFieldValue = ColumnParameters.RECORD_DELETING Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(-1)
                    ElseIf displayFieldValue = ColumnParameters.FILE_DENIED Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(1100)
                    ElseIf displayFieldValue = ColumnParameters.RECORD_DECLARING Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(103)
                    ElseIf displayFieldValue = ColumnParameters.MARKED_DELETE_INPROGRESS Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(114)
                    ElseIf displayFieldValue = ColumnParameters.CONTAINS_CONFLICTED_ITEM Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(116)
                    ElseIf displayFieldValue = ColumnParameters.ITEM_DENIED Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(207)
                    ElseIf displayFieldValue = ColumnParameters.ITEM_DOWNLOADED Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(200)
                    ElseIf displayFieldValue = ColumnParameters.ITEM_CHECKED_OUT Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(202)
                    ElseIf displayFieldValue = ColumnParameters.ITEM_CHECKED_IN Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(117)
                    ElseIf displayFieldValue = ColumnParameters.ITEM_FILE_DELETED Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(109)
                    ElseIf displayFieldValue = ColumnParameters.FOLDER_DENIED Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(301)
                    ElseIf displayFieldValue = ColumnParameters.FOLDER_CHECKED_OUT Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(102)
                    ElseIf displayFieldValue = ColumnParameters.CONTAINS_CONFLICTED_WEB Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(107)
                    ElseIf displayFieldValue = ColumnParameters.CONTAINS_CONFLICTED_COMMENT Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(210)
                    ElseIf displayFieldValue = ColumnParameters.CONTAINS_CONFLICTED_COMMENTSET Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(211)
                    ElseIf displayFieldValue = ColumnParameters.PART_DOWNLOADED_QUARANTINED Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(112)
                    ElseIf displayFieldValue = ColumnParameters.PREPARED Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(119)
                    ElseIf displayFieldValue = ColumnParameters.CONTAINS_CONFLICTED_WEB_ITEM Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(113)
                    ElseIf displayFieldValue = ColumnParameters.CONTAINS_CONFLICTED_WEB_FILE Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(111)
                    ElseIf displayFieldValue = ColumnParameters.DOWNLOADED_BUT_EDITED Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(140)
                    ElseIf displayFieldValue = ColumnParameters.DECLARING Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(118)
                    ElseIf displayFieldValue = ColumnParameters.DECLARED_PENDING Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(115)

                    End If
                    ' The display keeps the chosen status text rather than its code.
                    displayRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(displayFieldValue)
                ElseIf (field.FieldName = ColumnNames.READ_SECURITY) Then
                    ' Same approach for this field, using a separate table of five texts and their
                    ' own codes. FILE_CHECKED_IN, FILE_DENIED and FILE_CHECKED_OUT map to
                    ' different codes here than in the branch above.
                    If (displayFieldValue = ColumnParameters.FILE_CHECKED_IN) Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(3)
                    ElseIf (displayFieldValue = ColumnParameters.FILE_DENIED) Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(5)
                    ElseIf (displayFieldValue = ColumnParameters.EXPLORER_VIEW) Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(0)
                    ElseIf (displayFieldValue = ColumnParameters.FILE_CHECKED_OUT) Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(1)
                    ElseIf (displayFieldValue = ColumnParameters.FOLDER_CHECKED_OUT) Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(4)
                    End If
                    displayRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(displayFieldValue)
                ElseIf (OperatorCombo.Text = ComparisonOperators.HAS_CHANGED) Then
                    ' HAS_CHANGED rules take their value only from ValueCombo and use
                    ' field.ToString rather than InternalName in the internal rule. The chosen
                    ' property selects one of four fixed AdvFilter suffixes: two append the
                    ' property name and two stand alone.
                    If (ValueCombo.Text = ColumnParameters.CONTENT_TYPE Or ValueCombo.Text = ColumnParameters.READ_SECURITY Or ValueCombo.Text = ColumnParameters.WRITE_SECURITY Or ValueCombo.Text = ColumnParameters.IMAGE_CREATE_DATE Or ValueCombo.Text = ColumnParameters.DATE_OF_APPROVAL Or ValueCombo.Text = ColumnParameters.DATE_CHECKED_OUT) Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.HAS_CHANGED_INTERNAL_RULE & ValueCombo.Text
                        displayRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.HAS_CHANGED & ValueCombo.Text & AdvFilter.WAS_OF_VALUE
                    ElseIf (ValueCombo.Text = ColumnParameters.DOCUMENT_TEMPLATE) Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.STATIC_INTERNAL_RULE
                        displayRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.WAS & ValueCombo.Text
                    ElseIf (ValueCombo.Text = ColumnParameters.RELATED_CONTENT_TYPE Or ValueCombo.Text = ColumnParameters.CONTENT_TYPEID) Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.NULL_INTERNAL_RULE & ValueCombo.Text
                        displayRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.HAS_CHANGED & ValueCombo.Text & AdvFilter.WAS_OF_VALUE
                    ElseIf (ValueCombo.Text = ColumnParameters.RELATED_CONTENT_TYPEID) Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.BASE_RULES_INTERNAL_RULE
                        displayRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.WAS & ValueCombo.Text
                    End If
                ElseIf (field.FieldType = FieldTypes.DATETIME) Then
                    ' The date is parsed from the control text and rewritten in
                    ' StandardFields.XMLDATEFORMAT between DATE_IDENTIFIER markers for the
                    ' internal rule. The display keeps the text as entered.
                    Dim dt As DateTime = Nothing
                    If (DateTime.TryParse(displayFieldValue, dt)) Then
                        internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.DATE_IDENTIFIER & dt.ToString(StandardFields.XMLDATEFORMAT) & AdvFilter.DATE_IDENTIFIER
                        displayRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.DATE_IDENTIFIER & displayFieldValue & AdvFilter.DATE_IDENTIFIER
                    End If
                ElseIf (field.FieldName.ToLower() = ColumnNames.FILE_DIRECTORY And field.FieldType = FieldTypes.MULTIVALUELOOKUP) Then

                    ' Appends STRING_EXTENSION when the value has no dot after its first
                    ' character. Example: report and .txt both get it, because LastIndexOf gives
                    ' -1 and 0; a.txt keeps its text, because the dot is at index 1.
                    If displayFieldValue.LastIndexOf("."c) <= 0 Then
                        displayFieldValue = displayFieldValue & StandardFields.STRING_EXTENSION
                    End If
                    internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(displayFieldValue)
                    displayRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(displayFieldValue)
                ElseIf field.FieldName = ColumnNames.FolderType Or field.FieldType = FieldTypes.[NUMBER] Or field.FieldType = FieldTypes.MULTIVALUELOOKUP Then
                    ' Number, multi-value lookup and FolderType values are written unquoted. Every
                    ' other field type falls through to the quoted form below. Example: ID IS 5
                    ' keeps the 5 bare.
                    internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & displayFieldValue

                    displayRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & displayFieldValue
                Else
                    internalRule = strAndOr & AdvFilter.SPACE & field.InternalName() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(displayFieldValue)
                    displayRule = strAndOr & AdvFilter.SPACE & field.ToString() & AdvFilter.SPACE & OperatorCombo.Text & AdvFilter.SPACE & StringFormat.Quotes(displayFieldValue)
                End If

                ' A sub-rule row keeps an empty InternalRule, so its condition reaches Save only
                ' through subRuleInfo.
                If metadataSubRule IsNot Nothing Then
                    newRule = New RuleInfo(displayRule, "")
                Else
                    newRule = New RuleInfo(displayRule, internalRule)
                End If
                newRule.subRuleInfo = metadataSubRule
                RulesList.Items.Add(newRule)

                ' Once a row exists, the And button takes its AND_OPERATOR caption and Or becomes
                ' available.
                AndToFilterButton.Text = AdvFilter.AND_OPERATOR
                OrToFilterButton.Enabled = True
                InvalidateFilterOperators(True)
            Else
                ' Prompts next to ValueText and moves focus there so the missing value can be
                ' typed.
                ShowBaloonTooltip(MsgText.PROVIDE_THE_REQUIRED_VALUE, ValueText)
                ShowBaloonTooltip(MsgText.PROVIDE_THE_REQUIRED_VALUE, ValueText)
                ValueText.Focus()
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileName.EXPORT_CONDITIONS_DIALOG, MethodName.ADDFILTERWITH, ex.Message)
        Finally
            InvalidateFilterOperators(True)
        End Try
    End Sub
    ''' <summary>
    ''' Adds one bracket to the selected row. An opening bracket goes at the very start of the first
    ''' row. For later rows it goes after the first four characters, which the code treats as the
    ''' connective prefix that AddFilterwith wrote. A closing bracket is appended to both strings.
    ''' </summary>
    Private Sub AddLeftRightParan(operateLeftParan As Boolean)
        Dim displayRule, internalRule As String
        Try

            Dim selectedIndex As Integer = RulesList.SelectedIndex
            Dim selectedRule As RuleInfo = DirectCast(RulesList.Items(selectedIndex), RuleInfo)
            If (RulesList.Items.Count > 0 And selectedIndex >= 0) Then
                displayRule = selectedRule.DisplayRule
                internalRule = selectedRule.InternalRule
                If (operateLeftParan) Then
                    If (selectedIndex = 0) Then
                        displayRule = AdvFilter.LEFT_PARAN & displayRule
                        internalRule = AdvFilter.LEFT_PARAN & internalRule
                    Else
                        displayRule = displayRule.Substring(0, 4) & AdvFilter.LEFT_PARAN & displayRule.Substring(4)
                        ' Sub-row rows have an empty internal string, so the bracket is simply
                        ' appended. The internal string becomes the bare bracket, which
                        ' ValidateCriteria still counts.
                        If Not String.IsNullOrEmpty(internalRule) Then
                            internalRule = internalRule.Substring(0, 4) & AdvFilter.LEFT_PARAN & internalRule.Substring(4)
                        Else
                            internalRule = internalRule & AdvFilter.LEFT_PARAN
                        End If
                    End If
                Else
                    displayRule += AdvFilter.RIGHT_PARAN
                    internalRule += AdvFilter.RIGHT_PARAN
                End If
                selectedRule.DisplayRule = displayRule
                selectedRule.InternalRule = internalRule
                ' The edited object is reassigned at its index so the list box redraws it with the
                ' new DisplayRule.
                RulesList.Items(selectedIndex) = selectedRule
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileName.EXPORT_CONDITIONS_DIALOG, MethodName.ADDLEFTRITHTPARAN, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reverses AddLeftRightParan on the selected row. For the first row, a leading bracket is
    ''' stripped from both strings. For later rows, a bracket is removed at position four of both
    ''' strings, or, for a short bracket-only internal string from a sub-rule row, from the internal
    ''' string's start. A closing bracket is removed only when the internal string ends with one,
    ''' and the display loses its last character at the same time.
    ''' </summary>
    Private Sub RemoveLeftRightParan(operateLeftParan As Boolean)
        Dim displayRule, internalRule As String
        Try

            Dim selectedIndex As Integer = RulesList.SelectedIndex
            Dim selectedRule As RuleInfo = DirectCast(RulesList.Items(selectedIndex), RuleInfo)
            If (Me.RulesList.Items.Count > 0 And selectedIndex >= 0) Then
                displayRule = selectedRule.DisplayRule
                internalRule = selectedRule.InternalRule
                If (operateLeftParan) Then
                    If (selectedIndex = 0) Then
                        If (internalRule.StartsWith(AdvFilter.LEFT_PARAN)) Then
                            ' Both strings drop their first character together, so the display
                            ' keeps matching the internal rule.
                            displayRule = displayRule.Substring(1)
                            internalRule = internalRule.Substring(1)
                        End If
                    Else
                        ' An internal string shorter than four characters comes from a sub-rule
                        ' row. Its bracket sits at index 0, while the display's bracket sits after
                        ' the connective.
                        If (internalRule.StartsWith(AdvFilter.LEFT_PARAN) And internalRule.Length < 4) Then
                            displayRule = displayRule.Substring(0, 4) + displayRule.Substring(5)
                            internalRule = internalRule.Substring(1)
                        Else
                            ' IndexOf with start 4 and count 1 looks only at the single character
                            ' at index 4, so brackets elsewhere in the rule are left alone.
                            If (internalRule.IndexOf(AdvFilter.LEFT_PARAN, 4, 1) <> -1) Then
                                displayRule = displayRule.Substring(0, 4) + displayRule.Substring(5)
                                internalRule = internalRule.Substring(0, 4) + internalRule.Substring(5)
                            End If
                        End If
                    End If
                Else
                    ' The internal string decides whether a closing bracket is present, and the
                    ' display then drops its last character to match.
                    If (internalRule.EndsWith(AdvFilter.RIGHT_PARAN)) Then
                        displayRule = displayRule.Substring(0, displayRule.Length - 1)
                        internalRule = internalRule.Substring(0, internalRule.Length - 1)
                    End If
                End If
                selectedRule.DisplayRule = displayRule
                selectedRule.InternalRule = internalRule
                RulesList.Items(selectedIndex) = selectedRule
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileName.EXPORT_CONDITIONS_DIALOG, MethodName.REMOVELEFTRIGHTPARAN, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the selected row and then fixes the new first row so that it does not start with a
    ''' connective. The internal string is checked first. Rows with an empty internal string are
    ''' checked on the display text instead, and their sub-rule Relation is cleared as well. When no
    ''' rows are left, the join and editing buttons return to their empty-list state.
    ''' </summary>
    Private Sub RemoveSelectedItem()
        Try
            Dim selectedIndex As Integer = RulesList.SelectedIndex
            If (selectedIndex <> -1) Then
                RulesList.Items.RemoveAt(selectedIndex)
            End If

            If (RulesList.Items.Count > 0) Then
                Dim firstRule As RuleInfo = DirectCast(RulesList.Items(0), RuleInfo)
                If firstRule.InternalRule.StartsWith(AdvFilter.AND_OPERATOR) Then
                    ' Substring(4) drops the connective as a fixed four characters, the same width
                    ' AddLeftRightParan uses for its insertion point.
                    firstRule.InternalRule = firstRule.InternalRule.Substring(4)
                    firstRule.DisplayRule = firstRule.DisplayRule.Substring(4)
                ElseIf firstRule.InternalRule.StartsWith(AdvFilter.OR_OPERATOR) Then
                    firstRule.InternalRule = firstRule.InternalRule.Substring(4)
                    firstRule.DisplayRule = firstRule.DisplayRule.Substring(4)
                ElseIf firstRule.DisplayRule.StartsWith(AdvFilter.AND_OPERATOR) Then
                    firstRule.DisplayRule = firstRule.DisplayRule.Substring(4)
                    firstRule.subRuleInfo.Relation = String.Empty
                ElseIf firstRule.DisplayRule.StartsWith(AdvFilter.OR_OPERATOR) Then
                    firstRule.DisplayRule = firstRule.DisplayRule.Substring(4)
                    firstRule.subRuleInfo.Relation = String.Empty
                End If
                ' Reassigning the item makes the list box redraw it with the shortened
                ' DisplayRule, and selecting it keeps the editing buttons pointed at a row.
                RulesList.Items(0) = firstRule
                RulesList.SelectedIndex = 0

                InvalidateFilterOperators(True)
            Else
                AndToFilterButton.Text = AdvFilter.AND
                OrToFilterButton.Enabled = False
                InvalidateFilterOperators(False)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileName.EXPORT_CONDITIONS_DIALOG, MethodName.REMOVESELECTEDITEM, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every committed operator choice, so the value controls are turned off for the null
    ''' tests and back on for the others.
    ''' </summary>
    Private Sub OperatorCombo_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles OperatorCombo.SelectionChangeCommitted
        InvalidateValueText()
    End Sub

    ''' <summary>
    ''' Sets the operator list and the visible value control for the chosen field, testing specific
    ''' column names before field types, so a named column wins over its type. Choosing a field also
    ''' enables OK and And, and enables Or only when there is a row to join to.
    ''' </summary>
    Private Sub FieldCombo_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles FieldCombo.SelectionChangeCommitted
        OKButton.Enabled = True
        AndToFilterButton.Enabled = True
        OrToFilterButton.Enabled = (RulesList.Items.Count > 0)
        Dim selectedField As FieldInfo = DirectCast(FieldCombo.SelectedItem, FieldInfo)
        If (selectedField IsNot Nothing) Then
            Dim fieldName As String = selectedField.FieldName.ToLower()
            If (fieldName = ColumnNames.IMAGE_DATE_PRIVATE OrElse fieldName = ColumnNames.IMAGE_DATE_CREATED) Then
                ' With isLike False and relational True, the list holds the relational operators,
                ' IS, IS NOT and the null tests, with a date picker for the value.
                LoadOperators(False, True)
                ValueText.Visible = False
                ValueCombo.Visible = False
                ValueDate.Visible = True
                lblValue.Text = MsgText.VALUE
            ElseIf (fieldName = ColumnNames.FILE_TYPE OrElse selectedField.FieldType = FieldTypes.[NUMBER] OrElse selectedField.FieldType = FieldTypes.MULTIVALUELOOKUP) Then
                LoadOperators(False, True)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                ' The label changes to EXTENSION only for the file type column.
                If fieldName = ColumnNames.FILE_TYPE Then
                    lblValue.Text = MsgText.EXTENSION
                Else
                    lblValue.Text = MsgText.VALUE
                End If
                ValueText.Text = ""
            ElseIf (fieldName = ColumnNames.FileLeafRef Or fieldName = ColumnNames.EMAIL_HEADER_FROM Or fieldName = ColumnNames.EMAIL_HEADER_TO Or fieldName = ColumnNames.COMMENTS) Then
                ' These text columns get equality and LIKE operators but no relational ones.
                LoadOperators(True, False)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
            ElseIf (selectedField.FieldType = FieldTypes.FILEREFERENCE Or selectedField.FieldType = FieldTypes.LOOKUP Or selectedField.FieldType = FieldTypes.URL) Then
                ' File reference, lookup and URL fields offer only CONTAINS, which AddFilterwith
                ' expands into three alternatives.
                LoadOperators(False, False, True)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                lblValue.Text = MsgText.VALUE
                ValueText.Text = ""
            ElseIf (selectedField.FieldType = FieldTypes.BOOLEAN) Then
                ' Boolean, FolderType and CborBaseType fields allow only equality and, where
                ' allowed, the null tests, with their values picked from fixed lists.
                LoadOperators(False, False)
                ValueText.Visible = False
                ValueCombo.Visible = True
                ValueDate.Visible = False
                LoadBooleanValues()
            ElseIf (fieldName = ColumnNames.FolderType) Then
                LoadOperators(False, False)
                ValueText.Visible = False
                ValueCombo.Visible = True
                ValueDate.Visible = False
                LoadListType()
            ElseIf (fieldName = ColumnNames.CborBaseType) Then
                LoadOperators(False, False)
                ValueText.Visible = False
                ValueCombo.Visible = True
                ValueDate.Visible = False
                LoadBaseType()
            ElseIf (selectedField.FieldType = FieldTypes.DATETIME) Then
                LoadOperators(False, True)
                ValueDate.Visible = True
                ValueCombo.Visible = False
                ValueText.Visible = False
                ValueText.Text = ""
            Else
                ' Any other field is treated as text: LIKE and equality operators with a free-text
                ' value.
                LoadOperators(True, False)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                lblValue.Text = MsgText.VALUE
                ValueText.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills ValueCombo with the status texts offered for FolderType. AddFilterwith has branches
    ''' that turn these same ColumnParameters texts into codes. Sorted is set after the items are
    ''' added, so the combo shows them in sorted order rather than in this order.
    ''' </summary>
    Private Sub LoadListType()
        ValueCombo.Items.Clear()
        ValueCombo.Items.Add(ColumnParameters.AVAILABLE)
        ValueCombo.Items.Add(ColumnParameters.DECLARED)
        ValueCombo.Items.Add(ColumnParameters.FILE_DELETED)
        ValueCombo.Items.Add(ColumnParameters.RECORD_DELETED)
        ValueCombo.Items.Add(ColumnParameters.ADDED_IN_RECYCLE_BIN)
        ValueCombo.Items.Add(ColumnParameters.FAILED)
        ValueCombo.Items.Add(ColumnParameters.CONTAINS_CONFLICTED_RECORD)
        ValueCombo.Items.Add(ColumnParameters.CONTAINS_CONFLICTED_FILE)
        ValueCombo.Items.Add(ColumnParameters.PART_DOWNLOADED)
        ValueCombo.Items.Add(ColumnParameters.DOWNLOADED)
        ValueCombo.Items.Add(ColumnParameters.FILE_CHECKED_IN)
        ValueCombo.Items.Add(ColumnParameters.FILE_CHECKED_OUT)
        ValueCombo.Items.Add(ColumnParameters.CONTAINS_CONFLICTED_FOLDER)
        ValueCombo.Items.Add(ColumnParameters.CONTAINS_CONFLICTED_FILE_ITEM)
        ValueCombo.Items.Add(ColumnParameters.FOLDER_DOWNLOADED)
        ValueCombo.Items.Add(ColumnParameters.FILE_DELETING)
        ValueCombo.Items.Add(ColumnParameters.FILE_DENIED)
        ValueCombo.Items.Add(ColumnParameters.RECORD_DECLARING)
        ValueCombo.Items.Add(ColumnParameters.MARKED_DELETE_INPROGRESS)
        ValueCombo.Items.Add(ColumnParameters.CONTAINS_CONFLICTED_ITEM)
        ValueCombo.Items.Add(ColumnParameters.ITEM_DENIED)
        ValueCombo.Items.Add(ColumnParameters.ITEM_DOWNLOADED)
        ValueCombo.Items.Add(ColumnParameters.ITEM_CHECKED_OUT)
        ValueCombo.Items.Add(ColumnParameters.ITEM_FILE_DELETED)
        ValueCombo.Items.Add(ColumnParameters.FOLDER_DENIED)
        ValueCombo.Items.Add(ColumnParameters.FOLDER_CHECKED_OUT)
        ValueCombo.Items.Add(ColumnParameters.CONTAINS_CONFLICTED_WEB)
        ValueCombo.Items.Add(ColumnParameters.CONTAINS_CONFLICTED_COMMENT)
        ValueCombo.Items.Add(ColumnParameters.CONTAINS_CONFLICTED_COMMENTSET)
        ValueCombo.Items.Add(ColumnParameters.PREPARED)
        ValueCombo.Items.Add(ColumnParameters.CONTAINS_CONFLICTED_WEB_ITEM)
        ValueCombo.Items.Add(ColumnParameters.CONTAINS_CONFLICTED_WEB_FILE)
        ValueCombo.Items.Add(ColumnParameters.DECLARED_PENDING)
        ValueCombo.Sorted = True
    End Sub

    ''' <summary>
    ''' Four texts offered for CborBaseType. The READ_SECURITY branch of AddFilterwith maps these
    ''' same texts to codes.
    ''' </summary>
    Private Sub LoadBaseType()
        ValueCombo.Items.Clear()
        ValueCombo.Items.Add(ColumnParameters.FILE_DENIED)
        ValueCombo.Items.Add(ColumnParameters.EXPLORER_VIEW)
        ValueCombo.Items.Add(ColumnParameters.FILE_CHECKED_OUT)
        ValueCombo.Items.Add(ColumnParameters.FOLDER_CHECKED_OUT)
        ValueCombo.Sorted = True
    End Sub

    ''' <summary>
    ''' Fixed answer texts for BOOLEAN fields. Those fields fall to the quoted default form in
    ''' AddFilterwith, so the chosen text is stored as typed.
    ''' </summary>
    Private Sub LoadBooleanValues()

        ValueCombo.Items.Clear()
        ValueCombo.Items.Add(ColumnParameters.CHECK_IN)
        ValueCombo.Items.Add(ColumnParameters.CHECK_OUT)
        ValueCombo.Items.Add(ColumnParameters.APPROVED)
        ValueCombo.Items.Add(ColumnParameters.NO)
        ValueCombo.Items.Add(ColumnParameters.YES)
        ValueCombo.Items.Add(ColumnParameters.NO_PROCESS_CONTENT)
        ValueCombo.Sorted = True
    End Sub

    ''' <summary>
    ''' Chooses the value control after an operator change. HAS_CHANGED swaps in a fixed list of
    ''' property names. Approval and status fields switch to the combo with its first entry
    ''' selected. Other fields follow their type: a date picker for DATETIME, a preselected combo
    ''' for BOOLEAN and the text box otherwise. Setting SelectedIndex to 0 on an empty combo throws;
    ''' the Catch only logs it.
    ''' </summary>
    Private Sub OperatorCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles OperatorCombo.SelectedIndexChanged
        Try
            If OperatorCombo.Text = ComparisonOperators.HAS_CHANGED Then
                ValueCombo.Items.Clear()
                ValueCombo.Items.Add(ColumnParameters.CONTENT_TYPE)
                ValueCombo.Items.Add(ColumnParameters.DATE_OF_APPROVAL)
                ValueCombo.Items.Add(ColumnParameters.READ_SECURITY)
                ValueCombo.Items.Add(ColumnParameters.WRITE_SECURITY)
                ValueCombo.Items.Add(ColumnParameters.DATE_CHECKED_OUT)
                ValueCombo.Items.Add(ColumnParameters.IMAGE_CREATE_DATE)
                ValueCombo.Items.Add(ColumnParameters.RELATED_CONTENT_TYPE)
                ValueCombo.Items.Add(ColumnParameters.CONTENT_TYPEID)
                ValueCombo.Items.Add(ColumnParameters.DOCUMENT_TEMPLATE)
                ValueCombo.Items.Add(ColumnParameters.RELATED_CONTENT_TYPEID)
                ValueCombo.Visible = True
                ValueText.Visible = False
                ValueDate.Visible = False
            ElseIf String.Equals(FieldCombo.Text.Trim(), ColumnParameters.APPROVAL_STATUS, StringComparison.InvariantCultureIgnoreCase) Then
                ValueCombo.Visible = True
                ValueDate.Visible = False
                ValueText.Visible = False
                ValueCombo.SelectedIndex = 0
            ElseIf String.Equals(FieldCombo.Text.Trim(), ColumnNames.STATUS_FILE, StringComparison.InvariantCultureIgnoreCase) Then
                ValueCombo.Visible = True
                ValueDate.Visible = False
                ValueText.Visible = False
                ValueCombo.SelectedIndex = 0
            Else
                Dim field As FieldInfo = DirectCast(FieldCombo.SelectedItem, FieldInfo)
                If (field IsNot Nothing) Then
                    If (field.FieldType = FieldTypes.DATETIME) Then
                        ValueText.Visible = False
                        ValueCombo.Visible = False
                        ValueDate.Visible = True
                    ElseIf (field.FieldType = FieldTypes.BOOLEAN) Then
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
            ErrorLog.ActiveErrorLogWriter.WriteToLog(FileName.EXPORT_CONDITIONS_DIALOG, MethodName.OPERATOR_COMBO_SELECTEDINDEX_CHANGED, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Closes without saving. The rule collections are untouched because only Save writes to them.
    ''' </summary>
    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validation gates both the save and the OK result. When it fails, the dialog stays open with
    ''' its rows unchanged.
    ''' </summary>
    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        If Me.Validate() Then
            Me.Save()
            Me.DialogResult = DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Loading is deferred to Shown so that captions set through the properties after construction
    ''' are applied. OK starts enabled only when stored rules were loaded, and both join buttons
    ''' stay off until a field is chosen.
    ''' </summary>
    Private Sub MigrationConditionsDialog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.Load()
        Me.OKButton.Enabled = (Me.RulesList.Items.Count > 0)
        Me.AndToFilterButton.Enabled = False
        Me.OrToFilterButton.Enabled = False
    End Sub

    ''' <summary>
    ''' Opens AddFieldsDialog with the TaskSettings and the current system defaults. On OK the field
    ''' list is rebuilt so newly added fields appear, which also clears the current field choice.
    ''' </summary>
    Private Sub AddFieldsButton_Click(sender As Object, e As EventArgs) Handles AddFieldsButton.Click
        Using addFieldDlg As New AddFieldsDialog(_settings)
            addFieldDlg.DefaultColumns = _defaultFields
            If addFieldDlg.ShowDialog() = DialogResult.OK Then
                LoadFields(_taskSettings, _settings)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Switching between import and skip is a change worth saving even without rule edits, so OK is
    ''' enabled.
    ''' </summary>
    Private Sub ImportRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles ImportRadioButton.CheckedChanged, DontImportRadioButton.CheckedChanged
        OKButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Write-only. The value is read only by Load, which runs when the form is shown, so it must be
    ''' set before that.
    ''' </summary>
    Public WriteOnly Property Title As String
        Set(value As String)
            Me._title = value
        End Set
    End Property

    Public WriteOnly Property BannerText As String
        Set(value As String)
            Me._bannerText = value
        End Set
    End Property

    Public WriteOnly Property FooterText As String
        Set(value As String)
            Me._footerText = value
        End Set
    End Property
End Class
End Namespace
