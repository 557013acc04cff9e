' The task types of 022's other-version task wizard (022_Pelvera/chain), opened by the same arguments as the others:
'     ListUpdater.exe <task> <task type> [<action>]
'         the batch task (TaskWizard.ListTaskTypeConstants.GetUpdateSPQuery, the model's batch type), whose host
'         TaskWizard/TaskWizardForm2 gives DocKitTaskNavigation/UpdateTaskNavigator, the copy/move/synchronize pages of a
'         saved task; the list item update and deletion tasks with one of that wizard's actions (TaskWizard.
'         ActionTypeConstants GetUpdateListItem / StopGetUpdateListItem), which get DocKitTaskNavigation/
'         SetupTaskNavigator with the site and items pages SiteWizard/SiteConnectionView, ItemUpdateView (without one,
'         those types open Wizards.TaskWizardManager's quick wizard): they open that version's host TaskWizard.WizardBase
'         in place of Wizards.TaskWizardManager.

Partial Module Startup

    ''' <summary>True when the task type (and action) is one that the other version's wizard (TaskWizard.WizardBase) opens.</summary>
    Friend Function IsOtherVersionTaskType(ByVal taskType As String, ByVal action As String) As Boolean
        If taskType = TaskWizard.ListTaskTypeConstants.GetUpdateSPQuery Then Return True
        Return (taskType = TaskWizard.ListTaskTypeConstants.GetUpdateListItemTask OrElse
                taskType = TaskWizard.ListTaskTypeConstants.StopGetUpdateListItemTask) AndAlso
               (action = TaskWizard.ActionTypeConstants.GetUpdateListItem OrElse
                action = TaskWizard.ActionTypeConstants.StopGetUpdateListItem)
    End Function

    ''' <summary>Opens the task in the other version's wizard; True when it was finished (the task saved).</summary>
    Friend Function ShowOtherVersionWizard(ByVal taskName As String, ByVal taskType As String, ByVal action As String) As Boolean
        Dim wizard As New TaskWizard.WizardBase()
        wizard.ApplicationPath = Application.StartupPath
        wizard.IsNewTask = Not Pelvera.DMS.TaskManager.IsTaskExists(taskName)
        wizard.TaskName = If(wizard.IsNewTask, String.Empty, taskName)
        wizard.TaskType = taskType
        wizard.SubTaskType = action
        Return wizard.ShowWizard() = DialogResult.OK
    End Function

End Module
