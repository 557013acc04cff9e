' Edits a chain of filter conditions for either folders or items, stores them as ExportRules in
' the caller's TaskSettings, and renders the same conditions as indented XML exposed by Query.
' Each condition is nine controls placed in ControlPanel. The newest set is the editing row, held
' in the form's fields; filterRows keeps the committed sets in screen order. A row's button either
' commits the editing row and builds a new one, or deletes a committed row. OK folds a filled
' editing row in, rewrites the rule list and builds the XML. On load, saved rules are parsed back
' from their display strings and replayed through the same commit path.
Imports System.IO
Imports System.Text
Imports System.Xml

Imports App.Strings
Imports Logging
Imports SecureStrings
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.SPListX.UIManagement.Dialogs

Namespace ItemImport
''' <summary>
''' Modal dialog. OK and Cancel set DialogResult and close it. Only after OK do the settings hold
''' rebuilt rules and Query hold new XML.
''' </summary>
Public Class ExportRuleForm
    Inherits Form
    ''' <summary>
    ''' Number of committed rows. It becomes the Count of the next committed row and the numeric
    ''' suffix of the control names AddFilterRow gives the new editing row. UpdaterButton_Click
    ''' lowers it when a row is removed, and ClearButton_Click resets it to 0.
    ''' </summary>
    Private rowIndex As Integer = 0
    ''' <summary>
    ''' This field and the eight control fields after it always point at the controls of the current
    ''' editing row, the one AddFilterRow created last. Committed rows are reached only through
    ''' filterRows, so each handler first checks whether the sender belongs to a committed row
    ''' before falling back to these fields.
    ''' </summary>
    Private propertyCombo As ComboBox
    Private operatorCombo As ComboBox
    Private valueTextBox As TextBox
    Private valueDatePicker As DateTimePicker
    Private updaterButton As Button
    Private connectorCombo As ComboBox
    Private dateFormulaCombo As ComboBox
    Private actionButton As Button
    ''' <summary>
    ''' Committed rows in screen order. Every row adds exactly nine controls to ControlPanel, so the
    ''' editing row's first control sits at index filterRows.Count * 9; OK_Button_Click and
    ''' ClearButton_Click rely on this. Controls must therefore only enter or leave ControlPanel
    ''' nine at a time, in AddFilterRow's order.
    ''' </summary>
    Private filterRows As New List(Of FilterRowControls)
    Private fieldTypeCombo As ComboBox
    Private booleanCombo As ComboBox
    ''' <summary>
    ''' Full operator list given to each new operator combo. The combo handlers and
    ''' RefreshRowControls then trim or extend it per field. Four comparison operators are kept only
    ''' for the numeric and date types, two other operators are dropped for those types, and the
    ''' type that shows booleanCombo gets a two-item list of its own.
    ''' </summary>
    Private operators() As String = {StringTable.DecodeAt40Len2(), StringTable.DecodeAt29430Len4(), StringTable.DecodeAt5580Len2(), StringTable.DecodeAt29406Len4(), StringTable.DecodeAt62Len2(), StringTable.DecodeAt11388Len4(), StringTable.GetTableText045(), StringTable.DecodeAt28882Len22(), StringTable.DecodeAt4290Len14(), StringTable.DecodeAt11316Len22()}
    ''' <summary>
    ''' Connector choices. A row's connector joins it to the next row, so neither AddExportRule nor
    ''' BuildQueryXml ever reads the last row's connector.
    ''' </summary>
    Private connectors() As String = {StringTable.DecodeAt4482Len6(), StringTable.DecodeAt27986Len4()}
    ''' <summary>
    ''' Choices for the date-formula combo, which is shown instead of a value when the operator is
    ''' StringTable.DecodeAt398Len14(). AddExportRule splits them into three groups with different
    ''' query fragments: the first six, the next two, and the last. ParseDisplayRule falls back to
    ''' the last one when a saved formula matches none.
    ''' </summary>
    Private dateFormulas() As String = {StringTable.DecodeAt27944Len18(), StringTable.DecodeAt27348Len20(), StringTable.DateFormulaText3(), StringTable.DateFormulaText4(), StringTable.DecodeAt26442Len22(), StringTable.DateFormulaText6(), StringTable.DateFormulaText7(), StringTable.DateFormulaText8(), StringTable.DateFormulaText9()}
    ''' <summary>
    ''' Field types a user can assign. DecodeAt34730Len16 shows the date picker, DecodeAt7222Len14
    ''' shows booleanCombo, and DecodeAt14928Len12 and DecodeAt62742Len16 must hold values that
    ''' parse as Double. Any other type uses the plain text box.
    ''' </summary>
    Private fieldTypes() As String = {StringTable.DecodeAt3664Len8(), StringTable.FieldTypeText2(), StringTable.DecodeAt7222Len14(), StringTable.DecodeAt89544Len12(), StringTable.DecodeAt62742Len16(), StringTable.DecodeAt34730Len16(), StringTable.DecodeAt84680Len12(), StringTable.DecodeAt14928Len12(), StringTable.GetTableText314(), StringTable.DecodeAt23742Len16()}
    ''' <summary>
    ''' Entries offered in the property combo: fixed system fields from the constructor, the
    ''' settings' user-defined names added in OnLoad, and names typed in the editing row. Each combo
    ''' copies this list when AddFilterRow fills it. Later additions appear only in combos created
    ''' afterwards, or after FieldTypeCombo_SelectedIndexChanged reloads the editing row's items.
    ''' </summary>
    Private fieldEntries As New List(Of FieldEntry)
    ''' <summary>
    ''' Owned by the caller and changed in place. OK_Button_Click replaces its item or folder rule
    ''' list. Typing a new field name adds entries to, or renames entries in, its
    ''' FieldNameCollection, even if the dialog is later cancelled.
    ''' </summary>
    Private currentSettings As TaskSettings
    ''' <summary>
    ''' Chooses which rule list and rule settings the dialog reads and writes, and which system
    ''' fields the constructor offers.
    ''' </summary>
    Private isFolderRule As Boolean = False
    ''' <summary>
    ''' XML built by the last OK that had at least one row. An OK with no rows leaves it as it was;
    ''' it starts empty.
    ''' </summary>
    Private queryXml As String = String.Empty
    ''' <summary>
    ''' Display name of the provisional FieldEntry created while an unknown name is being typed.
    ''' PropertyCombo_TextChanged renames that one entry on each keystroke instead of adding a new
    ''' entry.
    ''' </summary>
    Private previousFieldName As String = String.Empty

