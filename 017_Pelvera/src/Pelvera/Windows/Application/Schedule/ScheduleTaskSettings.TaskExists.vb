' The scheduler task's members under the names the list exporter's schedule page (015 ScheduleSettingsPage) calls.
Namespace Pelvera.Windows.Application.Schedule

Partial Public Class ScheduleTaskSettings

    Public Shared Function TaskExists(ByVal strTaskName As String, ByVal CheckProductAssociation As Boolean) As Boolean
        Return IsTaskExists(strTaskName, CheckProductAssociation)
    End Function

    ''' <summary>The path the scheduled task runs (ScheduleTaskRunnerAbsolutePath), which the page sets before it reads or writes a task.</summary>
    Public Shared Sub SetFilePath(ByVal filePath As String)
        ScheduleTaskRunnerAbsolutePath = filePath
    End Sub

End Class

End Namespace
