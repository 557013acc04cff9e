Namespace a
''' <summary>
''' String table of My.Resources' base name. Each member returns its own name (placeholder, see BUILD.md).
''' </summary>
Friend NotInheritable Class s
    Private Sub New()
    End Sub

    Friend Shared Function з() As String
        Return NameOf(з)
    End Function
End Class
End Namespace
