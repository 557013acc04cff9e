' The scheduler task's member under the hashed name that part 039's publish wizard schedule page
' (ExportWizard/AuthenticationSchedulePage) calls; the migrator's own schedule page (039 Wizards/Views/TaskSettingsView)
' makes the same call by this name: SetFilePath (the runner's path, set before a task is read or written).
Namespace Pelvera.Windows.Application.Schedule

Partial Public Class ScheduleTaskSettings

    Public Shared Sub SetTaskFilePath(ByVal filePath As String)
        SetFilePath(filePath)
    End Sub

End Class

End Namespace
