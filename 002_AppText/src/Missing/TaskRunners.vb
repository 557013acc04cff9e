' The list updater's runner under the name that MigrationProgressForm creates it by (missing from the
' first commit): part 023's engine TaskRunnerCore, given the progress form's runner contract (AppSupport.ITaskRunner).
' The engine's status updates (TaskRunnerStatusUpdate) reach the form as ProgressChanged, and its result is handed
' on as the form's Pelvera.DocKIT.RunTaskResult.
Imports System.Net
Imports Pelvera.SharePoint.Remoting.RequestManagement
Imports UpdaterResult = Pelvera.DocKIT.AllList.RunTaskResult

Namespace TaskRunners

    Public Class ListTaskRunner
        Inherits Pelvera.Dockit.AllList.Updating.ProcessManagement.TaskRunnerCore
        Implements AppSupport.ITaskRunner

        Private ReadOnly _events As New AppSupport.TaskEventSource

        Public Sub New(ByVal taskName As String, ByVal taskType As String, ByVal credentials As ICredentials, ByVal authMode As SPAuthenticationMode)
            MyBase.New(taskName, taskType, credentials, authMode, Nothing)
            AddHandler MyBase.TaskRunnerEventSource.TaskRunnerStatusUpdate, AddressOf OnStatusUpdate
        End Sub

        ''' <summary>The runner works in one stage, the form's update stage (1).</summary>
        Private Sub OnStatusUpdate(ByVal sender As Object, ByVal e As Pelvera.DocKIT.TaskRunnerStatusUpdateEventArgs)
            _events.OnProgressChanged(New AppSupport.ProgressEventArgs(1, e.OverallPercentageCompleted, e.ActionName, String.Empty, _
                                                                       String.Empty, String.Empty, String.Empty, String.Empty))
        End Sub

        Private ReadOnly Property FormEventSource() As AppSupport.TaskEventSource Implements AppSupport.ITaskRunner.TaskRunnerEventSource
            Get
                Return _events
            End Get
        End Property

        Private ReadOnly Property SoftCancelSignaled() As Boolean Implements AppSupport.ITaskRunner.IsTaskSoftCancelSignaled
            Get
                Return IsTaskSoftCancelSignaled
            End Get
        End Property

        Private Function OpenActivityLog(ByVal activityLogPath As String) As Boolean Implements AppSupport.ITaskRunner.CreateTaskActivityPersistance
            Return CreateTaskActivityPersistance(activityLogPath)
        End Function

        Private Function CloseActivityLog() As Boolean Implements AppSupport.ITaskRunner.CloseTaskActivityPersistance
            Return CloseTaskActivityPersistance()
        End Function

        Private Function Cancel() As Boolean Implements AppSupport.ITaskRunner.CancelTask
            Return CancelTask()
        End Function

        Private Function Run(ByVal taskName As String, ByVal isAlreadyRunning As Boolean) As Pelvera.DocKIT.RunTaskResult Implements AppSupport.ITaskRunner.RunTask
            Select Case RunTask(taskName, isAlreadyRunning)
                Case UpdaterResult.Completed
                    Return Pelvera.DocKIT.RunTaskResult.CompletedSuccessfully
                Case UpdaterResult.Incomplete
                    Return Pelvera.DocKIT.RunTaskResult.Incomplete
                Case UpdaterResult.ByEvalLimit
                    Return Pelvera.DocKIT.RunTaskResult.ByEvalLimit
                Case UpdaterResult.ByCancellation
                    Return Pelvera.DocKIT.RunTaskResult.CancelledByUser
                Case Else
                    Return Pelvera.DocKIT.RunTaskResult.CouldntContinue
            End Select
        End Function

    End Class

End Namespace
