' String table members of TaskWizard.ResourceStrings that 022's other-version task wizard (TaskWizard/TaskWizardForm,
' compiled in 022_Pelvera/chain) reads and no file holds: placeholders that return their own name.
Namespace TaskWizard
Partial Public NotInheritable Class ResourceStrings
    Public Shared Function [bom](ParamArray args As Object()) As String
        Return NameOf([bom])
    End Function
    Public Shared Function [bzp](ParamArray args As Object()) As String
        Return NameOf([bzp])
    End Function
    Public Shared Function [bzq](ParamArray args As Object()) As String
        Return NameOf([bzq])
    End Function
    Public Shared Function [bzr](ParamArray args As Object()) As String
        Return NameOf([bzr])
    End Function
    Public Shared Function [bzs](ParamArray args As Object()) As String
        Return NameOf([bzs])
    End Function
    Public Shared Function [bzt](ParamArray args As Object()) As String
        Return NameOf([bzt])
    End Function
    Public Shared Function [bzu](ParamArray args As Object()) As String
        Return NameOf([bzu])
    End Function
    Public Shared Function [bzv](ParamArray args As Object()) As String
        Return NameOf([bzv])
    End Function
    Public Shared Function [bzw](ParamArray args As Object()) As String
        Return NameOf([bzw])
    End Function
    Public Shared Function [bzx](ParamArray args As Object()) As String
        Return NameOf([bzx])
    End Function
    Public Shared Function [bzy](ParamArray args As Object()) As String
        Return NameOf([bzy])
    End Function
    Public Shared Function [bzz](ParamArray args As Object()) As String
        Return NameOf([bzz])
    End Function
    Public Shared Function [Ё](ParamArray args As Object()) As String
        Return NameOf([Ё])
    End Function
End Class
End Namespace
