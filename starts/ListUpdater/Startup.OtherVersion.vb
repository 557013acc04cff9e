' The task types of 022's other-version task wizard (022_Pelvera/chain), opened by the same arguments as the others:
'     ListUpdater.exe <task> <task type> [<action>]
'         a type that TaskWizard/TaskWizardForm2 opens (TaskWizard.ListTaskTypeConstants: the list item update task and
'         its stop, which get DocKitTaskNavigation/SetupTaskNavigator with the site and items pages SiteWizard/
'         SiteConnectionView, ItemUpdateView; the SPQuery task, which gets DocKitTaskNavigation/UpdateTaskNavigator, the
'         copy/move/synchronize pages of a saved task) opens that version's host TaskWizard.WizardBase in place of
'         Wizards.TaskWizardManager.

Partial Module Startup

    ''' <summary>True when the task type is one that the other version's wizard (TaskWizard.WizardBase) opens.</summary>
    Friend Function IsOtherVersionTaskType(ByVal taskType As String) As Boolean
        Return taskType = TaskWizard.ListTaskTypeConstants.GetUpdateListItemTask OrElse
               taskType = TaskWizard.ListTaskTypeConstants.StopGetUpdateListItemTask OrElse
               taskType = TaskWizard.ListTaskTypeConstants.GetUpdateSPQuery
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
