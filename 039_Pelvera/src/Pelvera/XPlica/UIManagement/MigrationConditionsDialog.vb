' Lets the user build an ordered list of migration conditions for one scope of a TaskSettings
' object (web, list, folder or item) and writes them back when OK is pressed. The constructor
' stores the settings object and the scope flags. The Shown handler then calls Load, which fills
' the field and operator pickers and copies any stored rules into RulesList. AddFilterwith turns
' each field, operator and value choice into a RuleInfo row holding a display string and an
' internal string, plus a SubRuleInfo for user-defined fields. The bracket and delete buttons edit
' those rows in place. OK checks that brackets balance and then calls Save, which refills each
' flagged rule collection from RulesList and stores the import or don't-import choice.
Imports Pelvera.Windows.Application.Text.StringFormat
Imports Pelvera.Windows.Application
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica.Exporting.Model
Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.Windows.Application.Text

Namespace Pelvera.XPlica.UIManagement
Public Class MigrationConditionsDialog

#Region "Declaration"
    ''' <summary>
    ''' LoadRules takes these rule-settings objects from TaskSettings for the flagged scopes, and
    ''' Save writes ApplyMigrationCondition and MigrateIfRuleSatisfied into the same objects. Save
    ''' therefore depends on Load having run for each flagged scope; until then the matching field
    ''' is Nothing.
    ''' </summary>
    Private _webRuleSettings As WebRuleSettings
    Private _listRuleSettings As ListRuleSettings
    Private _folderRuleSettings As FolderRuleSettings
    Private _itemRuleSettings As ItemRuleSettings
    Private _metadataRules As List(Of MigrationRules)
    Private _startDate As DateTime
    Private _endDate As DateTime
    Private _isDate As Boolean
    Private dateString As String

#End Region

#Region "Properties"
    ''' <summary>
    ''' The settings object passed to the constructor. LoadFields and LoadRules read from it, and
    ''' Save and AddFieldsDialog write into the rule collections and fields it exposes.
    ''' </summary>
    Private _taskSettings As TaskSettings = Nothing
    ''' <summary>
    ''' The constructor sets these scope flags once. LoadFields picks its field set with web first,
    ''' then list, then any other scope. LoadRules and Save test each flag separately. With more
    ''' than one flag set, RulesList ends up holding the rules of the last flagged scope, and Save
    ''' writes that one list to every flagged scope.
    ''' </summary>
    Private _isWebCondition As Boolean = False
    Private _isListCondition As Boolean = False
    Private _isFolderCondition As Boolean = False
    Private _isItemCondition As Boolean = False
    ''' <summary>
    ''' Names of the metadata-file columns and system fields that LoadFields put in FieldCombo for
    ''' folder and item scopes. It stays empty for web and list scopes and never holds user-defined
    ''' fields. AddFieldsButton_Click hands it to AddFieldsDialog as DefaultColumns.
    ''' </summary>
    Private _defaultFields As List(Of String) = Nothing
    ''' <summary>
    ''' Caption, banner and footer text. The write-only properties set these and Load copies them to
    ''' the controls, so they must be assigned before the dialog is shown.
    ''' </summary>
    Private _title As String = String.Empty
    Private _bannerText As String = String.Empty
    Private _footerText As String = String.Empty

#End Region

#Region "Nested Class"
    ''' <summary>
    ''' One row of RulesList. The list shows DisplayRule, because ToString returns it. InternalRule
    ''' is stored as MigrationRules.InternalRule. Rows for user-defined fields carry an empty
    ''' InternalRule and keep their condition in subRuleInfo instead.
    ''' </summary>
    Private Class RuleInfo
        Public DisplayRule As String
        Public InternalRule As String
        Public RuleOperator As String
        Public FieldValue As String
        Public FieldType As String
        Public Relation As String

        Public subRuleInfo As SubRuleInfo = Nothing

        Public Sub New(ByVal displayName As String, ByVal internalName As String)
            DisplayRule = displayName
            InternalRule = internalName
        End Sub

        ''' <summary>
        ''' Rebuilds a row from a stored MigrationRules that has sub rules. Each sub-rule field is
        ''' copied into a new SubRuleInfo, so later changes to the row's Relation affect only that
        ''' new object.
        ''' </summary>
        Public Sub New(ByVal displayName As String, ByVal internalName As String, ByVal subRules As Pelvera.XPlica.Exporting.Model.MetadataSubRules)

            DisplayRule = displayName
            InternalRule = internalName

            subRuleInfo = New SubRuleInfo(subRules.DisplayName, subRules.InternalName, subRules.Operator, subRules.Value, subRules.Type, subRules.Relation)

        End Sub

        ''' <summary>
        ''' Fills both the row's own operator fields and a matching SubRuleInfo from the same
        ''' arguments, so both describe one condition.
        ''' </summary>
        Public Sub New(ByVal displayName As String, ByVal internalName As String, ByVal ruleOperator As String, ByVal fieldValue As String, ByVal fieldType As String, ByVal relationalOperator As String)

            DisplayRule = displayName
            InternalRule = internalName
            Me.RuleOperator = ruleOperator
            Me.FieldValue = fieldValue
            Me.FieldType = fieldType
            Relation = relationalOperator

            subRuleInfo = New SubRuleInfo(displayName, internalName, ruleOperator, fieldValue, fieldType, Relation)

        End Sub

        ''' <summary>
        ''' The list shows this text, which is why the editing methods assign the changed row back
        ''' into RulesList.Items after altering DisplayRule.
        ''' </summary>
        Public Overrides Function ToString() As String

            Return DisplayRule

        End Function
    End Class

    ''' <summary>
    ''' Holds a condition on a user-defined field. For folder and item scopes, Save converts it
    ''' field by field into MetadataSubRules. Relation is the And/Or prefix passed to AddFilterwith,
    ''' or empty when the row was the first one.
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
            Value = fieldValue
            Type = fieldType
            Relation = relationalOperator


        End Sub
    End Class

    ''' <summary>
    ''' One entry of FieldCombo. FieldType decides which operators and value editor
    ''' FieldCombo_SelectionChangeCommitted offers and how AddFilterwith formats the value.
    ''' FieldFrom marks user-defined entries, which AddFilterwith turns into sub rules when
    ''' FieldInternalName is empty.
    ''' </summary>
    Private Class FieldInfo

        Public FieldName As String
        Public FieldCategory As String
        Public FieldInternalName As String
        Public FieldType As String
        Public FieldFrom As FieldComeFrom = FieldComeFrom.MetadataFile

        Public Sub New(ByVal fieldName As String, ByVal fieldCategory As String, ByVal internalName As String, ByVal fieldType As String, ByVal fieldFrom As FieldComeFrom)

            Me.FieldName = fieldName
            Me.FieldCategory = fieldCategory
            FieldInternalName = internalName
            Me.FieldType = fieldType
            Me.FieldFrom = fieldFrom

        End Sub

        ''' <summary>
        ''' The display form used inside DisplayRule; for FieldName Size and FieldCategory Sheet it
        ''' returns Size [Sheet].
        ''' </summary>
        Public Overrides Function ToString() As String

            Return FieldName & " [" & FieldCategory & "]"

        End Function

        ''' <summary>
        ''' The same bracketed format built from the internal name, used for InternalRule. For a
        ''' user-defined field, whose internal name is empty, it returns a space followed by the
        ''' bracketed category.
        ''' </summary>
        Public Function InternalName() As String

            Return FieldInternalName & " [" & FieldCategory & "]"

        End Function

    End Class

#End Region

#Region "Enum"
    ''' <summary>
    ''' Where a field entry came from. Only UserDefinedFields changes behaviour, and only in
    ''' AddFilterwith.
    ''' </summary>
    Private Enum FieldComeFrom
        MetadataFile
        SharePointSystemFields
        UserDefinedFields
    End Enum
#End Region

