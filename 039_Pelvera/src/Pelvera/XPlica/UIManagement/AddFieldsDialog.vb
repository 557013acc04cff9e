' Lets the user edit a task's custom fields as name/type rows in a grid. When the dialog is shown,
' the grid is filled from the settings' field collection. Add appends a new row, or changes the
' type of a row whose name is already in the grid. Names that match the list set through
' DefaultColumns are refused. OK clears the settings' collection and rebuilds it from the grid
' rows, in grid order.
Imports System.Windows.Forms
Imports Pelvera.Windows.Application.Logging
Imports Pelvera.XPlica.Exporting.Model

Namespace Pelvera.XPlica.UIManagement
Public Class AddFieldsDialog

#Region "Member Variables"
    ''' <summary>
    ''' Set by the constructor. Its FieldNameCollection is read to fill the grid on Shown and
    ''' rewritten on OK.
    ''' </summary>
    Private _taskSettings As Pelvera.XPlica.Exporting.Model.TaskSettings
    Private _fieldNameCollection As List(Of FieldNameCollection)
    ''' <summary>
    ''' Starts empty, so CheckForDefaultColumnAlreadyExist finds no match until DefaultColumns
    ''' assigns a list.
    ''' </summary>
    Private _defaultProperties As New List(Of String)()
#End Region


#Region "Constructors"
    Public Sub New(ByVal settings As TaskSettings)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        _taskSettings = settings
    End Sub
#End Region

#Region "Public Methods"
    Public Function CheckForDefaultColumnAlreadyExist() As Boolean
        Dim isExist As Boolean = False
        Try
            For Each defaultColumnValue As String In _defaultProperties
                ' Only the text box value is trimmed, and the comparison ignores case, so typing "
                ' Total " matches a default entry "total".
                If String.Compare(defaultColumnValue, Me.FieldNameTextBox.Text.Trim(), StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    isExist = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Logs the failure and returns the flag as it stood, which is False unless a match was
            ' already found.
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "CheckForDefaultColumnAlreadyExist in AddFieldsDialog.vb", ex.Message)
        End Try
        Return isExist
    End Function

    Public Function CheckColumnAlreadyExist(ByVal columnName As String, ByVal gridView As DataGridView) As Boolean
        Try
            For rowIndex As Integer = 0 To gridView.Rows.Count - 1
                ' This comparison is exact and case-sensitive, unlike the default-name check, so
                ' "Total" and "total" count as different rows. If a name cell holds no value,
                ' Equals throws and the catch returns False, so the name is treated as new.
                If (gridView.Item(0, rowIndex).Value.Equals(columnName)) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "CheckColumnAlreadyExist(GridView,string) in AddFieldsDialog.vb", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Changes only the type of the first row whose name equals the trimmed text box value; the
    ''' name cell keeps its text.
    ''' </summary>
    Public Function AppendColumnValue(ByVal gridView As DataGridView)
        For rowIndex As Integer = 0 To gridView.Rows.Count - 1
            ' Uses the same exact match as CheckColumnAlreadyExist, so it updates the row that
            ' check reported. Exceptions here reach the caller's Try.
            If (gridView.Item(0, rowIndex).Value.Equals(FieldNameTextBox.Text.Trim())) Then
                gridView.Item(1, rowIndex).Value = FieldTypeComboBox.Text
                Exit For
            End If
        Next
    End Function
#End Region

#Region "Gridview operations"

    Private Sub RemoveItem(ByVal gridView As DataGridView)
        Dim currentRowIndex As Integer
        Dim currentRowCount As Integer

        Dim dataGridRow As DataGridViewRow = gridView.CurrentRow


        If dataGridRow Is Nothing Then
            Exit Sub

        End If


        ' The index is kept so the selection can be moved after the removal.
        currentRowIndex = dataGridRow.Index()
        gridView.Rows.RemoveAt(currentRowIndex)

        ' This is the index of the new last row, or -1 when the grid is now empty.
        currentRowCount = gridView.Rows.GetLastRow(DataGridViewElementStates.None)

        ' Moves the selection only when the removed row was past the new end. With 3 rows,
        ' removing index 2 leaves a last index of 1, and 2 > 1, so row 1 is selected. Removing
        ' index 0 changes nothing.
        If (currentRowCount <> -1) AndAlso (currentRowIndex > currentRowCount) And (currentRowCount < gridView.Rows.Count()) Then
            gridView.Rows.Item(currentRowCount).Selected = True
        End If
    End Sub
