' A dialog that edits the field names and types held in a TaskSettings object. When shown, it
' fills a two-column grid (name, type) from the task's FieldNameCollection. Add and Remove change
' only the grid. OK then clears the task's list and rebuilds it from the grid rows, so edits reach
' the task only through OK. Names supplied through ExistingNames are rejected on Add, while a name
' already in the grid has its type updated instead of being added again.
Imports Pelvera.XPlica.Exporting.Model
Namespace ActivityLogExport
Public Class FieldNamesForm
#Region "Variables"
    Dim taskDt As TaskSettings
    Dim sources As List(Of FieldNameCollection)
    ''' <summary>
    ''' Starts empty, so ContainsFieldName returns False until ExistingNames supplies a list.
    ''' </summary>
    Dim colNames As New List(Of String)
#End Region
#Region "Constructor"
    Public Sub New(ByVal tListt As TaskSettings)
        MyBase.New()
        '
        ' This call is required by the Windows Form Designer.
        '
        InitializeComponent()

        taskDt = tListt
        Try
        Catch ex As Exception
        End Try
    End Sub
#End Region


#Region "ContainsFieldName"
    Public Function ContainsFieldName() As Boolean
        Dim status As Boolean = False
        Try
            For Each a As String In colNames
                ' Trimmed text is compared ignoring case under the invariant culture, so "Price "
                ' matches "price"; an exception is logged and leaves the result False.
                If String.Compare(a, FieldNameTextBox.Text.Trim(), StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    status = True
                    Exit For
                End If
            Next
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog("FieldName", "Check Field", ex.Message)
        End Try
        Return status
    End Function
#End Region

#Region "Check if Data Exist"
    ''' <summary>
    ''' Matches column 0 exactly and case-sensitively with Equals, unlike ContainsFieldName. Any
    ''' exception is logged and reported as False, which lets AddButton_Click append a row.
    ''' </summary>
    Public Function GridHasFieldName(ByVal trimedString As String, ByVal fistGridView As DataGridView) As Boolean
        Try
            For i As Integer = 0 To fistGridView.Rows.Count - 1
                If (fistGridView.Item(0, i).Value.Equals(trimedString)) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog("FieldName", "Check if Data Exists", ex.Message)
            Return False
        End Try
    End Function
#End Region

#Region "Update DataGridView"
    ''' <summary>
    ''' Sets the type column of only the first row whose name equals the trimmed text box value to
    ''' the combo box text; nothing is returned.
    ''' </summary>
    Public Function UpdateExistingType(ByVal first As DataGridView)
        Dim i As Integer = 0
        While i < first.Rows.Count
            If (first.Item(0, i).Value.Equals(Me.FieldNameTextBox.Text.Trim())) Then
                first.Item(1, i).Value = Me.FieldTypeComboBox.Text
                Exit While
            End If
            i += 1
        End While
    End Function
#End Region
#Region "Remove Button"
    Private Sub FromListRemove(ByVal gView As DataGridView)
        Dim selectedRow As DataGridViewRow = gView.CurrentRow

        If Not selectedRow Is Nothing Then
            Dim index As Integer = selectedRow.Index
            gView.Rows.RemoveAt(index)
            ' With DataGridViewElementStates.None this is the index of the last remaining row, or
            ' -1 when the grid is empty.
            Dim lastRow As Integer = gView.Rows.GetLastRow(DataGridViewElementStates.None)

            ' Selection moves only when the removed row was the last one. With 3 rows, removing
            ' index 2 gives lastRow 1 and 2 > 1, so row 1 is selected; removing index 0 gives 0 >
            ' 1, so nothing changes.
            Dim lastRowSelected As Boolean = lastRow <> -1 AndAlso index > lastRow
            Dim indexInRange As Boolean = lastRow < gView.Rows.Count
            If lastRowSelected = True And indexInRange = True Then
                gView.Rows(lastRow).Selected = True
            End If
        End If
    End Sub
#End Region

#Region "Add Button Click"
    Private Sub AddButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddButton.Click
        Dim result As Boolean = False
        Dim str As String
        str = "The field name already exists."
        Try
            ' Checks run in order: blank name, then names from ExistingNames (an error), then
            ' names already in the grid (a type update).
            If Not String.IsNullOrEmpty(Me.FieldNameTextBox.Text.Trim()) Then
                If Not ContainsFieldName() Then
                    result = GridHasFieldName(Me.FieldNameTextBox.Text.Trim(), GridView)
                    If (result = False) Then
                        ' New Object(1) is a two-element array holding the trimmed name and the
                        ' chosen type for the two grid columns.
                        Me.GridView.Rows.Add(New Object(1) {Me.FieldNameTextBox.Text.Trim(), Me.FieldTypeComboBox.Text})
                        Me.FieldNameTextBox.Text = ""
                        ' Restores the same default type that FieldNameForm_Shown sets.
                        Me.FieldTypeComboBox.Text = "Choice"

                        If Me.GridView.Rows.Count > 0 Then
                            ' Uses the same row height that FieldName_Load applies.
                            Me.GridView.Rows(Me.GridView.Rows.Count - 1).Height = 18
                        End If
                    Else
                        ' A name already in the grid keeps its row; only its type column is
                        ' replaced.
                        UpdateExistingType(GridView)
                    End If
                    RemoveButton.Enabled = (GridView.Rows.Count > 0)
                    Me.FieldNameTextBox.Text = ""
                    Exit Sub
                Else
                    ' The text box is cleared before the warning, so the rejected name must be
                    ' retyped.
                    Me.FieldNameTextBox.Text = ""
                    MessageBox.Show(str, Logging.LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            Else
                MessageBox.Show("Please enter a field name.", Logging.LogManager.GetLogger().ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                FieldNameTextBox.Focus()
            End If

        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog("FieldName", "Add Button Click", ex.Message)
        End Try


    End Sub
#End Region


#Region "RemoveButton_Click"
    Private Sub RemoveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RemoveButton.Click
        Me.FromListRemove(Me.GridView)
        RemoveButton.Enabled = (GridView.Rows.Count > 0)
    End Sub
#End Region


#Region "FieldName_Load"
    ''' <summary>
    ''' Load fires before Shown, so only rows present at this point get height 18; rows added in
    ''' FieldNameForm_Shown keep the default height.
    ''' </summary>
    Private Sub FieldName_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        If GridView.Rows.Count > 0 Then
            For i = 0 To Me.GridView.Rows.Count - 1
                Me.GridView.Rows(i).Height = 18
            Next
        End If
    End Sub
#End Region

#Region "FieldNameForm_Shown"
    Private Sub FieldNameForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        FieldTypeComboBox.Text = "Choice"
        Try
            For Each item As FieldNameCollection In taskDt.FieldNameCollection
                ' Entries with an empty DisplayName are not shown, so OK drops them when it
                ' rebuilds the list.
                If String.IsNullOrEmpty(item.DisplayName) = False Then
                    Me.GridView.Rows.Add(New Object(1) {item.DisplayName, item.FieldType})
                End If
            Next
            GridView.Refresh()
            RemoveButton.Enabled = (GridView.Rows.Count > 0)
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog("FieldName", "Form Shown", ex.Message)
        End Try
    End Sub
#End Region

#Region "OK Button Click"
    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        Dim j As Integer = 0
        Try
            sources = taskDt.FieldNameCollection
            ' The task's list is cleared and refilled from the grid; an exception partway through
            ' is logged and leaves only the rows added so far.
            sources.Clear()
            For j = 0 To GridView.Rows.Count - 1
                sources.Add(New FieldNameCollection(GridView.Rows(j).Cells(0).Value, GridView.Rows(j).Cells(1).Value))
            Next
        Catch ex As Exception
            Logging.LogManager.GetLogger().WriteToLog("FieldName", "Ok Button", ex.Message)
        End Try
    End Sub
#End Region

#Region "FieldName TextChanged"
    Private Sub FieldNameTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles FieldNameTextBox.TextChanged
        ' Tests the untrimmed text, so spaces alone enable Add, and AddButton_Click then rejects
        ' the blank name.
        AddButton.Enabled = ("" <> FieldNameTextBox.Text)
    End Sub
#End Region

#Region "ExistingNames"
    ''' <summary>
    ''' Stores the caller's list reference for ContainsFieldName; it cannot be read back.
    ''' </summary>
    Public WriteOnly Property ExistingNames() As List(Of String)
        Set(ByVal value As List(Of String))
            colNames = value
        End Set
    End Property
#End Region
End Class
End Namespace
