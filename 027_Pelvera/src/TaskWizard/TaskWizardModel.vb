' Holds a task wizard's data and opens it: ShowWizard gives itself to a new WizardForm as
' WizardBaseObject, shows it modally, disposes it and returns the result.
Namespace TaskWizard
Public Class TaskWizardModel
    Inherits Contracts.WizardBase

    Public Property ApplicationPath() As String

    Public Function ShowWizard() As DialogResult
        Dim _wizard As New WizardForm
        _wizard.WizardBaseObject = Me
        Dim _result As DialogResult = _wizard.ShowDialog
        _wizard.Dispose()
        _wizard = Nothing
        Return _result
    End Function

    Public Property TaskName() As String
    Public Property TaskType() As String
    Public Property ISNewTask() As Boolean

End Class
End Namespace
