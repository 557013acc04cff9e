' Exposes an event raised with task runner status update arguments.
Namespace Pelvera.XPlica
    Public Interface ITaskRunnerStatusUpdatable

        Event TaskRunnerStatusUpdate(ByVal sender As Object, ByVal e As TaskRunnerStatusUpdateEventArgs)

    End Interface
End Namespace