#End Region

#Region "Control Events"

    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click
        Dim columnAlreadyExists As String = ":_ Column name already exists. Select the Column name to add and edit the type. Then click Add."

        Try
            ' A blank or whitespace-only name shows a prompt and leaves the grid unchanged.
            If String.IsNullOrEmpty(FieldNameTextBox.Text.Trim()) = False Then
                If CheckForDefaultColumnAlreadyExist() = False Then
                    If CheckColumnAlreadyExist(FieldNameTextBox.Text.Trim(), gridView) = False Then
                        gridView.Rows.Add(FieldNameTextBox.Text.Trim(), FieldTypeComboBox.Text)
                        FieldNameTextBox.Text = ""
                        ' Resets the type to the same default that Shown sets.
                        FieldTypeComboBox.Text = "System.String"
                        If gridView.Rows.Count > 0 Then
                            gridView.Rows(gridView.Rows.Count - 1).Height = 18
                        End If
                    Else
                        AppendColumnValue(gridView)
                    End If
                    RemoveButton.Enabled = gridView.Rows.Count > 0
                    ' Clears the name on both the add and update paths, which disables AddButton
                    ' through TextChanged.
                    FieldNameTextBox.Text = ""

                Else
                    ' A default-column match only clears the text and warns; no row is added or
                    ' changed.
                    FieldNameTextBox.Text = ""
                    MessageBox.Show(columnAlreadyExists, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                End If
            Else
                MessageBox.Show(":_ Enter Field name  to add and edit the type. Then click Add.", ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                FieldNameTextBox.Focus()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "AddButton_Click", ex.Message)
        End Try

    End Sub 'AddButton_Click

    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveButton.Click
        RemoveItem(gridView)
        RemoveButton.Enabled = gridView.Rows.Count > 0
    End Sub 'RemoveButton_Click
#End Region

#Region "Form Events"

    Private Sub AddFieldsDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If gridView.Rows.Count > 0 Then
            For row As Integer = 0 To gridView.Rows.Count - 1
                ' Gives rows present at load the same 18-pixel height that AddButton_Click applies
                ' to rows it appends.
                gridView.Rows(row).Height = 18
            Next
        End If
    End Sub 'AddFieldsDialog_Load

    Private Sub AddFieldsDialog_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        FieldTypeComboBox.Text = "System.String"
        Try
            For Each item As FieldNameCollection In _taskSettings.FieldNameCollection
                If (Not String.IsNullOrEmpty(item.DisplayName)) Then
                    ' Entries with an empty display name are skipped, so the collection that OK
                    ' writes back no longer contains them.
                    gridView.Rows.Add(item.DisplayName, item.FieldType)
                End If
            Next item
            gridView.Refresh()
            RemoveButton.Enabled = Me.gridView.Rows.Count > 0
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "AddFieldsDialog_Shown", ex.Message)
        End Try
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        Try
            Dim currentRowIndex As Integer = 0
            _fieldNameCollection = _taskSettings.FieldNameCollection
            ' Clearing before refilling makes the grid the only source. If a row fails partway,
            ' the log gets the error and the collection stays partly rebuilt.
            _fieldNameCollection.Clear()
            For currentRowIndex = 0 To gridView.Rows.Count - 1
                _fieldNameCollection.Add(New FieldNameCollection(CStr(gridView.Rows(currentRowIndex).Cells(0).Value), CStr(gridView.Rows(currentRowIndex).Cells(1).Value)))
            Next currentRowIndex
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(Me.Name, "OKButton_Click", ex.Message)
        End Try
    End Sub 'OKButton_Click
#End Region


    Private Sub FieldNameTextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FieldNameTextBox.TextChanged
        ' Compares the raw text with "", so whitespace-only text enables Add, and AddButton_Click
        ' then rejects it.
        AddButton.Enabled = ("" <> FieldNameTextBox.Text)
    End Sub

#Region "Public Properties"
    Public WriteOnly Property DefaultColumns() As List(Of String)
        Set(ByVal value As List(Of String))
            ' Replaces the list reference used by CheckForDefaultColumnAlreadyExist, so it should
            ' be set before the user clicks Add.
            _defaultProperties = value
        End Set
    End Property
#End Region


End Class

End Namespace
