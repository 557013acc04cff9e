' A dialog that edits the custom managed property names and types held in a SearchRules object.
' When shown, it fills the grid from the settings' CustomProperties, skipping entries with empty
' names. The Add button checks the typed name against the default column list and the existing
' grid rows, then either adds a new row or updates the type of the matching row. The OK button
' clears the list returned by CustomProperties and refills it from every grid row, so the grid
' contents replace what was stored. Most handlers write exceptions to the error log instead of
' raising them.
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.SharePoint.Remoting.UI
Public Class AddManagedPropertiesDialog

#Region " Private Variables "

    ''' <summary>
    ''' Set by the constructor; supplies the initial rows on Shown and receives the saved rows on
    ''' OK.
    ''' </summary>
    Private propertySettings As SearchRules
    ''' <summary>
    ''' Replaced by the DefaultColumns setter; while it stays empty, no name is rejected as a
    ''' default column.
    ''' </summary>
    Private defaultColumnList As New List(Of String)
    Private ManagedPropertiesList As New List(Of ManagedProperties)
    ''' <summary>
    ''' The SharePoint2003 default is always overwritten by the constructor.
    ''' </summary>
    Private webVersion As SPVersionFamily = SPVersionFamily.SharePoint2003
#End Region

#Region " Constructor "

    Public Sub New(ByVal settings As SearchRules, ByVal webVersion As SPVersionFamily)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        propertySettings = settings
        Me.webVersion = webVersion

    End Sub

#End Region

#Region " To check for default columns already exists "

    ''' <summary>
    ''' Returns True when the trimmed field name equals a default column name, ignoring case under
    ''' the invariant culture, so " title " matches "Title". The check only runs when webVersion is
    ''' at or below SharePoint2007 in the enum order; for later versions the result is always False.
    ''' </summary>
    Public Function CheckForDefaultColumnAlreadyExist() As Boolean
        Try
            If Me.webVersion <= SPVersionFamily.SharePoint2007 Then
                If Me.defaultColumnList.Count > 0 Then
                    For Each listValue As String In Me.defaultColumnList
                        If String.Compare(listValue, FieldNameTextBox.Text.Trim(), StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            Return True
                        End If
                    Next listValue
                Else
                    Return False
                End If
            End If
            Return False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Add Managed Properties Dialog", "CheckDefaultColumnAlreadyExist", ex.Message)
            Return False
        End Try
    End Function

#End Region

#Region " Check for the already existing Column or not "

    ''' <summary>
    ''' Compares the first cell of each row using case-sensitive Equals, so "Title" and "title"
    ''' count as different names. A row whose first cell is Nothing raises an exception, which is
    ''' logged and gives False.
    ''' </summary>
    Public Function CheckColumnAlreadyExist(ByVal columnName As String, ByVal gridView As DataGridView) As Boolean
        Try
            For loopVar As Integer = 0 To gridView.Rows.Count - 1
                If gridView.Item(0, loopVar).Value.Equals(columnName) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Add Managed Properties Dialog", "CheckColumnAlreadyExist", ex.Message)
            Return False
        End Try
    End Function

#End Region

#Region " Set for the already existing Column or not "

    ''' <summary>
    ''' Writes the combo box type into the second cell of the first row whose name equals the
    ''' trimmed field name; nothing changes if no row matches.
    ''' </summary>
    Public Sub AppendColumnValue(ByVal gridView As DataGridView)
        For loopVar As Integer = 0 To gridView.Rows.Count - 1
            If gridView.Item(0, loopVar).Value.Equals(Me.FieldNameTextBox.Text.Trim()) Then
                gridView.Item(1, loopVar).Value = Me.FieldTypeComboBox.Text
                Exit Sub
            End If
        Next
    End Sub

#End Region

#Region " Remove the selected Column "

    Private Sub RemoveSelectedColumn(ByVal gridView As DataGridView)
        Dim currentRow As DataGridViewRow = gridView.CurrentRow
        If currentRow IsNot Nothing Then
            Dim rowIndex As Integer = currentRow.Index
            gridView.Rows.RemoveAt(rowIndex)
            ' Finds the index of the last remaining row, or -1 when the grid is now empty.
            Dim lastRowIndex As Integer = gridView.Rows.GetLastRow(DataGridViewElementStates.None)

            ' Only removal of the final row moves the selection: with 3 rows, removing index 2
            ' leaves last index 1, and 2 > 1 selects row 1. Removing index 1 leaves last index 1,
            ' so no row is selected explicitly.
            If ((lastRowIndex <> -1) AndAlso (rowIndex > lastRowIndex)) And (lastRowIndex < gridView.Rows.Count) Then
                gridView.Rows.Item(lastRowIndex).Selected = True
            End If
        End If
    End Sub

#End Region

#Region " Add Column in GridView "

    Private Sub AddColumnAction(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click
        Dim isColumnExist As Boolean = False
        Dim message As String = "The specified managed property already exists in the list. Please specify unique name other than default properties."
        Try
            ' A whitespace-only name is rejected here even though the TextChanged handler enables
            ' the Add button for it.
            If Not String.IsNullOrEmpty(Me.FieldNameTextBox.Text.Trim()) Then
                If Not CheckForDefaultColumnAlreadyExist() Then
                    isColumnExist = CheckColumnAlreadyExist(Me.FieldNameTextBox.Text.Trim(), Me.gridView)
                    If Not isColumnExist Then
                        ' The row stores the name as typed, without trimming, although both
                        ' duplicate checks compare against the trimmed text.
                        Me.gridView.Rows.Add(FieldNameTextBox.Text, FieldTypeComboBox.Text)
                        Me.FieldNameTextBox.Text = ""
                        ' Resets the type to "Text", the same default that is set when the dialog
                        ' is shown.
                        Me.FieldTypeComboBox.Text = "Text"
                        If Me.gridView.Rows.Count > 0 Then
                            ' Uses the same 18-pixel row height that InitializeGridOption applies
                            ' to loaded rows.
                            Me.gridView.Rows(Me.gridView.Rows.Count - 1).Height = 18
                        End If
                    Else
                        ' The name is already in the grid, so only its type is replaced and no row
                        ' is added.
                        AppendColumnValue(Me.gridView)
                    End If
                    Me.RemoveButton.Enabled = Me.gridView.Rows.Count > 0
                    Me.FieldNameTextBox.Text = ""
                Else
                    Me.FieldNameTextBox.Text = ""
                    MessageBox.Show(message, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Else
                MessageBox.Show("Please enter valid name", ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Me.FieldNameTextBox.Focus()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Add Managed Properties Dialog", "AddButton_Click", ex.Message)
        End Try
    End Sub

#End Region

#Region " Remove Action call "

    Private Sub RemoveColumnAction(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveButton.Click
        RemoveSelectedColumn(Me.gridView)
        Me.RemoveButton.Enabled = Me.gridView.Rows.Count > 0
    End Sub

#End Region

#Region " Initialize Grid Height Method "

    ''' <summary>
    ''' Form Load fires before Shown, so the rows that LoadAction adds are sized by its direct call
    ''' to this method, not by the Load event.
    ''' </summary>
    Private Sub InitializeGridOption(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If Me.gridView.Rows.Count > 0 Then
            For loopVariable As Int32 = 0 To Me.gridView.Rows.Count - 1
                Me.gridView.Rows(loopVariable).Height = 18
            Next
        End If
    End Sub


#End Region

#Region " Load Action "

    Private Sub LoadAction(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Me.FieldTypeComboBox.Text = "Text"
        Try
            For Each managedProperty As ManagedProperties In propertySettings.CustomProperties
                If Not String.IsNullOrEmpty(managedProperty.PropertyName) Then
                    Me.gridView.Rows.Add(managedProperty.PropertyName, managedProperty.PropertyType)
                End If
            Next
            InitializeGridOption(Me, EventArgs.Empty)
            Me.gridView.Refresh()
            Me.RemoveButton.Enabled = Me.gridView.Rows.Count > 0
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Add Managed Properties Dialog", "Load Fields", ex.Message)
        End Try

    End Sub

#End Region

#Region " Save Action "

    Private Sub SaveAction(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        Dim VariableRowIndex As Integer = 0
        Try
            VariableRowIndex = 0
            ' The list taken from the settings is cleared and then refilled in grid order, one
            ' entry per grid row.
            Me.ManagedPropertiesList = propertySettings.CustomProperties
            Me.ManagedPropertiesList.Clear()
            For VariableRowIndex = 0 To Me.gridView.Rows.Count - 1
                Me.ManagedPropertiesList.Add(New ManagedProperties(CStr(gridView.Rows(VariableRowIndex).Cells(0).Value), CStr(gridView.Rows(VariableRowIndex).Cells(1).Value)))
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog("Add Managed Properties Dialog", "Save", ex.Message)
        End Try
    End Sub

#End Region

#Region " Field Name TextChanged event "

    Private Sub FieldNameTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FieldNameTextBox.TextChanged
        ' Any non-empty text enables the button, including text made only of spaces.
        AddButton.Enabled = FieldNameTextBox.Text <> ""
    End Sub

#End Region

#Region " DefaultColumns List set"

    ''' <summary>
    ''' Write-only; the list passed in is stored as given and is read by
    ''' CheckForDefaultColumnAlreadyExist.
    ''' </summary>
    Public WriteOnly Property DefaultColumns() As List(Of String)
        Set(ByVal Value As List(Of String))
            Me.defaultColumnList = Value
        End Set
    End Property

#End Region

End Class
End Namespace
