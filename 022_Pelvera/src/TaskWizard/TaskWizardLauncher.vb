' Opens the setup dialog that matches the requested task type and returns the user's result to the
' host. Application tasks get ApplicationSetupDialog, and every other TaskType gets
' TaskSetupDialog. Each dialog receives this launcher, so it can read the four properties, plus a
' sub-task name with the type-specific prefix removed. The properties must be set before
' ShowWizard is called.
Imports App.MetadataPages

Namespace TaskWizard
Public Class TaskWizardLauncher
    Implements AppHost.ITaskWizard


#Region " Public Property "
    Public Property ApplicationPath() As String = String.Empty Implements AppHost.ITaskWizard.ApplicationPath
    Public Property TaskName() As String = String.Empty Implements AppHost.ITaskWizard.TaskName
    Public Property TaskType() As String = String.Empty Implements AppHost.ITaskWizard.TaskType
    Public Property SubTaskType() As String = String.Empty Implements AppHost.ITaskWizard.SubTaskType
#End Region

#Region " Public Methods "
    Public Function ShowWizard() As DialogResult Implements AppHost.ITaskWizard.ShowWizard
        Dim objRetValue As DialogResult
        ' The comparison is exact, so any other TaskType, including the empty default, takes the
        ' TaskSetupDialog branch.
        If TaskType = MessageText.ApplicationTaskType Then
            Dim objViewTaskDetail As New ApplicationSetupDialog
            Try
                objViewTaskDetail.WizardLauncher = Me
                ' Replace removes every occurrence of the prefix, not only a leading one; for
                ' example, with a prefix of "App", "AppCopy" becomes "Copy".
                objViewTaskDetail.SubTaskName = SubTaskType.Replace(MessageText.ApplicationSubTaskPrefix, String.Empty)
                objRetValue = objViewTaskDetail.ShowDialog
            Catch excObjectNotInitialized As System.Exception
                Logging.LogHost.Logger.WriteToLog(MessageText.ShowWizardLogText, MessageText.ShowWizardLogDescription, excObjectNotInitialized.ToString)
            Finally
                ' Disposed in Finally because a form shown with ShowDialog is not disposed when it
                ' closes.
                objViewTaskDetail.Dispose()
                objViewTaskDetail = Nothing
            End Try
        Else
            Dim objViewTaskDetail As New TaskSetupDialog
            Try
                objViewTaskDetail.WizardLauncher = Me
                objViewTaskDetail.SubTaskName = SubTaskType.Replace(MessageText.TaskSubTaskPrefix, String.Empty)
                objRetValue = objViewTaskDetail.ShowDialog
            Catch excObjectNotInitialized As System.Exception
                Logging.LogHost.Logger.WriteToLog(MessageText.ShowWizardLogText, MessageText.ShowWizardLogDescription, excObjectNotInitialized.ToString)
            Finally
                objViewTaskDetail.Dispose()
                objViewTaskDetail = Nothing
            End Try
        End If


        Return objRetValue
    End Function
#End Region


End Class
End Namespace
