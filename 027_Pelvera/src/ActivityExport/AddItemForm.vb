' When OK is clicked, the form rebuilds Column from the destination text box, one trimmed entry
' per non-blank line. DestinationColumns simply holds whatever array a caller assigns.
Namespace ActivityExport
Public Class AddItemForm

    Private m_destinationColumns() As String
    Private m_column As List(Of String) = New List(Of String)

    Public Property DestinationColumns() As String()
        Get
            Return Me.m_destinationColumns
        End Get
        Set(ByVal value As String())
            Me.m_destinationColumns = value
        End Set
    End Property

    Public Property Column() As List(Of String)
        Get
            Return Me.m_column
        End Get
        Set(ByVal value As List(Of String))
            Me.m_column = value
        End Set
    End Property

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Clearing first keeps repeated OK clicks from piling up duplicates, and the same list
        ' instance is refilled, so callers holding it see the new entries.
        Me.m_column.Clear()
        For Each s As String In Me.txtdestination.Lines
            ' Whitespace-only lines are skipped, and kept lines are trimmed, e.g. "  Name "
            ' becomes "Name".
            If Not String.IsNullOrEmpty(s.Trim()) Then
                Me.m_column.Add(s.Trim())
            End If
        Next
    End Sub

End Class
End Namespace
