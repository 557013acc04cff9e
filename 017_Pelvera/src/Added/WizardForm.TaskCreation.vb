Namespace Pelvera.Windows.Application.UI

    ''' <summary>
    ''' 027's App/Scheduling MoveOptionsView asks whether its form creates a task (a view shown in the wizard form) or
    ''' shows the task's properties (any other form): the same test as IsWizardMode.
    ''' </summary>
    Partial Public Class WizardForm

        Public Shared Function IsTaskCreation(ByVal form As System.Windows.Forms.Form) As Boolean
            Return IsWizardMode(form)
        End Function

    End Class

End Namespace
