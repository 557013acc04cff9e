' Lets the user edit a list of field names and types in a grid and writes the result back into the
' TaskSettings passed to the constructor. The IsArrage flag picks the target:
' MetadataPropertyCollection with a fixed four-type combo when True, otherwise
' FieldNameCollection. Shown fills the grid from that collection. Add checks the typed name
' against the DefaultColumns list and then against existing rows, either appending a row or
' changing the type of the matching row. Remove deletes the current row, and OK clears the chosen
' collection and rebuilds it from the grid rows in order.
Imports Pelvera.SPListX.Exporting
Imports Pelvera.SPListX.Exporting.Model
Imports Pelvera.SPListX
Imports Pelvera.SPListX.Common
Imports Logging.ErrorLogger

Namespace App.ImportOptions
Public Class FieldMappingForm

#Region "Variable Declaration"

    ''' <summary>
    ''' Settings object owned by the caller; OK edits its collections in place rather than copying
    ''' them.
    ''' </summary>
    Dim _TaskSetting As TaskSettings
    Dim _FieldNameCollection As List(Of FieldNameCollection)
    Dim _MetadataPropertyCollection As List(Of MetadataPropertyCollection)
    ''' <summary>
    ''' Fixed at construction and read by Shown, Add and OK, so all three always work on the same
    ''' collection.
    ''' </summary>
    Dim _IsArrage As Boolean
    ''' <summary>
    ''' Stays empty unless DefaultColumns is set, in which case Add never rejects a name as a
    ''' default column.
    ''' </summary>
    Dim _DefaultColumns As New List(Of String)
#End Region

#Region "Constructor"

    Public Sub New(ByVal TaskSetting As TaskSettings, Optional ByVal IsArrage As Boolean = False)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        _TaskSetting = TaskSetting
        _IsArrage = IsArrage
    End Sub

#End Region

