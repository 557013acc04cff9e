' The two windows' New Task / Edit Task commands (task manager ShowTaskEditDialog, launcher ShowEditDialog) open the
' list exporter's task editor: 015's TaskWizard.TaskWizardHost (App.Core.ITaskWizard) → TaskWizardForm, which the
' windows' TaskName/TaskType (their ITaskWizard's values) feed.
Friend NotInheritable Class TaskWizardCommand

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The task wizard for the saved task of the name, or for a new task when the name is empty. A task of no
    ''' recorded kind is a list export task (the wizard's ExportTaskView pages).
    ''' </summary>
    Friend Shared Function Create(ByVal taskName As String, ByVal taskType As String) As Global.App.Core.ITaskWizard
        Dim wizard As Global.App.Core.ITaskWizard = New Global.TaskWizard.TaskWizardHost()
        wizard.TaskName = taskName
        wizard.TaskType = If(String.IsNullOrEmpty(taskType), Global.App.Strings.StringTable.ExportTaskViewType(), taskType)
        Return wizard
    End Function

End Class
