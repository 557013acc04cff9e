Namespace CleanupWizard
''' <summary>
''' The cleanup wizard's string table. Each member returns its own name (placeholder, see BUILD.md).
''' </summary>
Friend NotInheritable Class ResourceStrings
    Private Sub New()
    End Sub

    Friend Shared Function CleanScheduledTasksMethodName() As String
        Return NameOf(CleanScheduledTasksMethodName)
    End Function
    Friend Shared Function CleanStoredProfilesMethodName() As String
        Return NameOf(CleanStoredProfilesMethodName)
    End Function
    Friend Shared Function CleanupFailedMessage() As String
        Return NameOf(CleanupFailedMessage)
    End Function
    Friend Shared Function CleanupLogSource() As String
        Return NameOf(CleanupLogSource)
    End Function
    Friend Shared Function CleanupOptionsPageDescription() As String
        Return NameOf(CleanupOptionsPageDescription)
    End Function
    Friend Shared Function CleanupOptionsPageName() As String
        Return NameOf(CleanupOptionsPageName)
    End Function
    Friend Shared Function CleanupProcessLabelName() As String
        Return NameOf(CleanupProcessLabelName)
    End Function
    Friend Shared Function CleanupProcessLabelText() As String
        Return NameOf(CleanupProcessLabelText)
    End Function
    Friend Shared Function CleanupProgressName() As String
        Return NameOf(CleanupProgressName)
    End Function
    Friend Shared Function CleanupProgressPageDescription() As String
        Return NameOf(CleanupProgressPageDescription)
    End Function
    Friend Shared Function CleanupProgressPageName() As String
        Return NameOf(CleanupProgressPageName)
    End Function
    Friend Shared Function CleanupScheduleTaskOptionName() As String
        Return NameOf(CleanupScheduleTaskOptionName)
    End Function
    Friend Shared Function CleanupScheduleTaskOptionText() As String
        Return NameOf(CleanupScheduleTaskOptionText)
    End Function
    Friend Shared Function CleanupScheduledTaskDescLabelName() As String
        Return NameOf(CleanupScheduledTaskDescLabelName)
    End Function
    Friend Shared Function CleanupScheduledTaskDescLabelText() As String
        Return NameOf(CleanupScheduledTaskDescLabelText)
    End Function
    Friend Shared Function CleanupStoredProfileDescLabelName() As String
        Return NameOf(CleanupStoredProfileDescLabelName)
    End Function
    Friend Shared Function CleanupStoredProfileDescLabelText() As String
        Return NameOf(CleanupStoredProfileDescLabelText)
    End Function
    Friend Shared Function CleanupStoredProfileOptionName() As String
        Return NameOf(CleanupStoredProfileOptionName)
    End Function
    Friend Shared Function CleanupStoredProfileOptionText() As String
        Return NameOf(CleanupStoredProfileOptionText)
    End Function
    Friend Shared Function CleanupWorkerFilesOptionName() As String
        Return NameOf(CleanupWorkerFilesOptionName)
    End Function
    Friend Shared Function CleanupWorkerFilesOptionText() As String
        Return NameOf(CleanupWorkerFilesOptionText)
    End Function
    Friend Shared Function DeleteCleanupFilesMethodName() As String
        Return NameOf(DeleteCleanupFilesMethodName)
    End Function
    Friend Shared Function DeletingFilesStatus() As String
        Return NameOf(DeletingFilesStatus)
    End Function
    Friend Shared Function DeletingProfileLogFormat() As String
        Return NameOf(DeletingProfileLogFormat)
    End Function
    Friend Shared Function DeletingProfileStatusFormat() As String
        Return NameOf(DeletingProfileStatusFormat)
    End Function
    Friend Shared Function DeletingTaskStatusFormat() As String
        Return NameOf(DeletingTaskStatusFormat)
    End Function
    Friend Shared Function InnerExceptionPrefix() As String
        Return NameOf(InnerExceptionPrefix)
    End Function
    Friend Shared Function Label1Name() As String
        Return NameOf(Label1Name)
    End Function
    Friend Shared Function Label1Text() As String
        Return NameOf(Label1Text)
    End Function
    Friend Shared Function Label2Name() As String
        Return NameOf(Label2Name)
    End Function
    Friend Shared Function Label2Text() As String
        Return NameOf(Label2Text)
    End Function
    Friend Shared Function MessageCaption() As String
        Return NameOf(MessageCaption)
    End Function
    Friend Shared Function OptionFontName() As String
        Return NameOf(OptionFontName)
    End Function
    Friend Shared Function PathSeparator() As String
        Return NameOf(PathSeparator)
    End Function
    Friend Shared Function ProductFileName() As String
        Return NameOf(ProductFileName)
    End Function
    Friend Shared Function ProductSecondaryFileName() As String
        Return NameOf(ProductSecondaryFileName)
    End Function
    Friend Shared Function RemovingProfilesStatus() As String
        Return NameOf(RemovingProfilesStatus)
    End Function
    Friend Shared Function RemovingScheduledTasksStatus() As String
        Return NameOf(RemovingScheduledTasksStatus)
    End Function
    Friend Shared Function SaveMethodName() As String
        Return NameOf(SaveMethodName)
    End Function
    Friend Shared Function SelectOptionMessage() As String
        Return NameOf(SelectOptionMessage)
    End Function
    Friend Shared Function TaskSettingsRelativePath() As String
        Return NameOf(TaskSettingsRelativePath)
    End Function
    Friend Shared Function UninstallProductOptionName() As String
        Return NameOf(UninstallProductOptionName)
    End Function
    Friend Shared Function UninstallProductOptionText() As String
        Return NameOf(UninstallProductOptionText)
    End Function
    Friend Shared Function WizardTitle() As String
        Return NameOf(WizardTitle)
    End Function
End Class
End Namespace
