Imports Pelvera.SharePoint.Remoting.UI
Imports Pelvera.SharePoint.Remoting
Imports Pelvera.Windows.Application.Logging
Namespace App.Lists
Public Class ManagedPropertiesForm
    Private content As SearchRules
    Dim existingFields As New List(Of String)
    Private managedPropertiesList As New List(Of Pelvera.SharePoint.Remoting.UI.ManagedProperties)
    Private versionFamily As SPVersionFamily = SPVersionFamily.SharePoint2003

    ''' <summary>
    ''' The version given here replaces the SharePoint2003 default and decides whether existing
    ''' field names are checked.
    ''' </summary>
    Public Sub New(ByVal UCCsearchSchema As SearchRules, ByVal spVersion As SPVersionFamily)
        InitializeComponent()
        content = UCCsearchSchema
        versionFamily = spVersion
    End Sub

#Region "Private Methods"
    Public Function HasDuplicateFieldName() As Boolean
        Try
            ' Names are checked against the existing fields only for versions up to
            ' SharePoint2010. Later versions never refuse a name here.
            If versionFamily <= SPVersionFamily.SharePoint2010 Then
                If existingFields.Count > 0 Then
                    For Each field As String In existingFields
                        If String.Compare(field, FieldNameTextBox.Text.Trim(), StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            Return True
                        End If
                    Next
                    Return False
                End If
                Return False
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.geq(), SharePointDefinition.ResourceStrings.gew(), ex.Message)
            Return False
        End Try
        Return False
    End Function
    Public Function GridContainsName(ByVal parameterName As String, ByVal gridView As DataGridView) As Boolean
        Try
            For indexCount As Integer = 0 To gridView.Rows.Count - 1
                If gridView.Item(0, indexCount).Value.Equals(parameterName) Then
                    Return True
                End If
            Next
            Return False
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.geq(), SharePointDefinition.ResourceStrings.gev(), ex.Message)
            Return False
        End Try
    End Function
    Public Sub UpdateExistingRow(ByVal gridView As DataGridView)
        For indexCount As Integer = 0 To gridView.Rows.Count - 1
            If gridView.Item(0, indexCount).Value.Equals(FieldNameTextBox.Text.Trim()) Then
                gridView.Item(1, indexCount).Value = FieldTypeComboBox.Text
                Exit For
            End If
        Next
    End Sub
    Private Sub RemoveParameter(ByVal gridView As DataGridView)
        Dim selectedRow As DataGridViewRow = gridView.CurrentRow
        If selectedRow IsNot Nothing Then
            Dim index As Integer = selectedRow.Index
            gridView.Rows.RemoveAt(index)
            ' GetLastRow returns the index of the last row, or -1 once the grid is empty. For
            ' example, with 3 rows, removing index 2 leaves last row 1; since 2 > 1, row 1 is
            ' selected.
            Dim visibleCount As Integer = gridView.Rows.GetLastRow(DataGridViewElementStates.None)
            If visibleCount <> -1 AndAlso index > visibleCount And visibleCount < gridView.Rows.Count Then
                gridView.Rows(visibleCount).Selected = True
            End If
        End If
    End Sub
