' Holds the application path, task name and task type for the task wizard. ShowWizard opens a
' TaskWizardForm modally with this object as its WizardBaseObject, logs any failure, and always
' disposes the form.
Imports AppEnvironment
Imports Logging
Imports App.Export.Forms

Namespace TaskWizard
    Public Class TaskWizardHost
        Implements ITaskWizard

        Private applicationPathValue As String
        Private taskNameValue As String
        Private taskTypeValue As String

        Public Property ApplicationPath As String Implements ITaskWizard.ApplicationPath
            Get
                Return applicationPathValue
            End Get
            Set(ByVal value As String)
                applicationPathValue = value
            End Set
        End Property

        Public Function ShowWizard() As DialogResult Implements ITaskWizard.ShowWizard

            Dim window As TaskWizardForm = New TaskWizardForm
            Try

                window.WizardBaseObject = Me
                ' ShowDialog blocks until the form closes. Its result is returned, and Finally
                ' still disposes the form.
                Return window.ShowDialog()
            Catch ex As Exception
                ' After logging, control falls through to the end of the function, so it returns
                ' the default DialogResult, None.
                LogManager.Instance().WriteToLog(ReportStrings.ShowWizardLogSource, ReportStrings.ShowWizardLogMessage, ex.Message, ex.StackTrace)
            Finally
                window.Dispose()
                window = Nothing
            End Try

        End Function

        Public Property TaskName As String Implements ITaskWizard.TaskName
            Get
                Return taskNameValue
            End Get
            Set(ByVal value As String)
                taskNameValue = value
            End Set
        End Property

        Public Property TaskType As String Implements ITaskWizard.TaskType
            Get
                Return taskTypeValue
            End Get
            Set(ByVal value As String)
                taskTypeValue = value
            End Set
        End Property
    End Class
End Namespace
