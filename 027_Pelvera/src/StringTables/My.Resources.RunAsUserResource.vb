' String table of part 027: the file leaves it out. Per BUILD.md each member returns its own name (placeholder).

Namespace My.Resources
    Public NotInheritable Class RunAsUserResource
        Public Shared Function [EnterValidUserNamePasswordMsg](ParamArray args As Object()) As String
            Return NameOf([EnterValidUserNamePasswordMsg])
        End Function
        Public Shared Function [PasswordNotMatchMsg](ParamArray args As Object()) As String
            Return NameOf([PasswordNotMatchMsg])
        End Function
        Public Shared Function [PasswordRequiredMsg](ParamArray args As Object()) As String
            Return NameOf([PasswordRequiredMsg])
        End Function
        Public Shared Function [UserNameRequiredMsg](ParamArray args As Object()) As String
            Return NameOf([UserNameRequiredMsg])
        End Function
    End Class
End Namespace
