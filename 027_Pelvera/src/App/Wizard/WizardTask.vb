' Holds the settings of one wizard run (application path, task name, task type and whether the
' task is new) and shows the wizard as a modal dialog. ShowWizard creates a WizardForm, gives it
' this task through its hln field, and returns the dialog's result after disposing the form.
Namespace App.Wizard
Public Class WizardTask
    Inherits ApplicationHost.WizardTaskBase

    Private applicationPathValue As String
    Private taskNameValue As String
    Private taskTypeValue As String
    Private isNewTaskValue As Boolean

    Public Sub New()
    End Sub

    Public Property ApplicationPath() As String
        Get
            Return applicationPathValue
        End Get
        Set(ByVal value As String)
            applicationPathValue = value
        End Set
    End Property

    Public Function ShowWizard() As System.Windows.Forms.DialogResult

        Dim formVariable As WizardForm
        formVariable = New WizardForm()
        ' The task is assigned before ShowDialog, so the form has it from the moment it is shown.
        formVariable.hln = Me
        ' Assigning to the function name sets the return value without leaving the function, so
        ' the form is still disposed before the result is returned.
        ShowWizard = formVariable.ShowDialog()
        formVariable.Dispose()
        formVariable = Nothing

    End Function

    Public Property TaskName As String
        Get
            Return taskNameValue
        End Get
        Set(ByVal value As String)
            taskNameValue = value
        End Set
    End Property

    Public Property TaskType As String
        Get
            Return taskTypeValue
        End Get
        Set(ByVal value As String)
            taskTypeValue = value
        End Set
    End Property

    Public Property ISNewTask As Boolean
        Get
            Return isNewTaskValue
        End Get
        Set(ByVal value As Boolean)
            isNewTaskValue = value
        End Set
    End Property


End Class
End Namespace
