' The migrator's task wizard manager (TaskWizardManager.vb): opening the task wizard, which builds with the wizard stack.
Imports Pelvera.Windows.Application.Logging

Namespace Pelvera.XPlica.UIManagement

    Partial Public Class TaskWizardManager

        ''' <summary>Opens the task wizard for this task; failures are logged and give DialogResult.None.</summary>
        Public Function ShowWizard() As System.Windows.Forms.DialogResult
            Dim dialogResult As System.Windows.Forms.DialogResult = Nothing
            Dim wizard As New Wizards.LibraryTaskWizard
            Try
                wizard.WizardBaseObject = Me
                dialogResult = wizard.ShowDialog()
            Catch ex As Exception
                ErrorLog.ActiveErrorLogWriter.WriteToLog(NameOf(TaskWizardManager), NameOf(ShowWizard), ex.ToString)
            Finally
                wizard.Dispose()
            End Try
            Return dialogResult
        End Function

        ''' <summary>The IsNewTask flag of the manager behind a wizard form; False for any other form.</summary>
        Public Shared Function GetWizardObjectIsNewValue(ByVal formObject As System.Windows.Forms.Form) As Boolean
            If TypeOf formObject Is Wizards.LibraryTaskWizard Then
                Return CType(formObject, Wizards.LibraryTaskWizard).WizardBaseObject.IsNewTask
            End If
            Return False
        End Function

    End Class

End Namespace
