' The form holds an import content source through tasksettings and lists the keys of listcols as
' rows of SpecificDataGridView, each row starting with "No" in its last cell.
Namespace ActivityExport
Public Class ColumnMappingForm

    Private m_tasksettings As ImportModel.ContentSource
    Private listcols As Dictionary(Of String, String)
    Private hassourcecolumns As Boolean = True
    Private examppersent As Dictionary(Of String, Double) = New Dictionary(Of String, Double)

    Public Property tasksettings() As ImportModel.ContentSource
        Get
            Return Me.m_tasksettings
        End Get
        Set(ByVal value As ImportModel.ContentSource)
            Me.m_tasksettings = value
        End Set
    End Property

    Private Sub btnAddColumn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddColumn.Click
    End Sub

    Private Sub btnLibraryFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLibraryFields.Click

    End Sub

    ''' <summary>
    ''' listcols starts unset, so it must be assigned before this runs. Each key becomes one row: an
    ''' empty first cell, the key second, and "No" third, in the dictionary's enumeration order.
    ''' </summary>
    Private Sub LoadColumns()
        For Each c As String In listcols.Keys
            Me.SpecificDataGridView.Rows.Add("", c, "No")
        Next
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
    End Sub
End Class
End Namespace
