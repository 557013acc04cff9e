Namespace TaskWizard

    ''' <summary>
    ''' The task wizard's form as the other version's views name it: 017's wizard form. A view shown
    ''' in it is in wizard mode; shown in any other form (the task's properties) it is not.
    ''' </summary>
    Public Class WizardForm
        Inherits Pelvera.Windows.Application.UI.WizardForm

        Public Shared Function IsWizardMode(ByVal form As System.Windows.Forms.Form) As Boolean
            Return TypeOf form Is Pelvera.Windows.Application.UI.WizardForm
        End Function

    End Class

End Namespace
