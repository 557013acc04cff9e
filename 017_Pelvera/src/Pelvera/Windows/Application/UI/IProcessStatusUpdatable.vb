' Pairs a status event with two On methods that take status text and, optionally, a percentage
' completed.
Namespace Pelvera.Windows.Application.UI
    Public Interface IProcessStatusUpdatable

        Event ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs)
        Sub OnProcessStatusUpdate(ByVal statusText As String)
        Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer)
    End Interface
End Namespace