#End Region

    Private Sub AddSearchSchema_AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click
        Dim isFieldExists As Boolean = False
        Dim warningToUser As String = SharePointDefinition.ResourceStrings.ges()
        Try
            ' Whitespace-only names pass the TextChanged check that enables Add, so they are
            ' rejected here.
            If Not String.IsNullOrEmpty(FieldNameTextBox.Text.Trim()) Then
                ' Names refused by the version rule are cleared and warned about before the grid
                ' is searched.
                If Not HasDuplicateFieldName() Then
                    isFieldExists = GridContainsName(FieldNameTextBox.Text.Trim(), MappingGrid)
                    If Not isFieldExists Then
                        MappingGrid.Rows.Add(New Object() {FieldNameTextBox.Text, FieldTypeComboBox.Text})
                        FieldNameTextBox.Text = ""
                        ' Resetting the type sends the next entry back to the same default that
                        ' Shown sets.
                        FieldTypeComboBox.Text = SharePointDefinition.ResourceStrings.ewx()
                        If MappingGrid.Rows.Count > 0 Then
                            ' This uses the same 18-pixel row height that Load applies, so added
                            ' rows match the loaded ones.
                            MappingGrid.Rows(MappingGrid.Rows.Count - 1).Height = 18
                        End If
                    Else
                        ' A name already in the grid keeps its row; only its type is replaced with
                        ' the current combo box choice.
                        UpdateExistingRow(MappingGrid)
                    End If
                    ' The Remove button is enabled only while the grid has rows. Both Add and
                    ' Remove recompute it.
                    RemoveButton.Enabled = MappingGrid.Rows.Count > 0
                    FieldNameTextBox.Text = ""
                    Return
                Else
                    FieldNameTextBox.Text = ""
                    MessageBox.Show(warningToUser, ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
            Else
                MessageBox.Show(SharePointDefinition.ResourceStrings.eyn(), ErrorLog.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                FieldNameTextBox.Focus()
            End If
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.geq(), SharePointDefinition.ResourceStrings.geu(), ex.Message)
        End Try

    End Sub
    Private Sub AddSearchSchema_RemoveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        RemoveParameter(MappingGrid)
        RemoveButton.Enabled = MappingGrid.Rows.Count > 0
    End Sub

    Private Sub AddSearchSchema_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        FieldTypeComboBox.Text = SharePointDefinition.ResourceStrings.ewx()
        Try
            For Each managedProperty As Pelvera.SharePoint.Remoting.UI.ManagedProperties In content.CustomProperties
                ' Properties with an empty name are skipped, so on OK they are dropped from the
                ' rule.
                If Not String.IsNullOrEmpty(managedProperty.PropertyName) Then
                    MappingGrid.Rows.Add(New Object() {managedProperty.PropertyName, managedProperty.PropertyType})
                End If
            Next
            AddSearchSchema_Load(Me, EventArgs.Empty)
            MappingGrid.Refresh()
            RemoveButton.Enabled = MappingGrid.Rows.Count > 0
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.geq(), SharePointDefinition.ResourceStrings.ger(), ex.Message)
        End Try
    End Sub
    Private Sub AddSearchSchema_OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Dim index As Integer
        Try
            index = 0
            ' Taking the rule's own list and clearing it rewrites that list in place, in grid
            ' order. If a row fails to convert, the rule keeps only the rows added before it.
            managedPropertiesList = content.CustomProperties
            managedPropertiesList.Clear()
            For index = 0 To MappingGrid.Rows.Count - 1
                managedPropertiesList.Add(New Pelvera.SharePoint.Remoting.UI.ManagedProperties(CStr(MappingGrid.Rows(index).Cells(0).Value), CStr(MappingGrid.Rows(index).Cells(1).Value)))
            Next
        Catch ex As Exception
            ErrorLog.ActiveErrorLogWriter.WriteToLog(SharePointDefinition.ResourceStrings.geq(), SharePointDefinition.ResourceStrings.fqw(), ex.Message)
        End Try
    End Sub

    Private Sub FieldNameTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FieldNameTextBox.TextChanged
        ' Any non-empty text, including spaces, enables Add.
        AddButton.Enabled = Not ("" = FieldNameTextBox.Text)
    End Sub

    Private Sub AddSearchSchema_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If MappingGrid.Rows.Count > 0 Then
            Dim index As Integer = 0
            For index = 0 To MappingGrid.Rows.Count - 1
                MappingGrid.Rows(index).Height = 18
            Next
        End If
    End Sub
    Public WriteOnly Property ExistingFieldNames() As List(Of String)
        Set(ByVal value As List(Of String))
            ' This keeps the caller's list itself, so the caller's later changes apply to the next
            ' check.
            existingFields = value
        End Set
    End Property
End Class
End Namespace
