' Handles the editing actions of a settings form that keeps three in-memory DataTables (mappings,
' column options, list-to-site mappings) and two plain-text column lists. Each handler changes one
' table or text box. It then sets the matching change flag, usually settingsChanged too, and
' enables or disables the remove and clear buttons from the resulting row count. ApplyColumnLists
' copies the two column text boxes into columnStore and saves it, while the import handlers only
' append new names to those boxes. Report text is built in two steps: InitializeReport creates
' reportBuilder, and BuildReportText then appends to it.
Imports Pelvera.XPlica
Imports Logging

Namespace ActivityLogExport
Partial Public Class MappingSettingsForm
    Inherits System.Windows.Forms.Form
    Implements AppHost.IColumnEditor, AppHost.IColumnPage, AppHost.IFormState

    ''' <summary>
    ''' Checks the name box before the value box, so only the first empty field gets a message and
    ''' focus. Returns True only when both hold non-whitespace text.
    ''' </summary>
    Private Function ValidateInputs() As Boolean

        If String.IsNullOrWhiteSpace(nameTextBox.Text) Then
            MessageBox.Show(ExportWizard.Strings2.hyu(), ExportWizard.Strings2.hyv(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            nameTextBox.Focus()
            Return False
        End If

        If String.IsNullOrWhiteSpace(valueTextBox.Text) Then
            MessageBox.Show(ExportWizard.Strings2.hyw(), ExportWizard.Strings2.hyv(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            valueTextBox.Focus()
            Return False
        End If
        Return True
    End Function

    'GridView display will bind based on Combobox selection
    Private Sub OnCreateNew(e As Object, h As EventArgs)
        ' Calls LoadColumnRows with a fixed key and True. Both flags are set so the reloaded
        ' content counts as unsaved, and the remove and clear buttons are enabled without checking
        ' the row count.
        LoadColumnRows(ExportWizard.Strings2.dcm(), True)
        mappingsChanged = True
        settingsChanged = True
        removeButton.Enabled = True
        clearButton.Enabled = True
    End Sub

    'Grid double click will load the values into controls
    Private Sub OnGridMouseDown(e As Object, h As MouseEventArgs)
        ' Does the same work as OnGridSelectionChanged: it copies the first selected row's two
        ' cells into the edit boxes and relabels the add/update button.
        If mappingGrid.SelectedRows.Count > 0 Then
            addUpdateButton.Text = ExportWizard.Strings2.fdc()
            Dim sR As DataGridViewRow = mappingGrid.SelectedRows(0)
            ' The cell values are Objects assigned to Text through implicit conversion, which
            ' relies on Option Strict being off.
            valueTextBox.Text = sR.Cells(ExportWizard.Strings2.dil()).Value
            nameTextBox.Text = sR.Cells(ExportWizard.Strings2.dij()).Value
        End If
    End Sub

    'View button will load the values from Grid
    Private Sub OnGridSelectionChanged(e As Object, h As EventArgs)
        If mappingGrid.SelectedRows.Count > 0 Then
            addUpdateButton.Text = ExportWizard.Strings2.fdc()
            Dim sR As DataGridViewRow = mappingGrid.SelectedRows(0)
            valueTextBox.Text = sR.Cells(ExportWizard.Strings2.dil()).Value
            nameTextBox.Text = sR.Cells(ExportWizard.Strings2.dij()).Value
        End If
    End Sub

    'Fetching Columns from Textbox and binding into Object
    Private Sub ApplyColumnLists(e As Object, h As EventArgs)
        Try
            ' Skips all work while isLoading is True, so filling the boxes in code does not
            ' rebuild or save columnStore.
            If isLoading = False Then

                ' Each list is cleared and rebuilt from every line of its box, trimmed and without
                ' duplicates. For example, the lines "A", " A ", "B" give ["A", "B"]. Blank lines
                ' trim to an empty string, and one such entry can be kept.
                columnStore.ColumnManager.SourceSharePointColumns.Clear()
                For Each lin As String In sharePointColumnsTextBox.Lines
                    If columnStore.ColumnManager.SourceSharePointColumns.Contains(lin.Trim) = False Then
                        columnStore.ColumnManager.SourceSharePointColumns.Add(lin.Trim)
                    End If
                Next

                columnStore.ColumnManager.MetadataColumns.Clear()
                For Each lin As String In metadataColumnsTextBox.Lines
                    If columnStore.ColumnManager.MetadataColumns.Contains(lin.Trim) = False Then
                        columnStore.ColumnManager.MetadataColumns.Add(lin.Trim)
                    End If
                Next

                ' Save runs only after both lists are rebuilt. Any exception in the rebuild or the
                ' save is logged with its message and not rethrown.
                columnStore.Save()
            End If

        Catch exc As Exception
            LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.dpu(), ExportWizard.Strings2.hyt(), exc.Message)
        End Try
    End Sub

    'Linkbutton click will fetch the SPSite columns
    Private Sub ImportSharePointColumns(e As Object, h As EventArgs)

        Dim columnPicker As New LoginForm(False, String.Empty, String.Empty, True)
        Dim coll As New List(Of String)()
        ' Takes a snapshot of the box's current trimmed lines so that picked names already present
        ' are not appended again.
        For Each lin As String In sharePointColumnsTextBox.Lines

            coll.Add(lin.Trim)
        Next
        'Clear the columnstore
        columnStore = ColumnStoreManager.[New]()

        If columnPicker.ShowDialog(Me) = DialogResult.OK Then
            ' Only the keys of CheckedLibraries are used, and each new key is appended followed by
            ' the eaz() string.
            For Each s As String In columnPicker.CheckedLibraries.Keys
                If coll.Contains(s) = False Then
                    sharePointColumnsTextBox.AppendText(s & ExportWizard.Strings2.eaz())
                End If
            Next
        End If
    End Sub

    'Linkbutton click will fetch the metadataServices columns
    Private Sub ImportMetadataColumns(e As Object, h As EventArgs)
        Dim dia2 As New MetadataColumnPicker()

        Dim coll As New List(Of String)()
        ' Takes a snapshot of the current trimmed lines for the same duplicate check as the
        ' SharePoint import.
        For Each lin As String In metadataColumnsTextBox.Lines
            coll.Add(lin.Trim)
        Next
        'Clear the columnstore
        columnStore = ColumnStoreManager.[New]()

        If dia2.ShowDialog(Me) = DialogResult.OK Then
            ' Only the keys of SelectedColumns become column names; the values are ignored.
            For Each de As KeyValuePair(Of String, String) In dia2.SelectedColumns
                If coll.Contains(de.Key) = False Then
                    metadataColumnsTextBox.AppendText(de.Key & ExportWizard.Strings2.eaz())
                End If
            Next
        End If
    End Sub

    'Button remove will remove items
    Private Sub DeleteSelectedRow(e As Object, h As EventArgs)
        Try
            ' The row is found in mappingTable by primary key, using the value of the selected
            ' grid row's dij() cell. The grid column and the table key must therefore hold the
            ' same values.
            If mappingGrid.Rows.Count > 0 Then
                'Delete from memory store
                Dim sR As DataGridViewRow = mappingGrid.SelectedRows(0)
                If sR IsNot Nothing Then
                    Dim k As String = sR.Cells(ExportWizard.Strings2.dij()).Value

                    Dim fr As DataRow = mappingTable.Rows.Find(k)
                    If fr IsNot Nothing Then
                        ' Delete only marks the row as deleted; the following AcceptChanges
                        ' removes it from the table.
                        fr.Delete()
                    End If
                    mappingTable.AcceptChanges()
                Else
                    MessageBox.Show(ExportWizard.Strings2.hyr(), ExportWizard.Strings2.dik(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch exc As Exception
            LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.fcs(), ExportWizard.Strings2.hys(), exc.Message)
        Finally
            ' The Finally block runs on every path. It sets mappingsChanged even when nothing was
            ' deleted, sets the button states from the grid's row count and resets the add/update
            ' button text.
            mappingsChanged = True
            removeButton.Enabled = (mappingGrid.Rows.Count > 0)
            clearButton.Enabled = (mappingGrid.Rows.Count > 0)
            addUpdateButton.Text = ExportWizard.Strings2.djb()
        End Try
    End Sub

    'Button Clear will remove all items
    Private Sub ClearAllRows2(e As Object, h As EventArgs)
        Try
            ' AcceptChanges after Clear leaves the table with no pending changes.
            mappingTable.Rows.Clear()
            mappingTable.AcceptChanges()
            addUpdateButton.Text = ExportWizard.Strings2.djb()
        Catch exc As Exception
            LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.fcs(), ExportWizard.Strings2.hyq(), exc.Message)
        Finally
            ' Both buttons are disabled even if Clear threw, because this Finally block does not
            ' check the row count.
            mappingsChanged = True
            removeButton.Enabled = False
            clearButton.Enabled = False
        End Try
    End Sub

    Private Sub OnListSelectionChanged(e As Object, h As EventArgs)
        If listsListView.SelectedItems.Count > 0 Then
            Dim lvItem As ListViewItem = listsListView.SelectedItems(0)
            ' Configure is enabled only for a list that is not already in existingLists. When
            ' nothing is selected, the button keeps its previous state.
            configureButton.Enabled = Not existingLists.Contains(lvItem.Text)
        End If
    End Sub

    Private Sub OnKeyPressed(e As Object, h As KeyEventArgs)
    End Sub

    Private Sub AddColumnOption(e As Object, h As EventArgs)
        Dim optionDialog As New TermCreationDialog()
        Dim optionRow As DataRow

        ' Only a confirmed dialog changes anything. columnOptionsManager is replaced with a new
        ' one for SelectedNodeText each time before the option is added.
        If optionDialog.ShowDialog(Me) = DialogResult.OK Then
            columnOptionsManager = ColumnCreationOptionsmanager.[New](SelectedNodeText)
            ' ContentType picks the ColumnOptions overload: fil() takes the term store and group,
            ' fic() takes the target list, and any other type takes the lookup list plus a False
            ' flag.
            If optionDialog.ContentType = ExportWizard.Strings2.fil() Then
                columnOptionsManager.columnOption.columns.Add(New ColumnOptions(optionDialog.EmptyString, optionDialog.SourceColumnName, optionDialog.ContentType, optionDialog.TermStoreName, optionDialog.GroupName, optionDialog.ShowFieldName))
            ElseIf optionDialog.ContentType = ExportWizard.Strings2.fic() Then
                columnOptionsManager.columnOption.columns.Add(New ColumnOptions(optionDialog.EmptyString, optionDialog.SourceColumnName, optionDialog.ContentType, optionDialog.ShowFieldName, optionDialog.TargetListName))
            Else
                columnOptionsManager.columnOption.columns.Add(New ColumnOptions(optionDialog.EmptyString, optionDialog.SourceColumnName, optionDialog.ContentType, optionDialog.ShowFieldName, optionDialog.LookupListName, False))
            End If
            ' optionRow is declared just above and not assigned, so a new row is added for every
            ' confirmed dialog.
            If optionRow Is Nothing Then
                optionRow = columnOptionsTable.NewRow()
                optionRow(ExportWizard.Strings2.dmk()) = optionDialog.EmptyString
                optionRow(ExportWizard.Strings2.dmm()) = optionDialog.SourceColumnName
                optionRow(ExportWizard.Strings2.dmo()) = optionDialog.ContentType
                ' The dmq() cell joins the same per-type fields with the hql() separator. For
                ' example, a fic() option with target list "Tasks" and show field "Title" stores
                ' "Tasks", the separator, then "Title".
                If optionDialog.ContentType = ExportWizard.Strings2.fic() Then
                    optionRow(ExportWizard.Strings2.dmq()) = optionDialog.TargetListName & ExportWizard.Strings2.hql() & optionDialog.ShowFieldName
                ElseIf optionDialog.ContentType = ExportWizard.Strings2.fil() Then
                    optionRow(ExportWizard.Strings2.dmq()) = optionDialog.TermStoreName & ExportWizard.Strings2.hql() & optionDialog.GroupName & ExportWizard.Strings2.hql() & optionDialog.ShowFieldName
                Else
                    optionRow(ExportWizard.Strings2.dmq()) = optionDialog.LookupListName & ExportWizard.Strings2.hql() & optionDialog.ShowFieldName
                End If
                columnOptionsTable.Rows.Add(optionRow)
                ' AcceptChanges commits the new row at once, so the table has no pending changes.
                columnOptionsTable.AcceptChanges()
                columnOptionsChanged = True
                settingsChanged = True
            End If
        End If
        ' The button states come from UserMappingGrid's row count, not from columnOptionsTable,
        ' and are updated even when the dialog was cancelled.
        removeColumnOptionButton.Enabled = (UserMappingGrid.Rows.Count > 0)
        clearColumnOptionsButton.Enabled = (UserMappingGrid.Rows.Count > 0)
    End Sub

    Private Sub ClearColumnOptions(e As Object, h As EventArgs)
        ' Sets both change flags, so the emptied table counts as unsaved.
        columnOptionsTable.Rows.Clear()
        columnOptionsTable.AcceptChanges()
        columnOptionsChanged = True
        settingsChanged = True
        removeColumnOptionButton.Enabled = False
        clearColumnOptionsButton.Enabled = False
    End Sub

    Private Sub RemoveColumnOption(e As Object, h As EventArgs)
        ' Acts only when exactly one row is selected. The key is taken from the dmj() cell and
        ' looked up by primary key.
        If UserMappingGrid.SelectedRows.Count = 1 Then
            Dim sR As DataGridViewRow = UserMappingGrid.SelectedRows(0)
            Dim fr As DataRow = columnOptionsTable.Rows.Find(sR.Cells(ExportWizard.Strings2.dmj()).Value)
            If fr IsNot Nothing Then
                fr.Delete()
            End If
            columnOptionsTable.AcceptChanges()
            columnOptionsChanged = True
            settingsChanged = True

            ' The buttons are disabled only when the table becomes empty; otherwise they keep
            ' their current state.
            If columnOptionsTable.Rows.Count <= 0 Then
                removeColumnOptionButton.Enabled = False
                clearColumnOptionsButton.Enabled = False
            End If
        End If
    End Sub

    Private Sub SaveMapping(e As Object, h As EventArgs)
        ' The list name is checked before the site name, and either check stops the save.
        If String.IsNullOrWhiteSpace(ListComboBox.Text) Then
            MessageBox.Show(ExportWizard.Strings2.hyn(), ExportWizard.Strings2.hyo(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        If String.IsNullOrWhiteSpace(SiteComboBox.Text) Then
            MessageBox.Show(ExportWizard.Strings2.hyp(), ExportWizard.Strings2.hyo(), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ' New trimmed names are added to the combo boxes so they can be picked later.
        If ListComboBox.Items.Contains(ListComboBox.Text.Trim) = False Then
            ListComboBox.Items.Add(ListComboBox.Text.Trim)
        End If
        If SiteComboBox.Items.Contains(SiteComboBox.Text.Trim) = False Then
            SiteComboBox.Items.Add(SiteComboBox.Text.Trim)
        End If

        ' Updates the row if it exists, otherwise inserts one, keyed on the trimmed list name. For
        ' example, saving "Docs" with "SiteA" and then "Docs" with "SiteB" leaves one row whose
        ' site is "SiteB".
        Dim row As DataRow = listMappingTable.Rows.Find(ListComboBox.Text.Trim)
        If row IsNot Nothing Then
            row(ExportWizard.Strings2.dob()) = SiteComboBox.Text.Trim
            listMappingTable.AcceptChanges()
        Else
            Dim newRow As DataRow = listMappingTable.NewRow()
            newRow(ExportWizard.Strings2.dny()) = ListComboBox.Text.Trim
            newRow(ExportWizard.Strings2.dob()) = SiteComboBox.Text.Trim
            listMappingTable.Rows.Add(newRow)
            listMappingTable.AcceptChanges()
        End If
        ' Both boxes are emptied after each save, ready for the next entry.
        ListComboBox.Text = ""
        SiteComboBox.Text = ""
        listMappingsChanged = True
        settingsChanged = True
        removeListMappingButton.Enabled = True
        clearListMappingsButton.Enabled = True
    End Sub

    Private Sub RemoveMapping(e As Object, h As EventArgs)
        Try
            If listMappingGrid.Rows.Count > 0 Then
                Dim row = listMappingGrid.SelectedRows(0)
                If row IsNot Nothing Then
                    ' The lookup uses the doa() cell as the primary key. Rows.Remove takes the row
                    ' out at once, unlike Delete. The flags are set only when a matching row was
                    ' found.
                    Dim dr = listMappingTable.Rows.Find(row.Cells(ExportWizard.Strings2.doa()).Value)
                    If dr IsNot Nothing Then
                        listMappingTable.Rows.Remove(dr)
                        listMappingTable.AcceptChanges()
                        listMappingsChanged = True
                        settingsChanged = True
                    End If
                End If
            End If
        Catch exc As Exception
            LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.dpu(), ExportWizard.Strings2.hym(), exc.Message)
        Finally
            ' Sets the button states from the grid's row count whether or not the removal
            ' succeeded.
            clearListMappingsButton.Enabled = (listMappingGrid.Rows.Count > 0)
            removeListMappingButton.Enabled = (listMappingGrid.Rows.Count > 0)
        End Try
    End Sub

    Private Sub ClearMappings(e As Object, h As EventArgs)
        Try
            ' The change flags are set in Finally even if the clear fails. The remove and clear
            ' buttons are not touched here.
            listMappingTable.Rows.Clear()
            listMappingTable.AcceptChanges()
        Catch exc As Exception
            LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.fcs(), ExportWizard.Strings2.hyl(), exc.Message)
        Finally
            listMappingsChanged = True
            settingsChanged = True
        End Try
    End Sub

    Private Sub BeginEditMapping(e As Object, h As EventArgs)
        If listMappingGrid.SelectedRows.Count > 0 Then
            ' Selects the combo entries whose text matches the row's cells exactly.
            ' FindStringExact returns -1 when there is no match, and setting SelectedIndex to -1
            ' clears the selection.
            saveListMappingButton.Text = ExportWizard.Strings2.hyk()
            Dim row = listMappingGrid.SelectedRows(0)
            Dim ind As Integer = ListComboBox.FindStringExact(row.Cells(ExportWizard.Strings2.doa()).Value)
            ListComboBox.SelectedIndex = ind
            Dim indi As Integer = SiteComboBox.FindStringExact(row.Cells(ExportWizard.Strings2.doc()).Value)
            SiteComboBox.SelectedIndex = indi
        End If
    End Sub

    Private Function InitializeReport() As Boolean
        ' Returns True only after the new builder is assigned. If construction throws, the error
        ' is logged and False is returned.
        Dim bu As Boolean = False
        Try
            reportBuilder = New Text.StringBuilder()
            bu = True
        Catch exc As Exception
            LogManager.GetLogger().WriteToLog(ExportWizard.Strings2.jow(), ExportWizard.Strings2.hwx(), exc.Message)
        End Try
        Return bu
    End Function

    Private Sub BuildReportText()
        ' Must follow InitializeReport, or reportBuilder may be Nothing or may still hold an
        ' earlier report. The fixed lines are appended in this order, one per line.
        reportBuilder.AppendLine(ExportWizard.Strings2.hwl())

        reportBuilder.AppendLine(ExportWizard.Strings2.hwm())
        reportBuilder.AppendLine(ExportWizard.Strings2.hwn())
        reportBuilder.AppendLine(ExportWizard.Strings2.µª())
        reportBuilder.AppendLine(ExportWizard.Strings2.hwo())
        reportBuilder.AppendLine(ExportWizard.Strings2.hwp())
        reportBuilder.AppendLine(ExportWizard.Strings2.hwq())
        reportBuilder.AppendLine(ExportWizard.Strings2.hwr())
        reportBuilder.AppendLine(ExportWizard.Strings2.hws())
        reportBuilder.AppendLine(ExportWizard.Strings2.hwt())
        reportBuilder.AppendLine(ExportWizard.Strings2.hwu())
        reportBuilder.AppendLine(ExportWizard.Strings2.µµ())
        reportBuilder.AppendLine(ExportWizard.Strings2.hwv())
        reportBuilder.AppendLine(ExportWizard.Strings2.hww())
    End Sub

End Class
End Namespace
