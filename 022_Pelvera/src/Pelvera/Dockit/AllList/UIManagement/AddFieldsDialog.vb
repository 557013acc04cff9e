' Edits the field names and types held in the task settings through a two-column grid of name and
' type. When shown, the dialog fills the grid from the settings' field collection. Add inserts a
' new name or, if the name is already listed regardless of case, updates that row's type. Remove
' deletes the current row, and OK clears the settings' collection and rebuilds it from the grid
' rows in order. Errors go to the error log rather than to the user.
Imports Pelvera.Dockit.AllList.Updating.Model
Imports Pelvera.Windows.Application.Logging
Namespace Pelvera.Dockit.AllList.UIManagement
Public Class AddFieldsDialog
    ''' <summary>
    ''' Settings whose FieldNameCollection is read when the dialog is shown and rewritten on OK.
    ''' </summary>
    Dim _taskSettings As TaskSettings
    Private _fieldNameCollection As List(Of FieldNameCollection)

    Public Sub New(ByVal settings As TaskSettings)
        InitializeComponent()
        _taskSettings = settings
    End Sub

    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        ' Empty text does nothing; otherwise the trimmed name either becomes a new row or selects
        ' the existing row whose type is updated.
        If Not String.IsNullOrEmpty(FieldNameTextBox.Text) Then
            If Not CheckColumnAlreadyExist(FieldNameTextBox.Text.Trim, gridView) Then
                gridView.Rows.Add(FieldNameTextBox.Text.Trim, FieldTypeComboBox.Text)
                FieldNameTextBox.Text = String.Empty
                FieldTypeComboBox.Text = "Single Line Text"
                'Resorting for Delete row issue in datagridview
                If gridView.Rows.Count > 0 Then
                    ' Rows are kept at height 18 here and in the Load handler so new rows match
                    ' the others.
                    gridView.Rows(gridView.Rows.Count - 1).Height = 18
                End If
            Else
                AppendColumnValue(gridView)
            End If
            ' Remove stays enabled only while at least one row is present.
            RemoveButton.Enabled = (gridView.Rows.Count > 0)
            FieldNameTextBox.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Compares the first grid column with the name case-insensitively, so "Title" matches a row
    ''' holding "TITLE". If reading a cell throws, for instance when it has no value, the error is
    ''' logged and False is returned, so the name is treated as new.
    ''' </summary>
    Public Function CheckColumnAlreadyExist(ByVal columnName As String, ByVal gridView As DataGridView) As Boolean
        Try
            For intAddedColumn As Integer = 0 To gridView.Rows.Count - 1
                If CStr(gridView.Item(0, intAddedColumn).Value.ToString().ToLower()) = columnName.ToLower() Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ' Log exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AddFieldsDialog", "CheckColumnAlreadyExist", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Overwrites the type of only the first row whose name matches the text box
    ''' case-insensitively, using the combo box text.
    ''' </summary>
    Public Function AppendColumnValue(ByVal gridView As DataGridView)
        For intAddedColumn As Integer = 0 To gridView.Rows.Count - 1
            If CStr(gridView.Item(0, intAddedColumn).Value.ToString().ToLower()) = FieldNameTextBox.Text.Trim.ToLower() Then
                gridView.Item(1, intAddedColumn).Value = FieldTypeComboBox.Text.Trim()
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Removes the current row, then selects the new last row when the removed row was at the end.
    ''' With three rows, removing index 2 leaves last index 1, and 2 &gt; 1 selects row 1. Nothing
    ''' happens when no row is current.
    ''' </summary>
    Private Sub RemoveItem(ByVal gridView As DataGridView)
        Dim selectedRow As DataGridViewRow = gridView.CurrentRow
        Dim rowIndex As Integer
        If selectedRow IsNot Nothing Then
            rowIndex = selectedRow.Index
            gridView.Rows.RemoveAt(rowIndex)

            'reset the selected row to nothing
            Dim lastRowIndex As Integer = gridView.Rows.GetLastRow(DataGridViewElementStates.None)

            If lastRowIndex <> -1 AndAlso _
               rowIndex > lastRowIndex And _
               lastRowIndex < gridView.Rows.Count Then
                gridView.Rows.Item(lastRowIndex).Selected = True
            End If
        End If
    End Sub

    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        RemoveItem(gridView)
        RemoveButton.Enabled = (gridView.Rows.Count > 0)
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub AddFieldsDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If gridView.Rows.Count > 0 Then
            For intCount As Integer = 0 To gridView.Rows.Count - 1
                gridView.Rows(intCount).Height = 18
            Next
        End If
    End Sub

    Private Sub AddFieldsDialog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        'set Default to Single Line Text
        FieldTypeComboBox.Text = "Single Line Text"
        Try
            For Each fieldNameCollect As FieldNameCollection In _taskSettings.FieldNameCollection
                ' Entries with an empty display name are not shown, so they are dropped from the
                ' settings if OK is clicked afterwards.
                If Not String.IsNullOrEmpty(fieldNameCollect.DisplayName) Then
                    gridView.Rows.Add(fieldNameCollect.DisplayName, fieldNameCollect.FieldType)
                End If
            Next
            gridView.Refresh()
            RemoveButton.Enabled = (gridView.Rows.Count > 0)
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("FieldsConfigurationForm", "FieldsConfigurationForm_Load", ex.Message)
        End Try
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Try
            Dim rowIndex As Integer = 0
            ' The settings' collection is cleared and refilled in grid order, so the grid becomes
            ' the new field list. If a row fails, the rows added before it stay and the error is
            ' logged.
            _fieldNameCollection = _taskSettings.FieldNameCollection
            _fieldNameCollection.Clear()
            For rowIndex = 0 To gridView.Rows.Count - 1
                Dim fieldNameCollect As FieldNameCollection = New FieldNameCollection(CStr(gridView.Rows(rowIndex).Cells(0).Value), CStr(gridView.Rows(rowIndex).Cells(1).Value))
                _fieldNameCollection.Add(fieldNameCollect)
            Next
        Catch ex As Exception
            ' Log exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("AddFieldsDialog", "OKButton_Click", ex.Message)
        End Try
    End Sub

    Private Sub FieldNameTextBox_TextChanged(sender As Object, e As EventArgs) Handles FieldNameTextBox.TextChanged
        ' Add is enabled only while the box holds text, and clearing the box after an add disables
        ' it again.
        AddButton.Enabled = If("" <> FieldNameTextBox.Text, True, False)
    End Sub
End Class
End Namespace
