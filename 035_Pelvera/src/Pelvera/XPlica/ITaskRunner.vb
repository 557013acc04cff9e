' Contract for running a named task and cancelling it, opening and closing activity persistence at
' a log path and base file, and exposing status updates.
Namespace Pelvera.XPlica
    Public Interface ITaskRunner

        Function CreateTaskActivityPersistance(ByVal activityLogPath As String, ByVal activityLogBaseFile As String) As Boolean

        Function CloseTaskActivityPersistance() As Boolean

        Function CancelTask() As Boolean

        ReadOnly Property TaskRunnerEventSource() As TaskRunnerStatusUpdateEventSource

        Function RunTask(ByVal taskName As String) As RunTaskResult

    End Interface
End Namespace
