' String table that the code reads and that no file holds: each member returns its own name (placeholder).
Namespace Forms
    Friend NotInheritable Class ResourceText
        Public Shared Function AllCategory() As String
            Return NameOf(AllCategory)
        End Function
        Public Shared Function CloseBracket() As String
            Return NameOf(CloseBracket)
        End Function
        Public Shared Function CloseParen() As String
            Return NameOf(CloseParen)
        End Function
        Public Shared Function DefaultUserName() As String
            Return NameOf(DefaultUserName)
        End Function
        Public Shared Function EndTimeField() As String
            Return NameOf(EndTimeField)
        End Function
        Public Shared Function ErrorApplyTaskSettings() As String
            Return NameOf(ErrorApplyTaskSettings)
        End Function
        Public Shared Function ErrorLoadRows() As String
            Return NameOf(ErrorLoadRows)
        End Function
        Public Shared Function HistoryProgress() As String
            Return NameOf(HistoryProgress)
        End Function
        Public Shared Function IdAttribute() As String
            Return NameOf(IdAttribute)
        End Function
        Public Shared Function ImageActive() As String
            Return NameOf(ImageActive)
        End Function
        Public Shared Function ImageColumn() As String
            Return NameOf(ImageColumn)
        End Function
        Public Shared Function LoadingProgress() As String
            Return NameOf(LoadingProgress)
        End Function
        Public Shared Function LockedField() As String
            Return NameOf(LockedField)
        End Function
        Public Shared Function LogFileField() As String
            Return NameOf(LogFileField)
        End Function
        Public Shared Function MessageDeleteTask() As String
            Return NameOf(MessageDeleteTask)
        End Function
        Public Shared Function MessageDeleteTaskMultiple() As String
            Return NameOf(MessageDeleteTaskMultiple)
        End Function
        Public Shared Function NameAttribute() As String
            Return NameOf(NameAttribute)
        End Function
        Public Shared Function NameColumn() As String
            Return NameOf(NameColumn)
        End Function
        Public Shared Function PathSeparator() As String
            Return NameOf(PathSeparator)
        End Function
        Public Shared Function PersonWithCredentials() As String
            Return NameOf(PersonWithCredentials)
        End Function
        Public Shared Function PersonWithoutCredentials() As String
            Return NameOf(PersonWithoutCredentials)
        End Function
        Public Shared Function ReloadProgress() As String
            Return NameOf(ReloadProgress)
        End Function
        Public Shared Function RemarksField() As String
            Return NameOf(RemarksField)
        End Function
        Public Shared Function SourceSiteFile() As String
            Return NameOf(SourceSiteFile)
        End Function
        Public Shared Function StartTimeField() As String
            Return NameOf(StartTimeField)
        End Function
        Public Shared Function StartTimeSort() As String
            Return NameOf(StartTimeSort)
        End Function
        Public Shared Function StatusIdle() As String
            Return NameOf(StatusIdle)
        End Function
        Public Shared Function StatusLoadingTask() As String
            Return NameOf(StatusLoadingTask)
        End Function
        Public Shared Function StatusLoadingTasks() As String
            Return NameOf(StatusLoadingTasks)
        End Function
        Public Shared Function StatusReady() As String
            Return NameOf(StatusReady)
        End Function
        Public Shared Function TaskAll() As String
            Return NameOf(TaskAll)
        End Function
        Public Shared Function TaskNameFilter() As String
            Return NameOf(TaskNameFilter)
        End Function
        Public Shared Function TaskProgress() As String
            Return NameOf(TaskProgress)
        End Function
        Public Shared Function TaskTag() As String
            Return NameOf(TaskTag)
        End Function
        Public Shared Function UserNameField() As String
            Return NameOf(UserNameField)
        End Function
    End Class
End Namespace
