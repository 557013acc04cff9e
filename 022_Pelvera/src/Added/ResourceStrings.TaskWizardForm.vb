' String table members (ResourceStrings) that the task wizard forms (TaskWizard/TaskWizardForm and its designer) read and no
' file holds: placeholders that return their own name.

Partial Friend Class ResourceStrings
    Public Shared Function [bdg]() As String
        Return NameOf([bdg])
    End Function
    Public Shared Function [bjn]() As String
        Return NameOf([bjn])
    End Function
    Public Shared Function [caa]() As String
        Return NameOf([caa])
    End Function
    Public Shared Function [cab]() As String
        Return NameOf([cab])
    End Function
    Public Shared Function [cac]() As String
        Return NameOf([cac])
    End Function
    Public Shared Function [cad]() As String
        Return NameOf([cad])
    End Function
    Public Shared Function [cae]() As String
        Return NameOf([cae])
    End Function
    Public Shared Function [caf]() As String
        Return NameOf([caf])
    End Function
    Public Shared Function [cag]() As String
        Return NameOf([cag])
    End Function
    Public Shared Function [cah]() As String
        Return NameOf([cah])
    End Function
    Public Shared Function [caj]() As String
        Return NameOf([caj])
    End Function
    Public Shared Function [cak]() As String
        Return NameOf([cak])
    End Function
    Public Shared Function [cal]() As String
        Return NameOf([cal])
    End Function
    Public Shared Function [cam]() As String
        Return NameOf([cam])
    End Function
    Public Shared Function [can]() As String
        Return NameOf([can])
    End Function
    Public Shared Function [cao]() As String
        Return NameOf([cao])
    End Function
    Public Shared Function [cap]() As String
        Return NameOf([cap])
    End Function
    Public Shared Function [drz]() As String
        Return NameOf([drz])
    End Function
End Class
