' Lets the user edit the field names and types held by a caller-supplied TaskSettings. Shown fills
' the grid from FieldNameCollection(). Add and Remove then edit the grid rows, and OK empties that
' collection and refills it from the grid in row order. Names are compared case-insensitively, so
' adding a name that already exists changes its type instead of adding a second row. Errors while
' loading, matching or saving are written to the error log instead of being raised.
Imports Pelvera.DocKIT.AllList
Imports Pelvera.DocKIT.AllList.Updating
Imports Pelvera.DocKIT.AllList.Updating.Model
Imports Pelvera.Windows.Application.Logging
Imports System.Windows.Forms.DataGridViewColumn
Imports System.Windows.Forms.DataGridView
Imports System.Windows.Forms.DataGridViewRowCollection
Imports System.Windows.Forms
Imports System.Windows.Forms.DataGridViewCellStyle
Imports AllListUpdatingWizard
Namespace BdcRecordLookup
Public Class FieldNameEditorDialog
    ''' <summary>
    ''' The settings are read when the form is shown and written when OK is clicked.
    ''' </summary>
    Private taskItemSource As TaskSettings

    Public Sub New(ByVal taskItemSource As TaskSettings)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.taskItemSource = taskItemSource
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Dim result As Boolean = False
        ' The name is trimmed before use. For example, typing " Title " when "title" is already
        ' listed updates that row's type and adds no row.
        If String.IsNullOrEmpty(Me.FieldNameTextBox.Text) = False Then
            result = FieldExists(Me.FieldNameTextBox.Text.Trim(), Me.gridView)
            If result = False Then
                Me.gridView.Rows.Add(Me.FieldNameTextBox.Text.Trim(), Me.FieldTypeComboBox.Text)
                FieldNameTextBox.Text = ""
                FieldTypeComboBox.Text = ResourceStrings.μ()
                If Me.gridView.Rows.Count > 0 Then
                    ' Gives the new row the same 18-pixel height that Load applies to the existing
                    ' rows.
                    Me.gridView.Rows(Me.gridView.Rows.Count - 1).Height = 18
                End If
            Else
                UpdateExistingFieldType(Me.gridView)
            End If
            RemoveButton.Enabled = Me.gridView.Rows.Count > 0
            ' Cleared in both branches, which also disables AddButton through the TextChanged
            ' handler.
            Me.FieldNameTextBox.Text = ""
        End If
    End Sub

    Public Function FieldExists(ByVal fieldName As String, ByVal gridView As DataGridView) As Boolean
        Dim result As Boolean
        Try
            For i As Integer = 0 To gridView.Rows.Count - 1
                ' Returns on the first match. If a cell in column 0 holds Nothing, ToString
                ' throws; the catch logs it and the field is reported as not existing.
                If gridView(0, i).Value.ToString().ToLower() = fieldName.ToLower() Then
                    result = True
                    Return result
                End If
            Next
            result = False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dqb(), ResourceStrings.djk(), ex.Message())
            result = False
        End Try
        Return result
    End Function

    Public Function UpdateExistingFieldType(ByVal gridView As DataGridView)
        For i As Integer = 0 To gridView.Rows.Count - 1
            ' Matches against the current text box, so it must run before AddButton_Click clears
            ' it. Only the first matching row is changed.
            If gridView(0, i).Value.ToString().ToLower() = FieldNameTextBox.Text.Trim().ToLower() Then
                gridView(1, i).Value = FieldTypeComboBox.Text.Trim()
                Exit For
            End If
        Next
    End Function
    Private Sub DeleteSelectedRows(ByVal gridView As DataGridView)
        Dim currentRow As DataGridViewRow = gridView.CurrentRow

        If currentRow IsNot Nothing Then
            ' The index is kept so it can be compared with the new last row after removal.
            Dim rowIndex As Integer = currentRow.Index

            gridView.Rows.RemoveAt(rowIndex)


            ' Gives the index of the last row that remains, or -1 when the grid is now empty.
            Dim lastRow As Integer = gridView.Rows.GetLastRow(DataGridViewElementStates.None)

            ' Reselects only when the deleted row was the last one. For example, with three rows,
            ' deleting index 2 leaves lastRow 1, and since 2 > 1 row 1 is selected.
            Dim setSelectedRows As Boolean = (lastRow <> -1) AndAlso (rowIndex > lastRow)

            If (setSelectedRows) And (lastRow < gridView.Rows.Count) Then
                gridView.Rows(lastRow).Selected = True
            End If
        End If
    End Sub
    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        DeleteSelectedRows(Me.gridView)
        RemoveButton.Enabled = Me.gridView.Rows.Count > 0
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub FieldEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If gridView.Rows.Count > 0 Then
            For i As Integer = 0 To gridView.Rows.Count - 1
                gridView.Rows(i).Height = 18
            Next
        End If
    End Sub

    Private Sub FieldEditor_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Shows the same default type that AddButton_Click restores after each add.
        Me.FieldTypeComboBox.Text = ResourceStrings.μ()
        Try
            For Each item As FieldNameCollection In Me.taskItemSource.FieldNameCollection()
                If String.IsNullOrEmpty(item.DisplayName) = False Then
                    ' Entries with an empty DisplayName are not shown. Because OK rebuilds the
                    ' collection from the grid, those entries are dropped on save.
                    Me.gridView.Rows.Add(item.DisplayName, item.FieldType)
                End If
            Next
            Me.gridView.Refresh()
            RemoveButton.Enabled = Me.gridView.Rows.Count > 0
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dqc(), ResourceStrings.dqd(), ex.Message())
        End Try
    End Sub
    Private fieldCollection As List(Of FieldNameCollection)
    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Try
            Dim i As Integer = 0
            fieldCollection = Me.taskItemSource.FieldNameCollection()
            ' The list is emptied and then refilled from the grid, so afterwards its order matches
            ' the grid's row order.
            fieldCollection.Clear()
            For i = 0 To Me.gridView.Rows.Count - 1
                fieldCollection.Add(New FieldNameCollection(CStr(Me.gridView.Rows(i).Cells(0).Value()), CStr(Me.gridView.Rows(i).Cells(1).Value())))
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(ResourceStrings.dqb(), ResourceStrings.blq(), ex.Message())
        End Try

    End Sub

    Private Sub FieldNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldNameTextBox.TextChanged
        ' Add stays disabled while the name box is empty.
        Me.AddButton.Enabled = ("" <> Me.FieldNameTextBox.Text)
    End Sub
End Class
End Namespace
