' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace My.Resources
    Public NotInheritable Class DocumentListResource
        Public Shared Function [UserNameExistsMsg1](ParamArray args As Object()) As String
            Return NameOf([UserNameExistsMsg1])
        End Function
        Public Shared Function [UserNameExistsMsg2](ParamArray args As Object()) As String
            Return NameOf([UserNameExistsMsg2])
        End Function
    End Class
End Namespace
