' Collects column names typed one per line into a text box. When OK is clicked, the trimmed,
' non-blank lines are stored in the Column list, and a separate DestinationColumns array is kept
' alongside it.
Namespace Pelvera.Dockit.UIManagement
Public Class AddColumnsDialog
    Private columns() As String
    Private _column As New List(Of String)
    Public Property DestinationColumns() As String()
        Get
            Return columns
        End Get
        Set(ByVal value As String())
            columns = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Property Column() As List(Of String)
        Get
            Return _column
        End Get
        Set(ByVal value As List(Of String))
            _column = value
        End Set
    End Property

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Cleared first so a second OK click replaces the list rather than appending to it.
        _column.Clear()
        For Each str As String In txtdestination.Lines
            ' Trimming before the test skips whitespace-only lines, so "  Id " is stored as "Id".
            If Not String.IsNullOrEmpty(str.Trim()) Then
                _column.Add(str.Trim())
            End If
        Next
    End Sub

End Class
End Namespace
