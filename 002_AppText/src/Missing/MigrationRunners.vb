' The importer's runner under the name that MigrationProgressForm creates it by (missing from the first
' commit): part 010's TaskRunner (Pelvera.Dockit.Importing.ProcessManagement), given the progress form's runner
' contract (AppSupport.ITaskRunner) as Missing/TaskRunners.vb gives it to the list updater's runner. The runner's
' status updates (TaskRunnerStatusUpdate) reach the form as ProgressChanged and its cancel state as
' CancelStateChanged; its result is already the form's Pelvera.DocKIT.RunTaskResult and is handed on as it is.
Imports System.Net

Namespace MigrationRunners

    Public Class MigrationTaskRunner
        Inherits Global.Pelvera.Dockit.Importing.ProcessManagement.TaskRunner
        Implements AppSupport.ITaskRunner

        Private ReadOnly _events As New AppSupport.TaskEventSource

        ''' <summary>
        ''' The runner of a saved task, no re-import and no cookie container: the form hands isAlreadyRunning to
        ''' RunTask (as its scheduled-run flag); a suppressed (scaled) task is run as any other.
        ''' </summary>
        Public Sub New(ByVal taskName As String, ByVal taskType As String, ByVal userName As String, ByVal authenticationType As Integer, _
                       ByVal credentials As ICredentials, ByVal isTaskValidationRun As Boolean, ByVal isSuppressed As Boolean, ByVal isAlreadyRunning As Boolean)
            MyBase.New(taskName, taskType, userName, authenticationType, credentials, isTaskValidationRun, False, String.Empty, Nothing)
            AddHandler MyBase.TaskRunnerEventSource.TaskRunnerStatusUpdate, AddressOf OnStatusUpdate
            AddHandler MyBase.TaskRunnerEventSource.TaskRunnerCancel, AddressOf OnCancelStateChanged
        End Sub

        ''' <summary>
        ''' The runner's event arguments carry its action, its source and destination texts and the overall
        ''' progress, not its stage: the form shows them in its migration stage (1).
        ''' </summary>
        Private Sub OnStatusUpdate(ByVal sender As Object, ByVal e As Pelvera.DocKIT.TaskRunnerStatusUpdateEventArgs)
            _events.OnProgressChanged(New AppSupport.ProgressEventArgs(1, e.OverallPercentageCompleted, e.ActionName, e.SourceText, _
                                                                       e.DestinationText, String.Empty, String.Empty, String.Empty))
        End Sub

        Private Sub OnCancelStateChanged(ByVal sender As Object, ByVal canAllowCancel As Boolean)
            _events.OnCancelStateChanged(canAllowCancel)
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
            Return RunTask(taskName, isAlreadyRunning)
        End Function

    End Class

End Namespace
