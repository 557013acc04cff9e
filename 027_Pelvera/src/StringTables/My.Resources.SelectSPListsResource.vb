' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace My.Resources
    Public NotInheritable Class SelectSPListsResource
        Public Shared Function [RunAs](ParamArray args As Object()) As String
            Return NameOf([RunAs])
        End Function
    End Class
End Namespace
