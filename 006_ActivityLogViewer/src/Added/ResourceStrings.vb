' String table that the code reads and that no file holds: each member returns its own name (placeholder).
Namespace Tasks
    Friend NotInheritable Class ResourceStrings
        Public Shared Function ApplicationName() As String
            Return NameOf(ApplicationName)
        End Function
        Public Shared Function BatchCategory() As String
            Return NameOf(BatchCategory)
        End Function
        Public Shared Function ChangeMonitorCategory() As String
            Return NameOf(ChangeMonitorCategory)
        End Function
        Public Shared Function FileSystemCategory() As String
            Return NameOf(FileSystemCategory)
        End Function
        Public Shared Function LoadTaskErrorMessage() As String
            Return NameOf(LoadTaskErrorMessage)
        End Function
        Public Shared Function LogModuleName() As String
            Return NameOf(LogModuleName)
        End Function
        Public Shared Function PathSeparator() As String
            Return NameOf(PathSeparator)
        End Function
        Public Shared Function PathTerminator() As String
            Return NameOf(PathTerminator)
        End Function
        Public Shared Function ScheduledPrefix() As String
            Return NameOf(ScheduledPrefix)
        End Function
        Public Shared Function SyncCategory() As String
            Return NameOf(SyncCategory)
        End Function
    End Class
End Namespace
