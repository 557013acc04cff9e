' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace My.Resources
    Public NotInheritable Class Commons
        Public Shared Function [NohwndTrue](ParamArray args As Object()) As String
            Return NameOf([NohwndTrue])
        End Function
    End Class
End Namespace
