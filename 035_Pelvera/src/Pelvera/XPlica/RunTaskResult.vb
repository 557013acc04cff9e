Namespace Pelvera.XPlica
    ''' <summary>
    ''' Outcome of a migrator task run (<see cref="ITaskRunner.RunTask"/>), under the names its callers use.
    ''' </summary>
    Public Enum RunTaskResult
        Completed
        Incomplete
        ByEvalLimit
        ByCancellation
        Failed
        CompletedWithErrors
        CantStart
        CanRun
        SourceOrDestinationConnectionFailed
        PartiallySucceeded
        CountMismatch
        None
        Complete = Completed
        Success = Completed
        Ok = Completed
        RunTaskCompleteSuccess = Completed
        Warning = CompletedWithErrors
        SucccessWithNonfatalErrors = CompletedWithErrors
        Cancelled = ByCancellation
        Aborted = ByCancellation
        MigrationStoppedByUser = ByCancellation
        RunTaskIncompleteDueToCancellation = ByCancellation
        EvalLimit = ByEvalLimit
        MigrationStoppedByEvalLimit = ByEvalLimit
        RunTaskIncompleteDueToEvalLimit = ByEvalLimit
        RunTaskFailed = Failed
        TaskNotStarted = CantStart
    End Enum

    ''' <summary>
    ''' Progress of a task run, raised by <see cref="TaskRunnerStatusUpdateEventSource"/>.
    ''' </summary>
    Public Class TaskRunnerStatusUpdateEventArgs
        Inherits EventArgs

        Private ReadOnly _actionName As String
        Private ReadOnly _sourceText As String
        Private ReadOnly _destinationText As String
        Private ReadOnly _percentageCompleted As Integer
        Private ReadOnly _overallPercentageCompleted As Integer

        Public Sub New(ByVal sourceText As String, ByVal destinationText As String)
            Me.New(String.Empty, sourceText, destinationText, 0, 0)
        End Sub

        Public Sub New(ByVal sourceText As String, ByVal destinationText As String, ByVal percentageCompleted As Integer)
            Me.New(String.Empty, sourceText, destinationText, percentageCompleted, 0)
        End Sub

        Public Sub New(ByVal actionName As String, ByVal sourceText As String, ByVal destinationText As String, ByVal percentageCompleted As Integer)
            Me.New(actionName, sourceText, destinationText, percentageCompleted, 0)
        End Sub

        Public Sub New(ByVal actionName As String, ByVal sourceText As String, ByVal destinationText As String, ByVal percentageCompleted As Integer, ByVal overallPercentageCompleted As Integer)
            _actionName = actionName
            _sourceText = sourceText
            _destinationText = destinationText
            _percentageCompleted = percentageCompleted
            _overallPercentageCompleted = overallPercentageCompleted
        End Sub

        Public ReadOnly Property ActionName As String
            Get
                Return _actionName
            End Get
        End Property

        Public ReadOnly Property SourceText As String
            Get
                Return _sourceText
            End Get
        End Property

        Public ReadOnly Property DestinationText As String
            Get
                Return _destinationText
            End Get
        End Property

        Public ReadOnly Property PercentageCompleted As Integer
            Get
                Return _percentageCompleted
            End Get
        End Property

        Public ReadOnly Property OverallPercentageCompleted As Integer
            Get
                Return _overallPercentageCompleted
            End Get
        End Property
    End Class
End Namespace