#Region "BuildFilterCriteriaControls"
    ''' <summary>
    ''' Seeds fieldEntries with system fields before any row exists, so the first AddFilterRow,
    ''' called from OnLoad, already lists them. Six entries are shared; folders add two and items
    ''' add four. Each entry reuses its display name as its internal name, except the size entry.
    ''' That is why BuildQueryXml and LoadExportRules translate between SizeFieldName and
    ''' SizeFieldInternalName.
    ''' </summary>
    Public Sub New(ByVal isFolder As Boolean, ByVal settings As TaskSettings)
        InitializeComponent()
        isFolderRule = isFolder
        currentSettings = settings
        fieldEntries.Add(New FieldEntry(StringTable.DecodeAt282Len14(), StringTable.DecodeAt2064Len20(), StringTable.DecodeAt282Len14(), StringTable.DecodeAt34730Len16(), FieldComeFrom.SharePointSystemFields))
        fieldEntries.Add(New FieldEntry(StringTable.DecodeAt42Len16(), StringTable.DecodeAt2064Len20(), StringTable.DecodeAt42Len16(), StringTable.DecodeAt34730Len16(), FieldComeFrom.SharePointSystemFields))
        fieldEntries.Add(New FieldEntry(StringTable.SystemFieldName3(), StringTable.DecodeAt2064Len20(), StringTable.SystemFieldName3(), StringTable.GetTableText314(), FieldComeFrom.SharePointSystemFields))
        fieldEntries.Add(New FieldEntry(StringTable.SystemFieldName4(), StringTable.DecodeAt2064Len20(), StringTable.SystemFieldName4(), StringTable.GetTableText314(), FieldComeFrom.SharePointSystemFields))
        fieldEntries.Add(New FieldEntry(StringTable.GetTableText223(), StringTable.DecodeAt2064Len20(), StringTable.GetTableText223(), StringTable.DecodeAt3664Len8(), FieldComeFrom.SharePointSystemFields))
        fieldEntries.Add(New FieldEntry(StringTable.SystemFieldName6(), StringTable.DecodeAt2064Len20(), StringTable.SystemFieldName6(), StringTable.DecodeAt3664Len8(), FieldComeFrom.SharePointSystemFields))
        If isFolder Then
            fieldEntries.Add(New FieldEntry(StringTable.FolderFieldName7(), StringTable.DecodeAt2064Len20(), StringTable.FolderFieldName7(), StringTable.DecodeAt3664Len8(), FieldComeFrom.SharePointSystemFields))
            fieldEntries.Add(New FieldEntry(StringTable.FolderFieldName8(), StringTable.DecodeAt2064Len20(), StringTable.FolderFieldName8(), StringTable.DecodeAt3664Len8(), FieldComeFrom.SharePointSystemFields))
        Else
            fieldEntries.Add(New FieldEntry(StringTable.DecodeAt20108Len18(), StringTable.DecodeAt2064Len20(), StringTable.DecodeAt20108Len18(), StringTable.DecodeAt3664Len8(), FieldComeFrom.SharePointSystemFields))
            fieldEntries.Add(New FieldEntry(StringTable.SizeFieldName(), StringTable.DecodeAt2064Len20(), StringTable.SizeFieldInternalName(), StringTable.DecodeAt14928Len12(), FieldComeFrom.SharePointSystemFields))
            fieldEntries.Add(New FieldEntry(StringTable.ItemFieldName10(), StringTable.DecodeAt2064Len20(), StringTable.ItemFieldName10(), StringTable.DecodeAt3664Len8(), FieldComeFrom.SharePointSystemFields))
            ' Marked as user-defined but given a non-empty internal name. AddExportRule therefore
            ' still writes a query string for it and attaches no sub-rule details; only entries
            ' with an empty internal name get those.
            fieldEntries.Add(New FieldEntry(StringTable.ItemFieldName11(), StringTable.DecodeAt2064Len20(), StringTable.ItemFieldName11(), StringTable.DecodeAt3664Len8(), FieldComeFrom.UserDefinedFields))
        End If
        If isFolder Then
            Me.Text = StringTable.FolderDialogCaption()
            Me.lbDescription.Text = StringTable.FolderDialogDescription()
            Me.descriptionPanel.Size() = New Point(608, 28)
            Me.gbDescription.Location() = New Point(-8, 25)
        Else
            Me.Text = StringTable.ItemDialogCaption()
            Me.lbDescription.Text = StringTable.ItemDialogDescription()
            Me.descriptionPanel.Size = New Point(608, 37)
            Me.gbDescription.Location() = New Point(-8, 32)
        End If
    End Sub

    ''' <summary>
    ''' Commits the dialog. The editing row is validated before anything is cleared, so an invalid
    ''' row leaves the stored rules untouched. Next, the rule list for the current mode is emptied
    ''' and both rule flags are set. Every row, including a filled editing row, then becomes an
    ''' ExportRules entry, and the XML is rebuilt. An editing row with an empty field name is
    ''' ignored. With no rows at all, the rule list stays empty, the flags are still set, and
    ''' queryXml keeps its previous value.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            Dim result As Boolean = True
            Dim rowItem As New FilterRowControls()
            ' Only a row with field text is checked. The connector is not required because the
            ' editing row is always the last row.
            If Not String.IsNullOrEmpty(propertyCombo.Text) AndAlso Not ValidateRow(False) Then
                Exit Sub
            End If
            If isFolderRule Then
                currentSettings.FolderMetadataRules.Clear()
                currentSettings.FolderRuleSettings.ApplyExportCondition = True
                currentSettings.FolderRuleSettings.ExportIfRuleSatisfied = True
            Else
                currentSettings.ItemMetadataRules.Clear()
                currentSettings.ItemRuleSettings.ApplyExportCondition = True
                currentSettings.ItemRuleSettings.ExportIfRuleSatisfied = True
            End If
            If Not String.IsNullOrEmpty(propertyCombo.Text) Or filterRows.Count > 0 Then
                If filterRows.Count > 0 Then
                    ' The editing row's controls start right after the nine of each committed row.
                    ' Example: with two committed rows they occupy indexes 18 to 26, and offsets 0
                    ' to 8 follow AddFilterRow's order.
                    Dim i As Integer = filterRows.Count * 9
                    ' An editing row whose field text is empty is skipped, so only committed rows
                    ' produce rules.
                    If Not String.IsNullOrEmpty(ControlPanel.Controls(i).Text) Then
                        result = ValidateRow(False)
                        If result Then
                            rowItem.PropertyValue = ControlPanel.Controls(i)
                            rowItem.FieldType = ControlPanel.Controls(i + 1)
                            rowItem.OperatorValue = ControlPanel.Controls(i + 2)
                            rowItem.ConstantValue = ControlPanel.Controls(i + 3)
                            ' Offsets 4 to 6 hold booleanCombo, the date picker and the
                            ' date-formula combo. Instead of fixed positions, they are told apart
                            ' by control type and by the name prefixes AddFilterRow gave them.
                            If TypeOf ControlPanel.Controls(i + 4) Is DateTimePicker Then
                                rowItem.DatePicker = ControlPanel.Controls(i + 4)
                                If ControlPanel.Controls(i + 5).Name.Contains(StringTable.ModifiedDateControlPrefix()) Then
                                    rowItem.ModifiedDateValue = ControlPanel.Controls(i + 5)
                                    rowItem.BooleanValue = ControlPanel.Controls(i + 6)
                                Else
                                    rowItem.BooleanValue = ControlPanel.Controls(i + 5)
                                    rowItem.ModifiedDateValue = ControlPanel.Controls(i + 6)
                                End If
                            ElseIf TypeOf ControlPanel.Controls(i + 4) Is ComboBox Then
                                If ControlPanel.Controls(i + 5).Name.Contains(StringTable.BooleanControlPrefix()) Then
                                    rowItem.BooleanValue = ControlPanel.Controls(i + 4)
                                    rowItem.DatePicker = ControlPanel.Controls(i + 5)
                                    rowItem.ModifiedDateValue = ControlPanel.Controls(i + 6)
                                Else
                                    rowItem.BooleanValue = ControlPanel.Controls(i + 6)
                                    rowItem.DatePicker = ControlPanel.Controls(i + 5)
                                    rowItem.ModifiedDateValue = ControlPanel.Controls(i + 4)
                                End If
                            End If
                            rowItem.ConnectorValue = ControlPanel.Controls(i + 7)
                            rowItem.UpdaterValue = ControlPanel.Controls(i + 8)
                            ' Once the editing row is added to filterRows, the loop below and
                            ' BuildQueryXml treat it like any committed row; as the last row, its
                            ' connector is never read.
                            filterRows.Add(rowItem)
                        End If
                    End If
                Else
                    ' With no committed rows, the editing row is the first nine controls, so the
                    ' same mapping uses fixed indexes 0 to 8.
                    If Not String.IsNullOrEmpty(ControlPanel.Controls(0).Text) Then
                        result = ValidateRow(False)
                        If result Then
                            rowItem.PropertyValue = ControlPanel.Controls(0)
                            rowItem.FieldType = ControlPanel.Controls(1)
                            rowItem.OperatorValue = ControlPanel.Controls(2)
                            rowItem.ConstantValue = ControlPanel.Controls(3)
                            If TypeOf ControlPanel.Controls(4) Is DateTimePicker Then
                                rowItem.DatePicker = ControlPanel.Controls(4)
                                If ControlPanel.Controls(5).Name.Contains(StringTable.ModifiedDateControlPrefix()) Then
                                    rowItem.ModifiedDateValue = ControlPanel.Controls(5)
                                    rowItem.BooleanValue = ControlPanel.Controls(6)
                                Else
                                    rowItem.BooleanValue = ControlPanel.Controls(5)
                                    rowItem.ModifiedDateValue = ControlPanel.Controls(6)
                                End If
                            ElseIf TypeOf ControlPanel.Controls(4) Is ComboBox Then
                                If ControlPanel.Controls(5).Name.Contains(StringTable.BooleanControlPrefix()) Then
                                    rowItem.BooleanValue = ControlPanel.Controls(4)
                                    rowItem.DatePicker = ControlPanel.Controls(5)
                                    rowItem.ModifiedDateValue = ControlPanel.Controls(6)
                                Else
                                    rowItem.ModifiedDateValue = ControlPanel.Controls(4)
                                    rowItem.DatePicker = ControlPanel.Controls(5)
                                    rowItem.BooleanValue = ControlPanel.Controls(6)
                                End If
                            End If
                            rowItem.ConnectorValue = ControlPanel.Controls(7)
                            rowItem.UpdaterValue = ControlPanel.Controls(8)
                            filterRows.Add(rowItem)
                        End If
                    End If
                End If
                If result Then
                    Dim count As Integer = 0
                    ' Each row is added with the connector chosen on the row before it. Example:
                    ' rows A, B and C, with c1 chosen on A and c2 on B, give the rules A, c1 B and
                    ' c2 C; C's own connector is unused. A single row gets an empty connector.
                    For Each items As FilterRowControls In filterRows
                        If filterRows.Count = 1 Then
                            AddExportRule(String.Empty, items)
                        ElseIf filterRows.Count > 1 Then
                            Dim connector As String = String.Empty
                            If count > 0 Then
                                connector = filterRows(count - 1).ConnectorValue.Text
                            End If
                            count += 1
                            AddExportRule(connector, items)
                        End If
                    Next
                    ' The XML is built from the same rows that produced the rules.
                    If filterRows.Count > 0 Then
                        Me.queryXml = BuildQueryXml(filterRows)
                    Else
                        Me.queryXml = String.Empty
                    End If
                    ' Emptied once the rules are written, so any property combo filled after this
                    ' point would have no entries.
                    fieldEntries.Clear()
                End If
            End If
            If result Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        Catch ex As Exception
            ' Any exception is only logged. The dialog then stays open, and whatever part of the
            ' settings had already been changed stays changed.
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt82504Len52(), StringTable.OkClickMethodName(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves the rule lists untouched. Names typed as new fields have already been written into
    ''' currentSettings.FieldNameCollection and stay there; only the local entry list is emptied.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        fieldEntries.Clear()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Appends the settings' user-defined fields with an empty internal name, which AddExportRule
    ''' uses to attach sub-rule details and drop the query string. Saved rules for the current mode
    ''' are then rebuilt as rows; if there are none, one blank row is added. MyBase.OnLoad runs
    ''' last, so Load handlers see the rows.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        Try
            For Each fieldcollection As FieldNameCollection In currentSettings.FieldNameCollection
                fieldEntries.Add(New FieldEntry(fieldcollection.DisplayName, StringTable.DecodeAt2064Len20(), String.Empty, fieldcollection.FieldType, FieldComeFrom.UserDefinedFields))
            Next
            If (isFolderRule = False) And (currentSettings.ItemMetadataRules.Count > 0) Then
                LoadExportRules(currentSettings.ItemMetadataRules)
            ElseIf (isFolderRule = True) And (currentSettings.FolderMetadataRules.Count > 0) Then
                LoadExportRules(currentSettings.FolderMetadataRules)
            Else
                AddFilterRow()
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt82504Len52(), StringTable.DecodeAt5840Len12(), ex.Message)
        End Try

        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' The row button has two roles, chosen by whether it belongs to a committed row. For a
    ''' committed row it deletes that row; for the editing row it commits it and opens a new one.
    ''' Validation of the editing row, connector included, runs only while the button still has
    ''' ImageIndex 0, the value AddFilterRow gives every new button.
    ''' </summary>
    Private Sub UpdaterButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim updater As Button = sender
            Dim rowNumber As Integer = 0
            Dim matchingRows As IEnumerable(Of FilterRowControls) = (From rowItem As FilterRowControls In filterRows Where Object.Equals(rowItem.UpdaterValue, updater) Select rowItem)
            Dim result As Boolean = True
            If updater.ImageIndex = 0 Then
                result = ValidateRow(True)
            End If

            If result Then
                If matchingRows.Count > 0 Then
                    ' Removal lowers rowIndex so it keeps matching the number of committed rows.
                    rowIndex -= 1
                    rowNumber = matchingRows.First().Count
                    filterRows.Remove(matchingRows.First())
                    ' A row's nine controls end at its button, so they span index - 8 to index.
                    ' They are collected first, then removed from the highest index down so each
                    ' RemoveAt leaves the lower indexes in place, and disposed only after removal.
                    Dim index As Object = ControlPanel.Controls.IndexOf(updater)
                    Dim removedControls As New List(Of Control)
                    For k As Integer = index - 8 To index
                        removedControls.Add(ControlPanel.Controls(k))
                    Next
                    ControlPanel.Controls.RemoveAt(index)
                    ControlPanel.Controls.RemoveAt(index - 1)
                    ControlPanel.Controls.RemoveAt(index - 2)
                    ControlPanel.Controls.RemoveAt(index - 3)
                    ControlPanel.Controls.RemoveAt(index - 4)
                    ControlPanel.Controls.RemoveAt(index - 5)
                    ControlPanel.Controls.RemoveAt(index - 6)
                    ControlPanel.Controls.RemoveAt(index - 7)
                    ControlPanel.Controls.RemoveAt(index - 8)
                    For Each removedControl As Control In removedControls
                        removedControl.Dispose()
                    Next
                    ' Rows after the removed one move up one position, so their Count and control
                    ' names are renumbered from the removed row's position. Example: removing the
                    ' row with Count 2 from rows 1, 2 and 3 leaves two rows; the former row 3, now
                    ' at list index 1, gets Count 2 and name suffix 2.
                    For j As Integer = rowNumber - 1 To filterRows.Count - 1
                        filterRows(j).Count = j + 1
                        filterRows(j).PropertyValue.Name = StringTable.DecodeAt3272Len16() & (j + 1)
                        filterRows(j).FieldType.Name = StringTable.FieldTypeControlPrefix() & (j + 1)
                        filterRows(j).ConnectorValue.Name = StringTable.DecodeAt31966Len18() & (j + 1)
                        filterRows(j).OperatorValue.Name = StringTable.DecodeAt27096Len16() & (j + 1)
                        filterRows(j).ConstantValue.Name = StringTable.DecodeAt5940Len10() & (j + 1)
                        filterRows(j).UpdaterValue.Name = StringTable.DecodeAt12532Len14() & (j + 1)
                        filterRows(j).ModifiedDateValue.Name = StringTable.ModifiedDateControlPrefix() & (j + 1)
                        filterRows(j).DatePicker.Name = StringTable.DatePickerControlPrefix() & (j + 1)
                        filterRows(j).BooleanValue.Name = StringTable.BooleanControlPrefix() & (j + 1)
                    Next
                Else
                    ' Commit. The editing row is recoloured, its button gets image 1 of
                    ' ilButtonImages, and it is recorded in filterRows with the new rowIndex as
                    ' its Count. AddFilterRow then builds a new editing row and repoints the
                    ' editing-row fields at it.
                    rowIndex += 1
                    updaterButton.Image = ilButtonImages.Images(1)
                    propertyCombo.BackColor = System.Drawing.SystemColors.Control
                    operatorCombo.BackColor = System.Drawing.SystemColors.Control
                    connectorCombo.BackColor = System.Drawing.SystemColors.Control
                    valueTextBox.BackColor = System.Drawing.SystemColors.Control
                    dateFormulaCombo.BackColor = System.Drawing.SystemColors.Control
                    fieldTypeCombo.BackColor = System.Drawing.SystemColors.Control
                    booleanCombo.BackColor = System.Drawing.SystemColors.Control
                    propertyCombo.ForeColor = Color.Navy
                    fieldTypeCombo.ForeColor = Color.Navy
                    operatorCombo.ForeColor = Color.Navy
                    connectorCombo.ForeColor = Color.Navy
                    valueTextBox.ForeColor = Color.Navy
                    dateFormulaCombo.ForeColor = Color.Navy
                    booleanCombo.ForeColor = Color.Navy
                    valueDatePicker.CalendarForeColor = Color.Navy

                    Dim rowItem As New FilterRowControls()
                    rowItem.PropertyValue = propertyCombo
                    rowItem.OperatorValue = operatorCombo
                    rowItem.ConnectorValue = connectorCombo
                    rowItem.ConstantValue = valueTextBox
                    rowItem.UpdaterValue = updaterButton
                    rowItem.DatePicker = valueDatePicker
                    rowItem.ModifiedDateValue = dateFormulaCombo
                    rowItem.BooleanValue = booleanCombo
                    rowItem.Count = rowIndex
                    rowItem.FieldType = fieldTypeCombo
                    filterRows.Add(rowItem)
                    AddFilterRow()
                End If
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt82504Len52(), StringTable.UpdaterClickMethodName(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reacts to a field being picked in any row. For a committed row it reconfigures that row's
    ''' own controls: which value control is visible, which operators are offered, the type taken
    ''' from the chosen FieldEntry, and whether the value controls are enabled. For the editing row,
    ''' RefreshRowControls does this work and the typed value is cleared.
    ''' </summary>
    Private Sub PropertyCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim value As IEnumerable(Of FilterRowControls) = (From rowItem As FilterRowControls In filterRows Where Object.Equals(rowItem.PropertyValue, sender) Select rowItem)
            If value.Count > 0 Then
                ' The new FilterRowControls only collects references to the row's existing
                ' controls, so every change below acts on the controls on screen.
                Dim rowItem As New FilterRowControls()
                rowItem.PropertyValue = value.First().PropertyValue
                rowItem.FieldType = value.First().FieldType
                rowItem.OperatorValue = value.First().OperatorValue
                rowItem.ConstantValue = value.First().ConstantValue
                rowItem.DatePicker = value.First().DatePicker
                rowItem.ModifiedDateValue = value.First().ModifiedDateValue
                rowItem.BooleanValue = value.First().BooleanValue
                rowItem.ConnectorValue = value.First().ConnectorValue
                rowItem.UpdaterValue = value.First().UpdaterValue
                ' Visibility precedence: the date-formula operator comes first; then the system
                ' fields DecodeAt42Len16 and DecodeAt282Len14, or the date type, show the date
                ' picker; the DecodeAt7222Len14 type shows booleanCombo; everything else shows the
                ' text box. The same order is repeated in the operator and field-type handlers and
                ' in RefreshRowControls, so a change to one must be made in all four.
                If rowItem.OperatorValue.Text.Equals(StringTable.DecodeAt398Len14()) Then
                    rowItem.ConstantValue.Visible = False
                    rowItem.DatePicker.Visible = False
                    rowItem.ModifiedDateValue.Visible = True
                    rowItem.BooleanValue.Visible = False
                Else
                    If rowItem.PropertyValue.Text.Equals(StringTable.DecodeAt42Len16()) OrElse rowItem.PropertyValue.Text.Equals(StringTable.DecodeAt282Len14()) OrElse rowItem.FieldType.Text.Equals(StringTable.DecodeAt34730Len16()) Then
                        rowItem.ConstantValue.Visible = False
                        rowItem.DatePicker.Visible = True
                        rowItem.ModifiedDateValue.Visible = False
                        rowItem.BooleanValue.Visible = False
                    ElseIf rowItem.FieldType.Text.Equals(StringTable.DecodeAt7222Len14()) Then
                        rowItem.ConstantValue.Visible = False
                        rowItem.DatePicker.Visible = False
                        rowItem.ModifiedDateValue.Visible = False
                        rowItem.BooleanValue.Visible = True
                    Else
                        rowItem.ConstantValue.Visible = True
                        rowItem.DatePicker.Visible = False
                        rowItem.ModifiedDateValue.Visible = False
                        rowItem.BooleanValue.Visible = False
                    End If
                End If
                ' The date-formula operator is offered only for those two system fields, and is
                ' added at most once.
                If rowItem.PropertyValue.Text.Equals(StringTable.DecodeAt42Len16()) Or rowItem.PropertyValue.Text.Equals(StringTable.DecodeAt282Len14()) Then
                    If Not rowItem.OperatorValue.Items.Contains(StringTable.DecodeAt398Len14()) Then
                        rowItem.OperatorValue.Items.Add(StringTable.DecodeAt398Len14())
                    End If
                Else
                    rowItem.OperatorValue.Items.Remove(StringTable.DecodeAt398Len14())
                End If

                ' Two operators are withdrawn for the numeric and date types and for the system
                ' fields GetTableText223 and SystemFieldName6, and restored otherwise. These
                ' checks see the type that was shown before the type combo is updated just below.
                If rowItem.FieldType.Text.Equals(StringTable.DecodeAt14928Len12()) OrElse rowItem.FieldType.Text.Equals(StringTable.DecodeAt34730Len16()) OrElse rowItem.FieldType.Text.Equals(StringTable.DecodeAt62742Len16()) OrElse rowItem.PropertyValue.Text.Equals(StringTable.GetTableText223()) OrElse rowItem.PropertyValue.Text.Equals(StringTable.SystemFieldName6()) Then
                    rowItem.OperatorValue.Items.Remove(StringTable.DecodeAt28882Len22())
                    rowItem.OperatorValue.Items.Remove(StringTable.GetTableText045())
                Else
                    If Not rowItem.OperatorValue.Items.Contains(StringTable.DecodeAt28882Len22()) Then
                        rowItem.OperatorValue.Items.Add(StringTable.DecodeAt28882Len22())
                    End If
                    If Not rowItem.OperatorValue.Items.Contains(StringTable.GetTableText045()) Then
                        rowItem.OperatorValue.Items.Add(StringTable.GetTableText045())
                    End If
                End If
                rowItem.FieldType.SelectedItem = CType(rowItem.PropertyValue.SelectedItem, FieldEntry).FieldType
                ' The four comparison operators are inserted as a block at the top. Only the first
                ' is checked, so the four must always be added and removed together. The
                ' DecodeAt7222Len14 type replaces the whole list with its two operators, and other
                ' types lose the comparisons.
                If rowItem.FieldType.Text.Equals(StringTable.DecodeAt14928Len12()) Or rowItem.FieldType.Text.Equals(StringTable.DecodeAt34730Len16()) OrElse rowItem.FieldType.Text.Equals(StringTable.DecodeAt62742Len16()) Then
                    If Not rowItem.OperatorValue.Items.Contains(StringTable.DecodeAt62Len2()) Then
                        rowItem.OperatorValue.Items.Insert(0, StringTable.DecodeAt62Len2())
                        rowItem.OperatorValue.Items.Insert(1, StringTable.DecodeAt40Len2())
                        rowItem.OperatorValue.Items.Insert(2, StringTable.DecodeAt11388Len4())
                        rowItem.OperatorValue.Items.Insert(3, StringTable.DecodeAt29430Len4())
                    End If
                ElseIf rowItem.FieldType.Text.Equals(StringTable.DecodeAt7222Len14()) Then
                    rowItem.OperatorValue.Items.Clear()
                    rowItem.OperatorValue.Items.Add(StringTable.DecodeAt5580Len2())
                    rowItem.OperatorValue.Items.Add(StringTable.DecodeAt29406Len4())
                Else
                    rowItem.OperatorValue.Items.Remove(StringTable.DecodeAt62Len2())
                    rowItem.OperatorValue.Items.Remove(StringTable.DecodeAt40Len2())
                    rowItem.OperatorValue.Items.Remove(StringTable.DecodeAt11388Len4())
                    rowItem.OperatorValue.Items.Remove(StringTable.DecodeAt29430Len4())
                End If
                ' The operators DecodeAt4290Len14 and DecodeAt11316Len22 take no value, so the
                ' value controls are disabled for them. AddExportRule and BuildQueryXml likewise
                ' leave the value out for these two.
                If rowItem.OperatorValue.Text.Equals(StringTable.DecodeAt4290Len14()) Or rowItem.OperatorValue.Text.Equals(StringTable.DecodeAt11316Len22()) Then
                    rowItem.ConstantValue.Enabled = False
                    rowItem.DatePicker.Enabled = False
                    rowItem.BooleanValue.Enabled = False
                Else
                    rowItem.ConstantValue.Enabled = True
                    rowItem.DatePicker.Enabled = True
                    rowItem.BooleanValue.Enabled = True
                End If

            Else
                ' The editing row is handled through the form's fields, and its typed value is
                ' discarded on every field change.
                RefreshRowControls(sender)
                valueTextBox.Text = String.Empty
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt82504Len52(), StringTable.PropertyChangedMethodName(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Repeats the visibility and enablement rules of the property handler. The operator list is
    ''' left alone because changing the operator does not change the field. For the editing row, the
    ''' sender's own text decides the date-formula case, and the editing-row fields supply the field
    ''' and type.
    ''' </summary>
    Private Sub OperatorCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim value As IEnumerable(Of FilterRowControls) = (From rowItem As FilterRowControls In filterRows Where Object.Equals(rowItem.OperatorValue, sender) Select rowItem)
            If value.Count > 0 Then
                Dim rowItem As New FilterRowControls()
                rowItem.PropertyValue = value.First().PropertyValue
                rowItem.FieldType = value.First().FieldType
                rowItem.OperatorValue = value.First().OperatorValue
                rowItem.ConstantValue = value.First().ConstantValue
                rowItem.DatePicker = value.First().DatePicker
                rowItem.ModifiedDateValue = value.First().ModifiedDateValue
                rowItem.BooleanValue = value.First().BooleanValue
                rowItem.ConnectorValue = value.First().ConnectorValue
                rowItem.UpdaterValue = value.First().UpdaterValue
                If rowItem.OperatorValue.Text.Equals(StringTable.DecodeAt398Len14()) Then
                    rowItem.ConstantValue.Visible = False
                    rowItem.DatePicker.Visible = False
                    rowItem.ModifiedDateValue.Visible = True
                    rowItem.BooleanValue.Visible = False
                Else
                    If rowItem.PropertyValue.Text.Equals(StringTable.DecodeAt42Len16()) OrElse rowItem.PropertyValue.Text.Equals(StringTable.DecodeAt282Len14()) OrElse rowItem.FieldType.Text.Equals(StringTable.DecodeAt34730Len16()) Then
                        rowItem.ConstantValue.Visible = False
                        rowItem.DatePicker.Visible = True
                        rowItem.ModifiedDateValue.Visible = False
                        rowItem.BooleanValue.Visible = False
                    ElseIf rowItem.FieldType.Text.Equals(StringTable.DecodeAt7222Len14()) Then
                        rowItem.ConstantValue.Visible = False
                        rowItem.DatePicker.Visible = False
                        rowItem.ModifiedDateValue.Visible = False
                        rowItem.BooleanValue.Visible = True
                    Else
                        rowItem.ConstantValue.Visible = True
                        rowItem.DatePicker.Visible = False
                        rowItem.ModifiedDateValue.Visible = False
                        rowItem.BooleanValue.Visible = False
                    End If
                End If
                If rowItem.OperatorValue.Text.Equals(StringTable.DecodeAt4290Len14()) Or rowItem.OperatorValue.Text.Equals(StringTable.DecodeAt11316Len22()) Then
                    rowItem.ConstantValue.Enabled = False
                    rowItem.DatePicker.Enabled = False
                    rowItem.BooleanValue.Enabled = False
                Else
                    rowItem.ConstantValue.Enabled = True
                    rowItem.DatePicker.Enabled = True
                    rowItem.BooleanValue.Enabled = True
                End If
            Else
                ' Editing row: unlike the committed-row branch above, the boolean type is tested
                ' before the two date system fields.
                If sender.Text.Equals(StringTable.DecodeAt398Len14()) Then
                    valueTextBox.Visible = False
                    valueDatePicker.Visible = False
                    dateFormulaCombo.Visible = True
                    booleanCombo.Visible = False
                ElseIf fieldTypeCombo.Text.Equals(StringTable.DecodeAt7222Len14()) Then
                    valueTextBox.Visible = False
                    valueDatePicker.Visible = False
                    dateFormulaCombo.Visible = False
                    booleanCombo.Visible = True
                Else
                    If propertyCombo.Text.Equals(StringTable.DecodeAt42Len16()) OrElse propertyCombo.Text.Equals(StringTable.DecodeAt282Len14()) OrElse fieldTypeCombo.Text.Equals(StringTable.DecodeAt34730Len16()) Then
                        valueTextBox.Visible = False
                        valueDatePicker.Visible = True
                        dateFormulaCombo.Visible = False
                        booleanCombo.Visible = False
                    Else
                        valueTextBox.Visible = True
                        valueDatePicker.Visible = False
                        dateFormulaCombo.Visible = False
                        booleanCombo.Visible = False
                    End If
                End If
                If sender.Text.Equals(StringTable.DecodeAt4290Len14()) Or sender.Text.Equals(StringTable.DecodeAt11316Len22()) Then
                    valueTextBox.Enabled = False
                    valueDatePicker.Enabled = False
                    booleanCombo.Enabled = False
                Else
                    valueTextBox.Enabled = True
                    valueDatePicker.Enabled = True
                    booleanCombo.Enabled = True
                End If
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt82504Len52(), StringTable.OperatorChangedMethodName(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Handles a field-type change. For the editing row with a name entered, the chosen type is
    ''' stored against that name. An unknown name becomes a user-defined FieldEntry (plus a
    ''' FieldNameCollection entry if absent), and the property combo's items are reloaded. A known
    ''' name has its type rewritten in both lists, but only while the type combo is enabled. The row
    ''' is then refreshed.
    ''' </summary>
    Private Sub FieldTypeCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Object.Equals(sender, fieldTypeCombo) AndAlso Not String.IsNullOrEmpty(propertyCombo.Text) Then
            ' Entries are matched by display name ignoring case, so typing an existing name in
            ' different case reuses that entry.
            Dim value As IEnumerable(Of FieldEntry) = (From comoboItem As FieldEntry In fieldEntries Where comoboItem.DisplayName.Equals(propertyCombo.Text, StringComparison.InvariantCultureIgnoreCase) Select comoboItem)
            If value.Count = 0 Then
                fieldEntries.Add(New FieldEntry(propertyCombo.Text, StringTable.DecodeAt2064Len20(), String.Empty, fieldTypeCombo.Text, FieldComeFrom.UserDefinedFields))
                propertyCombo.Items.Clear()
                propertyCombo.Items.AddRange(fieldEntries.ToArray())

                ''Checks the field already Exist in Collection then Dont Reinsert
                Dim existingnewFields As IEnumerable(Of FieldNameCollection) = (From _item As FieldNameCollection In currentSettings.FieldNameCollection Where _item.DisplayName.Equals(propertyCombo.Text, StringComparison.InvariantCultureIgnoreCase) Select _item)
                If existingnewFields.Count = 0 Then
                    currentSettings.FieldNameCollection.Add(New FieldNameCollection(propertyCombo.Text, fieldTypeCombo.Text))
                End If
            ElseIf fieldTypeCombo.Enabled Then
                Dim collectionIndex = currentSettings.FieldNameCollection.FindIndex(Function(z) (z.DisplayName.Equals(propertyCombo.Text, StringComparison.InvariantCultureIgnoreCase)))
                Dim entryIndex = fieldEntries.FindIndex(Function(z) (z.DisplayName.Equals(propertyCombo.Text, StringComparison.InvariantCultureIgnoreCase)))

                If collectionIndex <> -1 Then
                    currentSettings.FieldNameCollection(collectionIndex).FieldType = fieldTypeCombo.Text
                End If
                If entryIndex <> -1 Then
                    fieldEntries(entryIndex).FieldType = fieldTypeCombo.Text
                End If
            End If
            RefreshRowControls(propertyCombo)
        Else
            ' Any other sender is a committed row's type combo, or the editing row's with no
            ' field.
            Dim value As IEnumerable(Of FilterRowControls) = (From row As FilterRowControls In filterRows Where Object.Equals(sender, row.FieldType) Select row)
            ' Committed row: the same reconfiguration as in PropertyCombo_SelectedIndexChanged,
            ' except that the type is not re-read from the field entry, since the sender is the
            ' type combo itself.
            If value.Count > 0 Then
                Dim rowItem As New FilterRowControls()
                rowItem.PropertyValue = value.First().PropertyValue
                rowItem.FieldType = value.First().FieldType
                rowItem.OperatorValue = value.First().OperatorValue
                rowItem.ConstantValue = value.First().ConstantValue
                rowItem.DatePicker = value.First().DatePicker
                rowItem.ModifiedDateValue = value.First().ModifiedDateValue
                rowItem.BooleanValue = value.First().BooleanValue
                rowItem.ConnectorValue = value.First().ConnectorValue
                rowItem.UpdaterValue = value.First().UpdaterValue
                If rowItem.OperatorValue.Text.Equals(StringTable.DecodeAt398Len14()) Then
                    rowItem.ConstantValue.Visible = False
                    rowItem.DatePicker.Visible = False
                    rowItem.ModifiedDateValue.Visible = True
                    rowItem.BooleanValue.Visible = False
                Else
                    If rowItem.PropertyValue.Text.Equals(StringTable.DecodeAt42Len16()) OrElse rowItem.PropertyValue.Text.Equals(StringTable.DecodeAt282Len14()) OrElse rowItem.FieldType.Text.Equals(StringTable.DecodeAt34730Len16()) Then
                        rowItem.ConstantValue.Visible = False
                        rowItem.DatePicker.Visible = True
                        rowItem.ModifiedDateValue.Visible = False
                        rowItem.BooleanValue.Visible = False
                    ElseIf rowItem.FieldType.Text.Equals(StringTable.DecodeAt7222Len14()) Then
                        rowItem.ConstantValue.Visible = False
                        rowItem.DatePicker.Visible = False
                        rowItem.ModifiedDateValue.Visible = False
                        rowItem.BooleanValue.Visible = True
                    Else
                        rowItem.ConstantValue.Visible = True
                        rowItem.DatePicker.Visible = False
                        rowItem.ModifiedDateValue.Visible = False
                        rowItem.BooleanValue.Visible = False
                    End If
                End If

                If rowItem.PropertyValue.Text.Equals(StringTable.DecodeAt42Len16()) Or rowItem.PropertyValue.Text.Equals(StringTable.DecodeAt282Len14()) Then
                    If Not rowItem.OperatorValue.Items.Contains(StringTable.DecodeAt398Len14()) Then
                        rowItem.OperatorValue.Items.Add(StringTable.DecodeAt398Len14())
                    End If
                Else
                    rowItem.OperatorValue.Items.Remove(StringTable.DecodeAt398Len14())
                End If

                If rowItem.FieldType.Text.Equals(StringTable.DecodeAt14928Len12()) OrElse rowItem.PropertyValue.Text.Equals(StringTable.GetTableText223()) OrElse rowItem.PropertyValue.Text.Equals(StringTable.SystemFieldName6()) OrElse rowItem.FieldType.Text.Equals(StringTable.DecodeAt34730Len16()) OrElse rowItem.FieldType.Text.Equals(StringTable.DecodeAt62742Len16()) Then
                    rowItem.OperatorValue.Items.Remove(StringTable.DecodeAt28882Len22())
                    rowItem.OperatorValue.Items.Remove(StringTable.GetTableText045())
                Else
                    If Not rowItem.OperatorValue.Items.Contains(StringTable.DecodeAt28882Len22()) Then
                        rowItem.OperatorValue.Items.Add(StringTable.DecodeAt28882Len22())
                    End If
                    If Not rowItem.OperatorValue.Items.Contains(StringTable.GetTableText045()) Then
                        rowItem.OperatorValue.Items.Add(StringTable.GetTableText045())
                    End If
                End If

                If rowItem.FieldType.Text.Equals(StringTable.DecodeAt14928Len12()) Or rowItem.FieldType.Text.Equals(StringTable.DecodeAt34730Len16()) OrElse rowItem.FieldType.Text.Equals(StringTable.DecodeAt62742Len16()) Then
                    If Not rowItem.OperatorValue.Items.Contains(StringTable.DecodeAt62Len2()) Then
                        rowItem.OperatorValue.Items.Insert(0, StringTable.DecodeAt62Len2())
                        rowItem.OperatorValue.Items.Insert(1, StringTable.DecodeAt40Len2())
                        rowItem.OperatorValue.Items.Insert(2, StringTable.DecodeAt11388Len4())
                        rowItem.OperatorValue.Items.Insert(3, StringTable.DecodeAt29430Len4())
                    End If
                ElseIf rowItem.FieldType.Text.Equals(StringTable.DecodeAt7222Len14()) Then
                    rowItem.OperatorValue.Items.Clear()
                    rowItem.OperatorValue.Items.Add(StringTable.DecodeAt5580Len2())
                    rowItem.OperatorValue.Items.Add(StringTable.DecodeAt29406Len4())
                Else
                    rowItem.OperatorValue.Items.Remove(StringTable.DecodeAt62Len2())
                    rowItem.OperatorValue.Items.Remove(StringTable.DecodeAt40Len2())
                    rowItem.OperatorValue.Items.Remove(StringTable.DecodeAt11388Len4())
                    rowItem.OperatorValue.Items.Remove(StringTable.DecodeAt29430Len4())
                End If
                If rowItem.OperatorValue.Text.Equals(StringTable.DecodeAt4290Len14()) Or rowItem.OperatorValue.Text.Equals(StringTable.DecodeAt11316Len22()) Then
                    rowItem.ConstantValue.Enabled = False
                    rowItem.DatePicker.Enabled = False
                    rowItem.BooleanValue.Enabled = False
                Else
                    rowItem.ConstantValue.Enabled = True
                    rowItem.DatePicker.Enabled = True
                    rowItem.BooleanValue.Enabled = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fires on every keystroke and on selection. The sender's row is refreshed with resetRow set;
    ''' for a committed row this re-applies the entry's type and clears its value and operator. For
    ''' the editing row, a typed name that matches no entry is kept as one provisional entry in both
    ''' fieldEntries and FieldNameCollection, and that entry follows the text.
    ''' </summary>
    Private Sub PropertyCombo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            RefreshRowControls(sender, True)
            ' Only the editing row's typed name can become a new field.
            If Not Object.Equals(sender, propertyCombo) Then
                Exit Sub
            End If
            ' Example: typing Ab into an empty combo adds entry A on the first keystroke and
            ' renames it to Ab on the second. Once the text matches an existing entry, the
            ' provisional entry is removed from both lists and the existing entry's type is copied
            ' into the type combo.
            Dim newField As FieldEntry = fieldEntries.Find(Function(c) c.DisplayName.Equals(propertyCombo.Text, StringComparison.InvariantCultureIgnoreCase))
            If newField IsNot Nothing Then
                If Not String.IsNullOrEmpty(Me.previousFieldName) Then
                    fieldEntries.RemoveAll(Function(c) c.DisplayName.Equals(Me.previousFieldName, StringComparison.InvariantCultureIgnoreCase))
                    currentSettings.FieldNameCollection.RemoveAll(Function(z) z.DisplayName.Equals(Me.previousFieldName, StringComparison.InvariantCultureIgnoreCase))
                    Me.previousFieldName = String.Empty
                End If
                fieldTypeCombo.Text = newField.FieldType
            Else
                ' previousFieldName is empty before the first unknown keystroke of a row, or
                ' after the typed name matched an existing entry.
                ' ValidateRow clears it on success, so the next row starts a fresh entry instead
                ' of renaming this one.
                If String.IsNullOrEmpty(Me.previousFieldName) Then
                    fieldEntries.Add(New FieldEntry(propertyCombo.Text, StringTable.DecodeAt2064Len20(), String.Empty, fieldTypeCombo.Text, FieldComeFrom.UserDefinedFields))
                    currentSettings.FieldNameCollection.Add(New FieldNameCollection(propertyCombo.Text, fieldTypeCombo.Text))
                End If
                ' The provisional entry is found under its previous name and renamed in both lists
                ' to the current text.
                Dim toBeUpdateField As FieldEntry = fieldEntries.Find(Function(c) c.DisplayName.Equals(Me.previousFieldName, StringComparison.InvariantCultureIgnoreCase))
                Dim toBeUpdatefCollection As FieldNameCollection = currentSettings.FieldNameCollection.Find(Function(z) (z.DisplayName.Equals(Me.previousFieldName, StringComparison.InvariantCultureIgnoreCase)))
                If (Not toBeUpdateField Is Nothing) Then
                    toBeUpdateField.DisplayName = propertyCombo.Text
                End If
                If (Not toBeUpdatefCollection Is Nothing) Then
                    toBeUpdatefCollection.DisplayName = propertyCombo.Text
                End If
                Me.previousFieldName = propertyCombo.Text
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt82504Len52(), StringTable.PropertyTextChangedMethodName(), ex.Message)
        End Try
    End Sub
#End Region

#Region "Set/Build Filter Criteria - Controls"

    ''' <summary>
    ''' Builds a new editing row and repoints the nine editing-row fields at it. The previous row's
    ''' controls stay on screen and are reachable only through filterRows. Names are a prefix plus
    ''' rowIndex, and the OK and Clear handlers test those prefixes. Only the property combo stays
    ''' editable, so a new field name can be typed. The other combos are DropDownList, so setting
    ''' their Text can only select one of their items.
    ''' </summary>
    Private Sub AddFilterRow()
        Try
            propertyCombo = New ComboBox()
            operatorCombo = New ComboBox()
            valueTextBox = New TextBox()
            valueDatePicker = New DateTimePicker()
            updaterButton = New Button()
            connectorCombo = New ComboBox()
            dateFormulaCombo = New ComboBox()
            fieldTypeCombo = New ComboBox()
            booleanCombo = New ComboBox()

            propertyCombo.Name = StringTable.DecodeAt3272Len16() & rowIndex
            operatorCombo.Name = StringTable.DecodeAt27096Len16() & rowIndex
            connectorCombo.Name = StringTable.DecodeAt31966Len18() & rowIndex
            valueTextBox.Name = StringTable.DecodeAt5940Len10() & rowIndex
            updaterButton.Name = StringTable.DecodeAt12532Len14() & rowIndex
            dateFormulaCombo.Name = StringTable.ModifiedDateControlPrefix() & rowIndex
            valueDatePicker.Name = StringTable.DatePickerControlPrefix() & rowIndex
            fieldTypeCombo.Name = StringTable.FieldTypeControlPrefix() & rowIndex
            booleanCombo.Name = StringTable.BooleanControlPrefix() & rowIndex

            AddHandler propertyCombo.SelectedIndexChanged, AddressOf PropertyCombo_SelectedIndexChanged
            AddHandler propertyCombo.TextChanged, AddressOf PropertyCombo_TextChanged
            AddHandler fieldTypeCombo.SelectedIndexChanged, AddressOf FieldTypeCombo_SelectedIndexChanged
            AddHandler operatorCombo.SelectedIndexChanged, AddressOf OperatorCombo_SelectedIndexChanged
            AddHandler updaterButton.Click, AddressOf UpdaterButton_Click

            propertyCombo.Width = 150
            operatorCombo.Width = 80
            connectorCombo.Width = 75
            valueTextBox.Width = 180
            valueDatePicker.Width = 180
            updaterButton.Width = 23
            dateFormulaCombo.Width = 180
            booleanCombo.Width = 180
            fieldTypeCombo.Width = 75

            ' The text box is the only value control shown at first. The handlers switch to the
            ' date picker, the date-formula combo or booleanCombo according to type and operator.
            valueDatePicker.Visible = False
            dateFormulaCombo.Visible = False
            booleanCombo.Visible = False

            connectorCombo.DropDownStyle = ComboBoxStyle.DropDownList
            operatorCombo.DropDownStyle = ComboBoxStyle.DropDownList
            fieldTypeCombo.DropDownStyle = ComboBoxStyle.DropDownList
            dateFormulaCombo.DropDownStyle = ComboBoxStyle.DropDownList
            booleanCombo.DropDownStyle = ComboBoxStyle.DropDownList

            propertyCombo.IntegralHeight = False
            propertyCombo.MaxDropDownItems = 8

            propertyCombo.FlatStyle = FlatStyle.Popup
            operatorCombo.FlatStyle = FlatStyle.Popup
            connectorCombo.FlatStyle = FlatStyle.Popup
            valueTextBox.BorderStyle = BorderStyle.Fixed3D

            updaterButton.FlatStyle = FlatStyle.Standard
            dateFormulaCombo.FlatStyle = FlatStyle.Popup
            booleanCombo.FlatStyle = FlatStyle.Popup
            fieldTypeCombo.FlatStyle = FlatStyle.Popup

            ' Each combo gets a copy of the current lists; later changes to fieldEntries do not
            ' reach it.
            propertyCombo.Items.AddRange(fieldEntries.ToArray())
            operatorCombo.Items.AddRange(operators)
            connectorCombo.Items.AddRange(connectors)
            dateFormulaCombo.Items.AddRange(dateFormulas)
            fieldTypeCombo.Items.AddRange(fieldTypes)
            booleanCombo.Items.Add(StringTable.GetTableText133())
            booleanCombo.Items.Add(StringTable.BooleanOptionText2())
            ' ImageIndex 0 is the state in which UpdaterButton_Click validates the row before
            ' acting.
            updaterButton.ImageList = ilButtonImages
            updaterButton.ImageIndex = 0
            updaterButton.UseVisualStyleBackColor = True

            ' The nine controls must be added in this order. The index arithmetic in the OK, Clear
            ' and row-button handlers assumes property at offset 0, type at 1, operator at 2, text
            ' box at 3, connector at 7 and button at 8.
            ControlPanel.Controls.Add(propertyCombo)
            ControlPanel.Controls.Add(fieldTypeCombo)
            ControlPanel.Controls.Add(operatorCombo)
            ControlPanel.Controls.Add(valueTextBox)
            ControlPanel.Controls.Add(booleanCombo)
            ControlPanel.Controls.Add(valueDatePicker)
            ControlPanel.Controls.Add(dateFormulaCombo)
            ControlPanel.Controls.Add(connectorCombo)
            ControlPanel.Controls.Add(updaterButton)
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt82504Len52(), StringTable.DecodeAt2852Len12(), ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds rows from saved rules by parsing each DisplayRule. Each rule is written into the
    ''' editing row, then committed with PerformClick on its button; that validates it, connector
    ''' included, and creates the next editing row. The last rule stays in the editing row for
    ''' OK_Button_Click to pick up. A row that fails validation is not committed, so the next rule
    ''' is written over it.
    ''' </summary>
    Private Sub LoadExportRules(ByVal rules As List(Of ExportRules))
        Try
            Dim j As Integer = 1
            ' j is 1-based, so j = 1 marks the first rule and rules(j) is the rule after the
            ' current one.
            For Each metadata As ExportRules In rules
                If j = 1 Then
                    AddFilterRow()
                End If
                Dim displayRule As String = metadata.DisplayRule
                Dim displayName As String = String.Empty
                Dim connector As String = String.Empty
                Dim constant As String = String.Empty
                Dim nextConnector As String = String.Empty
                ' The field name lies between the first GetTableText202 marker and the first
                ' NameEndMarker of the display string.
                Dim firstIndex As Integer = displayRule.IndexOf(StringTable.GetTableText202())
                Dim lastIndex As Integer = displayRule.IndexOf(StringTable.NameEndMarker())

                Dim charsToTrim As Char() = {"#"c, " "c, "'"c, "("c, ")"c}
                ' AddExportRule stores a row's connector at the front of the following rule, so it
                ' is read from rules(j), the next rule. Example: for the saved rules A and c1 B,
                ' the first row gets connector c1 and the last row gets none.
                If (j <> rules.Count) Then
                    Dim secondIndex As Integer = rules(j).DisplayRule.IndexOf(StringTable.GetTableText202())
                    nextConnector = rules(j).DisplayRule.Substring(0, secondIndex).Trim(charsToTrim)
                Else
                    nextConnector = String.Empty
                End If
                ' ParseDisplayRule returns the value part and puts the operator into constant. So
                ' from here on, connector holds the value (for a date formula, the formula name)
                ' and constant holds the operator.
                connector = ParseDisplayRule(displayRule, displayName, constant)
                displayName = displayRule.Substring(firstIndex + 1, lastIndex - (firstIndex + 1)).Trim()
                ' Saved internal names for the size field and two system fields are mapped back to
                ' the display names the property combo lists.
                If displayName.Equals(StringTable.SizeFieldInternalName()) Then
                    propertyCombo.Text = StringTable.SizeFieldName()
                ElseIf displayName.Equals(StringTable.DecodeAt2442Len24()) Then
                    propertyCombo.Text = StringTable.DecodeAt282Len14()
                    displayName = StringTable.DecodeAt282Len14()
                ElseIf displayName.Equals(StringTable.DecodeAt2296Len26()) Then
                    propertyCombo.Text = StringTable.DecodeAt42Len16()
                    displayName = StringTable.DecodeAt42Len16()
                Else
                    propertyCombo.Text = displayName
                End If
                connectorCombo.Text = nextConnector
                Dim fieldHasAnotherDataTypes As IEnumerable(Of FieldEntry) = (From item As FieldEntry In fieldEntries Where item.DisplayName.Equals(displayName, StringComparison.InvariantCultureIgnoreCase) Select item)
                Dim newFieldType As String = String.Empty
                If fieldHasAnotherDataTypes.Count > 0 Then
                    newFieldType = fieldHasAnotherDataTypes.FirstOrDefault().FieldType
                End If
                ' The value control is chosen from the field's type as found in fieldEntries. A
                ' name with no entry gets an empty type and falls to the branches below.
                If newFieldType.Equals(StringTable.DecodeAt34730Len16()) Then
                    valueTextBox.Visible = False
                    If constant.Contains(StringTable.DecodeAt398Len14()) Then
                        dateFormulaCombo.Text = connector
                        operatorCombo.Text = StringTable.DecodeAt398Len14()
                        dateFormulaCombo.Visible = True
                        valueDatePicker.Visible = False
                        booleanCombo.Visible = False
                    Else
                        valueDatePicker.Visible = True
                        dateFormulaCombo.Visible = False
                        booleanCombo.Visible = False
                        If (Not constant.Equals(StringTable.DecodeAt4290Len14())) And (Not constant.Equals(StringTable.DecodeAt11316Len22())) Then
                            Dim formedDate As DateTime = DateTime.Now
                            Dim SecondsBias As Integer = -330
                            Integer.TryParse(TimeZoneInfo.Local.Id, SecondsBias)
                            ' A value that parses as a date is loaded into the date picker;
                            ' otherwise the picker keeps its default.
                            If DateTime.TryParse(connector.Trim(charsToTrim), formedDate) Then
                                Dim translateToUTC As DateTime = formedDate.AddMinutes(- SecondsBias)
                                connector = translateToUTC.Date.ToString(StringTable.DateFormat())
                                valueDatePicker.Value = formedDate
                            End If
                        End If
                        operatorCombo.Text = constant
                    End If
                ElseIf Not String.IsNullOrEmpty(connector) Then
                    If newFieldType.Equals(StringTable.DecodeAt7222Len14()) Then
                        valueTextBox.Visible = False
                        booleanCombo.Visible = True
                        dateFormulaCombo.Visible = False
                        valueDatePicker.Visible = False
                        booleanCombo.Text = connector
                        operatorCombo.Text = constant
                    Else
                        ' Quotes, #, parentheses and spaces are trimmed from both ends of the
                        ' saved value, so a value that itself starts or ends with these characters
                        ' is shown without them.
                        valueTextBox.Text = connector.Trim(charsToTrim)
                        operatorCombo.Text = constant
                        dateFormulaCombo.Visible = False
                        valueDatePicker.Visible = False
                        booleanCombo.Visible = False
                    End If
                Else
                    ' With no value, only the two value-less operators are restored.
                    If constant.Equals(StringTable.DecodeAt4290Len14()) Or constant.Equals(StringTable.DecodeAt11316Len22()) Then
                        operatorCombo.Text = constant
                    End If
                End If
                If (j <> rules.Count) Then
                    ' The button click runs UpdaterButton_Click's commit path, including its
                    ' validation with the connector required; the last rule is never committed
                    ' here.
                    updaterButton.PerformClick()
                End If
                j += 1
            Next
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt82504Len52(), StringTable.GetTableText353(), ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Turns one row into an ExportRules entry appended to the folder or item list. Two strings are
    ''' built: a display string that LoadExportRules later parses, and a query string that uses the
    ''' field's internal name. Both start with the connector and the GetTableText202 marker, which
    ''' is how LoadExportRules finds the connector and name again.
    ''' </summary>
    Private Sub AddExportRule(ByVal connector As String, ByVal rowItem As FilterRowControls)
        Try
            Dim displayRuleString As String
            Dim queryRuleString As String
            Dim collectionItem As FieldEntry
            ' A name that was typed rather than picked is looked up by display name, ignoring
            ' case. If nothing matches, no rule is added.
            If rowItem.PropertyValue.SelectedItem Is Nothing Then
                collectionItem = fieldEntries.Find(Function(c) c.DisplayName.Equals(rowItem.PropertyValue.Text, StringComparison.InvariantCultureIgnoreCase))
            Else
                collectionItem = CType(rowItem.PropertyValue.SelectedItem, FieldEntry)
            End If
            ' The value comes from the first visible value control in this order. If none is
            ' visible, constant stays Nothing and concatenates as empty text.
            Dim constant As String
            If rowItem.ConstantValue.Visible Then
                constant = rowItem.ConstantValue.Text
            ElseIf rowItem.DatePicker.Visible Then
                constant = rowItem.DatePicker.Text
            ElseIf rowItem.ModifiedDateValue.Visible Then
                constant = rowItem.ModifiedDateValue.Text
            ElseIf rowItem.BooleanValue.Visible Then
                constant = rowItem.BooleanValue.Text
            End If
            If Not collectionItem Is Nothing Then


                Dim metadataSubRules As RuleDetails = Nothing
                ' User-defined fields with an empty internal name, which is how OnLoad and the
                ' typing handlers create them, get RuleDetails. Their query string is then
                ' discarded when the FilterRule is built below.
                If collectionItem.Source = FieldComeFrom.UserDefinedFields Then
                    If (String.IsNullOrEmpty(collectionItem.InternalName)) Then
                        metadataSubRules = New RuleDetails(collectionItem.DisplayName, String.Empty, rowItem.OperatorValue.Text, constant, collectionItem.FieldType, connector)
                    End If
                End If

                ' Each operator branch shapes the value differently. For DecodeAt28882Len22,
                ' DecodeAt1482Len18 and DecodeAt1802Len8, the query wraps the value with
                ' GetTableText224 after it, before it, or on both sides respectively, while the
                ' display string keeps the plain value.
                If rowItem.OperatorValue.Text = StringTable.DecodeAt4290Len14() OrElse rowItem.OperatorValue.Text = StringTable.DecodeAt11316Len22() Then
                    queryRuleString = connector & StringTable.GetTableText202() & collectionItem.GetInternalName() & StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text
                    displayRuleString = connector + StringTable.GetTableText202() & collectionItem.ToString() & StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text
                ElseIf rowItem.OperatorValue.Text = StringTable.DecodeAt28882Len22() Then
                    queryRuleString = connector + StringTable.GetTableText202() + collectionItem.GetInternalName() + StringTable.DecodeAt1798Len14() & ServerNameFormatter.FormatValue((constant & StringTable.GetTableText224()))
                    displayRuleString = connector + StringTable.GetTableText202() & collectionItem.ToString() & StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.FormatValue(constant)
                ElseIf rowItem.OperatorValue.Text = StringTable.DecodeAt1482Len18() Then
                    queryRuleString = connector + StringTable.GetTableText202() & collectionItem.GetInternalName() & StringTable.DecodeAt1798Len14() & ServerNameFormatter.FormatValue((StringTable.GetTableText224() & constant))
                    displayRuleString = connector + StringTable.GetTableText202() & collectionItem.ToString() & StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.FormatValue(constant)
                ElseIf rowItem.OperatorValue.Text = StringTable.DecodeAt1802Len8() Then
                    queryRuleString = connector + StringTable.GetTableText202() & collectionItem.GetInternalName() & StringTable.DecodeAt1798Len14() & ServerNameFormatter.FormatValue(StringTable.GetTableText224() & constant & StringTable.GetTableText224())
                    displayRuleString = connector + StringTable.GetTableText202() & collectionItem.ToString() & StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.FormatValue(constant)
                ElseIf rowItem.OperatorValue.Text = StringTable.GetTableText045() Then
                    ' GetTableText045 builds a query that uses the internal name three times, each
                    ' time with the value formatted differently; its display string follows the
                    ' common pattern.
                    queryRuleString = connector + StringTable.DecodeAt1142Len4() & collectionItem.GetInternalName() & StringTable.DecodeAt1798Len14() & ServerNameFormatter.FormatValue(StringTable.DecodeAt1062Len6() & constant & StringTable.DecodeAt884Len6()) & StringTable.DecodeAt628Len8() & collectionItem.GetInternalName() & StringTable.DecodeAt51842Len6() & ServerNameFormatter.FormatValue(constant) & StringTable.DecodeAt626Len10() & collectionItem.GetInternalName() & StringTable.DecodeAt1798Len14() & ServerNameFormatter.FormatValue((StringTable.GetTableText224() + constant + StringTable.GetTableText224())) & StringTable.DecodeAt428Len2()
                    displayRuleString = connector + StringTable.GetTableText202() & collectionItem.ToString() & StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.FormatValue(constant)
                ElseIf rowItem.OperatorValue.Text = StringTable.DecodeAt398Len14() Then
                    If rowItem.ModifiedDateValue.Text = StringTable.DecodeAt27944Len18() Or rowItem.ModifiedDateValue.Text = StringTable.DecodeAt27348Len20() Or rowItem.ModifiedDateValue.Text = StringTable.DateFormulaText3() Or rowItem.ModifiedDateValue.Text = StringTable.DateFormulaText4() Or rowItem.ModifiedDateValue.Text = StringTable.DecodeAt26442Len22() Or rowItem.ModifiedDateValue.Text = StringTable.DateFormulaText6() Then
                        queryRuleString = connector + StringTable.GetTableText202() & collectionItem.ToString() & StringTable.DateFormulaQueryPart() & rowItem.ModifiedDateValue.Text
                        displayRuleString = connector + StringTable.GetTableText202() & collectionItem.ToString() & StringTable.DateFormulaDisplayPart() & rowItem.ModifiedDateValue.Text & StringTable.NameEndMarker()
                    ElseIf rowItem.ModifiedDateValue.Text = StringTable.DateFormulaText7() Or rowItem.ModifiedDateValue.Text = StringTable.DateFormulaText8() Then
                        queryRuleString = connector + StringTable.GetTableText202() & collectionItem.ToString() & StringTable.DateFormulaQueryPart2() & rowItem.ModifiedDateValue.Text
                        displayRuleString = connector + StringTable.GetTableText202() & collectionItem.ToString() & StringTable.DateFormulaDisplayPart() & rowItem.ModifiedDateValue.Text & StringTable.NameEndMarker()
                    ElseIf (rowItem.ModifiedDateValue.Text = StringTable.DateFormulaText9()) Then
                        queryRuleString = connector & StringTable.GetTableText202() & collectionItem.ToString() & StringTable.DateFormulaQueryPart3()
                        displayRuleString = connector + StringTable.GetTableText202() & collectionItem.ToString() + StringTable.DateFormulaDisplayPart2() & rowItem.ModifiedDateValue.Text
                    End If
                ElseIf collectionItem.FieldType = StringTable.DecodeAt34730Len16() Then
                    ' For the query, the date is parsed and re-formatted with DateFormat, while
                    ' the display keeps the picker's own text. A value that does not parse becomes
                    ' DateTime.MinValue.
                    Dim dateString As DateTime = DateTime.MinValue
                    DateTime.TryParse(constant, dateString)
                    queryRuleString = connector + StringTable.GetTableText202() & collectionItem.GetInternalName() & StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text + StringTable.DateValuePrefix() & dateString.ToString(StringTable.DateFormat()) & StringTable.DecodeAt886Len2()
                    displayRuleString = connector & StringTable.GetTableText202() & collectionItem.ToString() + StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text + StringTable.DateValuePrefix() & constant & StringTable.DecodeAt886Len2()
                ElseIf collectionItem.DisplayName = StringTable.SizeFieldName() Or collectionItem.FieldType = StringTable.DecodeAt14928Len12() Or collectionItem.FieldType = StringTable.DecodeAt62742Len16() Then
                    ' For the size field, the entered value is multiplied by 1024 in the query
                    ' while the display keeps it as typed: 2 becomes 2048, and a value that does
                    ' not parse becomes 0. Numeric values are written without ServerNameFormatter.
                    If collectionItem.DisplayName = StringTable.SizeFieldName() Then
                        Dim actualValue As Double = 0.0
                        Double.TryParse(constant, actualValue)
                        Dim valueInKB As String = (actualValue * 1024).ToString()
                        queryRuleString = connector + StringTable.GetTableText202() & collectionItem.GetInternalName() & StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text & StringTable.DecodeAt80Len2() & valueInKB
                        displayRuleString = connector + StringTable.GetTableText202() & collectionItem.ToString() & StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text & StringTable.DecodeAt80Len2() + constant
                    Else
                        queryRuleString = connector + StringTable.GetTableText202() & collectionItem.GetInternalName() & StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text & StringTable.DecodeAt80Len2() + constant
                        displayRuleString = connector + StringTable.GetTableText202() & collectionItem.ToString() & StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text & StringTable.DecodeAt80Len2() + constant
                    End If
                ElseIf collectionItem.DisplayName.ToLower() = StringTable.FileNameFieldName() And collectionItem.FieldType = StringTable.DecodeAt3664Len8() Then
                    ' A file name with no dot after its first character gets DefaultExtension
                    ' appended in both strings. Example: report gets it appended and report.txt
                    ' stays as typed, but .txt also gets it, since a dot at index 0 does not
                    ' count.
                    Dim indexing As Integer = constant.LastIndexOf("."c)
                    If indexing <= 0 Then
                        constant = constant + StringTable.DefaultExtension()
                    End If
                    queryRuleString = connector + StringTable.GetTableText202() & collectionItem.GetInternalName() & StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.FormatValue(constant)
                    displayRuleString = connector + StringTable.GetTableText202() & collectionItem.ToString() & StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.FormatValue(constant)
                Else
                    queryRuleString = connector & StringTable.GetTableText202() & collectionItem.GetInternalName() & StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.FormatValue(constant)
                    displayRuleString = connector + StringTable.GetTableText202() & collectionItem.ToString() & StringTable.DecodeAt394Len4() & rowItem.OperatorValue.Text & StringTable.DecodeAt80Len2() & ServerNameFormatter.FormatValue(constant)
                End If
                ' The FilterRule carries both strings, with an empty query when sub-rule details
                ' exist. Its Label and InternalName become the stored ExportRules, and the details
                ' are copied into a MetadataSubRules.
                Dim fieldInfoForRules As FilterRule
                If Not metadataSubRules Is Nothing Then
                    fieldInfoForRules = New FilterRule(displayRuleString, String.Empty)
                Else
                    fieldInfoForRules = New FilterRule(displayRuleString, queryRuleString)
                End If
                fieldInfoForRules.Details = metadataSubRules
                Dim exportRule As New ExportRules(fieldInfoForRules.Label, fieldInfoForRules.InternalName)
                If Not fieldInfoForRules.Details Is Nothing Then
                    exportRule.SubRules = New MetadataSubRules(fieldInfoForRules.Details.DisplayName, fieldInfoForRules.Details.InternalName, fieldInfoForRules.Details.[Operator], fieldInfoForRules.Details.Value, fieldInfoForRules.Details.Type, fieldInfoForRules.Details.Relation)
                End If
                If isFolderRule Then
                    currentSettings.FolderMetadataRules.Add(exportRule)
                Else
                    currentSettings.ItemMetadataRules.Add(exportRule)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.RuleBuilderClassName(), StringTable.DecodeAt124972Len26(), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the query document from the rows directly, not from the rule strings. Each row
    ''' becomes an element named by GetQueryOperator. It holds a field element and, unless the
    ''' operator takes no value, a value element tagged with the row's field type. The document is
    ''' returned as text through FormattedDoc.
    ''' </summary>
    Public Function BuildQueryXml(ByVal rows As List(Of FilterRowControls)) As String
        Dim xmlDoc As New XmlDocument()
        Try
            Dim parentElem As XmlElement = xmlDoc.CreateElement(StringTable.DecodeAt45980Len10())
            Dim constElem As XmlElement
            Dim propElem As XmlElement
            Dim query As XmlElement
            ' A single row goes straight under the root, and its connector is ignored.
            If (rows.Count = 1) Then
                constElem = xmlDoc.CreateElement(StringTable.DecodeAt124182Len16())
                propElem = xmlDoc.CreateElement(StringTable.DecodeAt5940Len10())
                ' The size field is written under its internal name with its value multiplied by
                ' 1024, as in AddExportRule. For example, 3 becomes 3072, and a value that does
                ' not parse becomes 0.
                If (rows(0).PropertyValue.Text.Equals(StringTable.SizeFieldName())) Then
                    constElem.SetAttribute(StringTable.GetTableText179(), StringTable.SizeFieldInternalName())
                Else
                    constElem.SetAttribute(StringTable.GetTableText179(), rows(0).PropertyValue.Text)
                End If
                propElem.SetAttribute(StringTable.ValueTypeAttributeName(), rows(0).FieldType.Text)
                If rows(0).ConstantValue.Visible Then
                    If rows(0).PropertyValue.Text.Equals(StringTable.SizeFieldName()) Then
                        Dim tempValue As Double
                        Double.TryParse(rows(0).ConstantValue.Text, tempValue)
                        propElem.InnerText = CStr(tempValue * 1024)
                    Else
                        propElem.InnerText = rows(0).ConstantValue.Text
                    End If
                ElseIf rows(0).ModifiedDateValue.Visible Then
                    propElem.InnerText = rows(0).ModifiedDateValue.Text
                ElseIf rows(0).DatePicker.Visible Then
                    Dim value As DateTime = DateTime.Now
                    DateTime.TryParse(rows(0).DatePicker.Text, value)
                    propElem.InnerText = value.ToString(StringTable.DateFormat())
                ElseIf rows(0).BooleanValue.Visible Then
                    propElem.InnerText = rows(0).BooleanValue.Text
                End If
                query = xmlDoc.CreateElement(GetQueryOperator(rows(0).OperatorValue.Text))
                query.AppendChild(constElem)
                If (Not rows(0).OperatorValue.Text.Equals(StringTable.DecodeAt4290Len14()) And Not rows(0).OperatorValue.Text.Equals(StringTable.DecodeAt11316Len22())) Then
                    query.AppendChild(propElem)
                End If
                parentElem.AppendChild(query)
            ElseIf (rows.Count > 0) Then
                Dim i As Integer = 0
                Dim conditionQuery As XmlElement
                ' Rows are folded left into nested elements, each named by the previous row's
                ' connector text. Example: rows A, B and C with connectors c1 and c2 give c2(c1(A,
                ' B), C), so each later connector applies to everything before it.
                For index As Integer = 0 To rows.Count - 1
                    constElem = xmlDoc.CreateElement(StringTable.DecodeAt124182Len16())
                    propElem = xmlDoc.CreateElement(StringTable.DecodeAt5940Len10())
                    If (rows(index).PropertyValue.Text.Equals(StringTable.SizeFieldName())) Then
                        constElem.SetAttribute(StringTable.GetTableText179(), StringTable.SizeFieldInternalName())
                    Else
                        constElem.SetAttribute(StringTable.GetTableText179(), rows(index).PropertyValue.Text)
                    End If
                    propElem.SetAttribute(StringTable.ValueTypeAttributeName(), rows(index).FieldType.Text)

                    If rows(index).ConstantValue.Visible Then
                        If rows(index).PropertyValue.Text.Equals(StringTable.SizeFieldName()) Then
                            Dim tempValue As Double
                            Double.TryParse(rows(index).ConstantValue.Text, tempValue)
                            propElem.InnerText = CStr(tempValue * 1024)
                        Else
                            propElem.InnerText = rows(index).ConstantValue.Text
                        End If
                    ElseIf rows(index).ModifiedDateValue.Visible Then
                        propElem.InnerText = rows(index).ModifiedDateValue.Text
                    ElseIf rows(index).DatePicker.Visible Then
                        Dim value As DateTime = DateTime.Now
                        DateTime.TryParse(rows(index).DatePicker.Text, value)
                        propElem.InnerText = value.ToString(StringTable.DateFormat())
                    ElseIf rows(index).BooleanValue.Visible Then
                        propElem.InnerText = rows(index).BooleanValue.Text
                    End If

                    query = xmlDoc.CreateElement(GetQueryOperator(rows(index).OperatorValue.Text))
                    query.AppendChild(constElem)
                    If Not (rows(index).OperatorValue.Text.Equals(StringTable.DecodeAt4290Len14()) Or rows(index).OperatorValue.Text.Equals(StringTable.DecodeAt11316Len22())) Then
                        query.AppendChild(propElem)
                    End If
                    If i = 0 Then
                        conditionQuery = query
                    ElseIf i = 1 Then
                        ' The connector text is used directly as an element name. If CreateElement
                        ' rejects it, the Catch logs the error and the root is never attached, so
                        ' an empty document is formatted.
                        Dim andorElement As XmlElement = xmlDoc.CreateElement(rows(i - 1).ConnectorValue.Text)
                        andorElement.AppendChild(conditionQuery)
                        andorElement.AppendChild(query)
                        conditionQuery = andorElement
                    Else
                        Dim nextandorElement As XmlElement = xmlDoc.CreateElement(rows(i - 1).ConnectorValue.Text)
                        nextandorElement.AppendChild(conditionQuery)
                        nextandorElement.AppendChild(query)
                        conditionQuery = nextandorElement
                    End If

                    i += 1
                Next
                ' Only the outermost element is attached; every earlier condition is already
                ' nested inside it.
                parentElem.AppendChild(conditionQuery)
            End If
            xmlDoc.AppendChild(parentElem)
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt82504Len52(), StringTable.DecodeAt123832Len30(), ex.Message)
        End Try
        ' FormattedDoc runs even after a logged error and returns whatever the document holds at
        ' that point.
        Return FormattedDoc(xmlDoc)
    End Function

    ''' <summary>
    ''' Maps an operator's display text to the element name used in the query XML. GetTableText045
    ''' keeps its own text, and any unknown text passes through unchanged, so that text becomes the
    ''' element name.
    ''' </summary>
    Private Function GetQueryOperator(ByVal querytype As String) As Object
        Dim operator1 As String = String.Empty
        Try
            Select Case querytype
                Case StringTable.DecodeAt28882Len22()
                    operator1 = StringTable.DecodeAt123476Len20()
                Case StringTable.GetTableText045()
                    operator1 = StringTable.GetTableText045()
                Case StringTable.DecodeAt1482Len18()
                    operator1 = StringTable.DecodeAt123206Len16()
                Case StringTable.DecodeAt62Len2()
                    operator1 = StringTable.DecodeAt122824Len4()
                Case StringTable.DecodeAt40Len2()
                    operator1 = StringTable.DecodeAt122776Len4()
                Case StringTable.DecodeAt11388Len4()
                    operator1 = StringTable.DecodeAt94128Len6()
                Case StringTable.DecodeAt29430Len4()
                    operator1 = StringTable.DecodeAt44354Len6()
                Case StringTable.DecodeAt5580Len2()
                    operator1 = StringTable.DecodeAt122546Len4()
                Case StringTable.DecodeAt29406Len4()
                    operator1 = StringTable.DecodeAt44140Len6()
                Case StringTable.DecodeAt4290Len14()
                    operator1 = StringTable.DecodeAt122418Len12()
                Case StringTable.DecodeAt11316Len22()
                    operator1 = StringTable.DecodeAt43758Len18()
                Case Else
                    operator1 = querytype
            End Select
        Catch ex As Exception

        End Try
        Return operator1
    End Function

    ''' <summary>
    ''' Writes the document's child nodes as UTF-16, indented by three spaces with single-quoted
    ''' attributes, then reads the bytes back as a string. Returns Nothing when given Nothing.
    ''' </summary>
    Private Function FormattedDoc(ByVal xmlDoc As XmlDocument) As String
        Dim formattedText As String = Nothing
        If Not xmlDoc Is Nothing Then
            Dim ms As New MemoryStream()
            Dim writer As New XmlTextWriter(ms, Encoding.Unicode)
            Dim sr As StreamReader = Nothing
            Try
                writer.Formatting = Xml.Formatting.Indented
                writer.QuoteChar = "'"c
                writer.Indentation = 3
                xmlDoc.WriteContentTo(writer)
                writer.Flush()
                ms.Flush()
                ' The stream is rewound so the reader starts at the first byte written.
                ms.Position = 0
                sr = New StreamReader(ms)
                formattedText = sr.ReadToEnd()
            Catch ex As Exception
                ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt82504Len52(), StringTable.DecodeAt121936Len20(), ex.Message)
            Finally
                writer.Close()
                ms.Close()
                sr.Close()
            End Try
        End If
        Return formattedText
    End Function

    ReadOnly Property Query() As String
        Get
            Return Me.queryXml
        End Get
    End Property

    ''' <summary>
    ''' Converts a count to units of 1024. Zero or less gives 0, anything up to 1024 gives 1, and
    ''' larger values are divided and rounded with Math.Round's default round-half-to-even rule.
    ''' Example: 3072 gives 3, and 2560 (2.5) gives 2.
    ''' </summary>
    Private Function GetSizeInKB(ByVal constant As Double) As Double
        If constant <= 0 Then
            Return 0
        ElseIf constant > 1024 Then
            Return Math.Round(constant / 1024)
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Splits the part of a display string after the first NameEndMarker into operator and value.
    ''' The operator goes to constant and the value is returned; displayName is not read. Cases are
    ''' tried in order: a value-less operator alone, a date formula, DecodeAt28882Len22, and finally
    ''' a plain operator followed by the DecodeAt80Len2 separator.
    ''' </summary>
    Private Function ParseDisplayRule(ByVal displayRule As String, ByVal displayName As String, ByRef constant As String)
        Dim connector As String = String.Empty
        Try
            Dim lastIndex As Integer = displayRule.IndexOf(StringTable.NameEndMarker())
            Dim charsToTrim As Char() = {"#"c, " "c, "'"c, "("c, ")"c}
            displayRule = displayRule.Substring(lastIndex + 1).Trim()
            If String.Equals(displayRule, StringTable.DecodeAt4290Len14(), StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(displayRule, StringTable.DecodeAt11316Len22(), StringComparison.InvariantCultureIgnoreCase) Then
                constant = displayRule
            ElseIf displayRule.Contains(StringTable.DecodeAt398Len14()) Then
                ' The formula is the text after the last GetTableText202 marker, minus its final
                ' character. It is matched ignoring case, and anything unrecognised becomes
                ' DateFormulaText9.
                Dim dateValue As String = displayRule.Substring(displayRule.LastIndexOf(StringTable.GetTableText202()) + 1, displayRule.Length - 1 - (displayRule.LastIndexOf(StringTable.GetTableText202()) + 1))
                constant = StringTable.DecodeAt398Len14()
                If String.Equals(dateValue, StringTable.DecodeAt27944Len18(), StringComparison.InvariantCultureIgnoreCase) Then
                    connector = StringTable.DecodeAt27944Len18()
                ElseIf String.Equals(dateValue, StringTable.DecodeAt27348Len20(), StringComparison.InvariantCultureIgnoreCase) Then
                    connector = StringTable.DecodeAt27348Len20()
                ElseIf String.Equals(dateValue, StringTable.DateFormulaText3(), StringComparison.InvariantCultureIgnoreCase) Then
                    connector = StringTable.DateFormulaText3()
                ElseIf String.Equals(dateValue, StringTable.DateFormulaText4(), StringComparison.InvariantCultureIgnoreCase) Then
                    connector = StringTable.DateFormulaText4()
                ElseIf String.Equals(dateValue, StringTable.DateFormulaText7(), StringComparison.InvariantCultureIgnoreCase) Then
                    connector = StringTable.DateFormulaText7()
                ElseIf String.Equals(dateValue, StringTable.DateFormulaText8(), StringComparison.InvariantCultureIgnoreCase) Then
                    connector = StringTable.DateFormulaText8()
                ElseIf String.Equals(dateValue, StringTable.DecodeAt26442Len22(), StringComparison.InvariantCultureIgnoreCase) Then
                    connector = StringTable.DecodeAt26442Len22()
                ElseIf String.Equals(dateValue, StringTable.DateFormulaText6(), StringComparison.InvariantCultureIgnoreCase) Then
                    connector = StringTable.DateFormulaText6()
                Else
                    connector = StringTable.DateFormulaText9()
                End If
            ElseIf displayRule.Contains(StringTable.DecodeAt28882Len22()) Then
                constant = StringTable.DecodeAt28882Len22()
                ' The value is whatever follows the operator's length, on the premise that the
                ' remaining string starts with the operator.
                connector = displayRule.Substring(constant.Length).TrimStart(charsToTrim)
                connector = connector.TrimEnd(charsToTrim)
            Else
                ' Plain case: the text before the first separator is the operator, and the rest,
                ' trimmed, is the value. With no separator, Substring throws, the error is logged,
                ' and an empty value is returned with constant unchanged.
                Dim firstSpaceIndex As Integer = displayRule.IndexOf(StringTable.DecodeAt80Len2())
                constant = displayRule.Substring(0, firstSpaceIndex)
                Dim constantLength As Integer = displayRule.Length - firstSpaceIndex
                connector = displayRule.Substring(firstSpaceIndex, constantLength).TrimStart(charsToTrim)
                connector = connector.TrimEnd(charsToTrim)
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt82504Len52(), StringTable.ParseRuleMethodName(), ex.Message)
        End Try
        Return connector
    End Function

    ''' <summary>
    ''' Applies the visibility, enablement and operator-list rules to the editing row through the
    ''' form's fields; sender is used only for the date-formula and system-field tests. With
    ''' resetRow set, a committed row owning sender also gets its type re-read from the selected
    ''' entry, its value text cleared and its operator unselected.
    ''' </summary>
    Private Sub RefreshRowControls(ByVal sender As ComboBox, Optional ByVal resetRow As Boolean = False)
        Try
            If sender.Text.Equals(StringTable.DecodeAt398Len14()) Then
                valueTextBox.Visible = False
                booleanCombo.Visible = False
                valueDatePicker.Visible = False
                dateFormulaCombo.Visible = True
            ElseIf fieldTypeCombo.Text.Equals(StringTable.DecodeAt7222Len14()) Then
                valueTextBox.Visible = False
                valueDatePicker.Visible = False
                dateFormulaCombo.Visible = False
                booleanCombo.Visible = True
            ElseIf propertyCombo.Text.Equals(StringTable.DecodeAt42Len16()) Or propertyCombo.Text.Equals(StringTable.DecodeAt282Len14()) Or fieldTypeCombo.Text.Equals(StringTable.DecodeAt34730Len16()) Then
                valueTextBox.Visible = False
                booleanCombo.Visible = False
                valueDatePicker.Visible = True
                dateFormulaCombo.Visible = False
            Else
                valueTextBox.Visible = True
                valueDatePicker.Visible = False
                dateFormulaCombo.Visible = False
                booleanCombo.Visible = False
            End If

            ' The type combo follows the selected entry and stays editable only for names listed
            ' in FieldNameCollection. With no selection, as for a typed name, it stays editable so
            ' a type can be chosen.
            If propertyCombo.SelectedItem IsNot Nothing Then
                Dim selecteditem As FieldEntry = CType(propertyCombo.SelectedItem, FieldEntry)
                fieldTypeCombo.Text = selecteditem.FieldType
                Dim field As FieldNameCollection = currentSettings.FieldNameCollection.Find(Function(z) (z.DisplayName.Equals(selecteditem.DisplayName, StringComparison.InvariantCultureIgnoreCase)))
                If Not field Is Nothing Then
                    fieldTypeCombo.Enabled = True
                Else
                    fieldTypeCombo.Enabled = False
                End If
            Else
                fieldTypeCombo.Enabled = True
            End If
            If operatorCombo.Text.Equals(StringTable.DecodeAt4290Len14()) Or operatorCombo.Text.Equals(StringTable.DecodeAt11316Len22()) Then
                valueTextBox.Enabled = False
                valueDatePicker.Enabled = False
                booleanCombo.Enabled = False
            Else
                valueTextBox.Enabled = True
                valueDatePicker.Enabled = True
                booleanCombo.Enabled = True
            End If

            ' When sender is the property combo, the date-formula operator is added only for the
            ' system fields DecodeAt42Len16 and DecodeAt282Len14.
            If sender.Text.Equals(StringTable.DecodeAt42Len16()) Or sender.Text.Equals(StringTable.DecodeAt282Len14()) Then
                If Not operatorCombo.Items.Contains(StringTable.DecodeAt398Len14()) Then
                    operatorCombo.Items.Add(StringTable.DecodeAt398Len14())
                End If
            Else
                operatorCombo.Items.Remove(StringTable.DecodeAt398Len14())
            End If

            ' Unlike the committed-row handlers, this also withdraws the two operators for
            ' DecodeAt7222Len14; that type's list is rebuilt from scratch just below in any case.
            If fieldTypeCombo.Text.Equals(StringTable.DecodeAt34730Len16()) OrElse fieldTypeCombo.Text.Equals(StringTable.DecodeAt14928Len12()) OrElse fieldTypeCombo.Text.Equals(StringTable.DecodeAt7222Len14()) OrElse fieldTypeCombo.Text.Equals(StringTable.DecodeAt62742Len16()) OrElse propertyCombo.Text.Equals(StringTable.GetTableText223()) OrElse propertyCombo.Text.Equals(StringTable.SystemFieldName6()) Then
                operatorCombo.Items.Remove(StringTable.DecodeAt28882Len22())
                operatorCombo.Items.Remove(StringTable.GetTableText045())
            Else
                If Not operatorCombo.Items.Contains(StringTable.DecodeAt28882Len22()) Then
                    operatorCombo.Items.Add(StringTable.DecodeAt28882Len22())
                End If
                If Not operatorCombo.Items.Contains(StringTable.GetTableText045()) Then
                    operatorCombo.Items.Add(StringTable.GetTableText045())
                End If
            End If

            If fieldTypeCombo.Text.Equals(StringTable.DecodeAt14928Len12()) OrElse fieldTypeCombo.Text.Equals(StringTable.DecodeAt34730Len16()) OrElse fieldTypeCombo.Text.Equals(StringTable.DecodeAt62742Len16()) Then
                If Not operatorCombo.Items.Contains(StringTable.DecodeAt62Len2()) Then
                    operatorCombo.Items.Insert(0, StringTable.DecodeAt62Len2())
                    operatorCombo.Items.Insert(1, StringTable.DecodeAt40Len2())
                    operatorCombo.Items.Insert(2, StringTable.DecodeAt11388Len4())
                    operatorCombo.Items.Insert(3, StringTable.DecodeAt29430Len4())
                End If
            Else
                If fieldTypeCombo.Text.Equals(StringTable.DecodeAt7222Len14()) Then
                    operatorCombo.Items.Clear()
                    operatorCombo.Items.Add(StringTable.DecodeAt5580Len2())
                    operatorCombo.Items.Add(StringTable.DecodeAt29406Len4())
                Else
                    operatorCombo.Items.Remove(StringTable.DecodeAt62Len2())
                    operatorCombo.Items.Remove(StringTable.DecodeAt40Len2())
                    operatorCombo.Items.Remove(StringTable.DecodeAt11388Len4())
                    operatorCombo.Items.Remove(StringTable.DecodeAt29430Len4())
                End If
            End If

            ' Reset applies only when sender belongs to a committed row; the editing row's values
            ' are left as typed.
            If resetRow Then
                Dim value As IEnumerable(Of FilterRowControls) = (From rowItem As FilterRowControls In filterRows Where Object.Equals(rowItem.PropertyValue, sender) Select rowItem)
                If value.Count > 0 Then
                    value.FirstOrDefault().FieldType.SelectedItem = value.FirstOrDefault().PropertyValue.SelectedItem.FieldType
                    value.FirstOrDefault().ConstantValue.Text = String.Empty
                    value.FirstOrDefault().OperatorValue.SelectedItem = Nothing
                End If
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt82504Len52(), StringTable.RefreshRowMethodName(), ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Checks the editing row, never a committed one, and stops at the first problem so at most one
    ''' warning is shown. The order is: field, type, operator, text value (unless the operator takes
    ''' none), date formula, boolean choice, numeric value for numeric types, and the connector only
    ''' when checkConnector is True. Commits through the row button pass True; OK passes False
    ''' because the last row needs no connector.
    ''' </summary>
    Private Function ValidateRow(ByVal checkConnector As Boolean) As Boolean
        Dim result As Boolean = True
        Dim intValue As Integer
        Try
            ' A field counts as chosen when text is typed or an entry is selected.
            If String.IsNullOrEmpty(propertyCombo.Text) And propertyCombo.SelectedItem Is Nothing Then
                MessageBox.Show(StringTable.DecodeAt42372Len96(), StringTable.DecodeAt119714Len46(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                result = False
            End If

            If String.IsNullOrEmpty(fieldTypeCombo.Text) And result Then
                MessageBox.Show(StringTable.MissingFieldTypeMessage(), StringTable.DecodeAt119714Len46(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                result = False
            End If

            If operatorCombo.SelectedItem Is Nothing And result Then
                MessageBox.Show(StringTable.DecodeAt117238Len100(), StringTable.DecodeAt119714Len46(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                result = False
            End If

            ' Only a visible and enabled text box is checked, so a text box disabled for a
            ' value-less operator passes.
            If valueTextBox.Visible And valueTextBox.Enabled And result Then
                If String.IsNullOrEmpty(valueTextBox.Text) And (Not operatorCombo.Text.Equals(StringTable.DecodeAt4290Len14())) And (Not operatorCombo.Text.Equals(StringTable.DecodeAt11316Len22())) Then
                    MessageBox.Show(StringTable.MissingValueMessage(), StringTable.DecodeAt119714Len46(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    result = False
                End If
            End If

            If dateFormulaCombo.Visible And result Then
                If String.IsNullOrEmpty(dateFormulaCombo.Text) Then
                    MessageBox.Show(StringTable.MissingDateFormulaMessage(), StringTable.DecodeAt119714Len46(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    result = False
                End If
            End If

            If booleanCombo.Visible And result Then
                If (Not operatorCombo.Text.Equals(StringTable.DecodeAt4290Len14())) And (Not operatorCombo.Text.Equals(StringTable.DecodeAt11316Len22())) Then
                    If String.IsNullOrEmpty(booleanCombo.Text) Then
                        MessageBox.Show(StringTable.MissingDateFormulaMessage(), StringTable.DecodeAt119714Len46(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        result = False
                    End If
                End If
            End If

            ' For the two numeric types the text must parse as Double: 42 passes and 12a is
            ' rejected.
            If (valueTextBox.Visible And (fieldTypeCombo.Text.Equals(StringTable.DecodeAt14928Len12()) Or fieldTypeCombo.Text.Equals(StringTable.DecodeAt62742Len16()))) And result Then
                If (Not operatorCombo.Text.Equals(StringTable.DecodeAt4290Len14())) And (Not operatorCombo.Text.Equals(StringTable.DecodeAt11316Len22())) Then
                    intValue = 0
                    If Not Double.TryParse(valueTextBox.Text, intValue) Then
                        MessageBox.Show(StringTable.InvalidNumberMessage(), StringTable.DecodeAt119714Len46(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        result = False
                    End If
                End If
            End If

            If connectorCombo.SelectedItem Is Nothing Then
                If result Then
                    If checkConnector Then
                        MessageBox.Show(StringTable.MissingConnectorMessage(), StringTable.DecodeAt119714Len46(), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        result = False
                    End If
                End If
            End If
            If result Then
                Me.previousFieldName = String.Empty
            End If
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt82504Len52(), StringTable.ValidateMethodName(), ex.Message)
        End Try
        Return result
    End Function

#End Region

    ''' <summary>
    ''' Removes every row and starts over with one blank editing row. Disposing a control removes it
    ''' from ControlPanel, so repeatedly disposing index 0 empties the panel. Stored rules in
    ''' currentSettings change only on OK, and fieldEntries keeps any typed names.
    ''' </summary>
    Private Sub ClearButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btClear.Click
        Try
            Dim rowItem As New FilterRowControls()
            Dim i As Integer
            If filterRows.Count > 0 Then
                i = filterRows.Count * 9
                rowItem.PropertyValue = ControlPanel.Controls(i)
                rowItem.FieldType = ControlPanel.Controls(i + 1)
                rowItem.OperatorValue = ControlPanel.Controls(i + 2)
                rowItem.ConstantValue = ControlPanel.Controls(i + 3)
                If TypeOf ControlPanel.Controls(i + 4) Is DateTimePicker Then
                    rowItem.DatePicker = ControlPanel.Controls(i + 4)
                    If ControlPanel.Controls(i + 5).Name.Contains(StringTable.ModifiedDateControlPrefix()) Then
                        rowItem.ModifiedDateValue = ControlPanel.Controls(i + 5)
                        rowItem.BooleanValue = ControlPanel.Controls(i + 6)
                    Else
                        rowItem.BooleanValue = ControlPanel.Controls(i + 5)
                        rowItem.ModifiedDateValue = ControlPanel.Controls(i + 6)
                    End If
                ElseIf TypeOf ControlPanel.Controls(i + 4) Is ComboBox Then
                    If ControlPanel.Controls(i + 5).Name.Contains(StringTable.BooleanControlPrefix()) Then
                        rowItem.BooleanValue = ControlPanel.Controls(i + 4)
                        rowItem.DatePicker = ControlPanel.Controls(i + 5)
                        rowItem.ModifiedDateValue = ControlPanel.Controls(i + 6)
                    Else
                        rowItem.BooleanValue = ControlPanel.Controls(i + 6)
                        rowItem.DatePicker = ControlPanel.Controls(i + 5)
                        rowItem.ModifiedDateValue = ControlPanel.Controls(i + 4)
                    End If
                End If
                rowItem.ConnectorValue = ControlPanel.Controls(i + 7)
                rowItem.UpdaterValue = ControlPanel.Controls(i + 8)
                filterRows.Add(rowItem)

            ElseIf Not String.IsNullOrEmpty(ControlPanel.Controls(0).Text) Then
                rowItem.PropertyValue = ControlPanel.Controls(0)
                rowItem.FieldType = ControlPanel.Controls(1)
                rowItem.OperatorValue = ControlPanel.Controls(2)
                rowItem.ConstantValue = ControlPanel.Controls(3)
                If TypeOf ControlPanel.Controls(4) Is DateTimePicker Then
                    rowItem.DatePicker = ControlPanel.Controls(4)
                    If ControlPanel.Controls(5).Name.Contains(StringTable.ModifiedDateControlPrefix()) Then
                        rowItem.ModifiedDateValue = ControlPanel.Controls(5)
                        rowItem.BooleanValue = ControlPanel.Controls(6)
                    Else
                        rowItem.BooleanValue = ControlPanel.Controls(5)
                        rowItem.ModifiedDateValue = ControlPanel.Controls(6)
                    End If
                ElseIf TypeOf ControlPanel.Controls(4) Is ComboBox Then
                    If ControlPanel.Controls(5).Name.Contains(StringTable.BooleanControlPrefix()) Then
                        rowItem.BooleanValue = ControlPanel.Controls(4)
                        rowItem.DatePicker = ControlPanel.Controls(5)
                        rowItem.ModifiedDateValue = ControlPanel.Controls(6)
                    Else
                        rowItem.ModifiedDateValue = ControlPanel.Controls(4)
                        rowItem.DatePicker = ControlPanel.Controls(5)
                        rowItem.BooleanValue = ControlPanel.Controls(6)
                    End If
                End If
                rowItem.ConnectorValue = ControlPanel.Controls(7)
                rowItem.UpdaterValue = ControlPanel.Controls(8)
                filterRows.Add(rowItem)
            End If

            filterRows.Clear()
            While ControlPanel.Controls.Count > 0
                ControlPanel.Controls(0).Dispose()
            End While
            ControlPanel.Controls.Clear()
            ' rowIndex returns to 0, so the new row's control names and the next committed Count
            ' start again from the beginning.
            rowIndex = 0
            AddFilterRow()
        Catch ex As Exception
            ErrorLogger.GetInstance().WriteToLog(StringTable.DecodeAt82504Len52(), StringTable.ClearClickMethodName(), ex.Message)
        End Try
    End Sub

End Class
End Namespace
