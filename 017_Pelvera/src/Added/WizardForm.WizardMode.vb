Namespace Pelvera.Windows.Application.UI

    ''' <summary>
    ''' What the importer's other-version views (027 App/Scheduling) ask of the wizard form that shows
    ''' them: a view shown in a wizard form is in wizard mode; shown in any other form (the task's
    ''' properties) it is not. The views name this form also as TaskWizard.WizardForm.
    ''' </summary>
    Partial Public Class WizardForm

        Public Shared Function IsWizardMode(ByVal form As System.Windows.Forms.Form) As Boolean
            Return TypeOf form Is WizardForm
        End Function

    End Class

End Namespace