#Region "Form Events"

    ''' <summary>
    ''' This button click event will add item to the grid
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Dim _ErrMsg As String
        Dim _IsItemExists As Boolean = False
        _ErrMsg = "The name must be unique within a list MetaData List."
        ' Only the warning text differs between modes; the validation is the same.
        If _IsArrage Then
            _ErrMsg = "The name must be unique within a list MetaData Arrange List."
        End If
        Try
            If Not String.IsNullOrEmpty(FieldNameTextBox.Text.Trim) Then
                ' The default-column check runs first, so a reserved name is refused and cleared
                ' even when it is not yet in the grid.
                If Not ContainsDefaultColumn() Then
                    ' The grid lookup uses exact, case-sensitive Equals, unlike the
                    ' case-insensitive default-column check: with "Title" in the grid, typing
                    ' "title" adds a second row.
                    _IsItemExists = ExistsInGrid(FieldNameTextBox.Text.Trim, gridView)
                    If Not _IsItemExists Then
                        gridView.Rows.Add(FieldNameTextBox.Text.Trim, FieldTypeComboBox.Text)
                        FieldNameTextBox.Text = ""
                        FieldTypeComboBox.Text = "Text"
                        If gridView.Rows.Count > 0 Then
                            ' New rows get the same 18-pixel height that Load applies to existing
                            ' rows.
                            gridView.Rows(gridView.Rows.Count - 1).Height = 18
                        End If
                    Else
                        ' A repeated name is not added again; instead the type from the combo
                        ' overwrites that row's type.
                        UpdateExistingRow(gridView)
                    End If
                    RemoveButton.Enabled = (gridView.Rows.Count > 0)
                    FieldNameTextBox.Text = ""
                Else
                    FieldNameTextBox.Text = ""
                    MessageBox.Show(_ErrMsg, "SPList X", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            Else
                MessageBox.Show("Enter the name.", "SPList X", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                FieldNameTextBox.Focus()
            End If
        Catch ex As Exception
            logger.WriteToLog(Me.Name, TRACE_ERROR, ex.Message)
        End Try
    End Sub
    Public Function ContainsDefaultColumn() As Boolean
        Dim _DefColName As String
        Dim _isColumnsExists As Boolean = False
        Try
            For Each _DefColName In _DefaultColumns
                ' The loop does not stop at the first hit; the result is True if any default name
                ' matches, ignoring case and surrounding spaces.
                If String.Compare(_DefColName, FieldNameTextBox.Text.Trim, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    _isColumnsExists = True
                End If
            Next
        Catch ex As Exception
            logger.WriteToLog(Me.Name, TRACE_ERROR, ex.Message)
        End Try
        Return _isColumnsExists
    End Function
    ''' <summary>
    ''' this function will check item already in gridview
    ''' </summary>
    ''' <param name="_NewFieldName"></param>
    ''' <param name="dgrdView"></param>
    ''' <returns>true if found else false</returns>
    ''' <remarks></remarks>
    Public Function ExistsInGrid(ByVal _NewFieldName As String, ByVal dgrdView As DataGridView) As Boolean
        Dim _RowIndex As Integer
        Try
            For _RowIndex = 0 To dgrdView.Rows.Count - 1
                ' Column 0 holds the field name. Any exception during the scan is logged and
                ' reported as not found, so Add then treats the name as new.
                If (dgrdView.Item(0, _RowIndex).Value.Equals(_NewFieldName)) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            logger.WriteToLog(Me.Name, TRACE_ERROR, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' this function will change item already in gridview
    ''' </summary>
    Public Function UpdateExistingRow(ByVal _dgrdView As DataGridView)
        Dim _RowIndex As Integer
        For _RowIndex = 0 To _dgrdView.Rows.Count - 1
            If (_dgrdView.Item(0, _RowIndex).Value.Equals(FieldNameTextBox.Text.Trim)) Then
                _dgrdView.Item(1, _RowIndex).Value = FieldTypeComboBox.Text
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' This function will remove item from grid
    ''' </summary>
    ''' <param name="gridView"></param>
    ''' <remarks></remarks>
    Private Sub RemoveItemFromGrid(ByVal gridView As DataGridView)

        ' With no current row there is nothing to remove and the selection is left alone.
        Dim selectedCurrentRow As DataGridViewRow = gridView.CurrentRow

        If selectedCurrentRow Is Nothing Then
            Exit Sub
        End If

        Dim SelectedRowIndex As Integer = selectedCurrentRow.Index
        gridView.Rows.RemoveAt(SelectedRowIndex)
        ' With the None filter this gives the index of the last remaining row, or -1 when the grid
        ' is now empty.
        Dim lastRow As Integer = gridView.Rows.GetLastRow(DataGridViewElementStates.None)
        ' True only when the removed row was the last one. Example: with 3 rows, removing index 2
        ' gives lastRow 1, 2 > 1, so row 1 becomes selected.
        Dim SelectionIsOutsideWorksheet As Boolean = ((lastRow <> -1) _
                   AndAlso (SelectedRowIndex > lastRow))

        If SelectionIsOutsideWorksheet _
           And lastRow < gridView.Rows.Count Then
            gridView.Rows(lastRow).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' This event will remove item from grid view
    ''' this event will call <RemoveItemFromGrid> method
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        ' The button is disabled once the grid is empty, so Remove is not offered with nothing to
        ' delete.
        RemoveItemFromGrid(gridView)
        RemoveButton.Enabled = (gridView.Rows.Count > 0)
    End Sub

    ''' <summary>
    ''' this button click will not specify as of now
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
    End Sub

    ''' <summary>
    ''' This event will set the height of the grid rows
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmMetadataList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Add size to the row
        Dim i As Integer
        ' Load fires before Shown, so this sizes only rows already present when the form loads,
        ' not those Shown adds.
        If gridView.Rows.Count > 0 Then
            For i = 0 To gridView.Rows.Count - 1
                gridView.Rows(i).Height = 18
            Next
        End If
    End Sub

    ''' <summary>
    ''' This event will bind the meta data task settings to the grid
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmMetadataList_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Puts the type back to Text before the grid is filled, matching the reset that Add
        ' performs.
        FieldTypeComboBox.Text = "Text"
        Try
            If _IsArrage Then
                For Each metadata As MetadataPropertyCollection In _TaskSetting.MetadataPropertyCollection
                    ' Entries with an empty display name are not shown, so they are dropped when
                    ' OK rebuilds the collection from the grid.
                    If Not String.IsNullOrEmpty(metadata.DisplayName) Then
                        gridView.Rows.Add(metadata.DisplayName, metadata.FieldType)
                    End If
                Next
                ' Only arrange mode replaces the combo's items with these four types; the other
                ' mode keeps whatever items the combo already has.
                FieldTypeComboBox.Items.Clear()
                FieldTypeComboBox.Items.Add("Text")
                FieldTypeComboBox.Items.Add("DateTime")
                FieldTypeComboBox.Items.Add("Int32")
                FieldTypeComboBox.Items.Add("Guid")
                FieldTypeComboBox.SelectedItem = "Text"
                Me.Text = "Metadata Arrange List"
            Else
                For Each metadata As FieldNameCollection In _TaskSetting.FieldNameCollection
                    If Not String.IsNullOrEmpty(metadata.DisplayName) Then
                        gridView.Rows.Add(metadata.DisplayName, metadata.FieldType)
                    End If
                Next
            End If
            ' Remove starts enabled only when loading produced at least one row.
            gridView.Refresh()
            RemoveButton.Enabled = (gridView.Rows.Count > 0)
        Catch ex As Exception
            logger.WriteToLog(Me.Name, TRACE_ERROR, ex.Message)
        End Try
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Try
            Dim i As Integer = 0
            If _IsArrage Then
                ' This is the settings object's own list, so clearing it and adding rows changes
                ' the caller's TaskSettings directly, in grid order.
                _MetadataPropertyCollection = _TaskSetting.MetadataPropertyCollection
                _MetadataPropertyCollection.Clear()
                For i = 0 To gridView.Rows.Count - 1
                    ' Cell 0 becomes the display name and cell 1 the field type of each new entry.
                    _MetadataPropertyCollection.Add(New MetadataPropertyCollection(CType(gridView.Rows(i).Cells(0).Value, String), CType(gridView.Rows(i).Cells(1).Value, String)))
                Next
            Else
                _FieldNameCollection = _TaskSetting.FieldNameCollection
                _FieldNameCollection.Clear()
                For i = 0 To gridView.Rows.Count - 1
                    _FieldNameCollection.Add(New FieldNameCollection(CType(gridView.Rows(i).Cells(0).Value, String), CType(gridView.Rows(i).Cells(1).Value, String)))
                Next
            End If
        Catch ex As Exception
            logger.WriteToLog(Me.Name, TRACE_ERROR, ex.Message)
        End Try
    End Sub

    Private Sub FieldNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldNameTextBox.TextChanged
        ' An empty box disables Add. Text made only of spaces still enables it, and Add then shows
        ' the "Enter the name." prompt.
        AddButton.Enabled = Not ("" = FieldNameTextBox.Text)
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Write-only; it replaces the list reference used by ContainsDefaultColumn and needs to be set
    ''' before the user clicks Add.
    ''' </summary>
    Public WriteOnly Property DefaultColumns() As List(Of String)
        Set(ByVal value As List(Of String))
            _DefaultColumns = value
        End Set
    End Property
#End Region

End Class
End Namespace
