' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace SharePointConnection
    Public NotInheritable Class StringResources
        Public Shared Function [FunctionCmdOkClick](ParamArray args As Object()) As String
            Return NameOf([FunctionCmdOkClick])
        End Function
        Public Shared Function [Pleaseentercolumnname](ParamArray args As Object()) As String
            Return NameOf([Pleaseentercolumnname])
        End Function
        Public Shared Function [TheColumnalreadyexists](ParamArray args As Object()) As String
            Return NameOf([TheColumnalreadyexists])
        End Function
        Public Shared Function [TheLink](ParamArray args As Object()) As String
            Return NameOf([TheLink])
        End Function
        Public Shared Function [TheServiceColumnalreadyexists](ParamArray args As Object()) As String
            Return NameOf([TheServiceColumnalreadyexists])
        End Function
    End Class
End Namespace
