' Events that a task runner raises to the runner's progress form (missing from the first commit),
' written from MigrationProgressForm's handlers, and what the form needs of a runner.
Imports System.ComponentModel

Namespace AppSupport

    Public Class ProgressEventArgs
        Inherits EventArgs

        Private ReadOnly _stage As Integer
        Private ReadOnly _percent As Integer
        Private ReadOnly _status As String
        Private ReadOnly _itemsToPrepare As String
        Private ReadOnly _itemsProcessed As String
        Private ReadOnly _errors As String
        Private ReadOnly _itemsIgnored As String
        Private ReadOnly _remaining As String

        Public Sub New(ByVal stage As Integer, ByVal percent As Integer, ByVal status As String, ByVal itemsToPrepare As String, _
                       ByVal itemsProcessed As String, ByVal errors As String, ByVal itemsIgnored As String, ByVal remaining As String)
            _stage = stage
            _percent = percent
            _status = status
            _itemsToPrepare = itemsToPrepare
            _itemsProcessed = itemsProcessed
            _errors = errors
            _itemsIgnored = itemsIgnored
            _remaining = remaining
        End Sub

        Public Function Stage() As Integer
            Return _stage
        End Function
        Public Function Percent() As Integer
            Return _percent
        End Function
        Public Function Status() As String
            Return _status
        End Function
        Public Function ItemsToPrepare() As String
            Return _itemsToPrepare
        End Function
        Public Function ItemsProcessed() As String
            Return _itemsProcessed
        End Function
        Public Function Errors() As String
            Return _errors
        End Function
        Public Function ItemsIgnored() As String
            Return _itemsIgnored
        End Function
        Public Function Remaining() As String
            Return _remaining
        End Function
    End Class

    Public Class HistoryEventArgs
        Inherits EventArgs

        Private ReadOnly _userName As String
        Private ReadOnly _message As String

        Public Sub New(ByVal userName As String, ByVal message As String)
            _userName = userName
            _message = message
        End Sub

        Public Function UserName() As String
            Return _userName
        End Function
        Public Function Message() As String
            Return _message
        End Function
    End Class

    Public Delegate Sub EnabledChangedHandler(ByVal sender As Object, ByVal bEnabled As Boolean)

    ''' <summary>The events a runner raises while it works.</summary>
    Public Class TaskEventSource
        Public Event StateChanged As EnabledChangedHandler
        Public Event ProgressChanged As EventHandler(Of ProgressEventArgs)
        Public Event CancelStateChanged As EnabledChangedHandler
        Public Event HistoryReported As EventHandler(Of HistoryEventArgs)

        Public Sub OnStateChanged(ByVal bEnabled As Boolean)
            RaiseEvent StateChanged(Me, bEnabled)
        End Sub
        Public Sub OnProgressChanged(ByVal e As ProgressEventArgs)
            RaiseEvent ProgressChanged(Me, e)
        End Sub
        Public Sub OnCancelStateChanged(ByVal bEnabled As Boolean)
            RaiseEvent CancelStateChanged(Me, bEnabled)
        End Sub
        Public Sub OnHistoryReported(ByVal e As HistoryEventArgs)
            RaiseEvent HistoryReported(Me, e)
        End Sub
    End Class

    ''' <summary>What the progress form asks of the runner that it starts.</summary>
    Public Interface ITaskRunner
        ReadOnly Property TaskRunnerEventSource() As TaskEventSource
        ReadOnly Property IsTaskSoftCancelSignaled() As Boolean
        Function CreateTaskActivityPersistance(ByVal activityLogPath As String) As Boolean
        Function CloseTaskActivityPersistance() As Boolean
        Function RunTask(ByVal taskName As String, ByVal isAlreadyRunning As Boolean) As Pelvera.DocKIT.RunTaskResult
        Function CancelTask() As Boolean
    End Interface

End Namespace