#Region "Private Function"

    ''' <summary>
    ''' The Shown handler calls this. LoadFields must fill FieldCombo before LoadOperators reads
    ''' FieldCombo.Text. LoadRules runs last so it can enable or disable the bracket and delete
    ''' buttons according to the number of stored rules.
    ''' </summary>
    Public Sub Load()

        Me.Text = _title

        Me.BannerLabel.Text = _bannerText

        Me.ImportLabel.Text = _footerText

        LoadFields(_taskSettings)

        LoadOperators()

        LoadRules(_taskSettings)

    End Sub

    ''' <summary>
    ''' Writes the edited rules back for every flagged scope. Web and list scopes store only the
    ''' display and internal text. Folder and item scopes also copy each row's SubRuleInfo into
    ''' MetadataSubRules. Exceptions are logged but not rethrown, and OKButton_Click still sets
    ''' DialogResult.OK afterwards.
    ''' </summary>
    Public Sub Save()
        Dim itemRule As MigrationRules = Nothing
        Try

            If _isWebCondition = True Then
                ' Clear comes before the rows are appended to this settings property, so the rule
                ' list is rebuilt from RulesList rather than extended.
                _taskSettings.WebMetadataRules.Clear()
                ' An empty RulesList switches the condition off for this scope, while the Import
                ' radio choice is still stored.
                _webRuleSettings.ApplyMigrationCondition = RulesList.Items.Count > 0
                _webRuleSettings.MigrateIfRuleSatisfied = ImportRadioButton.Checked
                For Each Rule As RuleInfo In RulesList.Items
                    _taskSettings.WebMetadataRules.Add(New MigrationRules(Rule.DisplayRule, Rule.InternalRule))
                Next
            End If

            If _isListCondition = True Then
                _taskSettings.ListMetadataRules.Clear()
                _listRuleSettings.ApplyMigrationCondition = RulesList.Items.Count > 0
                _listRuleSettings.MigrateIfRuleSatisfied = ImportRadioButton.Checked
                For Each Rule As RuleInfo In RulesList.Items
                    _taskSettings.ListMetadataRules.Add(New MigrationRules(Rule.DisplayRule, Rule.InternalRule))
                Next
            End If

            If _isFolderCondition = True Then
                _taskSettings.FolderMetadataRules.Clear()
                _folderRuleSettings.ApplyMigrationCondition = RulesList.Items.Count > 0
                _folderRuleSettings.MigrateIfRuleSatisfied = ImportRadioButton.Checked
                For Each Rule As RuleInfo In RulesList.Items
                    ' A new MigrationRules is created on each pass even though the variable is
                    ' reused, so every added entry is a separate object.
                    itemRule = New MigrationRules(Rule.DisplayRule, Rule.InternalRule)

                    ' A row has subRuleInfo only when it came from a user-defined field or from a
                    ' stored rule that had sub rules. Only those rows get a MetadataSubRules.
                    If Rule.subRuleInfo IsNot Nothing Then
                        itemRule.SubRules = New Pelvera.XPlica.Exporting.Model.MetadataSubRules(Rule.subRuleInfo.DisplayName, Rule.subRuleInfo.InternalName, Rule.subRuleInfo.RuleOperator, Rule.subRuleInfo.Value, Rule.subRuleInfo.Type, Rule.subRuleInfo.Relation)
                    End If

                    _taskSettings.FolderMetadataRules.Add(itemRule)
                Next
            End If

            If _isItemCondition = True Then
                _taskSettings.ItemMetadataRules.Clear()
                _itemRuleSettings.ApplyMigrationCondition = RulesList.Items.Count > 0
                _itemRuleSettings.MigrateIfRuleSatisfied = ImportRadioButton.Checked
                For Each Rule As RuleInfo In RulesList.Items
                    itemRule = New MigrationRules(Rule.DisplayRule, Rule.InternalRule)
                    If Rule.subRuleInfo IsNot Nothing Then
                        itemRule.SubRules = New Pelvera.XPlica.Exporting.Model.MetadataSubRules(Rule.subRuleInfo.DisplayName, Rule.subRuleInfo.InternalName, Rule.subRuleInfo.RuleOperator, Rule.subRuleInfo.Value, Rule.subRuleInfo.Type, Rule.subRuleInfo.Relation)
                    End If
                    _taskSettings.ItemMetadataRules.Add(itemRule)
                Next
            End If

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Save", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Shows TipString as a balloon on the shared ExportConditionToolTip, anchored to Parent, for
    ''' 1000 milliseconds. TipCaption becomes the balloon title.
    ''' </summary>
    Private Sub ShowBaloonTooltip(ByVal TipString As String, ByRef Parent As IWin32Window, Optional ByVal TipCaption As String = "", Optional ByRef Tipicon As ToolTipIcon = ToolTipIcon.None)

        Dim ToolTip1 As ToolTip
        ToolTip1 = ExportConditionToolTip
        ToolTip1.ToolTipTitle = TipCaption
        ToolTip1.ShowAlways = False
        ToolTip1.IsBalloon = True
        ToolTip1.Show(TipString, Parent, 1000)

    End Sub

    ''' <summary>
    ''' Enables or disables all bracket, delete and clear buttons together. Callers disable them
    ''' whenever RulesList is empty, because each of them acts on an existing row.
    ''' </summary>
    Private Sub InvalidateFilterOperators(Optional ByVal enabled As Boolean = True)
        Me.OpenBracketButton.Enabled = enabled
        Me.CloseBracketButton.Enabled = enabled

        Me.DeleteOpenBracketButton.Enabled = enabled
        Me.DeleteCloseBracketButton.Enabled = enabled
        Me.DeleteRuleButton.Enabled = enabled
        Me.ClearAllButton.Enabled = enabled
    End Sub

    ''' <summary>
    ''' The null and not-null operators take no value, so all three value editors are disabled for
    ''' them. AddFilterwith then accepts an empty value because it sees that ValueText is disabled.
    ''' </summary>
    Private Sub InvalidateValueText()

        Dim isEnable As Boolean = True

        If OperatorCombo.Text <> ResString.idsIsNull AndAlso OperatorCombo.Text <> ResString.idsIsNNull Then
            isEnable = True
        Else
            isEnable = False
        End If

        ValueText.Enabled = isEnable
        ValueDate.Enabled = isEnable
        ValueCombo.Enabled = isEnable
    End Sub

    ''' <summary>
    ''' Rebuilds FieldCombo and _defaultFields for the current scope. The web scope offers title and
    ''' name. The list scope offers template, base type, path and name. Any other scope gets the
    ''' metadata-file columns first, then the common system fields, then either folder-specific or
    ''' item-specific fields, and finally the user-defined fields. If an exception occurs,
    ''' FieldCombo keeps the entries added before the failure.
    ''' </summary>
    Private Sub LoadFields(ByVal settings As TaskSettings)

        FieldCombo.Items.Clear()

        Try

            _defaultFields = New List(Of String)()

            If _isWebCondition = True Then
                FieldCombo.Items.Add(New FieldInfo(ResString.idsTitle, ResString.office, ResString.idsTitle, ResString.text, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldInfo(ResString.idsName, ResString.office, ResString.idsName, ResString.text, FieldComeFrom.SharePointSystemFields))
            ElseIf _isListCondition = True Then
                FieldCombo.Items.Add(New FieldInfo(ResString.idsTemplate, ResString.office, ResString.idsTemplate, ResString.text, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldInfo(ResString.idsBaseType, ResString.office, ResString.idsBaseType, ResString.text, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldInfo(ResString.idsURIPath, ResString.office, ResString.idsURIPath, ResString.text, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldInfo(ResString.idsName, ResString.office, ResString.idsName, ResString.text, FieldComeFrom.SharePointSystemFields))
            Else

                ' Columns are taken from the lookup content table only when a metadata file name
                ' is set and the table exists. Each column name serves as both the display name
                ' and the internal name.
                If settings.Lookup.MetadataFile <> "" AndAlso Not settings.Lookup.ContentTable Is Nothing Then
                    For Each column As System.Data.DataColumn In settings.Lookup.ContentTable.Columns
                        FieldCombo.Items.Add(New FieldInfo(column.ColumnName, ResString.idsMetadataFile, column.ColumnName, ResString.text, FieldComeFrom.MetadataFile))
                        _defaultFields.Add(column.ColumnName)
                    Next

                End If

                ' Created and Modified are typed as dates, so the value editor switches to the
                ' date picker and AddFilterwith reformats the date. The other system fields are
                ' typed as text.
                FieldCombo.Items.Add(New FieldInfo(ResString.idsCreated, ResString.office, ResString.idsCreated, ResString.rltdate, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldInfo(ResString.idsModified, ResString.office, ResString.idsModified, ResString.rltdate, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldInfo(ResString.idsCreatedBy, ResString.office, ResString.idsCreatedBy, ResString.text, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldInfo(ResString.idsModifiedBy, ResString.office, ResString.idsModifiedBy, ResString.text, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldInfo(ResString.idsCheckedOutto, ResString.office, ResString.idsCheckedOutto, ResString.text, FieldComeFrom.SharePointSystemFields))
                FieldCombo.Items.Add(New FieldInfo(ResString.idsLastCheckOut, ResString.office, ResString.idsLastCheckOut, ResString.text, FieldComeFrom.SharePointSystemFields))

                _defaultFields.Add(ResString.idsCreated)
                _defaultFields.Add(ResString.idsModified)
                _defaultFields.Add(ResString.idsCreatedBy)
                _defaultFields.Add(ResString.idsModifiedBy)
                _defaultFields.Add(ResString.idsCheckedOutto)
                _defaultFields.Add(ResString.idsLastCheckOut)

                ' The folder scope adds path, item count and an integer-typed ID. The item scope
                ' instead adds permission, an integer-typed unique id, document type and the two
                ' version fields.
                If _isFolderCondition = True Then
                    FieldCombo.Items.Add(New FieldInfo(ResString.idsFolderPath, ResString.office, ResString.idsFolderPath, ResString.text, FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldInfo(ResString.idsItemCount, ResString.office, ResString.idsItemCount, ResString.text, FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldInfo(ResString.idsID, ResString.office, ResString.idsID, ResString.integer, FieldComeFrom.SharePointSystemFields))

                    _defaultFields.Add(ResString.idsFolderPath)
                    _defaultFields.Add(ResString.idsItemCount)
                    _defaultFields.Add(ResString.idsID)
                Else
                    FieldCombo.Items.Add(New FieldInfo(ResString.lblPermission, ResString.office, ResString.lblPermission, ResString.text, FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldInfo(ResString.idsUniqueId, ResString.office, ResString.idsUniqueId, ResString.integer, FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldInfo(ResString.idsDocumentType, ResString.office, ResString.idsDocumentType, ResString.text, FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldInfo(ResString.idsMajorVersion, ResString.office, ResString.idsMajorVersion, ResString.text, FieldComeFrom.SharePointSystemFields))
                    FieldCombo.Items.Add(New FieldInfo(ResString.idsMinorVersion, ResString.office, ResString.idsMinorVersion, ResString.text, FieldComeFrom.SharePointSystemFields))

                    _defaultFields.Add(ResString.lblPermission)
                    _defaultFields.Add(ResString.idsUniqueId)
                    _defaultFields.Add(ResString.idsDocumentType)
                    _defaultFields.Add(ResString.idsMajorVersion)
                    _defaultFields.Add(ResString.idsMinorVersion)

                End If
            End If

            ' User-defined fields are added with an empty internal name and their own type, which
            ' makes AddFilterwith store their conditions as sub rules. Entries without a display
            ' name are skipped. Reloading after AddFieldsDialog brings in newly added fields this
            ' way.
            If Not _isListCondition AndAlso Not _isWebCondition Then
                For Each field As Pelvera.XPlica.Exporting.Model.FieldNameCollection In settings.FieldNameCollection
                    If String.IsNullOrEmpty(field.DisplayName) = False Then
                        FieldCombo.Items.Add(New FieldInfo(field.DisplayName, ResString.office, "", field.FieldType, FieldComeFrom.UserDefinedFields))
                    End If
                Next
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "LoadFields", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Refills OperatorCombo. When isContainsRequired is set, only contained-in is offered.
    ''' Otherwise the list has the four relational operators when requested, then greater-or-equal
    ''' and less-or-equal, then contains, begins and ends when isLikeRequired is set. Null and
    ''' not-null follow unless FieldCombo.Text is one of the version or unique-id field names, and
    ''' changed is added last when requested. For example, LoadOperators(False, False) gives
    ''' greater-or-equal, less-or-equal and, for most fields, the two null tests.
    ''' </summary>
    Private Sub LoadOperators(Optional ByVal isLikeRequired As Boolean = True, Optional ByVal isRelationalOperatorsRequired As Boolean = True, Optional ByVal isContainsRequired As Boolean = False, Optional ByVal isChangedRequired As Boolean = False)
        OperatorCombo.Items.Clear()

        If Not isContainsRequired Then


            If isRelationalOperatorsRequired Then
                OperatorCombo.Items.Add(ResString.idsEqualTo)
                OperatorCombo.Items.Add(ResString.idsNotEqualTo)
                OperatorCombo.Items.Add(ResString.idsGreaterthan)
                OperatorCombo.Items.Add(ResString.idsLessthan)

            End If

            OperatorCombo.Items.Add(ResString.idsGreaterorEqualto)
            OperatorCombo.Items.Add(ResString.idsLessorEqualto)
            If isLikeRequired Then
                OperatorCombo.Items.Add(ResString.idsContains)
                OperatorCombo.Items.Add(ResString.idsBegins)
                OperatorCombo.Items.Add(ResString.idsEnds)
            End If

            ' The outcome depends on the text FieldCombo shows at the moment this runs, so the
            ' caller must have set the field before reloading the operators.
            If FieldCombo.Text <> ResString.idsMajorVersionField And FieldCombo.Text <> ResString.idsMinorVersionField AndAlso FieldCombo.Text <> ResString.idsUniqueIdField Then
                OperatorCombo.Items.Add(ResString.idsIsNull)
                OperatorCombo.Items.Add(ResString.idsIsNNull)
            End If

            If isChangedRequired = True Then
                OperatorCombo.Items.Add(ResString.idsChanged)
            End If
        Else
            OperatorCombo.Items.Add(ResString.idsContainedin)
        End If
    End Sub

    ''' <summary>
    ''' For each flagged scope, captures the rule-settings object that Save will write to, sets the
    ''' radio buttons, and copies the stored MigrationRules into RulesList as RuleInfo rows, keeping
    ''' sub rules where present. The stored radio state is used only for a named task that already
    ''' has rules; otherwise Import is selected.
    ''' </summary>
    Private Sub LoadRules(ByVal settings As TaskSettings)

        ' Load Rules

        Try

            If _isWebCondition Then
                _webRuleSettings = settings.WebRuleSettings
                _metadataRules = settings.WebMetadataRules

                ' And evaluates both sides, so WebMetadataRules must not be Nothing even when
                ' TaskName is empty.
                If Not String.IsNullOrEmpty(settings.TaskName) And settings.WebMetadataRules.Count > 0 Then
                    ImportRadioButton.Checked = _webRuleSettings.MigrateIfRuleSatisfied
                    DontImportRadioButton.Checked = Not _webRuleSettings.MigrateIfRuleSatisfied
                Else
                    ImportRadioButton.Checked = True
                End If

                Me.RulesList.Items.Clear()
                ' With no stored rules, Or and the row-editing buttons start disabled, because
                ' there is no row to combine with or edit.
                If _taskSettings.WebMetadataRules.Count = 0 Then
                    Me.OrToFilterButton.Enabled = False
                    Me.InvalidateFilterOperators(False)
                Else
                    Dim iCount As Integer = 0
                    For Each Rule As MigrationRules In _taskSettings.WebMetadataRules

                        If Rule.SubRules Is Nothing Then
                            Me.RulesList.Items.Add(New RuleInfo(Rule.DisplayRule, Rule.InternalRule))
                        Else
                            Me.RulesList.Items.Add(New RuleInfo(Rule.DisplayRule, Rule.InternalRule, Rule.SubRules))
                        End If

                        iCount = iCount + 1
                    Next
                    ' Once rows exist, the And button gets its and-caption and Or is enabled. This
                    ' matches the state AddFilterwith leaves after adding a row.
                    Me.AndToFilterButton.Text = ResString.idsandText
                    Me.OrToFilterButton.Enabled = True
                    Me.InvalidateFilterOperators(True)
                End If

            End If

            If _isListCondition Then
                _listRuleSettings = settings.ListRuleSettings
                _metadataRules = settings.ListMetadataRules

                If Not String.IsNullOrEmpty(settings.TaskName) And settings.ListMetadataRules.Count > 0 Then
                    ImportRadioButton.Checked = _listRuleSettings.MigrateIfRuleSatisfied
                    DontImportRadioButton.Checked = Not _listRuleSettings.MigrateIfRuleSatisfied
                Else
                    ImportRadioButton.Checked = True
                End If

                Me.RulesList.Items.Clear()
                If _taskSettings.ListMetadataRules.Count = 0 Then
                    Me.OrToFilterButton.Enabled = False
                    Me.InvalidateFilterOperators(False)
                Else
                    Dim iCount As Integer = 0
                    For Each Rule As MigrationRules In _taskSettings.ListMetadataRules
                        If Rule.SubRules Is Nothing Then
                            Me.RulesList.Items.Add(New RuleInfo(Rule.DisplayRule, Rule.InternalRule))
                        Else
                            Me.RulesList.Items.Add(New RuleInfo(Rule.DisplayRule, Rule.InternalRule, Rule.SubRules))
                        End If
                        iCount = iCount + 1
                    Next
                    Me.AndToFilterButton.Text = ResString.idsandText
                    Me.OrToFilterButton.Enabled = True
                    Me.InvalidateFilterOperators(True)
                End If
            End If

            If _isFolderCondition Then
                _folderRuleSettings = settings.FolderRuleSettings
                _metadataRules = settings.FolderMetadataRules

                If Not String.IsNullOrEmpty(settings.TaskName) And settings.FolderMetadataRules.Count > 0 Then
                    ImportRadioButton.Checked = _folderRuleSettings.MigrateIfRuleSatisfied
                    DontImportRadioButton.Checked = Not _folderRuleSettings.MigrateIfRuleSatisfied
                Else
                    ImportRadioButton.Checked = True
                End If

                Me.RulesList.Items.Clear()
                If _taskSettings.FolderMetadataRules.Count = 0 Then
                    Me.OrToFilterButton.Enabled = False
                    Me.InvalidateFilterOperators(False)
                Else
                    Dim iCount As Integer = 0
                    For Each Rule As MigrationRules In _taskSettings.FolderMetadataRules


                        If Rule.SubRules Is Nothing Then
                            Me.RulesList.Items.Add(New RuleInfo(Rule.DisplayRule, Rule.InternalRule))
                        Else
                            Me.RulesList.Items.Add(New RuleInfo(Rule.DisplayRule, Rule.InternalRule, Rule.SubRules))
                        End If
                        iCount = iCount + 1
                    Next
                    Me.AndToFilterButton.Text = ResString.idsandText
                    Me.OrToFilterButton.Enabled = True
                    Me.InvalidateFilterOperators(True)
                End If

            End If

            If _isItemCondition Then
                _itemRuleSettings = settings.ItemRuleSettings
                _metadataRules = settings.ItemMetadataRules

                If Not String.IsNullOrEmpty(settings.TaskName) And settings.ItemMetadataRules.Count > 0 Then
                    ImportRadioButton.Checked = _itemRuleSettings.MigrateIfRuleSatisfied
                    DontImportRadioButton.Checked = Not _itemRuleSettings.MigrateIfRuleSatisfied
                Else
                    ImportRadioButton.Checked = True
                End If

                Me.RulesList.Items.Clear()
                If _taskSettings.ItemMetadataRules.Count = 0 Then
                    Me.OrToFilterButton.Enabled = False
                    Me.InvalidateFilterOperators(False)
                Else
                    Dim iCount As Integer = 0
                    For Each Rule As MigrationRules In _taskSettings.ItemMetadataRules

                        If Rule.SubRules Is Nothing Then
                            Me.RulesList.Items.Add(New RuleInfo(Rule.DisplayRule, Rule.InternalRule))
                        Else
                            Me.RulesList.Items.Add(New RuleInfo(Rule.DisplayRule, Rule.InternalRule, Rule.SubRules))
                        End If
                        iCount = iCount + 1
                    Next
                    Me.AndToFilterButton.Text = ResString.idsandText
                    Me.OrToFilterButton.Enabled = True
                    Me.InvalidateFilterOperators(True)
                End If

            End If

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "LoadRules", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Shared handler for And and Or. After ValidateControls passes, it adds a row with the
    ''' matching relation prefix; AddFilterwith drops the prefix when the list is empty.
    ''' </summary>
    Private Sub FilterButtonAction(ByVal sender As Object, ByVal e As System.EventArgs) Handles OrToFilterButton.Click, AndToFilterButton.Click
        If ValidateControls() Then
            If sender Is AndToFilterButton Then
                AddFilterwith(ResString.idsand)
            ElseIf sender Is OrToFilterButton Then
                AddFilterwith(ResString.idsor)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Routes each row-editing button by its sender. Clear all empties the list, resets the And
    ''' caption to the literal And, and disables Or and the editing buttons. OK is re-enabled after
    ''' any of these actions, since each may change the rules.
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
            Me.RulesList.Items.Clear()
            Me.AndToFilterButton.Text = "And"
            Me.OrToFilterButton.Enabled = False
            Me.InvalidateFilterOperators(False)
        End If

        Me.OKButton.Enabled = True

    End Sub

    ''' <summary>
    ''' Checks bracket balance over all rows, in list order, using only the internal text. The
    ''' counts are running totals, and the loop stops as soon as close brackets outnumber open ones,
    ''' so the result is then False. Otherwise the result is True only if the totals are equal at
    ''' the end. For example, a first row ending in a close bracket gives 0 opens and 1 close and
    ''' stops with False. The Finally block computes the result even after a logged exception.
    ''' </summary>
    Private Function ValidateCriteria() As Boolean
        Dim openCount As Integer = 0
        Dim closeCount As Integer = 0
        Dim returnValue As Boolean = False

        Try
            For Each item As RuleInfo In RulesList.Items

                ' A sub-rule row starts with an empty internal text, so its brackets count only
                ' once AddLeftRightParan has appended them there.
                openCount = openCount + Occurrence(item.InternalRule, ResString.openBracket)
                closeCount = closeCount + Occurrence(item.InternalRule, ResString.closeBracket)
                If closeCount > openCount Then
                    Exit For
                End If
            Next
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "ValidateCriteria", ex.Message)
        Finally
            returnValue = openCount = closeCount
        End Try


        Return returnValue

    End Function

    ''' <summary>
    ''' Counts matches by calling IndexOf repeatedly, each time starting one character past the
    ''' previous hit, so overlapping matches are counted. The loop runs once more than the number of
    ''' hits, which the final decrement removes. For source ((a and keyword (, hits are found at 0
    ''' and 1, then -1 ends the loop; that is 3 passes and a result of 2. After a logged exception
    ''' the function falls through and returns 0.
    ''' </summary>
    Public Function Occurrence(ByVal source As String, ByVal keyword As String) As Integer

        Try
            Dim i As Integer = -1
            Dim totalOccurrence As Integer = 0
            Do
                i = source.IndexOf(keyword, i + 1)
                totalOccurrence = totalOccurrence + 1
            Loop While (i <> -1)
            totalOccurrence = totalOccurrence - 1

            Return totalOccurrence

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Occurrence", ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Hides the base Validate for calls made through this class. It runs the form's standard
    ''' control validation first, then the bracket check, and warns the user when the brackets do
    ''' not balance. OKButton_Click relies on a False result to skip Save and keep the dialog open.
    ''' </summary>
    Public Overloads Function Validate() As Boolean

        Dim isValid As Boolean = False
        Try

            If MyBase.Validate = False Then Return False
            If ValidateCriteria() = True Then
                isValid = True
            Else
                MessageBox.Show(ResString.idsClosingBracketErr, ResString.app2001, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                isValid = False
            End If
        Catch ex As Exception
            isValid = False
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "Validate", ex.Message)
        End Try

        Return isValid

    End Function


    ''' <summary>
    ''' Checks the editor before a row is added. A field and an operator must be chosen, and for an
    ''' integer-typed field the value must parse as an Integer unless the operator is null or
    ''' not-null. For example, 42 passes, while 4.2 or an empty box fails and moves focus to
    ''' ValueText. Other field types are not checked here; AddFilterwith handles an empty value
    ''' itself.
    ''' </summary>
    Private Function ValidateControls()

        Dim selectedField As FieldInfo = Nothing
        Dim iValue As Integer = 0
        Dim isValid As Boolean = False

        Try

            ' selectedField stays Nothing when no item is selected, and the integer test is then
            ' skipped.
            If FieldCombo.SelectedItem IsNot Nothing Then
                selectedField = CType(FieldCombo.SelectedItem, FieldInfo)
            End If

            If FieldCombo.Text.Trim = String.Empty Then
                MessageBox.Show(ResString.idsSpecifyField, Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                If FieldCombo.CanFocus Then FieldCombo.Focus()
                isValid = False
            ElseIf OperatorCombo.Text.Trim = String.Empty Then
                MessageBox.Show(ResString.idsSpecifyOperator, Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                If OperatorCombo.CanFocus Then OperatorCombo.Focus()
                isValid = False
            ElseIf Not selectedField Is Nothing AndAlso selectedField.FieldType = ResString.integer Then
                If OperatorCombo.Text.Trim = ResString.idsIsNull Or OperatorCombo.Text.Trim = ResString.idsIsNNull Then
                    isValid = True
                Else
                    If Integer.TryParse(ValueText.Text, iValue) = False Then
                        MessageBox.Show(ResString.idsSpecifyIntegerValue, Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                        If ValueText.CanFocus Then ValueText.Focus()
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
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "ValidateControls", ex.Message)
        End Try

        Return isValid

    End Function

    ''' <summary>
    ''' Builds one RuleInfo from the current field, operator and value. The value comes from
    ''' whichever editor is visible. Each operator or field type picks a template of ResString
    ''' pieces, built from FieldInfo.ToString for DisplayRule and from FieldInfo.InternalName for
    ''' InternalRule. An empty value is accepted only when ValueText is disabled, that is, for a
    ''' null operator; otherwise a balloon asks for a value.
    ''' </summary>
    Private Sub AddFilterwith(ByVal strAndOr As String)

        Try
            Dim strInternalCaml As String
            Dim strCaml As String
            Dim fi As FieldInfo
            Dim txtValue As String
            Dim rule As RuleInfo = Nothing

            Dim subRule As SubRuleInfo = Nothing

            ' IIf evaluates both branches and returns Object, which is converted back to String
            ' here. When the list is empty the prefix becomes empty, so the first row never starts
            ' with And or Or.
            strAndOr = IIf(RulesList.Items.Count > 0, strAndOr, "")

            fi = CType(FieldCombo.SelectedItem, FieldInfo)

            ' ValueText is checked first, then ValueDate, with ValueCombo as the fallback.
            If ValueText.Visible Then
                txtValue = ValueText.Text

            ElseIf ValueDate.Visible Then
                txtValue = ValueDate.Text

            Else
                txtValue = ValueCombo.Text
            End If

            If txtValue <> "" Or ValueText.Enabled = False Then

                ' A user-defined field has no internal name, so its condition is recorded as a
                ' SubRuleInfo holding the name, operator, raw value, type and relation. The row's
                ' InternalRule is then left empty.
                If fi.FieldFrom = FieldComeFrom.UserDefinedFields Then
                    subRule = Nothing

                    If String.IsNullOrEmpty(fi.FieldInternalName) Then
                        subRule = New SubRuleInfo(fi.FieldName, "", OperatorCombo.Text, txtValue, fi.FieldType, strAndOr)
                    End If

                End If

                ' The order of this if chain matters. Operator checks come first, then the
                ' template and base-type fields, then the changed operator, then field types. So
                ' contains on a date field uses the contains template rather than the date format.
                If OperatorCombo.Text = ResString.idsIsNull OrElse OperatorCombo.Text = ResString.idsIsNNull Then
                    strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text
                    strCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.conditionbetween & OperatorCombo.Text
                ElseIf OperatorCombo.Text = ResString.idsBegins Then
                    ' Begins, ends and contains all use the contains condition in the internal
                    ' text, with ResString.appendstring placed after, before, or on both sides of
                    ' the value. The display text keeps the chosen operator and the raw value.
                    strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionContains & Quotes(txtValue & ResString.appendstring)
                    strCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(txtValue)
                ElseIf OperatorCombo.Text = ResString.idsEnds Then
                    strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionContains & Quotes(ResString.appendstring & txtValue)
                    strCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(txtValue)
                ElseIf OperatorCombo.Text = ResString.idsContains Then
                    strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionContains & Quotes(ResString.appendstring & txtValue & ResString.appendstring)
                    strCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(txtValue)
                ElseIf OperatorCombo.Text = ResString.idsContainedin Then
                    ' Contained-in builds a grouped internal rule that tests the value three ways:
                    ' wrapped in the multimodules pieces, equal to it, and wrapped in
                    ' appendstring. It ends with ResString.closeBracket, which ValidateCriteria
                    ' counts like any other bracket.
                    strInternalCaml = strAndOr & ResString.ruleStart & fi.InternalName & ResString.conditionContains & Quotes(ResString.multimodules1 & txtValue & ResString.multimodules2) & ResString.ruleBetween & fi.InternalName & ResString.ruleEquals & Quotes(txtValue) & ResString.ruleBetweenLast & fi.InternalName & ResString.conditionContains & Quotes(ResString.appendstring & txtValue & ResString.appendstring) & ResString.closeBracket
                    strCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(txtValue)

                ElseIf fi.FieldName = ResString.idsTemplate Then
                    If txtValue = ResString.genericList Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(1200)
                    ElseIf txtValue = ResString.vwdResTskList Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(201)
                    ElseIf txtValue = ResString.idsDiscussionLiteral Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(104)
                    ElseIf txtValue = ResString.vwSurvey Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(303)
                    ElseIf txtValue = ResString.vwIssue Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(302)
                    ElseIf txtValue = ResString.idsAnnouncement Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(105)
                    ElseIf txtValue = ResString.vwContact Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(120)
                    ElseIf txtValue = ResString.vwEvents Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(130)
                    ElseIf txtValue = ResString.vwTask Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(110)
                    ElseIf txtValue = ResString.idsCalenderLiteral Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(204)
                    ElseIf txtValue = ResString.vwLinks Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(108)
                    ElseIf txtValue = ResString.classicCalender Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(101)
                    ElseIf txtValue = ResString.idsTasks Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(106)
                    ElseIf txtValue = ResString.idsProjects Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(150)
                    ElseIf txtValue = ResString.idsSP2013SitePages Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(100)
                    ElseIf txtValue = ResString.blog Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(212)
                    ElseIf txtValue = ResString.idsCustomList Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(-1)
                    ElseIf txtValue = ResString.idsDocumentLibrary Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(1100)
                    ElseIf txtValue = ResString.idsSharePointGroups Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(103)
                    ElseIf txtValue = ResString.idsPictureLibrary Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(114)
                    ElseIf txtValue = ResString.DataConnectionLibrary Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(116)
                    ElseIf txtValue = ResString.DesignCatalog Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(207)
                    ElseIf txtValue = ResString.MasterCatalog Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(200)
                    ElseIf txtValue = ResString.ThemeCatalog Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(202)
                    ElseIf txtValue = ResString.SolutionCatalog Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(117)
                    ElseIf txtValue = ResString.SearchConfigurationList Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(109)
                    ElseIf txtValue = ResString.BrowserXmlCatalog Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(301)
                    ElseIf txtValue = ResString.idsLists Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(102)
                    ElseIf txtValue = ResString.listTemplate107 Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(107)
                    ElseIf txtValue = ResString.WebPartCatalog Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(210)
                    ElseIf txtValue = ResString.idsReportList Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(211)
                    ElseIf txtValue = ResString.ListTemplateCatalog Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(112)
                    ElseIf txtValue = ResString.XMLForm Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(119)
                    ElseIf txtValue = ResString.CustomGrid Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(113)
                    ElseIf txtValue = ResString.idsWorkFlowList Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(111)
                    ElseIf txtValue = ResString.HTMLFolder Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(140)
                    ElseIf txtValue = ResString.idsGanttChart Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(118)
                    ElseIf txtValue = ResString.XmlSchema Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(115)
                    End If
                    strCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(txtValue)
                ElseIf fi.FieldName = ResString.idsBaseType Then
                    If txtValue = ResString.vwLinks Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(3)
                    ElseIf txtValue = ResString.idsDocumentLibrary Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(5)
                    ElseIf txtValue = ResString.Webs Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(0)
                    ElseIf txtValue = ResString.classicCalender Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(1)
                    ElseIf txtValue = ResString.idsLists Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(4)
                    End If
                    strCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(txtValue)
                ElseIf OperatorCombo.Text = ResString.idsChanged Then
                    If ValueCombo.Text = ResString.created Or ValueCombo.Text = ResString.modified Or ValueCombo.Text = ResString.createdBy Or ValueCombo.Text = ResString.modifiedBy Or ValueCombo.Text = ResString.checkedOutTo Or ValueCombo.Text = ResString.lastCheckOut Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.ChangedLookupString & ValueCombo.Text
                        strCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.declearativewebChangedData & ValueCombo.Text & ResString.declearativeChangedByuserstring
                    ElseIf ValueCombo.Text = ResString.idsUser Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.currentuserstring
                        strCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.declearativeChangedValue & ValueCombo.Text
                    ElseIf ValueCombo.Text = ResString.declearativewebLastYear Or ValueCombo.Text = ResString.declearativewebcurrentweek Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.ChangedByuserstring & ValueCombo.Text
                        strCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.declearativewebChangedData & ValueCombo.Text & ResString.declearativeChangedByuserstring
                    ElseIf ValueCombo.Text = ResString.idsCurrentMonth Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.currentwebtime
                        strCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.declearativeChangedValue & ValueCombo.Text
                    End If
                ElseIf fi.FieldType = ResString.rltdate Then

                    Dim dtDummy As Date = Nothing
                    If DateTime.TryParse(txtValue, dtDummy) Then
                        strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.multimodules & dtDummy.ToString(ResString.dateFormat) & ResString.declearativeDate
                        strCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.conditionbetween & OperatorCombo.Text & ResString.multimodules & txtValue & ResString.declearativeDate
                    End If
                ElseIf fi.FieldName.ToLower = ResString.idsOwnerName And fi.FieldType = ResString.text Then
                    If txtValue.LastIndexOf("."c) <= 0 Then

                        txtValue = txtValue & "@"

                    End If
                    strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(txtValue)
                    strCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(txtValue)
                ElseIf fi.FieldName = ResString.idsUniqueId Or fi.FieldType = ResString.integer Or fi.FieldType = ResString.choice Then
                    strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & txtValue
                    strCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & txtValue
                Else
                    strInternalCaml = strAndOr & ResString.conditionstart & fi.InternalName & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(txtValue)
                    strCaml = strAndOr & ResString.conditionstart & fi.ToString & ResString.conditionbetween & OperatorCombo.Text & ResString.spaceBetweenConditions & Quotes(txtValue)
                End If


                ' Sub-rule rows get an empty InternalRule. subRuleInfo is assigned for every row,
                ' and stays Nothing for ordinary fields, which is how Save tells the two kinds
                ' apart.
                If subRule IsNot Nothing Then
                    rule = New RuleInfo(strCaml, "")
                Else
                    rule = New RuleInfo(strCaml, strInternalCaml)
                End If
                rule.subRuleInfo = subRule

                RulesList.Items.Add(rule)

                ' Once a row exists, And gets its and-caption, Or becomes available and the
                ' row-editing buttons are enabled. The Finally block enables those buttons again
                ' even when building the row failed.
                Me.AndToFilterButton.Text = ResString.idsandText
                Me.OrToFilterButton.Enabled = True
                Me.InvalidateFilterOperators(True)

            Else
                ShowBaloonTooltip(ResString.wizardToolTipLine1, ValueText, "")
                ShowBaloonTooltip(ResString.wizardToolTipLine1, ValueText, "")
                ValueText.Focus()
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "AddFilterwith", ex.Message)
        Finally
            Me.InvalidateFilterOperators(True)
        End Try
    End Sub

    ''' <summary>
    ''' Adds an open bracket before, or a close bracket after, the selected row's condition in both
    ''' texts. Row 0 has no relation prefix, so its open bracket goes at the very start. Later rows
    ''' keep their first four characters, the relation prefix, and get the bracket inserted right
    ''' after them. A sub-rule row with an empty internal text just gets the bracket appended there.
    ''' Close brackets are always appended at the end.
    ''' </summary>
    Private Sub AddLeftRightParan(ByVal operateLeftParan As Boolean)
        Try
            Dim displayCaml As String
            Dim internalCaml As String
            Dim listIndex As Integer = RulesList.SelectedIndex
            Dim item As RuleInfo = DirectCast(RulesList.Items(listIndex), RuleInfo)

            If RulesList.Items.Count > 0 And listIndex >= 0 Then
                displayCaml = item.DisplayRule
                internalCaml = item.InternalRule

                If operateLeftParan Then
                    If listIndex = 0 Then
                        displayCaml = ResString.openBracket & displayCaml
                        internalCaml = ResString.openBracket & internalCaml
                    Else
                        displayCaml = displayCaml.Substring(0, 4) + ResString.openBracket + displayCaml.Substring(4)
                        If Not String.IsNullOrEmpty(internalCaml) Then
                            internalCaml = internalCaml.Substring(0, 4) + ResString.openBracket + internalCaml.Substring(4)
                        Else
                            internalCaml = internalCaml + ResString.openBracket
                        End If
                    End If
                Else
                    displayCaml += ResString.closeBracket
                    internalCaml += ResString.closeBracket
                End If
                item.DisplayRule = displayCaml
                item.InternalRule = internalCaml
                RulesList.Items(listIndex) = item
            End If

        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "AddLeftRightParan", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reverses AddLeftRightParan, removing a single character per call. For row 0, a leading open
    ''' bracket is removed from both texts. For later rows, an internal text shorter than four
    ''' characters that starts with the bracket is a sub-rule row: the bracket is cut from the start
    ''' of the internal text and from position 4 of the display text. Otherwise a bracket at
    ''' position 4 of the internal text is cut from both. A close bracket is removed from the end of
    ''' both only when the internal text ends with one.
    ''' </summary>
    Private Sub RemoveLeftRightParan(ByVal operateLeftParan As Boolean)

        Try
            Dim displayCaml As String
            Dim internalCaml As String

            Dim listIndex As Integer = RulesList.SelectedIndex
            Dim item As RuleInfo = DirectCast(RulesList.Items(listIndex), RuleInfo)

            If RulesList.Items.Count > 0 And listIndex >= 0 Then
                displayCaml = item.DisplayRule
                internalCaml = item.InternalRule
                If operateLeftParan Then
                    If listIndex = 0 Then
                        If internalCaml.StartsWith(ResString.openBracket) Then
                            displayCaml = displayCaml.Substring(1)
                            internalCaml = internalCaml.Substring(1)
                        End If
                    Else
                        If internalCaml.StartsWith(ResString.openBracket) And internalCaml.Length < 4 Then
                            displayCaml = displayCaml.Substring(0, 4) + displayCaml.Substring(5)
                            internalCaml = internalCaml.Substring(1)
                        ElseIf internalCaml.IndexOf(ResString.openBracket, 4, 1) <> -1 Then
                            displayCaml = displayCaml.Substring(0, 4) + displayCaml.Substring(5)
                            internalCaml = internalCaml.Substring(0, 4) + internalCaml.Substring(5)
                        End If
                    End If
                ElseIf internalCaml.EndsWith(ResString.closeBracket) Then
                    displayCaml = displayCaml.Substring(0, displayCaml.Length - 1)
                    internalCaml = internalCaml.Substring(0, internalCaml.Length - 1)
                End If

                item.DisplayRule = displayCaml
                item.InternalRule = internalCaml
                RulesList.Items(listIndex) = item
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "RemoveLeftRightParan", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Removes the selected row, then strips the relation prefix from whichever row is now first,
    ''' keeping the rule that the first row has no relation. Ordinary rows are detected by their
    ''' internal text and lose four characters from both texts. Sub-rule rows, whose internal text
    ''' is empty, are detected by their display text and also get their sub-rule Relation cleared.
    ''' When the list becomes empty, the buttons return to their empty-list state.
    ''' </summary>
    Private Sub RemoveSelectedItem()

        Try
            Dim listIndex As Integer

            listIndex = RulesList.SelectedIndex
            If listIndex <> -1 Then RulesList.Items.RemoveAt(listIndex)

            If RulesList.Items.Count > 0 Then
                Dim item As RuleInfo = CType(RulesList.Items.Item(0), RuleInfo)

                If item.InternalRule.StartsWith(ResString.idsand) Then
                    item.InternalRule = item.InternalRule.Substring(4)
                    item.DisplayRule = item.DisplayRule.Substring(4)
                ElseIf item.InternalRule.StartsWith(ResString.idsor) Then
                    item.InternalRule = item.InternalRule.Substring(4)
                    item.DisplayRule = item.DisplayRule.Substring(4)
                ElseIf item.DisplayRule.StartsWith(ResString.idsand) Then
                    item.DisplayRule = item.DisplayRule.Substring(4)
                    item.subRuleInfo.Relation = String.Empty
                ElseIf item.DisplayRule.StartsWith(ResString.idsor) Then
                    item.DisplayRule = item.DisplayRule.Substring(4)
                    item.subRuleInfo.Relation = String.Empty
                End If

                RulesList.Items(0) = item

                ' Selecting row 0 keeps a selection in place, so the bracket buttons still act on
                ' a row.
                RulesList.SelectedIndex = 0

                Me.InvalidateFilterOperators(True)
            Else
                Me.AndToFilterButton.Text = "And"
                Me.OrToFilterButton.Enabled = False
                Me.InvalidateFilterOperators(False)
            End If
        Catch ex As Exception
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "RemoveSelectedItem", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Re-checks whether the value editors accept input each time the user commits an operator.
    ''' </summary>
    Private Sub OperatorCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles OperatorCombo.SelectionChangeCommitted
        Me.InvalidateValueText()
    End Sub

    ''' <summary>
    ''' Sets up the operators and the value editor for the chosen field. And is always enabled here;
    ''' Or only when a row exists to combine with. The checks run in order: created and modified by
    ''' name, then title or integer and choice types, then the document-type, version and unique-id
    ''' names, then multi-value types, boolean, list type, base type, date type, and finally a text
    ''' fallback. For example, an integer user-defined field takes the second branch: no like
    ''' operators and a cleared ValueText.
    ''' </summary>
    Private Sub FieldCombo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles FieldCombo.SelectionChangeCommitted
        Dim field As FieldInfo
        Me.OKButton.Enabled = True
        Me.AndToFilterButton.Enabled = True
        Me.OrToFilterButton.Enabled = Me.RulesList.Items.Count > 0
        field = CType(FieldCombo.SelectedItem, FieldInfo)
        If Not field Is Nothing Then
            Dim fieldName As String = field.FieldName.ToLower
            If fieldName = ResString.idsModifiedLower OrElse fieldName = ResString.idsCreatedLower Then
                Me.LoadOperators(False)
                ValueText.Visible = False
                ValueCombo.Visible = False
                ValueDate.Visible = True
                Me.lblValue.Text = ResString.idsDate
            ElseIf fieldName = ResString.idsTitleLower OrElse field.FieldType = ResString.integer OrElse field.FieldType = ResString.choice Then
                Me.LoadOperators(False)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True

                If fieldName = ResString.idsTitleLower Then
                    Me.lblValue.Text = ResString.idsTitleValue
                Else
                    Me.lblValue.Text = ResString.idsDate
                End If
                ValueText.Text = ""

            ElseIf fieldName = ResString.idsDocumentTypeLower Or fieldName = ResString.idsMinorVersionLower Or fieldName = ResString.idsMajorVersionLower Or fieldName = ResString.idsUniqueIdLower Then
                ' These named fields get the like operators but no relational ones, with the value
                ' typed into ValueText.
                Me.LoadOperators(True, False)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
            ElseIf field.FieldType = ResString.values Or field.FieldType = ResString.multiValues Or field.FieldType = ResString.multiLookup Then
                ' Multi-valued types offer only contained-in, which AddFilterwith expands into its
                ' grouped rule.
                Me.LoadOperators(False, False, True)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                Me.lblValue.Text = ResString.idsDate
                ValueText.Text = ""
            ElseIf field.FieldType = ResString.boolean Then
                ' Boolean, list-type and base-type fields take their value from a ValueCombo list.
                ' LoadOperators(False, False) leaves greater-or-equal, less-or-equal and the null
                ' tests.
                Me.LoadOperators(False, False)
                ValueText.Visible = False
                ValueCombo.Visible = True
                ValueDate.Visible = False
                Me.LoadBooleanValues()
                'Adding ListType to the Combo
            ElseIf fieldName = ResString.idsListType Then
                Me.LoadOperators(False, False)
                ValueText.Visible = False
                ValueCombo.Visible = True
                ValueDate.Visible = False
                Me.LoadListType()
            ElseIf fieldName = ResString.BaseType Then
                Me.LoadOperators(False, False)
                ValueText.Visible = False
                ValueCombo.Visible = True
                ValueDate.Visible = False
                Me.LoadBaseType()

            ElseIf field.FieldType = ResString.rltdate Then
                Me.LoadOperators(False)
                ValueDate.Visible = True
                ValueCombo.Visible = False
                ValueText.Visible = False
                ValueText.Text = ""
            Else
                Me.LoadOperators(True, False)
                ValueDate.Visible = False
                ValueCombo.Visible = False
                ValueText.Visible = True
                Me.lblValue.Text = ResString.idsDate
                ValueText.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills ValueCombo with the list-type names that the template branch of AddFilterwith maps to
    ''' codes. Sorted reorders them alphabetically, so their position carries no meaning.
    ''' </summary>
    Private Sub LoadListType()    'Loading listtype values to the dropbox
        ValueCombo.Items.Clear()
        ValueCombo.Items.Add(ResString.genericList)
        ValueCombo.Items.Add(ResString.vwdResTskList)
        ValueCombo.Items.Add(ResString.idsDiscussionLiteral)
        ValueCombo.Items.Add(ResString.vwSurvey)
        ValueCombo.Items.Add(ResString.vwIssue)
        ValueCombo.Items.Add(ResString.idsAnnouncement)
        ValueCombo.Items.Add(ResString.vwContact)
        ValueCombo.Items.Add(ResString.vwEvents)
        ValueCombo.Items.Add(ResString.vwTask)
        ValueCombo.Items.Add(ResString.idsCalenderLiteral)
        ValueCombo.Items.Add(ResString.vwLinks)
        ValueCombo.Items.Add(ResString.classicCalender)
        ValueCombo.Items.Add(ResString.idsTasks)
        ValueCombo.Items.Add(ResString.idsProjects)
        ValueCombo.Items.Add(ResString.idsSP2013SitePages)
        ValueCombo.Items.Add(ResString.blog)
        ValueCombo.Items.Add(ResString.idsDocumentLibrary)
        ValueCombo.Items.Add(ResString.idsSharePointGroups)
        ValueCombo.Items.Add(ResString.idsPictureLibrary)
        ValueCombo.Items.Add(ResString.DataConnectionLibrary)
        ValueCombo.Items.Add(ResString.DesignCatalog)
        ValueCombo.Items.Add(ResString.MasterCatalog)
        ValueCombo.Items.Add(ResString.ThemeCatalog)
        ValueCombo.Items.Add(ResString.SearchConfigurationList)
        ValueCombo.Items.Add(ResString.BrowserXmlCatalog)
        ValueCombo.Items.Add(ResString.idsLists)
        ValueCombo.Items.Add(ResString.listTemplate107)
        ValueCombo.Items.Add(ResString.WebPartCatalog)
        ValueCombo.Items.Add(ResString.idsReportList)
        ValueCombo.Items.Add(ResString.XMLForm)
        ValueCombo.Items.Add(ResString.CustomGrid)
        ValueCombo.Items.Add(ResString.idsWorkFlowList)
        ValueCombo.Items.Add(ResString.XmlSchema)
        ValueCombo.Sorted = True

    End Sub
    ''' <summary>
    ''' Offers the four names that the base-type branch of AddFilterwith maps to codes, sorted
    ''' alphabetically.
    ''' </summary>
    Private Sub LoadBaseType()    'Loading BaseType values to the dropbox
        ValueCombo.Items.Clear()
        ValueCombo.Items.Add(ResString.idsDocumentLibrary)
        ValueCombo.Items.Add(ResString.Webs)
        ValueCombo.Items.Add(ResString.classicCalender)
        ValueCombo.Items.Add(ResString.idsLists)
        ValueCombo.Sorted = True
    End Sub

    ''' <summary>
    ''' Offers six boolean spellings in alphabetical order. The index 0 selected by
    ''' OperatorCombo_SelectedIndexChanged is therefore the alphabetically first entry, which need
    ''' not be a yes value.
    ''' </summary>
    Private Sub LoadBooleanValues()
        ValueCombo.Items.Clear()
        ValueCombo.Items.Add(ResString.idsYes)
        ValueCombo.Items.Add(ResString.idsno)
        ValueCombo.Items.Add(ResString.idsYesValue)
        ValueCombo.Items.Add(ResString.idsNoValue)
        ValueCombo.Items.Add(ResString.idsYesCheckAddon)
        ValueCombo.Items.Add(ResString.idsNoCheckAddon)
        ValueCombo.Sorted = True
    End Sub

    ''' <summary>
    ''' Switches the value editor when the operator changes. The changed operator replaces
    ''' ValueCombo's items with the change options and shows that combo. Major and minor version
    ''' fields use ValueText. Otherwise the field type picks the date picker, the boolean combo with
    ''' its first entry selected, or the text box.
    ''' </summary>
    Private Sub OperatorCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OperatorCombo.SelectedIndexChanged
        Try
            If OperatorCombo.Text = ResString.idsChanged Then
                ValueCombo.Items.Clear()

                ValueCombo.Items.Add(ResString.created)
                ValueCombo.Items.Add(ResString.checkedOutTo)
                ValueCombo.Items.Add(ResString.modified)
                ValueCombo.Items.Add(ResString.createdBy)
                ValueCombo.Items.Add(ResString.lastCheckOut)
                ValueCombo.Items.Add(ResString.modifiedBy)
                ValueCombo.Items.Add(ResString.declearativewebLastYear)
                ValueCombo.Items.Add(ResString.declearativewebcurrentweek)
                ValueCombo.Items.Add(ResString.idsUser)
                ValueCombo.Items.Add(ResString.idsCurrentMonth)

                ValueCombo.Visible = True
                ValueText.Visible = False
                ValueDate.Visible = False
            ElseIf String.Equals(FieldCombo.Text.Trim, ResString.idsMajorVersionText, StringComparison.InvariantCultureIgnoreCase) Then
                ValueCombo.Visible = False
                ValueDate.Visible = False
                ValueText.Visible = True
                ' ValueCombo is not refilled here, so the version value is typed in ValueText.
                ' SelectedIndex is set only when ValueCombo has items.
                If ValueCombo.Items.Count > 0 Then ValueCombo.SelectedIndex = 0
            ElseIf String.Equals(FieldCombo.Text.Trim, ResString.idsMinorVersionText, StringComparison.InvariantCultureIgnoreCase) Then
                ValueCombo.Visible = False
                ValueDate.Visible = False
                ValueText.Visible = True
                If ValueCombo.Items.Count > 0 Then ValueCombo.SelectedIndex = 0

            Else
                Dim item As FieldInfo
                item = CType(FieldCombo.SelectedItem, FieldInfo)
                If Not item Is Nothing Then
                    If item.FieldType = ResString.rltdate Then
                        ValueText.Visible = False
                        ValueCombo.Visible = False
                        ValueDate.Visible = True
                    ElseIf item.FieldType = ResString.boolean Then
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
            Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "OperatorCombo_SelectedIndexChanged", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Closes without calling Save, so TaskSettings keeps its previous rules.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Save runs only after Validate passes. Setting DialogResult then closes the modal dialog with
    ''' OK; a failed validation leaves it open for correction.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click
        If Me.Validate Then
            Me.Save()
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    ''' <summary>
    ''' Load runs on Shown rather than in the constructor, so Title, BannerText and FooterText set
    ''' after construction are already in place. OK starts enabled only when stored rules exist, and
    ''' And and Or stay disabled until a field is chosen.
    ''' </summary>
    Private Sub MigrationConditionsDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        Me.Load()

        OKButton.Enabled = Me.RulesList.Items.Count > 0

        Me.AndToFilterButton.Enabled = False
        Me.OrToFilterButton.Enabled = False

    End Sub

    ''' <summary>
    ''' A change of import mode on its own is something to save, so OK is enabled even when no rows
    ''' were edited.
    ''' </summary>
    Private Sub ImportRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportRadioButton.CheckedChanged, DontImportRadioButton.CheckedChanged
        Me.OKButton.Enabled = True

    End Sub

#End Region

#Region "Public Fields"
    ''' <summary>
    ''' Write-only; only Load reads the stored value.
    ''' </summary>
    Public WriteOnly Property Title() As String
        Set(ByVal value As String)
            _title = value
        End Set
    End Property

    Public WriteOnly Property BannerText() As String
        Set(ByVal value As String)
            _bannerText = value
        End Set
    End Property

    Public WriteOnly Property FooterText() As String
        Set(ByVal value As String)
            _footerText = value
        End Set
    End Property
#End Region

#Region "Constructor"

    ''' <summary>
    ''' Stores the settings object and the four scope flags that every later step reads.
    ''' AddFieldsButton is shown only when the scope is neither list nor web, matching LoadFields,
    ''' which adds user-defined fields only for those other scopes.
    ''' </summary>
    Public Sub New(ByVal settings As TaskSettings, ByVal isListCondition As Boolean, ByVal isFolderCondition As Boolean, ByVal isItemCondition As Boolean, ByVal isWebCondition As Boolean)
        MyBase.New()
        Me.InitializeComponent()
        Me._taskSettings = settings
        _isListCondition = isListCondition
        _isFolderCondition = isFolderCondition
        _isItemCondition = isItemCondition
        _isWebCondition = isWebCondition

        AddFieldsButton.Visible = Not isListCondition AndAlso Not isWebCondition
    End Sub

    ''' <summary>
    ''' Opens AddFieldsDialog on the task settings and passes it the default column names. On OK,
    ''' FieldCombo is rebuilt from the updated settings; rows already in RulesList are left as they
    ''' are. The dialog is disposed once it has returned.
    ''' </summary>
    Private Sub AddFieldsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFieldsButton.Click

        Dim frmSearchRules As SearchRules = New SearchRules
        Dim frm As AddFieldsDialog

        frm = New AddFieldsDialog(Me._taskSettings)
        frm.DefaultColumns = Me._defaultFields

        If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.LoadFields(Me._taskSettings)
        End If

        frm.Dispose()

    End Sub


#End Region

End Class
End Namespace
