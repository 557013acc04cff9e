' The scheduler task's members under the hashed names that part 039's publish wizard schedule page
' (ExportWizard/AuthenticationSchedulePage) calls; the migrator's own schedule page (039 Wizards/Views/TaskSettingsView)
' makes the same calls by these names: IsTaskExists (with and without the product check) and SetFilePath (the runner's
' path, set before a task is read or written).
Namespace Pelvera.Windows.Application.Schedule

Partial Public Class ScheduleTaskSettings

    Public Shared Function RQ2tB(ByVal strTaskName As String, ByVal CheckProductAssociation As Boolean) As Boolean
        Return IsTaskExists(strTaskName, CheckProductAssociation)
    End Function

    Public Shared Sub __n02c417124d8d019ed1042cf5(ByVal filePath As String)
        SetFilePath(filePath)
    End Sub

End Class

End Namespace
