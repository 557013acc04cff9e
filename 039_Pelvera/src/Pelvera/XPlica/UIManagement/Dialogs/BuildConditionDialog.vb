' Lets the user build item or folder filter conditions as rows of controls and, on OK, turns them
' into stored migration rules on the task settings and a CAML Where query. Each row is nine
' controls that AddRow appends to ControlPanel in a fixed order. The last row in the panel is the
' live row, which the cbo/tb/cb fields point at; rows committed through their row button are
' tracked in controlList. OnLoad snapshots the task's field names and rebuilds rows from the
' stored rules through Load, which commits each filled row by clicking its button. The selection
' and text handlers keep each row's operator list and visible value control in step with its
' property and field type. OK_Button_Click then calls AddFilterwith for every row and
' CreateCamlQuery, whose result the Query property returns.
Imports System.Xml
Imports Pelvera.Windows.Application.Text
Imports System.IO
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica.UIManagement
Imports Pelvera.XPlica.Exporting
Imports Pelvera.XPlica.Exporting.Model
Imports My.Resources
Namespace Pelvera.XPlica.UIManagement.Dialogs
''' <summary>
''' Rules and field names are read from the TaskSettings given to the constructor and written back
''' to it. FieldNameCollection is edited while names are typed, before any button is pressed, which
''' is why Cancel restores it from a snapshot.
''' </summary>
Public Class BuildConditionDialog

    ''' <summary>
    ''' Number of committed rows. Each commit in OnButtonClick raises it by one, each removal lowers
    ''' it, and btClear_Click resets it to zero. AddRow uses it as the name suffix of a new row, so
    ''' the first row's names end with 0 and the row added after the first commit ends with 1.
    ''' </summary>
    Private counter As Integer = 0
    ''' <summary>
    ''' These nine fields point at the controls of the row AddRow created last, which is the live
    ''' row. AddRow replaces them with new instances, after which earlier rows are reachable only
    ''' through their RuleInformation in controlList.
    ''' </summary>
    Private cboProperty As ComboBox
    Private cboOperator As ComboBox
    Private tbValue As TextBox
    Private datePicker As DateTimePicker
    Private btnUpdater As Button
    Private cboConnector As ComboBox
    Private cboModifiedDateValue As ComboBox
    Private btnEdit As Button
    ''' <summary>
    ''' Committed rows in panel order, one RuleInformation per row. The live row is not in it until
    ''' OK_Button_Click or btClear_Click appends it. Since every row occupies nine panel slots,
    ''' Count * 9 is the panel index of the live row's property box.
    ''' </summary>
    Private controlList As List(Of RuleInformation) = New List(Of RuleInformation)()
    Private cbFieldType As ComboBox
    Private cbBooleanValue As ComboBox
    ''' <summary>
    ''' Full operator set that every new row starts with; LoadOperators and the selection handlers
    ''' then remove or re-insert entries per row.
    ''' </summary>
    Private operatorList() As String = New String() {Operators.aeq, Operators.lt, Operators.eq, Operators.neq, Operators.alt, Operators.gt, Operators.DoesNotContain, Operators.Contains, Operators.ModifiedDate}
    ''' <summary>
    ''' Connector choices. CreateCamlQuery uses the chosen text directly as the name of the XML
    ''' element that joins two conditions.
    ''' </summary>
    Private connectorList() As String = New String() {"And", "Or"}
    Private fieldTypeList() As String = New String() {FieldTypes.SingleLineText, FieldTypes.Choice, FieldTypes.YesOrNo, FieldTypes.Lookup, FieldTypes.Currency, FieldTypes.MultipleChoice, FieldTypes.DateTime, FieldTypes.URL, FieldTypes.Number, FieldTypes.Person, FieldTypes.PersonOrGroup}
    ''' <summary>
    ''' Properties offered in each row's property box: system fields from the constructor,
    ''' user-defined fields from OnLoad, and placeholder entries created while a name is typed. Both
    ''' OK and Cancel clear it.
    ''' </summary>
    Private _fieldInfoList As List(Of FieldInfo) = New List(Of FieldInfo)
    Private _taskSettings As TaskSettings
    ''' <summary>
    ''' Selects folder or item mode throughout: which system fields are offered, and which rule list
    ''' on the task settings is read by OnLoad and replaced by OK.
    ''' </summary>
    Private _IsFolderQuery As Boolean = False
    ''' <summary>
    ''' The query built by the last successful OK; it stays empty when OK had no rows.
    ''' </summary>
    Private _camlQuery As String = String.Empty
    ''' <summary>
    ''' Name of the placeholder field entry that follows the text typed into the live property box.
    ''' OnPropertyChanged renames or removes the entry, and a successful ValidateControls clears
    ''' this name, which keeps the entry.
    ''' </summary>
    Private _lastProperty As String = String.Empty
    ''' <summary>
    ''' The task's field names as OnLoad found them; Cancel puts them back.
    ''' </summary>
    Private _savedFieldNames As List(Of FieldNameCollection)

    ''' <summary>
    ''' ConditionDialog Constructor Method
    ''' </summary>
    ''' <param name="IsFolderQuey"></param>
    ''' <param name="setting"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal IsFolderQuey As Boolean, ByVal setting As TaskSettings)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _IsFolderQuery = IsFolderQuey
        ' Six system fields are offered in both modes. Each uses its display name as its internal
        ' name too, except size, which is set up below.
        _taskSettings = setting

        ''Initializing required metadata items
        _fieldInfoList.Add(New FieldInfo(SharePointSystemFields.Created, Operators.defaultOperator, SharePointSystemFields.Created, FieldTypes.DateTime, FieldComeFrom.SharePointSystemFields))
        _fieldInfoList.Add(New FieldInfo(SharePointSystemFields.Modified, Operators.defaultOperator, SharePointSystemFields.Modified, FieldTypes.DateTime, FieldComeFrom.SharePointSystemFields))
        _fieldInfoList.Add(New FieldInfo(SharePointSystemFields.createdBy, Operators.defaultOperator, SharePointSystemFields.createdBy, FieldTypes.Person, FieldComeFrom.SharePointSystemFields))
        _fieldInfoList.Add(New FieldInfo(SharePointSystemFields.modifiedBy, Operators.defaultOperator, SharePointSystemFields.modifiedBy, FieldTypes.Person, FieldComeFrom.SharePointSystemFields))
        _fieldInfoList.Add(New FieldInfo(SharePointSystemFields.Name, Operators.defaultOperator, SharePointSystemFields.Name, FieldTypes.SingleLineText, FieldComeFrom.SharePointSystemFields))
        _fieldInfoList.Add(New FieldInfo(SharePointSystemFields.Title, Operators.defaultOperator, SharePointSystemFields.Title, FieldTypes.SingleLineText, FieldComeFrom.SharePointSystemFields))

        ' Folder queries add the two folder leaf-name fields; item queries add extension, size and
        ' the two file-name fields instead.
        If _IsFolderQuery Then
            _fieldInfoList.Add(New FieldInfo(SharePointSystemFields.folderLeafName, Operators.defaultOperator, SharePointSystemFields.folderLeafName, FieldTypes.SingleLineText, FieldComeFrom.SharePointSystemFields))
            _fieldInfoList.Add(New FieldInfo(SharePointSystemFields.folderLeafNameUrl, Operators.defaultOperator, SharePointSystemFields.folderLeafNameUrl, FieldTypes.SingleLineText, FieldComeFrom.SharePointSystemFields))
        Else
            _fieldInfoList.Add(New FieldInfo(SharePointSystemFields.Extension, Operators.defaultOperator, SharePointSystemFields.Extension, FieldTypes.SingleLineText, FieldComeFrom.SharePointSystemFields))
            ' Size is shown under one name but stored with sizeField as its internal name. Load
            ' maps sizeField back to size, and CreateCamlQuery maps size to sizeField.
            _fieldInfoList.Add(New FieldInfo(SharePointSystemFields.size, Operators.defaultOperator, SharePointSystemFields.sizeField, FieldTypes.Number, FieldComeFrom.SharePointSystemFields))
            _fieldInfoList.Add(New FieldInfo(SharePointSystemFields.fileName, Operators.defaultOperator, SharePointSystemFields.fileName, FieldTypes.SingleLineText, FieldComeFrom.SharePointSystemFields))
            ' Marked as user-defined, but its internal name is set. AddFilterwith therefore still
            ' builds a full internal rule for it rather than a sub-rule, because sub-rules are
            ' made only for user-defined fields with an empty internal name.
            _fieldInfoList.Add(New FieldInfo(SharePointSystemFields.fileNameUrl, Operators.defaultOperator, SharePointSystemFields.fileNameUrl, FieldTypes.SingleLineText, FieldComeFrom.UserDefinedFields))
        End If
        ' Caption and help text differ per mode, and the description panel height and group box
        ' offset are set to match: 28 and 25 for folders, 37 and 32 for items.
        If IsFolderQuey Then
            Me.Text = DialogCaptions.FolderQuery
            Me.lbDescription.Text = DialogHelp.BuildFolderQuery
            ' correcting label display manipulation
            Me.descriptionPanel.Size = New Point(608, 28)
            Me.gbDescription.Location = New Point(-8, 25)
        Else
            Me.Text = DialogCaptions.Query
            Me.lbDescription.Text = DialogHelp.BuildCondition
            ' correcting label display manipulation
            Me.descriptionPanel.Size = New Point(608, 37)
            Me.gbDescription.Location = New Point(-8, 32)
        End If
    End Sub

    ''' <summary>
    ''' ok button click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Commits the live row if it has a property, then rebuilds the stored rules and the CAML
        ' query from every row. The dialog closes with OK only when the live row passes validation
        ' or is left empty.
        Try
            Dim isValid As Boolean = True
            ' The Else branch runs only when the live property box is empty and no row is
            ' committed. Even then it empties the stored rules and switches the condition flags
            ' on.
            If String.IsNullOrEmpty(cboProperty.Text) = False Or controlList.Count > 0 Then
                Dim newRule As RuleInformation
                newRule = New RuleInformation()
                If controlList.Count > 0 Then
                    ' Each committed row takes nine panel slots, so with two committed rows the
                    ' live row starts at index 18.
                    Dim Index As Integer = controlList.Count * 9
                    ' An empty live row after committed rows is left out; isValid stays True, so
                    ' the committed rows are still saved.
                    If String.IsNullOrEmpty(ControlPanel.Controls.Item(Index).Text) = False Then
                        ' False because the last row needs no connector. Only the connectors of
                        ' rows that have another row after them are ever read.
                        isValid = ValidateControls(False)
                        If isValid Then
                            newRule.PropertyValue = CType(ControlPanel.Controls.Item(Index), ComboBox)
                            newRule.FieldType = CType(ControlPanel.Controls.Item(Index + 1), ComboBox)
                            newRule.OperatorValue = CType(ControlPanel.Controls.Item(Index + 2), ComboBox)
                            newRule.ConstantValue = CType(ControlPanel.Controls.Item(Index + 3), TextBox)
                            ' The slot at +4 may be the date picker or either combo box, so the
                            ' value controls are told apart by type and then by name. With
                            ' AddRow's order (Boolean box, date picker, modified-date box), the
                            ' ComboBox branch with the cbBooleanValue name applies.
                            If (TypeOf (ControlPanel.Controls.Item(Index + 4)) Is System.Windows.Forms.DateTimePicker) Then
                                newRule.DatePicker = CType(ControlPanel.Controls.Item(Index + 4), DateTimePicker)
                                If ControlPanel.Controls.Item(Index + 5).Name.Contains("cboModifiedDateValue") Then
                                    newRule.ModifiedDateValue = CType(ControlPanel.Controls.Item(Index + 5), ComboBox)
                                    newRule.BooleanValue = CType(ControlPanel.Controls.Item(Index + 6), ComboBox)
                                Else
                                    newRule.BooleanValue = CType(ControlPanel.Controls.Item(Index + 5), ComboBox)
                                    newRule.ModifiedDateValue = CType(ControlPanel.Controls.Item(Index + 6), ComboBox)
                                End If
                            ElseIf (TypeOf (ControlPanel.Controls.Item(Index + 4)) Is System.Windows.Forms.ComboBox) Then
                                If ControlPanel.Controls.Item(Index + 4).Name.Contains("cbBooleanValue") Then
                                    newRule.BooleanValue = CType(ControlPanel.Controls.Item(Index + 4), ComboBox)
                                    newRule.DatePicker = CType(ControlPanel.Controls.Item(Index + 5), DateTimePicker)
                                    newRule.ModifiedDateValue = CType(ControlPanel.Controls.Item(Index + 6), ComboBox)
                                Else
                                    newRule.BooleanValue = CType(ControlPanel.Controls.Item(Index + 6), ComboBox)
                                    newRule.DatePicker = CType(ControlPanel.Controls.Item(Index + 5), DateTimePicker)
                                    newRule.ModifiedDateValue = CType(ControlPanel.Controls.Item(Index + 4), ComboBox)
                                End If
                            End If
                            ' Slots +7 and +8 are the connector and the row button, whatever order
                            ' the value controls have.
                            newRule.ConnectorValue = CType(ControlPanel.Controls.Item(Index + 7), ComboBox)
                            newRule.UpdaterValue = CType(ControlPanel.Controls.Item(Index + 8), Button)
                            controlList.Add(newRule)
                        End If
                    End If
                Else
                    ' With no committed rows, the live row is the first nine controls in the
                    ' panel. The outer test already required live property text in this case, so
                    ' the check here reads the same box through the panel.
                    If String.IsNullOrEmpty(ControlPanel.Controls.Item(0).Text) = False Then
                        isValid = ValidateControls(False)
                        If isValid Then
                            newRule.PropertyValue = CType(ControlPanel.Controls.Item(0), ComboBox)
                            newRule.FieldType = CType(ControlPanel.Controls.Item(1), ComboBox)
                            newRule.OperatorValue = CType(ControlPanel.Controls.Item(2), ComboBox)
                            newRule.ConstantValue = CType(ControlPanel.Controls.Item(3), TextBox)
                            If (TypeOf (ControlPanel.Controls.Item(4)) Is System.Windows.Forms.DateTimePicker) Then
                                newRule.DatePicker = CType(ControlPanel.Controls.Item(4), DateTimePicker)
                                If ControlPanel.Controls.Item(5).Name.Contains("cboModifiedDateValue") Then
                                    newRule.ModifiedDateValue = CType(ControlPanel.Controls.Item(5), ComboBox)
                                    newRule.BooleanValue = CType(ControlPanel.Controls.Item(6), ComboBox)
                                Else
                                    newRule.BooleanValue = CType(ControlPanel.Controls.Item(5), ComboBox)
                                    newRule.ModifiedDateValue = CType(ControlPanel.Controls.Item(6), ComboBox)
                                End If
                            ElseIf (TypeOf (ControlPanel.Controls.Item(4)) Is System.Windows.Forms.ComboBox) Then
                                If ControlPanel.Controls.Item(4).Name.Contains("cbBooleanValue") Then
                                    newRule.BooleanValue = CType(ControlPanel.Controls.Item(4), ComboBox)
                                    newRule.DatePicker = CType(ControlPanel.Controls.Item(5), DateTimePicker)
                                    newRule.ModifiedDateValue = CType(ControlPanel.Controls.Item(6), ComboBox)
                                Else
                                    newRule.ModifiedDateValue = CType(ControlPanel.Controls.Item(4), ComboBox)
                                    newRule.DatePicker = CType(ControlPanel.Controls.Item(5), DateTimePicker)
                                    newRule.BooleanValue = CType(ControlPanel.Controls.Item(6), ComboBox)
                                End If
                            End If
                            newRule.ConnectorValue = CType(ControlPanel.Controls.Item(7), ComboBox)
                            newRule.UpdaterValue = CType(ControlPanel.Controls.Item(8), Button)
                            controlList.Add(newRule)
                        End If
                    End If
                End If
                If isValid Then
                    ' The stored rules are cleared and the conditions switched on only once the
                    ' live row is valid, so a failed OK followed by Cancel keeps them. Rules are
                    ' always rebuilt from scratch from the rows.
                    ResetStoredRules()
                    Dim Index As Integer = 0
                    ' Each row after the first is joined by the connector of the row before it.
                    ' For rows A (And), B (Or), C, this calls AddFilterwith with empty text for A,
                    ' And for B and Or for C; a single row always gets empty text.
                    For Each item As RuleInformation In controlList
                        If controlList.Count = 1 Then
                            AddFilterwith(String.Empty, item)
                        ElseIf controlList.Count > 1 Then
                            Dim AndOrText As String = String.Empty
                            If Index > 0 Then
                                AndOrText = controlList(Index - 1).ConnectorValue.Text
                            End If
                            Index += 1
                            AddFilterwith(AndOrText, item)
                        End If
                    Next
                    If controlList.Count > 0 Then
                        ' Built from the same rows, in the same order, as the stored rules above.
                        _camlQuery = CreateCamlQuery(controlList)
                    Else
                        _camlQuery = String.Empty
                    End If
                    ' Emptied as in Cancel_Button_Click. Placeholder names typed in this session
                    ' live on only through the task's FieldNameCollection.
                    _fieldInfoList.Clear()
                End If
            Else
                ' With no rows at all, OK still clears the stored rules, leaving an empty list
                ' with both condition flags set.
                ResetStoredRules()
            End If
            ' A failed validation has already shown its message. The dialog stays open so the live
            ' row can be corrected, and the stored rules are untouched.
            If isValid Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            ' Exceptions are only logged and the dialog stays open. If the error came after
            ' ResetStoredRules, the stored rule list may hold only the rows added before it.
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConditionDialog", "OK_Button_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the rule list for the current mode and sets both rule flags to True. Only
    ''' OK_Button_Click calls it, before re-adding every row, so Cancel and Clear leave stored rules
    ''' as they were.
    ''' </summary>
    Private Sub ResetStoredRules()
        If _IsFolderQuery Then
            _taskSettings.FolderMetadataRules.Clear()
            _taskSettings.FolderRuleSettings.ApplyMigrationCondition = True
            _taskSettings.FolderRuleSettings.MigrateIfRuleSatisfied = True
        Else
            _taskSettings.ItemMetadataRules.Clear()
            _taskSettings.ItemRuleSettings.ApplyMigrationCondition = True
            _taskSettings.ItemRuleSettings.MigrateIfRuleSatisfied = True
        End If
    End Sub

    ''' <summary>
    ''' Cancel button click
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel leaves the stored rules untouched, and drops the FieldNameCollection entries
        ' added while typing a property.
        _fieldInfoList.Clear()
        ' The snapshot is Nothing only if OnLoad failed before taking it; the collection is then
        ' left as it stands.
        If _savedFieldNames IsNot Nothing Then
            _taskSettings.FieldNameCollection.Clear()
            _taskSettings.FieldNameCollection.AddRange(_savedFieldNames)
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' OnLoad Method of ConditionDialog
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        ' Builds the property choices and the initial rows before the base OnLoad raises the Load
        ' event, so Load handlers see the rows in place. The first step snapshots
        ' FieldNameCollection into a new list, which Cancel later restores.
        Try
            'Adding User defined metadata list to the available metadata list
            _savedFieldNames = New List(Of FieldNameCollection)(_taskSettings.FieldNameCollection)
            For Each item As FieldNameCollection In _taskSettings.FieldNameCollection
                ' User-defined fields get an empty internal name. That later makes AddFilterwith
                ' store their rows as sub-rules with an empty internal rule.
                _fieldInfoList.Add(New FieldInfo(item.DisplayName, Operators.defaultOperator, "", item.FieldType, FieldComeFrom.UserDefinedFields))
            Next

            'Generating conditions based on the existing rules
            If _IsFolderQuery = False And _taskSettings.ItemMetadataRules.Count > 0 Then
                ' Each stored rule becomes a row, and the last one is left as the live row.
                Load(_taskSettings.ItemMetadataRules)
            ElseIf _IsFolderQuery And _taskSettings.FolderMetadataRules.Count > 0 Then
                Load(_taskSettings.FolderMetadataRules)
            Else
                ' With no stored rules for this mode, one empty live row is shown.
                AddRow()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConditionDialog", "OnLoad", ex.Message)
        End Try
        MyBase.OnLoad(e)
    End Sub


    ''' <summary>
    ''' updater image button's click event method
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Row button handler with two roles. On a committed row's button it removes that row; on
        ' the live row's button it commits the row and adds a new live row.
        Try
            ' Finds the committed row that owns the clicked button. An empty result means the
            ' button belongs to the live row.
            Dim rules As IEnumerable(Of RuleInformation) = controlList.Where(Function(rowItem) Equals(rowItem.UpdaterValue, CType(sender, Button))).[Select](Function(rowItem) rowItem)
            Dim isValid As Boolean = True
            ' Validation runs only while the button's ImageIndex is still 0, as AddRow sets it. It
            ' checks the live row's controls and requires a connector, because another row will
            ' follow.
            If CType(sender, Button).ImageIndex = 0 Then
                isValid = ValidateControls(True)
            End If
            If isValid Then
                If rules.Count > 0 Then
                    counter -= 1
                    ' Count is the row's 1-based position, so renumbering below starts at list
                    ' index Count - 1.
                    Dim ruleIndex As Integer = rules.First().Count
                    controlList.Remove(rules.First())
                    ' Panel index of the button, which is the ninth slot of its row; the eight
                    ' slots before it hold the rest of the same row.
                    Dim index As Object = ControlPanel.Controls.IndexOf(CType(sender, Button))
                    ' Removal runs from the button backwards, so each index stays valid: disposing
                    ' the control at index also removes it from the panel, and the control at
                    ' index - 1 is still the one just before it.
                    ' The nine calls drop the whole row, button first and property box last.
                    ControlPanel.Controls.Item(index).Dispose()
                    ControlPanel.Controls.Item(index - 1).Dispose()
                    ControlPanel.Controls.Item(index - 2).Dispose()
                    ControlPanel.Controls.Item(index - 3).Dispose()
                    ControlPanel.Controls.Item(index - 4).Dispose()
                    ControlPanel.Controls.Item(index - 5).Dispose()
                    ControlPanel.Controls.Item(index - 6).Dispose()
                    ControlPanel.Controls.Item(index - 7).Dispose()
                    ControlPanel.Controls.Item(index - 8).Dispose()
                    ' Example: rows with Count 1, 2 and 3. Removing the second leaves two rows,
                    ' and the loop runs for i = 1 only, giving the former third row Count 2 and
                    ' names ending in 2. The renamed controls keep the name prefixes that
                    ' OK_Button_Click and btClear_Click search for.
                    For i As Integer = ruleIndex - 1 To controlList.Count - 1
                        controlList(i).Count = i + 1

                        controlList(i).PropertyValue.Name = "Property" + CType(i + 1, String)
                        controlList(i).FieldType.Name = "FieldType" + CType(i + 1, String)
                        controlList(i).ConnectorValue.Name = "Connector" + CType(i + 1, String)
                        controlList(i).OperatorValue.Name = "Operator" + CType(i + 1, String)
                        controlList(i).ConstantValue.Name = "Value" + CType(i + 1, String)
                        controlList(i).UpdaterValue.Name = "btnUpdater" + CType(i + 1, String)
                        controlList(i).ModifiedDateValue.Name = "cboModifiedDateValue" + CType(i + 1, String)
                        controlList(i).DatePicker.Name = "datePicker" + CType(i + 1, String)
                        controlList(i).BooleanValue.Name = "cbBooleanValue" + CType(i + 1, String)
                    Next
                Else
                    ' Committing: the row joins controlList with Count equal to the new counter,
                    ' and its controls are greyed with navy text to mark them as committed.
                    counter += 1
                    ' The button now shows the second image of the list, and from then on it acts
                    ' as the row's remove button.
                    btnUpdater.Image = ilButtonImages.Images.Item(1)

                    'controls backcolor changes 
                    cboProperty.BackColor = System.Drawing.SystemColors.Control
                    cboOperator.BackColor = System.Drawing.SystemColors.Control
                    cboConnector.BackColor = System.Drawing.SystemColors.Control
                    tbValue.BackColor = System.Drawing.SystemColors.Control
                    cboModifiedDateValue.BackColor = System.Drawing.SystemColors.Control
                    cbFieldType.BackColor = System.Drawing.SystemColors.Control
                    cbBooleanValue.BackColor = System.Drawing.SystemColors.Control

                    cboProperty.ForeColor = System.Drawing.Color.Navy
                    cbFieldType.ForeColor = System.Drawing.Color.Navy
                    cboOperator.ForeColor = System.Drawing.Color.Navy
                    cboConnector.ForeColor = System.Drawing.Color.Navy
                    tbValue.ForeColor = System.Drawing.Color.Navy
                    cboModifiedDateValue.ForeColor = System.Drawing.Color.Navy
                    cbBooleanValue.ForeColor = System.Drawing.Color.Navy
                    datePicker.CalendarForeColor = Color.Navy

                    Dim info As RuleInformation
                    info = New RuleInformation()
                    ' The RuleInformation holds the row's own controls. Later edits to a committed
                    ' row are therefore what OK reads when it builds the rules.
                    info.PropertyValue = cboProperty
                    info.OperatorValue = cboOperator
                    info.ConnectorValue = cboConnector
                    info.ConstantValue = tbValue
                    info.UpdaterValue = btnUpdater
                    info.DatePicker = datePicker
                    info.ModifiedDateValue = cboModifiedDateValue
                    info.BooleanValue = cbBooleanValue
                    ' Records the row's 1-based position, which removal uses to renumber the rows
                    ' after it.
                    info.Count = counter
                    info.FieldType = cbFieldType
                    controlList.Add(info)

                    'Adding rule controls for selecting another rule
                    AddRow()
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConditionDialog", "OnButtonClick", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' property value combobox's selection change event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnSelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Property box selection handler. For a committed row it sets the row's visible value
        ' control and operator list from the selected property and its type; for the live row it
        ' hands off to LoadOperators. In both cases the row's text value is cleared.
        Try
            Dim rules As IEnumerable(Of RuleInformation) = controlList.Where(Function(rowItem) Equals(rowItem.PropertyValue, sender)).[Select](Function(rowItem) rowItem)
            If rules.Count > 0 Then
                ' A new RuleInformation pointing at the same controls, so every change made
                ' through it acts on the row itself.
                Dim rule As New RuleInformation()
                rule.PropertyValue = rules.First().PropertyValue
                rule.FieldType = rules.First().FieldType
                rule.OperatorValue = rules.First().OperatorValue
                rule.ConstantValue = rules.First().ConstantValue
                rule.DatePicker = rules.First().DatePicker
                rule.ModifiedDateValue = rules.First().ModifiedDateValue
                rule.BooleanValue = rules.First().BooleanValue
                rule.ConnectorValue = rules.First().ConnectorValue
                rule.UpdaterValue = rules.First().UpdaterValue

                'Changing visibility of controls according to the selected operator
                If rule.OperatorValue.Text.Equals(Operators.ModifiedDate) Then
                    rule.ConstantValue.Visible = False
                    rule.DatePicker.Visible = False
                    rule.ModifiedDateValue.Visible = True
                    rule.BooleanValue.Visible = False

                    'Modifiying modified date items
                    If rule.PropertyValue.Text.Equals(SharePointSystemFields.Created) Then
                        ' AddRow fills the modified-date box with 8 entries. The ninth,
                        ' ReleativeToday, is removed at index 8 for Created and added for any
                        ' other property, so the box holds 8 or 9 entries.
                        If rule.ModifiedDateValue.Items.Count = 9 Then
                            rule.ModifiedDateValue.Items.RemoveAt(8)
                        End If
                    Else
                        If rule.ModifiedDateValue.Items.Count = 8 Then
                            rule.ModifiedDateValue.Items.Add(DialogCaptions.ReleativeToday)
                        End If
                    End If

                ElseIf rule.PropertyValue.Text.Equals(SharePointSystemFields.Modified) Or rule.PropertyValue.Text.Equals(SharePointSystemFields.Created) Or rule.FieldType.Text.Equals(FieldTypes.DateTime) Then
                    rule.ConstantValue.Visible = False
                    rule.DatePicker.Visible = True
                    rule.ModifiedDateValue.Visible = False
                    rule.BooleanValue.Visible = False
                ElseIf rule.FieldType.Text.Equals(FieldTypes.YesOrNo) Then
                    rule.ConstantValue.Visible = False
                    rule.DatePicker.Visible = False
                    rule.ModifiedDateValue.Visible = False
                    rule.BooleanValue.Visible = True
                Else
                    rule.ConstantValue.Visible = True
                    rule.DatePicker.Visible = False
                    rule.ModifiedDateValue.Visible = False
                    rule.BooleanValue.Visible = False
                End If
                If rule.PropertyValue.Text.Equals(SharePointSystemFields.Modified) = False And rule.PropertyValue.Text.Equals(SharePointSystemFields.Created) = False Then
                    ' The relative-date operator is kept only for Created and Modified. No method
                    ' in this class adds it back to an existing row's list; only a new row from
                    ' AddRow offers it again.
                    rule.OperatorValue.Items.Remove(Operators.ModifiedDate)
                End If
                If rule.OperatorValue.Items.Contains(Operators.ModifiedDate) Then
                    If rule.PropertyValue.Text.Equals(SharePointSystemFields.Created) Then
                        ' This acts on the live row's modified-date box, not on the box of the
                        ' committed row being handled.
                        cboModifiedDateValue.Items.Remove(DialogCaptions.ReleativeToday)
                    End If
                End If
                ' Contains and DoesNotContain are dropped for number, date and currency types and
                ' for Name and Title. For other properties they are appended at the end of the
                ' list if missing.
                If rule.FieldType.Text.Equals(FieldTypes.Number) Or rule.FieldType.Text.Equals(FieldTypes.DateTime) Or rule.FieldType.Text.Equals(FieldTypes.Currency) Or rule.PropertyValue.Text.Equals(SharePointSystemFields.Name) Or rule.PropertyValue.Text.Equals(SharePointSystemFields.Title) Then
                    rule.OperatorValue.Items.Remove(Operators.Contains)
                    rule.OperatorValue.Items.Remove(Operators.DoesNotContain)
                Else
                    If rule.OperatorValue.Items.Contains(Operators.Contains) = False Then
                        rule.OperatorValue.Items.Add(Operators.Contains)
                    End If
                    If rule.OperatorValue.Items.Contains(Operators.DoesNotContain) = False Then
                        rule.OperatorValue.Items.Add(Operators.DoesNotContain)
                    End If
                End If
                ' Copies the selected property's type into the row's type box. When this changes
                ' the selection, the box's SelectedIndexChanged runs OnTextChanged for this
                ' committed row.
                rule.FieldType.SelectedItem = CType(rule.PropertyValue.SelectedItem, FieldInfo).FieldType
                ' The four range operators are inserted together at positions 0 to 3, and only
                ' when alt is absent. Yes/No types are left with just eq and neq.
                If rule.FieldType.Text.Equals(FieldTypes.Number) Or rule.FieldType.Text.Equals(FieldTypes.DateTime) Or rule.FieldType.Text.Equals(FieldTypes.Currency) Then
                    If rule.OperatorValue.Items.Contains(Operators.alt) = False Then
                        rule.OperatorValue.Items.Insert(0, Operators.alt)
                        rule.OperatorValue.Items.Insert(1, Operators.aeq)
                        rule.OperatorValue.Items.Insert(2, Operators.gt)
                        rule.OperatorValue.Items.Insert(3, Operators.lt)
                    End If
                ElseIf rule.FieldType.Text.Equals(FieldTypes.YesOrNo) Then
                    rule.OperatorValue.Items.Clear()
                    rule.OperatorValue.Items.Add(Operators.eq)
                    rule.OperatorValue.Items.Add(Operators.neq)
                Else
                    rule.OperatorValue.Items.Remove(Operators.alt)
                    rule.OperatorValue.Items.Remove(Operators.aeq)
                    rule.OperatorValue.Items.Remove(Operators.gt)
                    rule.OperatorValue.Items.Remove(Operators.lt)
                End If
            Else
                ' The live row has no RuleInformation, so LoadOperators adjusts it through the
                ' live-row fields.
                LoadOperators(CType(sender, ComboBox))
            End If
            ' Clears the text value of the row whose property changed; for the live row this is
            ' tbValue.
            If rules.Count > 0 Then rules.First().ConstantValue.Text = String.Empty Else tbValue.Text = String.Empty
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConditionDialog", "OnSelectionChanged", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' operator value combobox's selection changed event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Operator selection handler. It picks the row's visible value control and disables the
        ' value controls for the null checks, for a committed row through its own controls and for
        ' the live row through the fields.
        Try
            Dim rules As IEnumerable(Of RuleInformation) = controlList.Where(Function(rowItem) Equals(rowItem.OperatorValue, sender)).[Select](Function(rowItem) rowItem)
            If rules.Count > 0 Then
                Dim rule As New RuleInformation()
                rule.PropertyValue = rules.First().PropertyValue
                rule.FieldType = rules.First().FieldType
                rule.OperatorValue = rules.First().OperatorValue
                rule.ConstantValue = rules.First().ConstantValue
                rule.DatePicker = rules.First().DatePicker
                rule.ModifiedDateValue = rules.First().ModifiedDateValue
                rule.BooleanValue = rules.First().BooleanValue
                rule.ConnectorValue = rules.First().ConnectorValue
                rule.UpdaterValue = rules.First().UpdaterValue
                If rule.OperatorValue.Text.Equals(Operators.ModifiedDate) Then
                    rule.ConstantValue.Visible = False
                    rule.DatePicker.Visible = False
                    rule.ModifiedDateValue.Visible = True
                    rule.BooleanValue.Visible = False
                    If rule.PropertyValue.Text.Equals(SharePointSystemFields.Created) Then
                        If rule.ModifiedDateValue.Items.Count = 9 Then
                            rule.ModifiedDateValue.Items.RemoveAt(8)
                        End If
                    Else
                        If rule.ModifiedDateValue.Items.Count = 8 Then
                            rule.ModifiedDateValue.Items.Add(DialogCaptions.ReleativeToday)
                        End If
                    End If
                ElseIf rule.PropertyValue.Text.Equals(SharePointSystemFields.Modified) Or rule.PropertyValue.Text.Equals(SharePointSystemFields.Created) Or rule.FieldType.Text.Equals(FieldTypes.DateTime) Then
                    rule.ConstantValue.Visible = False
                    rule.DatePicker.Visible = True
                    rule.ModifiedDateValue.Visible = False
                    rule.BooleanValue.Visible = False
                ElseIf rule.FieldType.Text.Equals(FieldTypes.YesOrNo) Then
                    rule.ConstantValue.Visible = False
                    rule.DatePicker.Visible = False
                    rule.ModifiedDateValue.Visible = False
                    rule.BooleanValue.Visible = True
                Else
                    rule.ConstantValue.Visible = True
                    rule.DatePicker.Visible = False
                    rule.ModifiedDateValue.Visible = False
                    rule.BooleanValue.Visible = False
                End If
                ' IsNull and IsNotNull take no value, so the text box, date picker and Boolean box
                ' are disabled; the modified-date box is left enabled.
                If rule.OperatorValue.Text.Equals(Operators.IsNull) Or rule.OperatorValue.Text.Equals(Operators.IsNotNull) Then
                    rule.ConstantValue.Enabled = False
                    rule.DatePicker.Enabled = False
                    rule.BooleanValue.Enabled = False
                Else
                    rule.ConstantValue.Enabled = True
                    rule.DatePicker.Enabled = True
                    rule.BooleanValue.Enabled = True
                End If

            Else
                ' Live row: the Yes/No test comes before the date test here, so a Yes/No type
                ' shows the Boolean box even for Created or Modified. The committed-row branch
                ' above tests the dates first.
                If sender.Text.Equals(Operators.ModifiedDate) Then
                    tbValue.Visible = False
                    datePicker.Visible = False
                    cboModifiedDateValue.Visible = True
                    cbBooleanValue.Visible = False

                    'Modifiying modified date items
                    If cboProperty.Text.Equals(SharePointSystemFields.Created) Then
                        If cboModifiedDateValue.Items.Count = 9 Then
                            cboModifiedDateValue.Items.RemoveAt(8)
                        End If
                    Else
                        If cboModifiedDateValue.Items.Count = 8 Then
                            cboModifiedDateValue.Items.Add(DialogCaptions.ReleativeToday)
                        End If
                    End If
                ElseIf cbFieldType.Text.Equals(FieldTypes.YesOrNo) Then
                    tbValue.Visible = False
                    datePicker.Visible = False
                    cboModifiedDateValue.Visible = False
                    cbBooleanValue.Visible = True
                ElseIf cboProperty.Text.Equals(SharePointSystemFields.Modified) Or cboProperty.Text.Equals(SharePointSystemFields.Created) Or cbFieldType.Text.Equals(FieldTypes.DateTime) Then
                    tbValue.Visible = False
                    datePicker.Visible = True
                    cboModifiedDateValue.Visible = False
                    cbBooleanValue.Visible = False
                Else
                    tbValue.Visible = True
                    datePicker.Visible = False
                    cboModifiedDateValue.Visible = False
                    cbBooleanValue.Visible = False
                End If
                If sender.Text.Equals(Operators.IsNull) Or sender.Text.Equals(Operators.IsNotNull) Then
                    tbValue.Enabled = False
                    datePicker.Enabled = False
                    cbBooleanValue.Enabled = False
                Else
                    tbValue.Enabled = True
                    datePicker.Enabled = True
                    cbBooleanValue.Enabled = True
                End If
            End If

        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConditionDialog", "OnChanged", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Event method which trigger when field type has added
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnTextChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' The live row's type box with a property typed takes the first branch; a committed row's
        ' type box is updated through its own controls below.
        If Equals(sender, cbFieldType) AndAlso String.IsNullOrEmpty(cboProperty.Text) = False Then
            ' Case-insensitive lookup of the typed name among the property choices.
            Dim fieldCollection = _fieldInfoList.Where(Function(comoboItem) comoboItem.FieldName.Equals(cboProperty.Text, StringComparison.InvariantCultureIgnoreCase)).[Select](Function(comoboItem) comoboItem)
            ' A name not yet known becomes a user-defined field with the chosen type, and the live
            ' property box is refilled so it lists the new entry. The name is also added to the
            ' task's field names unless an entry with that name exists.
            If fieldCollection.Count = 0 Then
                _fieldInfoList.Add(New FieldInfo(cboProperty.Text, Operators.defaultOperator, "", cbFieldType.Text, FieldComeFrom.UserDefinedFields))
                cboProperty.Items.Clear()
                cboProperty.Items.AddRange(_fieldInfoList.ToArray())
                Dim getObject = _taskSettings.FieldNameCollection.Where(Function(_item) _item.DisplayName.Equals(cboProperty.Text, StringComparison.InvariantCultureIgnoreCase)).[Select](Function(_item) _item)
                If getObject.Count = 0 Then
                    _taskSettings.FieldNameCollection.Add(New FieldNameCollection(cboProperty.Text, cbFieldType.Text))
                End If
            Else
                ' An existing name has its type changed in both lists only while the type box is
                ' enabled. LoadOperators enables it for typed names and for fields present in the
                ' task's field names, so system fields keep their types.
                If cbFieldType.Enabled = True Then
                    Dim itemIndex As Integer = _taskSettings.FieldNameCollection.FindIndex(Function(z) z.DisplayName.Equals(cboProperty.Text, StringComparison.InvariantCultureIgnoreCase))
                    Dim fieldIndex As Integer = _fieldInfoList.FindIndex(Function(z) z.FieldName.Equals(cboProperty.Text, StringComparison.InvariantCultureIgnoreCase))
                    If itemIndex <> -1 Then
                        _taskSettings.FieldNameCollection.Item(itemIndex).FieldType = cbFieldType.Text
                    End If
                    If fieldIndex <> -1 Then
                        _fieldInfoList.Item(fieldIndex).FieldType = cbFieldType.Text
                    End If
                End If
            End If
            ' Refreshes the live row's value control and operators for the new type.
            LoadOperators(cboProperty)
        Else
            ' A committed row's type box (or any type box with an empty live property) is looked up
            ' among the committed rows, and that row is updated through its own controls.
            Dim rules As IEnumerable(Of RuleInformation) = controlList.Where(Function(row) Equals(sender, row.FieldType)).[Select](Function(row) row)
            ' Committed row: the same visibility and operator rules as OnSelectionChanged, without
            ' copying the type from the property, and with the null-check enabling from OnChanged.
            If rules.Count > 0 Then
                Dim rule As New RuleInformation()
                rule.PropertyValue = rules.First().PropertyValue
                rule.FieldType = rules.First().FieldType
                rule.OperatorValue = rules.First().OperatorValue
                rule.ConstantValue = rules.First().ConstantValue
                rule.DatePicker = rules.First().DatePicker
                rule.ModifiedDateValue = rules.First().ModifiedDateValue
                rule.BooleanValue = rules.First().BooleanValue
                rule.ConnectorValue = rules.First().ConnectorValue
                rule.UpdaterValue = rules.First().UpdaterValue
                If rule.OperatorValue.Text.Equals(Operators.ModifiedDate) Then
                    rule.ConstantValue.Visible = False
                    rule.DatePicker.Visible = False
                    rule.ModifiedDateValue.Visible = True
                    rule.BooleanValue.Visible = False
                    If rule.PropertyValue.Text.Equals(SharePointSystemFields.Created) Then
                        If rule.ModifiedDateValue.Items.Count = 9 Then
                            rule.ModifiedDateValue.Items.RemoveAt(8)
                        End If
                    Else
                        If rule.ModifiedDateValue.Items.Count = 8 Then
                            rule.ModifiedDateValue.Items.Add(DialogCaptions.ReleativeToday)
                        End If
                    End If
                ElseIf rule.PropertyValue.Text.Equals(SharePointSystemFields.Modified) Or rule.PropertyValue.Text.Equals(SharePointSystemFields.Created) Or rule.FieldType.Text.Equals(FieldTypes.DateTime) Then
                    rule.ConstantValue.Visible = False
                    rule.DatePicker.Visible = True
                    rule.ModifiedDateValue.Visible = False
                    rule.BooleanValue.Visible = False
                ElseIf rule.FieldType.Text.Equals(FieldTypes.YesOrNo) Then
                    rule.ConstantValue.Visible = False
                    rule.DatePicker.Visible = False
                    rule.ModifiedDateValue.Visible = False
                    rule.BooleanValue.Visible = True
                Else
                    rule.ConstantValue.Visible = True
                    rule.DatePicker.Visible = False
                    rule.ModifiedDateValue.Visible = False
                    rule.BooleanValue.Visible = False
                End If
                If rule.PropertyValue.Text.Equals(SharePointSystemFields.Modified) = False And rule.PropertyValue.Text.Equals(SharePointSystemFields.Created) = False Then
                    rule.OperatorValue.Items.Remove(Operators.ModifiedDate)
                End If
                If rule.FieldType.Text.Equals(FieldTypes.Number) Or rule.PropertyValue.Text.Equals(SharePointSystemFields.Name) Or rule.PropertyValue.Text.Equals(SharePointSystemFields.Title) Or rule.FieldType.Text.Equals(FieldTypes.DateTime) Or rule.FieldType.Text.Equals(FieldTypes.Currency) Then
                    rule.OperatorValue.Items.Remove(Operators.Contains)
                    rule.OperatorValue.Items.Remove(Operators.DoesNotContain)
                Else
                    If rule.OperatorValue.Items.Contains(Operators.Contains) = False Then
                        rule.OperatorValue.Items.Add(Operators.Contains)
                    End If
                    If rule.OperatorValue.Items.Contains(Operators.DoesNotContain) = False Then
                        rule.OperatorValue.Items.Add(Operators.DoesNotContain)
                    End If
                End If
                If rule.FieldType.Text.Equals(FieldTypes.Number) Or rule.FieldType.Text.Equals(FieldTypes.DateTime) Or rule.FieldType.Text.Equals(FieldTypes.Currency) Then
                    If rule.OperatorValue.Items.Contains(Operators.alt) = False Then
                        rule.OperatorValue.Items.Insert(0, Operators.alt)
                        rule.OperatorValue.Items.Insert(1, Operators.aeq)
                        rule.OperatorValue.Items.Insert(2, Operators.gt)
                        rule.OperatorValue.Items.Insert(3, Operators.lt)
                    End If
                ElseIf rule.FieldType.Text.Equals(FieldTypes.YesOrNo) Then
                    rule.OperatorValue.Items.Clear()
                    rule.OperatorValue.Items.Add(Operators.eq)
                    rule.OperatorValue.Items.Add(Operators.neq)
                Else
                    rule.OperatorValue.Items.Remove(Operators.alt)
                    rule.OperatorValue.Items.Remove(Operators.aeq)
                    rule.OperatorValue.Items.Remove(Operators.gt)
                    rule.OperatorValue.Items.Remove(Operators.lt)
                End If
                If rule.OperatorValue.Text.Equals(Operators.IsNull) Or rule.OperatorValue.Text.Equals(Operators.IsNotNull) Then
                    rule.ConstantValue.Enabled = False
                    rule.DatePicker.Enabled = False
                    rule.BooleanValue.Enabled = False
                Else
                    rule.ConstantValue.Enabled = True
                    rule.DatePicker.Enabled = True
                    rule.BooleanValue.Enabled = True
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Event method which trigger onvalue changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub OnPropertyChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' Runs on every keystroke in any row's property box. With reset True, LoadOperators
            ' also resets a committed row whose property box raised the event, giving it its
            ' property's type and clearing its value and operator.
            LoadOperators(sender, True)
            ' The rest works on the live row's text, whichever box raised the event.
            Dim getFieldInfo = _fieldInfoList.Find(Function(c) c.FieldName.Equals(cboProperty.Text, StringComparison.InvariantCultureIgnoreCase))
            ' A known name copies its field type into the live row's type box, and drops the
            ' entry left behind while part of the name was being typed.
            If getFieldInfo IsNot Nothing Then
                cbFieldType.Text = getFieldInfo.FieldType
                ' Example: typing Title letter by letter leaves a placeholder named Titl. When the
                ' text reaches Title, a known field, the Titl entries are removed from both lists
                ' and the tracking name is cleared (assuming no field matches a shorter prefix).
                If String.IsNullOrEmpty(_lastProperty) = False AndAlso String.Equals(_lastProperty, cboProperty.Text, StringComparison.InvariantCultureIgnoreCase) = False Then
                    Dim partialField = _fieldInfoList.Find(Function(c) c.FieldName.Equals(_lastProperty, StringComparison.InvariantCultureIgnoreCase))
                    Dim partialMetadata = _taskSettings.FieldNameCollection.Find(Function(z) z.DisplayName.Equals(_lastProperty, StringComparison.InvariantCultureIgnoreCase))
                    If partialField IsNot Nothing Then
                        _fieldInfoList.Remove(partialField)
                    End If
                    If partialMetadata IsNot Nothing Then
                        _taskSettings.FieldNameCollection.Remove(partialMetadata)
                    End If
                    _lastProperty = String.Empty
                End If
            Else
                ' Unknown name: a keystroke with no tracking name adds a placeholder under the
                ' current text to both lists. The lookups below then rename the entries named by
                ' the tracking name, so a single placeholder follows the text: typing A then b
                ' adds A and then renames it to Ab.
                If String.IsNullOrEmpty(_lastProperty) Then
                    _fieldInfoList.Add(New FieldInfo(cboProperty.Text, Operators.defaultOperator, "", cbFieldType.Text, FieldComeFrom.UserDefinedFields))
                    _taskSettings.FieldNameCollection.Add(New FieldNameCollection(cboProperty.Text, cbFieldType.Text))
                End If
                Dim lastField = _fieldInfoList.Find(Function(c) c.FieldName.Equals(_lastProperty, StringComparison.InvariantCultureIgnoreCase))
                Dim metadata = _taskSettings.FieldNameCollection.Find(Function(z) z.DisplayName.Equals(_lastProperty, StringComparison.InvariantCultureIgnoreCase))
                If lastField IsNot Nothing Then
                    lastField.FieldName = cboProperty.Text
                End If
                If metadata IsNot Nothing Then
                    metadata.DisplayName = cboProperty.Text
                End If
                ' The tracking name lasts until the text matches a known field or ValidateControls
                ' succeeds.
                _lastProperty = cboProperty.Text
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConditionDialog", "OnPropertyChanged", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Add row into condition dialog
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AddRow()
        ' Creates the nine controls of a new live row, wires its handlers, and appends them to the
        ' panel in the order the rest of the dialog indexes: property, type, operator, text value,
        ' Boolean value, date picker, modified-date value, connector, row button.
        Try
            Me.cboProperty = New ComboBox()
            Me.cboOperator = New ComboBox()
            Me.tbValue = New TextBox()
            Me.datePicker = New DateTimePicker()
            Me.btnUpdater = New Button()
            Me.cboConnector = New ComboBox()
            Me.cboModifiedDateValue = New ComboBox()
            Me.cbFieldType = New ComboBox()
            Me.cbBooleanValue = New ComboBox()
            ' Names end with counter, the number of committed rows at this moment. OK_Button_Click
            ' and btClear_Click tell the Boolean and modified-date boxes apart by these name
            ' prefixes.
            cboProperty.Name = "Property" + CType(counter, String)
            cboOperator.Name = "Operator" + CType(counter, String)
            cboConnector.Name = "Connector" + CType(counter, String)
            tbValue.Name = "Value" + CType(counter, String)
            btnUpdater.Name = "btnUpdater" + CType(counter, String)
            cboModifiedDateValue.Name = "cboModifiedDateValue" + CType(counter, String)
            datePicker.Name = "datePicker" + CType(counter, String)
            cbFieldType.Name = "FieldType" + CType(counter, String)
            cbBooleanValue.Name = "cbBooleanValue" + CType(counter, String)
            ' Only the property, type, operator and button controls get handlers. The value and
            ' connector controls are read only when rows are validated or saved.
            AddHandler cboProperty.SelectedIndexChanged, AddressOf Me.OnSelectionChanged
            AddHandler cboProperty.TextChanged, AddressOf Me.OnPropertyChanged
            AddHandler cbFieldType.SelectedIndexChanged, AddressOf Me.OnTextChanged
            AddHandler cboOperator.SelectedIndexChanged, AddressOf Me.OnChanged
            AddHandler btnUpdater.Click, AddressOf Me.OnButtonClick

            cboProperty.Width = 150
            cboOperator.Width = 80
            cboConnector.Width = 75
            tbValue.Width = 180
            datePicker.Width = 180
            btnUpdater.Width = 23
            cboModifiedDateValue.Width = 180
            cbBooleanValue.Width = 180
            cbFieldType.Width = 75

            ' The text box is the default value control; the handlers show one of the other three
            ' when the operator or type calls for it.
            datePicker.Visible = False
            cboModifiedDateValue.Visible = False
            cbBooleanValue.Visible = False

            ' Every combo box except the property box is pick-only. The property box stays
            ' editable so a field not in the list can be typed, which OnPropertyChanged and
            ' OnTextChanged then register.
            Me.cboConnector.DropDownStyle = ComboBoxStyle.DropDownList
            Me.cboOperator.DropDownStyle = ComboBoxStyle.DropDownList
            Me.cbFieldType.DropDownStyle = ComboBoxStyle.DropDownList
            Me.cboModifiedDateValue.DropDownStyle = ComboBoxStyle.DropDownList
            Me.cbBooleanValue.DropDownStyle = ComboBoxStyle.DropDownList

            Me.cboProperty.IntegralHeight = False
            Me.cboProperty.MaxDropDownItems = 8
            cboProperty.FlatStyle = FlatStyle.Popup
            cboOperator.FlatStyle = FlatStyle.Popup
            cboConnector.FlatStyle = FlatStyle.Popup
            tbValue.BorderStyle = BorderStyle.Fixed3D
            btnUpdater.FlatStyle = FlatStyle.Standard
            cboModifiedDateValue.FlatStyle = FlatStyle.Popup
            cbBooleanValue.FlatStyle = FlatStyle.Popup
            cbFieldType.FlatStyle = FlatStyle.Popup
            ' The row lists the property choices present at this moment. Names added later show up
            ' in rows created afterwards, or in the live box when OnTextChanged refills it.
            cboProperty.Items.AddRange(_fieldInfoList.ToArray())
            cboOperator.Items.AddRange(operatorList)
            cboConnector.Items.AddRange(connectorList)
            cbFieldType.Items.AddRange(fieldTypeList)
            cbBooleanValue.Items.Add(FieldValues.YesBoolean)
            cbBooleanValue.Items.Add(FieldValues.NoBoolean)
            ' ReleativeToday is not among the initial eight; the handlers add it as the ninth
            ' entry for properties other than Created.
            cboModifiedDateValue.Items.AddRange(New String() {DialogCaptions.IsToday, DialogCaptions.IsYesterday, DialogCaptions.IsTomorrow, DialogCaptions.LastWeek, DialogCaptions.ThisWeek, DialogCaptions.NextWeek, DialogCaptions.ThisMonth, DialogCaptions.NextMonth})

            btnUpdater.ImageList = Me.ilButtonImages
            ' ImageIndex 0 marks the button as the live row's add button, and OnButtonClick checks
            ' it before validating.
            btnUpdater.ImageIndex = 0
            btnUpdater.UseVisualStyleBackColor = True

            ' Panel order matters: OK_Button_Click, btClear_Click and OnButtonClick address a row
            ' by offsets 0 to 8 from its first slot.
            Me.ControlPanel.Controls.Add(Me.cboProperty)
            Me.ControlPanel.Controls.Add(Me.cbFieldType)
            Me.ControlPanel.Controls.Add(Me.cboOperator)
            Me.ControlPanel.Controls.Add(Me.tbValue)
            Me.ControlPanel.Controls.Add(Me.cbBooleanValue)
            Me.ControlPanel.Controls.Add(Me.datePicker)
            Me.ControlPanel.Controls.Add(Me.cboModifiedDateValue)
            Me.ControlPanel.Controls.Add(Me.cboConnector)
            Me.ControlPanel.Controls.Add(Me.btnUpdater)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConditionDialog", "AddRow", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' To display the metadata value into condition dialog for edition
    ''' </summary>
    ''' <param name="exportRules"></param>
    ''' <remarks></remarks>
    Private Sub Load(ByVal exportRules As List(Of MigrationRules))
        ' Rebuilds one row per stored rule by parsing its display text. Only the first row is made
        ' with AddRow; each later row appears when the filled live row's button is clicked, which
        ' commits it through OnButtonClick and adds the next row.
        Try
            Dim index As Integer = 1
            For Each rule As MigrationRules In exportRules
                If index = 1 Then
                    AddRow()
                End If
                Dim displayRule As String = rule.DisplayRule
                Dim propertyName As String = String.Empty
                Dim propertyValue As String = String.Empty
                Dim operatorText As String = String.Empty
                Dim andOrName As String = String.Empty
                ' The property name is the text between the first open marker and the first close
                ' marker of the display rule.
                Dim operatorIndex As Integer = displayRule.IndexOf(Operators.open)
                Dim valueIndex As Integer = displayRule.IndexOf(Operators.close)
                Dim charsToTrim() As Char = New Char() {"#", " ", "'", "(", ")"}
                ' AddFilterwith prefixes each rule after the first with the previous row's
                ' connector, so this row's connector is read from the start of the next rule. The
                ' last row gets none.
                If index <> exportRules.Count Then
                    Dim andorIndex As Integer = exportRules.Item(index).DisplayRule.IndexOf(Operators.open)
                    andOrName = exportRules.Item(index).DisplayRule.Substring(0, andorIndex).Trim(charsToTrim)
                Else
                    andOrName = String.Empty
                End If
                ' GetFieldValue returns the value and writes the operator text into operatorText.
                propertyValue = GetFieldValue(displayRule, propertyName, operatorText)
                propertyName = displayRule.Substring(operatorIndex + 1, valueIndex - (operatorIndex + 1)).Trim()
                ' Stored names differ from shown names for size and the two after-date names, so
                ' these are mapped back to size, Created and Modified.
                If propertyName.Equals(SharePointSystemFields.sizeField) Then
                    cboProperty.Text = SharePointSystemFields.size
                ElseIf propertyName.Equals(SharePointSystemFields.CreateAfter) Then
                    cboProperty.Text = SharePointSystemFields.Created
                    propertyName = SharePointSystemFields.Created
                ElseIf propertyName.Equals(SharePointSystemFields.ModifyAfter) Then
                    cboProperty.Text = SharePointSystemFields.Modified
                    propertyName = SharePointSystemFields.Modified
                Else
                    ' Setting the text raises TextChanged, so OnPropertyChanged runs for the live
                    ' row as if the name had been typed.
                    cboProperty.Text = propertyName
                End If
                cboConnector.Text = andOrName
                ' The field type comes from the property list. A name that is not found leaves the
                ' type empty, so the row falls to the text-box cases below.
                Dim fieldCollection = _fieldInfoList.Where(Function(item) item.FieldName.Equals(propertyName, StringComparison.InvariantCultureIgnoreCase)).[Select](Function(item) item)
                Dim fieldType As String = String.Empty
                If fieldCollection.Count > 0 Then
                    fieldType = fieldCollection.FirstOrDefault().FieldType
                End If
                If fieldType.Equals(FieldTypes.DateTime) Then
                    tbValue.Visible = False
                    ' A relative-date rule shows the ModifiedDate operator with its phrase. A
                    ' stored ReleativeToday, matched ignoring case, is written back using the
                    ' caption's own text.
                    If operatorText.Contains(Operators.ModifiedDate) Then
                        cboModifiedDateValue.Text = propertyValue
                        cboOperator.Text = Operators.ModifiedDate
                        cboModifiedDateValue.Visible = True
                        If String.Equals(propertyValue, DialogCaptions.ReleativeToday, StringComparison.InvariantCultureIgnoreCase) Then
                            cboModifiedDateValue.Text = DialogCaptions.ReleativeToday
                        End If
                        datePicker.Visible = False
                        cbBooleanValue.Visible = False
                    Else
                        datePicker.Visible = True
                        cboModifiedDateValue.Visible = False
                        cbBooleanValue.Visible = False
                        ' The null checks carry no date, so for them the picker is not set.
                        If operatorText.Equals(Operators.IsNull) = False And operatorText.Equals(Operators.IsNotNull) = False Then
                            Dim parsedDate As Date = System.DateTime.Now

                            'Taking timeZone value
                            Dim timeZoneOffset As Integer = -330
                            Integer.TryParse(TimeZoneInfo.Local.Id, timeZoneOffset)
                            If Date.TryParse(propertyValue.Trim(charsToTrim), parsedDate) Then
                                Dim dateTime2 As Date = parsedDate.AddMinutes(-timeZoneOffset)
                                dateTime2 = dateTime2.Date
                                propertyValue = dateTime2.ToString(SharePointItemProperties.StringFormat)
                            End If
                            datePicker.Value = parsedDate
                        End If
                        cboOperator.Text = operatorText
                    End If
                ElseIf String.IsNullOrEmpty(propertyValue) = False Then
                    If fieldType.Equals(FieldTypes.YesOrNo) Then
                        tbValue.Visible = False
                        cbBooleanValue.Visible = True
                        cboModifiedDateValue.Visible = False
                        datePicker.Visible = False
                        cbBooleanValue.Text = propertyValue
                        cboOperator.Text = operatorText
                    Else
                        tbValue.Text = propertyValue.Trim(charsToTrim)
                        cboOperator.Text = operatorText
                        cboModifiedDateValue.Visible = False
                        datePicker.Visible = False
                        cbBooleanValue.Visible = False
                    End If
                Else
                    ' An empty value means the rule was stored as IsNull or IsNotNull, which are
                    ' shown as eq and neq with no value. CreateCamlQuery's GetOperator turns eq
                    ' and neq with an empty value into IsNull and IsNotNull elements.
                    If operatorText.Equals(Operators.IsNull) Then
                        cboOperator.Text = Operators.eq
                    ElseIf operatorText.Equals(Operators.IsNotNull) Then
                        cboOperator.Text = Operators.neq
                    Else
                        tbValue.Text = propertyValue.Trim(charsToTrim)
                        cboOperator.Text = operatorText
                        cboModifiedDateValue.Visible = False
                        datePicker.Visible = False
                        cbBooleanValue.Visible = False
                    End If
                End If
                If index <> exportRules.Count Then
                    ' Commits the filled row and creates the next live row. The last row is left
                    ' live, so OK's own handling of the live row saves it.
                    btnUpdater.PerformClick()
                End If
                index = index + 1
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConditionDialog", "Load", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' To insert the metadata into task settings for query generation
    ''' </summary>
    ''' <param name="strAndOr"></param>
    ''' <param name="control"></param>
    ''' <remarks></remarks>
    Private Sub AddFilterwith(ByVal strAndOr As String, ByVal control As RuleInformation)
        ' Turns one row into a MigrationRules entry and appends it to the current mode's rule
        ' list. The entry holds a display rule, which Load reads back, and an internal rule. A row
        ' whose property cannot be found is skipped without a message.
        Try


            Dim internalRuleSheme As String
            Dim displayRuleSheme As String
            Dim cellValue As String
            Dim fieldDetails As FieldInfo
            Dim ruleValue As RuleInfo = Nothing
            Dim subRule As SubRuleInfo = Nothing
            ' A typed property has no SelectedItem, so it is looked up by name. This lookup ignores
            ' case, like the other lookups in the dialog.
            If control.PropertyValue.SelectedItem Is Nothing Then
                fieldDetails = _fieldInfoList.Find(Function(c) c.FieldName.Equals(control.PropertyValue.Text, StringComparison.InvariantCultureIgnoreCase))
            Else
                fieldDetails = CType(control.PropertyValue.SelectedItem, FieldInfo)
            End If
            ' The value comes from the first visible value control, checked in this order: text
            ' box, date picker, modified-date box, Boolean box.
            If control.ConstantValue.Visible Then
                cellValue = control.ConstantValue.Text
            ElseIf control.DatePicker.Visible Then
                cellValue = control.DatePicker.Text
            ElseIf control.ModifiedDateValue.Visible Then
                cellValue = control.ModifiedDateValue.Text
            ElseIf control.BooleanValue.Visible Then
                cellValue = control.BooleanValue.Text
            End If
            If fieldDetails IsNot Nothing Then
                ' User-defined fields with no internal name get a sub-rule holding name, operator,
                ' value, type and connector, and their RuleInfo below carries an empty internal
                ' rule.
                If fieldDetails.FieldFrom = FieldComeFrom.UserDefinedFields Then
                    subRule = Nothing
                    If String.IsNullOrEmpty(fieldDetails.FieldInternalName) Then
                        subRule = New SubRuleInfo(fieldDetails.FieldName, String.Empty, control.OperatorValue.Text, cellValue, fieldDetails.FieldType, strAndOr)
                    End If
                End If
                ' Every rule string starts with the connector (empty for the first row) and the
                ' open marker. The display form uses the field's ToString and the internal form
                ' its InternalName.
                If control.OperatorValue.Text = Operators.IsNull OrElse control.OperatorValue.Text = Operators.IsNotNull Then
                    internalRuleSheme = strAndOr + Operators.open + fieldDetails.InternalName() + Operators.dot + control.OperatorValue.Text
                    displayRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators.dot + control.OperatorValue.Text
                ElseIf control.OperatorValue.Text = Operators.Contains Then
                    ' Contains, ExNeq and sw differ only in where Operators.L goes around the
                    ' value in the internal rule: after it, before it, or on both sides.
                    internalRuleSheme = strAndOr + Operators.open + fieldDetails.InternalName() + Operators.likeOp + StringFormat.Quotes((cellValue + Operators.L))
                    displayRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators.dot + control.OperatorValue.Text + Operators.q + StringFormat.Quotes(cellValue)
                ElseIf control.OperatorValue.Text = Operators.ExNeq Then
                    internalRuleSheme = strAndOr + Operators.open + fieldDetails.InternalName() + Operators.likeOp + StringFormat.Quotes((Operators.L + cellValue))
                    displayRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators.dot + control.OperatorValue.Text + Operators.q + StringFormat.Quotes(cellValue)
                ElseIf control.OperatorValue.Text = Operators.sw Then
                    internalRuleSheme = strAndOr + Operators.open + fieldDetails.InternalName() + Operators.likeOp + StringFormat.Quotes((Operators.L + cellValue + Operators.L))
                    displayRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators.dot + control.OperatorValue.Text + Operators.q + StringFormat.Quotes(cellValue)
                ElseIf control.OperatorValue.Text = Operators.DoesNotContain Then
                    ' DoesNotContain builds an internal rule of three clauses on the same field,
                    ' joined with the or and orLike operators and wrapped in Not and notClose.
                    internalRuleSheme = strAndOr + Operators.Not + fieldDetails.InternalName() + Operators.likeOp + StringFormat.Quotes((Operators.notLikeStart + cellValue + Operators.notLikeEnd)) + Operators.or + fieldDetails.InternalName() + Operators.R + StringFormat.Quotes(cellValue) + Operators.orLike + fieldDetails.InternalName() + Operators.likeOp + StringFormat.Quotes((Operators.L + cellValue + Operators.L)) + Operators.notClose
                    displayRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators.dot + control.OperatorValue.Text + Operators.q + StringFormat.Quotes(cellValue)
                ElseIf control.OperatorValue.Text = Operators.ModifiedDate Then
                    ' Relative-date rules use the field's ToString in both forms. The day,
                    ' last-week and month phrases share _sb, this week and next week use _tsb, and
                    ' ReleativeToday uses Daterange with no phrase in the internal rule.
                    If control.ModifiedDateValue.Text = DialogCaptions.IsToday Or control.ModifiedDateValue.Text = DialogCaptions.IsYesterday Or control.ModifiedDateValue.Text = DialogCaptions.IsTomorrow Or control.ModifiedDateValue.Text = DialogCaptions.LastWeek Or control.ModifiedDateValue.Text = DialogCaptions.ThisMonth Or control.ModifiedDateValue.Text = DialogCaptions.NextMonth Then
                        internalRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators._sb + control.ModifiedDateValue.Text
                        displayRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators.dateDot + control.ModifiedDateValue.Text + Operators.close
                    ElseIf control.ModifiedDateValue.Text = DialogCaptions.ThisWeek Or control.ModifiedDateValue.Text = DialogCaptions.NextWeek Then
                        internalRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators._tsb + control.ModifiedDateValue.Text
                        displayRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators.dateDot + control.ModifiedDateValue.Text + Operators.close
                    ElseIf control.ModifiedDateValue.Text = DialogCaptions.ReleativeToday Then
                        internalRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators.Daterange
                        displayRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators.rangeDot + control.ModifiedDateValue.Text
                    End If
                ElseIf fieldDetails.FieldType = FieldTypes.DateTime Then
                    Dim dateNowValue As DateTime = System.DateTime.MinValue
                    ' An unparsable date leaves DateTime.MinValue, since TryParse writes that on
                    ' failure; the internal rule formats it while the display rule keeps the
                    ' picker text.
                    System.DateTime.TryParse(cellValue, dateNowValue)
                    internalRuleSheme = strAndOr + Operators.open + fieldDetails.InternalName() + Operators.dot + control.OperatorValue.Text + Operators.qs + dateNowValue.ToString(SharePointItemProperties.StringFormat) + Operators.eqclose
                    displayRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators.dot + control.OperatorValue.Text + Operators.qs + cellValue + Operators.eqclose
                ElseIf fieldDetails.FieldName = SharePointSystemFields.size Or fieldDetails.FieldType = FieldTypes.Number Or fieldDetails.FieldType = FieldTypes.Currency Then
                    ' Size is typed in kilobytes and stored in bytes: a value of 2 gives 2048 in
                    ' the internal rule, while the display rule keeps 2. An unparsable value gives
                    ' 0.
                    If fieldDetails.FieldName = SharePointSystemFields.size Then
                        Dim sizeAfterTrim As Double = 0
                        Double.TryParse(cellValue, sizeAfterTrim)
                        Dim sizeInByte As String = (sizeAfterTrim * 1024).ToString()
                        internalRuleSheme = strAndOr + Operators.open + fieldDetails.InternalName() + Operators.dot + control.OperatorValue.Text + Operators.q + sizeInByte
                        displayRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators.dot + control.OperatorValue.Text + Operators.q + cellValue
                    Else
                        ' Number and currency values are written without quotes in both forms.
                        internalRuleSheme = strAndOr + Operators.open + fieldDetails.InternalName() + Operators.dot + control.OperatorValue.Text + Operators.q + cellValue
                        displayRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators.dot + control.OperatorValue.Text + Operators.q + cellValue
                    End If
                ElseIf fieldDetails.FieldName.ToLower() = SharePointSystemFields.leafName And fieldDetails.FieldType = FieldTypes.SingleLineText Then
                    ' A leaf name with no dot after its first character gets Star appended. So
                    ' report gets it, .hidden gets it too (its dot is at index 0), and report.docx
                    ' is unchanged.
                    If cellValue.LastIndexOf("."c) <= 0 Then
                        cellValue += SharePointSystemFields.Star
                    End If
                    internalRuleSheme = strAndOr + Operators.open + fieldDetails.InternalName() + Operators.dot + control.OperatorValue.Text + Operators.q + StringFormat.Quotes((cellValue))
                    displayRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators.dot + control.OperatorValue.Text + Operators.q + StringFormat.Quotes(cellValue)
                Else
                    internalRuleSheme = strAndOr + Operators.open + fieldDetails.InternalName() + Operators.dot + control.OperatorValue.Text + Operators.q + StringFormat.Quotes(cellValue)
                    displayRuleSheme = strAndOr + Operators.open + fieldDetails.ToString() + Operators.dot + control.OperatorValue.Text + Operators.q + StringFormat.Quotes(cellValue)
                End If

                ' Sub-rule rows store an empty internal rule; their sub-rule data is copied into a
                ' MetadataSubRules on the stored rule.
                If subRule IsNot Nothing Then
                    ruleValue = New RuleInfo(displayRuleSheme, String.Empty)
                Else
                    ruleValue = New RuleInfo(displayRuleSheme, internalRuleSheme)

                End If
                ruleValue.SubRule = subRule
                ' The stored rule keeps both strings; Load later parses only the display rule.
                Dim rule As New MigrationRules(ruleValue.DisplayRule, ruleValue.InternalRule)
                If ruleValue.SubRule IsNot Nothing Then
                    rule.SubRules = New MetadataSubRules(ruleValue.SubRule.DisplayName, ruleValue.SubRule.InternalName, ruleValue.SubRule.RuleOperator, ruleValue.SubRule.Value, ruleValue.SubRule.Type, ruleValue.SubRule.Relation)
                End If
                If _IsFolderQuery Then
                    _taskSettings.FolderMetadataRules.Add(rule)
                Else
                    _taskSettings.ItemMetadataRules.Add(rule)
                End If
            End If
        Catch ex As Exception
            ' Errors are logged under a resource category rather than the dialog name, and the row
            ' is then missing from the stored rules.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.sComProcessing, "AddFilterwith", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' query generation from the collection of rules from task setting
    ''' </summary>
    ''' <param name="ruleList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateCamlQuery(ByVal ruleList As List(Of RuleInformation)) As String
        ' Builds a CAML Where element from the rows, with one comparison per row nested under
        ' connector elements, and returns it as indented text. Rows are read through their
        ' controls, so the result reflects what is on screen.
        Dim queryDocument As XmlDocument = New XmlDocument()
        Dim queryRoot As XmlElement
        Dim rootElement As XmlElement
        Dim fieldRefElement As XmlElement
        Dim valueRefElement As XmlElement
        Dim operatorElement As XmlElement
        Try
            queryRoot = queryDocument.CreateElement(CamlCreationFields.Where)
            If ruleList.Count = 1 Then
                fieldRefElement = queryDocument.CreateElement(CamlCreationFields.FieldRef)
                valueRefElement = queryDocument.CreateElement(CamlCreationFields.Value)
                ' The shown size name is written as sizeField; every other property uses its shown
                ' text as the field name.
                If (ruleList.Item(0).PropertyValue.Text.Equals(SharePointSystemFields.size)) Then
                    fieldRefElement.SetAttribute(CamlCreationFields.ActualName, SharePointSystemFields.sizeField)
                Else
                    fieldRefElement.SetAttribute(CamlCreationFields.ActualName, ruleList.Item(0).PropertyValue.Text)
                End If
                ' DataType is the row's field type text as shown in its type box.
                valueRefElement.SetAttribute(CamlCreationFields.DataType, ruleList.Item(0).FieldType.Text)
                If ruleList.Item(0).ConstantValue.Visible Then
                    If (ruleList.Item(0).PropertyValue.Text.Equals(SharePointSystemFields.size)) Then
                        Dim sizeValue As Double = 0
                        Double.TryParse(ruleList.Item(0).ConstantValue.Text, sizeValue)
                        ' Size is converted from kilobytes to bytes, as in AddFilterwith: 1.5
                        ' becomes 1536.
                        valueRefElement.InnerText = CStr(sizeValue * 1024)
                    Else
                        valueRefElement.InnerText = ruleList.Item(0).ConstantValue.Text
                    End If
                ElseIf ruleList.Item(0).ModifiedDateValue.Visible Then
                    valueRefElement.InnerText = ruleList.Item(0).ModifiedDateValue.Text
                ElseIf ruleList.Item(0).DatePicker.Visible Then
                    Dim dateNowValue As DateTime = System.DateTime.Now
                    System.DateTime.TryParse(ruleList.Item(0).DatePicker.Text, dateNowValue)
                    valueRefElement.InnerText = dateNowValue.ToString(SharePointItemProperties.StringFormat)
                ElseIf ruleList.Item(0).BooleanValue.Visible Then
                    valueRefElement.InnerText = ruleList.Item(0).BooleanValue.Text
                End If
                ' GetOperator is given the shown value, the text box contents when the text box is
                ' visible, and this decides between Eq and IsNull, or Neq and IsNotNull.
                Dim withQuotes As String = CType(GetOperator(ruleList.Item(0).OperatorValue.Text, If(ruleList.Item(0).ConstantValue.Visible, ruleList.Item(0).ConstantValue.Text, valueRefElement.InnerText)), String)
                ' GetOperator's result becomes the element name. IsNull and IsNotNull elements get
                ' only the FieldRef child, with no Value.
                operatorElement = queryDocument.CreateElement(withQuotes)
                operatorElement.AppendChild(fieldRefElement)
                If withQuotes.Equals(CamlCreationFields.IsNull) = False And withQuotes.Equals(CamlCreationFields.IsNotNull) = False Then
                    operatorElement.AppendChild(valueRefElement)
                End If
                queryRoot.AppendChild(operatorElement)
            Else
                ' Rows are folded left: each later row is paired with the tree built so far under
                ' an element named by the previous row's connector. For A (And), B (Or), C the
                ' result is Or(And(A, B), C).
                If ruleList.Count > 0 Then
                    For count As Integer = 0 To ruleList.Count - 1
                        fieldRefElement = queryDocument.CreateElement(CamlCreationFields.FieldRef)
                        valueRefElement = queryDocument.CreateElement(CamlCreationFields.Value)

                        If (ruleList.Item(count).PropertyValue.Text.Equals(SharePointSystemFields.size)) Then
                            fieldRefElement.SetAttribute(CamlCreationFields.ActualName, SharePointSystemFields.sizeField)
                        Else
                            fieldRefElement.SetAttribute(CamlCreationFields.ActualName, ruleList.Item(count).PropertyValue.Text)
                        End If
                        valueRefElement.SetAttribute(CamlCreationFields.DataType, ruleList.Item(count).FieldType.Text)
                        If ruleList.Item(count).ConstantValue.Visible Then
                            If (ruleList.Item(count).PropertyValue.Text.Equals(SharePointSystemFields.size)) Then
                                Dim sizeValue As Double = 0
                                Double.TryParse(ruleList.Item(count).ConstantValue.Text, sizeValue)
                                valueRefElement.InnerText = CStr(sizeValue * 1024)
                            Else
                                valueRefElement.InnerText = ruleList.Item(count).ConstantValue.Text
                            End If
                        ElseIf ruleList.Item(count).ModifiedDateValue.Visible Then
                            valueRefElement.InnerText = ruleList.Item(count).ModifiedDateValue.Text
                        ElseIf ruleList.Item(count).DatePicker.Visible Then
                            Dim dateNowValue As DateTime = System.DateTime.Now
                            System.DateTime.TryParse(ruleList.Item(count).DatePicker.Text, dateNowValue)
                            valueRefElement.InnerText = dateNowValue.ToString(SharePointItemProperties.StringFormat)
                        ElseIf ruleList.Item(count).BooleanValue.Visible Then
                            valueRefElement.InnerText = ruleList.Item(count).BooleanValue.Text
                        End If
                        Dim withQuotes As String = CType(GetOperator(ruleList.Item(count).OperatorValue.Text, If(ruleList.Item(count).ConstantValue.Visible, ruleList.Item(count).ConstantValue.Text, valueRefElement.InnerText)), String)
                        operatorElement = queryDocument.CreateElement(withQuotes)
                        operatorElement.AppendChild(fieldRefElement)
                        If withQuotes.Equals(CamlCreationFields.IsNull) = False And withQuotes.Equals(CamlCreationFields.IsNotNull) = False Then
                            operatorElement.AppendChild(valueRefElement)
                        End If
                        If count = 0 Then
                            rootElement = operatorElement
                        Else
                            If count = 1 Then
                                ' The connector text becomes an element name, so the rows joined
                                ' here need one. Rows committed through their button were
                                ' validated with a connector required, and the last row's
                                ' connector is never read.
                                Dim element As XmlElement = queryDocument.CreateElement(ruleList.Item(count - 1).ConnectorValue.Text)
                                element.AppendChild(rootElement)
                                element.AppendChild(operatorElement)
                                rootElement = element
                            Else
                                Dim element As XmlElement = queryDocument.CreateElement(ruleList.Item(count - 1).ConnectorValue.Text)
                                element.AppendChild(rootElement)
                                element.AppendChild(operatorElement)
                                rootElement = element
                            End If
                        End If
                    Next
                    queryRoot.AppendChild(rootElement)
                End If
            End If
            ' If creating an element threw, the exception is logged, the root is never appended,
            ' and the empty document yields an empty query.
            queryDocument.AppendChild(queryRoot)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConditionDialog", "CreateCamlQuery", ex.Message)
        End Try
        Return IndentCAML(queryDocument)
    End Function
    ''' <summary>
    ''' To return the operator for query generation 
    ''' </summary>
    ''' <param name="displayName"></param>
    ''' <param name="metadata"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetOperator(ByVal displayName As String, ByVal metadata As String)
        ' Maps a shown operator to its CAML element name. Names it does not know, such as the
        ' relative-date operator, pass through unchanged. The function returns Object, hence the
        ' casts at the callers.
        Dim metadataValue As String = String.Empty
        Try
            Select Case displayName
                Case Operators.Contains
                    metadataValue = CamlCreationFields.Contains
                Case Operators.DoesNotContain
                    ' DoesNotContain keeps its shown name as the element name.
                    metadataValue = Operators.DoesNotContain
                Case Operators.ExNeq
                    metadataValue = CamlCreationFields.BeginsWith
                Case Operators.alt
                    metadataValue = CamlCreationFields.Lte
                Case Operators.aeq
                    metadataValue = CamlCreationFields.Gte
                Case Operators.gt
                    metadataValue = CamlCreationFields.Gt
                Case Operators.lt
                    metadataValue = CamlCreationFields.Lt
                Case Operators.eq
                    ' eq with no value means a null check: it becomes IsNull, and neq with no
                    ' value becomes IsNotNull in the same way.
                    If String.IsNullOrEmpty(metadata) Then
                        metadataValue = CamlCreationFields.IsNull
                    Else
                        metadataValue = CamlCreationFields.Eq
                    End If
                Case Operators.neq
                    If String.IsNullOrEmpty(metadata) Then
                        metadataValue = CamlCreationFields.IsNotNull
                    Else
                        metadataValue = CamlCreationFields.Neq
                    End If
                Case Operators.IsNull
                    metadataValue = CamlCreationFields.IsNull
                Case Operators.IsNotNull
                    metadataValue = CamlCreationFields.IsNotNull
                Case Else
                    metadataValue = displayName
            End Select
        Catch ex As Exception

        End Try
        Return metadataValue
    End Function
    ''' <summary>
    ''' indent query so that its more readable
    ''' </summary>
    ''' <param name="queryDocument"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IndentCAML(ByVal queryDocument As XmlDocument) As String
        ' Writes the document through an XmlTextWriter into a memory stream and reads it back as a
        ' string. A Nothing document gives Nothing.
        Dim strXML As String = Nothing
        If queryDocument IsNot Nothing Then
            Dim mStream As New MemoryStream()
            Dim writerObject As New XmlTextWriter(mStream, System.Text.Encoding.Unicode)
            Dim reader As StreamReader = Nothing
            Try
                ' Children are indented by three spaces, and attributes are written with single
                ' quotes.
                writerObject.Formatting = Formatting.Indented
                writerObject.QuoteChar = "'"c
                writerObject.Indentation = 3
                queryDocument.WriteContentTo(writerObject)
                writerObject.Flush()
                mStream.Flush()
                ' The stream is rewound after flushing so the reader starts at the first written
                ' byte.
                mStream.Position = 0
                reader = New StreamReader(mStream)
                strXML = reader.ReadToEnd()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog("ConditionDialog", "IndentCAML", ex.Message)
            Finally
                writerObject.Close()
                mStream.Close()
                reader.Close()
            End Try
        End If
        Return strXML
    End Function
    ''' <summary>
    ''' return generated query
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Query As String
        Get
            ' Set only by a successful OK, so it is empty until then.
            Return _camlQuery
        End Get
    End Property

    ''' <summary>
    ''' Convert bytes to kb
    ''' </summary>
    ''' <param name="sizeInBytes"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetSizeFromBytesToKB(ByVal sizeInBytes As Double) As Double
        ' Non-positive sizes give 0 and anything up to 1024 bytes gives 1. Above that, Math.Round
        ' uses banker's rounding, so 1536 bytes gives 2 and 2560 bytes also gives 2.
        If sizeInBytes <= 0 Then
            Return 0
        End If
        If sizeInBytes <= 1024 Then
            Return 1
        End If
        Return Math.Round(sizeInBytes / 1024)
    End Function
    ''' <summary>
    ''' To find the metadata value from query
    ''' </summary>
    ''' <param name="operatorRule"></param>
    ''' <param name="fieldName"></param>
    ''' <param name="operatorName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFieldValue(ByVal operatorRule As String, ByVal fieldName As String, ByRef operatorName As String)
        ' Splits the part of a display rule after its first close marker into operator and value.
        ' The value is returned and the operator is written to operatorName; on an exception the
        ' value is empty and operatorName keeps what it was given.
        Dim fieldValue As String = String.Empty
        Try
            Dim operatorIndex As Integer = operatorRule.IndexOf(Operators.close)
            Dim charsToTrim() As Char = New Char() {"#", " ", "'", "(", ")"}
            ' Everything up to and including the first close marker is the connector and property,
            ' which Load reads itself.
            operatorRule = operatorRule.Substring(operatorIndex + 1).Trim()
            If String.Equals(operatorRule, Operators.IsNull, StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(operatorRule, Operators.IsNotNull, StringComparison.InvariantCultureIgnoreCase) Then
                operatorName = operatorRule
            ElseIf operatorRule.Contains(Operators.ModifiedDate) Then
                ' The relative phrase sits between the last open marker and the final character,
                ' which is dropped.
                Dim relativeDate As String = operatorRule.Substring(operatorRule.LastIndexOf(Operators.open) + 1, (operatorRule.Length - 1) - (operatorRule.LastIndexOf(Operators.open) + 1))
                operatorName = Operators.ModifiedDate
                If String.Equals(relativeDate, DialogCaptions.IsToday, StringComparison.InvariantCultureIgnoreCase) Then
                    fieldValue = DialogCaptions.IsToday
                ElseIf String.Equals(relativeDate, DialogCaptions.IsYesterday, StringComparison.InvariantCultureIgnoreCase) Then
                    fieldValue = DialogCaptions.IsYesterday
                ElseIf String.Equals(relativeDate, DialogCaptions.IsTomorrow, StringComparison.InvariantCultureIgnoreCase) Then
                    fieldValue = DialogCaptions.IsTomorrow
                ElseIf String.Equals(relativeDate, DialogCaptions.LastWeek, StringComparison.InvariantCultureIgnoreCase) Then
                    fieldValue = DialogCaptions.LastWeek
                ElseIf String.Equals(relativeDate, DialogCaptions.ThisWeek, StringComparison.InvariantCultureIgnoreCase) Then
                    fieldValue = DialogCaptions.ThisWeek
                ElseIf String.Equals(relativeDate, DialogCaptions.NextWeek, StringComparison.InvariantCultureIgnoreCase) Then
                    fieldValue = DialogCaptions.NextWeek
                ElseIf String.Equals(relativeDate, DialogCaptions.ThisMonth, StringComparison.InvariantCultureIgnoreCase) Then
                    fieldValue = DialogCaptions.ThisMonth
                ElseIf String.Equals(relativeDate, DialogCaptions.NextMonth, StringComparison.InvariantCultureIgnoreCase) Then
                    fieldValue = DialogCaptions.NextMonth
                Else
                    ' Any phrase other than the eight listed is read as ReleativeToday.
                    fieldValue = DialogCaptions.ReleativeToday
                End If
            ElseIf operatorRule.Contains(Operators.Contains) Then
                operatorName = Operators.Contains
                ' The remainder is expected to begin with the operator; its length is cut off and
                ' the quoting characters are trimmed from both ends.
                fieldValue = operatorRule.Substring(operatorName.Length).TrimStart(charsToTrim)
                fieldValue = fieldValue.TrimEnd(charsToTrim)
            Else
                ' The operator is the text before the first q marker, and the value is the text
                ' from that marker on, trimmed of #, spaces, quotes and parentheses. Without a q
                ' marker, Substring gets a length of -1 and throws; the error is logged and an
                ' empty value returned.
                Dim index As Integer = operatorRule.IndexOf(Operators.q)
                operatorName = operatorRule.Substring(0, index)
                Dim lengthOfString As Integer = operatorRule.Length - index
                fieldValue = operatorRule.Substring(index, lengthOfString).TrimStart(charsToTrim)
                fieldValue = fieldValue.TrimEnd(charsToTrim)
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConditionDialog", "GetFieldValue", ex.Message)
        End Try
        Return fieldValue
    End Function

    ''' <summary>
    ''' to load operators according to the selection of property, value and field type change 
    ''' </summary>
    ''' <param name="reset"></param>
    ''' <remarks></remarks>
    Private Sub LoadOperators(ByVal sender As ComboBox, Optional ByVal reset As Boolean = False)
        ' Adjusts the live row's value control, type box and operator list to its property and
        ' field type. Every caller passes a property box as sender; with reset True, a committed
        ' row owning that box is also reset.
        Try
            If sender.Text.Equals(Operators.ModifiedDate) Then
                tbValue.Visible = False
                cbBooleanValue.Visible = False
                datePicker.Visible = False
                If cboProperty.Text.Equals(SharePointSystemFields.Created) Then
                    If cboModifiedDateValue.Items.Count = 9 Then
                        cboModifiedDateValue.Items.RemoveAt(8)
                    End If
                Else
                    If cboModifiedDateValue.Items.Count = 8 Then
                        cboModifiedDateValue.Items.Add(DialogCaptions.ReleativeToday)
                    End If
                End If
                cboModifiedDateValue.Visible = True
            ElseIf cbFieldType.Text.Equals(FieldTypes.YesOrNo) Then
                tbValue.Visible = False
                datePicker.Visible = False
                cboModifiedDateValue.Visible = False
                cbBooleanValue.Visible = True
            ElseIf cboProperty.Text.Equals(SharePointSystemFields.Modified) Or cboProperty.Text.Equals(SharePointSystemFields.Created) Or cbFieldType.Text.Equals(FieldTypes.DateTime) Then
                tbValue.Visible = False
                cbBooleanValue.Visible = False
                datePicker.Visible = True
                cboModifiedDateValue.Visible = False
            Else
                tbValue.Visible = True
                datePicker.Visible = False
                cboModifiedDateValue.Visible = False
                cbBooleanValue.Visible = False
            End If
            ' A property picked from the list sets the type box, which stays editable only for
            ' fields in the task's field names. A typed name with no selected item leaves the type
            ' box enabled.
            If cboProperty.SelectedItem IsNot Nothing Then
                Dim selectedField As FieldInfo = CType(cboProperty.SelectedItem, FieldInfo)
                cbFieldType.Text = selectedField.FieldType
                Dim singleMetadata = _taskSettings.FieldNameCollection.Find(Function(z) z.DisplayName.Equals(selectedField.FieldName, StringComparison.InvariantCultureIgnoreCase))
                If singleMetadata IsNot Nothing Then
                    cbFieldType.Enabled = True
                Else
                    cbFieldType.Enabled = False
                End If
            Else
                cbFieldType.Enabled = True
            End If
            ' Reads the live operator box, so a null check chosen earlier keeps the value controls
            ' disabled after the property changes.
            If cboOperator.Text.Equals(Operators.IsNull) Or cboOperator.Text.Equals(Operators.IsNotNull) Then
                tbValue.Enabled = False
                datePicker.Enabled = False
                cbBooleanValue.Enabled = False
            Else
                tbValue.Enabled = True
                datePicker.Enabled = True
                cbBooleanValue.Enabled = True
            End If
            ' Keeps the relative-date operator only while the property box shows Created or
            ' Modified.
            If sender.Text.Equals(SharePointSystemFields.Modified) = False And sender.Text.Equals(SharePointSystemFields.Created) = False Then
                cboOperator.Items.Remove(Operators.ModifiedDate)
            End If
            If cbFieldType.Text.Equals(FieldTypes.DateTime) Or cbFieldType.Text.Equals(FieldTypes.Number) Or cbFieldType.Text.Equals(FieldTypes.YesOrNo) Or cbFieldType.Text.Equals(FieldTypes.Currency) Or cboProperty.Text.Equals(SharePointSystemFields.Name) Or cboProperty.Text.Equals(SharePointSystemFields.Title) Then
                cboOperator.Items.Remove(Operators.Contains)
                cboOperator.Items.Remove(Operators.DoesNotContain)
            Else
                If cboOperator.Items.Contains(Operators.Contains) = False Then
                    cboOperator.Items.Add(Operators.Contains)
                End If
                If cboOperator.Items.Contains(Operators.DoesNotContain) = False Then
                    cboOperator.Items.Add(Operators.DoesNotContain)
                End If
            End If
            ' Range operators go in as one block at positions 0 to 3, and only when alt is
            ' missing, so with a date type the list starts alt, aeq, gt, lt.
            If cbFieldType.Text.Equals(FieldTypes.Number) Or cbFieldType.Text.Equals(FieldTypes.DateTime) Or cbFieldType.Text.Equals(FieldTypes.Currency) Then
                If cboOperator.Items.Contains(Operators.alt) = False Then
                    cboOperator.Items.Insert(0, Operators.alt)
                    cboOperator.Items.Insert(1, Operators.aeq)
                    cboOperator.Items.Insert(2, Operators.gt)
                    cboOperator.Items.Insert(3, Operators.lt)
                End If
            ElseIf cbFieldType.Text.Equals(FieldTypes.YesOrNo) Or cbFieldType.Text.Equals(FieldTypes.MultipleChoice) Then
                ' Yes/No and multiple-choice types are left with only eq and neq; clearing the
                ' list also drops any selected operator.
                cboOperator.Items.Clear()
                cboOperator.Items.Add(Operators.eq)
                cboOperator.Items.Add(Operators.neq)
            Else
                cboOperator.Items.Remove(Operators.alt)
                cboOperator.Items.Remove(Operators.aeq)
                cboOperator.Items.Remove(Operators.gt)
                cboOperator.Items.Remove(Operators.lt)
            End If
            If reset Then
                Dim rules As IEnumerable(Of RuleInformation) = controlList.Where(Function(rowItem) Equals(rowItem.PropertyValue, sender)).[Select](Function(rowItem) rowItem)
                If rules.Count > 0 Then
                    ' The committed row's type box takes the type of its selected property, and
                    ' its value and operator choice are cleared.
                    rules.FirstOrDefault().FieldType.SelectedItem = rules.FirstOrDefault().PropertyValue.SelectedItem.FieldType
                    rules.FirstOrDefault().ConstantValue.Text = String.Empty
                    rules.FirstOrDefault().OperatorValue.SelectedItem = Nothing
                End If
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConditionDialog", "LoadOperators", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Validate controls when ok button/updater button clicked
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidateControls(ByVal CheckConnector As Boolean) As Boolean
        ' Checks the live row only, in this order: property, type, operator, the visible value
        ' box, then the connector when asked. The first failure shows its message, and later
        ' checks are skipped because each one also needs isValid.
        Dim isValid As Boolean = True
        Try
            If String.IsNullOrEmpty(cboProperty.Text) And cboProperty.SelectedItem Is Nothing Then
                MessageBox.Show(ResourceStrings.PropertyMessegeText, ResourceStrings.PropertyMessegeCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                isValid = False
            End If
            If String.IsNullOrEmpty(cbFieldType.Text) And isValid Then
                MessageBox.Show(ResourceStrings.cbFieldTypeMessegeText, ResourceStrings.PropertyMessegeCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                isValid = False
            End If
            If cboOperator.SelectedItem Is Nothing And isValid Then
                MessageBox.Show(ResourceStrings.OperatorMessegeText, ResourceStrings.PropertyMessegeCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                isValid = False
            End If
            ' Only a visible modified-date box must have a value; the text box and date picker are
            ' not checked. An empty text value with eq or neq therefore becomes IsNull or
            ' IsNotNull in the query.
            If cboModifiedDateValue.Visible = True And isValid AndAlso String.IsNullOrEmpty(cboModifiedDateValue.Text) Then
                MessageBox.Show(ResourceStrings.cboModifiedDateMessegeText, ResourceStrings.PropertyMessegeCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                isValid = False
            End If
            ' The Boolean value may stay empty when the operator is a null check.
            If cbBooleanValue.Visible = True And isValid = True And cboOperator.Text.Equals(Operators.IsNull) = False And cboOperator.Text.Equals(Operators.IsNotNull) = False AndAlso String.IsNullOrEmpty(cbBooleanValue.Text) Then
                MessageBox.Show(ResourceStrings.cboModifiedDateMessegeText, ResourceStrings.PropertyMessegeCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                isValid = False
            End If
            If cboConnector.SelectedItem Is Nothing Then
                If isValid Then
                    If CheckConnector Then
                        MessageBox.Show(ResourceStrings.ConnectorMessegeText, ResourceStrings.PropertyMessegeCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        isValid = False
                    End If
                End If
            End If
            If isValid Then
                ' A valid row keeps its placeholder field: clearing the tracking name stops
                ' OnPropertyChanged from renaming or removing it.
                _lastProperty = String.Empty
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConditionDialog", "ValidateControl", ex.Message)
        End Try
        Return isValid
    End Function

    ''' <summary>
    ''' Clear button click event, to clear list of controls and display initial form elements 
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClear.Click
        ' Removes every row and starts again with one empty row, without touching the stored
        ' rules, which change only when OK is pressed.
        Try
            Dim rule As New RuleInformation()
            If controlList.Count > 0 Then
                Dim index As Integer = controlList.Count * 9
                rule.PropertyValue = CType(ControlPanel.Controls.Item(index), ComboBox)
                rule.FieldType = CType(ControlPanel.Controls.Item(index + 1), ComboBox)
                rule.OperatorValue = CType(ControlPanel.Controls.Item(index + 2), ComboBox)
                rule.ConstantValue = CType(ControlPanel.Controls.Item(index + 3), TextBox)
                If (TypeOf (ControlPanel.Controls.Item(index + 4)) Is System.Windows.Forms.DateTimePicker) Then
                    rule.DatePicker = CType(ControlPanel.Controls.Item(index + 4), DateTimePicker)
                    If ControlPanel.Controls.Item(index + 5).Name.Contains("cboModifiedDateValue") Then
                        rule.ModifiedDateValue = CType(ControlPanel.Controls.Item(index + 5), ComboBox)
                        rule.BooleanValue = CType(ControlPanel.Controls.Item(index + 6), ComboBox)
                    Else
                        rule.BooleanValue = CType(ControlPanel.Controls.Item(index + 5), ComboBox)
                        rule.ModifiedDateValue = CType(ControlPanel.Controls.Item(index + 6), ComboBox)
                    End If
                ElseIf (TypeOf (ControlPanel.Controls.Item(index + 4)) Is System.Windows.Forms.ComboBox) Then
                    If ControlPanel.Controls.Item(index + 5).Name.Contains("cbBooleanValue") Then
                        rule.BooleanValue = CType(ControlPanel.Controls.Item(index + 4), ComboBox)
                        rule.DatePicker = CType(ControlPanel.Controls.Item(index + 5), DateTimePicker)
                        rule.ModifiedDateValue = CType(ControlPanel.Controls.Item(index + 6), ComboBox)
                    Else
                        rule.BooleanValue = CType(ControlPanel.Controls.Item(index + 6), ComboBox)
                        rule.DatePicker = CType(ControlPanel.Controls.Item(index + 5), DateTimePicker)
                        rule.ModifiedDateValue = CType(ControlPanel.Controls.Item(index + 4), ComboBox)
                    End If
                End If
                rule.ConnectorValue = CType(ControlPanel.Controls.Item(index + 7), ComboBox)
                rule.UpdaterValue = CType(ControlPanel.Controls.Item(index + 8), Button)
                controlList.Add(rule)
            Else
                If String.IsNullOrEmpty(ControlPanel.Controls.Item(0).Text) = False Then
                    rule.PropertyValue = CType(ControlPanel.Controls.Item(0), ComboBox)
                    rule.FieldType = CType(ControlPanel.Controls.Item(1), ComboBox)
                    rule.OperatorValue = CType(ControlPanel.Controls.Item(2), ComboBox)
                    rule.ConstantValue = CType(ControlPanel.Controls.Item(3), TextBox)
                    If (TypeOf (ControlPanel.Controls.Item(4)) Is System.Windows.Forms.DateTimePicker) Then
                        rule.DatePicker = CType(ControlPanel.Controls.Item(4), DateTimePicker)
                        If ControlPanel.Controls.Item(5).Name.Contains("cboModifiedDateValue") Then
                            rule.ModifiedDateValue = CType(ControlPanel.Controls.Item(5), ComboBox)
                            rule.BooleanValue = CType(ControlPanel.Controls.Item(6), ComboBox)
                        Else
                            rule.BooleanValue = CType(ControlPanel.Controls.Item(5), ComboBox)
                            rule.ModifiedDateValue = CType(ControlPanel.Controls.Item(6), ComboBox)
                        End If
                    ElseIf (TypeOf (ControlPanel.Controls.Item(4)) Is System.Windows.Forms.ComboBox) Then
                        If ControlPanel.Controls.Item(5).Name.Contains("cbBooleanValue") Then
                            rule.BooleanValue = CType(ControlPanel.Controls.Item(4), ComboBox)
                            rule.DatePicker = CType(ControlPanel.Controls.Item(5), DateTimePicker)
                            rule.ModifiedDateValue = CType(ControlPanel.Controls.Item(6), ComboBox)
                        Else
                            rule.ModifiedDateValue = CType(ControlPanel.Controls.Item(4), ComboBox)
                            rule.DatePicker = CType(ControlPanel.Controls.Item(5), DateTimePicker)
                            rule.BooleanValue = CType(ControlPanel.Controls.Item(6), ComboBox)
                        End If
                    End If
                    rule.ConnectorValue = CType(ControlPanel.Controls.Item(7), ComboBox)
                    rule.UpdaterValue = CType(ControlPanel.Controls.Item(8), Button)
                    controlList.Add(rule)
                End If
            End If
            ' Committed rows are dropped; the placeholder field entries typed earlier stay in the
            ' property list.
            controlList.Clear()
            ' The controls are copied out first, so disposing them does not change a collection
            ' that is being looped over. The panel is then emptied and each old control disposed.
            Dim oldControls As Control() = ControlPanel.Controls.Cast(Of Control)().ToArray()
            ControlPanel.Controls.Clear()
            For Each oldControl As Control In oldControls
                oldControl.Dispose()
            Next
            ' counter goes back to zero, so the new row's names end with 0, as at the start.
            counter = 0
            AddRow()
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("ConditionDialog", "btClear_Click", ex.Message)
        End Try
    End Sub
End Class
End Namespace
