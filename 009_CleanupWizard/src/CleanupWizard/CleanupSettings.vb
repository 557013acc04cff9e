Namespace CleanupWizard
''' <summary>
''' The choices of the cleanup wizard: CleanupOptionsPage.Save fills them, CleanupProgressPage
''' carries them out.
''' </summary>
Friend Class CleanupSettings
    Friend Property CleanupScheduledTasks As Boolean
    Friend Property CleanupStoredProfiles As Boolean
    Friend Property CleanupWorkerFiles As Boolean
    Friend Property UninstallProduct As Boolean
End Class
End Namespace
