' Raises status events that carry a remembered percentage. The text-only overload reuses the last
' stored percentage, and the two-argument overload stores a new one only when it lies in 0 to 100.
Namespace Pelvera.Windows.Application.UI
Class ProcessStatusUpdateEventSource
    Implements IProcessStatusUpdatable

    Public Event ProcessStatusUpdate As IProcessStatusUpdatable.ProcessStatusUpdateEventHandler Implements IProcessStatusUpdatable.ProcessStatusUpdate

    Public Sub OnProcessStatusUpdate(ByVal statusText As String) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText, previousPercentageCompleted))
    End Sub

    Public Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
        ' For example, with 40 stored, passing 150 or -1 keeps 40, so the bar only receives 0 to
        ' 100.
        If (percentageCompleted >= 0 And percentageCompleted <= 100) Then
            previousPercentageCompleted = percentageCompleted
        End If
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText, previousPercentageCompleted))
    End Sub


    Dim previousPercentageCompleted As Integer = 0
End Class
End Namespace
