' Written (declared in no file): the two setup dialogs that TaskWizard.TaskWizardLauncher opens, the application-level
' one for the application task type and the task-level one for any other. The launcher hands each itself (the task's
' name, type and path) and the sub-task name, and takes the dialog's result; no file shows their pages (the
' App/MetadataPages pages name a host of their own, RefreshNavigation/SetCaption, that is out), so these hold only the
' members the launcher sets.
Namespace App.MetadataPages
    Public Class ApplicationSetupDialog
        Inherits Form

        Public Property WizardLauncher() As AppHost.ITaskWizard
        Public Property SubTaskName() As String = String.Empty
    End Class

    Public Class TaskSetupDialog
        Inherits Form

        Public Property WizardLauncher() As AppHost.ITaskWizard
        Public Property SubTaskName() As String = String.Empty
    End Class
End Namespace
