Namespace My
    ''' <summary>
    ''' String table My.Labels: the first commit calls it but does not hold it. Each member is a
    ''' placeholder that returns its own name.
    ''' </summary>
    Friend NotInheritable Class Labels

        Private Sub New()
        End Sub

        Friend Shared Function DataLimitExceeded() As String
            Return NameOf(DataLimitExceeded)
        End Function
    End Class
End Namespace
