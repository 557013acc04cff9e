' The two setup windows that TaskWizard.TaskWizardLauncher opens (ApplicationSetupDialog for the application task type,
' TaskSetupDialog for any other; project imports) are this version's two hosts, as WizardBase opens them: WizardHost
' (TaskWizardForm) and TaskXCopy (TaskWizardForm2). The launcher hands each itself and the sub-task name under its own
' names: the host's task context and action type.
Namespace TaskWizard

    Partial Public Class TaskWizardForm

        Public WriteOnly Property WizardLauncher() As AppHost.ITaskWizard
            Set(ByVal value As AppHost.ITaskWizard)
                WizardBaseObject = TaskContextOf(value)
            End Set
        End Property

        Public Property SubTaskName() As String
            Get
                Return ActionType
            End Get
            Set(ByVal value As String)
                ActionType = value
            End Set
        End Property

        ''' <summary>The launcher's task as the hosts' task context (WizardBase).</summary>
        Friend Shared Function TaskContextOf(ByVal launcher As AppHost.ITaskWizard) As WizardBase
            Dim context As New WizardBase()
            context.ApplicationPath = launcher.ApplicationPath
            context.TaskName = launcher.TaskName
            context.TaskType = launcher.TaskType
            context.SubTaskType = launcher.SubTaskType
            Return context
        End Function

    End Class

    Partial Public Class TaskWizardForm2

        Public WriteOnly Property WizardLauncher() As AppHost.ITaskWizard
            Set(ByVal value As AppHost.ITaskWizard)
                WizardBaseObject = TaskWizardForm.TaskContextOf(value)
            End Set
        End Property

        Public Property SubTaskName() As String
            Get
                Return ActionType
            End Get
            Set(ByVal value As String)
                ActionType = value
            End Set
        End Property

    End Class

End Namespace
