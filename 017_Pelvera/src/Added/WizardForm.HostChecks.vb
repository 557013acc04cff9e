Namespace Pelvera.Windows.Application.UI

    ''' <summary>
    ''' 027's App/Scheduling MappingWizardView offers Finish on its last page or outside the wizard (the task's
    ''' properties): the same test as IsWizardMode under the name it calls.
    ''' </summary>
    Partial Public Class WizardForm

        Public Shared Function IsMyFTPView(ByVal form As System.Windows.Forms.Form) As Boolean
            Return IsWizardMode(form)
        End Function

        ''' <summary>027's App/Scheduling ColumnMappingView: the same test under the name it calls.</summary>
        Public Shared Function IsWizardHost(ByVal form As System.Windows.Forms.Form) As Boolean
            Return IsWizardMode(form)
        End Function

    End Class

End Namespace
