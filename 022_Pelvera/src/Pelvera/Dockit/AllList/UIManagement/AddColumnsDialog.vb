' Collects column names for the caller: clicking OK turns each line of the destination text box
' into one trimmed entry of Column, which callers read afterwards.
Namespace Pelvera.Dockit.AllList.UIManagement
Public Class AddColumnsDialog

    Dim columns() As String
    Public Property DestinationColumns() As String()
        Get
            Return columns
        End Get
        Set(ByVal value As String())
            columns = value
        End Set
    End Property

    Dim _column As New List(Of String)
    Property Column() As List(Of String)
        Get
            Return _column
        End Get
        Set(ByVal value As List(Of String))
            _column = value
        End Set
    End Property

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Cleared first so repeated OK clicks replace earlier results rather than append; blank
        ' lines still become empty entries.
        _column.Clear()
        For Each columnLine As String In txtdestination.Lines
            _column.Add(columnLine.Trim)
        Next
    End Sub
End Class
End Namespace
